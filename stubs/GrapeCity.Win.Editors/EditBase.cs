// Stand-in for InputMan (GrapeCity.Win.Editors): the common ground of its editors. Each editor is a
// UserControl holding a WinForms TextBox (the edit area) and its side buttons; the TextBox's keys,
// focus and text changes are raised as the editor's own events.
using System;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Drawing;
using System.Reflection;
using System.Text;
using System.Windows.Forms;

namespace GrapeCity.Win.Editors
{
    /// <summary>List with AddRange, as the designers fill side buttons, fields and list items.</summary>
    public class EditorCollection<T> : Collection<T>
    {
        internal Action Changed;
        public void AddRange(params T[] items) { foreach (var i in items) Add(i); }
        protected override void InsertItem(int index, T item) { base.InsertItem(index, item); Changed?.Invoke(); }
        protected override void SetItem(int index, T item) { base.SetItem(index, item); Changed?.Invoke(); }
        protected override void RemoveItem(int index) { base.RemoveItem(index); Changed?.Invoke(); }
        protected override void ClearItems() { base.ClearItems(); Changed?.Invoke(); }
    }

    public class DropDownSettings
    {
        /// <summary>False: the drop-down never opens and DropDownOpening is not raised.</summary>
        public bool AllowDrop { get; set; } = true;
        public bool AllowResize { get; set; } = true;
    }

    public class SpinSettings
    {
        public bool AllowSpin { get; set; } = true;
        /// <summary>Up/Down keys spin.</summary>
        public bool SpinOnKeys { get; set; } = true;
        public bool SpinOnWheel { get; set; } = true;
        /// <summary>Spinning past the maximum goes on from the minimum (and back).</summary>
        public bool Wrap { get; set; } = true;
    }

    public class DropDownOpeningEventArgs : CancelEventArgs { }

    public abstract class EditBase : UserControl, ISupportInitialize
    {
        internal readonly InnerBox Box = new InnerBox();
        internal ShortcutCollection Shortcuts;
        internal bool Dirty;               // the user typed since the value was last taken
        internal bool Editing;             // the focus is inside: the value shows in its edit form
        bool quiet, entered, relay, readOnly, modified;
        string last = "", shown = "";
        ContentAlignment align = ContentAlignment.MiddleLeft;
        FlatStyleEx flat;
        BorderStyle border = BorderStyle.Fixed3D;
        Color disabledBack = SystemColors.Control, disabledFore = SystemColors.GrayText;
        ToolStripDropDown popup;
        static readonly Encoding Sjis = GetSjis();

        protected EditBase()
        {
            Box.Owner = this;
            Box.AutoSize = false;
            Box.Dock = DockStyle.Fill;
            Controls.Add(Box);
            SetStyle(ControlStyles.Selectable, true);
            BackColor = SystemColors.Window;
            SideButtons.Changed = LayoutButtons;
            ApplyLook();
            Box.KeyDown += (s, e) => { OnKeyDown(e); if (!e.Handled) KeyAction(e); };
            Box.KeyPress += (s, e) => OnKeyPress(e);
            Box.KeyUp += (s, e) => OnKeyUp(e);
            Box.GotFocus += (s, e) => { if (Highlight) Box.SelectAll(); relay = true; OnGotFocus(e); relay = false; };
            Box.LostFocus += (s, e) => { relay = true; OnLostFocus(e); relay = false; };
            Box.TextChanged += (s, e) => BoxChanged();
            Box.MouseUp += (s, e) => { if (entered && Highlight && Box.SelectionLength == 0) Box.SelectAll(); entered = false; };
            Box.MouseWheel += (s, e) => { if (Spin.AllowSpin && Spin.SpinOnWheel && !ReadOnly) SpinBy(Math.Sign(e.Delta)); };
        }

        protected override Size DefaultSize => new Size(100, 19);

        // ---- properties the designers set ----
        public CrLfMode AcceptsCrLf { get; set; }

        public ContentAlignment ContentAlignment
        {
            get => align;
            set
            {
                align = value;
                int a = (int)value;
                Box.TextAlign = (a & 0x444) != 0 ? HorizontalAlignment.Right : (a & 0x222) != 0 ? HorizontalAlignment.Center : HorizontalAlignment.Left;
            }
        }

        public Color DisabledBackColor { get => disabledBack; set { disabledBack = value; ApplyColors(); } }
        public Color DisabledForeColor { get => disabledFore; set { disabledFore = value; ApplyColors(); } }
        public FlatStyleEx FlatStyle { get => flat; set { flat = value; ApplyLook(); } }
        public new BorderStyle BorderStyle { get => border; set { border = value; ApplyLook(); } }
        public new ImeMode ImeMode { get => Box.ImeMode; set => Box.ImeMode = value; }

        /// <summary>Longest text the user may enter, counted in MaxLengthUnit.</summary>
        public int MaxLength { get; set; } = 32767;
        public LengthUnit MaxLengthUnit { get; set; }

        public bool ReadOnly { get => readOnly; set { readOnly = value; Box.ReadOnly = value || LockedText; ReadOnlyChanged?.Invoke(this, EventArgs.Empty); } }
        public event EventHandler ReadOnlyChanged;

        /// <summary>True once the user changed the text; code sets and clears it.</summary>
        public bool Modified { get => modified; set => modified = value; }

        public int SelectionStart { get => Box.SelectionStart; set => Box.SelectionStart = value; }
        public int SelectionLength { get => Box.SelectionLength; set => Box.SelectionLength = value; }

        public DropDownSettings DropDown { get; } = new DropDownSettings();
        public SpinSettings Spin { get; } = new SpinSettings();
        public EditorCollection<SideButtonBase> SideButtons { get; } = new EditorCollection<SideButtonBase>();

        /// <summary>True while the drop-down (list, calendar) is open.</summary>
        public bool DroppedDown => popup != null && popup.Visible;

        public event EventHandler<DropDownOpeningEventArgs> DropDownOpening;

        public override string Text { get => Box.Text; set { SetBox(value ?? ""); Modified = false; } }

        public void BeginInit() { }
        public void EndInit() => ShowValue();

        // ---- what the kinds of editor change ----
        internal virtual bool Highlight => true;
        internal virtual bool LockedText => false;
        internal virtual bool Allowed(char c) => true;
        internal virtual bool SpinBy(int step) => false;
        internal virtual Control CreateDropDownContent() => null;
        /// <summary>Puts the value into the edit area: edit form while focused, display form otherwise.</summary>
        internal virtual void ShowValue() { }
        /// <summary>Takes the typed text as the value when the user leaves the editor.</summary>
        internal virtual void Commit() { }

        /// <summary>Filters a piece of typed or pasted text before it goes in beside the rest.</summary>
        internal virtual string Accept(string ins, string rest)
        {
            if (ins.IndexOfAny(new[] { '\r', '\n' }) >= 0)
            {
                if (AcceptsCrLf != CrLfMode.Cut) return "";
                ins = ins.Replace("\r", "").Replace("\n", "");
            }
            var sb = new StringBuilder();
            foreach (char c in ins) if (Allowed(c)) sb.Append(c);
            ins = sb.ToString();
            while (ins.Length > 0 && LengthOf(rest + ins) > MaxLength) ins = ins.Substring(0, ins.Length - 1);
            return ins;
        }

        internal int LengthOf(string s)
        {
            if (MaxLengthUnit == LengthUnit.Char) return s.Length;
            if (Sjis != null) return Sjis.GetByteCount(s);
            int n = 0;
            foreach (char c in s) n += c < 0x80 || (c >= 0xFF61 && c <= 0xFF9F) ? 1 : 2;
            return n;
        }

        static Encoding GetSjis()
        {
            try { return Encoding.GetEncoding(932); } catch { return null; }
        }

        internal static char Narrow(char c) => c >= '０' && c <= '９' ? (char)(c - '０' + '0') : c;

        // ---- edit area ----
        internal void SetBox(string s)
        {
            quiet = true;
            try { Box.Text = s; } finally { quiet = false; }
            if (Box.Focused) Box.SelectionStart = Box.TextLength;
            last = Box.Text;
            RaiseTextChanged();
        }

        void BoxChanged()
        {
            if (quiet) return;
            string old = last, now = Box.Text;
            int p = 0, s = 0;
            while (p < old.Length && p < now.Length && old[p] == now[p]) p++;
            while (s < old.Length - p && s < now.Length - p && old[old.Length - 1 - s] == now[now.Length - 1 - s]) s++;
            string pre = now.Substring(0, p), suf = now.Substring(now.Length - s), ins = now.Substring(p, now.Length - p - s);
            string ok = Accept(ins, pre + suf);
            if (ok != ins)
            {
                // a key refused whole leaves the text and the selection it replaced as they were
                quiet = true;
                try { Box.Text = ok == "" ? old : pre + ok + suf; } finally { quiet = false; }
                if (ok == "") Box.Select(p, old.Length - p - s); else Box.SelectionStart = p + ok.Length;
            }
            last = Box.Text;
            if (last == old) return;
            Modified = true;
            Dirty = true;
            RaiseTextChanged();
        }

        /// <summary>TextChanged follows Text, not the edit area's switches between edit and display form.</summary>
        void RaiseTextChanged()
        {
            string t = Text;
            if (t == shown) return;
            shown = t;
            OnTextChanged(EventArgs.Empty);
        }

        void KeyAction(KeyEventArgs e)
        {
            if ((e.KeyCode == Keys.Up || e.KeyCode == Keys.Down) && e.Modifiers == Keys.None
                && Spin.AllowSpin && Spin.SpinOnKeys && !ReadOnly && SpinBy(e.KeyCode == Keys.Up ? 1 : -1))
                e.Handled = true;
        }

        internal bool RunShortcut(Keys keys) => Shortcuts != null && Shortcuts.Run(keys);

        // GotFocus and LostFocus are those of the edit area; focusing the editor focuses the edit area.
        protected override void OnGotFocus(EventArgs e) { if (relay) base.OnGotFocus(e); else Box.Focus(); }
        protected override void OnLostFocus(EventArgs e) { if (relay) base.OnLostFocus(e); }

        protected override void OnEnter(EventArgs e)
        {
            entered = Editing = true;
            ShowValue();
            if (Highlight) Box.SelectAll();
            base.OnEnter(e);
        }

        protected override void OnLeave(EventArgs e)
        {
            Commit();
            Dirty = Editing = false;
            ShowValue();
            base.OnLeave(e);
        }

        // ---- looks ----
        protected override void OnBackColorChanged(EventArgs e) { base.OnBackColorChanged(e); ApplyColors(); }
        protected override void OnForeColorChanged(EventArgs e) { base.OnForeColorChanged(e); ApplyColors(); }
        protected override void OnEnabledChanged(EventArgs e) { base.OnEnabledChanged(e); ApplyColors(); }
        protected override void OnTabStopChanged(EventArgs e) { base.OnTabStopChanged(e); Box.TabStop = TabStop; }

        void ApplyColors()
        {
            Box.BackColor = Enabled ? BackColor : disabledBack;
            Box.ForeColor = Enabled ? ForeColor : disabledFore;
        }

        void ApplyLook()
        {
            Box.BorderStyle = border == BorderStyle.None ? BorderStyle.None : flat == FlatStyleEx.Flat ? BorderStyle.FixedSingle : border;
            foreach (Control c in Controls) c.Invalidate(true);
        }

        void LayoutButtons()
        {
            foreach (var b in SideButtons)
            {
                var c = b.GetControl(this);
                if (!Controls.Contains(c)) Controls.Add(c);
                c.Visible = b.Visible != ButtonVisibility.NotShown;
            }
            Box.BringToFront();   // docked last, so it fills what the buttons leave
        }

        // ---- drop-down ----
        internal void OpenDropDown()
        {
            if (!DropDown.AllowDrop) return;
            var e = new DropDownOpeningEventArgs();
            DropDownOpening?.Invoke(this, e);
            if (e.Cancel || ReadOnly || !Enabled) return;
            var content = CreateDropDownContent();
            if (content == null) return;
            popup = new ToolStripDropDown { Padding = Padding.Empty, AutoClose = true };
            popup.Items.Add(new ToolStripControlHost(content) { Margin = Padding.Empty, Padding = Padding.Empty, AutoSize = false, Size = content.Size });
            popup.Closed += (s, a) =>
            {
                popup = null;
                // Mono: Close() leaves the closed drop-down as the keyboard capture (only Dismiss releases it),
                // so the keys typed afterwards went to the hidden list
                typeof(ToolStrip).GetProperty("KeyboardActive", BindingFlags.Instance | BindingFlags.NonPublic)?.SetValue(s, false);
                if (IsDisposed) return;
                Box.Focus();
                ShowValue();
            };
            popup.Show(this, new Point(0, Height));
            content.Focus();
        }

        internal void CloseDropDown() => popup?.Close();

        // ---- named actions (GcShortcut) ----
        internal void SwitchDropDown()
        {
            if (popup != null) CloseDropDown(); else OpenDropDown();
        }

        internal void ShortcutClear()
        {
            if (ReadOnly) return;
            Text = "";
            Modified = true;
        }
    }

    /// <summary>The edit area: a TextBox that lets the editor's shortcuts see keys first.</summary>
    internal sealed class InnerBox : TextBox
    {
        internal EditBase Owner;
        protected override bool ProcessCmdKey(ref Message msg, Keys keyData) =>
            (Owner != null && Owner.RunShortcut(keyData)) || base.ProcessCmdKey(ref msg, keyData);
    }
}
