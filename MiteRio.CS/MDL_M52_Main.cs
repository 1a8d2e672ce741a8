/*
 * Holds the shared state of the item registration screens: the item data object, add and edit
 * rights for program ID M52, and value/name lists for the choice fields. Most lists are fixed and
 * built on first use. The item kind and tax lists are read from the masters by Init, so they stay
 * empty until Init succeeds.
 */
using System.Collections.Generic;
using System.Data;

namespace MiteRio
{
    /// <summary>
    /// 商品登録 (M52) の共通: 商品のクラス、権限、区分値の名称リスト (商品種別・課税区分はマスタから)。
    /// FRM_M52_001 の起動時に Init で設定する。
    /// </summary>
    public static class MDL_M52_Main
    {
        public const string C_PG_ID = "M52";

        public static CLS_M52_Hin m_clsHin;
        public static bool m_kengenAdd, m_kengenEdt;

        static List<MstDef.gtypValNm> L(params object[] p)
        {
            var lst = new List<MstDef.gtypValNm>();
            for (int i = 0; i < p.Length; i += 2) lst.Add(new MstDef.gtypValNm(p[i], (string)p[i + 1]));
            return lst;
        }

        /// <summary>
        /// Filled by Init from M62_HIN_SYU, and empty until then or after a failed read.
        /// </summary>
        public static List<MstDef.gtypValNm> m_listHinSyu = new List<MstDef.gtypValNm>();
        public static List<MstDef.gtypValNm> m_listKazeiUri = new List<MstDef.gtypValNm>();
        public static List<MstDef.gtypValNm> m_listKazeiSir = new List<MstDef.gtypValNm>();
        public static List<MstDef.gtypValNm> m_listZaikoYouhi = L(0, "不要", 1, "必要");
        public static List<MstDef.gtypValNm> m_listKngHsuFl = L(0, "切捨", 1, "切上", 2, "四捨五入");
        public static List<MstDef.gtypValNm> m_listKakerituYouhi = L(0, "使用しない", 1, "使用する");
        public static List<MstDef.gtypValNm> m_listGenkaHou = L(0, "標準原価", 1, "移動平均", 2, "最終仕入原価");
        public static List<MstDef.gtypValNm> m_listTanaHou = L(0, "標準原価", 1, "最終仕入原価", 2, "移動平均", 3, "在庫単価");
        public static List<MstDef.gtypValNm> m_listJisyaTasyaFl = L(0, "使用しない", 1, "使用する");
        public static List<MstDef.gtypValNm> m_listIdleValidKbn = L(0, "無効", 1, "有効");
        public static List<MstDef.gtypValNm> m_listTanpinFl = L(0, "しない", 1, "する");
        public static List<MstDef.gtypValNm> m_listKizaiFl = L(0, "通常", 1, "車両");
        public static List<MstDef.gtypValNm> m_listNouhinPrinFl = L(0, "印刷しない", 1, "印刷する");
        public static List<MstDef.gtypValNm> m_listSiyoKbn = L(0, "使用しない", 1, "使用する");

        /// <summary>クラス、権限、運用設定、商品種別・課税区分の名称。0:正常 -255:エラー</summary>
        public static int Init(ref string PO_ErrMsg)
        {
            PO_ErrMsg = "";
            m_clsHin = new CLS_M52_Hin(ref FK01.gcnnMain);
            int intKengen = 0;
            // A negative code from the rights read or the system settings read ends Init with -255
            // before any master list is read.
            if (FK01.FK01_GetKengen(C_PG_ID, FK01.gstrInpMan, ref intKengen, ref PO_ErrMsg) < 0 || FK01.FK01_ReadSysUnyo(ref PO_ErrMsg) < 0) return -255;
            m_kengenAdd = FK01.FK01_Kengen_CanAdd(intKengen);
            m_kengenEdt = FK01.FK01_Kengen_CanEdit(intKengen);
            // ReadList always binds the company code as @p0. The tax query uses it only in @p0 <>
            // '', so it reads every tax row whenever the code is not empty, and none when it is
            // empty.
            if (ReadList("SELECT HIN_SYU_CD, HIN_SYU_NM FROM M62_HIN_SYU WHERE KAISYA_CD = @p0 ORDER BY HIN_SYU_CD", m_listHinSyu, ref PO_ErrMsg) < 0
                || ReadList("SELECT KAZEI, KAZEI_RM FROM M01_KAZEI_HD WHERE @p0 <> '' ORDER BY KAZEI", m_listKazeiUri, ref PO_ErrMsg) < 0) return -255;
            // The purchase tax list is a new list object with the same items, so adding or
            // removing items in one list leaves the other unchanged.
            m_listKazeiSir = new List<MstDef.gtypValNm>(m_listKazeiUri);
            return 0;
        }

        /// <summary>
        /// Clears PO_List first, then adds column 0 and column 1 of each row, both trimmed, so the
        /// list stays empty after a failed read. The string casts throw on a NULL or non-string
        /// value.
        /// </summary>
        static int ReadList(string PI_Sql, List<MstDef.gtypValNm> PO_List, ref string PO_ErrMsg)
        {
            var ds = new DataSet();
            PO_List.Clear();
            if (FK01.gcnnMain.ExecuteAdapter(PI_Sql, ref ds, "", FK01.gstrKaiCd) < 0)
            {
                PO_ErrMsg = "マスタの読み込みに失敗しました。";
                return -255;
            }
            foreach (DataRow dr in ds.Tables[0].Rows) PO_List.Add(new MstDef.gtypValNm(((string)dr[0]).Trim(), ((string)dr[1]).Trim()));
            return 0;
        }
    }
}
