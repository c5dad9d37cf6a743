Imports Microsoft.Win32

''' <summary>
''' The activation kept in the registry under HKLM\SOFTWARE\Milabex\Floormap, the key that the
''' DeleteFloormapRegistry tool also removes.
''' </summary>
Public Class Activated

    Public Const RegistryKeyPath As String = "SOFTWARE\Milabex\Floormap"

    ''' <summary>
    ''' Removes the key with its values and subkeys. A key that is already gone is not an error, so
    ''' deactivation goes on to delete the licence files.
    ''' </summary>
    Public Sub DeleteRegistryActivation()
        Registry.LocalMachine.DeleteSubKeyTree(RegistryKeyPath, False)
    End Sub

End Class
