''' <summary>
''' Shows which Office version was detected and lets the user install the add-in for it. The
''' constructor calls DetectOfficeVersion once and treats 0 as no supported Office. The click
''' handler passes that same stored value to InstallAddin, so the version is not checked again at
''' install time. The handler shows InstallAddin's Boolean result in the status label.
''' </summary>
Public Class Home
    Inherits Form

    'The Office version found when the form opens; InstallAddin is given it.
    Private ver As Integer
    Friend WithEvents btnInstall As New Button
    Friend lblVersion As New Label
    Friend lblStatus As New Label

    Public Sub New()
        Text = "Office Add-In Setup"
        ClientSize = New Size(360, 140)
        ver = DetectOfficeVersion()
        If ver = 0 Then
            lblVersion.Text = "No supported version of Microsoft Office was found."
        Else
            lblVersion.Text = "Microsoft Office version " & ver & " was found."
        End If
        lblVersion.SetBounds(12, 12, 336, 40)
        btnInstall.Text = "Install"
        btnInstall.SetBounds(12, 60, 100, 28)
        lblStatus.SetBounds(12, 100, 336, 30)
        Controls.AddRange(New Control() {lblVersion, btnInstall, lblStatus})
    End Sub

    Private Sub btnInstall_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnInstall.Click
        If InstallAddin(ver) Then
            lblStatus.Text = "The add-in was installed successfully."
        Else
            lblStatus.Text = "The add-in was not installed."
        End If
    End Sub
End Class
