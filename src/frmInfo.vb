''' <summary>
''' Shows the assembly title and version in lblProgramm when the window loads.
''' </summary>
Public Class frmInfo

    Private Sub frmInfo_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        lblProgramm.Text = $"{My.Application.Info.Title} {My.Application.Info.Version}"
    End Sub
End Class
