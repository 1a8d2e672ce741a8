Imports System.Drawing.Printing

' 業務共通: 会社名、表示桁、プリンタ、運用設定 (C15_UNYO) の読み書き、画面の前面表示
Partial Public Module FK01

    ''' <summary>
    ''' Filled by FK01_ReadKaisya. When gstrKaiCd has no M02_KAISYA row, the field is left
    ''' unchanged.
    ''' </summary>
    Public gstrKaiMei As String = ""                '会社名 (M02_KAISYA.KAISYA_NM、起動時に読む)
    Public gKetaSUR_SYOSU_DISP As Integer = 2       '数量の小数桁数 (表示)
    Public gKetaJUR_SYOSU_DISP As Integer = 2       '重量の小数桁数 (表示)
    Public gunyKNSK_INIT_JIGYOU As FKDef.genmKnskInitJigyou = FKDef.genmKnskInitJigyou.Nasi   '検索画面の初期事業所

    ' 入力コントロールで使える文字 (GcTextBox.Format)
    Public Structure gtypEditerCharSet
        Public Format As String
    End Structure
    ''' <summary>
    ''' A shared public structure instance, so assigning .Format here changes the value seen by
    ''' every later reader.
    ''' </summary>
    Public gusrEditerCharSet_MstCd As New gtypEditerCharSet With {.Format = "Aa9@"}     'マスタコード

    ''' <summary>
    ''' Evaluated once, when the module is initialized. A new PrinterSettings reports the system
    ''' default printer as it is at that moment.
    ''' </summary>
    Public gstrDefaultPrinterNm As String = New PrinterSettings().PrinterName   '起動時の通常使うプリンタ
    ''' <summary>
    ''' FK01_SetDefaultPrinter only records the name here. Nothing in this module changes the
    ''' system's default printer.
    ''' </summary>
    Friend m_strSetPrinterNm As String = ""         'FK01_SetDefaultPrinter で設定した通常使うプリンタ

    ' 会社名を読む (起動時、会社マスタに無ければ "")。0 = 正常、-255 = エラー (PO_ErrMsg)
    Public Function FK01_ReadKaisya(ByRef PO_ErrMsg As String) As Integer
        Dim ds As New DataSet
        Select Case gcnnMain.ExecuteAdapter("SELECT KAISYA_NM FROM M02_KAISYA WHERE KAISYA_CD = @p0", ds, "M02", gstrKaiCd)
            Case Com01Def.Com01Err.Success
                ' Only the first row is read, and the name is trimmed.
                gstrKaiMei = CStr(ds.Tables(0).Rows(0)(0)).Trim
            ' No company row is not an error: the function returns 0 and gstrKaiMei keeps its
            ' earlier value.
            Case Com01Def.Com01Err.Inv
            Case Else
                PO_ErrMsg = "会社マスタの読み込みに失敗しました。"
                Return -255
        End Select
        Return 0
    End Function

    ' 通常使うプリンタを変える ("" は起動時のプリンタ)。0 = 正常
    Public Function FK01_SetDefaultPrinter(ByVal PI_PrinterNm As String) As Integer
        ' If() turns Nothing into "" before Trim, so Trim never runs on Nothing. A whitespace-only
        ' name is stored as "". The function returns 0 in every case.
        m_strSetPrinterNm = If(PI_PrinterNm, "").Trim
        Return 0
    End Function

    ' 運用設定 (C15_UNYO) の PI_PgId・PI_TanCd・PI_Key の値を読む (PO_Bikou1/2、PO_KeyNm も)。
    ' 0 = 取得、15 = 設定なし、-255 = エラー (PO_ErrMsg)
    Public Function FK01_GetUnyoInfoOne(ByVal PI_PgId As String, ByVal PI_TanCd As String, ByVal PI_Key As String, ByRef PO_Val As String, ByRef PO_ErrMsg As String,
                                        ByRef PO_Bikou1 As String, ByRef PO_Bikou2 As String, ByRef PO_KeyNm As String) As Integer
        Dim ds As New DataSet
        ' Only PO_ErrMsg is cleared. PO_Val and the other outputs keep the caller's values when
        ' the result is 15 or -255.
        PO_ErrMsg = ""
        Select Case gcnnMain.ExecuteAdapter("SELECT UNYO_VAL, BIKOU_1, BIKOU_2, KEY_NM FROM C15_UNYO WHERE KAISYA_CD = @p0 AND PG_ID = @p1 AND TAN_CD = @p2 AND UNYO_KEY = @p3",
                                            ds, "C15", gstrKaiCd, PI_PgId, PI_TanCd, PI_Key)
            Case Com01Def.Com01Err.Success
                With ds.Tables(0).Rows(0)
                    ' Only the first matching row is read.
                    PO_Val = CStr(!UNYO_VAL) : PO_Bikou1 = CStr(!BIKOU_1) : PO_Bikou2 = CStr(!BIKOU_2) : PO_KeyNm = CStr(!KEY_NM)
                End With
                Return 0
            Case Com01Def.Com01Err.Inv
                Return 15
            Case Else
                ' The PG ID and key are added to the message so the failing setting can be
                ' identified.
                PO_ErrMsg = "運用設定マスタの読み込みに失敗しました。(" & PI_PgId & " " & PI_Key & ")"
                Return -255
        End Select
    End Function

    ' 運用設定 (C15_UNYO) に値を書く。PI_Upd = True なら既にある行を更新 (無ければ追加)、False なら追加だけ。
    ' PI_Trans = True ならこの中でトランザクションを開始・確定する。0 = 正常、-255 = エラー (PO_ErrMsg)
    Public Function FK01_WriteUnyoInfo(ByVal PI_PgId As String, ByVal PI_TanCd As String, ByVal PI_Key As String, ByVal PI_Val As String, ByRef PO_ErrMsg As String,
                                       ByVal PI_Upd As Boolean, ByVal PI_Trans As Boolean, ByVal PI_Bikou1 As String, ByVal PI_Bikou2 As String, ByVal PI_KeyNm As String,
                                       Optional ByVal PI_Yobi As String = "") As Integer
        Dim intCnt As Integer = 0
        ' The server time is read once, so MNT_YMD on update, and both TRK_YMD and MNT_YMD on
        ' insert (@p8 twice), get the same value.
        Dim strNow As String = gcnnMain.GetSvrTime(False)
        ' Positional parameters: element i binds to @pi. UPDATE and INSERT share this array, so
        ' the order must stay: company, PG, staff, key, value, notes 1/2, key name, time, input
        ' staff.
        Dim vals As Object() = {gstrKaiCd, PI_PgId, PI_TanCd, PI_Key, PI_Val, PI_Bikou1, PI_Bikou2, PI_KeyNm, strNow, gstrInpMan}
        PO_ErrMsg = ""
        ' The transaction is opened only when PI_Trans is True. Otherwise the caller owns the
        ' transaction and must commit or roll back.
        If PI_Trans AndAlso gcnnMain.BeginTrans() <> Com01Def.Com01Err.Success Then
            PO_ErrMsg = "運用設定マスタの書き込みを開始できませんでした。"
            Return -255
        End If
        ' Starts as Success so that, with PI_Upd = False, the INSERT below still runs.
        Dim rtn As Com01Def.Com01Err = Com01Def.Com01Err.Success
        If PI_Upd Then
            ' Each update increments CNTER. intCnt receives the number of affected rows.
            rtn = gcnnMain.RunSql("UPDATE C15_UNYO SET UNYO_VAL = @p4, BIKOU_1 = @p5, BIKOU_2 = @p6, KEY_NM = @p7, MNT_YMD = @p8, INPMAN = @p9, CNTER = CNTER + 1 " &
                                  "WHERE KAISYA_CD = @p0 AND PG_ID = @p1 AND TAN_CD = @p2 AND UNYO_KEY = @p3", intCnt, vals)
        End If
        ' The INSERT runs when the UPDATE was skipped (intCnt stays 0) or matched no row. With
        ' PI_Upd = False the INSERT is attempted even if the row already exists.
        If rtn = Com01Def.Com01Err.Success AndAlso intCnt = 0 Then
            ' CNTER is not in the column list.
            rtn = gcnnMain.RunSql("INSERT INTO C15_UNYO (KAISYA_CD, PG_ID, TAN_CD, UNYO_KEY, UNYO_VAL, BIKOU_1, BIKOU_2, KEY_NM, TRK_YMD, MNT_YMD, INPMAN) " &
                                  "VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8, @p8, @p9)", intCnt, vals)
        End If
        If rtn <> Com01Def.Com01Err.Success Then
            ' Rolls back only a transaction this call opened. With PI_Trans = False the caller
            ' must roll back.
            If PI_Trans Then gcnnMain.RollBack()
            ' For LockErr, a prefix says another terminal is busy. Every other failure gets only
            ' the generic text.
            PO_ErrMsg = If(rtn = Com01Def.Com01Err.LockErr, "他の端末で処理中のため", "") & "運用設定マスタの書き込みに失敗しました。(" & PI_PgId & " " & PI_Key & ")"
            Return -255
        End If
        If PI_Trans Then gcnnMain.Commit()
        Return 0
    End Function

End Module
