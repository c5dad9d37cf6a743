' Declares the user32 SystemParametersInfo entry point and the screen-saver-active action code to
' pass with it; main calls EnableScreenSaver(False) once at startup.
Imports System.Runtime.InteropServices
Public Class Screensaver
    Private Const SPI_SETSCREENSAVEACTIVE As Integer = 17
    Private Declare Function SystemParametersInfo Lib "user32" Alias "SystemParametersInfoA" _
        (ByVal uAction As Long, ByVal uParam As Long, _
        ByVal lpvParam As Long, ByVal fuWinIni As Long) As Long
    Public Function EnableScreenSaver(ByVal bStatus As Boolean) As Boolean

    End Function

End Class
