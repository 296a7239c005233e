''' <summary>
''' Modal dialog that shows the program's name and version. OK closes it.
''' </summary>
Public Class frmAbout
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        'Add any initialization after the InitializeComponent() call.
        lblVersion.Text = "Version " & My.Application.Info.Version.ToString()
    End Sub

    Private Sub mnuOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOK.Click
        Me.Close()
    End Sub
End Class
