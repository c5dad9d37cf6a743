''' <summary>
''' Asks the user to choose millimetres or inches. The choice is stored in
''' Common.CommonAtt.ToInches, and the result is OK for inches and None for mm, so callers can tell
''' them apart.
''' </summary>
Public Class MeasurmentDialog
    Enum DialogResult1
        mm
        Inches
    End Enum

    Private Sub mm_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mm_Button.Click
        Common.CommonAtt.ToInches = False
        Me.DialogResult = DialogResult.None
        Me.Close()
    End Sub

    Private Sub Inches_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Inches_Button.Click
        Common.CommonAtt.ToInches = True
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub MeasurmentDialog_Load(sender As Object, e As EventArgs) Handles Me.Load

    End Sub

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        Me.BackColor = Common.CommonAtt.Colour_BackColour
        ' Add any initialization after the InitializeComponent() call.

    End Sub

End Class
