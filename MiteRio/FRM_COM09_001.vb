''' <summary>
''' 処理中画面。処理の段階 (PI_Steps) を並べ、進捗バーと中止ボタンを出す。生成すると表示される。
''' SetBarValue でバーの最大値と現在値を決め、CountUp(段階) で 1 つ進めて現在の段階を示す。
''' </summary>
Public Class FRM_COM09_001
    Inherits Form

    Private m_lblSteps As New List(Of Label)
    Private m_bar As New ProgressBar With {.Location = New Point(12, 0), .Size = New Size(300, 18)}
    Private m_blnCancel As Boolean

    ''' <summary>
    ''' Steps are stacked 22 px apart from y = 12, with the bar below them and the cancel button
    ''' below the bar. For three steps, y ends at 78, the bar top is 82, the button top is 108 and
    ''' the client height is 140.
    ''' </summary>
    Public Sub New(ByRef PI_Owner As Form, ByVal PI_CanCancel As Boolean, ByVal PI_Steps As String())
        Me.Text = "処理中"
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.ControlBox = False
        Me.StartPosition = FormStartPosition.CenterParent
        Dim y As Integer = 12
        For Each s As String In PI_Steps
            Dim lbl As New Label With {.Text = s, .Location = New Point(12, y), .AutoSize = True}
            m_lblSteps.Add(lbl)
            Me.Controls.Add(lbl)
            y += 22
        Next
        m_bar.Top = y + 4
        Me.Controls.Add(m_bar)
        Dim btnCancel As New Button With {.Text = "中止", .Location = New Point(237, y + 30), .Visible = PI_CanCancel}
        AddHandler btnCancel.Click, Sub() m_blnCancel = True
        Me.Controls.Add(btnCancel)
        Me.ClientSize = New Size(324, y + 62)
        ' Starts with the first step in bold and no step greyed.
        CountUpStep(0)
        If PI_Owner IsNot Nothing Then
            Me.Location = New Point(PI_Owner.Left + (PI_Owner.Width - Me.Width) \ 2, PI_Owner.Top + (PI_Owner.Height - Me.Height) \ 2)
            Me.StartPosition = FormStartPosition.Manual
        End If
        ' Shown modeless, and DoEvents lets the window paint before the caller's long work
        ' continues on the same thread.
        Me.Show(PI_Owner)
        Application.DoEvents()
    End Sub

    ' 中止ボタンが押されたか
    Public ReadOnly Property CancelClicked As Boolean
        Get
            ' Becomes True only while messages are pumped, which the DoEvents calls in this class
            ' do; callers poll it between units of work.
            Return m_blnCancel
        End Get
    End Property

    ' バーの最大値と現在値 (PI_Min は最小値)
    Public Sub SetBarValue(ByVal PI_Max As Integer, ByVal PI_Min As Integer, ByVal PI_Value As Integer)
        m_bar.Minimum = PI_Min
        ' Raising Maximum to at least PI_Min, and clamping Value into the range, avoids the
        ' out-of-range exception ProgressBar throws when Value is set outside Minimum..Maximum.
        m_bar.Maximum = Math.Max(PI_Max, PI_Min)
        m_bar.Value = Math.Min(Math.Max(PI_Value, m_bar.Minimum), m_bar.Maximum)
        Application.DoEvents()
    End Sub

    ' 段階 PI_Step を現在の段階にしてバーを 1 進める
    Public Sub CountUp(Optional ByVal PI_Step As Integer = 0)
        CountUpStep(PI_Step)
        ' Stops at Maximum, so extra calls only move the highlighted step.
        If m_bar.Value < m_bar.Maximum Then m_bar.Value += 1
        Application.DoEvents()
    End Sub

    Private Sub CountUpStep(ByVal PI_Step As Integer)
        For i As Integer = 0 To m_lblSteps.Count - 1
            m_lblSteps(i).Font = New Font(Me.Font, If(i = PI_Step, FontStyle.Bold, FontStyle.Regular))
            ' Steps before PI_Step are greyed as finished, PI_Step itself is bold, and later steps
            ' stay black and regular.
            m_lblSteps(i).ForeColor = If(i < PI_Step, Color.Gray, Color.Black)
        Next
    End Sub

End Class
