/*
 * F5 reads the billing targets for the entered closing date through MDL_DL18_001.GetData and
 * MDL_DL18_001.m_dtSeqsk, and lists them with every row checked. F10 collects the checked rows and
 * writes the sort and print options to the shared m_Joken and to the INI file. It then checks that
 * the xlsx template exists, loads detail data, and for each enabled document (original, copy)
 * builds it through PrintData and previews or prints it. Page writers share the current billing
 * row in m_drSeqsk and the cursor state in m_SeiqNow. SetPageTop resets the cursor, the detail
 * writers advance it, and BreakUtiwake opens a new 内訳 page when the open page is full.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Diagnostics;
using System.Windows.Forms;

namespace MiteRio
{
    /// <summary>
    /// 請求書発行: 締日の請求先を一覧し (F5)、選んだ請求先の請求書と控えを発行する (F10、プレビューまたは印刷)。
    /// テンプレートは FkHb_ListFmtDL18_&lt;プログラム名&gt;.xlsx (シート 請求書 (鑑)、請求明細 (内訳)、合計請求書)。
    /// </summary>
    public partial class FRM_DL18_001 : FRM_COM01_001
    {
        /// <summary>
        /// Besides naming the 鑑 sheet, this is the caption of every message box this form shows.
        /// </summary>
        public const string C_XLS_SHEET_NM_SEI = "請求書";
        private const string C_XLS_SHEET_NM_UTI = "請求明細";
        private const string C_XLS_SHEET_NM_GOKEI = "合計請求書";
        /// <summary>
        /// These capacities are copied into m_design_meisaiCnt when a page starts, and BreakUtiwake
        /// compares the row counter against that copy.
        /// </summary>
        private const int C_DSN_MEISAI_CNT_KAGAMI = 20;     // 鑑の明細行数
        private const int C_DSN_START_ROW_UTI = 7;          // 内訳の明細の最初の行
        private const int C_DSN_MEISAI_CNT_UTI = 30;        // 内訳の明細行数
        private const int C_DSN_MEISAI_CNT_GOKEI_SEQ = 20;  // 合計請求書の明細行数
        /// <summary>
        /// Index 0 is the original and 1 the copy, matching m_chkInsatuOn and m_iniKeyInsatuOn. The
        /// name is also the report document name and the preview temp file name.
        /// </summary>
        private static readonly string[] C_DOC_NM = { "請求書", "請求書(控)" };

        /// <summary>
        /// Selects the sheet MakeNewPage starts: Kagami uses the 請求書 sheet, Utiwake the 請求明細 sheet.
        /// </summary>
        private enum topPageType { Kagami, Utiwake }

        // 請求先の得意先と、その現場の一覧と合計
        private struct typSubTokskInfo
        {
            public string TokskCd, TokskNm;
            public List<string> List_GenbaCd, List_GenbaNm;
            public List<decimal> List_GenbaZeioff, List_GenbaZei;
            public decimal keiNuki, keiZei;

            /// <summary>
            /// In a default struct the lists are null, so call this before adding 現場 entries.
            /// </summary>
            public void Initialize()
            {
                TokskCd = ""; TokskNm = "";
                List_GenbaCd = new List<string>(); List_GenbaNm = new List<string>();
                List_GenbaZeioff = new List<decimal>(); List_GenbaZei = new List<decimal>();
                keiNuki = 0; keiZei = 0;
            }
        }

        // 税率・課税区分ごとの売上
        private struct typTotalByZeirit
        {
            public int ZEIRIT;
            public string KAZEI_CD, KAZEI_RM;
            public decimal KIN, ZEIOFF, IKKATUZEI;

            public void Initialize()
            {
                ZEIRIT = 0; KAZEI_CD = ""; KAZEI_RM = ""; KIN = 0; ZEIOFF = 0; IKKATUZEI = 0;
            }
        }

        // 印刷中の請求先の状態 (cy: 明細の行位置、meisaiCnt: 頁の何行目か)
        private struct typSeiqNow
        {
            public string SeqskCd, TokskCd, GenbaCd, mstTokskNm, mstGenbaNm;
            public FKDef.genmTaxProcFl tokskTaxProcFl;
            public List<typSubTokskInfo> List_UriToksk;
            public decimal seqskKeiNuki, seqskKeiZei, tokskKeiNuki, tokskKeiZei, tokskKeiNuki_Kihon, tokskKeiZei_Kihon;
            public decimal genbaKeiNuki, genbaKeiZei, genbaKeiNuki_Kihon, genbaKeiZei_Kihon, NyukinKei;
            /// <summary>
            /// cy is the zero-based row offset passed to Cell(name, 0, cy). meisaiCnt is the
            /// one-based number of the next row, so after a full page it equals capacity + 1.
            /// </summary>
            public int meisaiCnt, cy, pageNo;

            public void Initialize()
            {
                SeqskCd = ""; TokskCd = ""; GenbaCd = ""; mstTokskNm = ""; mstGenbaNm = "";
                tokskTaxProcFl = FKDef.genmTaxProcFl.SeiqSoto;
                List_UriToksk = new List<typSubTokskInfo>();
                seqskKeiNuki = 0; seqskKeiZei = 0; tokskKeiNuki = 0; tokskKeiZei = 0; tokskKeiNuki_Kihon = 0; tokskKeiZei_Kihon = 0;
                genbaKeiNuki = 0; genbaKeiZei = 0; genbaKeiNuki_Kihon = 0; genbaKeiZei_Kihon = 0; NyukinKei = 0;
                meisaiCnt = 1; cy = 0; pageNo = 0;
            }

            /// <summary>
            /// Both counters always move together. The 合計請求書 variant below performs the same steps.
            /// </summary>
            public void MeisaiCountUp() { cy++; meisaiCnt++; }
            public void MeisaiCountUp_GokeiSeiq() { cy++; meisaiCnt++; }
        }

        private string m_ExcelTemplateNm = "";
        private string m_nowDocNm = "";
        /// <summary>
        /// Billing row being printed; the page header writers read code, names, address and totals
        /// from it, so it must be set before any page starts.
        /// </summary>
        private DataRow m_drSeqsk;
        /// <summary>
        /// Row capacity of the open page: 20 after MakeNewPage_Kagami, 30 after the Utiwake branch
        /// of MakeNewPage.
        /// </summary>
        private int m_design_meisaiCnt;
        private readonly List<typTotalByZeirit> m_TotalByZeirit = new List<typTotalByZeirit>();
        /// <summary>
        /// Assigned in InitializeComponent as { chkInsatuOn1, chkInsatuOn2 }.
        /// </summary>
        private CheckBox[] m_chkInsatuOn;
        private typSeiqNow m_SeiqNow;

        public FRM_DL18_001()
        {
            InitializeComponent();
            // Gives List_UriToksk a list and sets the counters to their starting values.
            m_SeiqNow.Initialize();
            txtSimeYmd.Value = DateTime.Today;
            ReadIni();
            // Kana order is chosen only for SeqskKm. Otherwise radSortCd stays checked, as set in
            // InitializeComponent.
            radSortKana.Checked = MDL_DL18_Main.m_Joken.Sort == MDL_FK26_SEIQ.enmFk26Sort.SeqskKm;
            chkInjiTanNm.Checked = MDL_DL18_Main.m_Joken.injiTokskTanNm;
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing) components?.Dispose();
            base.Dispose(disposing);
        }

        /// <summary>表示: 締日の請求先を一覧する (すべて印刷する側に選ぶ)</summary>
        protected override void SubF5Syori()
        {
            string strMsg = "";
            try
            {
                // Emptied first, so a rejected or failed search leaves no stale rows for F10 to
                // pick up.
                spdList_Sheet1.RowCount = 0;
                if (txtSimeYmd.Value == null)
                {
                    strMsg = "締日を入力してください。";
                    // The return still passes through finally, which shows strMsg.
                    return;
                }
                // Stored as yyyyMMdd. F10 and the page headers reuse this value, so they follow
                // the last F5, not later edits to the textbox.
                MDL_DL18_Main.m_Joken.SimeYmd = txtSimeYmd.Value.Value.ToString("yyyyMMdd");
                // A non-zero result ends here; whatever GetData put in strMsg is shown in finally.
                if (MDL_DL18_001.GetData(MDL_DL18_Main.m_Joken.SimeYmd, ref strMsg) != 0) return;
                DataTable dt = MDL_DL18_001.m_dtSeqsk;
                // Grid row r stands for m_dtSeqsk row r, and F10 maps the checked rows back by
                // this index.
                spdList_Sheet1.RowCount = dt.Rows.Count;
                for (int r = 0; r < dt.Rows.Count; r++)
                {
                    DataRow dr = dt.Rows[r];
                    // Order follows the column labels set in InitializeComponent, with true in the
                    // check column. The name joins both parts and trims, so NM1 "A" with an empty
                    // NM2 gives "A".
                    object[] vals = { true, dr["SEQSK_CD"], (dr["SEQSK_NM1"] + " " + dr["SEQSK_NM2"]).Trim(), dr["ZENZAN"], dr["NYU_KIN"], dr["KURIKOSI"],
                                      dr["URI_KIN"], dr["IKKATUZEI"], dr["KONZAN"] };
                    for (int c = 0; c < vals.Length; c++) spdList_Sheet1.Cells[r, c].Value = vals[c];
                }
            }
            catch (Exception ex)
            {
                // Frame 0 of a new StackTrace is this method, so its name is appended to the
                // message.
                strMsg = ex.Message + "\r\n\r\n" + new StackTrace().GetFrame(0).GetMethod().Name;
            }
            finally
            {
                if (strMsg != "") MessageBox.Show(strMsg, C_XLS_SHEET_NM_SEI, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }
        }

        /// <summary>発行: 選んだ請求先の請求書 (印刷ONの請求書・控え) をプレビューまたは印刷する。条件は INI に残す</summary>
        protected override void SubF10Syori()
        {
            string strMsg = "";
            try
            {
                // The form is disabled for the whole run; finally re-enables it and restores the
                // cursor on every path.
                Enabled = false;
                Cursor = Cursors.WaitCursor;
                var lstOn = new List<DataRow>();
                for (int r = 0; r < spdList_Sheet1.RowCount; r++)
                    if (Convert.ToBoolean(spdList_Sheet1.Cells[r, 0].Value ?? false)) lstOn.Add(MDL_DL18_001.m_dtSeqsk.Rows[r]);
                if (lstOn.Count == 0)
                {
                    strMsg = "発行する請求先がありません。";
                    return;
                }
                if (!chkInsatuOn1.Checked && !chkInsatuOn2.Checked)
                {
                    strMsg = "発行する帳票 (請求書・請求書(控)) を選んでください。";
                    return;
                }

                // The options go into m_Joken before printing because page building reads them
                // from there, for example injiTokskTanNm in MakeNewPage_Kagami.
                MDL_DL18_Main.m_Joken.Sort = radSortKana.Checked ? MDL_FK26_SEIQ.enmFk26Sort.SeqskKm : MDL_FK26_SEIQ.enmFk26Sort.SeqskCd;
                MDL_DL18_Main.m_Joken.injiTokskTanNm = chkInjiTanNm.Checked;
                MDL_DL18_Main.m_Joken.chkGokeiSeiqsyo = chkGokeiSeiqsyo.Checked;
                MDL_DL18_Main.m_Joken.genbaBetu = chkGenbaBetu.Checked;
                MDL_DL18_Main.m_Joken.gokeiUriOnly = chkGokeiUriOnly.Checked;
                // Saved as "1" or "0" under a section named after the form.
                Com05.Com05_IniSet(FK01.gstrMyPgIniFullPath, Name, "SortKana", radSortKana.Checked ? "1" : "0");
                Com05.Com05_IniSet(FK01.gstrMyPgIniFullPath, Name, "Inji_JisyaTantoNm", chkInjiTanNm.Checked ? "1" : "0");
                // Index i pairs each checkbox with its key in m_iniKeyInsatuOn.
                for (int i = 0; i < 2; i++) Com05.Com05_IniSet(FK01.gstrMyPgIniFullPath, Name, MDL_DL18_Main.m_iniKeyInsatuOn[i], m_chkInsatuOn[i].Checked ? "1" : "0");

                // The template is chosen per program name, e.g. program X uses
                // FkHb_ListFmtDL18_X.xlsx in gstrXlsDirNm.
                m_ExcelTemplateNm = "FkHb_ListFmtDL18_" + FK01.gstrPgNm + ".xlsx";
                // A non-zero result means the file was not found. The run stops before any detail
                // data is loaded.
                if (Com05.Com05_CheckFileExist(FK01.gstrXlsDirNm + @"\" + m_ExcelTemplateNm, false) != 0)
                {
                    strMsg = "デザインファイルがありません\r\n(" + FK01.gstrXlsDirNm + @"\" + m_ExcelTemplateNm + ")";
                    return;
                }
                // Loaded once, with an empty first argument, for both documents. A negative result
                // stops the run with strMsg.
                if (MDL_FK26_SEIQ.FK26_GetData_Meisai("", MDL_DL18_Main.m_Joken.SimeYmd, ref strMsg) < 0) return;

                for (int i = 0; i < 2; i++)
                {
                    if (!m_chkInsatuOn[i].Checked) continue;
                    m_nowDocNm = C_DOC_NM[i];
                    // Clone copies only the schema. The checked rows are imported again for each
                    // document, so the copy starts from the same rows as the original.
                    MDL_DL18_001.m_dtPrintOn = MDL_DL18_001.m_dtSeqsk.Clone();
                    foreach (DataRow dr in lstOn) MDL_DL18_001.m_dtPrintOn.ImportRow(dr);
                    // A negative result skips any remaining document; the message comes back
                    // through strMsg.
                    if (PrintData(ref strMsg) < 0) return;

                    using (var frm = new FRM_COM01_Preview(m_nowDocNm, FK01.gstrMyTmpDirNm + @"\" + m_nowDocNm, "", true))
                    {
                        frm.SetDocument(XlsxReport1.GetDocument(m_nowDocNm));
                        // With preview off the document goes straight to the printer without a
                        // dialog.
                        if (chkPreview.Checked) frm.ShowDialog(this); else frm.PrintDirect();
                    }
                }
            }
            catch (Exception ex)
            {
                strMsg = ex.Message + "\r\n\r\n" + new StackTrace().GetFrame(0).GetMethod().Name;
            }
            finally
            {
                // Any processing window left open in m_frmSyori is closed and cleared here, on
                // success or failure.
                if (MDL_DL18_Main.m_frmSyori != null)
                {
                    MDL_DL18_Main.m_frmSyori.Close();
                    MDL_DL18_Main.m_frmSyori = null;
                }
                Enabled = true;
                Cursor = Cursors.Default;
                if (strMsg != "") MessageBox.Show(strMsg, C_XLS_SHEET_NM_SEI, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }
        }

        /// <summary>
        /// 新しい頁。内訳は頁の見出しを書く。鑑は PI_Kbn = 0 が請求先の 1 頁目 (見出しと金額、入金明細、現場ごとの合計、
        /// 税率ごとの売上を書く)、1 が続きの頁。0 = 正常、-255 = エラー
        /// </summary>
        private int MakeNewPage(topPageType PI_Type, int PI_Kbn)
        {
            string strMsg = "";
            try
            {
                // This branch ignores PI_Kbn; every 内訳 page gets the same header plus the customer
                // name.
                if (PI_Type == topPageType.Utiwake)
                {
                    XlsxReport1.Page.Start(C_XLS_SHEET_NM_UTI, "1");
                    m_design_meisaiCnt = C_DSN_MEISAI_CNT_UTI;
                    // SetPageTop resets cy and meisaiCnt, so detail rows restart at the top of the
                    // new sheet page.
                    if (SetPageTop() < 0) return -255;
                    XlsxReport1.Cell("**得意先名").Value = "【" + m_SeiqNow.mstTokskNm + "】";
                    return 0;
                }
                // A continuation 鑑 page gets only the header, and pageNo keeps counting.
                if (PI_Kbn != 0) return MakeNewPage_Kagami();

                // Reset so that SetPageTop numbers each billing target's first page as 1.
                m_SeiqNow.pageNo = 0;
                if (MakeNewPage_Kagami() < 0) return -255;
                XlsxReport1.Cell("**前回請求額").Value = m_drSeqsk["ZENZAN"];
                XlsxReport1.Cell("**御入金額").Value = m_drSeqsk["NYU_KIN"];
                XlsxReport1.Cell("**調整額").Value = m_drSeqsk["NYU_TYOSEI"];
                XlsxReport1.Cell("**差引繰越額").Value = m_drSeqsk["KURIKOSI"];
                // The pre-tax amount is derived from the row. For example, URI_KIN 11000 and
                // IKKATUZEI 1000 write 10000.
                XlsxReport1.Cell("**御買上額税抜").Value = Convert.ToDecimal(m_drSeqsk["URI_KIN"]) - Convert.ToDecimal(m_drSeqsk["IKKATUZEI"]);
                XlsxReport1.Cell("**消費税").Value = m_drSeqsk["IKKATUZEI"];
                XlsxReport1.Cell("**今回御買上額").Value = m_drSeqsk["URI_KIN"];
                XlsxReport1.Cell("**今回御請求額").Value = m_drSeqsk["KONZAN"];

                // Each 売上 row of this target is added to the per-rate totals. The code goes
                // through Com06_ForSql before it is quoted in the Select filter.
                foreach (DataRow dr in MDL_FK26_SEIQ.m_dsFK26_Seqsyo.Tables["SeqUriage"].Select("SEQSK_CD = '" + Com06.Com06_ForSql(m_SeiqNow.SeqskCd, false) + "'"))
                    AddToTotalByZeirit(dr["KAZEI_CD"].ToString(), dr["KAZEI_RM"].ToString(), Convert.ToInt32(dr["ZEIRIT"]),
                                       Convert.ToDecimal(dr["KIN"]), Convert.ToDecimal(dr["ZEIOFF"]), Convert.ToDecimal(dr["IKKATUZEI"]));
                // The || short-circuits, so once one section fails the later ones are not written.
                if (MakeNewPage_Kagami_NyukinMei(ref strMsg) < 0 || MakeNewPage_Kagami_GenbaKei(ref strMsg) < 0 || Print_ZeiritGokei() < 0) return -255;
                return 0;
            }
            catch (Exception ex)
            {
                strMsg = ex.Message + "\r\n\r\n" + new StackTrace().GetFrame(0).GetMethod().Name;
                return -255;
            }
            finally
            {
                // Errors are shown here, so callers only receive -255 and show nothing further.
                if (strMsg != "") MessageBox.Show(strMsg, C_XLS_SHEET_NM_SEI, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }
        }

        /// <summary>鑑の新しい頁 (見出し)。0 = 正常、-255 = エラー</summary>
        private int MakeNewPage_Kagami()
        {
            XlsxReport1.Page.Start(C_XLS_SHEET_NM_SEI, "1");
            m_design_meisaiCnt = C_DSN_MEISAI_CNT_KAGAMI;
            if (SetPageTop() < 0) return -255;
            // The name parts are joined and trimmed, then the honorific is appended. For example,
            // "A", "" and "B" give "A B".
            XlsxReport1.Cell("**請求先名").Value = ((m_drSeqsk["SEQSK_NM1"] + " " + m_drSeqsk["SEQSK_NM2"]).Trim() + " " + m_drSeqsk["KEISYO_NM"]).Trim();
            XlsxReport1.Cell("**請求先住所").Value = ("〒" + m_drSeqsk["POST_NO"] + " " + m_drSeqsk["ADR1"] + m_drSeqsk["ADR2"]).Trim();
            // 担当 is printed only when the option is on and TAN_NM is not blank; otherwise the cell
            // is set to an empty string.
            XlsxReport1.Cell("**担当者").Value = MDL_DL18_Main.m_Joken.injiTokskTanNm && m_drSeqsk["TAN_NM"].ToString().Trim() != "" ? "担当：" + m_drSeqsk["TAN_NM"] : "";
            return 0;
        }

        // 頁の見出し (請求先、締日、会社名、頁)。行の位置を頁の最初に戻す
        private int SetPageTop()
        {
            // Incremented for every page started, 鑑 or 内訳, so both share one page sequence per
            // target.
            m_SeiqNow.pageNo++;
            m_SeiqNow.cy = 0;
            m_SeiqNow.meisaiCnt = 1;
            XlsxReport1.Cell("**請求先コード").Value = m_drSeqsk["SEQSK_CD"];
            XlsxReport1.Cell("**締日").Value = Com06.ToYMDFormat(MDL_DL18_Main.m_Joken.SimeYmd, Com06.FORMAT_DATE_TYPE.JP_MD) + "締切分";
            XlsxReport1.Cell("**自社名").Value = FK01.gstrKaiMei;
            XlsxReport1.Cell("**頁").Value = m_SeiqNow.pageNo;
            return 0;
        }

        /// <summary>合計請求書の新しい頁 (入金グループの見出し)。0 = 正常</summary>
        private int MakeNewPage_GokeiSeq(int PI_PageNo, ref DataRow[] PI_dr)
        {
            XlsxReport1.Page.Start(C_XLS_SHEET_NM_GOKEI, "1");
            // The heading comes from the first row, so PI_dr must hold at least one row.
            XlsxReport1.Cell("**入金グループ").Value = PI_dr[0]["NYUKIN_GRP_KBN"];
            XlsxReport1.Cell("**締日").Value = Com06.ToYMDFormat(MDL_DL18_Main.m_Joken.SimeYmd, Com06.FORMAT_DATE_TYPE.JP_MD) + "締切分";
            XlsxReport1.Cell("**自社名").Value = FK01.gstrKaiMei;
            XlsxReport1.Cell("**頁").Value = PI_PageNo;
            return 0;
        }

        // 内訳の明細行の改頁
        private int BreakUtiwake() =>
            m_SeiqNow.meisaiCnt == m_design_meisaiCnt + 1 ? MakeNewPage(topPageType.Utiwake, 0) : 0;

        /// <summary>リースの貸与の行 (品目の最初の行に品名と数量)。0 = 正常、-255 = エラー</summary>
        private int Print_MeisaiUriLease(ref DataRow PI_dr, ref MDL_FK26_SEIQ.typFk26HinKasiInfo PI_HinKasi)
        {
            // The break check comes before writing, so a row that would overflow lands on the new
            // page. BreakUtiwake uses the capacity of whichever page is open.
            if (BreakUtiwake() < 0) return -255;
            int cy = m_SeiqNow.cy;
            XlsxReport1.Cell("**明細_日付", 0, cy).Value = Com06.ToYMDFormat(PI_dr["SORT_YMD"].ToString(), Com06.FORMAT_DATE_TYPE.SLASH_MD);
            // The name and the four quantity columns are written only when HinNm is set. Later
            // rows of the same item show only date, period, count and amounts.
            if (PI_HinKasi.HinNm != null)
            {
                XlsxReport1.Cell("**明細_品名１", 0, cy).Value = PI_HinKasi.HinNm;
                XlsxReport1.Cell("**明細_前月", 0, cy).Value = PI_HinKasi.zenZanSur;
                XlsxReport1.Cell("**明細_出荷", 0, cy).Value = PI_HinKasi.kasiSur;
                XlsxReport1.Cell("**明細_返却", 0, cy).Value = PI_HinKasi.henkSur;
                XlsxReport1.Cell("**明細_次月", 0, cy).Value = PI_HinKasi.konZanSur;
            }
            XlsxReport1.Cell("**明細_期間", 0, cy).Value = Com06.ToYMDFormat(PI_dr["KIKAN_FROM"].ToString(), Com06.FORMAT_DATE_TYPE.SLASH_MD) + "～"
                                                          + Com06.ToYMDFormat(PI_dr["KIKAN_TO"].ToString(), Com06.FORMAT_DATE_TYPE.SLASH_MD);
            // Months are shown when TUKISU > 0, so 1.5 gives "1.5ヶ月". Otherwise NISSU is shown, so
            // 10.00 gives "10".
            XlsxReport1.Cell("**明細_日数", 0, cy).Value = Convert.ToDecimal(PI_dr["TUKISU"]) > 0 ? Convert.ToDecimal(PI_dr["TUKISU"]).ToString("0.##") + "ヶ月"
                                                                                                : Convert.ToDecimal(PI_dr["NISSU"]).ToString("0.##");
            return Print_MeisaiKin(PI_dr, "**明細_単価", "**明細_金額");
        }

        /// <summary>リースのシステム使用料 (基本料) の行。0 = 正常、-255 = エラー</summary>
        private int Print_MeisaiUriSystemUse(ref DataRow PI_dr)
        {
            if (BreakUtiwake() < 0) return -255;
            // Indented with a full-width space so the usage fee reads as a sub-line under the
            // item.
            XlsxReport1.Cell("**明細_品名１", 0, m_SeiqNow.cy).Value = "　" + PI_dr["HIN_NM1"];
            return Print_MeisaiKin(PI_dr, "**明細_基本料単価", "**明細_基本料金額");
        }

        /// <summary>販売・整備の行。0 = 正常、-255 = エラー</summary>
        private int Print_MeisaiUriNormal(ref DataRow PI_dr)
        {
            if (BreakUtiwake() < 0) return -255;
            int cy = m_SeiqNow.cy;
            XlsxReport1.Cell("**明細_日付", 0, cy).Value = Com06.ToYMDFormat(PI_dr["SORT_YMD"].ToString(), Com06.FORMAT_DATE_TYPE.SLASH_MD);
            XlsxReport1.Cell("**明細_品名１", 0, cy).Value = (PI_dr["HIN_NM1"] + " " + PI_dr["KIKAKU"] + " " + PI_dr["Kensyu_HIN_NM"] + " " + PI_dr["Kensyu_KIKAKU"]).Trim();
            return Print_MeisaiKin(PI_dr, "**明細_単価", "**明細_金額");
        }

        // 行の数量・単価・金額 (税抜)・備考を書いて次の行へ
        private int Print_MeisaiKin(DataRow PI_dr, string PI_TankaNm, string PI_KinNm)
        {
            int cy = m_SeiqNow.cy;
            // The quantity keeps up to three decimals with separators. For example, 1234.5 gives
            // "1,234.5".
            XlsxReport1.Cell("**明細_数量", 0, cy).Value = Convert.ToDecimal(PI_dr["SUR"]).ToString("#,##0.###");
            // Trailing zeros are dropped before ToCurrency. For example, 100.50 becomes "100.5".
            XlsxReport1.Cell(PI_TankaNm, 0, cy).Value = Com06.ToCurrency(Convert.ToDecimal(PI_dr["TANKA"]).ToString("0.##"));
            XlsxReport1.Cell(PI_KinNm, 0, cy).Value = Com06.ToCurrency(PI_dr["ZEIOFF"]);
            XlsxReport1.Cell("**明細_備考", 0, cy).Value = PI_dr["BIKOU"].ToString();
            // Moves to the next row. The next writer's BreakUtiwake call checks the new count
            // before anything is written.
            m_SeiqNow.MeisaiCountUp();
            return 0;
        }
    }
}
