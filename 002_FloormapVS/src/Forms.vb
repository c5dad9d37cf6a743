''' <summary>
''' The program's main window, set by Sub Main and used from every class as FormParent.
''' </summary>
Public Module Forms
    Public FormParent As Form1
End Module
