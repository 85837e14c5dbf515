/*
 * Reads a fixed-width text file into a single DataTable of string columns, using the column names
 * and widths from the FixedText connection settings. GetDataTable checks that widths are
 * configured and names the table after the file. LoadFromFile reads the optional header and every
 * data line, and ProcessLine cuts each line into trimmed fields by width. GetDataSet wraps that
 * one table in a DataSet.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using BrareNex.DataServices.ConnectionTypes;
using BrareNex.Libraries;

// ReSharper disable once CheckNamespace

namespace BrareNex.DataServices.DataSources
{
    public class Text : DataSourceBase
    {
        public Text(dbConnectionBase cnSrc) : base(cnSrc) { }

        public override string FileFilter { get; } = "Text Files|*.txt;*.csv;*.prn|All Files|*.*";

        public override DataTable GetDataTable(dbConnectionBase Source)
        {
            // A zero total width means no columns could be sliced, so the load is refused up
            // front.
            if (Source.AsFixedText().GetColumnLengths().Sum() == 0) 
                throw new Exception("Data source not properly configured (Column Widths missing)");

            var Tbl = new DataTable(Path.GetFileNameWithoutExtension(Source.ConnectionString));

            LoadFromFile(Source.AsFixedText(), Tbl);

            return Tbl;
        }

        public override DataSet GetDataSet(dbConnectionBase Source)
        {
            var ds = new DataSet(Path.GetFileNameWithoutExtension(Source.ConnectionString));

            ds.Tables.Add(GetDataTable(Source));

            return ds;
        }

        private void LoadFromFile(FixedText cn, DataTable Tbl, bool ReturnBlanksAsNulls = false)
        {
            var FieldNames = cn.GetColumnNames().ToList();
            
            StreamReader r = null;
            try  
            {
                // RecordLength is the full expected line width; ProcessLine uses it to drop lines
                // that are too short.
                var RecordLength = cn.GetColumnLengths().Sum();
                var Fields = new List<int>(cn.GetColumnLengths());
                
                r = new StreamReader(cn.Filename);
                if (r.Peek() == -1) throw new Exception("Text file is empty and does not contain any data");

                var strLine = "";
                List<string> arrHeader = null;

                // The header line is consumed here, so the data loop below starts after it;
                // without a header row the first line is data.
                if (cn.HasHeaderRow)
                {
                    while(strLine == "") strLine = r.ReadLine();    //If first line is empty, keep reading until a header is found
                    arrHeader = ProcessLine(strLine, cn.AsFixedText(), Fields, RecordLength);
                }

                for (var j = 0; j <= FieldNames.Count - 1; j++)
                {
                    // Names resolve in order: configured name, else the header text at the same
                    // position, else "Column_j"; a name present more than once gets "_j" appended.
                    // Example: names ["Id","Code","Code"] give Id, Code_1, Code, since the second
                    // "Code" no longer has a twin when its turn comes.
                    if (FieldNames[j].Trim() == "" && arrHeader != null && arrHeader.Count > j) FieldNames[j] = arrHeader[j];
                    if (FieldNames[j] == "") FieldNames[j] = "Column_" + j.ToString().Trim();
                    if (FieldNames.Count(f => f == FieldNames[j]) > 1) FieldNames[j] += "_" + j.ToString().Trim();
                    Tbl.Columns.Add(FieldNames[j], typeof(string));
                }

                while (r.Peek() != -1)
                {
                    strLine = r.ReadLine();
                    var FormatedRow = ProcessLine(strLine, cn, Fields, RecordLength).ToObjectList(ReturnBlanksAsNulls);
                    // Blank or too-short lines come back as empty lists and are skipped, so they
                    // add no rows.
                    if (FormatedRow.Count > 0) Tbl.Rows.Add(FormatedRow.ToArray());
                }
            }
            catch (Exception ex)
            {
                throw ex;
            }
            finally
            {
                if (r != null)
                {
                    r.Close();
                    r.Dispose();
                }
                r = null;
            }
        }
        private List<string> ProcessLine(string strLine, FixedText cn, List<int> Fields, int RecordLength)
        {
            // Empty input or no widths yields an empty list, which the caller treats as no row.
            if (strLine.Trim().Length == 0 || Fields.Count == 0) return new List<string>();
            else if (strLine.Length < RecordLength && strLine.Length / (decimal)RecordLength * 100 < 90) return new List<string>();

            var result = new List<string>();
            var n = 0;

            for (var j = 0; j <= Fields.Count - 1; j++)
            {
                var strField = "";
                
                // n tracks the next unread character; a field that runs past the end takes what is
                // left, and fields wholly beyond it come back empty.
                if (n > strLine.Length) strField = "";
                else if (n + Fields[j] > strLine.Length) strField = strLine.Substring(n);
                else strField = strLine.Substring(n, Fields[j]);
                
                n += strField.Length;
                result.Add(strField.Trim());
            }

            return result;
        }

        /// <summary>
        /// Returns only the configured names, not those filled in from a header or generated while
        /// loading.
        /// </summary>
        public override List<string> ListFieldNames(dbConnectionBase Source)
        {
            return Source.AsFixedText().GetColumnNames().ToList();
        }
    }
}
