Imports System.ComponentModel
Imports GrapeCity.Win.Editors

''' <summary>
''' フォーカスで背景色が変わる入力コントロールの色の区分。入力可のときフォーカス中は focusBackColor、
''' 入力不可 (ReadOnly) のときは lockedBackColor (CtlDef)。
''' </summary>
Public Class Ctl_GcColor

    ''' <summary>
    ''' Normal is 0, so an unset ColorKbn means the normal colour.
    ''' </summary>
    Public Enum ColorKbn
        Normal
        Focus
        Locked
    End Enum

    Public Shared Function GetBackColor(ByVal PI_Kbn As ColorKbn) As Color
        Select Case PI_Kbn
            Case ColorKbn.Focus : Return CtlDef.focusBackColor
            Case ColorKbn.Locked : Return CtlDef.lockedBackColor
            ' Normal and any out-of-range value both give normalBackColor.
            Case Else : Return CtlDef.normalBackColor
        End Select
    End Function

    ' 入力コントロールの背景色を、フォーカスの出入りと ReadOnly の切り替えで変える
    Friend Shared Sub Attach(ByVal PI_Ctl As EditBase)
        ' One handler serves all three events and recomputes from current state. ReadOnly wins
        ' over focus, so a read-only box stays grey even while focused. ContainsFocus also counts
        ' focus held by a child of the editor.
        Dim paint As EventHandler = Sub(s, e) PI_Ctl.BackColor = GetBackColor(If(PI_Ctl.ReadOnly, ColorKbn.Locked, If(PI_Ctl.ContainsFocus, ColorKbn.Focus, ColorKbn.Normal)))
        AddHandler PI_Ctl.GotFocus, paint
        AddHandler PI_Ctl.LostFocus, paint
        ' Hooking ReadOnlyChanged makes the colour follow ReadOnly changes made in code, not just
        ' focus moves.
        AddHandler PI_Ctl.ReadOnlyChanged, paint
    End Sub

    ' チェックボックス・ラジオボタンはフォーカス中だけ背景色を付ける
    Friend Shared Sub Attach(ByVal PI_Ctl As ButtonBase)
        ' Buttons get only focus handling; ReadOnly does not apply to them.
        AddHandler PI_Ctl.GotFocus, Sub(s, e) PI_Ctl.BackColor = CtlDef.focusBackColor
        ' Transparent on leave lets the parent's background show through again.
        AddHandler PI_Ctl.LostFocus, Sub(s, e) PI_Ctl.BackColor = Color.Transparent
    End Sub

End Class

Public Class Ctl_GcColorText
    Inherits GcTextBox

    Public Sub New()
        ' The ControlChars constructor attaches handlers, and the container constructor chains
        ' here, so each instance is attached exactly once.
        Ctl_GcColor.Attach(Me)
    End Sub
    Public Sub New(ByVal container As IContainer)
        Me.New()
        ' Adding to the designer container ties this control's disposal to that container.
        container.Add(Me)
    End Sub

End Class

Public Class Ctl_GcColorDate
    Inherits GcDate

    Public Sub New()
        Ctl_GcColor.Attach(Me)
    End Sub
    Public Sub New(ByVal container As IContainer)
        Me.New()
        container.Add(Me)
    End Sub

    ' 不正な値のときの処理
    Public Property orgInvalidValueAction As ValueProcessOption
        Get
            Return Me.InvalidValueAction
        End Get
        Set(ByVal value As ValueProcessOption)
            Me.InvalidValueAction = value
        End Set
    End Property

    ' 入力できる最大日付、最小日付 ("yyyy/MM/dd")
    Public Property orgMaxValue As String
        Get
            ' The getter drops the time part that the setter adds.
            Return Me.MaxDate.ToString("yyyy/MM/dd")
        End Get
        Set(ByVal value As String)
            ' Setting the maximum to the last tick of the day accepts the whole date. For example,
            ' "2030/12/31" allows values up to 23:59:59.9999999 on that day. CDate throws on an
            ' unparsable string.
            Me.MaxDate = CDate(value).Date.AddTicks(TimeSpan.TicksPerDay - 1)
        End Set
    End Property
    Public Property orgMinValue As String
        Get
            Return Me.MinDate.ToString("yyyy/MM/dd")
        End Get
        Set(ByVal value As String)
            ' The minimum is midnight of the given date.
            Me.MinDate = CDate(value).Date
        End Set
    End Property

End Class

''' <summary>書式を持たない日付 (時刻など、フィールドはデザイナが決める)。orgDisableArrowKeys で上下キーの増減を止める。</summary>
Public Class Ctl_GcColorDate_NoFormat
    Inherits Ctl_GcColorDate

    ''' <summary>
    ''' The implicit base call runs Ctl_GcColorDate.New, which attaches the colour handlers.
    ''' </summary>
    Public Sub New()
    End Sub
    Public Sub New(ByVal container As IContainer)
        MyBase.New(container)
    End Sub

    Public Property orgDisableArrowKeys As Boolean

    Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
        ' Handled is set before calling the base, so the key is already marked handled when the
        ' base runs.
        If orgDisableArrowKeys AndAlso (e.KeyCode = Keys.Up OrElse e.KeyCode = Keys.Down) Then e.Handled = True
        MyBase.OnKeyDown(e)
    End Sub
End Class

Public Class Ctl_GcColorNum
    Inherits GcNumber

    Public Sub New()
        Ctl_GcColor.Attach(Me)
    End Sub
    Public Sub New(ByVal container As IContainer)
        Me.New()
        container.Add(Me)
    End Sub

    Public Property orgDisableArrowKeys As Boolean

    Public Property orgInvalidValueAction As ValueProcessOption
        Get
            Return Me.InvalidValueAction
        End Get
        Set(ByVal value As ValueProcessOption)
            Me.InvalidValueAction = value
        End Set
    End Property

    Public Property orgMaxValue As Decimal
        Get
            Return Me.MaxValue
        End Get
        Set(ByVal value As Decimal)
            Me.MaxValue = value
        End Set
    End Property
    Public Property orgMinValue As Decimal
        Get
            Return Me.MinValue
        End Get
        Set(ByVal value As Decimal)
            Me.MinValue = value
        End Set
    End Property

    Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
        ' Same handling as Ctl_GcColorDate_NoFormat: Handled is set before calling the base.
        If orgDisableArrowKeys AndAlso (e.KeyCode = Keys.Up OrElse e.KeyCode = Keys.Down) Then e.Handled = True
        MyBase.OnKeyDown(e)
    End Sub
End Class

Public Class Ctl_GcColorCombo
    Inherits GcComboBox

    Public Sub New()
        Ctl_GcColor.Attach(Me)
    End Sub
    Public Sub New(ByVal container As IContainer)
        Me.New()
        container.Add(Me)
    End Sub

    ' 表示文字と Tag の項目を 1 つ加える
    Public Sub AddList(ByVal PI_Text As String, ByVal PI_Tag As String)
        Dim item As New ListItem
        ' The display text goes in a single SubItem; the code is kept separately in Tag.
        item.SubItems.Add(New SubItem With {.Value = PI_Text})
        item.Tag = PI_Tag
        Me.Items.Add(item)
    End Sub

End Class

Public Class Ctl_ColorCheck
    Inherits CheckBox

    Public Sub New()
        ' Resolves to the ButtonBase overload, so only focus colouring applies.
        Ctl_GcColor.Attach(Me)
    End Sub
End Class

Public Class Ctl_ColorRadio
    Inherits RadioButton

    Public Sub New()
        ' Resolves to the ButtonBase overload, as Ctl_ColorCheck does.
        Ctl_GcColor.Attach(Me)
    End Sub
End Class
