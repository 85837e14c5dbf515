// Stand-in for Syncfusion XlsIO (not served by any registry): engine, workbooks and worksheets, handing the work on to EPPlus.
using System;
using System.Collections.Generic;
using System.IO;
using OfficeOpenXml;

namespace Syncfusion.XlsIO
{
    public class ExcelEngine : IDisposable
    {
        private readonly Application _app = new Application();
        public bool ThrowNotSavedOnDestroy { get; set; } = true;
        public IApplication Excel => _app;

        /// <summary>
        /// ThrowNotSavedOnDestroy is never read. Dispose closes every tracked workbook without
        /// saving and throws nothing, whereas Syncfusion throws on disposal when the flag is set
        /// and a workbook is unsaved.
        /// </summary>
        public void Dispose() { _app.Workbooks.CloseAll(); }
    }

    public interface IApplication
    {
        Workbooks Workbooks { get; }
        /// <summary>Zip level of the saved packages.</summary>
        Syncfusion.Compression.CompressionLevel CompressionLevel { get; set; }
    }

    internal class Application : IApplication
    {
        public Application() { Workbooks = new Workbooks(this); }
        public Workbooks Workbooks { get; }
        public Syncfusion.Compression.CompressionLevel CompressionLevel { get; set; } = Syncfusion.Compression.CompressionLevel.Normal;
    }

    public class Workbooks
    {
        private readonly List<Workbook> _open = new List<Workbook>();
        private readonly Application _app;
        internal Workbooks(Application app) { _app = app; }

        public IWorkbook Open(Stream Source, ExcelOpenType OpenType, ExcelVersion Version)
        {
            var wb = Track(new Workbook(new ExcelPackage(Source)));
            wb.Version = Version;
            return wb;
        }

        public IWorkbook Open(string Filename, ExcelVersion Version)
        {
            var wb = Open(Filename, ExcelParseOptions.Default);
            wb.Version = Version;
            return wb;
        }

        public IWorkbook Open(string Filename, ExcelParseOptions Options)
        {
            if (!File.Exists(Filename)) throw new FileNotFoundException("Workbook not found", Filename);
            return Track(new Workbook(new ExcelPackage(new FileInfo(Filename))));
        }

        public IWorkbook Create(string[] SheetNames)
        {
            var p = new ExcelPackage();
            foreach (var n in SheetNames) p.Workbook.Worksheets.Add(n);
            return Track(new Workbook(p));
        }

        public IWorkbook Create(int SheetCount)
        {
            var names = new string[SheetCount];
            for (int i = 0; i < SheetCount; i++) names[i] = "Sheet" + (i + 1);
            return Create(names);
        }

        private Workbook Track(Workbook wb) { wb.App = _app; _open.Add(wb); return wb; }

        internal void CloseAll()
        {
            foreach (var wb in _open) wb.Close(false);
            _open.Clear();
        }
    }

    public interface IWorkbook
    {
        Worksheets Worksheets { get; }
        ExcelVersion Version { get; set; }
        void Save();
        void SaveAs(string Filename);
        void SaveAs(string Filename, ExcelSaveType SaveType);
        void SaveAs(Stream Target, ExcelSaveType SaveType);
        void Close(bool SaveChanges);
    }

    internal class Workbook : IWorkbook
    {
        private ExcelPackage _pkg;
        public Worksheets Worksheets { get; }
        public ExcelVersion Version { get; set; } = ExcelVersion.Excel2013;

        public Workbook(ExcelPackage pkg) { _pkg = pkg; Worksheets = new Worksheets(pkg); }

        internal Application App;

        private ExcelPackage Pkg
        {
            get { if (App != null) _pkg.Compression = (OfficeOpenXml.CompressionLevel)(int)App.CompressionLevel; return _pkg; }
        }

        /// <summary>
        /// Version is not used when writing, so the package is always saved as .xlsx. Syncfusion
        /// writes the binary .xls format when Version is Excel97to2003.
        /// </summary>
        public void Save() { Pkg.Save(); }
        public void SaveAs(string Filename) { Pkg.SaveAs(new FileInfo(Filename)); }
        public void SaveAs(string Filename, ExcelSaveType SaveType) { SaveAs(Filename); }
        public void SaveAs(Stream Target, ExcelSaveType SaveType) { Pkg.SaveAs(Target); }

        public void Close(bool SaveChanges)
        {
            if (_pkg == null) return;
            if (SaveChanges) _pkg.Save();
            _pkg.Dispose();
            _pkg = null;
        }
    }

    public class Worksheets
    {
        private readonly ExcelPackage _pkg;
        private readonly Dictionary<ExcelWorksheet, Worksheet> _wrapped = new Dictionary<ExcelWorksheet, Worksheet>();
        internal Worksheets(ExcelPackage pkg) { _pkg = pkg; }

        public int Count => _pkg.Workbook.Worksheets.Count;

        /// <summary>0-based position in the workbook.</summary>
        public IWorksheet this[int Index]
        {
            get
            {
                int i = 0;
                foreach (var ws in _pkg.Workbook.Worksheets) if (i++ == Index) return Wrap(ws);
                throw new ArgumentOutOfRangeException(nameof(Index));
            }
        }

        /// <summary>By name, ignoring case; null when the workbook has no such sheet.</summary>
        public IWorksheet this[string Name]
        {
            get
            {
                foreach (var ws in _pkg.Workbook.Worksheets)
                    if (string.Equals(ws.Name, Name, StringComparison.OrdinalIgnoreCase)) return Wrap(ws);
                return null;
            }
        }

        /// <summary>Adds a sheet of that name after the others.</summary>
        public IWorksheet Create(string Name) => Wrap(_pkg.Workbook.Worksheets.Add(Name));

        private Worksheet Wrap(ExcelWorksheet ws)
        {
            if (!_wrapped.TryGetValue(ws, out var w)) _wrapped[ws] = w = new Worksheet(ws);
            return w;
        }
    }
}
