/*
 * Holds the shared state of the customer registration screens. That state is the customer and
 * collection-method data objects, the user's add, edit and delete rights for program ID M32, which
 * accounting software is set, and value/name lists for the choice fields. The lists are built when
 * the class is first used, but the objects, rights and software flags hold values only after Init
 * runs. Init can fail while reading the rights or the system settings.
 */
using System.Collections.Generic;

namespace MiteRio
{
    /// <summary>
    /// 得意先登録 (M32) の共通: 得意先・回収方法のクラス、権限、会計ソフト、区分値の名称リスト。
    /// FRM_M32_001 の起動時に Init で設定する。
    /// </summary>
    public static class MDL_M32_Main
    {
        public const string C_PG_ID = "M32";

        public static CLS_M32_Toksk m_clsToksk;
        public static CLS_M23_Kaisyu m_clsKaisyu;

        public static bool m_kengenAdd, m_kengenEdt, m_kengenDel;
        public static bool m_canUseYayoi, m_canUseBugyo_i, m_canUseDaijin;

        /// <summary>
        /// Builds a value/name list from flat pairs, with values at even positions and names at odd
        /// ones. L(0, "A", 1, "B") gives two items. An odd count throws on the missing name, and a
        /// name that is not a string throws on the cast.
        /// </summary>
        static List<MstDef.gtypValNm> L(params object[] p)
        {
            var lst = new List<MstDef.gtypValNm>();
            for (int i = 0; i < p.Length; i += 2) lst.Add(new MstDef.gtypValNm(p[i], (string)p[i + 1]));
            return lst;
        }

        public static List<MstDef.gtypValNm> m_listSeqSiyoKbn = L(0, "使用しない", 1, "使用する");
        public static List<MstDef.gtypValNm> m_listSekPrnFl = L(0, "不要", 1, "標準");
        public static List<MstDef.gtypValNm> m_listKngHsuFl = L(0, "切捨", 1, "切上", 2, "四捨五入");
        /// <summary>
        /// The tax handling values are 0, 4 and 9, not consecutive numbers.
        /// </summary>
        public static List<MstDef.gtypValNm> m_listTaxProcFl = L(0, "請求時外税", 4, "行毎外税", 9, "税計算なし");
        public static List<MstDef.gtypValNm> m_listTaxHsuFl = L(0, "切捨", 1, "切上", 2, "四捨五入");
        public static List<MstDef.gtypValNm> m_listGenkakeFl = L(1, "掛売上", 2, "現金売上");
        public static List<MstDef.gtypValNm> m_listTokskSyubetu = L(0, "通常得意先", 1, "自社");
        public static List<MstDef.gtypValNm> m_listTesuuryoFl = L(0, "当方", 1, "先方");
        public static List<MstDef.gtypValNm> m_listJidoHikiKozaFl = L(0, "取引口座を使用", 1, "得意先で設定");
        public static List<MstDef.gtypValNm> m_listJidoKozaSyu = L(1, "普通", 2, "当座");
        public static List<MstDef.gtypValNm> m_listHosyoSeqFl = L(0, "出庫時", 1, "入庫時");
        public static List<MstDef.gtypValNm> m_listTkaSyurui = L(0, "標準売上単価", 1, "売上単価1", 2, "売上単価2", 3, "売上単価3", 4, "売上単価4", 5, "売上原単価");
        public static List<MstDef.gtypValNm> m_listTkaSyuruiRent = L(0, "標準売上単価", 1, "売上単価1", 2, "売上単価2", 3, "売上単価3", 4, "売上単価4");
        public static List<MstDef.gtypValNm> m_listNhnPrnFl = L(0, "不要", 1, "標準");
        public static List<MstDef.gtypValNm> m_listNhnSeqPrnFl = L(0, "不要", 1, "標準");
        public static List<MstDef.gtypValNm> m_listHikitoriPrnFl = L(0, "不要", 1, "標準");
        public static List<MstDef.gtypValNm> m_listKensyuPrnFl = L(0, "不要", 1, "標準");
        public static List<MstDef.gtypValNm> m_listSiyoKbn = L(0, "使用しない", 1, "使用する", 2, "売上停止");
        // 締切形式 (一覧の締切形式の選択肢)
        public static List<MstDef.gtypValNm> m_listSimeType = L(0, "月締", 2, "都度請求");

        /// <summary>クラスと権限・会計ソフトの設定。0:正常 -255:エラー</summary>
        public static int Init(ref string PO_ErrMsg)
        {
            PO_ErrMsg = "";
            // New objects replace any from an earlier Init, and both receive the main connection
            // by ref.
            m_clsToksk = new CLS_M32_Toksk(ref FK01.gcnnMain);
            m_clsKaisyu = new CLS_M23_Kaisyu(ref FK01.gcnnMain);
            int intKengen = 0;
            // If either read returns a negative code, Init returns -255. The two objects are
            // already replaced by then, but the rights and software flags keep their earlier
            // values.
            if (FK01.FK01_GetKengen(C_PG_ID, FK01.gstrInpMan, ref intKengen, ref PO_ErrMsg) < 0 || FK01.FK01_ReadSysUnyo(ref PO_ErrMsg) < 0) return -255;
            m_kengenAdd = FK01.FK01_Kengen_CanAdd(intKengen);
            m_kengenEdt = FK01.FK01_Kengen_CanEdit(intKengen);
            m_kengenDel = FK01.FK01_Kengen_CanDel(intKengen);
            // Each flag compares the same setting with a different value, so at most one of the
            // three is true.
            m_canUseYayoi = FK01.gunyKAIKEI_SOFT == FKDef.genmKaikeiSoft.Yayoi;
            m_canUseBugyo_i = FK01.gunyKAIKEI_SOFT == FKDef.genmKaikeiSoft.Bugyo_i;
            m_canUseDaijin = FK01.gunyKAIKEI_SOFT == FKDef.genmKaikeiSoft.Daijin;
            return 0;
        }
    }
}
