''' <summary>
''' Expired returns False before expirationDate. From then on, it shows EXPIRED_MESSAGE in a message
''' box with a fixed title and returns True.
''' </summary>
Public Class SimpleExpirationChecker
    Const EXPIRED_TITLE As String = "使用期限切れ"
    Private Shared expirationDate As DateTime
    Private Shared EXPIRED_MESSAGE As String
    Public Shared Function Expired() As Boolean
        Dim now_date As DateTime
        now_date = DateTime.Now
        If now_date < expirationDate Then
            Return False
        End If
        MsgBox(EXPIRED_MESSAGE, MsgBoxStyle.Exclamation, EXPIRED_TITLE)
        Return True
    End Function
End Class
