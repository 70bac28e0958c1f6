' Runs the custom action as installutil does: an instance of the RunInstaller class from the
' built DLL, then Commit with a new state, with a Documentation folder laid one level above it.
Public Class HelpLauncherInstallerClassTests
    Implements IDisposable

    Private ReadOnly documentationFolder As String
    Private ReadOnly helpPage As String
    Private ReadOnly startedMarker As String

    Public Sub New()
        ' The Documentation folder sits one level above the folder holding the built DLL, which is
        ' where the installer is expected to look for the help page.
        Dim assemblyFolder As String = Path.GetDirectoryName(GetType(HelpLauncherInstallerClass).Assembly.Location)
        documentationFolder = Path.GetFullPath(Path.Combine(assemblyFolder, "..", "Documentation"))
        helpPage = Path.Combine(documentationFolder, "PrintFormHelp.htm")
        startedMarker = Path.Combine(documentationFolder, "started.txt")
        ' This clears any folder left over from an earlier run, so each test starts without a
        ' Documentation folder.
        Dispose()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Directory.Exists(documentationFolder) Then Directory.Delete(documentationFolder, True)
    End Sub

    ' Commits the installer and returns the text of each message box it showed, closing each one.
    Private Function CommitAndCloseMessageBoxes() As List(Of String)
        Dim messages As New List(Of String)
        ' A Windows Forms timer ticks only while a message loop runs, such as the modal loop of an
        ' open message box, so it can read and close boxes that would otherwise block Commit.
        Dim timer As New Timer With {.Interval = 200}
        AddHandler timer.Tick,
            Sub()
                ' The open forms are copied with ToList first because closing a form while
                ' enumerating Application.OpenForms would change the collection.
                For Each box As Form In Application.OpenForms.Cast(Of Form).ToList()
                    ' The box's text is read through its non-public instance field "msgbox_text".
                    messages.Add(CStr(box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box)))
                    box.Close()
                Next
            End Sub
        timer.Start()
        Try
            ' Single throws unless exactly one type in the assembly carries RunInstallerAttribute.
            Dim installerType As Type = GetType(HelpLauncherInstallerClass).Assembly.GetTypes().Single(
                Function(t) t.GetCustomAttributes(GetType(System.ComponentModel.RunInstallerAttribute), False).Length > 0)
            Dim installer As Installer = CType(Activator.CreateInstance(installerType), Installer)
            installer.Commit(New Hashtable())
        Finally
            ' Disposing the timer in Finally stops the polling even when Commit throws.
            timer.Dispose()
        End Try
        Return messages
    End Function

    <Fact>
    Public Sub Commit_OpensTheHelpPageWithTheShell()
        Directory.CreateDirectory(documentationFolder)
        ' The help page is an executable shell script that writes its own path to a temporary file
        ' and renames it, so the marker never appears half-written.
        File.WriteAllText(helpPage, "#!/bin/sh" & vbLf & "printf '%s' ""$0"" > '" & startedMarker & ".tmp' && mv '" & startedMarker & ".tmp' '" & startedMarker & "'" & vbLf)
        Process.Start("chmod", "+x """ & helpPage & """").WaitForExit()

        Dim messages As List(Of String) = CommitAndCloseMessageBoxes()

        ' The shell starts the page without waiting for it, so the marker is polled for up to 10
        ' seconds.
        Dim deadline As Date = Date.Now.AddSeconds(10)
        While Not File.Exists(startedMarker) AndAlso Date.Now < deadline
            Threading.Thread.Sleep(100)
        End While
        Assert.Empty(messages)
        Assert.Equal(helpPage, Path.GetFullPath(File.ReadAllText(startedMarker)))
    End Sub

    <Fact>
    Public Sub Commit_ShowsNotFoundWhenThePageIsMissing()
        Directory.CreateDirectory(documentationFolder)

        Assert.Equal({"The help file PrintFormHelp.htm was not found."}, CommitAndCloseMessageBoxes())
    End Sub

    <Fact>
    Public Sub Commit_ShowsTheUnhandledMessageWhenOpeningFails()
        Directory.CreateDirectory(documentationFolder)
        ' Unlike the first test, this page is never given execute permission, so opening it fails
        ' with "Access denied".
        File.WriteAllText(helpPage, "<html><body>Help</body></html>")

        Assert.Equal({"The help file could not be opened: Access denied"}, CommitAndCloseMessageBoxes())
    End Sub
End Class
