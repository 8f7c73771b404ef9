''' <summary>
''' Help > About: product name, VPN and the software version from mdlPublic.
''' </summary>
Public Class formAbout
    Inherits System.Windows.Forms.Form

    Private Sub formAbout_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        lblVersion.Text = "Version: " & strSoftwareVersion
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Me.Close()
    End Sub
End Class
