''' <summary>One test for each job, through the built ColFold.exe and its windows.</summary>
Public Class JobTests
    ' Where the list and the menu stand in the "Choose Colour" window: icon n at (IconX, 39 + 18n).
    Const IconX As Integer = 10
    ''' <summary>
    ''' Row of the menu bar in the window; the tests click x 20 to load a library, 180 to clear the
    ''' icon and 235 for help.
    ''' </summary>
    Const MenuY As Integer = 14
    ''' <summary>
    ''' Library of the default icon list, joined with a backslash so the expected IconResource text
    ''' keeps a Windows separator.
    ''' </summary>
    Shared ReadOnly ColorsIcl As String = Path.GetDirectoryName(ColFoldRun.Exe) & "\Colors.icl"

    ''' <summary>
    ''' Reads desktop.ini line by line so a test can compare its exact content.
    ''' </summary>
    Private Shared Function DesktopIni(ByVal folder As String) As String()
        Return File.ReadAllLines(Path.Combine(folder, "desktop.ini"))
    End Function

    <Fact>
    Public Sub ChooseAnIcon()
        Using run As New ColFoldRun()
            ' A stale desktop.ini proves ColFold rewrites the whole file instead of adding to it.
            File.WriteAllText(Path.Combine(run.Folder, "desktop.ini"), "old")
            run.Start(run.Folder)
            ' Icon n sits at y 39 + 18n, so y 57 picks icon 1, which desktop.ini names as index 1
            ' after the library path.
            run.Click("Choose Colour", IconX, 39 + 18)
            Assert.True(run.Ended())
            Assert.Equal({"[.ShellClassInfo]", "IconResource=" & ColorsIcl & ",1"}, DesktopIni(run.Folder))
            Assert.True(File.GetAttributes(run.Folder).HasFlag(FileAttributes.ReadOnly))
        End Using
    End Sub

    <Fact>
    Public Sub ClearIcon()
        Using run As New ColFoldRun()
            File.WriteAllText(Path.Combine(run.Folder, "desktop.ini"), "old")
            run.Start(run.Folder)
            run.Click("Choose Colour", 180, MenuY)
            Assert.True(run.Ended())
            Assert.False(File.Exists(Path.Combine(run.Folder, "desktop.ini")))
        End Using
    End Sub

    <Fact>
    Public Sub IconLibrary()
        ' Green.ico lies three folders above the executable; GetFullPath drops the ".." parts so
        ' the path matches the text ColFold stores.
        Dim ico As String = Path.GetFullPath(Path.Combine(Path.GetDirectoryName(ColFoldRun.Exe), "..", "..", "..", "My Project", "Green.ico"))
        Using run As New ColFoldRun()
            run.Start(run.Folder)
            run.Click("Choose Colour", 20, MenuY)
            ' The Open dialog starts with the File name box focused.
            run.Send("Open", "type """ & ico & """")
            ' Sent to no window, so the key goes to the focused Open dialog and accepts the typed
            ' name.
            run.Xdotool("key Return")
            ' A single .ico gives one icon at y 39, and its IconResource carries no index.
            run.Click("Choose Colour", IconX, 39)
            Assert.True(run.Ended())
            Assert.Equal({"[.ShellClassInfo]", "IconResource=" & ico}, DesktopIni(run.Folder))

            ' The next start lists the saved library.
            Dim other As String = ColFoldRun.NewFolder()
            ' Same HOME as the first run, so the library must come back from the settings saved
            ' there.
            run.Start(other)
            run.Click("Choose Colour", IconX, 39)
            Assert.True(run.Ended())
            Assert.Equal({"[.ShellClassInfo]", "IconResource=" & ico}, DesktopIni(other))
        End Using
    End Sub

    <Fact>
    Public Sub Help()
        Using run As New ColFoldRun()
            run.Start(run.Folder)
            run.Click("Choose Colour", 235, MenuY)
            Assert.NotEqual("", run.Xdotool("search --sync --onlyvisible --name ""^About ColFold$"""))
            ' This click must close About while Choose Colour stays open.
            run.Click("About ColFold", 361, 134)
            Assert.Equal("", run.Xdotool("sleep 1 search --onlyvisible --name ""^About ColFold$"""))
            Assert.NotEqual("", run.Xdotool("search --onlyvisible --name ""^Choose Colour$"""))
        End Using
    End Sub

    <Fact>
    Public Sub NoFolder()
        Using run As New ColFoldRun()
            Dim missing As String = Path.Combine(run.Folder, "missing")
            ' No argument and a missing folder must both end ColFold without creating anything.
            For Each arguments As String In {"", missing}
                run.Start(arguments)
                Assert.True(run.Ended())
            Next
            Assert.Empty(Directory.GetFileSystemEntries(run.Folder))
            ' A values.xml anywhere under HOME would mean settings were saved anyway.
            Assert.Empty(Directory.GetFiles(run.Home, "values.xml", SearchOption.AllDirectories))
        End Using
    End Sub

End Class
