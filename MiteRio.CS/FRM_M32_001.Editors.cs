/*
 * Drives in-grid editing of the customer sheet in spdMaster. SetEditor picks and sets up one
 * overlay control for the cell at m_curRow, m_curCol and keeps it in m_curEditor. HideEditor later
 * writes it back through CellUpdateFromEditor, hides it and clears m_curEditor, while
 * SetLineBackColor sets one row's locks and colours. m_curEditor is the shared state: null means
 * no cell is being edited, and both write-back methods return at once on null. Overlay controls
 * such as txtItiranStr, txtItiranNum and txtItiranMstCd are shared across columns and reset from
 * the matching detail-form control on each SetEditor call; when a change is detected the row is
 * flagged, dependent columns are fixed up, a row may be appended and the form moves to
 * MyMode.ItiranChanged.
 */
using System;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace MiteRio
{
	public partial class FRM_M32_001 : FRM_COM01_001
	{
		//------------------------------------------------------------------------------
		//	機　能:エディタの設定
		//	引　数:
		//	戻り値:
		//------------------------------------------------------------------------------
		private void SetEditor()
		{

			// Only picks and configures the editor for the current cell; this method does not copy
			// the cell's value into the editor.
			FarPoint.Win.Spread.SheetView spdSheet;

			// The sheet is passed to the helper by ref and then assigned back, so whatever sheet
			// reference the helper leaves becomes the active sheet again.
			spdSheet = this.spdMaster.ActiveSheet;
			bool ret = SpdComm.GetCellState_Editable(ref spdSheet, this.m_curRow, this.m_curCol);
			this.spdMaster.ActiveSheet = spdSheet;
			// A locked cell gets no editor; with m_curEditor null, HideEditor and
			// CellUpdateFromEditor do nothing for it later.
			if (ret == false)
			{
				//編集不可
				this.m_curEditor = null;
				return;
			}

			// Reset to Both on every call because columns 60, 64, 65, 67, 70 and 71 copy
			// AllowSpace from their detail control, and without this reset that setting would stay
			// on txtItiranStr for the next text column.
			this.txtItiranStr.AllowSpace = GrapeCity.Win.Editors.AllowSpace.Both;

			switch (this.m_curCol)
			{
				// An empty column 102 marks a new, unsaved row; only then can the code be typed,
				// so an existing row's code gets no editor even though the cell passed the
				// editable check.
				case 2:
				//得意先コード  '2128
					//新規
					if (this.spdMaster.ActiveSheet.Cells[this.m_curRow, 102].Text == "" )
					{
						this.m_curEditor = this.txtItiranCd;
					}
					else 
					{
						this.m_curEditor = null;
					}
					break;
				case 3:
				//得意先名１（漢）
					//チェンジ
					{
						// Each text column reuses txtItiranStr, copying MaxLength, ImeMode and
						// Format from the detail-form control for the same field, so the grid
						// accepts the same input as the form.
						var withBlock = this.txtNm1;
						this.txtItiranStr.MaxLength = withBlock.MaxLength;
						this.txtItiranStr.ImeMode = withBlock.ImeMode;
						this.txtItiranStr.Format = withBlock.Format;
					}
					this.m_curEditor = this.txtItiranStr;
					//チェンジ
					this.txtItiranKm.Text = "";
					this.ImeComp.SetReadingStringOutput(this.txtItiranStr, new GrapeCity.Win.Editors.ReadingStringOutput(this.txtItiranKm, GrapeCity.Win.Editors.ReadingStringOutputMode.Hiragana));
					break;
				case 4:
				//得意先名１（カナ）
					//チェンジ
					{
						var withBlock = this.txtNm2;
						this.txtItiranStr.MaxLength = withBlock.MaxLength;
						this.txtItiranStr.ImeMode = withBlock.ImeMode;
						this.txtItiranStr.Format = withBlock.Format;
					}
					this.m_curEditor = this.txtItiranStr;
					//チェンジ
					this.txtItiranKm.Text = "";
					// Same reading capture as column 3, but the append to column 14 in
					// CellUpdateFromEditor happens only for column 3.
					this.ImeComp.SetReadingStringOutput(this.txtItiranStr, new GrapeCity.Win.Editors.ReadingStringOutput(this.txtItiranKm, GrapeCity.Win.Editors.ReadingStringOutputMode.Hiragana));
					break;
				// Column 5 has its own combo; on write-back it is handled like column 33, by its
				// trimmed text rather than by an item tag.
				case 5:
				//敬称
					//コンボ
					this.m_curEditor = this.cboItiranKeisyoNm;
					break;
				case 6:
				//通称名
					//チェンジ
					{
						var withBlock = this.txtRm;
						this.txtItiranStr.MaxLength = withBlock.MaxLength;
						this.txtItiranStr.ImeMode = withBlock.ImeMode;
						this.txtItiranStr.Format = withBlock.Format;
					}
					this.m_curEditor = this.txtItiranStr;
					break;
				case 7:
				//郵便番号
					//チェンジ
					{
						var withBlock = this.txtPostNo;
						this.txtItiranStr.MaxLength = withBlock.MaxLength;
						this.txtItiranStr.ImeMode = withBlock.ImeMode;
						this.txtItiranStr.Format = withBlock.Format;
					}
					this.m_curEditor = this.txtItiranStr;
					break;
				case 8:
				//住所１
					//チェンジ
					{
						var withBlock = this.txtAdr1;
						this.txtItiranStr.MaxLength = withBlock.MaxLength;
						this.txtItiranStr.ImeMode = withBlock.ImeMode;
						this.txtItiranStr.Format = withBlock.Format;
					}
					this.m_curEditor = this.txtItiranStr;
					break;
				case 9:
				//住所２
					//チェンジ
					{
						var withBlock = this.txtAdr2;
						this.txtItiranStr.MaxLength = withBlock.MaxLength;
						this.txtItiranStr.ImeMode = withBlock.ImeMode;
						this.txtItiranStr.Format = withBlock.Format;
					}
					this.m_curEditor = this.txtItiranStr;
					break;
				case 10:
				//電話番号
					//チェンジ
					{
						var withBlock = this.txtTelno;
						this.txtItiranStr.MaxLength = withBlock.MaxLength;
						this.txtItiranStr.ImeMode = withBlock.ImeMode;
						this.txtItiranStr.Format = withBlock.Format;
					}
					this.m_curEditor = this.txtItiranStr;
					break;
				case 11:
				//FAX番号
					//チェンジ
					{
						var withBlock = this.txtFaxno;
						this.txtItiranStr.MaxLength = withBlock.MaxLength;
						this.txtItiranStr.ImeMode = withBlock.ImeMode;
						this.txtItiranStr.Format = withBlock.Format;
					}
					this.m_curEditor = this.txtItiranStr;
					break;
				case 12:
				//メールアドレス
					//チェンジ
					{
						var withBlock = this.txtMail;
						this.txtItiranStr.MaxLength = withBlock.MaxLength;
						this.txtItiranStr.ImeMode = withBlock.ImeMode;
						this.txtItiranStr.Format = withBlock.Format;
                    }
					this.m_curEditor = this.txtItiranStr;
					break;
				case 13:
				//ＵＲＬ
					//チェンジ
					{
						var withBlock = this.txtUrl;
						this.txtItiranStr.MaxLength = withBlock.MaxLength;
						this.txtItiranStr.ImeMode = withBlock.ImeMode;
						this.txtItiranStr.Format = withBlock.Format;
					}
					this.m_curEditor = this.txtItiranStr;
					break;
				case 14:
				//決済関連
					//チェンジ
					{
						var withBlock = this.txtKm;
						this.txtItiranStr.MaxLength = withBlock.MaxLength;
						this.txtItiranStr.ImeMode = withBlock.ImeMode;
						this.txtItiranStr.Format = withBlock.Format;
					}
					this.m_curEditor = this.txtItiranStr;
					break;
				case 15:
				//備考
					//チェンジ
					{
						var withBlock = this.txtBikou;
						this.txtItiranStr.MaxLength = withBlock.MaxLength;
						this.txtItiranStr.ImeMode = withBlock.ImeMode;
						this.txtItiranStr.Format = withBlock.Format;
					}
					this.m_curEditor = this.txtItiranStr;
					break;
				case 16:
				//備考2
					//チェンジ
					{
						var withBlock = this.txtBikou2;
						this.txtItiranStr.MaxLength = withBlock.MaxLength;
						this.txtItiranStr.ImeMode = withBlock.ImeMode;
						this.txtItiranStr.Format = withBlock.Format;
					}
					this.m_curEditor = this.txtItiranStr;
					break;
				case 17:
				//備考3
					//チェンジ
					{
						var withBlock = this.txtBikou3;
						this.txtItiranStr.MaxLength = withBlock.MaxLength;
						this.txtItiranStr.ImeMode = withBlock.ImeMode;
						this.txtItiranStr.Format = withBlock.Format;
					}
					this.m_curEditor = this.txtItiranStr;
					break;
				// Columns 95 to 99 all take the limits of txtTokskKbn1.
				case 95:
				case 96:
				case 97:
				case 98:
				case 99:
				//特殊取引先
					//チェンジ
					{
						var withBlock = this.txtTokskKbn1;
						this.txtItiranStr.MaxLength = withBlock.MaxLength;
						this.txtItiranStr.ImeMode = withBlock.ImeMode;
						this.txtItiranStr.Format = withBlock.Format;
					}
					this.m_curEditor = this.txtItiranStr;
					break;
				// SetItiranCboList fills the shared cboItiranCombo for this row and column before
				// it is used; on write-back the selected item's Tag goes into the column to the
				// left, here column 23.
				case 24:
				//入金サイクル
					//コンボ
					this.SetItiranCboList(this.m_curRow, this.m_curCol);
					this.m_curEditor = this.cboItiranCombo;
					break;
				case 93:
				//締日基準
					//コード
					this.txtItiranMstCd.orgTargetMaster = Ctl_GcCdBox.CdBoxMstType.TokskBnr;
					this.txtItiranMstCd.m_SeqSansyoGamen = false;
					this.m_curEditor = this.txtItiranMstCd;
					break;
				case 21:
				//担当者
					//コード
					this.txtItiranMstCd.orgTargetMaster = Ctl_GcCdBox.CdBoxMstType.Tanto;
					this.txtItiranMstCd.m_SeqSansyoGamen = false;
					this.m_curEditor = this.txtItiranMstCd;
					break;
				case 27:
				//親得意先ｺｰﾄﾞ
					//コード
					this.txtItiranMstCd.orgTargetMaster = Ctl_GcCdBox.CdBoxMstType.Seqsk;
					this.txtItiranMstCd.m_SeqSansyoGamen = false;
					this.m_curEditor = this.txtItiranMstCd;
					break;
				case 33:
				//入金グループ区分
					//コンボ
					this.cboItiranNyukinGrpKbn.ImeMode = this.cboNyukinGrpKbn.ImeMode;
					this.cboItiranNyukinGrpKbn.MaxLength = this.cboNyukinGrpKbn.MaxLength;
					this.m_curEditor = this.cboItiranNyukinGrpKbn;
					break;
				case 29:
				//締日
					//コンボ
					this.SetItiranCboList(this.m_curRow, this.m_curCol);
					this.m_curEditor = this.cboItiranCombo;
					break;
				case 34:
				case 35:
				case 36:
				case 37:
				//回収条件
					//コード
					this.txtItiranMstCd.orgTargetMaster = Ctl_GcCdBox.CdBoxMstType.Kaisyu;
					this.txtItiranMstCd.m_SeqSansyoGamen = false;
					this.m_curEditor = this.txtItiranMstCd;
					break;
				case 72:
				case 74:
				//決定年月日
					//日付
					this.m_curEditor = this.txtItiranDate;
					break;
				case 73:
					//前年度取引金
					//金額
					{
						var withBlock = this.txtYsn_t_gak;
						// SetInputFields gets the form control's orgInputIntKeta and
						// orgInputDecKeta, and its min and max are copied too, so txtItiranNum
						// enforces the same range as the detail field.
						this.txtItiranNum.SetInputFields(withBlock.orgInputIntKeta, withBlock.orgInputDecKeta, "");
						this.txtItiranNum.orgMaxValue = withBlock.orgMaxValue;
						this.txtItiranNum.orgMinValue = withBlock.orgMinValue;
					}
					this.m_curEditor = this.txtItiranNum;
					break;
				case 75:
					//前年度入金額
					//金額
					{
						var withBlock = this.txtYsn_r_gak;
						this.txtItiranNum.SetInputFields(withBlock.orgInputIntKeta, withBlock.orgInputDecKeta, "");
						this.txtItiranNum.orgMaxValue = withBlock.orgMaxValue;
						this.txtItiranNum.orgMinValue = withBlock.orgMinValue;
					}
					this.m_curEditor = this.txtItiranNum;
					break;
				case 39:
				case 41:
				case 43:
				case 45:
				case 47:
				case 49:
				case 51:
				case 77:
				case 80:
				case 83:
				case 86:
				case 88:
				case 90:
				case 92:
				//｢は」「あるいは」「以下」「全て」「掛け」「手形」「現金」...
					//コンボ
					this.SetItiranCboList(this.m_curRow, this.m_curCol);
					this.m_curEditor = this.cboItiranCombo;
					break;
				case 81:
				case 84:
					//手形サイト
					//金額
					{
						var withBlock = this.txtTkaKakeRate;
						// Columns 81 and 84 both take the digits and range of txtTkaKakeRate.
						this.txtItiranNum.SetInputFields(withBlock.orgInputIntKeta, withBlock.orgInputDecKeta, "");
						this.txtItiranNum.orgMaxValue = withBlock.orgMaxValue;
						this.txtItiranNum.orgMinValue = withBlock.orgMinValue;
					}
					this.m_curEditor = this.txtItiranNum;
					break;
				case 18:
					//保証人
					//チェンジ
					{
						var withBlock = this.txtGotantou;
						this.txtItiranStr.MaxLength = withBlock.MaxLength;
						this.txtItiranStr.ImeMode = withBlock.ImeMode;
						this.txtItiranStr.Format = withBlock.Format;
					}
					this.m_curEditor = this.txtItiranStr;
					break;
				case 52:
					//決済ｻｲﾄ
					//金額
					{
						var withBlock = this.txtTegataSite;
						this.txtItiranNum.SetInputFields(withBlock.orgInputIntKeta, withBlock.orgInputDecKeta, "");
						this.txtItiranNum.orgMaxValue = withBlock.orgMaxValue;
						this.txtItiranNum.orgMinValue = withBlock.orgMinValue;
					}
					this.m_curEditor = this.txtItiranNum;
					break;
				case 53:
					//決済銀行
					//コード
					this.txtItiranMstCd.orgTargetMaster = Ctl_GcCdBox.CdBoxMstType.Koza;
					this.txtItiranMstCd.m_SeqSansyoGamen = false;
					this.m_curEditor = this.txtItiranMstCd;
					break;
				case 55:
					//親仕入ｺｰﾄﾞ
					//コード
					this.txtItiranMstCd.orgTargetMaster = Ctl_GcCdBox.CdBoxMstType.Sirsk;
					this.txtItiranMstCd.m_SeqSansyoGamen = true;
					this.m_curEditor = this.txtItiranMstCd;
					break;
				case 60:
					//依頼人名
					//チェンジ
					{
						var withBlock = this.txtIraininNm;
						// Copying AllowSpace overrides the Both value set before the switch, for
						// this column only until the next call.
						this.txtItiranStr.AllowSpace = withBlock.AllowSpace;
						this.txtItiranStr.MaxLength = withBlock.MaxLength;
						this.txtItiranStr.ImeMode = withBlock.ImeMode;
						this.txtItiranStr.Format = withBlock.Format;
					}
					this.m_curEditor = this.txtItiranStr;
					break;
				case 63:
					//依頼人情報
					//コンボ
					this.SetItiranCboList(this.m_curRow, this.m_curCol);
					this.m_curEditor = this.cboItiranCombo;
					break;
				case 64:
					//自動振込依頼人銀行コード
					//チェンジ
					{
						var withBlock = this.txtJidoBankCd;
						this.txtItiranStr.AllowSpace = withBlock.AllowSpace;
						this.txtItiranStr.MaxLength = withBlock.MaxLength;
						this.txtItiranStr.ImeMode = withBlock.ImeMode;
						this.txtItiranStr.Format = withBlock.Format;
					}
					this.m_curEditor = this.txtItiranStr;
					break;
				case 65:
					//自動振込依頼人銀行名
					//チェンジ
					{
						var withBlock = this.txtJidoBankNm;
						this.txtItiranStr.AllowSpace = withBlock.AllowSpace;
						this.txtItiranStr.MaxLength = withBlock.MaxLength;
						this.txtItiranStr.ImeMode = withBlock.ImeMode;
						this.txtItiranStr.Format = withBlock.Format;
					}
					this.m_curEditor = this.txtItiranStr;
					break;
				case 66:
					//自動振込依頼人支店コード
					//チェンジ
					{
						var withBlock = this.txtJidoSitenCd;
						this.txtItiranStr.MaxLength = withBlock.MaxLength;
						this.txtItiranStr.ImeMode = withBlock.ImeMode;
						this.txtItiranStr.Format = withBlock.Format;
					}
					this.m_curEditor = this.txtItiranStr;
					break;
				case 67:
					//自動振込依頼人支店名
					//チェンジ
					{
						var withBlock = this.txtJidoSitenNm;
						this.txtItiranStr.AllowSpace = withBlock.AllowSpace;
						this.txtItiranStr.MaxLength = withBlock.MaxLength;
						this.txtItiranStr.ImeMode = withBlock.ImeMode;
						this.txtItiranStr.Format = withBlock.Format;
					}
					this.m_curEditor = this.txtItiranStr;
					break;
				case 69:
					//自動振込依頼人口座区分
					//コンボ
					this.SetItiranCboList(this.m_curRow, this.m_curCol);
					this.m_curEditor = this.cboItiranCombo;
					break;
				case 70:
					//自動振込依頼人口座番号
					//チェンジ
					{
						var withBlock = this.txtJidoKozaNo;
						this.txtItiranStr.AllowSpace = withBlock.AllowSpace;
						this.txtItiranStr.MaxLength = withBlock.MaxLength;
						this.txtItiranStr.ImeMode = withBlock.ImeMode;
						this.txtItiranStr.Format = withBlock.Format;
					}
					this.m_curEditor = this.txtItiranStr;
					break;
				case 71:
					//自動振込依頼人名義人
					//チェンジ
					{
						var withBlock = this.txtJidoMeigi;
						this.txtItiranStr.AllowSpace = withBlock.AllowSpace;
						this.txtItiranStr.MaxLength = withBlock.MaxLength;
						this.txtItiranStr.ImeMode = withBlock.ImeMode;
						this.txtItiranStr.Format = withBlock.Format;
					}
					this.m_curEditor = this.txtItiranStr;
					break;
				case 57:
					//所轄省庁
					//チェンジ
					this.m_curEditor = this.txtItiranYayoiHjo;
					break;
				case 58:
					//業務
					//チェンジ
					this.m_curEditor = this.txtItiranBugyoTorisk;
					break;
				case 59:
					//大臣秘匿名
					//チェンジ
					this.m_curEditor = this.txtItiranDaijinHjo;
					break;
				case 20:
				case 26:
					//休止 '2016
					//コンボ
					this.SetItiranCboList(this.m_curRow, this.m_curCol);
					this.m_curEditor = this.cboItiranCombo;
					break;
				case 78:
					//保証日数
					//金額
					{
						var withBlock = this.txtHosyoNissu;
						this.txtItiranNum.SetInputFields(withBlock.orgInputIntKeta, withBlock.orgInputDecKeta, "");
						this.txtItiranNum.orgMaxValue = withBlock.orgMaxValue;
						this.txtItiranNum.orgMinValue = withBlock.orgMinValue;
					}
					this.m_curEditor = this.txtItiranNum;
					break;
				case 61:
					//得意先グループ区分 '#2103
					break;
				default:
					//対象外
					this.m_curEditor = null;
					break;
			}

		}

		//------------------------------------------------------------------------------
		//	機　能:エディタの終了
		//	引　数:
		//	戻り値:
		//------------------------------------------------------------------------------
		private void HideEditor(bool PI_SpdFocus = true)
		{
			// Ends editing of the current cell. PI_SpdFocus false skips the second focus move,
			// although the grid is still made active once before Hide.
			string strErrMsg = "";

			try
			{

				// Nothing is being edited, so there is nothing to write back or hide.
				if (this.m_curEditor == null)
					return;

				// Write-back runs before Hide while the editor still holds its text;
				// CellUpdateFromEditor catches and reports its own errors, so a failure there
				// still lets the editor be hidden.
				CellUpdateFromEditor();

				// Focus moves to the grid before Hide so the control being hidden does not keep
				// focus.
				this.ActiveControl = this.spdMaster;
				this.m_curEditor.Hide();
				if (PI_SpdFocus==true) 
					this.ActiveControl = this.spdMaster;
				
				// Cleared last; if anything above throws, m_curEditor stays set and the catch
				// reports the error.
				this.m_curEditor = null;

			}
			catch (Exception ex)
			{
				// Frame 0 of a new stack trace is this method, so the message appends this class
				// and method name to the exception text.
				System.Diagnostics.StackFrame sf = new System.Diagnostics.StackTrace().GetFrame(0);
				strErrMsg = ex.Message + "\r\n\r\n" + sf.GetMethod().ReflectedType.ToString() + "\r\n" + sf.GetMethod().Name;
			}
			finally
			{
				// An empty strErrMsg means success, including the early return when no editor is
				// open; only a filled message is shown.
				if (strErrMsg != "")
				{
					MessageBox.Show(strErrMsg, "得意先登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
				}
			}
		}

		//------------------------------------------------------------------------------
		//	機　能:Editorからセルにコピー
		//	引　数:
		//	戻り値:
		//------------------------------------------------------------------------------
		private void CellUpdateFromEditor()
		{
			// Copies the editor's value into the cell only when it differs from what the cell
			// shows, then applies the side effects of a change. strErrMsg also receives messages
			// from helper calls below, and a filled value is shown once in finally.
			string strErrMsg = "";
			bool blnDataChanged = false;

			try
			{
				if (this.m_curEditor == null)
					return;

				// Focus goes off the editor and back onto it, which raises its leave and enter
				// focus events before its text is read.
				this.ActiveControl = this.txtPostNo;
				this.ActiveControl = this.m_curEditor;

				FarPoint.Win.Spread.SheetView spdSheet = this.spdMaster.ActiveSheet;
				if (this.m_curEditor is GrapeCity.Win.Editors.GcComboBox)
				{
					GrapeCity.Win.Editors.GcComboBox gccomboBox = (GrapeCity.Win.Editors.GcComboBox)this.m_curEditor;
					// Column 29 is skipped, so its combo never writes back; that column is set
					// from column 27 instead.
					if (this.m_curCol != 29)
					{
						//締日は'String以外
						if ( this.m_curCol == 5 | this.m_curCol == 33)
						{
							// Columns 5 and 33 keep only the trimmed display text and have no code
							// column; the comparison is ordinal, so any difference in characters
							// counts as a change.
							if ((String.CompareOrdinal(spdSheet.Cells[this.m_curRow, this.m_curCol].Text, Strings.Trim(gccomboBox.Text)) != 0))
							{
								blnDataChanged = true;
								spdSheet.Cells[this.m_curRow, this.m_curCol].Text = Strings.Trim(this.m_curEditor.Text);
							}
						}
						else
						{
							// Other combos keep a code in the column to the left: the selected
							// item's Tag is compared with that cell, for example column 23 when
							// editing column 24, and on a change both the text and the tag are
							// written. With no item selected, reading Tag throws and the catch
							// reports it.
							if (String.CompareOrdinal(spdSheet.Cells[this.m_curRow, this.m_curCol - 1].Text, Conversions.ToString(gccomboBox.SelectedItem.Tag)) != 0)
							{
								blnDataChanged = true;
								spdSheet.Cells[this.m_curRow, this.m_curCol].Text = Strings.Trim(this.m_curEditor.Text);
								spdSheet.Cells[this.m_curRow, this.m_curCol - 1].Text = Conversions.ToString(gccomboBox.SelectedItem.Tag);
							}
						}
					}
				}
				else if (this.m_curEditor is GrapeCity.Win.Editors.GcDateTime)
				{
					//Spreadには0埋めありで書いているので、なしだとNGのため「/」を消して比較
					if (String.CompareOrdinal(Strings.Replace(Strings.Trim(spdSheet.Cells[this.m_curRow, this.m_curCol].Text), "/", ""), Strings.Trim(this.m_curEditor.Text)) != 0)
					{
						// Cell text is compared with its slashes removed, so a stored zero-padded
						// date and the same digits in the editor count as equal; on a change the
						// editor text is formatted by Com06_DayFmt before it is stored.
						blnDataChanged = true;
						spdSheet.Cells[this.m_curRow, this.m_curCol].Text = Com06.Com06_DayFmt(Strings.Trim(this.m_curEditor.Text));
					}
				}
				else if (this.m_curEditor is GrapeCity.Win.Editors.GcNumber)
				{
					//1,111000と入力したときは最後の0が消えてしまうのを防ぐため、カンマを消したものと比較
					if (String.CompareOrdinal(Strings.Replace(Strings.Trim(spdSheet.Cells[this.m_curRow, this.m_curCol].Text), ",", ""), Strings.Trim(this.m_curEditor.Text)) != 0)
					{
						// For example, a cell showing 1,111,000 is compared as 1111000, so the
						// same amount typed without commas is not a change.
						blnDataChanged = true;
						spdSheet.Cells[this.m_curRow, this.m_curCol].Text = Strings.Trim(this.m_curEditor.Text);
					}
				}
				else
				{
					// A reference comparison, so this part runs only for the shared master-code
					// box.
					if ((object)this.m_curEditor == (object)this.txtItiranMstCd)
					{
						//変更されていたら
						if (!(this.m_curCol == 27  & spdSheet.Cells[this.m_curRow, 102].Text == "" & spdSheet.Cells[this.m_curRow, 2].Text == this.m_curEditor.Text))
						{
							//コード４桁ゼロ埋め＋親得先ｺｰﾄﾞチェック＋締日基準取得
							this.txtItiranMstCd.CdCheck();

							//変更されていた場合、名称取得かコピー
							switch (this.m_curCol)
							{
								// CdCheck above runs except for a new row whose parent code equals
								// its own code in column 2. The name then goes to the next column:
								// column 53 takes m_Nm1, columns 27 and 34 to 37 take nothing, and
								// any other code column takes m_Rm, for example column 21 into
								// column 22.
								case 27:
								case 34:
								case 35:
								case 36:
								case 37:
									//Nothing（親得意先ｺｰﾄﾞ・回収条件は名称項目なし）
									break;
								case 53:
									//決済銀行
									//口座番号名称(SPD)
									spdSheet.Cells[this.m_curRow, this.m_curCol + 1].Value = this.txtItiranMstCd.m_Nm1;
									break;
								default:
									//コード名称(SPD)
									spdSheet.Cells[this.m_curRow, this.m_curCol + 1].Value = this.txtItiranMstCd.m_Rm;
									break;
							}
						}
					}

					// Both sides are trimmed before comparing, so adding or removing only outer
					// spaces is not a change, even for txtItiranYayoiHjo, which is stored
					// untrimmed.
					if (String.CompareOrdinal(Strings.Trim(spdSheet.Cells[this.m_curRow, this.m_curCol].Text), Strings.Trim(this.m_curEditor.Text)) != 0)
					{
						blnDataChanged = true;
						//所轄省庁は'と＠もそのまま入力する
						if ((object)this.m_curEditor == (object)this.txtItiranYayoiHjo)
						{
							//txtはTrim前テキストでセット
							spdSheet.Cells[this.m_curRow, this.m_curCol].Text = this.m_curEditor.Text;
						}
						else
						{
							spdSheet.Cells[this.m_curRow, this.m_curCol].Text = Strings.Trim(this.m_curEditor.Text);
						}
					}
				}

				//変更フラグ
				if ((blnDataChanged))
				{
					// The row's change flag lives in m_chgCol as the string "1"; together with the
					// header colour it is set before the column-specific steps, so it stays set
					// even if one of them returns early.
					spdSheet.Cells[this.m_curRow, this.m_chgCol].Value = "1";

					//行を黄色
					spdSheet.RowHeader.Rows[this.m_curRow].BackColor = FK01.gcolorChangeRow;

					// Dependent columns for the edited column; these steps run only when a change
					// was detected above.
					switch (this.m_curCol)
					{
						//親登録用変数(親得意先ｺｰﾄﾞ親フラグ=0のものは該当しないからやらない)
						case 2:
							// When the column 25 flag is 1, column 27 mirrors the row's own code,
							// so a new code also updates the parent code.
							if ((Conversions.ToInteger(spdSheet.Cells[this.m_curRow, 25].Value) == 1))
								spdSheet.Cells[this.m_curRow, 27].Text = this.m_curEditor.Text;
							break;
						// A new name fills the short name only while it is empty. The reading in
						// txtItiranKm is appended to column 14's current text, for example 'AB'
						// plus reading 'CD' gives 'ABCD', so each name change adds to it rather
						// than replacing it.
						case 3:
						//コードで新規登録の場合、通称名を初期表示する
							if ((Strings.Trim(this.m_curEditor.Text) != "" & Strings.Trim(spdSheet.Cells[this.m_curRow, this.m_rmCol].Text) == ""))
							{
								this.txtRm.Text = Strings.Trim(this.m_curEditor.Text);
								spdSheet.Cells[this.m_curRow, this.m_rmCol].Text = this.txtRm.Text;
							}

							//Spreadを変更
							this.txtItiranKm.Text = spdSheet.Cells[this.m_curRow, 14].Text + this.txtItiranKm.Text;
							spdSheet.Cells[this.m_curRow, 14].Text = this.txtItiranKm.Text;

							//新規登録の場合、所轄省庁には得意先名称１をｾｯﾄする
							if ((spdSheet.Cells[this.m_curRow, 102].Text == ""))
							{
								//入力規制にあわせて大文字にしてセットしなおす
								this.txtYayoiHjo.Text = Strings.Trim(this.m_curEditor.Text);
								// The value is read back from txtYayoiHjo after it is assigned, so
								// the control's input rules apply before it reaches column 57.
								spdSheet.Cells[this.m_curRow, 57].Text = this.txtYayoiHjo.Text;
							}
							break;
						// Column 25 now holds the tag just written by the column 26 combo. Locks
						// are refreshed first; on a negative result the helper's message in
						// strErrMsg is shown by finally, and the return also skips the row add and
						// the mode change.
						case 26:
						//休止 '2016
							//親得意先 '2208
							if (SetSpdCellLock_ByLine(this.m_curRow, this.m_curRow, ref strErrMsg) < 0)
							{ return; }
							//取引先オプション'#2103
							if (Conversions.ToInteger(spdSheet.Cells[this.m_curRow, 25].Value) == 0)
							{
								//親
								this.spdMaster.ActiveSheet.Cells[this.m_curRow, 27].Text = "";
								this.spdMaster.ActiveSheet.Cells[this.m_curRow, 55].Text = "";
								this.spdMaster.ActiveSheet.Cells[this.m_curRow, 56].Text = "";
							}
							else 
							{
								//子
								this.spdMaster.ActiveSheet.Cells[this.m_curRow, 27].Text = this.spdMaster.ActiveSheet.Cells[this.m_curRow, 2].Text;
							}
							break;
						// A non-empty parent code loads the parent's dependent fields into the row
						// through ReadOyaIzonKoumoku, then column 29 is rebuilt from the row; an
						// empty code leaves those columns as they are.
						case 27:
						//親得意先
							if ((spdSheet.Cells[this.m_curRow, 27].Text != "" ))
							{
								//管理区分関係取得
								if ((ReadOyaIzonKoumoku(spdSheet.Cells[this.m_curRow, 27].Text, this.m_curRow, ref strErrMsg) < 0))
								{ return; }
								spdSheet.Cells[this.m_curRow, 29].Text = CreateSimeTypeString(this.m_curRow);
							}
							break;
						// Column 62 holds the tag of the column 63 combo; 0 clears the requester
						// bank columns except 69, after the locks for the row are refreshed.
						case 63:
						//依頼人情報 '2223
							if (SetSpdCellLock_ByLine(this.m_curRow, this.m_curRow, ref strErrMsg) < 0)
							{ return; }
							if (Conversions.ToInteger(spdSheet.Cells[this.m_curRow, 62].Value) == 0)
							{
								this.spdMaster.ActiveSheet.Cells[this.m_curRow, 64].Text = "";
								this.spdMaster.ActiveSheet.Cells[this.m_curRow, 65].Text = "";
								this.spdMaster.ActiveSheet.Cells[this.m_curRow, 66].Text = "";
								this.spdMaster.ActiveSheet.Cells[this.m_curRow, 67].Text = "";
								//自動振込依頼人口座区分は入力しなくても「1」が入っているので消さない
								this.spdMaster.ActiveSheet.Cells[this.m_curRow, 70].Text = "";
								this.spdMaster.ActiveSheet.Cells[this.m_curRow, 71].Text = "";
							}
							break;
					}

					//最終行なら、かつ変更があったなら行追加
					if ((this.m_curRow == spdSheet.RowCount - 1))
					{
						// A change on the last row appends a row through SpdAddRow; changes on
						// other rows add none.
						this.SpdAddRow();
					}

					// Only a change to the code or either name column calls SetCurrentName for the
					// row.
					if (this.m_curCol == 2 | this.m_curCol == 3 | this.m_curCol == 4)
						this.SetCurrentName(this.m_curRow);

					//モードを「照会後編集」にする
					this.SubChangeMode(MyMode.ItiranChanged);

				}


			}
			catch (Exception ex)
			{
				// Same message format as in HideEditor, naming this method.
				System.Diagnostics.StackFrame sf = new System.Diagnostics.StackTrace().GetFrame(0);
				strErrMsg = ex.Message + "\r\n\r\n" + sf.GetMethod().ReflectedType.ToString() + "\r\n" + sf.GetMethod().Name;
			}
			finally
			{
				if (strErrMsg != "")
				{
					MessageBox.Show(strErrMsg, "得意先登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
				}
			}
		}

		//------------------------------------------------------------------------------
		//	機　能:Spdセルの色分け
		//	引　数:
		//	戻り値:
		//------------------------------------------------------------------------------
		private void SetLineBackColor(int PI_Row)
		{
			// Sets one row's edit state. A row marked in column 1 is locked and painted; any other
			// row gets its locks from SetSpdCellLock.
			string strErrMsg = "";

			try
			{
				FarPoint.Win.Spread.SheetView spdSheet;

				spdSheet = spdMaster.ActiveSheet;

				//削除
				if (Conversions.ToBoolean(spdSheet.Cells[PI_Row, 1].Value))
				{
					spdSheet = spdMaster.ActiveSheet;
					//変更のあった行の項目すべて変更変更不可
					SpdComm.SetCellState(ref spdSheet, PI_Row, 2, PI_Row, spdSheet.ColumnCount - 1,
					SpdComm.genmCellState.UnEditable_Skip);
					spdMaster.ActiveSheet = spdSheet;
					spdSheet.Cells[PI_Row, 2, PI_Row, spdSheet.ColumnCount - 1].BackColor = SpdComm.spdDeathRowBackColor;
					//行を黄色
					spdSheet.RowHeader.Rows[this.m_curRow].BackColor = FK01.gcolorChangeRow;
				}
				else
				{
					//大体用の編集モード設定
					if (this.SetSpdCellLock(PI_Row, PI_Row, ref strErrMsg) < 0)
					{
						// A negative result leaves the helper's message in strErrMsg, and the
						// return still passes through finally, which shows it.
						return;
					}

				}

			}
			catch (Exception ex)
			{
				// Same message format as the other methods, naming this one.
				System.Diagnostics.StackFrame sf = new System.Diagnostics.StackTrace().GetFrame(0);
				strErrMsg = ex.Message + "\r\n\r\n" + sf.GetMethod().ReflectedType.ToString() + "\r\n" + sf.GetMethod().Name;
			}
			finally
			{
				if (strErrMsg != "")
				{
					MessageBox.Show(strErrMsg, "得意先登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
				}
			}

		}
	}
}
