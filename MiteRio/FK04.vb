Imports System.Drawing.Printing

''' <summary>
''' コンボボックスの共通処理 (マスタの一覧、プリンタの一覧、選択)。
''' </summary>
Public Module FK04

    ' 使えるプリンタの名前の一覧。PO_DefPrinterNm に通常使うプリンタ。
    ' プリンタが 1 台も無いときは印刷出力フォルダ (FK01.gstrPrintOutDirNm、頁ごとの画像ファイル) を 1 台とする
    Public Function FK04_GetPrinter(ByRef PO_DefPrinterNm As String) As String()
        Dim lst As New List(Of String)
        For Each s As String In PrinterSettings.InstalledPrinters
            lst.Add(s)
        Next
        ' With no installed printer the print output folder name is the only entry.
        If lst.Count = 0 Then lst.Add(FK01.gstrPrintOutDirNm)
        ' An explicitly set printer wins over the default; if the chosen name is not in the list
        ' it falls back to the first entry, so the result is always a list member.
        PO_DefPrinterNm = If(FK01.m_strSetPrinterNm <> "", FK01.m_strSetPrinterNm, FK01.gstrDefaultPrinterNm)
        If Not lst.Contains(PO_DefPrinterNm) Then PO_DefPrinterNm = lst(0)
        Return lst.ToArray()
    End Function

    ' 事業所マスタ (M20_JIGYOUSYO) をコンボボックスに並べる (表示: 略称、Tag: コード)。PI_Blank = True なら先頭に空白。
    ' 0 = 正常、-255 = エラー (PO_ErrMsg)
    Public Function FK04_SetCombo_Jigyou(ByVal PI_Blank As Boolean, ByRef PO_ErrMsg As String, ByVal ParamArray PI_Combo() As Object) As Integer
        Dim ds As New DataSet
        PO_ErrMsg = ""
        ' A negative result is treated as failure and the combos are left untouched.
        If FK01.gcnnMain.ExecuteAdapter("SELECT JIGYOU_CD, JIGYOU_RM FROM M20_JIGYOUSYO WHERE KAISYA_CD = @p0 ORDER BY JIGYOU_CD", ds, "M20", FK01.gstrKaiCd) < 0 Then
            PO_ErrMsg = "事業所マスタの読み込みに失敗しました。"
            Return -255
        End If
        For Each cbo As Ctl_GcColorCombo In PI_Combo
            cbo.Items.Clear()
            If PI_Blank Then cbo.AddList("", "")
            For Each dr As DataRow In ds.Tables(0).Rows
                ' Text is the short name and the tag the code, as FK04_GetComboSelectIndex with
                ' PI_Col = -1 expects.
                cbo.AddList(CStr(dr("JIGYOU_RM")).Trim, CStr(dr("JIGYOU_CD")).Trim)
            Next
        Next
        Return 0
    End Function

    ' PI_Key の項目の位置を返す (無ければ -1)。PI_Col = -1 なら Tag、0 以上なら その列の表示文字と比べる。
    ' PI_NoCase = 1 なら大文字小文字を区別しない。PI_Select = True ならその項目を選ぶ
    Public Function FK04_GetComboSelectIndex(ByVal PI_Combo As Ctl_GcColorCombo, ByVal PI_Key As String, ByVal PI_Select As Boolean, ByVal PI_Col As Integer, ByVal PI_NoCase As Integer) As Integer
        Dim intIdx As Integer = -1
        For i As Integer = 0 To PI_Combo.Items.Count - 1
            Dim it = PI_Combo.Items(i)
            ' When PI_Col is past the item's subitems the value is "", so a blank key matches such
            ' an item.
            Dim strVal As String = If(PI_Col < 0, Convert.ToString(it.Tag), If(it.SubItems.Count > PI_Col, Convert.ToString(it.SubItems(PI_Col).Value), ""))
            ' Both sides are trimmed and a Nothing key counts as ""; the first match ends the
            ' search.
            If String.Compare(strVal.Trim, If(PI_Key, "").Trim, PI_NoCase = 1) = 0 Then
                intIdx = i
                Exit For
            End If
        Next
        ' The selection changes only when a match was found.
        If PI_Select AndAlso intIdx >= 0 Then PI_Combo.SelectedIndex = intIdx
        Return intIdx
    End Function

End Module
