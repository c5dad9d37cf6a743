' Builds the in-memory tank model from per-plate inspection files and reads the XML side files
' (inspection info, comments, obstructions) that go with a tank. FillTankDataControl sizes the
' shared TankData and GraphicsData row and annular arrays from AvailableFiles and
' AvailableAnnularData. For each file it calls ReadData, then a split step, then a fill step, and
' writes each successfully split plate to a binary file in an FMTemp folder under the temp
' directory. After resetting or resizing the plate arrays it reads those binary files back into
' TankData. The temp folder therefore carries plate data across that reset. Each XML reader
' validates its file against a schema next to the executable before deserializing it with
' XmlSerializer.
Imports System.Data.SqlClient
Imports System.IO
Imports System.Xml
Imports System.Xml.Schema
Imports System.Messaging
Imports System.Drawing.Drawing2D
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Threading
Imports System.Xml.Serialization
Partial Public Class GetNewData

    ''' <summary>
    ''' Loads every plate listed in AvailableFiles (index = zero-based row, value = plate count in
    ''' that row) and every annular plate number in AvailableAnnularData. When additional is False
    ''' the tank is rebuilt from scratch; when True, plates already present are kept and only
    ''' missing ones or missing surfaces are filled. surface selects which file extensions are read
    ''' and written.
    ''' </summary>
    Private Sub FillTankDataControl(ByVal additional As Boolean, ByVal surface As Common.SurfaceType, ByVal appendDefects_3D As Boolean)

        ' Param - additional indicates if more data is to be added to the existing tank.
        Dim readOnlyMode As Integer
        Dim O As New GraphicsData

        Dim i As Integer
        Dim j As Integer

        Dim plate As Integer
        Dim rowIndex As Integer
        Dim newplate As Integer

        Dim PlateFile As String
        Dim ppath As String

        Dim PlateFilename2 As String

        Dim formatter As BinaryFormatter

        Dim FileName As String
        Dim strmPlateFile As FileStream
        Dim CurrentLength As Int64
        Dim strmPlateFile2 As FileStream

        ' Additional mode never shrinks the row arrays here: they grow to AvailableFiles.Length or
        ' are re-dimensioned to their current length.
        If additional = True Then
            Dim NewRowsize As Integer
            Try
                If TankData.Tank.Row.Length < AvailableFiles.Length Then
                    ReDim Preserve GraphicsData.DrawData.Row(AvailableFiles.Length - 1)
                    ReDim Preserve TankData.Tank.Row(AvailableFiles.Length - 1)

                Else

                    ' ReDim Preserve to the current upper bound keeps every row, with a floor of
                    ' one element when the array is empty.
                    NewRowsize = TankData.Tank.Row.Length - 1

                    If NewRowsize < 0 Then
                        NewRowsize = 0
                    End If

                    ReDim Preserve GraphicsData.DrawData.Row(NewRowsize)
                    ReDim Preserve TankData.Tank.Row(NewRowsize)
                    ReDim Preserve TankData.Annular_tracks.Annular(AvailableAnnularData.Length - 1)
                    ReDim Preserve GraphicsData.DrawData.Annular_data(AvailableAnnularData.Length - 1)

                End If
            Catch ex As Exception
                ' Reached when the length checks throw, for example a NullReferenceException when
                ' Tank.Row is Nothing; only the single-row case is handled, sizing from that row's
                ' value.
                If AvailableFiles.Length = 1 Then
                    Dim num As Integer = AvailableFiles(0) - 1
                    ReDim Preserve GraphicsData.DrawData.Row(num)
                    ReDim Preserve TankData.Tank.Row(num)
                    Try
                        ReDim Preserve TankData.Annular_tracks.Annular(AvailableAnnularData.Length - 1)
                        ReDim Preserve GraphicsData.DrawData.Annular_data(AvailableAnnularData.Length - 1)
                    Catch ex2 As Exception
                    End Try
                End If
            End Try

        Else
            Try
                ' Without annular data the annular arrays still get two slots (indexes 0 and 1);
                ' any failure is ignored so plate loading continues.
                If AvailableAnnularData IsNot Nothing Then
                    ReDim Preserve TankData.Annular_tracks.Annular(AvailableAnnularData.Length - 1)
                    ReDim Preserve GraphicsData.DrawData.Annular_data(AvailableAnnularData.Length - 1)
                Else
                    ReDim Preserve TankData.Annular_tracks.Annular(1)
                    ReDim Preserve GraphicsData.DrawData.Annular_data(1)
                End If

            Catch ex As Exception

            End Try
            ' A fresh load sizes rows to exactly the file list and replaces all comments with a
            ' single empty slot.
            ReDim Preserve GraphicsData.DrawData.Row(AvailableFiles.Length - 1)

            ReDim Preserve TankData.Tank.Row(AvailableFiles.Length - 1)
            TankData.Tank.Comments = New DataStruct.Comment(0) {}

        End If

        '*** Retrieves the name of the directory that the plate data will be sterilized to.
        ppath = System.IO.Path.GetTempPath()

        If ppath = "" Then
            ppath = Environment.CurrentDirectory
        End If

        ' Temp folder for the per-plate binary files that are read back at the end of this method.
        ppath = ppath & "\FMTemp"

        '*** If the new data is just being added, then the pre-existing data doesn't need to be deleted.
        If additional = False Then
            Try
                ' Removing the whole folder on a fresh load keeps plate files from a previous tank
                ' from being read back into this one; a missing folder simply raises an ignored
                ' exception.
                System.IO.Directory.Delete(ppath, True)
            Catch ex As Exception

            End Try

        End If

        ' CreateDirectory does nothing if the folder already exists, so additional loads keep
        ' earlier plate files.
        System.IO.Directory.CreateDirectory(ppath)
        formatter = New BinaryFormatter()

        '*** If their are existing annular tracks, fill in the annular data.
        Try

            ' Each annular plate gets its own Try, so one unreadable file does not stop the rest.
            For Each plate In AvailableAnnularData
                Try
                    newplate = plate

                    ' Example: annular plate 4 with Top gives "A4.FM3Atop"; Both or any other
                    ' value gives "A4.fma".
                    Select Case surface
                        Case Common.SurfaceType.Both
                            PlateFilename2 = "A" & newplate & ".fma"
                        Case Common.SurfaceType.Top
                            PlateFilename2 = "A" & newplate & ".FM3Atop"
                        Case Common.SurfaceType.Bottom
                            PlateFilename2 = "A" & newplate & ".FM3Abot"
                        Case Else
                            PlateFilename2 = "A" & newplate & ".fma"
                    End Select

                    PlateFile = (DirectoryString & "\" & PlateFilename2)
                    Dim ff2 As New FileInfo(PlateFile)

                    If ff2.Exists = True Then
                        ReadData(PlateFile)

                        ' ReadData loads the raw file and the split step must succeed before
                        ' filling; annular plate numbers are 1-based, so plate - 1 is the array
                        ' slot.
                        If SplitData_annular_tracks() = True Then
                            Select Case surface
                                Case Common.SurfaceType.Both
                                    FillAnnularData(plate - 1, 0, additional)
                                Case Common.SurfaceType.Top
                                    FillAnnularData3D(plate - 1, 0, additional, Common.SurfaceType.Top)
                                Case Common.SurfaceType.Bottom
                                    FillAnnularData3D(plate - 1, 0, additional, Common.SurfaceType.Bottom)
                                Case Else
                                    FillAnnularData(plate - 1, 0, additional)
                            End Select

                        Else
                            ' Written when splitting fails; a file that is not on disk is skipped
                            ' without a log entry.
                            Dim log As New Import_logg
                            log.write_to_log(PlateFilename2 & " does not exist (annular data)")
                        End If

                    End If

                Catch ex As Exception

                End Try
            Next
        Catch ex As Exception

        End Try

        '*** Retrieves the new Plate Data.
        For j = 0 To AvailableFiles.Length - 1
            plate = AvailableFiles(j)

            ' Progress grows with both the row position and the running ImportPorgress counter,
            ' e.g. 4 rows, j = 2, counter now 3: 2/4 × 3 × 0.6 = 0.9, shown as 1.
            Common.CommonAtt.ImportPorgress += 1

            Form1.ProgVal = CInt((j / AvailableFiles.Length) * Common.CommonAtt.ImportPorgress * 0.6)

            If Form1.ProgVal < 0 Then
                Form1.ProgVal = 0
            End If

            ' Rows with zero plates are skipped.
            If AvailableFiles(j) = 0 Then
                GoTo endorz
            End If

            ' Example: j = 0, i = 2 with Top reads "r1p3.FM3top"; row and plate numbers in file
            ' names are 1-based, array slots are 0-based.
            For i = 0 To plate - 1

                Try
                    rowIndex = j
                    newplate = i

                    Select Case surface
                        Case Common.SurfaceType.Both
                            PlateFilename2 = "r" & rowIndex + 1 & "p" & newplate + 1 & ".fm2"
                        Case Common.SurfaceType.Top
                            PlateFilename2 = "r" & rowIndex + 1 & "p" & newplate + 1 & ".FM3top"
                        Case Common.SurfaceType.Bottom
                            PlateFilename2 = "r" & rowIndex + 1 & "p" & newplate + 1 & ".FM3bot"
                        Case Else
                            PlateFilename2 = "r" & rowIndex + 1 & "p" & newplate + 1 & ".fm2"
                    End Select

                    PlateFile = (DirectoryString & "\" & PlateFilename2)

                    Dim file_exist As New FileInfo(PlateFile)

                    If file_exist.Exists = True Then

                        ReadData(PlateFile)


                        If SplitData() = True Then

                            rowIndex = j
                            newplate = i
                            ' A fresh load fills every split plate; an additional load fills only
                            ' what is not yet present, and the rule differs by surface.
                            If additional = True Then
                                Select Case surface
                                    Case Common.SurfaceType.Top
                                        ' The top surface may create the row and plate slots if
                                        ' they do not exist yet, so later code can index
                                        ' Row(j).Plates(i).
                                        If CheckPlateIfPlateHasAlreadyBeenLoaded(rowIndex, newplate) = False Then
                                            If rowIndex + 1 > TankData.Tank.Row.Length Then
                                                ReDim Preserve TankData.Tank.Row(rowIndex + 1)
                                            End If
                                            If TankData.Tank.Row(rowIndex).Plates Is Nothing Then
                                                ReDim TankData.Tank.Row(rowIndex).Plates(0)
                                            End If
                                            If newplate + 1 > TankData.Tank.Row(rowIndex).Plates.Length Then
                                                ReDim Preserve TankData.Tank.Row(rowIndex).Plates(newplate)
                                            End If

                                            ' The loaded flag stops a second call with the same
                                            ' surface from filling the top data twice.
                                            If TankData.Tank.Row(j).Plates(i).Loaded_TopSurface = False Then
                                                FillTankData(j, i, readOnlyMode, 0, additional, surface, appendDefects_3D)
                                                TankData.Tank.Row(j).Plates(i).Loaded_TopSurface = True
                                            End If
                                        End If
                                    Case Common.SurfaceType.Bottom

                                        ' Bottom does not create slots, so the plate must already
                                        ' exist in the array; otherwise the exception is swallowed
                                        ' and the plate is skipped.
                                        If TankData.Tank.Row(j).Plates(i).Loaded_BottomSurface = False Then
                                            FillTankData(j, i, readOnlyMode, 0, additional, surface, appendDefects_3D)
                                            TankData.Tank.Row(j).Plates(i).Loaded_BottomSurface = True
                                        End If

                                    Case Else

                                        ' Plates that already have dimensions or an operator are
                                        ' left as they are.
                                        If CheckPlateIfPlateHasAlreadyBeenLoaded(rowIndex, newplate) = False Then
                                            FillTankData(j, i, readOnlyMode, 0, additional, surface, appendDefects_3D)
                                        End If
                                End Select
                            Else
                                FillTankData(j, i, readOnlyMode, 0, additional, surface, appendDefects_3D)
                            End If
                            ' Same row/plate naming as the input file, but written to the temp
                            ' folder with an extension per surface; Top and Bottom also set their
                            ' loaded flag here, even when the fill was skipped.
                            Select Case surface
                                Case Common.SurfaceType.Both
                                    FileName = ppath & "\r" & rowIndex + 1 & "p" & newplate + 1 & ".plf"
                                Case Common.SurfaceType.Top
                                    FileName = ppath & "\r" & rowIndex + 1 & "p" & newplate + 1 & ".3DTop"
                                    TankData.Tank.Row(j).Plates(i).Loaded_TopSurface = True
                                Case Common.SurfaceType.Bottom
                                    FileName = ppath & "\r" & rowIndex + 1 & "p" & newplate + 1 & ".3DBot"
                                    TankData.Tank.Row(j).Plates(i).Loaded_BottomSurface = True
                                Case Else
                                    FileName = ppath & "\r" & rowIndex + 1 & "p" & newplate + 1 & ".plf"
                            End Select

                            ' Serializes the plate data information into a .plf or .3Dtop /.3Dbot file.
                            strmPlateFile = New FileStream(FileName, FileMode.Create, FileAccess.ReadWrite)
                            ' BinaryFormatter requires the plate type to be serializable; this
                            ' file is the copy read back into TankData below.
                            formatter.Serialize(strmPlateFile, TankData.Tank.Row(rowIndex).Plates(newplate))
                            strmPlateFile.Close()

                        Else
                            Dim log As New Import_logg
                            log.write_to_log(PlateFilename2 & " does not exist")

                        End If
                    End If

                Catch ex As Exception
                End Try
            Next
endorz:
        Next

        ' Forces a collection after many large plate objects were created and dropped during the
        ' fill loop.
        GC.Collect()

        Form1.LowerLabel = "Collecting Complete"
        ' In additional mode, rows and each row's plate array only grow, to at least the counts in
        ' AvailableFiles, so plates from earlier loads keep their slots.
        If additional = True Then
            If TankData.Tank.Row.Length > AvailableFiles.Length Then
                Dim NewRowsize As Integer = TankData.Tank.Row.Length - 1
                If NewRowsize < 0 Then
                    NewRowsize = 0
                End If
                ReDim Preserve TankData.Tank.Row(NewRowsize)

            Else
                ReDim Preserve TankData.Tank.Row(AvailableFiles.Length - 1)
            End If

            For j = 0 To AvailableFiles.Length - 1
                Try
                    ' A row whose Plates is Nothing throws here and is left unchanged by the empty
                    ' Catch.
                    If TankData.Tank.Row(j).Plates.Length > AvailableFiles(j) Then

                        Dim NewPlateSize As Integer
                        Try
                            NewPlateSize = TankData.Tank.Row(j).Plates.Length - 1
                            If NewPlateSize < 0 Then
                                NewPlateSize = 0
                            End If
                        Catch ex As Exception
                            NewPlateSize = 0
                        End Try
                        ReDim Preserve TankData.Tank.Row(j).Plates(NewPlateSize)
                    Else
                        ReDim Preserve TankData.Tank.Row(j).Plates(AvailableFiles(j) - 1)
                    End If

                Catch ex As Exception

                End Try

            Next j
        Else
            ' ReDim without Preserve discards every row and plate array; from here on, plate data
            ' comes only from the temp files, and slots without a file stay at their default
            ' value. A count of 0 gives Plates(-1), an empty array.
            ReDim TankData.Tank.Row(AvailableFiles.Length - 1)
            For j = 0 To AvailableFiles.Length - 1
                ReDim TankData.Tank.Row(j).Plates(AvailableFiles(j) - 1)
            Next
        End If
        ' The extension must match the one used when writing, so only files for the current
        ' surface are read back.
        Select Case surface
            Case Common.SurfaceType.Both
                FileName = ".plf"
            Case Common.SurfaceType.Top
                FileName = ".3DTop"
            Case Common.SurfaceType.Bottom
                FileName = ".3DBot"
            Case Else
                FileName = ".plf"
        End Select
        For j = 0 To AvailableFiles.Length - 1
            plate = AvailableFiles(j)

            For i = 0 To plate - 1
                Try
                    Form1.LowerLabel = "De-serializing plate r" & j + 1 & "p" & i + 1 & FileName
                    ' Windows accepts the forward slash as a separator, so this path resolves to
                    ' the file written earlier.
                    PlateFilename2 = (ppath & "/r" & j + 1 & "p" & i + 1 & FileName)
                    strmPlateFile2 = New FileStream(PlateFilename2, FileMode.Open, FileAccess.ReadWrite)

                    CurrentLength = strmPlateFile2.Length
                    ' The whole file is locked while it is deserialized, so other processes cannot
                    ' write to that range during the read.
                    strmPlateFile2.Lock(0, CurrentLength)
                    strmPlateFile2.Flush()

                    ' Overwrites the slot with the stored copy; if the file is missing or
                    ' unreadable the exception is ignored and the slot keeps its current value.
                    TankData.Tank.Row(j).Plates(i) = CType(formatter.Deserialize(strmPlateFile2), DataStruct.Plate)

                    strmPlateFile2.Unlock(0, CurrentLength)
                    strmPlateFile2.Close()

                Catch ex As Exception
                End Try
            Next

        Next
    End Sub


    ''' <summary>
    ''' Returns True when the plate counts as already loaded, which tells additional loads to skip
    ''' filling it.
    ''' </summary>
    Private Function CheckPlateIfPlateHasAlreadyBeenLoaded(ByVal Row As Integer, ByVal Plate As Integer) As Boolean

        ' A row index beyond the array is reported as loaded, so callers do not fill it.
        If Row < TankData.Tank.Row.Length Then
            If TankData.Tank.Row(Row).Plates Is Nothing Then
                Return False
            End If
            If Plate >= TankData.Tank.Row(Row).Plates.Length Then
                Return False
            End If
            ' A plate slot that is missing, or whose operator is the not-available marker, counts
            ' as not loaded.
            If TankData.Tank.Row(Row).Plates(Plate).Operator = Common.CommonAtt.NotAvailableString Then
                Return False
            End If

            If Plate < TankData.Tank.Row(Row).Plates.Length Then

                ' A slot with zero length, zero width and an empty operator is an unfilled default
                ' and counts as not loaded; any set value counts as loaded.
                If TankData.Tank.Row(Row).Plates(Plate).PlateLength = 0 And TankData.Tank.Row(Row).Plates(Plate).PlateWidth = 0 _
                        And TankData.Tank.Row(Row).Plates(Plate).Operator = "" Then
                    Return False
                Else
                    Return True
                End If
            Else
                Return False
            End If
        Else
            Return True
        End If


    End Function

    ''' <summary>
    ''' Shared error handler; it ignores its arguments, so the catch blocks below can also call it
    ''' with Nothing to show the same message.
    ''' </summary>
    Private Shared Sub ValidationCallBack(ByVal sender As Object, ByVal e As ValidationEventArgs)

        MessageBox.Show("File Validation Error", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)

    End Sub


    ''' <summary>
    ''' Reads the file twice: first a validating pass that only checks it against the schema, then
    ''' an XmlSerializer pass that builds the object. On any failure it returns a new, empty
    ''' InspectionInfo.
    ''' </summary>
    Public Function ReadInspectionInfoFile(ByVal filename As String) As InspectionInfo


        Dim comm As InspectionInfo = New InspectionInfo
        Dim strmInspectionInfo As FileStream

        Dim xmlTextReader As New XmlTextReader(filename)

        Dim xs As New XmlSchemaSet()

        ' The schema is loaded from the application folder; this line is outside the Try, so if
        ' the schema cannot be loaded the exception goes to the caller.
        xs.Add("http://tempuri.org/XMLSchema.xsd", Application.StartupPath & "\InspectionInfo.xsd")

        Dim settings As New XmlReaderSettings()

        settings.ValidationType = ValidationType.Schema

        settings.Schemas = xs

        ' With a handler attached, schema errors go to the handler instead of being thrown, so a
        ' schema error shows the message and processing continues to the deserialize step.
        AddHandler settings.ValidationEventHandler, AddressOf ValidationCallBack

        Dim reader As XmlReader = XmlReader.Create(filename, settings)


        Try
            ' The loop only advances the reader so that validation runs over the whole document.
            Do While reader.Read()

            Loop
            reader.Close()
        Catch ex As Exception
            ValidationCallBack(Nothing, Nothing)
            Return comm
        Finally
            reader.Close()
        End Try


        ' A new stream is opened because the validating reader has already consumed and closed the
        ' file.
        strmInspectionInfo = New FileStream(filename, FileMode.Open)

        Try
            Dim s As XmlSerializer = New XmlSerializer(GetType(InspectionInfo))
            comm = CType(s.Deserialize(strmInspectionInfo), InspectionInfo)

        Catch ex As Exception
            ValidationCallBack(Nothing, Nothing)
            Return comm
        Finally
            strmInspectionInfo.Close()
        End Try

        Return comm
    End Function


    ''' <summary>
    ''' Same validate-then-deserialize pattern as ReadInspectionInfoFile, using the comments schema;
    ''' an empty Comments object is returned on failure.
    ''' </summary>
    Public Function ReadCommentsFile(ByVal filename As String) As Comments


        Dim comm As Comments = New Comments
        Dim strmComments As FileStream

        Dim xmlTextReader As New XmlTextReader(filename)

        Dim xs As New XmlSchemaSet()

        xs.Add("http://tempuri.org/XMLSchema.xsd", Application.StartupPath & "\CommentsFile.xsd")

        Dim settings As New XmlReaderSettings()

        settings.ValidationType = ValidationType.Schema

        settings.Schemas = xs

        AddHandler settings.ValidationEventHandler, AddressOf ValidationCallBack

        Dim reader As XmlReader = XmlReader.Create(filename, settings)


        Try
            Do While reader.Read()

            Loop

        Catch ex As Exception
            ValidationCallBack(Nothing, Nothing)
            Return comm
        Finally
            reader.Close()
        End Try


        ' Opened after the validating reader is closed, so the two never hold the file at the same
        ' time.
        strmComments = New FileStream(filename, FileMode.Open)

        Try
            Dim s As XmlSerializer = New XmlSerializer(GetType(Comments))
            comm = CType(s.Deserialize(strmComments), Comments)

        Catch ex As Exception
            ValidationCallBack(Nothing, Nothing)
            Return comm
        Finally
            strmComments.Close()
        End Try

        Return comm
    End Function


    ''' <summary>
    ''' Same two-pass pattern for obstructions, validated against its own schema and returning an
    ''' empty Obstructions object on failure.
    ''' </summary>
    Public Function ReadObstructionsFile(ByVal filename As String) As Obstructions


        Dim comm As Obstructions = New Obstructions
        Dim strmComments As FileStream

        Dim xmlTextReader As New XmlTextReader(filename)

        Dim xs As New XmlSchemaSet()

        xs.Add("http://tempuri.org/XMLSchema.xsd", Application.StartupPath & "\Obstructions.xsd")

        Dim settings As New XmlReaderSettings()

        settings.ValidationType = ValidationType.Schema

        settings.Schemas = xs

        AddHandler settings.ValidationEventHandler, AddressOf ValidationCallBack

        Dim reader As XmlReader = XmlReader.Create(filename, settings)


        Try
            Do While reader.Read()

            Loop

        Catch ex As Exception
            ValidationCallBack(Nothing, Nothing)
            Return comm
        Finally
            reader.Close()
        End Try


        ' A fresh stream is needed for deserialization after the validation pass.
        strmComments = New FileStream(filename, FileMode.Open)

        Try
            Dim s As XmlSerializer = New XmlSerializer(GetType(Obstructions))
            comm = CType(s.Deserialize(strmComments), Obstructions)

        Catch ex As Exception
            ValidationCallBack(Nothing, Nothing)
            Return comm
        Finally
            strmComments.Close()
        End Try

        Return comm
    End Function


End Class
