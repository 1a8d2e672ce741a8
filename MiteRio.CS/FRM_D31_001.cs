/*
 * Runs a purchase slip entry screen. The constructor builds the key panel, header panel and detail
 * grid in code, and OnLoad reads the system settings and server date, then enters new-slip key
 * mode through SubModeAdd_1. F7, F8 and F9 switch between the key modes. Pressing Enter on the
 * supplier code, or on a non-blank order number, in Add_1 runs SubModeAdd_2, which checks the keys
 * with ErrCheck_Add_1 (and ReadHtu when an order number is given), fills the header and grid from
 * m_SirNew, and ends in SubChangeMode. State is shared through the m_ struct fields, each reset by
 * its Initialize method before new input, and focus events pass control names to ShowSetumei for
 * the help line.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using FarPoint.Win.Spread;

namespace MiteRio
{
    /// <summary>
    /// 仕入伝票入力 (program D31): F7 新規 (採番、仕入先の入力で初期値、発注Noの入力でその発注の内容)、F8 修正・F9 削除 (伝票Noの入力)。
    /// フォーカスのある項目・明細の列の説明を下に出す。保存は無い。
    /// </summary>
    public partial class FRM_D31_001 : FRM_COM01_001
    {
        /// <summary>
        /// Add_2 is the only mode where SubChangeMode makes the header panel and grid editable. The
        /// other three modes accept only the key fields.
        /// </summary>
        public enum MyMode { Add_1, Add_2, Edit_1, Delete_1 }
        public const string C_GAMEN_NAME = "仕入伝票入力";

        // 明細の項目 (列の並び)
        public enum e_iRow { iDEL_FL, iUKEHINO, iUKEGYONO, iDENKU, iNYUKAKBN, iSHOCD, iSHOMEI, iSOUKOCD, iSOUKONM, iSURYO, iTANNI, iTANKA, iKINGAKU, iBIKOU, iCommentFl, iKAZEIKBN }
        /// <summary>
        /// The order and count must match e_iRow, because the constructor uses each index i as the
        /// grid column, the field number and the e_iRow value at once. That gives 16 columns.
        /// </summary>
        private static readonly string[] C_COLS = { "削除", "受注No", "行No", "伝区", "入荷区分", "商品コード", "品名", "倉庫", "倉庫名", "数量", "単位", "単価", "金額", "備考", "ﾁｪｯｸ", "課税" };

        /// <summary>
        /// Filled by FK01_GetSaiban in SubModeAdd_1. When SAIBANHOU is Nyuryoku, txtDenNo is typed
        /// by the user and ErrCheck_Add_1 requires it to parse as an integer; otherwise DEN_NO is
        /// shown as a provisional number.
        /// </summary>
        private struct typSaiban { public FKDef.genmSaibanHou SAIBANHOU; public int DATA_NO, DEN_NO, MIN_NO, MAX_NO; }
        /// <summary>
        /// Set once in OnLoad from the server time with every '/' removed. It is used as the
        /// numbering date and as the default slip and stock dates.
        /// </summary>
        private struct typKjnDate { public string DefaultDenYmd; }
        private struct typTarget
        {
            /// <summary>
            /// Zero means no order was read, so SubModeAdd_2 applies defaults from the supplier and
            /// login instead of copying the header from m_SirNew.
            /// </summary>
            public int HDATA_NO;
            public string MEMO;
            public FKDef.genmGenKakeFl GENKAKE_FL;
            public FKDef.genmTaxProcFl TAX_PROC_FL;
            /// <summary>
            /// Resets to Kake and SeiqSoto, the same tax choice that SubModeAdd_1 selects in the
            /// combo.
            /// </summary>
            public void Initialize() { HDATA_NO = 0; MEMO = ""; GENKAKE_FL = FKDef.genmGenKakeFl.Kake; TAX_PROC_FL = FKDef.genmTaxProcFl.SeiqSoto; }
        }
        private struct typSirsk
        {
            /// <summary>
            /// Filled from the M42_SIRSK row in ErrCheck_Add_1. SIME_TYPE feeds the closing date
            /// calculation, and EIG_TNT_CD may become the default staff code.
            /// </summary>
            public FKDef.genmSimeType SIME_TYPE;
            public string EIG_TNT_CD, GOTANTOU;
            public void Initialize() { SIME_TYPE = 0; EIG_TNT_CD = GOTANTOU = ""; }
        }
        /// <summary>
        /// Holds SIHSK_CD from the same supplier row.
        /// </summary>
        private struct typSihsk { public string CD; public void Initialize() { CD = ""; } }
        /// <summary>
        /// One detail line. ReadHtu builds these from order lines, SetSpdFromList shows them, and
        /// RefreshTotal sums KIN.
        /// </summary>
        private struct typSirBd { public string DENKU_CD, HIN_CD, HIN_NM1, TANI_NM, BIKOU; public decimal SUR, TANKA, KIN; }
        private struct typSir
        {
            /// <summary>
            /// Bd is null until Initialize runs. HensuuClear_On_DataInput calls it before
            /// ErrCheck_Add_1, so each entry starts with an empty list and earlier order lines do
            /// not pile up.
            /// </summary>
            public List<typSirBd> Bd;
            public string TAN_CD, GOTANTOU, NOUNYU_CD, NOUNYU_NM1, NOUNYU_NM2, POST_NO, ADR1, ADR2, TELNO, TEKI_CD, TEKI_NM, MEMO;
            public void Initialize()
            {
                Bd = new List<typSirBd>();
                TAN_CD = GOTANTOU = NOUNYU_CD = NOUNYU_NM1 = NOUNYU_NM2 = POST_NO = ADR1 = ADR2 = TELNO = TEKI_CD = TEKI_NM = MEMO = "";
            }
        }

        /// <summary>
        /// OnLoad changes this to Add_1 through SubModeAdd_1. SubModeEdit_1 skips clearing the key
        /// fields only when the current mode is already Edit_1 or Delete_1.
        /// </summary>
        private MyMode m_Mode = MyMode.Edit_1;
        private typSaiban m_Saiban;
        private typKjnDate m_KjnDate;
        private typTarget m_Target;
        private typSirsk m_Sirsk;
        private typSihsk m_Sihsk;
        /// <summary>
        /// m_SirNew collects the order read by ReadHtu. m_SirOld is only reset in SubModeAdd_2.
        /// </summary>
        private typSir m_SirOld, m_SirNew;
        private string m_sKaisyuCd = "";
        private FK01.gtypSimeYmdChkArgs m_SimeYmdChkArgs;
        private FK02.gtypTanto_Rec m_Tanto;
        /// <summary>
        /// Filled by FK07_SetDenkuLst in ChangeVisible_cboDenkuList. m_nInitDenkuIdx is an index
        /// into this list and is range-checked before use.
        /// </summary>
        private List<FK07.typDenku> m_DenkuSir = new List<FK07.typDenku>();
        private int m_nInitDenkuIdx;
        /// <summary>
        /// Describes the grid layout for SpdComm2.GetSpdFldIdx, which ShowSetumei uses to turn a
        /// cell into an e_iRow field.
        /// </summary>
        private SpdComm2.gtypSpdInfo m_SpdInfo;

        private Panel pnlKey, pnlHd;
        private Ctl_GcColorText txtDenNo, txtHtuNo, txtSirskCd, txtSirskNm1, txtSirskNm2, txtTanCd, txtGotantou, txtNounyuCd, txtNounyuNm1, txtNounyuNm2,
            txtPostNo, txtAdr1, txtAdr2, txtTelNo, txtTekiCd, txtTekiNm;
        private Ctl_GcColorDate txtDenYmd, txtHaitYmd, txtSimeYmd;
        private Ctl_GcColorCombo cboTaxProcFl, cboEditor_Denku;
        private Ctl_ColorCheck chkKeijoFl;
        private Ctl_GcColorNum txtZeiSum;
        private Label lblTanRm, lblJigyouRm, lblMemo, lblZeiSum_Title, lblSetumei, lblGokeiKin, lblMode;
        private Button btnMemo;
        private FpSpread spdMeisai;
        private SheetView spdMeisai_Sheet1;

        public FRM_D31_001()
        {
            SuspendLayout();
            lblFrmTitle.Text = C_GAMEN_NAME;
            ClientSize = new Size(1000, 680);
            // SubChangeMode enables exactly one of these two panels at a time: pnlKey in the key
            // modes and pnlHd in Add_2.
            pnlKey = new Panel { Name = "pnlKey", Location = new Point(0, 4), Size = new Size(1000, 58) };
            pnlHd = new Panel { Name = "pnlHd", Location = new Point(0, 64), Size = new Size(1000, 120) };
            txtDenNo = Add<Ctl_GcColorText>(pnlKey, "txtDenNo", "伝票No", 0, 0, 100);
            txtHtuNo = Add<Ctl_GcColorText>(pnlKey, "txtHtuNo", "発注No", 1, 0, 100);
            cboTaxProcFl = Add<Ctl_GcColorCombo>(pnlKey, "cboTaxProcFl", "税処理区分", 2, 0, 130);
            txtSirskCd = Add<Ctl_GcColorText>(pnlKey, "txtSirskCd", "仕入先", 0, 1, 100);
            txtSirskNm1 = Add<Ctl_GcColorText>(pnlKey, "txtSirskNm1", "", 1, 1, 190);
            txtSirskNm2 = Add<Ctl_GcColorText>(pnlKey, "txtSirskNm2", "", 2, 1, 190);
            chkKeijoFl = Add<Ctl_ColorCheck>(pnlHd, "chkKeijoFl", "仕入計上", 0, 0, 30);
            txtDenYmd = Add<Ctl_GcColorDate>(pnlHd, "txtDenYmd", "仕入日", 1, 0, 100);
            txtHaitYmd = Add<Ctl_GcColorDate>(pnlHd, "txtHaitYmd", "入庫日", 2, 0, 100);
            txtSimeYmd = Add<Ctl_GcColorDate>(pnlHd, "txtSimeYmd", "支払締日", 3, 0, 100);
            txtTanCd = Add<Ctl_GcColorText>(pnlHd, "txtTanCd", "担当者", 0, 1, 60);
            lblTanRm = Add<Label>(pnlHd, "lblTanRm", "", 1, 1, 120);
            lblJigyouRm = Add<Label>(pnlHd, "lblJigyouRm", "事業所", 2, 1, 120);
            txtGotantou = Add<Ctl_GcColorText>(pnlHd, "txtGotantou", "先方担当", 3, 1, 120);
            txtNounyuCd = Add<Ctl_GcColorText>(pnlHd, "txtNounyuCd", "納入先", 0, 2, 100);
            txtNounyuNm1 = Add<Ctl_GcColorText>(pnlHd, "txtNounyuNm1", "", 1, 2, 190);
            txtNounyuNm2 = Add<Ctl_GcColorText>(pnlHd, "txtNounyuNm2", "", 2, 2, 190);
            txtTelNo = Add<Ctl_GcColorText>(pnlHd, "txtTelNo", "TEL", 4, 2, 110);
            txtPostNo = Add<Ctl_GcColorText>(pnlHd, "txtPostNo", "〒", 0, 3, 100);
            txtAdr1 = Add<Ctl_GcColorText>(pnlHd, "txtAdr1", "住所", 1, 3, 190);
            txtAdr2 = Add<Ctl_GcColorText>(pnlHd, "txtAdr2", "", 2, 3, 190);
            txtTekiCd = Add<Ctl_GcColorText>(pnlHd, "txtTekiCd", "摘要", 3, 3, 60);
            txtTekiNm = Add<Ctl_GcColorText>(pnlHd, "txtTekiNm", "", 4, 3, 190);

            spdMeisai = new FpSpread { Name = "spdMeisai", Location = new Point(4, 188), Size = new Size(992, 300) };
            spdMeisai_Sheet1 = new SheetView();
            spdMeisai.Sheets.AddRange(new[] { spdMeisai_Sheet1 });
            spdMeisai_Sheet1.ColumnCount = C_COLS.Length;
            // A single tier with every field shown and Retu equal to the index, so field number,
            // column number and e_iRow value all match.
            m_SpdInfo.DanSuu = 1;
            m_SpdInfo.Fld = new SpdComm2.gtypSpdFldInfo[C_COLS.Length];
            m_SpdInfo.FldCnt_All = m_SpdInfo.FldCnt_Dsp = m_SpdInfo.ColCnt_All = m_SpdInfo.ColCnt_Dsp = C_COLS.Length;
            for (int i = 0; i < C_COLS.Length; i++)
            {
                spdMeisai_Sheet1.Columns[i].Label = C_COLS[i];
                // Only the item name column is wide (160); every other column is 58.
                spdMeisai_Sheet1.Columns[i].Width = i == (int)e_iRow.iSHOMEI ? 160 : 58;
                m_SpdInfo.Fld[i].Initialize();
                m_SpdInfo.Fld[i].Nm = C_COLS[i];
                m_SpdInfo.Fld[i].IsDisp = true;
                m_SpdInfo.Fld[i].Retu = i;
            }
            // The grid's own name matches no control case in ShowSetumei, so the call falls to its
            // default branch, which uses the row and column.
            spdMeisai.EnterCell += (s, e) => ShowSetumei(spdMeisai.Name, e.Row, e.Column);
            // Stays hidden. ChangeVisible_cboDenkuList refills it with the slip types allowed for
            // the supplier.
            cboEditor_Denku = new Ctl_GcColorCombo { Name = "cboEditor_Denku", Visible = false };

            btnMemo = new Button { Name = "btnMemo", Text = "メモ 無", Location = new Point(4, 496), Size = new Size(70, 24) };
            lblMemo = new Label { Name = "lblMemo", Location = new Point(80, 500), Size = new Size(440, 20) };
            lblZeiSum_Title = new Label { Name = "lblZeiSum_Title", Location = new Point(560, 500), Size = new Size(60, 20) };
            txtZeiSum = new Ctl_GcColorNum { Name = "txtZeiSum", Location = new Point(620, 496), Size = new Size(100, 22) };
            // This becomes SideButtons[0], which SubModeAdd_2 enables when the tax total is shown.
            txtZeiSum.SideButtons.Add(new GrapeCity.Win.Editors.SpinButton());
            lblGokeiKin = new Label { Name = "lblGokeiKin", Location = new Point(820, 500), Size = new Size(120, 20), TextAlign = ContentAlignment.MiddleRight };
            lblSetumei = new Label { Name = "lblSetumei", Location = new Point(4, 530), Size = new Size(992, 20), BorderStyle = BorderStyle.FixedSingle };
            lblMode = new Label { Name = "lblMode", Location = new Point(860, 8), Size = new Size(130, 20), ForeColor = Color.White, BackColor = Color.Navy };
            pnl1.Controls.AddRange(new Control[] { pnlKey, pnlHd, spdMeisai, cboEditor_Denku, btnMemo, lblMemo, lblZeiSum_Title, txtZeiSum,
                new Label { Text = "合計", Location = new Point(770, 500), Size = new Size(50, 20) }, lblGokeiKin, lblSetumei });
            pnlTitle.Controls.Add(lblMode);
            lblMode.BringToFront();

            // Adds the four tax choices in this fixed order, each tagged with its enum integer as
            // a string. SetSelectedIndex_CboTaxProcFl and ErrCheck_Add_1 read that tag, and item 0
            // (SeiqSoto) is the one SubModeAdd_1 makes visible.
            foreach (var v in new[] { FKDef.genmTaxProcFl.SeiqSoto, FKDef.genmTaxProcFl.DenSoto, FKDef.genmTaxProcFl.DenMeisaiSoto, FKDef.genmTaxProcFl.DenUti })
                cboTaxProcFl.AddList(new Dictionary<FKDef.genmTaxProcFl, string> { { FKDef.genmTaxProcFl.SeiqSoto, "外税(請求毎)" }, { FKDef.genmTaxProcFl.DenSoto, "外税(伝票毎)" },
                    { FKDef.genmTaxProcFl.DenMeisaiSoto, "外税(伝票明細)" }, { FKDef.genmTaxProcFl.DenUti, "内税(伝票毎)" } }[v], ((int)v).ToString());
            foreach (Control c in new Control[] { pnlKey, pnlHd })
                foreach (Control c2 in c.Controls) c2.Enter += (s, e) => ShowSetumei(((Control)s).Name);
            foreach (Control c in new Control[] { btnMemo, txtZeiSum, btnF5, btnF6, btnF7, btnF8, btnF9, btnF10, btnF11, btnF12 })
                c.Enter += (s, e) => ShowSetumei(((Control)s).Name);
            // Both Enter handlers act only in Add_1. The order number must be non-blank, and both
            // paths run the same checks in SubModeAdd_2.
            txtSirskCd.KeyDown += (s, e) => { if (e.KeyCode == Keys.Enter && m_Mode == MyMode.Add_1) SubModeAdd_2(); };
            txtHtuNo.KeyDown += (s, e) => { if (e.KeyCode == Keys.Enter && m_Mode == MyMode.Add_1 && txtHtuNo.Text.Trim() != "") SubModeAdd_2(); };
            btnF7.Text = "新規"; btnF8.Text = "修正"; btnF9.Text = "削除";
            ResumeLayout(false);
        }

        // 見出しと入力コントロールを PI_Col 列 PI_Row 段目に置く
        private T Add<T>(Panel PI_Pnl, string PI_Name, string PI_Caption, int PI_Col, int PI_Row, int PI_Width) where T : Control, new()
        {
            // Layout cells are 200 px wide and 28 px tall with a 4 px margin. For example, column
            // 2, row 1 gives x=404 and y=32: the caption goes at (404,35) and the control at
            // x=466. With no caption, the control moves left to x-4.
            int x = 4 + PI_Col * 200, y = 4 + PI_Row * 28;
            if (PI_Caption != "") PI_Pnl.Controls.Add(new Label { Text = PI_Caption, Location = new Point(x, y + 3), Size = new Size(60, 20) });
            var ctl = new T { Name = PI_Name, Location = new Point(PI_Caption != "" ? x + 62 : x - 4, y), Size = new Size(PI_Width, 22) };
            PI_Pnl.Controls.Add(ctl);
            return ctl;
        }

        protected override void OnLoad(EventArgs e)
        {
            base.OnLoad(e);
            string L_Err = "";
            // A settings read failure only warns; loading continues into new-slip mode.
            if (FK01.FK01_ReadSysUnyo(ref L_Err) != 0) MessageBox.Show(L_Err, C_GAMEN_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning);
            m_KjnDate.DefaultDenYmd = FK01.gcnnMain.GetSvrTime(true).Replace("/", "");
            SubModeAdd_1();
        }

        /// <summary>
        /// F8 and F9 share SubModeEdit_1 and differ only in the mode they pass.
        /// </summary>
        protected override void SubF7Syori() { SubModeAdd_1(); }
        protected override void SubF8Syori() { SubModeEdit_1(MyMode.Edit_1); }
        protected override void SubF9Syori() { SubModeEdit_1(MyMode.Delete_1); }

        // データ入力時の変数のクリア
        private void HensuuClear_On_DataInput()
        {
            // Must run before ReadHtu appends order lines to Bd.
            m_SirNew.Initialize();
            m_Tanto.Initialize();
        }

        // キー項目 (伝票No・発注No・仕入先) のチェック。発注Noがあればその発注を読み、仕入先マスタから締日・担当者などを得る
        private int ErrCheck_Add_1(ref Control PO_ErrCtl, ref string PO_Err)
        {
            // This branch applies only to manual numbering. A blank or non-numeric slip number
            // stops the check and sends focus back to txtDenNo.
            if (m_Saiban.SAIBANHOU == FKDef.genmSaibanHou.Nyuryoku && !int.TryParse(txtDenNo.Text.Trim(), out int L_DenNo))
            {
                PO_ErrCtl = txtDenNo;
                PO_Err = "伝票Noを入力して下さい。";
                return -255;
            }
            // Reset here so that entering only a supplier leaves HDATA_NO at 0 even after an
            // earlier order entry.
            m_Target.HDATA_NO = 0;
            // ReadHtu puts the order's supplier into txtSirskCd, so the supplier query below reads
            // that supplier rather than the one typed.
            if (txtHtuNo.Text.Trim() != "" && ReadHtu(ref PO_ErrCtl, ref PO_Err) != 0) return -255;
            var ds = new DataSet();
            var L_Rtn = FK01.gcnnMain.ExecuteAdapter("SELECT SIRSK_NM1, SIRSK_NM2, SIME_TYPE, SIME_YMD1, HONKET_MD, EIG_TNT_CD, GOTANTOU, GENKAKE_FL, SIHSK_CD FROM M42_SIRSK " +
                                                     "WHERE KAISYA_CD = @p0 AND SIRSK_CD = @p1", ref ds, "SIRSK", FK01.gstrKaiCd, txtSirskCd.Text.Trim());
            // Inv is reported as an unregistered code; any other non-success result is reported as
            // a read failure. Both point focus at txtSirskCd.
            if (L_Rtn != Com01Def.Com01Err.Success)
            {
                PO_ErrCtl = txtSirskCd;
                PO_Err = L_Rtn == Com01Def.Com01Err.Inv ? "仕入先コード[" + txtSirskCd.Text.Trim() + "]は仕入先マスタに登録されていません。" : "仕入先マスタの読み込みに失敗しました。";
                return -255;
            }
            // Only the first returned row is used.
            DataRow dr = ds.Tables[0].Rows[0];
            txtSirskNm1.Text = dr["SIRSK_NM1"].ToString();
            txtSirskNm2.Text = dr["SIRSK_NM2"].ToString();
            m_Sirsk.SIME_TYPE = (FKDef.genmSimeType)Convert.ToInt32(dr["SIME_TYPE"]);
            m_Sirsk.EIG_TNT_CD = dr["EIG_TNT_CD"].ToString();
            m_Sirsk.GOTANTOU = dr["GOTANTOU"].ToString();
            m_Sihsk.CD = dr["SIHSK_CD"].ToString();
            m_SimeYmdChkArgs.SIME_TYPE = m_Sirsk.SIME_TYPE;
            m_SimeYmdChkArgs.SIME_YMD = Convert.ToInt32(dr["SIME_YMD1"]);
            m_SimeYmdChkArgs.KET_MD = dr["HONKET_MD"].ToString();
            m_Target.GENKAKE_FL = (FKDef.genmGenKakeFl)Convert.ToInt32(dr["GENKAKE_FL"]);
            // Read from the combo's tag after ReadHtu has had the chance to select the order's tax
            // flag.
            m_Target.TAX_PROC_FL = (FKDef.genmTaxProcFl)Convert.ToInt32(cboTaxProcFl.SelectedItem.Tag);
            return 0;
        }

        // 発注No の発注 (D21_HTU_HD・D22_HTU_BD) を m_Target.HDATA_NO と m_SirNew に読み、仕入先と税処理区分をその発注のものにする。
        // 明細は合計行 (伝区 091) と消費税行 (行No gunyTAX_LAST_LINE_NO) を除く
        private int ReadHtu(ref Control PO_ErrCtl, ref string PO_Err)
        {
            var ds = new DataSet();
            var L_Rtn = FK01.gcnnMain.ExecuteAdapter("SELECT HDATA_NO, SIRSK_CD, TAX_PROC_FL, TAN_CD, GOTANTOU, NOUNYU_CD, NOUNYU_NM1, NOUNYU_NM2, POST_NO, ADR1, ADR2, TELNO, TEKI_NM, MEMO " +
                                                     "FROM D21_HTU_HD WHERE KAISYA_CD = @p0 AND LTRIM(RTRIM(HTU_NO)) = @p1 AND HTU_STATE = 2", ref ds, "HD", FK01.gstrKaiCd, txtHtuNo.Text.Trim());
            // Order lines are queried only when the header query succeeded, and are sorted by
            // LINE_NO.
            if (L_Rtn == Com01Def.Com01Err.Success)
                L_Rtn = FK01.gcnnMain.ExecuteAdapter("SELECT DENKU_CD, HIN_CD, HIN_NM1, TANI_NM, BIKOU, SUR, TANKA, KIN FROM D22_HTU_BD WHERE KAISYA_CD = @p0 AND HDATA_NO = @p1 " +
                                                     "AND DENKU_CD <> 91 AND LINE_NO <> @p2 ORDER BY LINE_NO", ref ds, "BD", FK01.gstrKaiCd, ds.Tables["HD"].Rows[0]["HDATA_NO"], FK01.gunyTAX_LAST_LINE_NO);
            // A negative result means a read failure; an empty header table means the order number
            // was not found. Either stops the entry at txtHtuNo.
            if (L_Rtn < 0 || ds.Tables["HD"].Rows.Count == 0)
            {
                PO_ErrCtl = txtHtuNo;
                PO_Err = L_Rtn < 0 ? "発注データの読み込みに失敗しました。" : "発注No[" + txtHtuNo.Text.Trim() + "]の発注はありません。";
                return -255;
            }
            DataRow hd = ds.Tables["HD"].Rows[0];
            m_Target.HDATA_NO = Convert.ToInt32(hd["HDATA_NO"]);
            txtSirskCd.Text = hd["SIRSK_CD"].ToString();
            SetSelectedIndex_CboTaxProcFl((FKDef.genmTaxProcFl)Convert.ToInt32(hd["TAX_PROC_FL"]));
            m_SirNew.TAN_CD = hd["TAN_CD"].ToString();
            m_SirNew.GOTANTOU = hd["GOTANTOU"].ToString();
            m_SirNew.NOUNYU_CD = hd["NOUNYU_CD"].ToString();
            m_SirNew.NOUNYU_NM1 = hd["NOUNYU_NM1"].ToString();
            m_SirNew.NOUNYU_NM2 = hd["NOUNYU_NM2"].ToString();
            m_SirNew.POST_NO = hd["POST_NO"].ToString();
            m_SirNew.ADR1 = hd["ADR1"].ToString();
            m_SirNew.ADR2 = hd["ADR2"].ToString();
            m_SirNew.TELNO = hd["TELNO"].ToString();
            m_SirNew.TEKI_NM = hd["TEKI_NM"].ToString();
            m_SirNew.MEMO = hd["MEMO"].ToString();
            // Lines are appended in LINE_NO order, which SetSpdFromList keeps as the grid row
            // order.
            foreach (DataRow dr in ds.Tables["BD"].Rows)
                m_SirNew.Bd.Add(new typSirBd { DENKU_CD = dr["DENKU_CD"].ToString(), HIN_CD = dr["HIN_CD"].ToString(), HIN_NM1 = dr["HIN_NM1"].ToString(), TANI_NM = dr["TANI_NM"].ToString(),
                                               BIKOU = dr["BIKOU"].ToString(), SUR = Convert.ToDecimal(dr["SUR"]), TANKA = Convert.ToDecimal(dr["TANKA"]), KIN = Convert.ToDecimal(dr["KIN"]) });
            return 0;
        }

        private void SetSelectedIndex_CboTaxProcFl(FKDef.genmTaxProcFl PI_Fl)
        {
            // There is no break, so the last item whose tag matches is selected. If no tag
            // matches, the current selection stays as it is.
            for (int i = 0; i < cboTaxProcFl.Items.Count; i++)
                if ((string)cboTaxProcFl.Items[i].Tag == ((int)PI_Fl).ToString()) cboTaxProcFl.SelectedIndex = i;
        }

        // 入力モードに合わせて入力可否を切り替える。キーの入力に戻るときは前の伝票の表示を消す
        private void SubChangeMode(MyMode PI_Mode)
        {
            m_Mode = PI_Mode;
            // True for every mode except Add_2.
            bool L_Key = PI_Mode != MyMode.Add_2;
            if (L_Key)
            {
                // On a return to key entry, the header, memo, tax and total displays are cleared
                // and the grid rows are removed, so the previous slip does not remain on screen.
                Com09.ClearInput(pnlHd, lblMemo, lblZeiSum_Title, txtZeiSum, lblGokeiKin);
                btnMemo.Text = "メモ 無";
                btnMemo.BackColor = CtlDef.btnColorMemoOff;
                spdMeisai_Sheet1.RowCount = 0;
            }
            pnlKey.Enabled = L_Key;
            pnlHd.Enabled = !L_Key;
            // Grid columns are locked in the key modes and unlocked only in Add_2.
            for (int c = 0; c < spdMeisai_Sheet1.ColumnCount; c++) spdMeisai_Sheet1.Columns[c].Locked = L_Key;
            // In Add_1 the slip number is enabled only for manual numbering. In Add_2 the whole
            // pnlKey is disabled anyway.
            txtDenNo.Enabled = PI_Mode != MyMode.Add_1 || m_Saiban.SAIBANHOU == FKDef.genmSaibanHou.Nyuryoku;
            // Order number, supplier and tax type can be changed only in Add_1.
            txtHtuNo.Enabled = txtSirskCd.Enabled = cboTaxProcFl.Enabled = PI_Mode == MyMode.Add_1;
            // Add_1 and Add_2 both show 新規.
            lblMode.Text = PI_Mode == MyMode.Edit_1 ? "修正" : PI_Mode == MyMode.Delete_1 ? "削除" : "新規";
        }

        // 現金・掛に合う仕入の伝区を伝区の一覧にする
        private void ChangeVisible_cboDenkuList(FKDef.genmGenKakeFl PI_GenkakeFl)
        {
            string L_Err = "";
            Ctl_GcColorCombo L_Cbo = cboEditor_Denku;
            // The filter allows slip types whose GENKAKE_FL equals the supplier's flag integer or
            // 0. A failure only shows a warning and leaves the list as FK07 returned it.
            if (FK07.FK07_SetDenkuLst("1", ref m_DenkuSir, ref L_Cbo, ref L_Err, 1, "(C06.GENKAKE_FL IN (" + ((int)PI_GenkakeFl).ToString() + ", 0))", false) < 0)
                MessageBox.Show(L_Err, C_GAMEN_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning);
            // The combo was passed by ref, so the instance FK07 returns is stored back.
            cboEditor_Denku = L_Cbo;
        }

        // 明細を一覧にセットする (最後に空の入力行)
        private int SetSpdFromList(List<typSirBd> PI_Bd, ref string PO_Err)
        {
            var sht = spdMeisai_Sheet1;
            // One extra row is added for new input. For example, 3 order lines give data rows 0 to
            // 2 and a blank row 3.
            sht.RowCount = PI_Bd.Count + 1;
            for (int r = 0; r < PI_Bd.Count; r++)
            {
                var bd = PI_Bd[r];
                sht.Cells[r, (int)e_iRow.iDENKU].Value = bd.DENKU_CD;
                sht.Cells[r, (int)e_iRow.iSHOCD].Value = bd.HIN_CD;
                sht.Cells[r, (int)e_iRow.iSHOMEI].Value = bd.HIN_NM1;
                sht.Cells[r, (int)e_iRow.iSURYO].Value = bd.SUR;
                sht.Cells[r, (int)e_iRow.iTANNI].Value = bd.TANI_NM;
                sht.Cells[r, (int)e_iRow.iTANKA].Value = bd.TANKA;
                sht.Cells[r, (int)e_iRow.iKINGAKU].Value = bd.KIN;
                sht.Cells[r, (int)e_iRow.iBIKOU].Value = bd.BIKOU;
            }
            // The trailing input row gets the initial slip type only when the index from
            // FK07_GetDenkuIdx lies inside m_DenkuSir; otherwise that cell stays empty.
            if (m_nInitDenkuIdx >= 0 && m_nInitDenkuIdx < m_DenkuSir.Count)
                sht.Cells[PI_Bd.Count, (int)e_iRow.iDENKU].Value = m_DenkuSir[m_nInitDenkuIdx].DENKU_CD;
            return 0;
        }

        // 伝票の合計 (PI_Row = -1: 全行)
        private void RefreshTotal(int PI_Row)
        {
            decimal L_Kin = 0m;
            // Sums KIN over m_SirNew.Bd, whatever PI_Row is.
            foreach (var bd in m_SirNew.Bd) L_Kin += bd.KIN;
            // The tax total is added only while txtZeiSum is visible, with null counted as 0. For
            // example, lines of 1000 and 2500 with a visible tax of 350 show "3,850"; with the tax
            // hidden they show "3,500".
            lblGokeiKin.Text = (L_Kin + (txtZeiSum.Visible ? txtZeiSum.Value ?? 0m : 0m)).ToString("#,##0");
        }
    }
}
