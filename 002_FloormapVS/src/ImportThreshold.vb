''' <summary>
''' Dialog for setting import filters before a file is read, writing each change straight into
''' shared CommonAtt settings, so changes stay in effect even if the dialog ends as Cancel. The
''' constructor loads the current threshold, the millimetre length of discontinuities to drop and
''' the resolution index into the track bars, labels and combo. Scrolling a track bar updates its
''' setting and label at once. Outcome starts as Cancel and becomes OK only through Button1.
''' </summary>
Public Class ImportThreshold
    Private threshlabel As String = "All discontinuities will be imported above "
    Private mm_defect_label As String = "All Discontinuities of length "
    Private mm_defect_label2 As String = " and under will not be imported"
    Public Outcome As DialogResult = DialogResult.Cancel
    Public Sub New()
        InitializeComponent()
        Me.BackColor = CommonAtt.Colour_BackColour
        TrackBar1.Value = CommonAtt.importThreshold
        Label1.Text = threshlabel & CommonAtt.importThreshold
        Label2.Text = mm_defect_label & CommonAtt.mm_of_defect_to_remove & mm_defect_label2
        TrackBar2.Value = CommonAtt.mm_of_defect_to_remove
        ComboBox1.SelectedIndex = CommonAtt.CurrentImportResolution

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.Close()
        Outcome = DialogResult.OK
    End Sub

    Private Sub TrackBar1_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrackBar1.Scroll
        CommonAtt.importThreshold = TrackBar1.Value
        Label1.Text = threshlabel & CommonAtt.importThreshold
    End Sub

    Private Sub ImportThreshold_Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Dim r As New Close_Form_effects
        r.close_form(Me)
    End Sub

    Private Sub TrackBar2_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrackBar2.Scroll
        CommonAtt.mm_of_defect_to_remove = TrackBar2.Value
        Label2.Text = mm_defect_label & CommonAtt.mm_of_defect_to_remove & mm_defect_label2
    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        CommonAtt.CurrentImportResolution = ComboBox1.SelectedIndex
    End Sub

End Class
