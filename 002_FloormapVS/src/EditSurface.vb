''' <summary>
''' Dialog that asks for either a surface option or a verification and returns the choice through
''' shared state instead of a return value. Load shows only the panel that matches WindowType and
''' checks a default radio button. Button2 writes the selected SurfaceDataSetting value to
''' Common.CommonAtt.SurfaceOriginApplyVal and the text to ProveUpComment. Button1 writes -1 there
''' instead, and both buttons close the form.
''' </summary>
Public Class EditSurface

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        ' The selection is stored before the text is read, so a failure while reading TextBox1
        ' cannot stop it. The comment is kept whichever option was chosen.
        Common.CommonAtt.SurfaceOriginApplyVal = GetTopBottomValue()
        Try
            Me.ProveUpComment = TextBox1.Text

        Catch ex As Exception
            Me.ProveUpComment = ""
        End Try
        Me.Close()
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Common.CommonAtt.SurfaceOriginApplyVal = -1
        Me.Close()
    End Sub

    Private Sub RadioButton1_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton1.CheckedChanged
        TextBox1.Enabled = False
    End Sub

    ''' <summary>
    ''' The radio buttons are tested in order and the first checked one wins. If none is checked,
    ''' val keeps its Integer default of 0.
    ''' </summary>
    Function GetTopBottomValue() As Integer
        ''100 - Top
        ''0   - Bottom
        ''200 - Prove ipUT
        ''150 - Both
        Dim val As Integer

        If RadioButton1.Checked = True Then
            val = SurfaceSetting.SurfaceDataSetting.Top
        ElseIf RadioButton2.Checked = True Then
            val = SurfaceSetting.SurfaceDataSetting.Bottom
        ElseIf RadioButton3.Checked = True Then
            val = SurfaceSetting.SurfaceDataSetting.ProveUp
        ElseIf RadioButton4.Checked = True Then
            val = SurfaceSetting.SurfaceDataSetting.TopAndBottom
        End If

        Return val
    End Function

    Private Sub RadioButton4_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton4.CheckedChanged

        TextBox1.Enabled = False
    End Sub

    ''' <summary>
    ''' Only this handler enables TextBox1, so text can be typed only while RadioButton3 drives the
    ''' state. The other three handlers disable it.
    ''' </summary>
    Private Sub RadioButton3_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton3.CheckedChanged
        TextBox1.Enabled = True
    End Sub

    Private Sub RadioButton2_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton2.CheckedChanged
        TextBox1.Enabled = False
    End Sub

    Private Sub EditSurface_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Panel1.Visible = False
        Panel2.Visible = False
        ' Clearing all four first makes the later Checked = True a real change, so that button's
        ' CheckedChanged handler runs and sets TextBox1.
        RadioButton1.Checked = False
        RadioButton2.Checked = False
        RadioButton3.Checked = False
        RadioButton4.Checked = False

        Select Case Me.WindowType
            Case DefectChange_WindowOption.SurfaceOrigin
                Panel1.Visible = True
                Me.Text = "Select surface origin"
                Panel1.Dock = DockStyle.Fill
                RadioButton1.Checked = True 'default will be top
            Case DefectChange_WindowOption.ProveUp
                Panel2.Visible = True
                Me.Text = "Apply verification"
                Panel2.Dock = DockStyle.Fill
                RadioButton3.Checked = True 'Default will be prove up.
        End Select

    End Sub

    Enum DefectChange_WindowOption
        SurfaceOrigin
        ProveUp
    End Enum

    ''' <summary>
    ''' Only Load reads this field, so it must be set before the form is shown.
    ''' </summary>
    Public WindowType As DefectChange_WindowOption = DefectChange_WindowOption.SurfaceOrigin

    Public ProveUpComment As String
End Class
