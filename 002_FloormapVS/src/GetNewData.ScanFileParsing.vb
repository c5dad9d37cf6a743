' Loads inspection scan data in two ways. XML files are checked against a schema file in the
' application's startup folder and then deserialized into StandardPlate, AnnularPlate or Scan
' objects. Plain text files are read line by line into the shared appending array. The Split
' functions cut those lines on ":" or "=" into the shared jagged arrays Words or TankInfo, and the
' Data Info getters read fixed index positions from those arrays and from TrackData. ReadData must
' fill appending before any Split function runs, and SplitInfo must succeed before FillTankInfo
' copies header fields into TankData.Tank and the parent form's labels.
Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Xml.Schema
Imports FloormapVS.Common

Partial Public Class GetNewData

    ''' <summary>
    ''' Reads the file twice: first through a validating reader whose content is thrown away, then
    ''' through XmlSerializer. If either pass fails, it calls ValidationCallBack and returns a new,
    ''' empty StandardPlate rather than Nothing.
    ''' </summary>
    Public Function ReadPlateFile(filename As String) As StandardPlate
        Dim plate As New StandardPlate
        Dim xmlr As XmlTextReader = New XmlTextReader(filename)

        Dim xmlSchemas As XmlSchemaSet = New XmlSchemaSet()
        ' The schema is loaded from PlateFile.xsd beside the executable and registered under this
        ' target namespace, so the file must be present at run time.
        xmlSchemas.Add("http://tempuri.org/XMLSchema.xsd", Application.StartupPath + "\PlateFile.xsd")

        Dim xmlrs As XmlReaderSettings = New XmlReaderSettings()
        xmlrs.ValidationType = ValidationType.Schema
        xmlrs.Schemas = xmlSchemas
        ' With a handler attached, schema violations are reported to ValidationCallBack instead of
        ' being thrown. The Catch below therefore sees mainly malformed XML or file access
        ' failures.
        AddHandler xmlrs.ValidationEventHandler, AddressOf ValidationCallBack

        Dim xmlVr As XmlReader = XmlReader.Create(filename, xmlrs)

        ' Reading every node to the end is what drives the validation; nothing read here is kept.
        Try
            ' read the XML file and do the validation
            While (xmlVr.Read()) : End While
        Catch ex As Exception
            ' validation ERROR
            ValidationCallBack(vbNull, System.EventArgs.Empty)
            ' The Finally block still closes the validating reader before this early return takes
            ' effect.
            Return plate
        Finally
            ' close the XML validation reader
            xmlVr.Close()
        End Try

        ' validations SUCCESSFUL


        Dim fs As New FileStream(filename, FileMode.Open, FileAccess.Read)
        ' The file is opened again on a fresh stream because the validating pass has already
        ' consumed and closed its own reader.
        Try
            Dim serializer As New XmlSerializer(GetType(StandardPlate))
            plate = CType(serializer.Deserialize(fs), StandardPlate)
        Catch exc As Exception
            ' A deserialization failure is reported through the same callback, passing vbNull and
            ' empty EventArgs in place of real validation details.
            ValidationCallBack(vbNull, System.EventArgs.Empty)
            Return plate
        Finally
            fs.Close()
        End Try


        Return plate
    End Function
    ''' <summary>
    ''' Same two-pass validate-then-deserialize flow as ReadPlateFile, but uses AnnularPlate.xsd and
    ''' the AnnularPlate type. It returns an empty AnnularPlate on failure.
    ''' </summary>
    Public Function ReadAnnularScanFile(filename As String) As AnnularPlate
        Dim plate As New AnnularPlate
        Dim xmlr As XmlTextReader = New XmlTextReader(filename)

        Dim xmlSchemas As XmlSchemaSet = New XmlSchemaSet()
        xmlSchemas.Add("http://tempuri.org/XMLSchema.xsd", Application.StartupPath + "\AnnularPlate.xsd")

        Dim xmlrs As XmlReaderSettings = New XmlReaderSettings()
        xmlrs.ValidationType = ValidationType.Schema
        xmlrs.Schemas = xmlSchemas
        AddHandler xmlrs.ValidationEventHandler, AddressOf ValidationCallBack

        Dim xmlVr As XmlReader = XmlReader.Create(filename, xmlrs)

        Try
            ' read the XML file and do the validation
            While (xmlVr.Read()) : End While
        Catch ex As Exception
            ' validation ERROR
            ValidationCallBack(vbNull, System.EventArgs.Empty)
            Return plate
        Finally
            ' close the XML validation reader
            xmlVr.Close()
        End Try

        ' validations SUCCESSFUL


        Dim fs As New FileStream(filename, FileMode.Open, FileAccess.Read)
        Try
            Dim serializer As New XmlSerializer(GetType(AnnularPlate))
            plate = CType(serializer.Deserialize(fs), AnnularPlate)
        Catch exc As Exception
            ValidationCallBack(vbNull, System.EventArgs.Empty)
            Return plate
        Finally
            fs.Close()
        End Try


        Return plate
    End Function

    ''' <summary>
    ''' Same two-pass flow as ReadPlateFile, using Scan.xsd and the Scan type. It returns an empty
    ''' Scan on failure.
    ''' </summary>
    Public Function ReadScanFile(filename As String) As Scan
        Dim plate As New Scan
        Dim xmlr As XmlTextReader = New XmlTextReader(filename)

        Dim xmlSchemas As XmlSchemaSet = New XmlSchemaSet()
        xmlSchemas.Add("http://tempuri.org/XMLSchema.xsd", Application.StartupPath + "\Scan.xsd")

        Dim xmlrs As XmlReaderSettings = New XmlReaderSettings()
        xmlrs.ValidationType = ValidationType.Schema
        xmlrs.Schemas = xmlSchemas
        AddHandler xmlrs.ValidationEventHandler, AddressOf ValidationCallBack

        Dim xmlVr As XmlReader = XmlReader.Create(filename, xmlrs)

        Try
            ' read the XML file and do the validation
            While (xmlVr.Read()) : End While
        Catch ex As Exception
            ' validation ERROR
            ValidationCallBack(vbNull, System.EventArgs.Empty)
            Return plate
        Finally
            ' close the XML validation reader
            xmlVr.Close()
        End Try

        ' validations SUCCESSFUL


        Dim fs As New FileStream(filename, FileMode.Open, FileAccess.Read)
        Try
            Dim serializer As New XmlSerializer(GetType(Scan))
            plate = CType(serializer.Deserialize(fs), Scan)
        Catch exc As Exception
            ValidationCallBack(vbNull, System.EventArgs.Empty)
            Return plate
        Finally
            fs.Close()
        End Try


        Return plate
    End Function

    ''' <summary>
    ''' Loads a text file into the shared appending array in two passes: first it counts lines, then
    ''' it reopens the file and stores each line. It returns True only if both passes finish;
    ''' otherwise it shows the exception message and returns False.
    ''' </summary>
    Private Function ReadData(ByVal filename As String) As Boolean
        Dim m_dataRead As Boolean = False
        Dim myStream As Stream
        myStream = File.Open(filename, FileMode.Open, FileAccess.Read)
        Dim srInput As New StreamReader(myStream)
        Dim lineCount As Integer = 0
        Dim prevPos As Integer = myStream.Position

        Try
            Do While (srInput.Peek() <> -1)
                srInput.ReadLine()
                lineCount += 1
            Loop
            myStream.Close()
            myStream = File.Open(filename, FileMode.Open, FileAccess.Read)
            Dim srInput1 As StreamReader = New StreamReader(myStream)
            ' ReDim takes an upper bound, so appending gets lineCount + 1 slots and the last one
            ' stays Nothing. For example, 30 lines give indices 0 to 30, with index 30 empty. This
            ' is why the Split functions stop at appending.Length - 2.
            ReDim appending(lineCount)
            lineCount = 0
            Do While (srInput1.Peek() <> -1)
                appending(lineCount) = srInput1.ReadLine()
                ' Only trailing spaces are removed; leading blanks and tabs stay part of the line.
                appending(lineCount) = appending(lineCount).TrimEnd(New Char() {" "c})
                lineCount += 1
            Loop
            srInput1.Close()
            m_dataRead = True
        Catch ex As Exception
            ' Let the user know what went wrong.
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Exception")
            srInput.Close()
            myStream.Close()
        End Try

        ' These closes run on both paths after the Try. Closing a stream or reader that is already
        ' closed has no further effect.
        srInput.Close()
        myStream.Close()
        myStream = Nothing
        srInput = Nothing
        Return m_dataRead

    End Function
    Private Function SplitData() As Boolean
        SplitData = False
        Dim i As Integer
        ' One slot per real line: appending.Length - 1 elements, matching the empty last slot that
        ' ReadData leaves.
        ReDim Words(appending.Length - 2)
        Try
            ' i is still 0 here, so this splits the header line.
            Words(0) = appending(i).Split(New Char() {":"c})

            If Words(0)(0).ToUpper <> "ROW" Then Return False Else SplitData = True

            Dim NewOffset As Integer = 2
            Dim FirstCheck As Boolean = False

            '<BIG PATCH>'
            For i = 0 To appending.Length - NewOffset
                If i = 24 Then
                    Words(i) = appending(i).Split(New Char() {":"c})
                    If Words(i)(0) = "90" Then
                        FirstCheck = True
                        ReDim Preserve Words(appending.Length - NewOffset)
                    Else
                        Words(i) = appending(i).Split(New Char() {":"c})
                    End If

                ElseIf FirstCheck Then
                    ' With NewOffset = 2, i - NewOffset + 1 is i - 1.
                    Words(i - NewOffset + 1) = appending(i).Split(New Char() {":"c})

                Else
                    Words(i) = appending(i).Split(New Char() {":"c})

                End If
            Next
            '</BIG PATCH>'

        Catch ex As Exception
        End Try
        Return SplitData
    End Function

    ''' <summary>
    ''' Same splitting as SplitData, but the header key must be "NUMBER". FirstCheck is only ever
    ''' set to False here, so each line i goes to Words(i) with no shift.
    ''' </summary>
    Private Function SplitData_annular_tracks() As Boolean
        SplitData_annular_tracks = False
        Dim i As Integer
        ReDim Words(appending.Length - 2)
        Try
            Words(0) = appending(i).Split(New Char() {":"c})

            If Words(0)(0).ToUpper <> "NUMBER" Then Return False Else SplitData_annular_tracks = True

            Dim NewOffset As Integer = 2
            Dim FirstCheck As Boolean = False

            '<BIG PATCH>'
            For i = 0 To appending.Length - NewOffset

                If FirstCheck Then
                    Words(i - NewOffset + 1) = appending(i).Split(New Char() {":"c})

                Else
                    Words(i) = appending(i).Split(New Char() {":"c})

                End If
            Next
            '</BIG PATCH>'

        Catch ex As Exception
        End Try
        Return SplitData_annular_tracks
    End Function

    ''' <summary>
    ''' Splits each line of appending on "=" into TankInfo, with the key at index 0 and the value at
    ''' index 1. The header line must be "[INSPECTIONS]", in any case. Later split errors are
    ''' swallowed, as in SplitData.
    ''' </summary>
    Private Function SplitInfo() As Boolean
        SplitInfo = False
        Dim i As Integer
        ' ReDim Preserve keeps earlier entries up to the new bound. The loop then overwrites every
        ' index from 0 to Length - 2.
        ReDim Preserve TankInfo(appending.Length - 2)
        Try
            TankInfo(0) = appending(i).Split(New Char() {"="c})
            If TankInfo(0)(0).ToUpper <> "[INSPECTIONS]" Then Return False Else SplitInfo = True

            For i = 1 To appending.Length - 2
                TankInfo(i) = appending(i).Split(New Char() {"="c})
            Next
        Catch ex As Exception

        End Try
        Return SplitInfo
    End Function

    ''' <summary>
    ''' Copies the header values parsed by SplitInfo into TankData.Tank, then shows a summary on the
    ''' parent form. Shapes are cleared first so no shapes from a previous load remain.
    ''' </summary>
    Private Sub FillTankInfo()

        Array.Clear(TankData.Tank.shapes.Shapes, 0, TankData.Tank.shapes.Shapes.Length)
        TankData.Tank.NewDataType = True
        TankData.Tank.Client = GetClient()
        TankData.Tank.Company = GetCompany()
        TankData.Tank.Location = GetLocation()
        TankData.Tank.TankID = GetTankID()
        TankData.Tank.EquipmentSerial = EquipmentSerial()
        TankData.Tank.InspDate = GetDate()
        ' Operator and equipment serial are joined into one string using CommonAtt.SplitString as
        ' the separator.
        TankData.Tank.Operator = GetOperator() & Common.CommonAtt.SplitString & EquipmentSerial()


        'support for annular scans
        Try
            ' The annular getters catch only NullReferenceException. A missing index or empty text
            ' (CDbl("") throws) reaches this Catch, and the value falls back to 0.
            TankData.Tank.Annular.Width = CDbl(GetAnnularWidth())
        Catch ex As Exception
            TankData.Tank.Annular.Width = 0
        End Try
        Try
            TankData.Tank.Annular.NoOfPlates = CInt(GetNoOfAnnulars())
        Catch ex As Exception
            TankData.Tank.Annular.NoOfPlates = 0
        End Try
        Try
            ' The tank diameter is halved to give the inner radius of the annular ring; for
            ' example, "30000" gives 15000.
            TankData.Tank.Annular.InnerDiameter = CDbl(GetTankDiameter()) / 2
        Catch ex As Exception
            TankData.Tank.Annular.InnerDiameter = 0
        End Try

        With Forms.FormParent
            .Label1.Text = "Company: " & TankData.Tank.Company & _
                                "" & Chr(13) & Chr(10) & "Location: " & TankData.Tank.Location & _
                                "" & Chr(13) & Chr(10) & "TankID: " & TankData.Tank.TankID & _
                                "" & Chr(13) & Chr(10) & "Client: " & TankData.Tank.Client & _
                                "" & Chr(13) & Chr(10) & "Import Threshold: " & CommonAtt.importThreshold & "%"

            ' Failures while setting these two labels are ignored.
            Try
                .Label153.Text = "Import Threshold: " & CommonAtt.importThreshold & "%"
                .Label154.Text = "Import Threshold: " & CommonAtt.importThreshold & "%"
            Catch ex As Exception

            End Try


        End With

    End Sub

#Region "Data Info"
    ''' <summary>
    ''' The TankInfo rows hold these values: 1 company, 2 client, 3 location, 4 tank ID, 5 date, 6
    ''' equipment serial, 7 operator, 8 annular count, 9 annular width, 10 tank diameter. Each
    ''' getter returns the text after the first "=" on its row.
    ''' </summary>
    Private Function GetClient() As String
        Try
            GetClient = TankInfo(2)(1)
        Catch ex As Exception
            GetClient = ""
        End Try
    End Function
    Private Function GetCompany() As String
        Try
            GetCompany = TankInfo(1)(1)
        Catch ex As Exception
            GetCompany = ""
        End Try
    End Function
    Private Function GetLocation() As String
        Try
            GetLocation = TankInfo(3)(1)
        Catch ex As Exception
            GetLocation = ""
        End Try
    End Function
    Private Function GetTankID() As String
        Try
            GetTankID = TankInfo(4)(1)
        Catch ex As Exception
            GetTankID = ""
        End Try
    End Function
    Private Function EquipmentSerial() As String
        Try
            EquipmentSerial = TankInfo(6)(1)
        Catch ex As Exception
            EquipmentSerial = ""
        End Try
    End Function
    Private Function GetDate() As String
        Try
            GetDate = TankInfo(5)(1)
        Catch ex As Exception
            GetDate = ""
        End Try
    End Function
    Private Function GetOperator() As String
        Try
            GetOperator = TankInfo(7)(1)
        Catch ex As Exception
            GetOperator = ""
        End Try
    End Function

    ''' <summary>
    ''' Only a null reference is caught here. A row that is absent from a shorter TankInfo raises
    ''' IndexOutOfRangeException to the caller, which FillTankInfo catches.
    ''' </summary>
    Private Function GetNoOfAnnulars() As String
        Try
            GetNoOfAnnulars = TankInfo(8)(1)
        Catch ex As NullReferenceException
            GetNoOfAnnulars = ""
        End Try
    End Function

    Private Function GetAnnularWidth() As String
        Try
            GetAnnularWidth = TankInfo(9)(1)
        Catch ex As NullReferenceException
            GetAnnularWidth = ""
        End Try
    End Function

    Private Function GetTankDiameter() As String
        Try
            GetTankDiameter = TankInfo(10)(1)
        Catch ex As NullReferenceException
            GetTankDiameter = ""
        End Try
    End Function

    ''' <summary>
    ''' Returns the value after "ROW:" in the header line, and shows the full exception in a message
    ''' box if it cannot be read.
    ''' </summary>
    Private Function GetRow() As String
        Try
            GetRow = Words(0)(1)
        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.Critical, "Data Exception")
            GetRow = ""
        End Try

    End Function
    ''' <summary>
    ''' The string is converted to Integer implicitly. Non-numeric text raises an exception that
    ''' this Catch does not handle.
    ''' </summary>
    Private Function GetPlate() As Integer
        Try
            GetPlate = Words(1)(1)
        Catch ex As NullReferenceException
            MsgBox("No Data loaded or available", MsgBoxStyle.Exclamation, "Data Exception")
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Maps row 8: "true" in any case gives "H", any other non-empty text gives "V", and empty text
    ''' or any error gives "H".
    ''' </summary>
    Private Function GetPlateOrientation() As String
        Try

            Dim str As String = Words(8)(1)
            If str <> "" Then
                If str.ToLower = "True".ToLower Then
                    Return "H"
                Else
                    Return "V"
                End If
            Else
                Return "H"
            End If

        Catch ex As Exception
            Return "H"
        End Try
    End Function

    ''' <summary>
    ''' Maps the number on row 10 to a corner: 1 TL, 2 TR, 3 BR, 4 BL, and any other number TL. It
    ''' returns "" only when the arrays are not loaded.
    ''' </summary>
    Private Function GetTankDatum() As String
        Try
            Dim Datum As Integer = Words(10)(1)
            GetTankDatum = ""
            Select Case Datum
                Case 1
                    Return "TL"
                Case 2
                    Return "TR"
                Case 3
                    Return "BR"
                Case 4
                    Return "BL"
                Case Else
                    Return "TL"
            End Select
        Catch ex As NullReferenceException
            Return ""
        End Try
    End Function

    Private Function GetPlateLength() As Integer
        Try
            Return Words(2)(1)
        Catch ex As NullReferenceException
            MsgBox("No Data loaded or available", MsgBoxStyle.Exclamation, "Data Exception")
            Return 0
        End Try
    End Function
    Private Function GetPlateWidth() As Integer
        Try
            Return Words(3)(1)
        Catch ex As NullReferenceException
            MsgBox("No Data loaded or available", MsgBoxStyle.Exclamation, "Data Exception")
            Return 0
        End Try
    End Function
    ''' <summary>
    ''' On a null reference it shows the message and falls through, returning the Integer default of
    ''' 0.
    ''' </summary>
    Private Function NumberOfTracks() As Integer
        Try
            Return Words(11)(1)
        Catch ex As NullReferenceException
            MsgBox("No Data loaded or available", MsgBoxStyle.Exclamation, "Data Exception")
        End Try
    End Function

    ''' <summary>
    ''' Row 9 gives the scan mode: 1 means Raster, 2 means Fixed, and any other number defaults to
    ''' Raster.
    ''' </summary>
    Private Function GetScanMode() As String
        Try
            Select Case CInt(Words(9)(1))
                Case 1
                    Return "Raster"
                Case 2
                    Return "Fixed"
                Case Else
                    Return "Raster"
            End Select
        Catch ex As NullReferenceException
            MsgBox("No Data loaded or available", MsgBoxStyle.Exclamation, "Data Exception")
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Reads one TrackData cell. Values at or below -10000000 become "0", and text that is not a
    ''' whole number becomes "160". For example, "-10000000" gives "0" and "12.5" gives "160",
    ''' because Convert.ToInt32 rejects decimal text.
    ''' </summary>
    Private Function GetTrackDataValue(Row As Integer, Col As Integer) As String

        Try
            GetTrackDataValue = TrackData(Row)(Col)
            Try
                If Convert.ToInt32(GetTrackDataValue) <= -10000000 Then GetTrackDataValue = "0"

            Catch ex As Exception
                GetTrackDataValue = "160"
            End Try

        Catch ex As NullReferenceException
            MsgBox("No Data loaded or available", MsgBoxStyle.Exclamation, "Data Exception")
            ' The numeric 0 is converted to the String return type, giving "0".
            Return 0
        End Try
    End Function
    ''' <summary>
    ''' Only X1 goes through GetTrackDataValue and its substitutions. X2, Y1 and Y2 return the raw
    ''' cells from rows 3, 2 and 4.
    ''' </summary>
    Private Function GetX1() As String
        Try
            Return GetTrackDataValue(1, 2)
        Catch ex As NullReferenceException
            MsgBox("No Data loaded or available", MsgBoxStyle.Exclamation, "Data Exception")
            Return ""
        End Try
    End Function
    Private Function GetX2() As String
        Try
            Return TrackData(3)(2)
        Catch ex As NullReferenceException
            MsgBox("No Data loaded or available", MsgBoxStyle.Exclamation, "Data Exception")
            Return ""
        End Try
    End Function
    Private Function GetY1() As String
        Try
            Return TrackData(2)(2)
        Catch ex As NullReferenceException
            MsgBox("No Data loaded or available", MsgBoxStyle.Exclamation, "Data Exception")
            Return ""
        End Try
    End Function
    Private Function GetY2() As String
        Try
            Return TrackData(4)(2)
        Catch ex As NullReferenceException
            MsgBox("No Data loaded or available", MsgBoxStyle.Exclamation, "Data Exception")
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Splits TrackData(15)(1) on ":" and returns the fourth piece, or 0 if there are fewer than
    ''' four pieces. For example, "a:300:b:25" gives 25.
    ''' </summary>
    Private Function GetFloormapScanWidthOffset_Annular() As Integer
        Try
            If Words.Length > 2 Then
                Dim temparray() As String = TrackData(15)(1).Split(New Char() {":"c})
                If temparray.Length > 3 Then
                    Return CInt(temparray(3))
                Else
                    Return 0
                End If
            Else
                Return 0
            End If
        Catch ex As NullReferenceException
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Takes the second piece of the same TrackData cell, so "a:300:b:25" gives a scan width of
    ''' 300.
    ''' </summary>
    Private Function GetFloormapScanWidth_Annular() As Integer
        Try
            If Words.Length > 2 Then
                Dim temparray() As String = TrackData(15)(1).Split(New Char() {":"c})
                If temparray.Length > 1 Then
                    Return CInt(temparray(1))
                Else
                    Return 0
                End If
            Else
                Return 0
            End If
        Catch ex As NullReferenceException
            MsgBox("No Data loaded or available", MsgBoxStyle.Exclamation, "Data Exception")
            Return 0
        End Try
    End Function

    Private Function GetFloormapScanWidth() As Integer
        Try
            If Words.Length > 29 Then
                If Words(29).Length > 2 Then
                    Return Words(29)(2)
                Else
                    Return 250
                End If
            Else
                Return 250
            End If

        Catch ex As NullReferenceException
            MsgBox("No Data loaded or available", MsgBoxStyle.Exclamation, "Data Exception")
            Return 0
        End Try
    End Function

    Private Function GetWidthOffset() As String
        Try

            Return Words(5)(1)
        Catch ex As NullReferenceException
            MsgBox("No Data loaded or available", MsgBoxStyle.Exclamation, "Data Exception")
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Any error shows a message and falls through to the Integer default of 0.
    ''' </summary>
    Private Function GetNoOfTranverse() As Integer
        Try
            Return CInt(Words(12)(1))
        Catch ex As Exception
            MsgBox("Transverse Track Error", MsgBoxStyle.Exclamation, "Data Exception")
        End Try
    End Function
#End Region
End Class
