using System;
using System.ComponentModel;
using System.Diagnostics;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System.Windows.Forms;

namespace MiteRio
{
	public partial class FRM_D31_001 : FRM_COM01_001
	{
		private void ShowSetumei(string PI_CtrlName, int PI_Row = -1, int PI_Col = -1)
		{
			lblSetumei.Text = "";
			string switchExpr1079 = PI_CtrlName;
			int iRow = default;
			int iCol = default;
			switch (switchExpr1079) {
				case var @case when @case == txtDenNo.Name:
					lblSetumei.Text = "【伝票No】新規時は自動採番されます。修正・削除時は対象の伝票Noを入力します";
					return;
				case var case1 when case1 == txtHtuNo.Name:
					lblSetumei.Text = "【発注No】新規時のみ入力可能です。発注伝票からのリレー入力の場合に入力します。伝票登録後の変更はできません";
					return;
				case var case2 when case2 == txtSirskCd.Name:
					lblSetumei.Text = "【仕入先コード】新規時のみ必須項目です。伝票登録後の変更はできません";
					return;
				case var case3 when case3 == txtSirskNm1.Name || case3 == txtSirskNm2.Name:
					lblSetumei.Text = "【仕入先名１～２】仕入先コード入力時にマスタの内容で自動設定されます。伝票削除時以外は訂正入力も可能です";
					return;
				case var case4 when case4 == cboTaxProcFl.Name:
					lblSetumei.Text = "【税処理区分】新規時のみ選択可能です";
					return;
				case var case5 when case5 == chkKeijoFl.Name:
					lblSetumei.Text = "【仕入計上】チェックONで仕入として計上されます";
					return;
				case var case6 when case6 == txtDenYmd.Name:
					lblSetumei.Text = "【仕入日】必須項目です";
					return;
				case var case7 when case7 == txtHaitYmd.Name:
					lblSetumei.Text = "【入庫日】必須項目です";
					return;
				case var case8 when case8 == txtSimeYmd.Name:
					lblSetumei.Text = "【支払締日】仕入日に応じて自動設定されます。必須項目です";
					return;
				case var case9 when case9 == txtTanCd.Name:
					lblSetumei.Text = "【担当者】新規時は運用設定により仕入先の担当者か、ログオン担当者の何れかが初期設定されます。必須項目です";
					return;
				case var case10 when case10 == txtGotantou.Name:
					lblSetumei.Text = "【先方担当者】先方(仕入先)の担当者の名前を入力します";
					return;
				case var case11 when case11 == txtNounyuCd.Name:
					lblSetumei.Text = "【納入先コード】任意項目です";
					return;
				case var case12 when case12 == txtNounyuNm1.Name || case12 == txtNounyuNm2.Name:
					lblSetumei.Text = "【納入先名１～２】納入先コード入力時にマスタの内容で自動設定されます";
					return;
				case var case13 when case13 == txtPostNo.Name:
					lblSetumei.Text = "【納入先〒】納入先コード入力時にマスタの内容で自動設定されます";
					return;
				case var case14 when case14 == txtAdr1.Name || case14 == txtAdr2.Name:
					lblSetumei.Text = "【納入先住所１～２】納入先コード入力時にマスタの内容で自動設定されます";
					return;
				case var case15 when case15 == txtTelNo.Name:
					lblSetumei.Text = "【納入先TEL】納入先コード入力時にマスタの内容で自動設定されます";
					return;
				case var case16 when case16 == txtTekiCd.Name:
					lblSetumei.Text = "【摘要コード】事前に摘要マスタで登録しておいたコードを入力することで摘要文の入力の手間を省きます";
					return;
				case var case17 when case17 == txtTekiNm.Name:
					lblSetumei.Text = "【摘要名】摘要コード入力時にマスタの内容で自動設定されます";
					return;
				case var case18 when case18 == btnMemo.Name:
					lblSetumei.Text = "【メモ】メモ入力用の小画面が表示されます";
					return;
				case var case19 when case19 == txtZeiSum.Name:
					lblSetumei.Text = "【内/外税計】伝票毎消費税額が自動計算されます。伝票外税の場合のみ訂正入力可能です";
					return;
				case var case20 when case20 == btnF5.Name:
					lblSetumei.Text = "【更新】伝票の新規登録 / 伝票の修正更新 / 伝票の削除 を行います。最終的にこのボタンを押さない限り、システムには反映されません";
					return;
				case var case21 when case21 == btnF6.Name:
					lblSetumei.Text = "【取消】入力/変更内容を破棄して伝票指定に戻ります";
					return;
				case var case22 when case22 == btnF7.Name:
					lblSetumei.Text = "【新規】新たな伝票を入力するためのモードに移行します";
					return;
				case var case23 when case23 == btnF8.Name:
					lblSetumei.Text = "【修正】既存の伝票を修正するためのモードに移行します";
					return;
				case var case24 when case24 == btnF9.Name:
					lblSetumei.Text = "【削除】既存の伝票を削除するためのモードに移行します";
					return;
				case var case25 when case25 == btnF10.Name:
					lblSetumei.Text = "【複写】この伝票をコピーして新規伝票の入力作業を行います";
					return;
				case var case26 when case26 == btnF11.Name:
					lblSetumei.Text = "【明細拡大】基本情報を小さくして明細情報を広げます";
					return;
				case var case27 when case27 == btnF12.Name:
					lblSetumei.Text = "【終了】入力/変更内容を破棄してこの画面を終了します";
					return;
				default:
					SpdComm2.GetSpdFldIdx(ref m_SpdInfo, PI_Row, PI_Col, ref iRow, ref iCol);
					switch (iRow) {
						case (int)FRM_D31_001.e_iRow.iDEL_FL:
							lblSetumei.Text = "【行削除】この行を削除する場合はチェックをつけて下さい";
							return;
						case (int)FRM_D31_001.e_iRow.iUKEHINO:
						case (int)FRM_D31_001.e_iRow.iUKEGYONO:
							lblSetumei.Text = "【受注No＆受注行No】特定の受注明細から複写入力したい場合に入力します。F4(space)=受注明細検索画面";
							return;
						case (int)FRM_D31_001.e_iRow.iDENKU:
							lblSetumei.Text = "【伝区】リストから選択して下さい";
							return;
						case (int)FRM_D31_001.e_iRow.iNYUKAKBN:
							lblSetumei.Text = "【入荷区分】発注明細に紐付く明細の場合のみ入力可能です。仕入数量の入力時に自動変更されますので、通常は入力不要です";
							return;
						case (int)FRM_D31_001.e_iRow.iSHOCD:
							lblSetumei.Text = "【商品コード】摘要以外の伝区で必須入力です。入力することで他の項目を入力できるようになります";
							return;
						case (int)FRM_D31_001.e_iRow.iSHOMEI:
							lblSetumei.Text = "【品名】商品コード入力時にマスタの品名が自動設定されます";
							return;
						case (int)FRM_D31_001.e_iRow.iSOUKOCD:
						case (int)FRM_D31_001.e_iRow.iSOUKONM:
							if (FK01.gunyUSE_SOUKO != FKDef.genmKyokaKbn.Ari) {
								return;
							}
							lblSetumei.Text = "【倉庫】商品コード入力時に担当者の所属する事業所の倉庫が自動設定されます";
							return;
						case (int)FRM_D31_001.e_iRow.iSURYO:
							lblSetumei.Text = "【仕入数量】入力すると金額が自動的に再計算されます";
							return;

						case (int)FRM_D31_001.e_iRow.iTANNI:
							lblSetumei.Text = "【単位】商品コード入力時にマスタの単位が自動設定されます";
							return;
						case (int)FRM_D31_001.e_iRow.iTANKA:
							lblSetumei.Text = "【仕入単価】商品コード入力時に運用設定や仕入先の単価種類などに応じて自動設定されます。F3=仕入単価履歴画面、F4(space)=仕入単価計算画面";
							return;
						case (int)FRM_D31_001.e_iRow.iKINGAKU:
							lblSetumei.Text = "【仕入金額】自動的に計算されますので基本的には入力不要です";
							return;
						case (int)FRM_D31_001.e_iRow.iBIKOU:
							lblSetumei.Text = "【備考】この明細に関するコメント等を入力します";
							return;
						case (int)FRM_D31_001.e_iRow.iCommentFl:
							lblSetumei.Text = "【チェックマーク】付箋代わりとして利用します";
							return;
						case (int)FRM_D31_001.e_iRow.iKAZEIKBN:
							break;
						default:
							return;
					}
					lblSetumei.Text = "【課税区分】商品コード入力時にマスタの仕入用課税区分が自動設定されます";
					return;
			}
		}

		private void SubModeAdd_1()
		{
			string strMsg = "";
			string sDenNo = "";
			Control nextCtrl = default;
			try {
				if (FK01.FK01_GetSaiban(false, "1", m_KjnDate.DefaultDenYmd, ref m_Saiban.SAIBANHOU, ref m_Saiban.DATA_NO, ref m_Saiban.DEN_NO, ref strMsg, ref m_Saiban.MIN_NO, ref m_Saiban.MAX_NO) != 0) {
					return;
				}

				//採番方法が入力の時は、伝票Noを空にして伝票Noから入力する。
				//採番方法が自動の時は、取得した伝票Noを仮置きの伝票Noとして設定する。
				if (m_Saiban.SAIBANHOU == FKDef.genmSaibanHou.Nyuryoku) {
					sDenNo = "";
					nextCtrl = txtDenNo;
				} else {
					sDenNo = Conversions.ToString(m_Saiban.DEN_NO);
					if (txtHtuNo.TabStop) {
						nextCtrl = txtHtuNo;
					} else {
						nextCtrl = txtSirskCd;
					}
				}
				//変数の初期化
				m_Target.Initialize();

				//伝票Noをセット
				txtDenNo.Text = sDenNo;
				txtDenNo.Modified = false;

				//発注Noクリア
				txtHtuNo.Text = "";
				txtHtuNo.Modified = false;

				//仕入先コードクリア
				txtSirskCd.Text = "";
				txtSirskCd.Modified = false;

				//仕入先レコード初期化
				m_Sirsk.Initialize();
				//締日チェック用引数構造体クリア
				m_SimeYmdChkArgs.Initialize();

				//発注側の仕入先レコード初期化
				m_Sihsk.Initialize();

				//回収先コード初期化
				m_sKaisyuCd = "";

				//-----仕入先関連
				txtSirskNm1.Text = "";
				txtSirskNm2.Text = "";

				//-----税処理区分
				cboTaxProcFl.Items[0].Visible = true;
				//*外税(請求毎)
				SetSelectedIndex_CboTaxProcFl(FKDef.genmTaxProcFl.SeiqSoto);

				//画面下部の処理
				SubChangeMode(MyMode.Add_1);

				return;
			} catch (Exception ex) {
				ProjectData.SetProjectError(ex);
				var ex2 = ex;
				var tmpStackTrace = new StackTrace();
				var stackFrame = tmpStackTrace.GetFrame(0);
				strMsg = ex2.Message + "\r\n\r\n" + stackFrame.GetMethod().ReflectedType.ToString() + "\r\n" + stackFrame.GetMethod().Name;
				ProjectData.ClearProjectError();
			} finally {
				try {
					Show();
					if (nextCtrl != null && nextCtrl.Enabled) {
						nextCtrl.Focus();
					} else {
						Com09.SetFocusToNextControl(this, pnlKey, true, true, true);
					}
					nextCtrl = null;
				} catch (Exception ex) {
					ProjectData.SetProjectError(ex);
					var ex3 = ex;
					ProjectData.ClearProjectError();
				}
				if (string.Compare(strMsg, "", false) != 0) {
					System.Windows.Forms.MessageBox.Show(strMsg, FRM_D31_001.C_GAMEN_NAME, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation);
				}
			}
		}

		private void SubModeEdit_1(FRM_D31_001.MyMode PI_Mode)
		{
			string strMsg = "";
			Control nextCtrl = default;
			try {
				if (m_Mode != MyMode.Edit_1 && m_Mode != MyMode.Delete_1) {
					//変数の初期化
					m_Target.Initialize();

					//伝票Noをクリア
					txtDenNo.Text = "";
					txtDenNo.Modified = false;

					//発注Noクリア
					txtHtuNo.Text = "";
					txtHtuNo.Modified = false;

					//仕入先コードクリア
					txtSirskCd.Text = "";
					txtSirskCd.Modified = false;

					//仕入先レコード初期化
					m_Sirsk.Initialize();
					//締日チェック用引数構造体クリア
					m_SimeYmdChkArgs.Initialize();

					//発注側の仕入先レコード初期化
					m_Sihsk.Initialize();

					//回収先コード初期化
					m_sKaisyuCd = "";

					//-----仕入先関連
					txtSirskNm1.Text = "";
					txtSirskNm2.Text = "";

					//-----税処理区分
					cboTaxProcFl.Items[0].Visible = true;
					//*外税(請求毎)
					SetSelectedIndex_CboTaxProcFl(FKDef.genmTaxProcFl.SeiqSoto);
				}

				nextCtrl = txtDenNo;

				SubChangeMode(PI_Mode);

				return;
			} catch (Exception ex) {
				ProjectData.SetProjectError(ex);
				var ex2 = ex;
				var tmpStackTrace = new StackTrace();
				var stackFrame = tmpStackTrace.GetFrame(0);
				strMsg = ex2.Message + "\r\n\r\n" + stackFrame.GetMethod().ReflectedType.ToString() + "\r\n" + stackFrame.GetMethod().Name;
				ProjectData.ClearProjectError();
			} finally {
				try {
					Show();
					if (nextCtrl != null && nextCtrl.Enabled) {
						nextCtrl.Focus();
					} else {
						Com09.SetFocusToNextControl(this, pnlKey, true, true, true);
					}
					nextCtrl = null;
				} catch (Exception ex) {
					ProjectData.SetProjectError(ex);
					var ex3 = ex;
					ProjectData.ClearProjectError();
				}
				if (string.Compare(strMsg, "", false) != 0) {
					System.Windows.Forms.MessageBox.Show(strMsg, FRM_D31_001.C_GAMEN_NAME, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation);
				}
			}
		}

		private void SubModeAdd_2()
		{
			string strMsg = "";
			Control nextCtrl = default;
			string sSimeYmd = "";

			try {
				Enabled = false;

				//データ入力時限定の変数のクリア
				HensuuClear_On_DataInput();

				//呼出し前のデータの初期化
				m_SirOld.Initialize();

				//入力チェック
				if (ErrCheck_Add_1(ref nextCtrl, ref strMsg) != 0) {
					return;
				}

				//仕入計上をチェックON
				chkKeijoFl.Checked = true;

				//仕入日
				txtDenYmd.Text = m_KjnDate.DefaultDenYmd;
				txtDenYmd.Modified = false;

				//入庫日
				txtHaitYmd.Text = txtDenYmd.Text;
				txtHaitYmd.Modified = false;

				//画面に表示する締日の取得（仕入日から計算）
				if (FK01.FK01_CalcSimeYmd(txtDenYmd.Text, ref m_Sirsk.SIME_TYPE, ref m_SimeYmdChkArgs.SIME_YMD, ref m_SimeYmdChkArgs.KET_MD, ref sSimeYmd) == 0) {
					txtSimeYmd.Text = sSimeYmd;
				}

				//支払締日
				txtSimeYmd.Text = sSimeYmd;
				txtSimeYmd.Modified = false;

				if (m_Target.HDATA_NO == 0) {
					//初期値を設定

					//担当者
					var t_tanto = txtTanCd;
					if (FK01.gunyINP_TAN_KBN == FKDef.genmInpTanKbn.Login) {
						//ログオン担当者
						t_tanto.Text = FK01.gstrInpMan;
					} else {
						//仕入先の担当者
						t_tanto.Text = Strings.Trim(m_Sirsk.EIG_TNT_CD);
					}
					t_tanto.Modified = false;
					t_tanto = null;

					//担当者RECを取得
					if (FK02.FK02_Search_Tanto(txtTanCd.Text, false, FK02.FK02Siyokbn.SiyoAll, "", "") < 0) {
						return;
					}
					m_Tanto = FK02.gusrFK02_Tanto;


					//乗せ変え
					//担当者名称
					lblTanRm.Text = m_Tanto.TAN_RM.Trim();
					//事業名称
					lblJigyouRm.Text = m_Tanto.JIGYOU_RM;
					//先方担当者
					txtGotantou.Text = m_Sirsk.GOTANTOU.Trim();

					//納入先コード
					txtNounyuCd.Text = "";
					txtNounyuCd.Modified = false;
					//納入先名１
					txtNounyuNm1.Text = "";
					//納入先名２
					txtNounyuNm2.Text = "";
					//郵便番号
					txtPostNo.Text = "";
					//納入先住所１
					txtAdr1.Text = "";
					//納入先住所２
					txtAdr2.Text = "";
					//電話番号
					txtTelNo.Text = "";

					//摘要コード
					txtTekiCd.Text = "";
					txtTekiCd.Modified = false;
					//摘要名
					txtTekiNm.Text = "";

					//メモ
					m_Target.MEMO = "";

					if (string.Compare(m_Target.MEMO.Trim(), "", false) == 0) {
						btnMemo.Text = "メモ 無";
						btnMemo.BackColor = CtlDef.btnColorMemoOff;
					} else {
						btnMemo.Text = "メモ 有";
						btnMemo.BackColor = CtlDef.btnColorMemoOn;
					}

					//メモの内容表示
					lblMemo.Text = m_Target.MEMO.Trim().Replace("\r", " ").Replace("\n", " ");

				} else {
					//仕入伝票の内容を設定
					//担当者
					if (FK02.FK02_Search_Tanto(m_SirNew.TAN_CD.Trim(), false, FK02.FK02Siyokbn.SiyoAll, "", "") < 0) {
						return;
					}
					m_Tanto = FK02.gusrFK02_Tanto;

					//乗せ変え
					//担当者コード
					txtTanCd.Text = m_Tanto.TAN_CD.Trim();
					txtTanCd.Modified = false;
					//担当者名称
					lblTanRm.Text = m_Tanto.TAN_RM.Trim();
					//事業名称
					lblJigyouRm.Text = m_Tanto.JIGYOU_RM;

					//先方担当者
					txtGotantou.Text = m_SirNew.GOTANTOU;

					//納入先コード
					txtNounyuCd.Text = "";
					txtNounyuCd.Modified = false;
					//納入先名１
					txtNounyuNm1.Text = "";
					//納入先名２
					txtNounyuNm2.Text = "";
					//郵便番号
					txtPostNo.Text = "";
					//納入先住所１
					txtAdr1.Text = "";
					//納入先住所２
					txtAdr2.Text = "";
					//電話番号
					txtTelNo.Text = "";

					//納入先コード
					txtNounyuCd.Text = m_SirNew.NOUNYU_CD;
					txtNounyuCd.Modified = false;
					//納入先名１
					txtNounyuNm1.Text = m_SirNew.NOUNYU_NM1;
					//納入先名２
					txtNounyuNm2.Text = m_SirNew.NOUNYU_NM2;
					//郵便番号
					txtPostNo.Text = m_SirNew.POST_NO;
					//納入先住所１
					txtAdr1.Text = m_SirNew.ADR1;
					//納入先住所２
					txtAdr2.Text = m_SirNew.ADR2;
					//電話番号
					txtTelNo.Text = m_SirNew.TELNO;

					//摘要コード
					txtTekiCd.Text = m_SirNew.TEKI_CD;
					txtTekiCd.Modified = false;
					//摘要名
					txtTekiNm.Text = m_SirNew.TEKI_NM;

					//メモ
					m_Target.MEMO = m_SirNew.MEMO;
					if (string.Compare(m_Target.MEMO.Trim(), "", false) == 0) {
						btnMemo.Text = "メモ 無";
						btnMemo.BackColor = CtlDef.btnColorMemoOff;
					} else {
						btnMemo.Text = "メモ 有";
						btnMemo.BackColor = CtlDef.btnColorMemoOn;
					}
					//メモの内容表示
					lblMemo.Text = m_Target.MEMO.Trim().Replace("\r", " ").Replace("\n", " ");

				}

				//伝区コンボボックスの使用可能オブジェクトに設定
				ChangeVisible_cboDenkuList(m_Target.GENKAKE_FL);

				//初期表示する伝区（現金=120、それ以外=110）
				switch (m_Target.GENKAKE_FL) {
					case FKDef.genmGenKakeFl.Cash:
						m_nInitDenkuIdx = FK07.FK07_GetDenkuIdx(ref m_DenkuSir, "120");
						break;
					default:
						//掛け、掛現
						m_nInitDenkuIdx = FK07.FK07_GetDenkuIdx(ref m_DenkuSir, "110");
						break;
				}

				if (this.SetSpdFromList(m_SirNew.Bd, ref strMsg) != 0) {
					return;
				}

				//合計の初期化
				txtZeiSum.Value = 0M;
				txtZeiSum.Modified = false;

				switch (m_Target.TAX_PROC_FL) {
					case FKDef.genmTaxProcFl.DenSoto:
					case FKDef.genmTaxProcFl.DenMeisaiSoto:
						//伝票外税
						lblZeiSum_Title.Text = "外税計";
						lblZeiSum_Title.Visible = true;
						txtZeiSum.ReadOnly = false;
						txtZeiSum.SideButtons[0].Enabled = true;
						txtZeiSum.Visible = true;
						break;
					case FKDef.genmTaxProcFl.DenUti:
						//伝票内税
						lblZeiSum_Title.Text = "内税計";
						lblZeiSum_Title.Visible = true;
						txtZeiSum.ReadOnly = true;
						txtZeiSum.SideButtons[0].Enabled = true;
						txtZeiSum.Visible = true;
						break;
					default:
						lblZeiSum_Title.Text = "";
						lblZeiSum_Title.Visible = false;
						txtZeiSum.ReadOnly = true;
						txtZeiSum.Visible = false;
						break;
				}

				//合計の再計算（全行分）
				RefreshTotal(-1);

				//画面下部の処理
				SubChangeMode(MyMode.Add_2);

				return;
			} catch (Exception ex) {
				ProjectData.SetProjectError(ex);
				var ex2 = ex;
				var tmpStackTrace = new StackTrace();
				var stackFrame = tmpStackTrace.GetFrame(0);
				strMsg = ex2.Message + "\r\n\r\n" + stackFrame.GetMethod().ReflectedType.ToString() + "\r\n" + stackFrame.GetMethod().Name;
				ProjectData.ClearProjectError();
			} finally {
				Enabled = true;
				try {
					if (nextCtrl != null && nextCtrl.Enabled) {
						nextCtrl.Focus();
					} else {
						Com09.SetFocusToNextControl(this, pnlHd, true, true, true);
					}
					nextCtrl = null;
				} catch (Exception ex) {
					ProjectData.SetProjectError(ex);
					var ex3 = ex;
					ProjectData.ClearProjectError();
				}
				if (string.Compare(strMsg, "", false) != 0) {
					System.Windows.Forms.MessageBox.Show(strMsg, FRM_D31_001.C_GAMEN_NAME, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation);
				}
			}
		}
	}
}
