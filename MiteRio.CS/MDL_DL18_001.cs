/*
 * Reads the billing records of one closing date for the current company into the shared table
 * m_dtSeqsk, with each billing target's names, address, tax handling and sales staff joined in. It
 * then adds a Sumi column so that callers can mark targets as printed. The caller tells success,
 * no data and a failed read apart by the return value.
 */
using System.Data;

namespace MiteRio
{
    /// <summary>請求書発行 (DL18) のデータ: 締日の請求先一覧 (請求締切データ) と印刷する請求先。</summary>
    internal static class MDL_DL18_001
    {
        public static DataTable m_dtSeqsk;      // 締日の請求先一覧
        public static DataTable m_dtPrintOn;    // 印刷する請求先 (Sumi = 1: 印刷済)

        /// <summary>締日の請求先一覧を m_dtSeqsk に読む。0 = 正常、15 = データ無し、-255 = エラー</summary>
        public static int GetData(string PI_SimeYmd, ref string PO_ErrMsg)
        {
            var ds = new DataSet();
            PO_ErrMsg = "";
            Com01Def.Com01Err rtn = FK01.gcnnMain.ExecuteAdapter(
                "SELECT L.SEQSK_CD, ISNULL(TK.TOKSK_KM, '') AS SEQSK_KM, ISNULL(TK.TOKSK_NM1, '') AS SEQSK_NM1, ISNULL(TK.TOKSK_NM2, '') AS SEQSK_NM2," +
                " ISNULL(TK.KEISYO_NM, '') AS KEISYO_NM, ISNULL(TK.POST_NO, '') AS POST_NO, ISNULL(TK.ADR1, '') AS ADR1, ISNULL(TK.ADR2, '') AS ADR2, ISNULL(TN.TAN_NM, '') AS TAN_NM," +
                " ISNULL(TK.NYUKIN_GRP_KBN, '') AS NYUKIN_GRP_KBN, ISNULL(TK.TAX_PROC_FL, 0) AS TAX_PROC_FL," +
                " L.ZENZAN, L.NYU_KIN, L.NYU_TYOSEI, L.KURIKOSI, L.URI_KIN, L.IKKATUZEI, L.KONZAN FROM LU10_SEIQ L" +
                " LEFT JOIN M32_TOKSK TK ON TK.KAISYA_CD = L.KAISYA_CD AND TK.TOKSK_CD = L.SEQSK_CD" +
                " LEFT JOIN M29_TANTO TN ON TN.KAISYA_CD = L.KAISYA_CD AND TN.TAN_CD = L.EIG_TNT_CD" +
                " WHERE L.KAISYA_CD = @p0 AND L.SIME_YMD = @p1 ORDER BY L.SEQSK_CD", ref ds, "Seqsk", FK01.gstrKaiCd, PI_SimeYmd);
            if (rtn < 0)
            {
                PO_ErrMsg = "請求データの読み込みに失敗しました。";
                return -255;
            }
            // m_dtSeqsk is replaced only after a successful read, so a failed read leaves the
            // table from the previous call in place.
            m_dtSeqsk = ds.Tables["Seqsk"];
            // DefaultValue is set only after the column is added, so it applies to rows added
            // later, and the loop below sets the rows already read to 0.
            m_dtSeqsk.Columns.Add("Sumi", typeof(int)).DefaultValue = 0;
            foreach (DataRow dr in m_dtSeqsk.Rows) dr["Sumi"] = 0;
            // The no-data check comes after the table is set up, so code 15 still comes with an
            // empty table that has the Sumi column.
            if (rtn == Com01Def.Com01Err.Inv)
            {
                PO_ErrMsg = "指定された締日の請求データがありません。";
                return 15;
            }
            return 0;
        }
    }
}
