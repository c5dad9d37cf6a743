Imports System.IO
Public Class AppCheck

    Public Sub IsAppRunning()
        ' Matches by executable name and counts this process too, so more than one means another
        ' copy is running.
        If Process.GetProcessesByName(Path.GetFileNameWithoutExtension(Process.GetCurrentProcess.MainModule.ModuleName)).Length > 1 Then
            MsgBox("Program already running, Please Shut down current running program to start a new instance", MsgBoxStyle.Critical, "Milabex Inspection Mapping System")
            End
        End If
    End Sub

End Class
