// Stand-in for InputMan's GcTextBox (GrapeCity.Win.Editors): a text box that takes only the
// characters its Format allows, the spaces AllowSpace allows, and up to MaxLength characters or
// Shift-JIS bytes.
namespace GrapeCity.Win.Editors
{
    public class GcTextBox : EditBase
    {
        string format = "";

        public TabCharMode AcceptsTabChar { get; set; }
        public AllowSpace AllowSpace { get; set; } = AllowSpace.Both;
        public EllipsisMode Ellipsis { get; set; }
        /// <summary>Selects the whole text when the box is entered.</summary>
        public bool HighlightText { get; set; }

        /// <summary>Allowed kinds of character, one letter each: A upper-case, a lower-case, 9 digit,
        /// # digit or numeric sign, @ symbol, H any half-width, Z any full-width, K full-width
        /// katakana, N half-width katakana, J hiragana. Empty: any character.</summary>
        public string Format { get => format; set => format = value ?? ""; }

        internal override bool Highlight => HighlightText;

        internal override string Accept(string ins, string rest)
        {
            if (ins.IndexOf('\t') >= 0)
            {
                if (AcceptsTabChar != TabCharMode.Cut) return "";
                ins = ins.Replace("\t", "");
            }
            return base.Accept(ins, rest);
        }

        internal override bool Allowed(char c)
        {
            if (c == ' ') return AllowSpace == AllowSpace.Narrow || AllowSpace == AllowSpace.Both;
            if (c == '\u3000') return AllowSpace == AllowSpace.ZenkakuOnly || AllowSpace == AllowSpace.Both;
            if (format.Length == 0) return true;
            foreach (char f in format) if (Fits(f, c)) return true;
            return false;
        }

        static bool Fits(char f, char c)
        {
            bool half = (c >= 0x20 && c < 0x7F) || (c >= 0xFF61 && c <= 0xFF9F);
            switch (f)
            {
                case 'A': return c >= 'A' && c <= 'Z';
                case 'a': return c >= 'a' && c <= 'z';
                case '9': return c >= '0' && c <= '9';
                case '#': return (c >= '0' && c <= '9') || "+-.,$%\\".IndexOf(c) >= 0;
                case '@': return c < 0x7F && (char.IsPunctuation(c) || char.IsSymbol(c));
                case 'H': return half;
                case 'Z': return !half && c >= 0x20;
                case 'K': return c >= 0x30A1 && c <= 0x30FC;
                case 'N': return c >= 0xFF66 && c <= 0xFF9F;
                case 'J': return (c >= 0x3041 && c <= 0x309F) || c == 0x30FC;
                default: return false;
            }
        }
    }
}
