/*
 * Saves grid edits for one kind of lookup master and writes the text files used for a spreadsheet
 * export, on a form that switches between several such masters through m_curTaisyo. Saving runs on
 * a background worker: bgWorkerKousin_DoWork picks the save routine for the current target, and
 * RunWorkerCompleted reads its integer result back, with -255 meaning failure and 0 meaning
 * success. For the Keisyo target, KousinKeisyo turns grid rows into add, update or delete
 * instructions and WriteList_Keisyo applies them inside one transaction on m_clsKeisyo.m_Com01.
 * The two MakeExcelWkTxt methods each write a format file and a tab-separated data file in
 * Shift-JIS. The remaining handlers check the filter inputs and move focus between them.
 */
using System;
using System.Data;
using System.Diagnostics;
using System.IO;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace MiteRio
{
    public partial class FRM_M21_001 : FRM_COM01_001
    {
        /// <summary>
        /// Builds the instruction list from the grid and passes it to WriteList_Keisyo. Returns 0
        /// on success and -255 on failure. Any message set here or by the writer is shown in the
        /// finally block, so the caller only needs the return value.
        /// </summary>
        private int KousinKeisyo()
        {
            string strErrMsg = "";
            var ListData = new System.Collections.Generic.List<MstDef.gtypBnr>();
            MstDef.gtypBnr udt = default;
            int rtn = -255;
            try
            {
                // The loop stops at RowCount - 2, so the grid's last row is never read. With 5
                // rows, only rows 0 to 3 are examined.
                int lRow;
                for (lRow = 0; lRow <= m_sht.RowCount - 2; lRow++)
                {
                    // Called at the start of every row, before this row's instruction is decided,
                    // so one row's values are not reused for the next.
                    udt.Initialize();
                    // An empty m_trkCol cell marks a row with no stored counterpart. Such a row
                    // becomes Add unless its delete flag is set, in which case it is skipped
                    // entirely.
                    if (m_sht.Cells[lRow, m_trkCol].Text == "")
                    {
                        // 新規データ
                        if (!Conversions.ToBoolean(m_sht.Cells[lRow, m_delCol].Value))
                        {
                            udt.KousinSiji = MstDef.defKousin.Add;
                        }
                    }
                    else
                    {
                        // For a stored row, the delete flag wins over the change flag. A row that
                        // is both flagged for deletion and changed becomes Del. A row with neither
                        // flag is left as None and dropped.
                        if (Conversions.ToBoolean(m_sht.Cells[lRow, m_delCol].Value))
                        {
                            udt.KousinSiji = MstDef.defKousin.Del;
                        }                        // 削除
                        else if (Conversions.ToInteger(m_sht.Cells[lRow, m_chgCol].Value) == 1)
                        {
                            udt.KousinSiji = MstDef.defKousin.Upd;
                        }
                    }

                    if (udt.KousinSiji != MstDef.defKousin.None)
                    {
                        // Del entries carry only the code from column 2. Name, input user and the
                        // column 7 counter are filled only for Add and Upd.
                        udt.CD = m_sht.Cells[lRow, 2].Text;
                        if (udt.KousinSiji == MstDef.defKousin.Add | udt.KousinSiji == MstDef.defKousin.Upd)
                        {
                            udt.NM = m_sht.Cells[lRow, 3].Text;
                            udt.MNT_YMD = "";
                            udt.INPMAN = FK01.gstrInpMan;
                            // Conversions.ToInteger throws on text that is not numeric. The catch
                            // below turns that into the message box, and the whole save returns
                            // -255 without writing anything.
                            udt.CNTER = Conversions.ToInteger(m_sht.Cells[lRow, 7].Value);
                        }

                        ListData.Add(udt);
                    }
                }

                // An empty list is not an error: the writer returns 0 for it without opening a
                // transaction.
                if (WriteList_Keisyo(ref ListData, ref strErrMsg) < 0)
                {
                    return rtn;
                }

                rtn = 0;
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                var ex2 = ex;
                // Frame 0 of a new StackTrace is this method itself, so the message ends with this
                // class and method name after the exception text.
                var ct = (new StackTrace()).GetFrame(0);
                strErrMsg = ex2.Message + Constants.vbCrLf + Constants.vbCrLf + ct.GetMethod().ReflectedType.ToString() + Constants.vbCrLf + ct.GetMethod().Name;
                ProjectData.ClearProjectError();
            }
            finally
            {
                if ((strErrMsg ?? "") != "")
                    MessageBox.Show(strErrMsg, @"補助分類登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }

            return rtn;
        }

        /// <summary>
        /// Applies the list in order inside one transaction. Returns 0 if every item succeeds and
        /// the commit completes. Returns -255 if the transaction cannot start, any Delete, Insert
        /// or Update returns nonzero, or an exception is thrown. In each failure case after the
        /// transaction has begun, the finally block rolls it back, so no partial save is left.
        /// </summary>
        private int WriteList_Keisyo(ref System.Collections.Generic.List<MstDef.gtypBnr> PI_WriteData, ref string PO_ErrMsg)
        {
            bool pblnTran = default;
            int lPos, iRet;
            MstDef.gtypBnr udt;
            int rtn = -255;
            try
            {
                PO_ErrMsg = "";
                // A null or empty list returns 0 before BeginTrans, so no transaction is opened or
                // committed for it.
                if (PI_WriteData is null)
                {
                    rtn = 0;
                    return rtn;
                }
                if (PI_WriteData.Count == 0)
                {
                    rtn = 0;
                    return rtn;
                }

                // BeginTrans returning nonzero is treated as failure. pblnTran is still false
                // here, so the finally block does not roll back a transaction that never started.
                if (m_clsKeisyo.m_Com01.BeginTrans() != 0)
                {
                    PO_ErrMsg = "トランザクションの開始に失敗しました。";
                    return rtn;
                }

                // From this point, any return with rtn still -255 leads to a rollback in the
                // finally block.
                pblnTran = true;
                for (lPos = 0; lPos <= PI_WriteData.Count - 1; lPos++)
                {
                    udt = PI_WriteData[lPos];
                    bool blnFlg;
                    // Only Del, Add and Upd are handled. Any other instruction value falls through
                    // the switch and is skipped without error.
                    switch (udt.KousinSiji)
                    {
                        case MstDef.defKousin.Del:
                            {
                                blnFlg = false;
                                // The first failing item ends the loop at once. The error text
                                // comes from the callee through PO_ErrMsg, and the earlier items
                                // are undone by the rollback.
                                iRet = m_clsKeisyo.FncDelete(udt.CD, ref blnFlg, ref PO_ErrMsg);
                                if (iRet != 0)
                                {
                                    return rtn;
                                }

                                break;
                            }

                        case MstDef.defKousin.Add:
                            {
                                blnFlg = false;
                                // udt is passed by ref, so the insert call may change this local
                                // copy. The list entry is read again on the next loop pass.
                                iRet = m_clsKeisyo.FncInsert(ref udt, ref blnFlg, ref PO_ErrMsg);
                                if (iRet != 0)
                                {
                                    return rtn;
                                }

                                break;
                            }

                        case MstDef.defKousin.Upd:
                            {
                                blnFlg = false;
                                iRet = m_clsKeisyo.FncUpdate(ref udt, ref blnFlg, ref PO_ErrMsg);
                                if (iRet != 0)
                                {
                                    return rtn;
                                }

                                break;
                            }
                    }
                }

                // If Commit throws, pblnTran is still true and rtn is still -255, so the finally
                // block calls RollBack.
                m_clsKeisyo.m_Com01.Commit();
                pblnTran = false;
                rtn = 0;
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                var ex2 = ex;
                var ct = (new StackTrace()).GetFrame(0);
                PO_ErrMsg = ex2.Message + Constants.vbCrLf + Constants.vbCrLf + ct.GetMethod().ReflectedType.ToString() + Constants.vbCrLf + ct.GetMethod().Name;
                ProjectData.ClearProjectError();
            }
            finally
            {
                // A non-short-circuit AND of the two flags. A rollback happens only for a failed
                // run after a transaction was begun.
                if (rtn != 0 & pblnTran)
                {
                    m_clsKeisyo.m_Com01.RollBack();
                    pblnTran = false;
                }
            }

            return rtn;
        }
        /// <summary>
        /// Runs on the worker thread. e.Result is set to -255 first, so an exception, or a target
        /// with no case below, reports failure to RunWorkerCompleted.
        /// </summary>
        private void bgWorkerKousin_DoWork(object sender, System.ComponentModel.DoWorkEventArgs e)
        {
            string strErrMsg = "";
            try
            {
                e.Result = -255;
                int iRet = -255;
                switch (m_curTaisyo)
                {
                    case enmTaisyo.TkBnr:
                        {
                            iRet = KousinTokskBnr();
                            break;
                        }

                    case enmTaisyo.SkBnr:
                        {
                            iRet = KousinSirskBnr();
                            break;
                        }

                    // The three HnBnr targets share one routine and differ only in the level
                    // string "1", "2" or "3" passed to it.
                    case enmTaisyo.HnBnr1:
                        {
                            iRet = KousinHinBnr("1");
                            break;
                        }

                    case enmTaisyo.HnBnr2:
                        {
                            iRet = KousinHinBnr("2");
                            break;
                        }

                    case enmTaisyo.HnBnr3:
                        {
                            iRet = KousinHinBnr("3");
                            break;
                        }

                    case enmTaisyo.SeibiBnr:
                        {
                            iRet = KousinSeibiBnr();
                            break;
                        }

                    // Haitatu and Henkyaku share KousinHaihenKbn, which takes no argument. Any
                    // difference between them must come from state that routine reads.
                    case enmTaisyo.Haitatu:
                    case enmTaisyo.Henkyaku:
                        {
                            iRet = KousinHaihenKbn();
                            break;
                        }

                    case enmTaisyo.MitTekiyo:
                        {
                            iRet = KousinMitTekiyo();
                            break;
                        }

                    case enmTaisyo.Tekiyou:
                        {
                            iRet = KousinTekiyou();
                            break;
                        }

                    case enmTaisyo.Tani:
                        {
                            iRet = KousinTani();
                            break;
                        }

                    case enmTaisyo.Keisyo:
                        {
                            iRet = KousinKeisyo();
                            break;
                        }
                }

                // The routine's own return value becomes the worker result, so 0 from KousinKeisyo
                // reaches the completion handler as success.
                e.Result = iRet;
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                var ex2 = ex;
                var ct = (new StackTrace()).GetFrame(0);
                strErrMsg = ex2.Message + Constants.vbCrLf + Constants.vbCrLf + ct.GetMethod().ReflectedType.ToString() + Constants.vbCrLf + ct.GetMethod().Name;
                ProjectData.ClearProjectError();
            }
            finally
            {
                if ((strErrMsg ?? "") != "")
                    MessageBox.Show(strErrMsg, @"補助分類登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }
        }

        private void bgWorkerKousin_ProgressChanged(object sender, System.ComponentModel.ProgressChangedEventArgs e)
        {
        }

        /// <summary>
        /// Runs after DoWork has finished. A result of -255 calls FK01_FncToTopGamenEx with this
        /// form's window handle. Any other result calls FncShowItiran for the current target.
        /// </summary>
        private void bgWorkerKousin_RunWorkerCompleted(object sender, System.ComponentModel.RunWorkerCompletedEventArgs e)
        {
            string strErrMsg = "";
            try
            {
                // DoWork catches all exceptions and always leaves an integer in e.Result, so this
                // conversion gets -255 rather than a missing value.
                if (Conversions.ToInteger(e.Result) == -255)
                {
                    var intPtr = Handle;
                    FK01.FK01_FncToTopGamenEx(ref intPtr, ref strErrMsg);
                }
                else
                {
                    FncShowItiran(m_curTaisyo);
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                var ex2 = ex;
                var ct = (new StackTrace()).GetFrame(0);
                strErrMsg = ex2.Message + Constants.vbCrLf + Constants.vbCrLf + ct.GetMethod().ReflectedType.ToString() + Constants.vbCrLf + ct.GetMethod().Name;
                ProjectData.ClearProjectError();
            }
            finally
            {
                // Enabled, Cursor and the progress display are reset in finally. The form is
                // restored even when the branch above throws or returns an error message.
                Enabled = true;
                Cursor = Cursors.Default;
                Ani_ProgressRev1.EndDsp();
                if ((strErrMsg ?? "") != "")
                    MessageBox.Show(strErrMsg, @"補助分類登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }
        }

        /// <summary>
        /// Hands key presses from this box to the shared grid key handler, with sender passed
        /// through GetObjectValue.
        /// </summary>
        private void txtInputDummy_KeyDown(object sender, KeyEventArgs e)
        {
            FncItiranKeyDown(RuntimeHelpers.GetObjectValue(sender), e);
        }

        /// <summary>
        /// Checks the filter codes required by the current level before listing. HnBnr2 needs the
        /// first code; HnBnr3 needs the first and second. Missing input shows a message naming the
        /// field from its label, moves focus there and stops. Otherwise the codes just checked are
        /// made read-only before FncShowItiran runs. Every other target lists directly.
        /// </summary>
        private void btnHyoji_Click(object sender, EventArgs e)
        {
            if (m_curTaisyo == enmTaisyo.HnBnr2)
            {
                // Strings.Trim means a box holding only spaces counts as empty.
                if (Strings.Trim(txtHinBnrCd1.Text) == "")
                {
                    MessageBox.Show(lblHinBnr1Title.Text + "を入力して下さい。", "補助分類登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                    ActiveControl = txtHinBnrCd1;
                    return;
                }

                txtHinBnrCd1.ReadOnly = true;
            }
            else if (m_curTaisyo == enmTaisyo.HnBnr3)
            {
                if (Strings.Trim(txtHinBnrCd1.Text) == "")
                {
                    MessageBox.Show(lblHinBnr1Title.Text + "を入力して下さい。", "補助分類登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                    ActiveControl = txtHinBnrCd1;
                    return;
                }

                if (Strings.Trim(txtHinBnrCd2.Text) == "")
                {
                    MessageBox.Show(lblHinBnr2Title.Text + "を入力して下さい。", "補助分類登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                    ActiveControl = txtHinBnrCd2;
                    return;
                }

                txtHinBnrCd1.ReadOnly = true;
                txtHinBnrCd2.ReadOnly = true;
            }

            FncShowItiran(m_curTaisyo);
        }

        private void txtHinBnrCd1_KeyDown(object sender, KeyEventArgs e)
        {
            // Enter with text moves focus forward. Enter on an empty box sends an F4 key event to
            // ShowSansyo instead.
            if (e.KeyCode == Keys.Return)
            {
                if (txtHinBnrCd1.Text != "")
                {
                    SelectNextControl(txtHinBnrCd1, true, true, true, true);
                }
                else
                {
                    txtHinBnrCd1.ShowSansyo(new KeyEventArgs(Keys.F4));
                }
            }
        }

        /// <summary>
        /// After a value is picked through ShowSansyo, focus moves past the box that raised the
        /// event, just as Enter does when the box has text.
        /// </summary>
        private void txtHinBnrCd1_SansyoSelected(ref object sender, string Cd)
        {
            SelectNextControl((Control)sender, true, true, true, true);
        }

        private void txtHinBnrCd2_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Return)
            {
                if (txtHinBnrCd2.Text != "")
                {
                    SelectNextControl(txtHinBnrCd2, true, true, true, true);
                }
                else
                {
                    txtHinBnrCd2.ShowSansyo(new KeyEventArgs(Keys.F4));
                }
            }
        }

        private void txtHinBnrCd2_SansyoSelected(ref object sender, string Cd)
        {
            SelectNextControl((Control)sender, true, true, true, true);
        }

        /// <summary>
        /// Fetches all rows of the current target into a DataSet and writes two Shift-JIS files.
        /// The first, at PI_FmtTxtFileNm, holds the data file path, the requested file name and a
        /// fixed layout block. The second, at the temp-directory data path, holds a header and one
        /// code and name line per row. Returns 0 when both files are written, -255 otherwise, with
        /// the reason in PO_ErrMsg.
        /// </summary>
        private int MakeExcelWkTxt(ref string PI_FmtTxtFileNm, ref string PI_FileNm, ref string PO_ErrMsg)
        {
            int lngRowCnt = 0;
            string strStream;
            DataSet mdstData = null;
            string strCdCol, strNmCol;
            string strOpt;
            int sheets;
            int rtn = -255;
            try
            {
                PO_ErrMsg = "";
                strCdCol = "";
                strNmCol = "";
                sheets = 2;
                mdstData = new DataSet();
                // Each case sets the two column names read back when writing rows. Haitatu and
                // Henkyaku use the same getter and columns and differ only in the genmHaihenFl
                // value passed.
                switch (m_curTaisyo)
                {
                    case enmTaisyo.TkBnr:
                        {
                            strCdCol = "TOKSK_BNR_CD";
                            strNmCol = "TOKSK_BNR_NM";
                            strOpt = "";
                            lngRowCnt = m_clsTkBnr.GetTokskBnr(ref mdstData, ref strOpt, ref PO_ErrMsg);
                            break;
                        }

                    case enmTaisyo.SkBnr:
                        {
                            strCdCol = "SIRSK_BNR_CD";
                            strNmCol = "SIRSK_BNR_NM";
                            strOpt = "";
                            lngRowCnt = m_clsSkBnr.GetSirskBnr(ref mdstData, ref strOpt, ref PO_ErrMsg);
                            break;
                        }

                    case enmTaisyo.SeibiBnr:
                        {
                            strCdCol = "SEIBI_BNR_CD";
                            strNmCol = "SEIBI_BNR_NM";
                            strOpt = "";
                            lngRowCnt = m_clsSeibiBnr.GetSeibiBnr(ref mdstData, ref strOpt, ref PO_ErrMsg);
                            break;
                        }

                    case enmTaisyo.Haitatu:
                        {
                            strCdCol = "HAIHEN_CD";
                            strNmCol = "HAIHEN_NM";
                            strOpt = "";
                            lngRowCnt = m_clsHaiHen.GetHaihen(FKDef.genmHaihenFl.Haihen, ref mdstData, ref strOpt, ref PO_ErrMsg);
                            break;
                        }

                    case enmTaisyo.Henkyaku:
                        {
                            strCdCol = "HAIHEN_CD";
                            strNmCol = "HAIHEN_NM";
                            strOpt = "";
                            lngRowCnt = m_clsHaiHen.GetHaihen(FKDef.genmHaihenFl.Henkyaku, ref mdstData, ref strOpt, ref PO_ErrMsg);
                            break;
                        }

                    case enmTaisyo.MitTekiyo:
                        {
                            strCdCol = "MITTEKI_CD";
                            strNmCol = "MITTEKI_NM";
                            strOpt = "";
                            lngRowCnt = m_clsMiTeki.GetMitTekiyo(ref mdstData, ref strOpt, ref PO_ErrMsg);
                            break;
                        }

                    case enmTaisyo.Tekiyou:
                        {
                            strCdCol = "TEKI_CD";
                            strNmCol = "TEKI_NM";
                            strOpt = "";
                            lngRowCnt = m_clsTekiyou.GetTekiyou(ref mdstData, ref strOpt, ref PO_ErrMsg);
                            break;
                        }

                    case enmTaisyo.Tani:
                        {
                            strCdCol = "TANI_CD";
                            strNmCol = "TANI_NM";
                            strOpt = "";
                            lngRowCnt = m_clsTani.GetTani(ref mdstData, ref strOpt, ref PO_ErrMsg);
                            break;
                        }

                    case enmTaisyo.Keisyo:
                        {
                            strCdCol = "KEISYO_CD";
                            strNmCol = "KEISYO_NM";
                            strOpt = "";
                            lngRowCnt = m_clsKeisyo.GetKeisyo(ref mdstData, ref strOpt, ref PO_ErrMsg);
                            break;
                        }

                    // For a target not listed above, no getter runs and lngRowCnt stays 0. The
                    // DataSet then has no table, so after the format file is written, Tables[0]
                    // below throws and the catch sets the error message.
                    default:
                        {
                            break;
                        }
                }

                // A negative count from a getter means it failed. PO_ErrMsg already holds the
                // getter's text, so it is returned unchanged.
                if (lngRowCnt < 0)
                {
                    return rtn;
                }

                if (lngRowCnt == 15)
                {
                    PO_ErrMsg = "出力するデータがありません";
                    return rtn;
                }

                // The format file's first line is the same temp path the data file is written to
                // below, which ties the two files together. false opens the file for overwrite
                // instead of append.
                using (var sw = new StreamWriter(PI_FmtTxtFileNm, false, System.Text.Encoding.GetEncoding("sjis")))
                {
                    // ブック名
                    sw.WriteLine(FK01.gstrMyTmpDirNm + C_WK_EXP_TXTFILE_NM);
                    // ファイル名
                    sw.WriteLine(PI_FileNm);
                    sw.WriteLine(sheets);
                    strStream = "2\t2\t";
                    sw.WriteLine(strStream);
                    sw.WriteLine("\t\t");
                    sw.Close();
                }

                // The data file is rewritten each time. Each row is code, tab, name, from the
                // columns chosen in the switch. A DBNull value in either column produces an empty
                // field.
                using (var sw = new StreamWriter(FK01.gstrMyTmpDirNm + C_WK_EXP_TXTFILE_NM, false, System.Text.Encoding.GetEncoding("sjis")))
                {
                    strStream = "コード\t名称";
                    sw.WriteLine(strStream);
                    var dataTable = mdstData.Tables[0];
                    for (int iRow = 0, loopTo = dataTable.Rows.Count - 1; iRow <= loopTo; iRow++)
                    {
                        strStream = dataTable.Rows[iRow][strCdCol] + "\t" + dataTable.Rows[iRow][strNmCol];
                        sw.WriteLine(strStream);
                    }
                    sw.Close();
                }
                // Disposed here and set to null, so the finally block does not dispose it again.
                // On an early return or an exception, the finally block does the disposal.
                mdstData.Dispose();
                mdstData = null;
                rtn = 0;
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                var ex2 = ex;
                var ct = (new StackTrace()).GetFrame(0);
                PO_ErrMsg = ex2.Message + Constants.vbCrLf + Constants.vbCrLf + ct.GetMethod().ReflectedType.ToString() + Constants.vbCrLf + ct.GetMethod().Name;
                ProjectData.ClearProjectError();
            }
            finally
            {
                if (mdstData is object)
                {
                    mdstData.Dispose();
                    mdstData = null;
                }
            }

            return rtn;
        }

        /// <summary>
        /// Export for the HnBnr levels. Loads all three levels into tables Bnr1, Bnr2 and Bnr3 of
        /// one DataSet, then writes the same pair of files as MakeExcelWkTxt. Here the data file
        /// has five columns and a hierarchy instead of a flat list. Returns 0 on success and -255
        /// on any failure.
        /// </summary>
        private int MakeExcelWkTxt_HinBnr(ref string PI_FmtTxtFileNm, ref string PI_FileNm, ref string PO_ErrMsg)
        {
            int lngRowCnt;
            string strLine;
            DataSet mdstData = null;
            string strBnrKbn, strCd1, strCd2, strTblNm;
            int rtn = -255;
            try
            {
                PO_ErrMsg = "";
                mdstData = new DataSet();
                strBnrKbn = "1";
                strCd1 = "";
                strCd2 = "";
                strTblNm = "Bnr1";
                // strBnrKbn picks the level and strTblNm names the table the rows are put in. The
                // empty strCd1 and strCd2 are passed for every level.
                lngRowCnt = m_clsHnBnr.GetHinBnr(ref strBnrKbn, ref mdstData, ref strCd1, ref strCd2, ref strTblNm, ref PO_ErrMsg);
                if (lngRowCnt < 0)
                {
                    return rtn;
                }

                if (lngRowCnt == 15)
                {
                    PO_ErrMsg = "出力するデータがありません";
                    return rtn;
                }

                strBnrKbn = "2";
                strCd1 = "";
                strCd2 = "";
                strTblNm = "Bnr2";
                // Levels 2 and 3 are checked only for a negative count. Failure of either stops
                // the export, but an empty table at those levels does not.
                lngRowCnt = m_clsHnBnr.GetHinBnr(ref strBnrKbn, ref mdstData, ref strCd1, ref strCd2, ref strTblNm, ref PO_ErrMsg);
                if (lngRowCnt < 0)
                {
                    return rtn;
                }

                strBnrKbn = "3";
                strCd1 = "";
                strCd2 = "";
                strTblNm = "Bnr3";
                lngRowCnt = m_clsHnBnr.GetHinBnr(ref strBnrKbn, ref mdstData, ref strCd1, ref strCd2, ref strTblNm, ref PO_ErrMsg);
                if (lngRowCnt < 0)
                {
                    return rtn;
                }

                // Same layout as MakeExcelWkTxt, but the third line is 4 and the fourth line has
                // five tokens, one for each of the five columns in the data file.
                using (var sw = new StreamWriter(PI_FmtTxtFileNm, false, System.Text.Encoding.GetEncoding("sjis")))
                {
                    // ブック名
                    sw.WriteLine(FK01.gstrMyTmpDirNm + C_WK_EXP_TXTFILE_NM);
                    // ファイル名
                    sw.WriteLine(PI_FileNm);
                    sw.WriteLine(4);
                    strLine = "2\t2\t2\t2\t2\t";
                    sw.WriteLine(strLine);
                    sw.WriteLine("\t\t\t\t");
                    sw.Close();
                }

                using (var sw = new StreamWriter(FK01.gstrMyTmpDirNm + C_WK_EXP_TXTFILE_NM, false, System.Text.Encoding.GetEncoding("sjis")))
                {
                    // Header columns are the level number, the three level-code captions from
                    // FK01.gstrHIN_BNR1 to 3, then the name.
                    strLine = "商品分類区分\t" + FK01.gstrHIN_BNR1 + "コード\t" + FK01.gstrHIN_BNR2 + "コード\t" + FK01.gstrHIN_BNR3 + "コード\t名称";
                    sw.WriteLine(strLine);
                    string bnr1;
                    var dataTable1 = mdstData.Tables["Bnr1"];
                    // Writes depth-first: each level-1 row, then its level-2 children, each
                    // followed by its level-3 children. For level-1 code A with child B and
                    // grandchild C, the lines are "1 A _ _ name", "2 A B _ name", "3 A B C name",
                    // with unused code columns left empty. Level-2 or level-3 rows with no
                    // matching parent are never written.
                    for (int iRow1 = 0, loopTo = dataTable1.Rows.Count - 1; iRow1 <= loopTo; iRow1++)
                    {
                        bnr1 = dataTable1.Rows[iRow1]["HIN_BNR_CD"].ToString();
                        strLine = "1\t" + bnr1 + "\t" + "\t" + "\t" + dataTable1.Rows[iRow1]["HIN_BNR_NM"];
                        sw.WriteLine(strLine);
                        var foundRows = mdstData.Tables["Bnr2"].Select("HIN_BNR_CD1 = '" + bnr1 + "'");
                        // Information.UBound of an empty array is -1, so a code with no children
                        // writes no child lines.
                        for (int l = 0, loopTo1 = Information.UBound(foundRows); l <= loopTo1; l++)
                        {
                            string bnr2;
                            bnr2 = foundRows[l]["HIN_BNR_CD"].ToString();
                            strLine = "2\t" + bnr1 + "\t" + bnr2 + "\t" + "\t" + foundRows[l]["HIN_BNR_NM"];
                            sw.WriteLine(strLine);
                            // Level-3 rows are matched on both parent codes. The same level-2 code
                            // under a different level-1 code picks up only its own children.
                            var tblRows = mdstData.Tables["Bnr3"].Select("HIN_BNR_CD1 = '" + bnr1 + "'" + " AND " + "HIN_BNR_CD2 = '" + bnr2 + "'");
                            for (int m = 0, loopTo2 = Information.UBound(tblRows); m <= loopTo2; m++)
                            {
                                strLine = "3\t" + bnr1 + "\t" + bnr2 + "\t" + tblRows[m]["HIN_BNR_CD"] + "\t" + tblRows[m]["HIN_BNR_NM"];
                                sw.WriteLine(strLine);
                            }
                        }
                    }
                    sw.Close();
                }
                mdstData.Dispose();
                mdstData = null;
                rtn = 0;
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                var ex2 = ex;
                var ct = (new StackTrace()).GetFrame(0);

                PO_ErrMsg = ex2.Message + Constants.vbCrLf + Constants.vbCrLf + ct.GetMethod().ReflectedType.ToString() + Constants.vbCrLf + ct.GetMethod().Name;
                ProjectData.ClearProjectError();
            }
            finally
            {
                if (mdstData is object)
                {
                    mdstData.Dispose();
                    mdstData = null;
                }
            }

            return rtn;
        }
        #region  Windows フォーム デザイナーで生成されたコード 

        /// <summary>
        /// Designer disposal: frees the components container when called from Dispose, then lets
        /// the base form release its own resources.
        /// </summary>
        [DebuggerNonUserCode()]
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }

            base.Dispose(disposing);
        }

        #endregion
    }
}
