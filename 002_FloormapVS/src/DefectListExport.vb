''' <summary>
''' Lets the user choose which tank plates to export defect lists for, a surface filter, a
''' size-percentage range and an output format, then writes one CSV, Excel or JSON file per plate.
''' The choice of plates is every plate and annular, all inner plates, all annulars, or a single
''' plate or annular. Button_OK_Click asks for a destination and runs ExportProcess on a separate
''' thread, polling the Form1 progress fields that UpdateProgress writes into a Progress dialog
''' until that thread ends. ExportProcess walks the plates with a cloned DefectListExportSettings
''' and hands each one to ExportSinglePlate or ExportSingleAnnular. Those build the defect list in
''' an offscreen DataGridView and pass it to ExportDefectList_OnePlate to be written, and folder
''' exports may afterwards be merged into one combined CSV.
''' </summary>
Public Class DefectListExport

#Region "Variables"
    ''' <summary>
    ''' Settings edited by the radio-button and trackbar handlers and read by ExportProcess and
    ''' Button_OK_Click; the export branches work on clones of it, so per-plate selections never
    ''' change this copy.
    ''' </summary>
    Private DLES As New DefectListExportSettings
    Public CurrentDefectID As Integer = -1
#End Region


    ''' <summary>
    ''' Win32 system-menu calls used only by DisableCloseButton; Auto picks the ANSI or Unicode
    ''' entry point for the platform.
    ''' </summary>
    Private Declare Auto Function GetSystemMenu Lib "user32.dll" (ByVal hWnd As IntPtr, ByVal bRevert As Int32) As IntPtr
    Private Declare Auto Function GetMenuItemCount Lib "user32.dll" Alias "GetMenuItemCount" (ByVal hMenu As IntPtr) As Int32
    Private Declare Function DrawMenuBar Lib "user32.dll" (ByVal hwnd As IntPtr) As Boolean
    ''' <summary>
    ''' MF_BYPOSITION makes RemoveMenu treat nPosition as a zero-based index rather than a command
    ''' ID.
    ''' </summary>
    Const MF_BYPOSITION = &H400
    Const MF_REMOVE = &H1000
    Private Declare Auto Function RemoveMenu Lib "user32.dll" (ByVal hMenu As IntPtr, ByVal nPosition As Int32, ByVal wFlags As Int32) As Int32

    Private Sub Button_Cancel_Click(sender As Object, e As EventArgs) Handles Button_Cancel.Click
        Close()
    End Sub

    Private Sub ComboBox_SurfaceOrigin_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox_SurfaceOrigin.SelectedIndexChanged

    End Sub

#Region "Export"
    ''' <summary>
    ''' Publishes progress through shared Form1 fields that the polling loop in Button_OK_Click
    ''' copies into the Progress dialog. ProgressRatio is a fraction, so with 12 plates the first
    ''' call sets ProgVal to 100 * 1/12, about 8.3. ProgressCounter is bumped afterwards so the next
    ''' call reports the next plate.
    ''' </summary>
    Private Sub UpdateProgress(ByVal FileName As String, ByVal ProgressRatio As Double, ByRef ProgressCounter As Integer)
        Form1.UpperLabel = ""
        Form1.LowerLabel = FileName
        Form1.ProgVal = 100 * ProgressRatio
        ProgressCounter += 1
    End Sub

    ''' <summary>
    ''' Chooses the base file name from the tank's numbering mode: the custom text with commas
    ''' stripped, the row/plate form where RowIndex 1 and PlateIndex 4 give "R2P5", or otherwise "P"
    ''' before the number RowPlateToNumber returns for the 1-based pair. Indices arrive zero-based
    ''' and are shifted by one here.
    ''' </summary>
    Private Function GetPlateName(ByRef RowIndex As Integer, ByRef PlateIndex As Integer) As String
        Dim FileName As String = ""
        ' Get export filename of plate
        If TankData.Tank.RowPlateCUSTOMText Then
            FileName = TankData.Tank.Row(RowIndex).Plates(PlateIndex).CustomNumbering.ToString.Replace(",", "")
        ElseIf TankData.Tank.RowPlateNumbering Then
            FileName = "R" + (RowIndex + 1).ToString + "P" + (PlateIndex + 1).ToString
        Else
            FileName = "P" + RowPlateNumberingClass.RowPlateToNumber(RowIndex + 1, PlateIndex + 1).ToString.Replace(",", "")
        End If
        Return FileName
    End Function

    ''' <summary>
    ''' Runs on the worker thread started by Button_OK_Click. Filename is the dialog path, used as a
    ''' folder name in the three multi-file modes and as a file path in the two single modes. Each
    ''' branch that exports closes the form when it is done.
    ''' </summary>
    Private Sub ExportProcess(ByVal Filename As String)
        DLES.MinThreshold = TrackBar8.Value        ' Holders of Min and Max % size of relevant defect 
        DLES.MaxThreshold = TrackBar7.Value

        Dim FileNameAddress As String

        ' The combo items are enum values, so CStr yields the member name and Enum.Parse turns it
        ' back into the value.
        Dim SurfaceSelected As Common.SurfaceType = [Enum].Parse(GetType(Common.SurfaceType), CStr(ComboBox_SurfaceOrigin.SelectedItem))
        DLES.SurfaceDefectsToShow = SurfaceSelected

        DLES.ExportFormat = [Enum].Parse(GetType(Form1.ExportType), CStr(ComboBox_DataFormat.SelectedItem))
        Dim ExportString As String = ""
        ' Extension appended to every output file; it follows the chosen format, not anything the
        ' user typed.
        Select Case DLES.ExportFormat
            Case Form1.ExportType.CSV
                ExportString = ".csv"
            Case Form1.ExportType.Excel
                ExportString = ".xlsx"
            Case Form1.ExportType.JSON
                ExportString = ".json"
        End Select

        Form1.ProgVal = 0
        ' These totals feed the progress ratio; CurrentProcess starts at 1, so the first file
        ' already shows a non-zero fraction.
        Dim NoOfInnerPlates As Integer = Forms.FormParent.TotalNumberOfPlates
        Dim NoOfAnnularPlates As Integer = TankData.Tank.Annular.NoOfPlates
        Dim TotalNoOfplates = NoOfInnerPlates + NoOfAnnularPlates
        Dim CurrentProcess = 1

#Region "All Plates and Annulars"
        If DLES.WhatToExport = DefectListExportSettings.ExportMode.Everything Then
            Try
                ' The target folder is wiped and recreated so files from an earlier run are not
                ' mixed in; a failed delete is ignored and the export writes into the folder as it
                ' stands.
                If System.IO.Directory.Exists(Filename) Then
                    System.IO.Directory.Delete(Filename, True)
                End If
            Catch ex As Exception

            End Try
            System.IO.Directory.CreateDirectory(Filename)
            Dim FolderName = Filename + "\"
            ' One clone serves every plate, only its row and plate indices changing on each
            ' iteration.
            Dim PlateSettings As DefectListExportSettings = DLES.Clone
            PlateSettings.WhatToExport = DefectListExportSettings.ExportMode.SinglePlate
            For RowIndex As Integer = 0 To TankData.Tank.Row.Length - 1
                For PlateIndex As Integer = 0 To TankData.Tank.Row(RowIndex).Plates.Length - 1
                    PlateSettings.SelectedRow = RowIndex
                    PlateSettings.SelectedPlate = PlateIndex
                    FileNameAddress = FolderName + GetPlateName(RowIndex, PlateIndex) + ExportString
                    Dim BonusNumber = 1
                    ' When a name is already taken, for example by duplicate custom numbers, a
                    ' counter goes before the extension: "R2P5.csv" becomes "R2P51.csv", then
                    ' "R2P52.csv", until a free name is found.
                    While System.IO.File.Exists(FileNameAddress)
                        FileNameAddress = FolderName + GetPlateName(RowIndex, PlateIndex) + BonusNumber.ToString + ExportString
                        BonusNumber += 1
                    End While
                    UpdateProgress(FileNameAddress, CurrentProcess / TotalNoOfplates, CurrentProcess)
                    ExportSinglePlate(PlateSettings, FileNameAddress)
                Next
            Next
            ' Annulars follow the inner plates and count toward the same TotalNoOfplates, but they
            ' are only exported when IsPlateAbove is set, and their names "A1", "A2" and so on get
            ' no collision counter.
            If TankData.Tank.Annular.IsPlateAbove Then
                PlateSettings.WhatToExport = DefectListExportSettings.ExportMode.SingleAnnular
                For AnnularIndex As Integer = 0 To TankData.Tank.Annular.NoOfPlates - 1
                    PlateSettings.SelectedAnnular = AnnularIndex
                    FileNameAddress = FolderName + "A" + (AnnularIndex + 1).ToString + ExportString
                    UpdateProgress(FileNameAddress, CurrentProcess / TotalNoOfplates, CurrentProcess)
                    ExportSingleAnnular(PlateSettings, FileNameAddress)
                Next
            End If

            Close()
            ' Opening a folder path with Process.Start shows it in the file explorer. Where none can
            ' be started (Mono throws Win32Exception) the folder just stays closed: an exception on
            ' this export thread would end the program before Button_OK_Click merges the files.
            Try
                Process.Start(Filename)
            Catch ex As System.ComponentModel.Win32Exception
            End Try
#End Region

#Region "All Plates Only"
        ElseIf DLES.WhatToExport = DefectListExportSettings.ExportMode.AllPlates Then
            Try
                If System.IO.Directory.Exists(Filename) Then
                    System.IO.Directory.Delete(Filename, True)
                End If
            Catch ex As Exception

            End Try
            System.IO.Directory.CreateDirectory(Filename)
            Dim FolderName = Filename + "\"
            Dim PlateSettings As DefectListExportSettings = DLES.Clone
            PlateSettings.WhatToExport = DefectListExportSettings.ExportMode.SinglePlate
            For RowIndex As Integer = 0 To TankData.Tank.Row.Length - 1
                For PlateIndex As Integer = 0 To TankData.Tank.Row(RowIndex).Plates.Length - 1
                    PlateSettings.SelectedRow = RowIndex
                    PlateSettings.SelectedPlate = PlateIndex
                    FileNameAddress = FolderName + GetPlateName(RowIndex, PlateIndex) + ExportString
                    Dim BonusNumber = 1
                    While System.IO.File.Exists(FileNameAddress)
                        FileNameAddress = FolderName + GetPlateName(RowIndex, PlateIndex) + BonusNumber.ToString + ExportString
                        BonusNumber += 1
                    End While
                    ' Progress in this mode is measured against inner plates only.
                    UpdateProgress(FileNameAddress, CurrentProcess / NoOfInnerPlates, CurrentProcess)
                    ExportSinglePlate(PlateSettings, FileNameAddress)
                Next
            Next
            Close()
            Try
                Process.Start(Filename)
            Catch ex As System.ComponentModel.Win32Exception
            End Try
#End Region

#Region "Single Plates Only"
        ElseIf DLES.WhatToExport = DefectListExportSettings.ExportMode.SinglePlate Then
            Dim PlateSettings As DefectListExportSettings = DLES.Clone
            PlateSettings.WhatToExport = DefectListExportSettings.ExportMode.SinglePlate
            ' The chosen name keeps its folder and base name, but its extension is replaced by the
            ' one for the format, so "out.txt" with JSON becomes "out.json".
            FileNameAddress = IO.Path.GetDirectoryName(Filename) + "\" + IO.Path.GetFileNameWithoutExtension(Filename) + ExportString
            ' A single file goes straight to 100 percent.
            UpdateProgress(FileNameAddress, 1, 1)
            Try
                ' The combos show 1-based numbers, so one is subtracted to get the array indices;
                ' an ArgumentException from here or from the export is ignored and the form still
                ' closes.
                PlateSettings.SelectedRow = Convert.ToInt32(ComboBox1.Text) - 1
                PlateSettings.SelectedPlate = Convert.ToInt32(ComboBox2.Text) - 1
                ExportSinglePlate(PlateSettings, FileNameAddress)
            Catch ex1 As System.ArgumentException
            End Try

            Close()
#End Region

#Region "Annulars Only"
        Else
            ' With IsPlateAbove false neither annular mode exports anything and the form stays
            ' open.
            If TankData.Tank.Annular.IsPlateAbove Then
                If DLES.WhatToExport = DefectListExportSettings.ExportMode.AllAnnulars Then
                    Dim AnnularSettings As DefectListExportSettings = DLES.Clone
                    AnnularSettings.WhatToExport = DefectListExportSettings.ExportMode.SingleAnnular
                    Try
                        If System.IO.Directory.Exists(Filename) Then
                            System.IO.Directory.Delete(Filename, True)
                        End If
                    Catch ex As Exception
                    End Try
                    System.IO.Directory.CreateDirectory(Filename)
                    Dim FolderName = Filename + "\"
                    For AnnularIndex As Integer = 0 To TankData.Tank.Annular.NoOfPlates - 1
                        AnnularSettings.SelectedAnnular = AnnularIndex
                        FileNameAddress = FolderName + "A" + (AnnularIndex + 1).ToString + ExportString
                        UpdateProgress(FileNameAddress, CurrentProcess / NoOfAnnularPlates, CurrentProcess)
                        ExportSingleAnnular(AnnularSettings, FileNameAddress)
                    Next
                    Close()
                    Try
                        Process.Start(Filename)
                    Catch ex As System.ComponentModel.Win32Exception
                    End Try
                ElseIf DLES.WhatToExport = DefectListExportSettings.ExportMode.SingleAnnular Then
                    Dim AnnularSettings As DefectListExportSettings = DLES.Clone
                    AnnularSettings.WhatToExport = DefectListExportSettings.ExportMode.SingleAnnular
                    FileNameAddress = IO.Path.GetDirectoryName(Filename) + "\" + IO.Path.GetFileNameWithoutExtension(Filename) + ExportString
                    UpdateProgress(FileNameAddress, 1, 1)
                    Try
                        ' ComboBox3 numbers annulars from 1, hence the minus one.
                        AnnularSettings.SelectedAnnular = Convert.ToInt32(ComboBox3.Text) - 1
                        ExportSingleAnnular(AnnularSettings, FileNameAddress)
                    Catch ex2 As System.ArgumentException

                    End Try
                    Close()
                End If
            End If
        End If


#End Region

    End Sub
#End Region


    Sub New()

        ' This call is required by the designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Strips the last two entries of the window's system menu by position. The last one goes first
    ''' so that menuItemCount - 2 is still a valid index when it is removed: with five items,
    ''' positions 4 and then 3 are removed. DrawMenuBar then repaints the frame.
    ''' </summary>
    Sub DisableCloseButton(ByVal hwnd As IntPtr)

        Dim hMenu As IntPtr
        Dim menuItemCount As Integer

        ' A bRevert of 0 returns the window's own copy of the menu, which can be edited.
        hMenu = GetSystemMenu(hwnd, 0)

        If Not hMenu.Equals(IntPtr.Zero) Then
            menuItemCount = GetMenuItemCount(hMenu)

            If menuItemCount > 0 Then
                RemoveMenu(hMenu, menuItemCount - 1, MF_BYPOSITION Or MF_REMOVE)
                RemoveMenu(hMenu, menuItemCount - 2, MF_BYPOSITION Or MF_REMOVE)

                DrawMenuBar(hwnd)
            End If
        End If

    End Sub


    ''' <summary>
    ''' Checks that Excel is available, asks for a destination, then runs ExportProcess on a worker
    ''' thread. This UI thread stays responsive by pumping messages in a polling loop, and
    ''' afterwards it may merge the folder's CSVs into one file.
    ''' </summary>
    Private Sub Button_OK_Click(sender As Object, e As EventArgs) Handles Button_OK.Click
        Dim SaveFileX As Windows.Forms.SaveFileDialog

        DLES.ExportFormat = [Enum].Parse(GetType(Form1.ExportType), CStr(ComboBox_DataFormat.SelectedItem))
        If DLES.ExportFormat = Form1.ExportType.Excel Then
            ' Checks that Excel can be created before any file or thread is started.
            Try
                ' The test instance is quit at once, since only whether it can be created matters.
                CreateObject("Excel.Application").Quit()
            Catch
                MessageBox.Show("Microsoft Excel needs to be installed to export data to Excel format.", "Excel Unavailable", MessageBoxButtons.OK)
                Exit Sub
            End Try
        End If

        SaveFileX = New SaveFileDialog

        If DLES.WhatToExport = DefectListExportSettings.ExportMode.Everything Or
                DLES.WhatToExport = DefectListExportSettings.ExportMode.AllPlates Or
                DLES.WhatToExport = DefectListExportSettings.ExportMode.AllAnnulars Then
            ' The folder modes clear the filter, so the name the user types is taken as it is and
            ' later used as a folder by ExportProcess.
            SaveFileX.Filter = ""
            If MessageBox.Show("A folder will be created containing an exported file for each plate." +
                                   vbCrLf + vbCrLf +
                                   "In the next window, navigate to the location you would like to save and enter " +
                                   "the name of the folder into the 'File name' text box." + vbCrLf + vbCrLf +
                                  "This folder will contain the exported files and will open in the file explorer when the export " +
                                   "is completed.", "Export plates to folder", MessageBoxButtons.OKCancel) = Windows.Forms.DialogResult.Cancel Then
                Exit Sub
            End If
        Else
            ' Single-file modes restrict the dialog to the chosen format's extension, with CSV as
            ' the fallback.
            Select Case DLES.ExportFormat
                Case Form1.ExportType.CSV
                    SaveFileX.Filter = "CSV *.csv|*.csv"
                Case Form1.ExportType.Excel
                    SaveFileX.Filter = "Excel *.xlsx|*.xlsx"
                Case Form1.ExportType.JSON
                    SaveFileX.Filter = "JSON *.json|*.json"
                Case Else
                    SaveFileX.Filter = "CSV *.csv|*.csv"
            End Select
        End If
        If SaveFileX.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' The lambda captures the dialog, so FileName is read on the worker thread when
            ' ExportProcess starts.
            Dim DefList As New System.Threading.Thread(Sub() ExportProcess(SaveFileX.FileName))
            DefList.Priority = Threading.ThreadPriority.Highest
            DefList.Start()

            ' The dialog is owned by this form, so it stays in front of it while the loop runs.
            Dim ProgressBarDialog As New Progress
            ProgressBarDialog.Owner = Me
            ProgressBarDialog.Show()

            Dim Timer As New Timer
            Timer.Start()

            'Start a loop which will end when DefList.IsAlive = false - meaning the thread has finished
            While DefList.IsAlive

                'Change the progressbar value and label text to track the progress
                ProgressBarDialog.ProgressBar1.Value = Form1.ProgVal
                ' Every UpdateProgress call sets UpperLabel to an empty string, so Label1 is
                ' cleared while Label2 shows the current file.
                ProgressBarDialog.Label1.Text = Form1.UpperLabel
                ProgressBarDialog.Label2.Text = Form1.LowerLabel
                ' DoEvents keeps the dialog painted and the window responsive; the 20 ms sleep
                ' limits polling to about 50 updates a second.
                Application.DoEvents()
                System.Threading.Thread.Sleep(20)
            End While
            Timer.Stop()

            ProgressBarDialog.Close()
            Me.Refresh()

#Region "Add All Defects Characterizations to Combined CSV"
            ' Merging runs only for folder exports and only acts on CSV. The flag may still be set
            ' from the checkbox after another format has been chosen, and the Excel and JSON cases
            ' do nothing.
            If Common.CommonAtt.ExportAllDefectsToSingleCSVFile AndAlso (DLES.WhatToExport = DefectListExportSettings.ExportMode.Everything Or
                DLES.WhatToExport = DefectListExportSettings.ExportMode.AllPlates Or
                DLES.WhatToExport = DefectListExportSettings.ExportMode.AllAnnulars) Then
                ' Only if exporting as CSV
                Select Case DLES.ExportFormat
                    Case Form1.ExportType.CSV
                        Dim FolderPath As String = SaveFileX.FileName
                        ' The file list is taken before the combined file is created, so
                        ' 1_All_Tank.csv is not read into itself.
                        Dim files As String() = IO.Directory.GetFiles(FolderPath, "*.csv")
                        Dim AllFiles As IO.StreamWriter = IO.File.CreateText(IO.Path.Combine(FolderPath, "1_All_Tank.csv"))
                        ' The header line is copied from the first file only, and the first line
                        ' of every file is then skipped. A file with a header and 3 rows plus one
                        ' with a header and 2 rows give 1 header and 5 rows.
                        Dim AddHeader As Boolean = True
                        For Each File As String In files
                            Dim tempLines As String() = IO.File.ReadAllLines(File)
                            Dim skipFirstRow As Integer = 1
                            Dim i As Integer = 0
                            For Each Line As String In tempLines
                                If AddHeader And i = 0 Then
                                    AllFiles.WriteLine(Line)
                                    AddHeader = False
                                End If
                                If i >= skipFirstRow Then
                                    AllFiles.WriteLine(Line)
                                End If
                                i += 1
                            Next
                        Next
                        AllFiles.Close()
                    Case Form1.ExportType.Excel

                    Case Form1.ExportType.JSON

                End Select
            End If

#End Region

        End If
    End Sub

    ''' <summary>
    ''' Exports one inner plate. ExportOptions, PlateCoor and FormParent.CurrentDefectID are pointed
    ''' at this plate before the defect list is built. PlateCoor is 1-based while Settings holds
    ''' zero-based indices, and PlateCoor's previous row and plate are put back after the file is
    ''' written.
    ''' </summary>
    Private Sub ExportSinglePlate(ByRef Settings As DefectListExportSettings, ByVal OutputFileName As String)

        ' Global variables to perform the export
        Common.CommonAtt.ExportOptions.SelectedRow = Settings.SelectedRow
        Common.CommonAtt.ExportOptions.SelectedPlate = Settings.SelectedPlate

        ' The first variable holds the previous row and the second the previous plate; each is
        ' restored to the same field it came from.
        Dim StorePlateNumber = SinglePlateStruct.PlateCoor.Row
        Dim StoreRowNumber = SinglePlateStruct.PlateCoor.Plate

        SinglePlateStruct.PlateCoor.Row = Settings.SelectedRow + 1
        SinglePlateStruct.PlateCoor.Plate = Settings.SelectedPlate + 1
        Settings.WhatToExport = DefectListExportSettings.ExportMode.SinglePlate
        Forms.FormParent.CurrentDefectID = -1

        ' Perform calculations
        Dim DR As New DefectRectangles
        DR.GetDefectBlobs_Single_Plate(Settings.SelectedRow, Settings.SelectedPlate)
        ' A grid that is never placed on a form receives the rows CreateList builds, and
        ' ExportDefectList_OnePlate converts that grid into the file.
        Dim Grid As New System.Windows.Forms.DataGridView
        Grid.Width = 100
        Grid.Height = 100
        Grid.Left = 0
        Grid.Top = 0
        ' False is passed to CreateList here, whereas the annular export passes True.
        Dim Graphics As Boolean = False
        DR.CreateList(Grid, Graphics)
        ExportDefectList_OnePlate(OutputFileName, Grid, Settings)
        SinglePlateStruct.PlateCoor.Row = StorePlateNumber
        SinglePlateStruct.PlateCoor.Plate = StoreRowNumber
    End Sub

    ''' <summary>
    ''' Writes the grid in the format chosen in Settings. CSV text comes from
    ''' FormParent.CreateCSVFromDataGridView, while JSON and Excel both go through a DataTable from
    ''' CreateDataTableFromDataGridView. Any exception is swallowed by the outer Try, so one failing
    ''' plate does not halt a folder export.
    ''' </summary>
    Private Sub ExportDefectList_OnePlate(ByVal OutputFileName As String, ByRef DataGrid As System.Windows.Forms.DataGridView, ByRef Settings As DefectListExportSettings)

        Try

            Dim outputFile As String = String.Empty

            Select Case Settings.ExportFormat
                Case Form1.ExportType.CSV
                    outputFile = Forms.FormParent.CreateCSVFromDataGridView(DataGrid, Settings)
                    IO.File.WriteAllText(OutputFileName, outputFile)

                Case Form1.ExportType.JSON
                    Dim Tabl As DataTable
                    Tabl = Forms.FormParent.CreateDataTableFromDataGridView(DataGrid, Settings)
                    ' Newtonsoft serializes the DataTable as an array of row objects, and Indented
                    ' formatting spreads them over several lines.
                    Dim frm As Newtonsoft.Json.Formatting = Newtonsoft.Json.Formatting.Indented
                    outputFile = Newtonsoft.Json.JsonConvert.SerializeObject(Tabl, frm)
                    IO.File.WriteAllText(OutputFileName, outputFile)

                Case Form1.ExportType.Excel

                    Dim DataTabl As DataTable
                    DataTabl = Forms.FormParent.CreateDataTableFromDataGridView(DataGrid, Settings)
                    Dim excel As New Microsoft.Office.Interop.Excel.Application
                    Dim workbook As Microsoft.Office.Interop.Excel.Workbook = excel.Workbooks.Add()
                    Dim worksheet As Microsoft.Office.Interop.Excel.Worksheet = workbook.ActiveSheet
                    ' Excel cells are 1-based. Column names fill row 1 and DataTable row n goes to
                    ' sheet row n + 1, so the first data row lands in row 2.
                    Dim iColumn As Int32 = 0
                    Dim iRow As Int32 = 0

                    For Each col As DataColumn In DataTabl.Columns
                        iColumn += 1
                        ' Application.Cells addresses the active sheet, the same one held in
                        ' worksheet.
                        excel.Cells(1, iColumn) = col.ColumnName
                    Next

                    For Each row As DataRow In DataTabl.Rows
                        iRow += 1
                        iColumn = 0
                        For Each col As DataColumn In DataTabl.Columns
                            iColumn += 1
                            excel.Cells(iRow + 1, iColumn) = row(col.ColumnName)
                        Next
                    Next

                    worksheet.Columns.AutoFit()

                    Try
                        ' An existing file is deleted first so SaveAs does not stop on an
                        ' overwrite prompt; if the file is open elsewhere, the delete or the save
                        ' throws and the catch reports it.
                        If IO.File.Exists(OutputFileName) Then
                            IO.File.Delete(OutputFileName)
                        End If
                        workbook.SaveAs(OutputFileName)
                        workbook.Close()
                        excel.Quit()
                    Catch ex As Exception
                        MessageBox.Show("Cannot write Excel file.  Please check that the file is not open with another program.", "File write error", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        ' Alerts are turned off before quitting so Excel does not prompt to save
                        ' the unsaved workbook.
                        excel.DisplayAlerts = False
                        excel.Quit()
                    End Try


            End Select
        Catch ex As Exception

        End Try



    End Sub

    ''' <summary>
    ''' Exports one annular plate the same way as ExportSinglePlate, first pointing
    ''' ExportOptions.SelectedAnnular and CommonAtt.AnnularIndex at it.
    ''' </summary>
    Private Sub ExportSingleAnnular(ByRef Settings As DefectListExportSettings, ByVal OutputFileName As String)
        Common.CommonAtt.ExportOptions.SelectedAnnular = Settings.SelectedAnnular

        Settings.WhatToExport = DefectListExportSettings.ExportMode.SingleAnnular
        Common.CommonAtt.AnnularIndex = Settings.SelectedAnnular

        'Quantity calculations
        Forms.FormParent.CurrentDefectID = -1
        Dim Blob As New DefectRectangles
        Blob.GetDefectBlobs_Single_Annular(Settings.SelectedAnnular)
        Dim Grid As New System.Windows.Forms.DataGridView
        Grid.Width = 100
        Grid.Height = 100
        Grid.Left = 0
        Grid.Top = 0
        ' DrawAnnularPlate is saved and put back around CreateList, which is called with True
        ' here.
        Dim DrawAnnularPlateOld As Integer = Common.CommonAtt.DrawAnnularPlate
        Blob.CreateList(Grid, True)
        Common.CommonAtt.DrawAnnularPlate = DrawAnnularPlateOld
        ExportDefectList_OnePlate(OutputFileName, Grid, Settings)

    End Sub

    ''' <summary>
    ''' Lists the rows as 1-based numbers, selects the first and fills the plate combo for it.
    ''' </summary>
    Sub FillRowCombo()
        ComboBox1.Items.Clear()
        Dim tank As New TankData

        For i As Integer = 0 To TankData.Tank.Row.Length - 1
            ComboBox1.Items.Add(i + 1)
        Next

        ComboBox1.Text = ComboBox1.Items(0)
        FillPlateCombo(ComboBox1.Items(0))
    End Sub

    ''' <summary>
    ''' Annular choices come from TankData.Annular_tracks rather than Tank.Annular; if reading them
    ''' throws, for example when the array is Nothing, the combo is left empty.
    ''' </summary>
    Sub FillAnnularCombo()
        ComboBox3.Items.Clear()
        Try 'wrapped in try caused when no annulars exist
            Dim NumberOfAnnularTracks As Integer = TankData.Annular_tracks.Annular.Length
            If NumberOfAnnularTracks > 0 Then
                For I As Integer = 0 To NumberOfAnnularTracks - 1
                    ComboBox3.Items.Add(I + 1)
                Next
                ComboBox3.Text = ComboBox3.Items(0)
            End If
        Catch exU As Exception
            ComboBox3.Items.Clear()
            ComboBox3.Text = ""
        End Try
    End Sub

    ''' <summary>
    ''' Row is the 1-based number shown in ComboBox1, hence Row - 1 as the array index; the first
    ''' plate is preselected.
    ''' </summary>
    Sub FillPlateCombo(ByVal Row As Integer)
        Dim tank As New TankData
        ComboBox2.Items.Clear()
        For i As Integer = 0 To TankData.Tank.Row(Row - 1).Plates.Length - 1
            ComboBox2.Items.Add(i + 1)
        Next

        ComboBox2.Text = ComboBox2.Items(0)
    End Sub
    ''' <summary>
    ''' Fills the format and surface combos with enum values so that ExportProcess can parse their
    ''' text back. Checking RadioButton5 or RadioButton1 here runs their CheckedChanged handlers,
    ''' which set DLES.WhatToExport.
    ''' </summary>
    Private Sub DefectListExport_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ComboBox_DataFormat.Items.Clear()
        ComboBox_DataFormat.Items.Add(Form1.ExportType.CSV)
        ComboBox_DataFormat.Items.Add(Form1.ExportType.Excel)
        ComboBox_DataFormat.Items.Add(Form1.ExportType.JSON)

        ComboBox_SurfaceOrigin.Items.Clear()
        ComboBox_SurfaceOrigin.Items.Add(Common.SurfaceType.Both)
        ComboBox_SurfaceOrigin.Items.Add(Common.SurfaceType.Bottom)
        ComboBox_SurfaceOrigin.Items.Add(Common.SurfaceType.Top)

        ComboBox_DataFormat.SelectedItem = Form1.ExportType.CSV
        ComboBox_DataFormat.Text = Form1.ExportType.CSV.ToString
        ComboBox_SurfaceOrigin.SelectedItem = Common.SurfaceType.Both
        ComboBox_SurfaceOrigin.Text = Common.SurfaceType.Both.ToString
        DLES.SurfaceDefectsToShow = Common.SurfaceType.Both

        ' With annulars present the default is a full export, and CheckAnnularsAvailable may then
        ' fall back to all inner plates.
        If TankData.Tank.Annular.NoOfPlates > 0 Then
            RadioButton5.Checked = True
            RadioButton5.Enabled = True
            RadioButton3.Enabled = True
            RadioButton4.Enabled = True
            CheckAnnularsAvailable()
            Panel2.Enabled = False
            Panel1.Enabled = False

        Else
            RadioButton3.Enabled = False
            RadioButton4.Enabled = False
            Panel1.Enabled = False
            Panel2.Enabled = False
            RadioButton5.Enabled = False
            RadioButton1.Checked = True
            Dim md As DialogResult
            ' Cancelling this notice leaves the row and plate combos unfilled and the format at
            ' its earlier selection.
            md = MessageBox.Show("No annulars available, only inner plate export options available", "Discontinuity list Export Options", MessageBoxButtons.OKCancel, MessageBoxIcon.Information)
            If md = Windows.Forms.DialogResult.Cancel Then
                Exit Sub
            End If
        End If


        FillRowCombo()

        ' Given the order the items were added, index 1 is Excel. This replaces the CSV selection
        ' made above and runs ComboBox_DataFormat_SelectedIndexChanged, which disables the
        ' single-CSV checkbox.
        ComboBox_DataFormat.SelectedIndex = 1

    End Sub

    ''' <summary>
    ''' Disables every annular option and falls back to all inner plates when annulars are not above
    ''' the plates or no annular tracks exist. The Nothing check comes before the Length check, so
    ''' Length is never read on Nothing.
    ''' </summary>
    Private Sub CheckAnnularsAvailable()
        If TankData.Tank.Annular.IsPlateAbove = False Then
            RadioButton3.Enabled = False
            RadioButton4.Enabled = False
            RadioButton5.Enabled = False
            RadioButton1.Checked = True

        End If
        If TankData.Annular_tracks.Annular Is Nothing Then
            RadioButton3.Enabled = False
            RadioButton4.Enabled = False
            RadioButton5.Enabled = False
            RadioButton1.Checked = True
            Exit Sub

        End If
        If TankData.Annular_tracks.Annular.Length < 1 Then
            RadioButton3.Enabled = False
            RadioButton4.Enabled = False
            RadioButton5.Enabled = False
            RadioButton1.Checked = True
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Only the single-plate mode enables Panel1; Panel2 is enabled only by the single-annular
    ''' mode.
    ''' </summary>
    Private Sub RadioButton2_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton2.CheckedChanged
        Panel1.Enabled = True
        Panel2.Enabled = False
        DLES.WhatToExport = DefectListExportSettings.ExportMode.SinglePlate
    End Sub

    Private Sub RadioButton1_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton1.CheckedChanged
        Panel1.Enabled = False
        Panel2.Enabled = False
        DLES.WhatToExport = DefectListExportSettings.ExportMode.AllPlates
    End Sub

    Private Sub RadioButton3_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton3.CheckedChanged
        Panel1.Enabled = False
        Panel2.Enabled = False
        DLES.WhatToExport = DefectListExportSettings.ExportMode.AllAnnulars
    End Sub

    Private Sub RadioButton4_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton4.CheckedChanged
        Panel1.Enabled = False
        Panel2.Enabled = True
        DLES.WhatToExport = DefectListExportSettings.ExportMode.SingleAnnular
        FillAnnularCombo()
    End Sub

    ''' <summary>
    ''' Keeps the minimum at or below the maximum: with TrackBar7 at 60, dragging to 75 snaps
    ''' TrackBar8 back to 60 and the label shows 60 %. When LoadFlag is not set, the bar is reset to
    ''' 20 and the label is left unchanged.
    ''' </summary>
    Sub MinScroll(ByVal Value As Integer)
        'Minimum Threshold Trackbar scroll method used to prevent the trackbars crossing over one another

        If Common.CommonAtt.LoadFlag = True Then

            If Value >= TrackBar7.Value Then 'Max Threshold Value used to prevent overlap
                Value = TrackBar7.Value 'If threshold value is reached use threshold value
                TrackBar8.Value = Value
            End If

            Dim minString As String = "Minimum Threshold Value: " & Value & " %"
            Label44.Text = minString

        Else
            TrackBar8.Value = 20 'Set default min value

        End If
    End Sub

    ''' <summary>
    ''' Mirror of MinScroll: a maximum dragged to or below the minimum is set equal to it, and
    ''' without LoadFlag the bar returns to 100.
    ''' </summary>
    Sub MaxScroll(ByVal Value As Integer)

        If Common.CommonAtt.LoadFlag = True Then
            If Value <= TrackBar8.Value Then 'Min Threshold Value used to prevent overlap
                Value = TrackBar8.Value   'If threshold value is reached use threshold value
                TrackBar7.Value = Value
            End If

            Dim maxString As String = "Maximum Threshold Value: " & Value & " %"
            Label43.Text = maxString
        Else
            TrackBar7.Value = 100 'Set default max value
        End If

    End Sub

    Private Sub TrackBar8_Scroll(sender As Object, e As EventArgs) Handles TrackBar8.Scroll

        MinScroll(TrackBar8.Value)

    End Sub

    Private Sub TrackBar7_Scroll(sender As Object, e As EventArgs) Handles TrackBar7.Scroll

        MaxScroll(TrackBar7.Value)

    End Sub

    ''' <summary>
    ''' A non-numeric entry throws before anything changes, and an out-of-range row throws after the
    ''' plate list has been cleared; both are ignored.
    ''' </summary>
    Private Sub ComboBox1_SelectedValueChanged(sender As Object, e As EventArgs) Handles ComboBox1.SelectedValueChanged
        'fill the plate values depending on row selected
        Try
            FillPlateCombo(Convert.ToInt32(ComboBox1.Text))
        Catch
        End Try
    End Sub

    Private Sub RadioButton5_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton5.CheckedChanged
        Panel1.Enabled = False
        Panel2.Enabled = False
        DLES.WhatToExport = DefectListExportSettings.ExportMode.Everything
    End Sub

    ''' <summary>
    ''' The single-CSV option is enabled only at index 0, CSV. The shared flag is refreshed from the
    ''' checkbox either way, so it keeps its checked state even while the box is disabled.
    ''' </summary>
    Private Sub ComboBox_DataFormat_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox_DataFormat.SelectedIndexChanged
        If ComboBox_DataFormat.SelectedIndex = 0 Then
            CheckBox_ExportAllDefectsToSingleCSVFile.Enabled = True
        Else
            CheckBox_ExportAllDefectsToSingleCSVFile.Enabled = False
        End If
        Common.CommonAtt.ExportAllDefectsToSingleCSVFile = CheckBox_ExportAllDefectsToSingleCSVFile.Checked
    End Sub

    ''' <summary>
    ''' Button_OK_Click reads this shared flag after the export to decide whether to merge the CSV
    ''' files.
    ''' </summary>
    Private Sub CheckBox_ExportAllDefectsToSingleCSVFile_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox_ExportAllDefectsToSingleCSVFile.CheckedChanged
        Common.CommonAtt.ExportAllDefectsToSingleCSVFile = CheckBox_ExportAllDefectsToSingleCSVFile.Checked
    End Sub

End Class
