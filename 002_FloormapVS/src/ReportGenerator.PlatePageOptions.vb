' Event handlers that copy the states of the form's check boxes and radio buttons into shared
' settings on Common.CommonAtt as the user changes them. The two radio handlers ignore changes
' until FinishedInitialisingForm is True, so setting the controls while the form loads leaves
' MeasurePatchPlateCentre alone. The check box handlers have no such guard. Button7 toggles a
' fixed group of check boxes together, and the SelectAll field remembers which way the last click
' went.
Imports MilaBex
Imports System.Drawing.Printing
Partial Public Class ReportGenerator
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' RadioButton34 and RadioButton35 form a pair. Only the button that becomes checked writes the
    ''' setting: 34 sets MeasurePatchPlateCentre to False and 35 sets it to True. The unchecking
    ''' event of the other button changes nothing.
    ''' </summary>
    Private Sub RadioButton34_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton34.CheckedChanged
        If RadioButton34.Checked = True And FinishedInitialisingForm = True Then Common.CommonAtt.MeasurePatchPlateCentre = False

    End Sub

    Private Sub RadioButton35_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton35.CheckedChanged
        If RadioButton35.Checked = True And FinishedInitialisingForm = True Then Common.CommonAtt.MeasurePatchPlateCentre = True
    End Sub

    Private Sub Label30_Click(sender As Object, e As EventArgs) Handles Label30.Click, Label51.Click

    End Sub
    ''' <summary>
    ''' Toggles between selecting and clearing the group. For example, when SelectAll is False, a
    ''' click sets mBool True, relabels the button "De-select all" and checks the group, so the next
    ''' click clears it.
    ''' </summary>
    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click
        Dim mBool As Boolean
        If SelectAll Then
            mBool = False
            Button7.Text = "Select all"
            SelectAll = False
        Else
            Button7.Text = "De-select all"
            mBool = True
            SelectAll = True
        End If

        ' Setting Checked raises each box's own CheckedChanged handler only when the value
        ' actually changes. For CheckBox28 that handler updates PrintUTProveUPList.
        CheckBox4.Checked = mBool
        CheckBox9.Checked = mBool
        CheckBox6.Checked = mBool
        CheckBox10.Checked = mBool
        CheckBox11.Checked = mBool
        CheckBox3.Checked = mBool
        CheckBox21.Checked = mBool
        CheckBox22.Checked = mBool
        CheckBox8.Checked = mBool
        CheckBox1.Checked = mBool
        CheckBox5.Checked = mBool
        CheckBox2.Checked = mBool
        CheckBox28.Checked = mBool
        ' Overrides the assignment above, so CheckBox2 always ends unchecked whichever way the
        ' toggle went.
        CheckBox2.Checked = False
        ' Copies the resulting state of CheckBox3 into the setting here, since no CheckedChanged
        ' handler in this file writes PrintTankIdentifyTopBottom.
        Common.CommonAtt.PrintTankIdentifyTopBottom = CheckBox3.Checked

    End Sub

    Private Sub CheckBox25_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox25.CheckedChanged
        Common.CommonAtt.PrintPlateTopAndBottom = CheckBox25.Checked
    End Sub

    Private Sub CheckBox26_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox26.CheckedChanged
        Common.CommonAtt.PrintPlateTop = CheckBox26.Checked
    End Sub
    Private Sub CheckBox27_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox27.CheckedChanged
        Common.CommonAtt.PrintPlateBottom = CheckBox27.Checked
    End Sub

    Private Sub CheckBox28_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox28.CheckedChanged
        Common.CommonAtt.PrintUTProveUPList = CheckBox28.Checked
    End Sub
    Private Sub Label31_Click(sender As Object, e As EventArgs) Handles Label31.Click, Label50.Click

    End Sub

    Private Sub CheckBox29_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox29.CheckedChanged
        Common.CommonAtt.PrintPlateAnnularList = CheckBox29.Checked
    End Sub
    Private Sub CheckBox30_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox30.CheckedChanged
        Common.CommonAtt.Show_Picture_references = CheckBox30.Checked

    End Sub
    Private Sub CheckBox31_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox31.CheckedChanged
        Common.CommonAtt.ShowBloatedDefects = CheckBox31.Checked
    End Sub

    Private Sub GroupBox10_Enter(sender As Object, e As EventArgs) Handles GroupBox10.Enter

    End Sub
    Private Sub Label28_Click_1(sender As Object, e As EventArgs) Handles Label28.Click

    End Sub
    Private Sub CheckBox32_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox32.CheckedChanged
        Common.CommonAtt.DrawUTProveUps = CheckBox32.Checked

    End Sub
    Private Sub Label8_Click(sender As Object, e As EventArgs) Handles Label8.Click

    End Sub

    Private Sub ReportGenerator_MaximizedBoundsChanged(sender As Object, e As EventArgs) Handles Me.MaximizedBoundsChanged

    End Sub

    Private Sub ReportGenerator_MenuStart(sender As Object, e As EventArgs) Handles Me.MenuStart

    End Sub

    Private Sub Label52_Click(sender As Object, e As EventArgs) Handles Label52.Click

    End Sub

    Private Sub RadioButton10_CheckedChanged1(sender As Object, e As EventArgs) Handles RadioButton10.CheckedChanged

    End Sub

End Class
