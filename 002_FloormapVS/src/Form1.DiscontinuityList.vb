' Handles the discontinuity (defect) list panel and its exports, plus activation menu items and a
' few small view controls of the main form. ShowList asks DefectRectangles for the blobs of the
' plate or annular now on the plate view and fills DataGridView1 with them. Each export path
' writes the plate view's selection into a DefectListExportSettings object. It then builds either
' a comma-separated string or a DataTable from the grid, keeping only rows whose loss lies within
' the thresholds and, for Top or Bottom, whose surface matches. The result is written as CSV,
' indented JSON or an Excel workbook. The shared SaveFileDialog1 and CommonAtt.ExportOptions carry
' state between these steps.
Imports System.Drawing.Drawing2D
Imports FloormapVS.Common
Imports System.Xml
Imports System.IO
Imports Gma.UsbHidNet
Imports Gma
Imports Microsoft.Office.Interop
Imports System.Data.OleDb
Imports System.Drawing.Printing
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Messaging
Imports System.IO.Ports

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shared by every export path; each path sets its Filter before showing it, and
    ''' ExportDefectList_CSV clears FileName first so no earlier name is offered.
    ''' </summary>
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog

    'Common Variables:


    Private Sub UnregisterThisSoftwareToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles UnregisterThisSoftwareToolStripMenuItem.Click
        ' Two Yes answers are needed in a row; No at either prompt leaves the activation and the
        ' licence files untouched.
        If MessageBox.Show("This operation will deactivate this software. " & vbCrLf & vbCrLf & "Are you sure you want to deactivate this software?", "Activation", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.Yes Then
            If MessageBox.Show("Are you sure?", "Activation", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.Yes Then

                ' The registry activation is removed first, then the licence file locations are
                ' taken from SerialNumberObject.
                Dim act = New Activated()
                act.DeleteRegistryActivation()
                Dim filesn = New SerialNumberObject
                Dim delpath = filesn.GetUserFolderLicenceDirectory

                DeleteFile(delpath)

                ' The older licence location is passed to DeleteFile as well, so neither of the
                ' two locations keeps a licence.
                delpath = filesn.GetOLDFolderLicenceDirectory
                DeleteFile(delpath)
            End If

        End If

    End Sub

    ''' <summary>
    ''' The read-only version's way to the full one: the Serial form writes the licence when the
    ''' key matches, and the activation check at the next start reads it. Cancel there ends the
    ''' program, as the form has it.
    ''' </summary>
    Private Sub ActivateThisSoftwareToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ActivateThisSoftwareToolStripMenuItem.Click
        ' Shown modally with this form as owner, so the main window waits until the Serial form
        ' closes.
        Dim SerialForm As New Serial
        SerialForm.ShowDialog(Me)
    End Sub

    Private Sub Button72_Click(sender As Object, e As EventArgs) Handles Button72.Click
        Panel65.Visible = False
    End Sub


    Private Sub Button73_Click(sender As Object, e As EventArgs)

    End Sub

    Private Sub PictureBox15_MouseEnter(sender As Object, e As EventArgs) Handles PictureBox15.MouseEnter
        ' InPictureBox records 15 for this picture box after the cursor is hidden.
        Cursor_Hide()
        InPictureBox = 15
    End Sub


    Private Sub Button73_Click_1(sender As Object, e As EventArgs) Handles Button73.Click
        ' Resets the overlay comparison offset to zero on both axes, then refreshes the labels
        ' that show it.
        CompareOffset.X = 0
        CompareOffset.Y = 0
        UpdateOffsetLabels()
    End Sub


    Private Sub TrackBar24_Scroll(sender As Object, e As EventArgs) Handles TrackBar24.Scroll

        ' CompareBox keeps the raw track bar value; only the label shows it converted by
        ' Measure_Display and followed by the unit text.
        CompareBox = TrackBar24.Value
        Label196.Text = Measure_Display(CompareBox).ToString + " " + CommonAtt.UnitTxt
        UpdateOffsetLabels()
    End Sub

    Private Sub Label195_Click(sender As Object, e As EventArgs) Handles Label195.Click

    End Sub

    Private Sub Timer_MouseHover_Tick(sender As Object, e As EventArgs) Handles Timer_MouseHover.Tick


    End Sub

    ''' <summary>
    ''' True finds the blobs of the plate or annular on the plate view, fills the discontinuity list
    ''' (DataGridView1) with them and shows its panel; False hides the panel.
    ''' </summary>
    Public Sub ShowList(ByVal Show As Boolean)
        ' The blobs are found again on every show, so the list always matches the plate or annular
        ' selected at that moment.
        If Show Then
            Dim DR As New DefectRectangles
            If CommonAtt.DrawAnnularPlate Then
                ' In annular mode only the annular index is used; row and plate are ignored.
                DR.GetDefectBlobs_Single_Annular(CommonAtt.AnnularIndex)
            Else
                ' PlateCoor holds one-based row and plate numbers, so 1 is taken off each to give
                ' the zero-based indices DefectRectangles expects.
                DR.GetDefectBlobs_Single_Plate(PlateCoor.Row - 1, PlateCoor.Plate - 1)
            End If
            DR.CreateList(DataGridView1, CommonAtt.DrawAnnularPlate)
            ' Brought to the front before it becomes visible, so the list is not drawn behind
            ' other panels.
            Panel_DefectList.BringToFront()
        End If
        ' Visibility is set last, so both showing and hiding go through this single line.
        Panel_DefectList.Visible = Show
    End Sub

    Private Sub Button70_Click(sender As Object, e As EventArgs) Handles Button70.Click
        ' Toggles the list: a hidden panel is filled and shown, a visible one is hidden.
        ShowList(Not Panel_DefectList.Visible)
    End Sub

    ''' <summary>
    ''' Draw Blobs: finds the blobs of every plate and annular again and redraws the view.
    ''' </summary>
    Private Sub Button68_Click(sender As Object, e As EventArgs) Handles Button68.Click
        Dim DR As New DefectRectangles
        DR.GetDefectBlobs_All_Plates_and_Annulars(False)
        ' Redraws after detection so the view reflects the blobs just found.
        DrawPlate_or_Annular()
    End Sub

    ''' <summary>
    ''' Draw Blobs current plate: shows in PictureBox3 the detection image of the plate or annular on
    ''' the plate view, each blob outlined in red.
    ''' </summary>
    Private Sub Button69_Click(sender As Object, e As EventArgs) Handles Button69.Click
        Dim DR As New DefectRectangles
        If CommonAtt.DrawAnnularPlate Then
            DR.GetDefectBlobs_Annular(CommonAtt.AnnularIndex, True)
        Else
            DR.GetDefectBlobs_Plate(PlateCoor.Row - 1, PlateCoor.Plate - 1, True)
        End If
    End Sub

    Private Sub Button_Export_List_Click(sender As Object, e As EventArgs) Handles Button_Export_List.Click

        ' The three export buttons differ only in the ExportType they pass. The mode follows
        ' whether an annular or a plate is on the view, and these writes stay in the shared
        ' CommonAtt.ExportOptions after the export.
        If CommonAtt.DrawAnnularPlate = True Then
            CommonAtt.ExportOptions.WhatToExport = DefectListExportSettings.ExportMode.SingleAnnular
        Else
            CommonAtt.ExportOptions.WhatToExport = DefectListExportSettings.ExportMode.SinglePlate
        End If

        'Export Location:
        CommonAtt.ExportOptions.SurfaceDefectsToShow = Common.SurfaceType.Both

        ' Setting SurfaceDefectsToShow to Both skips the surface filter in the builders. The
        ' shared options object itself is passed, so ExportDefectList_CSV writes the current
        ' selection into it.
        ExportDefectList_CSV(Me.DataGridView1, ExportType.CSV, CommonAtt.ExportOptions)

    End Sub

    Private Sub Button_Export_Excel_Click(sender As Object, e As EventArgs) Handles Button_Export_Excel.Click

        If CommonAtt.DrawAnnularPlate = True Then
            CommonAtt.ExportOptions.WhatToExport = DefectListExportSettings.ExportMode.SingleAnnular
        Else
            CommonAtt.ExportOptions.WhatToExport = DefectListExportSettings.ExportMode.SinglePlate
        End If

        'Export Location:
        CommonAtt.ExportOptions.SurfaceDefectsToShow = Common.SurfaceType.Both

        ExportDefectList_CSV(Me.DataGridView1, ExportType.Excel, CommonAtt.ExportOptions)

    End Sub

    Private Sub Button_Export_JSON_Click(sender As Object, e As EventArgs) Handles Button_Export_JSON.Click

        If CommonAtt.DrawAnnularPlate = True Then
            CommonAtt.ExportOptions.WhatToExport = DefectListExportSettings.ExportMode.SingleAnnular
        Else
            CommonAtt.ExportOptions.WhatToExport = DefectListExportSettings.ExportMode.SinglePlate
        End If

        'Export Location:
        CommonAtt.ExportOptions.SurfaceDefectsToShow = Common.SurfaceType.Both

        ExportDefectList_CSV(Me.DataGridView1, ExportType.JSON, CommonAtt.ExportOptions)

    End Sub

    Private Sub DiscontinuityListExportAllToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DiscontinuityListExportAllToolStripMenuItem.Click
        ' Only offered once data is loaded; the plate view is redrawn after the modal export
        ' dialog closes.
        If CommonAtt.LoadFlag = True Then
            My.Forms.DefectListExport.StartPosition = FormStartPosition.CenterParent
            My.Forms.DefectListExport.ShowDialog()
            DrawPlateUpdate()
        End If
    End Sub

    Public Function CreateCSVFromDataGridView(ByRef DataGrid As DataGridView, ByRef Settings As DefectListExportSettings) As String

        '===== CREATING COLUMN HEADERS =====

        Dim OutputString As String = String.Empty

        'DEPENDING ON MODE, IMPORTING ROW AND PLATE, OR AN ANNULAR NUMBER.
        If Settings.WhatToExport = DefectListExportSettings.ExportMode.SingleAnnular Then
            'EXPORTING ANNULAR DATA
            OutputString = OutputString & "Annular" & ","
        Else
            'EXPORTING PLATE DATA
            If TankData.Tank.RowPlateCUSTOMText = True Then
                ' With custom text numbering a single Plate column carries the custom string, so
                ' the header has one identifier field.
                OutputString = OutputString & "Plate" & ","
            ElseIf TankData.Tank.RowPlateNumbering = True Then
                OutputString = OutputString & "Row" & ","
                OutputString = OutputString & "Plate" & ","
            Else
                OutputString = OutputString & "Plate" & ","
            End If
        End If

        'LOOPING THROUGH USER DEFINED COLUMNS IN CONFIG XML FILE.
        For i As Integer = 0 To DataGrid.Columns.Count - 2
            Dim column = DataGrid.Columns(i)
            OutputString = OutputString & column.HeaderText & ","
        Next

        'ADDING COLUMNS SHOWING MIN AND MAX DEFECT.
        OutputString = OutputString & "Min Threshold" & ","
        OutputString = OutputString & "Max Threshold"

        OutputString = OutputString & vbCrLf

        '===== CREATING DATA LINES =====

        Dim MaxLossColumn As Integer = 8
        ' Columns are found by position: column 8 holds the maximum loss used for the threshold
        ' test, and column 7 holds the surface text.
        Dim SurfaceColumn As Integer = 7

        'COPYING DATA FROM DATA GRID TO SPREADSHEET:
        For Each DGrow As DataGridViewRow In DataGrid.Rows

            'ENSURING DATA HAS BEEN DECLARED, AND THAT DEFECT IS WITHIN RANGE.
            If DGrow.Cells(MaxLossColumn).Value Is Nothing = False Then
                ' Both limits are inclusive. With MinThreshold 20 and MaxThreshold 80, a loss of
                ' 80 is kept and 81 is dropped.
                If DGrow.Cells(MaxLossColumn).Value < Settings.MinThreshold Or DGrow.Cells(MaxLossColumn).Value > Settings.MaxThreshold Then Continue For

                'CHECKING IF DEFECT SHOULD BE INCLUDED BASED ON SURFACE VIEW.
                If Settings.SurfaceDefectsToShow = SurfaceType.Bottom Or Settings.SurfaceDefectsToShow = SurfaceType.Top Then

                    Dim SurfaceIE As Object
                    ' The setting's enum name is compared with the text in the surface column, and
                    ' a row with any other surface text is left out.
                    SurfaceIE = System.Enum.Parse(GetType(SurfaceType), Settings.SurfaceDefectsToShow).ToString
                    If Not CStr(DGrow.Cells(SurfaceColumn).Value) = SurfaceIE Then
                        Continue For
                    End If
                End If

                'DEPENDING ON MODE, IMPORTING ROW AND PLATE, OR ANNULAR NUMBER.
                If Settings.WhatToExport = DefectListExportSettings.ExportMode.SingleAnnular Then

                    'EXPORTING ANNULAR DATA
                    OutputString = OutputString & (Settings.SelectedAnnular + 1).ToString() & ","

                Else
                    'EXPORTING PLATE DATA
                    If TankData.Tank.RowPlateCUSTOMText = True Then
                        'WRITING THE CUSTOM STRING ASSIGNED TO THE PLATE.
                        OutputString = OutputString & TankData.Tank.Row(CommonAtt.ExportOptions.SelectedRow).Plates(CommonAtt.ExportOptions.SelectedPlate).CustomNumbering.ToString.Replace(",", ";") & ","
                    ElseIf TankData.Tank.RowPlateNumbering = True Then
                        ' The selection indices are zero-based, so 1 is added to show the same row
                        ' and plate numbers as the view.
                        OutputString = OutputString & (CommonAtt.ExportOptions.SelectedRow + 1).ToString() & ","
                        OutputString = OutputString & (CommonAtt.ExportOptions.SelectedPlate + 1).ToString() & ","
                    Else
                        ' RowPlateToNumber takes one-based row and plate numbers. Commas in its
                        ' result are replaced with semicolons so the field cannot split the CSV
                        ' line.
                        OutputString = OutputString & RowPlateNumberingClass.RowPlateToNumber((CommonAtt.ExportOptions.SelectedRow + 1), (CommonAtt.ExportOptions.SelectedPlate + 1)).ToString.Replace(",", ";") & ","
                    End If
                End If

                'LOOPING THROUGH COLUMNS THAT WERE DISPLAYED IN XML.
                For i As Integer = 0 To DataGrid.Columns.Count - 2

                    ' Every data line gets the same identifier, because the whole grid belongs to
                    ' the one plate or annular selected.
                    Try
                        Dim DGCell As DataGridViewCell = DGrow.Cells(i)

                        'ONLY EXPORTING IF DEFECT EXIST IN COLUMN
                        If DGCell.FormattedValue <> "" Then
                            ' Commas inside values become semicolons for the same reason. An empty
                            ' formatted value still writes a bare comma, so the later fields keep
                            ' their columns.
                            OutputString = OutputString & DGCell.Value.ToString.Replace(",", ";") & ","
                        Else
                            OutputString = OutputString & ","
                        End If
                    Catch ex As Exception

                    End Try
                Next

                ' The thresholds used for the filter are repeated on each line, so the file
                ' records which range it holds.
                OutputString = OutputString & Settings.MinThreshold & ","
                OutputString = OutputString & Settings.MaxThreshold & ","

                OutputString = OutputString & vbCrLf

            End If
        Next

        Return OutputString
    End Function

    ''' <summary>
    ''' Builds the same columns and applies the same filters as CreateCSVFromDataGridView, but
    ''' returns a DataTable for the JSON and Excel exports.
    ''' </summary>
    Public Function CreateDataTableFromDataGridView(ByRef DataGrid As DataGridView, ByRef Settings As DefectListExportSettings) As DataTable

        Dim OutputDataTable As New DataTable("DefectList")

        If Settings.WhatToExport = DefectListExportSettings.ExportMode.SingleAnnular Then
            OutputDataTable.Columns.Add("Annular")
        Else
            If TankData.Tank.RowPlateCUSTOMText = True Then
                OutputDataTable.Columns.Add("Plate")
            ElseIf TankData.Tank.RowPlateNumbering = True Then
                OutputDataTable.Columns.Add("Row")
                OutputDataTable.Columns.Add("Plate")
            Else
                OutputDataTable.Columns.Add("Plate")
            End If
        End If

        'ADDING COLUMNS IN DATA GRID TO DATA TABLE AND JSON
        For i As Integer = 0 To DataGrid.Columns.Count - 2
            OutputDataTable.Columns.Add(DataGrid.Columns(i).HeaderText)
        Next

        'ADDING MIN AND MAX THRESHOLD TO JSON TABLE:
        OutputDataTable.Columns.Add("Min Threshold")
        OutputDataTable.Columns.Add("Max Threshold")

        Dim MaxLossColumn As Integer = 8
        Dim SurfaceColumn As Integer = 7

        'COPYING DATA FROM DATA GRID TO DATA TABLE
        For Each DGrow As DataGridViewRow In DataGrid.Rows

            'ENSURING DATA HAS BEEN DECLARED, AND THAT DEFECT IS WITHIN RANGE.
            If DGrow.Cells(MaxLossColumn).Value Is Nothing = False Then
                If DGrow.Cells(MaxLossColumn).Value < Settings.MinThreshold Or DGrow.Cells(MaxLossColumn).Value > Settings.MaxThreshold Then Continue For

                'CHECKING IF DEFECT SHOULD BE INCLUDED BASED ON SURFACE VIEW.
                If Settings.SurfaceDefectsToShow = SurfaceType.Bottom Or Settings.SurfaceDefectsToShow = SurfaceType.Top Then

                    ' Here the cell value is compared directly with the enum name of the setting;
                    ' the result is the same Top or Bottom test as in the CSV builder.
                    If DGrow.Cells(SurfaceColumn).Value <> Settings.SurfaceDefectsToShow.ToString Then
                        Continue For
                    End If
                End If

                ' VB array bounds are inclusive, so this gives Count + 1 elements, which is room
                ' for the grid fields plus the two thresholds. The resize below adds the
                ' identifier fields.
                Dim newRow(DataGrid.Columns.Count - 2 + 2) As Object
                Dim ColumnNumber As Integer = 0

                If Settings.WhatToExport = DefectListExportSettings.ExportMode.SingleAnnular Then
                    'EXPORTING ANNULAR DATA
                    newRow(0) = (Settings.SelectedAnnular + 1).ToString
                    ColumnNumber = 1
                    ' With a 10-column grid the array grows from 11 to 12 elements: index 0 is the
                    ' annular, 1 to 9 hold the grid fields, 10 the minimum and 11 the maximum.
                    Array.Resize(newRow, newRow.Count + ColumnNumber)
                ElseIf TankData.Tank.RowPlateCUSTOMText = True Then
                    'WRITING THE CUSTOM STRING ASSIGNED TO THE PLATE.
                    newRow(0) = TankData.Tank.Row(CommonAtt.ExportOptions.SelectedRow).Plates(CommonAtt.ExportOptions.SelectedPlate).CustomNumbering
                    ColumnNumber = 1
                    Array.Resize(newRow, newRow.Count + ColumnNumber)
                ElseIf TankData.Tank.RowPlateNumbering = True Then
                    newRow(0) = (CommonAtt.ExportOptions.SelectedRow + 1)
                    newRow(1) = (CommonAtt.ExportOptions.SelectedPlate + 1)
                    ColumnNumber = 2
                    ' Two identifier fields here. With a 10-column grid the array grows to 13
                    ' elements, matching the 2 + 9 + 2 table columns.
                    Array.Resize(newRow, newRow.Count + ColumnNumber)
                Else
                    newRow(0) = RowPlateNumberingClass.RowPlateToNumber((CommonAtt.ExportOptions.SelectedRow + 1), (CommonAtt.ExportOptions.SelectedPlate + 1)).ToString
                    ColumnNumber = 1
                    Array.Resize(newRow, newRow.Count + ColumnNumber)

                End If

                'LOOPING THROUGH COLUMNS THAT WERE DISPLAYED IN XML.
                For i As Integer = 0 To DataGrid.Columns.Count - 2
                    ' Grid fields are shifted right by the number of identifier fields written
                    ' above.
                    newRow(i + ColumnNumber) = DGrow.Cells(i).Value
                Next

                'ADDING MIN AND MAX THRESHOLD TO JSON TABLE:
                newRow(newRow.Length - 2) = Settings.MinThreshold
                newRow(newRow.Length - 1) = Settings.MaxThreshold

                ' Rows.Add with an object array fills the table columns in order, so the array
                ' layout must match the column order built above.
                OutputDataTable.Rows.Add(newRow)

            End If
        Next

        Return OutputDataTable

    End Function

    ''' <summary>
    ''' Handles all three formats despite its name. CSV and JSON build their text before asking for
    ''' a file, while Excel asks for the file first and builds the workbook afterwards.
    ''' </summary>
    Private Sub ExportDefectList_CSV(ByRef DataGrid As DataGridView, ByVal OutputType As ExportType, ByVal DLES As DefectListExportSettings)
        Try

            Dim OutputString As String = String.Empty

            SaveFileDialog1.FileName = ""
            ' The identifier columns name the plate or annular on the plate view.
            DLES.SelectedAnnular = CommonAtt.AnnularIndex
            ' PlateCoor is one-based, and the settings keep zero-based indices.
            DLES.SelectedRow = PlateCoor.Row - 1
            DLES.SelectedPlate = PlateCoor.Plate - 1

            Select Case OutputType

                Case ExportType.CSV
                    'CREATING OUTPUT STRING
                    OutputString = CreateCSVFromDataGridView(DataGrid, DLES)

                    'SAVING STRING OF DATA TO FILE:
                    SaveFileDialog1.Filter = "CSV Files *.csv|*.csv"
                    SaveStringOfDefectList(OutputString)


                Case ExportType.JSON
                    'CREATING DATA TABLE WITH DATA
                    Dim DTable As DataTable = CreateDataTableFromDataGridView(DataGrid, DLES)

                    'JSON OPTIONS:
                    Dim JSONformatting As Newtonsoft.Json.Formatting
                    ' Json.NET writes a DataTable as an array with one object per row, keyed by
                    ' column name. Indented formatting puts each field on its own line.
                    JSONformatting = Newtonsoft.Json.Formatting.Indented

                    'CREATING OUTPUT STRING
                    OutputString = Newtonsoft.Json.JsonConvert.SerializeObject(DTable, JSONformatting)

                    'SAVING STRING OF DATA TO FILE:
                    SaveFileDialog1.Filter = "JSON Files *.json|*.json"
                    SaveStringOfDefectList(OutputString)

                Case ExportType.Excel

                    ' Checked before the save dialog, so where Excel can't be created the user is
                    ' never asked for a file name.
                    Try
                        ' A throwaway Excel instance is created through COM and quit at once, only
                        ' to learn whether Excel can be started.
                        CreateObject("Excel.Application").Quit()
                    Catch
                        MessageBox.Show("Microsoft Excel needs to be installed to export data to Excel format.", "Excel Unavailable", MessageBoxButtons.OK)
                        Exit Sub
                    End Try

                    SaveFileDialog1.Filter = "Excel Files *.xlsx|*.xlsx"
                    ' Cancel in the dialog ends the Excel export with nothing written.
                    If SaveFileDialog1.ShowDialog(Forms.FormParent) = Windows.Forms.DialogResult.OK Then

                        Windows.Forms.Cursor.Current = Cursors.WaitCursor

                        Dim IFrm As New InformationForm
                        Dim xlApp As Excel.Application = Nothing
                        Try
                            ' The wait form is shown before the slow COM work starts.
                            ExportInformationDialog(IFrm)

                            'CREATING DATA TABLE WITH DATA
                            Dim DTable As DataTable = CreateDataTableFromDataGridView(DataGrid, DLES)

                            'Copy the DataTable to an Excel spreadsheet.
                            xlApp = New Excel.Application

                            Dim xlWkBk As Excel.Workbook
                            xlWkBk = xlApp.Workbooks.Add()

                            Dim xlWkSht As Excel.Worksheet
                            xlWkSht = xlWkBk.ActiveSheet

                            Dim i As Integer = 0
                            Dim j As Integer = 0

                            For Each col As DataColumn In DTable.Columns
                                i += 1
                                ' Row 1 of the sheet receives the column names in table order.
                                xlApp.Cells(1, i) = col.ColumnName
                            Next

                            ' row by row...
                            For Each row As DataRow In DTable.Rows
                                j += 1

                                ' ... set each Excel cell in the row to the
                                ' DataColumn value.
                                i = 0
                                For Each col As DataColumn In DTable.Columns
                                    i += 1
                                    ' j counts data rows from 1, so the first data row goes to
                                    ' sheet row 2, below the header.
                                    xlApp.Cells(j + 1, i) = row(col.ColumnName)
                                Next
                            Next

                            'AUTOFIT ON COLUMNS SO THAT DATE VALUES OF LONGER LENGTH SHOW UP PROPERLY
                            xlWkSht.Columns.AutoFit()

                            SaveFileDialog1.Filter = "Excel Files *.xlsx|*.xlsx"
                            Dim fn = SaveFileDialog1.FileName
                            ' An existing file is deleted first so SaveAs does not stop to ask
                            ' about overwriting it.
                            If System.IO.File.Exists(fn) Then
                                System.IO.File.Delete(fn)
                            End If
                            xlWkBk.SaveAs(fn)
                            xlWkBk.Close()
                            xlApp.Quit()
                        Catch ex As Exception
                            If xlApp IsNot Nothing Then
                                Try
                                    ' Alerts are turned off so Excel quits without asking to save
                                    ' the unsaved workbook.
                                    xlApp.DisplayAlerts = False
                                    xlApp.Quit()
                                Catch
                                End Try
                            End If
                            Windows.Forms.Cursor.Current = Cursors.Default
                            MessageBox.Show("Cannot write Excel file.  Please check that the file is not open with another program.", "File write error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        End Try

                        ' Runs after both success and failure, so the cursor is restored and the
                        ' wait form is closed either way.
                        Windows.Forms.Cursor.Current = Cursors.Default

                        IFrm.Close()

                    End If


            End Select
        Catch ex As Exception
            Windows.Forms.Cursor.Current = Cursors.Default
            ' Catches failures outside the inner handlers, such as in the CSV or JSON building,
            ' and reports the exception text.
            MessageBox.Show("Cannot export the defect list." & vbCrLf & ex.Message, "Export error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try

    End Sub

    Private Sub ExportInformationDialog(ByRef IFrm As InformationForm)
        IFrm.Text = "Exporting..."
        IFrm.Label1.Text = "Please wait: Exporting Data"
        IFrm.ShowInTaskbar = False
        IFrm.TopMost = True
        ' Shown without a modal loop, so the export continues while the form stays on top.
        IFrm.Show()
        ' The label is painted now, because the UI thread stays busy with the export until it
        ' finishes.
        IFrm.Label1.Update()

    End Sub

    Private Sub SaveStringOfDefectList(ByRef OutputData As String)
        ' Cancel writes nothing. OK writes the whole string, replacing any existing file of that
        ' name.
        If SaveFileDialog1.ShowDialog(Forms.FormParent) = Windows.Forms.DialogResult.OK Then
            Windows.Forms.Cursor.Current = Cursors.WaitCursor

            Dim IFrm As New InformationForm
            Try
                ExportInformationDialog(IFrm)
                File.WriteAllText(SaveFileDialog1.FileName, OutputData)
            Catch ex As Exception
                Windows.Forms.Cursor.Current = Cursors.Default
                MessageBox.Show("Cannot write to file.  Please check that the file is not open with another program.", "File write error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
            ' Restored after both the success and the error path.
            Windows.Forms.Cursor.Current = Cursors.Default
            IFrm.Close()
        End If
    End Sub

    Public Structure Cell
        Public Row As Integer
        Public Plate As Integer
        Public Track As String
        Public MaxLoss As Integer
    End Structure

    Public Enum MouseType As Integer
        DefaultCursor = 0
        Cross = 1
    End Enum

    Enum UTChangeType As Integer
        Delete = 0
        MarkAsValidated = 1
        MarkAsUnvalidated = 2
        Hide = 3
    End Enum

    ''' <summary>
    ''' Read and shown by TrackBar24_Scroll, which stores the slider value here.
    ''' </summary>
    Private CompareBox As Integer 'Used to define square for overlay comparison.

    Public Structure PlateDefectInfo
        Public NumberOfDefects As Integer
        Public MaxDefect As Integer
        Public MinDefect As Integer
        Public X As Integer
        Public Y As Integer
    End Structure

    Public Enum DrawType As Integer
        DrawTank = 0
        DrawTankComparison = 1
    End Enum

    ''' <summary>
    ''' Chooses the branch taken in ExportDefectList_CSV.
    ''' </summary>
    Public Enum ExportType As Integer
        CSV = 0
        JSON = 1
        Excel = 2
    End Enum

    Private Sub OptionsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OptionsToolStripMenuItem.Click

    End Sub

End Class

Public Class MyDataGrid
    Inherits DataGrid

    Public Sub New()
        ' VertScrollBar is a protected member of DataGrid, and the bar is made visible as soon as
        ' the grid is created.
        Me.VertScrollBar.Visible = True
    End Sub

    Dim CAPTIONHEIGHT As Integer = 21
    Dim BORDERWIDTH As Integer = 2

End Class
