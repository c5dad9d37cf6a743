Imports System.IO

Module GetOldData

    Public Class ObtainOldData

        Private ca As Common
        Private str As String
        ''' <summary>
        ''' Raw lines of the current plate file; ReadData always leaves one extra empty slot at the
        ''' end, which is why later loops stop at Length - 2.
        ''' </summary>
        Private appending() As String
        ''' <summary>
        ''' Tab-split lines of the current plate file, rebuilt by SplitData for each plate; header
        ''' getters read fields by fixed line index.
        ''' </summary>
        Private Words()() As String
        ''' <summary>
        ''' Whitespace-split reading lines of one track, rebuilt by GetTrackData for each track.
        ''' </summary>
        Private TrackData()() As String
        Private FileAvailable As Boolean = False
        Private Directory As String
        Private FileList() As String
        ''' <summary>
        ''' Index is row number minus one; value is the highest plate number found for that row, 0
        ''' when the row has no files.
        ''' </summary>
        Private AvailableFiles() As Integer
        ''' <summary>
        ''' Shared row count, taken from AvailableFiles.Length once FileSorter has parsed the file
        ''' names.
        ''' </summary>
        Public Shared NumberOfRows As Integer
        ''' <summary>
        ''' Folder of the selected file; plate paths are rebuilt from it as folder\rXpY.pla.
        ''' </summary>
        Private DirectoryString As String
        Private Row()() As Integer

        ''' <summary>
        ''' Counts a defect into one of ten tank-wide loss bands, each 10 wide; only Loss affects
        ''' the result, e.g. Loss 45 adds one to S4050, and 95 or any value of 90 or more goes to
        ''' S90100. Negative losses land in S010. The counts live in shared TankData, so calls from
        ''' any ObtainOldData instance add to the same totals.
        ''' </summary>
        Public Sub Stats(Loss As Integer, Row As Integer, Plate As Integer, Track As Integer, Trans As Boolean)
            Row += 1
            Plate += 1
            Track += 1
            Dim TD As New TankData
            Select Case Loss
                Case Is < 10
                    TankData.Tank.Stats.S010 += 1
                Case Is < 20
                    TankData.Tank.Stats.S1020 += 1
                Case Is < 30
                    TankData.Tank.Stats.S2030 += 1
                Case Is < 40
                    TankData.Tank.Stats.S3040 += 1
                Case Is < 50
                    TankData.Tank.Stats.S4050 += 1
                Case Is < 60
                    TankData.Tank.Stats.S5060 += 1
                Case Is < 70
                    TankData.Tank.Stats.S6070 += 1
                Case Is < 80
                    TankData.Tank.Stats.S7080 += 1
                Case Is < 90
                    TankData.Tank.Stats.S8090 += 1
                Case Else
                    TankData.Tank.Stats.S90100 += 1
            End Select
        End Sub

        ''' <summary>
        ''' Asks the user for a .pla file, then imports every .pla file in that folder. It returns
        ''' the lower-cased file names, plus one trailing empty entry, or Nothing when the dialog is
        ''' cancelled. On cancel, the existing tank data is left untouched.
        ''' </summary>
        Public Function SelectFile(ByVal Diag As OpenFileDialog, ByVal Form1 As Form) As Array
            Dim fileStrings() As String = {""}
            Diag.Filter = "Plate Files *.pla|*.pla"
            Diag.ShowReadOnly = False
            Diag.CheckFileExists = True
            If ShowDialogOnFormThread(Diag) = DialogResult.OK Then

                Dim TD As New TankData
                Dim Real_Representation As New Real_Representation_tool
                Dim File As String
                Dim FileIndex As Integer

                ' Failures while clearing previous markers or temporary folders are ignored so an
                ' import can still start.
                Try
                    Real_Representation.Temp_dir_remove()
                    Real_Representation.Remove_all_markers()
                Catch ex As Exception

                End Try

                Try
                    TankData.Tank.Annular = Nothing
                    AnnularPatch.AnnularPatches = Nothing
                Catch ex As Exception

                End Try

                Dim R As New Reset
                R.Reset_attributes()

                ' The row array and all loss bands are cleared before parsing so totals from a
                ' previous import are not added to.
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

                'getting folder names
                Forms.FormParent.TabControl1.SelectedTab = Forms.FormParent.TabControl1.TabPages(0)
                Forms.FormParent.TabControl1.Select()
                FloormapVS.Form1.UpperLabel = "Importing Floormap 2000 data"
                FloormapVS.Form1.ProgVal = 10
                FloormapVS.Form1.ShowProgress = True
                DirectoryString = Diag.FileName
                Dim ArIndex As Integer = 0
                ' Sorting gives a fixed ordinal, case-insensitive order, e.g. r10p1.pla sorts
                ' before r1p1.pla; FileSorter relies on this order when it restarts its running
                ' maximum.
                Dim allfiles2() As String = System.IO.Directory.GetFiles(Path.GetDirectoryName(DirectoryString), "*.pla")
                Array.Sort(allfiles2, StringComparer.OrdinalIgnoreCase) ' Windows lists names in this order; Mono does not
                For Each File In allfiles2
                    ArIndex += 1
                    ' Arrays are grown to ArIndex + 1 but filled at ArIndex - 1, so both always
                    ' end with one unused slot; FileSorter skips it by stopping at Length - 2.
                    ReDim Preserve fileStrings(ArIndex)
                    ReDim Preserve FileList(ArIndex)
                    fileStrings(ArIndex - 1) = Path.GetFileName(File).ToLower
                    FileList(ArIndex - 1) = Path.GetFileName(File).ToLower
                    DirectoryString = Path.GetDirectoryName(File)
                    FloormapVS.Form1.LowerLabel = (Path.GetFileName(File).ToLower.ToString)
                Next
                FloormapVS.Form1.LowerLabel = "All Plates in folder Loaded"
                FloormapVS.Form1.ProgVal = 20
                SelectFile = fileStrings
                FloormapVS.Form1.LowerLabel = "Sorting File(s)"
                FileSorter()

                FloormapVS.Form1.ProgVal = 30

                'buiding tankdata array and common
                Common.CommonAtt.NorthAngle = 180
                Dim import As New Import
                import.RedimNotComments(False)
                import.ReDim_Pictures()
                FileAvailable = True
            Else
                SelectFile = Nothing
                Exit Function
            End If
            ' Reached only after a successful import; returns the same list assigned above.
            SelectFile = fileStrings
        End Function

        Structure RowPlate
            Dim Row As Integer
            Dim Plate As Integer
        End Structure

        ''' <summary>
        ''' Parses each listed name into row and plate numbers and keeps the highest plate per row
        ''' in AvailableFiles. It then loads the plates through FillTankDataControl and hands the
        ''' per-row counts to GetNewData.
        ''' </summary>
        Private Sub FileSorter()
            Dim NumberOfPlates As Integer
            Dim Words_1 As String
            Dim Words_2 As String
            Dim ArrayRowPlate() As RowPlate
            Dim Counter As Integer
            ReDim AvailableFiles(0)
            NumberOfPlates = FileList.Length
            ' One entry per real file; the trailing unused slot of FileList is excluded.
            ReDim ArrayRowPlate(NumberOfPlates - 2)
            Dim Number As Integer
            Dim RowTemp As Integer
            Dim PlateTemp As Integer
            Dim OldRow As Integer
            Dim OldPlate As Integer
            Dim OldRowNumber As Integer

            For Number = 0 To NumberOfPlates - 2

                Dim File As String = FileList(Number)

                File.ToLower()
                ' Drops the leading "r", the extension and then splits on "p", e.g. r3p12.pla
                ' becomes 3p12.pla, then 3p12, then parts 3 and 12. A name without "p" or with
                ' non-numeric parts throws here.
                Words_1 = Strings.Right(File, File.Length - 1)
                Words_2 = Path.GetFileNameWithoutExtension(Words_1)
                Counter = 0
                Dim Parts() As String
                Parts = Words_2.Split(New Char() {"p"c})
                RowTemp = Convert.ToInt32(Parts(0))
                ' The running plate maximum restarts when the row number rises, or when it falls
                ' to a tenth of the previous one or lower, e.g. previous 25, then 2.
                If OldRow < RowTemp Then
                    PlateTemp = 0
                End If
                If OldRow >= RowTemp * 10 Then
                    PlateTemp = 0
                End If

                ' PlateTemp holds the largest plate number seen since the last restart, so file
                ' order within a row does not matter, e.g. r1p10 then r1p2 keeps 10.
                If PlateTemp < Convert.ToInt32(Parts(1)) Then
                    PlateTemp = CInt(Parts(1))
                    'ensures that RowNumber can only increment when the highest plate of row is changing.
                    If OldRowNumber < RowTemp Then
                        OldRowNumber = RowTemp
                        ' AvailableFiles only grows, to the highest row number seen; rows without
                        ' files in between keep 0.
                        ReDim Preserve AvailableFiles(Parts(0) - 1)
                    End If

                End If

                ' Written on every file so the row's entry always holds the current running
                ' maximum.
                AvailableFiles(Parts(0) - 1) = PlateTemp
                Form1.LowerLabel = "Analysing Plate " & Number + 1 & " of " & NumberOfPlates - 1
                OldRow = RowTemp
            Next

            ' After the loop Number equals NumberOfPlates - 1, so this shows the final file count.
            Form1.LowerLabel = "Importing file " & Number & " of " & NumberOfPlates - 1

            NumberOfRows = AvailableFiles.Length
            FillTankDataControl()
            'fill tankdata before checking non existing
            Dim GetNew As New GetNewData
            GetNew.AvailableFiles = AvailableFiles
            GetNew.AllPlatesExist(AvailableFiles, DirectoryString, ".pla")
            GetNew.FillNonExistingPlates()
            'then fill non existing plates
        End Sub

        ''' <summary>
        ''' Sizes the shared tank and drawing row arrays to the row count, then loads each expected
        ''' plate file rXpY.pla for plate 1 to the row's maximum. Missing files are skipped, so a
        ''' row can keep gaps. An error on one plate is shown in a message box and the loop goes on
        ''' with the next plate.
        ''' </summary>
        Private Sub FillTankDataControl()
            Dim GD As New GraphicsData
            Dim TD As New TankData
            Dim T As New TransData

            Dim Row As Integer
            Dim Plate As Integer
            Dim NumberOfPlates As Integer

            ReDim Preserve GraphicsData.DrawData.Row(AvailableFiles.Length - 1)
            ReDim Preserve TankData.Tank.Row(AvailableFiles.Length - 1)
            ReDim TankData.Tank.Comments(0)

            For Row = 0 To AvailableFiles.Length - 1
                NumberOfPlates = AvailableFiles(Row)
                ' Rows with no files get no plates here.
                If AvailableFiles(Row) = 0 Then Continue For
                For Plate = 0 To NumberOfPlates - 1
                    Try
                        Dim StraightPlateFileName As String
                        Dim NewLocation As String
                        StraightPlateFileName = "r" & Row + 1 & "p" & Plate + 1 & ".pla"
                        NewLocation = DirectoryString & "\" & StraightPlateFileName
                        If (New FileInfo(NewLocation).Exists) Then


                            Dim NumberOfTrans As Integer
                            ReadData(NewLocation)
                            ' A plate is only stored when SplitData accepts its header, i.e. one
                            ' of its first two lines starts with "row".
                            If SplitData() Then
                                ' The number of transverse files decides which distance filter
                                ' FillTankData applies to the readings.
                                NumberOfTrans = T.CheckForTrans(NewLocation)
                                FillTankData(Row, Plate, NumberOfTrans)
                                ' Transverse data must be loaded before NOT data, because
                                ' ReadNotControl writes into the Transverse entries that
                                ' ReadTransControl creates.
                                ReadTransControl(NewLocation, Row, Plate)
                                Try
                                    ReadNotControl(NewLocation, Row, Plate)
                                Catch ex As Exception

                                End Try
                                TankData.Tank.NewDataType = False
                                Form1.LowerLabel = "Processing Plate " & Plate + 1 & " of " & NumberOfPlates & ", from Row " & Row + 1 & " of " & AvailableFiles.Length
                            End If

                        End If
                    Catch ex As Exception
                        MsgBox(ex.ToString)
                    End Try
                Next
            Next
        End Sub

        ''' <summary>
        ''' Reads every line of the file into appending. The array is sized one past the lines read,
        ''' so it ends with an empty slot. On a read error, a message box is shown and the lines
        ''' read so far are kept.
        ''' </summary>
        Private Function ReadData(ByVal filename As String) As Boolean

            Dim stream As Stream = File.Open(filename, FileMode.Open, FileAccess.Read)
            Dim reader As StreamReader = New StreamReader(stream)

            Dim CountData As Integer = 0

            Try
                While reader.Peek() <> -1
                    ReDim Preserve appending(CountData + 1)
                    appending(CountData) = reader.ReadLine()
                    CountData = CountData + 1
                End While
            Catch ex As Exception
                MsgBox(ex.Message(), MsgBoxStyle.Critical, "Exception")
                reader.Close()
                stream.Close()
            End Try
            reader.Close()
            stream.Close()
        End Function

        ''' <summary>
        ''' Splits each stored line on tabs into Words and checks for the "row" header line. If the
        ''' header is on the second line rather than the first, every line is moved up by one so
        ''' that Words(0) is always the header. Returns False only when neither of the first two
        ''' lines begins exactly with "row".
        ''' </summary>
        Private Function SplitData() As Boolean

            Dim i As Integer
            Dim y As Boolean
            Dim h As Boolean
            ' Sized to one entry per real line, leaving out appending's trailing empty slot.
            ReDim Preserve Words(appending.Length - 2)
            y = False

            h = False
            Try
                For i = 0 To appending.Length - 2
                    Words(i) = appending(i).Split(vbTab)

                    If Words(0)(0) <> "row" Then
                        SplitData = False
                    Else
                        y = True
                    End If
                    If y = False And i = 1 Then
                        If Words(1)(0) <> "row" Then
                            SplitData = False
                            Exit Function
                        Else
                            h = True
                        End If
                    End If
                    If i = 8 Then
                        If Words(i)(1) <> "Raster" Then
                            Words(i)(1) = "Fixed"
                        End If
                    End If
                    SplitData = True
                Next
                SplitData = True
                ' Shifting drops the first line and trims the last entry, so Words then has one
                ' fewer line.
                If h = True Then
                    Dim Counter As Integer
                    For Counter = 0 To Words.Length - 2

                        Words(Counter) = Words(Counter + 1)
                    Next
                    ReDim Preserve Words(Words.Length - 2)

                End If
            Catch ex As Exception
                MsgBox(ex.ToString())
            End Try
        End Function

        ''' <summary>
        ''' Fills header fields and one plate of one row from Words, then builds every longitudinal
        ''' track and its defect list from the track blocks in appending. Readings below
        ''' Common.CommonAtt.importThreshold loss are dropped. Which distance filter applies depends
        ''' on NoOfTrans. Each kept defect is also counted into the loss bands through Stats.
        ''' </summary>
        Private Sub FillTankData(ByVal Row As Integer, ByVal Plate As Integer, ByVal NoOfTrans As Integer)
            Dim TD As New TankData
            Dim count As Integer
            Dim CountRow As Integer
            Dim CountPlate As Integer
            Dim CountTrack As Integer
            Dim CountNumTrack As Integer
            Dim CountLowLimit As Integer
            Dim CountChannel As Integer = 0
            Dim CountPlateLength As Integer
            Array.Clear(TankData.Tank.shapes.Shapes, 0, TankData.Tank.shapes.Shapes.Length)

            ' Tank-level header fields are rewritten for every plate, so the last plate processed
            ' sets them.
            TankData.Tank.Client = GetClient()
            TankData.Tank.Company = GetCompany()
            TankData.Tank.Location = GetLocation()
            TankData.Tank.TankID = GetTankID()

            TankData.Tank.Row(Row).NoOfPlatesInRow = AvailableFiles(Row)
            TankData.Tank.Row(Row).ID = Convert.ToInt32(CStr(Row + 1))

            'Row NumberAdded to solve issue with Row being copied as value type not reference type.
            ReDim Preserve TankData.Tank.Row(Row).Plates(TankData.Tank.Row(Row).NoOfPlatesInRow - 1)

            ' IDs join the 1-based numbers as digits, e.g. row 2, plate 11 gives "211", which
            ' becomes 211; track IDs join plate and track the same way.
            TankData.Tank.Row(Row).Plates(Plate).ID = Convert.ToInt32(Row + 1 & Plate + 1)
            TankData.Tank.Row(Row).Plates(Plate).Row = GetRow()
            TankData.Tank.Row(Row).Plates(Plate).PlateNumber = GetPlate()
            TankData.Tank.Row(Row).Plates(Plate).Operator = GetOperator()
            TankData.Tank.Row(Row).Plates(Plate).Dates = GetDate()
            TankData.Tank.Row(Row).Plates(Plate).PlateOrientation = GetPlateOrientation()
            TankData.Tank.Row(Row).Plates(Plate).TankDatum = GetTankDatum()
            TankData.Tank.Row(Row).Plates(Plate).PlateWidth = GetPlateWidth()
            TankData.Tank.Row(Row).Plates(Plate).PlateLength = GetPlateLength()
            TankData.Tank.Row(Row).Plates(Plate).NoOfTracks = NumberOfTracks()
            TankData.Tank.Row(Row).Plates(Plate).ScanMethod = GetScanMode()
            TankData.Tank.Row(Row).Plates(Plate).SideOffset = Common.CommonAtt.SideOffset
            ReDim TankData.Tank.Row(Row).Plates(Plate).Vacuum(0)
            ReDim TankData.Tank.Row(Row).Plates(Plate).PatchPlate(0)
            CountNumTrack = TankData.Tank.Row(Row).Plates(Plate).NoOfTracks


            ReDim Preserve TankData.Tank.Row(Row).Plates(Plate).Track(CountNumTrack - 1)
            For CountTrack = 0 To CountNumTrack - 1

                TankData.Tank.Row(Row).Plates(Plate).Track(CountTrack).ID = Convert.ToInt32(Plate + 1 & CountTrack + 1)
                TankData.Tank.Row(Row).Plates(Plate).Track(CountTrack).Length = GetTrackLength(CountTrack)
                ' GetTrackData returns -1 when a track block has no reading lines, so such tracks
                ' get no DefectArr.
                If GetTrackData(CountTrack) >= 0 Then
                    TankData.Tank.Row(Row).Plates(Plate).Track(CountTrack).NoOfReadings = GetTrackData(CountTrack)
                    ' Readings farther than 250 from the plate end are dropped when two transverse
                    ' files exist, e.g. plate length 6000 gives an upper limit of 5750.
                    CountLowLimit = GetPlateLength() - 250
                    Dim NumberOfReadings As Integer = TankData.Tank.Row(Row).Plates(Plate).Track(CountTrack).NoOfReadings
                    ' Presized to all readings; the filtered branches resize it again to the
                    ' number of kept readings as they go. Any NoOfTrans other than 0, 1 or 2
                    ' leaves this presized array unfilled.
                    ReDim Preserve TankData.Tank.Row(Row).Plates(Plate).Track(CountTrack).DefectArr(NumberOfReadings - 1)
                    Try
                        If NoOfTrans = 1 Then

                            For count = 0 To NumberOfReadings - 1
                                CountPlateLength = CInt(TrackData(count)(2))
                                ' With one transverse file, only readings at distance 250 or more
                                ' with loss at or above the threshold are kept, and they are
                                ' packed to the front of DefectArr.
                                If CountPlateLength >= 250 AndAlso CDbl(TrackData(count)(3)) >= Common.CommonAtt.importThreshold Then
                                    CountChannel += 1
                                    ReDim Preserve TankData.Tank.Row(Row).Plates(Plate).Track(CountTrack).DefectArr(CountChannel - 1)

                                    TankData.Tank.Row(Row).Plates(Plate).Track(CountTrack).DefectArr(CountChannel - 1).Channel = CInt(TrackData(count)(1))
                                    TankData.Tank.Row(Row).Plates(Plate).Track(CountTrack).DefectArr(CountChannel - 1).Distance = CInt(TrackData(count)(2))
                                    TankData.Tank.Row(Row).Plates(Plate).Track(CountTrack).DefectArr(CountChannel - 1).Loss = CInt(TrackData(count)(3))
                                    TankData.Tank.Row(Row).Plates(Plate).Track(CountTrack).DefectArr(CountChannel - 1).Type = "Floormap 2000"
                                    Stats(TankData.Tank.Row(Row).Plates(Plate).Track(CountTrack).DefectArr(CountChannel - 1).Loss, Row, Plate, CountTrack, False)
                                End If
                            Next

                        ElseIf NoOfTrans = 2 Then
                            For count = 0 To NumberOfReadings - 1
                                If CDbl(TrackData(count)(3)) >= Common.CommonAtt.importThreshold Then
                                    CountPlateLength = CInt(TrackData(count)(2))
                                    ' With two transverse files, readings are kept only between
                                    ' 250 and plate length - 250, inclusive.
                                    If CountPlateLength >= 250 AndAlso CountPlateLength <= CountLowLimit Then
                                        CountChannel += 1
                                        ReDim Preserve TankData.Tank.Row(Row).Plates(Plate).Track(CountTrack).DefectArr(CountChannel - 1)
                                        TankData.Tank.Row(Row).Plates(Plate).Track(CountTrack).DefectArr(CountChannel - 1).Channel = CInt(TrackData(count)(1))
                                        TankData.Tank.Row(Row).Plates(Plate).Track(CountTrack).DefectArr(CountChannel - 1).Distance = CInt(TrackData(count)(2))
                                        TankData.Tank.Row(Row).Plates(Plate).Track(CountTrack).DefectArr(CountChannel - 1).Loss = CInt(TrackData(count)(3))
                                        TankData.Tank.Row(Row).Plates(Plate).Track(CountTrack).DefectArr(CountChannel - 1).Type = "Floormap 2000"
                                        Stats(TankData.Tank.Row(Row).Plates(Plate).Track(CountTrack).DefectArr(CountChannel - 1).Loss, Row, Plate, CountTrack, False)
                                    End If
                                End If
                            Next

                        ElseIf NoOfTrans = 0 Then
                            For count = 0 To NumberOfReadings - 1
                                If CDbl(TrackData(count)(3)) >= Common.CommonAtt.importThreshold Then
                                    ' With no transverse file, there is no distance filter and
                                    ' entries keep their reading index. Skipped readings therefore
                                    ' leave default entries, and the array ends at the last kept
                                    ' reading.
                                    ReDim Preserve TankData.Tank.Row(Row).Plates(Plate).Track(CountTrack).DefectArr(count)
                                    TankData.Tank.Row(Row).Plates(Plate).Track(CountTrack).DefectArr(count).Channel = CInt(TrackData(count)(1))
                                    TankData.Tank.Row(Row).Plates(Plate).Track(CountTrack).DefectArr(count).Distance = CInt(TrackData(count)(2))
                                    TankData.Tank.Row(Row).Plates(Plate).Track(CountTrack).DefectArr(count).Loss = CInt(TrackData(count)(3))
                                    TankData.Tank.Row(Row).Plates(Plate).Track(CountTrack).DefectArr(count).Type = "Floormap 2000"
                                    Stats(TankData.Tank.Row(Row).Plates(Plate).Track(CountTrack).DefectArr(count).Loss, Row, Plate, CountTrack, False)
                                End If
                            Next

                        End If
                        ' The packed-defect counter must restart for each track, including after a
                        ' conversion error in a reading.
                        CountChannel = 0
                    Catch ex As Exception
                        CountChannel = 0
                    End Try
                End If
            Next
        End Sub

        Private Function GetClient() As String
            Try
                GetClient = Words(2)(1)
            Catch ex As NullReferenceException
                GetClient = ""
            End Try
        End Function

        Private Function GetCompany() As String
            Try
                GetCompany = Words(1)(1)
            Catch ex As NullReferenceException
                GetCompany = ""
            End Try
        End Function

        Private Function GetLocation() As String
            Try
                GetLocation = Words(4)(1)
            Catch ex As NullReferenceException
                MsgBox("No Data loaded or available", MsgBoxStyle.Exclamation, "Data Exception")
                GetLocation = ""
            End Try
        End Function

        Private Function GetTankID() As String
            Try
                GetTankID = Words(3)(1)
            Catch NullRef As NullReferenceException
                GetTankID = ""
                MsgBox("No Data loaded or available", MsgBoxStyle.Exclamation, "Data Exception")
            Catch ex As Exception
                MsgBox(ex.ToString(), MsgBoxStyle.Critical, "Data Exception")
                GetTankID = ""
            End Try
        End Function

        Private Function GetRow() As String
            Try
                GetRow = Words(0)(1)
            Catch ex As Exception
                MsgBox(ex.ToString, MsgBoxStyle.Critical, "Data Exception")
                GetRow = ""
            End Try
        End Function

        Private Function GetPlate() As Integer
            Try
                ' Plate number is the fourth tab field of the "row" header line.
                GetPlate = Words(0)(3)
            Catch NullRef As NullReferenceException
                MsgBox("No Data loaded or available", MsgBoxStyle.Exclamation, "Data Exception")
                GetPlate = ""
            End Try
        End Function

        Private Function GetOperator() As String
            Try
                If Words(5)(0).ToLower = "operator" Then
                    GetOperator = Words(5)(1)
                Else
                    Try
                        GetOperator = Words(4)(1)
                    Catch ex As Exception
                        GetOperator = "N/A"
                    End Try
                End If
            Catch NullRef As NullReferenceException
                GetOperator = "N/A"
            End Try
        End Function

        ''' <summary>
        ''' Also copies the date to the tank, so the tank's inspection date is the one from the last
        ''' plate read.
        ''' </summary>
        Private Function GetDate() As String
            Try
                Dim TD As New TankData
                GetDate = Words(11)(1)
                TankData.Tank.InspDate = GetDate
            Catch ex As NullReferenceException
                GetDate = ""
            End Try
        End Function

        ''' <summary>
        ''' Like the other layout-dependent getters, it checks the label at the longer layout's line
        ''' and otherwise takes the line one above. Labels are compared in lower case.
        ''' </summary>
        Private Function GetPlateOrientation() As String
            Try
                If Words(6)(0).ToLower = "plate orientation" Then
                    GetPlateOrientation = Words(6)(1)
                Else
                    Try
                        GetPlateOrientation = Words(5)(1)
                    Catch ex As Exception
                        GetPlateOrientation = ""
                    End Try
                End If
            Catch NullRef As NullReferenceException
                MsgBox("No Data loaded or available", MsgBoxStyle.Exclamation, "Data Exception")
                GetPlateOrientation = ""
            End Try
        End Function

        Private Function GetTankDatum() As String
            Try
                If Words(7)(0).ToLower = "plate reference" Then
                    GetTankDatum = Words(7)(1)
                Else
                    GetTankDatum = Words(6)(1)
                End If
            Catch NullRef As NullReferenceException
                GetTankDatum = ""
            End Try
        End Function

        Private Function GetPlateLength() As Integer
            Try

                If Words(9)(0).ToLower = "plate length" Then
                    GetPlateLength = Convert.ToInt32(Words(9)(1))
                Else
                    GetPlateLength = Convert.ToInt32(Words(8)(1))
                End If
            Catch ex As NullReferenceException
                MsgBox("No Data loaded or available", MsgBoxStyle.Exclamation, "Data Exception")
                GetPlateLength = ""
            End Try
        End Function

        Private Function GetPlateWidth() As Integer
            Try
                If Words(10)(0).ToLower = "plate width" Then
                    GetPlateWidth = CInt(Words(10)(1))
                Else
                    GetPlateWidth = CInt(Words(9)(1))
                End If
            Catch NullRef As NullReferenceException
                MsgBox("No Data loaded or available", MsgBoxStyle.Exclamation, "Data Exception")
                GetPlateWidth = ""
            End Try
        End Function

        Private Function NumberOfTracks() As Integer
            Try
                If Words(14)(0).ToLower = "maxtracks" Then
                    NumberOfTracks = Convert.ToInt32(Words(14)(1))
                Else
                    NumberOfTracks = Convert.ToInt32(Words(13)(1))
                End If
            Catch NullRef As NullReferenceException
                MsgBox("No Data loaded or available", MsgBoxStyle.Exclamation, "Data Exception")
                NumberOfTracks = ""
            End Try
        End Function

        Private Function GetScanMode() As String
            Try
                If Words(8)(0).ToLower = "scan mode" Then
                    GetScanMode = Words(8)(1)
                Else
                    GetScanMode = Words(7)(1)
                End If
            Catch NullRef As NullReferenceException
                MsgBox("No Data loaded or available", MsgBoxStyle.Exclamation, "Data Exception")
                GetScanMode = ""
            End Try
        End Function

        ''' <summary>
        ''' Returns the length of the track at zero-based position index from the track table in the
        ''' header. The newer table starts at a "Track&lt;TAB&gt;Length" line and has the length in
        ''' field 1 of the line after the marker plus index. The older table is recognised by its
        ''' five-column heading and has the length in field 4 of the marker line plus index.
        ''' </summary>
        Private Function GetTrackLength(index As Integer) As Integer
            Dim I As Integer
            Dim Track As String
            Dim j As Integer
            Dim NumberOfTracks As Integer
            Dim TrackLength As Integer

            Dim Old As Boolean
            Track = "Track" & vbTab & "Length"
            I = FindMarker(Track)

            ' FindMarker returns 0 when the line is absent, and that is the value tested here.
            If I = Nothing Then
                Track = "Track" & vbTab & "Largest" & vbTab & "Channel" & vbTab & "Distance" & vbTab & "Length"
                I = FindMarker(Track)
                Old = True
            End If

            NumberOfTracks = Me.NumberOfTracks()
            ' Positions beyond the declared track count return 0.
            If index <= NumberOfTracks - 1 Then
                If Old = True Then
                    TrackLength = CInt(Words(I + index)(4))
                Else
                    TrackLength = CInt(Words(I + index + 1)(1))
                End If
            End If
            Return TrackLength

        End Function

        Private Function GetTrackData(ByVal Num As Integer) As Integer
            Dim I As Integer
            Dim Track As String = "Track:" & vbTab & CStr(Num + 1)
            Dim j As Integer
            I = FindMarker(Track)
            j = FindMarker("Track_End", I)
            Dim counter As Integer = 0

            ' Sized one larger than the reading count. The loop below copies the first reading
            ' line again into that last slot before exiting, and callers only read the first
            ' counter - 1 entries.
            ReDim Preserve TrackData(j - I - 2)
            Try
                While I + 2 < j
                    For index = I + 2 To j - 1
                        TrackData(counter) = appending(index).Split
                        counter += 1
                        If counter = j - I - 1 Then
                            GoTo found1
                        End If
                    Next
                End While
found1:
            Catch ex As Exception

            End Try
            Return counter - 1
        End Function

        ''' <summary>
        ''' Returns the index of the first line in appending that exactly equals Marker, or 0 when
        ''' there is none. Running past the end of the array is caught and also gives 0.
        ''' </summary>
        Private Function FindMarker(ByVal Marker As String) As Integer
            Try
                For Counter = 0 To appending.Length
                    If appending(Counter) = Marker Then
                        FindMarker = Counter
                        Exit Function
                    End If
                Next
            Catch ex As Exception
            End Try
        End Function

        ''' <summary>
        ''' Same search, but from StartingPos onward, so the returned "Track_End" belongs to the
        ''' block after that marker.
        ''' </summary>
        Private Function FindMarker(ByVal Marker As String, ByVal StartingPos As Integer) As Integer
            Try
                Dim X As Integer = StartingPos
                For Counter = X To appending.Length
                    If appending(Counter) = Marker Then
                        FindMarker = Counter
                        Exit Function
                    End If
                Next
            Catch ex As Exception
            End Try
        End Function

        ''' <summary>
        ''' Loads NOT regions from the plate's .not file into the plate's tracks and transverse
        ''' tracks. Field 0 picks the target: 101 is the first transverse track, 102 the second, and
        ''' any other value is a 1-based longitudinal track number. Fields 1 and 2 are start and
        ''' end.
        ''' </summary>
        Private Sub ReadNotControl(ByVal FileName As String, ByVal Row As Integer, ByVal Plate As Integer)
            Dim Arr As Integer
            Dim Track As Integer
            Dim Dir As String
            Dim File As String
            Dim TD As New TankData
            Dim E As New NotData
            Dim T As New TransData
            If E.CheckForNot(FileName) Then
                Dim Number As Integer = NotData.ArrayNotData.Length
                Dim Counter As Integer
                Try
                    ' Each track starts with one empty slot; longitudinal NOTs are written into
                    ' that spare slot and a new spare is added each time.
                    For First = 0 To TankData.Tank.Row(Row).Plates(Plate).Track.Length - 1
                        ReDim Preserve TankData.Tank.Row(Row).Plates(Plate).Track(First).NotsArr(0)
                    Next
                Catch ex As Exception
                    MsgBox(ex.ToString)
                End Try
                Try
                    Dim Not101 As Integer = 0
                    Dim Not102 As Integer = 0
                    For Counter = 0 To Number - 1
                        Track = CInt(NotData.ArrayNotData(Counter)(0))

                        ' First-transverse NOT IDs are "1" joined to the zero-based index, so they
                        ' run 10, 11, 12 and so on.
                        If Convert.ToInt32(NotData.ArrayNotData(Counter)(0)) = 101 Then
                            Dim HighestNot = Not101
                            ReDim Preserve TankData.Tank.Row(Row).Plates(Plate).Transverse(0).NotsArr(HighestNot)
                            TankData.Tank.Row(Row).Plates(Plate).Transverse(0).ID = Convert.ToInt32(Plate + 1 & 1)
                            TankData.Tank.Row(Row).Plates(Plate).Transverse(0).NotsArr(HighestNot).Start = CInt(NotData.ArrayNotData(Counter)(1))
                            TankData.Tank.Row(Row).Plates(Plate).Transverse(0).NotsArr(HighestNot).Ends = CInt(NotData.ArrayNotData(Counter)(2))
                            TankData.Tank.Row(Row).Plates(Plate).Transverse(0).NotsArr(HighestNot).ID = Convert.ToInt32(1 & HighestNot)
                            Not101 += 1
                        ElseIf Convert.ToInt32(NotData.ArrayNotData(Counter)(0)) = 102 Then
                            ReDim Preserve TankData.Tank.Row(Row).Plates(Plate).Transverse(1).NotsArr(Not102)
                            Dim HighestNot As Integer
                            Try
                                ' The array was just sized to Not102 + 1, so HighestNot - 1 equals
                                ' Not102. IDs run 21, 22 and so on.
                                HighestNot = TankData.Tank.Row(Row).Plates(Plate).Transverse(1).NotsArr.GetUpperBound(0) + 1
                                ReDim Preserve TankData.Tank.Row(Row).Plates(Plate).Transverse(1).NotsArr(HighestNot - 1)
                                TankData.Tank.Row(Row).Plates(Plate).Transverse(1).NotsArr(HighestNot - 1).ID = Convert.ToInt32(2 & HighestNot)
                                TankData.Tank.Row(Row).Plates(Plate).Transverse(1).NotsArr(HighestNot - 1).Start = CInt(NotData.ArrayNotData(Counter)(1))
                                TankData.Tank.Row(Row).Plates(Plate).Transverse(1).NotsArr(HighestNot - 1).Ends = CInt(NotData.ArrayNotData(Counter)(2))
                                Not102 += 1
                            Catch ex As Exception
                                MsgBox(ex.ToString)
                            End Try
                        Else
                            ' Writes into the spare last slot, e.g. the third NOT of track 4 fills
                            ' index 2 with ID 42, then the array grows so a new spare follows.
                            Dim HighestNot = TankData.Tank.Row(Row).Plates(Plate).Track(Track - 1).NotsArr.GetUpperBound(0)
                            TankData.Tank.Row(Row).Plates(Plate).Track(Track - 1).NotsArr(HighestNot).ID = Convert.ToInt32(Track & HighestNot)
                            TankData.Tank.Row(Row).Plates(Plate).Track(Track - 1).NotsArr(HighestNot).TrackNumber = CInt(NotData.ArrayNotData(Counter)(0))
                            TankData.Tank.Row(Row).Plates(Plate).Track(Track - 1).NotsArr(HighestNot).Start = CInt(NotData.ArrayNotData(Counter)(1))
                            TankData.Tank.Row(Row).Plates(Plate).Track(Track - 1).NotsArr(HighestNot).Ends = CInt(NotData.ArrayNotData(Counter)(2))
                            ReDim Preserve TankData.Tank.Row(Row).Plates(Plate).Track(Track - 1).NotsArr(HighestNot + 1)
                            Track = 0
                        End If
                    Next
                Catch ex As Exception
                End Try
                ' Drops each track's trailing spare slot; a track with no NOTs ends with an empty
                ' array.
                For Arr = 0 To TankData.Tank.Row(Row).Plates(Plate).Track.Length - 1
                    Dim Number1 = TankData.Tank.Row(Row).Plates(Plate).Track(Arr).NotsArr.GetUpperBound(0)
                    ReDim Preserve TankData.Tank.Row(Row).Plates(Plate).Track(Arr).NotsArr(Number1 - 1)
                Next

            End If
            ' The shared NOT lines are cleared for every plate, whether or not a .not file was
            ' found, so the next plate cannot reuse them.
            ReDim NotData.ArrayNotData(0)
        End Sub

        ''' <summary>
        ''' Loads the plate's transverse files and creates one Transverse entry per file slot
        ''' counted by CheckForTrans. Index 0 is filled by tr1; every later index calls tr2, which
        ''' always reads w(1) and writes Transverse(1).
        ''' </summary>
        Private Sub ReadTransControl(ByVal FileName As String, ByVal Row As Integer, ByVal Plate As Integer)
            Dim TD As New TankData
            Dim T As New TransData
            If T.CheckForTrans(FileName) > 0 Then
                Try
                    Dim Number As Integer = TransData.w.Length
                    ReDim Preserve TankData.Tank.Row(Row).Plates(Plate).Transverse(Number - 1)
                    For Countt = 0 To Number - 1
                        If Countt < 1 Then
                            T.tr1(Row, Plate)
                        Else
                            T.tr2(Row, Plate)
                        End If
                    Next
                Catch ex As Exception
                End Try
            End If
        End Sub

    End Class

    ''' <summary>
    ''' Reads a plate's .not file into shared arrays that ObtainOldData.ReadNotControl then
    ''' consumes.
    ''' </summary>
    Public Class NotData
        Public Shared u() As String
        Public Shared ArrayNotData()() As String


        ''' <summary>
        ''' Looks for a file with the same folder and name as the given path but the extension .not.
        ''' Returns True only when it exists and is read and split without an exception, and False
        ''' otherwise.
        ''' </summary>
        Public Function CheckForNot(ByVal Dir As String) As Boolean
            Dim File As String
            Dim Directory As String
            Dim ArrayIndex As Integer
            Dim Exists As Boolean
            Dim FileName As String

            Try
                FileName = Path.GetFileNameWithoutExtension(Dir)
                Dir = Path.GetDirectoryName(Dir)
            Catch ex As Exception
                Exit Function
            End Try

            File = Dir & "\" & FileName & ".not"

            Exists = System.IO.File.Exists(File)

            Try
                If Exists Then

                    Dim stream As Stream = System.IO.File.Open(File, FileMode.Open, FileAccess.Read)
                    Dim reader As StreamReader = New StreamReader(stream)
                    ArrayIndex = 0
                    While reader.Peek() <> -1
                        ReDim Preserve u(ArrayIndex)
                        u(ArrayIndex) = reader.ReadLine()

                        ArrayIndex += 1

                    End While
                    reader.Close()
                    stream.Close()
                    SplitNotData()
                    CheckForNot = True
                End If
            Catch ex As Exception

            End Try

        End Function

        Private Sub SplitNotData()
            Dim u1 As Integer
            Try
                For u1 = 1 To u.Length - 1

                    ReDim Preserve ArrayNotData(u.Length - 2)
                    ArrayNotData(u1 - 1) = u(u1).Split(vbTab)
                Next
            Catch ex As Exception
                ArrayNotData(u1)(0) = 1
            End Try
        End Sub
    End Class

    ''' <summary>
    ''' Reads a plate's transverse files .tr1 to .tr9 into shared arrays: raw lines in TransTemp and
    ''' tab-split lines in w, indexed by file number minus one.
    ''' </summary>
    Public Class TransData
        Public Shared TransTemp()() As String

        Public Shared w()()() As String
        Private Shared IsData As Boolean

        ''' <summary>
        ''' Strips the last four characters of the path, normally ".pla", then probes .tr1 to .tr9.
        ''' Returns the slot count of w after the last file found, e.g. only .tr2 present gives 2,
        ''' and returns 0 when none exist.
        ''' </summary>
        Public Function CheckForTrans(ByVal Dir As String) As Integer
            Dim TransFile As String

            Try
                Dir = Dir.Remove(Dir.Length - 4, 4)
            Catch ex As Exception
                Exit Function
            End Try
            Dim Tran As Integer = 0
            Do
                ReDim Preserve TransTemp(Tran)
                TransFile = Dir & ".tr" & Tran + 1
                If File.Exists(TransFile) Then
                    Dim stream As Stream = File.Open(TransFile, FileMode.Open, FileAccess.Read)
                    Dim reader As StreamReader = New StreamReader(stream)
                    Dim CountLine As Integer = 0
                    Try

                        While reader.Peek() <> -1

                            ReDim Preserve TransTemp(Tran)(CountLine)
                            TransTemp(Tran)(CountLine) = reader.ReadLine
                            CountLine += 1

                        End While
                        ' w is resized to this file's slot, so its length follows the last file
                        ' that exists.
                        ReDim Preserve w(Tran)
                        SplitTransData(Tran)
                    Catch ex As Exception
                        MsgBox(ex)
                    End Try

                    IsData = True
                    CheckForTrans = w.Length
                    reader.Close()
                    stream.Close()
                End If
                Tran += 1
            Loop Until Tran > 8

        End Function

        Private Sub SplitTransData(ByVal TransTrackNUM As Integer)
            Try
                For counter = 0 To TransTemp(TransTrackNUM).Length - 1
                    ReDim Preserve w(TransTrackNUM)(TransTemp(TransTrackNUM).Length - 1)
                    w(TransTrackNUM)(counter) = TransTemp(TransTrackNUM)(counter).Split(vbTab)
                Next
            Catch ex As Exception

            End Try
        End Sub

        Public Sub tr1(ByVal Row As Integer, ByVal Plate As Integer)
            Dim T1 As Integer
            Dim TD As New TankData
            Dim Import As New GetOldData.ObtainOldData
            Dim TP As New GetOldData.TransData
            Dim NumberOfExtracts As Integer = w(0).Length
            TankData.Tank.Row(Row).Plates(Plate).Transverse(0).ScanDirection = "SAME"
            TankData.Tank.Row(Row).Plates(Plate).Transverse(0).Length = GetTrackLength(0)
            TankData.Tank.Row(Row).Plates(Plate).Transverse(0).DistanceY = GetStart(0)
            TankData.Tank.Row(Row).Plates(Plate).Transverse(0).DistanceX = Common.CommonAtt.SideOffset
            TankData.Tank.Row(Row).Plates(Plate).Transverse(0).ID = Convert.ToInt32(Plate + 1 & 1)
            ' Sized to leave out the header lines; readings stay at index line - 4, so readings
            ' below the threshold leave default entries.
            ReDim Preserve TankData.Tank.Row(Row).Plates(Plate).Transverse(0).DefectArr(NumberOfExtracts - 6)
            ReDim Preserve TankData.Tank.Row(Row).Plates(Plate).Transverse(0).NotsArr(0)
            Try
                For T1 = 4 To NumberOfExtracts - 1
                    If w(0)(T1)(0) = "Track_End" Then
                        Exit For
                    End If
                    ' A first field that is not numeric makes CDbl throw, which shows a message
                    ' box and stops this track's readings.
                    If CDbl(w(0)(T1)(0)) <> Double.NaN AndAlso CDbl(w(0)(T1)(3)) >= Common.CommonAtt.importThreshold Then
                        TankData.Tank.Row(Row).Plates(Plate).Transverse(0).DefectArr(T1 - 4).Channel = CInt(w(0)(T1)(1))
                        TankData.Tank.Row(Row).Plates(Plate).Transverse(0).DefectArr(T1 - 4).Distance = CInt(w(0)(T1)(2))
                        TankData.Tank.Row(Row).Plates(Plate).Transverse(0).DefectArr(T1 - 4).Loss = CInt(w(0)(T1)(3))
                        TankData.Tank.Row(Row).Plates(Plate).Transverse(0).DefectArr(T1 - 4).Type = "Floormap 2000"
                        Import.Stats(TankData.Tank.Row(Row).Plates(Plate).Transverse(0).DefectArr(T1 - 4).Loss, Row, Plate, 0, True)
                    End If
                Next
            Catch ex As Exception
                MsgBox(ex.ToString)
            End Try
            Import = Nothing
        End Sub

        Public Sub tr2(ByVal Row As Integer, ByVal Plate As Integer)
            Dim T2 As Integer
            Dim TD As New TankData
            Dim Imp As New GetOldData.ObtainOldData
            Dim TP As New GetOldData.TransData
            Dim NumberOfExtracts As Integer = w(1).Length
            Dim ScanDirection As String = w(1)(0)(0)
            Try
                ScanDirection = ScanDirection.ToUpper()
                TankData.Tank.Row(Row).Plates(Plate).Transverse(1).ScanDirection = ScanDirection
                TankData.Tank.Row(Row).Plates(Plate).Transverse(1).Length = CInt(w(1)(2)(0))
                TankData.Tank.Row(Row).Plates(Plate).Transverse(1).DistanceY = CInt(w(1)(1)(0))
                ' Placed 275 before the plate end, e.g. plate length 6000 gives DistanceX 5725;
                ' PlateLength must already be set by FillTankData.
                TankData.Tank.Row(Row).Plates(Plate).Transverse(1).DistanceX = CInt((TankData.Tank.Row(Row).Plates(Plate).PlateLength) - 250.0 - 25)
                TankData.Tank.Row(Row).Plates(Plate).Transverse(1).ID = Convert.ToInt32(Plate + 1 & 2)
                ReDim Preserve TankData.Tank.Row(Row).Plates(Plate).Transverse(1).DefectArr(NumberOfExtracts - 6)
                ReDim Preserve TankData.Tank.Row(Row).Plates(Plate).Transverse(1).NotsArr(0)
            Catch ex As Exception
                MsgBox(ex.ToString)
            End Try
            Try
                For T2 = 5 To NumberOfExtracts - 1
                    If w(1)(T2)(0) = "Track_End" Then
                        Exit For
                    End If
                    If CDbl(w(1)(T2)(0)) <> Double.NaN AndAlso CDbl(w(1)(T2)(3)) >= Common.CommonAtt.importThreshold Then

                        TankData.Tank.Row(Row).Plates(Plate).Transverse(1).DefectArr(T2 - 5).Channel = CInt(w(1)(T2)(1))
                        TankData.Tank.Row(Row).Plates(Plate).Transverse(1).DefectArr(T2 - 5).Distance = CInt(w(1)(T2)(2))
                        TankData.Tank.Row(Row).Plates(Plate).Transverse(1).DefectArr(T2 - 5).Loss = CInt(w(1)(T2)(3))
                        TankData.Tank.Row(Row).Plates(Plate).Transverse(1).DefectArr(T2 - 5).Type = "Floormap 2000"
                        Imp.Stats(TankData.Tank.Row(Row).Plates(Plate).Transverse(1).DefectArr(T2 - 5).Loss, Row, Plate, 1, True)
                    End If
                Next
            Catch ex As Exception
                MsgBox(ex.ToString)
            End Try
            Imp = Nothing
        End Sub

        ''' <summary>
        ''' These helpers read fixed header lines of w, and only once any transverse file has been
        ''' read; otherwise they return 0.
        ''' </summary>
        Private Function GetStart(ByVal TransTrackNumber As Integer) As Integer
            If IsData = True Then
                GetStart = Convert.ToInt32(w(TransTrackNumber)(0)(0))
            End If
        End Function

        Private Function GetTrackLength(ByVal TransTrackNumber As Integer) As Integer
            If IsData = True Then
                GetTrackLength = Convert.ToInt32(w(TransTrackNumber)(1)(0))
            End If
        End Function

        Private Function GetTransverseTrackNumber(ByVal TransTrackNumber As Integer) As Integer
            If IsData = True Then
                GetTransverseTrackNumber = Convert.ToInt32(w(TransTrackNumber)(2)(1))
            End If
        End Function

    End Class

End Module
