''' <summary>
''' 出荷データ (D08_SYUKKA)。
''' </summary>
Public Class CLS_D08_Syukka

    Private m_Com01 As Com01

    Public Structure gtypSyukka
        ''' <summary>
        ''' The field names are written in upper case to match D08_SYUKKA's column names.
        ''' InsertStruct upper-cases column names and finds public fields by exact name.
        ''' </summary>
        Public KAISYA_CD, JYU_NO, START_YMD, HAIT_YMD, TOKSK_CD, GENBA_CD, DENKU_CD, SOUKO_CD, HIN_CD, HIN_NM1, KIKAKU, HIN_SYU_CD, SIRSK_CD, HAIT_KBN, HENK_KBN As String
        Public JDATA_NO, JMEI_SEQ, SYUKKA_DATA_NO As Integer
        Public SYUKKA_SUR, HOSYO_NISSU, TANKA, GENTANKA As Decimal
        ''' <summary>
        ''' InsertStruct writes enum fields as their Integer value.
        ''' </summary>
        Public IDLE_VALID_FL As FKDef.genmIdleValidKbn

        Public Sub Initialize()
            ' Strings become "" and not Nothing. InsertStruct leaves out fields that are Nothing,
            ' so an uninitialized string column would be left out of the INSERT.
            KAISYA_CD = "" : JYU_NO = "" : START_YMD = "" : HAIT_YMD = "" : TOKSK_CD = "" : GENBA_CD = "" : DENKU_CD = "" : SOUKO_CD = "" : HIN_CD = ""
            HIN_NM1 = "" : KIKAKU = "" : HIN_SYU_CD = "" : SIRSK_CD = "" : HAIT_KBN = "" : HENK_KBN = ""
            JDATA_NO = 0 : JMEI_SEQ = 0 : SYUKKA_DATA_NO = 0 : SYUKKA_SUR = 0 : HOSYO_NISSU = 0 : TANKA = 0 : GENTANKA = 0 : IDLE_VALID_FL = 0
        End Sub
    End Structure

    Public Sub New(ByVal PI_Com01 As Com01)
        m_Com01 = PI_Com01
    End Sub

    ' 出荷データを 1 件追加する。C_NORMAL / C_ERROR (PO_ErrMsg)
    Public Function Insert_D08_SYUKKA(ByVal PI_Syukka As gtypSyukka, ByVal PI_MntYmd As String, ByRef PO_ErrMsg As String) As Integer
        PO_ErrMsg = ""
        ' These column values take precedence over any same-named struct field. They give the row
        ' its registration date, maintenance date and input person.
        Dim dic As New Dictionary(Of String, Object) From {{"TRK_YMD", PI_MntYmd}, {"MNT_YMD", PI_MntYmd}, {"INPMAN", gstrInpMan}}
        ' The struct is the only source, with prefix "", so each column not in dic is taken from
        ' the field of the same name.
        If CLS_D11_Uri.InsertStruct(m_Com01, "D08_SYUKKA", New Object() {PI_Syukka}, {""}, dic) = Com01Def.Com01Err.Success Then Return C_NORMAL
        PO_ErrMsg = "出荷データの追加に失敗しました。(出荷データNo＝" & PI_Syukka.SYUKKA_DATA_NO & ")"
        Return C_ERROR
    End Function

End Class
