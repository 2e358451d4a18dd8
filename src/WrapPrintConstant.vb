''' <summary>
''' Declares one shared constant, MAX_OVERLAP_SCALE, equal to 0.2.
''' </summary>
Public Module WrapPrintConstant
    Public Const MAX_OVERLAP_SCALE As Double = 0.2
End Module
