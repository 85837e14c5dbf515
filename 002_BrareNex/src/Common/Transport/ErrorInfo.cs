/*
 * A serializable snapshot of an exception or of a custom error message, which can be turned back
 * into an exception. The exception constructor copies message, source, stack trace and type name,
 * and recurses through inner exceptions. GetException rebuilds a chain of plain Exception objects
 * carrying only message and source. Throw raises that chain only when a message is present.
 */
using System;
using BrareNex.Common.Collections;
using BrareNex.Common.Extensions;

namespace BrareNex.Common.Transport
{
    [Serializable]
    public class ErrorInfo
    {
        public string Message { get; set; } = "";
        public string Source { get; set; } = "";
        public string ExceptionType { get; set; } = "System.Exception";
        public string StackTrace { get; set; } = "";
        public bool Critical { get; set; } = true;
        public ErrorInfo InnerException { get; set; } = null;
        public KeyedCollection<string, Object<object>> ExtraInfo { get; set; } = new KeyedCollection<string, Object<object>>();

        /// <summary>
        /// Custom errors are tagged "[Custom]"; the other defaults, including Critical true, stay
        /// as declared.
        /// </summary>
        public ErrorInfo() { ExceptionType = "[Custom]"; }

        public ErrorInfo(string Msg, string Src = "", bool IsCritical = false)
        {
            Message = Msg;
            ExceptionType = "[Custom]";
            Source = Src;
            Critical = IsCritical;
        }

        public ErrorInfo(Exception ex, bool IsCritical = true)
        {
            // A null exception leaves the defaults in place, so IsEmpty is true and Throw does
            // nothing.
            if (ex == null) return;
            Message = ex.Message;
            StackTrace = ex.StackTrace;
            Critical = IsCritical;
            Source = ex.Source;
            ExceptionType = ex.GetType().FullName;
            // Inner errors are always marked critical, whatever IsCritical says.
            if (ex.InnerException != null) InnerException = new ErrorInfo(ex.InnerException, true);
        }

        public Exception GetException()
        {
            if (Message.IsEmpty()) return null;
            else if (InnerException != null) return new Exception(Message, InnerException.GetException()) { Source = Source };
            else return new Exception(Message) { Source = Source };
        }

        public void Throw()
        {
            if (!Message.IsEmpty()) throw GetException();
        }

        public bool IsEmpty { get => Message.IsEmpty(); }

        public override string ToString() => Message;
    }
}
