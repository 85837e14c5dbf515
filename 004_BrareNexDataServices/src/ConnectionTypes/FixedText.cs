/*
 * Describes a fixed-width text file connection. The file path lives in ConnectionString, while
 * DataSource packs three tab-separated items: comma-separated column names, comma-separated column
 * widths and a 1/0 header flag. Each property reads its item by position. Each setter rebuilds the
 * whole string from its new value and the other two current values, so they can be set in any
 * order. GetColumnNames and GetColumnLengths split the stored lists back into arrays, and
 * GetProvider hands the object to the Text data source.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using BrareNex.Libraries;
using BrareNex.Common.Extensions;


namespace BrareNex.DataServices.ConnectionTypes
{
    [Serializable]
    public class FixedText : dbConnectionBase
    {

        //==================================================================
        //Internal properties to keep descriminator clean
        //==================================================================
        new const BrareNex.Libraries.DataSourceTypeEnum BaseType = DataSourceTypeEnum.FixedText;

        //datasource type enum
        public override BrareNex.Libraries.DataSourceTypeEnum ConnectionType
        {
            get => base.ConnectionType;
            // The assigned value is ignored and FixedText is always stored.
            set => base.ConnectionType = DataSourceTypeEnum.FixedText;
        }

        protected override bool IsStrongTyped => true;

        public override DataSourceBase GetProvider()
        {
            return new BrareNex.DataServices.DataSources.Text(this);
        }

        protected override string ConnectionTypeText => "Fixed Text File";

        //
        //==================================================================
        //Serializable class properties
        //==================================================================
        public string Filename
        {
            get => ConnectionString;
            set => ConnectionString = value;
        }
        public string ColumnNames
        {
            get => GetDataSourceItem(0);
            set => SetDataSource(value, ColumnLengths, HasHeaderRow);
        }
        public string ColumnLengths 
        { 
            get => GetDataSourceItem(1);
            set => SetDataSource(ColumnNames, value, HasHeaderRow);
        }
        public bool HasHeaderRow
        {
            // The third item is converted by the ToInt extension with 0 passed, and any nonzero
            // result counts as true.
            get => Convert.ToBoolean((GetDataSourceItem(2)).ToInt(0));
            set => SetDataSource(ColumnNames, ColumnLengths, value);
        }

        private void SetDataSource(string Names, string Lengths, bool HeaderRow)
        {
            // For example, names Id,Name with lengths 5,20 and a header row give
            // Id,Name<tab>5,20<tab>1.
            DataSource = $"{Names}{"\t"}{Lengths}{"\t"}{(HeaderRow.ToValue("1","0"))}";
        }

        private string GetDataSourceItem(int Index)
        {
            // A short or empty DataSource yields an empty string for each missing position rather
            // than an error.
            Object[] os = DataSource.Split('\t');
            if (os.Length >= Index + 1)
                return (string)os[Index];
            return "";
        }
        //
        //==================================================================
        //Constructor Functions
        //==================================================================
        public FixedText(string Filename="", string Options="") : base(DataSourceTypeEnum.FixedText, Filename, Options)
        {
        }

        public FixedText(BrareNex.Libraries.dbConnectionBase Source) : this(Source.ConnectionString, Source.DataSource)
        {
        }

        /// <summary>
        /// Chains with empty options and then sets each item. Every setter reads the other two
        /// items back first, so earlier assignments survive the later ones.
        /// </summary>
        public FixedText(string Filename, string ColNames, string ColLengths, bool HasHeader) : this(Filename, "")
        {
            ColumnNames = ColNames;
            ColumnLengths= ColLengths;
            HasHeaderRow = HasHeader;
        }

        public FixedText(string Filename, string[] ColNames, int[] ColLengths, bool HasHeader) : this(Filename, "")
        {
            // Both arrays are joined with commas so that GetColumnNames and GetColumnLengths can
            // split them back apart.
            ColumnNames = ColNames.ToString(",");
            ColumnLengths = ColLengths.ToString(",","");
            HasHeaderRow = HasHeader;
        }
        //
        //==================================================================
        //public Functions and Get Methods
        //==================================================================
        public string [] GetColumnNames()
        {
            // An empty ColumnNames gives a one-item array holding an empty string.
            return ColumnNames.Split(new[] {','});
        }

        public int[] GetColumnLengths()
        {
            var L1 = new List<string>(ColumnLengths.Split(new[] { ',' })); 
            // Each comma piece is converted with ToInt(0, false), so the result has one entry per
            // piece, in order.
            return (from item in L1
                    select item.ToInt(0,false)
                   ).ToArray();
        }


    }
    //
}
