' Handles adding, editing and deleting discontinuities on the plate shown in the edit view, plus
' hit-testing tracks, drawing polygon points and printing. Each context-menu handler first puts
' the edit group into a mode through EditDefectClicked: False means new, True means edit or
' delete. It then fills the text boxes from EditData's shared mouse coordinates and EditDataTemp
' cell. Button29_Click reads those boxes back and checks them. It sends new or edited values to
' EditDataStats and redraws through either the rectangular or the annular path, chosen by
' Common.CommonAtt.DrawAnnularPlate.
Imports MilaBex

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set True while a discontinuity is being edited or deleted, and cleared again before each of
    ''' those handlers returns.
    ''' </summary>
    Public Shared Delete_defect As Boolean
    ''' <summary>
    ''' Checked before calling Button9.PerformClick, so that button is clicked only while this is
    ''' False.
    ''' </summary>
    Private GB9Expanded As Boolean
    ''' <summary>
    ''' Row index used with EditPlate to look up the plate dimensions when new coordinates are
    ''' checked in Button29_Click.
    ''' </summary>
    Public Shared EditRow As Integer
    ''' <summary>
    ''' Annular shown in the edit view (EditData.FillAnnularComboEditData).
    ''' </summary>
    Public Shared EditAnnular As Integer
    ''' <summary>
    ''' Set True once a plate has been opened by double-clicking PictureBox11.
    ''' </summary>
    Public Shared PlateDoubleClicked As Boolean
    ''' <summary>
    ''' Mode of the edit group: True makes Button29_Click update the existing defect, False makes it
    ''' add a new one.
    ''' </summary>
    Private EditDefectClicked As Boolean

    Friend WithEvents Button9 As Button
    Friend WithEvents GroupBox9 As GroupBox
    Friend WithEvents ComboBox8 As ComboBox
    Friend WithEvents TextBox8 As TextBox
    Friend WithEvents TextBox9 As TextBox
    Friend WithEvents TextBox10 As TextBox
    Friend WithEvents PictureBox10 As PictureBox

#Region ". . . Plate Drawing . . ."
    ''' <summary>
    ''' Returns the 1-based index of the track whose rectangle contains (X, Y), or 0 when none does
    ''' or an exception is swallowed. PlateToFront picks the search order, so with overlapping
    ''' tracks the first in that order wins. For example, with 3 tracks and PlateToFront False, the
    ''' order is 2, 1, 0, and a hit at i = 1 returns 2.
    ''' </summary>
    Public Function CheckTrack(ByVal X As Integer, ByVal Y As Integer) As Integer
        Try

            Dim SW = Common.CommonAtt
            Dim SW2 = Common.CommonAtt


            Dim TrackFrom, TrackTo, TrackStep, i As Integer


            TrackFrom = 0
            TrackTo = SinglePlateStruct.EditPlate.Track.Length - 1
            TrackStep = 1

            Dim TrackPath2 As New GraphicsData
            Dim TrackPath = New Drawing2D.GraphicsPath
            Dim TrackRect As New RectangleF
            If Common.CommonAtt.PlateToFront Then
                TrackFrom = 0
                TrackTo = SinglePlateStruct.EditPlate.Track.Length - 1
                TrackStep = 1
            Else
                TrackFrom = SinglePlateStruct.EditPlate.Track.Length - 1
                TrackTo = 0
                TrackStep = -1
            End If
            ' Rectangles build up in one path, but earlier ones have already failed the test, so
            ' the path first contains the point exactly when the current rectangle does.
            For i = TrackFrom To TrackTo Step TrackStep
                TrackRect = SinglePlateStruct.EditPlate.Track(i).Rect

                TrackPath.AddRectangle(TrackRect)


                If TrackPath.IsVisible(X, Y) Then
                    CheckTrack = i + 1
                    Exit For

                End If

            Next
            TrackPath.Reset()
            TrackPath.Dispose()

        Catch ex As Exception

        End Try

    End Function
    Public Sub DrawPolyPoints(g As Graphics)
        Dim pointRect As Rectangle
        If Common.CommonAtt.NewPolygon Then


            ' A 6x6 dot; subtracting half its size from each coordinate centres it on the point.
            pointRect.Width = 6
            pointRect.Height = 6

            If Common.CommonAtt.PolygonPoints.Length >= 3 Then

                Dim i As Integer

                For i = 1 To Common.CommonAtt.polyPoints.Length - 3


                    g.DrawLine(Pens.Black, Common.CommonAtt.polyPoints(i), Common.CommonAtt.polyPoints(i + 1))
                    pointRect.X = Common.CommonAtt.polyPoints(i).X - pointRect.Width / 2
                    pointRect.Y = Common.CommonAtt.polyPoints(i).Y - pointRect.Height / 2
                    g.FillEllipse(Brushes.Black, pointRect)

                Next
                pointRect.X = Common.CommonAtt.polyPoints(Common.CommonAtt.polyPoints.Length - 2).X - pointRect.Width / 2
                pointRect.Y = Common.CommonAtt.polyPoints(Common.CommonAtt.polyPoints.Length - 2).Y - pointRect.Height / 2
                g.FillEllipse(Brushes.Pink, pointRect)
            End If
            ' With exactly two entries only the single placed point exists, so it is marked in red
            ' with no line.
            If Common.CommonAtt.PolygonPoints.Length = 2 Then
                pointRect.X = Common.CommonAtt.polyPoints(1).X - pointRect.Width / 2
                pointRect.Y = Common.CommonAtt.polyPoints(1).Y - pointRect.Height / 2
                g.FillEllipse(Brushes.Red, pointRect)
            End If
        End If
    End Sub
#End Region
    ''' <summary>
    ''' Puts the edit group into new-defect mode at the clicked position. The coordinate boxes are
    ''' editable, loss starts at 0, the type is the third list item and the surface index is 0,
    ''' which SelectedSurface maps to Top.
    ''' </summary>
    Private Sub MenuItem14_Click(sender As Object, e As EventArgs) Handles MenuItem14.Click
        Delete_defect = False
        Panel65.Visible = False
        Try
            GroupBox9.Enabled = True
            EditDefectClicked = False
            If Not GB9Expanded Then
                Button9.PerformClick()
            End If

            TextBox9.Enabled = True
            TextBox10.Enabled = True
            Dim EditDataNew As New EditData
            EditDataNew.EditDefectMouseTrack()
            TextBox9.Text = Measure_Display(EditData.XEditCoor)
            TextBox10.Text = Measure_Display(EditData.YEditCoor)
            ' Computes the track, channel and distance for the clicked point into EditDataTemp
            ' before the label reads them.
            EditDataNew.XYtoTrackDistance(EditData.XEditCoor, EditData.YEditCoor)
            SetTrackChannelDistance(EditData.EditDataTemp.Track, EditData.EditDataTemp.IsTransverse, EditData.EditDataTemp.Channel, EditData.EditDataTemp.Distance)
            TextBox8.Text = 0
            ComboBox8.Text = ComboBox8.Items.Item(2)
            ComboBox16.SelectedIndex = 0
            ComboBox16.Text = ComboBox16.Items(ComboBox16.SelectedIndex).ToString
        Catch ex As Exception

        End Try
        Delete_defect = False
    End Sub
    ''' <summary>
    ''' Shows where the defect lies as, for example, "Track 3, Chan 2, Dist 150", or "Transverse 3,
    ''' ..." for a transverse track.
    ''' </summary>
    Public Sub SetTrackChannelDistance(ByRef Track As String, ByVal isTransverse As Boolean, ByVal Channel As Integer, ByVal Distance As Integer)
        Dim TrackChanDistStr As String = ""
        If isTransverse Then
            TrackChanDistStr = "Transverse " & Track
        Else
            TrackChanDistStr = "Track " & Track
        End If
        TrackChanDistStr += ", "
        TrackChanDistStr += "Chan " & Channel.ToString
        TrackChanDistStr += ", "
        TrackChanDistStr += "Dist " & Distance.ToString


        Label187.Text = TrackChanDistStr
    End Sub
    ''' <summary>
    ''' Puts the edit group into edit mode for the defect under the mouse. The coordinate boxes are
    ''' locked so only loss, type and surface can change, and the fields are filled from the found
    ''' EditDataTemp cell.
    ''' </summary>
    Private Sub MenuItem15_Click(sender As Object, e As EventArgs) Handles MenuItem15.Click
        GroupBox9.Enabled = True
        Delete_defect = True
        EditDefectClicked = True
        If Not GB9Expanded Then
            Button9.PerformClick()
        End If
        TextBox9.Enabled = False
        TextBox10.Enabled = False
        Dim EditDataNew As New EditData
        EditDataNew.EditDefectMouseTrack()
        TextBox9.Text = Measure_Display(EditData.XEditCoor)
        TextBox10.Text = Measure_Display(EditData.YEditCoor)
        SetTrackChannelDistance(EditData.EditDataTemp.Track, EditData.EditDataTemp.IsTransverse, EditData.EditDataTemp.Channel, EditData.EditDataTemp.Distance)
        TextBox8.Text = EditData.EditDataTemp.Loss
        ' A stored empty type is shown as the name of the machine in use instead of an empty
        ' combo.
        If EditData.EditDataTemp.Type = "" Then
            If Common.CommonAtt.MachineUsed = Common.MachineType.FM3D Then
                ComboBox8.Text = "Floormap 3D"
            Else
                ComboBox8.Text = "Floormap VS"
            End If
        Else
            ComboBox8.Text = EditData.EditDataTemp.Type
        End If
        SetSurfaceOrigin(EditData.EditDataTemp.SurfaceOrigin)
        Delete_defect = False
        Panel65.Visible = False
    End Sub

    ''' <summary>
    ''' Inverse of SelectedSurface: Top→0, Bottom→1, TopAndBottom→2, and any other value falls back
    ''' to index 2.
    ''' </summary>
    Private Sub SetSurfaceOrigin(SurfaceOrigin As SurfaceSetting.SurfaceDataSetting)
        Dim SurfaceNumber = 0
        Select Case SurfaceOrigin
            Case SurfaceSetting.SurfaceDataSetting.Top
                SurfaceNumber = 0
            Case SurfaceSetting.SurfaceDataSetting.Bottom
                SurfaceNumber = 1
            Case SurfaceSetting.SurfaceDataSetting.TopAndBottom
                SurfaceNumber = 2
            Case Else
                SurfaceNumber = 2
        End Select
        ComboBox16.SelectedIndex = SurfaceNumber
        ComboBox16.Text = ComboBox16.Items(ComboBox16.SelectedIndex).ToString
    End Sub
    ''' <summary>
    ''' Deletes the discontinuity under the mouse after a Yes/No prompt.
    ''' Common.CommonAtt.DeleteDefect stays True for the whole operation and is reset after the Try
    ''' block, even when an error is shown.
    ''' </summary>
    Private Sub MenuItem16_Click(sender As Object, e As EventArgs) Handles MenuItem16.Click
        Common.CommonAtt.DeleteDefect = True
        Delete_defect = True
        Try
            EditDefectClicked = True
            TextBox9.Enabled = False
            TextBox10.Enabled = False
            Dim EditDataNew As New EditData
            EditDataNew.EditDefectMouseTrack()

            TextBox9.Text = Measure_Display(EditData.XEditCoor)
            TextBox10.Text = Measure_Display(EditData.YEditCoor)
            SetTrackChannelDistance(EditData.EditDataTemp.Track, EditData.EditDataTemp.IsTransverse, EditData.EditDataTemp.Channel, EditData.EditDataTemp.Distance)
            TextBox8.Text = EditData.EditDataTemp.Loss
            ComboBox8.Text = EditData.EditDataTemp.Type
            Select Case MsgBox("Are you sure you wish to delete the discontinuity at " & EditData.XEditCoor & ", " & EditData.YEditCoor & " ?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Delete discontinuity")
                Case DialogResult.Yes
                    Dim EditDataStatsNew As New EditDataStats
                    Dim DeleteCell As New EditData.EditDataCell
                    ' Seeding Loss with 1 makes the loop run at least once. Each pass looks up the
                    ' cell at the stored mouse position again and deletes it, stopping once a
                    ' lookup returns a cell with loss 0.
                    DeleteCell.Loss = 1
                    While DeleteCell.Loss <> 0
                        DeleteCell = EditDataNew.FindEditDataMouseMove(Common.CommonAtt.EditMouseDefect, Common.CommonAtt.EditMouseDefect.X, Common.CommonAtt.EditMouseDefect.Y)
                        EditData.EditDataTemp = DeleteCell
                        EditDataStatsNew.DeleteEditDefect(EditData.XEditCoor, EditData.YEditCoor, 0, EditData.EditDataTemp.Type)
                    End While
                    ' Redrawn once, after every matching cell has been removed.
                    EditDataNew.DrawPlate()
                Case DialogResult.No
            End Select
            TextBox9.Enabled = True
            TextBox10.Enabled = True
            EditDefectClicked = False
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
        Common.CommonAtt.DeleteDefect = False
        Delete_defect = False

    End Sub

    ''' <summary>
    ''' Applies the edit group. It parses the inputs, checks the loss range and, for rectangular
    ''' plates, the plate bounds, then adds or updates the defect and redraws. A parse or range
    ''' failure exits before Panel65 is shown again.
    ''' </summary>
    Private Sub Button29_Click(sender As Object, e As EventArgs) Handles Button29.Click
        Dim X As Integer
        Dim Y As Integer
        Dim Loss As Integer
        Dim ApplyEditSuccess As Boolean = True
        Try
            'get user input
            Dim EditDataNew As New EditData
            Try
                ' Measure_ConvertToMM turns the displayed values back into millimetres, and the
                ' loss must parse as a whole integer.
                X = Measure_ConvertToMM(TextBox9.Text)
                Y = Measure_ConvertToMM(TextBox10.Text)
                Loss = Convert.ToInt32(TextBox8.Text)

            Catch ex As Exception
                MsgBox("Only whole numbers (in mm) allowed for X and Y coordinates", MsgBoxStyle.Exclamation, "Invalid Input")
                Exit Sub
            End Try
            ' An out-of-range loss is reported and the apply step stops without changing the
            ' plate.
            If Loss > 100 OrElse Loss < 0 Then
                MsgBox("Loss must be between 0% and 100%", MsgBoxStyle.Exclamation, "Invalid Input")
                Exit Sub
            End If
            'check if input valid
            Dim newx, newy As Integer
            newx = X
            newy = Y
            Dim PlateLength, PlateWidth As Integer
            PlateWidth = TankData.Tank.Row(EditRow).Plates(EditPlate).PlateWidth
            PlateLength = TankData.Tank.Row(EditRow).Plates(EditPlate).PlateLength
            ' Annular plates skip the bounds check. On a vertical plate X is compared with the
            ' width and Y with the length; otherwise the two are swapped. For example, on a
            ' horizontal plate 2000 wide, Y = 2500 is rejected.
            If Not Common.CommonAtt.DrawAnnularPlate Then
                If TankData.Tank.Row(EditRow).Plates(EditPlate).PlateOrientation.ToUpper = "V" Then
                    If newx > PlateWidth Then
                        MessageBox.Show("X coordinate is outside the current plate", "Input error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Exit Sub
                    End If
                    If newy > PlateLength Then
                        MessageBox.Show("Y coordinate is outside the current plate", "Input error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Exit Sub
                    End If
                Else
                    If newy > PlateWidth Then
                        MessageBox.Show("Y coordinate is outside the current plate", "Input error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Exit Sub
                    End If
                    If newx > PlateLength Then
                        MessageBox.Show("X coordinate is outside the current plate", "Input error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Exit Sub
                    End If
                End If
            End If
            If Common.CommonAtt.DrawAnnularPlate Then
                EditDataNew.XYtoANNULARTrackDistance(X, Y)
            Else
                Try
                    ' In edit mode EditDataTemp already holds the found defect's track data, so it
                    ' is recomputed only for a new defect.
                    If Not EditDefectClicked Then
                        EditDataNew.XYtoTrackDistance(X, Y)
                    End If
                Catch ex As Exception

                End Try
            End If

            'apply user input 
            Dim EditDataStatsNew As New EditDataStats
            If Common.CommonAtt.DrawAnnularPlate Then
                Dim Type = ComboBox8.Text
                Select Case EditDefectClicked
                    Case True
                        If EditDefectClicked = ApplyEditSuccess Then EditDataStatsNew.ApplyEditANNULARDefect(X, Y, Loss, Type, SelectedSurface)
                    Case False
                        EditDataStatsNew.ApplyNewANNULARDefect(X, Y, Loss, Type, SelectedSurface)
                End Select
                ' The annular view is redrawn directly on PictureBox10 at the scale taken from
                ' TrackBar22, in tenths.
                Common.CommonAtt.AnnularScale = TrackBar22.Value / 10
                Common.CommonAtt.DrawAnnularPlate = True
                Try
                    EditDataNew.FillAnnularComboEditData(False)
                    Dim g As Graphics = PictureBox10.CreateGraphics
                    DrawAnnular(g, PictureBox10, True)
                    g.Dispose()
                Catch ex As Exception

                End Try

            Else
                ' Refreshes the track label from EditDataTemp, which XYtoTrackDistance has just
                ' updated for a new defect.
                SetTrackChannelDistance(EditData.EditDataTemp.Track, EditData.EditDataTemp.IsTransverse, EditData.EditDataTemp.Channel, EditData.EditDataTemp.Distance)
                Dim Type = ComboBox8.Text
                Select Case EditDefectClicked
                    Case True
                        If EditDefectClicked = ApplyEditSuccess Then EditDataStatsNew.ApplyEditDefect(X, Y, Loss, Type, SelectedSurface)
                    Case False
                        EditDataStatsNew.ApplyNewDefect(X, Y, Loss, Type, SelectedSurface)

                End Select

                EditDataNew.DrawPlate()
                EditDataNew.DrawPlate()
                TextBox9.Enabled = True
                TextBox10.Enabled = True
                PictureBox10.Update()
                GroupBox9.Enabled = True
            End If
            ' After a successful apply the boxes are cleared and the group goes back to new-defect
            ' mode.
            TextBox9.Text = ""
            TextBox10.Text = ""
            EditDefectClicked = False
        Catch ex As Exception

        End Try
        Panel65.Visible = True
    End Sub
    ''' <summary>
    ''' Maps the surface combo index to a surface: 0 gives Top, 1 gives Bottom, and 2 or anything
    ''' else, including -1 with no selection, gives TopAndBottom.
    ''' </summary>
    Public Function SelectedSurface() As SurfaceSetting.SurfaceDataSetting
        Dim Surface As SurfaceSetting.SurfaceDataSetting
        Select Case ComboBox16.SelectedIndex
            Case 0
                Surface = SurfaceSetting.SurfaceDataSetting.Top
            Case 1
                Surface = SurfaceSetting.SurfaceDataSetting.Bottom
            Case 2
                Surface = SurfaceSetting.SurfaceDataSetting.TopAndBottom
            Case Else
                Surface = SurfaceSetting.SurfaceDataSetting.TopAndBottom
        End Select

        Return (Surface)
    End Function


    ''' <summary>
    ''' Resets the edit group to new-defect mode with zero coordinates and loss.
    ''' </summary>
    Private Sub Button30_Click(sender As Object, e As EventArgs) Handles Button30.Click
        TextBox9.Enabled = True
        TextBox10.Enabled = True
        TextBox9.Text = 0
        TextBox10.Text = 0
        TextBox8.Text = 0
        EditDefectClicked = False
        GroupBox9.Enabled = True
        Panel65.Visible = True
    End Sub
    Private Sub TextBox9_TextChanged(sender As Object, e As EventArgs) Handles TextBox9.TextChanged

    End Sub

    ''' <summary>
    ''' Pressing Enter or Space in the X box switches to new-defect mode, so the next apply works
    ''' out the track from the typed coordinates.
    ''' </summary>
    Private Sub TextBox9_KeyUp(sender As Object, e As KeyEventArgs) Handles TextBox9.KeyUp
        If e.KeyCode = Keys.Enter OrElse e.KeyCode = Keys.Space Then
            EditDefectClicked = False
        End If
    End Sub

    Private Sub TextBox10_TextChanged(sender As Object, e As EventArgs) Handles TextBox10.TextChanged

    End Sub

    ''' <summary>
    ''' Same as the X box: Enter or Space switches the group to new-defect mode.
    ''' </summary>
    Private Sub TextBox10_KeyUp(sender As Object, e As KeyEventArgs) Handles TextBox10.KeyUp
        If e.KeyCode = Keys.Enter OrElse e.KeyCode = Keys.Space Then
            EditDefectClicked = False
        End If
    End Sub

    Private Sub TextBox8_TextChanged(sender As Object, e As EventArgs) Handles TextBox8.TextChanged

    End Sub

    Private Sub TextBox8_KeyUp(sender As Object, e As KeyEventArgs) Handles TextBox8.KeyUp

    End Sub

    Private Sub GroupBox9_Enter(sender As Object, e As EventArgs) Handles GroupBox9.Enter

    End Sub

    Private Sub ComboBox8_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox8.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' Opens the report dialog modally as an owned form centred on FormParent and disposes of it
    ''' when it closes.
    ''' </summary>
    Public Sub PrintReport()
        Dim ReportDialog As New ReportGenerator
        Common.CommonAtt.ShowMaxTrack = Common.CommonAtt.ShowMaxTrack

        AddOwnedForm(ReportDialog)
        ReportDialog.ShowInTaskbar = False
        ReportDialog.Icon = Me.Icon
        ReportDialog.StartPosition = FormStartPosition.CenterParent
        ReportDialog.ShowDialog(FormParent)
        ReportDialog.Dispose()
    End Sub
    ''' <summary>
    ''' Both the menu item and the tool-strip item print the report.
    ''' </summary>
    Private Sub MenuItem17_Click(sender As Object, e As EventArgs) Handles MenuItem17.Click, PrintReportToolStripMenuItem.Click
        PrintReport()
    End Sub

    ''' <summary>
    ''' Previews the plate drawn in PictureBox1 in landscape and prints it only when the preview
    ''' closes with OK. Any exception is shown as a message box.
    ''' </summary>
    Public Sub PrintCurrentPlate()
        Dim GetSide = SinglePlateStruct.PlateCoor
        Dim GetSide1 = SinglePlateStruct.PlateCoor
        Dim GetSide2 = SinglePlateStruct.PlateCoor
        Try
            ' The printing code reads PrintAnnularIndex, so the annular currently shown is copied
            ' into it before the document is built.
            Common.CommonAtt.PrintAnnularIndex = Common.CommonAtt.AnnularIndex
            Dim printDocOBJ As Printing
            printDocOBJ = New Printing(PictureBox1)
            Printing.PageSettings.Landscape = True
            printDocOBJ.DocPlate.OriginAtMargins = True
            printDocOBJ.DocPlate.DefaultPageSettings = Printing.PageSettings
            Dim ReportDialog As New ReportGenerator
            ReportDialog.PrintPreviewDialog1.Document = printDocOBJ.DocPlate
            ' Mono's preview does not print from its Print button: that button closes it with OK.
            For Each Bar As ToolBar In ReportDialog.PrintPreviewDialog1.Controls.OfType(Of ToolBar)()
                AddHandler Bar.ButtonClick, Sub(s, ev) If ev.Button.ToolTipText = "Print" Then ReportDialog.PrintPreviewDialog1.DialogResult = DialogResult.OK
            Next
            Dim res = ReportDialog.PrintPreviewDialog1.ShowDialog(FormParent)
            If res = DialogResult.OK Then
                ' The preview left its own controller on the document; the printer's takes over again.
                printDocOBJ.DocPlate.PrintController = New System.Drawing.Printing.StandardPrintController
                printDocOBJ.DocPlate.Print()
            Else

            End If
            ReportDialog.Dispose()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Print")
        End Try
    End Sub

    ''' <summary>
    ''' Both the menu item and the tool-strip item print the current plate.
    ''' </summary>
    Private Sub MenuItem18_Click(sender As Object, e As EventArgs) Handles MenuItem18.Click, PrintCurrentPlateToolStripMenuItem.Click
        PrintCurrentPlate()
    End Sub


    ''' <summary>
    ''' Opens the plate selected by VacRow and VacPlate in PictureBox11, but only when no such plate
    ''' is already shown. Both values are 1-based, so 0 means nothing is selected, and 1 is
    ''' subtracted to index the tank.
    ''' </summary>
    Private Sub PictureBox11_DoubleClick(sender As Object, e As EventArgs) Handles PictureBox11.DoubleClick
        If Common.CommonAtt.VacRow > 0 AndAlso Common.CommonAtt.VacPlate > 0 AndAlso Common.CommonAtt.ShowVacPlate = False Then
            Try
                ' A plate whose Operator equals NotAvailableString is left unopened.
                If TankData.Tank.Row(Common.CommonAtt.VacRow - 1).Plates(Common.CommonAtt.VacPlate - 1).Operator = Common.CommonAtt.NotAvailableString Then
                Else
                    ' The opened row and plate are recorded so that the status bar and later code
                    ' refer to the plate being shown.
                    Common.CommonAtt.CurrentVacRow = Common.CommonAtt.VacRow
                    Common.CommonAtt.CurrectVacPlate = Common.CommonAtt.VacPlate
                    Common.CommonAtt.ShowVacPlate = True
                    Dim DRW As New DrawPlate
                    DRW.DrawVACPlate(Common.CommonAtt.VacRow, Common.CommonAtt.VacPlate, PictureBox11, 7)
                    StatusBar1.Panels(0).Text = ""
                    SetRowPlateTextStatusBar(Common.CommonAtt.CurrentVacRow, Common.CommonAtt.CurrectVacPlate)
                    PictureBox11.Image = Common.CommonAtt.VACBMP
                    Button58.Visible = True
                    PlateDoubleClicked = True
                End If
            Catch ex As Exception

            End Try
        End If

    End Sub

End Class
