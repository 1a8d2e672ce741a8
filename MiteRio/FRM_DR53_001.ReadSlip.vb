' Loads the detail rows of one inspection record, and each detail's maintenance lines, from the
' database into in-memory structures. Read_D54_KENSYU_BD runs one joined query for the header's
' details and groups the rows by KENSYU_MEI_SEQ. For each group it fills a typBd with
' SetToStructBd and calls Read_D54_KENSYU_BD_SEIBI to load that detail's maintenance list, then
' appends the typBd to the header's Bd list. PO_OneHd.Bd must already hold a list, as
' SetToStructHd leaves it. Both readers return 0 on success, 15 when the adapter reports Inv, and
' -255 on any other failure, with text in PO_ErrMsg.
Option Strict Off
Option Explicit On

Imports System.Text

Partial Public Class FRM_DR53_001
    Inherits FRM_COM01_001

#Region "変数定義"
#End Region

    '************************************************************************************************
    '* 機能      : 検収データ明細（D54_KENSYU_BD）を読み込む
    '*           : 
    '* 戻り値    : Integer   0:正常終了, -255:エラー, 15:該当データはありません
    '* 機能説明  : 
    '* 引数      : PO_OneHd: 検収データヘッダーデータ（ボディが追加されるStructure）
    '*           : PO_ErrMsg: エラーメッセージ
    '* 備考      : 
    '************************************************************************************************
    Private Function Read_D54_KENSYU_BD(ByRef PO_OneHd As typHd, ByRef PO_ErrMsg As String) As Integer

        Const THIS_METHOD_NAME As String = "Read_D54_KENSYU_BD"
        Dim emErr As Com01Def.Com01Err
        Dim strSQL As New StringBuilder
        Dim dsDB As DataSet = Nothing
        Dim strFunction As String
        Dim PO_OneBd As typBd
        ' Sentinel -255 means no row has been grouped yet; grouping assumes no real KENSYU_MEI_SEQ
        ' equals -255.
        Dim before_KENSYU_MEI_SEQ As Integer

        PO_OneBd = Nothing
        before_KENSYU_MEI_SEQ = -255

        '用途をセット
        strFunction = "検収データボディデータの読込"

        ' The default result is -255, so every Exit Function path (SQL failure, child failure,
        ' exception) reports an error; only the explicit Return 0 and Return 15 override it.
        Read_D54_KENSYU_BD = -255
        Try
            'エラーメッセージのクリア
            PO_ErrMsg = ""
            strSQL.Length = 0

            '検収データボディの取り出し
            strSQL.AppendLine("SELECT ")
            ' KB.* brings every body column; SetToStructBd reads them by name, so each column it
            ' reads must exist in D54_KENSYU_BD.
            strSQL.AppendLine(" KB.*, ")
            strSQL.AppendLine(" ISNULL(M52.HIN_NM, '') AS HIN_NM, ")            ' 品名マスタより品名を読み込む
            strSQL.AppendLine(" ISNULL(SR.SIRSK_RM, '') AS SIRSK_RM, ")            ' 仕入先マスタより仕入先名を読み込む
            strSQL.AppendLine(" ISNULL(M42_ME.SIRSK_RM, '') AS MESSON_SIRSK_RM, ")            ' 仕入先マスタ(見積書仕入先)より仕入先名を読み込む
            strSQL.AppendLine(" ISNULL(M42_ZE.SIRSK_RM, '') AS ZENSON_SIRSK_RM, ")            ' 仕入先マスタ(前回仕入先)より仕入先名を読み込む
            ' ISNULL turns a missing receipt match from the LEFT JOIN into an empty string, so the
            ' CStr calls in SetToStructBd never see DBNull for these aliases.
            strSQL.AppendLine(" ISNULL(D07.JYU_NO, '') AS JYU_NO, ")            ' 受領データより注文番号(明細)を読み込む
            strSQL.AppendLine(" ISNULL(D07.LINE_NO, '') AS JYU_LINE_NO, ")            ' 受領データより注文行Noを読み込む
            ' SumSeibiSur is 0 when a detail has no maintenance rows, because the aggregated LEFT
            ' JOIN then yields NULL.
            strSQL.AppendLine(" ISNULL(SBS.SumSeibiSur, 0) AS SumSeibiSur, ")            ' D54_KENSYU_BD_SEIBIより、SUMした整備数量
            strSQL.AppendLine(" ISNULL(M52.SEIBI_BNR_CD, '') AS Hin_SEIBI_BNR_CD, ")            ' Hin_SEIBI_BNR_CD 追加
            strSQL.AppendLine(" ISNULL(M72.SEIBI_BNR_NM, '') AS Hin_SEIBI_BNR_NM ")            ' Hin_SEIBI_BNR_NM 追加
            strSQL.AppendLine("FROM ")
            strSQL.AppendLine(" D54_KENSYU_BD AS KB ")
            strSQL.AppendLine(" LEFT JOIN D07_JYU_BD AS D07 ON ")
            strSQL.AppendLine(" D07.JDATA_NO = KB.JDATA_NO AND ")
            strSQL.AppendLine(" D07.JMEI_SEQ = KB.JMEI_SEQ AND ")
            ' Only receipt rows whose GYO_SYU_FL is 0 take part in the join; other rows leave
            ' JYU_NO and JYU_LINE_NO empty.
            strSQL.AppendLine(" D07.GYO_SYU_FL = " & 0 & " AND ")
            ' The company code is embedded as a literal with single quotes doubled; the joins
            ' filter on the global gstrKaiCd, not on the header's KAISYA_CD.
            strSQL.AppendLine(" D07.KAISYA_CD = '" & Replace(gstrKaiCd, "'", "''") & "' ")
            ' 仕入先マスタより仕入先名を読み込む
            ' ----------------------------
            strSQL.AppendLine(" LEFT JOIN M42_SIRSK AS SR ON ")
            ' The same supplier master is joined three times under different aliases, once each
            ' for the detail, quotation and previous supplier codes.
            strSQL.AppendLine("   SR.SIRSK_CD = KB.SIRSK_CD AND ")
            strSQL.AppendLine("   SR.KAISYA_CD = '" & Replace(gstrKaiCd, "'", "''") & "'")
            ' 仕入先マスタより仕入先名を読み込む(見積書仕入先)
            ' ----------------------------
            strSQL.AppendLine(" LEFT JOIN M42_SIRSK AS M42_ME ON ")
            strSQL.AppendLine("   M42_ME.SIRSK_CD = KB.MESSON_SIRSK_CD AND ")
            strSQL.AppendLine("   M42_ME.KAISYA_CD = '" & Replace(gstrKaiCd, "'", "''") & "'")
            ' 仕入先マスタより仕入先名を読み込む(前回仕入先)
            ' ----------------------------
            strSQL.AppendLine(" LEFT JOIN M42_SIRSK AS M42_ZE ON ")
            strSQL.AppendLine("   M42_ZE.SIRSK_CD = KB.ZENSON_SIRSK_CD AND ")
            strSQL.AppendLine("   M42_ZE.KAISYA_CD = '" & Replace(gstrKaiCd, "'", "''") & "'")
            ' 品名マスタより品名を読み込む
            ' ----------------------------
            strSQL.AppendLine(" LEFT JOIN M52_HIN AS M52 ON ")
            strSQL.AppendLine("   M52.HIN_CD = KB.HIN_CD AND ")
            strSQL.AppendLine("   M52.KAISYA_CD = '" & Replace(gstrKaiCd, "'", "''") & "'")
            ' 品名マスタより、整備分類Noを品名マスタより読み込む 
            ' ----------------------------
            strSQL.AppendLine(" LEFT JOIN M72_SEIBI_BNR AS M72 ON ")
            ' M72 is reached through M52's classification code, so if the item is not found in M52
            ' the classification name is also empty.
            strSQL.AppendLine("   M52.SEIBI_BNR_CD = M72.SEIBI_BNR_CD AND ")
            strSQL.AppendLine("   M72.KAISYA_CD = '" & Replace(gstrKaiCd, "'", "''") & "'")
            ' D54_KENSYU_BD_SEIBIより、SUMした整備数量          
            '              整備済数量の集計
            '----------------------------

            strSQL.AppendLine(" LEFT JOIN ( ")
            strSQL.AppendLine(" SELECT ")
            strSQL.AppendLine(" KENSYU_DATA_NO, ")
            strSQL.AppendLine(" KENSYU_MEI_SEQ, ")
            strSQL.AppendLine(" SUM(SUR) AS SumSeibiSur ")

            strSQL.AppendLine(" FROM ")
            strSQL.AppendLine(" D54_KENSYU_BD_SEIBI ")
            strSQL.AppendLine(" WHERE ")
            strSQL.AppendLine(" KAISYA_CD = '" & Replace(gstrKaiCd, "'", "''") & "' ")
            strSQL.AppendLine(" GROUP BY ")
            strSQL.AppendLine(" KENSYU_DATA_NO, KENSYU_MEI_SEQ ")
            strSQL.AppendLine("  ) AS SBS ON ")
            strSQL.AppendLine("  SBS.KENSYU_DATA_NO = KB.KENSYU_DATA_NO AND ")
            strSQL.AppendLine("  SBS.KENSYU_MEI_SEQ = KB.KENSYU_MEI_SEQ ")


            strSQL.AppendLine("WHERE ")
            ' KENSYU_DATA_NO is concatenated without quotes, so it is treated as a numeric value
            ' in the SQL.
            strSQL.AppendLine(" KB.KENSYU_DATA_NO = " & PO_OneHd.KENSYU_DATA_NO & " AND ")
            strSQL.AppendLine(" KB.KAISYA_CD = '" & Replace(PO_OneHd.KAISYA_CD, "'", "''") & "' ")

            ' 整備詳細を注文番号の順番に並べるため追加
            strSQL.AppendLine("ORDER BY ")
            ' Sorting by KENSYU_MEI_SEQ keeps rows of one detail adjacent; the loop below only
            ' detects a change against the previous row, so unsorted rows would split one sequence
            ' into several entries.
            strSQL.AppendLine(" KB.KENSYU_MEI_SEQ, KB.HIN_CD ")

            dsDB = New DataSet

            ' ExecuteAdapter fills dsDB; a nonzero result is either Inv, mapped to the "no
            ' matching data" code 15 with no message, or another failure, which returns -255.
            emErr = gcnnMain.ExecuteAdapter(strSQL.ToString, dsDB, "")
            If emErr <> 0 Then
                'SQLエラーの時
                If emErr = Com01Def.Com01Err.Inv Then
                    Return 15
                Else
                    PO_ErrMsg = "検収データボディの読み込みに失敗しました。"
                    Exit Function
                End If
            End If

            ' The first table of the DataSet holds the query result.
            Dim dt As DataTable = dsDB.Tables(0)
            '検収明細の番号の順番にデータセットを作成する
            For i As Integer = 0 To dt.Rows.Count - 1
                With dt.Rows(i)
                    '検収明細の番号が変わればその場でデータを検収ボディのストラクチャーに読み込む。
                    If CInt(.Item("KENSYU_MEI_SEQ")) <> before_KENSYU_MEI_SEQ Then
                        ' Nothing is flushed on the first row, because PO_OneBd has not been
                        ' filled yet.
                        If before_KENSYU_MEI_SEQ <> -255 Then
                            'ここに予備品データを読み込む、そのため先にボディーと予備品のテーブル同様のストラクチャーを作る必要あり
                            PO_OneBd.Bd_Seibi = New List(Of typBd_Seibi)
                            ' Only negative results abort; a 15 from the maintenance reader is not
                            ' negative, so the detail is still added with an empty list. On
                            ' failure PO_ErrMsg carries the child's message, and this function
                            ' returns -255.
                            If Read_D54_KENSYU_BD_SEIBI(PO_OneBd, PO_ErrMsg) < 0 Then
                                Exit Function
                            End If
                            PO_OneHd.Bd.Add(PO_OneBd)
                        End If
                        before_KENSYU_MEI_SEQ = CInt(.Item("KENSYU_MEI_SEQ"))
                        ' SetToStructBd fills PO_OneBd with KENSYU_DATA_NO and KENSYU_MEI_SEQ,
                        ' which the next call to Read_D54_KENSYU_BD_SEIBI uses as its filter.
                        Call SetToStructBd(dt.Rows(i), PO_OneBd)
                    End If
                End With
            Next

            ' The final group is flushed here; with no rows at all nothing is added, Bd stays
            ' empty and the result is still 0.
            If before_KENSYU_MEI_SEQ <> -255 Then
                'ここに予備品データを読み込む
                PO_OneBd.Bd_Seibi = New List(Of typBd_Seibi)
                If Read_D54_KENSYU_BD_SEIBI(PO_OneBd, PO_ErrMsg) < 0 Then
                    Exit Function
                End If

                PO_OneHd.Bd.Add(PO_OneBd)
            End If

            dt = Nothing

            Return 0

        Catch ex As Exception
            ' Frame 0 is this method, so the message gets the exception text plus this class and
            ' method name.
            Dim Trace As StackFrame = New StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & Trace.GetMethod.ReflectedType.ToString & vbCrLf & Trace.GetMethod.Name
            Exit Function

        Finally
            ' Disposal errors are swallowed, so they cannot replace the result already chosen in
            ' the Try or Catch.
            Try
                If dsDB IsNot Nothing Then
                    dsDB.Dispose()
                    dsDB = Nothing
                End If
            Catch ex As Exception
            End Try
        End Try


    End Function

    '************************************************************************************************
    '* 機能      : 検収データ明細  (整備詳細) （D54_KENSYU_BD_SEIBI から データを読み込む
    '*           : 
    '* 戻り値    : Integer   0:正常終了, -255:エラー, 15:該当データはありません
    '* 機能説明  : 
    '* 引数      : PO_OneBd: 検収データボディ（整備詳細が返却されるStructure）
    '*           : PO_ErrMsg: エラーメッセージ
    '* 備考      : 
    '************************************************************************************************
    Private Function Read_D54_KENSYU_BD_SEIBI(ByRef PO_OneBd As typBd, ByRef PO_ErrMsg As String) As Integer

        Dim emErr As Com01Def.Com01Err
        Dim strSQL As New StringBuilder
        Dim dsDB As DataSet = Nothing
        Dim strFunction As String
        Dim PO_One_Bd_Seibi As typBd_Seibi
        Dim before_KENSYU_LINE_NO As Integer

        ' Sentinel -255 marks that no KENSYU_LINE_NO has been grouped yet.
        before_KENSYU_LINE_NO = -255
        PO_One_Bd_Seibi = Nothing
        '用途をセット
        strFunction = "検収データボディ（整備詳細）データの読込"

        ' The default -255 is returned from every Exit Function path; only Return 0 and Return 15
        ' replace it.
        Read_D54_KENSYU_BD_SEIBI = -255
        Try
            'エラーメッセージのクリア
            PO_ErrMsg = ""
            strSQL.Length = 0

            '検収データボディの取り出し
            strSQL.AppendLine("SELECT ")
            strSQL.AppendLine(" KBS.*, ")
            strSQL.AppendLine(" ISNULL(SR.SIRSK_RM, '') AS SIRSK_RM ")            ' 仕入先マスタより仕入先名を読み込む
            strSQL.AppendLine("FROM ")
            strSQL.AppendLine(" D54_KENSYU_BD_SEIBI AS KBS ")
            ' 仕入先マスタより仕入先名を読み込む
            ' ----------------------------
            strSQL.AppendLine(" LEFT JOIN M42_SIRSK AS SR ON ")
            strSQL.AppendLine("   SR.SIRSK_CD = KBS.SIRSK_CD AND ")
            strSQL.AppendLine("   SR.KAISYA_CD = '" & Replace(gstrKaiCd, "'", "''") & "'")
            strSQL.AppendLine("WHERE ")
            ' The filter uses the KENSYU_DATA_NO and KENSYU_MEI_SEQ already set on PO_OneBd, so
            ' the caller must fill the detail before calling; the company filter uses gstrKaiCd.
            strSQL.AppendLine(" KBS.KENSYU_DATA_NO = " & PO_OneBd.KENSYU_DATA_NO & " AND ")
            strSQL.AppendLine(" KBS.KENSYU_MEI_SEQ = " & PO_OneBd.KENSYU_MEI_SEQ & " AND ")
            strSQL.AppendLine(" KBS.KAISYA_CD = '" & Replace(gstrKaiCd, "'", "''") & "' ")
            strSQL.AppendLine("ORDER BY ")
            ' KENSYU_MEI_SEQ is fixed by the WHERE clause, so ordering by KENSYU_LINE_NO is what
            ' keeps equal line numbers adjacent for the grouping loop.
            strSQL.AppendLine(" KBS.KENSYU_MEI_SEQ, KBS.KENSYU_LINE_NO ")

            dsDB = New DataSet

            emErr = gcnnMain.ExecuteAdapter(strSQL.ToString, dsDB, "")
            If emErr <> 0 Then
                'SQLエラーの時
                If emErr = Com01Def.Com01Err.Inv Then
                    ' Inv returns 15 with no message; the caller treats this as success because it
                    ' checks only for negative values.
                    Return 15
                Else
                    PO_ErrMsg = "検収ボディ(整備詳細)  の読み込みに失敗しました。"
                    Exit Function
                End If
            End If

            Dim dt As DataTable = dsDB.Tables(0)

            '検収明細の番号の順番にデータセットを作成する
            PO_OneBd.Bd_Seibi = New List(Of typBd_Seibi)
            For i As Integer = 0 To dt.Rows.Count - 1
                With dt.Rows(i)
                    '検収明細の番号が変わればその場でデータを検収ボディのストラクチャーに読み込む。
                    If CInt(.Item("KENSYU_LINE_NO")) <> before_KENSYU_LINE_NO Then
                        If before_KENSYU_LINE_NO <> -255 Then
                            ' The previous line is appended before SetToStructBd_Seibi overwrites
                            ' PO_One_Bd_Seibi with the new row.
                            PO_OneBd.Bd_Seibi.Add(PO_One_Bd_Seibi)
                        End If
                        before_KENSYU_LINE_NO = CInt(.Item("KENSYU_LINE_NO"))
                        Call SetToStructBd_Seibi(dt.Rows(i), PO_One_Bd_Seibi)
                    End If
                End With
            Next

            ' Flushes the last line; with no rows the list stays empty and the result is 0.
            If before_KENSYU_LINE_NO <> -255 Then
                PO_OneBd.Bd_Seibi.Add(PO_One_Bd_Seibi)
            End If

            dt = Nothing

            Return 0

        Catch ex As Exception
            ' The error text adds this class and method name, taken from frame 0, to the exception
            ' message.
            Dim Trace As StackFrame = New StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & Trace.GetMethod.ReflectedType.ToString & vbCrLf & Trace.GetMethod.Name
            Exit Function

        Finally
            ' Disposal errors are ignored so they cannot change the result.
            Try
                If dsDB IsNot Nothing Then
                    dsDB.Dispose()
                    dsDB = Nothing
                End If
            Catch ex As Exception
            End Try
        End Try


    End Function


    '************************************************************************************************
    '* 機能      : 検収データヘッダー要素にデータを読み込む
    '*           : 
    '* 戻り値    : なし
    '* 機能説明  : 
    '* 引数      : PI_dr: 読み込み元データテーブル
    '*           : PO_Struct: 検収データヘッダー  要素にデータをセットするオブジェクト
    '* 備考      : 
    '************************************************************************************************
    Private Sub SetToStructHd(ByRef PI_dr As DataRow, ByRef PO_Struct As typHd)

        ' CStr on a DBNull value throws, so every string column read here must be non-null; the
        ' exception then goes to the caller.
        PO_Struct.KAISYA_CD = CStr(PI_dr.Item("KAISYA_CD")).Trim
        ' Untyped assignments like this rely on Option Strict Off to convert the Object value
        ' implicitly to the field's type.
        PO_Struct.KENSYU_DATA_NO = PI_dr.Item("KENSYU_DATA_NO")
        PO_Struct.KENSYU_NO = CStr(PI_dr.Item("KENSYU_NO")).Trim
        PO_Struct.TOKSK_CD = CStr(PI_dr.Item("TOKSK_CD")).Trim
        PO_Struct.TOKSK_NM1 = CStr(PI_dr.Item("TOKSK_NM1")).Trim
        PO_Struct.TOKSK_NM2 = CStr(PI_dr.Item("TOKSK_NM2")).Trim
        PO_Struct.SIME_TYPE = PI_dr.Item("SIME_TYPE")
        PO_Struct.GENBA_CD = CStr(PI_dr.Item("GENBA_CD")).Trim
        PO_Struct.GENBA_NM1 = CStr(PI_dr.Item("GENBA_NM1")).Trim
        PO_Struct.GENBA_NM2 = CStr(PI_dr.Item("GENBA_NM2")).Trim
        PO_Struct.SOUKO_CD = CStr(PI_dr.Item("SOUKO_CD")).Trim
        PO_Struct.SOUKO_RM = CStr(PI_dr.Item("SOUKO_RM")).Trim
        PO_Struct.HENK_YMD = CStr(PI_dr.Item("HENK_YMD")).Trim
        PO_Struct.KENSYU_YMD = CStr(PI_dr.Item("KENSYU_YMD")).Trim
        PO_Struct.LEASE_END_YMD = CStr(PI_dr.Item("LEASE_END_YMD")).Trim
        PO_Struct.TAN_CD = CStr(PI_dr.Item("TAN_CD")).Trim
        PO_Struct.TAN_RM = CStr(PI_dr.Item("TAN_RM")).Trim
        PO_Struct.BUKA_CD = CStr(PI_dr.Item("BUKA_CD")).Trim
        PO_Struct.JIGYOU_CD = CStr(PI_dr.Item("JIGYOU_CD")).Trim
        PO_Struct.JIGYOU_RM = CStr(PI_dr.Item("JIGYOU_RM")).Trim

        PO_Struct.HANBAI_1_HIN_CD = CStr(PI_dr.Item("HANBAI_1_HIN_CD")).Trim
        PO_Struct.HANBAI_1_HIN_NM1 = CStr(PI_dr.Item("HANBAI_1_HIN_NM1")).Trim
        PO_Struct.HANBAI_1_SUR = PI_dr.Item("HANBAI_1_SUR")
        PO_Struct.HANBAI_1_TANKA = PI_dr.Item("HANBAI_1_TANKA")
        PO_Struct.HANBAI_1_GENTANKA = PI_dr.Item("HANBAI_1_GENTANKA")
        PO_Struct.HANBAI_1_SIRSK_CD = CStr(PI_dr.Item("HANBAI_1_SIRSK_CD")).Trim
        PO_Struct.HANBAI_1_SIRSK_RM = CStr(PI_dr.Item("HANBAI_1_SIRSK_RM")).Trim
        PO_Struct.HANBAI_1_BIKOU = CStr(PI_dr.Item("HANBAI_1_BIKOU")).Trim

        PO_Struct.HANBAI_2_HIN_CD = CStr(PI_dr.Item("HANBAI_2_HIN_CD")).Trim
        PO_Struct.HANBAI_2_HIN_NM1 = CStr(PI_dr.Item("HANBAI_2_HIN_NM1")).Trim
        PO_Struct.HANBAI_2_SUR = PI_dr.Item("HANBAI_2_SUR")
        PO_Struct.HANBAI_2_TANKA = PI_dr.Item("HANBAI_2_TANKA")
        PO_Struct.HANBAI_2_GENTANKA = PI_dr.Item("HANBAI_2_GENTANKA")
        PO_Struct.HANBAI_2_SIRSK_CD = CStr(PI_dr.Item("HANBAI_2_SIRSK_CD")).Trim
        PO_Struct.HANBAI_2_SIRSK_RM = CStr(PI_dr.Item("HANBAI_2_SIRSK_RM")).Trim
        PO_Struct.HANBAI_2_BIKOU = CStr(PI_dr.Item("HANBAI_2_BIKOU")).Trim

        PO_Struct.HANBAI_3_HIN_CD = CStr(PI_dr.Item("HANBAI_3_HIN_CD")).Trim
        PO_Struct.HANBAI_3_HIN_NM1 = CStr(PI_dr.Item("HANBAI_3_HIN_NM1")).Trim
        PO_Struct.HANBAI_3_SUR = PI_dr.Item("HANBAI_3_SUR")
        PO_Struct.HANBAI_3_TANKA = PI_dr.Item("HANBAI_3_TANKA")
        PO_Struct.HANBAI_3_GENTANKA = PI_dr.Item("HANBAI_3_GENTANKA")
        PO_Struct.HANBAI_3_SIRSK_CD = CStr(PI_dr.Item("HANBAI_3_SIRSK_CD")).Trim
        PO_Struct.HANBAI_3_SIRSK_RM = CStr(PI_dr.Item("HANBAI_3_SIRSK_RM")).Trim
        PO_Struct.HANBAI_3_BIKOU = CStr(PI_dr.Item("HANBAI_3_BIKOU")).Trim

        PO_Struct.MEMO = CStr(PI_dr.Item("MEMO")).Trim
        PO_Struct.DENHA_FL = PI_dr.Item("DENHA_FL")

        PO_Struct.LOG_FL = PI_dr.Item("LOG_FL")
        PO_Struct.MNT_PG_ID = CStr(PI_dr.Item("MNT_PG_ID")).Trim
        PO_Struct.MNT_PC_NM = CStr(PI_dr.Item("MNT_PC_NM")).Trim
        ' MNT_YMD is formatted with invariant culture into a fixed pattern, so the stored string
        ' does not depend on the machine's regional settings.
        PO_Struct.MNT_YMD = CDate(PI_dr.Item("MNT_YMD")).ToString("yyyy/MM/dd HH:mm:ss", System.Globalization.DateTimeFormatInfo.InvariantInfo)
        PO_Struct.INPMAN = CStr(PI_dr.Item("INPMAN")).Trim
        PO_Struct.INPMAN_RM = CStr(PI_dr.Item("INPMAN_RM")).Trim

        PO_Struct.CNTER = PI_dr.Item("CNTER")

        ' ボディクラスの初期化
        PO_Struct.Bd = New List(Of typBd)
        PO_Struct.Bd.Clear()

    End Sub
    '************************************************************************************************
    '* 機能      : 検収データボディ要素にデータを読み込む
    '*           : 
    '* 戻り値    : なし
    '* 機能説明  : 
    '* 引数      : PI_dr: 読み込み元データテーブル
    '*           : PO_Struct: 検収データボディ  要素にデータをセットするオブジェクト
    '* 備考      : 
    '************************************************************************************************
    Private Sub SetToStructBd(ByRef PI_dr As DataRow, ByRef PO_Struct As typBd)

        ' Values assigned without CStr depend on Option Strict Off for implicit conversion; a
        ' DBNull in these numeric columns would fail the conversion.
        PO_Struct.KENSYU_DATA_NO = PI_dr.Item("KENSYU_DATA_NO")
        PO_Struct.KENSYU_MEI_SEQ = PI_dr.Item("KENSYU_MEI_SEQ")
        PO_Struct.JDATA_NO = PI_dr.Item("JDATA_NO")
        PO_Struct.JMEI_SEQ = PI_dr.Item("JMEI_SEQ")
        PO_Struct.HIN_CD = CStr(PI_dr.Item("HIN_CD")).Trim
        PO_Struct.HIN_NM = CStr(PI_dr.Item("HIN_NM")).Trim
        PO_Struct.KIKAKU = CStr(PI_dr.Item("KIKAKU")).Trim
        PO_Struct.SIRSK_CD = CStr(PI_dr.Item("SIRSK_CD")).Trim
        PO_Struct.SIRSK_RM = CStr(PI_dr.Item("SIRSK_RM")).Trim
        PO_Struct.SUR = PI_dr.Item("SUR")
        ' SEIBI_SUMI_SUR comes from the body row itself, while SumSeibiSur below is recomputed
        ' from D54_KENSYU_BD_SEIBI by the query; both are kept side by side.
        PO_Struct.SEIBI_SUMI_SUR = PI_dr.Item("SEIBI_SUMI_SUR")
        PO_Struct.LEASE_END_YMD = CStr(PI_dr.Item("LEASE_END_YMD")).Trim
        PO_Struct.BIKOU = CStr(PI_dr.Item("BIKOU")).Trim

        PO_Struct.MESSON_SUR = PI_dr.Item("MESSON_SUR")
        PO_Struct.MESSON_HIN_CD = CStr(PI_dr.Item("MESSON_HIN_CD")).Trim
        PO_Struct.MESSON_HIN_NM = CStr(PI_dr.Item("MESSON_HIN_NM")).Trim
        PO_Struct.MESSON_TANKA = PI_dr.Item("MESSON_TANKA")
        PO_Struct.MESSON_GENTANKA = PI_dr.Item("MESSON_GENTANKA")
        PO_Struct.MESSON_BIKOU = CStr(PI_dr.Item("MESSON_BIKOU")).Trim
        PO_Struct.MESSON_SIRSK_CD = CStr(PI_dr.Item("MESSON_SIRSK_CD")).Trim
        PO_Struct.MESSON_SIRSK_RM = CStr(PI_dr.Item("MESSON_SIRSK_RM")).Trim

        PO_Struct.ZENSON_SUR = PI_dr.Item("ZENSON_SUR")
        PO_Struct.ZENSON_HIN_CD = CStr(PI_dr.Item("ZENSON_HIN_CD")).Trim
        PO_Struct.ZENSON_HIN_NM = CStr(PI_dr.Item("ZENSON_HIN_NM")).Trim
        PO_Struct.ZENSON_TANKA = PI_dr.Item("ZENSON_TANKA")
        PO_Struct.ZENSON_GENTANKA = PI_dr.Item("ZENSON_GENTANKA")
        PO_Struct.ZENSON_BIKOU = CStr(PI_dr.Item("ZENSON_BIKOU")).Trim
        PO_Struct.ZENSON_SIRSK_CD = CStr(PI_dr.Item("ZENSON_SIRSK_CD")).Trim
        PO_Struct.ZENSON_SIRSK_RM = CStr(PI_dr.Item("ZENSON_SIRSK_RM")).Trim

        PO_Struct.SYANAI_SEIBI_1_SUR = PI_dr.Item("SYANAI_SEIBI_1_SUR")
        PO_Struct.SYANAI_SEIBI_1_BIKOU = CStr(PI_dr.Item("SYANAI_SEIBI_1_BIKOU")).Trim
        PO_Struct.SYANAI_SEIBI_2_SUR = PI_dr.Item("SYANAI_SEIBI_2_SUR")
        PO_Struct.SYANAI_SEIBI_2_BIKOU = CStr(PI_dr.Item("SYANAI_SEIBI_2_BIKOU")).Trim
        PO_Struct.SYANAI_SEIBI_3_SUR = PI_dr.Item("SYANAI_SEIBI_3_SUR")
        PO_Struct.SYANAI_SEIBI_3_BIKOU = CStr(PI_dr.Item("SYANAI_SEIBI_3_BIKOU")).Trim
        PO_Struct.LEASE_END_AKA_FL = PI_dr.Item("LEASE_END_AKA_FL")

        ' These four columns are ISNULL aliases from the body query, so they read as empty strings
        ' rather than DBNull when the joins find nothing.
        PO_Struct.Hin_SEIBI_BNR_CD = CStr(PI_dr.Item("Hin_SEIBI_BNR_CD")).Trim
        PO_Struct.Hin_SEIBI_BNR_NM = CStr(PI_dr.Item("Hin_SEIBI_BNR_NM")).Trim
        PO_Struct.JYU_NO = CStr(PI_dr.Item("JYU_NO")).Trim
        PO_Struct.JYU_LINE_NO = CStr(PI_dr.Item("JYU_LINE_NO")).Trim
        ' SumSeibiSur is 0 when the detail has no maintenance rows, as the query's ISNULL supplies
        ' it.
        PO_Struct.SumSeibiSur = PI_dr.Item("SumSeibiSur")

    End Sub


End Class
