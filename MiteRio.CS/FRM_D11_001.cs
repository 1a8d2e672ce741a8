/*
 * Sales slip screen: reads one sales slip by slip number, or by data number on an immediate-edit
 * start, and shows it in a mode picked by the function keys, with the whole layout built in code.
 * Opening runs OpenDenpyo then ErrCheck_Edit_1, which loads the slip into m_UriNew, copies its key
 * values into m_Target, and loads the customer and billing customer whose settings feed the
 * cut-off date calculation. The tax helpers keep detail rows with denku 961 or 971 apart in
 * m_TaxLineOldData. They recompute per-line tax from the current tax handling and rebuild per-rate
 * totals into m_TotalByZeirit. F10 records the current and target customers in
 * MDL_Main.g_CopySetting and clones the slip into m_UriOld before copying.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using FarPoint.Win.Spread;
using Microsoft.VisualBasic;

namespace MiteRio
{
    /// <summary>
    /// 売上伝票入力 (program D11): 伝票Noで売上伝票を読み、修正・削除 (権限が無ければ照会) の表示と複写を行う (保存は無い)。
    /// 起動引数 "即時修正 &lt;DataNo&gt;" ではその売上データを修正で開く。
    /// </summary>
    public partial class FRM_D11_001 : FRM_COM01_001
    {
        /// <summary>
        /// Each _1 mode waits for a slip number and each _2 mode shows a loaded slip. InitErr
        /// disables key entry and F8/F9.
        /// </summary>
        private enum MyMode { Add_1, Add_2, Edit_1, Edit_2, Delete_1, Delete_2, InitErr }
        private const string C_GAMEN_NAME = "売上伝票入力";
        private const string C_PG_ID = "D11";

        private struct typKengen { public bool Edit; }
        /// <summary>
        /// HensuuClear_On_DataInput sets all five flags to true; SubChangeMode reads EditValue to
        /// lock or unlock the grid.
        /// </summary>
        private struct typGamenKyoka { public bool EditValue, RowAdd, RowIns, RowDel, RowMov; }
        /// <summary>
        /// Copied from the loaded header by ErrCheck_Edit_1; SubModeEdit_1 resets it to zero values
        /// with an empty memo.
        /// </summary>
        private struct typTarget
        {
            public int DATA_NO, JDATA_NO;
            public string MEMO;
            public FKDef.genmGenKakeFl GENKAKE_FL;
            public FKDef.genmTaxProcFl TAX_PROC_FL;
        }
        private struct typSaiban { public FKDef.genmSaibanHou SAIBANHOU; public int DATA_NO, DEN_NO, MIN_NO, MAX_NO; }
        /// <summary>
        /// Holds one entry per tax rate; AddTotal creates an entry the first time a rate appears.
        /// </summary>
        private struct typTotalByZeirit { public int ZEIRIT; public decimal KIN, ZEIOFF, ZEI, IKKATUZEI; }

        private MyMode m_Mode;
        private typKengen m_Kengen;
        private typGamenKyoka m_GamenKyoka;
        private typTarget m_Target;
        private typSaiban m_Saiban;
        private bool m_bGenkaOnlyEdit, m_bCopyAddExMode;
        /// <summary>
        /// Permission levels from OnLoad: m_nKyokaKbn for D11 and m_nKyokaKbn_NhnLst for "DL11".
        /// </summary>
        private int m_nInitDenkuIdx, m_nKyokaKbn, m_nKyokaKbn_NhnLst;
        private List<FK07.typDenku> m_Denku = new List<FK07.typDenku>();
        private List<CLS_D11_Uri.gtypUriBd> m_TaxLineOldData = new List<CLS_D11_Uri.gtypUriBd>();   //伝票外税の消費税行
        private List<typTotalByZeirit> m_TotalByZeirit = new List<typTotalByZeirit>();
        /// <summary>
        /// Built in a field initializer from FK01.gcnnMain, so that connection must exist before
        /// the form is constructed.
        /// </summary>
        private CLS_D11_Uri m_clsUri = new CLS_D11_Uri(FK01.gcnnMain);
        /// <summary>
        /// m_UriNew is the slip on screen; m_UriOld receives a clone of it before a copy.
        /// </summary>
        private CLS_D11_Uri.gtypUriHd m_UriNew, m_UriOld;
        private CLS_M32_Toksk.gtypToksk m_Toksk, m_Seqsk;
        /// <summary>
        /// Filled by GetTokskStruct from the billing customer's cut-off settings, not the ordering
        /// customer's.
        /// </summary>
        private FK01.gtypSimeYmdChkArgs m_SimeYmdChkArgs;
        private FK02.gtypTanto_Rec m_Tanto;

        private Panel pnlKey, pnlHd;
        private Ctl_GcColorText txtDenNo, txtJyuNo, txtKensyuNo, txtSeibiUriNo, txtTokskCd, txtTokskNm1, txtTokskNm2, txtGenbaCd, txtGenbaNm1, txtGenbaNm2,
            txtPostNo, txtAdr1, txtAdr2, txtTelNo, txtHaitTime, txtTanCd, txtGotantou, txtTokskTno, txtKenmei, txtTekiCd, txtTekiNm;
        private Ctl_GcColorDate txtDenYmd, txtSimeYmd, txtHaitYmd;
        private Ctl_GcColorCombo cboTaxProcFl, cboEditor_Denku;
        private Ctl_ColorCheck chkKeijoFl, chkSokudenNhn;
        private Ctl_GcColorNum txtZeiSum;
        private Label lblTanRm, lblJigyouRm, lblhosyoSeiqKbnNm, lblMemo, lblZeiSum_Title, lblGokeiKin, lblMode;
        private Button btnMemo;
        private FpSpread spdMeisai;
        private SheetView spdMeisai_Sheet1;

        // 明細の列
        private static readonly string[] C_COLS = { "行", "伝区", "商品コード", "品名", "規格", "数量", "単位", "単価", "金額", "消費税", "期間", "基本料", "備考" };

        public FRM_D11_001()
        {
            InitializeComponent();
            m_UriNew.Initialize();
            m_UriOld.Initialize();
            m_Target.MEMO = "";
        }

        /// <summary>
        /// Builds the key panel, header panel, detail grid and footer in code. Each tax combo item
        /// gets the enum's integer as text for its tag, which SetSelectedIndex_CboTaxProcFl
        /// compares against.
        /// </summary>
        private void InitializeComponent()
        {
            SuspendLayout();
            lblFrmTitle.Text = C_GAMEN_NAME;
            ClientSize = new Size(1000, 680);
            pnlKey = new Panel { Name = "pnlKey", Location = new Point(0, 4), Size = new Size(1000, 58) };
            pnlHd = new Panel { Name = "pnlHd", Location = new Point(0, 64), Size = new Size(1000, 150) };
            txtDenNo = Add<Ctl_GcColorText>(pnlKey, "txtDenNo", "伝票No", 0, 0, 100);
            txtJyuNo = Add<Ctl_GcColorText>(pnlKey, "txtJyuNo", "受注No", 1, 0, 100);
            txtKensyuNo = Add<Ctl_GcColorText>(pnlKey, "txtKensyuNo", "検収No", 2, 0, 100);
            txtSeibiUriNo = Add<Ctl_GcColorText>(pnlKey, "txtSeibiUriNo", "整備売上No", 3, 0, 100);
            cboTaxProcFl = Add<Ctl_GcColorCombo>(pnlKey, "cboTaxProcFl", "税処理区分", 4, 0, 120);
            txtTokskCd = Add<Ctl_GcColorText>(pnlKey, "txtTokskCd", "得意先", 0, 1, 100);
            txtTokskNm1 = Add<Ctl_GcColorText>(pnlKey, "txtTokskNm1", "", 1, 1, 190);
            txtTokskNm2 = Add<Ctl_GcColorText>(pnlKey, "txtTokskNm2", "", 2, 1, 190);
            txtDenYmd = Add<Ctl_GcColorDate>(pnlHd, "txtDenYmd", "売上日", 0, 0, 100);
            txtSimeYmd = Add<Ctl_GcColorDate>(pnlHd, "txtSimeYmd", "締日", 1, 0, 100);
            txtHaitYmd = Add<Ctl_GcColorDate>(pnlHd, "txtHaitYmd", "配達日", 2, 0, 100);
            txtHaitTime = Add<Ctl_GcColorText>(pnlHd, "txtHaitTime", "配達時間", 3, 0, 60);
            chkKeijoFl = Add<Ctl_ColorCheck>(pnlHd, "chkKeijoFl", "売上計上", 4, 0, 30);
            chkSokudenNhn = Add<Ctl_ColorCheck>(pnlHd, "chkSokudenNhn", "即伝", 4, 2, 30);
            txtGenbaCd = Add<Ctl_GcColorText>(pnlHd, "txtGenbaCd", "現場", 0, 1, 100);
            txtGenbaNm1 = Add<Ctl_GcColorText>(pnlHd, "txtGenbaNm1", "", 1, 1, 190);
            txtGenbaNm2 = Add<Ctl_GcColorText>(pnlHd, "txtGenbaNm2", "", 2, 1, 190);
            txtTelNo = Add<Ctl_GcColorText>(pnlHd, "txtTelNo", "TEL", 4, 1, 110);
            txtPostNo = Add<Ctl_GcColorText>(pnlHd, "txtPostNo", "〒", 0, 2, 100);
            txtAdr1 = Add<Ctl_GcColorText>(pnlHd, "txtAdr1", "住所", 1, 2, 190);
            txtAdr2 = Add<Ctl_GcColorText>(pnlHd, "txtAdr2", "", 2, 2, 190);
            txtTanCd = Add<Ctl_GcColorText>(pnlHd, "txtTanCd", "担当者", 0, 3, 60);
            lblTanRm = Add<Label>(pnlHd, "lblTanRm", "", 1, 3, 120);
            lblJigyouRm = Add<Label>(pnlHd, "lblJigyouRm", "事業所", 2, 3, 120);
            txtGotantou = Add<Ctl_GcColorText>(pnlHd, "txtGotantou", "ご担当者", 3, 3, 120);
            lblhosyoSeiqKbnNm = Add<Label>(pnlHd, "lblhosyoSeiqKbnNm", "保証請求", 4, 3, 80);
            txtTokskTno = Add<Ctl_GcColorText>(pnlHd, "txtTokskTno", "ご注文No", 0, 4, 100);
            txtKenmei = Add<Ctl_GcColorText>(pnlHd, "txtKenmei", "件名", 1, 4, 190);
            txtTekiCd = Add<Ctl_GcColorText>(pnlHd, "txtTekiCd", "摘要", 2, 4, 60);
            txtTekiNm = Add<Ctl_GcColorText>(pnlHd, "txtTekiNm", "", 3, 4, 190);

            spdMeisai = new FpSpread { Name = "spdMeisai", Location = new Point(4, 218), Size = new Size(992, 300) };
            spdMeisai_Sheet1 = new SheetView();
            spdMeisai.Sheets.AddRange(new[] { spdMeisai_Sheet1 });
            spdMeisai_Sheet1.ColumnCount = C_COLS.Length;
            int[] widths = { 30, 110, 100, 180, 70, 60, 40, 80, 90, 70, 140, 70, 100 };
            for (int i = 0; i < C_COLS.Length; i++)
            {
                spdMeisai_Sheet1.Columns[i].Label = C_COLS[i];
                spdMeisai_Sheet1.Columns[i].Width = widths[i];
            }
            cboEditor_Denku = new Ctl_GcColorCombo { Name = "cboEditor_Denku", Visible = false };

            btnMemo = new Button { Name = "btnMemo", Text = "メモ 無", Location = new Point(4, 526), Size = new Size(70, 24) };
            lblMemo = new Label { Name = "lblMemo", Location = new Point(80, 530), Size = new Size(440, 20) };
            lblZeiSum_Title = new Label { Name = "lblZeiSum_Title", Location = new Point(560, 530), Size = new Size(60, 20) };
            txtZeiSum = new Ctl_GcColorNum { Name = "txtZeiSum", Location = new Point(620, 526), Size = new Size(100, 22) };
            txtZeiSum.Validating += txtZeiSum_Validating;
            lblGokeiKin = new Label { Name = "lblGokeiKin", Location = new Point(820, 530), Size = new Size(120, 20), TextAlign = ContentAlignment.MiddleRight };
            lblMode = new Label { Name = "lblMode", Location = new Point(860, 8), Size = new Size(130, 20), ForeColor = Color.White, BackColor = Color.Navy };
            pnl1.Controls.AddRange(new Control[] { pnlKey, pnlHd, spdMeisai, cboEditor_Denku, btnMemo, lblMemo, lblZeiSum_Title, txtZeiSum,
                new Label { Text = "合計", Location = new Point(770, 530), Size = new Size(50, 20) }, lblGokeiKin });
            pnlTitle.Controls.Add(lblMode);
            lblMode.BringToFront();

            foreach (var v in new[] { FKDef.genmTaxProcFl.SeiqSoto, FKDef.genmTaxProcFl.DenSoto, FKDef.genmTaxProcFl.DenUti, FKDef.genmTaxProcFl.DenMeisaiSoto, FKDef.genmTaxProcFl.GyoSoto })
                cboTaxProcFl.AddList(TaxProcNm(v), ((int)v).ToString());
            txtDenNo.KeyDown += txtDenNo_KeyDown;
            btnF6.Text = "取消"; btnF8.Text = "修正"; btnF9.Text = "削除"; btnF10.Text = "複写";
            ResumeLayout(false);
        }

        // 見出しと入力コントロールを PI_Col 列 PI_Row 段目に置く
        private T Add<T>(Panel PI_Pnl, string PI_Name, string PI_Caption, int PI_Col, int PI_Row, int PI_Width) where T : Control, new()
        {
            // Cells are 200 by 28 pixels: PI_Col 2, PI_Row 1 gives x = 404, y = 32.
            int x = 4 + PI_Col * 200, y = 4 + PI_Row * 28;
            if (PI_Caption != "") PI_Pnl.Controls.Add(new Label { Text = PI_Caption, Location = new Point(x, y + 3), Size = new Size(60, 20) });
            // With a caption the control sits 62 pixels right of x, after the 60-pixel label.
            // Without one it sits 4 pixels left of x.
            var ctl = new T { Name = PI_Name, Location = new Point(PI_Caption != "" ? x + 62 : x - 4, y), Size = new Size(PI_Width, 22) };
            PI_Pnl.Controls.Add(ctl);
            return ctl;
        }

        private static string TaxProcNm(FKDef.genmTaxProcFl PI_Fl)
        {
            switch (PI_Fl)
            {
                // Any value not listed, GyoSoto included, gets the last name.
                case FKDef.genmTaxProcFl.SeiqSoto: return "請求時外税";
                case FKDef.genmTaxProcFl.DenSoto: return "伝票外税";
                case FKDef.genmTaxProcFl.DenUti: return "伝票内税";
                case FKDef.genmTaxProcFl.DenMeisaiSoto: return "伝票明細外税";
                default: return "行外税";
            }
        }

        protected override void OnLoad(EventArgs e)
        {
            base.OnLoad(e);
            string L_Err = "";
            // Both permission lookups must succeed; if either fails, the screen goes to InitErr
            // with only the error shown.
            if (FK01.FK01_GetKengen(C_PG_ID, FK01.gstrInpMan, ref m_nKyokaKbn, ref L_Err) != 0 ||
                FK01.FK01_GetKengen("DL11", FK01.gstrInpMan, ref m_nKyokaKbn_NhnLst, ref L_Err) != 0)
            {
                MessageBox.Show(L_Err, C_GAMEN_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                SubChangeMode(MyMode.InitErr);
                return;
            }
            // Without edit permission, Edit_2 shows the slip locked and labelled 照会.
            m_Kengen.Edit = FK01.FK01_Kengen_CanEdit(m_nKyokaKbn);
            // Starts in edit key entry. An immediate-edit start then opens the given data number
            // directly in Edit_2, without a typed slip number.
            SubModeEdit_1(MyMode.Edit_1);
            //即時修正の起動: 売上データNoの伝票を開く
            if (FK01.gstrKidoMode == "即時修正" && FK01.gstrKidoDataNo != "") OpenDenpyo(Convert.ToInt32(FK01.gstrKidoDataNo), MyMode.Edit_2);
        }

        // F8/F9: 前の伝票の表示を消して伝票Noの入力へ
        private void SubModeEdit_1(MyMode PI_Mode)
        {
            // Resets per-slip working state before SubChangeMode, so grid locking sees EditValue
            // as true.
            HensuuClear_On_DataInput();
            m_UriNew.Initialize();
            m_Target = new typTarget { MEMO = "" };
            Com09.ClearInput(pnlKey, pnlHd, lblMemo, lblZeiSum_Title, txtZeiSum, lblGokeiKin);
            btnMemo.Text = "メモ 無";
            btnMemo.BackColor = CtlDef.btnColorMemoOff;
            spdMeisai_Sheet1.RowCount = 0;
            SubChangeMode(PI_Mode);
            txtDenNo.Focus();
        }

        /// <summary>
        /// F6 returns to the key entry of the current family: from Delete_2 back to Delete_1, from
        /// anything else to Edit_1.
        /// </summary>
        protected override void SubF6Syori() { SubModeEdit_1(m_Mode == MyMode.Delete_2 ? MyMode.Delete_1 : MyMode.Edit_1); }
        protected override void SubF8Syori() { SubModeEdit_1(MyMode.Edit_1); }
        protected override void SubF9Syori() { SubModeEdit_1(MyMode.Delete_1); }

        // F10: 複写先の得意先を聞いて新しい伝票にする
        protected override void SubF10Syori()
        {
            // The default answer is the current slip's customer; cancelling or entering only
            // spaces does nothing.
            string L_Cd = Interaction.InputBox("複写先の得意先コードを入力して下さい。", C_GAMEN_NAME, m_UriNew.TOKSK_CD);
            if (L_Cd.Trim() != "") CopyTo(L_Cd.Trim());
        }

        // 伝票No入力の Enter で伝票を読む
        private void txtDenNo_KeyDown(object sender, KeyEventArgs e)
        {
            // Reacts only in key-entry modes: Edit_1 leads to Edit_2 and Delete_1 to Delete_2.
            if (e.KeyCode != Keys.Enter || (m_Mode != MyMode.Edit_1 && m_Mode != MyMode.Delete_1)) return;
            e.Handled = true;
            // Passing 0 leaves the lookup to the number typed in txtDenNo.
            OpenDenpyo(0, m_Mode == MyMode.Edit_1 ? MyMode.Edit_2 : MyMode.Delete_2);
        }

        // 伝票 (PI_DataNo = 0 なら txtDenNo の伝票No) を読んで PI_Mode で表示する
        private void OpenDenpyo(int PI_DataNo, MyMode PI_Mode)
        {
            System.Windows.Forms.Control L_ERRctl = null;
            string L_Err = "";
            if (PI_DataNo != 0)
            {
                // With a data number, the slip-number box is cleared and DATA_NO set, so
                // ErrCheck_Edit_1 skips parsing the text.
                txtDenNo.Text = "";
                m_UriNew.DATA_NO = PI_DataNo;
            }
            // True makes the check read from the database. On failure the mode stays unchanged and
            // focus goes to the reported control.
            if (ErrCheck_Edit_1(ref L_ERRctl, ref L_Err, true) != 0)
            {
                if (L_Err != "") MessageBox.Show(L_Err, C_GAMEN_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                if (L_ERRctl != null) L_ERRctl.Focus();
                return;
            }
            SubModeEdit_2(PI_Mode);
        }

        // 複写先得意先を MDL_Main.g_CopySetting に入れて複写する
        private void CopyTo(string PI_TokskCd)
        {
            var L_Cls = new CLS_M32_Toksk(ref FK01.gcnnMain);
            string L_Err = "";
            var L_Siyo = MstDef.defFindSiyoKbn.SiyoOn;
            // Only customers in use are accepted; return code 15 is reported as not registered.
            int L_Rtn = L_Cls.GetOneToksk(PI_TokskCd, ref L_Err, ref L_Siyo);
            if (L_Rtn != 0)
            {
                MessageBox.Show(L_Rtn == 15 ? "得意先コード[" + PI_TokskCd + "]は登録されていません。" : L_Err, C_GAMEN_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return;
            }
            // Old_ values come from the slip on screen and New_ values from the chosen customer.
            // ReplaceHdFields_ForTokskChanging later reads the New_ names.
            MDL_Main.g_CopySetting.Old_TOKSK_CD = m_UriNew.TOKSK_CD;
            MDL_Main.g_CopySetting.Old_TAX_PROC_FL = m_UriNew.TAX_PROC_FL;
            MDL_Main.g_CopySetting.Old_SEQSK_CD = m_UriNew.SEQSK_CD;
            MDL_Main.g_CopySetting.New_TOKSK_CD = L_Cls.myData.CD;
            MDL_Main.g_CopySetting.New_TOKSK_NM1 = L_Cls.myData.NM1;
            MDL_Main.g_CopySetting.New_TOKSK_NM2 = L_Cls.myData.NM2;
            MDL_Main.g_CopySetting.New_TAX_PROC_FL = L_Cls.myData.TAX_PROC_FL;
            // The clone is taken before SubModeCopyAdd_2 changes m_UriNew.
            m_UriOld = m_UriNew.Clone();
            SubModeCopyAdd_2();
        }

        // データ入力時の変数のクリア
        private void HensuuClear_On_DataInput()
        {
            m_TaxLineOldData.Clear();
            m_TotalByZeirit.Clear();
            m_bGenkaOnlyEdit = false;
            m_bCopyAddExMode = false;
            m_GamenKyoka = new typGamenKyoka { EditValue = true, RowAdd = true, RowIns = true, RowDel = true, RowMov = true };
        }

        // 伝票を読み (PI_Read)、キー項目・得意先情報をセットする
        private int ErrCheck_Edit_1(ref Control PO_ErrCtl, ref string PO_Err, bool PI_Read)
        {
            if (PI_Read)
            {
                int L_DenNo = 0;
                // When DATA_NO is zero the text must parse as an integer: "00123" gives 123, while
                // "12a" fails here. When DATA_NO is set, the slip number passed on stays 0.
                if (m_UriNew.DATA_NO == 0 && !int.TryParse(txtDenNo.Text.Trim(), out L_DenNo))
                {
                    PO_ErrCtl = txtDenNo;
                    PO_Err = "伝票Noを入力して下さい。";
                    return -255;
                }
                // Code 15 becomes a not-found message, and other codes keep the message
                // GetOneDenpyo wrote. m_UriNew is reset so a failed read leaves no partial slip.
                int L_Rtn = m_clsUri.GetOneDenpyo(m_UriNew.DATA_NO, L_DenNo, ref m_UriNew, ref PO_Err);
                if (L_Rtn != 0)
                {
                    PO_ErrCtl = txtDenNo;
                    if (L_Rtn == 15) PO_Err = "指定された伝票は存在しません。";
                    m_UriNew.Initialize();
                    return -255;
                }
            }
            m_Target.DATA_NO = m_UriNew.DATA_NO;
            m_Target.JDATA_NO = m_UriNew.JDATA_NO;
            m_Target.MEMO = m_UriNew.MEMO;
            m_Target.GENKAKE_FL = m_UriNew.GENKAKE_FL;
            m_Target.TAX_PROC_FL = m_UriNew.TAX_PROC_FL;
            // The customer is looked up with All, so a slip opens even if its customer is no
            // longer in use; only a missing customer stops it.
            if (GetTokskStruct(m_UriNew.TOKSK_CD, m_UriNew.GENBA_CD, MstDef.defFindSiyoKbn.All) != 0)
            {
                PO_ErrCtl = txtDenNo;
                PO_Err = "伝票の得意先[" + m_UriNew.TOKSK_CD + "]が得意先マスタに存在しません。";
                return -255;
            }
            // The boxes are refilled from the loaded header, so the slip number shows even when
            // the slip was opened by data number.
            txtDenNo.Text = m_UriNew.DEN_NO.ToString();
            txtJyuNo.Text = m_UriNew.JYU_NO;
            txtTokskCd.Text = m_UriNew.TOKSK_CD;
            txtTokskNm1.Text = m_UriNew.TOKSK_NM1;
            txtTokskNm2.Text = m_UriNew.TOKSK_NM2;
            SetSelectedIndex_CboTaxProcFl(m_UriNew.TAX_PROC_FL);
            return 0;
        }

        // 得意先 (と請求先) を読み、締日チェック用引数をセットする。15 = 無し (または使用しない)
        private int GetTokskStruct(string PI_TokskCd, string PI_GenbaCd, MstDef.defFindSiyoKbn PI_Siyo)
        {
            var L_Cls = new CLS_M32_Toksk(ref FK01.gcnnMain);
            string L_Err = "";
            int L_Rtn = L_Cls.GetOneToksk(PI_TokskCd, ref L_Err, ref PI_Siyo);
            if (L_Rtn != 0) return L_Rtn;
            m_Toksk = L_Cls.myData;
            // The billing customer defaults to the customer itself. Only a non-blank SEQSK_CD
            // different from its own code triggers a second lookup, and that lookup always uses
            // All.
            m_Seqsk = m_Toksk;
            if (m_Toksk.SEQSK_CD.Trim() != "" && m_Toksk.SEQSK_CD != m_Toksk.CD)
            {
                var L_All = MstDef.defFindSiyoKbn.All;
                L_Rtn = L_Cls.GetOneToksk(m_Toksk.SEQSK_CD, ref L_Err, ref L_All);
                if (L_Rtn != 0) return L_Rtn;
                m_Seqsk = L_Cls.myData;
            }
            m_SimeYmdChkArgs.Initialize();
            m_SimeYmdChkArgs.SIME_TYPE = m_Seqsk.SIME_TYPE;
            m_SimeYmdChkArgs.SIME_YMD = m_Seqsk.SIME_YMD1;
            m_SimeYmdChkArgs.KET_MD = m_Seqsk.HONKET_MD;
            // Only the first collection code is set: KAISYU_CD_TUDO for the Tudo cut-off type,
            // KAISYU_CD1 otherwise.
            m_SimeYmdChkArgs.KAISYU_CD[0] = m_Seqsk.SIME_TYPE == FKDef.genmSimeType.Tudo ? m_Seqsk.KAISYU_CD_TUDO : m_Seqsk.KAISYU_CD1;
            return 0;
        }

        private void SetSelectedIndex_CboTaxProcFl(FKDef.genmTaxProcFl PI_Fl)
        {
            // Matches the tag text against the enum's integer; with no match the current selection
            // stays.
            for (int i = 0; i < cboTaxProcFl.Items.Count; i++)
                if ((string)cboTaxProcFl.Items[i].Tag == ((int)PI_Fl).ToString()) cboTaxProcFl.SelectedIndex = i;
        }

        // 明細を一覧にセットする (伝票外税の消費税行は m_TaxLineOldData へ)
        private int SetSpdFromList(List<CLS_D11_Uri.gtypUriBd> PI_Bd, ref string PO_Err)
        {
            var sht = spdMeisai_Sheet1;
            sht.RowCount = 0;
            foreach (var bd in PI_Bd)
            {
                // Rows with denku 961 or 971 stay out of the grid and are appended to
                // m_TaxLineOldData, which is not cleared here.
                if (bd.DENKU_CD == "961" || bd.DENKU_CD == "971")
                {
                    m_TaxLineOldData.Add(bd);
                    continue;
                }
                // The post-increment yields the new row's index: RowCount 3 gives r = 3 and leaves
                // RowCount at 4.
                int r = sht.RowCount++;
                int idx = FK07.FK07_GetDenkuIdx(ref m_Denku, bd.DENKU_CD);
                // A denku found in m_Denku shows as "code:name", otherwise only the code. The
                // period column is empty when KIKAN_FROM is empty, else it shows from～to.
                object[] vals = { bd.LINE_NO, idx >= 0 ? m_Denku[idx].DENKU_CD + ":" + m_Denku[idx].DENKU_RM : bd.DENKU_CD, bd.HIN_CD, bd.HIN_NM1, bd.KIKAKU,
                    bd.SUR, bd.TANI_NM, bd.TANKA, bd.KIN, bd.ZEI, bd.KIKAN_FROM == "" ? "" : Com06.Com06_DayFmt(bd.KIKAN_FROM) + "～" + Com06.Com06_DayFmt(bd.KIKAN_TO),
                    bd.KihonLine.KIN, bd.BIKOU };
                for (int c = 0; c < vals.Length; c++) sht.Cells[r, c].Value = vals[c];
            }
            return 0;
        }

        /// <summary>
        /// Whole number with thousands separators, so 1234567 shows as "1,234,567".
        /// </summary>
        private void SetNumericLabelText(Label PO_Lbl, decimal PI_Value) { PO_Lbl.Text = PI_Value.ToString("#,##0"); }

        // 税率別集計と伝票合計を明細から計算し直す (PI_Row = -1: 全行)
        private void RefreshTotal(int PI_Row)
        {
            // Rebuilt from scratch over m_UriNew.Bd; the grid contents are not read.
            m_TotalByZeirit.Clear();
            decimal L_Gokei = 0m;
            foreach (var bd in m_UriNew.Bd)
            {
                if (bd.DENKU_CD == "961" || bd.DENKU_CD == "971") continue;
                // Each row adds its own line and its KihonLine, each to the entry for its own
                // rate, so a base fee at another rate feeds a second entry.
                AddTotal(bd.ZEIRIT, bd.KIN, bd.ZEIOFF, bd.ZEI, bd.IKKATUZEI);
                AddTotal(bd.KihonLine.ZEIRIT, bd.KihonLine.KIN, bd.KihonLine.ZEIOFF, bd.KihonLine.ZEI, bd.KihonLine.IKKATUZEI);
                // The slip total is pre-tax plus tax of both lines: ZEIOFF 1000 + ZEI 100 +
                // KihonLine 500 + 50 gives 1650.
                L_Gokei += bd.ZEIOFF + bd.ZEI + bd.KihonLine.ZEIOFF + bd.KihonLine.ZEI;
            }
            SetNumericLabelText(lblGokeiKin, L_Gokei);
        }

        private void AddTotal(int PI_Zeirit, decimal PI_Kin, decimal PI_Zeioff, decimal PI_Zei, decimal PI_Ikkatu)
        {
            // typTotalByZeirit is a struct, so the copy is changed and then written back; changing
            // t2 alone would leave the list as it was.
            int i = m_TotalByZeirit.FindIndex(t => t.ZEIRIT == PI_Zeirit);
            var t2 = i >= 0 ? m_TotalByZeirit[i] : new typTotalByZeirit { ZEIRIT = PI_Zeirit };
            t2.KIN += PI_Kin; t2.ZEIOFF += PI_Zeioff; t2.ZEI += PI_Zei; t2.IKKATUZEI += PI_Ikkatu;
            if (i >= 0) m_TotalByZeirit[i] = t2; else m_TotalByZeirit.Add(t2);
        }

        // 消費税行 PI_Idx の伝票消費税で、その税率の集計の一括消費税を上書きする
        private void Uwagaki_TotalByZeirit(int PI_Idx)
        {
            var L_Tax = m_TaxLineOldData[PI_Idx];
            int i = m_TotalByZeirit.FindIndex(t => t.ZEIRIT == L_Tax.ZEIRIT);
            var t2 = i >= 0 ? m_TotalByZeirit[i] : new typTotalByZeirit { ZEIRIT = L_Tax.ZEIRIT };
            // Replaces rather than adds to IKKATUZEI. A rate with no entry yet gets a new one
            // holding only this value.
            t2.IKKATUZEI = L_Tax.IKKATUZEI;
            if (i >= 0) m_TotalByZeirit[i] = t2; else m_TotalByZeirit.Add(t2);
        }

        // 外税計が変わったら伝票合計 = 税抜額計 + 外税計
        private void txtZeiSum_Validating(object sender, CancelEventArgs e)
        {
            // Runs only when the user changed the box.
            if (!txtZeiSum.Modified) return;
            decimal L_Zeioff = 0m;
            foreach (var t in m_TotalByZeirit) L_Zeioff += t.ZEIOFF;
            // The total is the sum of ZEIOFF over all rates plus the entered tax, with an empty
            // box counting as 0: 10000 + 800 gives 10,800.
            SetNumericLabelText(lblGokeiKin, L_Zeioff + (txtZeiSum.Value ?? 0m));
        }

        // 印字要否: 納品請求書の要らない得意先は即伝できない
        private void SetPrintCheck()
        {
            // Decided by the billing customer's setting, not the ordering customer's.
            chkSokudenNhn.Enabled = m_Seqsk.NHNSEQ_PRN_FL != FKDef.genmNhnSeqPrnFl.Fuyo;
        }

        // 入力モードに合わせて入力可否とボタンを切り替える
        private void SubChangeMode(MyMode PI_Mode)
        {
            m_Mode = PI_Mode;
            bool L_Key = PI_Mode == MyMode.Add_1 || PI_Mode == MyMode.Edit_1 || PI_Mode == MyMode.Delete_1;
            bool L_Data = PI_Mode == MyMode.Add_2 || PI_Mode == MyMode.Edit_2 || PI_Mode == MyMode.Delete_2;
            // Header and grid are editable only in Add_2, or in Edit_2 with edit permission;
            // Delete_2 and view-only Edit_2 show the data locked.
            bool L_Edit = PI_Mode == MyMode.Add_2 || (PI_Mode == MyMode.Edit_2 && m_Kengen.Edit);
            pnlKey.Enabled = L_Key;
            pnlHd.Enabled = L_Edit;
            //受注伝票で変更不可にした配達日付・配達時間は、伝票を替えるときに戻す
            if (L_Key) txtHaitYmd.Enabled = txtHaitTime.Enabled = true;
            // All columns lock or unlock together.
            for (int c = 0; c < spdMeisai_Sheet1.ColumnCount; c++) spdMeisai_Sheet1.Columns[c].Locked = !(L_Edit && m_GamenKyoka.EditValue);
            txtDenNo.Enabled = PI_Mode != MyMode.Add_1;
            btnF6.Enabled = L_Data;
            btnF8.Enabled = btnF9.Enabled = PI_Mode != MyMode.InitErr;
            // Copy is only offered while a slip is shown.
            btnF10.Enabled = PI_Mode == MyMode.Edit_2 || PI_Mode == MyMode.Delete_2;
            switch (PI_Mode)
            {
                case MyMode.Add_1: case MyMode.Add_2: lblMode.Text = "新規"; break;
                case MyMode.Edit_1: lblMode.Text = "修正"; break;
                case MyMode.Edit_2: lblMode.Text = m_Kengen.Edit ? "修正" : "照会"; break;
                case MyMode.Delete_1: case MyMode.Delete_2: lblMode.Text = "削除"; break;
                default: lblMode.Text = ""; break;
            }
        }

        // 伝票日付から締日・決算年月日・月次締年月日を求め直し、配達日をセットする (PI_Keep* = True はそのまま)
        private void ResetKjnDate(string PI_DenYmd, string PI_SimeKjnYmd, string PI_HaitYmd, bool PI_KeepSime, bool PI_KeepSetl, bool PI_KeepMonSim)
        {
            // s is reused for each of the three results.
            string s = "";
            // Each date is replaced only when its Keep flag is false and the calculation returns
            // 0; otherwise the old value stays. The cut-off uses the billing-customer arguments
            // set by GetTokskStruct. HAIT_YMD is always overwritten.
            if (!PI_KeepSime && FK01.FK01_CalcSimeYmd(PI_SimeKjnYmd, ref m_SimeYmdChkArgs.SIME_TYPE, ref m_SimeYmdChkArgs.SIME_YMD, ref m_SimeYmdChkArgs.KET_MD, ref s) == 0)
                m_UriNew.SIME_YMD = Com06.Com06_DDto99(s);
            if (!PI_KeepSetl && FK01.FK01_CalcKessanYmd(PI_DenYmd, ref s) == 0) m_UriNew.SETL_YMD = s;
            if (!PI_KeepMonSim && FK01.FK01_CalcMonSimYmd(PI_DenYmd, ref s) == 0) m_UriNew.MON_SIMYMD = s;
            m_UriNew.HAIT_YMD = PI_HaitYmd;
        }

        // 得意先が変わった: ヘッダの得意先・請求先・現場と得意先の区分を差し替える
        private int ReplaceHdFields_ForTokskChanging(ref string PO_Err)
        {
            // Names come from g_CopySetting, but flags come from m_Toksk and m_Seqsk, so
            // GetTokskStruct must already have loaded the new customer.
            m_UriNew.TOKSK_CD = MDL_Main.g_CopySetting.New_TOKSK_CD.Trim();
            m_UriNew.TOKSK_NM1 = MDL_Main.g_CopySetting.New_TOKSK_NM1.Trim();
            m_UriNew.TOKSK_NM2 = MDL_Main.g_CopySetting.New_TOKSK_NM2.Trim();
            m_UriNew.SEQSK_CD = m_Seqsk.CD;
            // Site, address, phone and contact are cleared rather than carried over to the new
            // customer.
            m_UriNew.GENBA_CD = m_UriNew.GENBA_NM1 = m_UriNew.GENBA_NM2 = "";
            m_UriNew.POST_NO = m_UriNew.ADR1 = m_UriNew.ADR2 = m_UriNew.TELNO = m_UriNew.GOTANTOU = "";
            m_UriNew.GENKAKE_FL = m_Toksk.GENKAKE_FL;
            m_UriNew.M32_KNG_HSU_FL = m_Toksk.KNG_HSU_FL;
            m_UriNew.M32_TAX_HSU_FL = m_Toksk.TAX_HSU_FL;
            m_UriNew.M32_SIME_TYPE = m_Seqsk.SIME_TYPE;
            // Keeps m_Target's flag in step with the header.
            m_Target.GENKAKE_FL = m_UriNew.GENKAKE_FL;
            return 0;
        }

        // 税処理区分・得意先が変わった: 明細の税抜額・消費税を計算し直す (伝票外税の消費税行は除く)
        private int ReCalcKinFields_ForTaxProcFlChanging(ref string PO_Err)
        {
            // A new list replaces m_UriNew.Bd; rows with denku 961 or 971 are not copied into it,
            // so they drop out of the detail list.
            var L_Bd = new List<CLS_D11_Uri.gtypUriBd>();
            foreach (var b in m_UriNew.Bd)
            {
                if (b.DENKU_CD == "961" || b.DENKU_CD == "971") continue;
                var bd = b;
                // Both the line and its base-fee line are recomputed under the current TAX_PROC_FL
                // and the customer's rounding flag.
                CalcLineZei(bd.KIN, bd.ZEIRIT, ref bd.ZEIOFF, ref bd.ZEI, ref bd.IKKATUZEI);
                CalcLineZei(bd.KihonLine.KIN, bd.KihonLine.ZEIRIT, ref bd.KihonLine.ZEIOFF, ref bd.KihonLine.ZEI, ref bd.KihonLine.IKKATUZEI);
                L_Bd.Add(bd);
            }
            m_UriNew.Bd = L_Bd;
            return 0;
        }

        private void CalcLineZei(decimal PI_Kin, int PI_Zeirit, ref decimal PO_Zeioff, ref decimal PO_Zei, ref decimal PO_Ikkatu)
        {
            switch (m_UriNew.TAX_PROC_FL)
            {
                // Every external-tax kind computes tax from the amount; DenUti and any other value
                // put the whole amount into ZEIOFF with zero tax.
                case FKDef.genmTaxProcFl.SeiqSoto: case FKDef.genmTaxProcFl.DenSoto: case FKDef.genmTaxProcFl.DenMeisaiSoto: case FKDef.genmTaxProcFl.GyoSoto:
                    Com07.COM07_CalcZeiOff(PI_Kin, PI_Zeirit, Com07.Com07_Zeikbn.Soto, (Com07.Com07_RoundKbn)m_UriNew.M32_TAX_HSU_FL, ref PO_Zeioff, ref PO_Zei); break;
                default:
                    PO_Zeioff = PI_Kin; PO_Zei = 0m; break;
            }
            // Only GyoSoto copies the line's tax into IKKATUZEI: a line with computed tax 100 gets
            // 100 under GyoSoto and 0 under DenSoto.
            PO_Ikkatu = m_UriNew.TAX_PROC_FL == FKDef.genmTaxProcFl.GyoSoto ? PO_Zei : 0m;
        }

        // 複写元の伝票外税の消費税行を明細から抜き出す。明細を削除した場合 (PI_DeleteCnt > 0) は元の消費税を使わない
        private int PullOutTaxInfoFromBdList_ForCopyAdd(int PI_DeleteCnt, ref bool PO_ZeiUmu, ref string PO_Err)
        {
            // Copied out before removal; the next line then takes the same rows out of the detail
            // list.
            m_TaxLineOldData.AddRange(m_UriNew.Bd.FindAll(b => b.DENKU_CD == "961" || b.DENKU_CD == "971"));
            m_UriNew.Bd.RemoveAll(b => b.DENKU_CD == "961" || b.DENKU_CD == "971");
            // With deleted rows, every extracted line is discarded, along with anything already in
            // m_TaxLineOldData, so PO_ZeiUmu becomes false.
            if (PI_DeleteCnt > 0) m_TaxLineOldData.Clear();
            // True whenever any tax line remains, including ones added before this call.
            PO_ZeiUmu = m_TaxLineOldData.Count > 0;
            return 0;
        }
    }
}
