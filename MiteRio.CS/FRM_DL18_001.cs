/*
 * Prints billing documents through the XlsxReport1 cell report. PrintData walks the billing
 * customers in m_dtPrintOn. For each one it either hands a payment group to Print_GokeiSeq or
 * prints the single billing customer with Print_OneSeqsk. Print_OneSeqsk loads that customer's
 * sales rows and has SetTokskGenbaInfo split them into customers and sites with their totals. It
 * then prints a cover (Kagami) page and, per site, the lease, sales and maintenance details
 * through Print_OneGenba_Uriage. The two MakeNewPage_Kagami_* methods write payment lines and the
 * customer and site breakdown onto cover pages. All of this shares the m_SeiqNow state and the
 * report object, and each method returns 0 on success and -255 on failure.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Collections.Generic;
using System.Data;
using System.Diagnostics;
using System.Windows.Forms;

namespace MiteRio
{
    public partial class FRM_DL18_001 : FRM_COM01_001
    {
        /// <summary>
        /// Returns 0 only when every selected billing customer printed and the report closed;
        /// otherwise returns -255, with PO_ErrMsg holding the cancel message or the exception text.
        /// </summary>
        protected int PrintData(ref string PO_ErrMsg)
        {
            int functionReturnValue = -255;
            string gr_kbn = "";

            try
            {
                PO_ErrMsg = "";
                Form frmSelf = this;
                // Opens the progress form that the loop counts up and checks for cancellation; it
                // is closed only on the success path further down.
                MDL_DL18_Main.m_frmSyori = new FRM_COM09_001(ref frmSelf, true, new[] { "データ出力中" });
                // Passes the progress form the total row count of m_dtPrintOn, including rows
                // whose Sumi flag is already 1 and are skipped below.
                MDL_DL18_Main.m_frmSyori.SetBarValue(MDL_DL18_001.m_dtPrintOn.Rows.Count, 0, 0);

                AdvanceSoftware.VBReport8.CellReport rpt = XlsxReport1;
                // The template is looked up under the shared spreadsheet directory, so that
                // directory and m_ExcelTemplateNm must be set before printing.
                rpt.FileName = FK01.gstrXlsDirNm + @"\" + m_ExcelTemplateNm;
                rpt.Report.Start(m_nowDocNm);
                rpt.Report.File();
                // Embeds these fonts so that PDF output renders without relying on the fonts
                // installed on the viewer's machine.
                rpt.PDF.EmbedFonts = new[] { "メイリオ", "ＭＳ 明朝", "ＭＳ Ｐゴシック" };

                DataRow[] drow;
                // Sort 0 orders billing customers by code. Any other value orders them by the
                // SEQSK_KM column first and uses the code to break ties.
                if ((int)MDL_DL18_Main.m_Joken.Sort == 0)
                {
                    drow = MDL_DL18_001.m_dtPrintOn.Select("", "SEQSK_CD ASC");
                }
                else
                {
                    drow = MDL_DL18_001.m_dtPrintOn.Select("", "SEQSK_KM ASC, SEQSK_CD ASC");
                }

                for (int i = 0; i <= drow.Length - 1; i++)
                {
                    m_drSeqsk = drow[i];
                    // Rows whose Sumi flag is 1 are treated as already printed and skipped. Rows
                    // printed singly get the flag set below, so they are never output twice.
                    if (Conversions.ToInteger(m_drSeqsk["Sumi"]) != 1)
                    {
                        bool grpPrinted = false;

                        // Group printing applies only when the combined-invoice option is on and
                        // the row has a non-blank NYUKIN_GRP_KBN. The group is considered only
                        // when that key differs from the previous row's key, which gr_kbn keeps.
                        if (MDL_DL18_Main.m_Joken.chkGokeiSeiqsyo)
                        {
                            if (Operators.CompareString(Conversions.ToString(m_drSeqsk["NYUKIN_GRP_KBN"]).Trim(), "", false) != 0)
                            {
                                if (Operators.CompareString(gr_kbn, Conversions.ToString(m_drSeqsk["NYUKIN_GRP_KBN"]).Trim(), false) != 0)
                                {
                                    // Collects every still-unprinted row sharing this group key,
                                    // whatever its position in the sort order. The key is passed
                                    // through Com06_ForSql before being embedded in the filter
                                    // string.
                                    DataRow[] drAllGrp = MDL_DL18_001.m_dtPrintOn.Select("Sumi = 0 AND NYUKIN_GRP_KBN ='" + Com06.Com06_ForSql(Conversions.ToString(m_drSeqsk["NYUKIN_GRP_KBN"]).Trim(), false) + "'", "SEQSK_CD ASC");
                                    // A group with a single unprinted member falls through to
                                    // normal single printing. Example: keys X, X give two rows, so
                                    // Print_GokeiSeq runs on the first X row. At the second X row
                                    // gr_kbn already equals X, so that row prints singly unless
                                    // its Sumi flag is 1 by then.
                                    if (drAllGrp.Length > 1)
                                    {
                                        if (Print_GokeiSeq(Conversions.ToString(m_drSeqsk["NYUKIN_GRP_KBN"]).Trim(), ref drAllGrp) < 0)
                                        {
                                            return functionReturnValue;
                                        }

                                        grpPrinted = true;
                                    }
                                }
                            }
                        }

                        // Only this path marks the row done, advances the progress bar and checks
                        // for cancellation; a group handed to Print_GokeiSeq does none of these
                        // here.
                        if (!grpPrinted)
                        {
                            if (Print_OneSeqsk() < 0)
                            {
                                return functionReturnValue;
                            }

                            m_drSeqsk["Sumi"] = 1;
                            MDL_DL18_Main.m_frmSyori.CountUp();
                            // Lets the progress form process pending messages so a click on its
                            // cancel button is seen before the next customer.
                            Application.DoEvents();

                            if (MDL_DL18_Main.m_frmSyori.CancelClicked)
                            {
                                PO_ErrMsg = "処理を中止しました。";
                                return functionReturnValue;
                            }
                        }
                    }

                    // Runs for every row, including skipped ones, so gr_kbn always holds the key
                    // of the row just visited.
                    gr_kbn = Conversions.ToString(m_drSeqsk["NYUKIN_GRP_KBN"]).Trim();
                }  // For i

                rpt.Report.End();
                rpt = null;

                // Errors from bringing the window to the front or closing the progress form are
                // discarded, so they cannot turn a finished print into a failure.
                try
                {
                    IntPtr myHwnd = Handle;
                    FK01.FK01_FncToTopGamen(ref myHwnd, ref PO_ErrMsg);
                    MDL_DL18_Main.m_frmSyori.Close();
                    MDL_DL18_Main.m_frmSyori = null;
                }
                catch (Exception ex)
                {
                    ProjectData.SetProjectError(ex);
                    Exception exForMyErr = ex;
                    ProjectData.ClearProjectError();
                }

                functionReturnValue = 0;
            }
            catch (Exception ex)
            {
                // Builds the error text from the exception message plus the class and method name
                // of frame 0, which is this method.
                ProjectData.SetProjectError(ex);
                Exception exForMyErr = ex;
                {
                    var trace = new StackTrace();
                    StackFrame sf = trace.GetFrame(0);
                    PO_ErrMsg = exForMyErr.Message + "\r\n\r\n" + sf.GetMethod().ReflectedType.ToString() + "\r\n" + sf.GetMethod().Name;
                }

                ProjectData.ClearProjectError();
            }
            finally
            {
                // Both calls run on every exit path, including after a successful Report.End
                // above. Each has its own try so that an exception from one is discarded and does
                // not skip the other.
                try
                {
                    XlsxReport1.Page.End();
                }
                catch (Exception ex)
                {
                    ProjectData.SetProjectError(ex);
                    Exception exForMyErr = ex;
                    ProjectData.ClearProjectError();
                }

                try
                {
                    XlsxReport1.Report.End();
                }
                catch (Exception ex)
                {
                    ProjectData.SetProjectError(ex);
                    Exception exForMyErr1 = ex;
                    ProjectData.ClearProjectError();
                }
            }

            return functionReturnValue;
        }

        /// <summary>
        /// Prints everything for the billing customer in m_drSeqsk: cover page, then per customer
        /// and site the detail blocks and totals. Failures with an error message are shown in a
        /// message box here, so callers only see -255.
        /// </summary>
        private int Print_OneSeqsk()
        {
            string wPO_ErrMsg = "";
            int functionReturnValue = -255;

            try
            {

                AdvanceSoftware.VBReport8.CellReport rpt = XlsxReport1;

                //・得意先請求明細クリア
                m_SeiqNow.Initialize();

                //・請求先検索
                m_SeiqNow.SeqskCd = Conversions.ToString(m_drSeqsk["SEQSK_CD"]);
                // Looks up the billing customer master; its tax processing flag, taken from
                // FK02.gusrFK02_Seqsk, later decides how tax columns are shown.
                FK02.FK02_Search_Seqsk(m_SeiqNow.SeqskCd, false, FK02.FK02Siyokbn.SiyoAll, "");
                m_SeiqNow.tokskTaxProcFl = FK02.gusrFK02_Seqsk.TAX_PROC_FL;

                //・得意先の請求情報取得(請求先単位）
                {
                    // The TOKSK_CD then GENBA_CD order is required. SetTokskGenbaInfo detects a
                    // new customer or site only by comparing each row with the previous one.
                    DataRow[] drUri = MDL_FK26_SEIQ.m_dsFK26_Seqsyo.Tables["SeqUriage"].Select("SEQSK_CD = '" + Conversions.ToString(m_drSeqsk["SEQSK_CD"]) + "'", "TOKSK_CD ASC, GENBA_CD ASC");

                    // 得意先現場構成を作成
                    if (SetTokskGenbaInfo(ref drUri, ref wPO_ErrMsg) < 0)
                    {
                        return functionReturnValue;
                    }

                    // 鏡の作成
                    if (MakeNewPage(topPageType.Kagami, 0) < 0)
                    {
                        return functionReturnValue;
                    }
                }

                for (int iTok = 0, loopTo = m_SeiqNow.List_UriToksk.Count - 1; iTok <= loopTo; iTok++)
                {
                    m_SeiqNow.TokskCd = m_SeiqNow.List_UriToksk[iTok].TokskCd.Trim();
                    m_SeiqNow.mstTokskNm = m_SeiqNow.List_UriToksk[iTok].TokskNm.Trim();

                    for (int iGen = 0, loopTo1 = m_SeiqNow.List_UriToksk[iTok].List_GenbaCd.Count - 1; iGen <= loopTo1; iGen++)
                    {
                        m_SeiqNow.GenbaCd = m_SeiqNow.List_UriToksk[iTok].List_GenbaCd[iGen].Trim();
                        m_SeiqNow.mstGenbaNm = m_SeiqNow.List_UriToksk[iTok].List_GenbaNm[iGen].Trim();

                        // With genbaBetu set, every site starts on its own breakdown page;
                        // otherwise only the first site of each customer does, and later sites
                        // continue on the same page.
                        if (MDL_DL18_Main.m_Joken.genbaBetu || iGen == 0)
                        {
                            // 内訳頭紙作成
                            if (MakeNewPage(topPageType.Utiwake, 0) < 0)
                            {
                                return functionReturnValue;
                            }
                        }
                        if (Print_MeisaiGenbaTop() < 0)
                        {
                            return functionReturnValue;
                        }

                        // リース料
                        if (Print_OneGenba_Uriage(MDL_FK26_SEIQ.enmFk26UriKbn.Lease) < 0)
                        {
                            return functionReturnValue;
                        }

                        // 売上
                        if (Print_OneGenba_Uriage(MDL_FK26_SEIQ.enmFk26UriKbn.Hanbai) < 0)
                        {
                            return functionReturnValue;
                        }

                        // 整備・保管及び作業費
                        if (Print_OneGenba_Uriage(MDL_FK26_SEIQ.enmFk26UriKbn.Seibi) < 0)
                        {
                            return functionReturnValue;
                        }

                        if (Print_MeisaiGenbaGokei() < 0)
                        {
                            return functionReturnValue;
                        }
                    }

                    // 得意先作業中合計
                    if (m_SeiqNow.List_UriToksk.Count > 1)
                    {
                        if (Print_MeisaiTokskGokei() < 0)
                        {
                            return functionReturnValue;
                        }
                    }
                }

                rpt.Page.End();
                rpt = null;
                functionReturnValue = 0;
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                Exception exForMyErr = ex;
                {
                    var trace = new StackTrace();
                    StackFrame sf = trace.GetFrame(0);
                    wPO_ErrMsg = exForMyErr.Message + "\r\n\r\n" + sf.GetMethod().ReflectedType.ToString() + "\r\n" + sf.GetMethod().Name;
                }

                ProjectData.ClearProjectError();
            }
            finally
            {
                // Only this method's own error text is shown; failures reported by called methods
                // through a negative return leave wPO_ErrMsg empty and show nothing here.
                if (Operators.CompareString(wPO_ErrMsg, "", false) != 0)
                {
                    MessageBox.Show(wPO_ErrMsg, C_XLS_SHEET_NM_SEI, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                }
            }

            return functionReturnValue;
        }

        /// <summary>
        /// Turns the sorted sales rows into a list of customers, each with its distinct sites and
        /// per-site tax-excluded and tax sums. Those sums are rolled up into customer totals and
        /// then billing-customer totals. An empty array leaves the list untouched and returns 0.
        /// </summary>
        private int SetTokskGenbaInfo(ref DataRow[] PI_drUri, ref string PO_ErrMsg)
        {
            int functionReturnValue = -255;

            try
            {
                PO_ErrMsg = "";

                m_TotalByZeirit.Clear();

                if (PI_drUri.Length > 0)
                {
                    var SubToksk = new typSubTokskInfo();
                    DataRow drGenba = null;

                    for (int i = 0, loopTo = PI_drUri.Length - 1; i <= loopTo; i++)
                    {
                        var drUri = PI_drUri[i];

                        // A new customer starts on the first row or when TOKSK_CD changes from the
                        // previous row. The customer built so far is appended first, unless its
                        // code is still empty.
                        if (i == 0 || Operators.CompareString(Conversions.ToString(PI_drUri[i - 1]["TOKSK_CD"]), Conversions.ToString(drUri["TOKSK_CD"]), false) != 0)
                        {
                            if (Operators.CompareString(SubToksk.TokskCd, "", false) != 0)
                            {
                                m_SeiqNow.List_UriToksk.Add(SubToksk);
                            }

                            SubToksk = new typSubTokskInfo();
                            SubToksk.Initialize();
                            SubToksk.TokskCd = Conversions.ToString(drUri["TOKSK_CD"]).Trim();
                            SubToksk.TokskNm = Conversions.ToString(drUri["TOKSK_MST_NM12"]).Trim();
                            drGenba = null;

                            SubToksk.List_GenbaCd.Add(Conversions.ToString(drUri["GENBA_CD"]).Trim());
                            SubToksk.List_GenbaNm.Add(Conversions.ToString(drUri["GENBA_MST_NM12"]).Trim());
                            // Remembers the row whose site was last recorded, so following rows
                            // with the same GENBA_CD add no duplicate site. Example: rows
                            // (T1,G1),(T1,G1),(T1,G2),(T2,G1) give T1 with sites G1, G2 and T2
                            // with site G1.
                            drGenba = drUri;
                        }
                        else if (drGenba is null || Operators.CompareString(Conversions.ToString(drGenba["GENBA_CD"]), Conversions.ToString(drUri["GENBA_CD"]), false) != 0)
                        {
                            SubToksk.List_GenbaCd.Add(Conversions.ToString(drUri["GENBA_CD"]));
                            SubToksk.List_GenbaNm.Add(Conversions.ToString(drUri["GENBA_MST_NM12"]));
                            drGenba = drUri;
                        }
                    }

                    // Appends the last customer, which the loop only stores when the next customer
                    // begins.
                    if (Operators.CompareString(SubToksk.TokskCd, "", false) != 0)
                    {
                        m_SeiqNow.List_UriToksk.Add(SubToksk);
                    }

                    // 現場合計の算出
                    for (int it = 0, loopTo1 = m_SeiqNow.List_UriToksk.Count - 1; it <= loopTo1; it++)
                    {
                        // Each element is copied into a local, updated and written back at the
                        // end. This keeps the change whether the element type is a value type or a
                        // reference type.
                        var SubToksk2 = m_SeiqNow.List_UriToksk[it];

                        for (int ig = 0, loopTo2 = SubToksk2.List_GenbaCd.Count - 1; ig <= loopTo2; ig++)
                        {
                            decimal dWkNuki = 0m;
                            decimal dWkZei = 0m;
                            {
                                // Sums every sales row of this billing customer, customer and
                                // site, whatever the category or line type. Example: rows with
                                // ZEIOFF 1000 and 500 and IKKATUZEI 100 and 50 give a site pair of
                                // 1500 and 150.
                                var drGenbaUri = MDL_FK26_SEIQ.m_dsFK26_Seqsyo.Tables["SeqUriage"].Select("SEQSK_CD = '" + m_SeiqNow.SeqskCd + "'" + " AND TOKSK_CD = '" + SubToksk2.TokskCd + "'" + " AND GENBA_CD = '" + SubToksk2.List_GenbaCd[ig] + "'");
                                for (int i = 0, loopTo3 = drGenbaUri.Length - 1; i <= loopTo3; i++)
                                {
                                    dWkNuki = decimal.Add(dWkNuki, Conversions.ToDecimal(drGenbaUri[i]["ZEIOFF"]));
                                    dWkZei = decimal.Add(dWkZei, Conversions.ToDecimal(drGenbaUri[i]["IKKATUZEI"]));
                                }
                            }
                            // The per-site sums are appended in the same order as List_GenbaCd, so
                            // index ig in these lists and in the site code and name lists refers
                            // to one site.
                            SubToksk2.List_GenbaZeioff.Add(dWkNuki);
                            SubToksk2.List_GenbaZei.Add(dWkZei);
                            SubToksk2.keiNuki += dWkNuki;
                            SubToksk2.keiZei += dWkZei;
                        }

                        m_SeiqNow.List_UriToksk[it] = SubToksk2;
                        // Billing-customer totals are the sum of all customer totals. The cover
                        // breakdown uses seqskKeiZei to decide whether tax is shown when the tax
                        // flag is not GyoSoto.
                        m_SeiqNow.seqskKeiNuki += SubToksk2.keiNuki;
                        m_SeiqNow.seqskKeiZei += SubToksk2.keiZei;
                    }
                }

                functionReturnValue = 0;
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                Exception exForMyErr = ex;
                {
                    var trace = new StackTrace();
                    StackFrame sf = trace.GetFrame(0);
                    PO_ErrMsg = exForMyErr.Message + "\r\n\r\n" + sf.GetMethod().ReflectedType.ToString() + "\r\n" + sf.GetMethod().Name;
                }

                ProjectData.ClearProjectError();
            }

            return functionReturnValue;
        }

        /// <summary>
        /// Prints one category of detail lines for the current customer and site in m_SeiqNow, then
        /// its subtotal line. Every row's amounts are added to the running customer and site
        /// totals.
        /// </summary>
        private int Print_OneGenba_Uriage(MDL_FK26_SEIQ.enmFk26UriKbn PI_uriKbn)
        {
            DataRow[] drUri = null;

            string wPO_ErrMsg = "";
            int functionReturnValue = -255;

            var arHinKasiAll = new List<MDL_FK26_SEIQ.typFk26HinKasiInfo>();

            decimal dwLeaOffAmt = 0;
            decimal dwLeaZeiAmt = 0;
            decimal dwOthOffAmt = 0;
            decimal dwOthZeiAmt = 0;

            try
            {
                switch (PI_uriKbn)
                {
                    case MDL_FK26_SEIQ.enmFk26UriKbn.Lease:
                        {
                            // Lease rows are grouped by HIN_SUM_KEY so that rows of one item are
                            // adjacent. This lets the loop below fetch item information once per
                            // run of equal keys.
                            drUri = MDL_FK26_SEIQ.m_dsFK26_Seqsyo.Tables["SeqUriage"].Select("TOKSK_CD = '" + m_SeiqNow.TokskCd + "'" + " AND GENBA_CD = '" + m_SeiqNow.GenbaCd + "' " + "AND URI_KBN = " + Conversions.ToString((int)MDL_FK26_SEIQ.enmFk26UriKbn.Lease) + " ", "HIN_SUM_KEY ASC, " + " SORT_YMD ASC, DATA_NO ASC, MEI_SEQ ASC, GYO_SYU_FL ASC");

                            // 品目単位に、該当する品名・貸与数量・貸出日・返却日の情報を作成する
                            arHinKasiAll.Clear();
                            // Builds, per item key, the summary that the first lease line of each
                            // item receives.
                            if (MDL_FK26_SEIQ.MakeHinKasiList(ref drUri, ref arHinKasiAll, ref wPO_ErrMsg) < 0)
                            {
                                return functionReturnValue;
                            }

                            break;
                        }

                    // Maintenance rows and, through default, sales rows or any other category are
                    // ordered by date, data number and line number.
                    case MDL_FK26_SEIQ.enmFk26UriKbn.Seibi:
                        {
                            drUri = MDL_FK26_SEIQ.m_dsFK26_Seqsyo.Tables["SeqUriage"].Select("TOKSK_CD = '" + m_SeiqNow.TokskCd + "'" + " AND GENBA_CD = '" + m_SeiqNow.GenbaCd + "' " + "AND URI_KBN = " + Conversions.ToString((int)MDL_FK26_SEIQ.enmFk26UriKbn.Seibi) + " ", "SORT_YMD ASC, DATA_NO ASC, LINE_NO ASC");
                            break;
                        }

                    default:
                        {
                            drUri = MDL_FK26_SEIQ.m_dsFK26_Seqsyo.Tables["SeqUriage"].Select("TOKSK_CD = '" + m_SeiqNow.TokskCd + "'" + " AND GENBA_CD = '" + m_SeiqNow.GenbaCd + "' " + "AND URI_KBN = " + Conversions.ToString((int)MDL_FK26_SEIQ.enmFk26UriKbn.Hanbai) + " ", "SORT_YMD ASC, DATA_NO ASC, LINE_NO ASC");
                            break;
                        }
                }

                //----リース用 合計行の削除
                if (Print_MeisaiUriKbnGokei(PI_uriKbn, false, 0, 0) < 0)
                {
                    return functionReturnValue;
                }

                for (int i = 0, loopTo = drUri.Length - 1; i <= loopTo; i++)
                {
                    switch (PI_uriKbn)
                    {
                        case MDL_FK26_SEIQ.enmFk26UriKbn.Lease:
                            {
                                // GYO_SYU_FL 0 marks an ordinary lease line; any other value is
                                // printed as a system-use line.
                                if (Conversions.ToInteger(drUri[i]["GYO_SYU_FL"]) == 0)
                                {
                                    // 貸与の場合(同じ品目でかつ同じ数量の場合は１行にまとめる)
                                    var hinKasi = new MDL_FK26_SEIQ.typFk26HinKasiInfo();
                                    hinKasi.Initialize();
                                    // Only the first row of each run of equal HIN_SUM_KEY values
                                    // gets the matching item summary. Later rows in the run pass
                                    // an initialized, empty one. If no summary matches, Find
                                    // returns the type's default value.
                                    if (i == 0 || Operators.CompareString(Conversions.ToString(drUri[i - 1]["HIN_SUM_KEY"]).Trim(), Conversions.ToString(drUri[i]["HIN_SUM_KEY"]).Trim(), false) != 0)
                                    {
                                        string sumKey = Conversions.ToString(drUri[i]["HIN_SUM_KEY"]).Trim();
                                        hinKasi = arHinKasiAll.Find(delegate (MDL_FK26_SEIQ.typFk26HinKasiInfo aCriteria) { return Operators.CompareString(aCriteria.sumKey, sumKey, false) == 0; });
                                    }

                                    if (Print_MeisaiUriLease(ref drUri[i], ref hinKasi) < 0)
                                        return functionReturnValue;
                                }
                                else
                                {
                                    // システム使用料
                                    if (Print_MeisaiUriSystemUse(ref drUri[i]) < 0)
                                        return functionReturnValue;
                                }

                                break;
                            }

                        case MDL_FK26_SEIQ.enmFk26UriKbn.Seibi:
                            {
                                if (Print_MeisaiUriNormal(ref drUri[i]) < 0)
                                    return functionReturnValue;

                                break;
                            }

                        default:
                            {
                                if (Print_MeisaiUriNormal(ref drUri[i]) < 0)
                                    return functionReturnValue;

                                break;
                            }
                    }

                    // Flag-0 rows feed the main totals and flag-nonzero rows feed the _Kihon
                    // totals, for every category, not only lease. Example: flag-0 ZEIOFF 1000 and
                    // 500 plus a flag-1 row of 300 give dwLeaOffAmt 1500 and dwOthOffAmt 300.
                    if (Conversions.ToInteger(drUri[i]["GYO_SYU_FL"]) == 0)
                    {
                        m_SeiqNow.tokskKeiNuki += Conversions.ToDecimal(drUri[i]["ZEIOFF"]);
                        m_SeiqNow.tokskKeiZei += Conversions.ToDecimal(drUri[i]["IKKATUZEI"]);

                        m_SeiqNow.genbaKeiNuki += Conversions.ToDecimal(drUri[i]["ZEIOFF"]);
                        m_SeiqNow.genbaKeiZei += Conversions.ToDecimal(drUri[i]["IKKATUZEI"]);

                        dwLeaOffAmt += Conversions.ToDecimal(drUri[i]["ZEIOFF"]);
                        dwLeaZeiAmt += Conversions.ToDecimal(drUri[i]["IKKATUZEI"]);
                    }
                    else
                    {
                        m_SeiqNow.tokskKeiNuki_Kihon += Conversions.ToDecimal(drUri[i]["ZEIOFF"]);
                        m_SeiqNow.tokskKeiZei_Kihon += Conversions.ToDecimal(drUri[i]["IKKATUZEI"]);

                        m_SeiqNow.genbaKeiNuki_Kihon += Conversions.ToDecimal(drUri[i]["ZEIOFF"]);
                        m_SeiqNow.genbaKeiZei_Kihon += Conversions.ToDecimal(drUri[i]["IKKATUZEI"]);

                        dwOthOffAmt += Conversions.ToDecimal(drUri[i]["ZEIOFF"]);
                        dwOthZeiAmt += Conversions.ToDecimal(drUri[i]["IKKATUZEI"]);
                    }
                }

                // リース・その他 小計行の作成
                if (Print_MeisaiUriKbnGokei(PI_uriKbn, true, dwLeaOffAmt, dwOthOffAmt) < 0)
                {
                    return functionReturnValue;
                }

                functionReturnValue = 0;
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                Exception exForMyErr = ex;
                {
                    var trace = new StackTrace();
                    StackFrame sf = trace.GetFrame(0);
                    wPO_ErrMsg = exForMyErr.Message + "\r\n\r\n" + sf.GetMethod().ReflectedType.ToString() + "\r\n" + sf.GetMethod().Name;
                }

                ProjectData.ClearProjectError();
            }
            finally
            {
                if (Operators.CompareString(wPO_ErrMsg, "", false) != 0)
                {
                    MessageBox.Show(wPO_ErrMsg, C_XLS_SHEET_NM_SEI, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                }
            }

            return functionReturnValue;
        }

        /// <summary>
        /// Writes the billing customer's payment lines onto the cover page: header, one line per
        /// payment row, then a total. With no payment rows nothing is written and 0 is returned.
        /// Errors are only reported through PO_ErrMsg, not shown.
        /// </summary>
        private int MakeNewPage_Kagami_NyukinMei(ref string PO_ErrMsg)
        {
            int functionReturnValue = -255;
            PO_ErrMsg = "";

            try
            {
                var wObj = XlsxReport1;
                // 入金明細
                DataRow[] drNyukin = MDL_FK26_SEIQ.m_dsFK26_Seqsyo.Tables["SeqNyukin"].Select("SEQSK_CD = '" + m_SeiqNow.SeqskCd + "'", "SORT_YMD ASC, DEN_NO ASC, LINE_NO ASC");
                if (drNyukin.Length > 0)
                {
                    if (Print_MeisaiNyukinTop() < 0)
                    {
                        return functionReturnValue;
                    }

                    for (int i = 0, loopTo = drNyukin.Length - 1; i <= loopTo; i++)
                    {
                        // 次頁
                        if (m_SeiqNow.meisaiCnt != 1 && m_SeiqNow.meisaiCnt == m_design_meisaiCnt + 1)
                        {
                            if (MakeNewPage(topPageType.Kagami, 1) < 0)
                            {
                                return functionReturnValue;
                            }
                        }

                        // 入金明細
                        if (Print_MeisaiNyukin(ref drNyukin[i]) < 0)
                        {
                            return functionReturnValue;
                        }
                    }

                    if (Print_MeisaiNyukinGokei() < 0)
                    {
                        return functionReturnValue;
                    }
                }

                functionReturnValue = 0;
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                Exception exForMyErr = ex;
                {
                    var trace = new StackTrace();
                    StackFrame sf = trace.GetFrame(0);
                    PO_ErrMsg = exForMyErr.Message + "\r\n\r\n" + sf.GetMethod().ReflectedType.ToString() + "\r\n" + sf.GetMethod().Name;
                }

                ProjectData.ClearProjectError();
            }

            return functionReturnValue;
        }

        /// <summary>
        /// Writes the breakdown of the billing total onto cover pages: a note line, then, if there
        /// are several customers, a header per customer with its totals, followed by a total line
        /// per site. Before each line the counter is checked against the template line count, and
        /// MakeNewPage_Kagami is called when it has passed.
        /// </summary>
        private int MakeNewPage_Kagami_GenbaKei(ref string PO_ErrMsg)
        {
            int functionReturnValue = -255;
            PO_ErrMsg = "";

            try
            {
                var wObj = XlsxReport1;
                // 次頁
                if (m_SeiqNow.meisaiCnt == m_design_meisaiCnt + 1)
                {
                    if (MakeNewPage_Kagami() < 0)
                    {
                        return functionReturnValue;
                    }
                }

                // 現場（請求先）合計の作成
                if (m_SeiqNow.cy != 0)
                {
                    m_SeiqNow.MeisaiCountUp();

                    // 次頁
                    if (m_SeiqNow.meisaiCnt == m_design_meisaiCnt + 1)
                    {
                        if (MakeNewPage_Kagami() < 0)
                        {
                            return functionReturnValue;
                        }
                    }
                }

                // 現場構成が存在する場合
                if (m_SeiqNow.List_UriToksk.Count > 0)
                {
                    wObj.Cell("**現場内訳", 0, m_SeiqNow.cy).Value = "※現場毎の請求書は次頁以降に記載します。";
                }

                m_SeiqNow.MeisaiCountUp();

                // 次頁
                if (m_SeiqNow.meisaiCnt == m_design_meisaiCnt + 1)
                {
                    if (MakeNewPage_Kagami() < 0)
                    {
                        return functionReturnValue;
                    }
                }

                // 既に1行は作成されているので、その行にデータを表示させないため、行数を増やす
                if (m_SeiqNow.cy != 0)
                {
                    m_SeiqNow.MeisaiCountUp();
                }

                for (int it = 0, loopTo = m_SeiqNow.List_UriToksk.Count - 1; it <= loopTo; it++)
                {
                    var SubToksk2 = m_SeiqNow.List_UriToksk[it];

                    // 得意先の構成が存在する場合
                    if (m_SeiqNow.List_UriToksk.Count > 1)
                    {
                        if (it != 0)
                        {
                            m_SeiqNow.MeisaiCountUp();
                        }

                        // 次頁
                        if (m_SeiqNow.meisaiCnt == m_design_meisaiCnt + 1)
                        {
                            if (MakeNewPage_Kagami() < 0)
                            {
                                return functionReturnValue;
                            }
                        }

                        wObj.Cell("**現場内訳", 0, m_SeiqNow.cy).Value = "【" + SubToksk2.TokskNm + "】";
                        wObj.Cell("**現場税抜", 0, m_SeiqNow.cy).Attr.Format = "#,##0";
                        wObj.Cell("**現場税抜", 0, m_SeiqNow.cy).Value = SubToksk2.keiNuki;
                        // With GyoSoto the tax cell is always filled. Otherwise it is filled only
                        // when the billing customer's total tax is non-zero, so a tax-free invoice
                        // leaves it blank.
                        if (m_SeiqNow.tokskTaxProcFl == FKDef.genmTaxProcFl.GyoSoto)
                        {
                            wObj.Cell("**現場消費税", 0, m_SeiqNow.cy).Attr.Format = "#,##0";
                            wObj.Cell("**現場消費税", 0, m_SeiqNow.cy).Value = SubToksk2.keiZei;
                        }
                        else if (m_SeiqNow.seqskKeiZei != 0m)
                        {
                            wObj.Cell("**現場消費税", 0, m_SeiqNow.cy).Attr.Format = "#,##0";
                            wObj.Cell("**現場消費税", 0, m_SeiqNow.cy).Value = SubToksk2.keiZei;
                        }
                        wObj.Cell("**現場合計", 0, m_SeiqNow.cy).Attr.Format = "#,##0";
                        // The total includes tax under the same conditions as the tax cell.
                        // Example: not GyoSoto and seqskKeiZei 0 gives a total equal to keiNuki
                        // alone.
                        if (m_SeiqNow.tokskTaxProcFl == FKDef.genmTaxProcFl.GyoSoto || m_SeiqNow.seqskKeiZei != 0m)
                        {
                            wObj.Cell("**現場合計", 0, m_SeiqNow.cy).Value = SubToksk2.keiNuki + SubToksk2.keiZei;
                        }
                        else
                        {
                            wObj.Cell("**現場合計", 0, m_SeiqNow.cy).Value = SubToksk2.keiNuki;
                        }

                        m_SeiqNow.MeisaiCountUp();
                    }

                    // 現場の件数分の内訳を作成する
                    for (int ig = 0, loopTo1 = SubToksk2.List_GenbaCd.Count - 1; ig <= loopTo1; ig++)
                    {
                        // 次頁
                        if (m_SeiqNow.meisaiCnt == m_design_meisaiCnt + 1)
                        {
                            if (MakeNewPage_Kagami() < 0)
                            {
                                return functionReturnValue;
                            }
                        }
                        // A site with a blank name is labelled as having no site specified instead
                        // of showing an empty name.
                        if (Operators.CompareString(SubToksk2.List_GenbaNm[ig].Trim(), "", false) == 0)
                        {
                            wObj.Cell("**現場内訳", 0, m_SeiqNow.cy).Value = "< (現場指定なし) 合計 >";
                        }
                        else
                        {
                            wObj.Cell("**現場内訳", 0, m_SeiqNow.cy).Value = "<" + SubToksk2.List_GenbaNm[ig] + " 合計 >";
                        }

                        wObj.Cell("**現場税抜", 0, m_SeiqNow.cy).Attr.Format = "#,##0";
                        wObj.Cell("**現場税抜", 0, m_SeiqNow.cy).Value = SubToksk2.List_GenbaZeioff[ig];
                        if (m_SeiqNow.tokskTaxProcFl == FKDef.genmTaxProcFl.GyoSoto)
                        {
                            wObj.Cell("**現場消費税", 0, m_SeiqNow.cy).Attr.Format = "#,##0";
                            wObj.Cell("**現場消費税", 0, m_SeiqNow.cy).Value = SubToksk2.List_GenbaZei[ig];
                        }
                        else if (SubToksk2.List_GenbaZei[ig] != 0m)
                        {
                            wObj.Cell("**現場消費税", 0, m_SeiqNow.cy).Attr.Format = "#,##0";
                            wObj.Cell("**現場消費税", 0, m_SeiqNow.cy).Value = SubToksk2.List_GenbaZei[ig];
                        }
                        wObj.Cell("**現場合計", 0, m_SeiqNow.cy).Attr.Format = "#,##0";
                        if (m_SeiqNow.tokskTaxProcFl == FKDef.genmTaxProcFl.GyoSoto || m_SeiqNow.seqskKeiZei != 0m)
                        {
                            wObj.Cell("**現場合計", 0, m_SeiqNow.cy).Value = SubToksk2.List_GenbaZeioff[ig] + SubToksk2.List_GenbaZei[ig];
                        }
                        else
                        {
                            wObj.Cell("**現場合計", 0, m_SeiqNow.cy).Value = SubToksk2.List_GenbaZeioff[ig];
                        }

                        m_SeiqNow.MeisaiCountUp();

                    }
                }

                wObj = null;
                functionReturnValue = 0;
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                Exception exForMyErr = ex;
                {
                    var trace = new StackTrace();
                    StackFrame sf = trace.GetFrame(0);
                    PO_ErrMsg = exForMyErr.Message + "\r\n\r\n" + sf.GetMethod().ReflectedType.ToString() + "\r\n" + sf.GetMethod().Name;
                }

                ProjectData.ClearProjectError();
            }

            return functionReturnValue;
        }
    }
}
