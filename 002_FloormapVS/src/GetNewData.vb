' Finds the inspection files for a tank in a folder, either picked in a dialog or passed by name,
' and loads them into the shared TankData structure. A fresh import first clears markers, the temp
' folder, annular data, the row array and the stats. It then reads the tank description (.ivs,
' else .ini) through ReadData, SplitInfo and FillTankInfo, lists the plate and annular file names
' into FileList and Annular_FileList, and calls FileSorter. ImportSingleFile reloads one plate
' through ReadData, SplitData and FillTankData. CompressFile and FileIsCompressed wrap kernel32
' calls that set and query NTFS file compression.
Option Explicit On
Imports System.IO

Imports MilaBex
Imports System.ComponentModel

Partial Public Class GetNewData
    Dim MachineName As String = ""
    Dim str As String
    Dim appending() As String
    Dim Words()() As String
    Dim TankInfo()() As String
    Dim TrackData()() As String
    Dim FileAvailable As Boolean

    Dim Directory As String
    ''' <summary>
    ''' Plate file names from the most recent listing, written just before FileSorter is called;
    ''' each listing loop grows it so one empty slot trails the names.
    ''' </summary>
    Dim FileList() As String
    ''' <summary>
    ''' In the .fma listings a file is stored at its annular number minus one. In the 3D listings
    ''' files are stored in enumeration order with one spare slot at the end.
    ''' </summary>
    Dim Annular_FileList() As String
    Public AvailableFiles() As Integer
    Public AvailableAnnularData() As Integer
    Public Shared NumberOfRows As Integer

    ''' <summary>
    ''' Starts as the full path of the selected file. Each plate listing then overwrites it with the
    ''' folder of the last plate found, and the .fma search looks in that folder.
    ''' </summary>
    Dim DirectoryString As String
    Dim Row()() As Integer
    Dim NonExistingPlates() As NonExistingPlate
    Dim EndOfPreviousTrack As Integer

    ''' <summary>
    ''' The ANSI kernel32 entry points used only by CompressFile and FileIsCompressed below.
    ''' </summary>
    Private Declare Function GetVolumeInformation Lib "kernel32" Alias "GetVolumeInformationA" (ByVal lpRootPathName As String, ByVal lpVolumeNameBuffer As String, ByVal nVolumeNameSize As Long, ByVal lpVolumeSerialNumber As Long, ByVal lpMaximumComponentLength As Long, ByVal lpFileSystemFlags As Long, ByVal lpFileSystemNameBuffer As String, ByVal nFileSystemNameSize As Long) As Long
    Private Declare Function DeviceIoControl Lib "kernel32" (ByVal hDevice As Long, ByVal dwIoControlCode As Long, ByRef lpInBuffer As Short, ByVal nInBufferSize As Integer, ByVal lpOutBuffer As Long, ByVal nOutBufferSize As Long, ByRef lpBytesReturned As Integer, ByVal lpOverlapped As IntPtr) As Long
    Private Declare Function CreateFile Lib "kernel32" Alias "CreateFileA" (ByVal lpFileName As String, ByVal dwDesiredAccess As Long, ByVal dwShareMode As Long, ByVal lpSecurityAttributes As Long, ByVal dwCreationDisposition As Long, ByVal dwFlagsAndAttributes As Long, ByVal hTemplateFile As Long) As Long
    Private Declare Function CloseHandle Lib "kernel32" (ByVal hObject As Long) As Long
    Private Declare Function GetFileAttributes Lib "kernel32" Alias "GetFileAttributesA" (lpFileName As String) As Long

    ''' <summary>
    ''' 2048 is &amp;H800. CompressFile passes it as a CreateFile flag, and FileIsCompressed tests
    ''' it as a bit in the returned attributes.
    ''' </summary>
    Private Const FILE_ATTRIBUTE_COMPRESSED As Long = 2048

    Dim ReverseDataFlag As Boolean
    Dim Maxtemp_forward As Integer = 0
    Dim Maxtemp_behind As Integer = 0
    Dim ChannelLoopAcross As Integer
    Dim NoOfDefects As Integer = 0

    Sub New()

        Dim TankData As New TankData
        ' ReDim (1) gives each of the eight decade arrays two slots, indices 0 and 1.
        ReDim TankData.Tank.StatData.a20To30(1)
        ReDim TankData.Tank.StatData.a30To40(1)
        ReDim TankData.Tank.StatData.a40To50(1)
        ReDim TankData.Tank.StatData.a50To60(1)
        ReDim TankData.Tank.StatData.a60To70(1)
        ReDim TankData.Tank.StatData.a70To80(1)
        ReDim TankData.Tank.StatData.a80To90(1)
        ReDim TankData.Tank.StatData.a90To100(1)

    End Sub

    ''' <summary>
    ''' RowIndex and PlateIndex choose the TankData slot that gets filled. The row and plate numbers
    ''' parsed from the file name only need to parse; if they do not, the sub throws before any data
    ''' is read.
    ''' </summary>
    Sub ImportSingleFile(ByVal FileName As String, ByVal RowIndex As Integer, ByVal PlateIndex As Integer)
        Dim ImportFileName As String = System.IO.Path.GetFileName(FileName)
        Dim FindExtension As String = System.IO.Path.GetExtension(FileName)

        If FindExtension = ".fm3rectangular" Then
            ' Dashes are removed before FilenameWithoutExtension is taken, so
            ' "R3-P12.fm3rectangular" later looks for "R3P12.FM3top" and "R3P12.FM3bot".
            ImportFileName = ImportFileName.Replace("-", "")
        End If

        Dim FilenameWithoutExtension As String = System.IO.Path.GetFileNameWithoutExtension(ImportFileName)
        ImportFileName = ImportFileName.Replace("R", "r")
        ImportFileName = ImportFileName.ToLower()

        ' Traced for "R3P12.fm2": lowercasing gives "r3p12.fm2", dropping the first character
        ' gives "3p12.fm2", removing the extension gives "3p12", and the split on "p" gives row 3
        ' and plate 12. A name with no "p" leaves nummer(1) missing, and a non-digit part makes
        ' Convert.ToInt32 throw.
        ImportFileName = Strings.Right(ImportFileName, ImportFileName.Length - 1)
        ImportFileName = System.IO.Path.GetFileNameWithoutExtension(ImportFileName)
        ImportFileName = ImportFileName.ToLower()
        ImportFileName = ImportFileName.Replace("P", "p")
        Dim nummer() As String = ImportFileName.Split("p")
        Dim Row As Integer = Convert.ToInt32(nummer(0))
        Dim Plate As Integer = Convert.ToInt32(nummer(1))

        If FindExtension = ".fm3rectangular" Then
            Dim TEMP_EXPORT_DIR As String = System.Environment.GetFolderPath(Environment.SpecialFolder.UserProfile) + "\TEMP_EXPORT"
            ' The converted top and bottom surfaces are then read back from this folder under the
            ' plate's name.
            FormParent.Start3DAcquisitionConversion(FileName, TEMP_EXPORT_DIR, Common.ImportType.Plate)
            Dim temp_filename As String = TEMP_EXPORT_DIR + "/" + FilenameWithoutExtension + ".FM3top"
            ReadData(temp_filename)
            If SplitData() = True Then
                ' Top is filled before bottom. The bottom pass alone passes True as the last
                ' argument, the same pattern Import3D uses with FileSorter.
                FillTankData(RowIndex, PlateIndex, 0, -1, False, Common.SurfaceType.Top, False)
            End If
            temp_filename = TEMP_EXPORT_DIR + "/" + FilenameWithoutExtension + ".FM3bot"
            ReadData(temp_filename)
            If SplitData() = True Then
                FillTankData(RowIndex, PlateIndex, 0, -1, False, Common.SurfaceType.Bottom, True)
            End If

        Else
            ' Only this branch catches read errors. A failed plate is tagged through its Operator
            ' text, and the error is passed on so the caller reports the failed substitution.
            Try
                ReadData(FileName)
                If SplitData() = True Then
                    FillTankData(RowIndex, PlateIndex, 0, -1, False, Common.SurfaceType.Both, False)
                    ' The operator text is set only when SplitData succeeds. It joins GetOperator
                    ' and EquipmentSerial with the shared separator.
                    TankData.Tank.Row(RowIndex).Plates(PlateIndex).Operator = GetOperator() + Common.CommonAtt.SplitString + EquipmentSerial()
                End If
            Catch ex As Exception
                TankData.Tank.Row(RowIndex).Plates(PlateIndex).Operator = Common.CommonAtt.NotAvailableString
                Throw
            End Try

        End If

    End Sub

    ''' <summary>
    ''' Both defect-removal counters are reset before the dialog opens. On Cancel the method returns
    ''' the one-element array {""}.
    ''' </summary>
    Function SelectFM3File(ByVal Diag As OpenFileDialog, ByVal Form1 As Form, ByVal Additional As Boolean) As Array
        Dim Temp() As String = {""}
        Diag.Filter = "FM3D Inspection File |*.fm3insp"
        Diag.ShowReadOnly = False
        Diag.CheckFileExists = True

        Dim import_logg As New Import_logg
        Common.CommonAtt.mm_of_defect_to_remove_count = 0
        Common.CommonAtt.fifteen_mm_of_defect_to_remove_count = 0
        If ShowDialogOnFormThread(Diag) = DialogResult.OK Then
            Temp = Import3D(Diag.FileName, Additional)
        End If
        Return Temp

    End Function

    ''' <summary>
    ''' Unlike the dialog overload, this one leaves the defect-removal counters as they are.
    ''' </summary>
    Function SelectFM3File(ByVal Filename As String, ByVal Additional As Boolean) As Array
        Return Import3D(Filename, Additional)
    End Function

    ''' <summary>
    ''' With Additional = False the current tank is cleared first; with True the new plates are
    ''' added to it. The returned array holds the names from the last surface listing that found
    ''' files.
    ''' </summary>
    Function Import3D(ByVal Filename As String, ByVal Additional As Boolean) As Array
        Dim Temp() As String = {""}

        Dim assembly As System.Reflection.Assembly
        assembly = System.Reflection.Assembly.GetExecutingAssembly()
        Dim resources() As String

        resources = assembly.GetManifestResourceNames()

        FormParent.PictureBox1.SizeMode = PictureBoxSizeMode.StretchImage

        Dim tool As New Real_Representation_tool
        ' Each cleanup step has its own empty Catch, so a failure in one does not stop the others
        ' or the import.
        If Additional = False Then
            Try
                tool.Temp_dir_remove()
            Catch ex3 As Exception

            End Try
            Try
                tool.Remove_all_markers()
            Catch ex3 As Exception

            End Try
            Try
                TankData.Tank.Annular = New DataStruct.Annular
                AnnularPatch.AnnularPatches = New AnnularPatch.AnnularNumber

            Catch ex4 As Exception


            End Try

            Dim Reset As New Reset
            Reset.Reset_attributes()
            FormParent.TabControl1.SelectedTab = FormParent.TabControl1.TabPages.Item(0)
            FormParent.TabControl1.Select()

            ' Row(0) leaves the tank with a single empty row for FileSorter to build on.
            ReDim TankData.Tank.Row(0)

            TankData.Tank.Stats.S010 = 0
            TankData.Tank.Stats.S1020 = 0
            TankData.Tank.Stats.S2030 = 0
            TankData.Tank.Stats.S3040 = 0
            TankData.Tank.Stats.S4050 = 0
            TankData.Tank.Stats.S5060 = 0
            TankData.Tank.Stats.S6070 = 0
            TankData.Tank.Stats.S7080 = 0
            TankData.Tank.Stats.S8090 = 0
            TankData.Tank.Stats.S90100 = 0
        End If

        FloormapVS.Form1.UpperLabel = "Importing Floormap3D data"
        FloormapVS.Form1.ShowProgress = True

        ' Traced for C:\Jobs\T1\scan\a.fm3insp: the reversed folder parts start with "scan", so
        ' the data folder becomes C:\Jobs\T1.
        DirectoryString = Filename
        Dim DirectoryStringWithData As String = Path.GetDirectoryName(Filename)
        Dim Folder As String() = Path.GetDirectoryName(Filename).Split("\")

        Array.Reverse(Folder)
        If Folder(0).ToLower = "scan" Then
            DirectoryStringWithData = Path.GetDirectoryName(DirectoryStringWithData)
        End If
        Dim j As Integer = 0
        Dim sfilename As String = ""

        ' A missing scan subfolder makes GetFiles throw; the empty Catch swallows this and
        ' sfilename stays "".
        Try
            Dim allfiles() As String = IO.Directory.GetFiles(DirectoryStringWithData & "\scan\", "*.ivs")
            For Each sfilename In allfiles
                ReadData(sfilename)
                If SplitInfo() = True Then
                    FillTankInfo()
                End If
            Next
        Catch ex As Exception

        End Try
        ' "" compares equal to Nothing in Visual Basic, so the data folder root is searched only
        ' when the scan subfolder gave no .ivs file.
        If sfilename = Nothing Then
            Dim allfiles() As String = IO.Directory.GetFiles(DirectoryStringWithData, "*.ivs")
            For Each sfilename In allfiles
                ReadData(sfilename)
                If SplitInfo() = True Then
                    FillTankInfo()
                End If
            Next
        End If

        FloormapVS.Form1.UpperLabel = "Importing Floormap3D top surface data"
        Dim allfiles2() As String = IO.Directory.GetFiles(DirectoryStringWithData, "*.FM3top")
        Array.Sort(allfiles2, StringComparer.OrdinalIgnoreCase) ' Windows lists names in this order; Mono does not
        For Each sfilename In allfiles2

            ' j is raised before ReDim Preserve, so Temp and FileList always have one more slot
            ' than there are names. For three files, slots 0 to 2 hold names and slot 3 is empty.
            j = j + 1
            ReDim Preserve Temp(j)
            ReDim Preserve FileList(j)
            Temp(j - 1) = Path.GetFileName(sfilename)
            FileList(j - 1) = Path.GetFileName(sfilename)
            DirectoryString = Path.GetDirectoryName(sfilename)
            FloormapVS.Form1.LowerLabel = "Importing top data from " & Path.GetFileName(sfilename)
        Next

        allfiles2 = IO.Directory.GetFiles(DirectoryStringWithData, "*.FM3Atop")
        ' Count + 1 slots, filled from index 0 in enumeration order.
        ReDim Annular_FileList(allfiles2.Count)
        j = 0
        For Each sfilename In allfiles2
            Annular_FileList(j) = Path.GetFileName(sfilename)
            FloormapVS.Form1.LowerLabel = "Importing bottom data from " & Path.GetFileName(sfilename)
            j = j + 1
        Next
        FloormapVS.Form1.LowerLabel = "Top Plates in folder Loaded"
        FormParent.Refresh()

        FloormapVS.Form1.LowerLabel = "Sorting File(s)"
        ' Files are listed and sorted per surface: the top pass runs to completion, then FileList
        ' is cut back to one slot for the bottom listing.
        FileSorter(Additional, Common.ImportType.FM3D, Common.SurfaceType.Top, False)
        ' With j back at 0, bottom names overwrite Temp from index 0 and ReDim Preserve resizes
        ' Temp to fit them. The top names remain in Temp only when no .FM3bot file exists.
        j = 0
        ReDim FileList(0)
        sfilename = ""
        allfiles2 = IO.Directory.GetFiles(DirectoryStringWithData, "*.FM3bot")
        Array.Sort(allfiles2, StringComparer.OrdinalIgnoreCase) ' Windows lists names in this order; Mono does not
        FloormapVS.Form1.UpperLabel = "Importing Floormap3D bottom surface data"
        For Each sfilename In allfiles2
            j = j + 1
            ReDim Preserve Temp(j)
            ReDim Preserve FileList(j)
            Temp(j - 1) = Path.GetFileName(sfilename)
            FileList(j - 1) = Path.GetFileName(sfilename)
            DirectoryString = Path.GetDirectoryName(sfilename)
            FloormapVS.Form1.LowerLabel = "Importing bottom data from " & Path.GetFileName(sfilename)
        Next
        FloormapVS.Form1.LowerLabel = "Bottom Plates in folder Loaded"
        allfiles2 = IO.Directory.GetFiles(DirectoryStringWithData, "*.FM3Abot")
        FloormapVS.Form1.UpperLabel = "Importing Floormap3D bottom surface data"

        ' This rebuilds Annular_FileList from the .FM3Abot files and replaces the .FM3Atop list
        ' built above.
        ReDim Annular_FileList(allfiles2.Count)
        j = 0
        For Each sfilename In allfiles2
            Annular_FileList(j) = Path.GetFileName(sfilename)
            FloormapVS.Form1.LowerLabel = "Importing bottom data from " & Path.GetFileName(sfilename)
            j = j + 1
        Next

        FormParent.Refresh()

        FloormapVS.Form1.LowerLabel = "Sorting File(s)"
        FileSorter(Additional, Common.ImportType.FM3D, Common.SurfaceType.Bottom, True)

        Common.CommonAtt.NorthAngle = 180
        Dim Import As New Import

        ' Additional is passed on here as well, so the comment and picture arrays are resized to
        ' match the import mode.
        Import.RedimNotComments(Additional)
        Import.ReDim_Pictures()
        FileAvailable = True
        Return Temp


    End Function

    ''' <summary>
    ''' Appends an entry to D for sensor readings at or above Thresh. It scans distances 0 to
    ''' TrackLength inclusive and takes the sensors in groups of four. S.DataArray must cover every
    ''' such index, and NumberOfSensors must be a multiple of four to keep I + Channel in range.
    ''' </summary>
    Sub ExtractDefectInfo(ByRef D() As DataStruct.Defect, ByRef S As Scan, ByVal Thresh As Integer)
        Dim I, Distance, Channel, MaxLoss As Integer
        ' Counting starts at D.Length - 1 and is raised before each write, so the first new entry
        ' lands at index D.Length. For an empty D it lands at 0.
        Dim Counter As Integer = D.Length - 1

        ' Stored distances are shifted by S.X, so a scan that starts at X = 500 reports distance 0
        ' as 500.
        For Distance = 0 To Convert.ToInt32(S.TrackLength)
            For I = 0 To S.NumberOfSensors - 1 Step 4
                MaxLoss = 0

                For Channel = 0 To 3
                    If S.DataArray(I + Channel, Distance) > MaxLoss Then
                        MaxLoss = S.DataArray(I + Channel, Distance)
                    End If
                    ' The test runs after each channel, using the running maximum of the group.
                    ' Traced with Thresh 30 and readings 10, 35, 20, 40: channels 1, 2 and 3 each
                    ' add an entry, with losses 35, 35 and 40.
                    If MaxLoss >= Thresh Then
                        Counter = Counter + 1
                        ReDim Preserve D(Counter)
                        ' Integer division puts sensors 0 to 15 on channel 0 and sensors 16 to 31
                        ' on channel 1.
                        D(Counter).Channel = I \ 16
                        D(Counter).Distance = Distance + S.X
                        D(Counter).Loss = MaxLoss
                        D(Counter).Type = "FM3"
                    End If
                Next
            Next I

        Next

    End Sub

    ''' <summary>
    ''' Imports .fm2 plate files and .fma annular files and always replaces the current tank. When
    ''' OverrideImport_Flag is set, the stored path is used and no dialog is shown.
    ''' </summary>
    Function SelectFile(ByVal Diag As OpenFileDialog, ByVal Form1 As Form) As Array
        Dim Temp() As String
        Diag.Filter = "Plate Files *.fm2|*.fm2"

        Diag.ShowReadOnly = False
        Diag.CheckFileExists = True
        Dim Val1 As Integer
        Dim HighestAnnularNumber As Integer = 0
        Dim import_logg As New Import_logg
        Common.CommonAtt.mm_of_defect_to_remove_count = 0
        Common.CommonAtt.fifteen_mm_of_defect_to_remove_count = 0
        Dim AnnularNumberText As String
        Dim Selection As DialogResult
        If Common.CommonAtt.OverrideImport_Flag = True Then
            Diag.FileName = Common.CommonAtt.OverrideImport_DirectoryString
            Selection = DialogResult.OK
        Else
            Selection = ShowDialogOnFormThread(Diag)
        End If
        If Selection = DialogResult.OK Then
            Dim assembly As System.Reflection.Assembly
            assembly = System.Reflection.Assembly.GetExecutingAssembly()
            Dim resources() As String

            resources = assembly.GetManifestResourceNames()

            FormParent.PictureBox1.SizeMode = PictureBoxSizeMode.StretchImage


            Dim tool As New Real_Representation_tool
            Try
                tool.Temp_dir_remove()
            Catch ex2 As Exception

            End Try


            Try
                tool.Remove_all_markers()
            Catch ex3 As Exception

            End Try
            Try
                TankData.Tank.Annular = New DataStruct.Annular
                AnnularPatch.AnnularPatches = New AnnularPatch.AnnularNumber

            Catch ex4 As Exception


            End Try

            Dim Reset As New Reset
            Reset.Reset_attributes()
            FormParent.TabControl1.SelectedTab = FormParent.TabControl1.TabPages.Item(0)
            FormParent.TabControl1.Select()

            ReDim TankData.Tank.Row(0)

            TankData.Tank.Stats.S010 = 0
            TankData.Tank.Stats.S1020 = 0
            TankData.Tank.Stats.S2030 = 0
            TankData.Tank.Stats.S3040 = 0
            TankData.Tank.Stats.S4050 = 0
            TankData.Tank.Stats.S5060 = 0
            TankData.Tank.Stats.S6070 = 0
            TankData.Tank.Stats.S7080 = 0
            TankData.Tank.Stats.S8090 = 0
            TankData.Tank.Stats.S90100 = 0
            FloormapVS.Form1.UpperLabel = "Importing FloormapVS data"
            FloormapVS.Form1.ShowProgress = True

            DirectoryString = Diag.FileName
            Dim DirectoryStringWithData As String = Path.GetDirectoryName(Diag.FileName)
            Dim FolderParts As String() = Path.GetDirectoryName(Diag.FileName).Split("\")

            Array.Reverse(FolderParts)
            If FolderParts(0).ToLower = "scan" Then
                DirectoryStringWithData = Path.GetDirectoryName(DirectoryStringWithData)
            End If


            Dim j As Integer = 0
            Dim i As Integer = 0
            Dim sfilename As String = ""
            Try
                Dim allfiles() As String = IO.Directory.GetFiles(DirectoryStringWithData & "\scan\", "*.ivs")
                For Each sfilename In allfiles
                    ReadData(sfilename)
                    If SplitInfo() = True Then
                        FillTankInfo()
                    End If
                Next
            Catch ex As Exception

            End Try
            If sfilename = Nothing Then
                Dim allfiles() As String = IO.Directory.GetFiles(DirectoryStringWithData, "*.ivs")
                For Each sfilename In allfiles
                    ReadData(sfilename)
                    If SplitInfo() = True Then
                        FillTankInfo()
                    End If
                Next
                ' .ini files are only read when neither location held an .ivs file. The prompt
                ' appears for each .ini file that fails to parse. Answering No clears
                ' ThreadExecuting and returns Nothing without importing any plates.
                If sfilename = Nothing Then
                    allfiles = IO.Directory.GetFiles(DirectoryStringWithData, "*.ini")
                    For Each sfilename In allfiles
                        ReadData(sfilename)
                        If SplitInfo() = True Then
                            FillTankInfo()
                        Else
                            ' MessageBoxOptions.DefaultDesktopOnly shows the prompt on the default
                            ' desktop, even though this code may run outside the form's thread.
                            Dim result As DialogResult = MessageBox.Show("No Tank Identification found, Continue?", "Tank Description error", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
                            If result = DialogResult.No Then
                                Common.CommonAtt.ThreadExecuting = False
                                Return Temp
                            End If
                        End If
                    Next

                End If

            End If

            Dim sFilename2 As String = ""

            ' Plates are searched in the folder of the selected file, not in the data folder found
            ' above, so the .fm2 files must sit beside the chosen file.
            Dim allfiles2() As String = IO.Directory.GetFiles(Path.GetDirectoryName(DirectoryString), "*.fm2")
            Array.Sort(allfiles2, StringComparer.OrdinalIgnoreCase) ' Windows lists names in this order; Mono does not
            For Each sFilename2 In allfiles2
                i = i + 1

                ReDim Preserve Temp(i)
                ReDim Preserve FileList(i)
                Temp(i - 1) = Path.GetFileName(sFilename2)
                FileList(i - 1) = Path.GetFileName(sFilename2)
                DirectoryString = Path.GetDirectoryName(sFilename2)
                FloormapVS.Form1.LowerLabel = Path.GetFileName(sFilename2)
            Next


            Try
                sFilename2 = ""
                Val1 = 0
                HighestAnnularNumber = 0
                ' When no .fm2 file was found, DirectoryString is still the full path of the
                ' selected file. GetFiles then throws, and the Catch logs that there is no annular
                ' data.
                Dim allfilesAnnular() As String = IO.Directory.GetFiles(DirectoryString, "*.fma")
                For Each sFilename2 In allfilesAnnular
                    ' The first character and the extension are dropped from the name. For
                    ' "A12.fma" (7 characters, extension 4) this is Substring(1, 2), which gives
                    ' "12".
                    AnnularNumberText = Path.GetFileName(sFilename2).Substring(1, Path.GetFileName(sFilename2).Length - (System.IO.Path.GetExtension(sFilename2).Length + 1))
                    If Not Integer.TryParse(AnnularNumberText, Val1) Then
                        import_logg.write_to_log("Annular file skipped: " & Path.GetFileName(sFilename2))
                        Continue For
                    End If
                    ' The array grows only when a higher number appears, so files can come in any
                    ' order. A3 sizes it to four slots and stores at 2; A5 then sizes it to six
                    ' slots and stores at 4; A1 afterwards stores at 0.
                    If Convert.ToInt32(AnnularNumberText) > HighestAnnularNumber Then
                        ReDim Preserve Annular_FileList(Val1)
                        HighestAnnularNumber = Convert.ToInt32(AnnularNumberText)
                    End If

                    ' A file numbered 0 gives index -1. This throws, ends the loop and falls into
                    ' the Catch below.
                    Annular_FileList(Val1 - 1) = Path.GetFileName(sFilename2)
                    FloormapVS.Form1.LowerLabel = Path.GetFileName(sFilename2)
                Next
            Catch ex As Exception

                import_logg.write_to_log("No annular data to import")

            End Try

            SelectFile = Temp
            FloormapVS.Form1.LowerLabel = "All Plates in folder Loaded"
            FormParent.Refresh()
            FloormapVS.Form1.LowerLabel = "Sorting File(s)"
            ' A fresh tank, so FileSorter and RedimNotComments both get False.
            FileSorter(False, Common.ImportType.FloormapVS, Common.SurfaceType.Both, False)
            Common.CommonAtt.NorthAngle = 180
            Dim Import As New Import

            Import.RedimNotComments(False)
            Import.ReDim_Pictures()
            FileAvailable = True

        End If
        Return Temp

    End Function

    ''' <summary>
    ''' The 3D dialog import run in additive mode.
    ''' </summary>
    Function SelectFile_3D_additional(ByVal Diag As OpenFileDialog, ByVal Form1 As Form) As Array
        Return SelectFM3File(Diag, Form1, True)


    End Function

    ''' <summary>
    ''' Adds plates to the current tank without clearing it. Unlike SelectFile it ignores
    ''' OverrideImport_Flag, skips .ini files that fail to parse without asking, and does not log
    ''' when annular listing fails.
    ''' </summary>
    Function SelectFile_additional(ByVal Diag As OpenFileDialog, ByVal Form1 As Form) As Array
        Dim Temp() As String = {""}
        Dim Val1 As Integer = 0
        Dim TempString As String
        Dim HighestAnnularNumber As Integer = 0

        Diag.Filter = "Plate Files (*.fm2, *.fma)|*.fm2;*.fma"

        Diag.ShowReadOnly = False
        Diag.CheckFileExists = True
        Common.CommonAtt.mm_of_defect_to_remove_count = 0
        Common.CommonAtt.fifteen_mm_of_defect_to_remove_count = 0
        If ShowDialogOnFormThread(Diag) = DialogResult.OK Then

            FormParent.TabControl1.SelectedTab = FormParent.TabControl1.TabPages.Item(0)
            FormParent.TabControl1.Select()
            FloormapVS.Form1.UpperLabel = "Importing FloormapVS data"
            FloormapVS.Form1.ShowProgress = True

            DirectoryString = Diag.FileName
            Dim DirectoryStringWithData As String = Path.GetDirectoryName(Diag.FileName)
            Dim Folder As String() = Path.GetDirectoryName(Diag.FileName).Split("\")
            Array.Reverse(Folder)
            If Folder(0).ToLower = "scan" Then
                DirectoryStringWithData = Path.GetDirectoryName(DirectoryStringWithData)
            End If
            Dim j As Integer = 0
            Dim sfilename As String = ""
            Try
                Dim allfiles() As String = IO.Directory.GetFiles(DirectoryStringWithData & "\scan\", "*.ivs")
                For Each sfilename In allfiles
                    ReadData(sfilename)
                    If SplitInfo() = True Then
                        FillTankInfo()
                    End If
                Next
            Catch ex As Exception

            End Try
            If sfilename = Nothing Then
                Dim allfiles() As String = IO.Directory.GetFiles(DirectoryStringWithData, "*.ivs")
                For Each sfilename In allfiles
                    ReadData(sfilename)
                    If SplitInfo() = True Then
                        FillTankInfo()
                    End If
                Next
                If sfilename = Nothing Then
                    allfiles = IO.Directory.GetFiles(DirectoryStringWithData, "*.ini")
                    For Each sfilename In allfiles
                        ReadData(sfilename)
                        If SplitInfo() = True Then
                            FillTankInfo()
                        End If
                    Next
                End If
            End If


            Dim allfiles2() As String = IO.Directory.GetFiles(Path.GetDirectoryName(DirectoryString), "*.fm2")
            Array.Sort(allfiles2, StringComparer.OrdinalIgnoreCase) ' Windows lists names in this order; Mono does not
            For Each sfilename In allfiles2

                j = j + 1
                ReDim Preserve Temp(j)
                ReDim Preserve FileList(j)
                Temp(j - 1) = Path.GetFileName(sfilename)
                FileList(j - 1) = Path.GetFileName(sfilename)
                DirectoryString = Path.GetDirectoryName(sfilename)
                FloormapVS.Form1.LowerLabel = Path.GetFileName(sfilename)
            Next


            Try
                sfilename = ""
                Val1 = 0
                HighestAnnularNumber = 0
                Dim allfilesAnnular() As String = IO.Directory.GetFiles(DirectoryString, "*.fma")
                For Each sfilename In allfilesAnnular
                    TempString = Path.GetFileName(sfilename).Substring(1, Path.GetFileName(sfilename).Length - (System.IO.Path.GetExtension(sfilename).Length + 1))
                    ' A non-numeric name is logged and skipped, and the loop goes on with the next file.
                    If Not Integer.TryParse(TempString, Val1) Then
                        Dim import_logg As New Import_logg
                        import_logg.write_to_log("Annular file skipped: " & Path.GetFileName(sfilename))
                        Continue For
                    End If
                    If Convert.ToInt32(TempString) > HighestAnnularNumber Then
                        ReDim Preserve Annular_FileList(Val1)
                        HighestAnnularNumber = Convert.ToInt32(TempString)
                    End If
                    Annular_FileList(Val1 - 1) = Path.GetFileName(sfilename)
                    FloormapVS.Form1.LowerLabel = Path.GetFileName(sfilename)
                Next
            Catch ex As Exception

            End Try
            SelectFile_additional = Temp
            FloormapVS.Form1.LowerLabel = "All Plates in folder Loaded"
            FormParent.Refresh()
            FloormapVS.Form1.LowerLabel = "Sorting File(s)"
            FileSorter(True, Common.ImportType.FloormapVS, Common.SurfaceType.Both, False)

            Dim Import As New Import
            Import.RedimNotComments(True)
            Import.ReDim_Pictures()
            FileAvailable = True

        End If
        Return Temp

    End Function

    ''' <summary>
    ''' Returns True only when the FSCTL_SET_COMPRESSION request succeeds. Any runtime error jumps
    ''' to ErrorCatch and leaves the default False.
    ''' </summary>
    Function CompressFile(ByVal sFilename As String, _
                              ByVal bCompressFile As Boolean) As Boolean
        On Error GoTo ErrorCatch
        Dim lngReturned As Long
        Dim lngFileHandle As Long

        Const BAD_HANDLE As Long = -1
        Const FSCTL_SET_COMPRESSION As Long = &H9C040
        Const NULL_BUFFER As Long = 0
        ' CREATE_ALWAYS is the Win32 disposition that creates the file, or truncates an existing
        ' file to zero length, before compression is set.
        Const CREATE_ALWAYS As Long = 3
        Const COMPRESSION_FORMAT_DEFAULT As Long = 1
        Const GENERIC_READ_WRITE As Long = &HC0000000

        lngFileHandle = CreateFile(sFilename, GENERIC_READ_WRITE, 0, 0, _
                                   CREATE_ALWAYS, _
                                   FILE_ATTRIBUTE_COMPRESSED, 0)

        If lngFileHandle <> BAD_HANDLE Then

            ' The input buffer is the two-byte compression format: 1 selects the default format, 0
            ' turns compression off.
            If bCompressFile Then
                CompressFile = DeviceIoControl(lngFileHandle, _
                                               FSCTL_SET_COMPRESSION, _
                                               COMPRESSION_FORMAT_DEFAULT, _
                                               2, 0&, 0&, _
                                               lngReturned, 0) <> 0&
            Else
                CompressFile = DeviceIoControl(lngFileHandle, _
                                               FSCTL_SET_COMPRESSION, _
                                               0, 2, 0&, 0&, _
                                               lngReturned, 0) <> 0&
            End If

        End If

        ' CloseHandle is reached even when CreateFile returned the bad handle.
        CloseHandle(lngFileHandle)
ErrorCatch:

    End Function

    ''' <summary>
    ''' Returns True only when the attributes can be read and include the compressed bit. Errors
    ''' jump to ErrorCatch and leave False.
    ''' </summary>
    Function FileIsCompressed(ByVal sFilename As String) As Boolean
        On Error GoTo ErrorCatch

        ' Masking to 32 bits makes a failed call, which returns INVALID_FILE_ATTRIBUTES
        ' (&HFFFFFFFF), compare equal to &HFFFFFFFFL, whatever sign the raw result has.
        Dim lngAttributes As Long = GetFileAttributes(sFilename) And &HFFFFFFFFL
        If lngAttributes <> &HFFFFFFFFL AndAlso _
            (lngAttributes And FILE_ATTRIBUTE_COMPRESSED) <> 0 Then
            FileIsCompressed = True
        Else
            FileIsCompressed = False
        End If
ErrorCatch:

    End Function



End Class
