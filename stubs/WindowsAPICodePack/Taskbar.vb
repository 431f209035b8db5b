' Plain stand-in for the Windows API Code Pack's taskbar, which no registry serves. The Windows
' taskbar is the host: these members only let the program's code run, and RunningOnWin7 is
' false off Windows, so the program skips the taskbar calls there.
Namespace MS.WindowsAPICodePack.Internal
    Public NotInheritable Class CoreHelpers
        Public Shared ReadOnly Property RunningOnWin7 As Boolean
            Get
                Return Environment.OSVersion.Platform = PlatformID.Win32NT AndAlso Environment.OSVersion.Version >= New Version(6, 1)
            End Get
        End Property
    End Class
End Namespace

Namespace Microsoft.WindowsAPICodePack.Taskbar
    Public Enum TaskbarProgressBarState
        NoProgress
        Indeterminate
        Normal
        [Error]
        Paused
    End Enum

    Public Class TaskbarManager
        Public Shared ReadOnly Property Instance As New TaskbarManager

        Public Sub SetProgressValue(ByVal currentValue As Integer, ByVal maximumValue As Integer)
        End Sub

        Public Sub SetProgressState(ByVal state As TaskbarProgressBarState)
        End Sub
    End Class
End Namespace
