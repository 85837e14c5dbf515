/*
 * Describes an XML dataset connection. The file path is kept in ConnectionString and the table
 * name in DataSource. GetProvider hands the object to the XML data source, which does the reading.
 * The ConnectionType setter always stores XML, whatever value it is given.
 */
using System;
using System.Data;
using System.Data.OleDb;


using Syncfusion.XlsIO;
using Syncfusion.XlsIO.Implementation;

using BrareNex.Libraries;

namespace BrareNex.DataServices.ConnectionTypes
{
    [Serializable]
    public class XML : dbConnectionBase
    {


        //==================================================================
        //Internal properties to keep descriminator clean
        //==================================================================
        new const BrareNex.Libraries.DataSourceTypeEnum BaseType = DataSourceTypeEnum.XML;

        //datasource type enum
        public override BrareNex.Libraries.DataSourceTypeEnum ConnectionType
        {
            get => base.ConnectionType;
            set => base.ConnectionType = DataSourceTypeEnum.XML;
        }

        protected override bool IsStrongTyped => true;

        public override DataSourceBase GetProvider()
        {
            return new BrareNex.DataServices.DataSources.XML(this);
        }

        protected override string ConnectionTypeText => "XML DataSet";

        //
        //==================================================================
        //Serializable class properties
        //==================================================================
        public string Filename
        {
            get => ConnectionString;
            set => ConnectionString = value;
        }
        /// <summary>
        /// Tablename shares its storage with DataSource and names which table of the dataset is
        /// used.
        /// </summary>
        public string Tablename
        {
            get => DataSource;
            set => DataSource = value;
        }
        //
        //==================================================================
        //Constructor Functions
        //==================================================================
        public XML(string Filename = "", string Tablename = "") : base(DataSourceTypeEnum.XML, Filename, Tablename)
        {
        }

        /// <summary>
        /// Copies the path and table name from any connection type, which allows converting between
        /// types.
        /// </summary>
        public XML(BrareNex.Libraries.dbConnectionBase Source) : this(Source.ConnectionString, Source.DataSource)
        {
        }
    }
}
