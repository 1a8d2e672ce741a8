// Stand-in for InputMan (GrapeCity.Win.Editors): the enums that the screens' designers and code set.
namespace GrapeCity.Win.Editors
{
    /// <summary>Line breaks in typed or pasted text: Disable refuses the input, Cut drops them.</summary>
    public enum CrLfMode { Disable, Cut }

    /// <summary>Tab characters in typed or pasted text: Disable refuses the input, Cut drops them.</summary>
    public enum TabCharMode { Disable, Cut }

    /// <summary>Border and button look: Flat draws a single-line border and flat buttons.</summary>
    public enum FlatStyleEx { Default, Flat, Popup }

    /// <summary>Where text too long to show is cut (kept; WinForms' TextBox has no ellipsis).</summary>
    public enum EllipsisMode { Auto, EllipsisEnd }

    /// <summary>Unit of MaxLength: characters, or Shift-JIS bytes.</summary>
    public enum LengthUnit { Char, Byte }

    /// <summary>Spaces the user may type: none, half-width, full-width only, or both.</summary>
    public enum AllowSpace { None, Narrow, ZenkakuOnly, Both }

    /// <summary>What a date box selects on entry (both select the whole text).</summary>
    public enum HighlightText { All, WholeText }

    /// <summary>What happens to input that does not parse or lies out of range when the box is left.</summary>
    public enum ValueProcessOption { Restore, ReversionAndRaisingEvent }

    public enum ButtonVisibility { ShowAlways, NotShown }

    public enum ReadingStringOutputMode { Hiragana }
}
