Option Strict On
Option Explicit On


Namespace My.Resources
    
    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Friend Module Resources
        
        Private resourceMan As Global.System.Resources.ResourceManager
        
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("HelpLauncherCustomAction.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property
        
        Friend ReadOnly Property HelpLauncherFileNotFoundErrMsg() As String
            Get
                Return ResourceManager.GetString("HelpLauncherFileNotFoundErrMsg")
            End Get
        End Property
        
        Friend ReadOnly Property HelpLauncherUnhandledExMsg() As String
            Get
                Return ResourceManager.GetString("HelpLauncherUnhandledExMsg")
            End Get
        End Property
    End Module
End Namespace
