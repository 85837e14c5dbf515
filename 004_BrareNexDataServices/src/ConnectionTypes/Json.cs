/*
 * Describes a JSON dataset connection. The file path is kept in ConnectionString and the table
 * name in DataSource. GetProvider hands the object to the Json data source, which does the
 * reading. The ConnectionType setter always stores Json, whatever value it is given.
 */
using System;
using BrareNex.Libraries;

namespace BrareNex.DataServices.ConnectionTypes
{
    [Serializable]
    public class Json : dbConnectionBase
    {
        //==================================================================
        //Serializable avaliable internal properties to keep descriminator clean
        //==================================================================
        new const BrareNex.Libraries.DataSourceTypeEnum BaseType = DataSourceTypeEnum.Json;

        //datasource type enum
        public override BrareNex.Libraries.DataSourceTypeEnum ConnectionType
        {
            get => base.ConnectionType;
            set => base.ConnectionType = DataSourceTypeEnum.Json;
        }
        protected override bool IsStrongTyped => true;
        public override DataSourceBase GetProvider()
        {
            return new BrareNex.DataServices.DataSources.Json(this);
        }
        protected override string ConnectionTypeText => "JSON DataSet";
        //
        //==================================================================
        //serializable Class properties
        //==================================================================
        public string Filename
        {
            get => ConnectionString;
            set => ConnectionString = value;
        }
        /// <summary>
        /// Tablename selects which table of the dataset is used; it shares its storage with
        /// DataSource.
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
        public Json(string Filename = "", string Tablename = "") : base(DataSourceTypeEnum.Json, Filename, Tablename)
        {
        }

        /// <summary>
        /// Copies the path and table name from any connection type, which allows converting between
        /// types.
        /// </summary>
        public Json(BrareNex.Libraries.dbConnectionBase Source) : this(Source.ConnectionString, Source.DataSource)
        {
        }
    }
}
