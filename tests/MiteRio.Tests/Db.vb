Imports Npgsql

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' テストの準備: 起動処理 (StartUp.Init) で FK01 と gcnnMain を設定し、テスト用の行をパラメータ付きSQLで作る。
''' </summary>
Public Module Db

    ''' <summary>
    ''' Module-level flag, so StartUp.Init runs once per test run however many tests call Start.
    ''' </summary>
    Private m_blnInit As Boolean

    Public Sub Start(Optional ByVal PI_PgId As String = "TEST")
        If m_blnInit Then Return
        Dim strErr As String = ""
        ' A failed startup throws with its message, so tests stop instead of running with unset
        ' globals.
        If StartUp.Init(PI_PgId, New String() {}, strErr) <> 0 Then Throw New Exception(strErr)
        m_blnInit = True
    End Sub

    ' パラメータ @p0, @p1 ... に値を入れて実行する
    Public Sub Exec(ByVal PI_Sql As String, ParamArray PI_Values As Object())
        ' Exec calls Start itself, so setup code can run before any explicit Start.
        Start()
        Dim strIni As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "MiteRio.ini")
        Dim v = Function(k As String)
                    Dim s As String = ""
                    Com05.Com05_IniGet(strIni, "DB", k, s)
                    Return s
                End Function
        ' Each call opens its own connection, apart from gcnnMain, with no transaction. Each
        ' statement is committed when it finishes.
        Using cnn As New NpgsqlConnection(String.Format("Host={0};Port={1};Database={2};Username={3};Password={4}", v("Host"), v("Port"), v("Database"), v("User"), v("Password")))
            cnn.Open()
            Using cmd As New NpgsqlCommand(PI_Sql, cnn)
                For i As Integer = 0 To PI_Values.Length - 1
                    ' Values bind to p0, p1 and so on in argument order. One value can serve a
                    ' placeholder used many times, as in multi-row inserts.
                    cmd.Parameters.AddWithValue("p" & i, PI_Values(i))
                Next
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

End Module
