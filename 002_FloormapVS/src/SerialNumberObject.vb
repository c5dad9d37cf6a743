Imports System.IO
Imports Newtonsoft.Json

''' <summary>
''' The licence written once an activation code matches (Serial form): who activated, on which
''' machine code (Serial, from ClientSerial.GetSysInfo), the code that matched and the Floormap it
''' is for. The file is this object as indented JSON, written to the licence file in the user's
''' application data folder. The licence file beside the program is the old location, which
''' deactivation deletes as well.
''' </summary>
Public Class SerialNumberObject

    Public Const LicenceFileName As String = "Floormap.lic"

    Public Property User As String
    Public Property Company As String
    Public Property Serial As String
    Public Property ActivationCode As String
    Public Property FloormapVersion As String
    Public Property FloormapSerialNumber As String

    Public Sub WriteSerialFile(ByVal Licence As SerialNumberObject, ByVal FilePath As String)
        Directory.CreateDirectory(Path.GetDirectoryName(FilePath))
        File.WriteAllText(FilePath, JsonConvert.SerializeObject(Licence, Formatting.Indented))
    End Sub

    ''' <summary>
    ''' The licence as WriteSerialFile wrote it.
    ''' </summary>
    Public Function ReadSerialFile(ByVal FilePath As String) As SerialNumberObject
        Return JsonConvert.DeserializeObject(Of SerialNumberObject)(File.ReadAllText(FilePath))
    End Function

    ''' <summary>
    ''' Where a new activation is written: the licence file in the user's licence folder.
    ''' </summary>
    Public Function GetDefaultLicenceFileLocation() As String
        Return GetUserFolderLicenceDirectory()
    End Function

    ''' <summary>
    ''' The licence file in the user's licence folder, ApplicationData\Milabex\Floormap.
    ''' </summary>
    Public Function GetUserFolderLicenceDirectory() As String
        Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Milabex", "Floormap", LicenceFileName)
    End Function

    ''' <summary>
    ''' The licence file in the old licence folder, the program's own folder.
    ''' </summary>
    Public Function GetOLDFolderLicenceDirectory() As String
        Return Path.Combine(Application.StartupPath, LicenceFileName)
    End Function

End Class
