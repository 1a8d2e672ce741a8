Imports System.ComponentModel

''' <summary>
''' コード入力ボックス。orgTargetMaster のマスタでコードを引き、名称を orgLabel* のラベルに出す。
''' </summary>
Partial Public Class Ctl_GcCdBox
    Inherits Ctl_GcColorText

    ' 引くマスタ
    Public Enum CdBoxMstType
        ''' <summary>
        ''' Member names must match the FncMst_ suffix exactly, because FncCdCheck builds the method
        ''' name from ToString. Renaming a member breaks its lookup.
        ''' </summary>
        Tanto
        Buka
        Hin
        HinBnr1
        HinBnr2
        TokskBnr
        Seqsk
        Kaisyu
        Koza
        Sirsk
    End Enum

    ''' <summary>
    ''' The implicit base call runs Ctl_GcColorText.New, which attaches the colour handlers.
    ''' </summary>
    Public Sub New()
    End Sub
    Public Sub New(ByVal container As IContainer)
        ' The base container constructor chains to its own New(), so colour handlers are attached
        ' once before the box is added to the container.
        MyBase.New(container)
    End Sub

    ''' <summary>
    ''' Defaults to Tanto, the first enum member (0).
    ''' </summary>
    Public Property orgTargetMaster As CdBoxMstType
    Public Property orgLabelRm As Label                 '略称を出すラベル
    Public Property orgLabelNm1 As Label                '名称１を出すラベル
    Public Property orgLabelNm2 As Label                '名称２を出すラベル
    Public Property orgSiyoFlg As FK02.FK02Siyokbn      '使用区分の条件
    Public Property orgInvalidCdClear As Boolean        'マスタに無いコードを消す
    Public Property orgNeedKeyDownSansyo As Boolean     'F4/スペースで参照画面を出す
    Public Property orgNeedValidCheck As Boolean        '検証時にコードを引く
    Public Property orgNeedZaikoYou As Boolean
    Public Property orgGetSoukoZaikoNotNeed As Boolean
    Public Property orgNeedTanpinFl As FKDef.genmFindTapinFl
    ''' <summary>
    ''' The default is -1 rather than 0.
    ''' </summary>
    Public Property orgNeedHinSyokeihiFl As Integer = -1
    Public Property orgTokskCdText As Object            '絞り込みに使う得意先コードのボックス
    Public Property orgGenbaCdText As Object
    Public Property orgHinBnrCd1Text As Object
    Public Property orgHinBnrCd2Text As Object
    Public Property orgHinBnrCd3Text As Object

End Class
