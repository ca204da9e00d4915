' Lets the user pick a custom icon for a folder. The folder path comes as the second token of the
' raw command line. At load, any desktop.ini already in that folder is deleted, and a list view is
' filled with the small icons taken one by one from an icon library whose path is remembered in
' the VB settings store. Load_ICL runs at startup and again whenever another library is chosen
' from the menu. Clicking an icon writes a new desktop.ini naming the library and that icon's
' index, then closes the form. clArgs and IconLibraryFile are the state these handlers share.
Imports System.IO
Imports System.Text
Imports System.Drawing
Imports System.Runtime.InteropServices

Public Class FRMColour
    ''' <summary>
    ''' Tokens from CreateArgs. Element 0 is the program's own path and element 1 is the target
    ''' folder.
    ''' </summary>
    Dim clArgs As String()
    Dim Desktopini As String
    Dim IconLibraryFile As String

#Region "Form Actions"
    Private Sub FRMColour_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Icon = My.Resources.Green 'Quick and dirty
        clArgs = CreateArgs(Environment.CommandLine)
        ' When no setting is stored yet, this falls back to Colors.icl beside the executable.
        IconLibraryFile = GetSetting("ColFold", "Settings", "Default_ICL", Path.GetDirectoryName(Application.ExecutablePath) & "\Colors.icl")
        ' Fewer than two tokens means no folder was passed, so the form closes without showing
        ' anything useful.
        If clArgs.Length < 2 Then
            Me.Close()
        ElseIf My.Computer.FileSystem.DirectoryExists(clArgs(1)) = False Then
            Me.Close()
        Else
            Desktopini = clArgs(1) & "\desktop.ini"
            Try
                If (My.Computer.FileSystem.FileExists(Desktopini)) Then
                    ' A read-only desktop.ini would make the delete throw, so its attributes are
                    ' reset to Normal first.
                    File.SetAttributes(Desktopini, FileAttributes.Normal)
                    My.Computer.FileSystem.DeleteFile(Desktopini)
                End If
                Load_ICL()

            Catch ex As Exception
                MsgBox("ERROR: " & ex.Message)
                Me.Close()
            End Try
        End If
    End Sub

#Region " Create Command Line Arguments "

    ''' <summary>
    ''' Spaces outside double quotes become line feeds, the text is split on them, and quotes are
    ''' stripped from each token. For example, "C:\My App\a.exe" "D:\New Folder" gives C:\My
    ''' App\a.exe and D:\New Folder. Runs of spaces leave empty entries, which RemoveEmptyEntries
    ''' drops.
    ''' </summary>
    Public Function CreateArgs(ByVal commandLine As String) As String()

        Dim convertCommandLine As StringBuilder = New StringBuilder(commandLine)
        Dim inStringDelimit As Boolean = False

        For index As Integer = 0 To convertCommandLine.Length - 1
            If convertCommandLine.Chars(index).Equals(""""c) Then
                ' Each quote flips the state, so a doubled quote flips it twice and leaves it
                ' unchanged.
                inStringDelimit = Not inStringDelimit
            End If

            If convertCommandLine.Chars(index).Equals(" "c) Then
                If Not inStringDelimit Then
                    convertCommandLine.Chars(index) = ControlChars.Lf
                End If
            End If
        Next index

        CreateArgs = convertCommandLine.ToString.Split(New Char() {ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries)

        For index As Integer = 0 To CreateArgs.Length - 1
            CreateArgs.SetValue(ClearQuotes(CStr(CreateArgs.GetValue(index))), index)
        Next index

    End Function

    ''' <summary>
    ''' Input with no quote is returned as is. Otherwise the scan starts at the first quote.
    ''' </summary>
    Private Function ClearQuotes(ByVal stringWithQuotes As String) As String

        Dim indexOfFirstQuote As Integer = stringWithQuotes.IndexOf(""""c)

        If indexOfFirstQuote.Equals(-1) Then
            Return stringWithQuotes
        Else
            Dim removeQuotes As StringBuilder = New StringBuilder(stringWithQuotes)

            Dim index As Integer = indexOfFirstQuote
            Do While index < removeQuotes.Length
                If removeQuotes.Chars(index).Equals(""""c) Then
                    If Not index.Equals(removeQuotes.Length - 1) Then
                        ' For a doubled quote, the index steps onto the second one, so only that
                        ' one is removed and the first stays as a literal quote.
                        If removeQuotes.Chars(index + 1).Equals(""""c) Then
                            index = index + 1
                        End If
                    End If
                    ' The quote is removed and the index left one back, so after the increment the
                    ' shifted-in character is checked next. Examples: "x" becomes x, and a""b becomes a"b.
                    removeQuotes.Remove(index, 1)
                    index = index - 1
                End If
                index = index + 1
            Loop

            Return removeQuotes.ToString()
        End If

    End Function

#End Region

#End Region 'Form Actions

#Region "Menu Related"

    Private Sub ChangeIconLibraryToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeIconLibraryToolStripMenuItem.Click
        Using OpenICL As OpenFileDialog = New OpenFileDialog()
            OpenICL.DefaultExt = ".icl"
            OpenICL.Filter = "Icon Library Files (.icl)|*.icl|Dynamic-Link Libraries (.dll)|*.dll|Icon File (.ico)|*.ico"
            ' The dialog opens in the current library's folder, but only if that folder still
            ' exists.
            If My.Computer.FileSystem.DirectoryExists(Path.GetDirectoryName(IconLibraryFile)) = True Then
                OpenICL.InitialDirectory = Path.GetDirectoryName(IconLibraryFile)
            End If
            If OpenICL.ShowDialog() = Windows.Forms.DialogResult.OK Then
                IconLibraryFile = OpenICL.FileName
                Load_ICL()
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Asks for one icon per call, starting at index 0, until ExtractIconEx returns 0 or gives no
    ''' small handle. Image n in the list is therefore icon n of the file. An exception in a pass is
    ''' swallowed, and the loop goes on with the next index.
    ''' </summary>
    Public Sub Load_ICL()
        Dim IconList As New ImageList()
        Dim NumberOfIcons As Integer = 0

        ' One-element arrays, because each call asks for exactly one icon.
        Dim largeIconInIcons As IntPtr() = {IntPtr.Zero}
        Dim smallIconInIcons As IntPtr() = {IntPtr.Zero}

        Me.ListView1.Clear()

        Do
            Try
                If ExtractIconEx(IconLibraryFile, NumberOfIcons, largeIconInIcons, smallIconInIcons, 1) > 0 AndAlso Not smallIconInIcons(0).Equals(IntPtr.Zero) Then
                    IconList.Images.Add(Drawing.Icon.FromHandle(smallIconInIcons(0)))
                Else
                    Exit Do
                End If
            Catch ex As Exception
            Finally
                ' The list keeps its own clone, so the native handles from ExtractIconEx can be
                ' destroyed every pass, and are cleared so that a pass that extracts none
                ' destroys none again.
                For Each iconHandle As IntPtr In smallIconInIcons
                    If Not iconHandle.Equals(IntPtr.Zero) Then
                        DestroyIcon(iconHandle)
                    End If
                Next
                For Each iconHandle As IntPtr In largeIconInIcons
                    If Not iconHandle.Equals(IntPtr.Zero) Then
                        DestroyIcon(iconHandle)
                    End If
                Next
                smallIconInIcons(0) = IntPtr.Zero
                largeIconInIcons(0) = IntPtr.Zero
            End Try
            NumberOfIcons = NumberOfIcons + 1
        Loop
        ' Each call builds a fresh ImageList, so the previous one is disposed before it is
        ' replaced.
        If Me.ListView1.SmallImageList IsNot Nothing Then Me.ListView1.SmallImageList.Dispose()
        Me.ListView1.SmallImageList = IconList
        Dim totalItems As Integer = IconList.Images.Count
        NumberOfIcons = 1
        Do While (NumberOfIcons <= totalItems)
            ' Item n-1 shows image n-1, so an item's index equals the icon's index in the library,
            ' which ListView1_Click writes out.
            Me.ListView1.Items.Add(New ListViewItem("", (NumberOfIcons - 1)) With {.Checked = False})
            NumberOfIcons = NumberOfIcons + 1
        Loop

        Me.ListView1.Refresh()
        ' The path is saved once the list is filled, so the next launch opens the same library.
        SaveSetting("ColFold", "Settings", "Default_ICL", IconLibraryFile)
    End Sub


    Private Sub ListView1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.Click
        Dim ICL_File As FileInfo
        Try
            ICL_File = New FileInfo(IconLibraryFile)
            Desktopini = clArgs(1) & "\desktop.ini"
            Using sw As StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(Desktopini, False)
                sw.WriteLine("[.ShellClassInfo]")
                ' An .ico file holds one icon and is written without an index. Any other file gets
                ' "path,index", for example "Colors.icl,3".
                Select Case ICL_File.Extension.ToUpper
                    Case ".ICO"
                        sw.WriteLine("IconResource=" & IconLibraryFile)
                    Case Else
                        ' If no item is focused, FocusedItem is Nothing and the resulting
                        ' exception is reported by the Catch below.
                        sw.WriteLine("IconResource=" & IconLibraryFile & "," & Me.ListView1.FocusedItem.Index)
                End Select
            End Using
            ' Hidden and System replace whatever attributes the freshly written file had.
            File.SetAttributes(Desktopini, FileAttributes.Hidden Or FileAttributes.System)
            ' Windows only reads desktop.ini in a folder marked read-only or system. The folder's
            ' other attributes stay.
            File.SetAttributes(clArgs(1), File.GetAttributes(clArgs(1)) Or FileAttributes.ReadOnly)
        Catch ex As Exception
            MsgBox("ERROR: " & ex.Message)
        End Try
        ' The form closes whether or not the write succeeded.
        Me.Close()
    End Sub

    ''' <summary>
    ''' The load step already deleted desktop.ini, so closing here leaves the folder with no custom
    ''' icon.
    ''' </summary>
    Private Sub ClearIconToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearIconToolStripMenuItem.Click
        Me.Close()
    End Sub

    Private Sub HelpToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpToolStripMenuItem.Click
        FRMAbout.ShowDialog()
    End Sub

#End Region 'Menu Related

#Region "API"


    ''' <summary>
    ''' Called with nIcons = 1. Returns how many icons were extracted into the handle arrays, which
    ''' is 0 once the index passes the last icon.
    ''' </summary>
    <DllImport("shell32.dll", CharSet:=CharSet.Auto)> Public Shared Function ExtractIconEx(ByVal szFileName As String, ByVal nIconIndex As Integer, ByVal phiconLarge() As IntPtr, ByVal phiconSmall() As IntPtr, ByVal nIcons As Integer) As Integer
    End Function

    ''' <summary>
    ''' Frees a native icon handle returned by ExtractIconEx.
    ''' </summary>
    <DllImportAttribute("user32.dll", SetLastError:=True)> Public Overloads Shared Function DestroyIcon(ByVal hIcon As System.IntPtr) As Integer

    End Function

#End Region 'API

End Class
