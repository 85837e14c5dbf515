// Stand-in for Syncfusion DocIO: a Word document of sections, paragraphs and tables, saved as .docx by DocumentFormat.OpenXml.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using DocumentFormat.OpenXml;
using DocumentFormat.OpenXml.Packaging;
using W = DocumentFormat.OpenXml.Wordprocessing;

namespace Syncfusion.DocIO
{
    /// <summary>
    /// Only Docx is defined, and both Save overloads ignore the format and always write .docx;
    /// DocIO's FormatType also names Doc, Rtf, Html and other formats.
    /// </summary>
    public enum FormatType { Docx }
}

namespace Syncfusion.DocIO.DLS
{
    /// <summary>
    /// Unlike DocIO's WordDocument, this class has no Close or Dispose.
    /// </summary>
    public class WordDocument
    {
        public List<WSection> Sections { get; } = new List<WSection>();

        public WSection AddSection()
        {
            var s = new WSection();
            Sections.Add(s);
            return s;
        }

        public void Save(string fileName, FormatType format)
        {
            using (var fs = new FileStream(fileName, FileMode.Create, FileAccess.ReadWrite))
                Save(fs, format);
        }

        public void Save(Stream stream, FormatType format)
        {
            using (var doc = WordprocessingDocument.Create(stream, WordprocessingDocumentType.Document))
            {
                var main = doc.AddMainDocumentPart();
                var body = new W.Body();
                foreach (var s in Sections) s.Body.WriteTo(body);
                main.Document = new W.Document(body);
                main.Document.Save();
            }
        }
    }

    public class WSection
    {
        public WTextBody Body { get; } = new WTextBody();
    }

    public class WTextBody
    {
        internal readonly List<object> Items = new List<object>();

        public WParagraph AddParagraph()
        {
            var p = new WParagraph();
            Items.Add(p);
            return p;
        }

        public WTable AddTable()
        {
            var t = new WTable();
            Items.Add(t);
            return t;
        }

        internal void WriteTo(OpenXmlCompositeElement target)
        {
            foreach (var item in Items)
            {
                if (item is WParagraph p) target.AppendChild(p.ToOpenXml());
                else target.AppendChild(((WTable)item).ToOpenXml());
            }
        }
    }

    public class WParagraph
    {
        internal readonly List<WTextRange> Ranges = new List<WTextRange>();

        /// <summary>
        /// Text can only be read here, while DocIO's WParagraph.Text can also be set.
        /// </summary>
        public string Text => string.Concat(Ranges.Select(r => r.Text));

        public WTextRange AppendText(string text)
        {
            var r = new WTextRange { Text = text ?? "" };
            Ranges.Add(r);
            return r;
        }

        internal W.Paragraph ToOpenXml()
        {
            var p = new W.Paragraph();
            foreach (var r in Ranges)
                p.AppendChild(new W.Run(new W.Text(r.Text) { Space = SpaceProcessingModeValues.Preserve }));
            return p;
        }
    }

    /// <summary>
    /// A range keeps only its text, so no character formatting reaches the saved file; DocIO's
    /// WTextRange also carries a CharacterFormat.
    /// </summary>
    public class WTextRange
    {
        public string Text { get; set; } = "";
    }

    public class WTable
    {
        public List<WTableRow> Rows { get; } = new List<WTableRow>();

        /// <summary>Replaces the rows by a grid of empty cells.</summary>
        public void ResetCells(int rows, int columns)
        {
            Rows.Clear();
            for (int r = 0; r < rows; r++)
            {
                var row = new WTableRow();
                for (int c = 0; c < columns; c++) row.Cells.Add(new WTableCell());
                Rows.Add(row);
            }
        }

        /// <summary>Adds a row with as many cells as the last row (one if there is none); isCopyFormat copies the cell widths.</summary>
        public WTableRow AddRow(bool isCopyFormat, bool autoMerge)
        {
            var last = Rows.LastOrDefault();
            var row = new WTableRow();
            int count = last == null ? 1 : last.Cells.Count;
            for (int c = 0; c < count; c++)
                row.Cells.Add(new WTableCell { Width = isCopyFormat && last != null ? last.Cells[c].Width : 0f });
            Rows.Add(row);
            return row;
        }

        internal W.Table ToOpenXml()
        {
            var t = new W.Table(new W.TableProperties(new W.TableBorders(
                new W.TopBorder { Val = W.BorderValues.Single, Size = 4 }, new W.BottomBorder { Val = W.BorderValues.Single, Size = 4 },
                new W.LeftBorder { Val = W.BorderValues.Single, Size = 4 }, new W.RightBorder { Val = W.BorderValues.Single, Size = 4 },
                new W.InsideHorizontalBorder { Val = W.BorderValues.Single, Size = 4 }, new W.InsideVerticalBorder { Val = W.BorderValues.Single, Size = 4 })));
            foreach (var row in Rows)
            {
                var tr = new W.TableRow();
                foreach (var cell in row.Cells)
                {
                    var tc = new W.TableCell();
                    // Widths are in points; Word counts twentieths of a point.
                    if (cell.Width > 0)
                        tc.AppendChild(new W.TableCellProperties(new W.TableCellWidth { Type = W.TableWidthUnitValues.Dxa, Width = ((int)(cell.Width * 20)).ToString() }));
                    cell.WriteTo(tc);
                    // A cell must end with a paragraph.
                    if (!(tc.LastChild is W.Paragraph)) tc.AppendChild(new W.Paragraph());
                    tr.AppendChild(tc);
                }
                t.AppendChild(tr);
            }
            return t;
        }
    }

    public class WTableRow
    {
        public WCellCollection Cells { get; } = new WCellCollection();
    }

    public class WCellCollection : List<WTableCell> { }

    public class WTableCell : WTextBody
    {
        /// <summary>Cell width in points.</summary>
        public float Width { get; set; }
    }
}
