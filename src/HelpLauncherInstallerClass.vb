Imports System.ComponentModel
Imports System.Configuration.Install
Imports Microsoft.VisualBasic.FileIO
Imports System.Diagnostics

<System.ComponentModel.RunInstallerAttribute(True)> _
Public Class HelpLauncherInstallerClass
    Inherits System.Configuration.Install.Installer

    'Installer overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Managed components are released only on an explicit Dispose, not from a finalizer.
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub 'Dispose

        ' Required for designer support - do not modify
        ' the following method
        ' It can be modified using the Component Designer  
    Private components As System.ComponentModel.IContainer

    Private Const DOCUMENTATION_REL_PATH As String = "../Documentation/"
    Private Const PRINTFORM_HELP_FILE_NAME As String = "PrintFormHelp.htm"

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
    End Sub

#Region " Installer Class Constructor "

    Public Sub New()
        MyBase.New()

        'This call is required by the Component Designer.
        InitializeComponent()
    End Sub

#End Region

#Region " Change Default Browser Action - Commit "

    '<Commit Implementation>
    '
    '   Commit is executed when the user has successfully committed to installed
    '   this product.  
    ' 
    '   The basic structure of this function is as follows:
    '   1. Invoke the LaunchHelp Function
    '
    Public Overrides Sub Commit(ByVal savedState As System.Collections.IDictionary)
        ' The base commit runs first, so the installation is already committed before the help
        ' page opens.
        MyBase.Commit(savedState)
        Me.LaunchHelp()
    End Sub

    '<LaunchHelp>
    '
    'Constructs the help file path using the current reg utility folder and
    'tries to open the file using the default browser.
    '
    Private Sub LaunchHelp()

        'Variable declaration
        Dim strHelpFilePath As String
        Dim strDocImportPath As String = ""

        'Logic for opening the print form help file
        strHelpFilePath = ""
        ' Every exception is caught and shown here, so a failure to open help never escapes
        ' Commit.
        Try
            'The below call will get the documentation folder present in 
            'the current setup folder.
            strDocImportPath = My.Computer.FileSystem.CombinePath(GetRegUtilityFolderPath(), DOCUMENTATION_REL_PATH)
            If (strDocImportPath <> "") Then
                strHelpFilePath = strDocImportPath + "\" + PRINTFORM_HELP_FILE_NAME
                If (My.Computer.FileSystem.FileExists(strHelpFilePath)) Then
                    ' Starting a .htm path opens it with the shell's associated program, normally
                    ' the default browser.
                    System.Diagnostics.Process.Start(strHelpFilePath)
                Else
                    MsgBox(My.Resources.HelpLauncherFileNotFoundErrMsg)
                End If
            End If
        Catch ex As System.Exception
            ' The resource string needs a {0} placeholder to receive the exception message.
            MsgBox(String.Format(My.Resources.HelpLauncherUnhandledExMsg, ex.Message))
        End Try

    End Sub

    '<GetRegUtilityFolderPath>
    '
    'Simply returns the current folder path.
    '
    Private Function GetRegUtilityFolderPath() As String
        ' This is the location of the installer assembly, so the documentation folder is found
        ' beside the installed component.
        Dim assemblyFullName As String = System.Reflection.Assembly.GetExecutingAssembly.Location
        Dim fileInfo As New System.IO.FileInfo(assemblyFullName)
        Return fileInfo.DirectoryName
    End Function

#End Region

End Class
