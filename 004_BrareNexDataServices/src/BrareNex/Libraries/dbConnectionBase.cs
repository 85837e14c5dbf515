/*
 * Holds a connection description (a source type, a connection string and a data source name) and
 * converts it into a type-specific object that supplies the provider doing the data work. The data
 * methods such as GetDataTable all go through GetProvider, which converts this object with
 * ToStrongType and asks the converted object for its provider. ToOneString and FromOneString pack
 * the three fields into one delimited string and back, and NewFromOneString parses and converts in
 * one step. ToString uses the same conversion before building a display label.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using System.IO;
using System.Text;
using BrareNex.Common.Extensions;
using BrareNex.DataServices;
using BrareNex.DataServices.ConnectionTypes;

namespace BrareNex.Libraries
{
    [Serializable]
    public class dbConnectionBase
    {
        /// <summary>
        /// True for the types whose connection string is a file path. ToString uses it to shorten
        /// the path to the file name.
        /// </summary>
        public bool IsFilename => ConnectionType.IsIn(DataSourceTypeEnum.Access, DataSourceTypeEnum.Csv, DataSourceTypeEnum.Excel, DataSourceTypeEnum.FixedText, DataSourceTypeEnum.Json, DataSourceTypeEnum.SqlScript, DataSourceTypeEnum.XML);

        public bool IsEmpty => ConnectionString == "";

        public virtual DataSourceTypeEnum ConnectionType { get; set; } = DataSourceTypeEnum.SqlServer;

        public string ConnectionString { get; set; } = "";

        public string DataSource { get; set; } = "";

        /// <summary>
        /// When true, ToStrongType returns the object unchanged, and GetProvider and ToString stop
        /// delegating, which ends their recursion.
        /// </summary>
        protected virtual bool IsStrongTyped { get; } = false;



        public dbConnectionBase()
        {
        }
        public dbConnectionBase(DataSourceTypeEnum Source, string cnStr = "", string ObjectName = "")
        {
            ConnectionType = Source;
            ConnectionString = cnStr;
            DataSource = ObjectName;
        }
        /// <summary>
        /// Copies the three fields from another instance; the As* methods pass this object to the
        /// typed constructors.
        /// </summary>
        public dbConnectionBase(dbConnectionBase Source) : this(Source.ConnectionType, Source.ConnectionString, Source.DataSource)
        {
        }

        public string ToOneString(string FieldSep = "\r\n")
        {
            // Writes the type as its numeric byte value, then the connection string, then the data
            // source, with FieldSep between each pair.
            return $"{((byte)ConnectionType)}{FieldSep}{ConnectionString}{FieldSep}{DataSource}";
        }
        public bool FromOneString(string Source, string FieldSep = "\r\n")
        {

            // StringSplitOptions.None keeps empty fields, so an empty connection string still
            // yields three parts.
            string[] parts = Source.Split(new string[] { FieldSep }, StringSplitOptions.None);
            if (parts.Length < 3)
                return false;
            try
            {
                // Convert.ToByte throws on non-numeric or out-of-range text; the catch below turns
                // that into false.
                this.ConnectionType = (DataSourceTypeEnum)Convert.ToByte(parts[0]);
                this.ConnectionString = parts[1];
                this.DataSource = parts[2];
                // If the data source itself contained the separator, every part from index 2
                // onward is joined back together with line breaks.
                if (parts.Length > 3)
                {
                    StringBuilder sb = new StringBuilder();
                    for (int i = 2; i <= parts.Length - 1; i++)
                    {
                        sb.AppendLine(parts[i]);
                    }
                    this.DataSource = sb.ToString();
                }
                return true;
            }
            catch (Exception)
            {
                return false;
            }
        }
        public static dbConnectionBase NewFromOneString(string Source, string FieldSep = "\r\n")
        {

            dbConnectionBase p = new dbConnectionBase();
            // On a parse failure, the base object is returned as it stands, with default or partly
            // set fields, rather than null.
            if (!p.FromOneString(Source, FieldSep))
                return p;
            else
                return p.ToStrongType();
        }


        public DataSet GetDataSet()
        {
            return GetProvider().GetDataSet(this);
        }

        public DataTable GetDataTable()
        {
            return GetProvider().GetDataTable(this);
        }

        public List<string> GetFieldNames()
        {
            return GetProvider().ListFieldNames(this);
        }

        public List<string> ListDataSources()
        {
            return GetProvider().ListDataSources(this);
        }

        public DbConnection CreateConnection()
        {
            return GetProvider().CreateConnection(this);
        }

        public virtual DataSourceBase GetProvider()
        {
            // Delegates only when this object is not already strong-typed and the conversion
            // produced a different object. Otherwise it returns null, for example for a type that
            // ToStrongType does not map.
            dbConnectionBase strong = ToStrongType();
            if (!IsStrongTyped && !ReferenceEquals(strong, this))
                return strong.GetProvider();
            else
                return null;
        }

        protected virtual string ConnectionTypeText => ConnectionType.ToString();

        /// <summary>
        /// Each mapped type gets a new typed object built from this one; an unmapped type returns
        /// this same instance.
        /// </summary>
        public dbConnectionBase ToStrongType()
        {
            if (IsStrongTyped)
                return this;

            switch (ConnectionType)
            {
                case DataSourceTypeEnum.SqlServer:
                    return this.AsSqlServer();

                case DataSourceTypeEnum.Excel:
                    return this.AsExcel();

                case DataSourceTypeEnum.XML:
                    return this.AsXML();

                case DataSourceTypeEnum.SqlScript:
                    return this.AsSqlScript();

                case DataSourceTypeEnum.Json:
                    return this.AsJson();

                case DataSourceTypeEnum.Csv:
                    return this.AsCsv();
                case DataSourceTypeEnum.FixedText:
                    return this.AsFixedText();
                case DataSourceTypeEnum.OleDB:
                    return this.AsOleDB();
                case DataSourceTypeEnum.Access:
                    return this.AsAccess();
                case DataSourceTypeEnum.ODBC:
                    return this.AsODBC();
                default:
                    return this;
            }


        }

        public SqlServer AsSqlServer()
        {
            return new SqlServer(this);
        }

        public Excel AsExcel()
        {
            return new Excel(this);
        }

        public XML AsXML()
        {
            return new XML(this);
        }

        public SqlScript AsSqlScript()
        {
            return new SqlScript(this);
        }

        public Json AsJson()
        {
            return new Json(this);
        }

        public Csv AsCsv()
        {
            return new Csv(this);
        }

        public FixedText AsFixedText()
        {
            return new FixedText(this);
        }

        public OleDB AsOleDB()
        {
            return new OleDB(this);
        }

        public Access AsAccess()
        {
            return new Access(this);
        }

        public ODBC AsODBC()
        {
            return new ODBC(this);
        }

        public override string ToString()
        {
            // Uses the same delegation as GetProvider, so the label comes from the typed object's
            // ConnectionTypeText.
            dbConnectionBase strongForm = ToStrongType();
            if (!IsStrongTyped && !ReferenceEquals(strongForm, this))
                return strongForm.ToString();

            string con = ConnectionString;
            // For file-based types the label shows only the file name, so C:\data\a.csv becomes
            // a.csv, and only when the file exists.
            if (IsFilename && System.IO.File.Exists(con))
                con = Path.GetFileName(con);

            // By this point ToStrongType returns this object itself, so its own ConnectionTypeText
            // is used.
            return $"{ToStrongType().ConnectionTypeText} - [{con}]";
        }
    }
}
