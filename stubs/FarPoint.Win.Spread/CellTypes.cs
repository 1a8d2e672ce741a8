// Stand-in for SPREAD for Windows Forms (assembly FarPoint.Win.Spread): the cell types. Each one
// turns a cell's Value into the text shown (Cell.Text) and a text set on the cell into a Value.
using System;
using System.Globalization;

namespace FarPoint.Win.Spread.CellType
{
    public enum LeadingZero { Yes, No }
    public enum DateTimeFormat { ShortDate, LongDate }

    /// <summary>Base of the cell types: formats a value for display and parses a text back.</summary>
    public abstract class BaseCellType
    {
        internal virtual string Format(object value) => value == null ? "" : Convert.ToString(value, CultureInfo.CurrentCulture);
        internal virtual object Parse(string text) => string.IsNullOrEmpty(text) ? null : text;
    }

    /// <summary>Plain text.</summary>
    public class TextCellType : BaseCellType { }

    /// <summary>A check box; the value is a Boolean.</summary>
    public class CheckBoxCellType : BaseCellType
    {
        internal static bool IsChecked(object v)
        {
            if (v == null || v is DBNull) return false;
            if (v is bool b) return b;
            if (v is string s) return bool.TryParse(s, out b) ? b : decimal.TryParse(s, out var d) && d != 0;
            try { return Convert.ToDecimal(v) != 0; } catch { return false; }
        }
        internal override string Format(object value) => value == null ? "" : IsChecked(value).ToString();
        internal override object Parse(string text) => string.IsNullOrEmpty(text) ? null : (object)IsChecked(text);
    }

    /// <summary>A date, shown in the short or long date pattern of the current culture.</summary>
    public class DateTimeCellType : BaseCellType
    {
        public DateTimeFormat DateTimeFormat { get; set; }
        internal override string Format(object value)
        {
            if (value is string s && DateTime.TryParse(s, out var p)) value = p;
            return value is DateTime d ? d.ToString(DateTimeFormat == DateTimeFormat.LongDate ? "D" : "d") : base.Format(value);
        }
        internal override object Parse(string text) =>
            DateTime.TryParse(text, out var d) ? d : base.Parse(text);
    }

    /// <summary>A number with fixed decimals, group separators and an optional currency symbol.</summary>
    public class CurrencyCellType : BaseCellType
    {
        public int DecimalPlaces { get; set; } = NumberFormatInfo.CurrentInfo.CurrencyDecimalDigits;
        public decimal MinimumValue { get; set; } = -99999999999999m;
        public decimal MaximumValue { get; set; } = 99999999999999m;
        public string Separator { get; set; } = NumberFormatInfo.CurrentInfo.NumberGroupSeparator;
        public bool ShowSeparator { get; set; }
        public bool ShowCurrencySymbol { get; set; } = true;
        public LeadingZero LeadingZero { get; set; }

        internal static bool TryDecimal(object v, out decimal d)
        {
            d = 0;
            if (v == null || v is DBNull || v is bool) return false;
            if (v is string s) return decimal.TryParse(s.Replace(",", ""), NumberStyles.Any, CultureInfo.CurrentCulture, out d);
            try { d = Convert.ToDecimal(v, CultureInfo.CurrentCulture); return true; } catch { return false; }
        }

        internal override string Format(object value)
        {
            if (!TryDecimal(value, out var d)) return base.Format(value);
            var nf = (NumberFormatInfo)CultureInfo.CurrentCulture.NumberFormat.Clone();
            nf.NumberGroupSeparator = Separator ?? "";
            string s = Math.Round(d, DecimalPlaces, MidpointRounding.AwayFromZero)
                .ToString((ShowSeparator ? "N" : "F") + DecimalPlaces, nf);
            if (LeadingZero == LeadingZero.No && DecimalPlaces > 0)
            {
                if (s.StartsWith("0" + nf.NumberDecimalSeparator)) s = s.Substring(1);
                else if (s.StartsWith("-0" + nf.NumberDecimalSeparator)) s = "-" + s.Substring(2);
            }
            return ShowCurrencySymbol ? nf.CurrencySymbol + s : s;
        }

        internal override object Parse(string text)
        {
            if (string.IsNullOrEmpty(text)) return null;
            string t = text.Replace(NumberFormatInfo.CurrentInfo.CurrencySymbol, "");
            if (!string.IsNullOrEmpty(Separator)) t = t.Replace(Separator, "");
            return decimal.TryParse(t, NumberStyles.Any, CultureInfo.CurrentCulture, out var d) ? d : (object)text;
        }
    }
}
