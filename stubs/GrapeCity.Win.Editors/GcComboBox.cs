// Stand-in for InputMan's GcComboBox (GrapeCity.Win.Editors): a combo box of ListItems, each with
// SubItems shown as columns in the drop-down list; the box shows the chosen item's first column.
// Selects by index, by the list, by Up/Down or the wheel, or by typed text matching an item.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

namespace GrapeCity.Win.Editors
{
    public class SubItem
    {
        public object Value { get; set; }
    }

    public class ListItem
    {
        public EditorCollection<SubItem> SubItems { get; } = new EditorCollection<SubItem>();
        public object Tag { get; set; }
        /// <summary>Hidden items stay in Items but are not listed nor reached by spinning.</summary>
        public bool Visible { get; set; } = true;
        public string Text => SubItems.Count > 0 ? Convert.ToString(SubItems[0].Value) ?? "" : "";
    }

    public class ListHeaderPaneSettings
    {
        /// <summary>Kept; the list has no column captions to show.</summary>
        public bool Visible { get; set; } = true;
    }

    public class ListItemStyle
    {
        public Color BackColor { get; set; } = SystemColors.Window;
        public Color ForeColor { get; set; } = SystemColors.GrayText;
    }

    public class GcComboBox : EditBase
    {
        int index = -1;
        ComboBoxStyle style = ComboBoxStyle.DropDown;

        public GcComboBox()
        {
            Items.Changed = () => { if (index >= Items.Count) index = -1; ShowValue(); };
            SideButtons.Add(new DropDownButton());
            Box.MouseDown += (s, e) => { if (style == ComboBoxStyle.DropDownList) SwitchDropDown(); };
        }

        public EditorCollection<ListItem> Items { get; } = new EditorCollection<ListItem>();
        public ListHeaderPaneSettings ListHeaderPane { get; } = new ListHeaderPaneSettings();
        /// <summary>Colours of the list when the box is read-only or disabled.</summary>
        public ListItemStyle ListDisabledItemStyle { get; } = new ListItemStyle();

        /// <summary>DropDownList: the text can only be chosen from the list.</summary>
        public ComboBoxStyle DropDownStyle
        {
            get => style;
            set { style = value; ReadOnly = ReadOnly; }
        }

        public int SelectedIndex
        {
            get => index;
            set
            {
                if (value < -1 || value >= Items.Count) throw new ArgumentOutOfRangeException(nameof(value));
                index = value;
                ShowValue();
            }
        }

        public ListItem SelectedItem => index >= 0 ? Items[index] : null;

        public override string Text
        {
            get => style == ComboBoxStyle.DropDownList ? SelectedItem?.Text ?? "" : Box.Text;
            set
            {
                value = value ?? "";
                index = IndexOfText(value);
                if (index < 0 && style != ComboBoxStyle.DropDownList) SetBox(value); else ShowValue();
                Modified = false;
            }
        }

        int IndexOfText(string s)
        {
            for (int i = 0; i < Items.Count; i++) if (Items[i].Text == s) return i;
            return -1;
        }

        internal override bool LockedText => style == ComboBoxStyle.DropDownList;

        internal override void ShowValue()
        {
            if (index >= 0) SetBox(Items[index].Text);
            else if (style == ComboBoxStyle.DropDownList) SetBox("");
        }

        internal override void Commit()
        {
            if (Dirty) index = IndexOfText(Box.Text);
        }

        void Choose(int i)
        {
            index = i;
            Modified = true;
            Dirty = false;
            ShowValue();
        }

        internal override bool SpinBy(int step)
        {
            var shown = Enumerable.Range(0, Items.Count).Where(i => Items[i].Visible).ToList();
            if (shown.Count == 0) return false;
            int at = shown.IndexOf(index) + step;
            if (shown.IndexOf(index) < 0) at = step > 0 ? 0 : shown.Count - 1;
            if (at < 0 || at >= shown.Count)
            {
                if (!Spin.Wrap) return true;
                at = (at + shown.Count) % shown.Count;
            }
            Choose(shown[at]);
            return true;
        }

        internal override Control CreateDropDownContent()
        {
            var shown = Items.Where(i => i.Visible).ToList();
            if (shown.Count == 0) return null;
            var list = new ListBox { DrawMode = DrawMode.OwnerDrawFixed, IntegralHeight = false, Font = Font, BorderStyle = BorderStyle.FixedSingle };
            list.ItemHeight = Font.Height + 2;
            if (ReadOnly || !Enabled) { list.BackColor = ListDisabledItemStyle.BackColor; list.ForeColor = ListDisabledItemStyle.ForeColor; }
            int cols = shown.Max(i => i.SubItems.Count);
            var widths = new int[cols];
            foreach (var it in shown)
                for (int c = 0; c < it.SubItems.Count; c++)
                    widths[c] = Math.Max(widths[c], TextRenderer.MeasureText(Convert.ToString(it.SubItems[c].Value) ?? "", Font).Width);
            list.Items.AddRange(shown.Cast<object>().ToArray());
            list.DrawItem += (s, e) =>
            {
                if (e.Index < 0) return;
                e.DrawBackground();
                var it = (ListItem)list.Items[e.Index];
                int x = e.Bounds.X + 2;
                for (int c = 0; c < it.SubItems.Count; c++)
                {
                    TextRenderer.DrawText(e.Graphics, Convert.ToString(it.SubItems[c].Value) ?? "", Font,
                        new Rectangle(x, e.Bounds.Y, widths[c] + 4, e.Bounds.Height), e.ForeColor, TextFormatFlags.VerticalCenter | TextFormatFlags.Left);
                    x += widths[c] + 8;
                }
            };
            list.Size = new Size(Math.Max(Width, widths.Sum() + 8 * cols + 24), Math.Min(shown.Count, 12) * list.ItemHeight + 4);
            if (SelectedItem != null && SelectedItem.Visible) list.SelectedItem = SelectedItem;
            void Pick()
            {
                if (list.SelectedItem is ListItem li) Choose(Items.IndexOf(li));
                CloseDropDown();
            }
            list.MouseClick += (s, e) => Pick();
            list.KeyDown += (s, e) =>
            {
                if (e.KeyCode == Keys.Enter) { e.Handled = true; Pick(); }
                else if (e.KeyCode == Keys.Escape) { e.Handled = true; CloseDropDown(); }
            };
            return list;
        }
    }
}
