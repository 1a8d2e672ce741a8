' SQL Server stand-in (PostgreSQL 15): rewrites the T-SQL forms PostgreSQL can't parse, applied by Com01 to each statement.
Imports System.Text.RegularExpressions

''' <summary>
''' SQL Server の代替 (PostgreSQL 15) 用の書き換え。PostgreSQL が解釈できない T-SQL の書き方だけを
''' 置き換える。関数と演算子 (IsNull、文字列の +) は tsql.sql で定義する。
''' </summary>
Public Module TSql

    Public Function Rewrite(ByVal PI_Sql As String) As String
        Dim s As String = PI_Sql
        ' WITH (UPDLOCK) → 末尾に FOR UPDATE (待ちは lock_timeout まで)
        If Regex.IsMatch(s, "\s+WITH\s*\(\s*UPDLOCK\s*\)", RegexOptions.IgnoreCase) Then
            s = Regex.Replace(s, "\s+WITH\s*\(\s*UPDLOCK\s*\)", " ", RegexOptions.IgnoreCase).TrimEnd() & " FOR UPDATE"
        End If
        ' CONVERT(型, 式, 111) → to_char(式, 'YYYY/MM/DD')、CONVERT(型, 式) → CAST(式 AS 型)
        Dim m As Match = Regex.Match(s, "\bCONVERT\s*\(", RegexOptions.IgnoreCase)
        While m.Success
            Dim args As List(Of String) = SplitArgs(s, m.Index + m.Length)
            Dim intEnd As Integer = m.Index + m.Length + String.Join(",", args).Length + 1
            Dim strNew As String
            If args.Count = 3 AndAlso args(2).Trim() = "111" Then
                strNew = "to_char(" & args(1) & ", 'YYYY/MM/DD')"
            Else
                strNew = "CAST(" & args(1) & " AS " & args(0).Trim() & ")"
            End If
            s = s.Substring(0, m.Index) & strNew & s.Substring(intEnd)
            m = Regex.Match(s, "\bCONVERT\s*\(", RegexOptions.IgnoreCase)
        End While
        ' UNION の一方の '' AS 別名 が、他方では日時の列 (～YMD AS 同じ別名) → SQL Server は '' を日時 1900/01/01 にする
        If Regex.IsMatch(s, "\bUNION\b", RegexOptions.IgnoreCase) Then
            Dim strAll As String = s
            s = Regex.Replace(s, "''(\s+AS\s+(\w+))", Function(u) If(Regex.IsMatch(strAll, "\w*YMD\s+AS\s+" & u.Groups(2).Value & "\b", RegexOptions.IgnoreCase),
                                                                   "'1900/01/01 00:00:00'" & u.Groups(1).Value, u.Value), RegexOptions.IgnoreCase)
        End If
        Return s
    End Function

    ' 括弧の中をトップレベルのカンマで分ける (閉じ括弧の手前まで)
    Private Function SplitArgs(ByVal s As String, ByVal intStart As Integer) As List(Of String)
        Dim lst As New List(Of String)
        Dim intDepth As Integer = 0
        Dim blnQuote As Boolean = False
        Dim intFrom As Integer = intStart
        For i As Integer = intStart To s.Length - 1
            Dim c As Char = s(i)
            If c = "'"c Then blnQuote = Not blnQuote
            If blnQuote Then Continue For
            If c = "("c Then intDepth += 1
            If c = ")"c Then
                If intDepth = 0 Then lst.Add(s.Substring(intFrom, i - intFrom)) : Exit For
                intDepth -= 1
            End If
            If c = ","c AndAlso intDepth = 0 Then lst.Add(s.Substring(intFrom, i - intFrom)) : intFrom = i + 1
        Next
        Return lst
    End Function

End Module
