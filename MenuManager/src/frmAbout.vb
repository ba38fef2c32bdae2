''' <summary>
''' Fills the dialog's labels with the product name and the version's first five characters.
''' </summary>
Public Class frmAbout

    Private Sub frmAbout_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        lblProductName.Text = Application.ProductName
        lblVersion.Text = "Version " & Application.ProductVersion.Substring(0, 5)
    End Sub

End Class
