''' <summary>
''' Shows the application's product name followed by its full version number in LabelName when the
''' About form loads.
''' </summary>
Public Class FRMAbout

    Private Sub FRMAbout_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LabelName.Text = My.Application.Info.ProductName & " " & My.Application.Info.Version.ToString
    End Sub

End Class
