using System.Drawing;
using System.Windows.Forms;
using FarPoint.Win.Spread;
using FarPoint.Win.Spread.CellType;

namespace MiteRio
{
    public partial class FRM_DL18_001
    {
        private System.ComponentModel.IContainer components;
        internal Ctl_GcColorDate txtSimeYmd;
        internal Ctl_ColorRadio radSortCd, radSortKana;
        internal Ctl_ColorCheck chkInjiTanNm, chkGokeiSeiqsyo, chkGenbaBetu, chkGokeiUriOnly, chkInsatuOn1, chkInsatuOn2, chkPreview;
        internal FpSpread spdList;
        internal SheetView spdList_Sheet1;
        internal AdvanceSoftware.VBReport8.CellReport XlsxReport1;

        private void InitializeComponent()
        {
            components = new System.ComponentModel.Container();
            XlsxReport1 = new AdvanceSoftware.VBReport8.CellReport(components);
            XlsxReport1.Error += XlsxReport1_Error;
            SuspendLayout();
            lblFrmTitle.Text = "請求書発行";
            Text = "請求書発行";
            Name = "FRM_DL18_001";
            ClientSize = new Size(900, 600);

            var pnlJoken = new Panel { Dock = DockStyle.Top, Height = 118 };
            pnlJoken.Controls.Add(new Label { Text = "締日", Location = new Point(12, 12), Size = new Size(80, 22), TextAlign = ContentAlignment.MiddleCenter, BackColor = Color.FromArgb(153, 221, 187) });
            txtSimeYmd = new Ctl_GcColorDate(components) { Location = new Point(96, 12), Size = new Size(110, 22), Name = "txtSimeYmd" };
            pnlJoken.Controls.Add(txtSimeYmd);
            var grpSort = new GroupBox { Text = "並び順", Location = new Point(230, 2), Size = new Size(200, 44) };
            radSortCd = new Ctl_ColorRadio { Text = "コード順", Location = new Point(10, 18), AutoSize = true, Checked = true };
            radSortKana = new Ctl_ColorRadio { Text = "カナ順", Location = new Point(100, 18), AutoSize = true };
            grpSort.Controls.AddRange(new Control[] { radSortCd, radSortKana });
            pnlJoken.Controls.Add(grpSort);
            chkInsatuOn1 = new Ctl_ColorCheck { Text = "請求書", Location = new Point(450, 10), AutoSize = true, Checked = true };
            chkInsatuOn2 = new Ctl_ColorCheck { Text = "請求書(控)", Location = new Point(540, 10), AutoSize = true, Checked = true };
            chkPreview = new Ctl_ColorCheck { Text = "印刷プレビューあり", Location = new Point(660, 10), AutoSize = true, Checked = true };
            chkInjiTanNm = new Ctl_ColorCheck { Text = "自社担当者名を印字する", Location = new Point(12, 56), AutoSize = true, Checked = true };
            chkGenbaBetu = new Ctl_ColorCheck { Text = "現場ごとに改頁する", Location = new Point(230, 56), AutoSize = true };
            chkGokeiSeiqsyo = new Ctl_ColorCheck { Text = "入金グループの合計請求書を発行する", Location = new Point(12, 84), AutoSize = true };
            chkGokeiUriOnly = new Ctl_ColorCheck { Text = "合計請求書は売上のみ", Location = new Point(320, 84), AutoSize = true };
            pnlJoken.Controls.AddRange(new Control[] { chkInsatuOn1, chkInsatuOn2, chkPreview, chkInjiTanNm, chkGenbaBetu, chkGokeiSeiqsyo, chkGokeiUriOnly });

            spdList = new FpSpread { Dock = DockStyle.Fill, Name = "spdList" };
            spdList_Sheet1 = new SheetView();
            spdList.Sheets.AddRange(new[] { spdList_Sheet1 });
            string[] labels = { "印刷", "請求先コード", "請求先名", "前回請求額", "入金額", "繰越額", "今回売上額", "消費税", "今回請求額" };
            int[] widths = { 40, 90, 250, 90, 90, 90, 90, 80, 90 };
            spdList_Sheet1.ColumnCount = labels.Length;
            spdList_Sheet1.RowCount = 0;
            for (int c = 0; c < labels.Length; c++)
            {
                spdList_Sheet1.Columns[c].Label = labels[c];
                spdList_Sheet1.Columns[c].Width = widths[c];
                spdList_Sheet1.Columns[c].Locked = c != 0;
                if (c >= 3) spdList_Sheet1.Columns[c].CellType = new CurrencyCellType { DecimalPlaces = 0, ShowSeparator = true, ShowCurrencySymbol = false };
            }
            spdList_Sheet1.Columns[0].CellType = new CheckBoxCellType();

            pnl1.Controls.Add(spdList);
            pnl1.Controls.Add(pnlJoken);
            btnF5.Text = "表示";
            btnF10.Text = "発行";
            m_chkInsatuOn = new CheckBox[] { chkInsatuOn1, chkInsatuOn2 };
            ResumeLayout(false);
        }
    }
}
