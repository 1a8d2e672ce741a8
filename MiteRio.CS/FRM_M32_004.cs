/*
 * Small fixed-size dialog for entering a new customer code. OK closes it with DialogResult.OK only
 * when the trimmed entry is not blank, and Cancel closes it with DialogResult.Cancel. The entered
 * text stays in the public txtNewTokskCd for the caller to read.
 */
using System.Drawing;
using System.Windows.Forms;

namespace MiteRio
{
    /// <summary>
    /// 得意先の複写 (F11) で新しい得意先コードを入れる画面。OK で txtNewTokskCd のコードを返す。
    /// </summary>
    public class FRM_M32_004 : Form
    {
        public Ctl_GcColorText txtNewTokskCd;

        public FRM_M32_004()
        {
            Text = "複写";
            FormBorderStyle = FormBorderStyle.FixedDialog;
            StartPosition = FormStartPosition.CenterParent;
            MaximizeBox = MinimizeBox = false;
            ClientSize = new Size(330, 90);
            Controls.Add(new Label { Text = "新しい得意先ｺｰﾄﾞ", Location = new Point(10, 14), AutoSize = true });
            txtNewTokskCd = new Ctl_GcColorText { Location = new Point(130, 10), Size = new Size(180, 22), MaxLength = 14, ImeMode = ImeMode.Disable };
            Controls.Add(txtNewTokskCd);
            var btnOk = new Button { Text = "OK", Location = new Point(140, 52) };
            // A blank or all-space entry leaves DialogResult unset, so the dialog stays open;
            // Enter runs this same check through AcceptButton.
            btnOk.Click += (s, e) => { if (txtNewTokskCd.Text.Trim() != "") DialogResult = DialogResult.OK; };
            var btnCancel = new Button { Text = "キャンセル", DialogResult = DialogResult.Cancel, Location = new Point(230, 52) };
            Controls.Add(btnOk);
            Controls.Add(btnCancel);
            AcceptButton = btnOk;
            CancelButton = btnCancel;
        }
    }
}
