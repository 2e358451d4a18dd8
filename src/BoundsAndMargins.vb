' Snapshot of a page's bounds and margins that compares by value, so two page settings can be
' checked for the same layout.
Imports System.Drawing.Printing
Imports System.Drawing

Public Class BoundsAndMargins
    Public Bounds As Rectangle
    Public Margins As Margins

    Public Sub New()
    End Sub

    Public Sub New(ByVal settings As PageSettings)
        Me.Bounds = settings.Bounds
        ' Margins is a reference type, so it is cloned; later edits to the settings' margins do
        ' not change this snapshot.
        Me.Margins = DirectCast(settings.Margins.Clone(), Margins)
    End Sub

    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        If TypeOf obj Is BoundsAndMargins Then
            Dim other As BoundsAndMargins = DirectCast(obj, BoundsAndMargins)
            ' Bounds uses Rectangle's value equality, and the margins are compared side by side
            ' rather than by reference.
            If (Not Me.Bounds.Equals(other.Bounds)) OrElse (Not Me.IsMarginsEqual(other.Margins)) Then
                Return False
            End If
            Return True
        End If
        Return False
    End Function

    Private Function IsMarginsEqual(ByVal cmp As Margins) As Boolean
        If (Me.Margins.Left <> cmp.Left) OrElse (Me.Margins.Top <> cmp.Top) OrElse (Me.Margins.Right <> cmp.Right) OrElse (Me.Margins.Bottom <> cmp.Bottom) Then
            Return False
        End If
        Return True
    End Function
End Class
