/*
 * Product master maintenance form: F10 reads the chosen office's products into spdMaster, where
 * each hidden code column has its display name in the next column. Entering a row copies its cells
 * into the detail controls (ShowKobetu), and editing a control writes back to that row and marks
 * it "1" in hidden column 0 (KobetuChanged). F6 appends a row, and F5, in one transaction, inserts
 * marked rows with no registration date in column 105, updates other marked rows, deletes checked
 * stored rows, then reloads. KobetuItems maps controls to column indices shared with C_COLS and
 * C_LABELS, and m_blnSetting blocks write-back while code fills the controls.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using FarPoint.Win.Spread;
using FarPoint.Win.Spread.CellType;
using GrapeCity.Win.Editors;
using Microsoft.VisualBasic.CompilerServices;

namespace MiteRio
{
    /// <summary>
    /// 商品登録 (M52) の画面部品と主処理: 一覧 (spdMaster、F10 表示) と、一覧の行を編集する個別の入力欄、
    /// F6 で行を追加 (SpdAddRow)、F5 で追加・変更した行を登録し、削除にチェックした行を削除する。
    /// </summary>
    public partial class FRM_M52_001 : FRM_COM01_001
    {
        /// <summary>
        /// Init follows a fresh read with nothing pending, KobetuEdit shows an unmarked row,
        /// KobetuAdd a row added by F6, and KobetuEditChanged means some row is marked; only the
        /// last two enable F5.
        /// </summary>
        private enum MyMode { Init, KobetuEdit, KobetuAdd, KobetuEditChanged }

        private const string C_STYLENAME_DELCHK = "DELCHK", C_STYLENAME_TEXT = "TEXT", C_STYLENAME_TEXT_MULTILINE = "TEXT_MULTILINE",
            C_STYLENAME_JUR = "JUR", C_STYLENAME_INTEGER = "INTEGER", C_STYLENAME_TEXT_RIGHT = "TEXT_RIGHT", C_STYLENAME_TANKA = "TANKA";
        private const string C_INIT_HIN_SYU_CD = "01";          // 新規の商品種別

        private MyMode m_mode = MyMode.Init;
        private string m_DefaultHinBnrCd1 = "";                  // 新規の商品分類１ (追加したときの行の分類)
        private bool m_blnSetting;                               // 個別に行の値を入れている間は行へ書き戻さない
        /// <summary>
        /// Grid row the detail controls are bound to; -1 means none, and KobetuChanged then ignores
        /// input.
        /// </summary>
        private int m_curRow = -1;
        private DataTable m_dtHin;                               // 読んだ商品 (列の型と名前を登録に使う)

        private FpSpread spdMaster;
        private GcIme ImeComp;
        private Label lblSetumei, lblMode, lblHinBnrNm1, lblHinBnrNm2, lblHinBnrNm3, lblSeibiBnrNm, lblTokskNm, lblSirskNm;
        private Ctl_GcColorCombo cboItiranJigyou, cboHinSyuCd, cboTaniNm, cboJigyou, cboZaikoYouhi, cboKngHsuFl, cboKakerituYouhi, cboGenkaHou, cboTanaHou,
            cboKazeiUricd, cboKazeiSircd, cboIdleValidKbn, cboTanpinFl, cboKizaiFl, cboNouhinPrinFl;
        private Ctl_GcCdBox txtHinBnrCd1;
        private Ctl_GcColorText txtCd, txtNm1, txtKm, txtRm, txtHinBnrCd2, txtHinBnrCd3, txtSeibiBnrCd, txtGazoPath, txtComment, txtTaniNm,
            txtHinKbn1, txtHinKbn2, txtHinKbn3, txtHinKbn4, txtHinKbn5, txtTokskCd, txtSirskCd, txtBikou, txtBikou2, txtBikou3,
            txtBugyoKariKmk, txtDaijinKariKmk, txtYayoiKariKmk, txtBugyoKariHjo, txtDaijinKariHjo, txtYayoiKariHjo;
        private Ctl_GcColorNum txtTaniJur, txtHosyoNissu, txtSeibiNissu, txtHgenTnkNuki, txtHuriTnkNuki, txtUriTnk1_Nuki, txtUriTnk2_Nuki, txtUriTnk3_Nuki,
            txtUriTnk4_Nuki, txtHsirTnkNuki, txtHGenTnkNukiKihon, txtHuriTnkNukiKihon, txtUriTnk1_NukiKihon, txtUriTnk2_NukiKihon, txtUriTnk3_NukiKihon,
            txtUriTnk4_NukiKihon, txtHgenTnkNukiRent, txtHuriTnkNukiRent, txtUriTnk1_NukiRent, txtUriTnk2_NukiRent, txtUriTnk3_NukiRent, txtUriTnk4_NukiRent,
            txtHgenTnkNukiHi, txtHuriTnkNukiHi, txtUriTnk1_NukiHi, txtUriTnk2_NukiHi, txtUriTnk3_NukiHi, txtUriTnk4_NukiHi, txtHgenTnkNukiTuki,
            txtHuriTnkNukiTuki, txtUriTnk1_NukiTuki, txtUriTnk2_NukiTuki, txtUriTnk3_NukiTuki, txtUriTnk4_NukiTuki, txtMessonTnkNuki,
            txtMessonGenTnkNuki, txtZaikoTnkNuki;
        private Ctl_ColorCheck chkWrentalFl, chkSyokeihiFl, chkKariHjoFl;
        private Ctl_ColorRadio radSiyoOn, radSiyoOff;

        // 一覧の列と商品マスタの列 (名称の列は読込時の名称)
        private static readonly string[] C_COLS = {
            null, null, null, "HIN_CD", "HIN_BNR_CD1", "HIN_BNR_NM1", "HIN_NM", "HIN_KM", "HIN_RM", "HIN_SYU_CD", null, "TANI_NM", "KIZAI_FL", null,
            "ZAIKO_YOUHI", null, "TANPIN_FL", null, "HIN_BNR_CD2", "HIN_BNR_NM2", "HIN_BNR_CD3", "HIN_BNR_NM3", "SEIBI_BNR_CD", "SEIBI_BNR_NM", "TANI_JUR",
            "GAZO_PATH", "COMMENT", "NOUHIN_PRIN_FL", null, "JIGYOU_CD", "JIGYOU_RM", "HIN_KBN1", "HIN_KBN2", "HIN_KBN3", "HIN_KBN4", "HIN_KBN5",
            "KNG_HSU_FL", null, "KAKERITU_YOUHI", null, "GENKA_HOU", null, "TANA_HOU", null, "KAZEI_URICD", null, "KAZEI_SIRCD", null, "JISYA_TASYA_FL", null,
            "HOSYO_NISSU", "IDLE_VALID_KBN", null, "SEIBI_NISSU", "TOKSK_CD", "TOKSK_RM", "SIRSK_CD", "SIRSK_RM", "BIKOU", "BIKOU2", "BIKOU3", "SYOKEIHI_FL",
            "BUGYO_KARI_KMK", "DAIJIN_KARI_KMK", "YAYOI_KARI_KMK", "KARI_HJO_FL", "BUGYO_KARI_HJO", "DAIJIN_KARI_HJO", "YAYOI_KARI_HJO",
            "HGEN_TNK_NUKI", "HURI_TNK_NUKI", "URI_TNK1_NUKI", "URI_TNK2_NUKI", "URI_TNK3_NUKI", "URI_TNK4_NUKI", "HSIR_TNK_NUKI",
            "HGEN_TNK_NUKI_KIHON", "HURI_TNK_NUKI_KIHON", "URI_TNK1_NUKI_KIHON", "URI_TNK2_NUKI_KIHON", "URI_TNK3_NUKI_KIHON", "URI_TNK4_NUKI_KIHON",
            "HGEN_TNK_NUKI_RENT", "HURI_TNK_NUKI_RENT", "URI_TNK1_NUKI_RENT", "URI_TNK2_NUKI_RENT", "URI_TNK3_NUKI_RENT", "URI_TNK4_NUKI_RENT",
            "HGEN_TNK_NUKI_HI", "HURI_TNK_NUKI_HI", "URI_TNK1_NUKI_HI", "URI_TNK2_NUKI_HI", "URI_TNK3_NUKI_HI", "URI_TNK4_NUKI_HI",
            "HGEN_TNK_NUKI_TUKI", "HURI_TNK_NUKI_TUKI", "URI_TNK1_NUKI_TUKI", "URI_TNK2_NUKI_TUKI", "URI_TNK3_NUKI_TUKI", "URI_TNK4_NUKI_TUKI",
            "MESSON_TNK_NUKI", "MESSON_GEN_TNK_NUKI", "ZAIKO_TNK_NUKI", "SIYO_KBN", null, "TRK_YMD", "MNT_YMD", "INPMAN", "CNTER" };

        /// <summary>
        /// Headings indexed like C_COLS, 109 entries from 0 to 108. Column 0 holds the change mark,
        /// column 2 the delete check, and column 105 (TRK_YMD) is blank for rows not yet stored.
        /// </summary>
        private static readonly string[] C_LABELS = {
            "", "", "削除", "ｺｰﾄﾞ", "分類1", "", "品名", "カナ", "略名", "商品種別", "", "単位", "機材", "", "在庫", "", "単品", "", "分類2", "", "分類3", "",
            "整備分類", "", "単位重量", "画像パス", "コメント", "伝票印刷", "", "事業所", "", "区分1", "区分2", "区分3", "区分4", "区分5", "金額端数", "",
            "掛率", "", "原価法", "", "棚卸評価", "", "課税売上", "", "課税仕入", "", "Wﾚﾝﾀﾙ", "", "保証日数", "遊休", "", "整備日数", "得意先", "",
            "仕入先", "", "備考", "備考2", "備考3", "諸経費", "奉行借方", "大臣借方", "弥生借方", "補助", "奉行補助", "大臣補助", "弥生補助",
            "標準原価", "標準売上", "売上1", "売上2", "売上3", "売上4", "標準仕入", "基本原価", "基本売上", "基本1", "基本2", "基本3", "基本4",
            "ﾚﾝﾀﾙ原価", "ﾚﾝﾀﾙ売上", "ﾚﾝﾀﾙ1", "ﾚﾝﾀﾙ2", "ﾚﾝﾀﾙ3", "ﾚﾝﾀﾙ4", "日極原価", "日極売上", "日極1", "日極2", "日極3", "日極4",
            "月極原価", "月極売上", "月極1", "月極2", "月極3", "月極4", "滅失", "滅失原価", "在庫単価", "", "使用区分", "登録日時", "更新日時", "担当者", "更新回数" };

        public FRM_M52_001()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Builds the office picker, grid, help label and scrolling detail panel; T, N and C make
        /// byte-limited text boxes, number boxes with minimum 0 and drop-down-only lists. Controls
        /// are placed in KobetuItems order, 25 per column and 300px apart: for k = 30, x = 8 + 300
        /// + 90 = 398 and y = 6 + 5 × 24 = 126, with the caption 88px to the left. Every control's
        /// change event feeds KobetuChanged, and entering a grid cell rebinds the panel only when
        /// the row differs from m_curRow.
        /// </summary>
        private void InitializeComponent()
        {
            components = new Container();
            SuspendLayout();
            Text = lblFrmTitle.Text = "商品登録";
            ClientSize = new Size(1200, 760);
            btnF5.Text = "登録";
            btnF6.Text = "行追加";
            btnF10.Text = "表示";
            ImeComp = new GcIme(components);
            lblMode = new Label { Dock = DockStyle.Right, Width = 120, TextAlign = ContentAlignment.MiddleCenter };
            pnlTitle.Controls.Add(lblMode);

            var pnlTop = new Panel { Dock = DockStyle.Top, Height = 32 };
            cboItiranJigyou = new Ctl_GcColorCombo { DropDownStyle = ComboBoxStyle.DropDownList, Location = new Point(60, 5), Size = new Size(160, 22) };
            pnlTop.Controls.Add(new Label { Text = "事業所", Location = new Point(8, 8), AutoSize = true });
            pnlTop.Controls.Add(cboItiranJigyou);
            spdMaster = new FpSpread { Dock = DockStyle.Top, Height = 260 };
            spdMaster.Sheets.AddRange(new[] { new SheetView() });
            lblSetumei = new Label { Dock = DockStyle.Top, Height = 36, BorderStyle = BorderStyle.FixedSingle };
            var pnlKobetu = new Panel { Dock = DockStyle.Fill, AutoScroll = true };

            // 個別の入力欄 (見出し、部品、一覧の列)
            Func<int, ImeMode, Ctl_GcColorText> T = (len, ime) => new Ctl_GcColorText { MaxLength = len, MaxLengthUnit = LengthUnit.Byte, ImeMode = ime };
            Func<int, int, Ctl_GcColorNum> N = (keta, dec) => { var n = new Ctl_GcColorNum { orgMinValue = 0 }; n.SetInputFields(keta, dec, ""); return n; };
            Func<Ctl_GcColorCombo> C = () => new Ctl_GcColorCombo { DropDownStyle = ComboBoxStyle.DropDownList };
            ImeMode On = ImeMode.Hiragana, Off = ImeMode.Disable;
            txtCd = T(14, Off); txtNm1 = T(100, On); txtKm = T(100, On); txtRm = T(40, On); txtTaniNm = T(10, On);
            txtHinBnrCd1 = new Ctl_GcCdBox { MaxLength = 10, ImeMode = Off, orgTargetMaster = Ctl_GcCdBox.CdBoxMstType.HinBnr1 };
            txtHinBnrCd2 = T(10, Off); txtHinBnrCd3 = T(10, Off); txtSeibiBnrCd = T(4, Off); txtGazoPath = T(200, Off); txtComment = T(400, On);
            txtHinKbn1 = T(1, Off); txtHinKbn2 = T(1, Off); txtHinKbn3 = T(1, Off); txtHinKbn4 = T(1, Off); txtHinKbn5 = T(1, Off);
            txtTokskCd = T(14, Off); txtSirskCd = T(14, Off); txtBikou = T(40, On); txtBikou2 = T(40, On); txtBikou3 = T(40, On);
            txtBugyoKariKmk = T(24, Off); txtDaijinKariKmk = T(24, Off); txtYayoiKariKmk = T(24, On);
            txtBugyoKariHjo = T(24, Off); txtDaijinKariHjo = T(24, Off); txtYayoiKariHjo = T(24, On);
            cboHinSyuCd = C(); cboJigyou = C(); cboZaikoYouhi = C(); cboKngHsuFl = C(); cboKakerituYouhi = C(); cboGenkaHou = C(); cboTanaHou = C();
            cboKazeiUricd = C(); cboKazeiSircd = C(); cboIdleValidKbn = C(); cboTanpinFl = C(); cboKizaiFl = C(); cboNouhinPrinFl = C();
            cboTaniNm = new Ctl_GcColorCombo { MaxLength = 10 };
            txtTaniJur = N(6, 3); txtHosyoNissu = N(2, 0); txtSeibiNissu = N(2, 0);
            chkWrentalFl = new Ctl_ColorCheck { Text = "Wレンタル" }; chkSyokeihiFl = new Ctl_ColorCheck { Text = "諸経費" };
            chkKariHjoFl = new Ctl_ColorCheck { Text = "補助科目使用" };
            radSiyoOn = new Ctl_ColorRadio { Text = "使用する", Checked = true }; radSiyoOff = new Ctl_ColorRadio { Text = "使用しない" };
            lblHinBnrNm1 = new Label(); lblHinBnrNm2 = new Label(); lblHinBnrNm3 = new Label(); lblSeibiBnrNm = new Label(); lblTokskNm = new Label(); lblSirskNm = new Label();
            txtHinBnrCd1.orgLabelNm1 = lblHinBnrNm1;
            var tnk = new Ctl_GcColorNum[41];
            for (int c = 69; c <= 102; c++) tnk[c - 69] = N(11, FK01.gKetaTANKA_SYOSU_DISP);
            txtHgenTnkNuki = tnk[0]; txtHuriTnkNuki = tnk[1]; txtUriTnk1_Nuki = tnk[2]; txtUriTnk2_Nuki = tnk[3]; txtUriTnk3_Nuki = tnk[4]; txtUriTnk4_Nuki = tnk[5];
            txtHsirTnkNuki = tnk[6]; txtHGenTnkNukiKihon = tnk[7]; txtHuriTnkNukiKihon = tnk[8]; txtUriTnk1_NukiKihon = tnk[9]; txtUriTnk2_NukiKihon = tnk[10];
            txtUriTnk3_NukiKihon = tnk[11]; txtUriTnk4_NukiKihon = tnk[12]; txtHgenTnkNukiRent = tnk[13]; txtHuriTnkNukiRent = tnk[14]; txtUriTnk1_NukiRent = tnk[15];
            txtUriTnk2_NukiRent = tnk[16]; txtUriTnk3_NukiRent = tnk[17]; txtUriTnk4_NukiRent = tnk[18]; txtHgenTnkNukiHi = tnk[19]; txtHuriTnkNukiHi = tnk[20];
            txtUriTnk1_NukiHi = tnk[21]; txtUriTnk2_NukiHi = tnk[22]; txtUriTnk3_NukiHi = tnk[23]; txtUriTnk4_NukiHi = tnk[24]; txtHgenTnkNukiTuki = tnk[25];
            txtHuriTnkNukiTuki = tnk[26]; txtUriTnk1_NukiTuki = tnk[27]; txtUriTnk2_NukiTuki = tnk[28]; txtUriTnk3_NukiTuki = tnk[29]; txtUriTnk4_NukiTuki = tnk[30];
            txtMessonTnkNuki = tnk[31]; txtMessonGenTnkNuki = tnk[32]; txtZaikoTnkNuki = tnk[33];
            int k = 0;
            foreach (var (ctl, col) in KobetuItems())
            {
                string lbl = col == 103 ? "使用区分" : C_LABELS[col];
                if (ctl == radSiyoOff || ctl is Label) lbl = "";
                ctl.Location = new Point(8 + (k / 25) * 300 + 90, 6 + (k % 25) * 24);
                ctl.Size = new Size(ctl is Label ? 180 : 190, 22);
                if (lbl != "") pnlKobetu.Controls.Add(new Label { Text = lbl, Location = new Point(ctl.Left - 88, ctl.Top + 3), AutoSize = true });
                pnlKobetu.Controls.Add(ctl);
                ctl.Enter += txtCd_Enter;
                if (ctl is CheckBox chk) chk.CheckedChanged += (s, e) => KobetuChanged(s);
                else if (ctl is RadioButton rad) rad.CheckedChanged += (s, e) => KobetuChanged(s);
                else ctl.TextChanged += (s, e) => KobetuChanged(s);
                k++;
            }
            chkKariHjoFl.CheckedChanged += chkKariHjoFl_CheckedChanged;
            txtHinBnrCd1.Validated += (s, e) => { txtHinBnrCd1.CdCheck(); KobetuChanged(lblHinBnrNm1); };
            spdMaster.EnterCell += (s, e) => { if (e.Row != m_curRow) ShowKobetu(e.Row); ShowSetumei(e.Row, e.Column); };
            // 削除のチェックをつけ外しした行も変更した行にする (F5 で登録)
            spdMaster.MouseUp += (s, e) => { if (spdMaster.ActiveSheet.ActiveColumnIndex == 2) KobetuChanged(spdMaster); };
            spdMaster.KeyUp += (s, e) => { if (e.KeyCode == Keys.Space && spdMaster.ActiveSheet.ActiveColumnIndex == 2) KobetuChanged(spdMaster); };

            pnl1.Controls.Add(pnlKobetu);
            pnl1.Controls.Add(lblSetumei);
            pnl1.Controls.Add(spdMaster);
            pnl1.Controls.Add(pnlTop);
            ResumeLayout(false);
        }

        // 個別の入力欄と一覧の列 (リストは値の列、名称はその次の列)
        private IEnumerable<(Control, int)> KobetuItems() => new (Control, int)[] {
            (txtCd, 3), (txtNm1, 6), (txtKm, 7), (txtRm, 8), (cboHinSyuCd, 9), (txtHinBnrCd1, 4), (lblHinBnrNm1, 5), (txtHinBnrCd2, 18), (lblHinBnrNm2, 19),
            (txtHinBnrCd3, 20), (lblHinBnrNm3, 21), (txtSeibiBnrCd, 22), (lblSeibiBnrNm, 23), (cboTaniNm, 11), (txtTaniJur, 24), (cboKizaiFl, 12),
            (cboZaikoYouhi, 14), (cboTanpinFl, 16), (cboNouhinPrinFl, 27), (cboJigyou, 29), (txtGazoPath, 25), (txtComment, 26), (radSiyoOn, 103), (radSiyoOff, 103),
            (txtHinKbn1, 31), (txtHinKbn2, 32), (txtHinKbn3, 33), (txtHinKbn4, 34), (txtHinKbn5, 35), (cboKngHsuFl, 36), (cboKakerituYouhi, 38),
            (cboGenkaHou, 40), (cboTanaHou, 42), (cboKazeiUricd, 44), (cboKazeiSircd, 46), (chkWrentalFl, 48), (txtHosyoNissu, 50), (cboIdleValidKbn, 51),
            (txtSeibiNissu, 53), (txtTokskCd, 54), (lblTokskNm, 55), (txtSirskCd, 56), (lblSirskNm, 57), (txtBikou, 58), (txtBikou2, 59), (txtBikou3, 60),
            (chkSyokeihiFl, 61), (txtBugyoKariKmk, 62), (txtDaijinKariKmk, 63), (txtYayoiKariKmk, 64), (chkKariHjoFl, 65), (txtBugyoKariHjo, 66),
            (txtDaijinKariHjo, 67), (txtYayoiKariHjo, 68), (txtHgenTnkNuki, 69), (txtHuriTnkNuki, 70), (txtUriTnk1_Nuki, 71), (txtUriTnk2_Nuki, 72),
            (txtUriTnk3_Nuki, 73), (txtUriTnk4_Nuki, 74), (txtHsirTnkNuki, 75), (txtHGenTnkNukiKihon, 76), (txtHuriTnkNukiKihon, 77),
            (txtUriTnk1_NukiKihon, 78), (txtUriTnk2_NukiKihon, 79), (txtUriTnk3_NukiKihon, 80), (txtUriTnk4_NukiKihon, 81), (txtHgenTnkNukiRent, 82),
            (txtHuriTnkNukiRent, 83), (txtUriTnk1_NukiRent, 84), (txtUriTnk2_NukiRent, 85), (txtUriTnk3_NukiRent, 86), (txtUriTnk4_NukiRent, 87),
            (txtHgenTnkNukiHi, 88), (txtHuriTnkNukiHi, 89), (txtUriTnk1_NukiHi, 90), (txtUriTnk2_NukiHi, 91), (txtUriTnk3_NukiHi, 92), (txtUriTnk4_NukiHi, 93),
            (txtHgenTnkNukiTuki, 94), (txtHuriTnkNukiTuki, 95), (txtUriTnk1_NukiTuki, 96), (txtUriTnk2_NukiTuki, 97), (txtUriTnk3_NukiTuki, 98),
            (txtUriTnk4_NukiTuki, 99), (txtMessonTnkNuki, 100), (txtMessonGenTnkNuki, 101), (txtZaikoTnkNuki, 102) };

        // リストの選択肢 (値の列ごと)
        private List<MstDef.gtypValNm> ColList(int PI_Col)
        {
            // Only coded columns have a list, so a null result is how callers tell coded columns
            // apart; SetRowNames writes each code's name into the column after it. Column 29 has
            // no list here, and its name comes from cboJigyou.
            switch (PI_Col)
            {
                case 9: return MDL_M52_Main.m_listHinSyu;
                case 12: return MDL_M52_Main.m_listKizaiFl;
                case 14: return MDL_M52_Main.m_listZaikoYouhi;
                case 16: return MDL_M52_Main.m_listTanpinFl;
                case 27: return MDL_M52_Main.m_listNouhinPrinFl;
                case 36: return MDL_M52_Main.m_listKngHsuFl;
                case 38: return MDL_M52_Main.m_listKakerituYouhi;
                case 40: return MDL_M52_Main.m_listGenkaHou;
                case 42: return MDL_M52_Main.m_listTanaHou;
                case 44: return MDL_M52_Main.m_listKazeiUri;
                case 46: return MDL_M52_Main.m_listKazeiSir;
                case 48: return MDL_M52_Main.m_listJisyaTasyaFl;
                case 51: return MDL_M52_Main.m_listIdleValidKbn;
                case 103: return MDL_M52_Main.m_listSiyoKbn;
            }
            return null;
        }

        protected override void OnLoad(EventArgs e)
        {
            base.OnLoad(e);
            string strMsg = "";
            // The checks stop at the first failure, so strMsg holds that step's message; on
            // failure the function keys are disabled and nothing is read.
            if (MDL_M52_Main.Init(ref strMsg) < 0 || FK04.FK04_SetCombo_Jigyou(true, ref strMsg, cboItiranJigyou) < 0
                || FK04.FK04_SetCombo_Jigyou(false, ref strMsg, cboJigyou) < 0 || SetSpdDefine(ref strMsg) < 0)
            {
                MessageBox.Show(strMsg, "商品登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                foreach (var b in new[] { btnF5, btnF6, btnF10 }) b.Enabled = false;
                return;
            }
            FK04.FK04_GetComboSelectIndex(cboItiranJigyou, FK01.gstrInpJigyou, true, -1, 0);
            // Fills each list that has coded values; cboJigyou was already filled by FK04 above,
            // and cboTaniNm is a free-entry box, so neither is touched here.
            foreach (var (ctl, col) in KobetuItems())
                if (ctl is Ctl_GcColorCombo cbo && ColList(col) != null)
                {
                    var lst = ColList(col);
                    SetComboItem(ref lst, ref cbo);
                }
            chkKariHjoFl_CheckedChanged(chkKariHjoFl, EventArgs.Empty);
            SubF10Syori();
        }

        // 一覧の定義 (スタイル、列の見出しと幅)
        private int SetSpdDefine(ref string PO_ErrMsg)
        {
            FpSpread spd = spdMaster;
            // If any style fails to register, the method returns -255 with SpdComm's message. JUR
            // allows 3 decimals up to 999999, INTEGER whole numbers up to 999999999, and TANKA the
            // system's price decimals.
            if (SpdComm.AddNamedStyle_CheckBox(ref spd, C_STYLENAME_DELCHK, ref PO_ErrMsg, false, CellHorizontalAlignment.Center, CellVerticalAlignment.Center) != 0
                || SpdComm.AddNamedStyle_Text(ref spd, C_STYLENAME_TEXT, ref PO_ErrMsg, 400, true, CellHorizontalAlignment.Left, CellVerticalAlignment.Center) != 0
                || SpdComm.AddNamedStyle_Text(ref spd, C_STYLENAME_TEXT_MULTILINE, ref PO_ErrMsg, 400, true, CellHorizontalAlignment.Left, CellVerticalAlignment.Center) != 0
                || SpdComm.AddNamedStyle_Text(ref spd, C_STYLENAME_TEXT_RIGHT, ref PO_ErrMsg, 400, true, CellHorizontalAlignment.Right, CellVerticalAlignment.Center) != 0
                || SpdComm.AddNamedStyle_Currency(ref spd, C_STYLENAME_JUR, 3, 0, 999999, true, ref PO_ErrMsg, true, true, true, CellHorizontalAlignment.Right, CellVerticalAlignment.Center, LeadingZero.Yes) != 0
                || SpdComm.AddNamedStyle_Currency(ref spd, C_STYLENAME_INTEGER, 0, 0, 999999999, true, ref PO_ErrMsg, true, true, true, CellHorizontalAlignment.Right, CellVerticalAlignment.Center, LeadingZero.Yes) != 0
                || SpdComm.AddNamedStyle_Currency(ref spd, C_STYLENAME_TANKA, FK01.gKetaTANKA_SYOSU_DISP, 0, 99999999999, true, ref PO_ErrMsg, true, true, true, CellHorizontalAlignment.Right, CellVerticalAlignment.Center, LeadingZero.Yes) != 0)
                return -255;
            SheetView sv = spdMaster.ActiveSheet;
            sv.ColumnCount = C_COLS.Length;
            sv.RowCount = 0;
            for (int c = 0; c < C_COLS.Length; c++)
            {
                // A blank heading past column 2 names the code column to its left, so column 5
                // becomes "分類1名" and column 10 "商品種別名". Columns 6 and 26 are 200 wide, the delete
                // check 40, and the rest 80.
                sv.Columns[c].Label = C_LABELS[c] == "" && c > 2 ? C_LABELS[c - 1] + "名" : C_LABELS[c];
                sv.Columns[c].Width = c == 6 || c == 26 ? 200 : c == 2 ? 40 : 80;
            }
            foreach (int c in new[] { 0, 1 }) sv.Columns[c].Visible = false;
            foreach (int c in new[] { 9, 12, 14, 16, 27, 29, 36, 38, 40, 42, 44, 46, 48, 51, 103 }) sv.Columns[c].Visible = false;   // 値の列 (名称の列を出す)
            return 0;
        }

        // 一覧は個別の入力欄で編集する (一覧のセルは削除のチェックのほかは入力不可)
        private int SetSpdCellLock(int PI_FirstRow, int PI_LastRow, ref string PO_ErrMsg)
        {
            PO_ErrMsg = "";
            SheetView sv = spdMaster.ActiveSheet;
            // The whole range is locked first and column 2 is unlocked second; reversing the calls
            // would lock the delete check too.
            SpdComm.SetCellState(ref sv, PI_FirstRow, 0, PI_LastRow, sv.ColumnCount - 1, SpdComm.genmCellState.UnEditable_Skip);
            SpdComm.SetCellState(ref sv, PI_FirstRow, 2, PI_LastRow, 2, SpdComm.genmCellState.Editable_Skip);
            return 0;
        }

        // 区分値のリストをコンボに並べる (Tag は値)
        private void SetComboItem(ref List<MstDef.gtypValNm> PI_List, ref Ctl_GcColorCombo PO_Cbo)
        {
            // Clearing first keeps a reload from duplicating entries; KobetuChanged later reads
            // each selected value back from the item's Tag.
            PO_Cbo.Items.Clear();
            foreach (var v in PI_List) PO_Cbo.AddList(v.NM, v.VAL);
        }

        private void SubChangeMode(MyMode PI_Mode)
        {
            m_mode = PI_Mode;
            // F5 follows whether anything is pending, and F6 follows the add permission
            // m_kengenAdd.
            lblMode.Text = PI_Mode == MyMode.KobetuAdd ? "新規" : PI_Mode == MyMode.KobetuEditChanged ? "変更あり" : "";
            lblMode.BackColor = PI_Mode == MyMode.KobetuAdd ? FK01.gcolorModeNew : SystemColors.Control;
            SyoriBtnChg(SyoriBtnIdxCom.F5, PI_Mode == MyMode.KobetuAdd || PI_Mode == MyMode.KobetuEditChanged ? SyoriBtnState.CanUse : SyoriBtnState.OutOfUse);
            SyoriBtnChg(SyoriBtnIdxCom.F6, MDL_M52_Main.m_kengenAdd ? SyoriBtnState.CanUse : SyoriBtnState.OutOfUse);
        }

        // 表示: 選んだ事業所の商品を読む
        protected override void SubF10Syori()
        {
            string strMsg = "";
            var ds = new DataSet();
            if (MDL_M52_Main.m_clsHin.GetHin(Conversions.ToString(cboItiranJigyou.SelectedItem?.Tag ?? ""), ref ds, ref strMsg) < 0)
            {
                MessageBox.Show(strMsg, "商品登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                return;
            }
            // The table is kept because F5 builds its DataRows from these column names and types.
            m_dtHin = ds.Tables["M52"];
            SheetView sv = spdMaster.ActiveSheet;
            // Dropping to zero rows first discards old values, marks and delete checks before
            // sizing to the new result.
            sv.RowCount = 0;
            sv.RowCount = m_dtHin.Rows.Count;
            for (int r = 0; r < m_dtHin.Rows.Count; r++)
            {
                sv.Cells[r, 2].Value = false;
                for (int c = 3; c < C_COLS.Length; c++)
                    if (C_COLS[c] != null) sv.Cells[r, c].Value = c == 61 || c == 65 ? (object)(Convert.ToInt32(m_dtHin.Rows[r][C_COLS[c]]) == 1) : m_dtHin.Rows[r][C_COLS[c]];
                SetRowNames(r);
            }
            // Styles and locks take a first-to-last range, so they are applied only when at least
            // one row exists.
            if (sv.RowCount > 0)
            {
                string strErr = "";
                SetRowStyles(0, sv.RowCount - 1);
                SetSpdCellLock(0, sv.RowCount - 1, ref strErr);
            }
            m_curRow = -1;
            ShowKobetu(sv.RowCount > 0 ? 0 : -1);
            SubChangeMode(MyMode.Init);
        }

        private void SetRowStyles(int PI_First, int PI_Last)
        {
            SheetView sv = spdMaster.ActiveSheet;
            // Every data column starts as text, then narrower ranges override it: columns 2, 61
            // and 65 are check boxes, 24 is a weight, 50, 53 and 108 are integers, and 69–102 are
            // prices.
            sv.Cells[PI_First, 3, PI_Last, sv.ColumnCount - 1].StyleName = C_STYLENAME_TEXT;
            foreach (int c in new[] { 2, 61, 65 }) sv.Cells[PI_First, c, PI_Last, c].StyleName = C_STYLENAME_DELCHK;
            sv.Cells[PI_First, 24, PI_Last, 24].StyleName = C_STYLENAME_JUR;
            foreach (int c in new[] { 50, 53, 108 }) sv.Cells[PI_First, c, PI_Last, c].StyleName = C_STYLENAME_INTEGER;
            sv.Cells[PI_First, 69, PI_Last, 102].StyleName = C_STYLENAME_TANKA;
        }

        // 値の列の名称
        private void SetRowNames(int PI_Row)
        {
            // For each coded column c, the name for the code in c goes into c + 1, so the code in
            // column 9 puts its m_listHinSyu name into column 10.
            SheetView sv = spdMaster.ActiveSheet;
            for (int c = 3; c < C_COLS.Length; c++)
                if (ColList(c) != null)
                {
                    var lst = ColList(c);
                    sv.Cells[PI_Row, c + 1].Text = MstDef.GetValListNm(ref lst, sv.Cells[PI_Row, c].Text);
                }
            // The office name is cleared first and then looked up by Tag among cboJigyou's items,
            // so an unknown code leaves column 30 blank.
            sv.Cells[PI_Row, 30].Text = "";
            foreach (var it in cboJigyou.Items) if (Conversions.ToString(it.Tag) == sv.Cells[PI_Row, 29].Text) sv.Cells[PI_Row, 30].Text = it.Text;
        }

        // 行追加
        protected override void SubF6Syori()
        {
            SheetView sv = spdMaster.ActiveSheet;
            // The 分類1 code of the bound row, or "" when no valid row is bound.
            m_DefaultHinBnrCd1 = m_curRow >= 0 && m_curRow < sv.RowCount ? sv.Cells[m_curRow, 4].Text : "";
            // The flag is raised around SpdAddRow so that detail-control changes made during the
            // add are not written to a row.
            m_blnSetting = true;
            int intRtn = SpdAddRow();
            m_blnSetting = false;
            if (intRtn < 0) return;
            int r = sv.RowCount - 1;
            SetRowStyles(r, r);
            sv.Cells[r, 0].Value = "1";
            sv.RowHeader.Rows[r].BackColor = FK01.gcolorChangeRow;
            sv.SetActiveCell(r, 3);
            spdMaster.ShowActiveCell(VerticalPosition.Nearest, HorizontalPosition.Nearest);
            // Column 105 is blank on the new row, so the code box stays editable.
            ShowKobetu(r);
            SubChangeMode(MyMode.KobetuAdd);
            ActiveControl = txtCd;
        }

        // 行の値を個別の入力欄に出す
        private void ShowKobetu(int PI_Row)
        {
            m_curRow = PI_Row;
            if (PI_Row < 0) return;
            SheetView sv = spdMaster.ActiveSheet;
            // While the flag is up, change events fired by filling the controls do not mark the
            // row; finally lowers it even if a conversion throws.
            m_blnSetting = true;
            try
            {
                foreach (var (ctl, col) in KobetuItems())
                {
                    object v = sv.Cells[PI_Row, col].Value;
                    string s = sv.Cells[PI_Row, col].Text.Trim();
                    // Column 103 "1" selects radSiyoOn, and anything else selects radSiyoOff.
                    // Column 48 holds "1"/"0" text while 61 and 65 hold bools, and number boxes
                    // show 0 for an empty cell.
                    if (ctl == radSiyoOn) radSiyoOn.Checked = s == "1";
                    else if (ctl == radSiyoOff) radSiyoOff.Checked = s != "1";
                    else if (ctl is CheckBox chk) chk.Checked = col == 48 ? s == "1" : v is bool b && b;
                    else if (ctl is Ctl_GcColorNum num) num.Value = v == null || v is DBNull ? 0 : Convert.ToDecimal(v);
                    else if (ctl is Ctl_GcColorCombo cbo && ctl != cboTaniNm)
                    {
                        // cboTaniNm is editable, so it takes the text instead; a code that is not
                        // in the list clears the selection.
                        if (FK04.FK04_GetComboSelectIndex(cbo, s, true, -1, 0) < 0) cbo.SelectedIndex = -1;
                    }
                    else ctl.Text = s;
                }
                // Stored rows keep their code fixed. A marked row shows as KobetuEditChanged when
                // stored and as KobetuAdd when new.
                txtCd.ReadOnly = sv.Cells[PI_Row, 105].Text != "";
                // 変更のない行でも、ほかに追加・変更した行があれば「変更あり」のまま (F5 で登録できる)
                SubChangeMode(Convert.ToString(sv.Cells[PI_Row, 0].Value) == "1" ? (txtCd.ReadOnly ? MyMode.KobetuEditChanged : MyMode.KobetuAdd)
                    : Enumerable.Range(0, sv.RowCount).Any(r => Convert.ToString(sv.Cells[r, 0].Value) == "1") ? MyMode.KobetuEditChanged : MyMode.KobetuEdit);
            }
            finally
            {
                m_blnSetting = false;
            }
        }

        // 個別の入力を行へ書き戻し、変更した行にする
        private void KobetuChanged(object sender)
        {
            if (m_blnSetting || m_curRow < 0) return;
            SheetView sv = spdMaster.ActiveSheet;
            foreach (var (ctl, col) in KobetuItems())
            {
                // Only the control that raised the event is written. Switching the radios fires
                // CheckedChanged on both, and the side becoming unchecked is skipped, so column
                // 103 is written once. A sender outside KobetuItems, such as spdMaster after a
                // delete check, writes nothing but still marks the row.
                if (ctl != sender || (ctl == radSiyoOff && !radSiyoOff.Checked) || (ctl == radSiyoOn && !radSiyoOn.Checked)) continue;
                // Columns 103 and 48 take "1"/"0" text, other check boxes take a bool, and lists
                // take the selected Tag or "". Labels take their text, so lblHinBnrNm1 stores the
                // name CdCheck found into column 5.
                if (ctl == radSiyoOn || ctl == radSiyoOff) sv.Cells[m_curRow, col].Text = radSiyoOn.Checked ? "1" : "0";
                else if (ctl == chkWrentalFl) sv.Cells[m_curRow, col].Text = chkWrentalFl.Checked ? "1" : "0";
                else if (ctl is CheckBox chk) sv.Cells[m_curRow, col].Value = chk.Checked;
                else if (ctl is Ctl_GcColorNum num) sv.Cells[m_curRow, col].Value = num.Value ?? 0;
                else if (ctl is Ctl_GcColorCombo cbo && ctl != cboTaniNm) sv.Cells[m_curRow, col].Text = Conversions.ToString(cbo.SelectedItem?.Tag ?? "");
                else sv.Cells[m_curRow, col].Text = ctl.Text.Trim();
            }
            SetRowNames(m_curRow);
            sv.Cells[m_curRow, 0].Value = "1";
            sv.RowHeader.Rows[m_curRow].BackColor = FK01.gcolorChangeRow;
            // An added row stays in KobetuAdd while it is edited.
            if (m_mode != MyMode.KobetuAdd) SubChangeMode(MyMode.KobetuEditChanged);
        }

        // 登録: 追加・変更した行の登録と削除にチェックした行の削除を１トランザクションで行い、読み直す
        protected override void SubF5Syori()
        {
            string strMsg = "";
            bool blnTrn = false;
            SheetView sv = spdMaster.ActiveSheet;
            Control ctlErr = null;
            try
            {
                ActiveControl = spdMaster;     // 入力中の欄を確定する
                // If the transaction cannot start, blnTrn stays false, so finally shows the
                // message without a rollback.
                if (FK01.gcnnMain.BeginTrans() != Com01Def.Com01Err.Ok)
                {
                    strMsg = "トランザクションの開始に失敗しました。";
                    return;
                }
                blnTrn = true;
                for (int r = 0; r < sv.RowCount; r++)
                {
                    bool blnDel = Conversions.ToBoolean(sv.Cells[r, 2].Value), blnNew = sv.Cells[r, 105].Text == "";
                    // A checked row that is already stored is deleted even if unmarked, and a
                    // checked new row is skipped. An unchecked row is processed only when marked
                    // "1".
                    if (blnDel ? blnNew : Convert.ToString(sv.Cells[r, 0].Value) != "1") continue;     // 削除は登録済みの行 (未登録の行は登録しない)
                    if (blnDel) { }     // 削除する行は入力を確かめない
                    else if (sv.Cells[r, 3].Text.Trim() == "") { strMsg = "商品ｺｰﾄﾞを入力して下さい。"; ctlErr = txtCd; }
                    else if (sv.Cells[r, 6].Text.Trim() == "") { strMsg = "品名を入力して下さい。"; ctlErr = txtNm1; }
                    else if (sv.Cells[r, 4].Text.Trim() == "") { strMsg = FK01.gstrHIN_BNR1 + "を入力して下さい。"; ctlErr = txtHinBnrCd1; }
                    // A validation error returns with blnTrn still true, so finally rolls back
                    // anything already written in this pass. It also binds the bad row and focuses
                    // the matching control.
                    if (strMsg != "")
                    {
                        sv.SetActiveCell(r, 3);
                        ShowKobetu(r);
                        return;
                    }
                    DataRow dr = m_dtHin.NewRow();
                    for (int c = 3; c < C_COLS.Length; c++)
                    {
                        if (C_COLS[c] == null || !m_dtHin.Columns.Contains(C_COLS[c])) continue;
                        var dc = m_dtHin.Columns[C_COLS[c]];
                        object v = sv.Cells[r, c].Value;
                        string s = sv.Cells[r, c].Text.Trim();
                        // Strings take the trimmed text and bool cells become 1 or 0. Other values
                        // are parsed after commas are removed, with a blank read as "0", so
                        // "1,250" becomes 1250 in a numeric column.
                        dr[dc] = dc.DataType == typeof(string) ? (object)s : v is bool b ? (b ? 1 : 0) : Convert.ChangeType(s == "" ? "0" : s.Replace(",", ""), dc.DataType);
                    }
                    dr["INPMAN"] = FK01.gstrInpMan;
                    // The first failing call returns with its message, and finally rolls back the
                    // whole pass.
                    if ((blnDel ? MDL_M52_Main.m_clsHin.FncDelete(dr, false, ref strMsg) : blnNew ? MDL_M52_Main.m_clsHin.FncInsert(dr, false, ref strMsg)
                        : MDL_M52_Main.m_clsHin.FncUpdate(dr, false, ref strMsg)) < 0) return;
                }
                // Clearing blnTrn after Commit keeps finally from rolling back, and SubF10Syori
                // then rereads, which drops all marks and delete checks.
                FK01.gcnnMain.Commit();
                blnTrn = false;
                SubF10Syori();
            }
            catch (Exception ex)
            {
                strMsg = ex.Message;
            }
            finally
            {
                if (blnTrn) FK01.gcnnMain.RollBack();
                if (strMsg != "")
                {
                    if (ctlErr != null) ActiveControl = ctlErr;
                    MessageBox.Show(strMsg, "商品登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                }
            }
        }
    }
}
