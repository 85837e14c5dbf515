/*
 * Describes a delimited text file connection. ConnectionString holds the file path, and DataSource
 * holds the left quote, separator and right quote joined by double underscores. Delimiters and the
 * static DelimitersFromString decode that text into a three-item array. ListStandardDelimiters
 * offers ready-made values in the same encoding. DetectDelimiters samples a file's first lines to
 * choose an encoding and falls back to a default when it fails. GetProvider hands the object to
 * the Csv data source for reading.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using BrareNex.Libraries;
using BrareNex.Common.Extensions;

namespace BrareNex.DataServices.ConnectionTypes
{
    [Serializable]
    public class Csv : dbConnectionBase
    {

        //==================================================================
        //internal properties to keep descriminator clean
        //==================================================================
        new const BrareNex.Libraries.DataSourceTypeEnum BaseType = DataSourceTypeEnum.Csv;

        //datasource type enum
        public override BrareNex.Libraries.DataSourceTypeEnum ConnectionType
        {
            get => base.ConnectionType;
            // Whatever value is assigned, Csv is stored, so the type stays fixed after loading or
            // copying.
            set => base.ConnectionType = DataSourceTypeEnum.Csv;
        }
        protected override bool IsStrongTyped => true;
        public override DataSourceBase GetProvider()
        {
            return new BrareNex.DataServices.DataSources.Csv(this);
        }
        protected override string ConnectionTypeText => "CSV Delimited File";
        //
        //==================================================================
        //class Serializable properties yo be saved to XML
        //==================================================================
        public string Filename
        {
            get => ConnectionString;
            set => ConnectionString = value;
        }

        //the options are stored as Left__Seperator__Right.  these properties allow for them to be stored
        //and retrieved as an array. Also we need to check for corrupted data and return safe values. the
        //below procedure with  split the options into an array and check that the arru has a least 3 items
        //if it doesn't it moves data around to replace wilth defaults
        public string[] Delimiters
        {
            get
            {
                // A quoted comma form splits into quote, comma, quote. More than three parts are
                // returned unchanged, unlike DelimitersFromString, which replaces them with the
                // comma default.
                string[] Opts = DataSource.Split(new[] { "__" }, StringSplitOptions.None);
                if (Opts.Length < 3)
                {
                    Opts = (new string[] { "",",","" });
                }
                return Opts;
            }
            set
            {
                // This is the inverse of the getter: quote, semicolon, quote is stored as
                // quote__;__quote.
                DataSource = String.Join("__",value);
            }
        }
        //
        //==================================================================
        //Constructor Functions
        //==================================================================
        public Csv(string Filename, string[] Delimiters) : this(Filename, String.Join("__",Delimiters))
        {
        }

        /// <summary>
        /// The base receives the file name as the connection string and the encoded delimiters as
        /// DataSource.
        /// </summary>
        public Csv(string Filename = "", string Delimiters = "") : base(DataSourceTypeEnum.Csv, Filename, Delimiters)
        {
        }

        public Csv(BrareNex.Libraries.dbConnectionBase Source) : this(Source.ConnectionString, Source.DataSource)
        {
        }
        //
        //==================================================================
        //Class Methods or Functions
        //==================================================================
        public static string[] DelimitersFromString(string Combined, string Sep="__")
        {
            // Exactly three parts are read as left, separator and right. A single part is treated
            // as a bare separator, so ; gives {"", ";", ""}, and an empty string gives three empty
            // items. Two parts, or four or more, fall back to a plain comma with no quotes.
            var L1 = Combined.Split(new[] { Sep }, StringSplitOptions.None);
            if (L1.Length == 3) return L1;
            if (L1.Length == 1) return new string[] { "",L1[0],""};
            return new string[] { "", ",", "" };
        }

        public static string  DelimitersToString(string[] Delimiters, string Sep = "__")
        {
            return Delimiters.ToString(Sep);
        }

        public static List<ComboItem> ListStandardDelimiters()
        {
            var L1 = new List<ComboItem>();
            // Each value uses the same double-underscore encoding as DataSource. The quoted forms
            // put a quote in the left and right slots and keep quote-comma-quote as the separator,
            // which matches what DetectDelimiters returns.
            L1.Add(new ComboItem("__,__", "Comma:       Field1,Field2,etc.") { ExtraInfo = "Values in row separated by a single comma" });
            L1.Add(new ComboItem("\"__\",\"__\"", "Comma:       \"Field1\",\"Field2\",etc.\"") { ExtraInfo = "Values enclosed in quotation marks and separated by a single comma" });
            L1.Add(new ComboItem("\"__\", \"__\"", "Comma:       \"Field1\", \"Field2\", etc.\"") { ExtraInfo = "Values enclosed in quotation marks and separated by a comma and space" });
            L1.Add(new ComboItem("__\t__", "Tab:            Field1<tab>Field2<tab>etc.") { ExtraInfo = "Values in row separated by a tab" });
            L1.Add(new ComboItem("__;__", "Semicolon:  Field1;Field2;etc.") { ExtraInfo = "Values in row separated by a semicolon"});
            L1.Add(new ComboItem("__|__", "Pipe:            Field1|Field2|etc.") { ExtraInfo = "Values in row separated by a pipe"});
            return L1;
        }

        public static string[] DetectDelimiters(string Filename, string DefaultIfUnknown = "__,__", bool ThrowException = false, int MinimumFields = 4)
        {
          try
          {
            // A missing file is raised here so that the catch below applies the same
            // ThrowException choice as any other read error.
            if (!System.IO.File.Exists(Filename)) throw new System.IO.FileNotFoundException();
            var Lines = System.IO.File.ReadAllLines(Filename);
            return DetectDelimiters(Lines, DefaultIfUnknown, ThrowException,MinimumFields);
          } catch (Exception)
          {
            // A bare throw keeps the original stack. Otherwise DefaultIfUnknown is decoded, which
            // gives {"", ",", ""} for the default value.
            if (ThrowException) throw;
            return DelimitersFromString(DefaultIfUnknown);
          }
        }

        public static string[] DetectDelimiters(string[] Lines, string DefaultIfUnknown = "__,__", bool ThrowException = false, int MinimumFields = 4)
        {
          try
          {
            // An empty array returns the default. A null array throws inside the try and is
            // handled by the catch.
            if (Lines.Length == 0)
            {
                return DelimitersFromString(DefaultIfUnknown);
            }
            // Order matters because the first full match wins below. The quoted forms come before
            // the plain comma, since a quoted line also splits on a bare comma.
            var L1 = new List<string>(new[] { "\t", "\", \"", "\",\"", "|", ";", "," });
            var Counts = new[] { 0, 0, 0, 0, 0, 0 };
            // Only the first five lines are sampled. A candidate scores on a line when splitting
            // yields at least MinimumFields pieces, so the default of 4 needs the separator three
            // times.
            var LMax = (Lines.Length > 5 ? 5 : Lines.Length);
            for (var i = 0; i < LMax; i++)
            {
                if (Lines[i].Trim() != "")
                {
                 for (var j = 0; j <= L1.Count - 1; j++)
                    {
                        if (Lines[i].Split(new[] { L1[j] }, StringSplitOptions.None).Length >= MinimumFields)
                        {
                            Counts[j] += 1;
                        }
                    }
                }
            }

            //find a type that had a count of fields equal to the numbter of loops we did.
            string DelimiterType = ",";
            for (var j = 0; j <= L1.Count - 1; j++)
            {
                // A candidate wins only if it scored on all LMax sampled lines. If none did, the
                // plain comma is used rather than DefaultIfUnknown.
                if (Counts[j] == LMax)
                {
                    DelimiterType = L1[j];
                    break;
                }
            }
            // Quoted separators get quote slots, so quote-comma-quote decodes to quote,
            // quote-comma-quote, quote. Other separators decode with empty slots, so a pipe gives
            // {"", "|", ""}.
            if (DelimiterType.Contains("\""))
            {
                return DelimitersFromString("\"__" + DelimiterType + "__\"");
            }
            return DelimitersFromString("__" + DelimiterType + "__");
          } catch (Exception)
          {
            if (ThrowException) throw;
            return DelimitersFromString(DefaultIfUnknown);
          }
        }
        //
    }
}
