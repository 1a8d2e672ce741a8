/*
 * Holds the sales list conditions in one shared struct, which the query builders in MDL_LU01_001
 * read.
 */
using System.Collections.Generic;

namespace MiteRio
{
    /// <summary>売上一覧表 (LU01) の条件。</summary>
    internal static class MDL_LU01_Main
    {
        public struct Joken
        {
            public string DenYmdFr, DenYmdTo;                   // 売上日の期間 (yyyyMMdd、"" は指定なし)
            public string[] Key;                                // 並びのキー (1～3)
            public string[] ColNm_Key, ColNm_KeyRm;             // キーの列名 (GetData が設定)
            public bool[] ColNm_KeyIsDate;
            public bool ZeiKomi;                                // 金額を税込にする
            public FKDef.genmZeiSansyutu ZeiSyutuHou;           // 税込金額の算出方法
            public bool KesiAll, KesiZan;                       // 消込済の行・未消込額のある行を出す
            public bool NeedKesiSyukei;                         // 未消込額の作業表が要る (GetData が設定)
            public int LineCount;                               // 一覧の 1 件の行数 (1 か 2)
            public List<MDL_LU01_001.CellDef> Hyoji_1, Hyoji_2; // 表示項目 (1 行目、2 行目)

            /// <summary>
            /// A default Joken has null arrays and lists, and both Kesi flags are false, which
            /// would filter out every row. Initialize gives four-element key arrays, empty date
            /// bounds and display lists, both Kesi flags on so no line is dropped for its
            /// outstanding amount, tax-excluded amounts, and one line per entry.
            /// </summary>
            public void Initialize()
            {
                DenYmdFr = ""; DenYmdTo = "";
                Key = new[] { "", "", "", "" };
                ColNm_Key = new[] { "", "", "", "" };
                ColNm_KeyRm = new[] { "", "", "", "" };
                ColNm_KeyIsDate = new bool[4];
                ZeiKomi = false; ZeiSyutuHou = FKDef.genmZeiSansyutu.Den;
                KesiAll = true; KesiZan = true; NeedKesiSyukei = false;
                LineCount = 1;
                Hyoji_1 = new List<MDL_LU01_001.CellDef>();
                Hyoji_2 = new List<MDL_LU01_001.CellDef>();
            }
        }

        public static Joken m_Joken;
    }
}
