// Stand-in for SPREAD for Windows Forms (assembly FarPoint.Win.Spread): the FpSpread grid control.
// It draws its active sheet with GDI+ (headers, frozen and scrolling parts, cells formatted by
// their cell type, check boxes, colours, fonts, alignment, spans, outline borders, the active
// cell), scrolls with its own scroll bars and the wheel, moves the active cell by mouse and keys,
// toggles unlocked check boxes, shows text tips, and raises its cell and scroll events.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using FarPoint.Win.Spread.CellType;

namespace FarPoint.Win.Spread
{
    public class EnterCellEventArgs : EventArgs
    {
        public EnterCellEventArgs(int row, int column) { Row = row; Column = column; }
        public int Row { get; }
        public int Column { get; }
    }

    /// <summary>
    /// Carries no cell and no Cancel flag, unlike SPREAD's LeaveCellEventArgs, so a LeaveCell
    /// handler here cannot stop the move: MoveTo goes on to the new cell once the handlers return.
    /// </summary>
    public class LeaveCellEventArgs : EventArgs { }

    public class CellClickEventArgs : EventArgs
    {
        /// <summary>
        /// The column, row-header flag and mouse button are taken but dropped, so only Row and
        /// ColumnHeader can be read, whereas SPREAD's CellClickEventArgs also gives Column,
        /// RowHeader and Button.
        /// </summary>
        public CellClickEventArgs(int row, int column, bool columnHeader, bool rowHeader, MouseButtons button)
        { Row = row; ColumnHeader = columnHeader; }
        public int Row { get; }
        public bool ColumnHeader { get; }
    }

    /// <summary>
    /// Empty here, while SPREAD's TopChangeEventArgs and LeftChangeEventArgs give the old and new
    /// top row or left column.
    /// </summary>
    public class TopChangeEventArgs : EventArgs { }

    public class LeftChangeEventArgs : EventArgs { }

    /// <summary>Asked before a text tip is shown for a cell whose text doesn't fit.</summary>
    public class TextTipFetchEventArgs : EventArgs
    {
        /// <summary>
        /// Unlike SPREAD's TextTipFetchEventArgs, these carry no cell, tip text or ShowTip flag,
        /// and ShowTextTip reads only WrapText and TipWidth back from the handlers.
        /// </summary>
        public bool WrapText { get; set; }
        /// <summary>Width in pixels at which a wrapped tip breaks its lines.</summary>
        public int TipWidth { get; set; }
    }

    public class SheetTab { public Color BackColor { get; set; } }

    /// <summary>The sheet tabs' colours (kept; the stand-in draws no tab strip).</summary>
    public class TabStrip
    {
        public SheetTab ActiveSheetTab { get; } = new SheetTab();
        public SheetTab DefaultSheetTab { get; } = new SheetTab();
    }

    public class SheetViewCollection
    {
        readonly FpSpread owner; readonly List<SheetView> list = new List<SheetView>();
        internal SheetViewCollection(FpSpread owner) { this.owner = owner; }
        public void AddRange(SheetView[] sheets) { foreach (var s in sheets) Add(s); }
        internal void Add(SheetView s)
        {
            if (list.Contains(s)) return;
            list.Add(s); s.Owner = owner;
            if (owner.ActiveSheet == null) owner.ActiveSheet = s;
        }
    }

    public class FpSpread : Control, ISupportInitialize
    {
        readonly VScrollBar vbar = new VScrollBar { Visible = false };
        readonly HScrollBar hbar = new HScrollBar { Visible = false };
        readonly ToolTip tip = new ToolTip();
        readonly Timer tipTimer = new Timer { Interval = 600 };
        SheetView active;
        bool dirty = true, syncing;
        int maxTop, maxLeft, availW, availH;
        Point tipCell = new Point(-1, -1), tipMouse;

        public FpSpread()
        {
            SetStyle(ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer | ControlStyles.UserPaint
                | ControlStyles.ResizeRedraw | ControlStyles.Selectable, true);
            Sheets = new SheetViewCollection(this);
            Controls.Add(vbar); Controls.Add(hbar);
            vbar.ValueChanged += (s, e) => { if (!syncing && active != null) SetTop(active.FrozenRowCount + vbar.Value); };
            hbar.ValueChanged += (s, e) => { if (!syncing && active != null) SetLeft(active.FrozenColumnCount + hbar.Value); };
            tipTimer.Tick += (s, e) => ShowTextTip();
        }

        public event EventHandler<EnterCellEventArgs> EnterCell;
        public event EventHandler<LeaveCellEventArgs> LeaveCell;
        public event EventHandler<CellClickEventArgs> CellDoubleClick;
        public event EventHandler<TopChangeEventArgs> TopChange;
        public event EventHandler<LeftChangeEventArgs> LeftChange;
        public event EventHandler<TextTipFetchEventArgs> TextTipFetch;

        public SheetViewCollection Sheets { get; }
        public NamedStyleCollection NamedStyles { get; } = new NamedStyleCollection();
        public TabStrip TabStrip { get; } = new TabStrip();
        public TabStripPolicy TabStripPolicy { get; set; }
        public TabStripPlacement TabStripPlacement { get; set; }
        public SelectionBlockOptions SelectionBlockOptions { get; set; }
        public VisualStyles VisualStyles { get; set; }
        /// <summary>
        /// Both are only stored: the wheel here always scrolls and no clipboard keys are handled,
        /// unlike SPREAD, where they allow Ctrl+wheel zoom and copy and paste.
        /// </summary>
        public bool AllowUserZoom { get; set; } = true;
        public bool AutoClipboard { get; set; } = true;

        ScrollBarPolicy hPolicy, vPolicy;
        public ScrollBarPolicy HorizontalScrollBarPolicy { get => hPolicy; set { hPolicy = value; SheetChanged(active); } }
        public ScrollBarPolicy VerticalScrollBarPolicy { get => vPolicy; set { vPolicy = value; SheetChanged(active); } }

        BorderStyle border = BorderStyle.Fixed3D;
        public BorderStyle BorderStyle { get => border; set { border = value; SheetChanged(active); } }

        /// <summary>The sheet shown; a sheet not yet in Sheets is added.</summary>
        public SheetView ActiveSheet
        {
            get => active;
            set { active = value; if (value != null) Sheets.Add(value); SheetChanged(value); }
        }

        /// <summary>
        /// The cursor type is ignored and the cursor is set for the whole control, whereas SPREAD
        /// sets it only for the area of the sheet that the type names.
        /// </summary>
        public void SetCursor(CursorType type, Cursor cursor) => Cursor = cursor;

        /// <summary>Scrolls the sheet so that the given row is the top scrolling row.</summary>
        public void SetViewportTopRow(int rowViewportIndex, int columnViewportIndex, int row)
        { if (active != null) { active.top = row; SheetChanged(active); } }

        /// <summary>Scrolls the sheet so that the given column is the left scrolling column.</summary>
        public void SetViewportLeftColumn(int rowViewportIndex, int columnViewportIndex, int column)
        { if (active != null) { active.left = column; SheetChanged(active); } }

        /// <summary>The stand-in has one viewport, which is always the active one.</summary>
        public void SetActiveViewport(int sheetIndex, int rowViewportIndex, int columnViewportIndex) { }

        internal void SheetChanged(SheetView s)
        {
            if (s != active) return;
            dirty = true;
            Invalidate();
        }

        // ---- layout -----------------------------------------------------------------------

        sealed class Lay
        {
            public Rectangle Inner;
            public int ChH, RhW, Fc, Fr, DataX, DataY, ScrollX, ScrollY;
            public int[] ColX, ColW, RowY, RowH, HRowY, HRowH, HColX, HColW;
        }

        int BorderWidth => border == BorderStyle.None ? 0 : border == BorderStyle.FixedSingle ? 1 : 2;

        static int[] Sizes(Axis a) { var r = new int[a.Count]; for (int i = 0; i < r.Length; i++) r[i] = a.Size(i); return r; }

        static int Sum(int[] a, int from, int to) { int s = 0; for (int i = Math.Max(0, from); i < to && i < a.Length; i++) s += a[i]; return s; }

        /// <summary>Positions of every row and column for the current scroll state (cells scrolled
        /// out of view get positions before the scrolling area).</summary>
        Lay Measure()
        {
            var s = active; var L = new Lay();
            int b = BorderWidth;
            L.Inner = new Rectangle(b, b, Math.Max(0, ClientSize.Width - 2 * b - (vbar.Visible ? vbar.Width : 0)),
                Math.Max(0, ClientSize.Height - 2 * b - (hbar.Visible ? hbar.Height : 0)));
            L.ColW = Sizes(s.cols); L.RowH = Sizes(s.rows); L.HRowH = Sizes(s.chRows); L.HColW = Sizes(s.rhCols);
            L.ChH = s.ColumnHeader.Visible ? Sum(L.HRowH, 0, L.HRowH.Length) : 0;
            L.RhW = s.RowHeader.Visible ? Sum(L.HColW, 0, L.HColW.Length) : 0;
            L.Fc = Math.Min(s.FrozenColumnCount, L.ColW.Length); L.Fr = Math.Min(s.FrozenRowCount, L.RowH.Length);
            L.DataX = L.Inner.X + L.RhW; L.DataY = L.Inner.Y + L.ChH;
            L.ColX = Positions(L.ColW, L.Fc, Math.Max(L.Fc, s.left), L.DataX, out L.ScrollX);
            L.RowY = Positions(L.RowH, L.Fr, Math.Max(L.Fr, s.top), L.DataY, out L.ScrollY);
            L.HRowY = Positions(L.HRowH, 0, 0, L.Inner.Y, out _);
            L.HColX = Positions(L.HColW, 0, 0, L.Inner.X, out _);
            return L;
        }

        static int[] Positions(int[] size, int frozen, int first, int start, out int scrollStart)
        {
            var p = new int[size.Length];
            int x = start;
            for (int i = 0; i < frozen; i++) { p[i] = x; x += size[i]; }
            scrollStart = x;
            for (int i = first; i < size.Length; i++) { p[i] = x; x += size[i]; }
            x = scrollStart;
            for (int i = Math.Min(first, size.Length) - 1; i >= frozen; i--) { x -= size[i]; p[i] = x; }
            return p;
        }

        /// <summary>Shows or hides the scroll bars by their policies and sets their ranges.</summary>
        void UpdateScrollBars()
        {
            dirty = false;
            var s = active;
            if (s == null) { vbar.Visible = hbar.Visible = false; return; }
            int b = BorderWidth;
            int w = ClientSize.Width - 2 * b, h = ClientSize.Height - 2 * b;
            int[] cw = Sizes(s.cols), rh = Sizes(s.rows);
            int fc = Math.Min(s.FrozenColumnCount, cw.Length), fr = Math.Min(s.FrozenRowCount, rh.Length);
            int fixW = (s.RowHeader.Visible ? Sum(Sizes(s.rhCols), 0, s.rhCols.Count) : 0) + Sum(cw, 0, fc);
            int fixH = (s.ColumnHeader.Visible ? Sum(Sizes(s.chRows), 0, s.chRows.Count) : 0) + Sum(rh, 0, fr);
            int totW = fixW + Sum(cw, fc, cw.Length), totH = fixH + Sum(rh, fr, rh.Length);
            int sbW = SystemInformation.VerticalScrollBarWidth, sbH = SystemInformation.HorizontalScrollBarHeight;
            bool needV = vPolicy != ScrollBarPolicy.Never && totH > h;
            bool needH = hPolicy != ScrollBarPolicy.Never && totW > w - (needV ? sbW : 0);
            if (!needV && needH) needV = vPolicy != ScrollBarPolicy.Never && totH > h - sbH;
            availW = Math.Max(1, w - (needV ? sbW : 0) - fixW);
            availH = Math.Max(1, h - (needH ? sbH : 0) - fixH);
            int fitV = Fit(rh, fr, availH), fitH = Fit(cw, fc, availW);
            maxTop = Math.Max(fr, rh.Length - fitV); maxLeft = Math.Max(fc, cw.Length - fitH);
            s.top = Math.Max(fr, Math.Min(s.top, maxTop)); s.left = Math.Max(fc, Math.Min(s.left, maxLeft));
            syncing = true;
            try
            {
                vbar.Visible = needV; hbar.Visible = needH;
                vbar.Bounds = new Rectangle(b + w - sbW, b, sbW, h - (needH ? sbH : 0));
                hbar.Bounds = new Rectangle(b, b + h - sbH, w - (needV ? sbW : 0), sbH);
                SetBar(vbar, rh.Length - fr, fitV, s.top - fr);
                SetBar(hbar, cw.Length - fc, fitH, s.left - fc);
            }
            finally { syncing = false; }
        }

        static void SetBar(ScrollBar bar, int count, int page, int value)
        {
            bar.Minimum = 0; bar.Maximum = Math.Max(0, count - 1);
            bar.LargeChange = Math.Max(1, page); bar.SmallChange = 1;
            bar.Value = Math.Max(0, Math.Min(value, bar.Maximum));
        }

        /// <summary>How many of the last items fit in the given space (at least one).</summary>
        static int Fit(int[] size, int frozen, int space)
        {
            int n = 0, used = 0;
            for (int i = size.Length - 1; i >= frozen; i--)
            {
                if (used + size[i] > space && n > 0) break;
                used += size[i]; n++;
            }
            return Math.Max(1, n);
        }

        void EnsureLayout() { if (dirty) UpdateScrollBars(); }

        void SetTop(int row)
        {
            var s = active; if (s == null) return;
            EnsureLayout();
            row = Math.Max(s.FrozenRowCount, Math.Min(row, maxTop));
            if (row == s.top) return;
            tip.Hide(this);
            s.top = row;
            syncing = true; try { vbar.Value = Math.Max(0, Math.Min(row - s.FrozenRowCount, vbar.Maximum)); } finally { syncing = false; }
            Invalidate();
            TopChange?.Invoke(this, new TopChangeEventArgs());
        }

        void SetLeft(int column)
        {
            var s = active; if (s == null) return;
            EnsureLayout();
            column = Math.Max(s.FrozenColumnCount, Math.Min(column, maxLeft));
            if (column == s.left) return;
            tip.Hide(this);
            s.left = column;
            syncing = true; try { hbar.Value = Math.Max(0, Math.Min(column - s.FrozenColumnCount, hbar.Maximum)); } finally { syncing = false; }
            Invalidate();
            LeftChange?.Invoke(this, new LeftChangeEventArgs());
        }

        /// <summary>Scrolls so that the active cell is seen: at the top or left edge, or by the least move.</summary>
        public void ShowActiveCell(VerticalPosition verticalPosition, HorizontalPosition horizontalPosition)
        {
            var s = active; if (s == null) return;
            EnsureLayout();
            int r = s.ActiveRowIndex, c = s.ActiveColumnIndex;
            if (r >= s.FrozenRowCount)
                SetTop(verticalPosition == VerticalPosition.Top || r < s.top ? r : Nearest(Sizes(s.rows), s.top, r, availH));
            if (c >= s.FrozenColumnCount)
                SetLeft(horizontalPosition == HorizontalPosition.Left || c < s.left ? c : Nearest(Sizes(s.cols), s.left, c, availW));
        }

        static int Nearest(int[] size, int first, int target, int space)
        {
            while (first < target && Sum(size, first, target + 1) > space) first++;
            return first;
        }

        /// <summary>The cell's rectangle in the control's client coordinates (a spanned cell gives the
        /// whole span); empty when the cell is out of view.</summary>
        public Rectangle GetCellRectangle(int rowViewportIndex, int columnViewportIndex, int row, int column)
        {
            var s = active;
            if (s == null || row < 0 || column < 0 || row >= s.RowCount || column >= s.ColumnCount) return Rectangle.Empty;
            EnsureLayout();
            var L = Measure();
            var d = s.data.Get(row, column, false);
            var rc = new Rectangle(L.ColX[column], L.RowY[row],
                Sum(L.ColW, column, column + (d?.ColSpan ?? 1)), Sum(L.RowH, row, row + (d?.RowSpan ?? 1)));
            var area = Area(L, row < L.Fr, column < L.Fc);
            return rc.Width > 0 && rc.Height > 0 && rc.IntersectsWith(area) ? rc : Rectangle.Empty;
        }

        static Rectangle Area(Lay L, bool frozenRow, bool frozenCol)
        {
            int x = frozenCol ? L.DataX : L.ScrollX, y = frozenRow ? L.DataY : L.ScrollY;
            int r = frozenCol ? L.ScrollX : L.Inner.Right, btm = frozenRow ? L.ScrollY : L.Inner.Bottom;
            return Rectangle.FromLTRB(x, y, Math.Max(x, r), Math.Max(y, btm));
        }

        // ---- painting ----------------------------------------------------------------------

        Dictionary<(int, int, int), Point> covered;

        protected override void OnPaint(PaintEventArgs e)
        {
            EnsureLayout();
            var g = e.Graphics;
            var s = active;
            using (var br = new SolidBrush(s?.GrayAreaBackColor ?? SystemColors.AppWorkspace)) g.FillRectangle(br, ClientRectangle);
            if (border == BorderStyle.FixedSingle) ControlPaint.DrawBorder(g, ClientRectangle, Color.Gray, ButtonBorderStyle.Solid);
            else if (border == BorderStyle.Fixed3D) ControlPaint.DrawBorder3D(g, ClientRectangle, Border3DStyle.Sunken);
            if (s == null) return;
            var L = Measure();
            covered = Covered(s);
            int nr = L.RowH.Length, nc = L.ColW.Length;
            var rowSets = new[] { (0, L.Fr, true), (Math.Max(L.Fr, s.top), nr, false) };
            var colSets = new[] { (0, L.Fc, true), (Math.Max(L.Fc, s.left), nc, false) };
            foreach (var (r0, r1, fr) in rowSets)
                foreach (var (c0, c1, fc) in colSets)
                    Block(g, s.data, L.ColX, L.ColW, c0, c1, L.RowY, L.RowH, r0, r1, Area(L, fr, fc));
            if (L.ChH > 0)
                foreach (var (c0, c1, fc) in colSets)
                {
                    var reg = Area(L, true, fc); reg = Rectangle.FromLTRB(reg.X, L.Inner.Y, reg.Right, L.DataY);
                    Block(g, s.colHdr, L.ColX, L.ColW, c0, c1, L.HRowY, L.HRowH, 0, L.HRowH.Length, reg);
                }
            if (L.RhW > 0)
                foreach (var (r0, r1, fr) in rowSets)
                {
                    var reg = Area(L, fr, true); reg = Rectangle.FromLTRB(L.Inner.X, reg.Y, L.DataX, reg.Bottom);
                    Block(g, s.rowHdr, L.HColX, L.HColW, 0, L.HColW.Length, L.RowY, L.RowH, r0, r1, reg);
                }
            g.ResetClip();
            if (L.ChH > 0 && L.RhW > 0)
            {
                var corner = new Rectangle(L.Inner.X, L.Inner.Y, L.RhW, L.ChH);
                using (var br = new SolidBrush(Or(s.SheetCornerStyle.BackColor, SystemColors.Control))) g.FillRectangle(br, corner);
                ControlPaint.DrawBorder(g, corner, SystemColors.ControlDark, ButtonBorderStyle.Solid);
            }
            var dataArea = Rectangle.FromLTRB(L.DataX, L.DataY, Math.Max(L.DataX, L.Inner.Right), Math.Max(L.DataY, L.Inner.Bottom));
            g.SetClip(dataArea);
            foreach (var kv in s.borders) DrawOutline(g, L, kv.Key, kv.Value);
            if (s.OperationMode != OperationMode.RowMode)
            {
                var rc = GetCellRectangle(0, 0, s.ActiveRowIndex, s.ActiveColumnIndex);
                if (!rc.IsEmpty)
                    using (var pen = new Pen(Focused ? Color.Black : Color.DimGray, 2))
                        g.DrawRectangle(pen, rc.X + 1, rc.Y + 1, rc.Width - 2, rc.Height - 2);
            }
            g.ResetClip();
        }

        static Color Or(Color c, Color dflt) => c.IsEmpty ? dflt : c;

        /// <summary>Every cell that lies under a span, mapped to the span's first cell.</summary>
        static Dictionary<(int, int, int), Point> Covered(SheetView s)
        {
            var map = new Dictionary<(int, int, int), Point>();
            void Mark(int kind, int r, int c, CellData d)
            {
                for (int i = r; i < r + d.RowSpan; i++)
                    for (int j = c; j < c + d.ColSpan; j++)
                        if (i != r || j != c) map[(kind, i, j)] = new Point(c, r);
            }
            for (int r = 0; r < s.rows.Count; r++)
            {
                foreach (var kv in s.rows.Items[r].Cells) if (kv.Value.ColSpan > 1 || kv.Value.RowSpan > 1) Mark(Grid.Data, r, kv.Key, kv.Value);
                foreach (var kv in s.rows.Items[r].HdrCells) if (kv.Value.ColSpan > 1 || kv.Value.RowSpan > 1) Mark(Grid.RowHeader, r, kv.Key, kv.Value);
            }
            for (int c = 0; c < s.cols.Count; c++)
                foreach (var kv in s.cols.Items[c].Cells) if (kv.Value.ColSpan > 1 || kv.Value.RowSpan > 1) Mark(Grid.ColHeader, kv.Key, c, kv.Value);
            return map;
        }

        void Block(Graphics g, Grid grid, int[] xs, int[] ws, int c0, int c1, int[] ys, int[] hs, int r0, int r1, Rectangle clip)
        {
            if (clip.Width <= 0 || clip.Height <= 0) return;
            g.SetClip(clip);
            var drawn = new HashSet<Point>();
            for (int r = r0; r < r1 && r < hs.Length; r++)
            {
                if (hs[r] == 0 || ys[r] + hs[r] <= clip.Top) continue;
                if (ys[r] >= clip.Bottom) break;
                for (int c = c0; c < c1 && c < ws.Length; c++)
                {
                    if (ws[c] == 0 || xs[c] + ws[c] <= clip.Left) continue;
                    if (xs[c] >= clip.Right) break;
                    var at = covered.TryGetValue((grid.Kind, r, c), out var anchor) ? anchor : new Point(c, r);
                    if (!drawn.Add(at)) continue;
                    var d = grid.Get(at.Y, at.X, false);
                    var rc = new Rectangle(xs[at.X], ys[at.Y], Sum(ws, at.X, at.X + (d?.ColSpan ?? 1)), Sum(hs, at.Y, at.Y + (d?.RowSpan ?? 1)));
                    DrawCell(g, grid, at.Y, at.X, rc);
                }
            }
        }

        void DrawCell(Graphics g, Grid grid, int r, int c, Rectangle rc)
        {
            var s = grid.Sv;
            bool data = grid.Kind == Grid.Data;
            Color back = s.Resolve(grid, r, c, st => SheetView.NotEmpty(st.BackColor)) ?? (data ? Color.White : SystemColors.Control);
            Color fore = s.Resolve(grid, r, c, st => SheetView.NotEmpty(st.ForeColor)) ?? ForeColor;
            if (data && s.OperationMode == OperationMode.RowMode && r == s.ActiveRowIndex) { back = s.SelectionBackColor; fore = s.SelectionForeColor; }
            using (var br = new SolidBrush(back)) g.FillRectangle(br, rc);
            var ha = s.Resolve(grid, r, c, st => st.hAlign) ?? CellHorizontalAlignment.General;
            var va = s.Resolve(grid, r, c, st => st.vAlign) ?? CellVerticalAlignment.General;
            var type = s.TypeAt(grid, r, c);
            var inner = Rectangle.Inflate(rc, -2, -1);
            if (type is CheckBoxCellType)
            {
                const int box = 13;
                int x = ha == CellHorizontalAlignment.Left ? inner.X : ha == CellHorizontalAlignment.Right ? inner.Right - box : inner.X + (inner.Width - box) / 2;
                int y = va == CellVerticalAlignment.Top ? inner.Y : va == CellVerticalAlignment.Bottom ? inner.Bottom - box : inner.Y + (inner.Height - box) / 2;
                ControlPaint.DrawCheckBox(g, x, y, box, box,
                    (CheckBoxCellType.IsChecked(grid.Get(r, c, false)?.Value) ? ButtonState.Checked : ButtonState.Normal) | ButtonState.Flat);
            }
            else
            {
                string text = s.CellText(grid, r, c);
                if (text.Length > 0)
                {
                    if (ha == CellHorizontalAlignment.General)
                        ha = !data ? CellHorizontalAlignment.Center
                            : type is CurrencyCellType || CurrencyCellType.TryDecimal(grid.Get(r, c, false)?.Value is string ? null : grid.Get(r, c, false)?.Value, out _)
                            ? CellHorizontalAlignment.Right : CellHorizontalAlignment.Left;
                    var flags = TextFormatFlags.NoPrefix | TextFormatFlags.NoPadding
                        | (text.IndexOf('\n') >= 0 ? TextFormatFlags.WordBreak : TextFormatFlags.SingleLine)
                        | (ha == CellHorizontalAlignment.Right ? TextFormatFlags.Right : ha == CellHorizontalAlignment.Center ? TextFormatFlags.HorizontalCenter : TextFormatFlags.Left)
                        | (va == CellVerticalAlignment.Top ? TextFormatFlags.Top : va == CellVerticalAlignment.Bottom ? TextFormatFlags.Bottom : TextFormatFlags.VerticalCenter);
                    var font = s.ResolveRef(grid, r, c, st => st.Font) ?? Font;
                    var old = g.Clip; g.IntersectClip(rc);
                    TextRenderer.DrawText(g, text, font, inner, fore, flags);
                    g.Clip = old;
                }
            }
            using (var pen = new Pen(data ? s.GridLineColor : SystemColors.ControlDark))
            {
                g.DrawLine(pen, rc.Right - 1, rc.Top, rc.Right - 1, rc.Bottom - 1);
                g.DrawLine(pen, rc.Left, rc.Bottom - 1, rc.Right - 1, rc.Bottom - 1);
            }
        }

        static void DrawOutline(Graphics g, Lay L, Model.CellRange range, ComplexBorder b)
        {
            int r0 = Math.Max(0, range.Row), c0 = Math.Max(0, range.Column);
            int r1 = Math.Min(L.RowH.Length, range.Row + range.RowCount), c1 = Math.Min(L.ColW.Length, range.Column + range.ColumnCount);
            if (r0 >= r1 || c0 >= c1) return;
            int x = L.ColX[c0], y = L.RowY[r0];
            int right = x + Sum(L.ColW, c0, c1) - 1, bottom = y + Sum(L.RowH, r0, r1) - 1;
            void Side(ComplexBorderSide side, int xa, int ya, int xb, int yb)
            { if (side != null) using (var p = new Pen(side.Color)) g.DrawLine(p, xa, ya, xb, yb); }
            Side(b.Left, x, y, x, bottom); Side(b.Top, x, y, right, y);
            Side(b.Right, right, y, right, bottom); Side(b.Bottom, x, bottom, right, bottom);
        }

        // ---- mouse and keys ------------------------------------------------------------------

        /// <summary>What is under a point: area 1 data, 2 column header, 3 row header, 0 nothing.</summary>
        (int area, int row, int col) HitTest(Point p)
        {
            var s = active;
            if (s == null) return (0, -1, -1);
            EnsureLayout();
            var L = Measure();
            if (!L.Inner.Contains(p)) return (0, -1, -1);
            int col = p.X < L.DataX ? Find(L.HColX, L.HColW, 0, L.HColW.Length, p.X)
                : Find(L.ColX, L.ColW, p.X < L.ScrollX ? 0 : Math.Max(L.Fc, s.left), p.X < L.ScrollX ? L.Fc : L.ColW.Length, p.X);
            int row = p.Y < L.DataY ? Find(L.HRowY, L.HRowH, 0, L.HRowH.Length, p.Y)
                : Find(L.RowY, L.RowH, p.Y < L.ScrollY ? 0 : Math.Max(L.Fr, s.top), p.Y < L.ScrollY ? L.Fr : L.RowH.Length, p.Y);
            if (row < 0 || col < 0) return (0, -1, -1);
            int area = p.X < L.DataX ? (p.Y < L.DataY ? 0 : 3) : p.Y < L.DataY ? 2 : 1;
            var grid = area == 1 ? s.data : area == 2 ? s.colHdr : s.rowHdr;
            if (area != 0 && covered != null && covered.TryGetValue((grid.Kind, row, col), out var a)) { row = a.Y; col = a.X; }
            return (area, row, col);
        }

        static int Find(int[] pos, int[] size, int from, int to, int v)
        {
            for (int i = from; i < to; i++) if (size[i] > 0 && v >= pos[i] && v < pos[i] + size[i]) return i;
            return -1;
        }

        /// <summary>Moves the active cell as the user does: LeaveCell, scroll into view, EnterCell.</summary>
        bool MoveTo(int row, int col)
        {
            var s = active;
            if (row == s.ActiveRowIndex && col == s.ActiveColumnIndex) return true;
            LeaveCell?.Invoke(this, new LeaveCellEventArgs());
            s.MoveActive(row, col);
            ShowActiveCell(VerticalPosition.Nearest, HorizontalPosition.Nearest);
            Invalidate();
            EnterCell?.Invoke(this, new EnterCellEventArgs(row, col));
            return true;
        }

        /// <summary>The active cell's row was removed: the edit ends as when the user leaves the cell.</summary>
        internal void ActiveRowRemoved(SheetView s)
        {
            if (s == active) LeaveCell?.Invoke(this, new LeaveCellEventArgs());
        }

        void ToggleCheck(int row, int col)
        {
            var s = active;
            if (!(s.TypeAt(s.data, row, col) is CheckBoxCellType)) return;
            if (s.Protect && (s.Resolve(s.data, row, col, st => st.locked) ?? false)) return;
            var cell = s.Cells[row, col];
            cell.Value = !CheckBoxCellType.IsChecked(cell.Value);
        }

        protected override void OnMouseDown(MouseEventArgs e)
        {
            base.OnMouseDown(e);
            if (active == null) return;
            Focus();
            var (area, row, col) = HitTest(e.Location);
            if (area == 1 && MoveTo(row, col) && e.Button == MouseButtons.Left) ToggleCheck(row, col);
        }

        protected override void OnMouseDoubleClick(MouseEventArgs e)
        {
            base.OnMouseDoubleClick(e);
            var (area, row, col) = HitTest(e.Location);
            if (area != 0) CellDoubleClick?.Invoke(this, new CellClickEventArgs(row, col, area == 2, area == 3, e.Button));
        }

        protected override void OnMouseWheel(MouseEventArgs e)
        {
            base.OnMouseWheel(e);
            if (active != null) SetTop(active.top - e.Delta / 120 * 3);
        }

        protected override void OnMouseMove(MouseEventArgs e)
        {
            base.OnMouseMove(e);
            var (area, row, col) = HitTest(e.Location);
            var cell = area == 1 ? new Point(col, row) : new Point(-1, -1);
            if (cell == tipCell) return;
            tip.Hide(this); tipTimer.Stop(); tipCell = cell; tipMouse = e.Location;
            if (area == 1) tipTimer.Start();
        }

        protected override void OnMouseLeave(EventArgs e)
        {
            base.OnMouseLeave(e);
            tipTimer.Stop(); tip.Hide(this); tipCell = new Point(-1, -1);
        }

        /// <summary>Shows the text of a cell whose text is wider than the cell, after TextTipFetch.</summary>
        void ShowTextTip()
        {
            tipTimer.Stop();
            var s = active;
            if (s == null || tipCell.X < 0) return;
            int row = tipCell.Y, col = tipCell.X;
            string text = s.CellText(s.data, row, col);
            var rc = GetCellRectangle(0, 0, row, col);
            var font = s.ResolveRef(s.data, row, col, st => st.Font) ?? Font;
            if (text.Length == 0 || rc.IsEmpty || TextRenderer.MeasureText(text, font).Width <= rc.Width - 4) return;
            var a = new TextTipFetchEventArgs();
            TextTipFetch?.Invoke(this, a);
            tip.Show(a.WrapText && a.TipWidth > 0 ? Wrap(text, a.TipWidth, font) : text, this, tipMouse.X + 12, tipMouse.Y + 18);
        }

        static string Wrap(string text, int width, Font font)
        {
            var sb = new System.Text.StringBuilder(); string line = "";
            foreach (char ch in text)
            {
                if (ch == '\n') { sb.Append(line).Append('\n'); line = ""; continue; }
                if (line.Length > 0 && TextRenderer.MeasureText(line + ch, font).Width > width) { sb.Append(line).Append('\n'); line = ""; }
                line += ch;
            }
            return sb.Append(line).ToString();
        }

        protected override bool IsInputKey(Keys keyData)
        {
            switch (keyData & Keys.KeyCode)
            {
                case Keys.Up: case Keys.Down: case Keys.Left: case Keys.Right: case Keys.Tab: case Keys.Enter:
                case Keys.PageUp: case Keys.PageDown: case Keys.Home: case Keys.End:
                    return true;
            }
            return base.IsInputKey(keyData);
        }

        /// <summary>After the KeyDown handlers, unless they handled the key: arrows, page keys,
        /// Home/End, Tab and Enter (both move right, then to the next row) and Space on a check box.</summary>
        protected override void OnKeyDown(KeyEventArgs e)
        {
            base.OnKeyDown(e);
            tip.Hide(this);
            var s = active;
            if (e.Handled || s == null || s.RowCount == 0 || s.ColumnCount == 0) return;
            EnsureLayout();
            int r = s.ActiveRowIndex, c = s.ActiveColumnIndex, nr = s.RowCount, nc = s.ColumnCount;
            int page = Math.Max(1, Fit(Sizes(s.rows), s.FrozenRowCount, availH));
            switch (e.KeyCode)
            {
                case Keys.Up: r = Step(s.rows, r, -1); break;
                case Keys.Down: r = Step(s.rows, r, 1); break;
                case Keys.Left: c = Step(s.cols, c, -1); break;
                case Keys.Right: c = Step(s.cols, c, 1); break;
                case Keys.PageUp: r = Step(s.rows, Math.Max(0, r - page + 1), -1); break;
                case Keys.PageDown: r = Step(s.rows, Math.Min(nr - 1, r + page - 1), 1); break;
                case Keys.Home: c = Step(s.cols, -1, 1); if (e.Control) r = Step(s.rows, -1, 1); break;
                case Keys.End: c = Step(s.cols, nc, -1); if (e.Control) r = Step(s.rows, nr, -1); break;
                case Keys.Tab:
                case Keys.Enter:
                    int dir = e.Shift ? -1 : 1, c2 = Step(s.cols, c, dir);
                    if (c2 != c) c = c2;
                    else { int r2 = Step(s.rows, r, dir); if (r2 != r) { r = r2; c = Step(s.cols, dir > 0 ? -1 : nc, dir); } }
                    break;
                case Keys.Space: ToggleCheck(r, c); e.Handled = true; return;
                default: return;
            }
            e.Handled = true;
            MoveTo(r, c);
        }

        /// <summary>The next shown row or column from i in direction dir, or i when there is none.</summary>
        static int Step(Axis a, int i, int dir)
        {
            for (int j = i + dir; j >= 0 && j < a.Count; j += dir) if (a.Size(j) > 0) return j;
            return Math.Max(0, Math.Min(i, a.Count - 1));
        }

        protected override void OnResize(EventArgs e) { base.OnResize(e); dirty = true; Invalidate(); }

        void ISupportInitialize.BeginInit() { }
        void ISupportInitialize.EndInit() => SheetChanged(active);

        protected override void Dispose(bool disposing)
        {
            if (disposing) { tipTimer.Dispose(); tip.Dispose(); }
            base.Dispose(disposing);
        }
    }
}
