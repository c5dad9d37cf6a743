' Event handlers for the main form's statistics, colour, tank-header and plate-editing controls,
' which read and change the shared TankData.Tank rows and plates and the CommonAtt settings, then
' redraw the affected views. On the statistics side, the row and plate combo boxes and the
' percentage radio buttons feed a row and plate index into Statistics.ShowPlate, or call ShowTank,
' to paint PictureBox8; a change of row refills the plate list before the plate is shown. The
' colour panels and the edit-data combos and text boxes write one value each, then redraw through
' updatePicture or EditData.DrawPlate. EditRow and EditPlate select the plate being edited, and
' ComboFillInProgress suppresses redraws while combos are filled by code.
Imports Newtonsoft.Json
Imports System.Runtime
Imports System
Imports System.Drawing.Imaging

Imports System.Runtime.InteropServices
Imports System.Drawing.Printing.PrinterSettings


Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Finds the polygon under the mouse on the plate views (CheckPoly_Plate).
    ''' </summary>
    Private DP_CheckPoly_Plate As New DrawPlate

#Region "Statistics Section"

    ''' <summary>
    ''' Switches the statistics tab between a layout with the data grid and one without, sizing
    ''' PictureBox8 from the tab control's bounds. For example, with the tab control at (0,0), size
    ''' 1000x700, DataGrid1.Right = 300, PictureBox8 top = 40 and a 22-pixel status bar, checking
    ''' the box gives a width of (1000-16)-300 = 684 and a height of (710-16)-40-22 = 632.
    ''' </summary>
    Private Sub CheckBox9_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox9.CheckedChanged
        Dim tabcontrolwindow As Rectangle
        tabcontrolwindow.X = TabControl1.Location.X
        tabcontrolwindow.Y = TabControl1.Location.Y
        tabcontrolwindow.Width = TabControl1.Width
        ' The 10 pixels make Bottom fall below the tab bar's height so the 16-pixel margin and
        ' status bar subtraction give the usable drawing height.
        tabcontrolwindow.Height = TabControl1.Height + 10       'Account for tabbar
        If CheckBox9.Checked Then
            Panel29.Enabled = True
            PictureBox8.Left = DataGrid1.Right
            PictureBox8.Width = (tabcontrolwindow.Right - 16) - (DataGrid1.Right)
            PictureBox8.Height = (tabcontrolwindow.Bottom - 16) - (PictureBox8.Location.Y) - StatusBar1.Height
            DataGrid1.Visible = True
            ' The grid is given the same height as the picture so the two sit side by side.
            DataGrid1.Height = PictureBox8.Height
        Else
            Panel29.Enabled = False
            PictureBox8.Left = 0
            PictureBox8.Width = (tabcontrolwindow.Right - 16) - (PictureBox8.Location.X)
            PictureBox8.Height = (tabcontrolwindow.Bottom - 16) - (PictureBox8.Location.Y) - StatusBar1.Height
            ' Detaching the data source when the grid is hidden stops it holding on to the
            ' previous statistics data.
            DataGrid1.DataSource = Nothing
            DataGrid1.Visible = False
        End If
        ' Replays a click on whichever of RadioButton7 or RadioButton8 is checked, so the handling
        ' for the current mode runs again against the resized picture box.
        If RadioButton7.Checked Then
            RadioButton7.PerformClick()
        Else
            RadioButton8.PerformClick()
        End If
    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged

    End Sub

    Private Sub ComboBox2_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles ComboBox2.SelectedIndexChanged

    End Sub

    Private Sub PictureBox8_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles PictureBox8.MouseMove

    End Sub

    Private Sub PictureBox8_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles PictureBox8.MouseUp
    End Sub

    Private Sub ComboBox2_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles ComboBox2.MouseUp

    End Sub

    ''' <summary>
    ''' Redraws the selected plate when the user commits a plate choice, but only when no combo fill
    ''' is running, data is loaded and plate-by-plate mode (RadioButton8) is on.
    ''' </summary>
    Private Sub ComboBox2_SelectionChangeCommitted(sender As Object, e As System.EventArgs) Handles ComboBox2.SelectionChangeCommitted
        Dim CStats As New Statistics
        'Edit combobox underneath picturebox
        Dim RowSel As Integer
        Try
            If Not ComboFillInProgress Then
                If CommonAtt.LoadFlag Then
                    If RadioButton8.Checked Then
                        'This is the new Plate by Plate mode
                        Dim PlateSel As Integer
                        Try
                            ' SelectedIndex is already zero-based, so it is passed to ShowPlate
                            ' without adjustment; with nothing selected it is -1 and is passed on
                            ' as it is.
                            RowSel = ComboBox1.SelectedIndex
                            PlateSel = ComboBox2.SelectedIndex
                        Catch ex As Exception
                            RowSel = 0
                            PlateSel = 0
                        End Try
                        CStats.ShowPlate(PictureBox8, RowSel, PlateSel)
                    End If
                End If
            End If
        Catch ex As Exception
            ' If anything above throws, the plate combo is reset to show "1" and plate index 0 of
            ' the current row is drawn instead.
            RowSel = ComboBox1.SelectedIndex
            ComboBox2.Text = "1"
            CStats.ShowPlate(PictureBox8, RowSel, 0)
        End Try
    End Sub

    ''' <summary>
    ''' A row change must refill the plate combo for that row first, so ComboBox2 holds that row's
    ''' plates before its index is read below.
    ''' </summary>
    Private Sub ComboBox1_SelectionChangeCommitted(sender As Object, e As System.EventArgs) Handles ComboBox1.SelectionChangeCommitted
        Dim RowSel, PlateSel As Integer
        Dim CStats As New Statistics
        Try
            CStats.STATSFillPlateCombo(ComboBox1.SelectedIndex)
            ' Update forces both combos to repaint now, before the possibly slow plate drawing
            ' starts.
            ComboBox1.Update()
            ComboBox2.Update()
            If Not ComboFillInProgress Then
                If CommonAtt.LoadFlag Then
                    If RadioButton8.Checked Then
                        'This is the new Plate by Plate mode
                        Try
                            RowSel = ComboBox1.SelectedIndex
                            PlateSel = ComboBox2.SelectedIndex
                        Catch ex As Exception
                            RowSel = 0
                            PlateSel = 0
                        End Try
                        CStats.ShowPlate(PictureBox8, RowSel, PlateSel)
                    End If
                End If
            End If
        Catch ex As Exception
            ' Any failure while filling or drawing is reported as a missing row, whatever its real
            ' cause.
            MsgBox("Row Index does not exist")
        End Try
    End Sub

#End Region


    ''' <summary>
    ''' Toggles the legend panel, then redraws the scales or drawing of whichever tab is open, since
    ''' showing or hiding the panel changes the space they use.
    ''' </summary>
    Private Sub Button28_Click(sender As System.Object, e As System.EventArgs) Handles Button28.Click
        'Show Legend
        If ShowLegend Then
            Panel8.Visible = False
            ShowLegend = False
        Else
            Panel8.Visible = True
            ShowLegend = True
        End If
        ' DoEvents lets the panel's visibility change lay out and paint before the scales are
        ' measured and redrawn.
        Application.DoEvents()
        ' Tabs are told apart by their caption text, so renaming a tab stops its redraw here.
        If TabControl1.SelectedTab.Text = "Plate View" Then
            If CommonAtt.DrawAnnularPlate Then
                Dim DrawAnnulars As New DrawAnnulars
                DrawAnnulars.DrawHScale(HorScaleBox)
                DrawAnnulars.DrawVScale(VerScaleBox)
                HorScaleBox.Update()
                VerScaleBox.Update()
            Else
                Dim DrawPlate As New DrawPlate
                DrawPlate.DrawHScale(HorScaleBox)
                DrawPlate.DrawVScale(VerScaleBox)
                HorScaleBox.Update()
                VerScaleBox.Update()
            End If
        End If
        If TabControl1.SelectedTab.Text = "Tank Customisation" Then RefreshDraw_TankCustomisation()
        If TabControl1.SelectedTab.Text = "Tank View" Then
            ResetTankViewDrawingAttributes()
            DGD.DrawControl(PictureBox1, True)
        End If
        ' Called on every toggle, whichever tab is open.
        Statbuttonmove()
    End Sub

    ''' <summary>
    ''' Lets the user pick the colour of the Less30 band; the panel shows the chosen colour and the
    ''' value is written to ColourClass.Colour.Less30.
    ''' </summary>
    Private Sub Panel9_DoubleClick(sender As System.Object, e As System.EventArgs) Handles Panel9.DoubleClick
        Dim TankColor As New ColorDialog
        If TankColor.ShowDialog(FormParent) = System.Windows.Forms.DialogResult.OK Then
            Dim col As Color = TankColor.Color
            Panel9.BackColor = col
            Dim ColourClass As New ColourClass
            ColourClass.Colour.Less30 = col
        End If
        ' The picture is refreshed even when the dialog is cancelled, in which case nothing has
        ' changed.
        updatePicture()
        Panel9.Update()
    End Sub

    ''' <summary>
    ''' Selecting the panel gives it focus, so a following double-click acts on it.
    ''' </summary>
    Private Sub Panel9_Click(sender As System.Object, e As System.EventArgs) Handles Panel9.Click
        Panel9.Select()
    End Sub

    ''' <summary>
    ''' Same pattern as Panel9, writing the chosen colour to the Less40 band.
    ''' </summary>
    Private Sub Panel10_DoubleClick(sender As System.Object, e As System.EventArgs) Handles Panel10.DoubleClick
        Dim TankColor As New ColorDialog
        If TankColor.ShowDialog(FormParent) = System.Windows.Forms.DialogResult.OK Then
            Dim col As Color = TankColor.Color
            Panel10.BackColor = col
            Dim ColourClass As New ColourClass
            ColourClass.Colour.Less40 = col
        End If
        updatePicture()
        Panel10.Update()
    End Sub

    Private Sub Panel10_Click(sender As System.Object, e As System.EventArgs) Handles Panel10.Click
        Panel10.Select()
    End Sub

    ''' <summary>
    ''' Same pattern as Panel9, for the Less50 band.
    ''' </summary>
    Private Sub Panel11_DoubleClick(sender As System.Object, e As System.EventArgs) Handles Panel11.DoubleClick
        Dim TankColor As New ColorDialog
        If TankColor.ShowDialog(FormParent) = System.Windows.Forms.DialogResult.OK Then
            Dim col As Color = TankColor.Color
            Panel11.BackColor = col
            Dim ColourClass As New ColourClass
            ColourClass.Colour.Less50 = col
        End If
        updatePicture()
        Panel11.Update()
    End Sub

    Private Sub Panel11_Click(sender As System.Object, e As System.EventArgs) Handles Panel11.Click
        Panel11.Select()
    End Sub

    ''' <summary>
    ''' Same pattern as Panel9, for the Less60 band.
    ''' </summary>
    Private Sub Panel12_DoubleClick(sender As System.Object, e As System.EventArgs) Handles Panel12.DoubleClick
        Dim TankColor As New ColorDialog
        If TankColor.ShowDialog(FormParent) = System.Windows.Forms.DialogResult.OK Then
            Dim col As Color = TankColor.Color
            Panel12.BackColor = col
            Dim ColourClass As New ColourClass
            ColourClass.Colour.Less60 = col
        End If
        updatePicture()
        Panel12.Update()
    End Sub

    Private Sub Panel12_Click(sender As System.Object, e As System.EventArgs) Handles Panel12.Click
        Panel12.Select()
    End Sub

    ''' <summary>
    ''' Same pattern as Panel9, for the Less70 band.
    ''' </summary>
    Private Sub Panel13_DoubleClick(sender As System.Object, e As System.EventArgs) Handles Panel13.DoubleClick
        Dim TankColor As New ColorDialog
        If TankColor.ShowDialog(FormParent) = System.Windows.Forms.DialogResult.OK Then
            Dim col As Color = TankColor.Color
            Panel13.BackColor = col
            Dim ColourClass As New ColourClass
            ColourClass.Colour.Less70 = col
        End If
        updatePicture()
        Panel13.Update()
    End Sub

    Private Sub Panel13_Click(sender As System.Object, e As System.EventArgs) Handles Panel13.Click
        Panel13.Select()
    End Sub

    ''' <summary>
    ''' Same pattern as Panel9, for the Less80 band.
    ''' </summary>
    Private Sub Panel14_DoubleClick(sender As System.Object, e As System.EventArgs) Handles Panel14.DoubleClick
        Dim TankColor As New ColorDialog
        If TankColor.ShowDialog(FormParent) = System.Windows.Forms.DialogResult.OK Then
            Dim col As Color = TankColor.Color
            Panel14.BackColor = col
            Dim ColourClass As New ColourClass
            ColourClass.Colour.Less80 = col
        End If
        updatePicture()
        Panel14.Update()
    End Sub

    Private Sub Panel14_Click(sender As System.Object, e As System.EventArgs) Handles Panel14.Click
        Panel14.Select()
    End Sub

    ''' <summary>
    ''' Same pattern as Panel9, for the Less90 band.
    ''' </summary>
    Private Sub Panel15_DoubleClick(sender As System.Object, e As System.EventArgs) Handles Panel15.DoubleClick
        Dim TankColor As New ColorDialog
        If TankColor.ShowDialog(FormParent) = System.Windows.Forms.DialogResult.OK Then
            Dim col As Color = TankColor.Color
            Panel15.BackColor = col
            Dim ColourClass As New ColourClass
            ColourClass.Colour.Less90 = col
        End If
        updatePicture()
        Panel15.Update()
    End Sub

    Private Sub Panel15_Click(sender As System.Object, e As System.EventArgs) Handles Panel15.Click
        Panel15.Select()
    End Sub

    ''' <summary>
    ''' Same pattern as Panel9, for the Less100 band.
    ''' </summary>
    Private Sub Panel16_DoubleClick(sender As System.Object, e As System.EventArgs) Handles Panel16.DoubleClick
        Dim TankColor As New ColorDialog
        If TankColor.ShowDialog(FormParent) = System.Windows.Forms.DialogResult.OK Then
            Dim col As Color = TankColor.Color
            Panel16.BackColor = col
            Dim ColourClass As New ColourClass
            ColourClass.Colour.Less100 = col
        End If
        updatePicture()
        Panel16.Update()
    End Sub

    Private Sub Panel16_Click(sender As System.Object, e As System.EventArgs) Handles Panel16.Click
        Panel16.Select()
    End Sub


    ''' <summary>
    ''' CheckedChanged also fires when a button is unchecked, so each of these handlers acts only
    ''' when its own button becomes checked, giving one redraw per choice.
    ''' </summary>
    Private Sub RadioButton9_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles RadioButton9.CheckedChanged
        If RadioButton9.Checked Then
            StatsPercentageFilter(RadioButton8.Checked, 3)
        End If
    End Sub

    ''' <summary>
    ''' Redraws PictureBox8 as the whole tank or as one plate, depending on PlatebyPlate; nothing is
    ''' drawn until data is loaded.
    ''' </summary>
    Private Sub StatsPercentageFilter(ByVal PlatebyPlate As Boolean, ByVal PercentageSelector As Integer)
        If CommonAtt.LoadFlag Then
            If PlatebyPlate = False Then
                Dim CStats As New Statistics
                CStats.ShowTank(PictureBox8)
            Else
                Dim CStats As New Statistics
                Dim RowSel, PlateSel As Integer
                Try
                    ' Unlike the combo handlers, this reads the displayed one-based numbers and
                    ' subtracts 1; e.g. texts "3" and "5" give row index 2 and plate index 4. Text
                    ' that is not a number falls back to row 0, plate 0.
                    RowSel = Convert.ToInt32(ComboBox1.Text) - 1
                    PlateSel = Convert.ToInt32(ComboBox2.Text) - 1
                Catch ex As Exception
                    RowSel = 0
                    PlateSel = 0
                End Try
                CStats.ShowPlate(PictureBox8, RowSel, PlateSel)
            End If
        End If
    End Sub

    Private Sub RadioButton10_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles RadioButton10.CheckedChanged
        If RadioButton10.Checked Then
            StatsPercentageFilter(RadioButton8.Checked, 4)
        End If
    End Sub

    Private Sub RadioButton11_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles RadioButton11.CheckedChanged
        If RadioButton11.Checked Then
            StatsPercentageFilter(RadioButton8.Checked, 5)
        End If
    End Sub

    Private Sub RadioButton12_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles RadioButton12.CheckedChanged
        If RadioButton12.Checked Then
            StatsPercentageFilter(RadioButton8.Checked, 6)
        End If
    End Sub

    Private Sub RadioButton13_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles RadioButton13.CheckedChanged
        If RadioButton13.Checked Then
            StatsPercentageFilter(RadioButton8.Checked, 7)
        End If
    End Sub

    Private Sub RadioButton14_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles RadioButton14.CheckedChanged
        If RadioButton14.Checked Then
            StatsPercentageFilter(RadioButton8.Checked, 8)
        End If
    End Sub

    Private Sub RadioButton15_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles RadioButton15.CheckedChanged
        If RadioButton15.Checked Then
            StatsPercentageFilter(RadioButton8.Checked, 9)
        End If
    End Sub

    Private Sub RadioButton16_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles RadioButton16.CheckedChanged
        If RadioButton16.Checked Then
            StatsPercentageFilter(RadioButton8.Checked, 10)
        End If
    End Sub

    Private Sub GroupBox8_Enter(sender As System.Object, e As System.EventArgs) Handles GroupBox8.Enter
    End Sub

    ''' <summary>
    ''' Stores the tank ID, then rebuilds the shared header text. The four TextChanged handlers here
    ''' differ only in which TankData.Tank field they write.
    ''' </summary>
    Private Sub TextBox23_TextChanged(sender As System.Object, e As System.EventArgs) Handles TextBox23.TextChanged
        TankData.Tank.TankID = TextBox23.Text
        ' Failures while writing the threshold labels are ignored so the header below is still
        ' rebuilt.
        Try
            Label153.Text = "Import Threshold: " & CommonAtt.importThreshold & "%"
            Label154.Text = "Import Threshold: " & CommonAtt.importThreshold & "%"
        Catch ex As Exception

        End Try
        ' One summary block is built once and copied to the header labels on the other tabs so
        ' they always match.
        Label1.Text = "Company: " & TankData.Tank.Company & vbCrLf & _
                    "Location: " & TankData.Tank.Location & vbCrLf & _
                    "TankID: " & TankData.Tank.TankID & vbCrLf & _
                    "Client: " & TankData.Tank.Client & vbCrLf & _
                    "Import Threshold: " & CommonAtt.importThreshold & "%"
        Label3.Text = Label1.Text
        Label6.Text = Label1.Text
        Label2.Text = Label1.Text
    End Sub

    ''' <summary>
    ''' Writes the tank location, then rebuilds the same header as TextBox23.
    ''' </summary>
    Private Sub TextBox24_TextChanged(sender As System.Object, e As System.EventArgs) Handles TextBox24.TextChanged
        TankData.Tank.Location = TextBox24.Text
        Try
            Label153.Text = "Import Threshold: " & CommonAtt.importThreshold & "%"
            Label154.Text = "Import Threshold: " & CommonAtt.importThreshold & "%"
        Catch ex As Exception

        End Try
        Label1.Text = "Company: " & TankData.Tank.Company & vbCrLf & _
                    "Location: " & TankData.Tank.Location & vbCrLf & _
                    "TankID: " & TankData.Tank.TankID & vbCrLf & _
                    "Client: " & TankData.Tank.Client & vbCrLf & _
                    "Import Threshold: " & CommonAtt.importThreshold & "%"
        Label3.Text = Label1.Text
        Label6.Text = Label1.Text
        Label2.Text = Label1.Text
    End Sub

    ''' <summary>
    ''' Writes the client, then rebuilds the same header as TextBox23.
    ''' </summary>
    Private Sub TextBox25_TextChanged(sender As System.Object, e As System.EventArgs) Handles TextBox25.TextChanged
        TankData.Tank.Client = TextBox25.Text
        Try
            Label153.Text = "Import Threshold: " & CommonAtt.importThreshold & "%"
            Label154.Text = "Import Threshold: " & CommonAtt.importThreshold & "%"
        Catch ex As Exception

        End Try
        Label1.Text = "Company: " & TankData.Tank.Company & vbCrLf & _
                    "Location: " & TankData.Tank.Location & vbCrLf & _
                    "TankID: " & TankData.Tank.TankID & vbCrLf & _
                    "Client: " & TankData.Tank.Client & vbCrLf & _
                    "Import Threshold: " & CommonAtt.importThreshold & "%"
        Label3.Text = Label1.Text
        Label6.Text = Label1.Text
        Label2.Text = Label1.Text
    End Sub

    ''' <summary>
    ''' Writes the company, then rebuilds the same header as TextBox23.
    ''' </summary>
    Private Sub TextBox27_TextChanged(sender As System.Object, e As System.EventArgs) Handles TextBox27.TextChanged
        TankData.Tank.Company = TextBox27.Text
        Try
            Label153.Text = "Import Threshold: " & CommonAtt.importThreshold & "%"
            Label154.Text = "Import Threshold: " & CommonAtt.importThreshold & "%"
        Catch ex As Exception

        End Try
        Label1.Text = "Company: " & TankData.Tank.Company & vbCrLf & _
                    "Location: " & TankData.Tank.Location & vbCrLf & _
                    "TankID: " & TankData.Tank.TankID & vbCrLf & _
                    "Client: " & TankData.Tank.Client & vbCrLf & _
                    "Import Threshold: " & CommonAtt.importThreshold & "%"
        Label3.Text = Label1.Text
        Label6.Text = Label1.Text
        Label2.Text = Label1.Text
    End Sub

    Private Sub TextBox6_TextChanged(sender As System.Object, e As System.EventArgs) Handles TextBox6.TextChanged
    End Sub

    Private Sub PictureBox9_Click(sender As System.Object, e As System.EventArgs) Handles PictureBox9.Click
    End Sub

    ''' <summary>
    ''' Takes EditPlate from ComboBox6's selection, refills the edit-plate combo, loads the plate's
    ''' data and resets the edit view.
    ''' </summary>
    Private Sub ComboBox7_SelectionChangeCommitted(sender As System.Object, e As System.EventArgs) Handles ComboBox7.SelectionChangeCommitted
        Dim Data As New EditData
        Try
            EditPlate = ComboBox6.SelectedIndex
            Try
                ' If the first fill attempt throws it is tried once more; a second failure is
                ' ignored and loading carries on.
                Data.FillPlateComboEditData()
            Catch ex As Exception
                Try
                    Data.FillPlateComboEditData()
                Catch exc As Exception
                    'Do nothing!
                End Try
            End Try
            Data.FillPlateData()
            ResetView_Edit()
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Makes the chosen plate the one being edited and reloads the edit view; on any error
    ''' EditPlate falls back to 0.
    ''' </summary>
    Private Sub ComboBox6_SelectionChangeCommitted(sender As System.Object, e As System.EventArgs) Handles ComboBox6.SelectionChangeCommitted
        Dim Data As New EditData
        Try
            EditPlate = ComboBox6.SelectedIndex
            Data.FillPlateData()
            ResetView_Edit()
        Catch
            EditPlate = 0
        End Try
    End Sub

    ''' <summary>
    ''' ScrollButton3 returns the group box's new expanded state, which is kept in its flag so the
    ''' next click toggles the other way. The handlers below follow the same pairing of button,
    ''' group box, number and flag.
    ''' </summary>
    Private Sub Button8_Click(sender As System.Object, e As System.EventArgs) Handles Button8.Click
        GB8Expanded = ScrollButton3(Button8, GroupBox8, 8, GB8Expanded)
    End Sub

    Private Sub Button9_Click(sender As System.Object, e As System.EventArgs) Handles Button9.Click
        GB9Expanded = ScrollButton3(Button9, GroupBox9, 9, GB9Expanded)
    End Sub

    Private Sub Button10_Click(sender As System.Object, e As System.EventArgs) Handles Button10.Click
        GB10Expanded = ScrollButton3(Button10, GroupBox10, 10, GB10Expanded)
    End Sub

    Private Sub Button47_Click(sender As System.Object, e As System.EventArgs) Handles Button47.Click
        GB26Expanded = ScrollButton3(Button47, GroupBox26, 26, GB26Expanded)
    End Sub


    Private Sub Button49_Click(sender As System.Object, e As System.EventArgs) Handles Button49.Click
        GB49Expanded = ScrollButton3(Button49, GroupBox49, 49, GB49Expanded)
    End Sub

    Private Sub Button62_Click(sender As System.Object, e As System.EventArgs) Handles Button62.Click
        GB30Expanded = ScrollButton3(Button62, GroupBox30, 30, GB30Expanded)
    End Sub

    Private Sub Panel17_Paint(sender As System.Object, e As System.Windows.Forms.PaintEventArgs) Handles Panel17.Paint

    End Sub

    ''' <summary>
    ''' Stores the chosen plate colour in CommonAtt first, then has the panel show it from there, so
    ''' the swatch and the drawing use the same value.
    ''' </summary>
    Private Sub Panel17_DoubleClick(sender As System.Object, e As System.EventArgs) Handles Panel17.DoubleClick
        Dim TankColor As New ColorDialog
        If TankColor.ShowDialog(FormParent) = System.Windows.Forms.DialogResult.OK Then
            Dim col As Color = TankColor.Color
            CommonAtt.PlateColour = col
            Panel17.BackColor = CommonAtt.PlateColour
        End If
        updatePicture()
        Panel17.Update()
    End Sub

    ''' <summary>
    ''' Same pattern as Panel17, for the track colour.
    ''' </summary>
    Private Sub Panel18_DoubleClick(sender As System.Object, e As System.EventArgs) Handles Panel18.DoubleClick
        Dim TankColor As New ColorDialog
        If TankColor.ShowDialog(FormParent) = System.Windows.Forms.DialogResult.OK Then
            Dim col As Color = TankColor.Color
            CommonAtt.TrackColour = col
            Panel18.BackColor = CommonAtt.TrackColour
        End If
        updatePicture()
        Panel18.Update()
    End Sub

    ''' <summary>
    ''' Same pattern as Panel17, for the coordinate text colour.
    ''' </summary>
    Private Sub Panel23_DoubleClick(sender As System.Object, e As System.EventArgs) Handles Panel23.DoubleClick
        Dim TankColor As New ColorDialog
        If TankColor.ShowDialog(FormParent) = System.Windows.Forms.DialogResult.OK Then
            Dim col As Color = TankColor.Color
            CommonAtt.CoordinateText = col
            Panel23.BackColor = CommonAtt.CoordinateText
        End If
        updatePicture()
        Panel23.Update()
    End Sub

    ''' <summary>
    ''' Refreshes the operator labels and redraws the drawing of the open tab, showing a wait cursor
    ''' while it works and restoring the default cursor afterwards.
    ''' </summary>
    Private Sub updatePicture()
        Me.Cursor = Cursors.WaitCursor
        Try
            Try
                ' CurrentRow and CurrentPlate are one-based, hence the -1. The operator string is
                ' split on spaces; its first word goes to Label161 and its last to Label162, e.g.
                ' "A B C" gives "A" and "C", and a single word fills both labels.
                OperatorEquipment = TankData.Tank.Row(CurrentRow - 1).Plates(CurrentPlate - 1).Operator.Split(" "c)
                Label161.Text = OperatorEquipment(0)
                Label162.Text = OperatorEquipment(OperatorEquipment.Length - 1)
                Label171.Text = Label161.Text   'STats Tab
                Label170.Text = Label162.Text   'Edit Plate
            Catch ex As Exception
            End Try
            Try
                If TabControl1.SelectedTab.Text = "Plate View" Then
                    If CommonAtt.DrawAnnularPlate Then
                        DrawAnnularInPlateView()
                    Else
                        ' This Graphics object is disposed after the plate is drawn to release the
                        ' handle.
                        Dim g As Graphics = PictureBox1.CreateGraphics()
                        Dim DrawPlate As New DrawPlate
                        ' The control is filled first and the single plate then drawn on top at
                        ' the default zoom.
                        DrawPlate.FillControl(PictureBox3, False, False, False)
                        DrawPlate.DrawSinglePlate(CommonAtt.CurrRow, CommonAtt.CurrPlate, PictureBox3, PlateZoomDefault, True)
                        g.Dispose()
                    End If
                End If
                If TabControl1.SelectedTab.Text = "Edit Data" Then
                    If CommonAtt.DrawAnnularPlate = True Then
                        ' Leaves the drawing block, so annular plates get no redraw on the Edit
                        ' Data tab; DrawZoomingMouseUp still runs.
                        Exit Try
                    Else
                        Dim Edit As New EditData
                        Edit.DrawPlate()
                    End If
                End If
            Catch ex As Exception

            End Try
            ' Runs after the tab-specific drawing, whichever tab is open.
            DrawZoomingMouseUp()
        Catch ex As Exception
        End Try
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub PictureBox10_Click(sender As System.Object, e As System.EventArgs) Handles PictureBox10.Click
    End Sub

    Private Sub ComboBox3_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ComboBox3.SelectedIndexChanged
    End Sub

    ''' <summary>
    ''' Index 0 sets the edited plate's scan method to "Fixed" and index 1 to "Raster", then
    ''' redraws; any other index leaves it unchanged.
    ''' </summary>
    Private Sub ComboBox3_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles ComboBox3.SelectionChangeCommitted
        Dim ED As New EditData
        Select Case ComboBox3.SelectedIndex
            Case 0
                TankData.Tank.Row(EditRow).Plates(EditPlate).ScanMethod = "Fixed"
                ED.DrawPlate()
            Case 1
                TankData.Tank.Row(EditRow).Plates(EditPlate).ScanMethod = "Raster"
                ED.DrawPlate()
        End Select
    End Sub

    ''' <summary>
    ''' Index 0 makes the edited plate horizontal and index 1 vertical. The track is transposed only
    ''' when the orientation actually changes, so choosing the current orientation again does not
    ''' rotate the track a second time.
    ''' </summary>
    Private Sub ComboBox4_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ComboBox4.SelectedIndexChanged
        Dim ED As New EditData
        Select Case ComboBox4.SelectedIndex
            Case 0
                If TankData.Tank.Row(EditRow).Plates(EditPlate).PlateOrientation = "V" Then
                    TankData.Tank.Row(EditRow).Plates(EditPlate).PlateOrientation = "H"
                    TransposeTrack(EditRow, EditPlate)
                End If
                ED.DrawPlate()
            Case 1
                If TankData.Tank.Row(EditRow).Plates(EditPlate).PlateOrientation = "H" Then
                    TankData.Tank.Row(EditRow).Plates(EditPlate).PlateOrientation = "V"
                    TransposeTrack(EditRow, EditPlate)
                End If
                ED.DrawPlate()
        End Select
    End Sub
    ''' <summary>
    ''' Swaps each segment's coordinates as X1&lt;-&gt;Y2 and Y1&lt;-&gt;X2; e.g.
    ''' (X1=10,Y1=20,X2=30,Y2=40) becomes (40,30,20,10). Applying it twice restores the original, so
    ''' switching H to V and back returns the same track. Tracks with fewer than two segments are
    ''' left as they are.
    ''' </summary>
    Private Sub TransposeTrack(ByVal RowIndex As Integer, ByVal PlateIndex As Integer)
        Dim TrackLen As Integer = TankData.Tank.Row(RowIndex).Plates(PlateIndex).Track.Length
        If TrackLen >= 2 Then
            For index As Integer = 0 To TrackLen - 1
                ' All four values are saved before any is written, since each assignment below
                ' overwrites a value another one still needs.
                Dim X1Save As Integer = TankData.Tank.Row(RowIndex).Plates(PlateIndex).Track(index).X1
                Dim x2save As Integer = TankData.Tank.Row(RowIndex).Plates(PlateIndex).Track(index).X2
                Dim y1save As Integer = TankData.Tank.Row(RowIndex).Plates(PlateIndex).Track(index).Y1
                Dim y2save As Integer = TankData.Tank.Row(RowIndex).Plates(PlateIndex).Track(index).Y2
                'RotateTrack
                TankData.Tank.Row(RowIndex).Plates(PlateIndex).Track(index).X1 = y2save
                TankData.Tank.Row(RowIndex).Plates(PlateIndex).Track(index).Y1 = x2save
                TankData.Tank.Row(RowIndex).Plates(PlateIndex).Track(index).X2 = y1save
                TankData.Tank.Row(RowIndex).Plates(PlateIndex).Track(index).Y2 = X1Save
            Next
        End If
    End Sub

    ''' <summary>
    ''' In annular mode the choice sets the current annular's start corner (index 0 gives 2, index 1
    ''' gives 3) and refills the annular edit combos; otherwise it sets the edited plate's datum
    ''' corner to TL, TR, BL or BR and redraws. Errors are ignored.
    ''' </summary>
    Private Sub ComboBox5_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ComboBox5.SelectedIndexChanged
        Dim Data As New EditData
        Try
            If CommonAtt.DrawAnnularPlate Then
                ' An AnnularIndex past the end of the annular array leaves the data unchanged.
                If CommonAtt.AnnularIndex >= TankData.Annular_tracks.Annular.Length Then Exit Try
                Select Case ComboBox5.SelectedIndex
                    Case 0
                        TankData.Annular_tracks.Annular(CommonAtt.AnnularIndex).StartCorner = 2
                        Data.FillAnnularComboEditData(False)
                    Case 1
                        TankData.Annular_tracks.Annular(CommonAtt.AnnularIndex).StartCorner = 3
                        Data.FillAnnularComboEditData(False)
                    Case Else
                        'do nothing
                End Select
            Else
                Select Case ComboBox5.SelectedIndex
                    Case 0
                        TankData.Tank.Row(EditRow).Plates(EditPlate).TankDatum = "TL"
                        Data.DrawPlate()
                    Case 1
                        TankData.Tank.Row(EditRow).Plates(EditPlate).TankDatum = "TR"
                        Data.DrawPlate()
                    Case 2
                        TankData.Tank.Row(EditRow).Plates(EditPlate).TankDatum = "BL"
                        Data.DrawPlate()
                    Case 3
                        TankData.Tank.Row(EditRow).Plates(EditPlate).TankDatum = "BR"
                        Data.DrawPlate()
                End Select
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Enter commits the typed length: the text is converted to millimetres, stored as the plate
    ''' length and the plate redrawn. Text that cannot be converted throws before the assignment, so
    ''' the length stays as it was.
    ''' </summary>
    Private Sub TextBox6_KeyUp(sender As Object, e As KeyEventArgs) Handles TextBox6.KeyUp
        If e.KeyCode = Keys.Enter Then
            Dim length As Integer
            Try
                length = CInt(Measure_ConvertToMM(CDbl(TextBox6.Text)))
                TankData.Tank.Row(EditRow).Plates(EditPlate).PlateLength = Measure_ConvertToMM(CDbl(TextBox6.Text))
                Dim Data As New EditData
                Data.DrawPlate()
            Catch
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Same as TextBox6_KeyUp, but sets the plate width.
    ''' </summary>
    Private Sub TextBox7_KeyUp(sender As Object, e As KeyEventArgs) Handles TextBox7.KeyUp
        If e.KeyCode = Keys.Enter Then
            Dim width As Integer
            Try
                width = CInt(Measure_ConvertToMM(CDbl(TextBox7.Text)))
                TankData.Tank.Row(EditRow).Plates(EditPlate).PlateWidth = Measure_ConvertToMM(CDbl(TextBox7.Text))
                Dim Data As New EditData
                Data.DrawPlate()
            Catch
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Hit-tests a point against an annular's polygon at the given scale and origin, using a new
    ''' DrawAnnulars for each call, and returns the CheckPolygon result as it is.
    ''' </summary>
    Private Function CheckPoly(X As Integer, Y As Integer, AnnularNumber As Integer, Scale As Double, Origin As Point) As Integer
        Dim Annulars As New DrawAnnulars
        Return Annulars.CheckPolygon(X, Y, AnnularNumber, Scale, Origin)

    End Function

    ''' <summary>
    ''' Plate hit test through the single shared DP_CheckPoly_Plate instance, so any state it keeps
    ''' carries over from call to call.
    ''' </summary>
    Private Function CheckPoly_Plate(X As Integer, Y As Integer, ByVal Row As Integer, Plate As Integer, Scale As Double, IsEditPlate As Boolean) As Integer
        Return DP_CheckPoly_Plate.CheckPolygon(X, Y, Row, Plate, Scale, IsEditPlate)

    End Function

End Class
