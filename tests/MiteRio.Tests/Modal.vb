Imports System.Windows.Forms
Imports System.Reflection

''' <summary>
''' テスト中に開くモーダル画面 (参照画面、プレビュー、メッセージボックス) に答える。開いた画面ごとに PI_Act を呼ぶ
''' (メッセージボックスは本文を Messages に残し、PI_MsgResult で閉じる)。Dispose で止める。
''' </summary>
Public Class Modal
    Implements IDisposable

    ''' <summary>
    ''' Text of each answered message box, in the order they opened.
    ''' </summary>
    Public ReadOnly Messages As New List(Of String)
    Private ReadOnly m_Act As Action(Of Form)
    Private ReadOnly m_MsgResult As DialogResult
    ''' <summary>
    ''' Idle fires again and again while a dialog stays open, so this set makes each form handled
    ''' only once.
    ''' </summary>
    Private ReadOnly m_Seen As New HashSet(Of Form)

    Public Sub New(Optional ByVal PI_Act As Action(Of Form) = Nothing, Optional ByVal PI_MsgResult As DialogResult = DialogResult.OK)
        m_Act = PI_Act
        m_MsgResult = PI_MsgResult
        AddHandler Application.Idle, AddressOf OnIdle
    End Sub

    Private Sub OnIdle(sender As Object, e As EventArgs)
        ' Copies OpenForms first, because closing a form changes the collection during the loop.
        For Each f As Form In New List(Of Form)(Application.OpenForms.Cast(Of Form))
            If Not f.Modal OrElse Not f.Visible OrElse m_Seen.Contains(f) Then Continue For
            m_Seen.Add(f)
            ' A form whose type declares a private msgbox_text field is taken as a message box;
            ' setting DialogResult on a modal form closes it.
            Dim fld As FieldInfo = f.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic)
            If fld IsNot Nothing Then
                Messages.Add(CStr(fld.GetValue(f)))
                f.DialogResult = m_MsgResult
            ElseIf m_Act IsNot Nothing Then
                m_Act(f)
            Else
                ' With no action given, any other modal form is simply closed.
                f.Close()
            End If
        Next
    End Sub

    ' 画面のフィールド・プロパティ (Private も) を読む、メソッドを呼ぶ
    Public Shared Function GetMember(ByVal PI_Obj As Object, ByVal PI_Name As String) As Object
        Dim t As Type = PI_Obj.GetType()
        Do While t IsNot Nothing
            ' DeclaredOnly plus the walk up BaseType finds private fields declared in base
            ' classes, which one GetField call on the derived type would skip; Nothing comes back
            ' when no type declares the name.
            Dim fld As FieldInfo = t.GetField(PI_Name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.DeclaredOnly)
            If fld IsNot Nothing Then Return fld.GetValue(PI_Obj)
            t = t.BaseType
        Loop
        Return Nothing
    End Function
    Public Shared Function CallMethod(ByVal PI_Obj As Object, ByVal PI_Name As String, ParamArray PI_Args As Object()) As Object
        Return PI_Obj.GetType().GetMethod(PI_Name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).Invoke(PI_Obj, PI_Args)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Must be called, or the handler keeps answering dialogs opened by later tests.
        RemoveHandler Application.Idle, AddressOf OnIdle
    End Sub

End Class
