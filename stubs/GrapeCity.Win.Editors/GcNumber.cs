// Stand-in for InputMan's GcNumber (GrapeCity.Win.Editors): a numeric box holding a Decimal? value.
// Its integer part (digits, minimum digits, group separator) and decimal part (digits) limit and
// format the value; Text is the plain number ("-1234.5"), the box shows it with group separators
// when not focused. Values outside MinValue..MaxValue are refused.
using System;
using System.Globalization;
using System.Linq;
using System.Text;

namespace GrapeCity.Win.Editors
{
    public class NumberIntegerPartField
    {
        int min = 1, max = 28;
        char sep = ',';
        internal Action Changed;
        /// <summary>Digits always shown, padded with zeros.</summary>
        public int MinDigits { get => min; set { min = value; Changed?.Invoke(); } }
        /// <summary>Most digits the user may type.</summary>
        public int MaxDigits { get => max; set { max = value; Changed?.Invoke(); } }
        /// <summary>Separator of thousands; '\0' for none.</summary>
        public char GroupSeparator { get => sep; set { sep = value; Changed?.Invoke(); } }
    }

    public class NumberDecimalPartField
    {
        int min, max;
        internal Action Changed;
        internal int MinDigits { get => min; set { min = value; Changed?.Invoke(); } }
        public int MaxDigits { get => max; set { max = value; Changed?.Invoke(); } }
    }

    public class NumberFields
    {
        public NumberIntegerPartField IntegerPart { get; } = new NumberIntegerPartField();
        public NumberDecimalPartField DecimalPart { get; } = new NumberDecimalPartField();
    }

    public class GcNumber : EditBase
    {
        decimal? value;

        public GcNumber()
        {
            Fields.IntegerPart.Changed = Fields.DecimalPart.Changed = ShowValue;
        }

        public NumberFields Fields { get; } = new NumberFields();
        public bool HighlightText { get; set; }
        public decimal MinValue { get; set; } = decimal.MinValue;
        public decimal MaxValue { get; set; } = decimal.MaxValue;
        /// <summary>What is done with typed text that is no number or lies outside MinValue..MaxValue.</summary>
        public ValueProcessOption InvalidValueAction { get; set; }
        /// <summary>Raised when invalid input was reverted under ReversionAndRaisingEvent.</summary>

        /// <summary>The number, or null when the box is empty. While the user types, the typed number once it parses.</summary>
        public decimal? Value
        {
            get => Dirty && Parse(Box.Text, out var v) && InRange(v) ? v : value;
            set { this.value = value; Dirty = false; ShowValue(); }
        }

        public override string Text
        {
            get { var v = Value; return v == null ? "" : Format(v.Value, false); }
            set { this.value = Parse(value ?? "", out var v) ? v : null; Dirty = false; Modified = false; ShowValue(); }
        }

        internal override bool Highlight => HighlightText;

        bool InRange(decimal? v) => v == null || (v >= MinValue && v <= MaxValue);

        internal override void ShowValue() => SetBox(value == null ? "" : Format(value.Value, !Editing));

        internal override void Commit()
        {
            if (!Dirty) return;
            if (Parse(Box.Text, out var v) && InRange(v)) value = v;
        }

        string Format(decimal v, bool groups)
        {
            string s = Math.Abs(v).ToString(CultureInfo.InvariantCulture), i = s, f = "";
            int dot = s.IndexOf('.');
            if (dot >= 0) { i = s.Substring(0, dot); f = s.Substring(dot + 1).TrimEnd('0'); }
            f = f.PadRight(Fields.DecimalPart.MinDigits, '0');
            i = i.TrimStart('0').PadLeft(Fields.IntegerPart.MinDigits, '0');
            char sep = Fields.IntegerPart.GroupSeparator;
            if (groups && sep != '\0')
                for (int k = i.Length - 3; k > 0; k -= 3) i = i.Insert(k, sep.ToString());
            return (v < 0 ? "-" : "") + i + (f.Length > 0 ? "." + f : "");
        }

        /// <summary>Reads "-1,234.5" (sign before or after); null for an empty box; false past the digits allowed.</summary>
        bool Parse(string s, out decimal? v)
        {
            v = null;
            char sep = Fields.IntegerPart.GroupSeparator;
            if (sep != '\0') s = s.Replace(sep.ToString(), "");
            s = s.Replace(" ", "");
            bool neg = s.StartsWith("-") || s.EndsWith("-");
            s = s.Trim('-', '+');
            if (s.Length == 0) return true;
            if (!Shape(s)) return false;
            if (!decimal.TryParse(s, NumberStyles.AllowDecimalPoint, CultureInfo.InvariantCulture, out var d)) return false;
            v = neg ? -d : d;
            return true;
        }

        bool Shape(string s)
        {
            var p = s.Split('.');
            return p.Length <= 2 && p.All(x => x.All(c => c >= '0' && c <= '9')) && (p[0].Length > 0 || p.Length == 2)
                && p[0].TrimStart('0').Length <= Fields.IntegerPart.MaxDigits
                && (p.Length == 1 || p[1].Length <= Fields.DecimalPart.MaxDigits);
        }

        internal override string Accept(string ins, string rest)
        {
            ins = base.Accept(new string(ins.Select(Narrow).ToArray()), rest);
            var t = (rest + ins).Replace(Fields.IntegerPart.GroupSeparator.ToString(), "").Replace(" ", "").Trim('-', '+');
            return t.Length == 0 || Shape(t) ? ins : "";   // more digits than allowed: the key is refused
        }

        internal override bool Allowed(char c) =>
            (c >= '0' && c <= '9') || c == '-' || c == '+' || c == ' ' || (c == Fields.IntegerPart.GroupSeparator && c != '\0')
            || (c == '.' && Fields.DecimalPart.MaxDigits > 0);

        internal override bool SpinBy(int step)
        {
            decimal n = (Value ?? 0) + step;
            if (n > MaxValue) n = Spin.Wrap ? MinValue : MaxValue;
            if (n < MinValue) n = Spin.Wrap ? MaxValue : MinValue;
            Value = n;
            Modified = true;
            return true;
        }

        // ---- named actions (GcShortcut) ----
        internal void SetZero() => Set(0);

        internal void SwitchSign() { if (Value != null) Set(-Value.Value); }

        internal void ApplyRecommendedValue() { if (Value == null) Set(Math.Min(Math.Max(0, MinValue), MaxValue)); }

        void Set(decimal n)
        {
            if (ReadOnly || !InRange(n)) return;
            Value = n;
            Modified = true;
        }
    }
}
