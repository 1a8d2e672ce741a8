/*
 * Part of the customer master form that fills the list sheet, refreshes it in the background and
 * runs the F5 and F6 keys. FncShowItiran clears the sheet, locks the form and starts
 * bgWorkerHyoji. Its DoWork reads the search controls on the UI thread into
 * MDL_M32_Main.m_clsToksk.m_Joken and calls GetToksk into the shared m_tokskData.
 * RunWorkerCompleted then writes m_tokskData into the sheet and unlocks the form. btnF5.Enabled
 * acts as the unsaved-changes signal for the discard prompts. m_curRow and m_curCol pick the cell
 * that the lookup callback and the F6 editor restore use.
 */
#pragma warning disable 109
using System;
using System.Diagnostics;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System.Windows.Forms;

namespace MiteRio
{
	public partial class FRM_M32_001 : FRM_COM01_001
	{

		//***************************************************************************
		//機　　能： 得意先マスタ情報の一覧エリアの[F4:検索]を押した際に呼ばれます。
		//Ｉ　　Ｎ： Sender   = 呼出し元フォームオブジェクト
		//           Cd       = 選択した汎用マスタコード
		//Ｏ　　Ｕ： なし
		//継　　承： butSansyo の中で呼ばれます。
		//備　　考： ｺﾝﾄﾛｰﾙ名 = txtItiranMstCd ，検索= FKM01_SANSYO 
		//***************************************************************************
        private void txtItiranMstCd_SansyoSelected(ref object sender, string Cd)
		{
			// The lookup result is written straight into the active sheet of spdMaster, in the row
			// the user is editing (m_curRow).
			FarPoint.Win.Spread.SheetView sv = this.spdMaster.ActiveSheet;
			
			//内部値（Rm）を一覧にコピー
			switch (this.m_curCol)
			{
			// Each code column has its name column just to its right, matching the layout
			// RunWorkerCompleted loads: 21→22, 93→94, 53→54 and 55→56. Example: with m_curCol 93,
			// column 94 of the current row receives txtItiranMstCd.m_Rm. Any other column writes
			// nothing.
			case 21 : sv.Cells[this.m_curRow, 22].Text = this.txtItiranMstCd.m_Rm; 
				break;
			case 93 : sv.Cells[this.m_curRow, 94].Text = this.txtItiranMstCd.m_Rm; 
				break;
			// Column 53 is the only case that copies m_Nm1 instead of m_Rm.
			case 53 : sv.Cells[this.m_curRow, 54].Text = this.txtItiranMstCd.m_Nm1; 
				break;
			case 55 : sv.Cells[this.m_curRow, 56].Text = this.txtItiranMstCd.m_Rm; 
				break;
			}

			// Clearing the local only drops this method's reference; the sheet itself is
			// untouched.
			sv = null;
		}



		//***************************************************************************
		//機　　能： 一覧表示入力
		//Ｉ　　Ｎ： なし
		//Ｏ　　Ｕ： int = 0:正常、-255:異常
		//継　　承： なし
		//備　　考： 
		//***************************************************************************
        private int FncShowItiran()
		{
			// An empty sMsg means no error; the finally block shows a message only when the catch
			// filled it.
			string sMsg = "";
			// The result stays -255 unless the background load is actually started.
			int iRt = -255;
			// checked makes integer overflow in this block throw, so it lands in the catch below.
			checked
			{
				try
				{
					
					//データが変更されていれば確認する
					if (this.btnF5.Enabled)
					{
						// Button2 makes "No" the default answer, so pressing Enter keeps the
						// edits. On "No" the editor is reopened on the active cell and -255 is
						// returned without reloading.
						if (MessageBox.Show("入力内容は登録されていません。破棄してもよろしいですか？", "得意先登録", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) == System.Windows.Forms.DialogResult.No)
						{
							//一覧へ戻る（エディター表示しなおし）
							this.ShowEditor(this.spdMaster.ActiveSheet.ActiveRowIndex, this.spdMaster.ActiveSheet.ActiveColumnIndex);
							return iRt;
						}
					}
					
					// The editor is closed before the rows are cleared, so no open editor points
					// at a row that is about to vanish.
					this.HideEditor(true);
					this.lblSetumei.Text = "";
					
					// The form stays disabled until bgWorkerHyoji_RunWorkerCompleted re-enables it
					// in its finally block. If starting fails, the catch below re-enables it
					// instead.
					this.Enabled = false;
					this.Cursor = Cursors.WaitCursor;
					this.Ani_ProgressRev1.StartDsp();
					
					//一覧再表示
					this.spdMaster.ActiveSheet.RowCount = 0;
					// RowCount was set to 0 just above, so the sheet is empty while DoWork runs.
					this.lblCurrentName.Text = "";
					// RunWorkerAsync throws InvalidOperationException if the worker is already
					// busy. That case reaches the catch, which restores the form.
					this.bgWorkerHyoji.RunWorkerAsync();
					
					// 0 means the load was started, not that it finished; the rows arrive later in
					// RunWorkerCompleted.
					iRt = 0;
					
				}
				catch (Exception ex)
				{
					// SetProjectError and ClearProjectError keep the Visual Basic Err state in
					// step with this catch.
					ProjectData.SetProjectError(ex);
					Exception e = ex;
					// Frame 0 is this method, so the message ends with the declaring type and the
					// method name.
					StackFrame s = new StackTrace().GetFrame(0);
					sMsg = e.Message + "\r\n\r\n" + s.GetMethod().ReflectedType.ToString() + "\r\n" + s.GetMethod().Name;
					
					this.Enabled = true;
					this.Cursor = Cursors.Default;
					this.Ani_ProgressRev1.EndDsp();
					
					ProjectData.ClearProjectError();
				}
				finally
				{
					// A binary StrComp against "" is nonzero for any non-empty message.
					if (Strings.StrComp(sMsg, "", CompareMethod.Binary) != 0)
					{
						MessageBox.Show(sMsg, "得意先登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
						// On failure the form is switched to the InitErr mode.
						SubChangeMode(MyMode.InitErr);
					}
				}
				
				return iRt;
			}
		}

		/// <summary>
		/// Runs on the worker thread. e.Result carries -255 (failure) or 0 (success) to
		/// bgWorkerHyoji_RunWorkerCompleted.
		/// </summary>
		private void bgWorkerHyoji_DoWork(object sender, System.ComponentModel.DoWorkEventArgs e)
		{
			string sMsg = "";
			checked
			{
				try
				{
					// The default is failure, so an early return or an exception both reach the
					// error branch of the completed handler.
					e.Result = -255;
					
					
					// Invoke runs the delegate on the UI thread, because the search controls are
					// read there. The worker waits until the delegate finishes, so the conditions
					// are complete before GetToksk runs.
					this.Invoke((MethodInvoker)delegate {
					// The ref local aliases the shared m_Joken field. Every assignment below lands
					// in MDL_M32_Main.m_clsToksk, the object GetToksk is later called on.
					// Initialize resets the previous search first.
					ref CLS_M32_Toksk.gtypSearch clsTokskJoken = ref MDL_M32_Main.m_clsToksk.m_Joken;
					clsTokskJoken.Initialize();
					
					// The usage filter is set to All on every search, whatever the other controls
					// hold.
					clsTokskJoken.SiyoKbn = MstDef.defFindSiyoKbn.All;
					
					// The closing-type boxes add distinct powers of two (1 and 4), so both checked
					// raise SimeType by 5. Each box stays recoverable as its own bit.
					if (chkFindSimeTuki.Checked)
					{
						clsTokskJoken.SimeType = clsTokskJoken.SimeType + 1;
					}
					if (chkFindSimeTudo.Checked)
					{
						clsTokskJoken.SimeType = clsTokskJoken.SimeType + 4;
					}
					// The tax-process boxes add 1, 2 and 8. All three checked add 11; 4 is never
					// added here.
					if (chkFindTaxProcIkkatu.Checked)
					{
						clsTokskJoken.TaxProcKbn = clsTokskJoken.TaxProcKbn + 1;
					}
					if (chkFindTaxProcGyoSoto.Checked)
					{
						clsTokskJoken.TaxProcKbn = clsTokskJoken.TaxProcKbn + 2;
					}
					if (chkFindTaxProcNasi.Checked)
					{
						clsTokskJoken.TaxProcKbn = clsTokskJoken.TaxProcKbn + 8;
					}
					
					// These texts are copied as entered. Only the address text is trimmed.
					clsTokskJoken.SeqskCd = txtFindSeqskCd.Text;
					clsTokskJoken.Simebi = txtFindSimebi.Text;
					clsTokskJoken.Adr_Like = txtFindAdr.Text.Trim();
					clsTokskJoken.TokskBnrCd = txtFindTokskBnrCd.Text;
					clsTokskJoken.EigTntCd = txtFindEigTntCd.Text;
					
					// The business-unit filter is set only when the selected combo item's Tag is
					// non-blank. Otherwise JigyouCd keeps the value Initialize left.
					if (Conversions.ToString(this.cboItiranJigyou.SelectedItem.Tag).Trim().Length != 0)
					{
						clsTokskJoken.JigyouCd = Conversions.ToString(this.cboItiranJigyou.SelectedItem.Tag);
					}
					
					
					
					// The search box itself is trimmed, so the user also sees the trimmed text.
					txtJoken.Text = Strings.Trim(txtJoken.Text);
					if (txtJoken.Text.Length != 0)
					{
						// Only one of Cd_Like, Km_Like or Nm_Like is set. The code radio wins,
						// then the Km radio, and the name search is the fallback.
						if (radSearchCd.Checked)
						{ //コード前方一致
							clsTokskJoken.Cd_Like = txtJoken.Text;
						}
						else if (radSearchKm.Checked)
						{
							clsTokskJoken.Km_Like = txtJoken.Text;
						}
						else
						{
							clsTokskJoken.Nm_Like = txtJoken.Text;
						}
					}
					});
					

					//得意先情報を一括取得
					if (MDL_M32_Main.m_clsToksk.GetToksk(ref m_tokskData, ref sMsg) < 0) {
						// A negative result from GetToksk leaves e.Result at -255. Any text
						// GetToksk put in sMsg is shown by the finally block.
						return;
					}
					
					// Success is reported only after m_tokskData has been filled.
					e.Result = 0;
					
					
				}
				catch (Exception ex)
				{
					ProjectData.SetProjectError(ex);
					Exception e1 = ex;
					StackFrame s = new StackTrace().GetFrame(0);
					sMsg = e1.Message + "\r\n\r\n" + s.GetMethod().ReflectedType.ToString() + "\r\n" + s.GetMethod().Name;
					
					ProjectData.ClearProjectError();
				}
				finally
				{
					// This message box is raised from the worker's own finally block. The
					// completed handler keeps a separate sMsg.
					if (Strings.StrComp(sMsg, "", CompareMethod.Binary) != 0)
					{
						MessageBox.Show(sMsg, "得意先登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
					}
				}
			}
		}

		/// <summary>
		/// The handler is empty; nothing in this code reports progress.
		/// </summary>
		private void bgWorkerHyoji_ProgressChanged(object sender, System.ComponentModel.ProgressChangedEventArgs e)
		{
			checked
			{
			}
		}

		/// <summary>
		/// Runs on the UI thread after DoWork returns. It either shows the loaded rows or takes the
		/// error path, and always unlocks the form in finally.
		/// </summary>
		private void bgWorkerHyoji_RunWorkerCompleted(object sender, System.ComponentModel.RunWorkerCompletedEventArgs e)
		{
			String sMsg = "";
			checked
			{
				try
				{
					// Reads the -255 or 0 that DoWork stored. DoWork catches its own exceptions,
					// so e.Result is set on every path shown.
					if (Conversions.ToInteger(e.Result) < 0)
					{
						//エラー
						SubChangeMode(MyMode.InitErr);
						// The form handle and sMsg are passed by ref to FK01_FncToTopGamenEx after
						// the InitErr mode is set.
						IntPtr rtn = this.Handle;
						FK01.FK01_FncToTopGamenEx(ref rtn , ref sMsg);
					}
					else
					{
						//一覧再表示
						FarPoint.Win.Spread.SheetView sv = this.spdMaster.ActiveSheet;
						// One sheet row per fetched record. With zero records the styling, the
						// loop and the cell lock are skipped.
						sv.RowCount = m_tokskData.Count;
						if (sv.RowCount != 0)
						{
							// Column 1 gets the delete-check style for every row.
							sv.Cells[0, 1, sv.RowCount - 1, 1].StyleName = C_STYLENAME_DELCHK;
							// The text style for columns 2 to the last must come first. The lines
							// after it override single columns (integers, right-aligned text and
							// the check column 61), and would be undone if run before it.
							sv.Cells[0, 2, sv.RowCount - 1, sv.ColumnCount - 1].StyleName = C_STYLENAME_TEXT;
							sv.Cells[0, 73, sv.RowCount - 1, 73].StyleName = C_STYLENAME_INTEGER;
							sv.Cells[0, 75, sv.RowCount - 1, 75].StyleName = C_STYLENAME_INTEGER;
							sv.Cells[0, 52, sv.RowCount - 1, 52].StyleName = C_STYLENAME_INTEGER;
							sv.Cells[0, 81, sv.RowCount - 1, 81].StyleName = C_STYLENAME_INTEGER;
							sv.Cells[0, 105, sv.RowCount - 1, 105].StyleName = C_STYLENAME_INTEGER;
							sv.Cells[0, 78, sv.RowCount - 1, 78].StyleName = C_STYLENAME_INTEGER;
							sv.Cells[0, 58, sv.RowCount - 1, 58].StyleName = C_STYLENAME_TEXT_RIGHT;
							sv.Cells[0, 59, sv.RowCount - 1, 59].StyleName = C_STYLENAME_TEXT_RIGHT;
							sv.Cells[0, 61, sv.RowCount - 1, 61].StyleName = C_STYLENAME_DELCHK;
							// loopTo is inclusive, so with 3 records i runs 0, 1, 2.
							int loopTo = m_tokskData.Count - 1;
							for (int i = 0; i <= loopTo; i++)
							{
								// Strings.Trim turns a null field into an empty string. Fields
								// trimmed with .Trim() further down rely on a non-null value.
								sv.Cells[i, 2].Text = Strings.Trim(m_tokskData[i].CD);
								sv.Cells[i, 3].Text = Strings.Trim(m_tokskData[i].NM1);
								sv.Cells[i, 4].Text = Strings.Trim(m_tokskData[i].NM2);
								sv.Cells[i, 5].Text = Strings.Trim(m_tokskData[i].KEISYO_NM);
								sv.Cells[i, 6].Text = Strings.Trim(m_tokskData[i].RM);
								sv.Cells[i, 7].Text = Strings.Trim(m_tokskData[i].POST_NO);
								sv.Cells[i, 8].Text = Strings.Trim(m_tokskData[i].ADR1);
								sv.Cells[i, 9].Text = Strings.Trim(m_tokskData[i].ADR2);
								sv.Cells[i, 10].Text = Strings.Trim(m_tokskData[i].TELNO);
								sv.Cells[i, 11].Text = Strings.Trim(m_tokskData[i].FAXNO);
								sv.Cells[i, 12].Text = Strings.Trim(m_tokskData[i].MAIL);
								sv.Cells[i, 13].Text = Strings.Trim(m_tokskData[i].URL);
								sv.Cells[i, 14].Text = Strings.Trim(m_tokskData[i].KM);
								sv.Cells[i, 15].Text = Strings.Trim(m_tokskData[i].BIKOU);
								sv.Cells[i, 16].Text = Strings.Trim(m_tokskData[i].BIKOU2);
								sv.Cells[i, 17].Text = Strings.Trim(m_tokskData[i].BIKOU3);
								sv.Cells[i, 18].Text = Strings.Trim(m_tokskData[i].GOTANTOU);
								sv.Cells[i, 21].Text = Strings.Trim(m_tokskData[i].EIG_TNT_CD);
								sv.Cells[i, 22].Text = Strings.Trim(m_tokskData[i].EIG_TNT_RM);
								sv.Cells[i, 23].Text = Strings.Trim(m_tokskData[i].JIGYOU_CD);
								sv.Cells[i, 24].Text = Strings.Trim(m_tokskData[i].JIGYOU_RM);
								// Coded fields use two columns: the numeric value as text, then
								// its display name from the matching value list. Example: OYA_FL
								// goes to column 25 and its name, looked up in m_listSeqSiyoKbn,
								// to column 26.
								sv.Cells[i, 25].Text = Conversions.ToString((int) m_tokskData[i].OYA_FL);
								sv.Cells[i, 26].Text = MstDef.GetValListNm(ref MDL_M32_Main.m_listSeqSiyoKbn, (int) m_tokskData[i].OYA_FL);
								sv.Cells[i, 27].Text = Strings.Trim(m_tokskData[i].SEQSK_CD);
								sv.Cells[i, 33].Text = Strings.Trim(m_tokskData[i].NYUKIN_GRP_KBN);
								//■締め処理
								sv.Cells[i, 28].Value = m_tokskData[i].SIME_TYPE;
								// These closing fields are stored with Value, keeping the raw
								// values. Column 29 then gets the readable text built by
								// CreateSimeTypeString for row i.
								sv.Cells[i, 30].Value = m_tokskData[i].SIME_YMD1;
								sv.Cells[i, 31].Value = m_tokskData[i].CHUKET_MD;
								sv.Cells[i, 32].Value = m_tokskData[i].HONKET_MD;
								sv.Cells[i, 29].Text = CreateSimeTypeString(i);
								//■回収
								sv.Cells[i, 34].Text = m_tokskData[i].KAISYU_CD1.Trim();
								sv.Cells[i, 35].Text = m_tokskData[i].KAISYU_CD_TUDO.Trim();
								sv.Cells[i, 36].Text = m_tokskData[i].CHUKET_KAISYU_CD.Trim();
								sv.Cells[i, 37].Text = m_tokskData[i].HONKET_KAISYU_CD.Trim();
								//■請求書発行区分
								sv.Cells[i, 38].Text = Conversions.ToString((int) m_tokskData[i].SEK_PRN_FL);
								sv.Cells[i, 39].Text = MstDef.GetValListNm(ref MDL_M32_Main.m_listSekPrnFl, (int) m_tokskData[i].SEK_PRN_FL);
								//■消費税・外税内税計算処理区分
								sv.Cells[i, 40].Text = Conversions.ToString((int) m_tokskData[i].KNG_HSU_FL);
								sv.Cells[i, 41].Text = MstDef.GetValListNm(ref MDL_M32_Main.m_listKngHsuFl, (int) m_tokskData[i].KNG_HSU_FL);
								//■消費税・端数処理区分
								sv.Cells[i, 42].Text = Conversions.ToString((int) m_tokskData[i].TAX_PROC_FL);
								sv.Cells[i, 43].Text = MstDef.GetValListNm(ref MDL_M32_Main.m_listTaxProcFl, (int) m_tokskData[i].TAX_PROC_FL);
								//■消費税・変更時処理
								sv.Cells[i, 44].Text = Conversions.ToString((int) m_tokskData[i].TAX_HSU_FL);
								sv.Cells[i, 45].Text = MstDef.GetValListNm(ref MDL_M32_Main.m_listTaxHsuFl, (int) m_tokskData[i].TAX_HSU_FL);
								//■消費税原掛区分
								sv.Cells[i, 46].Text = Conversions.ToString((int) m_tokskData[i].GENKAKE_FL);
								sv.Cells[i, 47].Text = MstDef.GetValListNm(ref MDL_M32_Main.m_listGenkakeFl, (int) m_tokskData[i].GENKAKE_FL);
								//■得意先種別
								sv.Cells[i, 48].Text = Conversions.ToString((int) m_tokskData[i].TOKSK_SYUBETU);
								sv.Cells[i, 49].Text = MstDef.GetValListNm(ref MDL_M32_Main.m_listTokskSyubetu, (int) m_tokskData[i].TOKSK_SYUBETU);
								//■手数料区分
								sv.Cells[i, 50].Text = Conversions.ToString((int) m_tokskData[i].TESUURYO_FL);
								sv.Cells[i, 51].Text = MstDef.GetValListNm(ref MDL_M32_Main.m_listTesuuryoFl, (int) m_tokskData[i].TESUURYO_FL);
								//■手数料率
								sv.Cells[i, 52].Value = m_tokskData[i].TEGATA_SITE;
								//■相殺先請求得意先
								sv.Cells[i, 53].Text = Strings.Trim(m_tokskData[i].KOZA_CD);
								sv.Cells[i, 54].Text = Strings.Trim(m_tokskData[i].KOZA_NM);
								//■相殺先仕入先
								sv.Cells[i, 55].Text = Strings.Trim(m_tokskData[i].SOUSAI_SIRSK_CD);
								sv.Cells[i, 56].Text = Strings.Trim(m_tokskData[i].SOUSAI_SIRSK_RM);
								//■振込依頼人名
								sv.Cells[i, 60].Text = Strings.Trim(m_tokskData[i].IRAININ_NM);
								//■自動引落有無
								sv.Cells[i, 61].Value = m_tokskData[i].JIDO_HIKI_YOUHI;
								//■口座振替用集金口座
								sv.Cells[i, 62].Value = m_tokskData[i].JIDO_HIKI_KOZA_FL;
								// The bank account flag keeps its raw Value in column 62 and gets
								// its display name in 63.
								sv.Cells[i, 63].Text = MstDef.GetValListNm(ref MDL_M32_Main.m_listJidoHikiKozaFl, (int) (m_tokskData[i].JIDO_HIKI_KOZA_FL) );
								sv.Cells[i, 64].Text = m_tokskData[i].JIDO_BANK_CD.Trim();
								sv.Cells[i, 65].Text = m_tokskData[i].JIDO_BANK_NM.Trim();
								sv.Cells[i, 66].Text = m_tokskData[i].JIDO_SITEN_CD.Trim();
								sv.Cells[i, 67].Text = m_tokskData[i].JIDO_SITEN_NM.Trim();
								sv.Cells[i, 68].Text = Conversions.ToString((int) m_tokskData[i].JIDO_KOZA_SYU);
								sv.Cells[i, 69].Text = MstDef.GetValListNm(ref MDL_M32_Main.m_listJidoKozaSyu, (int) m_tokskData[i].JIDO_KOZA_SYU);
								sv.Cells[i, 70].Text = m_tokskData[i].JIDO_KOZA_NO.Trim();
								sv.Cells[i, 71].Text = m_tokskData[i].JIDO_MEIGI.Trim();
								// Columns 57 and 59 are stored untrimmed, while column 58 is
								// trimmed and right-aligned.
								sv.Cells[i, 57].Text = m_tokskData[i].YAYOI_HJO;
								sv.Cells[i, 58].Text = Strings.Trim(m_tokskData[i].BUGYO_TORISK);
								sv.Cells[i, 59].Text = m_tokskData[i].DAIJIN_HJO;
								//■有効期限付入金情報          
								sv.Cells[i, 72].Text = Com06.Com06_DayFmt(Strings.Trim(m_tokskData[i].YSN_T_DAY));
								sv.Cells[i, 73].Value = m_tokskData[i].YSN_T_GAK;
								sv.Cells[i, 74].Text = Com06.Com06_DayFmt(Strings.Trim(m_tokskData[i].YSN_R_DAY));
								sv.Cells[i, 75].Value = m_tokskData[i].YSN_R_GAK;
								//■保障金情報
								sv.Cells[i, 76].Text = Conversions.ToString((int) m_tokskData[i].HOSYO_SEIQ_FL);
								sv.Cells[i, 77].Text = MstDef.GetValListNm(ref MDL_M32_Main.m_listHosyoSeqFl, (int) m_tokskData[i].HOSYO_SEIQ_FL);
								sv.Cells[i, 78].Value = m_tokskData[i].HOSYO_NISSU;
								sv.Cells[i, 79].Text = Conversions.ToString((int) m_tokskData[i].TKA_SYURUI);
								sv.Cells[i, 80].Text = MstDef.GetValListNm(ref MDL_M32_Main.m_listTkaSyurui, (int) m_tokskData[i].TKA_SYURUI);
								sv.Cells[i, 81].Value = m_tokskData[i].TKA_KAKE_RATE;
								//■リース情報
								sv.Cells[i, 82].Text = Conversions.ToString((int) m_tokskData[i].TKA_SYURUI_RENT);
								sv.Cells[i, 83].Text = MstDef.GetValListNm(ref MDL_M32_Main.m_listTkaSyuruiRent, (int) m_tokskData[i].TKA_SYURUI_RENT);
								sv.Cells[i, 84].Value = m_tokskData[i].TKA_KAKE_RATE_RENT;
								//■帳票出力区分
								sv.Cells[i, 85].Text = Conversions.ToString((int) m_tokskData[i].NHN_PRN_FL);
								sv.Cells[i, 86].Text = MstDef.GetValListNm(ref MDL_M32_Main.m_listNhnPrnFl, (int) m_tokskData[i].NHN_PRN_FL);
								sv.Cells[i, 87].Text = Conversions.ToString((int) m_tokskData[i].NHNSEQ_PRN_FL);
								sv.Cells[i, 88].Text = MstDef.GetValListNm(ref MDL_M32_Main.m_listNhnSeqPrnFl, (int) m_tokskData[i].NHNSEQ_PRN_FL);
								sv.Cells[i, 89].Text = Conversions.ToString((int) m_tokskData[i].HIKITORI_PRN_FL);
								sv.Cells[i, 90].Text = MstDef.GetValListNm(ref MDL_M32_Main.m_listHikitoriPrnFl, (int) m_tokskData[i].HIKITORI_PRN_FL);
								sv.Cells[i, 91].Text = Conversions.ToString((int) m_tokskData[i].KENSYU_PRN_FL);
								sv.Cells[i, 92].Text = MstDef.GetValListNm(ref MDL_M32_Main.m_listKensyuPrnFl, (int) m_tokskData[i].KENSYU_PRN_FL);
								//■得意先分類
								sv.Cells[i, 93].Text = Strings.Trim(m_tokskData[i].TOKSK_BNR_CD);
								sv.Cells[i, 94].Text = Strings.Trim(m_tokskData[i].TOKSK_BNR_NM);
								sv.Cells[i, 95].Text = Strings.Trim(m_tokskData[i].TOKSK_KBN1);
								sv.Cells[i, 96].Text = Strings.Trim(m_tokskData[i].TOKSK_KBN2);
								sv.Cells[i, 97].Text = Strings.Trim(m_tokskData[i].TOKSK_KBN3);
								sv.Cells[i, 98].Text = Strings.Trim(m_tokskData[i].TOKSK_KBN4);
								sv.Cells[i, 99].Text = Strings.Trim(m_tokskData[i].TOKSK_KBN5);
								// Columns 19 and 20 are filled here, out of positional order, with
								// the usage value and its name.
								sv.Cells[i, 19].Text = Conversions.ToString((int) m_tokskData[i].SIYO_KBN);
								sv.Cells[i, 20].Text = MstDef.GetValListNm(ref MDL_M32_Main.m_listSiyoKbn, (int) m_tokskData[i].SIYO_KBN);
								// Columns 100 and 101 hold derived text built from the stored
								// dates and flag, not the raw fields.
								sv.Cells[i, 100].Text = CreateSeiqSimString(m_tokskData[i].SEIQ_SIM_YMD, m_tokskData[i].SEIQ_FL);
								sv.Cells[i, 101].Text = CreateSeiqKakuteiString(m_tokskData[i].SEIQ_KAKUTEI_YMD);
								sv.Cells[i, 102].Text = m_tokskData[i].TRK_YMD;
								sv.Cells[i, 103].Text = m_tokskData[i].MNT_YMD;
								sv.Cells[i, 104].Text = m_tokskData[i].INPMAN;
								// CNTER is kept as a raw value under column 105's integer style.
								// JIGYOU_CD goes into column 23 and again into column 106.
								sv.Cells[i, 105].Value = m_tokskData[i].CNTER;
								//非表紙項目
								sv.Cells[i, 106].Text = Strings.Trim(m_tokskData[i].JIGYOU_CD);
							}
							// Locks are applied over rows 0 to RowCount-1. A negative result
							// returns at once, skipping the combo refill and cursor setup; the
							// finally block still unlocks the form.
							if (SetSpdCellLock(0, sv.RowCount - 1, ref sMsg) < 0) {
								return;
							}
						}
						
						sv = null;

						// The combo is cleared before refilling so items are not duplicated on
						// each reload.
						this.cboItiranNyukinGrpKbn.Items.Clear();
						FK04.FK04_SetCombo_NyukinGrp(true, ref sMsg, new object[] { this.cboItiranNyukinGrpKbn });

						//このままだと最終列に新<>ボタンが必ず付くんで
						//それを消す
						if (SpdAddRow() < 0)
						{
							// If SpdAddRow fails, the active-cell setup and the mode change below
							// are skipped.
							return;
						}
						
						//'一番最初の行番号を表示
						SetCurrentName(this.spdMaster.ActiveSheet.ActiveRowIndex);
						
						//初期位置は「コード」
						this.spdMaster.ActiveSheet.SetActiveCell(0, 4);
						// Showing column 4 aligned top-left first scrolls the sheet to its
						// top-left corner.
						this.spdMaster.ShowActiveCell(FarPoint.Win.Spread.VerticalPosition.Top, FarPoint.Win.Spread.HorizontalPosition.Left);
						
						
						this.spdMaster.ActiveSheet.SetActiveCell(0, 1);
						// With Nearest alignment, moving to column 1 leaves the scroll position
						// from the step above.
						this.spdMaster.ShowActiveCell(FarPoint.Win.Spread.VerticalPosition.Nearest, FarPoint.Win.Spread.HorizontalPosition.Nearest);
						
						// The editor opens on row 0, column 1, and ShowSetumei fills the help
						// label for that same cell.
						this.ShowEditor(0, 1);
						
						ShowSetumei(0, 1);
						
						// The list mode is entered only after a successful load.
						SubChangeMode(MyMode.ItiranInit);
					}
					
					
					
				}
				catch (Exception ex)
				{
					ProjectData.SetProjectError(ex);
					Exception e1 = ex;
					StackFrame s = new StackTrace().GetFrame(0);
					sMsg = e1.Message + "\r\n\r\n" + s.GetMethod().ReflectedType.ToString() + "\r\n" + s.GetMethod().Name;
					
					ProjectData.ClearProjectError();
				}
				finally
				{
					// The form is unlocked here on every path, pairing with the lock set in
					// FncShowItiran.
					this.Enabled = true;
					this.Cursor = Cursors.Default;
					this.Ani_ProgressRev1.EndDsp();
					if (Strings.StrComp(sMsg, "", CompareMethod.Binary) != 0)
					{
						MessageBox.Show(sMsg, "得意先登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
					}
				}
			}
		}

		//=========================================================================================
		// ■内　容　：　Ｆ５：登録処理
		//   機　能　：「Ｆ５」ボタン押下時に実行されます。
		//   引き数　：
		//　　　　　　なし
		//   機　能　：
		//      「Ｆ５」ボタン押下時に実行されます。
		//  　　選択された操作に対応した処理を実行します。
		// 　　　登録処理を実行します。
		//   備　考　：
		//=========================================================================================
		protected override void SubF5Syori()
		{

			// sMsg stays empty unless an exception is caught.
			string sMsg = "";

			// bLckFlag records that the update worker was started. While it is false, finally
			// restores the form; once true, this method leaves the form disabled.
			bool bLckFlag = false;

			checked
			{
				try
				{

					//■画面表示の一時無効化
					this.HideEditor(true);
					this.lblSetumei.Text = "";

					this.Enabled = false;
					this.Cursor = Cursors.WaitCursor;
					this.Ani_ProgressRev1.StartDsp();

					// Only the list and detail targets run a check. Any other m_curTaisyo value
					// goes straight to the update.
					switch (m_curTaisyo)
					{

						case enmTaisyo.Itiran:
							//■エラーチェック
							if (FncErrCheckItiran() < 0)
							{
								// Returning here still runs finally. bLckFlag is still false, so
								// the form is re-enabled.
								return;
							}
							break;
						case enmTaisyo.Kobetu:
							//■エラーチェック
							if (FncErrCheckKobetu() < 0)
							{
								return;
							}
							break;
					}

					// The flag is set just before RunWorkerAsync, so a failed check never leaves
					// the form locked.
					bLckFlag = true;
					this.bgWorkerKousin.RunWorkerAsync();
				}
				catch (Exception ex)
				{
					ProjectData.SetProjectError(ex);
					Exception e = ex;
					StackFrame s = new StackTrace().GetFrame(0);
					sMsg = e.Message + "\r\n\r\n" + s.GetMethod().ReflectedType.ToString() + "\r\n" + s.GetMethod().Name;

					ProjectData.ClearProjectError();
				}
				finally
				{
					if (Strings.StrComp(sMsg, "", CompareMethod.Binary) != 0)
					{
						MessageBox.Show(sMsg, "得意先登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
					}

					if (!bLckFlag)
					{
						this.Enabled = true;
						this.Cursor = Cursors.Default;
						this.Ani_ProgressRev1.EndDsp();
					}
				}
			}
		}

		//=========================================================================================
		// ■内　容　：　Ｆ６：条件クリア処理
		//   機　能　：「Ｆ６」ボタン押下時に実行されます。
		//   引き数　：
		//　　　　　　なし
		//   機　能　：
		//      「Ｆ６」ボタン押下時に実行されます。
		//      選択された操作に対応した処理を実行します。
		//      条件クリア処理を実行します。
		//   備　考　：
		//=========================================================================================
		protected override void SubF6Syori()
		{

			string sMsg = "";

			checked
			{
				try
				{

					// The list and detail targets reset different parts of the form. Other values
					// change nothing but still reach finally.
					switch (m_curTaisyo)
					{

						case enmTaisyo.Itiran:

							//■メッセージ表示無効
							this.HideEditor(true);

							//■変更チェック
							if (this.btnF5.Enabled)
							{
								// Unlike the prompt in FncShowItiran, Button1 makes "Yes"
								// (discard) the default here.
								if (MessageBox.Show("表示内容を破棄してよろしいですか？", "得意先登録", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) == System.Windows.Forms.DialogResult.No)
								{
									//■一覧にこのまま

									//■メッセージ表示戻す
									if (this.m_curRow < 0)
									{
										// A negative m_curRow means no cell is current, so the
										// editor falls back to row 0, column 2.
										this.ShowEditor(0, 2);
									}
									else
									{
										this.ShowEditor(this.m_curRow, this.m_curCol);
									}

									return;
								}
							}

							//■一覧の初期化
							this.spdMaster.ActiveSheet.RowCount = 0;
							// After clearing, SpdAddRow supplies the sheet's starting row. Its
							// result is not checked here.
							this.SpdAddRow();

							//■初期位置は「コード」
							this.spdMaster.ActiveSheet.SetActiveCell(0, 4);
							// Same two-step scroll as after a load: top-left on column 4, then
							// column 1 with Nearest.
							this.spdMaster.ShowActiveCell(FarPoint.Win.Spread.VerticalPosition.Top, FarPoint.Win.Spread.HorizontalPosition.Left);


							this.spdMaster.ActiveSheet.SetActiveCell(0, 1);
							this.spdMaster.ShowActiveCell(FarPoint.Win.Spread.VerticalPosition.Nearest, FarPoint.Win.Spread.HorizontalPosition.Nearest);

							//■検索条件のコードの位置にカーソル移動
							this.ShowEditor(0, 1);

							//■説明を空白
							this.lblSetumei.Text = "";


							this.lblCurrentName.Text = "";

							//コードに移動
							this.txtJoken.Text = "";
							// Emptying the search text and focusing it starts the next search from
							// scratch.
							this.ActiveControl = this.txtJoken;

							SubChangeMode(MyMode.ItiranInit);
							break;

						case enmTaisyo.Kobetu:

							//■変更チェック
							if (this.btnF5.Enabled)
							{
								// With unsaved detail edits and "No", focus returns to txtNm1 and
								// the fields are kept.
								if (MessageBox.Show("表示内容を破棄してよろしいですか？", "得意先登録", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)== System.Windows.Forms.DialogResult.No)
								{
									//■このままにする
									this.ActiveControl = this.txtNm1;
									return;
								}
							}

							//■画面を初期化
							this.KobetuInitContorl();
							//■カーソル移動
							this.ActiveControl = this.txtCd;

							// After KobetuInitContorl clears the detail fields, focus moves to the
							// code box and the detail mode is entered.
							SubChangeMode(MyMode.KobetuInit);
							break;
					}

				}
				catch (Exception ex)
				{
					ProjectData.SetProjectError(ex);
					Exception e = ex;
					StackFrame s = new StackTrace().GetFrame(0);
					sMsg = e.Message + "\r\n\r\n" + s.GetMethod().ReflectedType.ToString() + "\r\n" + s.GetMethod().Name;

					ProjectData.ClearProjectError();
				}
				finally
				{
					// Runs on every path, so the form is always enabled again and the animation
					// stopped when F6 finishes.
					this.Enabled = true;
					this.Cursor = Cursors.Default;
					this.Ani_ProgressRev1.EndDsp();
					if (Strings.StrComp(sMsg, "", CompareMethod.Binary) != 0)
					{
						MessageBox.Show(sMsg, "得意先登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
					}
				}
			}
		}


		//=========================================================================================
		// ■内　容　：　Ｆ７：削除処理
		//   機　能　：「Ｆ７」ボタン押下時に実行されます。
		//   引き数　：
		//　　　　　　なし
		//   機　能　：
		//      「Ｆ７」ボタン押下時に実行されます。
		//   備　考　：
		//=========================================================================================
		protected override void SubF7Syori()
		{
		}

	}
}
