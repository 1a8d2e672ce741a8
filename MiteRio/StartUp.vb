Imports System.IO
Imports System.Reflection

''' <summary>
''' 起動処理。mono MiteRio.exe &lt;PG&gt; [&lt;KaiCd&gt; &lt;InpMan&gt; &lt;Tanmatu&gt; &lt;TanmatuName&gt; [&lt;Mode&gt; &lt;DataNo&gt;]]
''' (FkHb_&lt;PG&gt;.exe として起動されたときは PG をファイル名から取る)。
''' 設定ファイル MiteRio.ini を読んで FK01 を設定し、データベースに接続して PG の画面を開く。
''' </summary>
Public Module StartUp

    Public Function Main(ByVal args As String()) As Integer
        Dim lstArgs As New List(Of String)(args)
        ' Started as "FkHb_LU11.exe", "LU11" is inserted as the first argument, so the given
        ' arguments shift to KaiCd onward.
        Dim strExe As String = Path.GetFileNameWithoutExtension(Assembly.GetEntryAssembly().Location)
        If strExe.StartsWith("FkHb_", StringComparison.OrdinalIgnoreCase) Then lstArgs.Insert(0, strExe.Substring(5))

        Dim typForm As Type = If(lstArgs.Count > 0, FindForm(lstArgs(0)), Nothing)
        If typForm Is Nothing Then
            Console.Error.WriteLine("使い方: mono MiteRio.exe <PG> [<KaiCd> <InpMan> <Tanmatu> <TanmatuName> [<Mode> <DataNo>]]")
            Console.Error.WriteLine("プログラム: " & String.Join(" ", ListPrograms()))
            ' Exit codes are 2 for an unknown or missing PG, 1 for a failed Init, and 0 after the
            ' form closes.
            Return 2
        End If

        Dim strErrMsg As String = ""
        ' Only the arguments after PG go to Init, so index 0 there is KaiCd.
        If Init(lstArgs(0), lstArgs.GetRange(1, lstArgs.Count - 1).ToArray(), strErrMsg) <> 0 Then
            Console.Error.WriteLine(strErrMsg)
            MessageBox.Show(strErrMsg, "起動", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return 1
        End If

        Application.EnableVisualStyles()
        ' The form type needs a public parameterless constructor for CreateInstance.
        Dim frm As Form = CType(Activator.CreateInstance(typForm), Form)
        FK01.FK01_EntryActivePg(frm)
        Application.Run(frm)
        Return 0
    End Function

    ' 設定ファイルと引数から FK01 を設定し gcnnMain を接続する。0 = 正常、-255 = エラー (PO_ErrMsg)
    Public Function Init(ByVal PI_PgId As String, ByVal PI_Args As String(), ByRef PO_ErrMsg As String) As Integer
        Dim strDir As String = AppDomain.CurrentDomain.BaseDirectory
        Dim strIni As String = Path.Combine(strDir, "MiteRio.ini")
        Dim ini = Function(sec As String, key As String) As String
                      Dim v As String = ""
                      Com05.Com05_IniGet(strIni, sec, key, v)
                      Return v
                  End Function
        ' The lambda takes argument i if given, else the [Default] key from MiteRio.ini. With only
        ' PG and KaiCd given, InpMan, Tanmatu and TanmatuName come from the file.
        Dim arg = Function(i As Integer, key As String) If(PI_Args.Length > i, PI_Args(i), ini("Default", key))

        gstrPgID = PI_PgId.ToUpper()
        gstrKaiCd = arg(0, "KaiCd")
        gstrInpMan = arg(1, "InpMan")
        gstrTanmatu = arg(2, "Tanmatu")
        gstrTanmatuName = arg(3, "TanmatuName")
        ' Mode and DataNo are always the last two arguments once there are more than five. With 7
        ' they are indexes 5 and 6; with 6 they are indexes 4 and 5, so TanmatuName is also read
        ' as Mode.
        gstrKidoMode = If(PI_Args.Length > 5, PI_Args(PI_Args.Length - 2), "")      '起動モード (… 0 即時修正 DataNo では "即時修正")
        gstrKidoDataNo = If(PI_Args.Length > 5, PI_Args(PI_Args.Length - 1), "")
        gstrInpJigyou = ini("Default", "Jigyou")
        ' Relative folder settings are resolved against the program folder. Path.Combine keeps a
        ' setting that is already absolute.
        gstrExeDirNm = Path.GetFullPath(Path.Combine(strDir, ini("Folder", "Exe")))
        gstrXlsDirNm = Path.GetFullPath(Path.Combine(strDir, ini("Folder", "Xls")))
        gstrMyTmpDirNm = Path.GetFullPath(Path.Combine(strDir, ini("Folder", "Tmp")))
        gstrPrintOutDirNm = Path.GetFullPath(Path.Combine(strDir, ini("Folder", "PrintOut")))
        gstrMyPgIniFullPath = Path.Combine(strDir, "FkHb_" & gstrPgID & ".ini")
        ' This does nothing if the folder already exists.
        Directory.CreateDirectory(gstrMyTmpDirNm)

        gcnnMain = New Com01
        ' Connect runs after gstrKaiCd and gstrPgID are set, and before the company and program
        ' reads below. A failure returns -255 with Connect's message.
        If gcnnMain.Connect(String.Format("Host={0};Port={1};Database={2};Username={3};Password={4}",
                                          ini("DB", "Host"), ini("DB", "Port"), ini("DB", "Database"), ini("DB", "User"), ini("DB", "Password")), PO_ErrMsg) <> 0 Then Return -255
        If FK01_ReadKaisya(PO_ErrMsg) <> 0 Then Return -255
        ' Init's result is FK01_ReadPgNm's result as it stands.
        Return FK01_ReadPgNm(PO_ErrMsg)
    End Function

    ' PG の画面 (FRM_<PG>_001、または画面のクラス名そのもの) を MiteRio と MiteRio.CS から探す
    Public Function FindForm(ByVal PI_PgId As String) As Type
        For Each t As Type In FormTypes()
            ' Matching ignores case, so "lu11" finds FRM_LU11_001 and "FK26" finds the class FK26.
            ' The first match wins, and types from this assembly come before MiteRio.CS.
            If String.Equals(t.Name, "FRM_" & PI_PgId & "_001", StringComparison.OrdinalIgnoreCase) _
                OrElse String.Equals(t.Name, PI_PgId, StringComparison.OrdinalIgnoreCase) Then Return t
        Next
        Return Nothing
    End Function

    Private Function ListPrograms() As List(Of String)
        Dim lst As New List(Of String)
        For Each t As Type In FormTypes()
            ' "FRM_LU11_001" gives Substring(4, 12 - 8) = "LU11". FRM_COM screens and forms named
            ' only by their PG, such as FK26, are not listed.
            If t.Name.StartsWith("FRM_") AndAlso t.Name.EndsWith("_001") AndAlso Not t.Name.StartsWith("FRM_COM") Then lst.Add(t.Name.Substring(4, t.Name.Length - 8))
        Next
        lst.Sort()
        Return lst
    End Function

    Private Function FormTypes() As IEnumerable(Of Type)
        Dim lst As New List(Of Type)(Assembly.GetExecutingAssembly().GetTypes())
        Dim strCs As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "MiteRio.CS.dll")
        ' MiteRio.CS.dll is loaded only if it sits next to the program.
        If File.Exists(strCs) Then lst.AddRange(Assembly.LoadFrom(strCs).GetTypes())
        ' Only non-abstract types derived from Form are kept.
        Return lst.FindAll(Function(t) GetType(Form).IsAssignableFrom(t) AndAlso Not t.IsAbstract)
    End Function

End Module
