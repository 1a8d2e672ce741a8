Imports System.IO
Imports System.Text

''' <summary>
''' ファイルと INI の共通処理。INI は [セクション] と キー=値 の行からなる Shift-JIS のテキスト。
''' </summary>
Public Module Com05

    ''' <summary>
    ''' Code page 932, i.e. Shift-JIS, used for both reading and writing INI files.
    ''' </summary>
    Private ReadOnly m_Enc As Encoding = Encoding.GetEncoding(932)

    ' INI の値を読む。0 = 取得、15 = キー無し、-255 = エラー
    Public Function Com05_IniGet(ByVal PI_Path As String, ByVal PI_Section As String, ByVal PI_Key As String, ByRef PO_Value As String) As Integer
        PO_Value = ""
        Try
            ' A missing file is reported like a missing key (15), not as an error.
            If Not File.Exists(PI_Path) Then Return 15
            Dim strSection As String = ""
            For Each strLine As String In File.ReadAllLines(PI_Path, m_Enc)
                Dim s As String = strLine.Trim()
                ' A header line switches the current section; keys before the first header belong
                ' to section "".
                If s.StartsWith("[") AndAlso s.EndsWith("]") Then
                    strSection = s.Substring(1, s.Length - 2)
                ElseIf String.Equals(strSection, PI_Section, StringComparison.OrdinalIgnoreCase) AndAlso s.Contains("=") _
                    AndAlso String.Equals(s.Substring(0, s.IndexOf("="c)).Trim(), PI_Key, StringComparison.OrdinalIgnoreCase) Then
                    ' The first matching key wins, and the line is split at its first "=", so
                    ' "Key=a=b" yields "a=b".
                    PO_Value = s.Substring(s.IndexOf("="c) + 1).Trim()
                    Return 0
                End If
            Next
            Return 15
        Catch ex As Exception
            Return -255
        End Try
    End Function

    ' INI に値を書く (ファイル、セクション、キーが無ければ作る)。0 = 正常、-255 = エラー
    Public Function Com05_IniSet(ByVal PI_Path As String, ByVal PI_Section As String, ByVal PI_Key As String, ByVal PI_Value As String) As Integer
        Try
            Dim lines As New List(Of String)
            If File.Exists(PI_Path) Then lines.AddRange(File.ReadAllLines(PI_Path, m_Enc))
            ' The section header must match exactly once trimmed, ignoring case.
            Dim intSec As Integer = lines.FindIndex(Function(l) String.Equals(l.Trim(), "[" & PI_Section & "]", StringComparison.OrdinalIgnoreCase))
            If intSec < 0 Then
                ' A new section is appended at the end of the file.
                lines.Add("[" & PI_Section & "]")
                intSec = lines.Count - 1
            End If
            Dim intIns As Integer = intSec + 1
            ' The scan ends at the next header, so a new key is inserted directly before it, after
            ' any blank or other lines of this section.
            Do While intIns < lines.Count AndAlso Not lines(intIns).Trim().StartsWith("[")
                Dim s As String = lines(intIns).Trim()
                If s.Contains("=") AndAlso String.Equals(s.Substring(0, s.IndexOf("="c)).Trim(), PI_Key, StringComparison.OrdinalIgnoreCase) Then
                    ' The whole line is replaced, so any spacing around "=" in the old line is
                    ' lost.
                    lines(intIns) = PI_Key & "=" & PI_Value
                    File.WriteAllLines(PI_Path, lines, m_Enc)
                    Return 0
                End If
                intIns += 1
            Loop
            lines.Insert(intIns, PI_Key & "=" & PI_Value)
            ' Only needed on this path: an existing key can only be found in a file that already
            ' exists.
            Directory.CreateDirectory(Path.GetDirectoryName(Path.GetFullPath(PI_Path)))
            File.WriteAllLines(PI_Path, lines, m_Enc)
            Return 0
        Catch ex As Exception
            Return -255
        End Try
    End Function

    ' フォルダとファイル名をつなぐ
    Public Sub Com05_PathBuild(ByVal PI_Dir As String, ByVal PI_File As String, ByRef PO_FullPath As String)
        PO_FullPath = Path.Combine(PI_Dir, PI_File)
    End Sub

    ' ファイルの有無。0 = ある、15 = 無い (PI_ShowMsg = True なら無いことを表示)
    Public Function Com05_CheckFileExist(ByVal PI_Path As String, ByVal PI_ShowMsg As Boolean) As Integer
        If File.Exists(PI_Path) Then Return 0
        If PI_ShowMsg Then MessageBox.Show("ファイルがありません。" & vbCrLf & PI_Path, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Return 15
    End Function

End Module
