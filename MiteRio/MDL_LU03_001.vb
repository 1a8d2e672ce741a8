' Builds and runs the SQL behind a report over D01_MIT_HD (alias H) joined to its D02_MIT_BD rows
' (alias B), and saves and restores the settings that drive it. Every query reads the module-level
' m_Joken: MakeJokenSQL turns its filter fields into a chain of AND predicates, MakeJoinTblSQL and
' MakeJoinTblSQL_Bd supply the joined tables, and GetData, MakeGokeiSQL and GetExportData wrap
' those pieces with their own select lists and ordering. GetData also writes the chosen sort
' columns back into m_Joken. GetGokeiData aggregates by up to three keys and hands the rows to
' SetOtherValue, which inserts 計 rows and a grand total using GoukeiStruct accumulators.
' SaveUserJoken and SetUserJoken keep the settings as one C15_UNYO row per field under keys of the
' form Joken<n>_<field>, MakeCellDef rebuilds display columns from stored IDs, and m_Joken must be
' filled by Initialize, SetDefaultJoken or SetUserJoken before any query method runs.
Imports System.Drawing.Point
Imports FarPoint.Win.Spread.Model
Imports FarPoint.Win.Spread
Imports System.Data.SqlClient

Module MDL_LU03_001

    ''' <summary>
    ''' Running totals for one grouping level of the aggregate result. The key code and name fields
    ''' record which group the sums belong to, so SetOtherValue can compare each incoming row's keys
    ''' against them to detect a group change; the decimal fields accumulate until SetDataRow writes
    ''' them out as a 計 row. SetOtherValue keeps three instances: one for the current key-2 group,
    ''' one for the current key-1 group and one for the whole table.
    ''' </summary>
    Public Structure GoukeiStruct
        Public Key1Cd As String
        Public Key1Nm As String
        Public Key2Cd As String
        Public Key2Nm As String
        Public Key3Cd As String
        Public Key3Nm As String
        ''' <summary>
        ''' Sur, NormalKin and KihonKin mirror the SUR, NORMAL_KIN and KIHON_KIN columns that
        ''' MakeGokeiSQL sums per group, so adding them row by row gives the total of a wider group
        ''' without another query.
        ''' </summary>
        Public Sur As Decimal
        Public NormalKin As Decimal
        Public KihonKin As Decimal
        ''' <summary>
        ''' Kin is the combined figure written to TARGET_KIN; it is rebuilt from NORMAL_KIN plus
        ''' KIHON_KIN rather than read from the row, matching how MakeGokeiSQL derives TARGET_KIN.
        ''' </summary>
        Public Kin As Decimal
        ''' <summary>
        ''' Zeioff and GenZeioff are summed instead of ARARI or its rate, because a percentage
        ''' cannot be added across rows; ARARI and ARARI_RITU are derived from these two sums only
        ''' when a total row is written.
        ''' </summary>
        Public Zeioff As Decimal
        Public GenZeioff As Decimal

        ''' <summary>
        ''' Starts a new group: stores the keys that identify it and zeroes every sum. All
        ''' parameters are optional, so a call with none gives blank keys; that is how the
        ''' grand-total accumulator starts, and why the first row compared in SetOtherValue normally
        ''' differs from the stored key. On a group change SetOtherValue passes the new row's key 1,
        ''' and key 2 for the lower level, so later rows are compared against them.
        ''' </summary>
        Public Sub Initialize(Optional PI_Key1Cd As String = "", Optional PI_Key1Nm As String = "",
                              Optional PI_Key2Cd As String = "", Optional PI_Key2Nm As String = "",
                              Optional PI_Key3Cd As String = "", Optional PI_Key3Nm As String = "")
            Key1Cd = PI_Key1Cd
            Key1Nm = PI_Key1Nm
            Key2Cd = PI_Key2Cd
            Key2Nm = PI_Key2Nm
            Key3Cd = PI_Key3Cd
            Key3Nm = PI_Key3Nm
            Sur = 0
            NormalKin = 0
            KihonKin = 0
            Kin = 0
            Zeioff = 0
            GenZeioff = 0
        End Sub

        ''' <summary>
        ''' Adds one aggregate row into the running sums. The row must carry SUR, NORMAL_KIN,
        ''' KIHON_KIN, ZEIOFF and GEN_ZEIOFF; a DBNull in any of them makes CDec throw, which ends
        ''' in SetOtherValue's Catch. A row with NORMAL_KIN 1000 and KIHON_KIN 200 raises NormalKin
        ''' by 1000, KihonKin by 200 and Kin by 1200.
        ''' </summary>
        Public Sub SetValueFromDataRow(ByRef PI_DataRow As DataRow)
            Sur += CDec(PI_DataRow("SUR"))
            NormalKin += CDec(PI_DataRow("NORMAL_KIN"))
            KihonKin += CDec(PI_DataRow("KIHON_KIN"))
            Kin += CDec(PI_DataRow("NORMAL_KIN")) + CDec(PI_DataRow("KIHON_KIN"))
            Zeioff += CDec(PI_DataRow("ZEIOFF"))
            GenZeioff += CDec(PI_DataRow("GEN_ZEIOFF"))
        End Sub

        ''' <summary>
        ''' Writes the accumulated group into a row created with NewRow, so the row already has
        ''' every column of the table, including ARARI and ARARI_RITU that SetOtherValue adds before
        ''' the loop. KEY_KEI_FL 1 marks a total row, while rows from the aggregate query carry 0.
        ''' PI_KeyNo picks which name column shows the 計 label: with 2 the row shows key 1's code
        ''' and name, key 2's code, and 計 instead of key 2's name.
        ''' </summary>
        Public Sub SetDataRow(PI_KeyNo As Integer, ByRef PO_DataRow As DataRow)

            PO_DataRow("KEY_KEI_FL") = 1
            PO_DataRow("KEY1_CD") = Key1Cd
            PO_DataRow("KEY1_NM") = Key1Nm
            PO_DataRow("KEY2_CD") = Key2Cd
            PO_DataRow("KEY2_NM") = Key2Nm
            PO_DataRow("KEY3_CD") = Key3Cd
            PO_DataRow("KEY3_NM") = Key3Nm
            ' Values outside 1 to 3 match no case and leave all stored names in place.
            Select Case PI_KeyNo
                Case 1
                    PO_DataRow("KEY1_NM") = "計"
                Case 2
                    PO_DataRow("KEY2_NM") = "計"
                Case 3
                    PO_DataRow("KEY3_NM") = "計"
            End Select
            ' The amounts come from the sums, not from the last row seen, so the total covers
            ' every row passed to SetValueFromDataRow since the last Initialize.
            PO_DataRow("SUR") = Sur
            PO_DataRow("NORMAL_KIN") = NormalKin
            PO_DataRow("KIHON_KIN") = KihonKin
            PO_DataRow("TARGET_KIN") = Kin
            ' ARARI is Zeioff minus GenZeioff; sums of 5000 and 3000 give 2000.
            PO_DataRow("ARARI") = Zeioff - GenZeioff
            ' CalcArariRituStr returns an empty string when Zeioff is zero, so a group with no
            ' Zeioff gets a blank rate.
            PO_DataRow("ARARI_RITU") = CalcArariRituStr(Zeioff, GenZeioff)

        End Sub

    End Structure

    ''' <summary>
    ''' Fetches the detail rows for the report into PO_ds. The query is a fixed select list, the
    ''' joins from MakeJoinTblSQL, the filters from MakeJokenSQL closed by the company condition,
    ''' and an ORDER BY built from the three sort keys. Returns 0 on success; otherwise the result
    ''' stays -255 and PO_ErrMsg explains. Besides reading m_Joken it changes it: trailing blank
    ''' display items are removed, and ColNm_Key, ColNm_KeyRm and ColNm_KeyIsDate are rewritten for
    ''' keys 1 to 3.
    ''' </summary>
    Public Function GetData(ByRef PO_ds As DataSet, ByRef PO_ErrMsg As String) As Integer
        Const THIS_METHOD_NAME As String = "GetData"

        '------------------------------
        '変数定義
        '------------------------------
        Dim strSQL As New Text.StringBuilder
        Dim lngReccount As Long


        Dim i As Integer
        ' -255 is the failure result; it stays in place for the early exit after a failed query
        ' and for the Catch path, and is replaced by 0 only at the end of a complete run.
        GetData = -255

        Try
            PO_ErrMsg = ""

            '条件未設定行の削除
            If m_Joken.Hyoji_1.Count > 0 Then
                ' Walks the display items from the end and removes trailing ones whose JpnNm is an
                ' empty string, stopping at the first item that has a name. In the one-row layout
                ' only Hyoji_1 is tested, and Hyoji_2 is emptied whenever an item is removed. In
                ' the two-row layout a position goes only when both rows are blank there, so
                ' Hyoji_2 must have at least as many entries as Hyoji_1. MakeCellDef gives an
                ' empty ID a full-width space as JpnNm, so that spacer is not treated as blank
                ' here.
                For i = m_Joken.Hyoji_1.Count - 1 To 0 Step -1
                    If m_Joken.LineCount = 1 Then
                        If m_Joken.Hyoji_1(i).JpnNm <> "" Then
                            Exit For
                        Else
                            m_Joken.Hyoji_1.RemoveAt(i)
                            m_Joken.Hyoji_2.Clear()
                        End If
                    Else
                        ' Example in the two-row layout: names [A, B, ""] over [C, "", ""] lose
                        ' position 2; at position 1 row 1 holds B, so the walk stops and both
                        ' lists keep two entries.
                        If m_Joken.Hyoji_1(i).JpnNm = "" And
                              m_Joken.Hyoji_2(i).JpnNm = "" Then
                            m_Joken.Hyoji_1.RemoveAt(i)
                            m_Joken.Hyoji_2.RemoveAt(i)
                        Else
                            Exit For
                        End If
                    End If
                Next
            End If

            'ＳＥＬＥＣＴ文(ヘッダー)作成
            strSQL.AppendLine("SELECT ")
            ' MDATA_NO is selected because it links H to B and is the first of the fixed
            ' tie-breakers at the end of the ORDER BY.
            strSQL.AppendLine(" H.MDATA_NO, H.MIT_NO, H.DEN_YMD, ")
            strSQL.AppendLine(" TK.HOSYO_SEIQ_FL, ")
            ' Turns HOSYO_SEIQ_FL into a label for 0, another for 1 and a third for anything else;
            ' flag 2, which MakeJokenSQL filters on when MukouCk is set, falls into the ELSE
            ' label.
            strSQL.AppendLine(" (CASE TK.HOSYO_SEIQ_FL WHEN " & 0 & " THEN '出庫時'" &
                                "WHEN " & 1 & " THEN '入庫時'" &
                                "ELSE '無効'" &
                                "END) AS HOSYO_SEIQ_NM, ")
            strSQL.AppendLine(" H.TOKSK_CD, H.TAN_CD, H.JIGYOU_CD, ")
            strSQL.AppendLine(" H.TOKSK_NM1, H.TOKSK_NM2, ")
            strSQL.AppendLine(" H.GENBA_CD, H.POST_NO, ")
            strSQL.AppendLine(" H.GENBA_NM1, ")
            strSQL.AppendLine(" H.GENBA_NM2, H.ADR1, H.ADR2, H.TELNO, ")
            ' TOKSK_GENBA_CD joins TOKSK_CD and GENBA_CD into one column, so a 現場 sort key can
            ' name a single code column in ColNm_Key.
            strSQL.AppendLine(" (H.TOKSK_CD + H.GENBA_CD) AS TOKSK_GENBA_CD, ")
            strSQL.AppendLine(" H.MIT_STATE, ")
            ' MIT_STATE codes 10, 1 and 0 are labelled here, filtered by the same numbers in
            ' MakeJokenSQL and labelled again in MakeGokeiSQL, so a new code has to be added in
            ' all three places. Codes outside the three get an empty label here.
            strSQL.AppendLine(" CASE H.MIT_STATE WHEN " & 10 & " THEN '仮見積' WHEN " & 1 & " THEN '見積' WHEN " & 0 & " THEN '失注' ELSE '' END AS MIT_STATE_NM,")
            strSQL.AppendLine(" H.JYU_KAKUDO, H.JYU_RELAY_FL, ")
            strSQL.AppendLine(" H.TORIHIKI_NM, H.YUKOKIGEN_NM,  ")
            strSQL.AppendLine(" H.GOTANTOU, H.TOKSK_TNO, H.TEKI_NM, H.KENMEI, H.MEMO, ")
            strSQL.AppendLine(" H.START_YMD, ")
            strSQL.AppendLine(" H.HAIT_YMD, H.HAIT_TIME, ")
            ' HaitKB and HenkKB are left joins, so a B line whose code has no match gets an empty
            ' name instead of NULL.
            strSQL.AppendLine(" B.HAIT_KBN, IsNull(HaitKB.HAIHEN_NM, '') AS HAIT_KBN_NM,")
            strSQL.AppendLine(" B.HENK_KBN, IsNull(HenkKB.HAIHEN_NM, '') AS HENK_KBN_NM,")
            strSQL.AppendLine(" B.HOSYO_NISSU, ")
            strSQL.AppendLine(" B.HENK_YMD, ")
            strSQL.AppendLine(" B.NISSU, ")
            strSQL.AppendLine(" B.TUKISU, ")
            strSQL.AppendLine(" B.LINE_NO, B.HIN_CD, B.HIN_NM1, B.KIKAKU, ")
            strSQL.AppendLine(" CASE B.LOSS_FL WHEN " & 1 & " THEN '失注' ELSE '' END AS LOSS_FL_NM,")
            strSQL.AppendLine(" CASE B.JYU_SUMI_FL WHEN " & 1 & " THEN '受注済' ELSE '' END AS JYU_SUMI_FL_NM,")
            strSQL.AppendLine(" B.SOUKO_CD, B.SUR, B.TANI_NM, B.HIN_SYU_CD, ")
            strSQL.AppendLine(" B.TANKA, B.GENTANKA, B.BIKOU, ")
            strSQL.AppendLine(" B.KIHON_TANKA, B.KIHON_GENTANKA, ")
            strSQL.AppendLine(" (CASE B.CHECK_MK WHEN 1 THEN '○' ELSE '' END) AS CHECK_MK, ")
            strSQL.AppendLine(" B.SIRSK_CD, ")

            ' Style 111 makes SQL Server return CHG_YMD as yyyy/mm/dd text; MakeCellDef's 更新日
            ' entry accordingly sets no day format, unlike the other date columns.
            strSQL.AppendLine(" CONVERT(VARCHAR,B.CHG_YMD,111) AS CHG_YMD, ")

            ' With ZeiKomi, a header whose TAX_PROC_FL is 2 takes the stored KIN and KIHON_KIN,
            ' and any other takes ZEIOFF plus IKKATUZEI and the KIHON counterparts; GENKA and
            ' KIHON_GENKA are taken as stored. Without ZeiKomi all four come from the ZEIOFF-based
            ' columns. Both branches produce the aliases KIN, GENKA, KIHON_KIN and KIHON_GENKA, so
            ' MakeCellDef's field names work for either setting.
            If m_Joken.ZeiKomi Then
                strSQL.AppendLine("CASE H.TAX_PROC_FL WHEN " & 2 & " THEN B.KIN " &
                                  "ELSE (B.ZEIOFF+B.IKKATUZEI) END AS KIN,")
                strSQL.AppendLine(" B.GENKA AS GENKA, ")
                strSQL.AppendLine("CASE H.TAX_PROC_FL WHEN " & 2 & " THEN B.KIHON_KIN " &
                                  "ELSE (B.KIHON_ZEIOFF+B.KIHON_IKKATUZEI) END AS KIHON_KIN,")
                strSQL.AppendLine(" B.KIHON_GENKA AS KIHON_GENKA, ")
            Else
                strSQL.AppendLine(" (B.ZEIOFF) AS KIN, ")
                strSQL.AppendLine(" B.GEN_ZEIOFF AS GENKA, ")
                strSQL.AppendLine(" (B.KIHON_ZEIOFF) AS KIHON_KIN, ")
                strSQL.AppendLine(" B.KIHON_GEN_ZEIOFF AS KIHON_GENKA, ")
            End If
            ' ARARI uses ZEIOFF and GEN_ZEIOFF in both branches and covers only the normal line;
            ' the KIHON figures are not part of it here, whereas the ARARI that SetOtherValue
            ' derives for totals includes them.
            strSQL.AppendLine(" (B.ZEIOFF - B.GEN_ZEIOFF) AS ARARI, ")

            strSQL.AppendLine(" TK.TOKSK_RM, TK.TOKSK_KM, ")
            strSQL.AppendLine(" IsNull(GE.GENBA_RM, '') AS GENBA_RM, ")
            strSQL.AppendLine(" IsNull(GE.GENBA_KM, '') AS GENBA_KM, ")
            ' These lookups fall back to a single space rather than an empty string when the left
            ' join finds nothing.
            strSQL.AppendLine(" ISNULL(TN.TAN_RM, ' ') AS TAN_RM,")
            strSQL.AppendLine(" ISNULL(JG.JIGYOU_RM, ' ') AS JIGYOU_RM,")
            strSQL.AppendLine(" ISNULL(SO.SOUKO_RM, ' ') AS SOUKO_RM,")
            strSQL.AppendLine(" DN.DENKU_RM, DN.ZEIDEN_FL, ")
            strSQL.AppendLine(" KZEI.KAZEI_RM, ")
            strSQL.AppendLine(" ISNULL(HN.HIN_KM, ' ') AS HIN_KM,")
            strSQL.AppendLine(" ISNULL(HN.HIN_RM, ' ') AS HIN_RM,")
            strSQL.AppendLine(" ISNULL(HNS.HIN_SYU_RM, ' ') AS HIN_SYU_RM, ")
            strSQL.AppendLine(" ISNULL(SK.SIRSK_RM, ' ') AS SIRSK_RM, ")
            strSQL.AppendLine(" ISNULL(HN.HIN_BNR_CD1, ' ') AS HIN_BNR_CD1, ")
            strSQL.AppendLine(" ISNULL(HNB1.HIN_BNR_NM, ' ') AS HIN_BNR_NM1, ")
            strSQL.AppendLine(" ISNULL(HN.HIN_BNR_CD2, ' ') AS HIN_BNR_CD2, ")
            strSQL.AppendLine(" ISNULL(HNB2.HIN_BNR_NM, ' ') AS HIN_BNR_NM2, ")
            strSQL.AppendLine(" ISNULL(HN.HIN_BNR_CD3, ' ') AS HIN_BNR_CD3, ")
            strSQL.AppendLine(" ISNULL(HNB3.HIN_BNR_NM, ' ') AS HIN_BNR_NM3, ")
            ' HIN_BNR_CD_ALL joins the three classification codes with single spaces, using a
            ' space for a missing code: codes A and B with no third code give 'A B  '. The 商品分類全て
            ' sort key orders by this alias and shows HIN_BNR_NM_ALL as its name.
            strSQL.AppendLine(" (ISNULL(HN.HIN_BNR_CD1, ' ') " &
                              " + ' ' + ISNULL(HN.HIN_BNR_CD2, ' ') " &
                              " + ' ' + ISNULL(HN.HIN_BNR_CD3, ' ')) AS HIN_BNR_CD_ALL, ")
            strSQL.AppendLine(" (ISNULL(HNB1.HIN_BNR_NM, ' ') " &
                              " + ' ' + ISNULL(HNB2.HIN_BNR_NM, ' ') " &
                              " + ' ' + ISNULL(HNB3.HIN_BNR_NM, ' ')) AS HIN_BNR_NM_ALL ")

            strSQL.AppendLine("FROM ")

            ' The select list refers to the aliases H, B, TK, GE, DN, TN, JG, SO, KZEI, HN, HNS,
            ' SK, HaitKB, HenkKB and HNB1 to HNB3, all defined by MakeJoinTblSQL; renaming an
            ' alias there means changing it here too.
            strSQL.Append(MakeJoinTblSQL())

            'WHERE句
            strSQL.Append("WHERE " & MakeJokenSQL())
            ' MakeJokenSQL ends every predicate with AND and starts with an unconditional one, so
            ' the company condition appended here completes the WHERE clause whatever filters are
            ' set.
            strSQL.AppendLine(" H.KAISYA_CD = '" & gstrKaiCd & "' ")

            'ORDER
            strSQL.Append("ORDER BY ")
            ' For each of the three sort keys, appends its ORDER BY term and records which result
            ' column holds the key's code (ColNm_Key), which holds its display name (ColNm_KeyRm)
            ' and whether it is a date. An empty key clears both names. The comma is written only
            ' before keys 2 and 3, so key 1 is expected to be set; SetSortCombo offers no blank
            ' entry in the first combo.
            For i = 1 To 3
                m_Joken.ColNm_KeyIsDate(i) = False
                Select Case m_Joken.Key(i)
                    Case ""
                        m_Joken.ColNm_Key(i) = ""
                        m_Joken.ColNm_KeyRm(i) = ""
                    Case Else
                        If i <> 1 Then strSQL.Append(", ")
                        Select Case m_Joken.Key(i)
                            ' Key values are compared as literal texts; the same texts appear in
                            ' SetSortCombo, MakeGokeiSQL and SetOtherValue, so a renamed choice
                            ' has to change in all of them.
                            Case "見積日"
                                strSQL.Append("H.DEN_YMD ASC ")
                                m_Joken.ColNm_Key(i) = "DEN_YMD"
                                m_Joken.ColNm_KeyRm(i) = "DEN_YMD"
                                m_Joken.ColNm_KeyIsDate(i) = True
                            Case "得意先"
                                strSQL.Append("H.TOKSK_CD ASC ")
                                m_Joken.ColNm_Key(i) = "TOKSK_CD"
                                m_Joken.ColNm_KeyRm(i) = "TOKSK_RM"
                            Case "現場"
                                ' Sorting by 現場 orders by TOKSK_CD first, because the GE join
                                ' identifies a GENBA row by TOKSK_CD and GENBA_CD together.
                                strSQL.Append("H.TOKSK_CD ASC , H.GENBA_CD ASC ")
                                m_Joken.ColNm_Key(i) = "TOKSK_GENBA_CD"
                                m_Joken.ColNm_KeyRm(i) = "GENBA_RM"
                            Case "商品"
                                strSQL.Append("B.HIN_CD ASC ")
                                m_Joken.ColNm_Key(i) = "HIN_CD"
                                m_Joken.ColNm_KeyRm(i) = "HIN_RM"
                            Case "見積No"
                                strSQL.Append("H.MIT_NO ASC ")
                                m_Joken.ColNm_Key(i) = "MIT_NO"
                                ' For keys with no separate name column, such as MIT_NO and the
                                ' dates, ColNm_KeyRm repeats the code column.
                                m_Joken.ColNm_KeyRm(i) = "MIT_NO"
                            Case "開始日"
                                strSQL.Append("H.START_YMD ASC ")
                                m_Joken.ColNm_Key(i) = "START_YMD"
                                m_Joken.ColNm_KeyRm(i) = "START_YMD"
                                m_Joken.ColNm_KeyIsDate(i) = True
                            Case "配達日"
                                strSQL.Append("H.HAIT_YMD ASC ")
                                m_Joken.ColNm_Key(i) = "HAIT_YMD"
                                m_Joken.ColNm_KeyRm(i) = "HAIT_YMD"
                                m_Joken.ColNm_KeyIsDate(i) = True
                            Case "種別"
                                strSQL.Append("B.HIN_SYU_CD ASC ")
                                m_Joken.ColNm_Key(i) = "HIN_SYU_CD"
                                m_Joken.ColNm_KeyRm(i) = "HIN_SYU_RM"
                            Case "状況"
                                strSQL.Append("H.MIT_STATE ASC ")
                                m_Joken.ColNm_Key(i) = "MIT_STATE"
                                m_Joken.ColNm_KeyRm(i) = "MIT_STATE_NM"
                            Case "受注確度"
                                strSQL.Append("H.JYU_KAKUDO ASC ")
                                m_Joken.ColNm_Key(i) = "JYU_KAKUDO"
                                m_Joken.ColNm_KeyRm(i) = "JYU_KAKUDO"
                            Case "商品カナ名"
                                strSQL.Append("HN.HIN_KM ASC ")
                                m_Joken.ColNm_Key(i) = "HIN_KM"
                                m_Joken.ColNm_KeyRm(i) = "HIN_KM"
                            ' gstrHIN_BNR1 to gstrHIN_BNR3 are labels known only at run time;
                            ' Select Case tests cases in order, so if one of them equals a fixed
                            ' text above, the earlier case wins.
                            Case gstrHIN_BNR1
                                strSQL.Append("HN.HIN_BNR_CD1 ASC ")
                                m_Joken.ColNm_Key(i) = "HIN_BNR_CD1"
                                m_Joken.ColNm_KeyRm(i) = "HIN_BNR_NM1"
                            Case gstrHIN_BNR2
                                strSQL.Append("HN.HIN_BNR_CD2 ASC ")
                                m_Joken.ColNm_Key(i) = "HIN_BNR_CD2"
                                m_Joken.ColNm_KeyRm(i) = "HIN_BNR_NM2"
                            Case gstrHIN_BNR3
                                strSQL.Append("HN.HIN_BNR_CD3 ASC ")
                                m_Joken.ColNm_Key(i) = "HIN_BNR_CD3"
                                m_Joken.ColNm_KeyRm(i) = "HIN_BNR_NM3"
                            Case "商品分類全て"
                                ' HIN_BNR_CD_ALL is a select-list alias, which SQL Server accepts
                                ' in ORDER BY.
                                strSQL.Append("HIN_BNR_CD_ALL ASC  ")
                                m_Joken.ColNm_Key(i) = "HIN_BNR_CD_ALL"
                                m_Joken.ColNm_KeyRm(i) = "HIN_BNR_NM_ALL"
                            Case "担当者"
                                strSQL.Append("H.TAN_CD ASC ")
                                m_Joken.ColNm_Key(i) = "TAN_CD"
                                m_Joken.ColNm_KeyRm(i) = "TAN_RM"
                            Case "事業所"
                                strSQL.Append("H.JIGYOU_CD ASC ")
                                m_Joken.ColNm_Key(i) = "JIGYOU_CD"
                                m_Joken.ColNm_KeyRm(i) = "JIGYOU_RM"
                            Case "仕入先"
                                strSQL.Append("B.SIRSK_CD ASC ")
                                m_Joken.ColNm_Key(i) = "SIRSK_CD"
                                m_Joken.ColNm_KeyRm(i) = "SIRSK_RM"
                        End Select
                End Select
            Next
            ' MDATA_NO and LINE_NO break ties so lines with equal keys keep a stable order; the
            ' leading comma again assumes that at least one key term was written.
            strSQL.AppendLine(", H.MDATA_NO ASC, B.LINE_NO ASC ")


            'SQLの発行

            lngReccount = gcnnMain.ExecuteAdapter(strSQL.ToString, PO_ds, "")

            ' A negative count from ExecuteAdapter is treated as a failed read, leaving the result
            ' at -255.
            If lngReccount < 0 Then
                PO_ErrMsg = "見積データの読み込みに失敗しました"
                Exit Function
            End If

            GetData = 0

        Catch ex As Exception
            Dim st As New StackTrace()
            Dim sf As StackFrame = st.GetFrame(0)
            ' Frame 0 of a new StackTrace is the current method, so the message names GetData and
            ' its declaring type after the exception text.
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & sf.GetMethod.ReflectedType.ToString & vbCrLf & sf.GetMethod.Name
        Finally
        End Try

    End Function

    ''' <summary>
    ''' Returns the shared WHERE fragment built from m_Joken. Each predicate is followed by AND and
    ''' the first is unconditional, so callers write WHERE before it and a closing company predicate
    ''' after it; GetData, MakeGokeiSQL and GetExportData all do so, and a change here alters all
    ''' three queries. Empty string fields add nothing, and every alias used here (H, B, TK, DN,
    ''' HNS, HN, TokTN) has to be joined by each caller.
    ''' </summary>
    Public Function MakeJokenSQL() As String
        Const THIS_METHOD_NAME As String = "MakeJokenSQL"

        '------------------------------
        '変数定義
        '------------------------------
        Dim strSQL As New Text.StringBuilder

        Dim strHinSyuCdIn As String

        With m_Joken

            ' DENKU_CD C90 is excluded unconditionally, which also keeps the fragment from ever
            ' being empty.
            strSQL.AppendLine(" B.DENKU_CD <> 'C90' AND ")
            ' Unless MeisaiLoss is set, B lines with LOSS_FL 1 are left out.
            If Not .MeisaiLoss Then
                strSQL.AppendLine(" B.LOSS_FL <> " & 1 & " AND ")
            End If
            ' Unless MeisaiKei is set, B lines with the four codes CA1 to CA4 are left out.
            If Not .MeisaiKei Then
                strSQL.AppendLine(" B.DENKU_CD <> 'CA1' AND ")
                strSQL.AppendLine(" B.DENKU_CD <> 'CA2' AND ")
                strSQL.AppendLine(" B.DENKU_CD <> 'CA3'  AND ")
                strSQL.AppendLine(" B.DENKU_CD <> 'CA4' AND ")
            End If

            ' Xor applies a filter only when exactly one of the pair is set; both set or both
            ' clear means no restriction. With only JyuRelay_Ari the query keeps flags other than
            ' 0, with only JyuRelay_Nasi flags other than 1.
            If .JyuRelay_Ari Xor .JyuRelay_Nasi Then
                If .JyuRelay_Ari Then
                    strSQL.AppendLine(" H.JYU_RELAY_FL <> " & 0 & " AND ")
                ElseIf .JyuRelay_Nasi Then
                    strSQL.AppendLine(" H.JYU_RELAY_FL <> " & 1 & " AND ")
                End If
            End If

            ' No filter when Rental and Hanbai are both set. Rental alone keeps HIN_SYU_BNR of 101
            ' or more; any other combination, including both clear as Initialize leaves them,
            ' keeps values below 101. HNS is a left join, so a line with no HNS row has NULL here
            ' and fails either comparison once a filter applies.
            If Not m_Joken.Rental OrElse Not m_Joken.Hanbai Then
                If m_Joken.Rental Then
                    strSQL.AppendLine(" (HNS.HIN_SYU_BNR >= " & 101 & ") AND ")
                Else
                    strSQL.AppendLine(" (HNS.HIN_SYU_BNR < " & 101 & ") AND ")
                End If
            End If

            ' Date bounds are inclusive string comparisons; SqlStr doubles any single quote so the
            ' value stays inside its literal.
            If .DenYmdFr <> "" Then strSQL.AppendLine(" H.DEN_YMD >= '" & SqlStr(.DenYmdFr) & "' AND ")
            If .DenYmdTo <> "" Then strSQL.AppendLine(" H.DEN_YMD <= '" & SqlStr(.DenYmdTo) & "' AND ")

            If .StartYmdFr <> "" Then strSQL.AppendLine("H.START_YMD >= '" & SqlStr(.StartYmdFr) & "' AND ")
            If .StartYmdTo <> "" Then strSQL.AppendLine("H.START_YMD <= '" & SqlStr(.StartYmdTo) & "' AND ")

            If .HaitYmdFr <> "" Then strSQL.AppendLine("H.HAIT_YMD >= '" & SqlStr(.HaitYmdFr) & "' AND ")
            If .HaitYmdTo <> "" Then strSQL.AppendLine("H.HAIT_YMD <= '" & SqlStr(.HaitYmdTo) & "' AND ")

            ' When all three flags are set nothing is added; otherwise the chosen codes are ORed.
            ' Kari plus Sittyu gives (H.MIT_STATE = 10 OR H.MIT_STATE = 0) AND. With none chosen
            ' the list is empty, the loop does not run, and no state filter is added either.
            If Not (m_Joken.MitStateKari And
                    m_Joken.MitStateMitumori And
                    m_Joken.MitStateSittyu) Then
                Dim lst As New List(Of String)
                If m_Joken.MitStateKari Then lst.Add("H.MIT_STATE = " & 10)
                If m_Joken.MitStateMitumori Then lst.Add("H.MIT_STATE = " & 1)
                If m_Joken.MitStateSittyu Then lst.Add("H.MIT_STATE = " & 0)
                ' A single condition needs no parentheses; with two or more, the first opens the
                ' bracket and the last closes it before AND.
                If lst.Count = 1 Then
                    strSQL.AppendLine(lst(0) & " AND ")
                Else
                    For c As Integer = 0 To lst.Count - 1
                        If c = 0 Then
                            strSQL.Append("(" & lst(c) & " ")
                        ElseIf c = lst.Count - 1 Then
                            strSQL.AppendLine(" OR " & lst(c) & ") AND  ")
                        Else
                            strSQL.Append(" OR " & lst(c) & "  ")
                        End If
                    Next
                End If
            End If
            ' A value made only of spaces counts as unset.
            If Trim(m_Joken.MitNoFr) <> "" Then strSQL.AppendLine(" H.MIT_NO >= '" & SqlStr(m_Joken.MitNoFr) & "' AND ")
            If Trim(m_Joken.MitNoTo) <> "" Then strSQL.AppendLine(" H.MIT_NO <= '" & SqlStr(m_Joken.MitNoTo) & "' AND ")
            If m_Joken.JigyouCd <> "" Then strSQL.AppendLine(" H.JIGYOU_CD = '" & SqlStr(m_Joken.JigyouCd) & "' AND ")
            If m_Joken.BukaCd <> "" Then strSQL.AppendLine(" H.BUKA_CD = '" & SqlStr(m_Joken.BukaCd) & "' AND ")
            If m_Joken.TanCd <> "" Then strSQL.AppendLine(" H.TAN_CD = '" & SqlStr(m_Joken.TanCd) & "' AND ")

            ' Same pattern for HOSYO_SEIQ_FL with codes 1, 0 and 2; all three set, or none, adds
            ' no condition.
            If Not (m_Joken.NyukojiChk And
                m_Joken.SyukkojiChk And
                m_Joken.MukouCk) Then
                Dim lst As New List(Of String)
                If m_Joken.NyukojiChk Then lst.Add("TK.HOSYO_SEIQ_FL = " & 1)
                If m_Joken.SyukkojiChk Then lst.Add("TK.HOSYO_SEIQ_FL  = " & 0)
                If m_Joken.MukouCk Then lst.Add("TK.HOSYO_SEIQ_FL  = " & 2)
                If lst.Count = 1 Then
                    strSQL.AppendLine(lst(0) & " AND ")
                Else
                    For c As Integer = 0 To lst.Count - 1
                        If c = 0 Then
                            strSQL.Append("(" & lst(c) & " ")
                        ElseIf c = lst.Count - 1 Then
                            strSQL.AppendLine(" OR " & lst(c) & ") AND  ")
                        Else
                            strSQL.Append(" OR " & lst(c) & "  ")
                        End If
                    Next
                End If
            End If
            ' Here both the test and the value written are trimmed.
            If Trim(.HenkYmdFr) <> "" Then strSQL.AppendLine(" B.HENK_YMD >= '" & SqlStr(Trim(.HenkYmdFr)) & "' AND ")
            If Trim(.HenkYmdTo) <> "" Then strSQL.AppendLine(" B.HENK_YMD <= '" & SqlStr(Trim(.HenkYmdTo)) & "' AND ")
            ' Numeric bounds go through SqlNum; text that does not parse as a number throws, and
            ' the caller's Catch turns it into PO_ErrMsg with result -255.
            If .HosyonisuFr <> "" Then strSQL.AppendLine(" B.HOSYO_NISSU >= " & SqlNum(.HosyonisuFr) & " AND ")
            If .HosyonisuTo <> "" Then strSQL.AppendLine(" B.HOSYO_NISSU <= " & SqlNum(.HosyonisuTo) & " AND ")
            If .TokskCdFr <> "" Then strSQL.AppendLine("H.TOKSK_CD >= '" & SqlStr(.TokskCdFr) & "' AND ")
            If .TokskCdTo <> "" Then strSQL.AppendLine("H.TOKSK_CD <= '" & SqlStr(.TokskCdTo) & "' AND ")
            ' LIKE with % on both sides matches the text anywhere in either GENBA name; SqlStr
            ' escapes quotes but not % or _, so those characters in the input act as wildcards.
            If .GenbaNm_Like <> "" Then strSQL.AppendLine(" (H.GENBA_NM1 LIKE '%" & SqlStr(.GenbaNm_Like) & "%' OR H.GENBA_NM2 LIKE '%" & SqlStr(.GenbaNm_Like) & "%') AND ")
            If .HaitKbn <> "" Then strSQL.AppendLine("B.HAIT_KBN = '" & SqlStr(.HaitKbn) & "' AND ")
            If .HenkKbn <> "" Then strSQL.AppendLine("B.HENK_KBN = '" & SqlStr(.HenkKbn) & "' AND ")
            If .Gotantou_Like <> "" Then strSQL.AppendLine(" (H.GOTANTOU LIKE '%" & SqlStr(.Gotantou_Like) & "%') AND ")
            If .TokskTno_Like <> "" Then strSQL.AppendLine(" (H.TOKSK_TNO LIKE '%" & SqlStr(.TokskTno_Like) & "%') AND ")
            If .Kenmei_Like <> "" Then strSQL.AppendLine(" H.KENMEI LIKE '%" & SqlStr(.Kenmei_Like) & "%' AND ")
            If .Tekiyou_Like <> "" Then strSQL.AppendLine(" H.TEKI_NM LIKE '%" & SqlStr(.Tekiyou_Like) & "%' AND ")
            If .Memo_Like <> "" Then strSQL.AppendLine(" (H.MEMO LIKE '%" & SqlStr(.Memo_Like) & "%') AND ")
            If .TorihikiNm_Like <> "" Then strSQL.AppendLine(" (H.TORIHIKI_NM LIKE '%" & SqlStr(.TorihikiNm_Like) & "%') AND ")
            If .YukokigenNm_Like <> "" Then strSQL.AppendLine(" (H.YUKOKIGEN_NM LIKE '%" & SqlStr(.YukokigenNm_Like) & "%') AND ")
            If .InpmanCd <> "" Then strSQL.AppendLine(" H.INPMAN = '" & SqlStr(.InpmanCd) & "' AND ")
            ' CHG_YMD bounds cover whole days: 00:00:00 is appended to the start and 23:59:59 to
            ' the end of the value formatted by Com06_DayFmt.
            If .ChgYmdFr <> "" Then strSQL.AppendLine(" H.CHG_YMD >= '" & SqlStr(Com06_DayFmt(.ChgYmdFr)) & " 00:00:00' AND ")
            If .ChgYmdTo <> "" Then strSQL.AppendLine(" H.CHG_YMD <= '" & SqlStr(Com06_DayFmt(.ChgYmdTo)) & " 23:59:59' AND ")
            If .DenkuCd <> "" Then strSQL.AppendLine(" B.DENKU_CD = '" & SqlStr(.DenkuCd) & "' AND ")
            If .SoukoCd <> "" Then strSQL.AppendLine(" B.SOUKO_CD = '" & SqlStr(.SoukoCd) & "' AND ")
            If .HinCdFr <> "" Then strSQL.AppendLine(" B.HIN_CD >= '" & SqlStr(.HinCdFr) & "' AND ")
            If .HinCdTo <> "" Then strSQL.AppendLine(" B.HIN_CD <= '" & SqlStr(.HinCdTo) & "' AND ")
            If .Hinmei_Like <> "" Then strSQL.AppendLine(" (B.HIN_NM1 LIKE '%" & SqlStr(.Hinmei_Like) & "%') AND ")
            If .HinNm2_Like <> "" Then strSQL.AppendLine(" (B.KIKAKU LIKE '%" & SqlStr(.HinNm2_Like) & "%') AND ")
            ' Collects up to three HIN_SYU codes into an IN list, skipping empty ones: Cd1 empty,
            ' Cd2 05 and Cd3 07 give IN ('05' , '07'). With all three empty no condition is added.
            strHinSyuCdIn = ""
            If .HinSyuCd1 <> "" Then
                strHinSyuCdIn = "'" & SqlStr(.HinSyuCd1) & "'"
            End If
            If .HinSyuCd2 <> "" Then
                If strHinSyuCdIn = "" Then
                    strHinSyuCdIn = "'" & SqlStr(.HinSyuCd2) & "'"
                Else
                    strHinSyuCdIn = strHinSyuCdIn & " , '" & SqlStr(.HinSyuCd2) & "'"
                End If
            End If
            If .HinSyuCd3 <> "" Then
                If strHinSyuCdIn = "" Then
                    strHinSyuCdIn = "'" & SqlStr(.HinSyuCd3) & "'"
                Else
                    strHinSyuCdIn = strHinSyuCdIn & " , '" & SqlStr(.HinSyuCd3) & "'"
                End If
            End If
            If strHinSyuCdIn <> "" Then strSQL.AppendLine(" B.HIN_SYU_CD IN (" & strHinSyuCdIn & ") AND ")
            If .SurFr <> "" Then strSQL.AppendLine(" B.SUR >= " & SqlNum(.SurFr) & " AND ")
            If .SurTo <> "" Then strSQL.AppendLine(" B.SUR <= " & SqlNum(.SurTo) & " AND ")
            If .TankaFr <> "" Then strSQL.AppendLine(" B.TANKA >= " & SqlNum(.TankaFr) & " AND ")
            If .TankaTo <> "" Then strSQL.AppendLine(" B.TANKA <= " & SqlNum(.TankaTo) & " AND ")
            If .KinFr <> "" Then strSQL.AppendLine(" B.KIN >= " & SqlNum(.KinFr) & " AND ")
            If .KinTo <> "" Then strSQL.AppendLine(" B.KIN <= " & SqlNum(.KinTo) & " AND ")

            If .SirskCd <> "" Then strSQL.AppendLine(" B.SIRSK_CD = '" & SqlStr(.SirskCd) & "' AND ")

            If .Bikou_Like <> "" Then strSQL.AppendLine(" B.BIKOU LIKE '%" & SqlStr(.Bikou_Like) & "%' AND ")

            ' Mark is compared as a number against CHECK_MK.
            If .Mark <> "" Then strSQL.AppendLine(" B.CHECK_MK = " & SqlNum(.Mark) & " AND ")

            If .TokskKbn1 <> "" Then strSQL.AppendLine(" TK.TOKSK_KBN1 = '" & SqlStr(.TokskKbn1) & "' AND ")
            If .TokskKbn2 <> "" Then strSQL.AppendLine(" TK.TOKSK_KBN2 = '" & SqlStr(.TokskKbn2) & "' AND ")
            If .TokskKbn3 <> "" Then strSQL.AppendLine(" TK.TOKSK_KBN3 = '" & SqlStr(.TokskKbn3) & "' AND ")
            If .TokskKbn4 <> "" Then strSQL.AppendLine(" TK.TOKSK_KBN4 = '" & SqlStr(.TokskKbn4) & "' AND ")
            If .TokskKbn5 <> "" Then strSQL.AppendLine(" TK.TOKSK_KBN5 = '" & SqlStr(.TokskKbn5) & "' AND ")
            If .TokskBnrCd <> "" Then strSQL.AppendLine(" TK.TOKSK_BNR_CD = '" & SqlStr(.TokskBnrCd) & "' AND ")
            ' An entry of 0 or 00 is normalised to '0', so both spellings match the same stored
            ' value.
            If .TokskSime <> "" Then
                If .TokskSime = "0" Or .TokskSime = "00" Then
                    strSQL.AppendLine(" TK.SIME_YMD1 = '0' AND ")
                Else
                    strSQL.AppendLine("TK.SIME_YMD1 = '" & SqlStr(.TokskSime) & "' AND ")
                End If

            End If
            If .TokJigyouCd <> "" Then strSQL.AppendLine(" TK.JIGYOU_CD = '" & SqlStr(.TokJigyouCd) & "' AND ")
            ' TokTN is the M29_TANTO row matched on TK.EIG_TNT_CD, so this compares TokTN.BUKA_CD,
            ' not H.BUKA_CD; both MakeJoinTblSQL and GetExportData join TokTN.
            If .TokBukaCd <> "" Then strSQL.AppendLine(" TokTN.BUKA_CD = '" & SqlStr(.TokBukaCd) & "' AND ")
            If .TokTanCd <> "" Then strSQL.AppendLine(" TK.EIG_TNT_CD = '" & SqlStr(.TokTanCd) & "' AND ")
            If .HinKbn1 <> "" Then strSQL.AppendLine(" HN.HIN_KBN1 = '" & SqlStr(.HinKbn1) & "' AND ")
            If .HinKbn2 <> "" Then strSQL.AppendLine(" HN.HIN_KBN2 = '" & SqlStr(.HinKbn2) & "' AND ")
            If .HinKbn3 <> "" Then strSQL.AppendLine(" HN.HIN_KBN3 = '" & SqlStr(.HinKbn3) & "' AND ")
            If .HinKbn4 <> "" Then strSQL.AppendLine(" HN.HIN_KBN4 = '" & SqlStr(.HinKbn4) & "' AND ")
            If .HinKbn5 <> "" Then strSQL.AppendLine(" HN.HIN_KBN5 = '" & SqlStr(.HinKbn5) & "' AND ")
            If .HinBnrCd1 <> "" Then strSQL.AppendLine(" HN.HIN_BNR_CD1 = '" & SqlStr(.HinBnrCd1) & "' AND ")
            If .HinBnrCd2 <> "" Then strSQL.AppendLine("HN.HIN_BNR_CD2 = '" & SqlStr(.HinBnrCd2) & "' AND ")
            If .HinBnrCd3 <> "" Then strSQL.AppendLine("HN.HIN_BNR_CD3 = '" & SqlStr(.HinBnrCd3) & "' AND ")
            ' Without ZeiKomi, lines whose DN row has ZEIDEN_FL 1 are excluded.
            If Not .ZeiKomi Then strSQL.AppendLine(" NOT DN.ZEIDEN_FL = " & 1 & " AND ")

        End With


        MakeJokenSQL = strSQL.ToString

    End Function

    ''' <summary>
    ''' Returns the FROM targets for GetData and MakeGokeiSQL: H, the derived table B, and the
    ''' lookups, each limited to gstrKaiCd. TK and DN are inner joins, so B lines without a matching
    ''' TK or DN row drop out of these reports; the rest are left joins, which is why the select
    ''' lists wrap their columns in IsNull. GetExportData writes its own copy of this list instead
    ''' of calling it.
    ''' </summary>
    Public Function MakeJoinTblSQL() As String

        Const THIS_METHOD_NAME As String = "MakeJoinTblSQL"

        '------------------------------
        '変数定義
        '------------------------------
        Dim strSQL As New Text.StringBuilder

        'FROM
        strSQL.AppendLine("D01_MIT_HD AS H ")
        ' B follows H directly because DN and most of the lookups below join on B's columns.
        strSQL.Append(MakeJoinTblSQL_Bd)

        'INNER JOIN
        strSQL.AppendLine("INNER JOIN M32_TOKSK AS TK ON " &
                          " TK.TOKSK_CD = H.TOKSK_CD AND" &
                          " TK.KAISYA_CD = '" & gstrKaiCd & "' ")

        'LEFT JOIN
        strSQL.AppendLine("LEFT JOIN M33_GENBA AS GE ON " &
                          " GE.TOKSK_CD = H.TOKSK_CD AND " &
                          " GE.GENBA_CD = H.GENBA_CD AND " &
                          " GE.KAISYA_CD = '" & gstrKaiCd & "' ")

        'INNER JOIN
        strSQL.AppendLine("INNER JOIN C06_DENKU AS DN ON " &
                          " DN.DENKU_CD = B.DENKU_CD AND" &
                          " DN.KAISYA_CD = '" & gstrKaiCd & "' ")

        ' TN and JG resolve H.TAN_CD and H.JIGYOU_CD to the TAN_RM and JIGYOU_RM names used for
        ' display and sorting.
        strSQL.AppendLine("LEFT JOIN M29_TANTO AS TN ON " &
                          "TN.TAN_CD = H.TAN_CD AND " &
                          "TN.KAISYA_CD = '" & gstrKaiCd & "' ")

        strSQL.AppendLine("LEFT JOIN M20_JIGYOUSYO AS JG ON " &
                          "JG.JIGYOU_CD = H.JIGYOU_CD AND " &
                          "JG.KAISYA_CD = '" & gstrKaiCd & "' ")

        ' M37_HAIHEN is joined twice, told apart by HAIHEN_FL: 0 resolves HAIT_KBN and 1 resolves
        ' HENK_KBN.
        strSQL.AppendLine("LEFT JOIN M37_HAIHEN AS HaitKB ON " &
                          " HaitKB.HAIHEN_FL =  " & 0 & " AND " &
                          " HaitKB.HAIHEN_CD = B.HAIT_KBN AND" &
                          " HaitKB.KAISYA_CD = '" & gstrKaiCd & "' ")

        strSQL.AppendLine("LEFT JOIN M37_HAIHEN AS HenkKB ON " &
                          " HenkKB.HAIHEN_FL =  " & 1 & " AND " &
                          " HenkKB.HAIHEN_CD = B.HENK_KBN AND" &
                          " HenkKB.KAISYA_CD = '" & gstrKaiCd & "' ")

        ' KZEI is matched on the KAZEI code alone, with no company condition.
        strSQL.AppendLine("LEFT JOIN M01_KAZEI_HD AS KZEI ON " &
                          " KZEI.KAZEI = B.KAZEI_CD ")

        strSQL.AppendLine("LEFT JOIN M62_HIN_SYU AS HNS ON " &
                          " HNS.HIN_SYU_CD = B.HIN_SYU_CD AND " &
                          " HNS.KAISYA_CD = '" & gstrKaiCd & "' ")
        strSQL.AppendLine("LEFT JOIN M50_SOUKO AS SO ON " &
                          " SO.SOUKO_CD = B.SOUKO_CD AND " &
                          " SO.KAISYA_CD = '" & gstrKaiCd & "' ")
        strSQL.AppendLine("LEFT JOIN M42_SIRSK AS SK ON " &
                          " SK.SIRSK_CD = B.SIRSK_CD AND " &
                          " SK.KAISYA_CD = '" & gstrKaiCd & "' ")
        strSQL.AppendLine("LEFT JOIN M52_HIN AS HN ON " &
                          " HN.HIN_CD = B.HIN_CD AND " &
                          " HN.KAISYA_CD = '" & gstrKaiCd & "' ")
        ' The three classification levels are nested: level 2 is looked up under its level 1 code
        ' and level 3 under both parents, so a level 2 code B under level 1 A does not pick up the
        ' name of a B under another level 1 code.
        strSQL.AppendLine("LEFT JOIN M51_HIN_BNR AS HNB1 ON " &
                          " HNB1.HIN_BNR_KBN = '1' AND " &
                          " HNB1.HIN_BNR_CD = HN.HIN_BNR_CD1 AND" &
                          " HNB1.KAISYA_CD = '" & gstrKaiCd & "' ")
        strSQL.AppendLine("LEFT JOIN M51_HIN_BNR AS HNB2 ON " &
                          " HNB2.HIN_BNR_KBN = '2' AND " &
                          " HNB2.HIN_BNR_CD1 = HN.HIN_BNR_CD1 AND " &
                          " HNB2.HIN_BNR_CD = HN.HIN_BNR_CD2 AND" &
                          " HNB2.KAISYA_CD = '" & gstrKaiCd & "' ")
        strSQL.AppendLine("LEFT JOIN M51_HIN_BNR AS HNB3 ON " &
                          " HNB3.HIN_BNR_KBN = '3' AND " &
                          " HNB3.HIN_BNR_CD1 = HN.HIN_BNR_CD1 AND " &
                          " HNB3.HIN_BNR_CD2 = HN.HIN_BNR_CD2 AND " &
                          " HNB3.HIN_BNR_CD = HN.HIN_BNR_CD3 AND" &
                          " HNB3.KAISYA_CD = '" & gstrKaiCd & "' ")

        '担当者名、部課名、事業所名検索対応
        strSQL.AppendLine("LEFT JOIN M29_TANTO AS TokTN ON TokTN.TAN_CD = TK.EIG_TNT_CD AND " &
                          "TokTN.KAISYA_CD = '" & gstrKaiCd & "' ")
        MakeJoinTblSQL = strSQL.ToString

    End Function 'MakeJoinTblSQL

    ''' <summary>
    ''' Builds the derived table B: each D02_MIT_BD row with GYO_SYU_FL 0 is paired with the row
    ''' with GYO_SYU_FL 1 that shares its MDATA_NO and MMEI_SEQ, and the partner's figures become
    ''' KIHON_* columns. Flag-1 rows thus never appear as lines of their own, and a flag-0 row
    ''' without a partner gets zeros. If more than one partner matched, the flag-0 row would repeat
    ''' once per match.
    ''' </summary>
    Public Function MakeJoinTblSQL_Bd() As String


        Dim strSQL As New Text.StringBuilder

        strSQL.AppendLine("")
        strSQL.AppendLine("INNER JOIN (SELECT ")
        ' IsNull(..., 0) keeps the KIHON columns numeric when no partner exists, so MakeGokeiSQL's
        ' sums and the CDec calls in GoukeiStruct get 0 rather than NULL from them.
        strSQL.AppendLine("  IsNull(Kihon.TANKA, 0) AS KIHON_TANKA, IsNull(Kihon.KIN, 0) AS KIHON_KIN, ")
        strSQL.AppendLine("  IsNull(Kihon.ZEIOFF, 0) AS KIHON_ZEIOFF, IsNull(Kihon.ZEI, 0) AS KIHON_ZEI, IsNull(Kihon.IKKATUZEI, 0) AS KIHON_IKKATUZEI, ")
        strSQL.AppendLine("  IsNull(Kihon.GENTANKA, 0) AS KIHON_GENTANKA, ")
        strSQL.AppendLine("  IsNull(Kihon.GENKA, 0) AS KIHON_GENKA, IsNull(Kihon.GEN_ZEIOFF, 0) AS KIHON_GEN_ZEIOFF, IsNull(Kihon.GEN_ZEI, 0) AS KIHON_GEN_ZEI, ")
        ' Normal.* passes every body column through under its own name, so the outer queries read
        ' B.ZEIOFF, B.LINE_NO and the rest as plain columns.
        strSQL.AppendLine("  Normal.* ")

        strSQL.AppendLine(" FROM ")
        strSQL.AppendLine("  (SELECT * FROM D02_MIT_BD WHERE GYO_SYU_FL = " & 0 & ") AS Normal ")
        strSQL.AppendLine(" LEFT JOIN ")
        strSQL.AppendLine("  (SELECT * FROM D02_MIT_BD WHERE GYO_SYU_FL = " & 1 & ") AS Kihon ON ")
        strSQL.AppendLine("  Kihon.MDATA_NO = Normal.MDATA_NO And Kihon.MMEI_SEQ = Normal.MMEI_SEQ AND Kihon.KAISYA_CD = '" & gstrKaiCd & "'")

        ' The derived table is joined to H on MDATA_NO and limited to the current company.
        strSQL.AppendLine(") AS B ON " &
                          " B.MDATA_NO = H.MDATA_NO AND" &
                          " B.KAISYA_CD = '" & gstrKaiCd & "' ")
        strSQL.AppendLine("")

        MakeJoinTblSQL_Bd = strSQL.ToString

    End Function 'MakeJoinTblSQL_Bd

    ''' <summary>
    ''' Runs the aggregate query from MakeGokeiSQL into PO_ds and, when it returns rows, lets
    ''' SetOtherValue add ARARI columns, 計 rows and the grand total to table 0. With no rows the
    ''' table is returned as the query left it, without ARARI columns or total rows. Returns 0 on
    ''' success and -255 otherwise, with PO_ErrMsg set.
    ''' </summary>
    Public Function GetGokeiData(ByRef PO_ds As DataSet, ByRef PO_ErrMsg As String) As Integer
        Const THIS_METHOD_NAME As String = "GetGokeiData"

        '------------------------------
        '変数定義
        '------------------------------

        Dim lngReccount As Long
        GetGokeiData = -255

        Try
            PO_ErrMsg = ""

            'SQLの発行

            lngReccount = gcnnMain.ExecuteAdapter(MakeGokeiSQL(), PO_ds, "")

            If lngReccount < 0 Then
                PO_ErrMsg = "見積データの読み込みに失敗しました"
                Exit Function
            End If

            If PO_ds.Tables(0).Rows.Count > 0 Then
                ' A negative SetOtherValue result, including a cancel, leaves this method at -255;
                ' SetOtherValue has already shown its message box.
                If SetOtherValue(PO_ds.Tables(0), PO_ErrMsg) < 0 Then
                    Exit Function
                End If
            End If

            GetGokeiData = 0

        Catch ex As Exception
            Dim st As New StackTrace()
            Dim sf As StackFrame = st.GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & sf.GetMethod.ReflectedType.ToString & vbCrLf & sf.GetMethod.Name
        Finally
        End Try

    End Function

    ''' <summary>
    ''' Builds the aggregate query. An inner select turns each qualifying B line into three key code
    ''' and name pairs plus its figures; the outer select groups by those six columns and sums,
    ''' tagging each result with KEY_KEI_FL 0. Joins and filters are the same as GetData's, so the
    ''' totals cover the lines the detail query lists.
    ''' </summary>
    Public Function MakeGokeiSQL() As String
        Const THIS_METHOD_NAME As String = "MakeGokeiSQL"

        '------------------------------
        '変数定義
        '------------------------------
        Dim strSQL As New Text.StringBuilder
        Dim KeyCd As String
        Dim KeyNm As String

        'SELECT文
        strSQL.AppendLine("SELECT 0 AS KEY_KEI_FL, ")
        ' Key columns come first and figures after; SetOtherValue relies on this order when it
        ' adds rows by position after removing ZEIOFF and GEN_ZEIOFF.
        strSQL.AppendLine(" A.KEY1_CD, A.KEY1_NM, A.KEY2_CD, A.KEY2_NM, A.KEY3_CD, A.KEY3_NM, ")
        strSQL.AppendLine(" SUM(A.SUR) AS SUR, ")
        strSQL.AppendLine(" SUM(A.NORMAL_KIN) AS NORMAL_KIN, ")
        strSQL.AppendLine(" SUM(A.KIHON_KIN) AS KIHON_KIN, ")
        ' TARGET_KIN is NORMAL_KIN plus KIHON_KIN, the figure GoukeiStruct rebuilds as Kin.
        strSQL.AppendLine(" SUM(A.NORMAL_KIN + A.KIHON_KIN) AS TARGET_KIN, ")
        strSQL.AppendLine(" SUM(A.ZEIOFF) AS ZEIOFF, SUM(A.GEN_ZEIOFF) AS GEN_ZEIOFF ")

        strSQL.AppendLine("FROM ")
        strSQL.AppendLine("(SELECT ")

        ' For each sort key, chooses SQL expressions for the key's code and name in the inner
        ' select. Unlike GetData, which just names ORDER BY columns, these expressions become
        ' grouping values; keys without a name column, such as the dates and MIT_NO, get an empty
        ' name expression.
        For i As Integer = 1 To 3
            KeyCd = ""
            KeyNm = ""
            Select Case m_Joken.Key(i)
                Case "見積日"
                    KeyCd = "H.DEN_YMD"
                    KeyNm = ""
                Case "得意先"
                    KeyCd = "H.TOKSK_CD"
                    KeyNm = "IsNull(TK.TOKSK_RM, '')"
                Case "現場"
                    ' A 現場 key combines trimmed TOKSK_CD and GENBA_CD with a dot, so C1 and 01
                    ' give C1.01 and equal GENBA_CD values under different TOKSK_CD stay apart.
                    KeyCd = "(RTRIM(H.TOKSK_CD) + '.' + RTRIM(H.GENBA_CD))"
                    KeyNm = "IsNull(GE.GENBA_RM, ' ')"
                Case "商品"
                    KeyCd = "B.HIN_CD"
                    KeyNm = "IsNull(HN.HIN_RM, '')"
                Case "見積No"
                    KeyCd = "H.MIT_NO"
                    KeyNm = ""
                Case "開始日"
                    KeyCd = "H.START_YMD"
                    KeyNm = ""
                Case "配達日"
                    KeyCd = "H.HAIT_YMD"
                    KeyNm = ""
                Case "種別"
                    KeyCd = "B.HIN_SYU_CD"
                    KeyNm = "IsNull(HNS.HIN_SYU_RM, ' ')"
                Case "状況"
                    ' MIT_STATE is cast to varchar; its name expression labels 10 and 1 and gives
                    ' every other code the 失注 label, whereas GetData gives unknown codes an empty
                    ' label.
                    KeyCd = "CAST(H.MIT_STATE AS varchar)"
                    KeyNm = "(CASE H.MIT_STATE" &
                                               " WHEN " & 10 & " THEN '仮見積'" &
                                               " WHEN " & 1 & " THEN '見積'" &
                                               " ELSE '失注'" &
                                               " END)"
                Case "受注確度"
                    KeyCd = "H.JYU_KAKUDO"
                    KeyNm = ""
                Case "商品カナ名"
                    KeyCd = "IsNull(HN.HIN_KM, ' ')"
                    KeyNm = ""
                Case gstrHIN_BNR1
                    KeyCd = "IsNull(HN.HIN_BNR_CD1, ' ')"
                    KeyNm = "IsNull(HNB1.HIN_BNR_NM, ' ')"
                Case gstrHIN_BNR2
                    KeyCd = "IsNull(HN.HIN_BNR_CD2, ' ')"
                    KeyNm = "IsNull(HNB2.HIN_BNR_NM, ' ')"
                Case gstrHIN_BNR3
                    KeyCd = "IsNull(HN.HIN_BNR_CD3, ' ')"
                    KeyNm = "IsNull(HNB3.HIN_BNR_NM, ' ')"
                Case "商品分類全て"
                    KeyCd = "(IsNull(HN.HIN_BNR_CD1, ' ') + ' ' + " &
                                "IsNull(HN.HIN_BNR_CD2, ' ') + ' ' + " &
                                "IsNull(HN.HIN_BNR_CD3, ' '))"
                    KeyNm = "IsNull(HNB1.HIN_BNR_NM, ' ') + ' ' + " &
                                 "IsNull(HNB2.HIN_BNR_NM, ' ') + ' ' + " &
                                 "IsNull(HNB3.HIN_BNR_NM, ' ')"
                Case "担当者"

                    KeyCd = "H.TAN_CD"
                    KeyNm = "IsNull(TN.TAN_RM, '')"
                Case "事業所"
                    KeyCd = "H.JIGYOU_CD"
                    KeyNm = "IsNull(JG.JIGYOU_RM, '')"
                Case "仕入先"
                    KeyCd = "B.SIRSK_CD"
                    KeyNm = "IsNull(SK.SIRSK_RM, ' ')"
                ' An empty key, or any text not listed, ends here and yields blank columns.
                Case Else
                    KeyCd = ""
                    KeyNm = ""
            End Select
            ' A missing expression becomes the constant ' ', so that level has one value for all
            ' lines and collapses in the GROUP BY. With Key(1) 得意先, Key(2) 商品 and Key(3) empty,
            ' the result has one row per TOKSK_CD and HIN_CD pair.
            If KeyCd = "" Then
                strSQL.AppendLine(" ' ' AS KEY" & i & "_CD, ")
            Else
                strSQL.AppendLine(" " & KeyCd & " AS KEY" & i & "_CD, ")
            End If
            If KeyNm = "" Then
                strSQL.AppendLine(" ' ' AS KEY" & i & "_NM, ")
            Else
                strSQL.AppendLine(" " & KeyNm & " AS KEY" & i & "_NM, ")
            End If
        Next

        strSQL.AppendLine(" (B.SUR) AS SUR, ")
        ' Same choice as GetData: with ZeiKomi, headers with TAX_PROC_FL 2 take the stored KIN and
        ' KIHON_KIN, others add IKKATUZEI to the ZEIOFF figures.
        If m_Joken.ZeiKomi Then
            strSQL.AppendLine("CASE H.TAX_PROC_FL WHEN " & 2 & " THEN B.KIN " &
                              "ELSE (B.ZEIOFF+B.IKKATUZEI) END AS NORMAL_KIN,")
            strSQL.AppendLine("CASE H.TAX_PROC_FL WHEN " & 2 & " THEN B.KIHON_KIN " &
                              "ELSE (B.KIHON_ZEIOFF+B.KIHON_IKKATUZEI) END AS KIHON_KIN,")
            strSQL.AppendLine(" B.KIHON_GENKA AS KIHON_GENKA, ")
        Else
            strSQL.AppendLine(" (B.ZEIOFF) AS NORMAL_KIN, ")
            strSQL.AppendLine(" (B.KIHON_ZEIOFF) AS KIHON_KIN, ")
            strSQL.AppendLine(" B.KIHON_GEN_ZEIOFF AS KIHON_GENKA, ")
        End If
        ' ZEIOFF and GEN_ZEIOFF here include the KIHON partner, so the ARARI that SetOtherValue
        ' derives covers both: ZEIOFF 1000 with KIHON_ZEIOFF 200 contributes 1200.
        strSQL.AppendLine(" (B.ZEIOFF + B.KIHON_ZEIOFF) AS ZEIOFF, ")
        strSQL.AppendLine(" (B.GEN_ZEIOFF + B.KIHON_GEN_ZEIOFF) AS GEN_ZEIOFF ")

        strSQL.AppendLine("FROM ")

        strSQL.Append(MakeJoinTblSQL())


        'WHERE句
        strSQL.Append("WHERE " & MakeJokenSQL())

        strSQL.AppendLine(" H.KAISYA_CD = '" & gstrKaiCd & "' ")
        strSQL.AppendLine(") AS A ")

        ' Names are grouped as well as codes, so a code resolving to two names gives two rows;
        ' ordering by codes alone keeps each key-1 and key-2 group contiguous, which SetOtherValue
        ' needs.
        strSQL.AppendLine("GROUP BY KEY1_CD, KEY1_NM, KEY2_CD, KEY2_NM, KEY3_CD, KEY3_NM ")

        strSQL.AppendLine("ORDER BY KEY1_CD ASC, KEY2_CD ASC, KEY3_CD ASC ")

        Return strSQL.ToString

    End Function

    ''' <summary>
    ''' Post-processes the aggregate table in place. It formats date keys, computes ARARI and
    ''' ARARI_RITU per row, and inserts a 計 row whenever key 1 changes, or with three keys when key
    ''' 1 or key 2 changes; after the loop it appends the last 計 rows and a grand total and drops
    ''' ZEIOFF and GEN_ZEIOFF. Groups must arrive contiguous, which MakeGokeiSQL's ORDER BY
    ''' provides. Returns 0 on success, otherwise -255 with PO_ErrMsg also shown in a message box.
    ''' </summary>
    Private Function SetOtherValue(ByRef PO_dt As DataTable, ByRef PO_ErrMsg As String) As Integer
        Const THIS_METHOD_NAME As String = "SetOtherValue"

        '------------------------------
        '変数定義
        '------------------------------
        Dim dr As DataRow

        ' liGokei2 totals the current key-2 group, liGokei the current key-1 group, and liGokeiAll
        ' every query row.
        Dim liGokei As New GoukeiStruct
        Dim liGokei2 As New GoukeiStruct
        Dim liGokeiAll As New GoukeiStruct

        SetOtherValue = -255

        Try
            ' Structure fields start as Nothing; Initialize gives them blank keys and zero sums
            ' before the first comparison.
            liGokeiAll.Initialize()
            liGokei.Initialize()
            liGokei2.Initialize()

            ' The ARARI columns are added before the loop because SetDataRow writes them into
            ' inserted rows; Columns.Add throws if a column of that name already exists, so the
            ' table has to be the fresh query result.
            PO_dt.Columns.Add("ARARI", GetType(Decimal))
            PO_dt.Columns.Add("ARARI_RITU", GetType(String))
            With PO_dt

                Dim i As Integer = 0
                ' A While loop with a manual index is used because rows are inserted during the
                ' walk: after InsertAt at position i the current row moves to i + 1, so i is
                ' stepped past the new total row to stay on it. Rows.Count is read again on each
                ' pass and grows with every insert.
                While i < .Rows.Count
                    dr = .Rows(i)

                    ' Date keys are reformatted through Com06_99toDD and Com06_DayFmt before the
                    ' group comparisons below, so the accumulators hold the formatted text and
                    ' later rows are compared in the same form. A blank date becomes a single
                    ' space.
                    For ii As Integer = 1 To 3
                        Select Case m_Joken.Key(ii)
                            Case "見積日", "開始日", "配達日", "返却予定日"
                                If dr("KEY" & ii & "_CD").ToString.Trim = "" Then
                                    dr("KEY" & ii & "_CD") = " "
                                Else
                                    dr("KEY" & ii & "_CD") = Com06_DayFmt(Com06_99toDD(dr("KEY" & ii & "_CD").ToString))
                                End If
                        End Select
                    Next

                    dr("ARARI") = CDec(dr("ZEIOFF")) - CDec(dr("GEN_ZEIOFF"))
                    dr("ARARI_RITU") = CalcArariRituStr(CDec(dr("ZEIOFF")), CDec(dr("GEN_ZEIOFF")))

                    ' The key-2 total is handled before the key-1 total so that, when key 1
                    ' changes, the lower total goes in first. With rows (A,x), (A,y), (B,x): at
                    ' (A,y) the total for A/x is inserted; at (B,x) the total for A/y, then the
                    ' one for A, giving A/x, 計, A/y, 計, A 計, B/x. This level exists only with
                    ' three keys; the last key gets no total of its own, since each query row
                    ' already is that level.
                    If m_Joken.Key(3) <> "" Then
                        If CStr(dr("KEY1_CD")) <> liGokei2.Key1Cd Or
                            CStr(dr("KEY2_CD")) <> liGokei2.Key2Cd Then
                            ' No total row before the first row: at that point the accumulator
                            ' only holds the blank keys from Initialize.
                            If i <> 0 Then
                                Dim drGokei As DataRow
                                drGokei = .NewRow()
                                liGokei2.SetDataRow(2, drGokei)
                                .Rows.InsertAt(drGokei, i)
                                i = i + 1
                            End If
                            ' The accumulator restarts with the new row's keys 1 and 2; key 3
                            ' stays blank, so the total row shows nothing there.
                            liGokei2.Initialize(CStr(dr("KEY1_CD")), CStr(dr("KEY1_NM")),
                                              CStr(dr("KEY2_CD")), CStr(dr("KEY2_NM")))
                        End If

                        ' Added after a possible restart, so the row counts toward its own group.
                        liGokei2.SetValueFromDataRow(dr)
                    End If

                    If m_Joken.Key(2) <> "" Then
                        ' Key 1 alone decides this level; a change of key 2 under the same key 1
                        ' does not close the key-1 group.
                        If CStr(dr("KEY1_CD")) <> liGokei.Key1Cd Then
                            If i <> 0 Then
                                Dim drGokei As DataRow
                                drGokei = .NewRow()
                                liGokei.SetDataRow(1, drGokei)
                                .Rows.InsertAt(drGokei, i)
                                i = i + 1
                            End If
                            liGokei.Initialize(CStr(dr("KEY1_CD")), CStr(dr("KEY1_NM")))
                        End If

                        liGokei.SetValueFromDataRow(dr)
                    End If
                    '最終計を取得
                    liGokeiAll.SetValueFromDataRow(dr)

                    ' Because i already moved past any inserted total row, those rows are never
                    ' read as data and never added into an accumulator.
                    i = i + 1
                    ' Progress uses the growing row count; DoEvents lets the form process the
                    ' cancel click, and a cancel leaves the table half processed, the result at
                    ' -255 and the message for the Finally block to show.
                    m_frmSyori.SetBarValue(PO_dt.Rows.Count, 0, i)
                    Application.DoEvents()
                    If m_frmSyori.CancelClicked Then
                        PO_ErrMsg = "処理を中止しました。"
                        Exit Function
                    End If


                End While


                'ゴミフィールド削除
                PO_dt.Columns.Remove("ZEIOFF")
                ' Both columns are removed before the final Rows.Add calls, which pass values by
                ' position: the remaining columns must be KEY_KEI_FL, the six key columns, SUR,
                ' NORMAL_KIN, KIHON_KIN, TARGET_KIN, ARARI and ARARI_RITU, thirteen in all.
                PO_dt.Columns.Remove("GEN_ZEIOFF")

                '合計を挿入
                If m_Joken.Key(3) <> "" Then
                    ' The loop writes a total only when a later row starts a new group, so the
                    ' last key-2 group is written here, then the last key-1 group, and the grand
                    ' total comes last.
                    PO_dt.Rows.Add(1, liGokei2.Key1Cd, liGokei2.Key1Nm, liGokei2.Key2Cd, "計",
                    "", "", liGokei2.Sur, liGokei2.NormalKin, liGokei2.KihonKin,
                    liGokei2.Kin, liGokei2.Zeioff - liGokei2.GenZeioff, CalcArariRituStr(liGokei2.Zeioff, liGokei2.GenZeioff))
                End If
                If m_Joken.Key(2) <> "" Then
                    PO_dt.Rows.Add(1, liGokei.Key1Cd, "計",
                "", "", "", "", liGokei.Sur, liGokei.NormalKin, liGokei.KihonKin,
                liGokei.Kin, liGokei.Zeioff - liGokei.GenZeioff, CalcArariRituStr(liGokei.Zeioff, liGokei.GenZeioff))
                End If

                ' The grand total is tagged KEY_KEI_FL 0, like the query rows, and carries its
                ' label, built from gstrKaiRyk, in KEY1_CD.
                .Rows.Add(0, "＊" & gstrKaiRyk & "計＊", "", "", "", "", "",
                    liGokeiAll.Sur, liGokeiAll.NormalKin, liGokeiAll.KihonKin,
                    liGokeiAll.Kin, liGokeiAll.Zeioff - liGokeiAll.GenZeioff, CalcArariRituStr(liGokeiAll.Zeioff, liGokeiAll.GenZeioff))

            End With

            SetOtherValue = 0

        Catch ex As Exception

            Dim st As New StackTrace()

            '変数定義などインテリセンスリロードが入るとカウントが1ずれる?
            Dim sf As StackFrame = st.GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & sf.GetMethod.ReflectedType.ToString & vbCrLf & sf.GetMethod.Name

        Finally
            ' A message set above, by an exception or a cancel, is shown before returning;
            ' GetGokeiData clears PO_ErrMsg before calling, so a complete run shows nothing.
            If PO_ErrMsg <> "" Then
                MessageBox.Show(PO_ErrMsg, "見積明細表",
                                MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        End Try


    End Function

    ''' <summary>
    ''' Returns the ARARI rate as text: empty when PI_Zeioff is zero, which avoids a division by
    ''' zero, otherwise (Zeioff − GenZeioff) / Zeioff × 100 passed to COM07_RoundDecimal with 0
    ''' digits and the Down kind, followed by %. Zeioff 3000 and GenZeioff 2000 give 33.33… before
    ''' rounding.
    ''' </summary>
    Private Function CalcArariRituStr(PI_Zeioff As Decimal, ByRef PI_GenZeioff As Decimal) As String
        If PI_Zeioff = 0 Then
            Return ""
        Else
            Return COM07_RoundDecimal(((PI_Zeioff - PI_GenZeioff) / PI_Zeioff * 100), 0, Com07_RoundKbn.Down, False) & "%"
        End If

    End Function

    ''' <summary>
    ''' Prepares text for a single-quoted SQL literal by doubling each quote, so a'b becomes a''b;
    ''' Nothing becomes an empty string.
    ''' </summary>
    Private Function SqlStr(PI_Value As String) As String
        If PI_Value Is Nothing Then Return ""
        Return PI_Value.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Reads a number written in the current culture, allowing sign, group separators and decimals,
    ''' and writes it back in invariant form for SQL, so under a culture with comma grouping 1,234.5
    ''' becomes 1234.5. Input that does not parse throws FormatException; the callers test for an
    ''' empty string first.
    ''' </summary>
    Private Function SqlNum(PI_Value As String) As String
        Return Decimal.Parse(PI_Value, System.Globalization.NumberStyles.Number,
                             System.Globalization.CultureInfo.CurrentCulture).ToString(System.Globalization.CultureInfo.InvariantCulture)
    End Function

#Region "条件関連"

    ''' <summary>
    ''' Holds every report setting: filters read by MakeJokenSQL, sort keys and layout read by the
    ''' query and total methods, and results written by GetData. Arrays and lists start as Nothing,
    ''' so Initialize has to run first; it sizes the arrays to indexes 0 to 3, of which the sort
    ''' code uses 1 to 3. SaveUserJoken and SetUserJoken handle the fields one by one, so a new
    ''' field needs entries in Initialize and in both of them.
    ''' </summary>
    Public Structure Joken
        Public DenYmdFr As String
        Public DenYmdTo As String

        Public StartYmdFr As String
        Public StartYmdTo As String
        Public HaitYmdFr As String
        Public HaitYmdTo As String

        '--------------------
        '並べ替え、合計行
        '--------------------
        Public ColNm_Key() As String
        Public ColNm_KeyRm() As String
        Public ColNm_KeyIsDate() As Boolean

        Public JokenNm As String

        ''' <summary>
        ''' Sort key texts for indexes 1 to 3; they must match the literal cases in GetData,
        ''' MakeGokeiSQL and SetOtherValue, and an empty text means no key.
        ''' </summary>
        Public Key() As String

        ''' <summary>
        ''' Initialize sets indexes 0 and 1 to True and 2 and 3 to False; SaveUserJoken stores all
        ''' four.
        ''' </summary>
        Public GokeiOn() As Boolean

        Public SyukeiGokei As Boolean
        ''' <summary>
        ''' LineCount
        ''' </summary>
        ''' <remarks>1:1行形式　2:2行形式</remarks>
        Public LineCount As Integer
        Public MeisaiLoss As Boolean
        Public MeisaiKei As Boolean

        ''' <summary>
        ''' With both set, as Initialize leaves them, MakeJokenSQL adds no JYU_RELAY_FL filter.
        ''' </summary>
        Public JyuRelay_Ari As Boolean
        Public JyuRelay_Nasi As Boolean
        Public ZeiKomi As Boolean
        ''' <summary>
        ''' Both clear, as Initialize leaves them, still filters to HIN_SYU_BNR below 101; every
        ''' preset in SetDefaultJoken sets both, which removes the filter.
        ''' </summary>
        Public Rental As Boolean
        Public Hanbai As Boolean

        ''' <summary>
        ''' Display columns for the first and second output row, positioned by AddHyoji; they are
        ''' saved as comma-separated IDs and rebuilt through MakeCellDef.
        ''' </summary>
        Public Hyoji_1 As List(Of CellDef)
        Public Hyoji_2 As List(Of CellDef)

        ''' <summary>
        ''' The defaults keep codes 10 and 1 and leave out 0.
        ''' </summary>
        Public MitStateKari As Boolean
        Public MitStateMitumori As Boolean
        Public MitStateSittyu As Boolean
        Public MitNoFr As String
        Public MitNoTo As String
        Public JigyouCd As String
        Public BukaCd As String
        Public TanCd As String
        Public TokskCdFr As String
        Public TokskCdTo As String
        Public GenbaNm_Like As String
        Public HaitKbn As String
        Public HenkKbn As String
        Public Gotantou_Like As String
        Public TokskTno_Like As String
        Public Kenmei_Like As String
        Public Tekiyou_Like As String
        Public Memo_Like As String
        Public TorihikiNm_Like As String
        Public YukokigenNm_Like As String
        Public InpmanCd As String
        Public ChgYmdFr As String
        Public ChgYmdTo As String
        Public DenkuCd As String
        Public SoukoCd As String
        Public HinCdFr As String
        Public HinCdTo As String
        Public Hinmei_Like As String
        Public HinNm2_Like As String
        Public HinSyuCd1 As String
        Public HinSyuCd2 As String
        Public HinSyuCd3 As String
        Public SurFr As String
        Public SurTo As String
        Public HenkYmdFr As String
        Public HenkYmdTo As String
        Public HosyonisuFr As String
        Public HosyonisuTo As String
        Public TankaFr As String
        Public TankaTo As String
        Public KinFr As String
        Public KinTo As String
        Public SirskCd As String
        Public Bikou_Like As String
        Public Mark As String
        Public TokskKbn1 As String
        Public TokskKbn2 As String
        Public TokskKbn3 As String
        Public TokskKbn4 As String
        Public TokskKbn5 As String
        Public TokskBnrCd As String
        Public TokskSime As String
        Public TokJigyouCd As String
        Public TokBukaCd As String
        Public TokTanCd As String
        ''' <summary>
        ''' All three are set by default, so there is no HOSYO_SEIQ_FL filter until one is cleared.
        ''' </summary>
        Public NyukojiChk As Boolean
        Public SyukkojiChk As Boolean
        Public MukouCk As Boolean
        Public HinKbn1 As String
        Public HinKbn2 As String
        Public HinKbn3 As String
        Public HinKbn4 As String
        Public HinKbn5 As String
        Public HinBnrCd1 As String
        Public HinBnrCd2 As String
        Public HinBnrCd3 As String
        Public KaiPage As Boolean
        Public DesignSheetNm As String

        ''' <summary>
        ''' Resets every field; an empty string means an unused filter to MakeJokenSQL, and ReDim
        ''' with bound 3 gives four elements so indexes 1 to 3 are usable.
        ''' </summary>
        Public Sub Initialize()
            DenYmdFr = ""
            DenYmdTo = ""
            StartYmdFr = ""
            StartYmdTo = ""
            HaitYmdFr = ""
            HaitYmdTo = ""

            ReDim ColNm_Key(3)
            ColNm_Key(0) = ""
            ColNm_Key(1) = ""
            ColNm_Key(2) = ""
            ColNm_Key(3) = ""

            ReDim ColNm_KeyRm(3)
            ColNm_KeyRm(0) = ""
            ColNm_KeyRm(1) = ""
            ColNm_KeyRm(2) = ""
            ColNm_KeyRm(3) = ""

            ' New Boolean elements default to False.
            ReDim ColNm_KeyIsDate(3)

            JokenNm = ""

            ReDim Key(3)
            Key(0) = ""
            Key(1) = ""
            Key(2) = ""
            Key(3) = ""

            ReDim GokeiOn(3)
            GokeiOn(0) = True
            GokeiOn(1) = True
            GokeiOn(2) = False
            GokeiOn(3) = False

            SyukeiGokei = False
            ' LineCount defaults to 2, the two-row layout.
            LineCount = 2
            MeisaiLoss = False
            MeisaiKei = False

            JyuRelay_Ari = True
            JyuRelay_Nasi = True
            ZeiKomi = False
            Rental = False
            Hanbai = False

            ' New lists replace the old ones, so display items from an earlier setting do not
            ' carry over.
            Hyoji_1 = New List(Of CellDef)
            Hyoji_2 = New List(Of CellDef)

            MitStateKari = True
            MitStateMitumori = True
            MitStateSittyu = False
            MitNoFr = ""
            MitNoTo = ""
            JigyouCd = ""
            BukaCd = ""
            TanCd = ""
            TokskCdFr = ""
            TokskCdTo = ""
            GenbaNm_Like = ""
            HaitKbn = ""
            HenkKbn = ""
            Gotantou_Like = ""
            TokskTno_Like = ""
            Kenmei_Like = ""
            Tekiyou_Like = ""
            Memo_Like = ""
            TorihikiNm_Like = ""
            YukokigenNm_Like = ""
            InpmanCd = ""
            ChgYmdFr = ""
            ChgYmdTo = ""
            DenkuCd = ""
            SoukoCd = ""
            HinCdFr = ""
            HinCdTo = ""
            Hinmei_Like = ""
            HinNm2_Like = ""
            HinSyuCd1 = ""
            HinSyuCd2 = ""
            HinSyuCd3 = ""
            SurFr = ""
            SurTo = ""
            HenkYmdFr = ""
            HenkYmdTo = ""
            HosyonisuFr = ""
            HosyonisuTo = ""
            TankaFr = ""
            TankaTo = ""
            KinFr = ""
            KinTo = ""
            SirskCd = ""
            Bikou_Like = ""
            Mark = ""
            TokskKbn1 = ""
            TokskKbn2 = ""
            TokskKbn3 = ""
            TokskKbn4 = ""
            TokskKbn5 = ""
            TokskBnrCd = ""
            TokskSime = ""
            TokJigyouCd = ""
            TokBukaCd = ""
            TokTanCd = ""
            NyukojiChk = True
            SyukkojiChk = True
            MukouCk = True
            HinKbn1 = ""
            HinKbn2 = ""
            HinKbn3 = ""
            HinKbn4 = ""
            HinKbn5 = ""
            HinBnrCd1 = ""
            HinBnrCd2 = ""
            HinBnrCd3 = ""
            KaiPage = False
            DesignSheetNm = ""

        End Sub

        ''' <summary>
        ''' Appends a display column and fixes its position: X is the column index, the list's count
        ''' before adding, and Y is the row, 1 for Hyoji_2 and 0 for any other number. The third
        ''' item added to row 1 gets (2, 0). CellDef is a structure passed by value, so the position
        ''' is set on this copy, which is the one stored.
        ''' </summary>
        Public Sub AddHyoji(PI_hyojiNo As Integer, PI_cellDef As CellDef)
            If PI_hyojiNo = 2 Then
                PI_cellDef.pt.X = Hyoji_2.Count
                PI_cellDef.pt.Y = 1
                Hyoji_2.Add(PI_cellDef)
            Else
                PI_cellDef.pt.X = Hyoji_1.Count
                PI_cellDef.pt.Y = 0
                Hyoji_1.Add(PI_cellDef)
            End If
        End Sub

    End Structure

#End Region

#Region "見積明細表ユーザー条件処理"

    ''' <summary>
    ''' Saves the settings in PI_Joken under the name PI_JokenNm. GetJokenNo finds the slot number;
    ''' a result of 15 makes GetNewJokenNo allocate one. Each field becomes one C15_UNYO row keyed
    ''' Joken&lt;n&gt;_&lt;field&gt;, built from three lists that must stay aligned: each block adds
    ''' one field key, one item label and one value. Each row is updated first and inserted when the
    ''' update did not touch exactly one row. Returns 0 on success and -255 with PO_ErrMsg
    ''' otherwise.
    ''' </summary>
    Public Function SaveUserJoken(ByRef PI_JokenNm As String,
                                  ByRef PI_Joken As Joken, ByRef PO_ErrMsg As String) As Integer
        Const THIS_METHOD_NAME As String = "SaveUserJoken"

        Dim intRead As Integer
        SaveUserJoken = -255
        Dim strSQL As New Text.StringBuilder
        Dim comErr As Com01Def.Com01Err
        Dim lngRecCount As Integer
        Dim ds As DataSet = Nothing
        Dim lstKomokuName As New List(Of String)      '項目名
        Dim lstField As New List(Of String)           'フィールド名
        Dim lstVal As New List(Of String)             '登録する値
        Dim sbVal As String
        Dim JokenNo As Integer = 0

        Try

            intRead = GetJokenNo(PI_JokenNm, JokenNo, PO_ErrMsg)
            If intRead < 0 Then Exit Function

            ' Any negative result from GetJokenNo or GetNewJokenNo ends the save before anything
            ' is locked or written.
            If intRead = 15 Then
                intRead = GetNewJokenNo(JokenNo, PO_ErrMsg)
                If intRead < 0 Then Exit Function
            End If

            ' Slot number 3, for example, gives keys such as Joken3_Key1 and Joken3_ZeiKomi.
            Dim strHead As String = "Joken" & JokenNo & "_"

            'トラン処理中 更新レコードをロックし、プライマリ検索を行う
            'データの更新と新規追加はロックが加わる
            strSQL.AppendLine("SELECT * FROM C15_UNYO WITH (UPDLOCK) WHERE ")
            ' The rows read here are disposed right away; the query is issued for its UPDLOCK
            ' hint, and a failure stops the save before any row is written.
            strSQL.AppendLine(" TAN_CD = '' AND ")
            strSQL.AppendLine(" PG_ID = 'LU03' AND ")
            strSQL.AppendLine(" KAISYA_CD = '" & gstrKaiCd & "' ")
            ds = New DataSet
            comErr = gcnnMain.ExecuteAdapter(strSQL.ToString, ds, "")

            If comErr < 0 Then
                PO_ErrMsg = "運用設定マスタのロックに失敗しました。"
                Exit Function
            End If

            ds.Dispose()
            ds = Nothing


            lstField.Add(strHead & "JokenNm")
            lstKomokuName.Add("条件名")
            lstVal.Add(PI_Joken.JokenNm)

            ' Key is saved for indexes 1 to Length − 1, which is 1 to 3 after Initialize; index 0
            ' is not stored. GokeiOn below is saved from index 0.
            For i As Integer = 1 To PI_Joken.Key.Length - 1
                lstField.Add(strHead & "Key" & i)
                lstKomokuName.Add("並べ替え順" & i)
                lstVal.Add(PI_Joken.Key(i))
            Next

            For i As Integer = 0 To PI_Joken.GokeiOn.Length - 1
                lstField.Add(strHead & "GokeiOn" & i)
                lstKomokuName.Add("合計行表示" & i)
                If PI_Joken.GokeiOn(i) Then
                    lstVal.Add("1")
                Else
                    lstVal.Add("0")
                End If
            Next

            lstField.Add(strHead & "SyukeiGokei")
            lstKomokuName.Add("集計タイプ")
            ' Booleans are stored as 1 or 0; SetUserJoken reads only 1 as True.
            If PI_Joken.SyukeiGokei Then
                lstVal.Add("1")
            Else
                lstVal.Add("0")
            End If

            lstField.Add(strHead & "LineCount")
            lstKomokuName.Add("出力形式")
            lstVal.Add(PI_Joken.LineCount.ToString)

            lstField.Add(strHead & "MeisaiLoss")
            lstKomokuName.Add("失注行表示")
            If PI_Joken.MeisaiLoss Then
                lstVal.Add("1")
            Else
                lstVal.Add("0")
            End If

            lstField.Add(strHead & "MeisaiKei")
            lstKomokuName.Add("小計中計行表示")
            If PI_Joken.MeisaiKei Then
                lstVal.Add("1")
            Else
                lstVal.Add("0")
            End If

            lstField.Add(strHead & "JyuRelay_Ari")
            lstKomokuName.Add("受注リレー　あり")
            If PI_Joken.JyuRelay_Ari Then
                lstVal.Add("1")
            Else
                lstVal.Add("0")
            End If

            lstField.Add(strHead & "JyuRelay_Nasi")
            lstKomokuName.Add("受注リレー　なし")
            If PI_Joken.JyuRelay_Nasi Then
                lstVal.Add("1")
            Else
                lstVal.Add("0")
            End If

            lstField.Add(strHead & "ZeiKomi")
            lstKomokuName.Add("税込み")
            If PI_Joken.ZeiKomi Then
                lstVal.Add("1")
            Else
                lstVal.Add("0")
            End If

            ' ReadKihon is stored as a constant 1 and has no matching field in Joken.
            lstField.Add(strHead & "ReadKihon")
            lstKomokuName.Add("取得　基本料")
            lstVal.Add("1")


            lstField.Add(strHead & "Rental")
            lstKomokuName.Add("取得　レンタル品")
            If PI_Joken.Rental Then
                lstVal.Add("1")
            Else
                lstVal.Add("0")
            End If


            lstField.Add(strHead & "Hanbai")
            lstKomokuName.Add("取得　販売品")
            If PI_Joken.Hanbai Then
                lstVal.Add("1")
            Else
                lstVal.Add("0")
            End If

            lstField.Add(strHead & "Hyoji_1")
            lstKomokuName.Add("表示項目１行目")
            ' Display items are stored as their IDs, each followed by a comma; SetUserJoken drops
            ' the empty piece after the last comma. Labels and widths are not stored because
            ' MakeCellDef recreates them from the ID, and an ID containing a comma would split
            ' into two on load.
            Dim sb As String = ""
            For i As Integer = 0 To PI_Joken.Hyoji_1.Count - 1
                sb &= PI_Joken.Hyoji_1.Item(i).ID & ","
            Next
            lstVal.Add(sb)

            lstField.Add(strHead & "Hyoji_2")
            lstKomokuName.Add("表示項目２行目")
            Dim sb2 As String = ""
            For i As Integer = 0 To PI_Joken.Hyoji_2.Count - 1
                sb2 &= PI_Joken.Hyoji_2.Item(i).ID & ","
            Next
            lstVal.Add(sb2)


            lstField.Add(strHead & "MitStateKari")
            lstKomokuName.Add("状況_仮見積")
            If PI_Joken.MitStateKari Then
                lstVal.Add("1")
            Else
                lstVal.Add("0")
            End If

            lstField.Add(strHead & "MitStateMitumori")
            lstKomokuName.Add("状況_見積")
            If PI_Joken.MitStateMitumori Then
                lstVal.Add("1")
            Else
                lstVal.Add("0")
            End If

            lstField.Add(strHead & "MitStateSittyu")
            lstKomokuName.Add("状況_失注")
            If PI_Joken.MitStateSittyu Then
                lstVal.Add("1")
            Else
                lstVal.Add("0")
            End If

            lstField.Add(strHead & "MitNoFr")
            lstKomokuName.Add("見積NoFrom")
            lstVal.Add(PI_Joken.MitNoFr)

            lstField.Add(strHead & "MitNoTo")
            lstKomokuName.Add("見積NoTo")
            lstVal.Add(PI_Joken.MitNoTo)

            lstField.Add(strHead & "JigyouCd")
            lstKomokuName.Add("事業所")
            lstVal.Add(PI_Joken.JigyouCd)

            lstField.Add(strHead & "BukaCd")
            lstKomokuName.Add("部課")
            lstVal.Add(PI_Joken.BukaCd)

            lstField.Add(strHead & "TanCd")
            lstKomokuName.Add("担当者")
            lstVal.Add(PI_Joken.TanCd)

            lstField.Add(strHead & "TokskCdFr")
            lstKomokuName.Add("得意先From")
            lstVal.Add(PI_Joken.TokskCdFr)

            lstField.Add(strHead & "TokskCdTo")
            lstKomokuName.Add("得意先To")
            lstVal.Add(PI_Joken.TokskCdTo)

            lstField.Add(strHead & "GenbaNm_Like")
            lstKomokuName.Add("現場名")
            lstVal.Add(PI_Joken.GenbaNm_Like)

            lstField.Add(strHead & "HaitKbn")
            lstKomokuName.Add("配達区分コード")
            lstVal.Add(PI_Joken.HaitKbn)

            lstField.Add(strHead & "HenkKbn")
            lstKomokuName.Add("返却区分コード")
            lstVal.Add(PI_Joken.HenkKbn)

            lstField.Add(strHead & "Gotantou_Like")
            lstKomokuName.Add("先方担当者")
            lstVal.Add(PI_Joken.Gotantou_Like)

            lstField.Add(strHead & "TokskTno_Like")
            lstKomokuName.Add("先方注文No")
            lstVal.Add(PI_Joken.TokskTno_Like)

            lstField.Add(strHead & "Kenmei_Like")
            lstKomokuName.Add("件名")
            lstVal.Add(PI_Joken.Kenmei_Like)

            lstField.Add(strHead & "Tekiyou_Like")
            lstKomokuName.Add("摘要")
            lstVal.Add(PI_Joken.Tekiyou_Like)

            lstField.Add(strHead & "Memo_Like")
            lstKomokuName.Add("メモ")
            lstVal.Add(PI_Joken.Memo_Like)

            lstField.Add(strHead & "TorihikiNm_Like")
            lstKomokuName.Add("取引方法")
            lstVal.Add(PI_Joken.TorihikiNm_Like)

            lstField.Add(strHead & "YukokigenNm_Like")
            lstKomokuName.Add("有効期限")
            lstVal.Add(PI_Joken.YukokigenNm_Like)

            lstField.Add(strHead & "InpmanCd")
            lstKomokuName.Add("入力者")
            lstVal.Add(PI_Joken.InpmanCd)

            lstField.Add(strHead & "ChgYmdFr")
            lstKomokuName.Add("更新日From")
            lstVal.Add(PI_Joken.ChgYmdFr)

            lstField.Add(strHead & "ChgYmdTo")
            lstKomokuName.Add("更新日To")
            lstVal.Add(PI_Joken.ChgYmdTo)

            lstField.Add(strHead & "NyukojiChk")
            lstKomokuName.Add("保証請求区分_入庫時")
            If PI_Joken.NyukojiChk Then
                lstVal.Add("1")
            Else
                lstVal.Add("0")
            End If

            lstField.Add(strHead & "SyukkojiChk")
            lstKomokuName.Add("保証請求区分_出庫時")
            If PI_Joken.SyukkojiChk Then
                lstVal.Add("1")
            Else
                lstVal.Add("0")
            End If

            lstField.Add(strHead & "MukouCk")
            lstKomokuName.Add("保証請求区分_無効")
            If PI_Joken.MukouCk Then
                lstVal.Add("1")
            Else
                lstVal.Add("0")
            End If

            lstField.Add(strHead & "DenkuCd")
            lstKomokuName.Add("伝区")
            lstVal.Add(PI_Joken.DenkuCd)

            lstField.Add(strHead & "SoukoCd")
            lstKomokuName.Add("倉庫")
            lstVal.Add(PI_Joken.SoukoCd)

            lstField.Add(strHead & "HinCdFr")
            lstKomokuName.Add("商品From")
            lstVal.Add(PI_Joken.HinCdFr)

            lstField.Add(strHead & "HinCdTo")
            lstKomokuName.Add("商品To")
            lstVal.Add(PI_Joken.HinCdTo)

            lstField.Add(strHead & "Hinmei_Like")
            lstKomokuName.Add("品名")
            lstVal.Add(PI_Joken.Hinmei_Like)

            lstField.Add(strHead & "HinNm2_Like")
            lstKomokuName.Add("規格・型番")
            lstVal.Add(PI_Joken.HinNm2_Like)

            lstField.Add(strHead & "HinSyuCd1")
            lstKomokuName.Add("商品種別1")
            lstVal.Add(PI_Joken.HinSyuCd1)

            lstField.Add(strHead & "HinSyuCd2")
            lstKomokuName.Add("商品種別2")
            lstVal.Add(PI_Joken.HinSyuCd2)

            lstField.Add(strHead & "HinSyuCd3")
            lstKomokuName.Add("商品種別3")
            lstVal.Add(PI_Joken.HinSyuCd3)

            lstField.Add(strHead & "SurFr")
            lstKomokuName.Add("数量From")
            lstVal.Add(PI_Joken.SurFr)

            lstField.Add(strHead & "SurTo")
            lstKomokuName.Add("数量To")
            lstVal.Add(PI_Joken.SurTo)

            lstField.Add(strHead & "HenkYmdFr")
            lstKomokuName.Add("返却予定日From")
            lstVal.Add(PI_Joken.HenkYmdFr)

            lstField.Add(strHead & "HenkYmdTo")
            lstKomokuName.Add("返却予定日To")
            lstVal.Add(PI_Joken.HenkYmdTo)

            lstField.Add(strHead & "HosyonisuFr")
            lstKomokuName.Add("保証日数From")
            lstVal.Add(PI_Joken.HosyonisuFr)

            lstField.Add(strHead & "HosyonisuTo")
            lstKomokuName.Add("保証日数To")
            lstVal.Add(PI_Joken.HosyonisuTo)

            lstField.Add(strHead & "TankaFr")
            lstKomokuName.Add("単価From")
            lstVal.Add(PI_Joken.TankaFr)

            lstField.Add(strHead & "TankaTo")
            lstKomokuName.Add("単価To")
            lstVal.Add(PI_Joken.TankaTo)

            lstField.Add(strHead & "KinFr")
            lstKomokuName.Add("金額From")
            lstVal.Add(PI_Joken.KinFr)

            lstField.Add(strHead & "KinTo")
            lstKomokuName.Add("金額To")
            lstVal.Add(PI_Joken.KinTo)

            lstField.Add(strHead & "SirskCd")
            lstKomokuName.Add("仕入先")
            lstVal.Add(PI_Joken.SirskCd)

            lstField.Add(strHead & "Bikou_Like")
            lstKomokuName.Add("備考")
            lstVal.Add(PI_Joken.Bikou_Like)

            lstField.Add(strHead & "Mark")
            lstKomokuName.Add("マーク")
            lstVal.Add(PI_Joken.Mark)

            lstField.Add(strHead & "TokskKbn1")
            lstKomokuName.Add("得意先区分１")
            lstVal.Add(PI_Joken.TokskKbn1)

            lstField.Add(strHead & "TokskKbn2")
            lstKomokuName.Add("得意先区分２")
            lstVal.Add(PI_Joken.TokskKbn2)

            lstField.Add(strHead & "TokskKbn3")
            lstKomokuName.Add("得意先区分３")
            lstVal.Add(PI_Joken.TokskKbn3)

            lstField.Add(strHead & "TokskKbn4")
            lstKomokuName.Add("得意先区分４")
            lstVal.Add(PI_Joken.TokskKbn4)

            lstField.Add(strHead & "TokskKbn5")
            lstKomokuName.Add("得意先区分５")
            lstVal.Add(PI_Joken.TokskKbn5)

            lstField.Add(strHead & "TokskBnrCd")
            lstKomokuName.Add("得意先分類")
            lstVal.Add(PI_Joken.TokskBnrCd)

            lstField.Add(strHead & "TokskSime")
            lstKomokuName.Add("得意先締日")
            lstVal.Add(PI_Joken.TokskSime)

            lstField.Add(strHead & "TokJigyouCd")
            lstKomokuName.Add("得意先事業所")
            lstVal.Add(PI_Joken.TokJigyouCd)

            lstField.Add(strHead & "TokBukaCd")
            lstKomokuName.Add("得意先部課")
            lstVal.Add(PI_Joken.TokBukaCd)

            lstField.Add(strHead & "TokTanCd")
            lstKomokuName.Add("得意先担当者")
            lstVal.Add(PI_Joken.TokTanCd)

            lstField.Add(strHead & "HinKbn1")
            lstKomokuName.Add("商品区分１")
            lstVal.Add(PI_Joken.HinKbn1)

            lstField.Add(strHead & "HinKbn2")
            lstKomokuName.Add("商品区分２")
            lstVal.Add(PI_Joken.HinKbn2)

            lstField.Add(strHead & "HinKbn3")
            lstKomokuName.Add("商品区分３")
            lstVal.Add(PI_Joken.HinKbn3)

            lstField.Add(strHead & "HinKbn4")
            lstKomokuName.Add("商品区分４")
            lstVal.Add(PI_Joken.HinKbn4)

            lstField.Add(strHead & "HinKbn5")
            lstKomokuName.Add("商品区分５")
            lstVal.Add(PI_Joken.HinKbn5)

            lstField.Add(strHead & "HinBnrCd1")
            lstKomokuName.Add("商品分類１")
            lstVal.Add(PI_Joken.HinBnrCd1)

            lstField.Add(strHead & "HinBnrCd2")
            lstKomokuName.Add("商品分類２")
            lstVal.Add(PI_Joken.HinBnrCd2)

            lstField.Add(strHead & "HinBnrCd3")
            lstKomokuName.Add("商品分類３")
            lstVal.Add(PI_Joken.HinBnrCd3)

            lstField.Add(strHead & "KaiPage")
            lstKomokuName.Add("並べ替え1改ﾍﾟｰｼﾞ")
            If PI_Joken.KaiPage Then
                lstVal.Add("1")
            Else
                lstVal.Add("0")
            End If

            lstField.Add(strHead & "DesignSheetNm")
            lstKomokuName.Add("デザインシート名")
            lstVal.Add(PI_Joken.DesignSheetNm)


            '条件の保存
            For i As Integer = 0 To lstField.Count - 1
                ' The builder is reused, so it is emptied before each statement.
                strSQL.Length = 0

                strSQL.AppendLine("UPDATE C15_UNYO SET ")
                strSQL.AppendLine(" KEY_NM = '" & SqlStr(lstKomokuName(i)) & "', ")
                strSQL.AppendLine(" UNYO_VAL = '" & SqlStr(lstVal(i)) & "', ")
                ' The timestamp is the server time from GetSvrTime.
                strSQL.AppendLine(" MNT_YMD = '" & gcnnMain.GetSvrTime(False) & "',")
                strSQL.AppendLine(" INPMAN = '" & gstrInpMan & "', ")
                ' CNTER is incremented on each update of the row.
                strSQL.AppendLine(" CNTER = CNTER+1 ")

                strSQL.AppendLine("WHERE ")
                strSQL.AppendLine(" UNYO_KEY = '" & SqlStr(lstField(i)) & "' AND ")
                strSQL.AppendLine(" TAN_CD = '' AND ")
                strSQL.AppendLine(" PG_ID = 'LU03' AND ")
                strSQL.AppendLine(" KAISYA_CD = '" & gstrKaiCd & "' ")

                comErr = gcnnMain.RunSql(strSQL.ToString, lngRecCount)

                ' An update that ran but did not touch exactly one row leads to an insert of the
                ' same key, label and value. If the update itself failed, the insert is skipped
                ' and the check further down reports it.
                If comErr = Com01Def.Com01Err.Ok And Not (lngRecCount = 1) Then
                    strSQL.Length = 0
                    strSQL.AppendLine("INSERT INTO C15_UNYO ")
                    strSQL.AppendLine("(")
                    strSQL.AppendLine(" KAISYA_CD, PG_ID, ")
                    strSQL.AppendLine(" UNYO_KEY, ")
                    strSQL.AppendLine(" KEY_NM, ")
                    strSQL.AppendLine(" UNYO_VAL, ")
                    strSQL.AppendLine(" TRK_YMD, ")
                    strSQL.AppendLine(" MNT_YMD, ")
                    strSQL.AppendLine(" INPMAN ")
                    strSQL.AppendLine(") VALUES ( ")
                    strSQL.AppendLine("'" & gstrKaiCd & "', 'LU03', ")
                    strSQL.AppendLine("'" & SqlStr(lstField(i)) & "', ")
                    strSQL.AppendLine("'" & SqlStr(lstKomokuName(i)) & "', ")
                    strSQL.AppendLine("'" & SqlStr(lstVal(i)) & "', ")
                    ' On insert both TRK_YMD and MNT_YMD get the server time.
                    strSQL.AppendLine(" '" & gcnnMain.GetSvrTime(False) & "',")
                    strSQL.AppendLine(" '" & gcnnMain.GetSvrTime(False) & "',")
                    strSQL.AppendLine("'" & gstrInpMan & "' ")
                    strSQL.AppendLine(")")

                    comErr = gcnnMain.RunSql(strSQL.ToString)


                    If comErr <> 0 Then
                        PO_ErrMsg = "運用設定マスタの追加に失敗しました。"
                        Exit Function

                    Else
                        ' Continue For skips the update check below, because comErr now holds the
                        ' insert result.
                        Continue For
                    End If

                End If

                ' A non-zero result from the update stops the save with an update error.
                If comErr <> 0 Then
                    PO_ErrMsg = "運用設定マスタの更新に失敗しました。"
                    Exit Function
                End If

            Next

            Return 0

        Catch ex As Exception
            Dim st As New StackTrace()
            Dim sf As StackFrame = st.GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & sf.GetMethod.ReflectedType.ToString & vbCrLf & sf.GetMethod.Name
            Exit Function
        Finally

        End Try


    End Function

    ''' <summary>
    ''' Loads the saved setting named PI_JokenNm into m_Joken. GetJokenNo resolves the slot number
    ''' and ReadUserJoken reads that slot's rows into ds. After a reset, each stored key that is
    ''' present overwrites its field, so a key missing from the store keeps its Initialize default.
    ''' Returns 0 on success, 15 when no stored rows are read, and -255 with PO_ErrMsg on failure.
    ''' </summary>
    Public Function SetUserJoken(PI_JokenNm As String, ByRef PO_ErrMsg As String) As Integer
        Const THIS_METHOD_NAME As String = "SetUserJoken"

        Dim JokenNo As Integer = 0
        Dim intRead As Integer
        Dim ds As DataSet = Nothing
        Dim strHead As String


        Dim dt As DataTable
        Dim dr As DataRow

        SetUserJoken = -255

        Try
            PO_ErrMsg = ""

            intRead = GetJokenNo(PI_JokenNm, JokenNo, PO_ErrMsg)
            If intRead < 0 Then Exit Function
            ' Here 15 from GetJokenNo is reported as a deleted setting, whereas SaveUserJoken
            ' allocates a new slot for the same result.
            If intRead = 15 Then
                PO_ErrMsg = "指定した条件は削除されています"
                Exit Function
            End If

            strHead = "Joken" & JokenNo & "_"

            ds = New DataSet
            intRead = ReadUserJoken(strHead, ds, PO_ErrMsg)
            If intRead < 0 Then Exit Function

            ' ReadUserJoken's 15 resets m_Joken to defaults and passes 15 to the caller instead of
            ' 0.
            If intRead = 15 Then
                m_Joken.Initialize()
                Return 15
            End If

            dt = ds.Tables(0)
            ' Making UNYO_KEY the primary key lets Rows.Find look keys up directly; duplicate keys
            ' in the result would make this throw into the Catch.
            dt.PrimaryKey = {dt.Columns("UNYO_KEY")}

            With m_Joken
                ' Initialize runs before the overlay so fields absent from the store, and the
                ' display lists, start from defaults.
                .Initialize()
                dr = dt.Rows.Find(strHead & "JokenNm")
                ' String fields take UNYO_VAL by implicit conversion; a DBNull there would throw
                ' InvalidCastException and end in the Catch.
                If Not dr Is Nothing Then .JokenNm = dr("UNYO_VAL")


                ' Key is restored for the same indexes SaveUserJoken wrote, 1 to 3.
                For i As Integer = 1 To .Key.Length - 1
                    dr = dt.Rows.Find(strHead & "Key" & i)
                    If Not dr Is Nothing Then .Key(i) = dr("UNYO_VAL")
                Next

                For i As Integer = 0 To .GokeiOn.Length - 1
                    dr = dt.Rows.Find(strHead & "GokeiOn" & i)
                    If Not dr Is Nothing Then
                        If CStr(dr("UNYO_VAL")) = "1" Then
                            .GokeiOn(i) = True
                        Else
                            .GokeiOn(i) = False
                        End If
                    End If
                Next

                dr = dt.Rows.Find(strHead & "SyukeiGokei")
                If Not dr Is Nothing Then
                    If CStr(dr("UNYO_VAL")) = "1" Then
                        .SyukeiGokei = True
                    Else
                        .SyukeiGokei = False
                    End If
                End If

                dr = dt.Rows.Find(strHead & "LineCount")
                If Not dr Is Nothing Then
                    ' LineCount is converted from text implicitly; a non-numeric value throws.
                    .LineCount = dr("UNYO_VAL")
                End If


                dr = dt.Rows.Find(strHead & "MeisaiLoss")
                If Not dr Is Nothing Then
                    If CStr(dr("UNYO_VAL")) = "1" Then
                        .MeisaiLoss = True
                    Else
                        .MeisaiLoss = False
                    End If
                End If


                dr = dt.Rows.Find(strHead & "MeisaiKei")
                If Not dr Is Nothing Then
                    If CStr(dr("UNYO_VAL")) = "1" Then
                        .MeisaiKei = True
                    Else
                        .MeisaiKei = False
                    End If
                End If

                dr = dt.Rows.Find(strHead & "JyuRelay_Ari")
                If Not dr Is Nothing Then
                    If CStr(dr("UNYO_VAL")) = "1" Then
                        .JyuRelay_Ari = True
                    Else
                        .JyuRelay_Ari = False
                    End If
                End If

                dr = dt.Rows.Find(strHead & "JyuRelay_Nasi")
                If Not dr Is Nothing Then
                    If CStr(dr("UNYO_VAL")) = "1" Then
                        .JyuRelay_Nasi = True
                    Else
                        .JyuRelay_Nasi = False
                    End If
                End If

                dr = dt.Rows.Find(strHead & "ZeiKomi")
                If Not dr Is Nothing Then
                    If CStr(dr("UNYO_VAL")) = "1" Then
                        .ZeiKomi = True
                    Else
                        .ZeiKomi = False
                    End If
                End If

                dr = dt.Rows.Find(strHead & "Rental")
                If Not dr Is Nothing Then
                    If CStr(dr("UNYO_VAL")) = "1" Then
                        .Rental = True
                    Else
                        .Rental = False
                    End If
                End If


                dr = dt.Rows.Find(strHead & "Hanbai")
                If Not dr Is Nothing Then
                    If CStr(dr("UNYO_VAL")) = "1" Then
                        .Hanbai = True
                    Else
                        .Hanbai = False
                    End If
                End If

                dr = dt.Rows.Find(strHead & "Hyoji_1")
                If Not dr Is Nothing Then
                    ' Splits the stored ID list and skips only the final empty piece left by the
                    ' trailing comma; each ID goes through MakeCellDef and AddHyoji, so positions
                    ' are renumbered from zero in stored order. An empty piece in the middle
                    ' becomes a blank spacer column.
                    Dim tmp() As String = CStr(dr("UNYO_VAL")).Split({","}, StringSplitOptions.None)
                    For i As Integer = 0 To tmp.Length - 1
                        If i = tmp.Length - 1 And tmp(i) = "" Then Exit For
                        .AddHyoji(1, MakeCellDef(tmp(i)))
                    Next
                End If
                dr = dt.Rows.Find(strHead & "Hyoji_2")
                If Not dr Is Nothing Then
                    Dim tmp() As String = CStr(dr("UNYO_VAL")).Split({","}, StringSplitOptions.None)
                    For i As Integer = 0 To tmp.Length - 1
                        If i = tmp.Length - 1 And tmp(i) = "" Then Exit For
                        .AddHyoji(2, MakeCellDef(tmp(i)))
                    Next
                End If

                dr = dt.Rows.Find(strHead & "MitStateKari")
                If Not dr Is Nothing Then
                    If CStr(dr("UNYO_VAL")) = "1" Then
                        .MitStateKari = True
                    Else
                        .MitStateKari = False
                    End If
                End If

                dr = dt.Rows.Find(strHead & "MitStateMitumori")
                If Not dr Is Nothing Then
                    If CStr(dr("UNYO_VAL")) = "1" Then
                        .MitStateMitumori = True
                    Else
                        .MitStateMitumori = False
                    End If
                End If

                dr = dt.Rows.Find(strHead & "MitStateSittyu")
                If Not dr Is Nothing Then
                    If CStr(dr("UNYO_VAL")) = "1" Then
                        .MitStateSittyu = True
                    Else
                        .MitStateSittyu = False
                    End If
                End If

                dr = dt.Rows.Find(strHead & "MitNoFr")
                If Not dr Is Nothing Then
                    .MitNoFr = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(strHead & "MitNoTo")
                If Not dr Is Nothing Then
                    .MitNoTo = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(strHead & "JigyouCd")
                If Not dr Is Nothing Then
                    .JigyouCd = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(strHead & "BukaCd")
                If Not dr Is Nothing Then
                    .BukaCd = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(strHead & "TanCd")
                If Not dr Is Nothing Then
                    .TanCd = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(strHead & "TokskCdFr")
                If Not dr Is Nothing Then
                    .TokskCdFr = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(strHead & "TokskCdTo")
                If Not dr Is Nothing Then
                    .TokskCdTo = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(strHead & "GenbaNm_Like")
                If Not dr Is Nothing Then
                    .GenbaNm_Like = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(strHead & "HaitKbn")
                If Not dr Is Nothing Then
                    .HaitKbn = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(strHead & "HenkKbn")
                If Not dr Is Nothing Then
                    .HenkKbn = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(strHead & "Gotantou_Like")
                If Not dr Is Nothing Then
                    .Gotantou_Like = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(strHead & "TokskTno_Like")
                If Not dr Is Nothing Then
                    .TokskTno_Like = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(strHead & "Kenmei_Like")
                If Not dr Is Nothing Then
                    .Kenmei_Like = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(strHead & "Tekiyou_Like")
                If Not dr Is Nothing Then
                    .Tekiyou_Like = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(strHead & "Memo_Like")
                If Not dr Is Nothing Then
                    .Memo_Like = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(strHead & "TorihikiNm_Like")
                If Not dr Is Nothing Then
                    .TorihikiNm_Like = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(strHead & "YukokigenNm_Like")
                If Not dr Is Nothing Then
                    .YukokigenNm_Like = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(strHead & "InpmanCd")
                If Not dr Is Nothing Then
                    .InpmanCd = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(strHead & "ChgYmdFr")
                If Not dr Is Nothing Then
                    .ChgYmdFr = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(strHead & "ChgYmdTo")
                If Not dr Is Nothing Then
                    .ChgYmdTo = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(strHead & "NyukojiChk ")
                If Not dr Is Nothing Then
                    If CStr(dr("UNYO_VAL")) = "1" Then
                        .NyukojiChk = True
                    Else
                        .NyukojiChk = False
                    End If
                End If

                dr = dt.Rows.Find(strHead & "SyukkojiChk ")
                If Not dr Is Nothing Then
                    If CStr(dr("UNYO_VAL")) = "1" Then
                        .SyukkojiChk = True
                    Else
                        .SyukkojiChk = False
                    End If
                End If

                dr = dt.Rows.Find(strHead & "MukouCk ")
                If Not dr Is Nothing Then
                    If CStr(dr("UNYO_VAL")) = "1" Then
                        .MukouCk = True
                    Else
                        .MukouCk = False
                    End If
                End If

                dr = dt.Rows.Find(strHead & "DenkuCd")
                If Not dr Is Nothing Then
                    .DenkuCd = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(strHead & "SoukoCd")
                If Not dr Is Nothing Then
                    .SoukoCd = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(strHead & "HinCdFr")
                If Not dr Is Nothing Then
                    .HinCdFr = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(strHead & "HinCdTo")
                If Not dr Is Nothing Then
                    .HinCdTo = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(strHead & "Hinmei_Like")
                If Not dr Is Nothing Then
                    .Hinmei_Like = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(strHead & "HinNm2_Like")
                If Not dr Is Nothing Then
                    .HinNm2_Like = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(strHead & "HinSyuCd1")
                If Not dr Is Nothing Then
                    .HinSyuCd1 = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(strHead & "HinSyuCd2")
                If Not dr Is Nothing Then
                    .HinSyuCd2 = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(strHead & "HinSyuCd3")
                If Not dr Is Nothing Then
                    .HinSyuCd3 = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(strHead & "SurFr")
                If Not dr Is Nothing Then
                    .SurFr = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(strHead & "SurTo")
                If Not dr Is Nothing Then
                    .SurTo = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(strHead & "HenkYmdFr")
                If Not dr Is Nothing Then
                    .HenkYmdFr = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(strHead & "HenkYmdTo")
                If Not dr Is Nothing Then
                    .HenkYmdTo = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(strHead & "HosyonisuFr")
                If Not dr Is Nothing Then
                    .HosyonisuFr = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(strHead & "HosyonisuTo")
                If Not dr Is Nothing Then
                    .HosyonisuTo = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(strHead & "TankaFr")
                If Not dr Is Nothing Then
                    .TankaFr = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(strHead & "TankaTo")
                If Not dr Is Nothing Then
                    .TankaTo = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(strHead & "KinFr")
                If Not dr Is Nothing Then
                    .KinFr = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(strHead & "KinTo")
                If Not dr Is Nothing Then
                    .KinTo = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(strHead & "SirskCd")
                If Not dr Is Nothing Then
                    .SirskCd = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(strHead & "Bikou_Like")
                If Not dr Is Nothing Then
                    .Bikou_Like = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(strHead & "Mark")
                If Not dr Is Nothing Then
                    .Mark = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(strHead & "TokskKbn1")
                If Not dr Is Nothing Then
                    .TokskKbn1 = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(strHead & "TokskKbn2")
                If Not dr Is Nothing Then
                    .TokskKbn2 = dr("UNYO_VAL")

                End If
                dr = dt.Rows.Find(strHead & "TokskKbn3")
                If Not dr Is Nothing Then
                    .TokskKbn3 = dr("UNYO_VAL")

                End If

                dr = dt.Rows.Find(strHead & "TokskKbn4")
                If Not dr Is Nothing Then
                    .TokskKbn4 = dr("UNYO_VAL")

                End If

                dr = dt.Rows.Find(strHead & "TokskKbn5")
                If Not dr Is Nothing Then
                    .TokskKbn5 = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(strHead & "TokskBnrCd")
                If Not dr Is Nothing Then
                    .TokskBnrCd = dr("UNYO_VAL")

                End If

                dr = dt.Rows.Find(strHead & "TokskSime")
                If Not dr Is Nothing Then
                    .TokskSime = dr("UNYO_VAL")

                End If

                dr = dt.Rows.Find(strHead & "TokJigyouCd")
                If Not dr Is Nothing Then
                    .TokJigyouCd = dr("UNYO_VAL")

                End If

                dr = dt.Rows.Find(strHead & "TokBukaCd")
                If Not dr Is Nothing Then
                    .TokBukaCd = dr("UNYO_VAL")

                End If

                dr = dt.Rows.Find(strHead & "TokTanCd")
                If Not dr Is Nothing Then
                    .TokTanCd = dr("UNYO_VAL")

                End If

                dr = dt.Rows.Find(strHead & "HinKbn1")
                If Not dr Is Nothing Then
                    .HinKbn1 = dr("UNYO_VAL")

                End If

                dr = dt.Rows.Find(strHead & "HinKbn2")
                If Not dr Is Nothing Then
                    .HinKbn2 = dr("UNYO_VAL")

                End If

                dr = dt.Rows.Find(strHead & "HinKbn3")
                If Not dr Is Nothing Then
                    .HinKbn3 = dr("UNYO_VAL")

                End If

                dr = dt.Rows.Find(strHead & "HinKbn4")
                If Not dr Is Nothing Then
                    .HinKbn4 = dr("UNYO_VAL")

                End If

                dr = dt.Rows.Find(strHead & "HinKbn5")
                If Not dr Is Nothing Then
                    .HinKbn5 = dr("UNYO_VAL")

                End If

                dr = dt.Rows.Find(strHead & "HinBnrCd1")
                If Not dr Is Nothing Then
                    .HinBnrCd1 = dr("UNYO_VAL")

                End If

                dr = dt.Rows.Find(strHead & "HinBnrCd2")
                If Not dr Is Nothing Then
                    .HinBnrCd2 = dr("UNYO_VAL")

                End If

                dr = dt.Rows.Find(strHead & "HinBnrCd3")
                If Not dr Is Nothing Then
                    .HinBnrCd3 = dr("UNYO_VAL")

                End If

                dr = dt.Rows.Find(strHead & "KaiPage")
                If Not dr Is Nothing Then
                    If CStr(dr("UNYO_VAL")) = "1" Then
                        .KaiPage = True
                    Else
                        .KaiPage = False
                    End If
                End If

                dr = dt.Rows.Find(strHead & "DesignSheetNm")
                If Not dr Is Nothing Then
                    .DesignSheetNm = dr("UNYO_VAL")
                End If

            End With

            Return 0

        Catch ex As Exception
            Dim st As New StackTrace()
            Dim sf As StackFrame = st.GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & sf.GetMethod.ReflectedType.ToString & vbCrLf & sf.GetMethod.Name
            Exit Function
        Finally
            ' Disposal runs whatever the outcome, and its own errors are ignored.
            Try
                If ds Is Nothing Then

                Else
                    ds.Dispose()
                End If
            Catch ex As Exception
            End Try
        End Try

    End Function

    ''' <summary>
    ''' Describes one display column: pt holds its column index and row as set by AddHyoji, fieldNm
    ''' names the result column it shows, cellType its alignment or number kind, cellWidth its
    ''' width, and format whether the value is shown as a day.
    ''' </summary>
    Public Structure CellDef
        Public pt As Drawing.Point
        Public ID As String
        Public JpnNm As String
        Public fieldNm As String
        Public cellType As enmCellType
        Public cellWidth As Integer
        Public format As enmOutFormat
        ''' <summary>
        ''' Defaults: left-aligned text, width 50, no format and a single-space label.
        ''' </summary>
        Public Sub Initialize()
            pt = New Drawing.Point(0, 0)
            ID = ""
            JpnNm = " "
            fieldNm = ""
            cellType = enmCellType.LeftTxt
            cellWidth = 50
            format = enmOutFormat.none
        End Sub

    End Structure

    Public Enum enmCellType
        LeftTxt
        RightTxt
        CenterTxt
        Sur
        Tnk
        Kin
    End Enum

    Public Enum enmOutFormat
        none
        day
    End Enum

    ''' <summary>
    ''' Maps a display item ID to its column definition. JpnNm defaults to the ID, but some IDs take
    ''' a label from run-time settings (gstrKIKAKU_TITLE, gstrHIN_BNR1 to gstrHIN_BNR3) or a fixed
    ''' short form. The ID is kept as passed, and it is the ID that SaveUserJoken stores, so a saved
    ''' layout loads again through this same mapping. An unknown ID shows a message box and still
    ''' returns the default definition with an empty fieldNm.
    ''' </summary>
    Public Function MakeCellDef(PI_KoumokuID As String) As CellDef

        Dim buf As New CellDef
        buf.Initialize()
        buf.ID = PI_KoumokuID
        buf.JpnNm = PI_KoumokuID

        Select Case PI_KoumokuID
            Case "見積No"
                buf.fieldNm = "MIT_NO"
                buf.cellType = enmCellType.RightTxt
                buf.cellWidth = 70
            ' Date columns set the day format; 更新日 further down does not, since GetData already
            ' returns CHG_YMD as formatted text.
            Case "見積日"
                buf.fieldNm = "DEN_YMD"
                buf.cellWidth = 84
                buf.format = enmOutFormat.day
            Case "得意先ｺｰﾄﾞ"
                buf.fieldNm = "TOKSK_CD"
                buf.cellWidth = 110
            Case "得意先略名"
                buf.fieldNm = "TOKSK_RM"
                buf.cellWidth = 140
            Case "得意先名１"
                buf.fieldNm = "TOKSK_NM1"
                buf.cellWidth = 200
            Case "得意先名２"
                buf.fieldNm = "TOKSK_NM2"
                buf.cellWidth = 180
            Case "現場ｺｰﾄﾞ"
                buf.fieldNm = "GENBA_CD"
                buf.cellWidth = 110
            Case "現場略名"
                buf.fieldNm = "GENBA_RM"
                buf.cellWidth = 140
            Case "現場名１"
                buf.fieldNm = "GENBA_NM1"
                buf.cellWidth = 250
            Case "現場名２"
                buf.fieldNm = "GENBA_NM2"
                buf.cellWidth = 180
            Case "現場〒"
                buf.fieldNm = "POST_NO"
                buf.cellWidth = 90
            Case "現場住所１"
                buf.fieldNm = "ADR1"
                buf.cellWidth = 180
            Case "現場住所２"
                buf.fieldNm = "ADR2"
                buf.cellWidth = 100
            Case "現場TEL"
                buf.fieldNm = "TELNO"
                buf.cellWidth = 100
            Case "担当者ｺｰﾄﾞ"
                buf.fieldNm = "TAN_CD"
                buf.cellWidth = 90
            Case "担当者名"
                buf.fieldNm = "TAN_RM"
                buf.cellWidth = 90
            Case "事業所略名"
                buf.fieldNm = "JIGYOU_RM"
                buf.cellWidth = 160
            Case "開始日"
                buf.fieldNm = "START_YMD"
                buf.format = enmOutFormat.day
                buf.cellWidth = 84
            Case "配達日"
                buf.fieldNm = "HAIT_YMD"
                buf.cellWidth = 84
                buf.format = enmOutFormat.day
            Case "配達時刻"
                buf.fieldNm = "HAIT_TIME"
                buf.cellWidth = 90
            Case "先方担当者"
                buf.fieldNm = "GOTANTOU"
                buf.cellWidth = 150
            Case "先方注文No"
                buf.fieldNm = "TOKSK_TNO"
                buf.cellWidth = 150
            Case "摘要名"
                buf.fieldNm = "TEKI_NM"
                buf.cellWidth = 150
            Case "件名"
                buf.fieldNm = "KENMEI"
                buf.cellWidth = 150
            Case "メモ"
                buf.fieldNm = "MEMO"
                buf.cellWidth = 150
            Case "取引方法"
                buf.fieldNm = "TORIHIKI_NM"
                buf.cellWidth = 150
            Case "有効期限"
                buf.fieldNm = "YUKOKIGEN_NM"
                buf.cellWidth = 150
            Case "状況"
                buf.fieldNm = "MIT_STATE_NM"
                buf.cellWidth = 50
            Case "受注確度"
                buf.fieldNm = "JYU_KAKUDO"
                buf.cellWidth = 90
            Case "行No"
                buf.fieldNm = "LINE_NO"
                buf.cellType = enmCellType.RightTxt
                buf.cellWidth = 54
            Case "失注"
                buf.fieldNm = "LOSS_FL_NM"
                buf.cellWidth = 54
            Case "受注済"
                buf.fieldNm = "JYU_SUMI_FL_NM"
                buf.cellWidth = 70
            Case "伝区"
                buf.fieldNm = "DENKU_RM"
                buf.cellWidth = 54
            Case "商品ｺｰﾄﾞ"
                buf.fieldNm = "HIN_CD"
                buf.cellWidth = 90
            Case "品名"
                buf.fieldNm = "HIN_NM1"
                buf.cellWidth = 200
            Case "型番・規格"
                ' The label comes from gstrKIKAKU_TITLE while the ID stays 型番・規格.
                buf.JpnNm = gstrKIKAKU_TITLE
                buf.fieldNm = "KIKAKU"
                buf.cellWidth = 100
            Case "倉庫"
                buf.fieldNm = "SOUKO_RM"
                buf.cellWidth = 80
            Case "数量"
                buf.fieldNm = "SUR"
                buf.cellType = enmCellType.Sur
                buf.cellWidth = 60
            Case "単位"
                buf.fieldNm = "TANI_NM"
                buf.cellWidth = 60
            ' Two IDs map to the same column, and the label is set to the short form whichever ID
            ' was used.
            Case "配達区分", "配区"
                '配区,作業用で"
                buf.JpnNm = "配区"
                buf.fieldNm = "HAIT_KBN_NM"
                buf.cellWidth = 54
            Case "返却区分", "返区"
                '返区,作業用で"
                buf.JpnNm = "返区"
                buf.fieldNm = "HENK_KBN_NM"
                buf.cellWidth = 54
            Case "返却予定日"
                buf.fieldNm = "HENK_YMD"
                buf.cellWidth = 100
                buf.format = enmOutFormat.day
            Case "月数"
                buf.fieldNm = "TUKISU"
                buf.cellWidth = 54
                buf.cellType = enmCellType.RightTxt
            Case "日数"
                buf.fieldNm = "NISSU"
                buf.cellWidth = 54
                buf.cellType = enmCellType.RightTxt
            Case "種別"
                buf.fieldNm = "HIN_SYU_RM"
                buf.cellWidth = 75
            Case "原単価"
                buf.fieldNm = "GENTANKA"
                buf.cellType = enmCellType.Tnk
                buf.cellWidth = 85
            Case "単価"
                buf.fieldNm = "TANKA"
                buf.cellType = enmCellType.Tnk
                buf.cellWidth = 85
            Case "原価"
                buf.fieldNm = "GENKA"
                buf.cellType = enmCellType.Kin
                buf.cellWidth = 85
            Case "金額"
                buf.fieldNm = "KIN"
                buf.cellType = enmCellType.Kin
                buf.cellWidth = 85
            Case "基本料単価"
                buf.fieldNm = "KIHON_TANKA"
                buf.cellType = enmCellType.Tnk
                buf.cellWidth = 110
            Case "基本料"
                buf.fieldNm = "KIHON_KIN"
                buf.cellType = enmCellType.Kin
                buf.cellWidth = 85
            Case "基本料原単"
                buf.fieldNm = "KIHON_GENTANKA"
                buf.cellType = enmCellType.Kin
                buf.cellWidth = 110
            Case "基本料原価"
                buf.fieldNm = "KIHON_GENKA"
                buf.cellType = enmCellType.Kin
                buf.cellWidth = 110
            Case "税区分"
                buf.fieldNm = "KAZEI_RM"
                buf.cellWidth = 65
            Case "仕入先"
                buf.fieldNm = "SIRSK_RM"
                buf.cellWidth = 150
            Case "備考"
                buf.fieldNm = "BIKOU"
                buf.cellWidth = 150
            Case "ﾏｰｸ"
                buf.fieldNm = "CHECK_MK"
                buf.cellWidth = 60
            Case "粗利"
                buf.fieldNm = "ARARI"
                buf.cellType = enmCellType.Kin
                buf.cellWidth = 100
            Case "見積残"
                buf.fieldNm = "ZAN_SUR"
                buf.cellType = enmCellType.Sur
                buf.cellWidth = 70
            Case "返却済数"
                buf.fieldNm = "HEN_SUMI_SUR"
                buf.cellType = enmCellType.Sur
                buf.cellWidth = 90
            Case "返却残数"
                buf.fieldNm = "HEN_ZAN_SUR"
                buf.cellType = enmCellType.Sur
                buf.cellWidth = 90
            Case "更新日"
                buf.fieldNm = "CHG_YMD"
                buf.cellWidth = 84
            Case "請求先ｺｰﾄﾞ"
                buf.fieldNm = "SEQSK_CD"
                buf.cellWidth = 110
            Case "請求先略名"
                buf.fieldNm = "SEQSK_RM"
                buf.cellWidth = 180
            Case "請求先名１"
                buf.fieldNm = "SEQSK_NM1"
                buf.cellWidth = 180
            Case "請求先名２"
                buf.fieldNm = "SEQSK_NM2"
                buf.cellWidth = 180
            Case "保証日数"
                buf.fieldNm = "HOSYO_NISSU"
                buf.cellWidth = 110
                buf.cellType = enmCellType.RightTxt

            Case "保証請求区"
                buf.fieldNm = "HOSYO_SEIQ_NM"
                buf.cellWidth = 120

            Case "遊休有効区分"
                buf.fieldNm = "IDLE_VALID_NM"
                buf.cellWidth = 130

            Case "商品分類１名"
                buf.JpnNm = gstrHIN_BNR1
                buf.fieldNm = "HIN_BNR_NM1"
                buf.cellWidth = 90
            Case "商品分類２名"
                buf.JpnNm = gstrHIN_BNR2
                buf.fieldNm = "HIN_BNR_NM2"
                buf.cellWidth = 90
            Case "商品分類３名"
                buf.JpnNm = gstrHIN_BNR3
                buf.fieldNm = "HIN_BNR_NM3"
                buf.cellWidth = 90
            ' An empty ID gives a blank spacer column with a full-width space label and no field,
            ' used to keep the two rows of a two-row layout aligned.
            Case ""
                buf.JpnNm = "　"

            Case Else
                MessageBox.Show(PI_KoumokuID & "は定義されていません")
        End Select
        Return buf

    End Function

    ''' <summary>
    ''' Fills m_Joken with one of five named presets. m_Joken is reset first, so an unknown name
    ''' returns -255 with a message and leaves the reset defaults in place. Each preset sets Rental
    ''' and Hanbai, which removes the HIN_SYU_BNR filter, and copies gstrInpJigyou into JigyouCd
    ''' when gunyKNSK_INIT_JIGYOU is LoginJigyou.
    ''' </summary>
    Public Function SetDefaultJoken(PI_JokenNm As String, ByRef PO_ErrMsg As String) As Integer

        Const THIS_METHOD_NAME As String = "SetDefaultJoken"

        SetDefaultJoken = -255

        Try
            PO_ErrMsg = ""

            m_Joken.Initialize()
            Select Case PI_JokenNm
                Case "得意先別見積明細表"
                    With m_Joken
                        .JokenNm = "得意先別見積明細表"
                        .DesignSheetNm = "現場別見積明細表１"
                        ' This preset sorts by 現場, 得意先 and 見積No and uses a single row of columns,
                        ' so Hyoji_2 stays empty.
                        .Key(1) = "現場"
                        .Key(2) = "得意先"
                        .Key(3) = "見積No"
                        .LineCount = 1

                        .Rental = True
                        .Hanbai = True

                        ' Otherwise JigyouCd stays empty and MakeJokenSQL adds no JIGYOU_CD
                        ' condition.
                        If gunyKNSK_INIT_JIGYOU = FKDef.genmKnskInitJigyou.LoginJigyou Then
                            .JigyouCd = gstrInpJigyou
                        End If

                        .AddHyoji(1, MakeCellDef("得意先略名"))
                        .AddHyoji(1, MakeCellDef("現場名１"))
                        .AddHyoji(1, MakeCellDef("見積No"))

                        .AddHyoji(1, MakeCellDef("見積日"))
                        .AddHyoji(1, MakeCellDef("担当者名"))
                        .AddHyoji(1, MakeCellDef("商品ｺｰﾄﾞ"))
                        .AddHyoji(1, MakeCellDef("品名"))
                        .AddHyoji(1, MakeCellDef("種別"))
                        .AddHyoji(1, MakeCellDef("数量"))
                        .AddHyoji(1, MakeCellDef("単価"))
                        .AddHyoji(1, MakeCellDef("金額"))
                        .AddHyoji(1, MakeCellDef("基本料"))

                    End With

                Case "商品別見積明細表"
                    With m_Joken
                        .JokenNm = "商品別見積明細表"
                        .DesignSheetNm = "商品別見積明細表１"
                        .Key(1) = "商品"
                        ' With Key(3) empty, SetOtherValue produces only key-1 totals for this
                        ' preset.
                        .Key(2) = "見積No"
                        .Key(3) = ""
                        .LineCount = 1

                        .Rental = True
                        .Hanbai = True

                        If gunyKNSK_INIT_JIGYOU = FKDef.genmKnskInitJigyou.LoginJigyou Then
                            .JigyouCd = gstrInpJigyou
                        End If

                        .AddHyoji(1, MakeCellDef("商品ｺｰﾄﾞ"))
                        .AddHyoji(1, MakeCellDef("品名"))
                        .AddHyoji(1, MakeCellDef("見積No"))
                        .AddHyoji(1, MakeCellDef("見積日"))
                        .AddHyoji(1, MakeCellDef("得意先略名"))
                        .AddHyoji(1, MakeCellDef("現場名１"))
                        .AddHyoji(1, MakeCellDef("担当者名"))
                        .AddHyoji(1, MakeCellDef("種別"))
                        .AddHyoji(1, MakeCellDef("数量"))
                        .AddHyoji(1, MakeCellDef("単価"))
                        .AddHyoji(1, MakeCellDef("金額"))
                        .AddHyoji(1, MakeCellDef("基本料"))
                    End With

                Case "担当者別見積明細表"
                    With m_Joken
                        .JokenNm = "担当者別見積明細表"
                        .DesignSheetNm = "担当者別見積明細表１"
                        .Key(1) = "担当者"
                        .Key(2) = "現場"
                        .Key(3) = ""
                        .LineCount = 1
                        .Rental = True
                        .Hanbai = True
                        If gunyKNSK_INIT_JIGYOU = FKDef.genmKnskInitJigyou.LoginJigyou Then
                            .JigyouCd = gstrInpJigyou
                        End If

                        .AddHyoji(1, MakeCellDef("担当者名"))

                        .AddHyoji(1, MakeCellDef("得意先略名"))
                        .AddHyoji(1, MakeCellDef("現場名１"))
                        .AddHyoji(1, MakeCellDef("見積No"))
                        .AddHyoji(1, MakeCellDef("見積日"))
                        .AddHyoji(1, MakeCellDef("商品ｺｰﾄﾞ"))
                        .AddHyoji(1, MakeCellDef("品名"))
                        .AddHyoji(1, MakeCellDef("種別"))
                        .AddHyoji(1, MakeCellDef("数量"))
                        .AddHyoji(1, MakeCellDef("単価"))
                        .AddHyoji(1, MakeCellDef("金額"))
                        .AddHyoji(1, MakeCellDef("基本料"))


                    End With

                ' Calls alternate between rows 1 and 2 so items at the same position form one
                ' column pair, such as 見積No above 見積日; both rows end with twelve items, which
                ' GetData's two-row trimming relies on when it indexes Hyoji_2 with Hyoji_1's
                ' positions.
                Case "見積明細表(２行形式)"
                    With m_Joken
                        .JokenNm = "見積明細表(２行形式)"
                        .DesignSheetNm = "見積明細表２"
                        .Key(1) = "見積No"
                        .Key(2) = ""
                        .Key(3) = ""
                        .LineCount = 2
                        .Rental = True
                        .Hanbai = True

                        If gunyKNSK_INIT_JIGYOU = FKDef.genmKnskInitJigyou.LoginJigyou Then
                            .JigyouCd = gstrInpJigyou
                        End If
                        .AddHyoji(1, MakeCellDef("見積No"))

                        .AddHyoji(2, MakeCellDef("見積日"))

                        .AddHyoji(1, MakeCellDef("得意先略名"))

                        .AddHyoji(2, MakeCellDef("商品ｺｰﾄﾞ"))

                        .AddHyoji(1, MakeCellDef("現場名１"))

                        .AddHyoji(2, MakeCellDef("品名"))

                        .AddHyoji(1, MakeCellDef("担当者名"))

                        .AddHyoji(2, MakeCellDef("型番・規格"))

                        .AddHyoji(1, MakeCellDef("伝区"))
                        .AddHyoji(2, MakeCellDef("行No"))
                        .AddHyoji(1, MakeCellDef("配達日"))
                        .AddHyoji(2, MakeCellDef("開始日"))
                        .AddHyoji(1, MakeCellDef("配達区分"))

                        .AddHyoji(2, MakeCellDef("種別"))

                        ' The blank spacer keeps row 1 level with 数量 in row 2.
                        .AddHyoji(1, MakeCellDef(""))
                        .AddHyoji(2, MakeCellDef("数量"))

                        .AddHyoji(1, MakeCellDef("原単価"))
                        .AddHyoji(2, MakeCellDef("単価"))

                        .AddHyoji(1, MakeCellDef("原価"))
                        .AddHyoji(2, MakeCellDef("金額"))
                        .AddHyoji(1, MakeCellDef("基本料原価"))

                        .AddHyoji(2, MakeCellDef("基本料"))
                        .AddHyoji(1, MakeCellDef("仕入先"))
                        .AddHyoji(2, MakeCellDef("備考"))

                    End With
                ' The 見積合計表 preset sets SyukeiGokei and adds no display items; LineCount stays at
                ' the Initialize value 2.
                Case "見積合計表"
                    '条件ｸﾘｱ
                    With m_Joken
                        .Initialize()
                        .JokenNm = "見積合計表"
                        .DesignSheetNm = "見積合計表"
                        .Key(1) = "見積No"
                        .Key(2) = ""
                        .Key(3) = ""

                        If gunyKNSK_INIT_JIGYOU = FKDef.genmKnskInitJigyou.LoginJigyou Then
                            .JigyouCd = gstrInpJigyou
                        End If


                        .SyukeiGokei = True
                        '制限対象でないものは除く
                        .Rental = True
                        .Hanbai = True
                    End With

                Case Else
                    PO_ErrMsg = "指定されたデフォルト条件はありません"
                    Exit Function
            End Select


            Return 0

        Catch ex As Exception

            Dim st As New StackTrace()

            '変数定義などインテリセンスリロードが入るとカウントが1ずれる?
            Dim sf As StackFrame = st.GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & sf.GetMethod.ReflectedType.ToString & vbCrLf & sf.GetMethod.Name

        Finally
        End Try

    End Function
#Region "畜コンボ設定"

    ''' <summary>
    ''' Fills the three sort-key combos with the same choices; combos 2 and 3 start with a blank
    ''' entry so those keys can be left unset, while combo 1 has none. Each entry's text and value
    ''' are the key name compared in GetData, MakeGokeiSQL and SetOtherValue. Index 0 is then
    ''' selected, which is 見積日 in the first combo and the blank entry in the others. Errors are
    ''' shown in a message box rather than returned.
    ''' </summary>
    Public Sub SetSortCombo(ByRef PO_Combo1 As Ctl_GcColorCombo,
                              ByRef PO_Combo2 As Ctl_GcColorCombo,
                              ByRef PO_Combo3 As Ctl_GcColorCombo)
        '------------------------------
        '変数定義
        '------------------------------
        Const THIS_METHOD_NAME As String = "SetSortCombo"
        Dim targCombo As Ctl_GcColorCombo
        Dim strErr As String = ""

        Try

            For i As Integer = 1 To 3
                Select Case i
                    Case 1
                        targCombo = PO_Combo1
                    Case 2
                        targCombo = PO_Combo2
                    Case Else
                        targCombo = PO_Combo3
                End Select


                With targCombo

                    ' Items are cleared first so repeated calls do not duplicate the choices.
                    .Items.Clear()
                    If i <> 1 Then .AddList("", "")
                    .AddList("見積日", "見積日")
                    .AddList("得意先", "得意先")
                    .AddList("現場", "現場")
                    .AddList("商品", "商品")
                    .AddList("見積No", "見積No")
                    .AddList("配達日", "配達日")
                    .AddList("開始日", "開始日")
                    .AddList("種別", "種別")
                    .AddList("状況", "状況")
                    .AddList("受注確度", "受注確度")
                    .AddList("商品カナ名", "商品カナ名")
                    .AddList(gstrHIN_BNR1, gstrHIN_BNR1)
                    .AddList(gstrHIN_BNR2, gstrHIN_BNR2)
                    .AddList(gstrHIN_BNR3, gstrHIN_BNR3)
                    .AddList("商品分類全て", "商品分類全て")
                    .AddList("担当者", "担当者")
                    .AddList("事業所", "事業所")
                    .AddList("仕入先", "仕入先")
                End With

            Next
            PO_Combo1.SelectedIndex = 0
            PO_Combo2.SelectedIndex = 0
            PO_Combo3.SelectedIndex = 0


        Catch ex As Exception

            Dim st As New StackTrace()

            '変数定義などインテリセンスリロードが入るとカウントが1ずれる?
            Dim sf As StackFrame = st.GetFrame(0)
            strErr = ex.Message & vbCrLf & vbCrLf & sf.GetMethod.ReflectedType.ToString & vbCrLf & sf.GetMethod.Name

        Finally

            If strErr <> "" Then
                MessageBox.Show(strErr, "見積明細表",
                MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If

        End Try

    End Sub
#End Region

#End Region

    ''' <summary>
    ''' Fetches rows for export into PO_ds. The column list comes from the SqlColNm values in
    ''' gusrFK12_ColSelect, the filters from MakeJokenSQL, and the order from up to three entries of
    ''' gintFK12_SortCol with their directions in gstrFK12_SortType. The joins are written out here
    ''' rather than taken from MakeJoinTblSQL; they add BK and TKB and omit KZEI. Returns 0 on
    ''' success and -255 with PO_ErrMsg otherwise.
    ''' </summary>
    Public Function GetExportData(ByRef PO_ds As DataSet, ByRef PO_ErrMsg As String) As Integer

        Const THIS_METHOD_NAME As String = "GetExportData"

        '------------------------------
        '変数定義
        '------------------------------
        Dim strSQL As New Text.StringBuilder
        Dim strColumnSelect As String
        Dim i As Integer
        GetExportData = -255

        Try
            PO_ErrMsg = ""
            strColumnSelect = ""
            ' The SqlColNm values are joined with commas into one select list.
            For i = 0 To UBound(gusrFK12_ColSelect, 1)
                If strColumnSelect <> "" Then strColumnSelect = strColumnSelect & ", "
                strColumnSelect = strColumnSelect & gusrFK12_ColSelect(i).SqlColNm
            Next i

            ' DISTINCT removes duplicate result rows; B.MDATA_NO and B.LINE_NO are selected in
            ' every case, so distinct B lines stay separate.
            strSQL.AppendLine("SELECT DISTINCT ")
            strSQL.AppendLine(" B.MDATA_NO, B.LINE_NO, ")
            strSQL.AppendLine(strColumnSelect)
            strSQL.AppendLine("FROM ")
            'FROM
            strSQL.AppendLine("D01_MIT_HD AS H ")
            ' B is the same derived table the report queries use, so the export sees the same
            ' pairing of GYO_SYU_FL 0 and 1 rows.
            strSQL.Append(MakeJoinTblSQL_Bd)

            'INNER JOIN

            strSQL.AppendLine("INNER JOIN M32_TOKSK AS TK ON " &
                              " TK.TOKSK_CD = H.TOKSK_CD AND" &
                              " TK.KAISYA_CD = '" & gstrKaiCd & "' ")

            'LEFT JOIN
            strSQL.AppendLine("LEFT JOIN M33_GENBA AS GE ON " &
                              " GE.TOKSK_CD = H.TOKSK_CD AND " &
                              " GE.GENBA_CD = H.GENBA_CD AND " &
                              " GE.KAISYA_CD = '" & gstrKaiCd & "' ")

            ' The same two M37_HAIHEN joins as MakeJoinTblSQL, told apart by HAIHEN_FL.
            strSQL.AppendLine("LEFT JOIN M37_HAIHEN AS HaitKB ON " &
                              " HaitKB.HAIHEN_FL =  " & 0 & " AND " &
                              " HaitKB.HAIHEN_CD = B.HAIT_KBN AND" &
                              " HaitKB.KAISYA_CD = '" & gstrKaiCd & "' ")

            strSQL.AppendLine("LEFT JOIN M37_HAIHEN AS HenkKB ON " &
                              " HenkKB.HAIHEN_FL =  " & 1 & " AND " &
                              " HenkKB.HAIHEN_CD = B.HENK_KBN AND" &
                              " HenkKB.KAISYA_CD = '" & gstrKaiCd & "' ")

            'INNER JOIN
            strSQL.AppendLine("INNER JOIN C06_DENKU AS DN ON " &
                              " DN.DENKU_CD = B.DENKU_CD AND" &
                              " DN.KAISYA_CD = '" & gstrKaiCd & "' ")

            strSQL.AppendLine("LEFT JOIN M29_TANTO AS TN ON " &
                              "TN.TAN_CD = H.TAN_CD AND " &
                              "TN.KAISYA_CD = '" & gstrKaiCd & "' ")

            ' BK resolves H.BUKA_CD against M28_BUKA; the report queries do not join it.
            strSQL.AppendLine("LEFT JOIN M28_BUKA AS BK ON " &
                              "BK.BUKA_CD = H.BUKA_CD AND " &
                              "BK.KAISYA_CD = '" & gstrKaiCd & "' ")

            strSQL.AppendLine("LEFT JOIN M20_JIGYOUSYO AS JG ON " &
                              "JG.JIGYOU_CD = H.JIGYOU_CD AND " &
                              "JG.KAISYA_CD = '" & gstrKaiCd & "' ")

            strSQL.AppendLine("LEFT JOIN M62_HIN_SYU AS HNS ON " &
                              " HNS.HIN_SYU_CD = B.HIN_SYU_CD AND " &
                              " HNS.KAISYA_CD = '" & gstrKaiCd & "' ")
            strSQL.AppendLine("LEFT JOIN M50_SOUKO AS SO ON " &
                              " SO.SOUKO_CD = B.SOUKO_CD AND " &
                              " SO.KAISYA_CD = '" & gstrKaiCd & "' ")
            strSQL.AppendLine("LEFT JOIN M42_SIRSK AS SK ON " &
                              " SK.SIRSK_CD = B.SIRSK_CD AND " &
                              " SK.KAISYA_CD = '" & gstrKaiCd & "' ")
            strSQL.AppendLine("LEFT JOIN M52_HIN AS HN ON " &
                              "HN.HIN_CD = B.HIN_CD AND " &
                              "HN.KAISYA_CD = '" & gstrKaiCd & "' ")
            strSQL.AppendLine("LEFT JOIN M51_HIN_BNR AS HNB1 ON " &
                              " HNB1.HIN_BNR_KBN = '1' AND " &
                              " HNB1.HIN_BNR_CD = HN.HIN_BNR_CD1 AND" &
                              " HNB1.KAISYA_CD = '" & gstrKaiCd & "' ")
            strSQL.AppendLine("LEFT JOIN M51_HIN_BNR AS HNB2 ON " &
                              " HNB2.HIN_BNR_KBN = '2' AND " &
                              " HNB2.HIN_BNR_CD1 = HN.HIN_BNR_CD1 AND " &
                              " HNB2.HIN_BNR_CD = HN.HIN_BNR_CD2 AND" &
                              " HNB2.KAISYA_CD = '" & gstrKaiCd & "' ")
            strSQL.AppendLine("LEFT JOIN M51_HIN_BNR AS HNB3 ON " &
                              " HNB3.HIN_BNR_KBN = '3' AND " &
                              " HNB3.HIN_BNR_CD1 = HN.HIN_BNR_CD1 AND " &
                              " HNB3.HIN_BNR_CD2 = HN.HIN_BNR_CD2 AND " &
                              " HNB3.HIN_BNR_CD = HN.HIN_BNR_CD3 AND" &
                              " HNB3.KAISYA_CD = '" & gstrKaiCd & "' ")
            ' TKB is the M31_TOKSK_BNR row matched on TK.TOKSK_BNR_CD.
            strSQL.AppendLine("LEFT JOIN M31_TOKSK_BNR AS TKB ON " &
                              " TKB.TOKSK_BNR_CD = TK.TOKSK_BNR_CD AND" &
                              " TKB.KAISYA_CD = '" & gstrKaiCd & "' ")
            strSQL.AppendLine("LEFT JOIN M29_TANTO AS TokTN ON " &
                              " TokTN.TAN_CD = TK.EIG_TNT_CD AND " &
                              " TokTN.KAISYA_CD = '" & gstrKaiCd & "' ")
            ' Same shared filter as the report queries, closed by the company predicate on the
            ' next line.
            strSQL.AppendLine("WHERE " & MakeJokenSQL())
            strSQL.AppendLine("H.KAISYA_CD = '" & gstrKaiCd & "' ")

            strSQL.AppendLine("ORDER BY ")

            ' Each non-empty sort column is written with its direction and a trailing comma, so
            ' the fixed B.MDATA_NO term closes the list.
            For i = 0 To 2
                If gintFK12_SortCol(i) <> "" Then
                    strSQL.AppendLine(gintFK12_SortCol(i) & " " & gstrFK12_SortType(i) & ", ")
                End If
            Next i
            strSQL.AppendLine(" B.MDATA_NO ASC ")
            ' B.LINE_NO is added as the last tie-breaker only when it is not already one of the
            ' chosen sort columns, since SQL Server rejects a column listed twice in ORDER BY; the
            ' comparison trims the chosen names.
            If Trim(gintFK12_SortCol(0)) <> "B.LINE_NO" And
                Trim(gintFK12_SortCol(1)) <> "B.LINE_NO" And
                Trim(gintFK12_SortCol(2)) <> "B.LINE_NO" Then
                strSQL.AppendLine(" , B.LINE_NO ASC")
            End If

            'SQLの発行

            If gcnnMain.ExecuteAdapter(strSQL.ToString, PO_ds, "") < 0 Then
                ' A negative result from ExecuteAdapter is treated as a failed read, leaving the
                ' result at -255.
                PO_ErrMsg = "見積データの読み込みに失敗しました"
                Exit Function
            End If

            GetExportData = 0

        Catch ex As Exception
            Dim st As New StackTrace()
            Dim sf As StackFrame = st.GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & sf.GetMethod.ReflectedType.ToString & vbCrLf & sf.GetMethod.Name
        Finally
        End Try

    End Function

End Module
