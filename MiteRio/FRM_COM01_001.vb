''' <summary>
''' 画面の基本フォーム。タイトル (pnlTitle/lblFrmTitle)、本体 (pnl1)、ファンクションキー (pnlFoot の btnF1～btnF12)。
''' F1～F12 のキーとボタンは SubF1Syori～SubF12Syori を呼ぶ。F12 は画面を閉じる。
''' </summary>
Public Class FRM_COM01_001
    Inherits Form

    ' SyoriBtnChg で切り替える処理ボタン
    Public Enum SyoriBtnIdxCom
        ''' <summary>
        ''' SyoriBtnChg adds 5 to the value, so F5 (0) maps to btnF5; the order must run F5 to F11.
        ''' </summary>
        F5
        F6
        F7
        F8
        F9
        F10
        F11
    End Enum

    ' 処理ボタンの状態 (使用不可、使用可、処理中)
    Public Enum SyoriBtnState
        OutOfUse
        CanUse
        InUse
    End Enum

    ''' <summary>
    ''' Container for components the form owns.
    ''' </summary>
    Protected components As System.ComponentModel.IContainer

    Protected Friend WithEvents pnlTitle As Panel
    Protected Friend WithEvents lblFrmTitle As Label
    Protected Friend WithEvents pnl1 As Panel
    Protected Friend WithEvents pnlFoot As Panel

    Public WithEvents btnF1 As Button
    Public WithEvents btnF2 As Button
    Public WithEvents btnF3 As Button
    Public WithEvents btnF4 As Button
    Public WithEvents btnF5 As Button
    Public WithEvents btnF6 As Button
    Public WithEvents btnF7 As Button
    Public WithEvents btnF8 As Button
    Public WithEvents btnF9 As Button
    Public WithEvents btnF10 As Button
    Public WithEvents btnF11 As Button
    Public WithEvents btnF12 As Button
    Protected Friend WithEvents lblF5 As Label
    Protected Friend WithEvents lblF6 As Label
    Protected Friend WithEvents lblF7 As Label
    Protected Friend WithEvents lblF8 As Label
    Protected Friend WithEvents lblF9 As Label
    Protected Friend WithEvents lblF10 As Label
    Protected Friend WithEvents lblF11 As Label
    Protected Friend WithEvents lblF12 As Label

    Public Sub New()
        Me.SuspendLayout()
        Me.pnlTitle = New Panel With {.Dock = DockStyle.Top, .Height = 34, .BackColor = Color.Navy, .Name = "pnlTitle"}
        Me.lblFrmTitle = New Label With {.Dock = DockStyle.Fill, .ForeColor = Color.White, .TextAlign = ContentAlignment.MiddleLeft,
                                         .Font = New Font(Me.Font.FontFamily, 14, FontStyle.Bold), .Name = "lblFrmTitle"}
        Me.pnlTitle.Controls.Add(Me.lblFrmTitle)
        Me.pnlFoot = New Panel With {.Dock = DockStyle.Bottom, .Height = 44, .Name = "pnlFoot"}
        Me.pnl1 = New Panel With {.Dock = DockStyle.Fill, .Name = "pnl1"}

        ' F1～F4 は画面が文字を付けるまで隠す (隠れたボタンは F キーを取らず、入力欄の F4 参照などに渡る)
        Dim btns As Button() = New Button(11) {}
        ' Buttons step 64 pixels with 6 more per group of four: i = 4 (F5) gives 4 + 256 + 6 =
        ' 266, i = 11 gives 720; F1 to F4 start hidden and F12 reads 終了.
        For i As Integer = 0 To 11
            btns(i) = New Button With {.Name = "btnF" & (i + 1), .Text = If(i = 11, "終了", ""), .Size = New Size(60, 26),
                                       .Location = New Point(4 + i * 64 + (i \ 4) * 6, 16), .TabStop = False, .Visible = (i >= 4)}
            Me.pnlFoot.Controls.Add(btns(i))
        Next
        ' Assigning the WithEvents fields hooks the Handles clauses below to these buttons.
        btnF1 = btns(0) : btnF2 = btns(1) : btnF3 = btns(2) : btnF4 = btns(3) : btnF5 = btns(4) : btnF6 = btns(5)
        btnF7 = btns(6) : btnF8 = btns(7) : btnF9 = btns(8) : btnF10 = btns(9) : btnF11 = btns(10) : btnF12 = btns(11)
        ' Each label sits above its button; lblF1 to lblF4 have no field and are found by name.
        Dim lbls As Label() = New Label(11) {}
        For i As Integer = 0 To 11
            lbls(i) = New Label With {.Name = "lblF" & (i + 1), .Text = "F" & (i + 1), .AutoSize = False, .Size = New Size(60, 14),
                                      .TextAlign = ContentAlignment.MiddleCenter, .Location = New Point(btns(i).Left, 2), .Visible = (i >= 4)}
            Me.pnlFoot.Controls.Add(lbls(i))
        Next
        lblF5 = lbls(4) : lblF6 = lbls(5) : lblF7 = lbls(6) : lblF8 = lbls(7) : lblF9 = lbls(8) : lblF10 = lbls(9) : lblF11 = lbls(10) : lblF12 = lbls(11)

        ' pnl1 is added first so it is docked last and fills what the title and footer leave.
        Me.Controls.Add(Me.pnl1)
        Me.Controls.Add(Me.pnlFoot)
        Me.Controls.Add(Me.pnlTitle)
        ' Lets OnKeyDown see F keys before the focused control.
        Me.KeyPreview = True
        Me.ClientSize = New Size(810, 570)
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.ResumeLayout(False)
    End Sub

    ' 処理ボタンの状態を切り替える
    Public Sub SyoriBtnChg(ByVal PI_Idx As SyoriBtnIdxCom, ByVal PI_State As SyoriBtnState)
        ' For F7 the index 2 + 5 = 7 gives btnF7; only CanUse enables the button, InUse shows it
        ' disabled in orange.
        Dim btn As Button = FuncButton(CInt(PI_Idx) + 5)
        btn.Enabled = (PI_State = SyoriBtnState.CanUse)
        btn.BackColor = If(PI_State = SyoriBtnState.InUse, Color.Orange, SystemColors.Control)
    End Sub

    ' 画面が F1～F4 に文字を付けたら、そのボタンと F 番号を表示する
    Private Sub btnF1_4_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles btnF1.TextChanged, btnF2.TextChanged, btnF3.TextChanged, btnF4.TextChanged
        Dim btn As Button = CType(sender, Button)
        btn.Visible = (btn.Text <> "")
        ' The label name comes from the button name: "btnF3".Substring(3) = "F3", giving "lblF3".
        pnlFoot.Controls("lbl" & btn.Name.Substring(3)).Visible = (btn.Text <> "")
    End Sub

    Private Function FuncButton(ByVal PI_No As Integer) As Button
        ' PI_No is 1-based: 1 gives btnF1, 12 gives btnF12.
        Return {btnF1, btnF2, btnF3, btnF4, btnF5, btnF6, btnF7, btnF8, btnF9, btnF10, btnF11, btnF12}(PI_No - 1)
    End Function

    ' F1～F12 キーは表示中で使用可のボタンと同じ処理をする
    Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
        MyBase.OnKeyDown(e)
        ' Keys already handled by the base, keys with a modifier such as Shift, and keys outside
        ' F1 to F12 are ignored; F1 to F12 are consecutive key codes.
        If e.Handled OrElse e.Modifiers <> Keys.None OrElse e.KeyCode < Keys.F1 OrElse e.KeyCode > Keys.F12 Then Return
        ' F9 gives 8 + 1 = 9, so btnF9.
        Dim btn As Button = FuncButton(e.KeyCode - Keys.F1 + 1)
        If btn.Visible AndAlso btn.Enabled Then
            e.Handled = True
            ' Focus moves to the button first so the control being edited gets its leave events
            ' before the handler runs.
            btn.Focus()
            btn.PerformClick()
        End If
    End Sub

    Private Sub btnF_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnF1.Click, btnF2.Click, btnF3.Click, btnF4.Click, btnF5.Click, btnF6.Click,
        btnF7.Click, btnF8.Click, btnF9.Click, btnF10.Click, btnF11.Click, btnF12.Click
        ' The number after "btnF" picks the handler: "btnF10".Substring(4) = "10"; it relies on
        ' the names set in New.
        Select Case CInt(CType(sender, Button).Name.Substring(4))
            Case 1 : SubF1Syori()
            Case 2 : SubF2Syori()
            Case 3 : SubF3Syori()
            Case 4 : SubF4Syori()
            Case 5 : SubF5Syori()
            Case 6 : SubF6Syori()
            Case 7 : SubF7Syori()
            Case 8 : SubF8Syori()
            Case 9 : SubF9Syori()
            Case 10 : SubF10Syori()
            Case 11 : SubF11Syori()
            Case 12 : SubF12Syori()
        End Select
    End Sub

    ''' <summary>
    ''' The F handlers do nothing here; screens override the ones they use.
    ''' </summary>
    Protected Overridable Sub SubF1Syori()
    End Sub
    Protected Overridable Sub SubF2Syori()
    End Sub
    Protected Overridable Sub SubF3Syori()
    End Sub
    Protected Overridable Sub SubF4Syori()
    End Sub
    Protected Overridable Sub SubF5Syori()
    End Sub
    Protected Overridable Sub SubF6Syori()
    End Sub
    Protected Overridable Sub SubF7Syori()
    End Sub
    Protected Overridable Sub SubF8Syori()
    End Sub
    Protected Overridable Sub SubF9Syori()
    End Sub
    Protected Overridable Sub SubF10Syori()
    End Sub
    Protected Overridable Sub SubF11Syori()
    End Sub
    ' 終了
    Protected Overridable Sub SubF12Syori()
        ' The F12 button and key both close the screen.
        Me.Close()
    End Sub

End Class
