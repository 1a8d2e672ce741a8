// Stand-in for InputMan's GcDateTime and GcDate (GrapeCity.Win.Editors) and their date fields
// (GrapeCity.Win.Editors.Fields). The input fields give the edit form and the Text (the fields'
// digits without literals, e.g. "20100705"); the display fields give the form shown when the box
// is not focused. Without fields GcDate uses yyyy/MM/dd and GcDateTime yyyy/MM/dd HH:mm:ss.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Globalization;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using F = GrapeCity.Win.Editors.Fields;

namespace GrapeCity.Win.Editors
{
    /// <summary>One piece of a date pattern: a field (y M d H m s) or a literal.</summary>
    internal struct Tok
    {
        internal char F;
        internal bool Zero;
        internal string Lit;
        internal static Tok Field(char f, bool zero = true) => new Tok { F = f, Zero = zero };
        internal static Tok Literal(string s) => new Tok { Lit = s ?? "" };
    }

    public class GcDateTime : EditBase
    {
        DateTime? value;

        /// <summary>
        /// The constructor is internal in this stub, so code outside the library can create only
        /// GcDate; InputMan's GcDateTime is a toolbox control with a public constructor.
        /// </summary>
        internal GcDateTime()
        {
            Fields.Changed = DisplayFields.Changed = ShowValue;
        }

        public EditorCollection<F.DateField> Fields { get; } = new EditorCollection<F.DateField>();
        public EditorCollection<F.DateDisplayField> DisplayFields { get; } = new EditorCollection<F.DateDisplayField>();
        public HighlightText HighlightText { get; set; }
        public char PromptChar { get; set; } = '_';
        public DateTime MinDate { get; set; } = DateTime.MinValue;
        public DateTime MaxDate { get; set; } = DateTime.MaxValue;
        /// <summary>What is done with typed text that is no date or lies outside MinDate..MaxDate.</summary>
        public ValueProcessOption InvalidValueAction { get; set; }
        /// <summary>Raised when invalid input was reverted under ReversionAndRaisingEvent.</summary>

        internal virtual Tok[] DefaultToks => new[] { Tok.Field('y'), Tok.Literal("/"), Tok.Field('M'), Tok.Literal("/"), Tok.Field('d'),
            Tok.Literal(" "), Tok.Field('H'), Tok.Literal(":"), Tok.Field('m'), Tok.Literal(":"), Tok.Field('s') };

        List<Tok> InputToks => Fields.Count > 0 ? Fields.Select(f => f.Tok).ToList() : DefaultToks.ToList();
        List<Tok> DisplayToks => DisplayFields.Count > 0 ? DisplayFields.Select(f => f.Tok).ToList() : InputToks;

        /// <summary>The date, or null when the box is empty. While the user types, the typed date once it parses.</summary>
        public DateTime? Value
        {
            get => Dirty && Parse(Box.Text, out var v) && InRange(v) ? v : value;
            set { this.value = value; Dirty = false; ShowValue(); }
        }

        public override string Text
        {
            get { var v = Value; return v == null ? "" : Format(v.Value, InputToks, true, false); }
            set { this.value = Parse(value ?? "", out var v) ? v : null; Dirty = false; Modified = false; ShowValue(); }
        }

        bool InRange(DateTime? v) => v == null || (v >= MinDate && v <= MaxDate);

        internal override void ShowValue() =>
            SetBox(value == null ? "" : Format(value.Value, Editing ? InputToks : DisplayToks, false, true));

        internal override void Commit()
        {
            if (!Dirty) return;
            if (Parse(Box.Text, out var v) && InRange(v)) value = v;
        }

        static string Format(DateTime d, List<Tok> toks, bool fixedWidth, bool literals)
        {
            var sb = new StringBuilder();
            foreach (var t in toks)
            {
                if (t.F == '\0') { if (literals) sb.Append(t.Lit); continue; }
                int n = Part(d, t.F);
                sb.Append(t.F == 'y' ? n.ToString("0000") : t.Zero || fixedWidth ? n.ToString("00") : n.ToString());
            }
            return sb.ToString();
        }

        static int Part(DateTime d, char f) =>
            f == 'y' ? d.Year : f == 'M' ? d.Month : f == 'd' ? d.Day : f == 'H' ? d.Hour : f == 'm' ? d.Minute : d.Second;

        /// <summary>Reads the fields' numbers: separated by any non-digit, or all digits at the fields' widths.
        /// Parts the fields lack come from the current date (date parts) or are 0 (time parts).</summary>
        bool Parse(string s, out DateTime? v)
        {
            v = null;
            var fields = InputToks.Where(t => t.F != '\0').ToList();
            var parts = Regex.Split(s, "[^0-9]+").Where(p => p != "").ToList();
            if (parts.Count == 0) return s.All(c => !char.IsLetterOrDigit(c));
            if (parts.Count == 1 && fields.Count > 1)
            {
                string digits = parts[0];
                if (digits.Length != fields.Sum(f => f.F == 'y' ? 4 : 2)) return false;
                parts.Clear();
                foreach (var f in fields) { int w = f.F == 'y' ? 4 : 2; parts.Add(digits.Substring(0, w)); digits = digits.Substring(w); }
            }
            if (parts.Count != fields.Count) return false;
            var b = value ?? DateTime.Today;
            int y = b.Year, mo = b.Month, d = b.Day, h = 0, mi = 0, se = 0;
            for (int i = 0; i < parts.Count; i++)
            {
                int n = int.Parse(parts[i], CultureInfo.InvariantCulture);
                switch (fields[i].F)
                {
                    case 'y': y = parts[i].Length <= 2 ? 2000 + n : n; break;
                    case 'M': mo = n; break;
                    case 'd': d = n; break;
                    case 'H': h = n; break;
                    case 'm': mi = n; break;
                    default: se = n; break;
                }
            }
            if (y < 1 || y > 9999 || mo < 1 || mo > 12 || d < 1 || d > DateTime.DaysInMonth(y, mo) || h > 23 || mi > 59 || se > 59) return false;
            v = new DateTime(y, mo, d, h, mi, se);
            return true;
        }

        internal override string Accept(string ins, string rest) => base.Accept(new string(ins.Select(Narrow).ToArray()), rest);

        internal override bool Allowed(char c) =>
            (c >= '0' && c <= '9') || "/-.: ".IndexOf(c) >= 0 || InputToks.Concat(DisplayToks).Any(t => t.F == '\0' && t.Lit.IndexOf(c) >= 0);

        /// <summary>Spins the field under the caret (the last one when the caret is past the fields).</summary>
        internal override bool SpinBy(int step)
        {
            var toks = InputToks;
            var d = Value ?? DateTime.Now;
            int caret = Box.SelectionStart, pos = 0;
            char f = toks.LastOrDefault(t => t.F != '\0').F;
            foreach (var t in toks)
            {
                int len = t.F == '\0' ? t.Lit.Length : Format(d, new List<Tok> { t }, false, false).Length;
                if (t.F != '\0' && caret <= pos + len) { f = t.F; break; }
                pos += len;
            }
            DateTime n;
            try
            {
                n = f == 'y' ? d.AddYears(step) : f == 'M' ? d.AddMonths(step) : f == 'd' ? d.AddDays(step)
                  : f == 'H' ? d.AddHours(step) : f == 'm' ? d.AddMinutes(step) : d.AddSeconds(step);
            }
            catch (ArgumentOutOfRangeException) { n = step > 0 ? DateTime.MaxValue : DateTime.MinValue; }
            if (n > MaxDate) n = Spin.Wrap ? MinDate : MaxDate;
            if (n < MinDate) n = Spin.Wrap ? MaxDate : MinDate;
            Value = n;
            Modified = true;
            Box.SelectionStart = Math.Min(caret, Box.TextLength);
            return true;
        }

        internal override Control CreateDropDownContent()
        {
            var min = new DateTime(1753, 1, 1);
            // Mono's MonthCalendar leaves the day numbers out at small font sizes.
            var cal = new MonthCalendar { MaxSelectionCount = 1, Font = new Font(Font.FontFamily, Math.Max(Font.Size, 11f)) };
            cal.MinDate = MinDate < min ? min : MinDate;
            cal.MaxDate = MaxDate > new DateTime(9998, 12, 31) ? new DateTime(9998, 12, 31) : MaxDate;
            var cur = Value ?? DateTime.Today;
            if (cur >= cal.MinDate && cur <= cal.MaxDate) cal.SetDate(cur);
            cal.Size = cal.PreferredSize;
            cal.DateSelected += (s, e) =>
            {
                Value = e.Start.Date + (Value?.TimeOfDay ?? TimeSpan.Zero);
                Modified = true;
                CloseDropDown();
            };
            cal.KeyDown += (s, e) => { if (e.KeyCode == Keys.Escape) CloseDropDown(); };
            return cal;
        }

        // ---- named actions (GcShortcut) ----
        internal void SetNow()
        {
            if (ReadOnly) return;
            Value = new DateTime(DateTime.Now.Ticks / TimeSpan.TicksPerSecond * TimeSpan.TicksPerSecond);
            Modified = true;
        }

        internal void ApplyRecommendedValue()
        {
            if (Value == null) SetNow();
        }
    }

    public class GcDate : GcDateTime
    {
        internal override Tok[] DefaultToks => new[] { Tok.Field('y'), Tok.Literal("/"), Tok.Field('M'), Tok.Literal("/"), Tok.Field('d') };
    }
}

namespace GrapeCity.Win.Editors.Fields
{
    /// <summary>An input field of a GcDate/GcDateTime.</summary>
    public abstract class DateField { internal abstract Tok Tok { get; } }
    public class DateHourField : DateField { internal override Tok Tok => Tok.Field('H'); }
    public class DateMinuteField : DateField { internal override Tok Tok => Tok.Field('m'); }
    public class DateLiteralField : DateField
    {
        public string Text { get; set; } = "";
        internal override Tok Tok => Tok.Literal(Text);
    }

    /// <summary>A display field of a GcDate/GcDateTime.</summary>
    public abstract class DateDisplayField { internal abstract Tok Tok { get; } }
    public class DateHourDisplayField : DateDisplayField
    {
        public bool ShowLeadingZero { get; set; }
        internal override Tok Tok => Tok.Field('H', ShowLeadingZero);
    }
    public class DateMinuteDisplayField : DateDisplayField
    {
        public bool ShowLeadingZero { get; set; }
        internal override Tok Tok => Tok.Field('m', ShowLeadingZero);
    }
    public class DateLiteralDisplayField : DateDisplayField
    {
        public string Text { get; set; } = "";
        internal override Tok Tok => Tok.Literal(Text);
    }
}
