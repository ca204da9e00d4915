''' <summary>
''' Starts the built ColFold.exe as a user does, with its own HOME and target folder, and drives
''' its windows with xdotool on the X display that xvfb-run gives.
''' </summary>
Public Class ColFoldRun
    Implements IDisposable

    Public Shared ReadOnly Exe As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory.Replace(Path.Combine("tests", "bin"), Path.Combine("src", "bin")), "ColFold.exe")
    Public ReadOnly Home As String = NewFolder()
    Public ReadOnly Folder As String = NewFolder()
    Private Program As Process

    Public Shared Function NewFolder() As String
        NewFolder = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(NewFolder)
    End Function

    Public Sub Start(ByVal arguments As String)
        Dim info As New ProcessStartInfo("mono", """" & Exe & """ " & arguments)
        info.UseShellExecute = False
        info.EnvironmentVariables("HOME") = Home
        info.EnvironmentVariables("MONO_IOMAP") = "all"
        Program = Process.Start(info)
    End Sub

    ''' <summary>Once a window with this title shows (20 seconds at most), sends it xdotool's actions; %1 is the window.</summary>
    Public Sub Send(ByVal title As String, ByVal actions As String)
        Xdotool("search --sync --onlyvisible --name ""^" & title & "$"" sleep 0.5 " & actions)
    End Sub

    Public Sub Click(ByVal title As String, ByVal x As Integer, ByVal y As Integer)
        Send(title, "mousemove --window %1 " & x & " " & y & " click 1")
    End Sub

    Public Function Xdotool(ByVal arguments As String) As String
        Dim info As New ProcessStartInfo("xdotool", arguments)
        info.UseShellExecute = False
        info.RedirectStandardOutput = True
        Using tool As Process = Process.Start(info)
            Dim output = tool.StandardOutput.ReadToEndAsync()
            If Not tool.WaitForExit(20000) Then tool.Kill()
            Return output.Result.Trim()
        End Using
    End Function

    ''' <summary>True when ColFold has ended within 20 seconds.</summary>
    Public Function Ended() As Boolean
        Return Program.WaitForExit(20000)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not Program.HasExited Then Program.Kill()
        Program.WaitForExit()
    End Sub

End Class
