Imports MiteRio.CLS_M32_Toksk

' 得意先マスタクラス (015 の取込・020 の得意先登録が使う)
Public Class CLS_M32_TokskTest

    Public Sub New()
        Db.Start()
        ' This removes records left by earlier runs, with codes starting with either T32 or t32.
        Db.Exec("DELETE FROM M32_TOKSK WHERE TOKSK_CD LIKE 'T32%' OR TOKSK_CD LIKE 't32%'")
        Db.Exec("DELETE FROM M29_TANTO WHERE TAN_CD = 'T32'")
        ' The 担当者 T32 has 略称 太郎, so the read-back EIG_TNT_RM can be checked.
        Db.Exec("INSERT INTO M29_TANTO (KAISYA_CD, TAN_CD, TAN_NM, TAN_RM) VALUES (@p0, 'T32', '営業太郎', '太郎')", gstrKaiCd)
    End Sub

    Private Function NewRec(ByVal PI_Cd As String, ByVal PI_Nm As String) As gtypToksk
        Dim typ As New gtypToksk
        typ.Initialize()
        ' Each test record is its own 請求先 unless a test changes SEQSK_CD.
        typ.CD = PI_Cd : typ.SEQSK_CD = PI_Cd : typ.NM1 = PI_Nm : typ.RM = PI_Nm : typ.EIG_TNT_CD = "T32" : typ.INPMAN = "U32"
        Return typ
    End Function

    <Fact>
    Public Sub InsertsReadsUpdatesWithCounterAndDeletes()
        Dim cls As New CLS_M32_Toksk(gcnnMain)
        Dim strErr As String = ""
        Assert.Equal(0, cls.FncInsert(NewRec("T32A", "青木建設"), True, strErr))
        ' Inserting the same code again returns -100.
        Assert.Equal(-100, cls.FncInsert(NewRec("T32A", "重複"), True, strErr))
        Assert.Equal(0, cls.GetOneToksk("T32A", strErr, MstDef.defFindSiyoKbn.All))
        Dim typ = cls.myData
        Assert.Equal("青木建設", typ.NM1)
        Assert.Equal("太郎", typ.EIG_TNT_RM)
        ' These are values the record gets without the test setting them: SiyoOn, rate 100 and
        ' counter 0.
        Assert.Equal(FKDef.genmSiyoKbn.SiyoOn, typ.SIYO_KBN)
        Assert.Equal(100, typ.TKA_KAKE_RATE)
        Assert.Equal(0, typ.CNTER)

        typ.NM1 = "青木工業" : typ.SIME_TYPE = FKDef.genmSimeType.Tudo
        Assert.Equal(0, cls.FncUpdate(typ, True, strErr))
        ' typ still holds counter 0 while the stored record is now at 1. A second update from the
        ' same copy returns -100 with the "updated elsewhere" message.
        Assert.Equal(-100, cls.FncUpdate(typ, True, strErr))           ' 読んだ後に更新された
        Assert.Contains("他の端末または他の処理から更新処理", strErr)
        Assert.Equal(0, cls.GetOneToksk("T32A", strErr, MstDef.defFindSiyoKbn.All))
        Assert.Equal("青木工業", cls.myData.NM1)
        Assert.Equal(FKDef.genmSimeType.Tudo, cls.myData.SIME_TYPE)
        ' Each successful update raises the counter by 1.
        Assert.Equal(1, cls.myData.CNTER)

        Assert.Equal(0, cls.FncDelete("T32A", True, strErr))
        Assert.Equal(15, cls.GetOneToksk("T32A", strErr, MstDef.defFindSiyoKbn.All))
        ' Deleting a code that is no longer there returns -150.
        Assert.Equal(-150, cls.FncDelete("T32A", True, strErr))
    End Sub

    <Fact>
    Public Sub ListsBySearchConditions()
        Dim cls As New CLS_M32_Toksk(gcnnMain)
        Dim strErr As String = ""
        Dim a = NewRec("T32B", "北建設") : a.ADR1 = "札幌市"
        ' T32C is a child (Ko) record whose 請求先 is T32B, which the FncCheckOyaSiyo check below
        ' relies on.
        Dim b = NewRec("T32C", "南工務店") : b.SIME_TYPE = FKDef.genmSimeType.Tudo : b.SEQSK_CD = "T32B" : b.OYA_FL = FKDef.genmOyaFl.Ko
        cls.FncInsert(a, True, strErr) : cls.FncInsert(b, True, strErr)
        Dim lst As New List(Of gtypToksk)
        cls.m_Joken.Initialize() : cls.m_Joken.Cd_Like = "T32"
        Assert.Equal(0, cls.GetToksk(lst, strErr))
        ' Results come back in code order.
        Assert.Equal({"T32B", "T32C"}, lst.ConvertAll(Function(t) t.CD).ToArray())
        ' With the SimeType filter added, only T32C, the Tudo record, passes.
        cls.m_Joken.SimeType = 4
        cls.GetToksk(lst, strErr)
        Assert.Equal("T32C", Assert.Single(lst).CD)
        ' Initialize clears Cd_Like. Address 札幌 and name 建設 together leave only T32B, since T32C
        ' is 南工務店 with no address.
        cls.m_Joken.Initialize() : cls.m_Joken.Adr_Like = "札幌" : cls.m_Joken.Nm_Like = "建設"
        cls.GetToksk(lst, strErr)
        Assert.Equal("T32B", Assert.Single(lst).CD)
        cls.m_Joken.Cd_Like = "T32X"
        ' Nothing matches T32X, so the result is 15.
        Assert.Equal(15, cls.GetToksk(lst, strErr))

        Dim strRange As String = ""
        ' T32B is the 請求先 of T32C. The check returns -100 and gives the dependent code in
        ' strRange.
        Assert.Equal(-100, cls.FncCheckOyaSiyo("T32B", strRange, strErr))
        Assert.Equal("T32C", strRange)
        Assert.Equal(0, cls.FncCheckOyaSiyo("T32C", strRange, strErr))
        Assert.Equal(-100, cls.CheckCd_Lower("t32b", strErr))
        Assert.Equal(0, cls.CheckCd_Lower("T32B", strErr))
    End Sub

    <Fact>
    Public Sub ErrCheckListsForbiddenCombinations()
        Dim cls As New CLS_M32_Toksk(gcnnMain)
        Dim typ = NewRec("T32D", "東商事")
        ' A record as NewRec builds it produces no errors.
        Assert.Empty(cls.FncErrCheck(typ, ""))
        typ.SIME_TYPE = FKDef.genmSimeType.Tudo : typ.TAX_PROC_FL = FKDef.genmTaxProcFl.SeiqSoto
        Assert.Equal("都度請求の場合、税処理区分で請求時外税は選択できません", Assert.Single(cls.FncErrCheck(typ, "")).ErrMsg)
        typ.SIME_TYPE = FKDef.genmSimeType.Tuki : typ.GENKAKE_FL = FKDef.genmGenKakeFl.Cash
        ' TAX_PROC_FL is still SeiqSoto from the step before, and with Tuki plus Cash this
        ' combination produces exactly two errors.
        Assert.Equal(2, cls.FncErrCheck(typ, "").Count)
    End Sub

End Class
