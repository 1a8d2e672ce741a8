/*
 * Builds parts of the SQL for the sales list: an AND-chained filter on sale date and outstanding
 * amount, the FROM clause that joins sales headers and detail lines to their related tables, and a
 * work table of outstanding amounts for each detail line. Every part reads the shared conditions
 * in MDL_LU01_Main.m_Joken. The work table is keyed by this terminal's ID, and the join adds it as
 * KESI only when NeedKesiSyukei is set. A query that filters on outstanding amounts therefore
 * needs that flag set and MakeWkTbl_Kesi run first for this terminal.
 */
using System.Text;
using Microsoft.VisualBasic;
using Mdl = MiteRio.MDL_LU01_Main;

namespace MiteRio
{
    internal static partial class MDL_LU01_001
    {
        // 一覧の列の型と書式
        public enum enmCellType { LeftTxt, RightTxt, CenterTxt, Sur, Tnk, Kin }
        public enum enmOutFormat { none, day, ym }

        // 一覧の列の定義 (項目名 ID、見出し JpnNm、データの列 fieldNm)
        public struct CellDef
        {
            public string ID, JpnNm, fieldNm;
            public enmCellType cellType;
            public int cellWidth;
            public enmOutFormat format;

            /// <summary>
            /// A default CellDef has null strings, so Initialize gives empty strings, a
            /// left-aligned text cell, a width of 50 and no date format.
            /// </summary>
            public void Initialize()
            {
                ID = ""; JpnNm = ""; fieldNm = "";
                cellType = enmCellType.LeftTxt;
                cellWidth = 50;
                format = enmOutFormat.none;
            }
        }

        // 文字列の値を SQL の文字列に
        private static string SqlStr(string PI_Str) => "'" + Strings.Replace(PI_Str, "'", "''") + "'";

        /// <summary>
        /// 抽出条件 (各条件の後に AND)。PI_NoKesi: 未消込額の条件を付けない (作業表を作るとき)、PI_NoKikan: 期間の条件を付けない
        /// </summary>
        public static string MakeJokenSQL(bool PI_NoKesi, bool PI_NoKikan)
        {
            var sb = new StringBuilder();
            // An empty bound adds no condition, and each bound goes through SqlStr, which doubles
            // single quotes before wrapping the value in quotes.
            if (!PI_NoKikan && Mdl.m_Joken.DenYmdFr != "") sb.Append(" H.DEN_YMD >= " + SqlStr(Mdl.m_Joken.DenYmdFr) + " AND ");
            if (!PI_NoKikan && Mdl.m_Joken.DenYmdTo != "") sb.Append(" H.DEN_YMD <= " + SqlStr(Mdl.m_Joken.DenYmdTo) + " AND ");
            // A detail line with no KESI row counts as 0 outstanding. KesiAll false keeps only
            // lines with an amount left, and KesiZan false keeps only fully cleared lines. With
            // both false the two conditions contradict, and no row matches.
            if (!PI_NoKesi && !Mdl.m_Joken.KesiAll) sb.Append(" IsNull(KESI.MIKESI_KIN, 0) <> 0 AND ");
            if (!PI_NoKesi && !Mdl.m_Joken.KesiZan) sb.Append(" IsNull(KESI.MIKESI_KIN, 0) = 0 AND ");
            // Each condition ends in AND, so the caller must append at least one more condition,
            // as MakeWkTbl_Kesi does with the company code.
            return sb.ToString();
        }

        /// <summary>売上 (H ヘッダ、B 明細) と、その名称・受注・検収・整備・消込の表の結合</summary>
        public static string MakeJoinTblSQL()
        {
            var sb = new StringBuilder();
            // Only detail lines with GYO_SYU_FL = 0 enter as B, and the inner join drops any
            // header that has no such line.
            sb.AppendLine(" D11_URI_HD H INNER JOIN (SELECT * FROM D12_URI_BD WHERE GYO_SYU_FL = 0) B ON B.KAISYA_CD = H.KAISYA_CD AND B.DATA_NO = H.DATA_NO");
            sb.AppendLine(" LEFT JOIN D07_JYU_BD JB ON JB.KAISYA_CD = B.KAISYA_CD AND JB.JDATA_NO = B.JDATA_NO AND JB.JMEI_SEQ = B.JMEI_SEQ");
            sb.AppendLine(" LEFT JOIN D06_JYU_HD JH ON JH.KAISYA_CD = B.KAISYA_CD AND JH.JDATA_NO = B.JDATA_NO");
            sb.AppendLine(" LEFT JOIN M37_HAIHEN HaitKB ON HaitKB.KAISYA_CD = B.KAISYA_CD AND HaitKB.HAIHEN_FL = 0 AND HaitKB.HAIHEN_CD = B.HAIT_KBN");
            // The join is per detail line (DATA_NO, MEI_SEQ) and takes only this terminal's rows
            // of the work table.
            if (Mdl.m_Joken.NeedKesiSyukei)
                sb.AppendLine(" LEFT JOIN WK_LU01_KESI KESI ON KESI.TANID = " + SqlStr(FK01.gstrTanmatu) + " AND KESI.DATA_NO = B.DATA_NO AND KESI.MEI_SEQ = B.MEI_SEQ");
            sb.AppendLine(" LEFT JOIN M32_TOKSK TK ON TK.KAISYA_CD = H.KAISYA_CD AND TK.TOKSK_CD = H.TOKSK_CD");
            sb.AppendLine(" LEFT JOIN D53_KENSYU_HD D53 ON D53.KAISYA_CD = H.KAISYA_CD AND D53.KENSYU_DATA_NO = H.KENSYU_DATA_NO");
            sb.AppendLine(" LEFT JOIN D54_KENSYU_BD D54 ON D54.KAISYA_CD = H.KAISYA_CD AND D54.KENSYU_DATA_NO = H.KENSYU_DATA_NO AND D54.KENSYU_MEI_SEQ = B.KENSYU_MEI_SEQ");
            // KEN_M52 joins the item master a second time, for the item of the inspection line,
            // separate from HN for the item of the sales line.
            sb.AppendLine(" LEFT JOIN M52_HIN KEN_M52 ON KEN_M52.KAISYA_CD = D54.KAISYA_CD AND KEN_M52.HIN_CD = D54.HIN_CD");
            sb.AppendLine(" LEFT JOIN D57_SEIBIURI_HD D57 ON D57.KAISYA_CD = B.KAISYA_CD AND D57.SEIBIURI_DATA_NO = B.SEIBIURI_DATA_NO");
            sb.AppendLine(" LEFT JOIN M33_GENBA GE ON GE.KAISYA_CD = H.KAISYA_CD AND GE.TOKSK_CD = H.TOKSK_CD AND GE.GENBA_CD = H.GENBA_CD");
            sb.AppendLine(" LEFT JOIN M29_TANTO TN ON TN.KAISYA_CD = H.KAISYA_CD AND TN.TAN_CD = H.TAN_CD");
            sb.AppendLine(" LEFT JOIN M20_JIGYOUSYO JG ON JG.KAISYA_CD = H.KAISYA_CD AND JG.JIGYOU_CD = H.JIGYOU_CD");
            sb.AppendLine(" LEFT JOIN M50_SOUKO SO ON SO.KAISYA_CD = B.KAISYA_CD AND SO.SOUKO_CD = B.SOUKO_CD");
            sb.AppendLine(" LEFT JOIN C06_DENKU DN ON DN.KAISYA_CD = B.KAISYA_CD AND DN.DENKU_CD = B.DENKU_CD");
            // The tax table is joined on the tax code alone, with no company code.
            sb.AppendLine(" LEFT JOIN M01_KAZEI_HD KZEI ON KZEI.KAZEI = B.KAZEI_CD");
            sb.AppendLine(" LEFT JOIN M52_HIN HN ON HN.KAISYA_CD = B.KAISYA_CD AND HN.HIN_CD = B.HIN_CD");
            sb.AppendLine(" LEFT JOIN M62_HIN_SYU HNS ON HNS.KAISYA_CD = B.KAISYA_CD AND HNS.HIN_SYU_CD = B.HIN_SYU_CD");
            sb.AppendLine(" LEFT JOIN M42_SIRSK SK ON SK.KAISYA_CD = B.KAISYA_CD AND SK.SIRSK_CD = B.SIRSK_CD");
            // Adds HNB1 to HNB3: for level i, the class code is matched on HIN_BNR_KBN 'i' and on
            // column HIN_BNR_CDi of HN. HN must therefore be joined before this loop.
            for (int i = 1; i <= 3; i++)
                sb.AppendLine(" LEFT JOIN M51_HIN_BNR HNB" + i + " ON HNB" + i + ".KAISYA_CD = HN.KAISYA_CD AND HNB" + i + ".HIN_BNR_KBN = '" + i + "' AND HNB" + i + ".HIN_BNR_CD = HN.HIN_BNR_CD" + i);
            return sb.ToString();
        }

        /// <summary>
        /// 未消込額の作業表 (この端末の行) を作る: 条件に合う売上明細ごとに、税込金額 (基本料を含む) から入金の消込額を引いた額。
        /// 0 = 正常、-255 = エラー
        /// </summary>
        public static int MakeWkTbl_Kesi(ref string PO_ErrMsg)
        {
            int intCnt = 0;
            // This terminal's old rows are deleted first, so a rerun does not add duplicates. The
            // || stops at the first failure, so the insert does not run if the delete fails.
            if (FK01.gcnnMain.RunSql("DELETE FROM WK_LU01_KESI WHERE TANID = @p0", ref intCnt, FK01.gstrTanmatu) != Com01Def.Com01Err.Success
                || FK01.gcnnMain.RunSql("INSERT INTO WK_LU01_KESI (TANID, DATA_NO, MEI_SEQ, MIKESI_KIN)" +
                    " SELECT @p0, B.DATA_NO, B.MEI_SEQ, B.ZEIOFF + B.IKKATUZEI + B.KIHON_ZEIOFF + B.KIHON_IKKATUZEI" +
                    " - IsNull((SELECT SUM(K.KESI_KIN) FROM D73_NYUKN_KESI K WHERE K.KAISYA_CD = B.KAISYA_CD AND K.URI_DATA_NO = B.DATA_NO AND K.URI_MEI_SEQ = B.MEI_SEQ), 0)" +
                    " FROM D11_URI_HD H INNER JOIN D12_URI_BD B ON B.KAISYA_CD = H.KAISYA_CD AND B.DATA_NO = H.DATA_NO" +
                    " WHERE B.GYO_SYU_FL = 0 AND " + MakeJokenSQL(true, false) + " H.KAISYA_CD = @p1", ref intCnt, FK01.gstrTanmatu, FK01.gstrKaiCd) != Com01Def.Com01Err.Success)
            {
                PO_ErrMsg = "消込情報の集計に失敗しました";
                return -255;
            }
            return 0;
        }
    }
}
