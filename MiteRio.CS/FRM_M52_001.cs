/*
 * Fills a new product row in the spread grid with default codes and names, and shows help text for
 * each field in lblSetumei. SpdAddRow appends a row at the bottom and applies cell styles. It then
 * writes each default code next to its display name, looked up from the lists held in
 * MDL_M52_Main. It also pushes some defaults into the edit controls and locks the new row's cells
 * through SetSpdCellLock. ShowSetumei picks a help text by grid column. txtCd_Enter maps each
 * focused edit control to the column of the same field, so the grid and the editor share one help
 * table.
 */
using System;
using System.Diagnostics;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using DialogResult = System.Windows.Forms.DialogResult;
using MessageBox = System.Windows.Forms.MessageBox;
using MessageBoxButtons = System.Windows.Forms.MessageBoxButtons;
using MessageBoxIcon = System.Windows.Forms.MessageBoxIcon;
namespace MiteRio
{
public partial class FRM_M52_001 : FRM_COM01_001
{
	/// <summary>
	/// Returns 0 on success, and also when adding is not permitted. Returns -255 when
	/// SetSpdCellLock reports failure or any step throws.
	/// </summary>
	private int SpdAddRow()
	{
		// Overflow in the index arithmetic, such as RowCount - 1, throws into the catch below
		// instead of wrapping silently.
		checked
		{
			// Shared by the catch block, by SetSpdCellLock (passed by ref) and by the finally
			// block. Any non-empty text left here at the end is shown in a message box.
			string Err_Description = "";
			// Starts as the failure value, so every exit before the final assignment reports -255,
			// except the permission check.
			int functionReturnValue = -255;
			try
			{
				// Without add permission the method reports 0 as if it succeeded. No row is added
				// and no message is shown.
				if (!MDL_M52_Main.m_kengenAdd)
				{
					functionReturnValue = 0;
					return functionReturnValue;
				}
				FarPoint.Win.Spread.SheetView sheetView = spdMaster.ActiveSheet;
				// Inserting at index RowCount appends after the last row. For example, with 5 rows
				// the new row gets index 5, which R_ALL then holds.
				sheetView.AddRows(sheetView.RowCount, 1);
				int R_ALL = sheetView.RowCount - 1;
				sheetView.Cells[R_ALL, 2].StyleName = C_STYLENAME_DELCHK;
				// Sets columns 3 to the last column to plain text first. The single-column styles
				// that follow must come after this line, or the range assignment would overwrite
				// them.
				sheetView.Cells[R_ALL, 3, R_ALL, sheetView.ColumnCount - 1].StyleName = C_STYLENAME_TEXT;
				sheetView.Cells[R_ALL, 26].StyleName = C_STYLENAME_TEXT_MULTILINE;
				sheetView.Cells[R_ALL, 24].StyleName = C_STYLENAME_JUR;
				sheetView.Cells[R_ALL, 50].StyleName = C_STYLENAME_INTEGER;
				sheetView.Cells[R_ALL, 53].StyleName = C_STYLENAME_INTEGER;
				sheetView.Cells[R_ALL, 61].StyleName = C_STYLENAME_DELCHK;
				sheetView.Cells[R_ALL, 62].StyleName = C_STYLENAME_TEXT_RIGHT;
				sheetView.Cells[R_ALL, 63].StyleName = C_STYLENAME_TEXT_RIGHT;
				sheetView.Cells[R_ALL, 65].StyleName = C_STYLENAME_DELCHK;
				sheetView.Cells[R_ALL, 66].StyleName = C_STYLENAME_TEXT_RIGHT;
				sheetView.Cells[R_ALL, 67].StyleName = C_STYLENAME_TEXT_RIGHT;
				// This range covers columns 69 to 102 for every row from 0 to the new last row,
				// not only the new row.
				sheetView.Cells[0, 69, sheetView.RowCount - 1, 102].StyleName = C_STYLENAME_TANKA;
				sheetView.Cells[R_ALL, 108].StyleName = C_STYLENAME_INTEGER;
				// Each default from here on follows one pattern: the code goes in one column and
				// its display name, from MstDef.GetValListNm with the matching list, goes in the
				// next column.
				string strCD = C_INIT_HIN_SYU_CD;
				sheetView.Cells[R_ALL, 9].Text = strCD;
				sheetView.Cells[R_ALL, 10].Text = MstDef.GetValListNm(ref MDL_M52_Main.m_listHinSyu, strCD);
				strCD = m_DefaultHinBnrCd1;
				sheetView.Cells[R_ALL, 4].Text = strCD;
				// The default classification code is also put into txtHinBnrCd1 and CdCheck is
				// run. Column 5 reads lblHinBnrNm1 only after that check, so the order of these
				// lines matters.
				txtHinBnrCd1.Text = strCD;
				txtHinBnrCd1.CdCheck();
				sheetView.Cells[R_ALL, 5].Text = lblHinBnrNm1.Text;
				// The office columns take the Tag and text of the list filter combo's selected
				// item. If nothing is selected, the null access throws and the exception ends as a
				// message box with -255.
				sheetView.Cells[R_ALL, 29].Text = Conversions.ToString(cboItiranJigyou.SelectedItem.Tag);
				sheetView.Cells[R_ALL, 30].Text = cboItiranJigyou.SelectedItem.Text;
				strCD = "1";
				sheetView.Cells[R_ALL, 14].Text = strCD;
				sheetView.Cells[R_ALL, 15].Text = MstDef.GetValListNm(ref MDL_M52_Main.m_listZaikoYouhi, strCD);
				sheetView.Cells[R_ALL, 24].Value = 0;
				strCD = "2";
				sheetView.Cells[R_ALL, 36].Text = strCD;
				sheetView.Cells[R_ALL, 37].Text = MstDef.GetValListNm(ref MDL_M52_Main.m_listKngHsuFl, strCD);
				strCD = "1";
				sheetView.Cells[R_ALL, 38].Text = strCD;
				sheetView.Cells[R_ALL, 39].Text = MstDef.GetValListNm(ref MDL_M52_Main.m_listKakerituYouhi, strCD);
				// The cost and inventory method defaults come from FK01 settings. They are cast to
				// int and then turned into strings for the code column.
				strCD = Conversions.ToString((int)FK01.gunyGENKA_HOU);
				sheetView.Cells[R_ALL, 40].Text = strCD;
				sheetView.Cells[R_ALL, 41].Text = MstDef.GetValListNm(ref MDL_M52_Main.m_listGenkaHou, strCD);
				strCD = Conversions.ToString((int)FK01.gunyTANA_HOU);
				sheetView.Cells[R_ALL, 42].Text = strCD;
				sheetView.Cells[R_ALL, 43].Text = MstDef.GetValListNm(ref MDL_M52_Main.m_listTanaHou, strCD);
				strCD = FK01.gunyKAZEI_URI_CD;
				sheetView.Cells[R_ALL, 44].Text = strCD;
				sheetView.Cells[R_ALL, 45].Text = MstDef.GetValListNm(ref MDL_M52_Main.m_listKazeiUri, strCD);
				strCD = FK01.gunyKAZEI_SIR_CD;
				sheetView.Cells[R_ALL, 46].Text = strCD;
				sheetView.Cells[R_ALL, 47].Text = MstDef.GetValListNm(ref MDL_M52_Main.m_listKazeiSir, strCD);
				strCD = "0";
				sheetView.Cells[R_ALL, 48].Text = strCD;
				sheetView.Cells[R_ALL, 49].Text = MstDef.GetValListNm(ref MDL_M52_Main.m_listJisyaTasyaFl, strCD);
				sheetView.Cells[R_ALL, 50].Value = 0;
				strCD = "0";
				sheetView.Cells[R_ALL, 51].Text = strCD;
				sheetView.Cells[R_ALL, 52].Text = MstDef.GetValListNm(ref MDL_M52_Main.m_listIdleValidKbn, strCD);
				sheetView.Cells[R_ALL, 53].Value = 0;
				// Zeros the price columns 69 through 99 inclusive, which is 31 cells. The do-while
				// runs its body before testing, and its bounds are fixed. Columns 100 to 102 are
				// zeroed separately below.
				int j = 69;
				do
				{
					sheetView.Cells[R_ALL, j].Value = 0;
					j++;
				}
				while (j <= 99);
				sheetView.Cells[R_ALL, 100].Value = 0;
				sheetView.Cells[R_ALL, 101].Value = 0;
				sheetView.Cells[R_ALL, 102].Value = 0;
				strCD = "0";
				sheetView.Cells[R_ALL, 16].Text = strCD;
				sheetView.Cells[R_ALL, 17].Text = MstDef.GetValListNm(ref MDL_M52_Main.m_listTanpinFl, strCD);
				// SetComboItem takes the combo by ref. A field can't be passed that way here, so
				// it is copied to a local and then written back to the field in case the call
				// replaced it.
				Ctl_GcColorCombo GcCbo = cboTanpinFl;
				SetComboItem(ref MDL_M52_Main.m_listTanpinFl, ref GcCbo);
				cboTanpinFl = GcCbo;
				strCD = "0";
				sheetView.Cells[R_ALL, 12].Text = strCD;
				sheetView.Cells[R_ALL, 13].Text = MstDef.GetValListNm(ref MDL_M52_Main.m_listKizaiFl, strCD);
				GcCbo = cboKizaiFl;
				SetComboItem(ref MDL_M52_Main.m_listKizaiFl, ref GcCbo);
				cboKizaiFl = GcCbo;
				strCD = "1";
				sheetView.Cells[R_ALL, 27].Text = strCD;
				sheetView.Cells[R_ALL, 28].Text = MstDef.GetValListNm(ref MDL_M52_Main.m_listNouhinPrinFl, strCD);
				GcCbo = cboNouhinPrinFl;
				SetComboItem(ref MDL_M52_Main.m_listNouhinPrinFl, ref GcCbo);
				cboNouhinPrinFl = GcCbo;
				// Both checkbox columns 61 and 65 start unchecked. They use the DELCHK style set
				// above.
				sheetView.Cells[R_ALL, 61].Value = false;
				sheetView.Cells[R_ALL, 65].Value = false;
				strCD = "1";
				sheetView.Cells[R_ALL, 103].Text = strCD;
				sheetView.Cells[R_ALL, 104].Text = MstDef.GetValListNm(ref MDL_M52_Main.m_listSiyoKbn, strCD);
				// Locks cells only on the new row, since the start and end row are both R_ALL. On
				// failure the method returns -255, and any description written through the ref
				// shows in the finally block.
				if (SetSpdCellLock(R_ALL, R_ALL, ref Err_Description) < 0)
				{
					return functionReturnValue;
				}
				sheetView = null;
				functionReturnValue = 0;
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				Exception exc = ex;
				// Frame 0 of a stack trace built inside this catch is this method itself. The
				// message therefore names SpdAddRow and its declaring type after the exception
				// text.
				StackFrame frame = new StackTrace().GetFrame(0);
				Err_Description = exc.Message + "\r\n\r\n" + frame.GetMethod().ReflectedType.ToString() + "\r\n" + frame.GetMethod().Name;
				ProjectData.ClearProjectError();
			}
			finally
			{
				// A binary compare against the empty string. Because this runs in finally, the
				// message box covers both a SetSpdCellLock failure and a caught exception.
				if (Operators.CompareString(Err_Description, "", false) != 0)
				{
					MessageBox.Show(Err_Description, "商品登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
				}
			}
			// Reached after a caught exception, so it returns the initial -255.
			return functionReturnValue;
		}
	}

	/// <summary>
	/// Chooses help text by column only; PI_Row is never read. Column numbers follow the grid
	/// layout that SpdAddRow fills, so a code column and its name column share one text.
	/// </summary>
	private void ShowSetumei(int PI_Row, int PI_Col)
	{
		switch (PI_Col)
		{
			case 2:
				// Column 2 is the delete checkbox column styled by SpdAddRow.
				lblSetumei.Text = "【削除】この行を削除する場合はチェックをつけてください";
				break;
			case 3:
				// The length limit is read from txtCd.MaxLength, so the help text follows the
				// control's setting.
				lblSetumei.Text = "【ｺｰﾄﾞ】新規登録時のみ半角英数字記号" + Conversions.ToString(txtCd.MaxLength) + "文字まで指定できます。登録後の変更はできません";
				break;
			case 6:
				// A full-width character counts as two half-width ones. For example, MaxLength 40
				// gives 20 full-width and 40 half-width characters.
				lblSetumei.Text = "【品名】必須入力です。全角" + Conversions.ToString((double)txtNm1.MaxLength / 2.0) + "文字、半角" + Conversions.ToString(txtNm1.MaxLength) + "文字まで指定できます";
				break;
			case 7:
				lblSetumei.Text = "【カナ】全角" + Conversions.ToString((double)txtKm.MaxLength / 2.0) + "文字、半角" + Conversions.ToString(txtKm.MaxLength) + "文字まで指定できます";
				break;
			case 8:
				lblSetumei.Text = "【略名】全角" + Conversions.ToString((double)txtRm.MaxLength / 2.0) + "文字、半角" + Conversions.ToString(txtRm.MaxLength) + "文字まで指定できます";
				break;
			case 10:
				lblSetumei.Text = "【商品種別】伝票の入力時に初期設定される商品種別を設定します";
				break;
			// Columns 103 and 104 hold the usage-class code and name that SpdAddRow defaults to
			// "1".
			case 104:
			case 103:
				lblSetumei.Text = "【使用区分】「使用しない」にすると伝票入力時や検索時に表示されません";
				break;
			case 4:
			case 5:
				// The heading comes from FK01.gstrHIN_BNR1, so it shows the configured name for
				// the first classification.
				lblSetumei.Text = "【" + FK01.gstrHIN_BNR1 + "】必須入力です。帳票によっては商品分類ごとに出力・集計できます";
				break;
			case 18:
			case 19:
				lblSetumei.Text = "【" + FK01.gstrHIN_BNR2 + "】帳票によっては商品分類ごとに出力・集計できます";
				break;
			case 20:
			case 21:
				lblSetumei.Text = "【" + FK01.gstrHIN_BNR3 + "】帳票によっては商品分類ごとに出力・集計できます";
				break;
			case 22:
			case 23:
				lblSetumei.Text = "【整備分類】この商品の整備分類です。検収入力や整備売上入力で整備内容に整備単価登録されている内容が初期表示されます";
				break;
			case 25:
				lblSetumei.Text = "【画像パス】この商品の画像ファイルのパスを指定してください";
				break;
			case 26:
				lblSetumei.Text = "【コメント】この商品のメモを入力します";
				break;
			case 13:
				lblSetumei.Text = "【機材タイプ】リストから選択してください。「車両」商品は自動車貸渡入力で指定できます";
				break;
			case 15:
				lblSetumei.Text = "【在庫管理要否】この商品を在庫管理する場合は「必要」を選択してください";
				break;
			case 16:
			case 17:
				lblSetumei.Text = "【単品管理】この商品を単品管理するかどうかを指定してください。在庫管理が必要な商品のみ単品管理できます。伝票で使用済みまたは単品登録されている場合は変更できません";
				break;
			case 27:
			case 28:
				lblSetumei.Text = "【伝票印刷】この商品を出荷案内書や納品書に印刷するかどうかを指定してください";
				break;
			case 11:
				lblSetumei.Text = "【単位】全角" + Conversions.ToString((double)txtTaniNm.MaxLength / 2.0) + "文字、半角" + Conversions.ToString(txtTaniNm.MaxLength) + "文字まで指定できます";
				break;
			case 24:
				lblSetumei.Text = "【単位重量】商品１つあたりの重量です";
				break;
			// All five product class columns, 31 to 35, share one text.
			case 31:
			case 32:
			case 33:
			case 34:
			case 35:
				lblSetumei.Text = "【商品区分】半角1文字を指定できます。検索に利用できます";
				break;
			case 30:
				lblSetumei.Text = "【事業所】事業所を指定すると検索の絞込みに利用できます。帳票によっては事業所ごとに出力・集計されます";
				break;
			case 37:
				lblSetumei.Text = "【金額端数区分】金額の端数処理方法をリストから選択してください";
				break;
			case 39:
				lblSetumei.Text = "【掛率使用要否】得意先マスタ、仕入先マスタの単価掛率を使用するかしないかを選択してください";
				break;
			case 41:
				lblSetumei.Text = "【販売原価計算法】売上原価の計算方法をリストから選択してください";
				break;
			case 43:
				lblSetumei.Text = "【棚卸評価法】在庫金額の計算方法をリストから選択してください。単品管理する商品は「在庫単価」を選択してください。単品管理する商品は帳簿在庫一覧表では単品マスタの在庫金額が単価に採用されます";
				break;
			case 45:
				lblSetumei.Text = "【課税区分売上】商品の売上時の税率を設定している課税区分を設定します";
				break;
			case 47:
				lblSetumei.Text = "【課税区分仕入】商品の仕入時の税率を設定している課税区分を設定します";
				break;
			case 49:
				lblSetumei.Text = "【Ｗレンタル】商品をＷレンタル品として使用するかを設定して下さい。";
				break;
			case 50:
				lblSetumei.Text = "【保証日数】保証日数を設定します。0～99で設定してください。（月極日割の場合は0～27までが有効となります。）";
				break;
			case 52:
				lblSetumei.Text = "【遊休有効区分】商品別に現場マスタで設定している遊休期間を有効/無効に設定することができます。";
				break;
			case 53:
				lblSetumei.Text = "【標準整備日数】返却後、整備にかかる日数を設定します。商品予定表で利用されます。0～99で設定してください。";
				break;
			case 54:
			case 55:
				lblSetumei.Text = "【得意先】この商品の主得意先です。検索に利用できます";
				break;
			case 56:
			case 57:
				lblSetumei.Text = "【仕入先】この商品の主仕入先です。検索に利用できます";
				break;
			case 58:
				lblSetumei.Text = "【備考】全角" + Conversions.ToString((double)txtBikou.MaxLength / 2.0) + "文字、半角" + Conversions.ToString(txtBikou.MaxLength) + "文字まで指定できます";
				break;
			case 59:
				lblSetumei.Text = "【備考】全角" + Conversions.ToString((double)txtBikou2.MaxLength / 2.0) + "文字、半角" + Conversions.ToString(txtBikou2.MaxLength) + "文字まで指定できます";
				break;
			case 60:
				lblSetumei.Text = "【備考】全角" + Conversions.ToString((double)txtBikou3.MaxLength / 2.0) + "文字、半角" + Conversions.ToString(txtBikou3.MaxLength) + "文字まで指定できます";
				break;
			// Column 61 is the checkbox that SpdAddRow defaults to unchecked. The account columns
			// 62 to 64 depend on it according to the texts below.
			case 61:
				lblSetumei.Text = "【諸経費区分】未払金管理を行う場合に発注伝票、仕入伝票で伝区が「諸経費」の場合に使用できる商品を登録します。ONにすると借方科目を指定できます。伝票で使用された後は変更できません";
				break;
			case 62:
			case 63:
			case 64:
				lblSetumei.Text = "【借方科目】諸経費区分がONの場合に会計ソフトの科目を指定します";
				break;
			case 65:
				lblSetumei.Text = "【補助科目使用】諸経費区分がONの場合に使用できます。ONにすると借方科目の補助科目を指定できるようになります";
				break;
			case 66:
			case 67:
			case 68:
				lblSetumei.Text = "【補助科目】補助科目「使用する」ONの場合に会計ソフトの補助科目を指定します";
				break;
			case 69:
				lblSetumei.Text = "【[販売単価] 標準原価単価】受注伝票・売上伝票で種別=販売の場合、得意先で販売原価計算法に標準原価を選択していると原単価に初期設定されます。発注伝票・仕入伝票で種別=販売の場合、仕入で販売単価種類に標準原価を選択していると単価に初期設定されます";
				break;
			case 70:
				lblSetumei.Text = "【[販売単価] 標準売上単価】受注伝票・売上伝票で種別=販売の場合、得意先や仕入先で販売単価種類に標準売上単価を指定しているとこの単価が初期設定されます";
				break;
			case 71:
				lblSetumei.Text = "【[販売単価] 売上単価１】受注伝票・売上伝票で種別=販売の場合、得意先で販売単価種類に売上単価１を指定しているとこの単価が初期設定されます";
				break;
			case 72:
				lblSetumei.Text = "【[販売単価] 売上単価２】受注伝票・売上伝票で種別=販売の場合、得意先で販売単価種類に売上単価２を指定しているとこの単価が初期設定されます";
				break;
			case 73:
				lblSetumei.Text = "【[販売単価] 売上単価３】受注伝票・売上伝票で種別=販売の場合、得意先で販売単価種類に売上単価３を指定しているとこの単価が初期設定されます";
				break;
			case 74:
				lblSetumei.Text = "【[販売単価] 売上単価４】受注伝票・売上伝票で種別=販売の場合、得意先で販売単価種類に売上単価４を指定しているとこの単価が初期設定されます";
				break;
			case 75:
				lblSetumei.Text = "【[販売単価] 標準仕入単価】発注伝票・仕入伝票で種別=販売の場合、仕入先で販売単価種類に標準仕入単価を指定しているとこの単価が初期設定されます";
				break;
			case 82:
				lblSetumei.Text = "【[ﾚﾝﾀﾙ単価] 標準原価単価】種別=一括のとき、販売原価計算法で標準原価を選択していると初期設定されます。在庫一覧表などで棚卸評価法=標準原価の商品にこの単価が採用されます";
				break;
			case 83:
				lblSetumei.Text = "【[ﾚﾝﾀﾙ単価] 標準売上単価】種別=一括のとき、得意先マスタ、仕入先マスタで単価種類に標準売上単価を指定している場合この単価が初期設定されます";
				break;
			case 84:
				lblSetumei.Text = "【[ﾚﾝﾀﾙ単価] 売上単価１】種別=一括のとき、得意先マスタで単価種類に売上単価１を指定している場合この単価が初期設定されます";
				break;
			case 85:
				lblSetumei.Text = "【[ﾚﾝﾀﾙ単価] 売上単価２】種別=一括のとき、得意先マスタで単価種類に売上単価２を指定している場合この単価が初期設定されます";
				break;
			case 86:
				lblSetumei.Text = "【[ﾚﾝﾀﾙ単価] 売上単価３】種別=一括のとき、得意先マスタで単価種類に売上単価３を指定している場合この単価が初期設定されます";
				break;
			case 87:
				lblSetumei.Text = "【[ﾚﾝﾀﾙ単価] 売上単価４】種別=一括のとき、得意先マスタで単価種類に売上単価４を指定している場合この単価が初期設定されます";
				break;
			case 76:
				lblSetumei.Text = "【[基本] 標準原価単価】種別=レンタルの基本料で、原価単価に初期設定されます。";
				break;
			case 77:
				lblSetumei.Text = "【[基本] 標準売上単価】種別=レンタルの基本料で、得意先マスタ、仕入先マスタで単価種類に標準売上単価を指定している場合この単価が初期設定されます";
				break;
			case 78:
				lblSetumei.Text = "【[基本] 売上単価１】種別=レンタルの基本料で、得意先マスタで単価種類に売上単価１を指定している場合この単価が初期設定されます";
				break;
			case 79:
				lblSetumei.Text = "【[基本] 売上単価２】種別=レンタルの基本料で、得意先マスタで単価種類に売上単価２を指定している場合この単価が初期設定されます";
				break;
			case 80:
				lblSetumei.Text = "【[基本] 売上単価３】種別=レンタルの基本料で、得意先マスタで単価種類に売上単価３を指定している場合この単価が初期設定されます";
				break;
			case 81:
				lblSetumei.Text = "【[基本] 売上単価４】種別=レンタルの基本料で、得意先マスタで単価種類に売上単価４を指定している場合この単価が初期設定されます";
				break;
			// Columns 100 to 102 are the prices that SpdAddRow zeros outside its loop.
			case 100:
				lblSetumei.Text = "【滅失・全損単価】受注入力または売上入力で種別=滅失・全損の場合にこの単価が初期設定されます";
				break;
			case 101:
				lblSetumei.Text = "【滅失・全損原単価】受注入力、売上入力、検収入力で種別=滅失・全損の場合にこの原単価が初期設定されます";
				break;
			case 102:
				lblSetumei.Text = "【在庫単価】在庫一覧表などで棚卸評価法＝在庫単価の商品に採用される単価です";
				break;
			case 105:
				lblSetumei.Text = "【登録日時】登録日時です";
				break;
			case 106:
				lblSetumei.Text = "【更新日時】最終更新日時です";
				break;
			case 107:
				lblSetumei.Text = "【登録担当者】このデータを登録した担当者のコードです";
				break;
			case 108:
				lblSetumei.Text = "【更新回数】更新された回数です";
				break;
			// Any column without a case clears the label, so unexplained columns show no text.
			default:
				lblSetumei.Text = "";
				break;
		}
	}

	/// <summary>
	/// A shared Enter handler for the edit controls. It finds the control by reference and passes
	/// the column number of the same field in the grid. The row argument is always 0 because
	/// ShowSetumei ignores it.
	/// </summary>
	private void txtCd_Enter(object sender, EventArgs e)
	{
		if (sender == txtCd)
		{
			ShowSetumei(0, 3);
		}
		else if (sender == txtNm1)
		{
			ShowSetumei(0, 6);
			// Sends the IME reading string of the typed name into txtKm, the kana field, while the
			// name field has focus.
			ImeComp.SetReadingStringOutput(txtNm1, new GrapeCity.Win.Editors.ReadingStringOutput(txtKm, default(GrapeCity.Win.Editors.ReadingStringOutputMode)));
			// Uses the non-short-circuit & so both sides are evaluated. In KobetuAdd mode, an
			// empty or whitespace-only name is prefilled from lblHinBnrNm2.
			if (m_mode == MyMode.KobetuAdd & Operators.CompareString(txtNm1.Text.Trim(), "", false) == 0)
			{
				txtNm1.Text = lblHinBnrNm2.Text;
			}
		}
		else if (sender == txtKm)
		{
			ShowSetumei(0, 7);
		}
		else if (sender == txtRm)
		{
			ShowSetumei(0, 8);
		}
		else if (sender == cboHinSyuCd)
		{
			ShowSetumei(0, 10);
		}
		else if (sender == radSiyoOn || sender == radSiyoOff)
		{
			ShowSetumei(0, 104);
		}
		else if (sender == txtHinBnrCd1)
		{
			ShowSetumei(0, 4);
		}
		else if (sender == txtHinBnrCd2)
		{
			ShowSetumei(0, 18);
		}
		else if (sender == txtHinBnrCd3)
		{
			ShowSetumei(0, 20);
		}
		else if (sender == txtSeibiBnrCd)
		{
			ShowSetumei(0, 22);
		}
		else if (sender == txtGazoPath)
		{
			ShowSetumei(0, 25);
		}
		else if (sender == txtComment)
		{
			ShowSetumei(0, 26);
		}
		else if (sender == cboTanpinFl)
		{
			ShowSetumei(0, 17);
		}
		else if (sender == cboKizaiFl)
		{
			ShowSetumei(0, 13);
		}
		else if (sender == cboNouhinPrinFl)
		{
			ShowSetumei(0, 28);
		}
		else if (sender == cboTaniNm)
		{
			ShowSetumei(0, 11);
		}
		else if (sender == txtTaniJur)
		{
			ShowSetumei(0, 24);
		}
		else if (sender == txtHinKbn1 || sender == txtHinKbn2 || sender == txtHinKbn3 || sender == txtHinKbn4 || sender == txtHinKbn5)
		{
			ShowSetumei(0, 31);
		}
		else if (sender == cboJigyou)
		{
			ShowSetumei(0, 30);
		}
		else if (sender == cboZaikoYouhi)
		{
			ShowSetumei(0, 15);
		}
		else if (sender == cboKngHsuFl)
		{
			ShowSetumei(0, 37);
		}
		else if (sender == cboKakerituYouhi)
		{
			ShowSetumei(0, 39);
		}
		else if (sender == cboGenkaHou)
		{
			ShowSetumei(0, 41);
		}
		else if (sender == cboTanaHou)
		{
			ShowSetumei(0, 43);
		}
		else if (sender == cboKazeiUricd)
		{
			ShowSetumei(0, 45);
		}
		else if (sender == cboKazeiSircd)
		{
			ShowSetumei(0, 47);
		}
		else if (sender == chkWrentalFl)
		{
			ShowSetumei(0, 49);
		}
		else if (sender == cboIdleValidKbn)
		{
			ShowSetumei(0, 52);
		}
		else if (sender == txtHosyoNissu)
		{
			ShowSetumei(0, 50);
		}
		else if (sender == txtSeibiNissu)
		{
			ShowSetumei(0, 53);
		}
		else if (sender == txtTokskCd)
		{
			ShowSetumei(0, 54);
		}
		else if (sender == txtSirskCd)
		{
			ShowSetumei(0, 56);
		}
		else if (sender == txtBikou)
		{
			ShowSetumei(0, 58);
		}
		else if (sender == txtBikou2)
		{
			ShowSetumei(0, 59);
		}
		else if (sender == txtBikou3)
		{
			ShowSetumei(0, 60);
		}
		else if (sender == chkSyokeihiFl)
		{
			ShowSetumei(0, 61);
		}
		else if (sender == txtBugyoKariKmk)
		{
			ShowSetumei(0, 62);
		}
		else if (sender == txtDaijinKariKmk)
		{
			ShowSetumei(0, 63);
		}
		else if (sender == txtYayoiKariKmk)
		{
			ShowSetumei(0, 64);
		}
		else if (sender == chkKariHjoFl)
		{
			ShowSetumei(0, 65);
		}
		else if (sender == txtBugyoKariHjo)
		{
			ShowSetumei(0, 66);
		}
		else if (sender == txtDaijinKariHjo)
		{
			ShowSetumei(0, 67);
		}
		else if (sender == txtYayoiKariHjo)
		{
			ShowSetumei(0, 68);
		}
		else if (sender == txtHgenTnkNuki)
		{
			ShowSetumei(0, 69);
		}
		else if (sender == txtHuriTnkNuki)
		{
			ShowSetumei(0, 70);
		}
		else if (sender == txtUriTnk1_Nuki)
		{
			ShowSetumei(0, 71);
		}
		else if (sender == txtUriTnk2_Nuki)
		{
			ShowSetumei(0, 72);
		}
		else if (sender == txtUriTnk3_Nuki)
		{
			ShowSetumei(0, 73);
		}
		else if (sender == txtUriTnk4_Nuki)
		{
			ShowSetumei(0, 74);
		}
		else if (sender == txtHsirTnkNuki)
		{
			ShowSetumei(0, 75);
		}
		else if (sender == txtHGenTnkNukiKihon)
		{
			ShowSetumei(0, 76);
		}
		else if (sender == txtHuriTnkNukiKihon)
		{
			ShowSetumei(0, 77);
		}
		else if (sender == txtUriTnk1_NukiKihon)
		{
			ShowSetumei(0, 78);
		}
		else if (sender == txtUriTnk2_NukiKihon)
		{
			ShowSetumei(0, 79);
		}
		else if (sender == txtUriTnk3_NukiKihon)
		{
			ShowSetumei(0, 80);
		}
		else if (sender == txtUriTnk4_NukiKihon)
		{
			ShowSetumei(0, 81);
		}
		else if (sender == txtHgenTnkNukiRent)
		{
			ShowSetumei(0, 82);
		}
		else if (sender == txtHuriTnkNukiRent)
		{
			ShowSetumei(0, 83);
		}
		else if (sender == txtUriTnk1_NukiRent)
		{
			ShowSetumei(0, 84);
		}
		else if (sender == txtUriTnk2_NukiRent)
		{
			ShowSetumei(0, 85);
		}
		else if (sender == txtUriTnk3_NukiRent)
		{
			ShowSetumei(0, 86);
		}
		else if (sender == txtUriTnk4_NukiRent)
		{
			ShowSetumei(0, 87);
		}
		else if (sender == txtHgenTnkNukiHi)
		{
			ShowSetumei(0, 88);
		}
		else if (sender == txtHuriTnkNukiHi)
		{
			ShowSetumei(0, 89);
		}
		else if (sender == txtUriTnk1_NukiHi)
		{
			ShowSetumei(0, 90);
		}
		else if (sender == txtUriTnk2_NukiHi)
		{
			ShowSetumei(0, 91);
		}
		else if (sender == txtUriTnk3_NukiHi)
		{
			ShowSetumei(0, 92);
		}
		else if (sender == txtUriTnk4_NukiHi)
		{
			ShowSetumei(0, 93);
		}
		else if (sender == txtHgenTnkNukiTuki)
		{
			ShowSetumei(0, 94);
		}
		else if (sender == txtHuriTnkNukiTuki)
		{
			ShowSetumei(0, 95);
		}
		else if (sender == txtUriTnk1_NukiTuki)
		{
			ShowSetumei(0, 96);
		}
		else if (sender == txtUriTnk2_NukiTuki)
		{
			ShowSetumei(0, 97);
		}
		else if (sender == txtUriTnk3_NukiTuki)
		{
			ShowSetumei(0, 98);
		}
		else if (sender == txtUriTnk4_NukiTuki)
		{
			ShowSetumei(0, 99);
		}
		else if (sender == txtMessonTnkNuki)
		{
			ShowSetumei(0, 100);
		}
		else if (sender == txtMessonGenTnkNuki)
		{
			ShowSetumei(0, 101);
		}
		else if (sender == txtZaikoTnkNuki)
		{
			ShowSetumei(0, 102);
		}
		else
		{
			lblSetumei.Text = "";
		}
	}
}
}
