''' <summary>
''' The program's main window, set by Sub Main and used from every class as FormParent.
''' </summary>
Public Module Forms
    Public FormParent As Form1

    ''' <summary>
    ''' Shows a file dialog over FormParent on FormParent's thread, from whichever thread calls: the
    ''' imports and the save run on worker threads, and windows used from two threads at once can
    ''' crash the program under Mono.
    ''' </summary>
    Public Function ShowDialogOnFormThread(ByVal Dialog As CommonDialog) As DialogResult
        Return CType(FormParent.Invoke(New Func(Of DialogResult)(Function() Dialog.ShowDialog(FormParent))), DialogResult)
    End Function
End Module
