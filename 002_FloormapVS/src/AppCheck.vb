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

    ''' <summary>
    ''' The activation check: True when a licence file, in the user's licence folder or the old
    ''' one beside the program, holds the activation code that Serial computes from its user,
    ''' company and Floormap version on this computer, compared as Serial compares it. A licence
    ''' that cannot be read or checked does not activate.
    ''' </summary>
    Public Function IsActivated() As Boolean
        Dim SNO As New SerialNumberObject
        For Each LicenceFile As String In {SNO.GetUserFolderLicenceDirectory, SNO.GetOLDFolderLicenceDirectory}
            Try
                If File.Exists(LicenceFile) Then
                    Dim Licence As SerialNumberObject = SNO.ReadSerialFile(LicenceFile)
                    Dim Enc As New Encoder
                    Dim Code As String = Enc.CallEncode(Licence.User & "", Licence.Company & "", Licence.FloormapVersion & "", New ClientSerial().GetSysInfo)
                    If String.Compare(Code.ToLower.Trim(" "c).Replace(",", "."), (Licence.ActivationCode & "").ToLower.Trim(" "c).Replace(",", ".")) = 0 Then Return True
                End If
            Catch ex As Exception

            End Try
        Next
        Return False
    End Function

End Class
