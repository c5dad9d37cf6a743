' Builds a machine-specific identifier string. GetMACAddress returns the physical address of one
' network interface. GetSysInfo joins the registry CPU speed, that address and four environment
' variables. It then turns every second character into its character code, puts dashes at fixed
' slots and returns part of the result reversed.
Imports Microsoft.Win32
Imports System.Collections

Public Class ClientSerial

    ''' <summary>
    ''' Exit For keeps only the first adapter that GetAllNetworkInterfaces returns; with no adapters
    ''' the result is empty.
    ''' </summary>
    Public Function GetMACAddress() As String
        Dim sMacAddress As String = ""
        Dim nics() As System.Net.NetworkInformation.NetworkInterface = System.Net.NetworkInformation.NetworkInterface.GetAllNetworkInterfaces
        For Each adapter As System.Net.NetworkInformation.NetworkInterface In nics
            sMacAddress = sMacAddress + adapter.GetPhysicalAddress.ToString
            Exit For
        Next
        Return sMacAddress
    End Function


    Public Function GetSysInfo() As String

        Dim Retstnd As String = ""

        Dim regPermv As New Security.Permissions.RegistryPermission(Security.Permissions.PermissionState.None)
        regPermv.AddPathList(Security.Permissions.RegistryPermissionAccess.Read, "HARDWARE\\DESCRIPTION\\System\\CentralProcessor")
        regPermv.AddPathList(Security.Permissions.RegistryPermissionAccess.Read, "HARDWARE\\DESCRIPTION\\System\\CentralProcessor\\0")
        Dim Rkey As RegistryKey = Registry.LocalMachine.OpenSubKey("HARDWARE\\DESCRIPTION\\System\\CentralProcessor\\0", False)

        ' The speed value defaults to 0 when missing and becomes text by implicit conversion.
        Retstnd = Rkey.GetValue("~MHz", 0)
        Rkey.Close()

        Retstnd = Retstnd & GetMACAddress()

        Dim envVariables = System.Environment.GetEnvironmentVariables
        Dim de As DictionaryEntry
        For Each de In envVariables
            Select Case CStr(de.Key)
                Case "COMPUTERNAME"
                    Retstnd = Retstnd & de.Value
                Case "PROCESSOR_REVISION"
                    Retstnd = Retstnd & de.Value
                Case "OS"
                    Retstnd = Retstnd & de.Value
                Case "NUMBER_OF_PROCESSORS"
                    Retstnd = Retstnd & de.Value
            End Select
        Next
        'Formate string
        Dim Rtncharstnd() As Char = Retstnd.ToCharArray()
        Dim RtnArrstnd(0) As String
        Dim ik, j As Integer
        'Convert string in ASCII and then convert it into IntegerValue
        For ik = 0 To Rtncharstnd.Length - 1 Step 2

            ReDim Preserve RtnArrstnd(j)
            If Rtncharstnd(ik) = " " Then
                Rtncharstnd(ik) = "3"
            End If

            RtnArrstnd(j) = Convert.ToInt32(Rtncharstnd(ik))
            ' At j = 5 the code just stored is replaced by "-" and j advances twice, so slot 6
            ' stays Nothing and adds nothing when joined; 10 and 15 work the same way, and 20 ends
            ' the loop after storing its code.
            Select Case j.ToString
                Case "5"
                    RtnArrstnd(j) = "-"
                    j = j + 1
                Case "10"
                    RtnArrstnd(j) = "-"
                    j = j + 1
                Case "15"
                    RtnArrstnd(j) = "-"
                    j = j + 1
                Case "20"
                    Exit For
            End Select

            j = j + 1


        Next

        j = 0
        Dim arrLen As Integer = RtnArrstnd.Length
        Dim TempRast As String = ""


        ' Slots are read from arrLen - 2 down to 0, reversed, e.g. 21 slots are capped to 15,
        ' giving slots 13 to 0; an empty input leaves one slot and returns "".
        If arrLen > 15 Then
            arrLen = 15
        End If

        For ik = arrLen - 2 To 0 Step -1
            TempRast = TempRast & RtnArrstnd(ik)
        Next

        GetSysInfo = TempRast

        Retstnd = ""
    End Function

End Class
