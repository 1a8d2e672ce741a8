Imports FarPoint.Win.Spread

''' <summary>
''' 複数段 (1 レコード = DanSuu 行) の SPREAD 共通処理。項目 (Fld) は列 Retu・段 Dan・横結合 ColSpan に置く。
''' </summary>
Public Module SpdComm2

    ' 項目情報
    Public Structure gtypSpdFldInfo
        Dim Nm As String                '項目名称
        Dim IsDisp As Boolean           '表示
        Dim IsSkip As Boolean           'タブアクセスしない
        Dim CanEditAsNewRow As Boolean  '空行でも入力可
        Dim Retu As Integer             '列
        Dim Dan As Integer              '段
        ''' <summary>
        ''' Initialize sets this to 1. A field covers columns Retu through Retu + ColSpan - 1 on row
        ''' Dan of each record.
        ''' </summary>
        Dim ColSpan As Integer          '横結合数
        Dim CellStyleNm As String       'セルスタイル
        Dim ValueAsNewRow As Object     '空行の値

        Public Sub Initialize()
            Nm = "" : IsDisp = False : IsSkip = False : CanEditAsNewRow = False
            Retu = 0 : Dan = 0 : ColSpan = 1 : CellStyleNm = "" : ValueAsNewRow = Nothing
        End Sub
    End Structure

    ' スプレッド情報
    Public Structure gtypSpdInfo
        ''' <summary>
        ''' This must be at least 1. GetSpdFldIdx divides the row by it with Mod, and 0 raises
        ''' DivideByZeroException.
        ''' </summary>
        Dim DanSuu As Integer           '段数
        Dim ColCnt_Dsp As Integer       '列数(表示列)
        Dim ColCnt_All As Integer       '列数(非表示含む)
        Dim FldCnt_Dsp As Integer       '項目数(表示項目)
        Dim FldCnt_All As Integer       '項目数(非表示含む)
        ''' <summary>
        ''' This needs at least FldCnt_All entries, because the loops run over indexes 0 to
        ''' FldCnt_All - 1.
        ''' </summary>
        Dim Fld() As gtypSpdFldInfo     '項目情報
        Dim BlankCellStyleNm As String  '項目の無いセルのスタイル
        Dim BlankCellValue As Object    '項目の無いセルの値
    End Structure

    Public Enum SearchDirection
        NextEditableNoSkip  '次の入力可能セル (Skip 項目を除く)
        Up
        Down
        Left
        Right
    End Enum

    Public Enum cellBorderType
        None
    End Enum

    ' セル (PI_Row, PI_Col) の項目番号 (無ければ -1) とレコード先頭行
    Public Sub GetSpdFldIdx(ByRef PI_Info As gtypSpdInfo, ByVal PI_Row As Integer, ByVal PI_Col As Integer, ByRef PO_FldNo As Integer, ByRef PO_RecTopRow As Integer)
        ' With DanSuu 2, row 5 gives Dan 1 and record top row 4. A field with Dan 1, Retu 3 and
        ' ColSpan 2 then matches columns 3 and 4.
        Dim nDan As Integer = PI_Row Mod PI_Info.DanSuu
        PO_RecTopRow = PI_Row - nDan
        PO_FldNo = -1
        ' If fields overlap, the one earliest in Fld wins.
        For i As Integer = 0 To PI_Info.FldCnt_All - 1
            With PI_Info.Fld(i)
                If .Dan = nDan AndAlso PI_Col >= .Retu AndAlso PI_Col < .Retu + .ColSpan Then
                    PO_FldNo = i
                    Exit For
                End If
            End With
        Next
    End Sub

    ' 現在セルから PI_Dir 方向の表示項目セル (NextEditableNoSkip は入力可で Skip でない項目) を探す。無ければ現在セル
    Public Sub SearchNextCell(ByRef PI_Info As gtypSpdInfo, ByRef PI_Sheet As SheetView, ByVal PI_Row As Integer, ByVal PI_Col As Integer,
                              ByVal PI_Dir As SearchDirection, ByRef PO_Row As Integer, ByRef PO_Col As Integer)
        Dim nFld As Integer, nTop As Integer, nCur As Integer
        PO_Row = PI_Row
        PO_Col = PI_Col
        ' nCur is the field under the current cell. It lets the search step past the rest of a
        ' merged field on the same row.
        GetSpdFldIdx(PI_Info, PI_Row, PI_Col, nCur, nTop)
        Dim nR As Integer = PI_Row, nC As Integer = PI_Col
        Do
            Select Case PI_Dir
                Case SearchDirection.Up : nR -= 1
                Case SearchDirection.Down : nR += 1
                Case SearchDirection.Left : nC -= 1
                Case SearchDirection.Right : nC += 1
                Case Else
                    nC += 1
                    ' NextEditableNoSkip scans row by row: past the last column it wraps to column
                    ' 0 of the next row.
                    If nC >= PI_Sheet.ColumnCount Then nC = 0 : nR += 1
            End Select
            ' Running off the sheet stops the search, leaving PO_Row and PO_Col at the starting
            ' cell.
            If nR < 0 OrElse nR >= PI_Sheet.RowCount OrElse nC < 0 OrElse nC >= PI_Sheet.ColumnCount Then Exit Sub
            GetSpdFldIdx(PI_Info, nR, nC, nFld, nTop)
            ' Cells without a field are passed over, and so are other columns of the current field
            ' on the same row. The same field on another row is accepted.
            If nFld < 0 OrElse (nFld = nCur AndAlso nR = PI_Row) Then Continue Do
            With PI_Info.Fld(nFld)
                ' A field is passed over when it is not displayed or when its start column is
                ' hidden.
                If Not .IsDisp OrElse Not PI_Sheet.Columns(.Retu).Visible Then Continue Do
                ' For NextEditableNoSkip, only a field's start column counts, so a merged field is
                ' found once. IsSkip fields and locked cells are passed over.
                If PI_Dir = SearchDirection.NextEditableNoSkip AndAlso (.IsSkip OrElse nC <> .Retu OrElse PI_Sheet.Cells(nR, nC).Locked) Then Continue Do
                PO_Row = nR
                ' The result is always the field's start column. Moving Right or Left into a
                ' merged field lands on its first column.
                PO_Col = .Retu
                Exit Sub
            End With
        Loop
    End Sub

    ' PI_Row の前に 1 レコード分 (DanSuu 行) を追加し、項目のスタイル・空行の値・横結合を設定する
    Public Sub AddNewRow(ByRef PI_Info As gtypSpdInfo, ByRef PI_Sheet As SheetView, ByVal PI_Row As Integer, ByVal PI_Border As cellBorderType)
        ' Rows are inserted at PI_Row and later rows move down. PI_Row is expected to be a record
        ' top row (a multiple of DanSuu), because records are found by row Mod DanSuu.
        PI_Sheet.AddRows(PI_Row, PI_Info.DanSuu)
        With PI_Sheet.Cells(PI_Row, 0, PI_Row + PI_Info.DanSuu - 1, PI_Sheet.ColumnCount - 1)
            .StyleName = PI_Info.BlankCellStyleNm
            ' Every new cell first gets the blank style and value, so cells outside any field are
            ' filled.
            .Value = PI_Info.BlankCellValue
        End With
        For i As Integer = 0 To PI_Info.FldCnt_All - 1
            With PI_Info.Fld(i)
                ' Each field's start cell then overrides the blank style with its own style and
                ' new-row value.
                Dim cell As Cell = PI_Sheet.Cells(PI_Row + .Dan, .Retu)
                cell.StyleName = .CellStyleNm
                cell.Value = .ValueAsNewRow
                If .ColSpan > 1 Then cell.ColumnSpan = .ColSpan
            End With
        Next
    End Sub

End Module
