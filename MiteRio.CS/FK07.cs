/*
 * Loads the denku rows for one company and one document class from C06_DENKU, ordered by code. It
 * fills a caller-owned list and a combo whose item tags are the codes. FK07_GetDenkuIdx then maps
 * a code back to its position in that list. When a leading blank item is added, each combo index
 * is one higher than the same row's list index.
 */
using System.Collections.Generic;
using System.Data;

namespace MiteRio
{
    /// <summary>伝区 (伝区マスタ C06_DENKU) のリストとコンボ。</summary>
    public static class FK07
    {
        public struct typDenku { public string DENKU_CD, DENKU_RM; }

        /// <summary>
        /// 伝票分類 PI_DenBnr (5:売上 1:仕入) の伝区を PO_Denku と PO_Cbo に入れる。PI_Where は C06 の追加条件。
        /// PI_DispKbn 1:「コード:名称」 それ以外:名称。PI_Blank: 先頭に空の項目。0 = 正常、-255 = エラー
        /// </summary>
        public static int FK07_SetDenkuLst(string PI_DenBnr, ref List<typDenku> PO_Denku, ref Ctl_GcColorCombo PO_Cbo, ref string PO_ErrMsg,
                                           int PI_DispKbn, string PI_Where, bool PI_Blank)
        {
            var ds = new DataSet();
            string sql = "SELECT C06.DENKU_CD, C06.DENKU_RM FROM C06_DENKU AS C06 WHERE C06.KAISYA_CD = @p0 AND C06.DEN_BNR = @p1" +
                         (PI_Where != "" ? " AND " + PI_Where : "") + " ORDER BY C06.DENKU_CD";
            // On a negative result the list and combo are left as they were, so the caller keeps
            // their previous contents.
            if (FK01.gcnnMain.ExecuteAdapter(sql, ref ds, "C06", FK01.gstrKaiCd, PI_DenBnr) < 0)
            {
                PO_ErrMsg = "伝区マスタの読み込みに失敗しました。";
                return -255;
            }
            PO_Denku = new List<typDenku>();
            PO_Cbo.Items.Clear();
            if (PI_Blank) PO_Cbo.AddList("", "");
            foreach (DataRow dr in ds.Tables[0].Rows)
            {
                // Codes and names are trimmed, so a lookup through FK07_GetDenkuIdx must pass a
                // trimmed code; "101 " never matches a row read as "101".
                var d = new typDenku { DENKU_CD = dr["DENKU_CD"].ToString().Trim(), DENKU_RM = dr["DENKU_RM"].ToString().Trim() };
                PO_Denku.Add(d);
                PO_Cbo.AddList(PI_DispKbn == 1 ? d.DENKU_CD + ":" + d.DENKU_RM : d.DENKU_RM, d.DENKU_CD);
            }
            return 0;
        }

        /// <summary>伝区コードのリスト上の位置 (無ければ -1)</summary>
        public static int FK07_GetDenkuIdx(ref List<typDenku> PI_Denku, string PI_DenkuCd) => PI_Denku.FindIndex(d => d.DENKU_CD == PI_DenkuCd);
    }
}
