/*
 * A modal picker with twelve radio buttons whose array index is cast to the enum value. Loading
 * checks the button for m_Taisyo, and OK writes the checked index back, so the caller sets
 * m_Taisyo before ShowDialog and reads it after an OK result.
 */
using System.Drawing;
using System.Windows.Forms;

namespace MiteRio
{
    /// <summary>
    /// 補助分類登録の対象の切り替え (F8)。開いたときの対象 m_Taisyo を選んでおき、OK で選んだ対象を m_Taisyo に返す。
    /// </summary>
    public class FRM_M21_002 : Form
    {
        public FRM_M21_001.enmTaisyo m_Taisyo;
        private readonly RadioButton[] m_rad = new RadioButton[12];

        public FRM_M21_002()
        {
            Text = "対象の切り替え";
            FormBorderStyle = FormBorderStyle.FixedDialog;
            StartPosition = FormStartPosition.CenterParent;
            MaximizeBox = MinimizeBox = false;
            ClientSize = new Size(300, 350);
            string[] nms = { "得意先分類", "仕入先分類", FK01.gstrHIN_BNR1, FK01.gstrHIN_BNR2, FK01.gstrHIN_BNR3, "整備分類", "配達区分", "返却区分", "見積摘要", "摘要", "単位", "敬称" };
            for (int i = 0; i < m_rad.Length; i++)
            {
                // Rows are 24 pixels apart from y=10, so the twelfth button sits at y=274, above
                // the buttons at 310.
                m_rad[i] = new RadioButton { Text = nms[i], AutoSize = true, Location = new Point(20, 10 + i * 24) };
                Controls.Add(m_rad[i]);
            }
            var btnOk = new Button { Text = "OK", DialogResult = DialogResult.OK, Location = new Point(110, 310) };
            var btnCancel = new Button { Text = "キャンセル", DialogResult = DialogResult.Cancel, Location = new Point(200, 310) };
            // If no button is checked, m_Taisyo keeps its incoming value.
            btnOk.Click += (s, e) => { for (int i = 0; i < m_rad.Length; i++) if (m_rad[i].Checked) m_Taisyo = (FRM_M21_001.enmTaisyo)i; };
            Controls.Add(btnOk);
            Controls.Add(btnCancel);
            AcceptButton = btnOk;
            CancelButton = btnCancel;
        }

        protected override void OnLoad(System.EventArgs e)
        {
            base.OnLoad(e);
            // A value outside 0 to 11 throws here because it indexes the array directly.
            m_rad[(int)m_Taisyo].Checked = true;
        }
    }
}
