// Stand-in for VBReport 8's CellReport (namespace AdvanceSoftware.VBReport8): fills a copy of an
// Excel template workbook page by page through ClosedXML, saves it as .xlsx at Report.End and
// hands the pages on through GetDocument. Only the members that the parts call.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Linq;
using AdvanceSoftware.Hobiken;
using ClosedXML.Excel;

namespace AdvanceSoftware.VBReport8
{
    public enum BorderStyle { Thin, Hair }
    public enum xlColor { Black }

    /// <summary>A failure while filling the report; GetException() tells what failed.</summary>
    public class ReportErrorEventArgs : ErrorEventArgs
    {
        internal ReportErrorEventArgs(Exception ex) : base(ex) { }
    }

    /// <summary>Fills templates: cells are named by marker texts ("**name") placed in the template
    /// sheet, or by A1 references; Pos takes 0-based column/row numbers (A1 = 0, 0).</summary>
    public class CellReport : Component
    {
        readonly Dictionary<string, ReportDocument> docs = new Dictionary<string, ReportDocument>();
        readonly List<string> pages = new List<string>();
        XLWorkbook wb;
        string docName, outPath;
        string[] templates;
        internal IXLWorksheet page;
        Dictionary<string, IXLAddress> markers;
        internal HashSet<string> written;
        int copiedCol;

        public CellReport() { Report = new ReportControl(this); Page = new PageControl(this); PDF = new PdfSettings(); }
        public CellReport(IContainer container) : this() { container.Add(this); }

        /// <summary>Path of the template workbook.</summary>
        public string FileName { get; set; }
        public ReportControl Report { get; }
        public PageControl Page { get; }
        public PdfSettings PDF { get; }
        public event EventHandler<ReportErrorEventArgs> Error;

        /// <summary>The cell at marker "**name" moved by (x columns, y rows), or an A1 cell/range moved so.</summary>
        public CellRange Cell(string name, int x = 0, int y = 0)
        {
            if (page == null) return Fail("ページが開始されていません: " + name);
            IXLAddress a1, a2;
            if (name.StartsWith("**"))
            {
                if (!markers.TryGetValue(name, out a1)) return Fail("セル名がテンプレートにありません: " + name);
                a2 = a1;
            }
            else
            {
                var r = page.Range(name);
                a1 = r.RangeAddress.FirstAddress; a2 = r.RangeAddress.LastAddress;
            }
            return new CellRange(this, page.Range(a1.RowNumber + y, a1.ColumnNumber + x, a2.RowNumber + y, a2.ColumnNumber + x));
        }

        /// <summary>The range from (col1, row1) to (col2, row2), 0-based.</summary>
        public CellRange Pos(int col1, int row1, int col2, int row2) =>
            page == null ? Fail("ページが開始されていません") : new CellRange(this, page.Range(row1 + 1, col1 + 1, row2 + 1, col2 + 1));

        /// <summary>Remembers a 0-based column of the page for ColumnPaste.</summary>
        public void ColumnCopy(int col) => copiedCol = col;

        /// <summary>Copies the remembered column (values, styles, width) onto a 0-based column.</summary>
        public void ColumnPaste(int col)
        {
            if (page == null) { Fail("ページが開始されていません"); return; }
            if (col == copiedCol) return;
            page.Column(copiedCol + 1).CopyTo(page.Column(col + 1));
            page.Column(col + 1).Width = page.Column(copiedCol + 1).Width;
        }

        /// <summary>The document that Report.End made under this name.</summary>
        public ReportDocument GetDocument(string name)
        {
            if (docs.TryGetValue(name, out var d)) return d;
            Fail("帳票がありません: " + name);
            return null;
        }

        CellRange Fail(string msg)
        {
            var e = new ReportErrorEventArgs(new InvalidOperationException(msg));
            if (Error == null) throw e.GetException();
            Error(this, e);
            return new CellRange(this, null);
        }

        internal void StartReport(string name)
        {
            wb?.Dispose();
            var path = Path.DirectorySeparatorChar == '/' ? FileName.Replace('\\', '/') : FileName;
            wb = new XLWorkbook(path);
            templates = wb.Worksheets.Select(w => w.Name).ToArray();
            pages.Clear(); page = null; outPath = null; docName = name;
        }

        internal void ToFile()
        {
            var dir = Path.Combine(Path.GetTempPath(), "VBReport8");
            Directory.CreateDirectory(dir);
            outPath = Path.Combine(dir, string.Concat(docName.Split(Path.GetInvalidFileNameChars())) + ".xlsx");
        }

        internal void EndReport()
        {
            if (wb == null) return;
            EndPage();
            string file = null;
            if (pages.Count > 0 && outPath != null)
            {
                foreach (var t in templates) wb.Worksheet(t).Delete();
                wb.SaveAs(outPath);
                file = outPath;
            }
            docs[docName] = new ReportDocument(file, file == null ? new string[0] : pages.ToArray());
            wb.Dispose(); wb = null;
        }

        internal void StartPage(string sheetName)
        {
            if (wb == null) { Fail("Report.Start がありません"); return; }
            EndPage();
            if (!wb.TryGetWorksheet(sheetName, out var tpl)) { Fail("シートがテンプレートにありません: " + sheetName); return; }
            var n = (pages.Count + 1).ToString();
            page = tpl.CopyTo(sheetName.Substring(0, Math.Min(sheetName.Length, 30 - n.Length)) + "_" + n);
            pages.Add(page.Name);
            markers = new Dictionary<string, IXLAddress>();
            foreach (var c in page.CellsUsed().Where(c => c.Value.IsText && c.GetText().StartsWith("**")))
                if (!markers.ContainsKey(c.GetText())) markers[c.GetText()] = c.Address;
            written = new HashSet<string>();
        }

        /// <summary>The page holds count copies of the template's first rows rows (rows = 0: the whole sheet once).</summary>
        internal void RepeatPage(int count, int rows)
        {
            if (page == null) { Fail("ページが開始されていません"); return; }
            if (rows <= 0) return;
            var lastCol = page.LastColumnUsed(XLCellsUsedOptions.All)?.ColumnNumber() ?? 1;
            for (var k = 1; k < count; k++) page.Range(1, 1, rows, lastCol).CopyTo(page.Cell(rows * k + 1, 1));
            page.PageSetup.PrintAreas.Clear();
            page.PageSetup.PrintAreas.Add(1, 1, rows * count, lastCol);
        }

        /// <summary>Closes the page; marker texts that got no value are cleared.</summary>
        internal void EndPage()
        {
            if (page == null) return;
            foreach (var c in page.CellsUsed().Where(c => c.Value.IsText && c.GetText().StartsWith("**") && !written.Contains(c.Address.ToString())).ToList())
                c.Clear(XLClearOptions.Contents);
            page = null;
        }
    }

    public class ReportControl
    {
        readonly CellReport rep;
        internal ReportControl(CellReport r) { rep = r; }
        /// <summary>Opens the template (FileName) for a new document of this name.</summary>
        public void Start(string docName) => rep.StartReport(docName);
        /// <summary>The document is written to an .xlsx file at End.</summary>
        public void File() => rep.ToFile();
        /// <summary>Ends the open page, drops the template sheets and saves; repeat calls do nothing.</summary>
        public void End() => rep.EndReport();
    }

    public class PageControl
    {
        readonly CellReport rep;
        internal PageControl(CellReport r) { rep = r; }
        /// <summary>Starts a page as a copy of the template sheet (pageRange: the template's page, "1").</summary>
        public void Start(string sheetName, string pageRange) => rep.StartPage(sheetName);
        public void Repeat(int count, int rows = 0) => rep.RepeatPage(count, rows);
        public void End() => rep.EndPage();
    }

    public class PdfSettings
    {
        public string[] EmbedFonts { get; set; }
    }

    public class CellRange
    {
        readonly CellReport rep;
        readonly IXLRange range;
        internal CellRange(CellReport r, IXLRange range) { rep = r; this.range = range; Attr = new CellAttr(range); }

        public object Value
        {
            set
            {
                if (range == null) return;
                var c = range.FirstCell();
                c.Value = value == null || value is DBNull ? Blank.Value : XLCellValue.FromObject(value, CultureInfo.CurrentCulture);
                if (c.Worksheet == rep.page) rep.written.Add(c.Address.ToString());
            }
        }

        public CellAttr Attr { get; }
    }

    public class CellAttr
    {
        readonly IXLRange range;
        internal CellAttr(IXLRange r) { range = r; }
        void Set(Action<IXLStyle> a) { if (range != null) a(range.Style); }
        static XLBorderStyleValues Line(BorderStyle s) => (XLBorderStyleValues)Enum.Parse(typeof(XLBorderStyleValues), s.ToString());
        static XLColor Col(xlColor c) => XLColor.FromColor(Color.FromName(c.ToString()));

        public string Format { set => Set(s => s.NumberFormat.Format = value); }
        public bool MergeCells { set { if (range == null) return; if (value) range.Merge(); else range.Unmerge(); } }
        public Color FontColor { set => Set(s => s.Font.FontColor = XLColor.FromColor(value)); }
        public Color BackColor
        {
            set => Set(s => { if (value.IsEmpty) s.Fill.PatternType = XLFillPatternValues.None; else s.Fill.BackgroundColor = XLColor.FromColor(value); });
        }
        public void LineLeft(BorderStyle s, xlColor c) => Set(st => { st.Border.LeftBorder = Line(s); st.Border.LeftBorderColor = Col(c); });
        public void LineRight(BorderStyle s, xlColor c) => Set(st => { st.Border.RightBorder = Line(s); st.Border.RightBorderColor = Col(c); });
        public void LineTop(BorderStyle s, xlColor c) => Set(st => { st.Border.TopBorder = Line(s); st.Border.TopBorderColor = Col(c); });
    }
}
