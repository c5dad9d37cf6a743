''' <summary>
''' Startup entry: calls the screen saver helper with False, creates the hidden main form
''' FormParent, stores the assembly name, and runs that form, boxing any escaped exception.
''' </summary>
Module MainModule
    <STAThread()> _
    Public Sub main()
        Dim defaultsaver As New Screensaver
        defaultsaver.EnableScreenSaver(False)
        FormParent = New Form1
        FormParent.Visible = False
        FormParent.AutoScaleMode = AutoScaleMode.None
        Common.CommonAtt.AssemblyName = System.Reflection.Assembly.GetExecutingAssembly.GetName().Name
        Try
            Application.Run(FormParent)
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

End Module
