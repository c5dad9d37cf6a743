' Connects the report options window to the shared print state in CommonAtt and to the print
' documents held by PT (DocTank, DocPatchPlate and DocPlateWithDefectsList). Check boxes, radio
' buttons and track bars copy their state into CommonAtt flags as the user changes them. The
' preview and print buttons then set orientation and margins on those documents before showing a
' preview dialog or printing. Form4_Load saves the main view's display flags into temp_ fields,
' and ReportGenerator_FormClosing writes them back, so report-only display choices do not outlive
' the window. The plate and annular pick lists are filled with formatted text that the MouseUp
' handlers later split again to recover numbers.
Imports System.ComponentModel
Imports System.Double
Imports System.Drawing.Printing
Imports System.Math
Imports MilaBex
Imports FloormapVS.Common
Partial Public Class ReportGenerator
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shows the form's own PrintPreviewDialog1, maximized and owned by the parent form, for the
    ''' patch plate document. Button3 calls it on a fresh ReportGenerator, so that new instance's
    ''' dialog is used rather than this one's. OriginAtMargins makes the document's drawing origin
    ''' the top-left corner of the margins instead of the page edge.
    ''' </summary>
    Public Sub PrintPatchData()
        PT.DocPatchPlate.OriginAtMargins = True


        PrintPreviewDialog1.ShowInTaskbar = False
        PrintPreviewDialog1.WindowState = FormWindowState.Maximized
        PrintPreviewDialog1.Icon = Icon
        PrintPreviewDialog1.Document = PT.DocPatchPlate
        PrintPreviewDialog1.FormBorderStyle = Windows.Forms.FormBorderStyle.Sizable
        PrintPreviewDialog1.AutoScale = False
        PrintPreviewDialog1.UseAntiAlias = True

        PrintPreviewDialog1.ShowDialog(Forms.FormParent)
    End Sub
    ''' <summary>
    ''' Same preview sequence as PrintPatchData, but for the plate-with-defects list document.
    ''' Button6 calls it on a fresh ReportGenerator.
    ''' </summary>
    Public Sub PrintPlateDefectData()
        PT.DocPlateWithDefectsList.OriginAtMargins = True


        PrintPreviewDialog1.ShowInTaskbar = False
        PrintPreviewDialog1.WindowState = FormWindowState.Maximized
        PrintPreviewDialog1.Icon = Icon
        PrintPreviewDialog1.Document = PT.DocPlateWithDefectsList
        PrintPreviewDialog1.FormBorderStyle = Windows.Forms.FormBorderStyle.Sizable
        PrintPreviewDialog1.AutoScale = False
        PrintPreviewDialog1.UseAntiAlias = True

        PrintPreviewDialog1.ShowDialog(Forms.FormParent)
    End Sub
    ''' <summary>
    ''' Copies every page-selection check box into its CommonAtt flag in one pass, so the flags
    ''' match the boxes even if no CheckedChanged event has run. Here PrintPlateDefectList is read
    ''' from CheckBox2 and PrintVacPlate from CheckBox5, while their CheckedChanged handlers read
    ''' CheckBox42 and CheckBox41.
    ''' </summary>
    Public Sub reset_pages_to_print()
        CommonAtt.PrintCover = CheckBox4.Checked
        CommonAtt.PrintCompleteTank = CheckBox9.Checked
        CommonAtt.PrintMaxTrack = CheckBox6.Checked
        CommonAtt.PrintLayout = CheckBox10.Checked
        CommonAtt.PrintSymbols = CheckBox11.Checked
        CommonAtt.PrintTankIdentifyTopBottom = CheckBox3.Checked
        CommonAtt.PrintAnnulars = CheckBox8.Checked
        CommonAtt.PrintPlates = CheckBox1.Checked
        CommonAtt.PrintVacPlate = CheckBox5.Checked
        CommonAtt.PrintPlateDefectList = CheckBox2.Checked
    End Sub
    ''' <summary>
    ''' Builds a new preview dialog for the whole tank document on each click, sets orientation and
    ''' margins, and shows it modally.
    ''' </summary>
    Private Sub Button40_Click(sender As System.Object, e As System.EventArgs) Handles Button40.Click
        Dim PVT As New PrintPreviewDialog


        Try
            PT.DocTank.OriginAtMargins = True

            PVT.Document = PT.DocTank
            PVT.BringToFront()
            PVT.WindowState = FormWindowState.Maximized
            PVT.Icon = Icon
            PVT.FormBorderStyle = Windows.Forms.FormBorderStyle.Sizable
            PVT.UseAntiAlias = True



            ' Margins are in hundredths of an inch, so 39 on every side is 0.39 inch.
            Dim new_margins As Margins = New Drawing.Printing.Margins(39, 39, 39, 39)

            ' Storing the margins in the shared Printing.PageSettings lets Button37 and Button39
            ' use the same values.
            Printing.PageSettings.Margins = new_margins

            ' The orientation rule is as follows. A cover page means portrait. Otherwise, any tank
            ' drawing page means landscape. Otherwise, the plate list (CheckBox21) or patch plate
            ' list (CheckBox22) means portrait, and anything else means landscape. Example: cover
            ' off, all tank flags False and CheckBox21 on gives portrait.
            If CheckBox4.Checked Then
                PT.DocTank.DefaultPageSettings.Landscape = False
            Else
                If CommonAtt.PrintCompleteTank Or CommonAtt.PrintMaxTrack Or CommonAtt.PrintLayout Or CommonAtt.PrintSymbols Or CommonAtt.PrintTankIdentifyTopBottom Then
                    PT.DocTank.DefaultPageSettings.Landscape = True
                Else
                    If CheckBox21.Checked Or CheckBox22.Checked Then
                        PT.DocTank.DefaultPageSettings.Landscape = False
                    Else
                        PT.DocTank.DefaultPageSettings.Landscape = True
                    End If
                End If
            End If

            PT.DocTank.DefaultPageSettings.Margins = Printing.PageSettings.Margins

            PVT.ShowInTaskbar = False
            PT.DocTank.OriginAtMargins = True
            ' WindowState was already set to Maximized above; SetBounds only changes the bounds
            ' kept for the normal window state.
            PVT.SetBounds(0, 0, 0, 0)
            PVT.TopLevel = True
            PVT.ShowDialog()


        Catch ex As Exception
            ' Any exception raised while setting up or showing the preview ends here, and it is
            ' always reported as a printer problem.
            MsgBox("Printer Error, Please Select available printer in 'Print Menu'", vbCritical, "Milabex Inspection Mapping System")
        Finally
            ' The dialog is created per click, so it is disposed on every path, including after an
            ' error.
            PVT.Dispose()
        End Try
    End Sub
    Private Sub CheckBox12_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBox40.CheckedChanged
        CommonAtt.PrintGrid = CheckBox40.Checked
    End Sub
    ''' <summary>
    ''' Switching to chosen plates rebuilds the list from scratch, with one entry per plate in row
    ''' order. CheckedChanged also fires when RadioButton7 becomes unchecked, so the list is rebuilt
    ''' then too. The entry text must stay in these formats, because CheckedListBox1_MouseUp splits
    ''' it on spaces to get the row and plate back. Example: row 2, plate 3 gives "Row: 2   Plate:
    ''' 3".
    ''' </summary>
    Private Sub RadioButton10_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles RadioButton7.CheckedChanged
        CommonAtt.AllPlates = False
        CheckedListBox3.Enabled = True
        CheckedListBox3.Items.Clear()
        Dim number_of_rows As Integer
        number_of_rows = TankData.Tank.Row.Length
        Dim r, p, counter As Integer
        counter = 0
        ' counter always equals the number of entries already added, so Insert at counter appends
        ' in row-then-plate order.
        For r = 0 To number_of_rows - 1
            For p = 0 To TankData.Tank.Row(r).Plates.Length - 1
                If (TankData.Tank.RowPlateNumbering = True) Then
                    CheckedListBox3.Items.Insert(counter, "Row: " & r + 1 & "   Plate: " & p + 1)
                ElseIf (TankData.Tank.RowPlateCUSTOMText = True) Then
                    CheckedListBox3.Items.Insert(counter, "ID: " & TankData.Tank.Row(r).Plates(p).CustomNumbering & "   ( Row: " & r + 1 & "   Plate: " & p + 1 & " )")
                Else
                    CheckedListBox3.Items.Insert(counter, "ID: " & RowPlateNumberingClass.RowPlateToNumber(r + 1, p + 1) & "   ( Row: " & r + 1 & "   Plate: " & p + 1 & " )")
                End If
                counter = counter + 1
            Next
        Next
    End Sub
    ''' <summary>
    ''' Selecting all plates disables the pick list but leaves its entries and CommonAtt.SP as they
    ''' were.
    ''' </summary>
    Private Sub RadioButton9_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles RadioButton8.CheckedChanged
        CheckedListBox3.Enabled = False
        CommonAtt.AllPlates = True
    End Sub
    Private Sub Button37_Click(sender As System.Object, e As System.EventArgs) Handles Button37.Click
        ' The reference-picture flag is forced off while printing and restored afterwards; the
        ' saved copy is needed for that restore.
        Dim Temp_Print_Reference_Points As Boolean = Common.CommonAtt.Show_Picture_references
        Try
            Common.CommonAtt.Show_Picture_references = False

            PT.DocTank.OriginAtMargins = True

            Common.CommonAtt.CompanyLogo = PictureBox14.Image
            PrintDialog1.Document = PT.DocTank
            PrintDialog1.ShowNetwork = True
            PrintDialog1.AllowSomePages = False
            If PrintDialog1.ShowDialog(Forms.FormParent) <> DialogResult.OK Then
                Exit Sub
            End If
            If Me.CheckBox4.Checked Then
                PT.DocTank.DefaultPageSettings.Landscape = False
            Else
                ' The 39-hundredths margins are reset only when there is no cover page. With a
                ' cover, whatever margins Printing.PageSettings already holds are applied below.
                Dim new_margins As Margins = New Drawing.Printing.Margins(39, 39, 39, 39)

                Printing.PageSettings.Margins = new_margins
                ' Uses the same orientation rule as the preview button, so the printed orientation
                ' matches the preview.
                If CommonAtt.PrintCompleteTank Or CommonAtt.PrintMaxTrack Or CommonAtt.PrintLayout Or CommonAtt.PrintSymbols Or CommonAtt.PrintTankIdentifyTopBottom Then
                    PT.DocTank.DefaultPageSettings.Landscape = True
                Else
                    If CheckBox21.Checked Or CheckBox22.Checked Then
                        PT.DocTank.DefaultPageSettings.Landscape = False
                    Else
                        PT.DocTank.DefaultPageSettings.Landscape = True
                    End If
                End If
            End If
            PT.DocTank.DefaultPageSettings.Margins = Printing.PageSettings.Margins
            PT.DocTank.OriginAtMargins = True
            ' The printer picked in PrintDialog1 is copied onto the tank document, which is what
            ' Print then uses.
            PT.DocTank.PrinterSettings.PrinterName = PrintDialog1.PrinterSettings.PrinterName
            ' Mono's preview leaves its own controller on the document; the printer's takes over again.
            PT.DocTank.PrintController = New StandardPrintController
            PT.DocTank.Print()
            ' This runs only after Print returns. Cancelling the dialog leaves
            ' Show_Picture_references False until FormClosing restores the value saved at load.
            Common.CommonAtt.Show_Picture_references = Temp_Print_Reference_Points
        Catch ex As Exception
            ' Restores the reference-picture flag when printing fails, because the normal restore
            ' after Print is skipped by the exception.
            Common.CommonAtt.Show_Picture_references = Temp_Print_Reference_Points
            MsgBox("Printer Error, Please Select available printer in 'Print Menu'", vbCritical, "Milabex Inspection Mapping System")
        End Try
    End Sub
    ''' <summary>
    ''' Opens page setup with orientation and margin editing locked, so only the paper and printer
    ''' can change. The Try covers only the setup; ShowDialog runs even if the setup failed, and its
    ''' result is not checked.
    ''' </summary>
    Private Sub Button39_Click(sender As System.Object, e As System.EventArgs) Handles Button39.Click
        Dim PageSetupDialog1 As New PageSetupDialog
        Try
            PageSetupDialog1.PageSettings = Printing.PageSettings
            PageSetupDialog1.AllowPrinter = True
            PageSetupDialog1.Document = PT.DocTank
            ' Presets landscape and 39-hundredths margins on the settings object the dialog edits.
            PageSetupDialog1.PageSettings.Landscape = True
            PageSetupDialog1.AllowOrientation = False
            PageSetupDialog1.AllowMargins = False
            PageSetupDialog1.ShowNetwork = True
            PageSetupDialog1.PageSettings.Margins.Bottom = 39
            PageSetupDialog1.PageSettings.Margins.Top = 39
            PageSetupDialog1.PageSettings.Margins.Left = 39
            PageSetupDialog1.PageSettings.Margins.Right = 39
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
        PageSetupDialog1.ShowDialog(Forms.FormParent)
        ' After the dialog, whether confirmed or cancelled, portrait is stored and the margins are
        ' forced back to 39. The result is kept as the shared Printing.PageSettings, together with
        ' the dialog's printer settings.
        PageSetupDialog1.PageSettings.Landscape = False
        Printing.PageSettings = PageSetupDialog1.PageSettings
        Printing.PageSettings.Margins.Bottom = 39
        Printing.PageSettings.Margins.Top = 39
        Printing.PageSettings.Margins.Left = 39
        Printing.PageSettings.Margins.Right = 39
        Printing.PageSettings.PrinterSettings = PageSetupDialog1.PrinterSettings
    End Sub
    Private Sub CheckBox9_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBox9.CheckedChanged
        CommonAtt.PrintCompleteTank = CheckBox9.Checked
    End Sub
    Private Sub CheckBox10_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBox10.CheckedChanged
        CommonAtt.PrintLayout = CheckBox10.Checked
    End Sub
    Private Sub CheckBox11_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBox11.CheckedChanged
        CommonAtt.PrintSymbols = CheckBox11.Checked
    End Sub
    ''' <summary>
    ''' Puts back the display flags saved in Form4_Load, so checkboxes changed only for the report
    ''' do not change the main view after closing.
    ''' </summary>
    Private Sub ReportGenerator_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        CommonAtt.Trackfill = TransparentSetting_Temp
        CommonAtt.Show_Picture_references = temp_Show_Picture_references
        CommonAtt.PlateToFront = temp_PlateToFront
        CommonAtt.HidePlateTracks = temp_HidePlateTracks
        CommonAtt.ShowBloatedDefects = temp_ShowBloatedDefects
        CommonAtt.DrawUTProveUps = temp_DrawUTProveUps
        CommonAtt.DrawPatchesOnTanks = temp_DrawPatchesOnTanks
        CommonAtt.ShowPatches = temp_ShowPatches
        CommonAtt.HideTransverse = temp_HideTransverseTracks

        ' Comes after the restore, so HidePlateTracks is always False after closing, whatever was
        ' saved at load.
        CommonAtt.HidePlateTracks = False


        ' Keeps the parent form's measurement radio buttons consistent with
        ' MeasurePatchPlateCentre: RadioButton34 when it is False, RadioButton35 when it is True.
        If CommonAtt.MeasurePatchPlateCentre = False Then

            Forms.FormParent.RadioButton34.Checked = True
            Forms.FormParent.RadioButton35.Checked = False


        Else
            Forms.FormParent.RadioButton34.Checked = False
            Forms.FormParent.RadioButton35.Checked = True

        End If
    End Sub
    Private Sub Form4_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ' These temp_ copies are read back in ReportGenerator_FormClosing; each flag saved here is
        ' restored there.
        temp_Show_Picture_references = CommonAtt.Show_Picture_references
        temp_PlateToFront = CommonAtt.PlateToFront
        temp_HidePlateTracks = CommonAtt.HidePlateTracks
        temp_ShowBloatedDefects = CommonAtt.ShowBloatedDefects
        temp_DrawUTProveUps = CommonAtt.DrawUTProveUps
        temp_DrawPatchesOnTanks = CommonAtt.DrawPatchesOnTanks
        temp_HideTransverseTracks = CommonAtt.HideTransverse
        temp_ShowPatches = CommonAtt.ShowPatches

        PictureBox14.SizeMode = PictureBoxSizeMode.StretchImage
        PictureBox14.Image = CommonAtt.CompanyLogo


        ' Setting these check boxes raises their CheckedChanged handlers, which write back into
        ' CommonAtt while the form loads.
        CheckBox16.Checked = CommonAtt.HideTransverse
        CheckBox15.Checked = CommonAtt.HidePlateTracks
        CheckBox17.Checked = CommonAtt.PlateToFront
        ' CheckBox18 shows the inverse of Trackfill; CheckBox18_CheckedChanged keeps that relation
        ' afterwards.
        CheckBox18.Checked = Not (CommonAtt.Trackfill)
        CheckBox30.Checked = CommonAtt.Show_Picture_references
        CheckBox31.Checked = CommonAtt.ShowBloatedDefects
        CheckBox32.Checked = CommonAtt.DrawUTProveUps
        ' The print flag for patches on the tank starts from the current drawing flag and can then
        ' be changed on its own through CheckBox23.
        CommonAtt.PrintPatchesOnTank = CommonAtt.DrawPatchesOnTanks
        CheckBox23.Checked = CommonAtt.PrintPatchesOnTank


        If CommonAtt.MeasurePatchPlateCentre = False Then
            RadioButton34.Checked = True
            RadioButton35.Checked = False
        Else
            RadioButton34.Checked = False
            RadioButton35.Checked = True

        End If
        ' Set last, so that CheckBox18_CheckedChanged does not toggle Trackfill while the boxes
        ' above are being filled.
        FinishedInitialisingForm = True
    End Sub
    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click
        setLogo()
    End Sub
    ''' <summary>
    ''' Lets the user choose a logo image and stores it as the form's picture, as
    ''' CommonAtt.CompanyLogo, and as a clone on the tank's ReportLogo. Cancelling leaves all three
    ''' unchanged.
    ''' </summary>
    Sub setLogo()
        OpenFileDialog1.Filter = "JPEG (*.jpg)|*.jpg|BMP (*.bmp)|*.bmp|All Files|*.*"
        OpenFileDialog1.ShowReadOnly = False
        OpenFileDialog1.CheckFileExists = True
        If OpenFileDialog1.ShowDialog(Me) <> DialogResult.OK Then
            Exit Sub
        End If

        ' Retrieve the image
        Dim strFileName As String
        strFileName = OpenFileDialog1.FileName
        Try
            ' CheckFileExists makes sure the file exists, so the catch below mainly covers files
            ' that Image.FromFile cannot read as an image.
            PictureBox14.Image = System.Drawing.Image.FromFile(strFileName)
            CommonAtt.CompanyLogo = PictureBox14.Image
            Dim temp As New TankData
            TankData.Tank.ReportLogo = CommonAtt.CompanyLogo.Clone
        Catch ex As Exception
            MsgBox("Picture format not valid")
        End Try

    End Sub
    ''' <summary>
    ''' GroupBox4 is enabled while any of the plate, plate defect list or vacuum plate boxes is
    ''' checked. CheckBox13 and CheckBox12 are usable only while plate pages are selected.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBox1.CheckedChanged
        CommonAtt.PrintPlates = CheckBox1.Checked
        If (CheckBox2.Checked Or CheckBox1.Checked Or CheckBox5.Checked) Then
            GroupBox4.Enabled = True
        Else
            GroupBox4.Enabled = False
        End If

        If (CheckBox1.Checked = True) Then
            CheckBox13.Enabled = True
            CheckBox12.Enabled = True
        Else
            CheckBox13.Enabled = False
            CheckBox12.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Handles both CheckBox2 and CheckBox42, but the flag is always taken from CheckBox42.
    ''' </summary>
    Private Sub CheckBox2_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBox2.CheckedChanged, CheckBox42.CheckedChanged
        CommonAtt.PrintPlateDefectList = CheckBox42.Checked
    End Sub
    Private Sub CheckBox6_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBox6.CheckedChanged
        CommonAtt.PrintMaxTrack = CheckBox6.Checked
    End Sub
    ''' <summary>
    ''' Close raises the Closing and FormClosing handlers, which restore flags, before the parent is
    ''' updated.
    ''' </summary>
    Private Sub Button2_Click(sender As System.Object, e As System.EventArgs) Handles Button2.Click
        Me.Close()
        Forms.FormParent.Update()

    End Sub
    Private Sub CheckBox3_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBox3.CheckedChanged
        CommonAtt.PrintTankIdentifyTopBottom = CheckBox3.Checked
    End Sub
    Private Sub CheckBox4_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBox4.CheckedChanged
        CommonAtt.PrintCover = CheckBox4.Checked
        ' Unchecking the cover sets the shared page settings to landscape; checking it leaves them
        ' unchanged here.
        If CheckBox4.Checked = False Then
            Printing.PageSettings.Landscape = True
        End If

    End Sub
    ''' <summary>
    ''' While LoadFlag is set, the minimum slider cannot pass the maximum. Example: with TrackBar2
    ''' at 60, dragging TrackBar1 to 75 snaps it back to 60 and the label shows "60 %". Without
    ''' LoadFlag the slider is held at 20.
    ''' </summary>
    Private Sub TrackBar1_Scroll(sender As Object, e As System.EventArgs) Handles TrackBar1.Scroll
        If CommonAtt.LoadFlag = True Then
            If TrackBar1.Value >= TrackBar2.Value Then
                TrackBar1.Value = TrackBar2.Value
            End If
            Label3.Text = TrackBar1.Value & " %"
        Else
            TrackBar1.Value = 20
        End If
    End Sub
    ''' <summary>
    ''' Mirror of TrackBar1_Scroll: the maximum cannot fall below the minimum, and without LoadFlag
    ''' it is held at 100.
    ''' </summary>
    Private Sub TrackBar2_Scroll(sender As Object, e As System.EventArgs) Handles TrackBar2.Scroll

        If CommonAtt.LoadFlag = True Then
            If TrackBar2.Value <= TrackBar1.Value Then
                TrackBar2.Value = TrackBar1.Value
            End If
            Label4.Text = TrackBar2.Value & " %"
        Else
            TrackBar2.Value = 100
        End If

    End Sub
    ''' <summary>
    ''' Thresholds are committed and pushed to the parent form only when the mouse button is
    ''' released, not on every scroll step.
    ''' </summary>
    Private Sub TrackBar1_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles TrackBar1.MouseUp
        CommonAtt.MinLossThreshold = TrackBar1.Value
        CommonAtt.MaxLossThreshold = TrackBar2.Value
        Forms.FormParent.MinScroll(TrackBar1.Value)
        Forms.FormParent.MaxScroll(TrackBar2.Value)
    End Sub
    Private Sub TrackBar2_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles TrackBar2.MouseUp
        CommonAtt.MinLossThreshold = TrackBar1.Value
        CommonAtt.MaxLossThreshold = TrackBar2.Value
        Forms.FormParent.MinScroll(TrackBar1.Value)
        Forms.FormParent.MaxScroll(TrackBar2.Value)
    End Sub
    ''' <summary>
    ''' Key release does the same commit, so keyboard changes to the slider also reach CommonAtt and
    ''' the parent form.
    ''' </summary>
    Private Sub TrackBar2_KeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles TrackBar2.KeyUp
        CommonAtt.MinLossThreshold = TrackBar1.Value
        CommonAtt.MaxLossThreshold = TrackBar2.Value
        Forms.FormParent.MinScroll(TrackBar1.Value)
        Forms.FormParent.MaxScroll(TrackBar2.Value)
    End Sub
    Private Sub TrackBar1_KeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles TrackBar1.KeyUp
        CommonAtt.MinLossThreshold = TrackBar1.Value
        CommonAtt.MaxLossThreshold = TrackBar2.Value
        Forms.FormParent.MinScroll(TrackBar1.Value)
        Forms.FormParent.MaxScroll(TrackBar2.Value)
    End Sub
    ''' <summary>
    ''' Handles CheckBox5 and CheckBox41. The GroupBox4 rule here tests CheckBox41 where
    ''' CheckBox1_CheckedChanged tests CheckBox5, and the vacuum plate flag comes from CheckBox41.
    ''' </summary>
    Private Sub CheckBox5_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBox5.CheckedChanged, CheckBox41.CheckedChanged
        If (CheckBox2.Checked Or CheckBox1.Checked Or CheckBox41.Checked) Then
            GroupBox4.Enabled = True
        Else
            GroupBox4.Enabled = False
        End If
        CommonAtt.PrintVacPlate = CheckBox41.Checked
    End Sub
    ''' <summary>
    ''' Rebuilds CommonAtt.SP from the checked entries. With nothing checked, ReDim to -1 gives an
    ''' empty array.
    ''' </summary>
    Private Sub CheckedListBox1_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles CheckedListBox3.MouseUp
        Try
            ReDim CommonAtt.SP(CheckedListBox3.CheckedItems.Count - 1)
            Dim items() As String
            For i = 0 To CheckedListBox3.CheckedItems.Count - 1
                Try
                    ' The entries use three spaces between parts, so splitting on single spaces
                    ' leaves empty strings. Indices are therefore counted from the end, which also
                    ' works when a custom ID itself contains spaces. Example: "Row: 2   Plate: 3"
                    ' splits into 6 parts; parts 1 and 5 hold 2 and 3. In the "ID: …   ( Row: 2
                    ' Plate: 3 )" form, the row and plate are 6th and 2nd from the end.
                    items = CStr(CheckedListBox3.CheckedItems(i)).Split(" "c)
                    If (TankData.Tank.RowPlateNumbering = True) Then
                        CommonAtt.SP(i).Row = CInt(items(items.Length - 5))
                        CommonAtt.SP(i).Plate = CInt(items(items.Length - 1))
                    ElseIf (TankData.Tank.RowPlateCUSTOMText = True) Then
                        CommonAtt.SP(i).Row = CInt(items(items.Length - 6))
                        CommonAtt.SP(i).Plate = CInt(items(items.Length - 2))
                    Else
                        CommonAtt.SP(i).Row = CInt(items(items.Length - 6))
                        CommonAtt.SP(i).Plate = CInt(items(items.Length - 2))
                    End If
                Catch ex As Exception

                End Try
            Next
            ' Builds a diagnostic text from the row and plate digits, then a line break, then the
            ' last index. Example: selections (2,3) and (1,4) show "2314" then "1". The
            ' subtraction is done before the concatenation.
            Dim txt As String
            txt = ""
            For i = 0 To CommonAtt.SP.Length - 1
                txt = txt & CommonAtt.SP(i).Row
                txt = txt & CommonAtt.SP(i).Plate
            Next
            Label5.Text = txt & Chr(13) & Chr(10) & CommonAtt.SP.Length - 1
        Catch ex As Exception
        End Try
    End Sub
    Private Sub CheckedListBox1_MouseUp1(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles CheckedListBox1.MouseUp
    End Sub
    Private Sub CheckedListBox1_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles CheckedListBox1.SelectedIndexChanged, CheckedListBox3.SelectedIndexChanged
    End Sub
    Private Sub PrintPreviewDialog1_Load(sender As System.Object, e As System.EventArgs) Handles PrintPreviewDialog1.Load

    End Sub
    Private Sub PrintPreviewDialog1_LostFocus(sender As Object, e As System.EventArgs) Handles PrintPreviewDialog1.LostFocus
    End Sub
    ''' <summary>
    ''' Runs the closing effect on this form, then repaints the parent; any error during that
    ''' repaint is ignored.
    ''' </summary>
    Private Sub ReportGenerator_Closing(sender As System.Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Dim close_form_effect As New Close_Form_effects

        close_form_effect.close_form(Me)


        Try
            Forms.FormParent.Refresh()
        Catch ex As Exception
        End Try
    End Sub
    Private Sub CheckBox7_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBox7.CheckedChanged
        ' Stores the CheckState value, which can be Unchecked, Checked or Indeterminate, rather
        ' than a plain Boolean.
        CommonAtt.Ignore_Threshold = CheckBox7.CheckState
    End Sub
    Private Sub RadioButton2_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles RadioButton2.CheckedChanged
        CheckedListBox2.Enabled = False
        CommonAtt.AllAnnulars = True
    End Sub
    ''' <summary>
    ''' Lists one entry per annular for manual selection, counting to Annular.r.Length - 2. Example:
    ''' a length of 5 gives "Annular: 1" through "Annular: 4". The text format is parsed back in
    ''' CheckedListBox2_MouseUp.
    ''' </summary>
    Private Sub RadioButton1_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles RadioButton1.CheckedChanged
        CommonAtt.AllAnnulars = False
        CheckedListBox2.Enabled = True
        CheckedListBox2.Items.Clear()
        Dim tst As New TankData
        Dim annulars, annular As Integer
        annulars = TankData.Tank.Annular.r.Length
        Dim counter As Integer
        counter = 0
        For annular = 0 To annulars - 2
            CheckedListBox2.Items.Insert(counter, "Annular: " & annular + 1)
            counter += 1
        Next
    End Sub
    Private Sub CheckBox8_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBox8.CheckedChanged
        CommonAtt.PrintAnnulars = CheckBox8.Checked
        If CheckBox8.Checked = True Then
            GroupBox6.Enabled = True
        Else
            GroupBox6.Enabled = False
        End If
    End Sub
    Private Sub CheckedListBox2_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles CheckedListBox2.SelectedIndexChanged
    End Sub
    Private Sub CheckedListBox2_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles CheckedListBox2.MouseUp
        Try
            ReDim CommonAtt.PrintableAnnulars(CheckedListBox2.CheckedItems.Count - 1)
            Dim items() As String
            For i = 0 To CheckedListBox2.CheckedItems.Count - 1
                ' "Annular: 3" splits into two parts, so items(1) is the one-based annular number
                ' stored in PrintableAnnulars.
                items = CStr(CheckedListBox2.CheckedItems(i)).Split(" "c)
                CommonAtt.PrintableAnnulars(i) = CInt(items(1))
            Next
        Catch ex As Exception
            ' Unlike the plate list, any parse failure here is shown to the user with the full
            ' exception text.
            MsgBox(ex.ToString)
        End Try
    End Sub
    Private Sub CheckBox13_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBox35.CheckedChanged
        ' One box drives three patch flags together, so the drawn, shown and printed states of
        ' patches stay equal.
        If CheckBox35.Checked Then
            CommonAtt.DrawPatchesOnTanks = True
            CommonAtt.ShowPatches = True
            CommonAtt.PrintPatchesOnTank = True
        Else
            CommonAtt.DrawPatchesOnTanks = False
            CommonAtt.ShowPatches = False
            CommonAtt.PrintPatchesOnTank = False
        End If
    End Sub
    Private Sub Button3_Click(sender As System.Object, e As System.EventArgs) Handles Button3.Click
        Dim patch_print As New ReportGenerator

        patch_print.PrintPatchData()


    End Sub
    ''' <summary>
    ''' The print dialog is bound to the tank document and the shared printer settings, but the
    ''' patch plate document is the one printed, and only when the user confirms.
    ''' </summary>
    Private Sub Button4_Click(sender As System.Object, e As System.EventArgs) Handles Button4.Click
        CommonAtt.CompanyLogo = PictureBox14.Image
        PrintDialog1.Document = PT.DocTank
        PrintDialog1.ShowNetwork = True
        PrintDialog1.AllowSomePages = False
        PrintDialog1.PrinterSettings = Printing.PageSettings.PrinterSettings
        If PrintDialog1.ShowDialog(Forms.FormParent) = DialogResult.OK Then
            PT.DocPatchPlate.Print()
        End If
    End Sub
    Private Sub CheckBox14_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBox14.CheckedChanged
        If CheckBox14.Checked = False Then
            CommonAtt.PrintPatchList = False
        Else
            CommonAtt.PrintPatchList = True
        End If
    End Sub
    Private Sub GroupBox2_Enter(sender As System.Object, e As System.EventArgs) Handles GroupBox2.Enter
    End Sub
    Private Sub GroupBox5_Enter(sender As System.Object, e As System.EventArgs) Handles GroupBox5.Enter
    End Sub
    ''' <summary>
    ''' Handles both CheckBox18 and CheckBox36 and flips Trackfill regardless of which box changed,
    ''' keeping CheckBox18 equal to Not Trackfill. Example: with Trackfill True, CheckBox18 becomes
    ''' checked and Trackfill becomes False. Does nothing until Form4_Load has finished.
    ''' </summary>
    Private Sub CheckBox18_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBox18.CheckedChanged, CheckBox36.CheckedChanged
        If FinishedInitialisingForm = True Then
            If CommonAtt.Trackfill = False Then
                CheckBox18.Checked = False
                CommonAtt.Trackfill = True
            Else
                CheckBox18.Checked = True
                CommonAtt.Trackfill = False
            End If
        End If
    End Sub
    Private Sub CheckBox19_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBox19.CheckedChanged
        CommonAtt.PrintNumberingSystem = CheckBox19.Checked
    End Sub
    Private Sub GroupBox3_Enter(sender As System.Object, e As System.EventArgs) Handles GroupBox3.Enter
    End Sub
    Private Sub GroupBox1_Enter(sender As System.Object, e As System.EventArgs) Handles GroupBox1.Enter
    End Sub
    Private Sub Button5_Click(sender As System.Object, e As System.EventArgs) Handles Button5.Click
        CommonAtt.CompanyLogo = PictureBox14.Image
        PrintDialog1.Document = PT.DocTank
        PrintDialog1.PrinterSettings = Printing.PageSettings.PrinterSettings
        PrintDialog1.ShowNetwork = True
        PrintDialog1.AllowSomePages = False
        If PrintDialog1.ShowDialog(Forms.FormParent) = DialogResult.OK Then
            PT.DocPlateWithDefectsList.Print()
        End If
    End Sub
    Private Sub Button6_Click(sender As System.Object, e As System.EventArgs) Handles Button6.Click
        Dim defects_print As New ReportGenerator

        defects_print.PrintPlateDefectData()
    End Sub
    Private Sub Label28_Click(sender As System.Object, e As System.EventArgs)
    End Sub
    ''' <summary>
    ''' Only the button that becomes checked changes ToInches, so the other button's unchecked event
    ''' leaves it alone.
    ''' </summary>
    Private Sub RadioButton3_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles RadioButton3.CheckedChanged
        If RadioButton3.Checked = True Then
            CommonAtt.ToInches = False
        End If
    End Sub
    Private Sub RadioButton4_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles RadioButton4.CheckedChanged
        If RadioButton4.Checked = True Then
            CommonAtt.ToInches = True
        End If
    End Sub
    Private Sub RadioButton5_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles RadioButton5.CheckedChanged
        ' Switches between a wide logo (ratio 3, 248 by 88) and a square logo (ratio 1, 88 by 88).
        ' The left positions keep both centred at x = 140: 16 + 124 and 96 + 44. This also runs
        ' when RadioButton5 is unchecked, which selects the square layout.
        If RadioButton5.Checked = True Then
            Printing.picture_ratio = 3
            PictureBox14.Width = 248
            PictureBox14.Height = 88
            PictureBox14.Left = 16
        Else
            Printing.picture_ratio = 1
            PictureBox14.Width = 88
            PictureBox14.Height = 88
            PictureBox14.Left = 96
        End If
    End Sub
    Private Sub RadioButton6_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles RadioButton6.CheckedChanged
    End Sub
    Private Sub Label22_Click(sender As System.Object, e As System.EventArgs) Handles Label22.Click, Label47.Click
    End Sub
    Private Sub Label23_Click(sender As System.Object, e As System.EventArgs) Handles Label23.Click, Label42.Click

    End Sub
    Private Sub CheckBox20_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBox20.CheckedChanged, CheckBox34.CheckedChanged
        ' Handles both boxes but reads only CheckBox34.
        CommonAtt.ShowPatchNumbers = CheckBox34.Checked
    End Sub
    Private Sub Label15_Click(sender As System.Object, e As System.EventArgs) Handles Label15.Click
    End Sub
    Private Sub CheckBox21_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBox21.CheckedChanged
        CommonAtt.PrintPlateList = CheckBox21.Checked
    End Sub
    Private Sub CheckBox22_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBox22.CheckedChanged
        CommonAtt.PrintPatchPlateList = CheckBox22.Checked
    End Sub
    Private Sub Label10_Click(sender As System.Object, e As System.EventArgs) Handles Label10.Click
    End Sub
    Private Sub CheckBox23_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBox23.CheckedChanged
        CommonAtt.PrintPatchesOnTank = CheckBox23.Checked
    End Sub
    Private Sub CheckBox15_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBox15.CheckedChanged, CheckBox39.CheckedChanged
        ' Handles CheckBox15 and CheckBox39; the flag always follows CheckBox39.
        CommonAtt.HidePlateTracks = CheckBox39.Checked
    End Sub
    Private Sub CheckBox16_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBox16.CheckedChanged, CheckBox38.CheckedChanged
        ' Handles CheckBox16 and CheckBox38; the flag always follows CheckBox38.
        CommonAtt.HideTransverse = CheckBox38.Checked
    End Sub
    Private Sub Label24_Click(sender As System.Object, e As System.EventArgs) Handles Label24.Click, Label43.Click
    End Sub
    Private Sub Label25_Click(sender As System.Object, e As System.EventArgs) Handles Label25.Click, Label46.Click
    End Sub
    Private Sub CheckBox17_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBox17.CheckedChanged, CheckBox37.CheckedChanged
        ' Handles CheckBox17 and CheckBox37; the flag always follows CheckBox37.
        CommonAtt.PlateToFront = CheckBox37.Checked
    End Sub
    Private Sub Label7_Click(sender As System.Object, e As System.EventArgs) Handles Label7.Click
    End Sub
    Private Sub CheckBox24_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBox24.CheckedChanged, CheckBox33.CheckedChanged
        ' Handles CheckBox24 and CheckBox33; the flag always follows CheckBox33.
        CommonAtt.OverlayAllDefectsOnTracksPrint = CheckBox33.Checked
    End Sub
End Class
