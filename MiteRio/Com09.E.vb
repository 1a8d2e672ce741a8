''' <summary>
''' 画面操作の共通処理。
''' </summary>
Partial Public Module Com09

    ' PI_Ctl の次 (PI_Forward = False なら前) のコントロールにフォーカスを移す
    Public Sub SetFocusToNextControl(ByVal PI_Container As Control, ByVal PI_Ctl As Control, ByVal PI_Forward As Boolean, ByVal PI_TabStopOnly As Boolean, ByVal PI_Nested As Boolean)
        PI_Container.SelectNextControl(PI_Ctl, PI_Forward, PI_TabStopOnly, PI_Nested, True)
    End Sub

End Module
