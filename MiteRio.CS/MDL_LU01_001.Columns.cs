/*
 * Turns a Japanese column title into a grid column definition. MakeCellDef starts from an
 * initialized CellDef whose ID and caption are both the given title. A switch on the exact title
 * then fills in the data field name and width, and for some titles the cell type and date output
 * format. Titles for the product classes and for the model/spec column take their caption from
 * FK01 globals instead. An empty or null title yields a blank placeholder column, and an
 * unrecognized title shows a message box and returns a definition carrying only the title and the
 * initialized defaults.
 */
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
namespace MiteRio
{
	internal static partial class MDL_LU01_001
	{
		/// <summary>
		/// Each call builds and returns a new definition for one title, so a caller builds a grid
		/// by calling this once per column title.
		/// </summary>
		public static CellDef MakeCellDef(string PI_KoumokuID)
		{
			CellDef functionReturnValue = default(CellDef);
			// Initialize runs before any case assigns values, so the case values are not
			// overwritten; any field a case leaves alone keeps what Initialize gives it. For
			// example, 現掛区分 sets only fieldNm and cellWidth, so its cellType and format come from
			// Initialize.
			functionReturnValue.Initialize();
			// ID always keeps the title that was passed in, even where the caption below is
			// replaced, so the column can still be found by its original title.
			functionReturnValue.ID = PI_KoumokuID;
			// The caption defaults to the title itself; only 型番・規格, 配達区分, 配区, the three 商品分類
			// titles and the empty title replace it.
			functionReturnValue.JpnNm = PI_KoumokuID;
			// The ?? "" sends a null title into the empty case, so it gets a blank placeholder
			// instead of the error message. Matching is an exact string comparison: 得意先ｺｰﾄﾞ must
			// use half-width ｺｰﾄﾞ, and a full-width spelling falls through to default.
			switch (PI_KoumokuID ?? "")
			{
				case "伝票No":
					functionReturnValue.fieldNm = "DEN_NO";
					// The number-type titles 伝票No, 受注No, 検収No, 整備売上No and 行No all get the RightTxt
					// cell type rather than a numeric type.
					functionReturnValue.cellType = enmCellType.RightTxt;
					functionReturnValue.cellWidth = 70;
					break;
				case "現掛区分":
					functionReturnValue.fieldNm = "GENKAKE_NM";
					functionReturnValue.cellWidth = 80;
					break;
				case "売上日":
					functionReturnValue.fieldNm = "DEN_YMD";
					functionReturnValue.cellWidth = 84;
					// Date titles share width 84 and enmOutFormat.day, while 売上年月 below uses
					// enmOutFormat.ym for a year-month value.
					functionReturnValue.format = enmOutFormat.day;
					break;
				case "請求締日":
					functionReturnValue.fieldNm = "SIME_YMD";
					functionReturnValue.cellWidth = 84;
					functionReturnValue.format = enmOutFormat.day;
					break;
				case "計上":
					functionReturnValue.fieldNm = "KEIJO_NM";
					functionReturnValue.cellWidth = 60;
					break;
				case "得意先ｺｰﾄﾞ":
					functionReturnValue.fieldNm = "TOKSK_CD";
					functionReturnValue.cellWidth = 110;
					break;
				case "得意先略名":
					functionReturnValue.fieldNm = "TOKSK_RM";
					functionReturnValue.cellWidth = 150;
					break;
				case "得意先名１":
					functionReturnValue.fieldNm = "TOKSK_NM1";
					functionReturnValue.cellWidth = 180;
					break;
				case "得意先名２":
					functionReturnValue.fieldNm = "TOKSK_NM2";
					functionReturnValue.cellWidth = 100;
					break;
				case "現場ｺｰﾄﾞ":
					functionReturnValue.fieldNm = "GENBA_CD";
					functionReturnValue.cellWidth = 110;
					break;
				case "現場略名":
					functionReturnValue.fieldNm = "GENBA_RM";
					functionReturnValue.cellWidth = 150;
					break;
				case "現場名１":
					functionReturnValue.fieldNm = "GENBA_NM1";
					functionReturnValue.cellWidth = 180;
					break;
				case "現場名２":
					functionReturnValue.fieldNm = "GENBA_NM2";
					functionReturnValue.cellWidth = 100;
					break;
				case "現場〒":
					functionReturnValue.fieldNm = "POST_NO";
					functionReturnValue.cellWidth = 90;
					break;
				case "現場住所１":
					functionReturnValue.fieldNm = "ADR1";
					functionReturnValue.cellWidth = 180;
					break;
				case "現場住所２":
					functionReturnValue.fieldNm = "ADR2";
					functionReturnValue.cellWidth = 100;
					break;
				case "現場TEL":
					functionReturnValue.fieldNm = "TELNO";
					functionReturnValue.cellWidth = 100;
					break;
				case "担当者ｺｰﾄﾞ":
					functionReturnValue.fieldNm = "TAN_CD";
					functionReturnValue.cellWidth = 40;
					break;
				case "担当者名":
					functionReturnValue.fieldNm = "TAN_RM";
					functionReturnValue.cellWidth = 90;
					break;
				case "事業所略名":
					functionReturnValue.fieldNm = "JIGYOU_RM";
					functionReturnValue.cellWidth = 180;
					break;
				case "開始日":
					functionReturnValue.fieldNm = "START_YMD";
					functionReturnValue.format = enmOutFormat.day;
					functionReturnValue.cellWidth = 84;
					break;
				case "配達日":
					functionReturnValue.fieldNm = "HAIT_YMD";
					functionReturnValue.cellWidth = 84;
					functionReturnValue.format = enmOutFormat.day;
					break;
				case "配達時刻":
					functionReturnValue.fieldNm = "HAIT_TIME";
					functionReturnValue.cellWidth = 90;
					break;
				case "返却日":
					functionReturnValue.fieldNm = "HENK_YMD";
					functionReturnValue.cellWidth = 84;
					functionReturnValue.format = enmOutFormat.day;
					break;
				case "期間FROM":
					functionReturnValue.fieldNm = "KIKAN_FROM";
					functionReturnValue.cellWidth = 84;
					functionReturnValue.format = enmOutFormat.day;
					break;
				case "期間TO":
					functionReturnValue.fieldNm = "KIKAN_TO";
					functionReturnValue.cellWidth = 84;
					functionReturnValue.format = enmOutFormat.day;
					break;
				case "先方担当者":
					functionReturnValue.fieldNm = "GOTANTOU";
					functionReturnValue.cellWidth = 150;
					break;
				case "先方注文No":
					functionReturnValue.fieldNm = "TOKSK_TNO";
					functionReturnValue.cellWidth = 150;
					break;
				case "摘要名":
					functionReturnValue.fieldNm = "TEKI_NM";
					functionReturnValue.cellWidth = 150;
					break;
				case "件名":
					functionReturnValue.fieldNm = "KENMEI";
					functionReturnValue.cellWidth = 150;
					break;
				case "メモ":
					functionReturnValue.fieldNm = "MEMO";
					functionReturnValue.cellWidth = 150;
					break;
				case "受注No":
					functionReturnValue.fieldNm = "JYU_NO";
					functionReturnValue.cellType = enmCellType.RightTxt;
					functionReturnValue.cellWidth = 70;
					break;
				case "検収No":
					functionReturnValue.fieldNm = "KENSYU_NO";
					functionReturnValue.cellType = enmCellType.RightTxt;
					functionReturnValue.cellWidth = 70;
					break;
				case "整備売上No":
					functionReturnValue.fieldNm = "SEIBIURI_NO";
					functionReturnValue.cellType = enmCellType.RightTxt;
					functionReturnValue.cellWidth = 100;
					break;
				case "行No":
					functionReturnValue.fieldNm = "LINE_NO";
					functionReturnValue.cellType = enmCellType.RightTxt;
					functionReturnValue.cellWidth = 54;
					break;
				case "伝区":
					functionReturnValue.fieldNm = "DENKU_RM";
					functionReturnValue.cellWidth = 54;
					break;
				case "商品ｺｰﾄﾞ":
					functionReturnValue.fieldNm = "HIN_CD";
					functionReturnValue.cellWidth = 90;
					break;
				case "品名":
					functionReturnValue.fieldNm = "HIN_NM1";
					functionReturnValue.cellWidth = 150;
					break;
				case "型番・規格":
					// The caption is read from FK01.gstrKIKAKU_TITLE at the moment of the call. A
					// definition built before that global changes keeps the earlier caption.
					functionReturnValue.JpnNm = FK01.gstrKIKAKU_TITLE;
					functionReturnValue.fieldNm = "KIKAKU";
					functionReturnValue.cellWidth = 100;
					break;
				case "倉庫":
					functionReturnValue.fieldNm = "SOUKO_RM";
					functionReturnValue.cellWidth = 80;
					break;
				case "数量":
					functionReturnValue.fieldNm = "SUR";
					// 数量 and 貸出数 both bind to field SUR with the Sur cell type, and differ only in
					// width.
					functionReturnValue.cellType = enmCellType.Sur;
					// Operators.CompareString with false does a binary, case-sensitive comparison
					// and returns 0 on equality. In this case the title is 数量, so the test fails
					// and the width becomes 60.
					if (Operators.CompareString(PI_KoumokuID, "貸出数", false) == 0)
					{
						functionReturnValue.cellWidth = 75;
					}
					else
					{
						functionReturnValue.cellWidth = 60;
					}

					break;
				case "貸出数":
					functionReturnValue.fieldNm = "SUR";
					functionReturnValue.cellType = enmCellType.Sur;
					// Here the title is 貸出数, so the comparison returns 0 and the width becomes 75.
					if (Operators.CompareString(PI_KoumokuID, "貸出数", false) == 0)
					{
						functionReturnValue.cellWidth = 75;
					}
					else
					{
						functionReturnValue.cellWidth = 60;
					}

					break;
				case "単位":
					functionReturnValue.fieldNm = "TANI_NM";
					functionReturnValue.cellWidth = 60;
					break;
				case "継続":
					functionReturnValue.fieldNm = "KEIZOKU_MARK";
					functionReturnValue.cellType = enmCellType.CenterTxt;
					functionReturnValue.cellWidth = 60;
					break;
				case "配達区分":
					// 配達区分 and 配区 produce identical definitions: both show the caption 配区 and bind
					// to HAIT_KBN_NM at width 54.
					functionReturnValue.JpnNm = "配区";
					functionReturnValue.fieldNm = "HAIT_KBN_NM";
					functionReturnValue.cellWidth = 54;
					break;
				case "配区":
					functionReturnValue.JpnNm = "配区";
					functionReturnValue.fieldNm = "HAIT_KBN_NM";
					functionReturnValue.cellWidth = 54;
					break;
				case "終了日":
					functionReturnValue.fieldNm = "END_YMD";
					functionReturnValue.cellWidth = 84;
					functionReturnValue.format = enmOutFormat.day;
					break;
				case "月数":
					functionReturnValue.fieldNm = "TUKISU";
					functionReturnValue.cellWidth = 54;
					// The count titles 月数 and 日数 use width 54, while 稼働日数, 保証日数 and 遊休日数 use width
					// 90; all five use RightTxt.
					functionReturnValue.cellType = enmCellType.RightTxt;
					break;
				case "日数":
					functionReturnValue.fieldNm = "NISSU";
					functionReturnValue.cellWidth = 54;
					functionReturnValue.cellType = enmCellType.RightTxt;
					break;
				case "稼働日数":
					functionReturnValue.fieldNm = "KADOU_NISSU";
					functionReturnValue.cellWidth = 90;
					functionReturnValue.cellType = enmCellType.RightTxt;
					break;
				case "保証日数":
					functionReturnValue.fieldNm = "HOSYO_NISSU";
					functionReturnValue.cellWidth = 90;
					functionReturnValue.cellType = enmCellType.RightTxt;
					break;
				case "遊休日数":
					functionReturnValue.fieldNm = "IDLE_NISSU";
					functionReturnValue.cellWidth = 90;
					functionReturnValue.cellType = enmCellType.RightTxt;
					break;
				case "原単価":
					functionReturnValue.fieldNm = "GENTANKA";
					// The titles 原単価, 単価 and 基本料単価 get the Tnk cell type; 原価, 金額, 基本料, 基本料原単,
					// 基本料原価, 粗利 and 未消込額 get Kin. All are 85 wide except 粗利, which is 100.
					functionReturnValue.cellType = enmCellType.Tnk;
					functionReturnValue.cellWidth = 85;
					break;
				case "単価":
					functionReturnValue.fieldNm = "TANKA";
					functionReturnValue.cellType = enmCellType.Tnk;
					functionReturnValue.cellWidth = 85;
					break;
				case "原価":
					functionReturnValue.fieldNm = "GENKA";
					functionReturnValue.cellType = enmCellType.Kin;
					functionReturnValue.cellWidth = 85;
					break;
				case "金額":
					functionReturnValue.fieldNm = "KIN";
					functionReturnValue.cellType = enmCellType.Kin;
					functionReturnValue.cellWidth = 85;
					break;
				case "種別":
					functionReturnValue.fieldNm = "HIN_SYU_RM";
					functionReturnValue.cellWidth = 75;
					break;
				case "基本料単価":
					functionReturnValue.fieldNm = "KIHON_TANKA";
					functionReturnValue.cellType = enmCellType.Tnk;
					functionReturnValue.cellWidth = 85;
					break;
				case "基本料":
					functionReturnValue.fieldNm = "KIHON_KIN";
					functionReturnValue.cellType = enmCellType.Kin;
					functionReturnValue.cellWidth = 85;
					break;
				case "基本料原単":
					functionReturnValue.fieldNm = "KIHON_GENTANKA";
					functionReturnValue.cellType = enmCellType.Kin;
					functionReturnValue.cellWidth = 85;
					break;
				case "基本料原価":
					functionReturnValue.fieldNm = "KIHON_GENKA";
					functionReturnValue.cellType = enmCellType.Kin;
					functionReturnValue.cellWidth = 85;
					break;
				case "税区分":
					functionReturnValue.fieldNm = "KAZEI_RM";
					functionReturnValue.cellWidth = 65;
					break;
				case "税率":
					functionReturnValue.fieldNm = "ZEIRIT";
					functionReturnValue.cellWidth = 60;
					break;
				case "仕入先":
					functionReturnValue.fieldNm = "SIRSK_RM";
					functionReturnValue.cellWidth = 150;
					break;
				case "備考":
					functionReturnValue.fieldNm = "BIKOU";
					functionReturnValue.cellWidth = 150;
					break;
				case "ﾏｰｸ":
					functionReturnValue.fieldNm = "CHECK_MK";
					functionReturnValue.cellWidth = 60;
					break;
				case "請求期間":
					functionReturnValue.fieldNm = "SEIQ_KIKAN";
					functionReturnValue.cellWidth = 170;
					break;
				case "粗利":
					functionReturnValue.fieldNm = "ARARI";
					functionReturnValue.cellType = enmCellType.Kin;
					functionReturnValue.cellWidth = 100;
					break;
				case "更新日":
					functionReturnValue.fieldNm = "CHG_YMD";
					functionReturnValue.cellWidth = 84;
					break;
				case "売上年月":
					functionReturnValue.fieldNm = "DEN_YM";
					functionReturnValue.cellWidth = 84;
					// This is the only case that uses enmOutFormat.ym; its width of 84 matches the
					// date columns.
					functionReturnValue.format = enmOutFormat.ym;
					break;
				case "保証請求区分":
					functionReturnValue.fieldNm = "HOSYO_SEIQ_NM";
					functionReturnValue.cellWidth = 120;
					break;
				case "入金ｸﾞﾙｰﾌﾟ":
					functionReturnValue.fieldNm = "NYUKIN_GRP_KBN";
					functionReturnValue.cellWidth = 150;
					break;
				case "未消込額":
					functionReturnValue.fieldNm = "MIKESI_KIN";
					functionReturnValue.cellType = enmCellType.Kin;
					functionReturnValue.cellWidth = 85;
					break;
				case "商品分類１名":
					// As with 型番・規格, the three classification captions come from
					// FK01.gstrHIN_BNR1, gstrHIN_BNR2 and gstrHIN_BNR3 as they stand at the time
					// of the call. Only the field names HIN_BNR_NM1 to HIN_BNR_NM3 are fixed here.
					functionReturnValue.JpnNm = FK01.gstrHIN_BNR1;
					functionReturnValue.fieldNm = "HIN_BNR_NM1";
					functionReturnValue.cellWidth = 90;
					break;
				case "商品分類２名":
					functionReturnValue.JpnNm = FK01.gstrHIN_BNR2;
					functionReturnValue.fieldNm = "HIN_BNR_NM2";
					functionReturnValue.cellWidth = 90;
					break;
				case "商品分類３名":
					functionReturnValue.JpnNm = FK01.gstrHIN_BNR3;
					functionReturnValue.fieldNm = "HIN_BNR_NM3";
					functionReturnValue.cellWidth = 90;
					break;
				case "検収品ｺｰﾄﾞ":
					functionReturnValue.fieldNm = "KensyuHinCd";
					functionReturnValue.cellWidth = 130;
					break;
				case "検収品名":
					functionReturnValue.fieldNm = "KensyuHinNm";
					functionReturnValue.cellWidth = 150;
					break;
				case "":
					// An empty or null title gets a full-width space as its caption, no field
					// name, and the width Initialize gives, so the header cell shows no visible
					// text.
					functionReturnValue.JpnNm = "　";
					break;
				default:
					// The message box is modal and holds this call until the user dismisses it;
					// its text is the title followed by は定義されていません. The method then continues, so
					// the caller still receives a definition with the title as caption and default
					// field, width and type.
					MessageBox.Show(PI_KoumokuID + "は定義されていません");
					break;
			}
			// The returned definition always carries the input title as its ID, including for
			// unknown and empty titles.
			return functionReturnValue;
		}
	}
}
