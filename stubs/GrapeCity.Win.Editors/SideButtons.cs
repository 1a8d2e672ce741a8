// Stand-in for InputMan (GrapeCity.Win.Editors): side buttons of an editor. A DropDownButton opens the
// editor's drop-down (raising DropDownOpening); a SpinButton spins its value up or down.
using System.Drawing;
using System.Windows.Forms;

namespace GrapeCity.Win.Editors
{
    public abstract class SideButtonBase
    {
        ButtonVisibility visible;
        Control control;
        internal EditBase Owner;

        public string Name { get; set; }

        public ButtonVisibility Visible
        {
            get => visible;
            set { visible = value; if (control != null) control.Visible = value != ButtonVisibility.NotShown; }
        }

        bool enabled = true;
        /// <summary>A disabled side button does not react to clicks.</summary>
        public bool Enabled
        {
            get => enabled;
            set { enabled = value; if (control != null) control.Enabled = value; }
        }

        internal Control GetControl(EditBase owner)
        {
            Owner = owner;
            if (control == null) { control = Create(); control.Enabled = enabled; }
            return control;
        }

        internal abstract Control Create();
    }

    public class DropDownButton : SideButtonBase
    {
        internal override Control Create()
        {
            var b = new ArrowButton(ScrollButton.Down, this) { Dock = DockStyle.Right, Width = 17 };
            b.Click += (s, e) => Owner.OpenDropDown();
            return b;
        }
    }

    public class SpinButton : SideButtonBase
    {
        internal override Control Create()
        {
            var p = new Panel { Dock = DockStyle.Right, Width = 15 };
            var up = new ArrowButton(ScrollButton.Up, this) { Dock = DockStyle.Top };
            var down = new ArrowButton(ScrollButton.Down, this) { Dock = DockStyle.Fill };
            p.Controls.Add(down);
            p.Controls.Add(up);
            p.Resize += (s, e) => up.Height = p.Height / 2;
            up.Click += (s, e) => Step(1);
            down.Click += (s, e) => Step(-1);
            return p;
        }

        void Step(int step)
        {
            if (Owner.Spin.AllowSpin && !Owner.ReadOnly && Owner.Enabled) Owner.SpinBy(step);
        }
    }

    /// <summary>A button drawn with an arrow that never takes the focus from the edit area.</summary>
    internal sealed class ArrowButton : Control
    {
        readonly ScrollButton kind;
        readonly SideButtonBase button;
        bool pressed;

        internal ArrowButton(ScrollButton kind, SideButtonBase button)
        {
            this.kind = kind;
            this.button = button;
            SetStyle(ControlStyles.Selectable, false);
            SetStyle(ControlStyles.AllPaintingInWmPaint | ControlStyles.UserPaint | ControlStyles.OptimizedDoubleBuffer | ControlStyles.ResizeRedraw, true);
            TabStop = false;
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            var state = pressed ? ButtonState.Pushed : ButtonState.Normal;
            if (button.Owner != null && button.Owner.FlatStyle == FlatStyleEx.Flat) state |= ButtonState.Flat;
            if (!Enabled) state |= ButtonState.Inactive;
            ControlPaint.DrawScrollButton(e.Graphics, new Rectangle(Point.Empty, ClientSize), kind, state);
        }

        protected override void OnMouseDown(MouseEventArgs e)
        {
            pressed = true;
            Invalidate();
            if (button.Owner != null && !button.Owner.ContainsFocus) button.Owner.Focus();
            base.OnMouseDown(e);
        }
        protected override void OnMouseUp(MouseEventArgs e) { pressed = false; Invalidate(); base.OnMouseUp(e); }
    }
}
