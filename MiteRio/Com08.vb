Imports System.IO
Imports System.Text
Imports ClosedXML.Excel

''' <summary>
''' Excel 出力の共通処理。Excel が無いので、出力マクロの処理 (制御ファイルに従いタブ区切りの
''' データを読んでブックに保存する) はここで ClosedXML で行う。
''' </summary>
Public Module Com08

    ' 保存先ファイルを選ばせる。0 = 選択 (PO_FilePath)、-1 = 取消
    Public Function COM08_ShowOpenFileDialog(ByVal PI_Title As String, ByVal PI_FileNm As String, ByVal PI_InitDir As String, ByRef PO_FilePath As String, ByRef PO_ErrMsg As String) As Integer
        ' PO_ErrMsg is cleared first. The dialog raises no error of its own, so the only results
        ' are 0 and -1.
        PO_ErrMsg = ""
        Using dlg As New SaveFileDialog With {.Title = PI_Title, .FileName = PI_FileNm, .InitialDirectory = PI_InitDir, .Filter = "Excel ブック (*.xlsx)|*.xlsx"}
            ' Any result other than OK counts as a cancel, and PO_FilePath keeps whatever the
            ' caller passed in.
            If dlg.ShowDialog() <> DialogResult.OK Then Return -1
            PO_FilePath = dlg.FileName
        End Using
        Return 0
    End Function

    ' ブック PI_XlsDir & PI_BookNm の出力マクロ PI_MacroNm を制御ファイル PI_WkTxt で実行する。
    ' 制御ファイル: 1 行目 データファイル (Shift-JIS のタブ区切り、1 行目は見出し)、2 行目 保存先、
    ' 3 行目 シート数、4 行目 列ごとの型 (2 = 文字列、他は一般)。0 = 正常、-255 = エラー
    Public Function COM08_RunMacro(ByVal PI_XlsDir As String, ByVal PI_BookNm As String, ByVal PI_MacroNm As String, ByVal PI_SaveFileNm As String, ByRef PO_ErrMsg As String, ByVal PI_WkTxt As String) As Integer
        Try
            ' Code page 932 is used to read both the control file and the data file.
            Dim enc As Encoding = Encoding.GetEncoding(932)
            Dim ctl As String() = File.ReadAllLines(PI_WkTxt, enc)
            ' With fewer than four control lines, types is empty and every column is treated as
            ' general.
            Dim types As String() = If(ctl.Length > 3, ctl(3).Split(ControlChars.Tab), New String() {})
            Using wb As New XLWorkbook()
                Dim ws As IXLWorksheet = wb.Worksheets.Add("Sheet1")
                Dim r As Integer = 1
                ' The first control line is the data file path. An empty control file fails here
                ' and ends in the Catch with -255.
                For Each strLine As String In File.ReadAllLines(ctl(0), enc)
                    Dim vals As String() = strLine.Split(ControlChars.Tab)
                    For c As Integer = 0 To vals.Length - 1
                        Dim d As Decimal
                        ' Row 1 (the heading) and columns typed "2" always stay text. Other cells
                        ' become numbers only when Decimal.TryParse succeeds, so "007" is stored
                        ' as 7 in a general column but stays "007" in a "2" column. Columns past
                        ' the end of types count as general.
                        If r > 1 AndAlso (c >= types.Length OrElse types(c) <> "2") AndAlso Decimal.TryParse(vals(c), d) Then
                            ws.Cell(r, c + 1).Value = d
                        Else
                            ws.Cell(r, c + 1).Value = vals(c)
                        End If
                    Next
                    r += 1
                Next
                ' The book is written to the PI_SaveFileNm argument.
                wb.SaveAs(PI_SaveFileNm)
            End Using
            Return 0
        Catch ex As Exception
            PO_ErrMsg = "Excel の出力に失敗しました。" & vbCrLf & ex.Message
            Return -255
        End Try
    End Function

End Module
