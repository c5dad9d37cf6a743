''' <summary>
''' Runs a piece of the program while a timer answers the modal windows it opens (message boxes,
''' dialogs), so a test never waits for a person. Each window is passed once to answer, which
''' sets what it needs and closes it; the windows' titles are returned for checks. A window whose
''' answer fails is closed, so the work goes on to its end, and the failure is thrown then.
''' </summary>
Public Module TestUi
    Public Function Answering(ByVal answer As Action(Of Form), ByVal work As Action) As List(Of String)
        Dim seen As New List(Of String)
        Dim done As New HashSet(Of Form)
        Dim failed As Exception = Nothing
        Dim t As New Timer With {.Interval = 200}
        AddHandler t.Tick, Sub()
                               For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                   If f.Modal AndAlso f.Visible AndAlso done.Add(f) Then
                                       seen.Add(f.Text)
                                       Try
                                           If answer Is Nothing Then f.Close() Else answer(f)
                                       Catch ex As Exception
                                           If failed Is Nothing Then failed = New InvalidOperationException("Answering """ & f.Text & """ failed.", ex)
                                           f.Close()
                                       End Try
                                   End If
                               Next
                           End Sub
        t.Start()
        Try
            work()
        Finally
            t.Stop()
        End Try
        If failed IsNot Nothing Then Throw failed
        Return seen
    End Function

    ''' <summary>A control and all the controls inside it, at any depth.</summary>
    Public Function AllControls(ByVal c As Control) As List(Of Control)
        Dim all As New List(Of Control) From {c}
        For Each child As Control In c.Controls
            all.AddRange(AllControls(child))
        Next
        Return all
    End Function

    ''' <summary>
    ''' Answers Mono's file dialog: FileName goes into its file-name box, and its Open or Save button is
    ''' clicked once the answering returns.
    ''' </summary>
    Public Sub AnswerFileDialog(ByVal w As Form, ByVal FileName As String)
        Dim all = AllControls(w)
        all.OfType(Of ComboBox).First(Function(c) c.GetType() Is GetType(ComboBox) AndAlso c.DropDownStyle = ComboBoxStyle.DropDown).Text = FileName
        Dim named = Function(t As String) all.OfType(Of Button).FirstOrDefault(Function(b) b.Text.Replace("&", "") = t)
        Dim button = If(named("Open"), named("Save"))
        w.BeginInvoke(New Action(AddressOf button.PerformClick))
    End Sub
End Module
