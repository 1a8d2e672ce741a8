// Stand-in for InputMan's GcShortcut (GrapeCity.Win.Editors): maps keys pressed in a control to named
// actions on a target object (SwitchDropDown, SetZero, SwitchSign, ApplyRecommendedValue,
// ShortcutClear, SetNow on the editors; otherwise any parameterless method of that name).
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Reflection;
using System.Windows.Forms;

namespace GrapeCity.Win.Editors
{
    public class ShortcutCollection
    {
        readonly Keys[] keys;
        readonly object[] targets;
        readonly string[] actions;

        public ShortcutCollection(Keys[] keys, object[] targets, string[] actions)
        {
            this.keys = keys ?? new Keys[0];
            this.targets = targets ?? new object[0];
            this.actions = actions ?? new string[0];
        }

        /// <summary>Runs the actions bound to the key; true when one ran.</summary>
        internal bool Run(Keys key)
        {
            bool ran = false;
            for (int i = 0; i < keys.Length && i < targets.Length && i < actions.Length; i++)
                if (keys[i] == key) ran |= Invoke(targets[i], actions[i]);
            return ran;
        }

        static bool Invoke(object target, string action)
        {
            var m = target?.GetType().GetMethod(action ?? "", BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic, null, Type.EmptyTypes, null);
            if (m == null) return false;
            m.Invoke(target, null);
            return true;
        }
    }

    public class GcShortcut : Component
    {
        readonly Dictionary<Control, ShortcutCollection> others = new Dictionary<Control, ShortcutCollection>();

        public GcShortcut(IContainer container) { container?.Add(this); }

        /// <summary>Binds the keys of the collection while the control has the focus (null unbinds).</summary>
        public void SetShortcuts(Control control, ShortcutCollection shortcuts)
        {
            if (control is EditBase editor) { editor.Shortcuts = shortcuts; return; }
            if (!others.ContainsKey(control)) control.KeyDown += OnKeyDown;
            others[control] = shortcuts;
        }

        void OnKeyDown(object sender, KeyEventArgs e)
        {
            if (others.TryGetValue((Control)sender, out var sc) && sc != null && sc.Run(e.KeyData))
                e.Handled = e.SuppressKeyPress = true;
        }
    }
}
