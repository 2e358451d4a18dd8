''' <summary>
''' Declares a three-valued enumeration: Auto, Yes and No.
''' </summary>
Public Module ConfirmCollateEnum
    Public Enum ConfirmCollate
        Auto
        Yes
        No
    End Enum
End Module
