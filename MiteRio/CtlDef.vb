Imports GrapeCity.Win.Editors

''' <summary>
''' 入力コントロール共通の定義 (色、ショートカットキー)。
''' </summary>
Public Module CtlDef

    ''' <summary>
    ''' Read by Ctl_GcColor.GetBackColor and Attach, so changing a value here changes every
    ''' colour-attached input control.
    ''' </summary>
    Public ReadOnly normalBackColor As Color = SystemColors.Window          '通常
    Public ReadOnly focusBackColor As Color = Color.FromArgb(255, 255, 192) 'フォーカス中
    Public ReadOnly lockedBackColor As Color = Color.FromArgb(230, 230, 230) '入力不可
    Public ReadOnly btnColorMemoOn As Color = Color.Gold                    'メモあり
    Public ReadOnly btnColorMemoOff As Color = SystemColors.Control         'メモなし

    ' フォームの日付とコンボボックスに、スペースキーでドロップダウンを開閉するショートカットを設定する
    ' (PI_Exclude のコントロールは除く。PI_Child = True なら子コンテナの中も)
    Public Sub SetShortcuts(ByVal PI_Form As Control, ByVal PI_Shortcut As GcShortcut, ByVal PI_Exclude As Object, ByVal PI_Child As Boolean)
        ' Only direct children are walked here; nesting is handled by the recursive call below.
        For Each ctl As Control In PI_Form.Controls
            ' Exclusion is by reference. An excluded container is not descended into, so its
            ' children are skipped too.
            If ctl Is PI_Exclude Then Continue For
            If TypeOf ctl Is GcDateTime OrElse TypeOf ctl Is GcComboBox Then
                ' Space is bound to the SwitchDropDown action on the same control.
                PI_Shortcut.SetShortcuts(ctl, New ShortcutCollection({Keys.Space}, {ctl}, {"SwitchDropDown"}))
            ElseIf PI_Child AndAlso Not TypeOf ctl Is EditBase Then
                SetShortcuts(ctl, PI_Shortcut, PI_Exclude, PI_Child)
            End If
        Next
    End Sub

    ' ドロップダウンが開いている入力コントロールか
    Public Function GetCustomControlIsDroppedDown(ByVal PI_Control As Control) As Boolean
        Return TypeOf PI_Control Is EditBase AndAlso CType(PI_Control, EditBase).DroppedDown
    End Function

End Module
