''' <summary>
''' 画面操作の共通処理。
''' </summary>
Public Module Com09

    ' PI_Ctl の次 (PI_Forward = False なら前) のコントロールにフォーカスを移す (PI_Nested: 子コントロールも対象)
    Public Sub SetFocusToNextControl(ByVal PI_Form As Control, ByVal PI_Ctl As Control, ByVal PI_Forward As Boolean, ByVal PI_TabStopOnly As Boolean, ByVal PI_Nested As Boolean)
        PI_Form.SelectNextControl(PI_Ctl, PI_Forward, PI_TabStopOnly, PI_Nested, True)
    End Sub

End Module
