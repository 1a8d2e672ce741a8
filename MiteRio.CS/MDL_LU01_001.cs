/*
 * Builds and runs the SQL query that loads sales detail rows for printing, reading the print
 * conditions from the shared Mdl.m_Joken and writing derived settings back into it. GetData first
 * decides whether the 未消込額 work table is needed, trims trailing unnamed entries from the two
 * display lists, and builds that table through MakeWkTbl_Kesi when required. It then assembles a
 * SELECT whose amount columns depend on the tax settings. It appends the FROM text from
 * MakeJoinTblSQL, the WHERE text from MakeJokenSQL and an ORDER BY built from up to three sort
 * keys, recording for each key a code column and a name column in m_Joken. Rows are loaded into
 * the caller's DataSet; the result is 0 on success and -255 with a message otherwise.
 */
using System;
using System.Linq;
using System.Text;
using GrapeCity.Win.Editors;
using System.Data;
using Microsoft.VisualBasic;
using System.Diagnostics;
using Mdl = MiteRio.MDL_LU01_Main;
using System.Windows.Forms;

namespace MiteRio
{
    static partial class MDL_LU01_001
    {
        /// <summary>
        /// 印刷用に売上のデータを抽出
        /// </summary>
        /// <param name="PO_ds">読込だーたセット</param>
        /// <param name="PO_ErrMsg">エラーメッセージ</param>
        /// <returns>0 = 正常終了 , -255 = 異常終了</returns>
        /// <remarks></remarks>
        public static int GetData(ref DataSet PO_ds, ref string PO_ErrMsg)
        {
            // The result starts at -255 and becomes 0 only after the query has run, so each early
            // return and any caught exception reports failure to the caller.
            StringBuilder sbSQL = new StringBuilder();
            int functionReturnValue = -255; // 関数戻り値

            try
            {
                // 出力用引数初期化
                PO_ErrMsg = "";

                // 消込情報用テーブル更新用フラグ確認
                Mdl.m_Joken.NeedKesiSyukei = false;

                // 未消込額を含んでいるのであれば、消込テーブルが必要
                if ((Mdl.m_Joken.KesiAll == false) || (Mdl.m_Joken.KesiZan == false))
                {
                    // If either KesiAll or KesiZan is false, the work table is needed and the
                    // display lists are not inspected at all.
                    Mdl.m_Joken.NeedKesiSyukei = true;
                }
                else
                {
                    // With both flags true, the work table is needed only when some item in row 1
                    // or row 2 has the ID 未消込額; CompareMethod.Binary makes this an exact,
                    // case-sensitive match. This scan runs before the trimming below, so it sees
                    // the untrimmed lists.
                    int loopTo = Mdl.m_Joken.Hyoji_1.Count - 1;
                    for (int hynIdx = 0; hynIdx <= loopTo; hynIdx++)
                    {
                        // 未消込額の設定個所が無いかチェック
                        if (Strings.StrComp(Mdl.m_Joken.Hyoji_1[hynIdx].ID, "未消込額", CompareMethod.Binary) == 0)
                        {
                            Mdl.m_Joken.NeedKesiSyukei = true;
                            break;
                        }
                    }

                    // 一行目になければ次の行をチェック
                    if (!Mdl.m_Joken.NeedKesiSyukei)
                    {
                        // Row 2 is scanned only when row 1 had no match, and the first match in
                        // either row ends the search.
                        int loopTo1 = Mdl.m_Joken.Hyoji_2.Count - 1;
                        for (int hynIdx = 0; hynIdx <= loopTo1; hynIdx++)
                        {
                            // 未消込額の設定個所が無いかチェック
                            if (Strings.StrComp(Mdl.m_Joken.Hyoji_2[hynIdx].ID, "未消込額", CompareMethod.Binary) == 0)
                            {
                                Mdl.m_Joken.NeedKesiSyukei = true;
                                break;
                            }
                        }
                    }
                }

                // 項目名前後の空欄は削除しとく
                // ここは配達を抜いて検収・整備に変わったのでListの数と噛み合わない事あり！
                if (Mdl.m_Joken.Hyoji_1.Count > 0)
                {
                    // Walks the display lists from the end and drops trailing items whose JpnNm is
                    // empty, stopping at the first named item; walking backwards keeps the lower
                    // indices valid while items are removed.
                    for (int hynIdx = Mdl.m_Joken.Hyoji_1.Count - 1; hynIdx >= 0; hynIdx -= 1)
                    {
                        // Single-line layout looks only at row 1: trailing unnamed items are
                        // removed and Hyoji_2 is cleared on each removal, while a list whose last
                        // item already has a name is left untouched, Hyoji_2 included. Example:
                        // names A, '', '' shrink to just A.
                        if (Mdl.m_Joken.LineCount == 1)
                        {
                            if (Strings.StrComp(Mdl.m_Joken.Hyoji_1[hynIdx].JpnNm, "", CompareMethod.Binary) != 0)
                                break;
                            Mdl.m_Joken.Hyoji_1.RemoveAt(hynIdx);
                            Mdl.m_Joken.Hyoji_2.Clear();
                        }
                        else if (Strings.StrComp(Mdl.m_Joken.Hyoji_1[hynIdx].JpnNm, "", CompareMethod.Binary) != 0 | (hynIdx < Mdl.m_Joken.Hyoji_2.Count && Strings.StrComp(Mdl.m_Joken.Hyoji_2[hynIdx].JpnNm, "", CompareMethod.Binary) != 0))
                        {
                            // With more than one line, an index is kept, and the walk stops, when
                            // either row has a name there; Hyoji_2 may be shorter than Hyoji_1, so
                            // it is checked only while the index is inside its count. Example: row
                            // 1 names A, '', '' and row 2 names X, Y, '' lose only index 2,
                            // because index 1 still holds Y.
                            break;
                        }
                        else
                        {
                            // Both rows lose the same index so their positions stay paired;
                            // Hyoji_2 is shortened only when it reaches that index.
                            Mdl.m_Joken.Hyoji_1.RemoveAt(hynIdx);
                            if (hynIdx < Mdl.m_Joken.Hyoji_2.Count)
                                Mdl.m_Joken.Hyoji_2.RemoveAt(hynIdx);
                        }
                    }
                }

                // 消込情報用工作テーブル作成
                if (Mdl.m_Joken.NeedKesiSyukei == true)
                {
                    // A negative result from MakeWkTbl_Kesi ends the method with -255 before any
                    // query is built; PO_ErrMsg is passed through by reference for it to fill.
                    if (MakeWkTbl_Kesi(ref PO_ErrMsg) < 0)
                        return functionReturnValue;
                }


                // SQL文作成
                sbSQL.AppendLine("SELECT ");
                // 共通（DMM売上データ）
                sbSQL.AppendLine(" H.DATA_NO, H.DEN_NO, H.DEN_YMD, H.SIME_YMD, H.HENK_YMD, ");
                // DEN_YM is the first six characters of DEN_YMD; the 売上年月 sort key below orders by
                // the same expression and records this alias as its column.
                sbSQL.AppendLine(" Left(H.DEN_YMD, 6) AS DEN_YM, ");
                sbSQL.AppendLine(" H.TOKSK_CD, H.TOKSK_NM1, H.TOKSK_NM2, H.TAN_CD, ");
                sbSQL.AppendLine(" H.GENBA_CD, H.GENBA_NM1, H.GENBA_NM2, H.POST_NO, H.ADR1, H.ADR2, H.TELNO, ");
                // Joins the customer and site codes into one value so the 現場 sort key can group on
                // a single column that follows the same two-column order it sorts by.
                sbSQL.AppendLine(" (H.TOKSK_CD + H.GENBA_CD) AS TOKSK_GENBA_CD, ");   // 複合キー用
                sbSQL.AppendLine(" (H.JYU_NO + '-' + RIGHT('000' + IsNull(CONVERT(VARCHAR(3), JB.LINE_NO), '') , 3)) AS JYU_LINE_NO, ");   // 複合キー用
                sbSQL.AppendLine(" H.GOTANTOU, H.TOKSK_TNO, H.TEKI_NM, H.KENMEI, H.MEMO, ");
                // Each CASE maps one flag value to its label and every other value, NULL included,
                // to the ELSE text, so KEIJO_NM is 計上 only for 1, GENKAKE_NM is 現金 only for 2 and
                // KEIZOKU_MARK is ■ only for 1.
                sbSQL.AppendLine(" (CASE H.KEIJO_FL WHEN 1 THEN '計上' ELSE '未計上' END) AS  KEIJO_NM, ");
                sbSQL.AppendLine(" (CASE H.GENKAKE_FL WHEN 2 THEN '現金' ELSE '掛売上' END) AS  GENKAKE_NM, ");
                sbSQL.AppendLine(" (CASE H.KEIZOKU_FL WHEN 1 THEN '■' ELSE '' END) AS KEIZOKU_MARK, ");
                sbSQL.AppendLine(" H.HAIT_YMD, H.HAIT_TIME, ");
                sbSQL.AppendLine(" H.JIGYOU_CD, ");
                sbSQL.AppendLine(" B.HAIT_KBN, IsNull(HaitKB.HAIHEN_NM, '') AS HAIT_KBN_NM,");
                sbSQL.AppendLine(" B.TUKISU, ");
                sbSQL.AppendLine(" B.NISSU, ");
                sbSQL.AppendLine(" B.KADOU_NISSU,");
                sbSQL.AppendLine(" B.HOSYO_NISSU,");
                sbSQL.AppendLine(" B.IDLE_NISSU,");
                sbSQL.AppendLine(" B.LINE_NO, H.JYU_NO, B.HIN_CD, B.HIN_NM1, B.KIKAKU, ");
                sbSQL.AppendLine(" B.SOUKO_CD, B.SUR, B.TANI_NM, B.HIN_SYU_CD, ");
                sbSQL.AppendLine(" B.TANKA, B.GENTANKA, B.BIKOU, ");
                sbSQL.AppendLine(" B.KIHON_TANKA, B.KIHON_GENTANKA, ");
                sbSQL.AppendLine(" B.KIKAN_FROM, B.KIKAN_TO, ");
                sbSQL.AppendLine(" (CASE B.CHECK_MK WHEN 1 THEN '○' ELSE '' END) AS CHECK_MK, ");
                sbSQL.AppendLine(" (CASE B.RENT_MEIS_TYPE WHEN 1 THEN '済' ELSE '' END) AS RENT_MEIS_TYPE, ");
                sbSQL.AppendLine(" B.SIRSK_CD, ");
                // SQL Server style 111 formats the date as yyyy/mm/dd text.
                sbSQL.AppendLine(" CONVERT(VARCHAR,B.CHG_YMD,111) AS CHG_YMD, ");   // 税区分適用日
                sbSQL.AppendLine(" B.KAZEI_CD, ");  // 売上明細の税区分
                sbSQL.AppendLine(" B.ZEIRIT, ");  // 明細の税率
                // IsNull turns a missing START_YMD into an empty string, so this column carries no
                // NULLs into the DataSet.
                sbSQL.AppendLine(" IsNull(JH.START_YMD,'') AS START_YMD, "); // 翌請求締日用に画面で保持しとく

                // 区分・処理単位の設定で金額に差が出るので、切替
                if (Mdl.m_Joken.ZeiKomi == true)
                {
                    // In tax-included mode, rows whose TAX_PROC_FL is 2 keep the stored KIN; other
                    // rows add line tax to the pre-tax amount, for example ZEIOFF 1000 and ZEI 100
                    // give KIN 1100.
                    if (Mdl.m_Joken.ZeiSyutuHou == FKDef.genmZeiSansyutu.Gyou)
                    {
                        sbSQL.AppendLine("CASE H.TAX_PROC_FL WHEN 2 THEN B.KIN ELSE (B.ZEIOFF + B.ZEI) END AS KIN, ");
                        sbSQL.AppendLine("CASE H.TAX_PROC_FL WHEN 2 THEN B.KIHON_KIN ELSE (B.KIHON_ZEIOFF+B.KIHON_ZEI) END AS KIHON_KIN,");
                    }
                    else
                    {
                        // When tax is not computed per line, the same rule uses IKKATUZEI in place
                        // of ZEI for both KIN and KIHON_KIN.
                        sbSQL.AppendLine("CASE H.TAX_PROC_FL WHEN 2"
                            + " THEN B.KIN ELSE (B.ZEIOFF+B.IKKATUZEI) END AS KIN,");
                        sbSQL.AppendLine("CASE H.TAX_PROC_FL WHEN "
                            + "2"
                            + " THEN B.KIHON_KIN ELSE (B.KIHON_ZEIOFF+B.KIHON_IKKATUZEI) END AS KIHON_KIN,");
                    }
                    // Both tax branches end up with the same four aliases KIN, KIHON_KIN, GENKA
                    // and KIHON_GENKA, so the result columns do not change with the tax settings;
                    // only the source columns differ.
                    sbSQL.AppendLine(" B.GENKA AS GENKA, ");
                    sbSQL.AppendLine(" B.KIHON_GENKA AS KIHON_GENKA, ");
                }
                else
                {
                    sbSQL.AppendLine(" (B.ZEIOFF) AS KIN, ");
                    sbSQL.AppendLine(" B.GEN_ZEIOFF AS GENKA, ");
                    sbSQL.AppendLine(" (B.KIHON_ZEIOFF) AS KIHON_KIN, ");
                    sbSQL.AppendLine(" B.KIHON_GEN_ZEIOFF AS KIHON_GENKA, ");
                }
                // ARARI is always computed from pre-tax values whatever the tax setting, for
                // example ZEIOFF 1000 and GEN_ZEIOFF 700 give 300.
                sbSQL.AppendLine(" (B.ZEIOFF - B.GEN_ZEIOFF) AS ARARI, ");

                if (Mdl.m_Joken.NeedKesiSyukei == true)
                {
                    // MIKESI_KIN appears only when the work table was built above, under the same
                    // flag, and a row with no matching entry reads 0 instead of NULL.
                    sbSQL.AppendLine(" IsNull(KESI.MIKESI_KIN, 0) AS MIKESI_KIN,"); // 消込用ワークから未消込額とりだし
                }

                sbSQL.AppendLine(" TK.TOKSK_RM, ");
                sbSQL.AppendLine(" TK.TOKSK_KM, ");
                // A missing group code becomes a single space, which is also the value the
                // 入金ｸﾞﾙｰﾌﾟ key groups on.
                sbSQL.AppendLine(" ISNULL(TK.NYUKIN_GRP_KBN, ' ') AS NYUKIN_GRP_KBN,");
                sbSQL.AppendLine(" TK.HOSYO_SEIQ_FL, ");
                // HOSYO_SEIQ_FL 0 and 1 get their own labels; any other value, NULL included,
                // reads 無効.
                sbSQL.AppendLine(" (CASE TK.HOSYO_SEIQ_FL WHEN 0 THEN '出庫時'WHEN 1 THEN '入庫時'ELSE '無効'END) AS HOSYO_SEIQ_NM, ");


                // ★★★ ここから 検収・整備情報追加 ★★★
                // 検収No
                sbSQL.AppendLine(" RIGHT('         ' + IsNull(CONVERT(VARCHAR(9), D53.KENSYU_NO), ''), 9)  AS KENSYU_NO, ");
                // 検収明細No
                sbSQL.AppendLine(" (IsNull(CONVERT(VARCHAR(9), D53.KENSYU_NO), '') + '-' + (CONVERT(VARCHAR(3), B.KENSYU_MEI_SEQ))) AS KENSYU_MEI_NO, ");
                // 検収品番-製造番号
                sbSQL.AppendLine(" ISNULL(D54.HIN_CD, '') AS KensyuHinCd, ");
                // 検収品名
                sbSQL.AppendLine(" ISNULL(KEN_M52.HIN_NM, '') AS KensyuHinNm, ");

                // 整備請求No
                sbSQL.AppendLine(" RIGHT('         ' + IsNull(CONVERT(VARCHAR(9), D57.SEIBIURI_NO), ''), 9)  AS SEIBIURI_NO, ");
                // 整備請求明細No
                sbSQL.AppendLine(" (IsNull(CONVERT(VARCHAR(9), D57.SEIBIURI_NO), '') + '-' + (CONVERT(VARCHAR(3), B.SEIBIURI_MEI_SEQ)) + '-' + (CONVERT(VARCHAR(3), B.SEIBIURI_LINE_NO))) AS SEIBIURI_LINE_NO, ");
                // ★★★ ここまで 検収・整備情報追加 ★★★


                sbSQL.AppendLine(" IsNull(GE.GENBA_RM, ' ') AS GENBA_RM, ");
                // Master names that may be missing fall back to a single space rather than NULL;
                // DENKU_RM and ZEIDEN_FL three lines down are read without a fallback.
                sbSQL.AppendLine(" ISNULL(TN.TAN_RM, ' ') AS TAN_RM,");
                sbSQL.AppendLine(" ISNULL(JG.JIGYOU_RM, ' ') AS JIGYOU_RM,");
                sbSQL.AppendLine(" ISNULL(SO.SOUKO_RM, ' ') AS SOUKO_RM,");
                sbSQL.AppendLine(" DN.DENKU_RM, DN.ZEIDEN_FL, ");
                sbSQL.AppendLine(" ISNULL(KZEI.KAZEI_RM, ' ') AS KAZEI_RM, ");
                sbSQL.AppendLine(" ISNULL(HN.HIN_KM, ' ') AS HIN_KM,");
                sbSQL.AppendLine(" ISNULL(HN.HIN_RM, ' ') AS HIN_RM,");
                sbSQL.AppendLine(" ISNULL(HNS.HIN_SYU_RM, ' ') AS HIN_SYU_RM, ");
                sbSQL.AppendLine(" ISNULL(SK.SIRSK_RM, ' ') AS SIRSK_RM, ");
                // 商品分類
                sbSQL.AppendLine(" ISNULL(HN.HIN_BNR_CD1, ' ') AS HIN_BNR_CD1, ");
                sbSQL.AppendLine(" ISNULL(HNB1.HIN_BNR_NM, ' ') AS HIN_BNR_NM1, ");
                sbSQL.AppendLine(" ISNULL(HN.HIN_BNR_CD2, ' ') AS HIN_BNR_CD2, ");
                sbSQL.AppendLine(" ISNULL(HNB2.HIN_BNR_NM, ' ') AS HIN_BNR_NM2, ");
                sbSQL.AppendLine(" ISNULL(HN.HIN_BNR_CD3, ' ') AS HIN_BNR_CD3, ");
                sbSQL.AppendLine(" ISNULL(HNB3.HIN_BNR_NM, ' ') AS HIN_BNR_NM3, ");
                // Joins the three classification codes with single spaces, each missing code
                // becoming a space, for example A, B and NULL give 'A B  '; the 商品分類全て key sorts
                // and groups on this alias.
                sbSQL.AppendLine(" (ISNULL(HN.HIN_BNR_CD1, ' ')  + ' ' + ISNULL(HN.HIN_BNR_CD2, ' ')  + ' ' + ISNULL(HN.HIN_BNR_CD3, ' ')) AS HIN_BNR_CD_ALL, ");
                sbSQL.AppendLine(" (ISNULL(HNB1.HIN_BNR_NM, ' ')  + ' ' + ISNULL(HNB2.HIN_BNR_NM, ' ')  + ' ' + ISNULL(HNB3.HIN_BNR_NM, ' ')) AS HIN_BNR_NM_ALL ");

                // The join text is shared through MakeJoinTblSQL, so every alias used in the
                // SELECT and ORDER BY here, such as H, B, JB, KESI, D53 and D57, has to be defined
                // by that text.
                sbSQL.AppendLine("FROM ");

                // JOIN部を他で使うためにモジュール化
                sbSQL.Append(MakeJoinTblSQL());
                // The company condition is appended directly after MakeJokenSQL's text, so that
                // text must leave the WHERE clause in a state where one more condition can follow.
                sbSQL.Append("WHERE " + MakeJokenSQL(false, false));
                // 会社コードで絞り込み
                sbSQL.AppendLine(" H.KAISYA_CD = '" + Strings.Replace(FK01.gstrKaiCd, "'", "''") + "' ");

                // ソート順
                sbSQL.Append("ORDER BY ");
                // Sort keys are read from Key[1] to Key[3]; index 0 is not used. Each key appends
                // its ORDER BY columns and stores in ColNm_Key and ColNm_KeyRm the result columns
                // for its code and its name.
                int ki = 1;
                bool hasKey = false;
                do
                {
                    // An empty key clears its stored column names, and the loop still moves on to
                    // the next index, so later keys are processed.
                    if (Strings.StrComp(Mdl.m_Joken.Key[ki], "", CompareMethod.Binary) == 0)
                    {
                        // info:指定なしなら後ろは見ない
                        Mdl.m_Joken.ColNm_Key[ki] = "";
                        Mdl.m_Joken.ColNm_KeyRm[ki] = "";
                    }
                    else
                    {
                        // info:指定無しじゃなかったら","を付けとく
                        if (hasKey)
                            sbSQL.Append(", ");
                        // hasKey makes the comma appear only between keys that were actually
                        // written: keys 得意先, empty, 商品 give H.TOKSK_CD ASC , B.HIN_CD ASC followed
                        // by the tie-breaker columns.
                        hasKey = true;

                        // Each stored column name must match an alias in the SELECT above, because
                        // the names refer to columns of the loaded DataSet, not to table columns.
                        switch (Mdl.m_Joken.Key[ki] ?? "")
                        {
                            case "得意先":
                                {
                                    sbSQL.Append("H.TOKSK_CD ASC ");
                                    Mdl.m_Joken.ColNm_Key[ki] = "TOKSK_CD";
                                    Mdl.m_Joken.ColNm_KeyRm[ki] = "TOKSK_RM";
                                    break;
                                }

                            case "現場":
                                {
                                    // The site key sorts by customer and then site code, and
                                    // groups on TOKSK_GENBA_CD, the joined value of those two
                                    // codes.
                                    sbSQL.Append("H.TOKSK_CD ASC , H.GENBA_CD ASC ");
                                    Mdl.m_Joken.ColNm_Key[ki] = "TOKSK_GENBA_CD";
                                    Mdl.m_Joken.ColNm_KeyRm[ki] = "GENBA_RM";
                                    break;
                                }

                            case "倉庫":
                                {
                                    sbSQL.Append("B.SOUKO_CD ASC ");
                                    Mdl.m_Joken.ColNm_Key[ki] = "SOUKO_CD";
                                    Mdl.m_Joken.ColNm_KeyRm[ki] = "SOUKO_RM";
                                    break;
                                }

                            case "商品":
                                {
                                    sbSQL.Append("B.HIN_CD ASC ");
                                    Mdl.m_Joken.ColNm_Key[ki] = "HIN_CD";
                                    Mdl.m_Joken.ColNm_KeyRm[ki] = "HIN_RM";
                                    break;
                                }

                            case "売上日":
                                {
                                    sbSQL.Append("H.DEN_YMD ASC ");
                                    Mdl.m_Joken.ColNm_Key[ki] = "DEN_YMD";
                                    Mdl.m_Joken.ColNm_KeyRm[ki] = "DEN_YMD";
                                    // Date keys also set ColNm_KeyIsDate for their index; the
                                    // other keys do not touch that flag.
                                    Mdl.m_Joken.ColNm_KeyIsDate[ki] = true;
                                    break;
                                }

                            case "売上年月":
                                {
                                    // Uses the same LEFT expression as DEN_YM in the SELECT, so
                                    // the sort order and the stored grouping column agree.
                                    sbSQL.Append("LEFT(H.DEN_YMD,6) ASC ");
                                    Mdl.m_Joken.ColNm_Key[ki] = "DEN_YM";
                                    Mdl.m_Joken.ColNm_KeyRm[ki] = "DEN_YM";
                                    Mdl.m_Joken.ColNm_KeyIsDate[ki] = true;
                                    break;
                                }

                            case "請求締日":
                                {
                                    sbSQL.Append("H.SIME_YMD ASC ");
                                    Mdl.m_Joken.ColNm_Key[ki] = "SIME_YMD";
                                    Mdl.m_Joken.ColNm_KeyRm[ki] = "SIME_YMD";
                                    Mdl.m_Joken.ColNm_KeyIsDate[ki] = true;
                                    break;
                                }

                            case "伝票No":
                                {
                                    sbSQL.Append("H.DEN_NO ASC ");
                                    Mdl.m_Joken.ColNm_Key[ki] = "DEN_NO";
                                    Mdl.m_Joken.ColNm_KeyRm[ki] = "DEN_NO";
                                    break;
                                }

                            case "受注No":
                                {
                                    sbSQL.Append("H.JYU_NO ASC , ");
                                    // 受注No + 明細No(受注帳票で使用)
                                    sbSQL.Append("JB.LINE_NO ASC ");

                                    // The key column is the combined order-and-line value so
                                    // groups follow each order line, while the name column is the
                                    // plain order number.
                                    Mdl.m_Joken.ColNm_Key[ki] = "JYU_LINE_NO";
                                    Mdl.m_Joken.ColNm_KeyRm[ki] = "JYU_NO";
                                    break;
                                }

                            case "配達日":
                                {
                                    sbSQL.Append("H.HAIT_YMD ASC ");
                                    Mdl.m_Joken.ColNm_Key[ki] = "HAIT_YMD";
                                    Mdl.m_Joken.ColNm_KeyRm[ki] = "HAIT_YMD";
                                    Mdl.m_Joken.ColNm_KeyIsDate[ki] = true;
                                    break;
                                }
                            case "期間FROM":
                                {
                                    sbSQL.Append("B.KIKAN_FROM ASC ");
                                    Mdl.m_Joken.ColNm_Key[ki] = "KIKAN_FROM";
                                    Mdl.m_Joken.ColNm_KeyRm[ki] = "KIKAN_FROM";
                                    Mdl.m_Joken.ColNm_KeyIsDate[ki] = true;
                                    break;
                                }

                            case "期間TO":
                                {
                                    sbSQL.Append("B.KIKAN_TO ASC ");
                                    Mdl.m_Joken.ColNm_Key[ki] = "KIKAN_TO";
                                    Mdl.m_Joken.ColNm_KeyRm[ki] = "KIKAN_TO";
                                    Mdl.m_Joken.ColNm_KeyIsDate[ki] = true;
                                    break;
                                }
                            case "種別":
                                {
                                    sbSQL.Append("B.HIN_SYU_CD ASC ");
                                    Mdl.m_Joken.ColNm_Key[ki] = "HIN_SYU_CD";
                                    Mdl.m_Joken.ColNm_KeyRm[ki] = "HIN_SYU_RM";
                                    break;
                                }
                            case "配達区分":
                                {
                                    sbSQL.Append("B.HAIT_KBN ASC ");
                                    Mdl.m_Joken.ColNm_Key[ki] = "HAIT_KBN";
                                    Mdl.m_Joken.ColNm_KeyRm[ki] = "HAIT_KBN_NM";
                                    break;
                                }

                            // ★★★ ここから 検収・整備情報追加 ★★★
                            case "検収No":
                                {
                                    // Sorts numerically by inspection number and then line
                                    // sequence, while the stored column is the space-padded
                                    // KENSYU_NO text from the SELECT.
                                    sbSQL.Append("D53.KENSYU_NO ASC , B.KENSYU_MEI_SEQ ASC ");
                                    Mdl.m_Joken.ColNm_Key[ki] = "KENSYU_NO";
                                    Mdl.m_Joken.ColNm_KeyRm[ki] = "KENSYU_NO";
                                    break;
                                }

                            case "整備売上No":
                                {
                                    // Orders by repair-sale number, then detail sequence, then
                                    // line number, matching the parts of SEIBIURI_LINE_NO in the
                                    // SELECT.
                                    sbSQL.Append("D57.SEIBIURI_NO ASC , B.SEIBIURI_MEI_SEQ ASC, B.SEIBIURI_LINE_NO ASC  ");
                                    Mdl.m_Joken.ColNm_Key[ki] = "SEIBIURI_NO";
                                    Mdl.m_Joken.ColNm_KeyRm[ki] = "SEIBIURI_NO";
                                    break;
                                }

                            case "返却日":
                                {
                                    sbSQL.Append("H.HENK_YMD ASC ");
                                    Mdl.m_Joken.ColNm_Key[ki] = "HENK_YMD";
                                    Mdl.m_Joken.ColNm_KeyRm[ki] = "HENK_YMD";
                                    Mdl.m_Joken.ColNm_KeyIsDate[ki] = true;
                                    break;
                                }
                            // ★★★ ここまで 検収・整備情報追加 ★★★

                            case "商品カナ名":
                                {
                                    sbSQL.Append("HN.HIN_KM ASC ");
                                    Mdl.m_Joken.ColNm_Key[ki] = "HIN_KM";
                                    Mdl.m_Joken.ColNm_KeyRm[ki] = "HIN_KM";
                                    break;
                                }

                            // The classification labels are runtime values in FK01, so they are
                            // matched with when clauses; cases are tried in source order, so a
                            // label equal to an earlier constant case goes to that earlier case.
                            case var @case when @case == FK01.gstrHIN_BNR1:
                                {
                                    sbSQL.Append("HN.HIN_BNR_CD1 ASC ");
                                    Mdl.m_Joken.ColNm_Key[ki] = "HIN_BNR_CD1";
                                    Mdl.m_Joken.ColNm_KeyRm[ki] = "HIN_BNR_NM1";
                                    break;
                                }

                            case var case1 when case1 == FK01.gstrHIN_BNR2:
                                {
                                    sbSQL.Append("HN.HIN_BNR_CD2 ASC ");
                                    Mdl.m_Joken.ColNm_Key[ki] = "HIN_BNR_CD2";
                                    Mdl.m_Joken.ColNm_KeyRm[ki] = "HIN_BNR_NM2";
                                    break;
                                }

                            case var case2 when case2 == FK01.gstrHIN_BNR3:
                                {
                                    sbSQL.Append("HN.HIN_BNR_CD3 ASC ");
                                    Mdl.m_Joken.ColNm_Key[ki] = "HIN_BNR_CD3";
                                    Mdl.m_Joken.ColNm_KeyRm[ki] = "HIN_BNR_NM3";
                                    break;
                                }
                            case "商品分類全て":
                                {
                                    // Orders by the SELECT alias HIN_BNR_CD_ALL instead of a table
                                    // column, which SQL Server accepts in ORDER BY.
                                    sbSQL.Append("HIN_BNR_CD_ALL ASC  ");
                                    Mdl.m_Joken.ColNm_Key[ki] = "HIN_BNR_CD_ALL";
                                    Mdl.m_Joken.ColNm_KeyRm[ki] = "HIN_BNR_NM_ALL";
                                    break;
                                }

                            case "担当者":
                                {
                                    sbSQL.Append("H.TAN_CD ASC ");
                                    Mdl.m_Joken.ColNm_Key[ki] = "TAN_CD";
                                    Mdl.m_Joken.ColNm_KeyRm[ki] = "TAN_RM";
                                    break;
                                }

                            case "事業所":
                                {
                                    sbSQL.Append("H.JIGYOU_CD ASC ");
                                    Mdl.m_Joken.ColNm_Key[ki] = "JIGYOU_CD";
                                    Mdl.m_Joken.ColNm_KeyRm[ki] = "JIGYOU_RM";
                                    break;
                                }
                            case "入金ｸﾞﾙｰﾌﾟ":
                                {
                                    sbSQL.Append("TK.NYUKIN_GRP_KBN ASC ");
                                    Mdl.m_Joken.ColNm_Key[ki] = "NYUKIN_GRP_KBN";
                                    Mdl.m_Joken.ColNm_KeyRm[ki] = "NYUKIN_GRP_KBN";
                                    break;
                                }
                            case "税区分":
                                {
                                    sbSQL.Append("B.KAZEI_CD ASC ");
                                    Mdl.m_Joken.ColNm_Key[ki] = "KAZEI_CD";
                                    Mdl.m_Joken.ColNm_KeyRm[ki] = "KAZEI_RM";
                                    break;
                                }
                            case "税率":
                                {
                                    sbSQL.Append("B.ZEIRIT ASC ");
                                    Mdl.m_Joken.ColNm_Key[ki] = "ZEIRIT";
                                    Mdl.m_Joken.ColNm_KeyRm[ki] = "ZEIRIT";
                                    break;
                                }

                            case "仕入先":
                                {
                                    sbSQL.Append("B.SIRSK_CD ASC ");
                                    Mdl.m_Joken.ColNm_Key[ki] = "SIRSK_CD";
                                    Mdl.m_Joken.ColNm_KeyRm[ki] = "SIRSK_RM";
                                    break;
                                }
                        }
                    }
                    ki = ki + 1;
                }
                while (ki <= 3);
                // Always appended after the chosen keys so rows with equal key values keep a
                // stable order by slip and line. The leading comma is written only when a key
                // was appended before.
                sbSQL.AppendLine((hasKey ? ", " : "") + "H.DATA_NO ASC, B.LINE_NO ASC ");

                // SQL実行
                if (FK01.gcnnMain.ExecuteAdapter(sbSQL.ToString(), ref PO_ds, "") < 0)
                {
                    // A negative result from ExecuteAdapter means the query failed; the fixed
                    // message replaces any detail and -255 is returned.
                    PO_ErrMsg = "売上データの読み込みに失敗しました";
                    return functionReturnValue;
                }

                // 正常終了
                functionReturnValue = 0;
            }
            catch (Exception ex)
            {
                // Frame 0 of a fresh stack trace is this method, so the message carries the
                // exception text followed by the declaring type and method name; the result stays
                // -255.
                StackFrame sf = new StackTrace().GetFrame(0);
                PO_ErrMsg = ex.Message + "\r\n\r\n" + sf.GetMethod().ReflectedType.ToString() + "\r\n" + sf.GetMethod().Name;
            }
            // Reached after success, where the value is 0, or after a caught exception, where it
            // is still -255.
            return functionReturnValue;
        }

    }
}
