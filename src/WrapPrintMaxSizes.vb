''' <summary>
''' Plain holder for the limits that GetMaxSizes copies out.
''' </summary>
Public Structure WrapPrintMaxSizes
    Public PageCount As Integer
    Public SplitCount As Integer
    Public FrameCount As Double
    Public OverlapWidth As Integer
End Structure
