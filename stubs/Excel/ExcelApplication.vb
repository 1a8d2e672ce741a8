Imports System.Runtime.InteropServices
Imports System.Text
Imports ClosedXML.Excel

' Excel の代わり (CreateObject("Excel.Application") で作られる)。ブックを開き、一覧出力のマクロを実行する:
' マクロは制御ファイル (1行目 データファイル、2行目 出力ファイル、3行目 列数、4行目 列ごとの書式 (2:文字列)、
' 5行目 列ごとの幅 (空は内容に合わせる)、Shift-JIS・タブ区切り) を読み、データファイルの行をブックの先頭シートに
' 書いて出力ファイル (.xlsx) に保存する。
<ProgId("Excel.Application"), ComVisible(True)>
Public Class ExcelApplication

    Public Property Visible As Boolean
    Public Property DisplayAlerts As Boolean
    Public ReadOnly Property Workbooks As New ExcelWorkbooks

    Public Class ExcelWorkbooks
        Friend m_lst As New List(Of ExcelWorkbook)
        Public Function Open(ByVal PI_Path As String) As ExcelWorkbook
            Dim wb As New ExcelWorkbook With {.m_strPath = PI_Path}
            m_lst.Add(wb)
            Return wb
        End Function
    End Class

    Public Class ExcelWorkbook
        Friend m_strPath As String
        Public ReadOnly Property Name As String
            Get
                Return IO.Path.GetFileName(m_strPath.Replace("\", "/"))
            End Get
        End Property
        Public Sub Close(Optional ByVal PI_Save As Boolean = False)
        End Sub
    End Class

    ' マクロ "ブック名!マクロ名" を引数 (制御ファイル) で実行する
    Public Function Run(ByVal PI_Macro As String, ByVal ParamArray PI_Args As Object()) As Object
        Dim strBook As String = PI_Macro.Split("!"c)(0).Trim("'"c)
        Dim wb As ExcelWorkbook = Workbooks.m_lst.Find(Function(w) w.Name = strBook)
        If wb Is Nothing OrElse Not PI_Macro.EndsWith("!" & C_LIST_EXPORT) Then Throw New Exception("マクロ " & PI_Macro & " がありません")
        Dim enc As Encoding = Encoding.GetEncoding(932)
        Dim ctl As String() = IO.File.ReadAllLines(CStr(PI_Args(0)), enc)
        Dim fmts As String() = ctl(3).Split(ControlChars.Tab)
        Dim wids As String() = ctl(4).Split(ControlChars.Tab)
        Using book As New XLWorkbook(wb.m_strPath)
            Dim ws As IXLWorksheet = book.Worksheet(1)
            Dim r As Integer = 1
            For Each strLine As String In IO.File.ReadAllLines(ctl(0), enc)
                Dim vals As String() = strLine.Split(ControlChars.Tab)
                For c As Integer = 0 To vals.Length - 1
                    Dim cell As IXLCell = ws.Cell(r, c + 1)
                    If c < fmts.Length AndAlso fmts(c) = "2" Then cell.Style.NumberFormat.Format = "@"
                    cell.SetValue(vals(c))
                Next
                r += 1
            Next
            For c As Integer = 1 To If(ws.LastColumnUsed()?.ColumnNumber(), 1)
                If c <= wids.Length AndAlso Val(wids(c - 1)) > 0 Then ws.Column(c).Width = Val(wids(c - 1)) Else ws.Column(c).AdjustToContents()
            Next
            book.SaveAs(ctl(1))
        End Using
        Return Nothing
    End Function

    Public Const C_LIST_EXPORT As String = "ListExport"      '一覧出力のマクロ

    Public Sub Quit()
    End Sub

End Class
