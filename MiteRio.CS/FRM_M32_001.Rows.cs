/*
 * Adds a new customer row to the master spreadsheet and shows a help message for the spreadsheet
 * column that has focus. SpdAddRow appends one row at the end of the active sheet. It styles the
 * row's cells and then fills them with defaults, most of them as a code cell followed by a
 * display-name cell looked up from the value lists held in MDL_M32_Main. It finishes by calling
 * SetSpdCellLock on the new row. ShowSetumei maps a column index to a message in lblSetumei, and
 * many limits in those messages are read live from the matching input controls.
 */
using Microsoft.VisualBasic.CompilerServices;
using System.Windows.Forms;

namespace MiteRio {
	public partial class FRM_M32_001 : FRM_COM01_001 {

		/// <summary>
		/// 得意先マスタスプレッドにレコードを追加する
		/// </summary>
		/// <returns>0:成功 -255:失敗</returns>
		private int SpdAddRow()
		{

			// Holds the message that the finally block shows. It is filled either by the catch
			// block or by SetSpdCellLock, which receives it by reference.
			string strLogicalName = ""; // 論理名

			// Stays at -255 so that every failure path returns it, while the success paths return
			// 0 directly.
			int functionReturnValue = -255;

			// 権限チェック
			if (MDL_M32_Main.m_kengenAdd == false) {
				// Without add permission the method returns 0 as if it had succeeded, and no row
				// is added and no message is shown.
				return 0;
			}


			try {


				// 新規登録時、レコード追加
				FarPoint.Win.Spread.SheetView obj = this.spdMaster.ActiveSheet;
				obj.AddRows(obj.RowCount, 1);
				// The row is appended after the last row, so the new row index is the old count;
				// for example, with 5 rows, AddRows inserts at index 5, RowCount becomes 6 and
				// pRow is 5.
				int pRow = obj.RowCount - 1;

				// 一覧セルのスタイル
				obj.Cells[pRow, 1].StyleName = C_STYLENAME_DELCHK;
				// The text style is applied to the whole range from column 2 onward first, and the
				// following lines then override single columns; reversing the order would wipe out
				// the integer, right-aligned and checkbox styles.
				obj.Cells[pRow, 2, pRow, obj.ColumnCount - 1].StyleName = C_STYLENAME_TEXT;
				obj.Cells[pRow, 73].StyleName = C_STYLENAME_INTEGER;
				obj.Cells[pRow, 75].StyleName = C_STYLENAME_INTEGER;
				obj.Cells[pRow, 52].StyleName = C_STYLENAME_INTEGER;
				obj.Cells[pRow, 81].StyleName = C_STYLENAME_INTEGER;
				obj.Cells[pRow, 105].StyleName = C_STYLENAME_INTEGER;
				obj.Cells[pRow, 78].StyleName = C_STYLENAME_INTEGER;

				obj.Cells[pRow, 58].StyleName = C_STYLENAME_TEXT_RIGHT;
				obj.Cells[pRow, 59].StyleName = C_STYLENAME_TEXT_RIGHT;

				obj.Cells[pRow, 61].StyleName = C_STYLENAME_DELCHK;
				// Column 5 is the honorific column described in ShowSetumei, so new rows start
				// with a default honorific.
				obj.Cells[pRow, 5].Text = "御中";

				string strCode = "0";
				obj.Cells[pRow, 48].Text = strCode;
				// Each code/name pair writes the code into one column and its display name,
				// resolved by GetValListNm from the matching value list, into the next column.
				obj.Cells[pRow, 49].Text = MstDef.GetValListNm(ref MDL_M32_Main.m_listTokskSyubetu, strCode);
				strCode = "1";
				obj.Cells[pRow, 25].Text = strCode;
				obj.Cells[pRow, 26].Text = MstDef.GetValListNm(ref MDL_M32_Main.m_listSeqSiyoKbn, strCode);
				obj.Cells[pRow, 28].Text = "0";
				// Help text for this column also states that 99 means the last day of the month.
				obj.Cells[pRow, 30].Text = "99"; // 末日で初期化しておく
				obj.Cells[pRow, 31].Text = "    ";
				// Columns 31 and 32 are filled with four spaces rather than left empty.
				obj.Cells[pRow, 32].Text = "    ";

				// 締切形式の初期化
				obj.Cells[pRow, 29].Text = CreateSimeTypeString(pRow);

				// When the selected item has no text, the row takes the item at index 1 instead,
				// so this path needs at least two items in the combo box.
				if (string.IsNullOrEmpty(cboItiranJigyou.SelectedItem.Text)) {
					obj.Cells[pRow, 23].Text = cboItiranJigyou.Items[1].Tag.ToString();
					obj.Cells[pRow, 24].Text = cboItiranJigyou.Items[1].Text;
				} else {
					obj.Cells[pRow, 23].Text = cboItiranJigyou.SelectedItem.Tag.ToString();
					obj.Cells[pRow, 24].Text = cboItiranJigyou.SelectedItem.Text;
				}

				strCode = "1";
				obj.Cells[pRow, 38].Text = strCode;
				obj.Cells[pRow, 39].Text = MstDef.GetValListNm(ref MDL_M32_Main.m_listSekPrnFl, strCode);
				strCode = "0";
				obj.Cells[pRow, 40].Text = strCode;
				obj.Cells[pRow, 41].Text = MstDef.GetValListNm(ref MDL_M32_Main.m_listKngHsuFl, strCode);

				// The default tax-processing code follows a program-wide setting: GyoSoto gives
				// "4", Nasi gives "9", and any other value gives "0". For example, a setting of
				// Nasi writes "9" to column 42 and its list name to column 43.
				switch ((int)FK01.gunyZEI_KEISAN_TOKSK) {
					case (int)FKDef.genmZeiKeisan.GyoSoto:
						strCode = "4";// 請求時外税
						break;
					case (int)FKDef.genmZeiKeisan.Nasi:
						strCode = "9";// 非課税
						break;
					default:
						strCode = "0";// 請求時内税
						break;
				}

				obj.Cells[pRow, 42].Text = strCode;
				obj.Cells[pRow, 43].Text = MstDef.GetValListNm(ref MDL_M32_Main.m_listTaxProcFl, strCode);
				strCode = "0";
				obj.Cells[pRow, 44].Text = strCode;
				obj.Cells[pRow, 45].Text = MstDef.GetValListNm(ref MDL_M32_Main.m_listTaxHsuFl, strCode);
				strCode = "1";
				obj.Cells[pRow, 46].Text = strCode;
				obj.Cells[pRow, 47].Text = MstDef.GetValListNm(ref MDL_M32_Main.m_listGenkakeFl, strCode);
				strCode = "0";
				obj.Cells[pRow, 50].Text = strCode;
				obj.Cells[pRow, 51].Text = MstDef.GetValListNm(ref MDL_M32_Main.m_listTesuuryoFl, strCode);

				// Integer-styled columns receive numeric Values rather than Text.
				obj.Cells[pRow, 52].Value = 0;


				// 最終請求締切日
				// (空欄)
				obj.Cells[pRow, 72].Text = "        ";
				obj.Cells[pRow, 73].Value = 0;
				// 最終請求確定日
				// (空欄)
				obj.Cells[pRow, 74].Text = "        ";
				obj.Cells[pRow, 75].Value = 0;
				// 保証請求区分
				strCode = Conversions.ToString((int)FK01.gunyHOSYO_SEQ_KBN_INI);
				obj.Cells[pRow, 76].Text = strCode;
				obj.Cells[pRow, 77].Text = MstDef.GetValListNm(ref MDL_M32_Main.m_listHosyoSeqFl, strCode);
				// 保証日数
				obj.Cells[pRow, 78].Value = 0;


				//販売単価種類
				strCode = "0";
				obj.Cells[pRow, 79].Text = strCode;
				obj.Cells[pRow, 80].Text = MstDef.GetValListNm(ref MDL_M32_Main.m_listTkaSyurui, strCode);
				//販売単価掛率
				obj.Cells[pRow, 81].Value = 100;

				//ﾚﾝﾀﾙ単価種類
				strCode = "0";
				obj.Cells[pRow, 82].Text = strCode;
				obj.Cells[pRow, 83].Text = MstDef.GetValListNm(ref MDL_M32_Main.m_listTkaSyuruiRent, strCode);
				//ﾚﾝﾀﾙ単価掛率
				obj.Cells[pRow, 84].Value = 100;

				//納品書種類
				strCode = "1";
				obj.Cells[pRow, 85].Text = strCode;
				obj.Cells[pRow, 86].Text = MstDef.GetValListNm(ref MDL_M32_Main.m_listNhnPrnFl, strCode);
				//納品請求書種類
				strCode = "1";
				obj.Cells[pRow, 87].Text = strCode;
				obj.Cells[pRow, 88].Text = MstDef.GetValListNm(ref MDL_M32_Main.m_listNhnSeqPrnFl, strCode);
				//引取書種類
				strCode = "1";
				obj.Cells[pRow, 89].Text = strCode;
				obj.Cells[pRow, 90].Text = MstDef.GetValListNm(ref MDL_M32_Main.m_listHikitoriPrnFl, strCode);
				//検収報告書種類
				strCode = "1";
				obj.Cells[pRow, 91].Text = strCode;
				obj.Cells[pRow, 92].Text = MstDef.GetValListNm(ref MDL_M32_Main.m_listKensyuPrnFl, strCode);

				//FB振替依頼
				obj.Cells[pRow, 61].Value = false; // 初期値はFBがしないを表示

				//引落口座指定
				strCode = "1";
				obj.Cells[pRow, 62].Value = strCode;
				obj.Cells[pRow, 63].Text = MstDef.GetValListNm(ref MDL_M32_Main.m_listJidoHikiKozaFl, strCode);

				//引落口座種別
				strCode = "1";
				obj.Cells[pRow, 68].Value = strCode;
				obj.Cells[pRow, 69].Text = MstDef.GetValListNm(ref MDL_M32_Main.m_listJidoKozaSyu, strCode);

				//使用区分
				strCode = "1";
				obj.Cells[pRow, 19].Text = strCode;
				obj.Cells[pRow, 20].Text = MstDef.GetValListNm(ref MDL_M32_Main.m_listSiyoKbn, strCode);

				//請求締切情報
				// （空欄）
				obj.Cells[pRow, 100].Text = CreateSeiqSimString("", 0);

				//請求確定情報
				// （空欄）
				obj.Cells[pRow, 101].Text = CreateSeiqKakuteiString("");

				//更新回数
				obj.Cells[pRow, 105].Text = "0";


				//入力担当者
				obj.Cells[pRow, 106].Text = "";

				//更新エリア
				if (SetSpdCellLock(pRow, pRow, ref strLogicalName) < 0) {
					return functionReturnValue;
				}

				obj = null;

				return 0;

			} catch (System.Exception ex) {

				// Frame 0 of a stack trace created here is this method, so the message names this
				// class and method after the exception text.
				System.Diagnostics.StackFrame st = new System.Diagnostics.StackTrace().GetFrame(0);
				strLogicalName = ex.Message + "\r\n\r\n" + st.GetMethod().ReflectedType.ToString() + "\r\n" + st.GetMethod().Name;
				return functionReturnValue;
			} finally {
				// The finally block runs on every exit, including the success return, so any
				// non-empty text left in strLogicalName is displayed.
				if (!string.IsNullOrEmpty(strLogicalName)) {
					MessageBox.Show(strLogicalName, "得意先登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
				}
			}


		}

		/// <summary>
		/// ラベルを表示する
		/// </summary>
		private void ShowSetumei(int PI_Row, int PI_Col)
		{
			// Selects help text by column index alone; where two to five adjacent columns belong
			// to one item, they share one case.
			switch (PI_Col) {
				case 1:
					lblSetumei.Text = "【削除】この行を削除する場合はチェックをつけてください";
					break;
				case 2:
					// The code length limit is read from txtCd.MaxLength at display time, so
					// changing that control changes the message.
					lblSetumei.Text = "【ｺｰﾄﾞ】新規登録時のみ半角英数字記号" + txtCd.MaxLength + "文字まで指定できます。登録後の変更はできません";
					break;
				case 3:
					// The full-width limit is half the control's MaxLength, computed as a double;
					// for example, a MaxLength of 40 shows 20 full-width and 40 half-width
					// characters.
					lblSetumei.Text = "【名称１】必須入力です。全角" + Conversions.ToString(txtNm1.MaxLength / (double)2) + "文字、半角" + txtNm1.MaxLength + "文字まで指定できます";
					break;
				case 4:
					lblSetumei.Text = "【名称２】全角" + Conversions.ToString(txtNm2.MaxLength / (double)2) + "文字、半角" + txtNm2.MaxLength + "文字まで指定できます";
					break;
				case 5:
					lblSetumei.Text = "【敬称】全角" + Conversions.ToString(txtKeisyoNm.MaxLength / (double)2) + "文字、半角" + txtKeisyoNm.MaxLength + "文字まで指定できます";
					break;
				case 6:
					lblSetumei.Text = "【略名】必須入力です。全角" + Conversions.ToString(txtRm.MaxLength / (double)2) + "文字、半角" + txtRm.MaxLength + "文字まで指定できます";
					break;
				case 8:
					lblSetumei.Text = "【住所１】全角" + Conversions.ToString(txtAdr1.MaxLength / (double)2) + "文字、半角" + txtAdr1.MaxLength + "文字まで指定できます";
					break;
				case 9:
					lblSetumei.Text = "【住所２】全角" + Conversions.ToString(txtAdr2.MaxLength / (double)2) + "文字、半角" + txtAdr2.MaxLength + "文字まで指定できます";
					break;
				case 7:
					// Case order does not matter in a switch, so column 7 sits after 8 and 9
					// without effect.
					lblSetumei.Text = "【郵便番号】" + txtPostNo.MaxLength + "文字まで指定できます";
					break;

				case 10:
					lblSetumei.Text = "【電話番号】" + txtTelno.MaxLength + "文字まで指定できます";
					break;
				case 11:
					lblSetumei.Text = "【FAX】" + txtFaxno.MaxLength + "文字まで指定できます";
					break;

				case 12:
					lblSetumei.Text = "【メール】" + txtMail.MaxLength + "文字まで指定できます";
					break;
				case 13:
					lblSetumei.Text = "【URL】" + txtUrl.MaxLength + "文字まで指定できます";
					break;
				case 14:
					lblSetumei.Text = "【カナ】全角" + Conversions.ToString(txtKm.MaxLength / (double)2) + "文字、半角" + txtKm.MaxLength + "文字まで指定できます";
					break;
				case 15:
					lblSetumei.Text = "【備考】全角" + Conversions.ToString(txtBikou.MaxLength / (double)2) + "文字、半角" + txtBikou.MaxLength + "文字まで指定できます";
					break;
				case 16:
					lblSetumei.Text = "【備考】全角" + Conversions.ToString(txtBikou2.MaxLength / (double)2) + "文字、半角" + txtBikou2.MaxLength + "文字まで指定できます";
					break;
				case 17:
					lblSetumei.Text = "【備考】全角" + Conversions.ToString(txtBikou3.MaxLength / (double)2) + "文字、半角" + txtBikou3.MaxLength + "文字まで指定できます";
					break;
				case 18:
					lblSetumei.Text = "【先方担当者】全角" + Conversions.ToString(txtGotantou.MaxLength / (double)2) + "文字、半角" + txtGotantou.MaxLength + "文字まで指定できます。受注・売上入力時、先方担当者に初期表示されます。現場を指定した場合は現場の先方担当者が優先されます";
					break;

				case 21:
				case 22:
					lblSetumei.Text = "【営業担当】必須入力です。得意先の主担当者です。帳票によってはこの担当者ごとに出力・集計されます";
					break;
				case 24:
					lblSetumei.Text = "【事業所】事業所を指定すると検索の絞込みに利用できます。帳票によっては事業所ごとに出力・集計されます";
					break;

				case 26:
					lblSetumei.Text = "【請求先として使用】この得意先を請求先としても使用しない場合は、使用する請求先コードを右に指定して下さい";
					break;
				case 27:
					lblSetumei.Text = "【請求先】必須入力です。請求書の宛先や残高（売掛/請求）の集計単位になります。別得意先を請求先にする場合は登録済みの得意先コードを指定してください。";
					break;
				case 33:
					lblSetumei.Text = "【入金ｸﾞﾙｰﾌﾟ】本社がまとめて入金するなど、本社・支店に同じ値を設定してグループ化すると、合計請求書の発行や入金振替処理ができます。";

					break;

				case 29:
					lblSetumei.Text = "【締切形式】締切形式を選択してください。変更、確認する場合はリストの「変更、確認」を選択してください。";
					break;

				case 30:
					// This matches the "99" that SpdAddRow writes into column 30 for new rows.
					lblSetumei.Text = "【締日】リストから選択してください。末日は99です。締切形式が月締の場合、締日は必須入力です。";
					break;

				case 34:
				case 35:
				case 36:
				case 37:
					lblSetumei.Text = "【回収方法】各締め方法に対応する回収方法を選択してください。";
					break;
				case 39:
					lblSetumei.Text = "【請求書種類】リストから選択してください。";
					break;
				case 41:
					lblSetumei.Text = "【金額端数区分】金額の端数処理方法をリストから選択してください";
					break;
				case 43:
					// Cases 43 and 47 state the same cross rule from both sides: the
					// tax-processing choice and the cash/credit choice restrict each other.
					lblSetumei.Text = "【税処理区分】リストから選択してください。請求時外税を選択した場合は現掛区分に現金は設定できません";
					break;
				case 45:
					lblSetumei.Text = "【税端数区分】消費税の端数処理方法をリストから選択してください";
					break;
				case 47:
					lblSetumei.Text = "【現掛区分】リストから選択してください。税処理区分が請求時外税の場合は現金を登録できません";
					break;
				case 49:
					lblSetumei.Text = "【得意先種別】リストから選択してください。";
					break;
				case 51:
					lblSetumei.Text = "【手数料負担区分】リストから選択してください。";
					break;
				case 52:
					// Numeric ranges come from the controls' orgMinValue and orgMaxValue, so the
					// message follows whatever limits those controls hold.
					lblSetumei.Text = "【手形ｻｲﾄ】" + Conversions.ToString(txtTegataSite.orgMinValue) + "日～" + Conversions.ToString(txtTegataSite.orgMaxValue) + "日が指定できます";
					break;
				case 53:
				case 54:
					lblSetumei.Text = "【取引口座】指定した口座が入金入力で初期表示されます";
					break;
				case 55:
				case 56:
					lblSetumei.Text = "【相殺仕入先】入金入力で相殺指定時に初期表示される仕入先です。";
					break;
				case 60:
					lblSetumei.Text = "【振込依頼人名】FB入金ｲﾝﾎﾟｰﾄで請求先引当に利用します。半角" + txtIraininNm.MaxLength + "文字まで指定できます";
					break;

				case 61:
					lblSetumei.Text = "【FB振替依頼】FB振替依頼作成を作成する得意先の場合はチェックをつけます";
					break;
				case 62:
				case 63:
					lblSetumei.Text = "【引落口座指定】振替依頼（引落）をする口座の指定方法を選択します";
					break;
				case 64:
					// Bank and branch codes are described as exactly MaxLength digits, while names
					// and account numbers are described as up to MaxLength characters.
					lblSetumei.Text = "【引落銀行ｺｰﾄﾞ】振替依頼（引落）をする口座の銀行ｺｰﾄﾞを指定します。半角数字 " + Conversions.ToString(txtJidoBankCd.MaxLength) + "文字を指定します";
					break;
				case 65:
					lblSetumei.Text = "【引落銀行名】振替依頼（引落）をする口座の銀行名を指定します。半角英数字ｶﾅ " + Conversions.ToString(txtJidoBankNm.MaxLength) + "文字まで指定できます";
					break;
				case 66:
					lblSetumei.Text = "【引落支店ｺｰﾄﾞ】振替依頼（引落）をする口座の支店ｺｰﾄﾞを指定します。半角数字 " + Conversions.ToString(txtJidoSitenCd.MaxLength) + "文字を指定します";
					break;
				case 67:
					lblSetumei.Text = "【引落支店名】振替依頼（引落）をする口座の支店名を指定します。半角英数字ｶﾅ " + Conversions.ToString(txtJidoSitenNm.MaxLength) + "文字まで指定できます";
					break;
				case 68:
				case 69:
					lblSetumei.Text = "【引落口座種別】振替依頼（引落）をする口座の種別を指定します";
					break;
				case 70:
					lblSetumei.Text = "【引落口座番号】振替依頼（引落）をする口座の口座番号を指定します。半角数字 " + Conversions.ToString(txtJidoKozaNo.MaxLength) + "文字まで指定できます";
					break;
				case 71:
					lblSetumei.Text = "【引落口座名義】振替依頼（引落）をする口座の名義を指定します。半角英数字ｶﾅ " + Conversions.ToString(txtJidoMeigi.MaxLength) + "文字まで指定できます";
					break;
				case 57:
					lblSetumei.Text = "【弥生補助】弥生会計に転記する際の補助科目です。";
					break;
				case 58:
					lblSetumei.Text = "【奉行取引先】勘定奉行に転記する際の取引先コードです。";
					break;
				case 59:
					lblSetumei.Text = "【大蔵大臣補助】大蔵大臣行に転記する際の補助科目です。";
					break;
				case 72:
					// 与信
					lblSetumei.Text = "【与信常備終了日】通常の与信管理終了日を入力してください。終了日、限度額を登録している場合、与信管理表で売掛金の与信管理ができます";
					break;
				case 73:
					// 与信
					lblSetumei.Text = "【与信常備限度額】入力画面に表示されます。" + string.Format("{0:N0}", txtYsn_t_gak.orgMinValue) + "～" + string.Format("{0:N0}", txtYsn_t_gak.orgMaxValue) + "が指定できます";
					break;
				case 74:
					// 与信
					lblSetumei.Text = "【与信臨時終了日】臨時の与信管理終了日を入力してください";
					break;
				case 75:
					// 与信
					lblSetumei.Text = "【与信臨時限度額】入力画面に表示されます。" + string.Format("{0:N0}", txtYsn_r_gak.orgMinValue) + "～" + string.Format("{0:N0}", txtYsn_r_gak.orgMaxValue) + "が指定できます";
					break;
				case 77:
					// 保証請求
					lblSetumei.Text = "【保証請求区分】保証料を請求するタイミングを、リストから選択してください。";
					break;
				case 78:
					// 保証日数
					lblSetumei.Text = "【保証日数】" + Conversions.ToString(txtHosyoNissu.orgMinValue) + "日～" + Conversions.ToString(txtHosyoNissu.orgMaxValue) + "日が指定できます";
					break;
				case 80:
					// 販売単価
					lblSetumei.Text = "【販売単価種類】売上(種別=販売)時に商品に登録されているどの単価を採用するか、リストから選択してください";
					break;
				case 81:
					// 販売単価 掛率
					lblSetumei.Text = "【販売単価掛率】採用単価への掛率を設定します。(種別=販売)" + Conversions.ToString(txtTkaKakeRate.orgMinValue) + "～" + Conversions.ToString(txtTkaKakeRate.orgMaxValue) + "が指定できます";
					break;
				case 83:
					// ﾚﾝﾀﾙ単価
					lblSetumei.Text = "【ﾚﾝﾀﾙ単価種類】売上(種別=ﾚﾝﾀﾙ)時に商品に登録されているどの単価を採用するか、リストから選択してください";
					break;
				case 84:
					// ﾚﾝﾀﾙ単価 掛率
					lblSetumei.Text = "【ﾚﾝﾀﾙ単価掛率】採用単価への掛率を設定します。(種別=ﾚﾝﾀﾙ)" + Conversions.ToString(txtTkaKakeRateRent.orgMinValue) + "～" + Conversions.ToString(txtTkaKakeRateRent.orgMaxValue) + "が指定できます";
					break;

				case 86:
					lblSetumei.Text = "【納品書種類】リストから選択してください。";
					break;
				case 88:
					lblSetumei.Text = "【納品請求書種類】リストから選択してください。";
					break;
				case 90:
					lblSetumei.Text = "【引取書種類】リストから選択してください。";
					break;
				case 92:
					lblSetumei.Text = "【検収報告書種類】リストから選択してください。";
					break;
				case 93:
				case 94:
					lblSetumei.Text = "【得意先分類】帳票によっては得意先分類ごとに出力・集計されます";
					break;
				case 95:
				case 96:
				case 97:
				case 98:
				case 99:
					// Five columns share one message because each holds a single half-width
					// character used for searching.
					lblSetumei.Text = "【得意先区分】半角1文字を指定できます。検索に利用します";
					break;
				case 19:
				case 20:
					lblSetumei.Text = "【使用区分】「売上停止」は受注・売上入力時に検索表示されません。「使用しない」にすると全ての伝票入力時や検索時に表示されません。";
					break;

				// Columns 100 and 101 are the ones that SpdAddRow fills through
				// CreateSeiqSimString and CreateSeiqKakuteiString.
				case 100:
					// 請求締切
					lblSetumei.Text = "【最終請求締切日】最終請求締切日と請求書発行状況です";
					break;
				case 101:
					// 請求締切
					lblSetumei.Text = "【最終請求確定日】最終請求確定日です";
					break;
				case 102:
					lblSetumei.Text = "【登録日時】登録日時です";
					break;
				case 103:
					lblSetumei.Text = "【更新日時】最終更新日時です";
					break;

				case 104:
					lblSetumei.Text = "【入力担当者】このデータを登録した担当者のコードです";
					break;
				case 105:
					lblSetumei.Text = "【更新回数】更新された回数です";
					break;

				default:
					// Any column without a case clears the label, so text from a previously
					// focused column does not remain.
					lblSetumei.Text = "";
					break;
			}
		}
	}

}
