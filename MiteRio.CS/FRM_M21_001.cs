/*
 * Provides the function-key actions and pre-save grid checks for a screen that edits several kinds
 * of auxiliary category master, with the active kind held in m_curTaisyo. SubF8Syori opens
 * FRM_M21_002 so the user can pick another kind, then checks the matching radio button.
 * SubF10Syori exports the current list to Excel: it writes a work text file and then runs a macro
 * in a template workbook. The FncErrCheck methods scan the FarPoint sheet m_sht, focus the first
 * offending cell and return 0 or -255. Every method collects its error in a local strMsg and shows
 * it from its finally block, so early returns still report.
 */
using FarPoint.Win.Spread;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Windows.Forms;

namespace MiteRio
{
	public partial class FRM_M21_001: FRM_COM01_001
	{
		/// <summary>
		/// Lets the user switch to another category kind through the modal FRM_M21_002 form. If the
		/// grid holds unsaved input, the user must first confirm discarding it.
		/// </summary>
		protected override void SubF8Syori()
		{
			string strMsg = "";
			
			try
			{
				// The cell editor is hidden before any dialog appears. The No branch below reopens
				// it at the sheet's active row and column, so the user returns to the cell they
				// were editing.
				HideEditor(true);
				
				// An enabled btnF5 is treated as pending input. The question defaults to No
				// (Button2). On Yes the button is disabled, so the discarded input no longer
				// counts as pending.
				if (btnF5.Enabled)
				{
					if (MessageBox.Show("入力内容は登録されていません。破棄してもよろしいですか？", "補助分類登録", System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Question, System.Windows.Forms.MessageBoxDefaultButton.Button2) == DialogResult.No)
					{
						ShowEditor(m_sht.ActiveRowIndex, m_sht.ActiveColumnIndex);
						return;
					}
					btnF5.Enabled = false;
				}
				
				FRM_M21_002 XFRM_M21 = new FRM_M21_002();
				XFRM_M21.Visible = false;
				
				// The selector starts from the current kind. After it closes with OK, its m_Taisyo
				// holds the user's choice.
				XFRM_M21.m_Taisyo = this.m_curTaisyo;
				
				if (((XFRM_M21.ShowDialog() == DialogResult.OK)))
				{
					// Only a different choice checks a radio button, so picking the current kind
					// changes nothing. A value with no case below also leaves every radio as it
					// is.
					if (!((XFRM_M21.m_Taisyo == this.m_curTaisyo)))
					{
						switch (XFRM_M21.m_Taisyo)
						{
							case enmTaisyo.TkBnr:
								
								radTkBnr.Checked = true;
								break;
							case enmTaisyo.SkBnr:
								
								radSkBnr.Checked = true;
								break;
							case enmTaisyo.HnBnr1:
								
								radHnBnr1.Checked = true;
								break;
							case enmTaisyo.HnBnr2:
								
								radHnBnr2.Checked = true;
								break;
							case enmTaisyo.HnBnr3:
								
								radHnBnr3.Checked = true;
								break;
							case enmTaisyo.SeibiBnr:
								
								radSeibiBnr.Checked = true;
								break;
							case enmTaisyo.Haitatu:
								
								radHaitatu.Checked = true;
								break;
							case enmTaisyo.Henkyaku:
								
								radHenkyaku.Checked = true;
								break;
							case enmTaisyo.MitTekiyo:
								
								radMitTekiyo.Checked = true;
								break;
							case enmTaisyo.Tekiyou:
								
								radTekiyou.Checked = true;
								break;
							case enmTaisyo.Tani:
								
								radTani.Checked = true;
								break;
							case enmTaisyo.Keisyo:
								
								radKeisyo.Checked = true;
								break;
						}
					}
				}
				
				// ShowDialog does not dispose the form when it closes, so it is released here
				// explicitly.
				XFRM_M21.Dispose();
				XFRM_M21 = null;
			}
			catch (Exception ex)
			{
				// Any exception becomes a message made of its text, the reflected type and the
				// method name. GetFrame(0) of a new StackTrace is this method's own frame.
				// SetProjectError and ClearProjectError keep the Visual Basic Err state in step
				// with the handled exception.
				ProjectData.SetProjectError(ex);
				Exception exp = ex;
				StackFrame currentStackFrame = new System.Diagnostics.StackTrace().GetFrame(0);
				strMsg = exp.Message + "\r\n" + "\r\n" + currentStackFrame.GetMethod().ReflectedType.ToString() + "\r\n" + currentStackFrame.GetMethod().Name;
				ProjectData.ClearProjectError();
			}
			finally
			{
				// This runs on every exit, including the early return after No. The form is
				// re-enabled, the cursor is reset and the progress display is ended before any
				// error box is shown.
				Enabled = true;
				this.Cursor = Cursors.Default;
				Ani_ProgressRev1.EndDsp();
				
				// strMsg is filled only by the catch, so a normal run shows no box.
				if ((strMsg ?? "") != "")
				{
					MessageBox.Show(strMsg, "補助分類登録", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation);
				}
			}
		}
		
		protected override void SubF9Syori()
		{
			
		}
		
		/// <summary>
		/// Exports the current kind's list. It checks that the template workbook exists, asks for a
		/// target .xlsx path, and deletes any existing file there. It then writes the work text
		/// file and runs the export macro, which reads that text file and produces the workbook.
		/// </summary>
		protected override void SubF10Syori()
		{
			string strMsg = "";
			
			try
			{
				// A nonzero result from Com05_CheckFileExist is treated as a missing template. The
				// return passes through finally, which shows the message.
				if (Com05.Com05_CheckFileExist(FK01.gstrXlsDirNm + C_LST_FMT_FILENM, false) != 0)
				{
					strMsg = "テンプレートファイルがありません\r\n(" + FK01.gstrXlsDirNm + "\\FkHb_ListFmtMst.xlsm)";
					
					return;
				}
				
				int intRtn = 0;
				
				SaveFileDialog SFDialog = new SaveFileDialog();
				string strWkTxt = "";
				string strFileNm = "";
				
				// Proposes a default file name per kind. The three product category levels share
				// one name. A kind with no case leaves FileName at its default.
				switch (this.m_curTaisyo)
				{
					case enmTaisyo.TkBnr:
						
						SFDialog.FileName = "得意先分類リスト";
						break;
					case enmTaisyo.SkBnr:
						
						SFDialog.FileName = "仕入先分類リスト";
						break;
					case enmTaisyo.HnBnr1:
					case enmTaisyo.HnBnr2:
					case enmTaisyo.HnBnr3:
						
						SFDialog.FileName = "商品分類リスト";
						break;
					case enmTaisyo.SeibiBnr:
						
						SFDialog.FileName = "整備分類リスト";
						break;
					case enmTaisyo.Haitatu:
						
						SFDialog.FileName = "配達区分リスト";
						break;
					case enmTaisyo.Henkyaku:
						
						SFDialog.FileName = "返却区分リスト";
						break;
					case enmTaisyo.MitTekiyo:
						
						SFDialog.FileName = "見積摘要リスト";
						break;
					case enmTaisyo.Tekiyou:
						
						SFDialog.FileName = "摘要リスト";
						break;
					case enmTaisyo.Tani:
						
						SFDialog.FileName = "単位リスト";
						break;
					case enmTaisyo.Keisyo:
						
						SFDialog.FileName = "敬称リスト";
						break;
				}
				
				
				// The dialog opens in the user's temp folder, with the .xlsx filter preselected as
				// entry 1.
				SFDialog.InitialDirectory = FK01.gstrMyTmpDirNm;
				SFDialog.Filter = "エクセルファイル(*.xlsx)|*.xlsx|" + "すべてのファイル(*.*)|*.*";
				
				SFDialog.FilterIndex = 1;
				SFDialog.Title = "保存先のファイルを指定してください";
				
				// Cancel leaves strMsg empty, so nothing is shown.
				if (SFDialog.ShowDialog() != DialogResult.OK)
				{
					return;
				}
				
				try
				{
					// Any file already at the chosen path is removed before the macro writes
					// there. File.Delete does not throw when the file is absent, so only real
					// failures, such as a file held open, reach the catch. Those failures stop the
					// export.
					File.Delete(SFDialog.FileName);
				}
				catch (Exception ex)
				{
					ProjectData.SetProjectError(ex);
					Exception exp = ex;
					strMsg = "既存ファイルの削除に失敗しました\r\n" + exp.Message;
					ProjectData.ClearProjectError();
					
					return;
				}
				
				// The work text file always lives in the user's temp folder under the fixed name
				// C_WK_TXTFILE_NM.
				strWkTxt = FK01.gstrMyTmpDirNm + C_WK_TXTFILE_NM;
				
				// The product category levels use their own writer. Both writers take the output
				// name by ref, and the result is copied back into SFDialog.FileName. The macro
				// therefore receives whatever name the writer leaves.
				switch (this.m_curTaisyo)
				{
					case enmTaisyo.HnBnr1:
					case enmTaisyo.HnBnr2:
					case enmTaisyo.HnBnr3:
						
						strFileNm = SFDialog.FileName;
						intRtn = MakeExcelWkTxt_HinBnr(ref strWkTxt, ref strFileNm, ref strMsg);
						SFDialog.FileName = strFileNm;
						break;
					default:
						
						strFileNm = SFDialog.FileName;
						intRtn = MakeExcelWkTxt(ref strWkTxt, ref strFileNm, ref strMsg);
						SFDialog.FileName = strFileNm;
						break;
				}
				
				// A negative result stops before the macro runs. Any text the writer put into
				// strMsg is shown by finally.
				if (intRtn < 0)
				{
					return;
				}
				
				// The macro receives the template folder, the template name, the macro name, the
				// output path and the work text path. The outcome reaches the user only through
				// strMsg, which finally shows if it is not empty.
				intRtn = Com08.COM08_RunMacro(FK01.gstrXlsDirNm, C_LST_FMT_FILENM, C_LST_EXP_MACRO_NM, SFDialog.FileName, ref strMsg, strWkTxt);
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				Exception exp = ex;
				StackFrame currentStackFrame = new System.Diagnostics.StackTrace().GetFrame(0);
				strMsg = exp.Message + "\r\n" + "\r\n" + currentStackFrame.GetMethod().ReflectedType.ToString() + "\r\n" + currentStackFrame.GetMethod().Name;
				ProjectData.ClearProjectError();
			}
			finally
			{
				if ((strMsg ?? "") != "")
				{
					MessageBox.Show(strMsg, "補助分類登録", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation);
				}
			}
		}
		
		protected override void SubF11Syori()
		{
			
		}
		
		/// <summary>
		/// Checks the customer category grid before saving and returns 0 when every row passes. It
		/// returns -255 on the first failing row, on a lookup failure or on an exception. For
		/// example, with RowCount 5, rows 0 to 3 are examined.
		/// </summary>
		private int FncErrCheckTokskBnr()
		{
			string strMsg = "";
			int intRow = -1;
			int intCol = -1;
			int intRtn = -1;
			
			MstDef.gtypBnr typTokskBnr = new MstDef.gtypBnr();
			
			bool blnChk = false;
			bool blnDataOnly = false;
			
			// Holds the codes of new rows that have already passed, so a code repeated further
			// down the grid is caught. The lookup alone cannot catch this, because the codes are
			// not stored yet.
			List<string> lstCheck = new List<string>();
			
			int functionReturnValue = -255;
			
			try
			{
				// The loop stops at RowCount - 2, so the last grid row is never validated.
				for (int intIndex = 0; intIndex <= this.m_sht.RowCount - 2; intIndex++)
				{
					blnChk = false;
					blnDataOnly = false;
					
					// A row with empty m_trkCol text gets the code checks, unless its delete flag
					// is set. In that case the row is skipped entirely.
					if (this.m_sht.Cells[intIndex, this.m_trkCol].Text == "")
					{
						if (!Conversions.ToBoolean(this.m_sht.Cells[intIndex, this.m_delCol].Value))
						{
							blnChk = true;
							
							if (this.m_sht.Cells[intIndex, this.m_cdCol].Text == "")
							{
								strMsg = "得意先分類ｺｰﾄﾞを入力して下さい。";
								intRow = intIndex;
								intCol = this.m_cdCol;
								return functionReturnValue;
							}
							
							// A negative result means the lookup failed. intRow stays -1, so
							// finally shows the lookup's message without moving focus. A result of
							// 0 means the code already exists in the master. Any other value lets
							// the row continue.
							intRtn = this.m_clsTkBnr.GetOneTokskBnr(this.m_sht.Cells[intIndex, this.m_cdCol].Text, ref typTokskBnr, ref strMsg);
							
							if (intRtn < 0)
							{
								return functionReturnValue;
							}
							
							if (intRtn == 0)
							{
								strMsg = "指定されたｺｰﾄﾞは既に登録されています。"
										 + "\r\n" + "同じｺｰﾄﾞで登録する事は出来ません。"
										 + "\r\n" + ""
										 + "\r\n" + "画面に同じｺｰﾄﾞの得意先分類が表示されていない場合は他の端末で登録された可能性があります。"
										 + "\r\n" + "一度、画面を閉じてから再度開いてください。";
								
								intRow = intIndex;
								intCol = this.m_cdCol;
								return functionReturnValue;
							}
							
							// The comparison is exact and case-sensitive. For example, if rows 1
							// and 3 both hold "05", row 1 is added to lstCheck and row 3 is
							// reported.
							if (lstCheck.IndexOf(this.m_sht.Cells[intIndex, this.m_cdCol].Text) != -1)
							{
								strMsg = "指定されたｺｰﾄﾞの前に同じｺｰﾄﾞが指定されてています。"
										 + "\r\n" + "同じｺｰﾄﾞで登録する事は出来ません。";
								
								intRow = intIndex;
								intCol = this.m_cdCol;
								return functionReturnValue;
							}
							
							lstCheck.Add(this.m_sht.Cells[intIndex, this.m_cdCol].Text);
						}
					}
					else
					{
						// A row with m_trkCol text is checked only when it is not flagged for
						// deletion and its m_chgCol value is 1. Even then, only the name check
						// applies.
						if (!Conversions.ToBoolean(this.m_sht.Cells[intIndex, this.m_delCol].Value) && Conversions.ToInteger(this.m_sht.Cells[intIndex, this.m_chgCol].Value) == 1)
						{
							blnChk = true;
						}
					}
					
					// blnChk is set only for rows that passed the tests above. For those rows an
					// empty name stops the scan at the name cell.
					if ((blnChk | blnDataOnly) && (this.m_sht.Cells[intIndex, this.m_nmCol].Text == ""))
					{
						strMsg = "得意先分類名を入力して下さい。";
						intRow = intIndex;
						intCol = this.m_nmCol;
						return functionReturnValue;
					}
				}
				
				functionReturnValue = 0;
				return functionReturnValue;
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				Exception exp = ex;
				StackFrame currentStackFrame = new System.Diagnostics.StackTrace().GetFrame(0);
				strMsg = exp.Message + "\r\n" + "\r\n" + currentStackFrame.GetMethod().ReflectedType.ToString() + "\r\n" + currentStackFrame.GetMethod().Name;
				ProjectData.ClearProjectError();
			}
			finally
			{
				// When a failing cell is known, the form is re-enabled, spdMaster takes focus and
				// the editor opens at that cell. The message is then shown and cleared, so the
				// block below does not show it again. Lookup failures and exceptions leave intRow
				// at -1 and reach only the second block.
				if (!(intRow == -1 | intCol == -1))
				{
					Enabled = true;
					
					this.ActiveControl = this.spdMaster;
					ShowEditor(intRow, intCol);
					
					if ((strMsg ?? "") != "")
					{
						MessageBox.Show(strMsg, "補助分類登録", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation);
						strMsg = "";
					}
				}
				
				if ((strMsg ?? "") != "")
				{
					MessageBox.Show(strMsg, "補助分類登録", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation);
				}
			}
			
			// This is reached only through the catch, so it returns -255.
			return functionReturnValue;
		}
		
		/// <summary>
		/// Checks the supplier category grid by the same rules as FncErrCheckTokskBnr, using
		/// m_clsSkBnr for the existence lookup.
		/// </summary>
		private int FncErrCheckSirskBnr()
		{
			string strMsg = "";
			int intRow = -1;
			int intCol = -1;
			int intRtn = -1;
			
			MstDef.gtypBnr typSirskBnr = new MstDef.gtypBnr();
			
			bool blnChk = false;
			bool blnDataOnly = false;
			
			List<string> lstCheck = new List<string>();
			
			int functionReturnValue = -255;
			
			try
			{
				for (int intIndex = 0; intIndex <= this.m_sht.RowCount - 2; intIndex++)
				{
					blnChk = false;
					blnDataOnly = false;
					
					if (this.m_sht.Cells[intIndex, this.m_trkCol].Text == "")
					{
						if (!Conversions.ToBoolean(this.m_sht.Cells[intIndex, this.m_delCol].Value))
						{
							blnChk = true;
							
							if (this.m_sht.Cells[intIndex, this.m_cdCol].Text == "")
							{
								strMsg = "仕入先分類ｺｰﾄﾞを入力して下さい。";
								intRow = intIndex;
								intCol = this.m_cdCol;
								return functionReturnValue;
							}
							
							intRtn = this.m_clsSkBnr.GetOneSirskBnr(this.m_sht.Cells[intIndex, this.m_cdCol].Text, ref typSirskBnr, ref strMsg);
							
							if (intRtn < 0)
							{
								return functionReturnValue;
							}
							
							if (intRtn == 0)
							{
								strMsg = "指定されたｺｰﾄﾞは既に登録されています。"
										 + "\r\n" + "同じｺｰﾄﾞで登録する事は出来ません。"
										 + "\r\n" + ""
										 + "\r\n" + "画面に同じｺｰﾄﾞの仕入先分類が表示されていない場合は他の端末で登録された可能性があります。"
										 + "\r\n" + "一度、画面を閉じてから再度開いてください。";
								
								intRow = intIndex;
								intCol = this.m_cdCol;
								return functionReturnValue;
							}
							
							if (lstCheck.IndexOf(this.m_sht.Cells[intIndex, this.m_cdCol].Text) != -1)
							{
								strMsg = "指定されたｺｰﾄﾞの前に同じｺｰﾄﾞが指定されてています。"
										 + "\r\n" + "同じｺｰﾄﾞで登録する事は出来ません。";
								
								intRow = intIndex;
								intCol = this.m_cdCol;
								return functionReturnValue;
							}
							
							lstCheck.Add(this.m_sht.Cells[intIndex, this.m_cdCol].Text);
						}
					}
					else
					{
						// Here the delete cell is read with ToInteger, and only a value of exactly
						// 1 counts as deleted.
						if (Conversions.ToInteger(this.m_sht.Cells[intIndex, this.m_delCol].Value) != 1 && Conversions.ToInteger(this.m_sht.Cells[intIndex, this.m_chgCol].Value) == 1)
						{
							blnChk = true;
						}
					}
					
					if ((blnChk | blnDataOnly) && (this.m_sht.Cells[intIndex, this.m_nmCol].Text == ""))
					{
						strMsg = "仕入先分類名を入力して下さい。";
						intRow = intIndex;
						intCol = this.m_nmCol;
						return functionReturnValue;
					}
				}
				
				functionReturnValue = 0;
				return functionReturnValue;
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				Exception exp = ex;
				StackFrame currentStackFrame = new System.Diagnostics.StackTrace().GetFrame(0);
				strMsg = exp.Message + "\r\n" + "\r\n" + currentStackFrame.GetMethod().ReflectedType.ToString() + "\r\n" + currentStackFrame.GetMethod().Name;
				ProjectData.ClearProjectError();
			}
			finally
			{
				if (!(intRow == -1 | intCol == -1))
				{
					Enabled = true;
					
					this.ActiveControl = this.spdMaster;
					ShowEditor(intRow, intCol);
					
					if ((strMsg ?? "") != "")
					{
						MessageBox.Show(strMsg, "補助分類登録", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation);
						strMsg = "";
					}
				}
				
				if ((strMsg ?? "") != "")
				{
					MessageBox.Show(strMsg, "補助分類登録", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation);
				}
			}
			
			return functionReturnValue;
		}
		
		/// <summary>
		/// Checks one product category level by the same rules. PI_Kbn is passed through to the
		/// lookup, and the level label is put into the messages.
		/// </summary>
		private int FncErrCheckHinBnr(string PI_Kbn)
		{
			string strMsg = "";
			int intRow = -1;
			int intCol = -1;
			int intRtn = -1;
			
			MstDef.gtypBnr typHinBnr = new MstDef.gtypBnr();
			
			bool blnChk = false;
			bool blnDataOnly = false;
			
			List<string> lstCheck = new List<string>();
			
			int functionReturnValue = -255;
			
			
			try
			{
				string strBnr = "";
				
				// HnBnr1 and HnBnr2 get their own labels. Every other kind, including HnBnr3, gets
				// FK01.gstrHIN_BNR3.
				if (this.m_curTaisyo == enmTaisyo.HnBnr1)
				{
					strBnr = FK01.gstrHIN_BNR1;
				}
				else if (this.m_curTaisyo == enmTaisyo.HnBnr2)
				{
					strBnr = FK01.gstrHIN_BNR2;
				}
				else
				{
					strBnr = FK01.gstrHIN_BNR3;
				}
				
				for (int intIndex = 0; intIndex <= this.m_sht.RowCount - 2; intIndex++)
				{
					blnChk = false;
					blnDataOnly = false;
					
					if (this.m_sht.Cells[intIndex, this.m_trkCol].Text == "")
					{
						if (!Conversions.ToBoolean(this.m_sht.Cells[intIndex, this.m_delCol].Value))
						{
							blnChk = true;
							
							if (this.m_sht.Cells[intIndex, this.m_cdCol].Text == "")
							{
								strMsg = strBnr + "ｺｰﾄﾞを入力して下さい。";
								intRow = intIndex;
								intCol = this.m_cdCol;
								return functionReturnValue;
							}
							
							// The existence lookup also receives PI_Kbn and the trimmed text of
							// txtHinBnrCd1 and txtHinBnrCd2. The in-grid duplicate check below
							// compares only the code text.
							intRtn = this.m_clsHnBnr.GetOneHinBnr(PI_Kbn, this.m_sht.Cells[intIndex, this.m_cdCol].Text, Strings.Trim(this.txtHinBnrCd1.Text), Strings.Trim(this.txtHinBnrCd2.Text), ref typHinBnr, ref strMsg);
							
							if (intRtn < 0)
							{
								return functionReturnValue;
							}
							
							if (intRtn == 0)
							{
								strMsg = "指定されたｺｰﾄﾞは既に登録されています。"
										 + "\r\n" + "同じｺｰﾄﾞで登録する事は出来ません。"
										 + "\r\n" + ""
										 + "\r\n" + "画面に同じｺｰﾄﾞの" + strBnr + "が表示されていない場合は他の端末で登録された可能性があります。"
										 + "\r\n" + "一度、画面を閉じてから再度開いてください。";
								
								intRow = intIndex;
								intCol = this.m_cdCol;
								return functionReturnValue;
							}
							
							if (lstCheck.IndexOf(this.m_sht.Cells[intIndex, this.m_cdCol].Text) != -1)
							{
								strMsg = "指定されたｺｰﾄﾞの前に同じｺｰﾄﾞが指定されてています。"
										 + "\r\n" + "同じｺｰﾄﾞで登録する事は出来ません。";
								
								intRow = intIndex;
								intCol = this.m_cdCol;
								return functionReturnValue;
							}
							
							lstCheck.Add(this.m_sht.Cells[intIndex, this.m_cdCol].Text);
						}
					}
					else
					{
						if (!Conversions.ToBoolean(this.m_sht.Cells[intIndex, this.m_delCol].Value) && Conversions.ToInteger(this.m_sht.Cells[intIndex, this.m_chgCol].Value) == 1)
						{
							blnChk = true;
						}
					}
					
					if ((blnChk | blnDataOnly) && (this.m_sht.Cells[intIndex, this.m_nmCol].Text == ""))
					{
						strMsg = strBnr + "名を入力して下さい。";
						intRow = intIndex;
						intCol = this.m_nmCol;
						return functionReturnValue;
					}
				}
				
				functionReturnValue = 0;
				return functionReturnValue;
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				Exception exp = ex;
				StackFrame currentStackFrame = new System.Diagnostics.StackTrace().GetFrame(0);
				strMsg = exp.Message + "\r\n" + "\r\n" + currentStackFrame.GetMethod().ReflectedType.ToString() + "\r\n" + currentStackFrame.GetMethod().Name;
				ProjectData.ClearProjectError();
			}
			finally
			{
				if (!(intRow == -1 | intCol == -1))
				{
					Enabled = true;
					
					this.ActiveControl = this.spdMaster;
					ShowEditor(intRow, intCol);
					
					if ((strMsg ?? "") != "")
					{
						MessageBox.Show(strMsg, "補助分類登録", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation);
						strMsg = "";
					}
				}
				
				if ((strMsg ?? "") != "")
				{
					MessageBox.Show(strMsg, "補助分類登録", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation);
				}
			}
			
			return functionReturnValue;
		}
		
		/// <summary>
		/// Checks the maintenance category grid by the same rules, using m_clsSeibiBnr for the
		/// existence lookup.
		/// </summary>
		private int FncErrCheckSeibiBnr()
		{
			string strMsg = "";
			int intRow = -1;
			int intCol = -1;
			int intRtn = -1;
			
			MstDef.gtypBnr typSeibiBnr = new MstDef.gtypBnr();
			
			bool blnChk = false;
			bool blnDataOnly = false;
			
			List<string> lstCheck = new List<string>();
			
			int functionReturnValue = -255;
			
			try
			{
				for (int intIndex = 0; intIndex <= this.m_sht.RowCount - 2; intIndex++)
				{
					blnChk = false;
					blnDataOnly = false;
					
					if (this.m_sht.Cells[intIndex, this.m_trkCol].Text == "")
					{
						if (!Conversions.ToBoolean(this.m_sht.Cells[intIndex, this.m_delCol].Value))
						{
							blnChk = true;
							
							if (this.m_sht.Cells[intIndex, this.m_cdCol].Text == "")
							{
								strMsg = "整備分類ｺｰﾄﾞを入力して下さい。";
								intRow = intIndex;
								intCol = this.m_cdCol;
								return functionReturnValue;
							}
							
							intRtn = this.m_clsSeibiBnr.GetOneSeibiBnr(this.m_sht.Cells[intIndex, this.m_cdCol].Text, ref typSeibiBnr, ref strMsg);
							
							if (intRtn < 0)
							{
								return functionReturnValue;
							}
							
							if (intRtn == 0)
							{
								strMsg = "指定されたｺｰﾄﾞは既に登録されています。"
										 + "\r\n" + "同じｺｰﾄﾞで登録する事は出来ません。"
										 + "\r\n" + ""
										 + "\r\n" + "画面に同じｺｰﾄﾞの整備分類が表示されていない場合は他の端末で登録された可能性があります。"
										 + "\r\n" + "一度、画面を閉じてから再度開いてください。";
								
								intRow = intIndex;
								intCol = this.m_cdCol;
								return functionReturnValue;
							}
							
							if (lstCheck.IndexOf(this.m_sht.Cells[intIndex, this.m_cdCol].Text) != -1)
							{
								strMsg = "指定されたｺｰﾄﾞの前に同じｺｰﾄﾞが指定されてています。"
										 + "\r\n" + "同じｺｰﾄﾞで登録する事は出来ません。";
								
								intRow = intIndex;
								intCol = this.m_cdCol;
								return functionReturnValue;
							}
							
							lstCheck.Add(this.m_sht.Cells[intIndex, this.m_cdCol].Text);
						}
					}
					else
					{
						if (!Conversions.ToBoolean(this.m_sht.Cells[intIndex, this.m_delCol].Value) && Conversions.ToInteger(this.m_sht.Cells[intIndex, this.m_chgCol].Value) == 1)
						{
							blnChk = true;
						}
					}
					
					if ((blnChk | blnDataOnly) && (this.m_sht.Cells[intIndex, this.m_nmCol].Text == ""))
					{
						strMsg = "整備分類名を入力して下さい。";
						intRow = intIndex;
						intCol = this.m_nmCol;
						return functionReturnValue;
					}
				}
				
				functionReturnValue = 0;
				return functionReturnValue;
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				Exception exp = ex;
				StackFrame currentStackFrame = new System.Diagnostics.StackTrace().GetFrame(0);
				strMsg = exp.Message + "\r\n" + "\r\n" + currentStackFrame.GetMethod().ReflectedType.ToString() + "\r\n" + currentStackFrame.GetMethod().Name;
				ProjectData.ClearProjectError();
			}
			finally
			{
				if (!(intRow == -1 | intCol == -1))
				{
					Enabled = true;
					
					this.ActiveControl = this.spdMaster;
					ShowEditor(intRow, intCol);
					
					if ((strMsg ?? "") != "")
					{
						MessageBox.Show(strMsg, "補助分類登録", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation);
						strMsg = "";
					}
				}
				
				if ((strMsg ?? "") != "")
				{
					MessageBox.Show(strMsg, "補助分類登録", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation);
				}
			}
			
			return functionReturnValue;
		}
		
		/// <summary>
		/// Checks the grid for either delivery or return categories. Both share one lookup class,
		/// m_clsHaiHen, and one set of messages.
		/// </summary>
		private int FncErrCheckHaihen()
		{
			string strMsg = "";
			int intRow = -1;
			int intCol = -1;
			int intRtn = -1;
			
			MstDef.gtypBnr typHaihen = new MstDef.gtypBnr();
			
			bool blnChk = false;
			bool blnDataOnly = false;
			
			List<string> lstCheck = new List<string>();
			
			int functionReturnValue = -255;
			
			try
			{
				// The last row is the blank entry row, as in the other category checks.
				for (int intIndex = 0; intIndex <= this.m_sht.RowCount - 2; intIndex++)
				{
					blnChk = false;
					blnDataOnly = false;
					
					if (this.m_sht.Cells[intIndex, this.m_trkCol].Text == "")
					{
						if (!Conversions.ToBoolean(this.m_sht.Cells[intIndex, this.m_delCol].Value))
						{
							blnChk = true;
							
							if (this.m_sht.Cells[intIndex, this.m_cdCol].Text == "")
							{
								strMsg = "配達返却区分ｺｰﾄﾞを入力して下さい。";
								intRow = intIndex;
								intCol = this.m_cdCol;
								return functionReturnValue;
							}
							
							// The lookup flag comes from the current kind. Haitatu maps to
							// genmHaihenFl.Haitatu, and any other kind maps to
							// genmHaihenFl.Henkyaku.
							intRtn = this.m_clsHaiHen.GetOneHaihen(this.m_sht.Cells[intIndex, this.m_cdCol].Text, (this.m_curTaisyo == enmTaisyo.Haitatu) ? (FKDef.genmHaihenFl.Haitatu) : (FKDef.genmHaihenFl.Henkyaku), ref typHaihen, ref strMsg);
							
							if (intRtn < 0)
							{
								return functionReturnValue;
							}
							
							if (intRtn == 0)
							{
								strMsg = "指定されたｺｰﾄﾞは既に登録されています。"
										 + "\r\n" + "同じｺｰﾄﾞで登録する事は出来ません。"
										 + "\r\n" + ""
										 + "\r\n" + "画面に同じｺｰﾄﾞの配達返却区分が表示されていない場合は他の端末で登録された可能性があります。"
										 + "\r\n" + "一度、画面を閉じてから再度開いてください。";
								
								intRow = intIndex;
								intCol = this.m_cdCol;
								return functionReturnValue;
							}
							
							if (lstCheck.IndexOf(this.m_sht.Cells[intIndex, this.m_cdCol].Text) != -1)
							{
								strMsg = "指定されたｺｰﾄﾞの前に同じｺｰﾄﾞが指定されてています。"
										 + "\r\n" + "同じｺｰﾄﾞで登録する事は出来ません。";
								
								intRow = intIndex;
								intCol = this.m_cdCol;
								return functionReturnValue;
							}
							
							lstCheck.Add(this.m_sht.Cells[intIndex, this.m_cdCol].Text);
						}
					}
					else
					{
						if (!Conversions.ToBoolean(this.m_sht.Cells[intIndex, this.m_delCol].Value) && Conversions.ToInteger(this.m_sht.Cells[intIndex, this.m_chgCol].Value) == 1)
						{
							blnChk = true;
						}
					}
					
					if ((blnChk | blnDataOnly) && (this.m_sht.Cells[intIndex, this.m_nmCol].Text == ""))
					{
						strMsg = "配達返却区分名を入力して下さい。";
						intRow = intIndex;
						intCol = this.m_nmCol;
						return functionReturnValue;
					}
				}
				
				functionReturnValue = 0;
				return functionReturnValue;
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				Exception exp = ex;
				StackFrame currentStackFrame = new System.Diagnostics.StackTrace().GetFrame(0);
				strMsg = exp.Message + "\r\n" + "\r\n" + currentStackFrame.GetMethod().ReflectedType.ToString() + "\r\n" + currentStackFrame.GetMethod().Name;
				ProjectData.ClearProjectError();
			}
			finally
			{
				// On a cell error the messages name the delivery/return category. Otherwise, as in
				// the other checks, the message is shown once, without moving focus.
				if (!(intRow == -1 | intCol == -1))
				{
					Enabled = true;
					
					this.ActiveControl = this.spdMaster;
					ShowEditor(intRow, intCol);
					
					if ((strMsg ?? "") != "")
					{
						MessageBox.Show(strMsg, "補助分類登録", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation);
						strMsg = "";
					}
				}
				
				if ((strMsg ?? "") != "")
				{
					MessageBox.Show(strMsg, "補助分類登録", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation);
				}
			}
			
			// Returns -255 after an exception, as the catch leaves functionReturnValue unchanged.
			return functionReturnValue;
		}
	}
}
