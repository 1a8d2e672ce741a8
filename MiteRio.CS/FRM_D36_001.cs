/*
 * Adds a bottom-docked description label to pnl1 and, when a control wired to NrmCtl_GotFocus gets
 * focus, shows text chosen by that control's name.
 */
using System;
using System.Windows.Forms;
namespace MiteRio
{
    /// <summary>D36 仕入先消込 (part 007 は宣言のみ): コントロールのフォーカス時に説明行を出す。</summary>
    public partial class FRM_D36_001
    {
        private Label lblSetumei;

        public FRM_D36_001()
        {
            lblFrmTitle.Text = "仕入先消込";
            lblSetumei = new Label { Name = "lblSetumei", Dock = DockStyle.Bottom, Height = 20, BorderStyle = BorderStyle.Fixed3D };
            pnl1.Controls.Add(lblSetumei);
        }

        private void NrmCtl_GotFocus(object sender, EventArgs e)
        {
            ShowSetumei(((Control)sender).Name);
        }

        private void ShowSetumei(string PI_CtrlName)
        {
            // Cleared first, so any control other than btnF12 leaves the line blank.
            lblSetumei.Text = "";
            if (PI_CtrlName == btnF12.Name) lblSetumei.Text = "【終了】この画面を終了します";
        }
    }
}
