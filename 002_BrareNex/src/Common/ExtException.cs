using System;
using System.Runtime.Serialization;
using BrareNex.Common.Collections;

namespace BrareNex.Common
{
    /// <summary>
    /// Extended exception that contains a specific type attribute and can contain a warning message and a data object to be passed along the exception
    /// </summary>
    [Serializable]
    public class ExtException : Exception
    {
        /// <summary>
        /// Gets or sets the type of the error. Specifies the category of the error and how the calling method should treat it. Default is Critical where the process, in most cases terminates on this exception.
        /// </summary>
        /// <value>
        /// The type of the err.
        /// </value>
        public ResultTypeEnum ErrType { get; set; } = ResultTypeEnum.Critical;

        /// <summary>
        /// Gets or sets the warning message. meant to provide another level of detail to display to the user.
        /// </summary>
        /// <value>
        /// The warning message.
        /// </value>
        public string WarningMessage { get; set; } = "";

        /// <summary>
        /// Gets or sets the object or data containing more details on the error. Meant to carry additional details of an error.
        /// </summary>
        /// <value>
        /// The data object.
        /// </value>
        public object DataObj { get; set; } = null;

        /// <summary>
        /// Gets or sets the extra information collection to hold more details on the exception than regular exception allow
        /// </summary>
        public KeyedCollection<string, Object<object>> ExtraInfo { get; set; } = new Collections.KeyedCollection<string, Object<object>>();

        /// <summary>
        /// Initializes a new instance of the <see cref="ExtException"/> class.
        /// </summary>
        /// <param name="Message">The message describing the error.</param>
        /// <param name="Type">Type of the result. see also <see cref="ResultTypeEnum">See: ResultTypeEnum</see> </param>
        /// <param name="DataObj">The data object containing further details on the error or argument indicating the error</param>
        public ExtException(string Message, ResultTypeEnum Type = ResultTypeEnum.Critical, object DataObj = null)
            : base(Message)
        {
            ErrType = Type;
            this.DataObj = DataObj;
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="ExtException"/> class.
        /// </summary>
        /// <param name="message">The message describing the error.</param>
        /// <param name="innerException">The inner exception.</param>
        /// <param name="Type">Type of the result. see also <see cref="ResultTypeEnum">See: ResultTypeEnum</see></param>
        /// <param name="DataObj">The data object containing further details on the error or argument indicating the error</param>
        public ExtException(string message, Exception innerException, ResultTypeEnum Type = ResultTypeEnum.Critical, object DataObj = null)
            : base(message, innerException)
        {
            ErrType = Type;
            this.DataObj = DataObj;
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="ExtException"/> class from a standard exception object.
        /// </summary>
        /// <param name="ex">The standard exception to convert from.</param>
        /// <param name="Type">Type of the result. see also <see cref="ResultTypeEnum">See: ResultTypeEnum</see></param>
        /// <param name="DataObj">The data object containing further details on the error or argument indicating the error</param>
        public ExtException(Exception ex, ResultTypeEnum Type = ResultTypeEnum.Critical, object DataObj = null)
            : this(ex.Message, ex.InnerException, Type, DataObj)
        {
            Source = ex.Source;
            HelpLink = ex.HelpLink;
            HResult = ex.HResult;
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="ExtException"/> class by copying from another extended exception.
        /// </summary>
        /// <param name="ex">The ex.</param>
        public ExtException(ExtException ex)
            : this(ex, ex.ErrType, ex.DataObj)
        {
            WarningMessage = ex.WarningMessage;
            ExtraInfo = ex.ExtraInfo;
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="ExtException"/> class using a standard exception and a warning message
        /// </summary>
        /// <param name="ex">The std exception to initialize the exception.</param>
        /// <param name="WarningMessage">The warning message.</param>
        /// <param name="Type">Type of the result. see also <see cref="ResultTypeEnum">See: ResultTypeEnum</see></param>
        /// <param name="DataObj">The data object containing further details on the error or argument indicating the error</param>
        public ExtException(Exception ex, string WarningMessage, ResultTypeEnum Type = ResultTypeEnum.Warning, object DataObj = null)
            : this(ex, Type, DataObj)
        {
            this.WarningMessage = WarningMessage;
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="ExtException"/> class from serialization
        /// </summary>
        /// <param name="info">The info.</param>
        /// <param name="context">The context.</param>
        public ExtException(SerializationInfo info, StreamingContext context) : base(info, context) { }
    }
}
