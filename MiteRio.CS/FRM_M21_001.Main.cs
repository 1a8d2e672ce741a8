/*
 * Builds, in code, a maintenance screen for twelve small code/name lists chosen by radio buttons.
 * Each list is backed by one CLS_* object created over the shared FK01.gcnnMain connection.
 * Choosing a list loads it through FncShowItiran; product categories 2 and 3 instead wait for
 * parent codes and the 表示 button. Editing uses floating text boxes laid over the active cell:
 * ShowEditor places a box, and HideEditor writes its trimmed text back and calls SetRowChanged,
 * which flags the row, enables F5 and grows a new blank row when the last row is used. F5 runs a
 * per-list check and starts bgWorkerKousin, while KousinList turns the flagged rows into add,
 * delete and update calls inside one transaction.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using FarPoint.Win.Spread;
using FarPoint.Win.Spread.CellType;
using Microsoft.VisualBasic.CompilerServices;

namespace MiteRio
{
    /// <summary>
    /// 補助分類登録 (M21) の画面部品と主処理: 対象 (ラジオボタン) の一覧を読み (FncShowItiran)、一覧のセルに
    /// 重ねた入力欄でコード・名称を入れ、F5 で確認してバックグラウンドで登録する。最後の行は新規入力の空行。
    /// </summary>
    public partial class FRM_M21_001 : FRM_COM01_001
    {
        /// <summary>
        /// The order matters in two places. Radio Tags are cast from their index in the caption
        /// array, so the captions must follow this order. FncShowItiran also picks a data class
        /// with &lt;= comparisons that depend on it.
        /// </summary>
        public enum enmTaisyo { TkBnr, SkBnr, HnBnr1, HnBnr2, HnBnr3, SeibiBnr, Haitatu, Henkyaku, MitTekiyo, Tekiyou, Tani, Keisyo }

        // 一覧出力のテンプレート・マクロと作業ファイル
        private const string C_LST_FMT_FILENM = "\\FkHb_ListFmtMst.xlsm";
        private const string C_LST_EXP_MACRO_NM = "ListExport";
        private const string C_WK_TXTFILE_NM = "\\M21_ListFmt.txt";
        private const string C_WK_EXP_TXTFILE_NM = "\\M21_ListData.txt";

        // 一覧の列: 変更、削除、コード、名称、登録日時、更新日時、入力担当者、更新回数
        private readonly int m_chgCol = 0, m_delCol = 1, m_cdCol = 2, m_nmCol = 3, m_trkCol = 4;

        /// <summary>
        /// Changed only by rad_CheckedChanged; F5 and KousinHaihenKbn read it to choose the check
        /// and the key.
        /// </summary>
        private enmTaisyo m_curTaisyo = enmTaisyo.TkBnr;
        private SheetView m_sht;
        /// <summary>
        /// The cell the open editor belongs to, with -1 meaning none. ShowEditor sets it even when
        /// no editor appears, and HideEditor writes back to it.
        /// </summary>
        private int m_curRow = -1, m_curCol = -1;
        /// <summary>
        /// The overlay box currently shown, or null. Null also tells the second MouseUp handler
        /// that a click on the active cell should open an editor.
        /// </summary>
        private Control m_curEditor;

        private CLS_M31_TokskBnr m_clsTkBnr;
        private CLS_M41_SirskBnr m_clsSkBnr;
        private CLS_M51_HinBnr m_clsHnBnr;
        private CLS_M72_SeibiBnr m_clsSeibiBnr;
        private CLS_M37_Haihen m_clsHaiHen;
        private CLS_M36_MitTekiyo m_clsMiTeki;
        private CLS_M38_Tekiyou m_clsTekiyou;
        private CLS_M39_Tani m_clsTani;
        private CLS_M27_Keisyo m_clsKeisyo;

        private FpSpread spdMaster;
        private RadioButton radTkBnr, radSkBnr, radHnBnr1, radHnBnr2, radHnBnr3, radSeibiBnr, radHaitatu, radHenkyaku, radMitTekiyo, radTekiyou, radTani, radKeisyo;
        private Label lblHinBnr1Title, lblHinBnr2Title, lblHinBnrNm1, lblHinBnrNm2;
        private Ctl_GcCdBox txtHinBnrCd1, txtHinBnrCd2;
        private Button btnHyoji;
        private Ctl_GcColorText txtItiranCd, txtItiranNm, txtInputDummy;
        private Ani_ProgressRev Ani_ProgressRev1;
        private BackgroundWorker bgWorkerKousin;

        public FRM_M21_001()
        {
            components = new Container();
            Text = lblFrmTitle.Text = "補助分類登録";
            ClientSize = new Size(900, 640);
            btnF5.Text = "登録";
            btnF8.Text = "切替";
            btnF10.Text = "Excel";
            var pnlTop = new Panel { Dock = DockStyle.Top, Height = 84 };
            var rads = new List<RadioButton>();
            string[] nms = { "得意先分類", "仕入先分類", FK01.gstrHIN_BNR1, FK01.gstrHIN_BNR2, FK01.gstrHIN_BNR3, "整備分類", "配達区分", "返却区分", "見積摘要", "摘要", "単位", "敬称" };
            for (int i = 0; i < nms.Length; i++)
            {
                // Six radios per row, 120 px apart; for example index 7 lands in column 1 of row
                // 1, at (128, 30).
                var rad = new RadioButton { Text = nms[i], AutoSize = true, Location = new Point(8 + (i % 6) * 120, 6 + (i / 6) * 24), Tag = (enmTaisyo)i };
                rad.CheckedChanged += rad_CheckedChanged;
                rads.Add(rad);
                pnlTop.Controls.Add(rad);
            }
            radTkBnr = rads[0]; radSkBnr = rads[1]; radHnBnr1 = rads[2]; radHnBnr2 = rads[3]; radHnBnr3 = rads[4]; radSeibiBnr = rads[5];
            radHaitatu = rads[6]; radHenkyaku = rads[7]; radMitTekiyo = rads[8]; radTekiyou = rads[9]; radTani = rads[10]; radKeisyo = rads[11];
            lblHinBnr1Title = new Label { Text = FK01.gstrHIN_BNR1, Location = new Point(8, 59), AutoSize = true };
            lblHinBnr2Title = new Label { Text = FK01.gstrHIN_BNR2, Location = new Point(290, 59), AutoSize = true };
            lblHinBnrNm1 = new Label { Location = new Point(186, 59), Size = new Size(100, 20) };
            lblHinBnrNm2 = new Label { Location = new Point(468, 59), Size = new Size(100, 20) };
            txtHinBnrCd1 = new Ctl_GcCdBox { Location = new Point(90, 56), Size = new Size(90, 22), MaxLength = 10, ImeMode = ImeMode.Disable,
                                             orgTargetMaster = Ctl_GcCdBox.CdBoxMstType.HinBnr1, orgLabelNm1 = lblHinBnrNm1 };
            txtHinBnrCd2 = new Ctl_GcCdBox { Location = new Point(372, 56), Size = new Size(90, 22), MaxLength = 10, ImeMode = ImeMode.Disable,
                                             orgTargetMaster = Ctl_GcCdBox.CdBoxMstType.HinBnr2, orgLabelNm1 = lblHinBnrNm2, orgHinBnrCd1Text = null };
            txtHinBnrCd2.orgHinBnrCd1Text = txtHinBnrCd1;
            btnHyoji = new Button { Text = "表示", Location = new Point(580, 54), Size = new Size(70, 26) };
            txtHinBnrCd1.KeyDown += txtHinBnrCd1_KeyDown;
            txtHinBnrCd2.KeyDown += txtHinBnrCd2_KeyDown;
            txtHinBnrCd1.SansyoSelected += txtHinBnrCd1_SansyoSelected;
            txtHinBnrCd2.SansyoSelected += txtHinBnrCd2_SansyoSelected;
            txtHinBnrCd1.Validated += (s, e) => txtHinBnrCd1.CdCheck();
            txtHinBnrCd2.Validated += (s, e) => txtHinBnrCd2.CdCheck();
            btnHyoji.Click += btnHyoji_Click;
            pnlTop.Controls.AddRange(new Control[] { lblHinBnr1Title, txtHinBnrCd1, lblHinBnrNm1, lblHinBnr2Title, txtHinBnrCd2, lblHinBnrNm2, btnHyoji });
            Ani_ProgressRev1 = new Ani_ProgressRev { Location = new Point(700, 60), Size = new Size(120, 16), Visible = false };
            pnlTop.Controls.Add(Ani_ProgressRev1);

            spdMaster = new FpSpread { Dock = DockStyle.Fill };
            // Eight columns, one per caption below; no rows exist until a list is loaded.
            m_sht = new SheetView { ColumnCount = 8, RowCount = 0 };
            spdMaster.Sheets.AddRange(new[] { m_sht });
            string[] lbls = { "", "削除", "ｺｰﾄﾞ", "名称", "登録日時", "更新日時", "入力担当者", "更新回数" };
            float[] wids = { 0, 40, 90, 260, 140, 140, 80, 70 };
            for (int c = 0; c < lbls.Length; c++)
            {
                m_sht.Columns[c].Label = lbls[c];
                m_sht.Columns[c].Width = wids[c];
            }
            // Column 0 has zero width and is hidden; it only holds the change flag that
            // SetRowChanged sets to 1.
            m_sht.Columns[m_chgCol].Visible = false;
            m_sht.Columns[m_delCol].CellType = new CheckBoxCellType();
            // Codes are limited to 4 characters. Names are limited to 40 counted in bytes rather
            // than characters, so wide characters use up more of the limit.
            txtItiranCd = new Ctl_GcColorText { MaxLength = 4, ImeMode = ImeMode.Disable, Visible = false };
            txtItiranNm = new Ctl_GcColorText { MaxLength = 40, MaxLengthUnit = GrapeCity.Win.Editors.LengthUnit.Byte, ImeMode = ImeMode.Hiragana, Visible = false };
            txtInputDummy = new Ctl_GcColorText { Location = new Point(-100, -100), Size = new Size(10, 10) };
            // All three boxes share one KeyDown handler and are children of the spreadsheet, so
            // their Bounds use the same coordinates as GetCellRectangle.
            foreach (var c in new[] { txtItiranCd, txtItiranNm, txtInputDummy })
            {
                c.KeyDown += txtInputDummy_KeyDown;
                spdMaster.Controls.Add(c);
            }
            spdMaster.EnterCell += (s, e) => ShowEditor(e.Row, e.Column);
            // Leaving a cell commits the open editor without returning focus to the sheet.
            spdMaster.LeaveCell += (s, e) => HideEditor(false);
            spdMaster.MouseUp += (s, e) => CheckCellClicked();
            // 現在セルのままのクリック (EnterCell が来ない) でも入力欄を出す
            spdMaster.MouseUp += (s, e) => { if (m_curEditor == null && spdMaster.GetCellRectangle(0, 0, m_sht.ActiveRowIndex, m_sht.ActiveColumnIndex).Contains(e.Location)) ShowEditor(m_sht.ActiveRowIndex, m_sht.ActiveColumnIndex); };
            // Space toggles a checkbox from the keyboard, so the delete-column handling is
            // repeated here as well as on MouseUp.
            spdMaster.KeyUp += (s, e) => { if (e.KeyCode == Keys.Space) CheckCellClicked(); };
            bgWorkerKousin = new BackgroundWorker();
            bgWorkerKousin.DoWork += bgWorkerKousin_DoWork;
            bgWorkerKousin.ProgressChanged += bgWorkerKousin_ProgressChanged;
            bgWorkerKousin.RunWorkerCompleted += bgWorkerKousin_RunWorkerCompleted;
            pnl1.Controls.Add(spdMaster);
            pnl1.Controls.Add(pnlTop);

            // A local copy is needed because the constructors take the connection by ref; all nine
            // objects share the same connection.
            var cnn = FK01.gcnnMain;
            m_clsTkBnr = new CLS_M31_TokskBnr(ref cnn); m_clsSkBnr = new CLS_M41_SirskBnr(ref cnn); m_clsHnBnr = new CLS_M51_HinBnr(ref cnn);
            m_clsSeibiBnr = new CLS_M72_SeibiBnr(ref cnn); m_clsHaiHen = new CLS_M37_Haihen(ref cnn); m_clsMiTeki = new CLS_M36_MitTekiyo(ref cnn);
            m_clsTekiyou = new CLS_M38_Tekiyou(ref cnn); m_clsTani = new CLS_M39_Tani(ref cnn); m_clsKeisyo = new CLS_M27_Keisyo(ref cnn);
        }

        protected override void OnLoad(EventArgs e)
        {
            base.OnLoad(e);
            // Checking the first radio raises rad_CheckedChanged, which loads the
            // customer-category list once the form exists.
            radTkBnr.Checked = true;
        }

        // 対象の切り替え。商品分類２・３は親の分類コードを入れて「表示」で読む
        private void rad_CheckedChanged(object sender, EventArgs e)
        {
            var rad = (RadioButton)sender;
            // CheckedChanged fires for the radio turning off as well as the one turning on; only
            // the radio turning on continues.
            if (!rad.Checked) return;
            // Commits any open editor into the current list before the sheet is replaced.
            HideEditor(false);
            m_curTaisyo = (enmTaisyo)rad.Tag;
            // bln2 is true for product categories 2 and 3, which need parent code 1; bln3 is true
            // only for 3, which also needs code 2.
            bool bln2 = m_curTaisyo == enmTaisyo.HnBnr2 || m_curTaisyo == enmTaisyo.HnBnr3, bln3 = m_curTaisyo == enmTaisyo.HnBnr3;
            foreach (Control c in new Control[] { lblHinBnr1Title, txtHinBnrCd1, lblHinBnrNm1, btnHyoji }) c.Visible = bln2;
            foreach (Control c in new Control[] { lblHinBnr2Title, txtHinBnrCd2, lblHinBnrNm2 }) c.Visible = bln3;
            txtHinBnrCd1.ReadOnly = txtHinBnrCd2.ReadOnly = false;
            if (bln2)
            {
                // The sheet is emptied and F5 disabled; nothing loads until the parent codes are
                // entered and 表示 is pressed.
                m_sht.RowCount = 0;
                btnF5.Enabled = false;
                ActiveControl = txtHinBnrCd1;
            }
            else FncShowItiran(m_curTaisyo);
        }

        // 対象の一覧を読み、最後に新規入力の空行を付ける
        private int FncShowItiran(enmTaisyo PI_Taisyo)
        {
            string strMsg = "", strOpt = "", strTbl = "";
            var ds = new DataSet();
            string strCd1 = txtHinBnrCd1.Text.Trim(), strCd2 = txtHinBnrCd2.Text.Trim();
            // Non-product lists also get "3", but strKbn is passed on only in the product-category
            // case.
            string strKbn = PI_Taisyo == enmTaisyo.HnBnr1 ? "1" : PI_Taisyo == enmTaisyo.HnBnr2 ? "2" : "3";
            // Category 1 ignores both parent boxes, category 2 uses only code 1, and category 3
            // uses both.
            if (PI_Taisyo == enmTaisyo.HnBnr1) strCd1 = strCd2 = "";
            if (PI_Taisyo == enmTaisyo.HnBnr2) strCd2 = "";
            int intRtn;
            // Picks the object whose CdColNm and NmColNm name the result columns. For example
            // Haitatu (6) fails <= HnBnr3 (4), is not SeibiBnr (5), and passes <= Henkyaku (7), so
            // it gets m_clsHaiHen.
            CLS_BnrMst cls = PI_Taisyo <= enmTaisyo.SkBnr ? (PI_Taisyo == enmTaisyo.TkBnr ? (CLS_BnrMst)m_clsTkBnr : m_clsSkBnr)
                : PI_Taisyo <= enmTaisyo.HnBnr3 ? m_clsHnBnr : PI_Taisyo == enmTaisyo.SeibiBnr ? m_clsSeibiBnr
                : PI_Taisyo <= enmTaisyo.Henkyaku ? m_clsHaiHen : PI_Taisyo == enmTaisyo.MitTekiyo ? m_clsMiTeki
                : PI_Taisyo == enmTaisyo.Tekiyou ? m_clsTekiyou : PI_Taisyo == enmTaisyo.Tani ? (CLS_BnrMst)m_clsTani : m_clsKeisyo;
            switch (PI_Taisyo)
            {
                case enmTaisyo.TkBnr: intRtn = m_clsTkBnr.GetTokskBnr(ref ds, ref strOpt, ref strMsg); break;
                case enmTaisyo.SkBnr: intRtn = m_clsSkBnr.GetSirskBnr(ref ds, ref strOpt, ref strMsg); break;
                case enmTaisyo.HnBnr1:
                case enmTaisyo.HnBnr2:
                case enmTaisyo.HnBnr3: intRtn = m_clsHnBnr.GetHinBnr(ref strKbn, ref ds, ref strCd1, ref strCd2, ref strTbl, ref strMsg); break;
                case enmTaisyo.SeibiBnr: intRtn = m_clsSeibiBnr.GetSeibiBnr(ref ds, ref strOpt, ref strMsg); break;
                case enmTaisyo.Haitatu: intRtn = m_clsHaiHen.GetHaihen(FKDef.genmHaihenFl.Haitatu, ref ds, ref strOpt, ref strMsg); break;
                case enmTaisyo.Henkyaku: intRtn = m_clsHaiHen.GetHaihen(FKDef.genmHaihenFl.Henkyaku, ref ds, ref strOpt, ref strMsg); break;
                case enmTaisyo.MitTekiyo: intRtn = m_clsMiTeki.GetMitTekiyo(ref ds, ref strOpt, ref strMsg); break;
                case enmTaisyo.Tekiyou: intRtn = m_clsTekiyou.GetTekiyou(ref ds, ref strOpt, ref strMsg); break;
                case enmTaisyo.Tani: intRtn = m_clsTani.GetTani(ref ds, ref strOpt, ref strMsg); break;
                default: intRtn = m_clsKeisyo.GetKeisyo(ref ds, ref strOpt, ref strMsg); break;
            }
            // On failure the sheet is left as it was and -255 is returned.
            if (intRtn < 0)
            {
                MessageBox.Show(strMsg, "補助分類登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                return -255;
            }
            DataTable dt = ds.Tables[0];
            // Dropping to zero first discards the previous list's rows. The extra row added next
            // is the blank entry row.
            m_sht.RowCount = 0;
            m_sht.RowCount = dt.Rows.Count + 1;
            for (int r = 0; r < dt.Rows.Count; r++)
            {
                m_sht.Cells[r, m_cdCol].Text = Conversions.ToString(dt.Rows[r][cls.CdColNm]).Trim();
                m_sht.Cells[r, m_nmCol].Text = Conversions.ToString(dt.Rows[r][cls.NmColNm]).Trim();
                m_sht.Cells[r, m_trkCol].Text = Conversions.ToString(dt.Rows[r]["TRK_YMD"]);
                m_sht.Cells[r, 5].Text = Conversions.ToString(dt.Rows[r]["MNT_YMD"]);
                m_sht.Cells[r, 6].Text = Conversions.ToString(dt.Rows[r]["INPMAN"]);
                m_sht.Cells[r, 7].Value = dt.Rows[r]["CNTER"];
            }
            // This covers every row, including the blank one: the delete box is unticked and the
            // changed-row colour is cleared.
            for (int r = 0; r < m_sht.RowCount; r++)
            {
                m_sht.Cells[r, m_delCol].Value = false;
                m_sht.RowHeader.Rows[r].BackColor = Color.Empty;
            }
            // Nothing has changed yet, so F5 stays off until SetRowChanged turns it on.
            btnF5.Enabled = false;
            m_curRow = -1;
            if (m_sht.RowCount > 0) m_sht.SetActiveCell(0, m_cdCol);
            ActiveControl = spdMaster;
            return 0;
        }

        // F5: 対象ごとの入力チェックの後、バックグラウンドで登録する
        protected override void SubF5Syori()
        {
            // Commits the value still being typed so that the check and the save include it.
            HideEditor(true);
            int intRtn = 0;
            // The four lists without a case (MitTekiyo, Tekiyou, Tani, Keisyo) skip the check and
            // go straight to the worker.
            switch (m_curTaisyo)
            {
                case enmTaisyo.TkBnr: intRtn = FncErrCheckTokskBnr(); break;
                case enmTaisyo.SkBnr: intRtn = FncErrCheckSirskBnr(); break;
                case enmTaisyo.HnBnr1: intRtn = FncErrCheckHinBnr("1"); break;
                case enmTaisyo.HnBnr2: intRtn = FncErrCheckHinBnr("2"); break;
                case enmTaisyo.HnBnr3: intRtn = FncErrCheckHinBnr("3"); break;
                case enmTaisyo.SeibiBnr: intRtn = FncErrCheckSeibiBnr(); break;
                case enmTaisyo.Haitatu:
                case enmTaisyo.Henkyaku: intRtn = FncErrCheckHaihen(); break;
            }
            if (intRtn < 0) return;
            // Disabling the form blocks further edits and a second F5; RunWorkerAsync would throw
            // if the worker were still busy.
            Enabled = false;
            Cursor = Cursors.WaitCursor;
            Ani_ProgressRev1.StartDsp();
            bgWorkerKousin.RunWorkerAsync();
        }

        // 一覧の入力欄: 新規行のコードと名称
        private void ShowEditor(int PI_Row, int PI_Col)
        {
            // Commits the previous editor before moving to the new cell.
            if (m_curEditor != null) HideEditor(false);
            m_curRow = PI_Row;
            m_curCol = PI_Col;
            // The current cell is recorded before this range check, so HideEditor's RowCount test
            // is what guards an out-of-range position.
            if (PI_Row < 0 || PI_Row >= m_sht.RowCount) return;
            if (m_sht.ActiveRowIndex != PI_Row || m_sht.ActiveColumnIndex != PI_Col) m_sht.SetActiveCell(PI_Row, PI_Col);
            spdMaster.ShowActiveCell(VerticalPosition.Nearest, HorizontalPosition.Nearest);
            // Names are always editable, but codes only on rows with no registration date, meaning
            // rows not yet saved; other columns get no editor.
            m_curEditor = PI_Col == m_nmCol ? txtItiranNm : PI_Col == m_cdCol && m_sht.Cells[PI_Row, m_trkCol].Text == "" ? txtItiranCd : null;
            Rectangle rc = spdMaster.GetCellRectangle(0, 0, PI_Row, PI_Col);
            // The rectangle is empty when the cell is off-screen. Focus then goes to the hidden
            // dummy box, so key presses still reach the shared KeyDown handler.
            if (m_curEditor == null || rc.IsEmpty)
            {
                m_curEditor = null;
                ActiveControl = txtInputDummy;
                return;
            }
            m_curEditor.Text = m_sht.Cells[PI_Row, PI_Col].Text;
            m_curEditor.Bounds = rc;
            m_curEditor.Visible = true;
            m_curEditor.BringToFront();
            ActiveControl = m_curEditor;
        }

        // 入力欄の値をセルへ (変われば変更行にし、最後の行なら空行を足す)
        private void HideEditor(bool PI_SpdFocus)
        {
            // Clearing m_curEditor before anything else makes any nested call, such as LeaveCell
            // firing during a focus change, return at once.
            if (m_curEditor == null) return;
            Control ed = m_curEditor;
            m_curEditor = null;
            ed.Visible = false;
            // The RowCount test covers a sheet that has shrunk since the editor opened. Only a
            // changed trimmed text marks the row, so retyping the same name leaves it unflagged.
            if (m_curRow < m_sht.RowCount && m_sht.Cells[m_curRow, m_curCol].Text != ed.Text.Trim())
            {
                m_sht.Cells[m_curRow, m_curCol].Text = ed.Text.Trim();
                SetRowChanged(m_curRow);
            }
            if (PI_SpdFocus) ActiveControl = spdMaster;
        }

        /// <summary>
        /// Flags the row, colours its header and enables F5. Editing the last row appends a fresh
        /// blank row, so a blank entry row is always kept at the bottom.
        /// </summary>
        private void SetRowChanged(int PI_Row)
        {
            m_sht.Cells[PI_Row, m_chgCol].Value = 1;
            m_sht.RowHeader.Rows[PI_Row].BackColor = FK01.gcolorChangeRow;
            btnF5.Enabled = true;
            if (PI_Row == m_sht.RowCount - 1)
            {
                m_sht.RowCount++;
                m_sht.Cells[m_sht.RowCount - 1, m_delCol].Value = false;
            }
        }

        // 削除のチェックボックスをクリックしたとき
        private void CheckCellClicked()
        {
            // Marks the row whether the box was ticked or unticked; KousinList later reads the
            // checkbox itself to decide what to do.
            if (m_sht.ActiveColumnIndex == m_delCol && m_sht.ActiveRowIndex >= 0) SetRowChanged(m_sht.ActiveRowIndex);
        }

        // Enter・Tab で右のセル (行の終わりは次の行のコード)、Shift+Tab で左へ
        private bool FncItiranKeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode != Keys.Enter && e.KeyCode != Keys.Tab) return false;
            e.Handled = true;
            e.SuppressKeyPress = true;
            int r = m_curRow, c = m_curCol + (e.Shift ? -1 : 1);
            // The target is worked out first, but the bounds test comes after HideEditor. If the
            // edit on the last row appended a new row, Tab can then move into it.
            HideEditor(true);
            if (c > m_nmCol) { c = m_delCol; r++; }
            if (c < m_delCol) { c = m_nmCol; r--; }
            // Moving past the first or last row leaves the position unchanged, but the key is
            // still consumed.
            if (r < 0 || r >= m_sht.RowCount) return true;
            ShowEditor(r, c);
            return true;
        }

        // 一覧の行を登録する (KousinKeisyo と同じ: 新規で削除でない行は追加、既存で削除は削除、既存で変更は更新)
        private int KousinList(CLS_BnrMst PI_Cls)
        {
            string strErrMsg = "";
            var lst = new List<MstDef.gtypBnr>();
            MstDef.gtypBnr udt = default;
            bool blnTrn = false;
            int rtn = -255;
            try
            {
                // Stops at RowCount-2 so the trailing blank entry row is never written.
                for (int r = 0; r <= m_sht.RowCount - 2; r++)
                {
                    udt.Initialize();
                    bool blnDel = Conversions.ToBoolean(m_sht.Cells[r, m_delCol].Value);
                    // An unsaved row is added unless it is ticked for delete, in which case it is
                    // skipped. A saved row is deleted if ticked, updated if flagged changed, and
                    // otherwise skipped. For example, a typed-in new row that is then ticked is
                    // never sent.
                    if (m_sht.Cells[r, m_trkCol].Text == "") { if (!blnDel) udt.KousinSiji = MstDef.defKousin.Add; }
                    else if (blnDel) udt.KousinSiji = MstDef.defKousin.Del;
                    else if (Conversions.ToInteger(m_sht.Cells[r, m_chgCol].Value) == 1) udt.KousinSiji = MstDef.defKousin.Upd;
                    if (udt.KousinSiji == MstDef.defKousin.None) continue;
                    udt.CD = m_sht.Cells[r, m_cdCol].Text;
                    udt.NM = m_sht.Cells[r, m_nmCol].Text;
                    udt.INPMAN = FK01.gstrInpMan;
                    // The update count comes from the loaded value; new rows have no value there,
                    // and VB Conversions turns nothing into 0.
                    udt.CNTER = Conversions.ToInteger(m_sht.Cells[r, 7].Value);
                    // udt is a struct (it starts as default and Initialize is called on it), so
                    // Add stores a copy and reusing udt for the next row is harmless.
                    lst.Add(udt);
                }
                // With nothing to write, the method returns 0 without opening a transaction.
                if (lst.Count == 0) return rtn = 0;
                if (PI_Cls.m_Com01.BeginTrans() != 0)
                {
                    strErrMsg = "トランザクションの開始に失敗しました。";
                    return rtn;
                }
                // From here until Commit, any early return or exception makes the finally block
                // roll back the whole batch.
                blnTrn = true;
                foreach (var u in lst)
                {
                    // The foreach variable cannot be passed by ref, so a copy is made.
                    var t = u;
                    bool blnFlg = false;
                    int i = t.KousinSiji == MstDef.defKousin.Del ? PI_Cls.FncDelete(t.CD, ref blnFlg, ref strErrMsg)
                          : t.KousinSiji == MstDef.defKousin.Add ? PI_Cls.FncInsert(ref t, ref blnFlg, ref strErrMsg) : PI_Cls.FncUpdate(ref t, ref blnFlg, ref strErrMsg);
                    // The first non-zero result ends the loop with -255, and the finally rollback
                    // undoes the rows already written.
                    if (i != 0) return rtn;
                }
                // If Commit throws, blnTrn is still true and the finally block rolls back.
                PI_Cls.m_Com01.Commit();
                blnTrn = false;
                rtn = 0;
            }
            catch (Exception ex)
            {
                strErrMsg = ex.Message;
            }
            finally
            {
                if (blnTrn) PI_Cls.m_Com01.RollBack();
                if (strErrMsg != "") MessageBox.Show(strErrMsg, "補助分類登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }
            return rtn;
        }

        private int KousinTokskBnr() => KousinList(m_clsTkBnr);
        private int KousinSirskBnr() => KousinList(m_clsSkBnr);
        private int KousinSeibiBnr() => KousinList(m_clsSeibiBnr);
        private int KousinMitTekiyo() => KousinList(m_clsMiTeki);
        private int KousinTekiyou() => KousinList(m_clsTekiyou);
        private int KousinTani() => KousinList(m_clsTani);

        private int KousinHinBnr(string PI_Kbn)
        {
            // Key by level: "1" uses no parents, "2" uses code 1, and "3" uses codes 1 and 2, the
            // same as the load in FncShowItiran.
            m_clsHnBnr.SetKey(PI_Kbn, PI_Kbn == "1" ? "" : txtHinBnrCd1.Text.Trim(), PI_Kbn == "3" ? txtHinBnrCd2.Text.Trim() : "");
            return KousinList(m_clsHnBnr);
        }

        private int KousinHaihenKbn()
        {
            // Delivery and return types share one object, so the current radio sets which type is
            // written.
            m_clsHaiHen.SetKey(m_curTaisyo == enmTaisyo.Haitatu ? FKDef.genmHaihenFl.Haitatu : FKDef.genmHaihenFl.Henkyaku);
            return KousinList(m_clsHaiHen);
        }
    }
}
