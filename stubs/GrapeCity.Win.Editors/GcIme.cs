// Stand-in for InputMan's GcIme (GrapeCity.Win.Editors): copies the reading of what is typed into a
// control to another control, as hiragana. Without an IME to ask, the reading is the kana typed
// (katakana turned to hiragana); other characters add nothing.
using System.Collections.Generic;
using System.ComponentModel;
using System.Text;
using System.Windows.Forms;

namespace GrapeCity.Win.Editors
{
    public class ReadingStringOutput
    {
        internal readonly Control Target;
        internal readonly ReadingStringOutputMode Mode;

        public ReadingStringOutput(Control target, ReadingStringOutputMode mode)
        {
            Target = target;
            Mode = mode;
        }
    }

    public class GcIme : Component
    {
        readonly Dictionary<Control, ReadingStringOutput> outputs = new Dictionary<Control, ReadingStringOutput>();
        readonly Dictionary<Control, string> lastText = new Dictionary<Control, string>();

        public GcIme(IContainer container) { container?.Add(this); }

        public void SetReadingStringOutput(Control control, ReadingStringOutput output)
        {
            if (!outputs.ContainsKey(control)) control.TextChanged += OnTextChanged;
            outputs[control] = output;
            lastText[control] = control.Text;
        }

        void OnTextChanged(object sender, System.EventArgs e)
        {
            var c = (Control)sender;
            string old = lastText[c], now = c.Text;
            lastText[c] = now;
            var o = outputs[c];
            if (o?.Target == null || !c.ContainsFocus || now.Length <= old.Length) return;
            int p = 0;
            while (p < old.Length && old[p] == now[p]) p++;
            var sb = new StringBuilder();
            foreach (char ch in now.Substring(p, now.Length - old.Length))
            {
                if (ch >= 0x30A1 && ch <= 0x30F6) sb.Append((char)(ch - 0x60));      // katakana to hiragana
                else if ((ch >= 0x3041 && ch <= 0x309F) || ch == 0x30FC || ch == ' ' || ch == '\u3000') sb.Append(ch);
            }
            if (sb.Length > 0) o.Target.Text += sb.ToString();
        }
    }
}
