Imports System.Windows

Partial Public Class Application
    Inherits System.Windows.Application

    Protected Overrides Sub OnStartup(ByVal e As StartupEventArgs)
        ' The settings are read before StartupUri opens the keyboard, so every window starts with them.
        UIModel.Instance.LoadSettings()
        MyBase.OnStartup(e)
    End Sub

    Protected Overrides Sub OnExit(ByVal e As ExitEventArgs)
        MyBase.OnExit(e)
        ' This runs after the base OnExit, so Exit event handlers finish before settings are
        ' saved.
        UIModel.Instance.SaveSettings()
    End Sub

    Friend ReadOnly Property Info() As Microsoft.VisualBasic.ApplicationServices.AssemblyInfo
        <DebuggerHidden()> _
        Get
            ' A new AssemblyInfo is built on every read.
            Return New Microsoft.VisualBasic.ApplicationServices.AssemblyInfo(System.Reflection.Assembly.GetExecutingAssembly())
        End Get
    End Property

End Class
