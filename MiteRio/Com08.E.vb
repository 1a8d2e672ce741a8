' Excel のマクロ実行 (E の Com08 が main に来るまでの最小限、補助分類登録の一覧出力が使う)
Partial Public Module Com08

    ' PI_XlsDir & PI_BookNm のブックのマクロ PI_MacroNm を、作業ファイル PI_WkTxt を引数に実行する。
    ' マクロが PI_SaveFileNm を書けば 0、できなければ -255 (PO_ErrMsg)
    Public Function COM08_RunMacro(ByVal PI_XlsDir As String, ByVal PI_BookNm As String, ByVal PI_MacroNm As String, ByVal PI_SaveFileNm As String,
                                   ByRef PO_ErrMsg As String, ByVal PI_WkTxt As String) As Integer
        Dim xl As Object = Nothing
        PO_ErrMsg = ""
        Try
            xl = CreateObject("Excel.Application")
            xl.Visible = False
            xl.DisplayAlerts = False
            Dim wb As Object = xl.Workbooks.Open(PI_XlsDir & PI_BookNm)
            xl.Run("'" & wb.Name & "'!" & PI_MacroNm, PI_WkTxt)
            wb.Close(False)
            If Not IO.File.Exists(PI_SaveFileNm) Then
                PO_ErrMsg = "ファイルが作成されませんでした。" & vbCrLf & PI_SaveFileNm
                Return -255
            End If
            Return 0
        Catch ex As Exception
            PO_ErrMsg = "Excelの処理に失敗しました。" & vbCrLf & ex.Message
            Return -255
        Finally
            If xl IsNot Nothing Then xl.Quit()
        End Try
    End Function

End Module
