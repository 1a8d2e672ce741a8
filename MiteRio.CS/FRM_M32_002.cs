/*
 * Shows a dialog that edits the search filters of the FRM_M32_001 form that owns it. On load it
 * copies that form's five filter check boxes and five filter text boxes into its own controls,
 * matched by position. On OK it copies them back. bgWorkerHyoji_DoWork reads those owner controls,
 * so the new filters apply at the next list load.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace MiteRio
{
    /// <summary>
    /// 得意先登録の絞込み条件 (F10)。開いた画面 (FRM_M32_001) の絞込み条件を表示し、OK で書き戻す。
    /// 次の表示 (表示ボタン) からその条件で一覧を読む。
    /// </summary>
    public class FRM_M32_002 : Form
    {
        private readonly CheckBox[] m_chk = new CheckBox[5];
        private readonly TextBox[] m_txt = new TextBox[5];

        public FRM_M32_002()
        {
            Text = "絞込み";
            FormBorderStyle = FormBorderStyle.FixedDialog;
            StartPosition = FormStartPosition.CenterParent;
            MaximizeBox = MinimizeBox = false;
            ClientSize = new Size(420, 250);
            string[] chk = { "月締", "都度請求", "請求時外税", "行毎外税", "税計算なし" };
            for (int i = 0; i < 5; i++)
            {
                // Boxes 0–1 share the top row (y 10, x 100 and 200), and boxes 2–4 go on the
                // second row (y 36); for example, i = 3 gives x 100 + 1 × 100 = 200.
                m_chk[i] = new CheckBox { Text = chk[i], AutoSize = true, Location = new Point(i < 2 ? 100 + i * 100 : 100 + (i - 2) * 100, i < 2 ? 10 : 36) };
                Controls.Add(m_chk[i]);
            }
            Controls.Add(new Label { Text = "締切形式", Location = new Point(10, 12), AutoSize = true });
            Controls.Add(new Label { Text = "税処理区分", Location = new Point(10, 38), AutoSize = true });
            string[] txt = { "請求先コード", "締日", "住所", "得意先分類", "営業担当" };
            for (int i = 0; i < 5; i++)
            {
                Controls.Add(new Label { Text = txt[i], Location = new Point(10, 70 + i * 28), AutoSize = true });
                // Only the address box (i == 2) is 300 wide.
                m_txt[i] = new TextBox { Location = new Point(100, 66 + i * 28), Width = i == 2 ? 300 : 120 };
                Controls.Add(m_txt[i]);
            }
            var btnOk = new Button { Text = "OK", DialogResult = DialogResult.OK, Location = new Point(230, 215) };
            var btnCancel = new Button { Text = "キャンセル", DialogResult = DialogResult.Cancel, Location = new Point(320, 215) };
            Controls.Add(btnOk);
            Controls.Add(btnCancel);
            AcceptButton = btnOk;
            CancelButton = btnCancel;
        }

        /// <summary>
        /// The order must match m_chk and m_txt: entries 0–4 are check boxes and entries 5–9 are
        /// text boxes. Both loops cast ctl[i] to CheckBox, so a reordered list throws.
        /// </summary>
        private Control[] FindCtls(FRM_M32_001 f) => new Control[] {
            f.chkFindSimeTuki, f.chkFindSimeTudo, f.chkFindTaxProcIkkatu, f.chkFindTaxProcGyoSoto, f.chkFindTaxProcNasi,
            f.txtFindSeqskCd, f.txtFindSimebi, f.txtFindAdr, f.txtFindTokskBnrCd, f.txtFindEigTntCd };

        protected override void OnLoad(EventArgs e)
        {
            base.OnLoad(e);
            // With no FRM_M32_001 owner, the dialog opens with blank controls.
            if (!(Owner is FRM_M32_001 f)) return;
            var ctl = FindCtls(f);
            for (int i = 0; i < 5; i++)
            {
                m_chk[i].Checked = ((CheckBox)ctl[i]).Checked;
                m_txt[i].Text = ctl[i + 5].Text;
            }
        }

        protected override void OnFormClosed(FormClosedEventArgs e)
        {
            base.OnFormClosed(e);
            // Cancel, or any close without OK, leaves the owner's filters unchanged.
            if (DialogResult != DialogResult.OK || !(Owner is FRM_M32_001 f)) return;
            var ctl = FindCtls(f);
            for (int i = 0; i < 5; i++)
            {
                ((CheckBox)ctl[i]).Checked = m_chk[i].Checked;
                // Values are trimmed on the way back, so the owner gets no surrounding spaces.
                ctl[i + 5].Text = m_txt[i].Text.Trim();
            }
        }
    }
}
