Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType

''' <summary>
''' SPREAD 共通処理 (名前付きスタイル、セル値の読み書き、セルの入力可否、セル位置)。
''' シート・スプレッドは ByRef (C# の画面は ref で渡す)。スタイル作成は 0:正常 -255:エラー (PO_ErrMsg)。
''' </summary>
Public Module SpdComm

    ' セルの入力可否とタブ移動 (Skip) の状態
    Public Enum genmCellState
        ''' <summary>
        ''' SetCellState locks only for UnEditable_Skip. Editable_Skip and Editable_NoSkip both
        ''' leave the cell unlocked, so the Skip part is not stored in the cell.
        ''' </summary>
        Editable_NoSkip
        Editable_Skip
        UnEditable_Skip
    End Enum

    ''' <summary>
    ''' This is RGB 192, 192, 192, a mid grey.
    ''' </summary>
    Public ReadOnly spdDeathRowBackColor As Color = Color.FromArgb(192, 192, 192)  '削除行の背景色

    ' フォーカスインジケータ (この代替グリッドは現在セルを太枠で描くので設定なし)
    Public Sub SetFocusIndicator(ByRef PI_Spd As FpSpread)
    End Sub

    ' 入力マップ変更 (この代替グリッドは Enter/Tab で右 → 次行へ移動するので設定なし)
    Public Sub ChangeInputmap(ByRef PI_Spd As FpSpread)
    End Sub

    ''' <summary>
    ''' Each AddNamedStyle_ function only picks a cell type. AddStyle builds and adds the named
    ''' style and gives the 0 or -255 result.
    ''' </summary>
    Public Function AddNamedStyle_CheckBox(ByRef PI_Spd As FpSpread, ByVal PI_Name As String, ByRef PO_ErrMsg As String, ByVal PI_Locked As Boolean,
                                           ByVal PI_HAlign As CellHorizontalAlignment, ByVal PI_VAlign As CellVerticalAlignment) As Integer
        Return AddStyle(PI_Spd, PI_Name, New CheckBoxCellType, PI_Locked, PI_HAlign, PI_VAlign, PO_ErrMsg)
    End Function

    Public Function AddNamedStyle_Text(ByRef PI_Spd As FpSpread, ByVal PI_Name As String, ByRef PO_ErrMsg As String, ByVal PI_MaxLength As Integer,
                                       ByVal PI_Locked As Boolean, ByVal PI_HAlign As CellHorizontalAlignment, ByVal PI_VAlign As CellVerticalAlignment,
                                       Optional ByVal PI_Format As String = "") As Integer
        ' The text style is registered with a plain TextCellType.
        Return AddStyle(PI_Spd, PI_Name, New TextCellType, PI_Locked, PI_HAlign, PI_VAlign, PO_ErrMsg)
    End Function

    Public Function AddNamedStyle_DateTime(ByRef PI_Spd As FpSpread, ByVal PI_Name As String, ByRef PO_ErrMsg As String, ByVal PI_Format As DateTimeFormat,
                                           ByVal PI_Locked As Boolean, ByVal PI_HAlign As CellHorizontalAlignment, ByVal PI_VAlign As CellVerticalAlignment) As Integer
        ' The date format is set on the cell type itself before the style is built.
        Return AddStyle(PI_Spd, PI_Name, New DateTimeCellType With {.DateTimeFormat = PI_Format}, PI_Locked, PI_HAlign, PI_VAlign, PO_ErrMsg)
    End Function

    ' 数値 (小数桁、最小・最大、桁区切り、前ゼロ。通貨記号は付けない。ゼロ表示・負数赤字は代替グリッドに無いので指定のみ)
    Public Function AddNamedStyle_Currency(ByRef PI_Spd As FpSpread, ByVal PI_Name As String, ByVal PI_Decimal As Integer, ByVal PI_Min As Double, ByVal PI_Max As Double,
                                           ByVal PI_Separator As Boolean, ByRef PO_ErrMsg As String, ByVal PI_ShowZero As Boolean, ByVal PI_Locked As Boolean,
                                           ByVal PI_NegativeRed As Boolean, ByVal PI_HAlign As CellHorizontalAlignment, ByVal PI_VAlign As CellVerticalAlignment,
                                           ByVal PI_LeadingZero As LeadingZero) As Integer
        ' CDec runs before AddStyle's Try. A Double outside Decimal range, such as
        ' Double.MaxValue, raises OverflowException here instead of returning -255.
        Dim ct As New CurrencyCellType With {.DecimalPlaces = PI_Decimal, .MinimumValue = CDec(PI_Min), .MaximumValue = CDec(PI_Max),
                                             .ShowSeparator = PI_Separator, .ShowCurrencySymbol = False, .LeadingZero = PI_LeadingZero}
        Return AddStyle(PI_Spd, PI_Name, ct, PI_Locked, PI_HAlign, PI_VAlign, PO_ErrMsg)
    End Function

    Private Function AddStyle(ByVal PI_Spd As FpSpread, ByVal PI_Name As String, ByVal PI_Type As BaseCellType, ByVal PI_Locked As Boolean,
                              ByVal PI_HAlign As CellHorizontalAlignment, ByVal PI_VAlign As CellVerticalAlignment, ByRef PO_ErrMsg As String) As Integer
        Try
            PO_ErrMsg = ""
            ' Any exception from building or adding the style is caught below and turned into
            ' -255, with the style name and exception text in PO_ErrMsg.
            PI_Spd.NamedStyles.Add(New NamedStyle(PI_Name) With {.CellType = PI_Type, .Locked = PI_Locked,
                                                                 .HorizontalAlignment = PI_HAlign, .VerticalAlignment = PI_VAlign})
            Return 0
        Catch ex As Exception
            PO_ErrMsg = "スタイル[" & PI_Name & "]の作成に失敗しました。" & vbCrLf & ex.Message
            Return -255
        End Try
    End Function

    Public Function GetCellValue_String(ByRef PI_Sheet As SheetView, ByVal PI_Row As Integer, ByVal PI_Col As Integer) As String
        Dim v As Object = PI_Sheet.Cells(PI_Row, PI_Col).Value
        ' Nothing and DBNull both read as "". Other values go through CStr, so a Decimal 12.5
        ' becomes "12.5" in the current culture.
        Return If(v Is Nothing OrElse IsDBNull(v), "", CStr(v))
    End Function

    Public Function GetCellValue_Decimal(ByRef PI_Sheet As SheetView, ByVal PI_Row As Integer, ByVal PI_Col As Integer) As Decimal
        Dim v As Object = PI_Sheet.Cells(PI_Row, PI_Col).Value
        ' Anything IsNumeric rejects reads as 0, including Nothing, "" and "abc". A stored string
        ' "12.5" reads as 12.5.
        Return If(IsNumeric(v), CDec(v), 0D)
    End Function

    Public Function GetCellValue_Integer(ByRef PI_Sheet As SheetView, ByVal PI_Row As Integer, ByVal PI_Col As Integer) As Integer
        ' CInt rounds half to even, so 2.5 gives 2 and 3.5 gives 4. A value beyond the Integer
        ' range throws OverflowException.
        Return CInt(GetCellValue_Decimal(PI_Sheet, PI_Row, PI_Col))
    End Function

    Public Sub SetCellValue_String(ByRef PI_Sheet As SheetView, ByVal PI_Row As Integer, ByVal PI_Col As Integer, ByVal PI_Value As String)
        ' The value is stored as given, so a numeric string written here still reads back through
        ' GetCellValue_Decimal.
        PI_Sheet.Cells(PI_Row, PI_Col).Value = PI_Value
    End Sub

    Public Sub SetCellValue_Decimal(ByRef PI_Sheet As SheetView, ByVal PI_Row As Integer, ByVal PI_Col As Integer, ByVal PI_Value As Decimal)
        PI_Sheet.Cells(PI_Row, PI_Col).Value = PI_Value
    End Sub

    Public Sub SetCellValue_Boolean(ByRef PI_Sheet As SheetView, ByVal PI_Row As Integer, ByVal PI_Col As Integer, ByVal PI_Value As Boolean)
        PI_Sheet.Cells(PI_Row, PI_Col).Value = PI_Value
    End Sub

    ' セルが入力可か (ロックされていない)
    Public Function GetCellState_Editable(ByRef PI_Sheet As SheetView, ByVal PI_Row As Integer, ByVal PI_Col As Integer) As Boolean
        Return Not PI_Sheet.Cells(PI_Row, PI_Col).Locked
    End Function

    Public Sub SetCellState(ByRef PI_Sheet As SheetView, ByVal PI_Row As Integer, ByVal PI_Col As Integer, ByVal PI_State As genmCellState)
        ' A single cell is the range whose start and end are the same cell.
        SetCellState(PI_Sheet, PI_Row, PI_Col, PI_Row, PI_Col, PI_State)
    End Sub

    Public Sub SetCellState(ByRef PI_Sheet As SheetView, ByVal PI_Row1 As Integer, ByVal PI_Col1 As Integer, ByVal PI_Row2 As Integer, ByVal PI_Col2 As Integer,
                            ByVal PI_State As genmCellState)
        ' Locked is set on every cell of the rectangle (row1, col1)–(row2, col2).
        PI_Sheet.Cells(PI_Row1, PI_Col1, PI_Row2, PI_Col2).Locked = (PI_State = genmCellState.UnEditable_Skip)
    End Sub

    ' セルの矩形 (スプレッドのクライアント座標)
    Public Function GetCellRectangle(ByRef PI_Spd As FpSpread, ByRef PI_Sheet As SheetView, ByVal PI_Row As Integer, ByVal PI_Col As Integer) As Rectangle
        ' The rectangle is taken from viewport (0, 0) of PI_Spd.
        Return PI_Spd.GetCellRectangle(0, 0, PI_Row, PI_Col)
    End Function

End Module
