''' <summary>
''' Checks that CreateArgs splits a command line at spaces outside quotes, turns a doubled quote
''' inside quotes into one quote, and drops extra spaces.
''' </summary>
Public Class CreateArgsTest

    <Fact>
    Public Sub QuotesAndSpaces()
        Dim form As New ColFold.FRMColour()
        Assert.Equal({"app.exe", "/My Folder"}, form.CreateArgs("app.exe ""/My Folder"""))
        Assert.Equal({"app.exe", "a ""b"" c"}, form.CreateArgs("app.exe ""a """"b"""" c"""))
        Assert.Equal({"app.exe", "x"}, form.CreateArgs("  app.exe   x  "))
    End Sub

End Class
