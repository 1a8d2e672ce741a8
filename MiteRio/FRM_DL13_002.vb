''' <summary>
''' 引取書 詳細設定。共有設定 (数量の小数点以下が全て 0 のときの印字方法、運用設定に保存) と、
''' 引取確認書・引取伝票 兼 検収確認書のプリンタ (INI の FRM_DL13_001 に保存) を設定する。OK(F5)、ｷｬﾝｾﾙ(Esc)。
''' </summary>
Public Class FRM_DL13_002
    Inherits Form

    ''' <summary>
    ''' The three radio buttons are added to this group box, so checking one clears the other two.
    ''' </summary>
    Private ReadOnly grpJoken1 As New GroupBox With {.Text = "共有設定", .Location = New Point(8, 8), .Size = New Size(420, 70)}
    Private ReadOnly radSurDecInjiNasi As New Ctl_ColorRadio With {.Text = "右詰", .Location = New Point(70, 40), .AutoSize = True}
    Private ReadOnly radSurDecInjiSpace As New Ctl_ColorRadio With {.Text = "ｽﾍﾟｰｽ埋め", .Location = New Point(150, 40), .AutoSize = True}
    Private ReadOnly radSurDecInjiZero As New Ctl_ColorRadio With {.Text = "0を印字", .Location = New Point(260, 40), .AutoSize = True}
    Private ReadOnly grpJoken4 As New GroupBox With {.Text = "印刷設定", .Location = New Point(8, 84), .Size = New Size(420, 80)}
    ''' <summary>
    ''' Two combos, created in the constructor. Index i matches the label title (0 = 正, 1 = 控) and
    ''' MDL_DL13_001.m_iniKeyPrinterNm(i).
    ''' </summary>
    Friend ReadOnly cboPrinter(1) As Ctl_GcColorCombo
    Private WithEvents btnOk As New Button With {.Text = "OK(F5)", .Location = New Point(250, 172), .Size = New Size(85, 26)}
    Private WithEvents btnCancel As New Button With {.Text = "ｷｬﾝｾﾙ(Esc)", .Location = New Point(343, 172), .Size = New Size(85, 26)}

    Public Sub New()
        Dim msgText As String = ""
        Try
            Me.Name = "FRM_DL13_002"
            Me.Text = "引取書　詳細設定"
            Me.FormBorderStyle = FormBorderStyle.FixedDialog
            Me.StartPosition = FormStartPosition.CenterParent
            Me.MaximizeBox = False : Me.MinimizeBox = False
            Me.KeyPreview = True
            Me.ClientSize = New Size(436, 206)
            grpJoken1.Controls.Add(New Label With {.Text = "小数点以下が全て0の場合の印字方法", .Location = New Point(10, 18), .AutoSize = True})
            grpJoken1.Controls.Add(New Label With {.Text = "数量", .Location = New Point(10, 42), .AutoSize = True})
            grpJoken1.Controls.AddRange(New Control() {radSurDecInjiNasi, radSurDecInjiSpace, radSurDecInjiZero})
            For i As Integer = 0 To 1
                ' The array literal picks the title by i. The labels sit 26 px apart, in line with
                ' their combos.
                grpJoken4.Controls.Add(New Label With {.Text = {MDL_DL13_001.C_DOCUMENT_TITLE_HIKI_SEI, MDL_DL13_001.C_DOCUMENT_TITLE_HIKI_HIKAE}(i),
                                                       .Location = New Point(10, 22 + i * 26), .AutoSize = True})
                cboPrinter(i) = New Ctl_GcColorCombo With {.Location = New Point(160, 20 + i * 26), .Size = New Size(250, 20), .DropDownStyle = ComboBoxStyle.DropDownList}
                grpJoken4.Controls.Add(cboPrinter(i))
            Next
            Me.Controls.AddRange(New Control() {grpJoken1, grpJoken4, btnOk, btnCancel})

            ' Any value other than Zero or Space, including Nasi, selects 右詰.
            Select Case MDL_DL13_001.m_Joken.SurInjiDecZero
                Case MDL_DL13_001.enmInjiDecimalZero.Zero
                    radSurDecInjiZero.Checked = True
                Case MDL_DL13_001.enmInjiDecimalZero.Space
                    radSurDecInjiSpace.Checked = True
                Case Else
                    radSurDecInjiNasi.Checked = True
            End Select

            'プリンタ: 前回のプリンタ (使えなければ通常使うプリンタ、それも無ければ先頭) を選ぶ
            For i As Integer = 0 To 1
                Dim strIniPrinter As String = ""
                Dim strDefPrinter As String = ""
                ' Replacing "002" with "001" reads from the FRM_DL13_001 section, so this dialog
                ' shares the printer settings of that screen.
                Com05.Com05_IniGet(FK01.gstrMyPgIniFullPath, Replace(Me.Name, "002", "001"), MDL_DL13_001.m_iniKeyPrinterNm(i), strIniPrinter)
                ' When this returns an empty string, the selection below falls back to
                ' strDefPrinter.
                Dim wanPrinter As String = Com02_CheckWanPrinter(strIniPrinter, "", False)
                ' Each printer is added with the same name as both text and value. strDefPrinter
                ' is passed here and then used as the fallback on the next line.
                For Each p As String In FK04_GetPrinter(strDefPrinter)
                    cboPrinter(i).AddList(p, p)
                Next
                ' If neither name is found and the list is not empty, the first printer is chosen.
                ' With no printers, nothing is selected.
                If FK04_GetComboSelectIndex(cboPrinter(i), If(wanPrinter <> "", wanPrinter, strDefPrinter), True, 0, 1) < 0 AndAlso cboPrinter(i).Items.Count > 0 Then
                    cboPrinter(i).SelectedIndex = 0
                End If
            Next

        Catch ex As Exception
            Dim sf As StackFrame = New StackTrace().GetFrame(0)
            msgText = ex.Message & vbNewLine & vbNewLine & sf.GetMethod().ReflectedType.ToString & vbNewLine & sf.GetMethod().Name
        Finally
            If (msgText <> "") Then
                MessageBox.Show(msgText, "引取書", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Me.DialogResult = DialogResult.Abort
            End If
        End Try
    End Sub

    Private Sub FRM_DL13_002_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' Keys are ignored while a dropdown is open, so Esc closes the list rather than the
        ' dialog. They are also ignored while the form is disabled.
        If CtlDef.GetCustomControlIsDroppedDown(Me.ActiveControl) OrElse Not Me.Enabled Then Exit Sub
        Select Case e.KeyCode
            Case Keys.Escape
                e.Handled = True
                ' Handled stops further key processing. The click handlers are called directly
                ' with Nothing, so they must not use their arguments.
                btnCancel_Click(Nothing, Nothing)
            Case Keys.F5
                e.Handled = True
                btnOk_Click(Nothing, Nothing)
        End Select
    End Sub

    ' 共有設定を運用設定に、プリンタを INI に保存して閉じる
    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        Dim msgText As String = ""
        Try
            With MDL_DL13_001.m_Joken
                ' Select Case True takes the first checked radio in the order Zero, Space;
                ' otherwise it falls to Nasi.
                Select Case True
                    Case radSurDecInjiZero.Checked
                        .SurInjiDecZero = MDL_DL13_001.enmInjiDecimalZero.Zero
                    Case radSurDecInjiSpace.Checked
                        .SurInjiDecZero = MDL_DL13_001.enmInjiDecimalZero.Space
                    Case Else
                        .SurInjiDecZero = MDL_DL13_001.enmInjiDecimalZero.Nasi
                End Select
            End With
            For i As Integer = 0 To 1
                ' With no printer selected the INI key is not written, so its previous value
                ' stays.
                If cboPrinter(i).SelectedItem IsNot Nothing Then
                    Com05.Com05_IniSet(FK01.gstrMyPgIniFullPath, Replace(Me.Name, "002", "001"), MDL_DL13_001.m_iniKeyPrinterNm(i), cboPrinter(i).SelectedItem.Text)
                End If
            Next
            ' m_Joken is filled above, before this write, so the saved shared setting is the one
            ' chosen here. If anything throws, the dialog stays open without a DialogResult.
            Call MDL_DL13_001.WriteUnyo_Kyoyu()
            Me.DialogResult = DialogResult.OK
            Me.Close()
        Catch ex As Exception
            Dim sf As StackFrame = New StackTrace().GetFrame(0)
            msgText = ex.Message & vbNewLine & vbNewLine & sf.GetMethod().ReflectedType.ToString & vbNewLine & sf.GetMethod().Name
        Finally
            If (msgText <> "") Then MessageBox.Show(msgText, "引取書", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        ' Cancel, and Esc through the key handler, close without touching m_Joken or the INI. A
        ' caller using ShowDialog gets DialogResult.Cancel.
        Me.Close()
    End Sub

End Class
