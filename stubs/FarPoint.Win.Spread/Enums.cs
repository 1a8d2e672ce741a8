// Stand-in for SPREAD for Windows Forms (assembly FarPoint.Win.Spread): the enums, borders and
// ranges that the project's files name. Only the values the files use, plus the default where a
// property needs one.
using System.Drawing;

namespace FarPoint.Win
{
    public enum VisualStyles { On, Off, Auto }

    public enum ComplexBorderSideStyle { ThinLine }

    /// <summary>One side of a border: a line style and its colour.</summary>
    public class ComplexBorderSide
    {
        public ComplexBorderSide(ComplexBorderSideStyle style, Color color) { Style = style; Color = color; }
        internal readonly ComplexBorderSideStyle Style;
        internal readonly Color Color;
    }

    /// <summary>A border of four sides; a side that is Nothing is not drawn.</summary>
    public class ComplexBorder
    {
        public ComplexBorder(ComplexBorderSide left, ComplexBorderSide top, ComplexBorderSide right, ComplexBorderSide bottom)
        { Left = left; Top = top; Right = right; Bottom = bottom; }
        internal readonly ComplexBorderSide Left, Top, Right, Bottom;
    }
}

namespace FarPoint.Win.Spread
{
    public enum CellHorizontalAlignment { General, Left, Center, Right }
    public enum CellVerticalAlignment { General, Top, Center, Bottom }
    public enum GridLines { Both }
    public enum ScrollBarPolicy { AsNeeded, Never }
    public enum VerticalPosition { Nearest, Top }
    public enum HorizontalPosition { Nearest, Left }
    public enum SelectionBlockOptions { None }
    public enum OperationMode { Normal, RowMode }
    public enum TabStripPolicy { AsNeeded, Always }
    public enum TabStripPlacement { Bottom, Top }
    public enum CursorType { Normal }
}

namespace FarPoint.Win.Spread.Model
{
    public enum ReferenceStyle { A1, R1C1 }
    public enum SelectionPolicy { Single }
    public enum SelectionUnit { Cell }

    /// <summary>A block of cells: first row and column, and how many rows and columns.</summary>
    public class CellRange
    {
        public CellRange(int row, int column, int rowCount, int columnCount)
        { Row = row; Column = column; RowCount = rowCount; ColumnCount = columnCount; }
        internal readonly int Row, Column, RowCount, ColumnCount;
    }

    /// <summary>The selection settings of a sheet (SheetView.Models.Selection).</summary>
    public class SelectionModel
    {
        public SelectionPolicy SelectionPolicy { get; set; }
        public SelectionUnit SelectionUnit { get; set; }
    }

    /// <summary>The models of a sheet that the files touch.</summary>
    public class SheetModels
    {
        public SelectionModel Selection { get; } = new SelectionModel();
    }
}
