/*
 * Implements a customer master maintenance form with two views: a spreadsheet list, where one
 * floating editor control is laid over the active cell, and a single-record panel. OnLoad loads
 * the master lists, combos and grid layout, and on any failure leaves the form in InitErr mode.
 * Grid edits mark their row in the change-flag column and keep a blank input row at the end. The
 * single-record panel is filled from m_kobetu, and its input is copied back, through reflection
 * maps from field names to controls. F5 starts bgWorkerKousin, which saves either m_kobetu or
 * every added, changed and deleted row in one transaction. It hands the error and the failing row
 * back through m_kousinMsg and m_kousinRow, and its completion handler reports the error or
 * reloads the view.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using FarPoint.Win.Spread;
using GrapeCity.Win.Editors;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace MiteRio
{
    /// <summary>
    /// 得意先登録 (M32) の画面部品と、一覧 (spdMaster と重ねて出す入力エディタ) と個別 (pnlKobetu) の切り替え、
    /// 表示・登録のバックグラウンド処理。
    /// </summary>
    public partial class FRM_M32_001 : FRM_COM01_001
    {
        /// <summary>
        /// Which panel is active; the save worker reads m_curTaisyo to decide whether it writes
        /// m_kobetu or the grid rows.
        /// </summary>
        private enum enmTaisyo { Itiran, Kobetu }
        /// <summary>
        /// Screen state set only through SubChangeMode; insert versus update in the single-record
        /// path depends on whether it is KobetuAdd or KobetuEdit.
        /// </summary>
        private enum MyMode { InitErr, ItiranInit, ItiranChanged, KobetuInit, KobetuAdd, KobetuEdit }

        // 会計ソフトの補助コードの重複チェック用 (新規・変更行)
        private class hjoCheck
        {
            /// <summary>
            /// Code entered in this batch; ErrCheckItiranHjo compares it against the checked row
            /// and, on a clash, reports the customer code in column 2 of rowIdx.
            /// </summary>
            public string hjoCd = "";
            public int rowIdx;
        }

        private const string C_STYLENAME_DELCHK = "DELCHK";
        private const string C_STYLENAME_TEXT = "TEXT";
        private const string C_STYLENAME_TEXT_RIGHT = "TEXT_RIGHT";
        private const string C_STYLENAME_INTEGER = "INTEGER";

        /// <summary>
        /// Grid column indexes for the change flag, delete check, code, name, short name and
        /// saved-record marker cells, assigned outside this constructor; the save loop treats an
        /// empty marker cell as a row not yet in the database.
        /// </summary>
        private int m_chgCol, m_delCol, m_cdCol, m_nmCol, m_rmCol, m_trkCol;
        /// <summary>
        /// Cell the overlay editor belongs to; -1 means no cell has been entered yet.
        /// </summary>
        private int m_curRow = -1, m_curCol = -1;
        /// <summary>
        /// Editor currently laid over the grid; null when the current cell has no editor or is
        /// scrolled out of view.
        /// </summary>
        private Control m_curEditor;
        private enmTaisyo m_curTaisyo = enmTaisyo.Itiran;
        private List<CLS_M32_Toksk.gtypToksk> m_tokskData = new List<CLS_M32_Toksk.gtypToksk>();
        private CLS_M32_Toksk.gtypToksk m_kobetu;       // 個別に表示中の得意先 (画面に無い項目はこの値のまま登録する)
        private string m_kobetuJigyou = "";             // 個別に表示中の得意先の登録済みの事業所
        /// <summary>
        /// Read by the single-record validation and the save worker to tell a new record from an
        /// edit.
        /// </summary>
        private MyMode m_mode;
        private string m_kousinMsg = "";                // 登録処理のエラー (完了時に表示)
        private int m_kousinRow = -1;                   // 登録に失敗した一覧の行

        // 一覧
        private FarPoint.Win.Spread.FpSpread spdMaster;
        /// <summary>
        /// pnlFind is kept invisible; its controls only carry the filter values set from the F10
        /// dialog.
        /// </summary>
        private Panel pnlItiran, pnlKobetu, pnlFind;
        private Button btnHyoji;
        private Ctl_GcColorText txtJoken, txtItiranStr, txtItiranKm, txtItiranCd, txtItiranYayoiHjo, txtItiranBugyoTorisk, txtItiranDaijinHjo;
        private Ctl_ColorRadio radSearchCd, radSearchKm, radSearchNm;
        private Ctl_GcCdBox txtItiranMstCd;
        private Ctl_GcColorDate txtItiranDate;
        private Ctl_GcColorNum txtItiranNum;
        private Ctl_GcColorCombo cboItiranCombo, cboItiranKeisyoNm, cboItiranNyukinGrpKbn, cboItiranJigyou;
        private Label lblSetumei, lblCurrentName, lblMode, lblItiranMstRm, lblItiranMstNm1;
        private GcIme ImeComp;
        private Ani_ProgressRev Ani_ProgressRev1;
        private BackgroundWorker bgWorkerHyoji, bgWorkerKousin;
        // 絞込み条件 (F10 の FRM_M32_002 で設定する)
        internal Ctl_ColorCheck chkFindSimeTuki, chkFindSimeTudo, chkFindTaxProcIkkatu, chkFindTaxProcGyoSoto, chkFindTaxProcNasi;
        internal Ctl_GcColorText txtFindSeqskCd, txtFindSimebi, txtFindAdr, txtFindTokskBnrCd, txtFindEigTntCd;
        // 個別
        private Ctl_GcColorText txtCd, txtNm1, txtNm2, txtKeisyoNm, txtRm, txtPostNo, txtAdr1, txtAdr2, txtTelno, txtFaxno, txtMail, txtUrl, txtKm,
            txtBikou, txtBikou2, txtBikou3, txtGotantou, txtTokskKbn1, txtIraininNm, txtJidoBankCd, txtJidoBankNm, txtJidoSitenCd, txtJidoSitenNm,
            txtJidoKozaNo, txtJidoMeigi, txtYayoiHjo, txtSeqskCd;
        private Ctl_ColorCheck chkOyaFl;
        private Ctl_GcCdBox txtEigTntCd, txtKaisyuCd1;
        private Ctl_GcColorCombo cboNyukinGrpKbn, cboSimeType, cboTaxProcFl, cboGenkakeFl, cboJigyou;
        private Ctl_GcColorNum txtYsn_t_gak, txtYsn_r_gak, txtTkaKakeRate, txtTkaKakeRateRent, txtTegataSite, txtHosyoNissu;
        private Label lblMntYmd, lblInpman, lblCnter, lblSeqskRm, lblEigTntRm;

        public FRM_M32_001()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Builds every control in code. Function-key captions come from the button name, e.g.
        /// "btnF5" gives Substring(4) = "5", so index 4 = "登録"; btnF12 is skipped because the
        /// caption array has only 11 entries. The grid editors are hidden children of spdMaster
        /// that are moved over a cell on EnterCell. The single-record fields are laid out two items
        /// per entry of the items array, 22 rows to a column, 390 px apart.
        /// </summary>
        private void InitializeComponent()
        {
            components = new Container();
            SuspendLayout();
            Text = "得意先登録";
            lblFrmTitle.Text = "得意先登録";
            ClientSize = new Size(1180, 720);
            string[] fkeys = { "", "", "", "", "登録", "クリア", "", "個別", "削除", "絞込み", "複写" };
            foreach (Control c in pnlFoot.Controls)
                if (c is Button b && b.Name != "btnF12") b.Text = fkeys[int.Parse(b.Name.Substring(4)) - 1];

            ImeComp = new GcIme(components);
            bgWorkerHyoji = new BackgroundWorker();
            bgWorkerKousin = new BackgroundWorker();
            bgWorkerHyoji.DoWork += bgWorkerHyoji_DoWork;
            bgWorkerHyoji.ProgressChanged += bgWorkerHyoji_ProgressChanged;
            bgWorkerHyoji.RunWorkerCompleted += bgWorkerHyoji_RunWorkerCompleted;
            bgWorkerKousin.DoWork += bgWorkerKousin_DoWork;
            bgWorkerKousin.RunWorkerCompleted += bgWorkerKousin_RunWorkerCompleted;

            // ---- 一覧 ----
            pnlItiran = new Panel { Dock = DockStyle.Fill };
            var pnlTop = new Panel { Dock = DockStyle.Top, Height = 58 };
            txtJoken = new Ctl_GcColorText { MaxLength = 100 };
            radSearchCd = new Ctl_ColorRadio { Text = "コード", Checked = true, AutoSize = true };
            radSearchKm = new Ctl_ColorRadio { Text = "カナ", AutoSize = true };
            radSearchNm = new Ctl_ColorRadio { Text = "名称", AutoSize = true };
            cboItiranJigyou = new Ctl_GcColorCombo { DropDownStyle = ComboBoxStyle.DropDownList };
            btnHyoji = new Button { Text = "表示" };
            btnHyoji.Click += (s, e) => FncShowItiran();
            lblMode = new Label { TextAlign = ContentAlignment.MiddleCenter, Dock = DockStyle.Right, Width = 120 };
            pnlTitle.Controls.Add(lblMode);
            lblCurrentName = new Label { AutoSize = false };
            Place(pnlTop, "検索", txtJoken, 8, 6, 200, 40);
            Place(pnlTop, null, radSearchCd, 260, 6, 70);
            Place(pnlTop, null, radSearchKm, 330, 6, 60);
            Place(pnlTop, null, radSearchNm, 390, 6, 60);
            Place(pnlTop, "事業所", cboItiranJigyou, 470, 6, 140, 50);
            Place(pnlTop, null, btnHyoji, 680, 4, 70);
            Place(pnlTop, null, lblCurrentName, 8, 34, 800);
            spdMaster = new FarPoint.Win.Spread.FpSpread { Dock = DockStyle.Fill };
            spdMaster.Sheets.AddRange(new[] { new SheetView() });
            lblSetumei = new Label { Dock = DockStyle.Bottom, Height = 36, BorderStyle = BorderStyle.FixedSingle };
            Ani_ProgressRev1 = new Ani_ProgressRev { Size = new Size(120, 16), Location = new Point(880, 36), Visible = false };
            pnlTop.Controls.Add(Ani_ProgressRev1);
            pnlItiran.Controls.Add(spdMaster);
            pnlItiran.Controls.Add(lblSetumei);
            pnlItiran.Controls.Add(pnlTop);

            // 一覧の入力エディタ (セルに重ねて出す)
            txtItiranStr = new Ctl_GcColorText();
            txtItiranKm = new Ctl_GcColorText();
            txtItiranCd = new Ctl_GcColorText { MaxLength = 14, ImeMode = ImeMode.Disable };
            txtItiranYayoiHjo = new Ctl_GcColorText { MaxLength = 24 };
            txtItiranBugyoTorisk = new Ctl_GcColorText { MaxLength = 13, ImeMode = ImeMode.Disable };
            txtItiranDaijinHjo = new Ctl_GcColorText { MaxLength = 4, ImeMode = ImeMode.Disable };
            lblItiranMstRm = new Label();
            lblItiranMstNm1 = new Label();
            txtItiranMstCd = new Ctl_GcCdBox { MaxLength = 14, ImeMode = ImeMode.Disable, orgLabelRm = lblItiranMstRm, orgLabelNm1 = lblItiranMstNm1 };
            txtItiranMstCd.SansyoSelected += txtItiranMstCd_SansyoSelected;
            txtItiranDate = new Ctl_GcColorDate();
            txtItiranNum = new Ctl_GcColorNum();
            cboItiranCombo = new Ctl_GcColorCombo { DropDownStyle = ComboBoxStyle.DropDownList };
            cboItiranCombo.TextChanged += cboItiranCombo_SelectedIndexChanged;
            cboItiranKeisyoNm = new Ctl_GcColorCombo { MaxLength = 4 };
            cboItiranKeisyoNm.AddList("御中", "御中");
            cboItiranKeisyoNm.AddList("様", "様");
            cboItiranKeisyoNm.AddList("殿", "殿");
            cboItiranNyukinGrpKbn = new Ctl_GcColorCombo();
            foreach (Control c in new Control[] { txtItiranStr, txtItiranCd, txtItiranYayoiHjo, txtItiranBugyoTorisk, txtItiranDaijinHjo, txtItiranMstCd,
                                                  txtItiranDate, txtItiranNum, cboItiranCombo, cboItiranKeisyoNm, cboItiranNyukinGrpKbn })
            {
                c.Visible = false;
                c.KeyDown += Editor_KeyDown;
                spdMaster.Controls.Add(c);
            }
            spdMaster.EnterCell += (s, e) => { ShowEditor(e.Row, e.Column); ShowSetumei(e.Row, e.Column); SetCurrentName(e.Row); };
            spdMaster.LeaveCell += (s, e) => HideEditor(false);
            spdMaster.MouseUp += (s, e) => CheckCellClicked();
            spdMaster.KeyUp += (s, e) => { if (e.KeyCode == Keys.Space) CheckCellClicked(); };

            // 絞込み条件 (画面には出さない)
            pnlFind = new Panel { Visible = false };
            chkFindSimeTuki = new Ctl_ColorCheck { Text = "月締" };
            chkFindSimeTudo = new Ctl_ColorCheck { Text = "都度請求" };
            chkFindTaxProcIkkatu = new Ctl_ColorCheck { Text = "請求時外税" };
            chkFindTaxProcGyoSoto = new Ctl_ColorCheck { Text = "行毎外税" };
            chkFindTaxProcNasi = new Ctl_ColorCheck { Text = "税計算なし" };
            txtFindSeqskCd = new Ctl_GcColorText { MaxLength = 14 };
            txtFindSimebi = new Ctl_GcColorText { MaxLength = 2 };
            txtFindAdr = new Ctl_GcColorText { MaxLength = 100 };
            txtFindTokskBnrCd = new Ctl_GcColorText { MaxLength = 4 };
            txtFindEigTntCd = new Ctl_GcColorText { MaxLength = 4 };
            pnlFind.Controls.AddRange(new Control[] { chkFindSimeTuki, chkFindSimeTudo, chkFindTaxProcIkkatu, chkFindTaxProcGyoSoto, chkFindTaxProcNasi,
                                                      txtFindSeqskCd, txtFindSimebi, txtFindAdr, txtFindTokskBnrCd, txtFindEigTntCd });
            pnlItiran.Controls.Add(pnlFind);

            // ---- 個別 ----
            pnlKobetu = new Panel { Dock = DockStyle.Fill, Visible = false, AutoScroll = true };
            Func<int, ImeMode, Ctl_GcColorText> T = (len, ime) => new Ctl_GcColorText { MaxLength = len, MaxLengthUnit = LengthUnit.Byte, ImeMode = ime };
            Func<int, decimal, Ctl_GcColorNum> N = (keta, max) =>
            {
                var n = new Ctl_GcColorNum { orgMinValue = 0, orgMaxValue = max };
                n.SetInputFields(keta, 0, "");
                return n;
            };
            ImeMode On = ImeMode.Hiragana, Off = ImeMode.Disable;
            txtCd = T(14, Off); txtNm1 = T(100, On); txtNm2 = T(100, On); txtKeisyoNm = T(4, On); txtRm = T(20, On); txtKm = T(100, On);
            txtPostNo = T(8, Off); txtAdr1 = T(100, On); txtAdr2 = T(100, On); txtTelno = T(15, Off); txtFaxno = T(15, Off);
            txtMail = T(50, Off); txtUrl = T(50, Off); txtGotantou = T(20, On); txtSeqskCd = T(14, Off);
            txtBikou = T(40, On); txtBikou2 = T(40, On); txtBikou3 = T(40, On); txtTokskKbn1 = T(1, Off); txtYayoiHjo = T(24, On);
            txtIraininNm = T(48, Off); txtJidoBankCd = T(4, Off); txtJidoBankNm = T(15, Off); txtJidoSitenCd = T(3, Off); txtJidoSitenNm = T(15, Off);
            txtJidoKozaNo = T(7, Off); txtJidoMeigi = T(30, Off);
            chkOyaFl = new Ctl_ColorCheck { Text = "請求先として使用", AutoSize = true };
            chkOyaFl.CheckedChanged += (s, e) => { txtSeqskCd.ReadOnly = chkOyaFl.Checked; if (chkOyaFl.Checked) { txtSeqskCd.Text = txtCd.Text; lblSeqskRm.Text = ""; } };
            cboSimeType = new Ctl_GcColorCombo { DropDownStyle = ComboBoxStyle.DropDownList };
            cboTaxProcFl = new Ctl_GcColorCombo { DropDownStyle = ComboBoxStyle.DropDownList };
            cboGenkakeFl = new Ctl_GcColorCombo { DropDownStyle = ComboBoxStyle.DropDownList };
            cboJigyou = new Ctl_GcColorCombo { DropDownStyle = ComboBoxStyle.DropDownList };
            lblEigTntRm = new Label();
            txtEigTntCd = new Ctl_GcCdBox { MaxLength = 4, ImeMode = Off, orgTargetMaster = Ctl_GcCdBox.CdBoxMstType.Tanto, orgLabelRm = lblEigTntRm, orgNeedValidCheck = true };
            txtKaisyuCd1 = new Ctl_GcCdBox { MaxLength = 4, ImeMode = Off, orgTargetMaster = Ctl_GcCdBox.CdBoxMstType.Kaisyu };
            foreach (var kv in KobetuCombos())
                foreach (var v in kv.Value.lst) kv.Key.AddList(v.NM, v.VAL);
            cboNyukinGrpKbn = new Ctl_GcColorCombo { MaxLength = 10 };
            txtTegataSite = N(3, 999); txtYsn_t_gak = N(12, 999999999999m); txtYsn_r_gak = N(12, 999999999999m);
            txtHosyoNissu = N(2, 99); txtTkaKakeRate = N(3, 255); txtTkaKakeRateRent = N(3, 255);
            lblSeqskRm = new Label(); lblMntYmd = new Label(); lblInpman = new Label(); lblCnter = new Label();
            txtCd.KeyDown += (s, e) => { if (e.KeyCode == Keys.Enter && !txtCd.ReadOnly && txtCd.Text.Trim() != "") ReadKobetu(txtCd.Text.Trim()); };
            object[] items = {
                "ｺｰﾄﾞ", txtCd, "名称１", txtNm1, "名称２", txtNm2, "敬称", txtKeisyoNm, "略名", txtRm, "カナ", txtKm,
                "郵便番号", txtPostNo, "住所１", txtAdr1, "住所２", txtAdr2, "電話番号", txtTelno, "FAX", txtFaxno, "メール", txtMail,
                "URL", txtUrl, "先方担当者", txtGotantou, "営業担当", txtEigTntCd, "", lblEigTntRm, "事業所", cboJigyou,
                "", chkOyaFl, "請求先", txtSeqskCd, "", lblSeqskRm, "締切形式", cboSimeType, "回収方法", txtKaisyuCd1,
                "税処理区分", cboTaxProcFl, "現掛区分", cboGenkakeFl, "入金ｸﾞﾙｰﾌﾟ", cboNyukinGrpKbn, "手形ｻｲﾄ", txtTegataSite,
                "与信常備限度額", txtYsn_t_gak, "与信臨時限度額", txtYsn_r_gak, "保証日数", txtHosyoNissu,
                "販売単価掛率", txtTkaKakeRate, "ﾚﾝﾀﾙ単価掛率", txtTkaKakeRateRent, "得意先区分1", txtTokskKbn1,
                "備考", txtBikou, "備考2", txtBikou2, "備考3", txtBikou3, "弥生補助", txtYayoiHjo, "振込依頼人名", txtIraininNm,
                "引落銀行ｺｰﾄﾞ", txtJidoBankCd, "引落銀行名", txtJidoBankNm, "引落支店ｺｰﾄﾞ", txtJidoSitenCd, "引落支店名", txtJidoSitenNm,
                "引落口座番号", txtJidoKozaNo, "引落口座名義", txtJidoMeigi,
                "更新日時", lblMntYmd, "入力担当者", lblInpman, "更新回数", lblCnter };
            for (int i = 0; i < items.Length; i += 2)
            {
                int k = i / 2, col = k / 22;
                Place(pnlKobetu, (string)items[i], (Control)items[i + 1], 10 + col * 390, 8 + (k % 22) * 26, 260);
            }
            pnl1.Controls.Add(pnlItiran);
            pnl1.Controls.Add(pnlKobetu);
            ResumeLayout(false);
        }

        // 見出しラベル (PI_Label が null なら無し) と部品を置く
        private static void Place(Control PI_Parent, string PI_Label, Control PI_Ctl, int x, int y, int w, int PI_LabelW = 110)
        {
            // With a caption, the label sits 3 px lower to line up with the control's text, and
            // the control shifts right by the label width plus 2 px gap; e.g. x=8, width 40 puts
            // the control at x=50.
            if (PI_Label != null)
            {
                PI_Parent.Controls.Add(new Label { Text = PI_Label, Location = new Point(x, y + 3), Size = new Size(PI_LabelW, 18) });
                x += PI_LabelW + 2;
            }
            PI_Ctl.Location = new Point(x, y);
            // Every control gets the same 22 px height regardless of type.
            PI_Ctl.Size = new Size(w, 22);
            PI_Parent.Controls.Add(PI_Ctl);
        }

        /// <summary>
        /// Initialization runs in a fixed order, and the form is usable only if every step returns
        /// zero or more.
        /// </summary>
        protected override void OnLoad(EventArgs e)
        {
            base.OnLoad(e);
            string strMsg = "";
            try
            {
                // The || chain short-circuits, so after the first failing step the rest are
                // skipped and strMsg holds that step's message.
                if (MDL_M32_Main.Init(ref strMsg) < 0 || FK04.FK04_SetCombo_Jigyou(true, ref strMsg, cboItiranJigyou, cboJigyou) < 0
                    || FK04.FK04_SetCombo_NyukinGrp(false, ref strMsg, cboNyukinGrpKbn) < 0 || SetSpdDefine() < 0)
                {
                    SubChangeMode(MyMode.InitErr);
                    return;
                }
                // Preselects the login user's office in the list's office filter.
                FK04.FK04_GetComboSelectIndex(cboItiranJigyou, FK01.gstrInpJigyou, true, -1, 0);
                // Starts the grid empty and adds the single blank row used for typing a new
                // customer.
                spdMaster.ActiveSheet.RowCount = 0;
                SpdAddRow();
                SubChangeMode(MyMode.ItiranInit);
                ActiveControl = txtJoken;
            }
            finally
            {
                // Runs on both the error return and normal completion, so messages from successful
                // init steps are shown too.
                if (strMsg != "") MessageBox.Show(strMsg, "得意先登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }
        }

        // モードに合わせて処理ボタンとモード表示を切り替える
        private void SubChangeMode(MyMode PI_Mode)
        {
            m_mode = PI_Mode;
            bool blnItiran = PI_Mode == MyMode.ItiranInit || PI_Mode == MyMode.ItiranChanged;
            Func<bool, SyoriBtnState> st = b => b ? SyoriBtnState.CanUse : SyoriBtnState.OutOfUse;
            bool blnErr = PI_Mode == MyMode.InitErr;
            // Save is allowed with pending grid changes, for a new record, or for an edit when the
            // user has edit rights.
            SyoriBtnChg(SyoriBtnIdxCom.F5, st(PI_Mode == MyMode.ItiranChanged || PI_Mode == MyMode.KobetuAdd || (PI_Mode == MyMode.KobetuEdit && MDL_M32_Main.m_kengenEdt)));
            SyoriBtnChg(SyoriBtnIdxCom.F6, st(!blnErr));
            SyoriBtnChg(SyoriBtnIdxCom.F8, st(!blnErr));
            // Delete needs an existing record on screen and delete rights.
            SyoriBtnChg(SyoriBtnIdxCom.F9, st(PI_Mode == MyMode.KobetuEdit && MDL_M32_Main.m_kengenDel));
            SyoriBtnChg(SyoriBtnIdxCom.F10, st(blnItiran));
            // Copy needs add rights, and a source: the list or a loaded record.
            SyoriBtnChg(SyoriBtnIdxCom.F11, st(MDL_M32_Main.m_kengenAdd && (blnItiran || PI_Mode == MyMode.KobetuEdit)));
            // F8 toggles between views, so its caption names the view it would switch to.
            btnF8.Text = blnItiran || blnErr ? "個別" : "一覧";
            lblMode.Text = PI_Mode == MyMode.KobetuAdd ? "新規" : PI_Mode == MyMode.KobetuEdit ? "修正" : PI_Mode == MyMode.ItiranChanged ? "変更あり" : "";
            lblMode.BackColor = PI_Mode == MyMode.KobetuAdd ? FK01.gcolorModeNew : SystemColors.Control;
        }

        // 一覧の行のコードと名称を表示する
        private void SetCurrentName(int PI_Row)
        {
            SheetView sv = spdMaster.ActiveSheet;
            // Joins code, name 1 and name 2 (columns 2 to 4); the outer Trim drops the trailing
            // space when name 2 is empty.
            lblCurrentName.Text = PI_Row >= 0 && PI_Row < sv.RowCount ? (sv.Cells[PI_Row, 2].Text + "  " + sv.Cells[PI_Row, 3].Text + " " + sv.Cells[PI_Row, 4].Text).Trim() : "";
        }

        // ---- 一覧の入力エディタ ----

        // セルにエディタを重ねて値を入れ、フォーカスする (編集できないセルには出さない)
        private void ShowEditor(int PI_Row, int PI_Col)
        {
            SheetView sv = spdMaster.ActiveSheet;
            // Hides the previous editor with false before taking the new cell, so the old editor
            // never stays on screen.
            if (m_curEditor != null) HideEditor(false);
            // Position is recorded before the range check so later handlers see the cell even when
            // no editor is shown.
            m_curRow = PI_Row;
            m_curCol = PI_Col;
            if (PI_Row < 0 || PI_Row >= sv.RowCount || PI_Col < 0) return;
            // Only moves the active cell when it differs, avoiding a redundant cell change.
            if (sv.ActiveRowIndex != PI_Row || sv.ActiveColumnIndex != PI_Col) sv.SetActiveCell(PI_Row, PI_Col);
            spdMaster.ShowActiveCell(VerticalPosition.Nearest, HorizontalPosition.Nearest);
            SetEditor();
            // A null editor after SetEditor means this column is not edited through an overlay.
            if (m_curEditor == null) return;
            Rectangle rc = spdMaster.GetCellRectangle(0, 0, PI_Row, PI_Col);
            // An empty rectangle means the cell is not on screen; dropping the editor prevents
            // placing it at a bogus position.
            if (rc.IsEmpty)
            {
                m_curEditor = null;
                return;
            }
            string strText = sv.Cells[PI_Row, PI_Col].Text;
            if (m_curEditor is GcComboBox cbo)
            {
                // Columns 5 and 33 accept free text, so the cell text is copied. Other lists are
                // matched by the value in the column just before the name column; e.g. column 43
                // shows the name whose value sits in column 42. Column 29 reads column 28 through
                // CellInt because that value may be an enum.
                if (PI_Col == 5 || PI_Col == 33) cbo.Text = strText;
                else FK04.FK04_GetComboSelectIndex((Ctl_GcColorCombo)cbo, PI_Col == 29 ? CellInt(sv, PI_Row, 28).ToString() : sv.Cells[PI_Row, PI_Col - 1].Text, true, -1, 0);
            }
            else if (m_curEditor is GcNumber) m_curEditor.Text = strText.Replace(",", "");
            else if (m_curEditor is GcDateTime) m_curEditor.Text = strText.Replace("/", "").Trim();
            else m_curEditor.Text = strText;
            // Sizing the editor to the cell rectangle makes it cover the cell exactly.
            m_curEditor.Bounds = rc;
            m_curEditor.Visible = true;
            m_curEditor.BringToFront();
            ActiveControl = m_curEditor;
        }

        // 締切形式はリストで選んだときに決める (CellUpdateFromEditor は締切形式を扱わない)
        private void cboItiranCombo_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Also fires when ShowEditor fills the combo, so it acts only while the combo edits
            // column 29 and an item is selected.
            if (m_curEditor != cboItiranCombo || m_curCol != 29 || cboItiranCombo.SelectedItem == null) return;
            SheetView sv = spdMaster.ActiveSheet;
            string strVal = Conversions.ToString(cboItiranCombo.SelectedItem.Tag);
            // Re-selecting the current type returns early, so merely opening the cell does not
            // flag the row as changed.
            if (CellInt(sv, m_curRow, 28).ToString() == strVal) return;
            sv.Cells[m_curRow, 28].Text = strVal;
            // 締日は都度なら 0、月締で 0 なら末日 (99)
            if (strVal == ((int)FKDef.genmSimeType.Tudo).ToString()) sv.Cells[m_curRow, 30].Value = 0;
            else if (CellInt(sv, m_curRow, 30) == 0) sv.Cells[m_curRow, 30].Value = 99;
            // Rebuilds the column 29 text from the new type and day, e.g. "月締 末日".
            sv.Cells[m_curRow, 29].Text = CreateSimeTypeString(m_curRow);
            // The change flag is what the save loop uses to decide on an update.
            sv.Cells[m_curRow, m_chgCol].Value = "1";
            sv.RowHeader.Rows[m_curRow].BackColor = FK01.gcolorChangeRow;
            // Editing the last row adds another blank row so there is always one left for new
            // input.
            if (m_curRow == sv.RowCount - 1) SpdAddRow();
            SubChangeMode(MyMode.ItiranChanged);
        }

        // Enter・Tab で次の列 (Shift+Tab で前の列) のセルへ
        private void Editor_KeyDown(object sender, KeyEventArgs e)
        {
            // Only Enter and Tab move the cell; other keys reach the editor normally.
            if (e.KeyCode != Keys.Enter && e.KeyCode != Keys.Tab) return;
            e.Handled = true;
            // Suppressing the key stops the editor and the grid from also handling Enter or Tab.
            e.SuppressKeyPress = true;
            SheetView sv = spdMaster.ActiveSheet;
            int r = m_curRow, c = m_curCol, step = e.Shift ? -1 : 1;
            HideEditor(true);
            // Steps one column at a time and skips hidden columns. Past the last column it wraps
            // to column 1 of the next row; before column 1 it wraps to the last column of the
            // previous row. Column 0 is never a target; e.g. with 106 columns, Tab from column 105
            // lands on column 1 of the next row.
            do
            {
                c += step;
                if (c >= sv.ColumnCount) { c = 1; r++; }
                if (c < 1) { c = sv.ColumnCount - 1; r--; }
            } while (r >= 0 && r < sv.RowCount && !sv.Columns[c].Visible);
            // Moving past the first or last row leaves the editor closed and no cell active.
            if (r < 0 || r >= sv.RowCount) return;
            sv.SetActiveCell(r, c);
            spdMaster.ShowActiveCell(VerticalPosition.Nearest, HorizontalPosition.Nearest);
            ShowEditor(r, c);
            ShowSetumei(r, c);
            SetCurrentName(r);
        }

        // チェックボックスの列 (削除・FB振替依頼) をクリックしたとき
        private void CheckCellClicked()
        {
            SheetView sv = spdMaster.ActiveSheet;
            int r = sv.ActiveRowIndex, c = sv.ActiveColumnIndex;
            // Reacts only to column 1 (delete check) and column 61 (JIDO_HIKI_YOUHI); locked cells
            // are ignored so the click does not flag a change.
            if (r < 0 || r >= sv.RowCount || (c != 1 && c != 61) || sv.Cells[r, c].Locked) return;
            // The delete check recolours the row instead of setting the change flag; the save loop
            // reads the delete column directly.
            if (c == 1) SetLineBackColor(r);
            else
            {
                sv.Cells[r, m_chgCol].Value = "1";
                sv.RowHeader.Rows[r].BackColor = FK01.gcolorChangeRow;
            }
            // Only the column 61 check on the last row adds a blank row; ticking delete on the
            // blank row does not.
            if (r == sv.RowCount - 1 && c == 61) SpdAddRow();
            SubChangeMode(MyMode.ItiranChanged);
        }

        // リストで選ぶ列の選択肢 (Tag は値)
        private void SetItiranCboList(int PI_Row, int PI_Col)
        {
            List<MstDef.gtypValNm> lst = null;
            // Each list column is the display column to the right of its value column, e.g. 29
            // shows the name for the value in 28.
            switch (PI_Col)
            {
                case 20: lst = MDL_M32_Main.m_listSiyoKbn; break;
                case 26: lst = MDL_M32_Main.m_listSeqSiyoKbn; break;
                case 29: lst = MDL_M32_Main.m_listSimeType; break;
                case 39: lst = MDL_M32_Main.m_listSekPrnFl; break;
                case 41: lst = MDL_M32_Main.m_listKngHsuFl; break;
                case 43: lst = MDL_M32_Main.m_listTaxProcFl; break;
                case 45: lst = MDL_M32_Main.m_listTaxHsuFl; break;
                case 47: lst = MDL_M32_Main.m_listGenkakeFl; break;
                case 49: lst = MDL_M32_Main.m_listTokskSyubetu; break;
                case 51: lst = MDL_M32_Main.m_listTesuuryoFl; break;
                case 63: lst = MDL_M32_Main.m_listJidoHikiKozaFl; break;
                case 69: lst = MDL_M32_Main.m_listJidoKozaSyu; break;
                case 77: lst = MDL_M32_Main.m_listHosyoSeqFl; break;
                case 80: lst = MDL_M32_Main.m_listTkaSyurui; break;
                case 83: lst = MDL_M32_Main.m_listTkaSyuruiRent; break;
                case 86: lst = MDL_M32_Main.m_listNhnPrnFl; break;
                case 88: lst = MDL_M32_Main.m_listNhnSeqPrnFl; break;
                case 90: lst = MDL_M32_Main.m_listHikitoriPrnFl; break;
                case 92: lst = MDL_M32_Main.m_listKensyuPrnFl; break;
            }
            // Cleared on every call so the lists of different columns never mix; a column not
            // listed here gets an empty combo.
            cboItiranCombo.Items.Clear();
            if (lst != null) foreach (var v in lst) cboItiranCombo.AddList(v.NM, v.VAL);
            else if (PI_Col == 24)
                foreach (var it in cboItiranJigyou.Items) if (Conversions.ToString(it.Tag) != "") cboItiranCombo.AddList(it.Text, Conversions.ToString(it.Tag));
        }

        // 締切形式の表示 (例: 月締 末日、月締 20日、都度請求)
        private string CreateSimeTypeString(int PI_Row)
        {
            SheetView sv = spdMaster.ActiveSheet;
            int intType = CellInt(sv, PI_Row, 28);
            string s = MstDef.GetValListNm(ref MDL_M32_Main.m_listSimeType, intType);
            // Only monthly closing gets a day suffix: 99 gives " 末日", 20 gives " 20日"; other types
            // show the name alone.
            if (intType == (int)FKDef.genmSimeType.Tuki)
            {
                int intDay = CellInt(sv, PI_Row, 30);
                s += intDay == 99 ? " 末日" : " " + intDay + "日";
            }
            return s;
        }

        // セルの数値 (区分の列は値が列挙型のこともある)
        private static int CellInt(SheetView sv, int PI_Row, int PI_Col)
        {
            object v = sv.Cells[PI_Row, PI_Col].Value;
            // Enum or bool values are converted directly. Otherwise the text minus commas goes
            // through Conversion.Val, so "1,200" gives 1200 and empty text gives 0.
            return v is Enum || v is bool ? Convert.ToInt32(v) : (int)Conversion.Val(sv.Cells[PI_Row, PI_Col].Text.Replace(",", ""));
        }

        // 最終請求締切日と請求書の発行状況
        private string CreateSeiqSimString(string PI_SeiqSimYmd, int PI_SeiqFl)
        {
            // Null or blank date gives an empty string; otherwise the date is formatted and flag 1
            // appends " 発行済", anything else " 未発行".
            if ((PI_SeiqSimYmd ?? "").Trim() == "") return "";
            return Com06.Com06_DayFmt(Com06.Com06_99toDD(PI_SeiqSimYmd.Trim())) + (PI_SeiqFl == 1 ? " 発行済" : " 未発行");
        }

        private string CreateSeiqKakuteiString(string PI_SeiqKakuteiYmd)
        {
            // Same blank-date rule as CreateSeiqSimString, without the issue state.
            if ((PI_SeiqKakuteiYmd ?? "").Trim() == "") return "";
            return Com06.Com06_DayFmt(Com06.Com06_99toDD(PI_SeiqKakuteiYmd.Trim()));
        }

        // 請求先 (親) に合わせる項目 (締切・回収・請求書・税・現掛) を親の得意先から写す
        private int ReadOyaIzonKoumoku(string PI_OyaCd, int PI_Row, ref string PO_ErrMsg)
        {
            // Searches every usage class so an inactive parent is still found.
            var siyo = MstDef.defFindSiyoKbn.All;
            int i = MDL_M32_Main.m_clsToksk.GetOneToksk(PI_OyaCd, ref PO_ErrMsg, ref siyo);
            if (i < 0) return i;
            // Result 15 is the not-found case here and in ReadKobetu; it becomes -255 with a
            // message naming the code.
            if (i == 15)
            {
                PO_ErrMsg = "請求先に未登録のコードが指定されています     値 = " + PI_OyaCd;
                return -255;
            }
            var t = MDL_M32_Main.m_clsToksk.myData;
            SheetView sv = spdMaster.ActiveSheet;
            // Value columns get the integer of the parent's enum and the next column gets its
            // display name from the matching list, so both stay consistent.
            sv.Cells[PI_Row, 28].Text = ((int)t.SIME_TYPE).ToString();
            sv.Cells[PI_Row, 30].Value = t.SIME_YMD1;
            sv.Cells[PI_Row, 31].Text = t.CHUKET_MD;
            sv.Cells[PI_Row, 32].Text = t.HONKET_MD;
            sv.Cells[PI_Row, 33].Text = t.NYUKIN_GRP_KBN;
            sv.Cells[PI_Row, 34].Text = t.KAISYU_CD1;
            sv.Cells[PI_Row, 35].Text = t.KAISYU_CD_TUDO;
            sv.Cells[PI_Row, 36].Text = t.CHUKET_KAISYU_CD;
            sv.Cells[PI_Row, 37].Text = t.HONKET_KAISYU_CD;
            sv.Cells[PI_Row, 38].Text = ((int)t.SEK_PRN_FL).ToString();
            sv.Cells[PI_Row, 39].Text = MstDef.GetValListNm(ref MDL_M32_Main.m_listSekPrnFl, (int)t.SEK_PRN_FL);
            sv.Cells[PI_Row, 42].Text = ((int)t.TAX_PROC_FL).ToString();
            sv.Cells[PI_Row, 43].Text = MstDef.GetValListNm(ref MDL_M32_Main.m_listTaxProcFl, (int)t.TAX_PROC_FL);
            sv.Cells[PI_Row, 44].Text = ((int)t.TAX_HSU_FL).ToString();
            sv.Cells[PI_Row, 45].Text = MstDef.GetValListNm(ref MDL_M32_Main.m_listTaxHsuFl, (int)t.TAX_HSU_FL);
            sv.Cells[PI_Row, 46].Text = ((int)t.GENKAKE_FL).ToString();
            sv.Cells[PI_Row, 47].Text = MstDef.GetValListNm(ref MDL_M32_Main.m_listGenkakeFl, (int)t.GENKAKE_FL);
            return 0;
        }

        // 会計ソフトの補助コード: 同じ登録の他の行や、他の得意先が使っていればエラー (メッセージを出してセルへ)
        private int ErrCheckItiranYayoiHjo(int PI_Row, ref List<hjoCheck> PI_List) =>
            ErrCheckItiranHjo(PI_Row, 57, "弥生補助", PI_List, MDL_M32_Main.m_clsToksk.FncCheckYayoiHjo);
        private int ErrCheckItiranBugyoTorisk(int PI_Row, ref List<hjoCheck> PI_List) =>
            ErrCheckItiranHjo(PI_Row, 58, "奉行取引先", PI_List, MDL_M32_Main.m_clsToksk.FncCheckBugyoTorisk);
        private int ErrCheckItiranDaijinHjo(int PI_Row, ref List<hjoCheck> PI_List) =>
            ErrCheckItiranHjo(PI_Row, 59, "大臣補助", PI_List, MDL_M32_Main.m_clsToksk.FncCheckDaijinHjo);

        /// <summary>
        /// Shape of the database checks: they report a conflicting customer in PO_PostKey and
        /// return -255 on failure.
        /// </summary>
        private delegate int HjoCheckFnc(string PI_Cd, string PI_Hjo, ref string PO_PostKey, ref string PO_ErrMsg);

        private int ErrCheckItiranHjo(int PI_Row, int PI_Col, string PI_Nm, List<hjoCheck> PI_List, HjoCheckFnc PI_Check)
        {
            SheetView sv = spdMaster.ActiveSheet;
            string strHjo = sv.Cells[PI_Row, PI_Col].Text.Trim(), strKey = "", strMsg = "";
            // Looks for the same code in another row of this batch first; if several match, the
            // last one's customer code is kept.
            foreach (var h in PI_List)
                if (h.rowIdx != PI_Row && h.hjoCd.Trim() == strHjo) strKey = sv.Cells[h.rowIdx, 2].Text;
            // Queries the database only when the batch has no clash; a -255 from the check is
            // shown as is without focusing the cell.
            if (strKey == "" && PI_Check(sv.Cells[PI_Row, 2].Text, strHjo, ref strKey, ref strMsg) == -255)
            {
                MessageBox.Show(strMsg, "得意先登録", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return -255;
            }
            // No clash in the batch or the database returns 0.
            if (strKey == "") return 0;
            // Re-enables the form so the user can correct the code in the editor reopened on that
            // cell.
            Enabled = true;
            ShowEditor(PI_Row, PI_Col);
            MessageBox.Show(PI_Nm + "「" + strHjo + "」は他の得意先「" + strKey + "」で既に使用されています", "得意先登録", MessageBoxButtons.OK, MessageBoxIcon.Warning);
            return -255;
        }

        // ---- 一覧と個別の切り替え ----

        private void ShowItiranPanel(bool PI_Reload)
        {
            // Showing the list always resets to ItiranInit, so pending grid changes are no longer
            // flagged unless the list is reloaded.
            pnlKobetu.Visible = false;
            pnlItiran.Visible = true;
            m_curTaisyo = enmTaisyo.Itiran;
            SubChangeMode(MyMode.ItiranInit);
            if (PI_Reload) FncShowItiran();
        }

        private void ShowKobetuPanel(string PI_Cd)
        {
            pnlItiran.Visible = false;
            pnlKobetu.Visible = true;
            m_curTaisyo = enmTaisyo.Kobetu;
            // Clears the panel to new-record defaults before any load, so a failed read leaves a
            // blank form.
            KobetuInitContorl();
            SubChangeMode(MyMode.KobetuInit);
            // With a code the record is read at once; without one, focus waits in the code box.
            if (PI_Cd.Trim() != "") ReadKobetu(PI_Cd.Trim());
            else ActiveControl = txtCd;
        }

        // 個別の画面を空にする (新規の初期値)
        private void KobetuInitContorl()
        {
            m_kobetu = new CLS_M32_Toksk.gtypToksk();
            // The new record gets the user's office and default tax and guarantee settings. Tax
            // mapping: GyoSoto maps to GyoSoto, Nasi to Nasi, and any other setting to SeiqSoto.
            m_kobetu.Initialize(true);
            m_kobetu.JIGYOU_CD = FK01.gstrInpJigyou;
            m_kobetu.TAX_PROC_FL = FK01.gunyZEI_KEISAN_TOKSK == FKDef.genmZeiKeisan.GyoSoto ? FKDef.genmTaxProcFl.GyoSoto
                                 : FK01.gunyZEI_KEISAN_TOKSK == FKDef.genmZeiKeisan.Nasi ? FKDef.genmTaxProcFl.Nasi : FKDef.genmTaxProcFl.SeiqSoto;
            m_kobetu.HOSYO_SEIQ_FL = FK01.gunyHOSYO_SEQ_KBN_INI;
            SetKobetu(m_kobetu);
            // The code is editable only until a record is read.
            txtCd.ReadOnly = false;
            lblMntYmd.Text = lblInpman.Text = lblCnter.Text = lblSeqskRm.Text = "";
        }

        // コードの得意先を読んで個別に出す (無ければそのコードで新規)
        private void ReadKobetu(string PI_Cd)
        {
            string strMsg = "";
            var siyo = MstDef.defFindSiyoKbn.All;
            // A negative result is a read error; 15 means the code is unused.
            int i = MDL_M32_Main.m_clsToksk.GetOneToksk(PI_Cd, ref strMsg, ref siyo);
            if (i < 0)
            {
                MessageBox.Show(strMsg, "得意先登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                return;
            }
            // The code is locked after reading, whether the record is new or existing.
            txtCd.ReadOnly = true;
            if (i == 15)
            {
                // A new record keeps the defaults from KobetuInitContorl and uses its own code as
                // billing code.
                m_kobetu.CD = PI_Cd;
                m_kobetu.SEQSK_CD = PI_Cd;
                SetKobetu(m_kobetu);
                SubChangeMode(MyMode.KobetuAdd);
            }
            else
            {
                m_kobetu = MDL_M32_Main.m_clsToksk.myData;
                // The stored office is kept separately so the edit permission check uses it, not
                // the office chosen on screen.
                m_kobetuJigyou = m_kobetu.JIGYOU_CD.Trim();
                SetKobetu(m_kobetu);
                lblMntYmd.Text = m_kobetu.MNT_YMD;
                lblInpman.Text = m_kobetu.INPMAN;
                lblCnter.Text = m_kobetu.CNTER + "回";
                SubChangeMode(MyMode.KobetuEdit);
            }
            ActiveControl = txtNm1;
        }

        // 個別の入力欄と得意先の項目
        private Dictionary<Control, string> KobetuFields() => new Dictionary<Control, string> {
            { txtCd, "CD" }, { txtNm1, "NM1" }, { txtNm2, "NM2" }, { txtKeisyoNm, "KEISYO_NM" }, { txtRm, "RM" }, { txtKm, "KM" },
            { txtPostNo, "POST_NO" }, { txtAdr1, "ADR1" }, { txtAdr2, "ADR2" }, { txtTelno, "TELNO" }, { txtFaxno, "FAXNO" }, { txtMail, "MAIL" },
            { txtUrl, "URL" }, { txtGotantou, "GOTANTOU" }, { txtEigTntCd, "EIG_TNT_CD" }, { txtKaisyuCd1, "KAISYU_CD1" }, { txtSeqskCd, "SEQSK_CD" }, { cboNyukinGrpKbn, "NYUKIN_GRP_KBN" },
            { txtTegataSite, "TEGATA_SITE" }, { txtYsn_t_gak, "YSN_T_GAK" }, { txtYsn_r_gak, "YSN_R_GAK" }, { txtHosyoNissu, "HOSYO_NISSU" },
            { txtTkaKakeRate, "TKA_KAKE_RATE" }, { txtTkaKakeRateRent, "TKA_KAKE_RATE_RENT" }, { txtTokskKbn1, "TOKSK_KBN1" },
            { txtBikou, "BIKOU" }, { txtBikou2, "BIKOU2" }, { txtBikou3, "BIKOU3" }, { txtYayoiHjo, "YAYOI_HJO" }, { txtIraininNm, "IRAININ_NM" },
            { txtJidoBankCd, "JIDO_BANK_CD" }, { txtJidoBankNm, "JIDO_BANK_NM" }, { txtJidoSitenCd, "JIDO_SITEN_CD" },
            { txtJidoSitenNm, "JIDO_SITEN_NM" }, { txtJidoKozaNo, "JIDO_KOZA_NO" }, { txtJidoMeigi, "JIDO_MEIGI" } };

        // 個別のリストと得意先の項目
        private Dictionary<Ctl_GcColorCombo, (string fld, List<MstDef.gtypValNm> lst)> KobetuCombos() => new Dictionary<Ctl_GcColorCombo, (string, List<MstDef.gtypValNm>)> {
            { cboSimeType, ("SIME_TYPE", MDL_M32_Main.m_listSimeType) }, { cboTaxProcFl, ("TAX_PROC_FL", MDL_M32_Main.m_listTaxProcFl) },
            { cboGenkakeFl, ("GENKAKE_FL", MDL_M32_Main.m_listGenkakeFl) } };

        private void SetKobetu(CLS_M32_Toksk.gtypToksk PI_Toksk)
        {
            foreach (var kv in KobetuFields())
                kv.Key.Text = Conversions.ToString(typeof(CLS_M32_Toksk.gtypToksk).GetField(kv.Value).GetValue(PI_Toksk)).Trim();
            chkOyaFl.Checked = PI_Toksk.OYA_FL == FKDef.genmOyaFl.Oya;
            cboJigyou.SelectedIndex = FK04.FK04_GetComboSelectIndex(cboJigyou, PI_Toksk.JIGYOU_CD, false, -1, 0);
            txtEigTntCd.CdCheck();
            foreach (var kv in KobetuCombos())
                FK04.FK04_GetComboSelectIndex(kv.Key, Convert.ToInt32(typeof(CLS_M32_Toksk.gtypToksk).GetField(kv.Value.fld).GetValue(PI_Toksk)).ToString(), true, -1, 0);
        }

        // 個別の入力を m_kobetu に入れる
        private void GetKobetu()
        {
            // Fields are set on obj and copied back afterwards, which works whether gtypToksk is a
            // struct or a class.
            object obj = m_kobetu;
            foreach (var kv in KobetuFields())
            {
                var fi = typeof(CLS_M32_Toksk.gtypToksk).GetField(kv.Value);
                string s = kv.Key.Text.Trim();
                // Blank numeric input becomes "0"; non-numeric text makes Convert.ChangeType
                // throw, and FncErrCheckKobetu turns that into a message.
                fi.SetValue(obj, fi.FieldType == typeof(string) ? (object)s : Convert.ChangeType(s == "" ? "0" : s, fi.FieldType));
            }
            // Taken before the list values are copied so a change of closing type can be detected.
            var simeType = m_kobetu.SIME_TYPE;
            foreach (var kv in KobetuCombos())
            {
                var fi = typeof(CLS_M32_Toksk.gtypToksk).GetField(kv.Value.fld);
                fi.SetValue(obj, Enum.ToObject(fi.FieldType, Conversions.ToInteger(kv.Key.SelectedItem.Tag)));
            }
            m_kobetu = (CLS_M32_Toksk.gtypToksk)obj;
            // Without a selected office the previously loaded office code is kept.
            if (cboJigyou.SelectedItem != null) m_kobetu.JIGYOU_CD = Convert.ToString(cboJigyou.SelectedItem.Tag);
            // 締日は都度なら 0、月締に変えたら末日 (99)
            if (simeType != m_kobetu.SIME_TYPE) m_kobetu.SIME_YMD1 = m_kobetu.SIME_TYPE == FKDef.genmSimeType.Tudo ? 0 : 99;
            m_kobetu.OYA_FL = chkOyaFl.Checked ? FKDef.genmOyaFl.Oya : FKDef.genmOyaFl.Ko;
            // A parent customer bills itself, so its billing code is forced to its own code.
            if (chkOyaFl.Checked) m_kobetu.SEQSK_CD = m_kobetu.CD;
            m_kobetu.INPMAN = FK01.gstrInpMan;
        }

        // 個別の入力チェック。エラーはメッセージを出して項目へ
        private int FncErrCheckKobetu()
        {
            string strMsg = "";
            Control ctlErr = null;
            string strRange = "";
            try
            {
                // Runs inside the try so conversion errors from the input surface as a message.
                GetKobetu();
                var siyo = MstDef.defFindSiyoKbn.All;
                if (m_mode == MyMode.KobetuAdd)
                {
                    // Result 0 means the code already exists. CheckCd_Lower returning -100 means
                    // it differs only in letter case. Any message left by these lookups also stops
                    // the check.
                    if (MDL_M32_Main.m_clsToksk.GetOneToksk(m_kobetu.CD, ref strMsg, ref siyo) == 0)
                        strMsg = "指定されたｺｰﾄﾞは既に登録されています。\r\n同じｺｰﾄﾞで登録する事は出来ません。";
                    else if (MDL_M32_Main.m_clsToksk.CheckCd_Lower(m_kobetu.CD, ref strMsg) == -100)
                        strMsg = "大文字・小文字違いの同じコードが登録済みのため、このコードは登録できません";
                    if (strMsg != "") return -255;
                }
                if (m_kobetu.NM1 == "") { strMsg = "得意先名を入力して下さい。"; ctlErr = txtNm1; return -255; }
                if (m_kobetu.RM == "") { strMsg = "得意先略名を入力して下さい。"; ctlErr = txtRm; return -255; }
                if (m_kobetu.EIG_TNT_CD == "") { strMsg = "営業担当者を入力して下さい。"; ctlErr = txtEigTntCd; return -255; }
                // A customer that is not a parent needs a billing code that differs from its own
                // and exists.
                if (!chkOyaFl.Checked)
                {
                    ctlErr = txtSeqskCd;
                    if (m_kobetu.SEQSK_CD == "") { strMsg = "請求先を指定してください。"; return -255; }
                    if (m_kobetu.SEQSK_CD == m_kobetu.CD)
                    {
                        strMsg = "請求先として使用する場合は「請求先として使用」で「使用する」を選択してください";
                        return -255;
                    }
                    int i = MDL_M32_Main.m_clsToksk.GetOneToksk(m_kobetu.SEQSK_CD, ref strMsg, ref siyo);
                    if (i == 15) strMsg = "請求先に未登録のコードが指定されています     値 = " + m_kobetu.SEQSK_CD;
                    // Any non-zero result fails; negatives keep the lookup's own message.
                    if (i != 0) return -255;
                    ctlErr = chkOyaFl;
                    // In edit mode, clearing the parent flag fails while other customers name this
                    // one as billing code; strRange lists them.
                    if (m_mode == MyMode.KobetuEdit && MDL_M32_Main.m_clsToksk.FncCheckOyaSiyo(ref m_kobetu.CD, ref strRange, ref strMsg) < 0)
                    {
                        if (strMsg == "") strMsg = "この得意先は\r\n" + strRange + "\r\nで請求先に指定されています\r\n"
                                                   + "他の得意先から請求先に指定されている場合は請求先として「使用しない」にはできません";
                        return -255;
                    }
                }
                ctlErr = cboSimeType;
                // Collects every rule error, one per line, and focuses the closing type list.
                foreach (var err in MDL_M32_Main.m_clsToksk.FncErrCheck(ref m_kobetu, ref strMsg)) strMsg += err.ErrMsg + "\r\n";
                if (strMsg != "") return -255;
                // 他事業所のデータは役割が許すときだけ (新規は入力した事業所、修正は登録済みの事業所で見る)
                string strJigyou = m_mode == MyMode.KobetuAdd ? m_kobetu.JIGYOU_CD.Trim() : m_kobetuJigyou;
                ctlErr = cboJigyou;
                // Without the other-office role, the office must be blank or the user's own.
                if (FK01.gstrInpYaku != FKDef.genmYaku.OtherJigyoOK && strJigyou != "" && strJigyou != FK01.gstrInpJigyou.Trim())
                {
                    strMsg = "他事業所データの変更権限がないので" + (m_mode == MyMode.KobetuAdd ? "登録" : "変更") + "できません";
                    return -255;
                }
                ctlErr = txtKaisyuCd1;
                // A parent with monthly closing must have a collection method for closing day 1.
                if (chkOyaFl.Checked && m_kobetu.SIME_TYPE == FKDef.genmSimeType.Tuki && m_kobetu.KAISYU_CD1 == "") { strMsg = "締日１の回収方法を指定してください"; return -255; }
                ctlErr = null;
                return 0;
            }
            catch (Exception ex)
            {
                strMsg = ex.Message;
                return -255;
            }
            finally
            {
                // Runs for every failure, including exceptions. It re-enables the form and stops
                // the busy display, because it may run right after save began. Focus goes to the
                // failing control, or the code box when none was set.
                if (strMsg != "")
                {
                    Enabled = true;
                    Cursor = Cursors.Default;
                    Ani_ProgressRev1.EndDsp();
                    ActiveControl = ctlErr ?? txtCd;
                    MessageBox.Show(strMsg.Trim(), "得意先登録", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                }
            }
        }

        // ---- 登録 ----

        // 一覧の列と得意先の項目 (表示の逆)
        private static readonly (int col, string fld)[] C_ITIRAN_COLS = {
            (2, "CD"), (3, "NM1"), (4, "NM2"), (5, "KEISYO_NM"), (6, "RM"), (7, "POST_NO"), (8, "ADR1"), (9, "ADR2"), (10, "TELNO"), (11, "FAXNO"),
            (12, "MAIL"), (13, "URL"), (14, "KM"), (15, "BIKOU"), (16, "BIKOU2"), (17, "BIKOU3"), (18, "GOTANTOU"), (19, "SIYO_KBN"),
            (21, "EIG_TNT_CD"), (23, "JIGYOU_CD"), (25, "OYA_FL"), (27, "SEQSK_CD"), (28, "SIME_TYPE"), (30, "SIME_YMD1"), (31, "CHUKET_MD"),
            (32, "HONKET_MD"), (33, "NYUKIN_GRP_KBN"), (34, "KAISYU_CD1"), (35, "KAISYU_CD_TUDO"), (36, "CHUKET_KAISYU_CD"), (37, "HONKET_KAISYU_CD"),
            (38, "SEK_PRN_FL"), (40, "KNG_HSU_FL"), (42, "TAX_PROC_FL"), (44, "TAX_HSU_FL"), (46, "GENKAKE_FL"), (48, "TOKSK_SYUBETU"),
            (50, "TESUURYO_FL"), (52, "TEGATA_SITE"), (53, "KOZA_CD"), (55, "SOUSAI_SIRSK_CD"), (57, "YAYOI_HJO"), (58, "BUGYO_TORISK"),
            (59, "DAIJIN_HJO"), (60, "IRAININ_NM"), (61, "JIDO_HIKI_YOUHI"), (62, "JIDO_HIKI_KOZA_FL"), (64, "JIDO_BANK_CD"), (65, "JIDO_BANK_NM"),
            (66, "JIDO_SITEN_CD"), (67, "JIDO_SITEN_NM"), (68, "JIDO_KOZA_SYU"), (70, "JIDO_KOZA_NO"), (71, "JIDO_MEIGI"), (72, "YSN_T_DAY"),
            (73, "YSN_T_GAK"), (74, "YSN_R_DAY"), (75, "YSN_R_GAK"), (76, "HOSYO_SEIQ_FL"), (78, "HOSYO_NISSU"), (79, "TKA_SYURUI"),
            (81, "TKA_KAKE_RATE"), (82, "TKA_SYURUI_RENT"), (84, "TKA_KAKE_RATE_RENT"), (85, "NHN_PRN_FL"), (87, "NHNSEQ_PRN_FL"),
            (89, "HIKITORI_PRN_FL"), (91, "KENSYU_PRN_FL"), (93, "TOKSK_BNR_CD"), (95, "TOKSK_KBN1"), (96, "TOKSK_KBN2"), (97, "TOKSK_KBN3"),
            (98, "TOKSK_KBN4"), (99, "TOKSK_KBN5"), (105, "CNTER") };

        /// <summary>
        /// Rebuilds a record from one grid row using the column map. Columns 72 and 74 lose their
        /// slashes. For non-string fields, bool or enum cell values become 0/1 or their integer,
        /// "True"/"False" text becomes 1/0, and other text goes through Val after removing commas,
        /// e.g. "1,500" gives 1500. Enum fields are then built from that integer.
        /// </summary>
        private CLS_M32_Toksk.gtypToksk RowToToksk(SheetView sv, int PI_Row)
        {
            var t = new CLS_M32_Toksk.gtypToksk();
            t.Initialize(false);
            object obj = t;
            foreach (var (col, fld) in C_ITIRAN_COLS)
            {
                var fi = typeof(CLS_M32_Toksk.gtypToksk).GetField(fld);
                object v = sv.Cells[PI_Row, col].Value;
                string s = (col == 72 || col == 74 ? sv.Cells[PI_Row, col].Text.Replace("/", "") : sv.Cells[PI_Row, col].Text).Trim();
                if (fi.FieldType == typeof(string)) fi.SetValue(obj, s);
                else
                {
                    decimal d = v is bool || v is Enum ? Convert.ToInt32(v) : bool.TryParse(s, out bool b) ? (b ? 1 : 0) : (decimal)Conversion.Val(s.Replace(",", ""));
                    fi.SetValue(obj, fi.FieldType.IsEnum ? Enum.ToObject(fi.FieldType, (int)d) : Convert.ChangeType(d, fi.FieldType));
                }
            }
            t = (CLS_M32_Toksk.gtypToksk)obj;
            // The saving user is stamped on every row regardless of the cell contents.
            t.INPMAN = FK01.gstrInpMan;
            return t;
        }

        // 一覧は追加・変更・削除の行をまとめて１トランザクションで、個別は表示中の得意先を登録する
        private void bgWorkerKousin_DoWork(object sender, DoWorkEventArgs e)
        {
            string strMsg = "";
            bool blnTrn = false;
            // Reset so an earlier failure's row is not reported again.
            m_kousinRow = -1;
            var cls = MDL_M32_Main.m_clsToksk;
            try
            {
                if (m_curTaisyo == enmTaisyo.Kobetu)
                {
                    // On failure the early return leaves strMsg set, and the finally block hands
                    // it to the completion handler.
                    if ((m_mode == MyMode.KobetuAdd ? cls.FncInsert(ref m_kobetu, true, ref strMsg) : cls.FncUpdate(ref m_kobetu, true, ref strMsg)) < 0) return;
                }
                else
                {
                    SheetView sv = spdMaster.ActiveSheet;
                    // List saves share one transaction so a failure on any row undoes all earlier
                    // rows.
                    if (FK01.gcnnMain.BeginTrans() != Com01Def.Com01Err.Ok)
                    {
                        strMsg = "トランザクションの開始に失敗しました。";
                        return;
                    }
                    blnTrn = true;
                    // Rows are processed top to bottom. m_kousinRow follows the loop so a failure
                    // points at the row being saved.
                    for (int r = 0; r < sv.RowCount; r++)
                    {
                        bool blnDel = Conversions.ToBoolean(sv.Cells[r, m_delCol].Value);
                        var t = RowToToksk(sv, r);
                        int i = 0;
                        m_kousinRow = r;
                        // An empty saved-marker cell means the row is new. New rows marked for
                        // deletion and the trailing blank row without a code are skipped; existing
                        // rows are deleted or, if flagged changed, updated.
                        if (sv.Cells[r, m_trkCol].Text == "")
                        {
                            // 新規行 (コードの無い最後の空行は除く)
                            if (!blnDel && t.CD != "") i = cls.FncInsert(ref t, false, ref strMsg);
                        }
                        else if (blnDel) i = cls.FncDelete(t.CD, false, ref strMsg);
                        else if (Conversions.ToInteger(sv.Cells[r, m_chgCol].Value) == 1) i = cls.FncUpdate(ref t, false, ref strMsg);
                        // The first failure stops the loop; blnTrn is still true, so the finally
                        // block rolls everything back.
                        if (i < 0) return;
                    }
                    FK01.gcnnMain.Commit();
                    // Cleared after commit so the finally block does not roll back.
                    blnTrn = false;
                }
                // Success clears the message and the failing row so the completion handler reloads
                // instead of reporting.
                strMsg = "";
                m_kousinRow = -1;
            }
            catch (Exception ex)
            {
                strMsg = ex.Message;
            }
            finally
            {
                // Rolls back on any early return or exception inside the transaction.
                if (blnTrn) FK01.gcnnMain.RollBack();
                // Handed over through a field because the completion handler reads only
                // m_kousinMsg, not the event result.
                m_kousinMsg = strMsg;
            }
        }

        private void bgWorkerKousin_RunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)
        {
            // Undoes the busy state set when saving started, whatever the outcome.
            Enabled = true;
            Cursor = Cursors.Default;
            Ani_ProgressRev1.EndDsp();
            if (m_kousinMsg != "")
            {
                // In list mode the editor reopens on the failing row's code cell before the
                // message.
                if (m_curTaisyo == enmTaisyo.Itiran && m_kousinRow >= 0) ShowEditor(m_kousinRow, m_cdCol);
                MessageBox.Show(m_kousinMsg, "得意先登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                return;
            }
            // Rereading the saved record refreshes the counter and timestamp and switches a new
            // record to edit mode.
            if (m_curTaisyo == enmTaisyo.Kobetu) ReadKobetu(m_kobetu.CD);
            else
            {
                SubChangeMode(MyMode.ItiranInit);
                // The list is reloaded so saved rows get their markers and change flags are
                // cleared.
                FncShowItiran();
            }
        }
    }
}
