' Converts between integer hundredths of an inch and millimetres or inches. IsMetricAtStartup
' reads the current region once, when the class is first used.
Imports System.Globalization

Public Class ScaleUtils
    Private Const I_MI_SCALE As Integer = 100         ' 1/100 inci
    Public Shared IsMetricAtStartup As Boolean = RegionInfo.CurrentRegion.IsMetric
    Private Const MI_MM_SCALE As Double = 0.254
    Private Const MI_I_SCALE As Double = 0.01
    Public Shared Function MMtoMI(ByVal mm As Double) As Integer
        ' 25.4 mm / 0.254 = 100. CType rounds to the nearest integer, with halves going to even.
        Return CType(mm / ScaleUtils.MI_MM_SCALE, Integer)
    End Function
    Public Shared Function MItoMM(ByVal minch As Integer) As Double
        Return minch * ScaleUtils.MI_MM_SCALE
    End Function
    Public Shared Function MItoI(ByVal minch As Integer) As Double
        Return minch * ScaleUtils.MI_I_SCALE
    End Function
    Public Shared Function ItoMI(ByVal inch As Double) As Integer
        Return CType(inch * ScaleUtils.I_MI_SCALE, Integer)
    End Function
End Class
