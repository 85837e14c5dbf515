using System;
namespace BrareNex.DataServices.Attributes
{
    /// <summary>
    /// Each record class may carry at most one table mapping, and derived classes do not inherit
    /// it.
    /// </summary>
    [AttributeUsage(AttributeTargets.Class, Inherited = false, AllowMultiple = false)]
    public class DataRecordAttribute : Attribute
    {

        /// <summary>
        /// Initializes a new instance of the <see cref="DataRecordAttribute" /> class.
        /// </summary>
        /// <param name="TableNo">The table no.</param>
        /// <param name="TableName">Name of the table.</param>
        public DataRecordAttribute(int TableNo, string TableName = "")
        {
            // TableNo and TableName are assigned from the constructor arguments. An omitted
            // TableName is stored as "".
            this.TableNo = TableNo;
            this.TableName = TableName;
        }
        /// <summary>
        /// Gets or sets the table no.
        /// </summary>
        /// <value>
        /// The table no.
        /// </value>
        public int TableNo { get; set; } = -1;
        /// <summary>
        /// Gets or sets the name of the table.
        /// </summary>
        /// <value>
        /// The name of the table.
        /// </value>
        public string TableName { get; set; } = "";
        /// <summary>
        /// Gets or sets the suppress errors.
        /// </summary>
        /// <value>
        /// The suppress errors.
        /// </value>
        public bool SuppressErrors { get; set; } = false;
    }

    /// <summary>
    /// Marks the PK property
    /// </summary>
    /// <seealso cref="System.Attribute" />
    [AttributeUsage(AttributeTargets.Property, Inherited = true, AllowMultiple = false)]
    public class PrimaryKeyAttribute : Attribute
    {
        /// <summary>
        /// Gets or sets the minimum generated pk.
        /// </summary>
        /// <value>
        /// The minimum generated pk.
        /// </value>
        public int MinimumGeneratedPK { get; set; } = 1;
        /// <summary>
        /// Gets or sets the value if new.
        /// </summary>
        /// <value>
        /// The value if new.
        /// </value>
        public int ValueIfNew { get; set; } = -1;

        /// <summary>
        /// Initializes a new instance of the <see cref="PrimaryKeyAttribute"/> class.
        /// </summary>
        public PrimaryKeyAttribute() { }

        /// <summary>
        /// AutoNumber and GeneratePK exclude each other. Setting either one to true clears the
        /// other, while setting one to false leaves the other unchanged. By default AutoNumber is
        /// on.
        /// </summary>
        private bool _AutoNumber = true;
        private bool _GeneratePk = false;
        /// <summary>
        /// Gets or sets a value indicating whether this <see cref="PrimaryKeyAttribute"/> is autonumber.
        /// </summary>
        /// <value>
        ///   <c>true</c> if autonumber; otherwise, <c>false</c>.
        /// </value>
        public bool AutoNumber
        {
            get { return _AutoNumber; }
            set
            {
                _AutoNumber = value;
                if (value)
                {
                    _GeneratePk = false;
                }
            }
        }
        /// <summary>
        /// Gets or sets a value indicating whether [generate pk].
        /// </summary>
        /// <value>
        ///   <c>true</c> if [generate pk]; otherwise, <c>false</c>.
        /// </value>
        public bool GeneratePK
        {
            get { return _GeneratePk; }
            set
            {
                _GeneratePk = value;
                if (value)
                {
                    _AutoNumber = false;
                }
            }
        }

    }
}
