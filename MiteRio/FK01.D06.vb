''' <summary>
''' 出荷・売上の更新処理の戻り値と運用設定、単品の現在倉庫の更新。
''' </summary>
Partial Public Module FK01

    Public Const C_NORMAL As Integer = 0
    Public Const C_ERROR As Integer = -255
    ''' <summary>
    ''' -100 and -150 separate "changed elsewhere" and "deleted elsewhere" from the general -255.
    ''' </summary>
    Public Const C_ERR_BUNFU As Integer = -100          '他で更新済み
    Public Const C_ERR_UPDAFTRDEL As Integer = -150     '他で削除済み

    ''' <summary>
    ''' These initial values stay in effect when C15 has no row for the key.
    ''' </summary>
    Public gunySYUKKA_URI_YMD As Integer = 0            '運用設定 出荷時の売上日 0:開始日 1:配達日
    Public gunyTAX_LAST_LINE_NO As Integer = 999        '運用設定 消費税行の行No
    Public gunyZEI_CD As String = ""                    '運用設定 消費税の商品コード
    Public gunyAKAKUROTENKI_KBN As FKDef.genmAkakuroTenkiKbn = FKDef.genmAkakuroTenkiKbn.Nasi  '赤黒転記区分

    ' 運用設定 (C15_UNYO、PG_ID "C15") の値を FK01 の運用設定に読む (無いキーは初期値のまま)。0:正常 -255:エラー
    Public Function FK01_ReadSysUnyo(ByRef PO_ErrMsg As String) As Integer
        Dim strVal As String = "", s1 As String = "", s2 As String = "", s3 As String = ""
        ' Keys are read one at a time. Every key in this list has a matching Case below.
        For Each strKey As String In {"KESSAN_MD", "KAISI_YMD", "SYUKKA_URI_YMD", "TAX_LAST_LINE_NO", "ZEI_CD", "HIN_BNR1", "HIN_BNR2", "HIN_BNR3", "INP_TAN_KBN", "USE_SOUKO",
                                      "KAIKEI_SOFT", "FB_HIKI_NYUKIN_OPTION", "ZEI_KEISAN_TOKSK", "HOSYO_SEQ_KBN_INI", "GENKA_HOU", "TANA_HOU", "KAZEI_URI_CD", "KAZEI_SIR_CD", "TANKA_SYOSU_DISP"}
            ' 0 means the key was found and 15 means no row. Any other code returns -255 at once:
            ' earlier keys stay assigned and later keys are not read. PO_ErrMsg comes from
            ' FK01_GetUnyoInfoOne.
            Select Case FK01_GetUnyoInfoOne("C15", "", strKey, strVal, PO_ErrMsg, s1, s2, s3)
                Case 0
                    Select Case strKey
                        Case "KESSAN_MD" : gunyKESSAN_MD = strVal
                        Case "KAISI_YMD" : gunyKAISI_YMD = strVal
                        ' Val takes the leading number: "1" gives 1, "12abc" gives 12, and "" or
                        ' "abc" gives 0. A blank setting therefore becomes 0, not the initial
                        ' value.
                        Case "SYUKKA_URI_YMD" : gunySYUKKA_URI_YMD = CInt(Val(strVal))
                        Case "TAX_LAST_LINE_NO" : gunyTAX_LAST_LINE_NO = CInt(Val(strVal))
                        Case "ZEI_CD" : gunyZEI_CD = strVal
                        Case "HIN_BNR1" : gstrHIN_BNR1 = strVal
                        Case "HIN_BNR2" : gstrHIN_BNR2 = strVal
                        Case "HIN_BNR3" : gstrHIN_BNR3 = strVal
                        Case "KAIKEI_SOFT" : gunyKAIKEI_SOFT = CType(CInt(Val(strVal)), FKDef.genmKaikeiSoft)
                        Case "FB_HIKI_NYUKIN_OPTION" : gunyFB_HIKI_NYUKIN_OPTION = CType(CInt(Val(strVal)), EN_FB_HIKI_NYUKIN_OPTION)
                        Case "ZEI_KEISAN_TOKSK" : gunyZEI_KEISAN_TOKSK = CType(CInt(Val(strVal)), FKDef.genmZeiKeisan)
                        Case "HOSYO_SEQ_KBN_INI" : gunyHOSYO_SEQ_KBN_INI = CType(CInt(Val(strVal)), FKDef.genmHosyoSeqFl)
                        Case "GENKA_HOU" : gunyGENKA_HOU = CType(CInt(Val(strVal)), FKDef.genmGenkaHou)
                        Case "TANA_HOU" : gunyTANA_HOU = CType(CInt(Val(strVal)), FKDef.genmTanaHou)
                        ' The tax purchase and sales codes are trimmed, while ZEI_CD is kept as
                        ' stored.
                        Case "KAZEI_URI_CD" : gunyKAZEI_URI_CD = strVal.Trim
                        Case "KAZEI_SIR_CD" : gunyKAZEI_SIR_CD = strVal.Trim
                        Case "INP_TAN_KBN" : gunyINP_TAN_KBN = CType(CInt(Val(strVal)), FKDef.genmInpTanKbn)
                        Case "USE_SOUKO" : gunyUSE_SOUKO = CType(CInt(Val(strVal)), FKDef.genmKyokaKbn)
                        Case "TANKA_SYOSU_DISP" : gKetaTANKA_SYOSU_DISP = CInt(Val(strVal))
                    End Select
                ' A missing key is skipped, leaving the module value unchanged.
                Case 15
                Case Else
                    Return -255
            End Select
        Next
        Return 0
    End Function

    ' 単品 (商品コード・規格) の現在の倉庫を PI_SoukoCd にする (出荷は "")。PI_Cnter <> 0 なら更新回数を照合する
    Public Function FK01_Update_M57_TANPIN_SoukoNow(ByVal PI_HinCd As String, ByVal PI_Kikaku As String, ByRef PO_ErrMsg As String,
                                                    ByVal PI_SoukoCd As String, ByVal PI_Cnter As Integer) As Integer
        PO_ErrMsg = ""
        Dim intCnt As Integer = 0
        ' Parameters bind in order: @p0 company, @p1 product code, @p2 spec, @p3 warehouse, @p4
        ' counter. @p4 = 0 skips the counter check; otherwise only the row with a matching CNTER
        ' is updated. CNTER is incremented each time.
        If gcnnMain.RunSql("UPDATE M57_TANPIN SET SOUKO_CD_NOW = @p3, CNTER = CNTER + 1 WHERE KAISYA_CD = @p0 AND HIN_CD = @p1 AND KIKAKU = @p2 AND (@p4 = 0 OR CNTER = @p4)",
                           intCnt, gstrKaiCd, PI_HinCd, PI_Kikaku, PI_SoukoCd, PI_Cnter) = Com01Def.Com01Err.Success Then Return C_NORMAL
        ' Any result other than Success produces this message, naming the product code and spec.
        PO_ErrMsg = "単品マスタの更新に失敗しました。(商品コード＝" & PI_HinCd & "　規格＝" & PI_Kikaku & ")"
        Return C_ERROR
    End Function

End Module
