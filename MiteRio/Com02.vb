Imports AdvanceSoftware.VBReport8

''' <summary>
''' 印刷の共通処理 (プリンタの確認、VBReport のエラー)。
''' </summary>
Public Module Com02

    ' PI_PrinterNm (ネットワーク上のプリンタ名も可) が使えればその名前を返す。使えなければ "" を返し、
    ' PO_IsMissing = True。PO_DefPrinterNm には通常使うプリンタの名前を入れる
    Public Function Com02_CheckWanPrinter(ByVal PI_PrinterNm As String, ByRef PO_DefPrinterNm As String, ByRef PO_IsMissing As Boolean) As String
        Dim strPrinter() As String = FK04.FK04_GetPrinter(PO_DefPrinterNm)
        PO_IsMissing = Array.IndexOf(strPrinter, If(PI_PrinterNm, "").Trim) < 0
        Return If(PO_IsMissing, "", PI_PrinterNm.Trim)
    End Function

    ' VBReport のエラー: 帳票の作成を止める (呼び出し元の Catch がメッセージにする)
    Public Sub Com02_JudgeVBReportError(ByRef PI_Report As CellReport, ByRef PI_e As ReportErrorEventArgs)
        Throw PI_e.GetException()
    End Sub

End Module
