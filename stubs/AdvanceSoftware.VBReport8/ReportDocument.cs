// Stand-in for the document that VBReport 8's CellReport.GetDocument hands to a preview form
// (namespace AdvanceSoftware.Hobiken): the saved workbook and its page sheets; a page is drawn
// into a Bitmap as the grid of its cells (widths, heights, fills, borders, merges, texts).
using System;
using System.Drawing;
using System.Drawing.Text;
using System.Linq;
using ClosedXML.Excel;

namespace AdvanceSoftware.Hobiken
{
    public class ReportDocument
    {
        internal ReportDocument(string filePath, string[] pages) { FilePath = filePath; Pages = pages; }

        /// <summary>The saved .xlsx, or null when the document has no page.</summary>
        public string FilePath { get; }
        /// <summary>The sheet names of the pages, in order.</summary>
        public string[] Pages { get; }

        /// <summary>Draws page index (0-based): its print area, else its used range, at 96 dpi.</summary>
        public Bitmap RenderPage(int index)
        {
            using (var wb = new XLWorkbook(FilePath))
            {
                var ws = wb.Worksheet(Pages[index]);
                var area = ws.PageSetup.PrintAreas.FirstOrDefault() ?? ws.RangeUsed(XLCellsUsedOptions.All) ?? ws.Range("A1");
                int r1 = area.FirstRow().RowNumber(), c1 = area.FirstColumn().ColumnNumber();
                int r2 = Math.Min(area.LastRow().RowNumber(), r1 + 500), c2 = Math.Min(area.LastColumn().ColumnNumber(), c1 + 100);
                var xs = new int[c2 - c1 + 2];
                var ys = new int[r2 - r1 + 2];
                for (var c = c1; c <= c2; c++) xs[c - c1 + 1] = xs[c - c1] + (ws.Column(c).IsHidden ? 0 : (int)Math.Round(ws.Column(c).Width * 7 + 5));
                for (var r = r1; r <= r2; r++) ys[r - r1 + 1] = ys[r - r1] + (ws.Row(r).IsHidden ? 0 : (int)Math.Round(ws.Row(r).Height * 96 / 72));
                Rectangle Rect(int ra, int ca, int rb, int cb)
                {
                    int Cx(int c) => xs[Math.Max(0, Math.Min(c, c2 + 1) - c1)];
                    int Ry(int r) => ys[Math.Max(0, Math.Min(r, r2 + 1) - r1)];
                    return Rectangle.FromLTRB(Cx(ca), Ry(ra), Cx(cb + 1), Ry(rb + 1));
                }
                var merged = ws.MergedRanges.Select(m => m.RangeAddress).ToList();

                var bmp = new Bitmap(xs[xs.Length - 1] + 1, ys[ys.Length - 1] + 1);
                bmp.SetResolution(96, 96);
                using (var g = Graphics.FromImage(bmp))
                using (var grid = new Pen(Color.Gainsboro))
                {
                    g.Clear(Color.White);
                    g.TextRenderingHint = TextRenderingHint.AntiAliasGridFit;
                    for (var pass = 0; pass < 3; pass++)
                        for (var r = r1; r <= r2; r++)
                            for (var c = c1; c <= c2; c++)
                            {
                                var cell = ws.Cell(r, c);
                                var st = cell.Style;
                                var m = merged.FirstOrDefault(a => a.Contains(cell.Address));
                                var rect = m == null ? Rect(r, c, r, c) : Rect(m.FirstAddress.RowNumber, m.FirstAddress.ColumnNumber, m.LastAddress.RowNumber, m.LastAddress.ColumnNumber);
                                var top = m == null || (m.FirstAddress.RowNumber == r && m.FirstAddress.ColumnNumber == c)
                                    || (m.FirstAddress.RowNumber < r1 && r == r1) || (m.FirstAddress.ColumnNumber < c1 && c == c1);
                                if (pass == 1)
                                {
                                    var own = Rect(r, c, r, c);
                                    Edge(g, st.Border.LeftBorder, st.Border.LeftBorderColor, own.Left, own.Top, own.Left, own.Bottom);
                                    Edge(g, st.Border.RightBorder, st.Border.RightBorderColor, own.Right, own.Top, own.Right, own.Bottom);
                                    Edge(g, st.Border.TopBorder, st.Border.TopBorderColor, own.Left, own.Top, own.Right, own.Top);
                                    Edge(g, st.Border.BottomBorder, st.Border.BottomBorderColor, own.Left, own.Bottom, own.Right, own.Bottom);
                                    continue;
                                }
                                if (!top || rect.Width == 0 || rect.Height == 0) continue;
                                if (pass == 0)
                                {
                                    var fill = st.Fill.PatternType == XLFillPatternValues.None ? null : ToColor(st.Fill.BackgroundColor);
                                    if (fill != null) using (var b = new SolidBrush(fill.Value)) g.FillRectangle(b, rect);
                                    g.DrawRectangle(grid, rect);
                                    continue;
                                }
                                var text = cell.GetFormattedString();
                                if (text.Length == 0) continue;
                                var fs = (st.Font.Bold ? FontStyle.Bold : 0) | (st.Font.Italic ? FontStyle.Italic : 0);
                                using (var font = new Font(st.Font.FontName, (float)st.Font.FontSize, fs, GraphicsUnit.Point))
                                using (var brush = new SolidBrush(ToColor(st.Font.FontColor) ?? Color.Black))
                                using (var sf = new StringFormat())
                                {
                                    var h = st.Alignment.Horizontal;
                                    sf.Alignment = h == XLAlignmentHorizontalValues.Center || h == XLAlignmentHorizontalValues.CenterContinuous ? StringAlignment.Center
                                        : h == XLAlignmentHorizontalValues.Right || (h == XLAlignmentHorizontalValues.General && cell.Value.IsNumber) ? StringAlignment.Far : StringAlignment.Near;
                                    var v = st.Alignment.Vertical;
                                    sf.LineAlignment = v == XLAlignmentVerticalValues.Top ? StringAlignment.Near : v == XLAlignmentVerticalValues.Center ? StringAlignment.Center : StringAlignment.Far;
                                    if (!st.Alignment.WrapText && !text.Contains("\n"))
                                    {
                                        sf.FormatFlags = StringFormatFlags.NoWrap;
                                        // Excel lets such a text run on over the empty cells on its right.
                                        var cc = c;
                                        while (m == null && sf.Alignment == StringAlignment.Near && cc < c2 && ws.Cell(r, cc + 1).IsEmpty()
                                               && !merged.Any(a => a.Contains(ws.Cell(r, cc + 1).Address))) cc++;
                                        if (m == null) rect = Rect(r, c, r, cc);
                                    }
                                    g.DrawString(text.Replace("\r\n", "\n"), font, brush, Rectangle.Inflate(rect, -2, -1), sf);
                                }
                            }
                }
                return bmp;
            }
        }

        static void Edge(Graphics g, XLBorderStyleValues s, XLColor color, int x1, int y1, int x2, int y2)
        {
            if (s == XLBorderStyleValues.None) return;
            var w = s == XLBorderStyleValues.Thick || s == XLBorderStyleValues.Double ? 3 : s.ToString().StartsWith("Medium") ? 2 : 1;
            using (var p = new Pen(ToColor(color) ?? Color.Black, w))
            {
                if (s == XLBorderStyleValues.Hair || s == XLBorderStyleValues.Dotted) p.DashPattern = new[] { 1f, 2f };
                g.DrawLine(p, x1, y1, x2, y2);
            }
        }

        static Color? ToColor(XLColor c)
        {
            try { return c == null || !c.HasValue || c.ColorType == XLColorType.Theme ? (Color?)null : c.Color; }
            catch (Exception) { return null; }
        }
    }
}
