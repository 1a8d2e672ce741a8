/*
 * Fills an Excel invoice report one row at a time. It writes deposit lines and their total, site
 * and customer headings and totals, sales-category headings and totals, one line per tax rate, and
 * a customer summary list followed by one printout per billing customer. The print methods share
 * m_SeiqNow: its row offset cy places every cell, and its meisaiCnt is compared with the design
 * row count to decide when MakeNewPage must start a fresh Kagami or Utiwake page. The deposit,
 * site and customer total methods write their running sums and then zero them, so each must run
 * after its group's detail rows and before the next group starts. Each print method returns 0 on
 * success, or -255 after a failed page break or an exception, and shows any exception in its own
 * message box. ReadIni restores the sort order, the name-printing flag and the two print-on
 * checkboxes from the program's INI file.
 */
using System;
using System.Data;
using System.Diagnostics;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using AdvanceSoftware.Hobiken;

namespace MiteRio
{
	public partial class FRM_DL18_001 : FRM_COM01_001
    {
                #region 伝票印刷 - 入金 ＥＸＣＥＬパス

            #region Print_MeisaiNyukin

                /// <summary>
                /// 明細の印刷（入金）
                /// </summary>

                private int Print_MeisaiNyukin(ref DataRow PI_dr) 
                {
                // strMsg is filled only by the catch block, and the finally block shows a message
                // only when it is non-empty, so the method reports its own exceptions and the
                // caller only sees the return code.
                string strMsg = "";
                // -255 is the failure code; it is returned unless every step completes and
                // replaces it with 0.
                int intRtn = -255;

                    
                    try 
                {
                        
                        #region Excel明細に出力


                        //現場コードには日付を表示
            XlsxReport1.Cell("**現場コード",0, m_SeiqNow.cy).Value = Com06.ToYMDFormat(PI_dr["SORT_YMD"].ToString(), Com06.FORMAT_DATE_TYPE.DOT_MD );

						// Adding an object to a string uses the object's ToString, so a DBNull
						// column adds an empty string; the two texts are joined with one space.
						XlsxReport1.Cell("**現場内訳",0, m_SeiqNow.cy).Value = PI_dr["DENKU_RM"] + " " + PI_dr["KOZA_NM"];


						// KIN is turned into text and formatted as currency for the pre-tax
						// column; the same raw value is added to NyukinKei below.
						XlsxReport1.Cell("**現場税抜",0, m_SeiqNow.cy).Value = Com06.ToCurrency(Conversions.ToString(PI_dr["KIN"]));
						// BIKOU goes into the remarks column as plain text.
						XlsxReport1.Cell("**鑑備考",0, m_SeiqNow.cy).Value = PI_dr["BIKOU"].ToString();

                        //入金合計を計算
                        m_SeiqNow.NyukinKei += Conversions.ToDecimal(PI_dr["KIN"]);

                        // The row state moves on only after all four cells are written, so they
                        // share row cy. This method has no page-break test of its own. NyukinKei
                        // keeps growing until Print_MeisaiNyukinGokei prints and zeroes it; for
                        // example, rows with KIN 1000 and 2500 leave 3500.
                        m_SeiqNow.MeisaiCountUp();


                        #endregion

                        intRtn = 0;

                    
                    } 
                    catch (Exception ex) 
                {
                        // Frame 0 of a new StackTrace is this method, so the message ends with the
                        // form's type name and this method's name.
                        strMsg = ex.Message + "\r\n\r\n" + (new StackTrace()).GetFrame(0).GetMethod().ReflectedType.ToString() + "\r\n" + (new StackTrace()).GetFrame(0).GetMethod().Name;
                    
                    } 
                    finally
                {
                    if (strMsg != "")
                    {
                        // The caption is the invoice sheet-name constant, the same one used by
                        // every method in this file.
                        MessageBox.Show(strMsg, FRM_DL18_001.C_XLS_SHEET_NM_SEI, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                    }
                    }
                
                    return intRtn;
            }

                #endregion

                #region Print_MeisaiNyukinTop


                /// <summary>
                /// 入金の最初の明細を印刷
                /// </summary>

                private int Print_MeisaiNyukinTop() 
                {
                    string strMsg = "";
                    int intRtn = -255;


                    try 
                    {

                        #region Excel明細に出力


                        //改ページ処理
                        if (m_SeiqNow.meisaiCnt == (m_design_meisaiCnt + 1))
                        {
                            //改ページ処理
                            if (MakeNewPage(topPageType.Kagami,1) < 0)
                            {
                                // A meisaiCnt of m_design_meisaiCnt + 1 means every design row on
                                // the current Kagami page is used, so MakeNewPage(..., 1) opens a
                                // new page before anything is written. If it returns a negative
                                // value, the method returns -255 from inside try; strMsg is still
                                // empty, so no message appears and the caller must handle the
                                // failure.
                                return intRtn;
                            }
                        }

									//▼▼▼---2016/02/15 INSERT START
									if (m_SeiqNow.cy != 0)
									{
											// When the current row is not the first on the page
											// (cy is non-zero), one row is skipped so the deposit
											// heading is set apart from the output above it. The
											// page test is then repeated, because the skipped row
											// may have used the last design row.
											m_SeiqNow.MeisaiCountUp();
									}

									//- ページ末尾表示用
									//改ページ処理
									if (m_SeiqNow.meisaiCnt == (m_design_meisaiCnt + 1)) 
									{
											//改ページ処理
											if (MakeNewPage(topPageType.Kagami, 1) < 0) 
											{
													return intRtn;
											}
									}
									//▲▲▲---2016/02/15 INSERT END

						XlsxReport1.Cell("**現場内訳",0, m_SeiqNow.cy).Value = "【 入 金 】";

						// The heading takes a row of its own; deposit lines written by
						// Print_MeisaiNyukin start on the following row.
						m_SeiqNow.MeisaiCountUp();

                        #endregion

                        intRtn = 0;


                    } 
                    catch (Exception ex) 
                    {
                        strMsg = ex.Message + "\r\n\r\n" + (new StackTrace()).GetFrame(0).GetMethod().ReflectedType.ToString() + "\r\n" + (new StackTrace()).GetFrame(0).GetMethod().Name;

                    } 
                    finally
                    {
                        if (strMsg != "")
                        {
                            MessageBox.Show(strMsg, FRM_DL18_001.C_XLS_SHEET_NM_SEI, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                        }
                    }

                    return intRtn;
                }

                #endregion

                #region Print_MeisaiNyukinGokei


                /// <summary>
                /// 明細の合計を印刷
                /// </summary>

                private int Print_MeisaiNyukinGokei() 
                {
                    string strMsg = "";
                    int intRtn = -255;


                    try 
                    {

                        #region Excel明細に出力


                        //改ページ処理
                        if (m_SeiqNow.meisaiCnt == (m_design_meisaiCnt + 1))
                        {
                            //改ページ処理
                            if (MakeNewPage(topPageType.Kagami, 1) < 0)
                            {
                                // Only a full page causes a break here; the total row gets no
                                // blank row before it, unlike the heading methods.
                                return intRtn;
                            }
                        }

						XlsxReport1.Cell("**現場内訳",0, m_SeiqNow.cy).Value = "【　入 金 計  】";

						// NyukinKei is the sum of KIN from every Print_MeisaiNyukin call since the
						// last reset; only the label and total columns are filled on this row.
						XlsxReport1.Cell("**現場合計",0, m_SeiqNow.cy).Value = Com06.ToCurrency(m_SeiqNow.NyukinKei);

						m_SeiqNow.MeisaiCountUp();

						// Zeroing after printing makes the next deposit group start from nothing;
						// a second call with no deposit lines in between would print 0.
						m_SeiqNow.NyukinKei = 0;

                        #endregion

                        intRtn = 0;


                    } 
                    catch (Exception ex) 
                    {
                        strMsg = ex.Message + "\r\n\r\n" + (new StackTrace()).GetFrame(0).GetMethod().ReflectedType.ToString() + "\r\n" + (new StackTrace()).GetFrame(0).GetMethod().Name;

                    } 
                    finally
                    {
                        if (strMsg != "")
                        {
                            MessageBox.Show(strMsg, FRM_DL18_001.C_XLS_SHEET_NM_SEI, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                        }
                    }

                    return intRtn;
                }

                #endregion

            #endregion

                #region 伝票印刷 - ご利用 ＥＸＣＥＬパス


            #region Print_MeisaiGenbaTop


            /// <summary>
            /// 請求明細へ得意先の最初の現場を印刷(現場単位)
            /// </summary>

            private int Print_MeisaiGenbaTop() 
            {
                string strMsg = "";
                int intRtn = -255;

                
                try 
                {
                    string strIdle;
                    DataRow[] dr;

                    #region Excel明細に出力

                        //改ページ処理
                        if (m_SeiqNow.meisaiCnt == (m_design_meisaiCnt + 1)) 
                        {
                            //改ページ処理
                            if (MakeNewPage(topPageType.Utiwake, 0) < 0)
                            {
                                // This is the same full-page test as in the deposit methods, but
                                // it builds an Utiwake page and passes 0 to MakeNewPage.
                                return intRtn;
                            }
                        }

						if (m_SeiqNow.cy!=0)
						{
							// A heading that is not on the first row of the page gets one blank
							// row before it. The page test is repeated afterwards, because that
							// blank row can fill the page.
							m_SeiqNow.MeisaiCountUp();
						}

                        //- ページ末尾表示用
                        //改ページ処理
                        if (m_SeiqNow.meisaiCnt == (m_design_meisaiCnt + 1)) 
                        {
                            //改ページ処理
                            if (MakeNewPage(topPageType.Utiwake, 0) < 0)
                            {
                                return intRtn;
                            }
                        }

                        //▽遊休期間
                        dr = MDL_FK26_SEIQ.m_dsFK26_Seqsyo.Tables["IdleKikan"].Select(
                                   "TOKSK_CD = '" + m_SeiqNow.TokskCd + "' " +
                               "AND GENBA_CD = '" + m_SeiqNow.GenbaCd + "' " +
                               "AND IDLE_ON_FL = 1 "
                             , "IDLE_KIKAN_FROM ASC ");

                        // The IdleKikan rows selected above are those for the current customer and
                        // site with IDLE_ON_FL = 1, in ascending IDLE_KIKAN_FROM order. Each row
                        // becomes a from～to pair formatted with SLASH_MD.
                        strIdle = "";

                        for (int i = 0; i <= (dr.Length - 1); i++)
                        {
                            if (strIdle.Trim() != "")
                            {
                                // A comma is added only when strIdle already holds a period, so
                                // the text never begins with a comma.
                                strIdle += ",";
                            }

                            strIdle += Com06.ToYMDFormat(dr[i]["IDLE_KIKAN_FROM"].ToString().Trim(), Com06.FORMAT_DATE_TYPE.SLASH_MD)
                                           + "～"
                                           + Com06.ToYMDFormat(dr[i]["IDLE_KIKAN_TO"].ToString().Trim(), Com06.FORMAT_DATE_TYPE.SLASH_MD);
                        }

                        if (strIdle.Trim() != "")
                        {
                            // The prefix is added only when at least one period exists; for
                            // example, two periods give 遊休期間：A～B,C～D. With no periods, strIdle
                            // stays empty and the heading shows only the site name.
                            strIdle = "遊休期間：" + strIdle;
                        }
                        //△遊休期間

						int row = C_DSN_START_ROW_UTI + m_SeiqNow.cy;
						// The sheet row is the design start row C_DSN_START_ROW_UTI offset by cy.
						// Columns E to X of that row are merged so the site name and the idle text
						// can run across the line.
						XlsxReport1.Cell("E" + row + ":X" + row).Attr.MergeCells = true;
						// A blank or whitespace-only site name is printed as the 現場指定なし
						// placeholder inside the same brackets.
						if (m_SeiqNow.mstGenbaNm.Trim() == "")
						{
							XlsxReport1.Cell("**明細_品名１", 0, m_SeiqNow.cy).Value = "【 (現場指定なし) 】" + strIdle;
						}
						else
						{
							XlsxReport1.Cell("**明細_品名１", 0, m_SeiqNow.cy).Value = "【" + m_SeiqNow.mstGenbaNm + "】" + strIdle;
						}

						m_SeiqNow.MeisaiCountUp();

                    #endregion


                        intRtn = 0;


                    } 
                    catch (Exception ex) 
                {
                        strMsg = ex.Message + "\r\n\r\n" + (new StackTrace()).GetFrame(0).GetMethod().ReflectedType.ToString() + "\r\n" + (new StackTrace()).GetFrame(0).GetMethod().Name;

                } 
                finally
                {
                    if (strMsg != "")
                    {
                        MessageBox.Show(strMsg, FRM_DL18_001.C_XLS_SHEET_NM_SEI, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                    }
                    }
                
                    return intRtn;
            }

            #endregion


                #region Print_MeisaiTokskGokei


                /// <summary>
                /// 請求明細へ得意先の合計を印刷
                /// </summary>

                private int Print_MeisaiTokskGokei() 
                {
                string strMsg = "";
                int intRtn = -255;

                    
                    try 
                {         
                        #region Excel明細に出力

                        //改ページ処理
                        if (m_SeiqNow.meisaiCnt == (m_design_meisaiCnt + 1)) 
                        {
                            //改ページ処理
                            if (MakeNewPage(topPageType.Utiwake, 0) < 0)
                            {
                                // A full Utiwake page is replaced before the customer total row is
                                // written.
                                return intRtn;
                            }
                        }



						// The total row shows the customer-name label, the pre-tax total and the
						// basic-fee total on the same row cy.
						XlsxReport1.Cell("**明細_合計",0, m_SeiqNow.cy).Value = "【" + m_SeiqNow.mstTokskNm + " 計】";
						XlsxReport1.Cell("**明細_金額",0, m_SeiqNow.cy).Value = Com06.ToCurrency(m_SeiqNow.tokskKeiNuki);
						XlsxReport1.Cell("**明細_基本料金額",0, m_SeiqNow.cy).Value = Com06.ToCurrency(m_SeiqNow.tokskKeiNuki_Kihon);

						// The totals are cleared only after the row is written and the state has
						// moved on. Both the customer and the site totals are zeroed, so the next
						// customer starts both levels from zero.
						m_SeiqNow.MeisaiCountUp();

						//得意先の合計金額をクリア
						m_SeiqNow.tokskKeiNuki = 0;
						m_SeiqNow.tokskKeiZei = 0;

						// The basic-fee totals are kept apart from the other amounts and are
						// cleared in the same way.
						m_SeiqNow.tokskKeiNuki_Kihon = 0;
						m_SeiqNow.tokskKeiZei_Kihon = 0;


						//現場の合計金額をクリア
						m_SeiqNow.genbaKeiNuki = 0;
						m_SeiqNow.genbaKeiZei = 0;

						//現場の合計金額(基本料金)をクリア
						m_SeiqNow.genbaKeiNuki_Kihon = 0;
						m_SeiqNow.genbaKeiZei_Kihon = 0;

                        #endregion

                        intRtn = 0;


                    } 
                    catch (Exception ex) 
                {
                        strMsg = ex.Message + "\r\n\r\n" + (new StackTrace()).GetFrame(0).GetMethod().ReflectedType.ToString() + "\r\n" + (new StackTrace()).GetFrame(0).GetMethod().Name;
                    
                    } 
                    finally
                {
                    if (strMsg != "")
                    {
                        MessageBox.Show(strMsg, FRM_DL18_001.C_XLS_SHEET_NM_SEI, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                    }
                    }
                
                    return intRtn;
            }

                #endregion


                #region Print_MeisaiGenbaGokei


                /// <summary>
                /// 請求明細へ現場の合計を印刷
                /// </summary>

                private int Print_MeisaiGenbaGokei() 
                {
                string strMsg = "";
                int intRtn = -255;

                    
                    try 
                {         
                        #region Excel明細に出力

                        //改ページ処理
                        if (m_SeiqNow.meisaiCnt == (m_design_meisaiCnt + 1)) 
                        {
                            //改ページ処理
                            if (MakeNewPage(topPageType.Utiwake, 0) < 0)
                            {
                                return intRtn;
                            }
                        }



						XlsxReport1.Cell("**明細_合計",0, m_SeiqNow.cy).Value = "【　現 場 計  】";
						// The printed site amount adds the basic-fee sum to the pre-tax sum; for
						// example, genbaKeiNuki 10000 and genbaKeiNuki_Kihon 3000 print as 13000.
						// Tax totals are not shown.
						XlsxReport1.Cell("**明細_金額",0, m_SeiqNow.cy).Value = Com06.ToCurrency(m_SeiqNow.genbaKeiNuki + m_SeiqNow.genbaKeiNuki_Kihon);

						// Only the site-level totals are cleared here; the customer totals keep
						// growing until Print_MeisaiTokskGokei prints and clears them.
						m_SeiqNow.MeisaiCountUp();

						//現場の合計金額をクリア
						m_SeiqNow.genbaKeiNuki = 0;
						m_SeiqNow.genbaKeiZei = 0;

						//現場の合計金額(基本料金)をクリア
						m_SeiqNow.genbaKeiNuki_Kihon = 0;
						m_SeiqNow.genbaKeiZei_Kihon = 0;

                        #endregion

                        intRtn = 0;


                    } 
                    catch (Exception ex) 
                {
                        strMsg = ex.Message + "\r\n\r\n" + (new StackTrace()).GetFrame(0).GetMethod().ReflectedType.ToString() + "\r\n" + (new StackTrace()).GetFrame(0).GetMethod().Name;
                    
                    } 
                    finally
                {
                    if (strMsg != "")
                    {
                        MessageBox.Show(strMsg, FRM_DL18_001.C_XLS_SHEET_NM_SEI, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                    }
                    }
                
                    return intRtn;
            }

            #endregion


                #region Print_MeisaiUriKbnGokei

            /// <summary>
            /// 請求明細へ区分の合計を印刷
            /// </summary>

            private int Print_MeisaiUriKbnGokei( MDL_FK26_SEIQ.enmFk26UriKbn PI_uriKbn
                         , bool PI_isGokei
                         , decimal PI_GokeiKin
                         , decimal PI_GokeiKin_Kihon
                         ) 
            {
                string strMsg = "";
                int intRtn = -255;

                
                try 
                {

                    #region Excel明細に出力

                    // A category heading (PI_isGokei false) that is not on the first row gets one
                    // blank row first, with its own page test; a total row gets no blank row.
                    if (!PI_isGokei && m_SeiqNow.cy != 0)
                    {
                        //改ページ処理
                        if (m_SeiqNow.meisaiCnt == (m_design_meisaiCnt + 1))
                        {
                            //改ページ処理
                            if (MakeNewPage(topPageType.Utiwake, 0) < 0)
                            {
                                return intRtn;
                            }
                        }

                            m_SeiqNow.MeisaiCountUp();
                    }

                    //改ページ処理
                    if (m_SeiqNow.meisaiCnt == (m_design_meisaiCnt + 1)) 
                    {
                        //改ページ処理
                        if (MakeNewPage(topPageType.Utiwake, 0) < 0)
                        {
                            // The page test is repeated because the blank row may have used the
                            // last design row.
                            return intRtn;
                        }
                    }


                    // Lease and Seibi have their own labels; every other category value is printed
                    // as 販売. When PI_isGokei is true, 合計 is added inside the brackets.
                    switch (PI_uriKbn) 
                    {
                        case MDL_FK26_SEIQ.enmFk26UriKbn.Lease:
                        XlsxReport1.Cell("**明細_品名１",0, m_SeiqNow.cy).Value = "【 リース" + (PI_isGokei ? "合計" : "") + " 】";
                            break;
                        case MDL_FK26_SEIQ.enmFk26UriKbn.Seibi:
                        XlsxReport1.Cell("**明細_品名１",0, m_SeiqNow.cy).Value = "【 整備" + (PI_isGokei ? "合計" : "") + " 】";
                            break;
                        default:
                        XlsxReport1.Cell("**明細_品名１",0, m_SeiqNow.cy).Value = "【 販売" + (PI_isGokei ? "合計" : "") + " 】";
                            break;
                    }
                    // Amounts are written only on total rows. For example, Lease with PI_isGokei
                    // true, 50000 and 20000 prints 【 リース合計 】 with 50000 in the amount column and
                    // 20000 in the basic-fee column. For every other category, PI_GokeiKin_Kihon
                    // is not printed.
                    if (PI_isGokei) 
                    {
                        XlsxReport1.Cell("**明細_金額",0, m_SeiqNow.cy).Value = Com06.ToCurrency(PI_GokeiKin.ToString());
                        if(PI_uriKbn== MDL_FK26_SEIQ.enmFk26UriKbn.Lease)
						{
							XlsxReport1.Cell("**明細_基本料金額", 0, m_SeiqNow.cy).Value = Com06.ToCurrency(PI_GokeiKin_Kihon.ToString());
						}
						
                    }

                    // Both heading rows and total rows move the row state on after writing.
                    m_SeiqNow.MeisaiCountUp();

                    #endregion

                    intRtn = 0;


                    } 
                    catch (Exception ex) 
                {
                        strMsg = ex.Message + "\r\n\r\n" + (new StackTrace()).GetFrame(0).GetMethod().ReflectedType.ToString() + "\r\n" + (new StackTrace()).GetFrame(0).GetMethod().Name;
                    
                    } 
                    finally
                {
                    if (strMsg != "")
                    {
                        MessageBox.Show(strMsg, FRM_DL18_001.C_XLS_SHEET_NM_SEI, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                    }
                    }
                
                return intRtn;
            }

                #endregion


            #endregion
            #region 伝票印刷 - 売上金額 ＥＸＣＥＬパス


                #region AddToTotalByZeirit

                /// <summary>
                /// Adds amounts to m_TotalByZeirit, keeping one entry for each pair of tax rate and
                /// KAZEI_CD; Print_ZeiritGokei later prints one line per entry. The method returns
                /// nothing, so a failure shows only through its message box.
                /// </summary>
                private void AddToTotalByZeirit(string PI_KazeiUriCd
                , string PI_KazeiUriRm
                , int PI_Zeirit
                , decimal PI_Kin
                , decimal PI_Zeioff
                , decimal PI_IkkatuZei
                ) 
                {
                string strMsg = "";
                int idx = -1;

                    
                    try 
                    {
                        if (m_TotalByZeirit.Count > 0) 
                        {
                            // This is a linear search for an entry with the same rate and code.
                            // The first match is used, and idx stays -1 when no entry matches or
                            // the list is empty.
                            for (int i = 0; i <= (m_TotalByZeirit.Count - 1); i++) 
                            {
                                if (m_TotalByZeirit[i].ZEIRIT == PI_Zeirit
                                    && m_TotalByZeirit[i].KAZEI_CD == PI_KazeiUriCd
                                    ) 
                                {
                                    idx = i;
                                    break;
                                }
                            }
                        }

                        typTotalByZeirit w_row = new typTotalByZeirit();
                        if (idx == -1) 
                        {
                            // A new entry takes its description KAZEI_RM from this call; later
                            // calls with the same key do not change it.
                            w_row.Initialize();
                            w_row.ZEIRIT = PI_Zeirit;
                            w_row.KAZEI_CD = PI_KazeiUriCd;
                            w_row.KAZEI_RM = PI_KazeiUriRm;

                            w_row.KIN = PI_Kin;
                            w_row.ZEIOFF = PI_Zeioff;
                            w_row.IKKATUZEI = PI_IkkatuZei;

                            m_TotalByZeirit.Add(w_row);
                        } 
                        else
                        {
                            // The existing entry is copied out, its three amounts are increased,
                            // and the result is assigned back at idx so the list holds the new
                            // sums. For example, rate 10 with code X adding KIN 1000 and then 500
                            // leaves one entry with KIN 1500, while rate 8 with code X gets a
                            // second entry.
                            w_row = m_TotalByZeirit[idx];

                            w_row.KIN = w_row.KIN + PI_Kin;
                            w_row.ZEIOFF = w_row.ZEIOFF + PI_Zeioff;
                            w_row.IKKATUZEI = w_row.IKKATUZEI + PI_IkkatuZei;

                            m_TotalByZeirit[idx] = w_row;
                        }
                    
                    } 
                    catch (Exception ex) 
                {
                        strMsg = ex.Message + "\r\n\r\n" + (new StackTrace()).GetFrame(0).GetMethod().ReflectedType.ToString() + "\r\n" + (new StackTrace()).GetFrame(0).GetMethod().Name;
                    
                    } 
                    finally
                {
                    if (strMsg != "")
                    {
                        MessageBox.Show(strMsg, FRM_DL18_001.C_XLS_SHEET_NM_SEI, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                    }
                    }
                

                    return ;
                }

                #endregion


                #region Print_ZeiritGokei


                /// <summary>
                /// 消費税率単位の合計を印刷
                /// </summary>

                private int Print_ZeiritGokei() 
                {
                string strMsg = "";
                int intRtn = -255;

                    
                    try 
                {         
                        #region Excel明細に出力

                        if(m_TotalByZeirit.Count > 0) 
                        {
                            // Entries print in the order they were first added. An empty list
                            // prints nothing and still returns 0.
                            for(int i = 0;i <= (m_TotalByZeirit.Count - 1);i++)
                            {
                                //改ページ処理
                                if (m_SeiqNow.meisaiCnt == (m_design_meisaiCnt))
                                {
                                    //改ページ処理
                                    if (MakeNewPage(topPageType.Kagami,1) < 0)
                                    {
                                        // Unlike the other methods, this loop moves the row before
                                        // writing rather than after. When the count equals
                                        // m_design_meisaiCnt (not +1), a new Kagami page is made
                                        // instead of advancing; otherwise MeisaiCountUp moves to
                                        // the next row.
                                        return intRtn;
                                    }
                                }
                                else
                                {
                                    m_SeiqNow.MeisaiCountUp();
                                }

                                string w_ZeiRm = "";
                                // A non-zero rate is added to the description with a percent sign,
                                // so rate 10 gives KAZEI_RM followed by " 10%"; a rate of zero
                                // shows the description alone.
                                if ((m_TotalByZeirit[i].ZEIRIT) != 0) 
                    {
                                    w_ZeiRm = m_TotalByZeirit[i].KAZEI_RM + " " + m_TotalByZeirit[i].ZEIRIT + "%";
                                }else
                    {
                                    w_ZeiRm = m_TotalByZeirit[i].KAZEI_RM;
                                }


                                #region

                                XlsxReport1.Cell("**現場内訳",0, m_SeiqNow.cy).Value = "【　売上金額 (" + w_ZeiRm + ")　】";

									// The pre-tax column shows ZEIOFF, not KIN, and the total
									// column is ZEIOFF plus IKKATUZEI; for example, 10000 and 1000
									// print a total of 11000.
									XlsxReport1.Cell("**現場税抜",0, m_SeiqNow.cy).Value = Com06.ToCurrency(m_TotalByZeirit[i].ZEIOFF);
									XlsxReport1.Cell("**現場消費税",0, m_SeiqNow.cy).Value = Com06.ToCurrency(m_TotalByZeirit[i].IKKATUZEI);
									XlsxReport1.Cell("**現場合計",0, m_SeiqNow.cy).Value = Com06.ToCurrency(m_TotalByZeirit[i].ZEIOFF + m_TotalByZeirit[i].IKKATUZEI);

										#endregion

									}
						}

                        #endregion

                        intRtn = 0;


                    } 
                    catch (Exception ex) 
                {
                        strMsg = ex.Message + "\r\n\r\n" + (new StackTrace()).GetFrame(0).GetMethod().ReflectedType.ToString() + "\r\n" + (new StackTrace()).GetFrame(0).GetMethod().Name;
                    
                    } 
                    finally
                {
                    if (strMsg != "")
                    {
                        MessageBox.Show(strMsg, FRM_DL18_001.C_XLS_SHEET_NM_SEI, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                    }
                    }
                
                    return intRtn;
            }

            #endregion

                #endregion

                #region 伝票印刷 - 合計 ＥＸＣＥＬパス


                #region Print_GokeiSeq


                /// <summary>
                /// 合計：得意先単位
                /// </summary>

                private int Print_GokeiSeq(string PI_NyukinGrpKbn, ref DataRow[] PI_dr) 
                {
                    string strMsg = "";
                    int intRtn = -255;
                    int cy = 0;

                    
                    try 
                    {         

                        // The shared print state is reset and given the first row's billing code,
                        // so an empty PI_dr throws here and ends in the catch block with -255.
                        m_SeiqNow.Initialize();
                        m_SeiqNow.SeqskCd = PI_dr[0]["SEQSK_CD"].ToString();
                        m_SeiqNow.meisaiCnt = 1;
                        m_SeiqNow.pageNo = 1;

                        #region 最初のページを作る
                        //新しいページを作る
                        if (MakeNewPage_GokeiSeq(1, ref PI_dr) < 0)
                        {
                            return intRtn;
                        }

                        for (int i = 0; i <= (PI_dr.Length - 1); i++)
                        {
                            // When meisaiCnt goes past C_DSN_MEISAI_CNT_GOKEI_SEQ, the next page
                            // is created and the counters go back to row 1 and offset 0. With a
                            // limit of N, rows 1 to N fill page 1 and row N+1 opens page 2.
                            if (m_SeiqNow.meisaiCnt > C_DSN_MEISAI_CNT_GOKEI_SEQ)
                            {
                                m_SeiqNow.pageNo++;

                                //新しいページを作る
                                if (MakeNewPage_GokeiSeq(m_SeiqNow.pageNo, ref PI_dr) < 0)
                                {
                                    return intRtn;
                                }

                                m_SeiqNow.meisaiCnt = 1;
                                m_SeiqNow.cy = 0;
                            }

                            // cy is copied once per row, so every cell for this billing customer
                            // uses the same offset.
                            cy = m_SeiqNow.cy;

							XlsxReport1.Cell("**請求先コード",0, cy).Value = PI_dr[i]["SEQSK_CD"];
							XlsxReport1.Cell("**請求先名１＋２",0, cy).Value =  PI_dr[i]["SEQSK_NM1"] + " " +  PI_dr[i]["SEQSK_NM2"];

                            // When gokeiUriOnly is set, the previous-balance, deposit, adjustment
                            // and carry-over columns are left unwritten.
                            if (!MDL_DL18_Main.m_Joken.gokeiUriOnly)
                            {
                                XlsxReport1.Cell("**前回請求額", 0, cy).Attr.Format = "#,##0";
                                XlsxReport1.Cell("**前回請求額",0, cy).Value = PI_dr[i]["ZENZAN"];

                                XlsxReport1.Cell("**御入金額", 0, cy).Attr.Format = "#,##0";
                                XlsxReport1.Cell("**御入金額",0, cy).Value = Conversions.ToDecimal(PI_dr[i]["NYU_KIN"]);

                                XlsxReport1.Cell("**調整額", 0, cy).Attr.Format = "#,##0";
                                XlsxReport1.Cell("**調整額",0, cy).Value = Conversions.ToDecimal(PI_dr[i]["NYU_TYOSEI"]);

                                XlsxReport1.Cell("**差引繰越額", 0, cy).Attr.Format = "#,##0";
                                XlsxReport1.Cell("**差引繰越額",0, cy).Value = PI_dr[i]["KURIKOSI"];
                            }

							XlsxReport1.Cell("**御買上額税抜", 0, cy).Attr.Format = "#,##0";
							// Pre-tax purchases are URI_KIN minus IKKATUZEI; for example, 11000
							// and 1000 give 10000.
							XlsxReport1.Cell("**御買上額税抜",0, cy).Value = Conversions.ToDecimal(PI_dr[i]["URI_KIN"]) - Conversions.ToDecimal(PI_dr[i]["IKKATUZEI"]);

							// A TAX_PROC_FL of 2 writes the tax as currency text in parentheses;
							// any other value writes the raw number with a #,##0 format.
							if (Conversions.ToInteger(PI_dr[i]["TAX_PROC_FL"]) == 2)
							{
								XlsxReport1.Cell("**消費税",0, cy).Value = "(" + Com06.ToCurrency(PI_dr[i]["IKKATUZEI"]) + ")";
							}
							else
							{
								XlsxReport1.Cell("**消費税", 0, cy).Attr.Format = "#,##0";
								XlsxReport1.Cell("**消費税",0, cy).Value = PI_dr[i]["IKKATUZEI"];
							}


							XlsxReport1.Cell("**今回御買上額", 0, cy).Attr.Format = "#,##0";
							XlsxReport1.Cell("**今回御買上額",0, cy).Value = PI_dr[i]["URI_KIN"];

							XlsxReport1.Cell("**今回御請求額", 0, cy).Attr.Format = "#,##0";
							XlsxReport1.Cell("**今回御請求額",0, cy).Value = PI_dr[i]["KONZAN"];

                            // The summary list uses its own counter method and its own page limit,
                            // C_DSN_MEISAI_CNT_GOKEI_SEQ, not m_design_meisaiCnt.
                            m_SeiqNow.MeisaiCountUp_GokeiSeiq();
                        }

                            // Page.End closes the summary list before the per-customer printouts
                            // begin.
                            XlsxReport1.Page.End();


						#endregion


						#region 表紙の印刷

						for (int i = 0; i <= (PI_dr.Length - 1); i++)
                        {
                            // Each billing row is then printed on its own through Print_OneSeqsk,
                            // which is given the row through m_drSeqsk. The row is marked Sumi = 1
                            // only after printing succeeds, and progress is counted per row.
                            m_drSeqsk = PI_dr[i];

                            //Excel印刷開始
                            if (Print_OneSeqsk() < 0)
                            {
                                return intRtn;
                            }

                            //処理Sumi
                            m_drSeqsk["Sumi"] = 1;

                            //カウントアップ
                            MDL_DL18_Main.m_frmSyori.CountUp(0);

                            // DoEvents lets the progress form handle a click on cancel before
                            // CancelClicked is checked.
                            System.Windows.Forms.Application.DoEvents();

                            if (MDL_DL18_Main.m_frmSyori.CancelClicked)
                            {
                                // Setting strMsg makes the finally block show the cancel notice,
                                // and the method returns -255 just as on a failure.
                                strMsg = "処理を中止しました。";
                                return intRtn;
                            }
                        }

						#endregion

						intRtn = 0;


                    } 
                    catch (Exception ex) 
                    {
                        strMsg = ex.Message + "\r\n\r\n" + (new StackTrace()).GetFrame(0).GetMethod().ReflectedType.ToString() + "\r\n" + (new StackTrace()).GetFrame(0).GetMethod().Name;

					}
                    finally
                    {
                        if (strMsg != "")
                        {
                            MessageBox.Show(strMsg, FRM_DL18_001.C_XLS_SHEET_NM_SEI, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                        }
                    }

                    return intRtn;
                }


                #endregion

                #endregion
                    #region 帳票エラー処理

                private void XlsxReport1_Error(object sender,AdvanceSoftware.VBReport8.ReportErrorEventArgs e)
                {
                    // The report is copied to a local variable so it can be passed by ref, with
                    // the event args, to the shared error handler. It is then assigned back, so
                    // XlsxReport1 holds whatever the handler leaves in the variable.
                    AdvanceSoftware.VBReport8.CellReport report = XlsxReport1;
                    Com02.Com02_JudgeVBReportError(ref report, ref e);
                    XlsxReport1 = report;
                }
                    #endregion

            #region 初期値読込み

            /// <summary>
            /// INIから前回値を読込む
            /// </summary>
            private int ReadIni()
            {
                string strMsg = "";
                string strData = "";
                int intRtn = -255;

                try
                {
                    /******** 
                     * ソート１
                     ********/
                    if (Com05.Com05_IniGet(FK01.gstrMyPgIniFullPath, this.Name, "SortKana", ref strData) == 0 && strData == "1")
                    {
                        // Only a successful read (return 0) of SortKana with the exact value "1"
                        // selects sorting by SeqskKm; a missing key, a failed read or any other
                        // value falls back to SeqskCd.
                        MDL_DL18_Main.m_Joken.Sort = MDL_FK26_SEIQ.enmFk26Sort.SeqskKm;
                    }
                    else
                    {
                        MDL_DL18_Main.m_Joken.Sort = MDL_FK26_SEIQ.enmFk26Sort.SeqskCd;
                    }


                    /******** 
                     * 自社担当者名
                     ********/
                    if (Com05.Com05_IniGet(FK01.gstrMyPgIniFullPath, this.Name, "Inji_JisyaTantoNm", ref strData) == 0 && strData == "0")
                    {
                        // Printing the name defaults to true; only a successful read of exactly
                        // "0" turns it off.
                        MDL_DL18_Main.m_Joken.injiTokskTanNm = false;
                    }
                    else
                    {
                        MDL_DL18_Main.m_Joken.injiTokskTanNm = true;
                    }


					//▽印刷ＯＮ
					for (int i = 0; i <= 2 - 1; i++)
                    {
                        // The loop covers indices 0 and 1, pairing each INI key in
                        // m_iniKeyInsatuOn with the checkbox of the same index in m_chkInsatuOn.
                        // The read's return value is not checked, and any trimmed value other than
                        // "0", including an empty one, checks the box.
                        Com05.Com05_IniGet(FK01.gstrMyPgIniFullPath, this.Name, MDL_DL18_Main.m_iniKeyInsatuOn[i], ref strData);
                        if (strData.Trim() == "0")
                        {
                            m_chkInsatuOn[i].Checked = false;
                        }
                        else
                        {
                            m_chkInsatuOn[i].Checked = true;
                        }
                    }
                    //△印刷ＯＮ

                    intRtn = 0;

                }
                catch (Exception ex)
                {
                    strMsg = ex.Message + "\r\n\r\n" + (new StackTrace()).GetFrame(0).GetMethod().ReflectedType.ToString() + "\r\n" + (new StackTrace()).GetFrame(0).GetMethod().Name;


                }
                finally
                {
                    if (strMsg != "")
                    {
                        MessageBox.Show(strMsg, C_XLS_SHEET_NM_SEI, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                    }
                }

                return intRtn;
            }
            #endregion
        }
}
