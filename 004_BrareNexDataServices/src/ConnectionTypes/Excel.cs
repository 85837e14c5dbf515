/*
 * Describes an Excel workbook connection by mapping the file path onto ConnectionString and the
 * worksheet name onto DataSource. GetProvider hands the object to the Excel data source, which
 * does the reading. The ConnectionType setter always stores Excel, whatever value it is given.
 */
using BrareNex.Libraries;

namespace BrareNex.DataServices.ConnectionTypes
{
    [System.Serializable]
    public class Excel: dbConnectionBase
    {

        //==================================================================
        //internal properties to keep descriminator clean
        //==================================================================
        new const BrareNex.Libraries.DataSourceTypeEnum BaseType = DataSourceTypeEnum.Excel;

        //datasource type enum
        public override BrareNex.Libraries.DataSourceTypeEnum ConnectionType
        {
            get => base.ConnectionType;
            set => base.ConnectionType = DataSourceTypeEnum.Excel;
        }

        protected override bool IsStrongTyped => true;

        public override DataSourceBase GetProvider()
        {
            return new BrareNex.DataServices.DataSources.Excel(this);
        }

        protected override string ConnectionTypeText => "Excel Workbook";

        //
        //==================================================================
        //class properties
        //==================================================================
        public string Filename
        {
            get => ConnectionString;
            set => ConnectionString = value;
        }

        /// <summary>
        /// Worksheet is only another name for DataSource, so setting one changes the other.
        /// </summary>
        public string Worksheet
        {
            get => DataSource;
            set => DataSource = value;
        }
        //
        //==================================================================
        //Constructor Functions
        //==================================================================
        public Excel(string Filename = "", string WorksheetName = "") : base(DataSourceTypeEnum.Excel, Filename, WorksheetName)
        {
        }

        /// <summary>
        /// Takes ConnectionString as the file name and DataSource as the worksheet from any other
        /// connection type.
        /// </summary>
        public Excel(BrareNex.Libraries.dbConnectionBase Source) : this(Source.ConnectionString, Source.DataSource)
        {
        }
    }
}
