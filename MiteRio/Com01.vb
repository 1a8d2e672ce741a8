Imports System.Text.RegularExpressions
Imports Npgsql

''' <summary>
''' データベース接続 (FK01.gcnnMain と各 CLS_*.m_Com01 の型)。PostgreSQL に Npgsql で接続し、
''' 各SQLは実行前に SqlServer 代替 (stubs/SqlServer) で書き換える。
''' </summary>
Public Class Com01

    ''' <summary>
    ''' Opened by Connect and cleared by Close; every command below runs on it.
    ''' </summary>
    Private m_Cnn As NpgsqlConnection
    ''' <summary>
    ''' Set only between BeginTrans and Commit/RollBack; Run and GetSvrTime pass it to each command
    ''' so their statements join the open transaction.
    ''' </summary>
    Private m_Trn As NpgsqlTransaction

    ' 接続 (0 = 正常、-255 = エラー、メッセージは PO_ErrMsg)
    Public Function Connect(ByVal PI_ConnStr As String, ByRef PO_ErrMsg As String) As Integer
        PO_ErrMsg = ""
        Try
            m_Cnn = New NpgsqlConnection(PI_ConnStr)
            m_Cnn.Open()
            ' Lock waits longer than five seconds fail (reported as LockErr by Run), and dates use
            ' ISO year-month-day order for the session.
            Using cmd As New NpgsqlCommand("SET lock_timeout = '5s'; SET DateStyle = 'ISO, YMD'", m_Cnn)
                cmd.ExecuteNonQuery()
            End Using
            Return 0
        Catch ex As Exception
            PO_ErrMsg = "データベースに接続できませんでした。" & vbCrLf & ex.Message
            ' Cleared so a failed connect leaves no half-opened connection behind.
            m_Cnn = Nothing
            Return -255
        End Try
    End Function

    Public Sub Close()
        If m_Cnn IsNot Nothing Then m_Cnn.Close()
        m_Cnn = Nothing
    End Sub

    ' SELECT を実行し PO_Ds に表を作る。行が無ければ表だけ作って Inv を返す。
    Public Function ExecuteAdapter(ByVal PI_Sql As String, ByRef PO_Ds As DataSet, ByVal PI_TableNm As String) As Com01Def.Com01Err
        Return ExecuteAdapter(PI_Sql, PO_Ds, PI_TableNm, New Object() {})
    End Function

    ' 値をパラメータ @p0, @p1 ... で渡す形
    Public Function ExecuteAdapter(ByVal PI_Sql As String, ByRef PO_Ds As DataSet, ByVal PI_TableNm As String, ByVal ParamArray PI_Values As Object()) As Com01Def.Com01Err
        ' The rewrite is applied only to the SQL that is run; the column-name matching below still
        ' reads the original PI_Sql.
        Dim strSql As String = TSql.Rewrite(PI_Sql)
        Dim strTable As String = If(String.IsNullOrEmpty(PI_TableNm), "Table", PI_TableNm)
        ' Copied to a local because a VB lambda cannot use a ByRef parameter; both refer to the
        ' same DataSet.
        Dim ds As DataSet = PO_Ds
        Return Run(Function(cmd)
                       Dim dt As DataTable = ds.Tables(strTable)
                       ' An existing table of that name is reused, so repeated calls add rows to
                       ' it.
                       If dt Is Nothing Then dt = ds.Tables.Add(strTable)
                       Dim intCnt As Integer
                       Using da As New NpgsqlDataAdapter(cmd)
                           intCnt = da.Fill(dt)
                       End Using
                       ' PostgreSQL は列名を小文字で返すので、SQL に書かれた綴りに戻す
                       For Each col As DataColumn In dt.Columns
                           ' The name is searched from the end of the SQL and must not follow a
                           ' dot or word character, so an alias such as "AS HIN_BNR_NM1" restores
                           ' its spelling, while a column only ever written as "HN.HIN_CD" keeps
                           ' the lowercase name.
                           Dim m As Match = Regex.Match(PI_Sql, "(?<![\w.])" & Regex.Escape(col.ColumnName) & "(?!\w)", RegexOptions.IgnoreCase Or RegexOptions.RightToLeft)
                           If m.Success Then col.ColumnName = m.Value
                       Next
                       ' Inv only when nothing was read and the table is still empty; a table
                       ' holding rows from an earlier call gives Success even if this read found
                       ' none.
                       Return If(intCnt = 0 AndAlso dt.Rows.Count = 0, Com01Def.Com01Err.Inv, Com01Def.Com01Err.Success)
                   End Function, strSql, PI_Values)
    End Function

    ' 更新系SQLを実行する。PO_Count に処理件数。
    Public Function RunSql(ByVal PI_Sql As String, Optional ByRef PO_Count As Integer = 0) As Com01Def.Com01Err
        Return RunSql(PI_Sql, PO_Count, New Object() {})
    End Function

    ' 値をパラメータ @p0, @p1 ... で渡す形
    Public Function RunSql(ByVal PI_Sql As String, ByRef PO_Count As Integer, ByVal ParamArray PI_Values As Object()) As Com01Def.Com01Err
        Dim intCnt As Integer = 0
        Dim rtn As Com01Def.Com01Err = Run(Function(cmd)
                                               intCnt = cmd.ExecuteNonQuery()
                                               Return Com01Def.Com01Err.Success
                                           End Function, TSql.Rewrite(PI_Sql), PI_Values)
        ' Set even on failure, where it stays 0.
        PO_Count = intCnt
        Return rtn
    End Function

    ' トランザクション中は文ごとにセーブポイントを置き、エラーの文だけを取り消す (SQL Server と同じ動き)
    Private Function Run(ByVal PI_Body As Func(Of NpgsqlCommand, Com01Def.Com01Err), ByVal PI_Sql As String, ByVal PI_Values As Object()) As Com01Def.Com01Err
        Try
            ' Values become parameters p0, p1 ... in array order, with Nothing sent as DBNull.
            Using cmd As New NpgsqlCommand(PI_Sql, m_Cnn, m_Trn)
                For i As Integer = 0 To PI_Values.Length - 1
                    cmd.Parameters.AddWithValue("p" & i, If(PI_Values(i), DBNull.Value))
                Next
                ' Outside a transaction the statement simply runs; there is nothing to undo.
                If m_Trn Is Nothing Then Return PI_Body(cmd)
                ' In PostgreSQL a failed statement aborts the whole transaction, so rolling back
                ' to this savepoint keeps the transaction usable after one bad statement; the
                ' savepoint is released after success so the single name never accumulates.
                m_Trn.Save("com01")
                Try
                    Dim rtn As Com01Def.Com01Err = PI_Body(cmd)
                    m_Trn.Release("com01")
                    Return rtn
                Catch
                    m_Trn.Rollback("com01")
                    Throw
                End Try
            End Using
        Catch ex As PostgresException
            Console.Error.WriteLine(ex.Message & vbCrLf & PI_Sql)
            ' 23505 is a unique violation, 55P03 a lock not obtained and 40P01 a deadlock; every
            ' other database error is Err.
            Select Case ex.SqlState
                Case "23505"
                    Return Com01Def.Com01Err.PrKeyErr
                Case "55P03", "40P01"
                    Return Com01Def.Com01Err.LockErr
            End Select
            Return Com01Def.Com01Err.Err
        Catch ex As Exception
            Console.Error.WriteLine(ex.Message & vbCrLf & PI_Sql)
            Return Com01Def.Com01Err.Err
        End Try
    End Function

    Public Function BeginTrans() As Com01Def.Com01Err
        Try
            m_Trn = m_Cnn.BeginTransaction()
            Return Com01Def.Com01Err.Success
        Catch ex As Exception
            Console.Error.WriteLine(ex.Message)
            Return Com01Def.Com01Err.Err
        End Try
    End Function

    Public Function Commit() As Com01Def.Com01Err
        Return EndTrans(True)
    End Function

    Public Function RollBack() As Com01Def.Com01Err
        Return EndTrans(False)
    End Function

    Private Function EndTrans(ByVal PI_Commit As Boolean) As Com01Def.Com01Err
        Try
            ' Ending when no transaction is open returns Err.
            If m_Trn Is Nothing Then Return Com01Def.Com01Err.Err
            If PI_Commit Then m_Trn.Commit() Else m_Trn.Rollback()
            Return Com01Def.Com01Err.Success
        Catch ex As Exception
            Console.Error.WriteLine(ex.Message)
            Return Com01Def.Com01Err.Err
        Finally
            ' Cleared whether commit or rollback succeeded, so later statements run outside any
            ' transaction.
            m_Trn = Nothing
        End Try
    End Function

    ' サーバの現在日時 ("yyyy/MM/dd HH:mm:ss"、PI_DateOnly = True なら "yyyy/MM/dd")
    Public Function GetSvrTime(ByVal PI_DateOnly As Boolean) As String
        ' Runs inside the open transaction if there is one; precision 0 drops fractional seconds,
        ' and the invariant culture keeps the slashes whatever the machine's locale.
        Using cmd As New NpgsqlCommand("SELECT localtimestamp(0)", m_Cnn, m_Trn)
            Dim dt As DateTime = CDate(cmd.ExecuteScalar())
            Return dt.ToString(If(PI_DateOnly, "yyyy/MM/dd", "yyyy/MM/dd HH:mm:ss"), Globalization.CultureInfo.InvariantCulture)
        End Using
    End Function

End Class
