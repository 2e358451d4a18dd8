Imports System.Reflection

Public Class AboutDialog

    Private Sub AboutDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.Text = String.Format(My.Resources.AboutDialog_Title_Format, _
                                               Application.ProductName)

        Me.ProductNameLabel.Text = Application.ProductName
        Me.VersionLabel.Text = String.Format(My.Resources.AboutDialog_VersionLabel_Format, _
                                             Application.ProductVersion)

        Dim AttributeCopyright As AssemblyCopyrightAttribute = _
            Me.GetAttribute(Of AssemblyCopyrightAttribute)()

        If Not AttributeCopyright Is Nothing Then
            Me.CopyrightLabel.Text = AttributeCopyright.Copyright
        Else
            Me.CopyrightLabel.Text = ""
        End If

        ' Any exception from extracting or converting the icon falls through to the generic icon,
        ' so the dialog still loads.
        Try
            Me.AppIconPic.Image = _
                Icon.ExtractAssociatedIcon( _
                        Application.ExecutablePath).ToBitmap()
        Catch ex As Exception
            Me.AppIconPic.Image = SystemIcons.Application.ToBitmap
        End Try

    End Sub

    Private Function GetAttribute(Of T)() As T

        Dim Asm As Assembly = Assembly.GetEntryAssembly

        Dim Attributes() As Object = Asm.GetCustomAttributes(GetType(T), False)

        ' No matching attribute gives Nothing, which the caller checks before using the result.
        If Attributes Is Nothing OrElse Attributes.Length <= 0 Then
            Return Nothing
        End If

        ' Only the first match is returned, even if several are found.
        Return CType(Attributes(0), T)

    End Function

    Private Function GetAttribute(ByVal t As Type) As Object

        Dim Asm As Assembly = Assembly.GetEntryAssembly

        Dim Attributes() As Object = _
            Asm.GetCustomAttributes( _
                GetType(AssemblyCopyrightAttribute), False)

        If Attributes Is Nothing OrElse Attributes.Length <= 0 Then
            Return Nothing
        End If

        Return Attributes(0)

    End Function

End Class
