Imports System.ComponentModel
Imports System.Reflection

' コードボックスのマスタ引き。マスタごとに Private Function FncMst_<CdBoxMstType>(PI_Sansyo, ByRef PO_Rm, ByRef PO_Nm1,
' ByRef PO_Nm2) As Integer (0 = あり、15 = なし・取消、-255 = エラー) をこのクラスの Partial として書く。
Partial Public Class Ctl_GcCdBox

    ''' <summary>
    ''' Only FncMst_Tanto sets this. When there is no hit outside the reference screen, it still
    ''' receives the current FK02.gusrFK02_Tanto record.
    ''' </summary>
    Public Property usrTanto As FK02.gtypTanto_Rec          '引いた担当者

    ' コードをマスタで引き、略称・名称をラベルに出す (無いコードはラベルを消し、orgInvalidCdClear ならコードも消す)
    Public Function CdCheck() As Integer
        Return FncCdCheck(False)
    End Function

    ' PI_Sansyo = True: 参照画面で選ぶ (取消なら何も変えない)
    Private Function FncCdCheck(ByVal PI_Sansyo As Boolean) As Integer
        ' Invoke writes the ByRef outputs of FncMst_* back into args(1) to args(3), which is why
        ' the labels read args afterwards. The "" defaults clear the labels when no lookup runs.
        Dim args As Object() = {PI_Sansyo, "", "", ""}
        ' An empty code without the reference screen skips the lookup and counts as 15 (not
        ' found).
        Dim rtn As Integer = 15
        If PI_Sansyo OrElse Me.Text.Trim <> "" Then
            ' The method name comes from the enum name, e.g. Tanto gives FncMst_Tanto. Each
            ' CdBoxMstType member therefore needs a private function of exactly that name.
            Dim mi As MethodInfo = GetType(Ctl_GcCdBox).GetMethod("FncMst_" & orgTargetMaster.ToString, BindingFlags.NonPublic Or BindingFlags.Instance)
            rtn = CInt(mi.Invoke(Me, args))
        End If
        ' A cancel or error on the reference screen returns before touching the code or the
        ' labels.
        If PI_Sansyo AndAlso rtn <> 0 Then Return rtn
        If rtn <> 0 AndAlso orgInvalidCdClear Then Me.Text = ""
        If orgLabelRm IsNot Nothing Then orgLabelRm.Text = CStr(args(1))
        If orgLabelNm1 IsNot Nothing Then orgLabelNm1.Text = CStr(args(2))
        If orgLabelNm2 IsNot Nothing Then orgLabelNm2.Text = CStr(args(3))
        Return rtn
    End Function

    ''' <summary>
    ''' Returning early on a reference-screen cancel keeps the previous usrTanto.
    ''' </summary>
    Private Function FncMst_Tanto(ByVal PI_Sansyo As Boolean, ByRef PO_Rm As String, ByRef PO_Nm1 As String, ByRef PO_Nm2 As String) As Integer
        Dim rtn As Integer = FK02.FK02_Search_Tanto(Me.Text, PI_Sansyo, orgSiyoFlg, "", "")
        If PI_Sansyo AndAlso rtn <> 0 Then Return rtn
        usrTanto = FK02.gusrFK02_Tanto
        ' On a hit, the box text is replaced by the trimmed master code. Nm2 is never filled here,
        ' so its label is cleared.
        If rtn = 0 Then Me.Text = usrTanto.TAN_CD.Trim
        PO_Rm = usrTanto.TAN_RM.Trim : PO_Nm1 = usrTanto.TAN_NM.Trim
        Return rtn
    End Function

    Private Function FncMst_Buka(ByVal PI_Sansyo As Boolean, ByRef PO_Rm As String, ByRef PO_Nm1 As String, ByRef PO_Nm2 As String) As Integer
        Dim rtn As Integer = FK02.FK02_Search_Buka(Me.Text, PI_Sansyo, "")
        ' Only the name is returned, through PO_Rm. Nm1 and Nm2 stay "", so those labels are
        ' cleared.
        If rtn = 0 Then Me.Text = FK02.gusrFK02_Buka.BUKA_CD.Trim
        PO_Rm = FK02.gusrFK02_Buka.BUKA_NM.Trim
        Return rtn
    End Function

    Private Function FncMst_Hin(ByVal PI_Sansyo As Boolean, ByRef PO_Rm As String, ByRef PO_Nm1 As String, ByRef PO_Nm2 As String) As Integer
        Dim rtn As Integer = FK02.FK02_Search_Hin(Me.Text, PI_Sansyo, "", orgSiyoFlg)
        If rtn = 0 Then Me.Text = FK02.gusrFK02_Hin.HIN_CD.Trim
        PO_Rm = FK02.gusrFK02_Hin.HIN_NM.Trim
        Return rtn
    End Function

    ' F4・スペースで参照画面 (orgNeedKeyDownSansyo)
    Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
        ' The base runs first, so a key already handled by another handler skips the reference
        ' screen.
        MyBase.OnKeyDown(e)
        If e.Handled OrElse Not orgNeedKeyDownSansyo OrElse Me.ReadOnly Then Return
        ' Space opens the screen only without modifiers; Shift+Space and similar keys pass
        ' through.
        If e.KeyCode = Keys.F4 OrElse (e.KeyCode = Keys.Space AndAlso e.Modifiers = Keys.None) Then
            e.Handled = True
            ' Suppressing the key press keeps the space or F4 from reaching the text.
            e.SuppressKeyPress = True
            FncCdCheck(True)
        End If
    End Sub

    ' 変更されたコードは検証時に引く (orgNeedValidCheck)
    Protected Overrides Sub OnValidating(ByVal e As CancelEventArgs)
        MyBase.OnValidating(e)
        ' Only edited text is looked up. Resetting Modified stops the next validation from
        ' repeating the lookup when nothing changed.
        If orgNeedValidCheck AndAlso Modified Then
            CdCheck()
            Modified = False
        End If
    End Sub

End Class
