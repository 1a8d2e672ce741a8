Partial Public Module CtlDef

    ' イベントの sender (Object) のまま渡す形
    Public Function GetCustomControlIsDroppedDown(ByVal PI_Control As Object) As Boolean
        ' Senders that are not a Control give False. The CType picks the Control overload, so this
        ' call does not recurse.
        Return TypeOf PI_Control Is Control AndAlso GetCustomControlIsDroppedDown(CType(PI_Control, Control))
    End Function

End Module
