/*
 * Clicks a grid cell through the control's protected mouse-down and mouse-up handlers, so the
 * grid's own selection and checkbox logic runs as for a real click.
 */
using System.Drawing;
using System.Reflection;
using System.Windows.Forms;
using FarPoint.Win.Spread;

namespace MiteRio.CS.Tests
{
    /// <summary>一覧の操作をユーザーと同じ入口 (コントロールのマウス処理) で行う。</summary>
    public static class Spread
    {
        /// <summary>一覧のセルをクリックする (押して離す)</summary>
        public static void ClickCell(FpSpread spd, int row, int col)
        {
            Rectangle rc = spd.GetCellRectangle(0, 0, row, col);
            // Aimed two pixels inside the cell's corner so the hit lands in the cell, not on its
            // border.
            var e = new MouseEventArgs(MouseButtons.Left, 1, rc.X + 2, rc.Y + 2, 0);
            foreach (var on in new[] { "OnMouseDown", "OnMouseUp" })
                typeof(Control).GetMethod(on, BindingFlags.Instance | BindingFlags.NonPublic).Invoke(spd, new object[] { e });
            Application.DoEvents();
        }
    }
}
