namespace MiteRio
{
    /// <summary>請求書発行 (DL18) の条件と処理中画面。</summary>
    internal static class MDL_DL18_Main
    {
        public struct Joken
        {
            public string SimeYmd;                      // 締日 (yyyyMMdd)
            public MDL_FK26_SEIQ.enmFk26Sort Sort;      // 請求先の並び
            public bool chkGokeiSeiqsyo;                // 入金グループの合計請求書を発行する
            public bool genbaBetu;                      // 現場ごとに内訳の頁を改める
            public bool gokeiUriOnly;                   // 合計請求書は売上だけ
            public bool injiTokskTanNm;                 // 自社担当者名を印字する
        }

        public static Joken m_Joken;
        public static FRM_COM09_001 m_frmSyori;

        // 印刷ON (請求書、請求書(控)) の INI キー。m_chkInsatuOn と同じ並び
        public static readonly string[] m_iniKeyInsatuOn = { "InsatuOn_Sei", "InsatuOn_Hikae" };
    }
}
