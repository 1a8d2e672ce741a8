/*
 * Handles the function-key actions of a customer master form that switches between a grid list
 * view (spdMaster) and a single-record panel, and checks the grid before it is saved. The current
 * view is held in m_curTaisyo; F8 and F11 branch on it, using the grid's active row in the list
 * and txtCd and the other fields in the panel. F8 discards input and swaps views, F9 deletes the
 * shown customer through the shared MDL_M32_Main.m_clsToksk, and F10 opens a filter dialog.
 * FncErrCheckItiran walks the grid rows, stops at the first broken rule, and opens the editor on
 * the cell at fault when one is known. The F8, F9 and F11 handlers and the checker turn an
 * exception into a message naming the method's declaring type and name, and show it from finally.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System.Diagnostics;
using FarPoint.Win.Spread;

using FarPoint.Win.Spread.CellType;
namespace MiteRio
{
    public partial class FRM_M32_001 : FRM_COM01_001
    {

        /// <summary>
        /// Discards unsaved input and toggles between list and panel. An enabled btnF5 is read as a
        /// sign that edits are pending, so only then is the user asked to confirm; answering No
        /// keeps the current view and returns the focus to where editing was.
        /// </summary>
        protected override void SubF8Syori()
        {                                            // 破棄

            // Empty means no error; the finally block shows a message only when this has been set.
            string strErrMsg = "";

            try
            {
                if (btnF5.Enabled == true)
                {
                    // Button2 makes No the default, so pressing Enter does not discard the input.
                    if (MessageBox.Show("入力内容は登録されていません。破棄してもよろしいですか？", "得意先登録", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) == DialogResult.No)
                    {
                        // Focus goes back to the grid editor at the active cell in the list. In
                        // the panel it goes to the code box while that box is still editable,
                        // otherwise to the first name box.
                        switch (m_curTaisyo)
                        {
                            case enmTaisyo.Itiran:
                                ShowEditor((int)spdMaster.ActiveSheet.ActiveRowIndex, (int)spdMaster.ActiveSheet.ActiveColumnIndex);
                                break;
                            case enmTaisyo.Kobetu:
                                if (txtCd.ReadOnly == false)
                                {
                                    this.ActiveControl = txtCd;
                                }
                                else
                                {
                                    this.ActiveControl = txtNm1;
                                }
                                break;
                            default:
                                return;
                        }
                        return;
                    }
                }

                // Switches to the other view once the discard is confirmed or not needed. From the
                // list, the panel opens on the code in column 2 of m_curRow. When m_curRow is
                // outside the sheet, for example -1 or equal to RowCount, the panel opens empty.
                switch (m_curTaisyo)
                {
                    case enmTaisyo.Itiran:
                        HideEditor(true);
                        if (m_curRow < spdMaster.ActiveSheet.RowCount && m_curRow >= 0)
                        {
                            SheetView sheet = spdMaster.ActiveSheet;
                            ShowKobetuPanel(SpdComm.GetCellValue_String(ref sheet, m_curRow, 2));
                        }
                        else
                        {
                            ShowKobetuPanel("");
                        }
                        break;
                    case enmTaisyo.Kobetu:
                        ShowItiranPanel(true);
                        break;
                    default:
                        break;
                }
            }
            catch (Exception ex)
            {
                // GetFrame(0) of a new StackTrace is this method itself, so the message names the
                // form class and this handler.
                StackFrame sf = new StackTrace().GetFrame(0);
                strErrMsg = ex.Message + "\r\n\r\n" + sf.GetMethod().ReflectedType.ToString() + "\r\n" + sf.GetMethod().Name;
            }
            finally
            {
                // Cursor, progress animation and Enabled are reset on every exit, including the
                // early returns inside the try block.
                Cursor = Cursors.Default;
                Ani_ProgressRev1.EndDsp();
                Enabled = true;

                if (strErrMsg != "")
                    MessageBox.Show(strErrMsg, "得意先登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }
        }


       

        /// <summary>
        /// Deletes the customer whose code is in txtCd after confirmation, then clears the panel.
        /// FncDelete signals failure with a negative result and fills strErrMsg, which the finally
        /// block then shows.
        /// </summary>
        protected override void SubF9Syori()
        {                                            // 削除

            string strErrMsg = "";

            try
            {
                // Button2 makes No the default answer. On No nothing is deleted and the focus goes
                // to the first name box.
                if (MessageBox.Show("表示中の得意先を削除してもよろしいですか？", "得意先登録", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) == DialogResult.No)
                {
                    ActiveControl = txtNm1;
                    return;
                }


                // The form is locked while the delete runs. The early return below still passes
                // through finally, which unlocks the form and resets the cursor.
                Enabled = false;
                Cursor = Cursors.WaitCursor;
                if (MDL_M32_Main.m_clsToksk.FncDelete(txtCd.Text, true, ref strErrMsg) < 0)
                {
                    return;
                }
                Enabled = true;
                Cursor = Cursors.Default;

                // An empty code clears the panel once the record is gone.
                ShowKobetuPanel("");
            }
            catch (Exception ex)
            {
                StackFrame sf = new StackTrace().GetFrame(0);
                strErrMsg = ex.Message + "\r\n\r\n" + sf.GetMethod().ReflectedType.ToString() + "\r\n" + sf.GetMethod().Name;
            }
            finally
            {
                Cursor = Cursors.Default;
                Ani_ProgressRev1.EndDsp();
                Enabled = true;

                if (strErrMsg != "")
                    MessageBox.Show(strErrMsg, "得意先登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }
        }


        /// <summary>
        /// Opens the filter dialog modally. The F10 button is shown as in use while the dialog is
        /// open and set back to usable once it has been closed and disposed.
        /// </summary>
        protected override void SubF10Syori()
        {                                            // 絞込み

            FRM_M32_002 frmM32002 = new FRM_M32_002();

            SyoriBtnChg(SyoriBtnIdxCom.F10, SyoriBtnState.InUse);
            frmM32002.ShowDialog(this);
            frmM32002.Dispose();

            SyoriBtnChg(SyoriBtnIdxCom.F10, SyoriBtnState.CanUse);
        }

        /// <summary>
        /// Copies a customer. In the list, the active row is copied into the last row, which
        /// becomes a new row. In the panel, a dialog asks for a new code and the shown fields are
        /// kept as a new record under that code.
        /// </summary>
        protected override void SubF11Syori()
        {                                            // 複写

            string strErrMsg = "";
            FRM_M32_004 frmM32004 = null;

            try
            {
                switch (m_curTaisyo)
                {
                    case enmTaisyo.Itiran:

                        {
                            // The last row is the copy target, so when it is already the active
                            // row nothing happens.
                            var withBlock = spdMaster.ActiveSheet;
                            if (withBlock.ActiveRowIndex == withBlock.RowCount - 1) return;

                            HideEditor(true);

                            // Example: with 10 rows and row 3 active, columns 2 to 100 of row 3
                            // are written into row 9.
                            int intTarRow = withBlock.RowCount - 1;
                            int intMotoRow = withBlock.ActiveRowIndex;

                            int intSpdC = 2;

                            // Columns 0 and 1 are not copied. The loop covers columns 2 through
                            // 100 inclusive, so the sheet must have at least 101 columns.
                            do
                            {
                                withBlock.Cells[intTarRow, intSpdC].Value = withBlock.Cells[intMotoRow, intSpdC].Value;

                                intSpdC += 1;
                            }
                            while (!(intSpdC > 100));
                            // Applies the cell locks to the copied row only. A negative result
                            // leaves strErrMsg set, and the finally block shows it.
                            if (SetSpdCellLock(intTarRow, intTarRow, ref strErrMsg) < 0) return;

                            // Appends a fresh row after the copy, so the copied row is no longer
                            // the last one and a blank last row remains.
                            if (SpdAddRow() < 0)
                            {
                                return;
                            }

                            // The row header colour marks the copied row as changed.
                            withBlock.RowHeader.Rows[intTarRow].BackColor = FK01.gcolorChangeRow;

                            // Activating column 6 and showing it at Top/Left first brings the new
                            // row to the top of the view. The active cell then moves to column 1
                            // and is scrolled only as far as needed.
                            withBlock.SetActiveCell(intTarRow, 6);

                            spdMaster.ShowActiveCell(FarPoint.Win.Spread.VerticalPosition.Top, FarPoint.Win.Spread.HorizontalPosition.Left);

                            spdMaster.ActiveSheet.SetActiveCell(intTarRow, 1);
                            spdMaster.ShowActiveCell(FarPoint.Win.Spread.VerticalPosition.Nearest, FarPoint.Win.Spread.HorizontalPosition.Nearest);


                            // Opens the editor on column 2, which holds the customer code copied
                            // from the source row.
                            ShowEditor(intTarRow, 2);


                            ShowSetumei(intTarRow, 2);

                        }

                        // Puts the form into the list-changed mode after the copy.
                        SubChangeMode(MyMode.ItiranChanged);

                        break;
                    case enmTaisyo.Kobetu:

                        // The dialog is prefilled with the current code. After OK, its text box is
                        // read back as the new code.
                        frmM32004 = new FRM_M32_004();
                        frmM32004.txtNewTokskCd.Text = txtCd.Text;

                        SyoriBtnChg(SyoriBtnIdxCom.F11, SyoriBtnState.InUse);

                        // On cancel the dialog is disposed here and the F11 button restored, and
                        // the panel is left unchanged.
                        if (frmM32004.ShowDialog(this) != DialogResult.OK)
                        {
                            frmM32004.Dispose();
                            frmM32004 = null;

                            SyoriBtnChg(SyoriBtnIdxCom.F11, SyoriBtnState.CanUse);

                            return;
                        }

                        // The panel now stands for a new record. The mode label and colour switch
                        // to new, and the maintenance date, input person and update counter are
                        // cleared or reset to zero.
                        lblMode.Text = "新規";
                        lblMode.BackColor = FK01.gcolorModeNew;

                        txtCd.Text = frmM32004.txtNewTokskCd.Text;
                        // When chkOyaFl is checked, the billing-to code follows the new code and
                        // the shown billing-to name is cleared.
                        if (chkOyaFl.Checked)
                        {
                            txtSeqskCd.Text = txtCd.Text;
                            lblSeqskRm.Text = "";
                        }

                        lblMntYmd.Text = "";
                        lblInpman.Text = "";
                        lblCnter.Text = "0回";

                        frmM32004.Dispose();
                        frmM32004 = null;

                        SyoriBtnChg(SyoriBtnIdxCom.F11, SyoriBtnState.CanUse);

                        ActiveControl = txtNm1;

                        SubChangeMode(MyMode.KobetuAdd);

                        break;
                    default:
                        break;
                }
                return;
            }
            catch (Exception ex)
            {
                StackFrame sf = new StackTrace().GetFrame(0);
                strErrMsg = ex.Message + "\r\n\r\n" + sf.GetMethod().ReflectedType.ToString() + "\r\n" + sf.GetMethod().Name;
            }
            finally
            {
                if (strErrMsg != "")
                    MessageBox.Show(strErrMsg, "得意先登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);

                // Disposes the dialog if an exception was thrown after it was created and before
                // the normal dispose ran.
                if (frmM32004 != null)
                {
                    frmM32004.Dispose();
                    frmM32004 = null;
                }
            }
        }


        #region 入力チェック

        /// <summary>
        /// Checks the list grid before saving. It returns 0 when every checked row passes, and -255
        /// on the first failure or on an exception. A row with an empty m_trkCol cell is new, a row
        /// with 1 in m_chgCol is changed, and a row whose m_delCol box is checked is marked for
        /// deletion. On failure the editor opens on the offending cell when one is known.
        /// </summary>
        private int FncErrCheckItiran()
        {                                            // ﾁｪｯｸ
            // This stays -255 through every early return and is set to 0 only after the loop
            // completes.
            int functionReturnValue = -255;

            string strErrMsg = "";
            // Row and column of the cell to focus. They stay -1 when a failure is not tied to a
            // cell, such as an error returned by a data-access call.
            int errGridRow = -1;
            int errGridCol = -1;
            int i, j;
            bool bln1;
            bool bln2;
            string z_range = "";
            int z_range_int;
            // Codes of new rows already accepted in this pass, used to find a code entered twice
            // in the grid.
            var colName = new List<string>();

            // A separate instance on the main connection, used only for the existence lookup of
            // new codes.
            CLS_M32_Toksk clsToksk = new CLS_M32_Toksk(ref FK01.gcnnMain);

            // Auxiliary accounting codes with their row index. The list is built row by row, so
            // the per-product checks for row j see entries for rows 0 to j.
            List<hjoCheck> typhjoList = new List<hjoCheck>();
            int intHjoRwTo;

            try
            {
                var sht = spdMaster.ActiveSheet;

                // With add permission the last row is left out of the checks; without it every row
                // is checked. Example: with 10 rows, rows 0–8 are checked in the first case and
                // rows 0–9 in the second.
                intHjoRwTo = sht.RowCount - 2;
                if (!MDL_M32_Main.m_kengenAdd)
                {
                    intHjoRwTo = sht.RowCount - 1;
                }

                for (j = 0; j <= intHjoRwTo; j++)
                {
                    bln1 = false;
                    bln2 = false;

                    // An empty m_trkCol cell marks a row that is not yet stored.
                    if (sht.Cells[j, m_trkCol].Text == "")
                    {
                        //新規行の時のみのﾁｪｯｸ
                        if (Convert.ToBoolean(sht.Cells[j, m_delCol].Value) == false)
                        {
                            // New rows marked for deletion skip every check. The flag set here
                            // sends the row into the shared required-field checks after the
                            // branch.
                            bln1 = true;

                            //新規時の必須項目ﾁｪｯｸ
                            if (sht.Cells[j, m_cdCol].Text == "")
                            {
                                strErrMsg = "得意先ｺｰﾄﾞを入力して下さい。";
                                errGridRow = j;
                                errGridCol = m_cdCol;
                                return functionReturnValue;
                            }

                            //得意先ﾏｽﾀに既に存在していないかどうかのﾁｪｯｸ
                            MstDef.defFindSiyoKbn findSiyoKbn = MstDef.defFindSiyoKbn.All;
                            // Looks the code up across every usage class (All). A negative result
                            // is a lookup error with strErrMsg filled by the callee, and 0 means
                            // the code is already registered.
                            if ((i = clsToksk.GetOneToksk(sht.Cells[j, m_cdCol].Text, ref strErrMsg, ref findSiyoKbn)) < 0)
                            {
                                return functionReturnValue;
                            }

                            if (i == 0)
                            {
                                strErrMsg = "指定されたｺｰﾄﾞは既に登録されています。"
                                    + "\r\n" + "同じｺｰﾄﾞで登録する事は出来ません。"
                                    + "\r\n\r\n"
                                    + "画面に同じｺｰﾄﾞの得意先が表示されていない場合は検索条件に一致しないため表示されていないか、"
                                    + "\r\n"
                                    + "他の端末で登録された可能性があります。"
                                    + "\r\n"
                                    + "検索条件を確認後、表示ボタンをクリックして再表示してください。"
                                    ;
                                errGridRow = j;
                                errGridCol = m_cdCol;
                                return functionReturnValue;
                            }

                            //大文字・小文字のはずし検索で未登録であること
                            if ((i = MDL_M32_Main.m_clsToksk.CheckCd_Lower(sht.Cells[j, m_cdCol].Text, ref strErrMsg)) < 0)
                            {
                                // -100 means a code differing only in upper and lower case already
                                // exists. Any other negative is a lookup error, reported without
                                // focusing a cell.
                                if (i == -100)
                                {
                                    strErrMsg = "大文字・小文字違いの同じコードが登録済みのため、このコードは登録できません";
                                    errGridRow = j;
                                    errGridCol = m_cdCol;
                                }
                                return functionReturnValue;
                            }

                            // The comparison lowercases both sides but trims only the stored code.
                            // Example: "ab1" on an earlier row rejects "AB1" on a later one.
                            for (var ii = 0; ii <= (colName.Count - 1); ii++)
                            {
                                if (colName[ii].Trim().ToLower() == sht.Cells[j, m_cdCol].Text.ToLower())
                                {
                                    strErrMsg = "指定されたｺｰﾄﾞの前に同じｺｰﾄﾞが指定されています。"
                                                              + "\r\n" + "同じｺｰﾄﾞで登録する事は出来ません。";
                                    errGridRow = j;
                                    errGridCol = m_cdCol;
                                    return functionReturnValue;
                                }
                            }

                            // A code is recorded only after the checks above pass, so the list
                            // holds the codes of earlier new rows.
                            colName.Add(sht.Cells[j, m_cdCol].Text);


                            // The auxiliary code column depends on the enabled flag: 57 for
                            // m_canUseYayoi, 58 for m_canUseBugyo_i, otherwise 59. When more than
                            // one flag is set, the first in that order wins.
                            if (MDL_M32_Main.m_canUseYayoi || MDL_M32_Main.m_canUseBugyo_i || MDL_M32_Main.m_canUseDaijin)
                            {
                                hjoCheck typhjo = new hjoCheck();
                                if (MDL_M32_Main.m_canUseYayoi)
                                {
                                    typhjo.hjoCd = sht.Cells[j, 57].Text;
                                }
                                else if (MDL_M32_Main.m_canUseBugyo_i)
                                {
                                    typhjo.hjoCd = sht.Cells[j, 58].Text;
                                }
                                else
                                {
                                    typhjo.hjoCd = sht.Cells[j, 59].Text;
                                }
                                typhjo.rowIdx = j;
                                typhjoList.Add(typhjo);
                            }
                        }
                    }
                    else
                    {
                        //前独自出力用ﾁｪｯｸ
                        if (Convert.ToBoolean(sht.Cells[j, m_delCol].Value) == true)
                        {
                            // A row marked for deletion is checked for office permission and
                            // nothing else. Unless the user's role is OtherJigyoOK, a stored row
                            // whose office in column 106 is set and differs from
                            // FK01.gstrInpJigyou cannot be deleted.
                            if ((FK01.gstrInpYaku != FKDef.genmYaku.OtherJigyoOK) && (sht.Cells[j, m_trkCol].Text != "") && (sht.Cells[j, 106].Text.Trim() != "") && (FK01.gstrInpJigyou.Trim() != sht.Cells[j, 106].Text.Trim()))
                            {
                                strErrMsg = "他事業所データの変更権限がないので削除できません";
                                errGridRow = j;
                                errGridCol = m_delCol;
                                return functionReturnValue;
                            }
                        }
                        else
                        {
                            //変更行のﾁｪｯｸ
                            if (Convert.ToInt32(sht.Cells[j, m_chgCol].Value) == 1)
                            {
                                // Only rows with 1 in m_chgCol get the changed-row checks.
                                // Unchanged stored rows pass without any check.
                                bln1 = true;

                                //得意先ﾏｽﾀに既にあるか？
                                if (Convert.ToInt32(sht.Cells[j, 19].Text) != 1)
                                {
                                    // Consulted when column 19 is not 1. A negative result is an
                                    // error without a cell. A result of 15 is a rejection whose
                                    // message comes from the callee and is shown on the code cell.
                                    if ((i = MDL_M32_Main.m_clsToksk.FncCheck_HenkZan(sht.Cells[j, m_cdCol].Text, ref strErrMsg)) < 0)
                                    {
                                        return functionReturnValue;
                                    }
                                    else if (i == 15)
                                    {
                                        errGridRow = j;
                                        errGridCol = m_cdCol;
                                        return functionReturnValue;
                                    }
                                }

                                //請求先使用しない場合
                                if (Convert.ToInt32(sht.Cells[j, 25].Value) == 0)
                                {
                                    //目的の得意先が別の得意先で請求先として指定されていないか？
                                    string strTokskCd = sht.Cells[j, 2].Text;
                                    // Runs when column 25 is 0. The code is passed by ref and
                                    // written back to column 2. A return of -100 means other
                                    // customers use this one as their billing target, and z_range
                                    // then holds them for the message.
                                    i = MDL_M32_Main.m_clsToksk.FncCheckOyaSiyo(ref strTokskCd, ref z_range, ref strErrMsg);
                                    sht.Cells[j, 2].Text = strTokskCd;
                                    if (i < 0)
                                    {

                                        if (i == -100)
                                        {
                                            strErrMsg = "この得意先は\r\n" + z_range + "\r\nで請求先に指定されています\r\n"
                                                              + "他の得意先から請求先に指定されている場合は請求先として「使用しない」にはできません";

                                            errGridRow = j;
                                            errGridCol = m_cdCol;
                                        }
                                        return functionReturnValue;
                                    }
                                }

                                // Changed rows add their auxiliary code the same way new rows do.
                                if (MDL_M32_Main.m_canUseYayoi || MDL_M32_Main.m_canUseBugyo_i || MDL_M32_Main.m_canUseDaijin)
                                {
                                    hjoCheck typhjo = new hjoCheck();
                                    if (MDL_M32_Main.m_canUseYayoi)
                                    {
                                        typhjo.hjoCd = sht.Cells[j, 57].Text;
                                    }
                                    else if (MDL_M32_Main.m_canUseBugyo_i)
                                    {
                                        typhjo.hjoCd = sht.Cells[j, 58].Text;
                                    }
                                    else if (MDL_M32_Main.m_canUseDaijin)
                                    {
                                        typhjo.hjoCd = sht.Cells[j, 59].Text;
                                    }
                                    typhjo.rowIdx = j;
                                    typhjoList.Add(typhjo);
                                }
                            }
                        }
                    }

                    // Required and consistency checks shared by new and changed rows: name, short
                    // name and sales representative (column 21) must be filled.
                    if (bln1 || bln2)
                    {
                        //新規の必須項目ﾁｪｯｸ
                        if (sht.Cells[j, m_nmCol].Text == "")
                        {
                            strErrMsg = "得意先名を入力して下さい。";
                            errGridRow = j;
                            errGridCol = m_nmCol;
                            return functionReturnValue;
                        }
                        if (sht.Cells[j, m_rmCol].Text == "")
                        {
                            strErrMsg = "得意先略名を入力して下さい。";
                            errGridRow = j;
                            errGridCol = m_rmCol;
                            return functionReturnValue;
                        }
                        if (sht.Cells[j, 21].Text == "")
                        {
                            strErrMsg = "営業担当者を入力して下さい。";
                            errGridRow = j;
                            errGridCol = 21;
                            return functionReturnValue;
                        }

                        // When column 25 is 1, column 27 is filled with the row's own code.
                        // Otherwise column 27 must be filled and must differ from column 2; a
                        // same-code failure focuses column 26.
                        if (Convert.ToInt32(sht.Cells[j, 25].Value) == 1)
                        {
                            sht.Cells[j, 27].Text = sht.Cells[j, 2].Text;
                        }
                        else
                        {
                            if (sht.Cells[j, 27].Text == "")
                            {
                                strErrMsg = "請求先を指定してください。";
                                errGridRow = j;
                                errGridCol = 27;
                                return functionReturnValue;
                            }

                            if (sht.Cells[j, 2].Text == sht.Cells[j, 27].Text)
                            {
                                strErrMsg = "請求先として使用する場合は「請求先として使用」で「使用する」を選択してください" + "\r\n" + "別の得意先を請求先にする場合は別コードの得意先を請求先に指定してください";
                                errGridRow = j;
                                errGridCol = 26;
                                return functionReturnValue;
                            }
                        }

                        //請求時外税計算の場合、締日は月締でなければならない
                        if ((Convert.ToInt32(sht.Cells[j, 28].Value) == 2) && (Convert.ToInt32(sht.Cells[j, 42].Value) == 0))
                        {
                            // Judged by the messages, column 28 is the closing type (2 per
                            // transaction, 0 monthly), 42 the tax treatment (0 at invoice time)
                            // and 46 cash or credit (2 cash). This pair focuses column 43.
                            strErrMsg = "都度請求の場合、税処理区分で請求時外税は選択できません";
                            errGridRow = j;
                            errGridCol = 43;
                            return functionReturnValue;
                        }

                        // Tax at invoice time (42 = 0) together with cash (46 = 2) is rejected,
                        // focusing column 47.
                        if ((Convert.ToInt32(sht.Cells[j, 42].Value) == 0) && (Convert.ToInt32(sht.Cells[j, 46].Value) == 2))
                        {
                            strErrMsg = "税処理区分が請求時一括の場合、現掛区分に現金は設定できません";
                            errGridRow = j;
                            errGridCol = 47;
                            return functionReturnValue;
                        }


                        if (Convert.ToInt32(sht.Cells[j, 28].Value) == 2 && Convert.ToInt32(sht.Cells[j, 42].Value) == 0)
                        {
                            strErrMsg = "締切＝都度請求の場合、「請求時外税」は登録できません。「行毎外税」または「税計算なし」を指定してください";
                            errGridRow = j;
                            errGridCol = 28;
                            return functionReturnValue;
                        }

                        // Monthly closing (28 = 0) with cash (46 = 2) is rejected.
                        if (Convert.ToInt32(sht.Cells[j, 28].Value) == 0 && Convert.ToInt32(sht.Cells[j, 46].Value) == 2)
                        {
                            strErrMsg = "締切＝月締の場合、現掛区分に「現金売上」は登録できません。「掛売上」を指定してください";
                            errGridRow = j;
                            errGridCol = 28;
                            return functionReturnValue;
                        }

                        //２重処理ﾁｪｯｸ  前独自不正ﾁｪｯｸに通ってもここにくるまでの間に他ﾕｰｻﾞｰが変更する場合は怪しいので論外ﾁｪｯｸする
                        if (FK01.gstrInpYaku != FKDef.genmYaku.OtherJigyoOK)
                        {
                            //２重処理ﾁｪｯｸ  前独自不正ﾁｪｯｸに通ってもここにくるまでの間に他ﾕｰｻﾞｰが変更する場合は怪しいので論外ﾁｪｯｸする
                            if ((sht.Cells[j, m_trkCol].Text == "") && (sht.Cells[j, 23].Text.Trim() != "") && (FK01.gstrInpJigyou.Trim() != sht.Cells[j, 23].Text.Trim()))
                            {
                                // Unless the role is OtherJigyoOK, the row's office must match the
                                // user's office. New rows use column 23 and stored rows column
                                // 106; an empty office cell passes.
                                strErrMsg = "他事業所データの変更権限がないので登録できません";
                                errGridRow = j;
                                errGridCol = 24;
                                return functionReturnValue;
                            }

                            if ((sht.Cells[j, m_trkCol].Text != "") && (sht.Cells[j, 106].Text.Trim() != "") && (FK01.gstrInpJigyou.Trim() != sht.Cells[j, 106].Text.Trim()))
                            {
                                strErrMsg = "他事業所データの変更権限がないので変更できません";
                                errGridRow = j;
                                errGridCol = 24;
                                return functionReturnValue;
                            }
                        }

                        // The following checks run only when column 25 is 1.
                        if (Convert.ToInt32(sht.Cells[j, 25].Value) == 1)
                        {
                            //締日が月締の場合
                            if (Convert.ToInt32(sht.Cells[j, 28].Value) == 0 && sht.Cells[j, 34].Text == "")
                            {
                                // With monthly closing, the first collection method code in column
                                // 34 is required.
                                strErrMsg = "締日１の回収方法を指定してください";
                                errGridRow = j;
                                errGridCol = 29;
                                return functionReturnValue;
                            }

                            // 部署ｺｰﾄﾞ⇔弥生部署の関係性チェック
                            if (MDL_M32_Main.m_canUseYayoi && (""
                                    + Strings.Trim(sht.Cells[j, 57].Text)) != "")
                            {
                                // Each enabled accounting flag checks its auxiliary code against
                                // typhjoList; an empty code in that column skips the check.
                                if ((i = ErrCheckItiranYayoiHjo(j, ref typhjoList)) < 0)
                                {
                                    return functionReturnValue;
                                }
                            }

                            if (MDL_M32_Main.m_canUseBugyo_i && ("" +
                                    Strings.Trim(sht.Cells[j, 58].Text)) != "")
                            {
                                if ((ErrCheckItiranBugyoTorisk(j, ref typhjoList)) < 0)
                                {
                                    return functionReturnValue;
                                }
                            }

                            if (MDL_M32_Main.m_canUseDaijin && ("" +
                                    Strings.Trim(sht.Cells[j, 59].Text)) != "")
                            {
                                if ((i = ErrCheckItiranDaijinHjo(j, ref typhjoList)) < 0)
                                {
                                    return functionReturnValue;
                                }
                            }

                            // Columns 72 and 74 are compared as trimmed text with CompareOrdinal,
                            // so equal values are rejected too. Character order matches date order
                            // only when both values use the same fixed-width format.
                            if (("" +
                                Strings.Trim(sht.Cells[j, 72].Text) != "")
                                && ("" +
                                         Strings.Trim(sht.Cells[j, 74].Text) != "")
                                && (string.CompareOrdinal(Strings.Trim(sht.Cells[j, 72].Text),
                                        Strings.Trim(sht.Cells[j, 74].Text)) <= 0))
                            {
                                strErrMsg = "与信臨時終了日には、与信通常終了日より前の日付を指定してください";
                                errGridRow = j;
                                errGridCol = 74;
                                return functionReturnValue;
                            }

                            //口座振替のﾁｪｯｸ
                            if (Convert.ToBoolean(sht.Cells[j, 61].Value) == true)
                            {
                                // Column 61 turns account transfer on. When column 62 is 0, the
                                // trade account in column 53 is used and must be filled; otherwise
                                // the transfer account fields are checked.
                                if (Convert.ToInt32(sht.Cells[j, 62].Value) == 0)
                                {
                                    if (sht.Cells[j, 53].Text.Trim() == "")
                                    {
                                        strErrMsg = "振替依頼で引落の口座に取引口座を使用する場合は取引口座を指定してください";
                                        errGridRow = j;
                                        errGridCol = 53;
                                        return functionReturnValue;
                                    }
                                }
                                else
                                {
                                    //現在の口座振替欄に表示されている金融機関等の口座情報ﾁｪｯｸ
                                    if (sht.Cells[j, 64].Text.Trim() == "" || sht.Cells[j, 65].Text.Trim() == "" || sht.Cells[j, 66].Text.Trim() == "" || sht.Cells[j, 67].Text.Trim() == "" || sht.Cells[j, 70].Text.Trim() == "" || sht.Cells[j, 71].Text.Trim() == "")
                                    {
                                        // Columns 64, 65, 66, 67, 70 and 71 are required; columns
                                        // 68 and 69 are not checked.
                                        strErrMsg = "引落口座の情報が抜けています。銀行コード～口座名義まで全て指定してください";

                                        errGridRow = j;
                                        errGridCol = 64;
                                        return functionReturnValue;
                                    }

                                    // Lengths are checked on trimmed text: bank code 4, branch
                                    // code 3 and account number 7 characters. Example: "123" as a
                                    // bank code fails.
                                    if (sht.Cells[j, 64].Text.Trim().Length != 4)
                                    {
                                        strErrMsg = "引落口座の銀行ｺｰﾄﾞは" + 4.ToString() + "桁を指定してください";
                                        errGridRow = j;
                                        errGridCol = 64;
                                        return functionReturnValue;
                                    }
                                    if (sht.Cells[j, 66].Text.Trim().Length != 3)
                                    {
                                        strErrMsg = "引落口座の支店ｺｰﾄﾞは" + 3.ToString() + "桁を指定してください";
                                        errGridRow = j;
                                        errGridCol = 66;
                                        return functionReturnValue;
                                    }
                                    if (sht.Cells[j, 70].Text.Trim().Length != 7)
                                    {
                                        strErrMsg = "引落口座の口座番号は" + 7.ToString() + "桁を指定してください";
                                        errGridRow = j;
                                        errGridCol = 70;
                                        return functionReturnValue;
                                    }
                                }


                                // Indexes 1 and 2 fall to default and are skipped. Index 0 checks
                                // column 34 when column 30 is nonzero, 3 checks column 36 when
                                // column 31 is filled, 4 checks column 37 when column 32 is
                                // filled, and 5 checks column 35 for per-transaction closing (28 =
                                // 2).
                                for (int intKaisIdx = 0; intKaisIdx <= 5; intKaisIdx++)
                                {
                                    switch (intKaisIdx)
                                    {
                                        case 0:
                                            //回収方法1にする場合
                                            if (Convert.ToInt32(sht.Cells[j, 30].Value) == 0) continue;
                                            z_range_int = 34;
                                            break;
                                        case 3:
                                            if (sht.Cells[j, 31].Text.Trim() == "") continue;
                                            z_range_int = 36;
                                            break;
                                        case 4:
                                            if (sht.Cells[j, 32].Text.Trim() == "") continue;
                                            z_range_int = 37;
                                            break;
                                        case 5:
                                            if (Convert.ToInt32(sht.Cells[j, 28].Value) != 2) continue;
                                            z_range_int = 35;
                                            break;
                                        default:
                                            continue;
                                    }


                                    List<CLS_M23_Kaisyu.gtypKaisyu> typhKaisyu = new List<CLS_M23_Kaisyu.gtypKaisyu>();

                                    // GetKaisyu must return 0, and the code it finds must have
                                    // exactly one line whose collection kind is Koufuri. Every
                                    // failure in this loop focuses column 29.
                                    i = MDL_M32_Main.m_clsKaisyu.GetKaisyu(ref typhKaisyu, ref strErrMsg, (sht.Cells[j, z_range_int].Text.Trim()), 0);
                                    if (i != 0)
                                    {
                                        strErrMsg = "回収方法マスタのチェックに失敗しました";
                                        errGridRow = j;
                                        errGridCol = 29;
                                        return functionReturnValue;
                                    }

                                    if (typhKaisyu.Count > 1)
                                    {
                                        strErrMsg = "口座振替をする得意先の場合、回収方法コードには回収方法が１行のみのコードを指定してください";
                                        errGridRow = j;
                                        errGridCol = 29;
                                        return functionReturnValue;
                                    }
                                    else if (typhKaisyu[0].KAISYU_SYU_FL_1 != FKDef.genmKaisyuSyuFl.Koufuri)
                                    {
                                        strErrMsg = "口座振替をする得意先の場合、回収種別が「口振」の回収方法コードを指定してください";
                                        errGridRow = j;
                                        errGridCol = 29;
                                        return functionReturnValue;
                                    }

                                }


                            }


                        }
                    }
                }
                sht = null;

                functionReturnValue = 0;
            }
            catch (Exception ex)
            {
                StackFrame sf = new StackTrace().GetFrame(0);
                strErrMsg = ex.Message + "\r\n\r\n" + sf.GetMethod().ReflectedType.ToString() + "\r\n" + sf.GetMethod().Name;
            }
            finally
            {
                // When a cell is known, the form is enabled, the grid focused and the editor
                // opened on that cell before the message appears. Clearing strErrMsg afterwards
                // keeps the message from being shown a second time below.
                if ((errGridRow != -1) && (errGridCol != -1))
                {
                    Enabled = true;
                    ActiveControl = spdMaster;
                    ShowEditor(errGridRow, errGridCol);
                    if (strErrMsg != "")
                    {
                        MessageBox.Show(strErrMsg, "得意先登録", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                        strErrMsg = "";
                    }
                }
                // Errors not tied to a cell, such as lookup failures or exceptions, are shown
                // without moving the focus.
                if (strErrMsg != "")
                    MessageBox.Show(strErrMsg, "得意先登録", MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }

            return functionReturnValue;
        }
        #endregion
    }
}
