''' <summary>
''' Builds the shared Common.CommonAtt.Log string with one timestamped, tab-separated line per
''' write, and shows it in a modal Import_log dialog unless OverrideImport_Flag is set or nothing
''' was logged.
''' </summary>
Public Class Import_logg

    Public Sub write_to_log(ByVal text As String)
        Common.CommonAtt.Log = Common.CommonAtt.Log & Date.Now & vbTab & text & vbCrLf
    End Sub
    Public Sub clear_Log()
        Common.CommonAtt.Log = ""
    End Sub

    Public Sub Display_Log()
        If Common.CommonAtt.OverrideImport_Flag = True Then
            Exit Sub
        End If
        If Common.CommonAtt.Log = "" Then Exit Sub
        Dim e As New Import_log
        e.StartPosition = FormStartPosition.CenterScreen
        e.TextBox1.Text = Common.CommonAtt.Log
        e.Button1.Select()
        e.ShowDialog()
        e.Dispose()
    End Sub
End Class
