' 画面を前面へ (014・020・006 が呼ぶ。C の FK01.DR53 と同じもの: main に来たらどちらか一方を残す)
Partial Public Module FK01

    ' ウィンドウ PI_hWnd の画面を前面へ (最小化されていれば元に戻す)
    Public Sub FK01_FncToTopGamenEx(ByRef PI_hWnd As IntPtr, ByRef PO_ErrMsg As String)
        Dim frm As Form = TryCast(Control.FromHandle(PI_hWnd), Form)
        If frm IsNot Nothing AndAlso frm.WindowState = FormWindowState.Minimized Then frm.WindowState = FormWindowState.Normal
        FK01_FncToTopGamen(PI_hWnd, PO_ErrMsg)
    End Sub

End Module
