''' <summary>
''' 画面操作の共通処理。
''' </summary>
Public Module Com09

    ' PI_Ctl の次 (PI_Forward = False なら前) のコントロールにフォーカスを移す (PI_Nested: 子コントロールも対象)
    Public Sub SetFocusToNextControl(ByVal PI_Form As Control, ByVal PI_Ctl As Control, ByVal PI_Forward As Boolean, ByVal PI_TabStopOnly As Boolean, ByVal PI_Nested As Boolean)
        PI_Form.SelectNextControl(PI_Ctl, PI_Forward, PI_TabStopOnly, PI_Nested, True)
    End Sub

    ' 前のデータが画面に出した値を消す: InputMan の入力と名前が lbl で始まる表示ラベルは空、チェックボックスは OFF (パネルはその中の項目)
    Public Sub ClearInput(ByVal ParamArray PI_Ctls As Control())
        For Each c As Control In PI_Ctls
            If TypeOf c Is Panel Then
                ClearInput(c.Controls.Cast(Of Control).ToArray())
            ElseIf TypeOf c Is CheckBox Then
                CType(c, CheckBox).Checked = False
            ElseIf TypeOf c Is GrapeCity.Win.Editors.EditBase OrElse c.Name.StartsWith("lbl") Then
                c.Text = ""
            End If
        Next
    End Sub

End Module
