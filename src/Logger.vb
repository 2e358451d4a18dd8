' Writes Verbose or Critical messages to one shared TraceSource named DefaultSource, flushing
' after each message. Every message is prefixed with the local time as yyyy/MM/dd HH:mm:ss.
Imports System
Imports System.Diagnostics

Public Class Logger
    Private Shared defaultTrace As New TraceSource("DefaultSource")
    Public Shared Sub VerboseLog(ByVal msg As String)
        defaultTrace.TraceEvent(TraceEventType.Verbose, 0, getDateTime() + " " + msg)
        defaultTrace.Flush()
    End Sub

    Public Shared Sub CriticalLog(ByVal msg As String)
        defaultTrace.TraceEvent(TraceEventType.Critical, 0, getDateTime() + " " + msg)
        defaultTrace.Flush()
    End Sub

    Private Shared Function getDateTime() As String
        Return Format(Date.Now, "yyyy/MM/dd HH:mm:ss")
    End Function
End Class
