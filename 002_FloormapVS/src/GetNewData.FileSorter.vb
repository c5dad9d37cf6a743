' Builds a per-row count of plates from the plate file names, then a numbered list of annular
' sections from their file names. Those counts drive loading of the tank data. Every plate the
' loaded tank still lacks is then recorded and given placeholder values. FillTankDataControl must
' run before AllPlatesExist, because the check reads TankData. AllPlatesExist must run before
' FillNonExistingPlates, because it fills NonExistingPlates. The shared arrays AvailableFiles,
' AvailableAnnularData and NonExistingPlates are module state kept between calls.
Imports System.IO
Imports Microsoft.VisualBasic.FileIO
Imports System.Xml.Serialization
Imports System.Security.AccessControl
Imports FloormapVS.Form1
Imports FloormapVS.Common.CommonAtt
Imports MilaBex

Partial Public Class GetNewData




    ''' <summary>
    ''' Scans FileList and stores, at index row-1 of AvailableFiles, the highest plate number seen
    ''' for that row. Row and plate numbers come from names whose first character is dropped and
    ''' whose remainder splits on "p".
    ''' </summary>
    Private Sub FileSorter(ByVal additional As Boolean, ByVal DataVersion As Int32, ByVal Surface As Common.SurfaceType, ByVal appendDefects_3D As Boolean)
        Dim iFileNumber As Int32
        Dim tmp() As String
        Dim iRow, iPlate, iHighestPlateInRow, iHighestRowNumber, iPreviousRow As Int32
        Dim iNumberOfFiles As Integer
        ' ">>>>>>Get Plate and Row numbers from Files <<<<<<
        If additional = True Or appendDefects_3D = True Then
            ' In additional or 3D-append mode, earlier counts are kept, cut down to the first two
            ' rows. Otherwise a fresh two-slot array is made.
            ReDim Preserve AvailableFiles(1)
        Else
            ReDim AvailableFiles(1)



        End If
        iNumberOfFiles = FileList.Length

        iHighestRowNumber = 0
        ' The loop stops at Length - 2, so the final FileList entry is never parsed. The progress
        ' label below counts to Length - 1 for the same reason.
        For i As Integer = 0 To iNumberOfFiles - 2


            '300514
            Dim t As String = FileList(i).Replace("R", "r").ToLower

            ' A name that does not split into two numeric parts makes Convert.ToInt32 throw out of
            ' this method.
            tmp = Path.GetFileNameWithoutExtension(Microsoft.VisualBasic.Right(t, t.Length - 1)).ToLower.Replace("P", "p").Split(New Char() {"p"c})
            iRow = Convert.ToInt32(tmp(0))

            ' The highest-plate counter restarts whenever the row number changes. Plates within a
            ' row may arrive in any order.
            If iRow <> iPreviousRow Then
                iHighestPlateInRow = 0

            End If
            If iPreviousRow > iRow * 10 Then
                iHighestPlateInRow = 0

            End If

            ' Example: entries r1p1, r1p2, r2p1 give AvailableFiles = {2, 1}. Row 1 rises to 2,
            ' then row 2 resets and becomes 1.
            If iHighestPlateInRow < Convert.ToInt32(tmp(1)) Then
                iHighestPlateInRow = tmp(1)
                If iHighestRowNumber < iRow Then
                    iHighestRowNumber = iRow
                    ' The array grows only when a higher row than any seen so far appears. The
                    ' first parsed file therefore sets its length to that row's number.
                    ReDim Preserve AvailableFiles(tmp(0) - 1)

                End If
            End If
            If additional = True Then
                Try
                    AvailableFiles(tmp(0) - 1) = iHighestPlateInRow
                Catch ex As Exception
                    AvailableFiles(tmp(0) - 1) = iHighestPlateInRow
                End Try
            Else
                AvailableFiles(tmp(0) - 1) = iHighestPlateInRow
            End If

            LowerLabel = "Analysing Plate " & i + 1 & " of " & iNumberOfFiles - 1

            iPreviousRow = iRow


        Next

        Try
            If Annular_FileList IsNot Nothing Then
                Dim AnnularLength As Integer = Annular_FileList.Length
                ' The array starts with one slot per parsed entry and grows when a section number
                ' exceeds its length. Bad names are skipped one by one, and any failure in this
                ' block is swallowed.
                ReDim Preserve AvailableAnnularData(AnnularLength - 2)
                For i As Integer = 0 To AnnularLength - 2

                    Try
                        Dim tmp2 As String = Annular_FileList(i)
                        tmp2.ToLower()
                        tmp2 = Microsoft.VisualBasic.Right(tmp2, tmp2.Length - 1)
                        tmp2 = System.IO.Path.GetFileNameWithoutExtension(tmp2)

                        If Convert.ToInt32(tmp2) > AvailableAnnularData.Length Then

                            ReDim Preserve AvailableAnnularData(Convert.ToInt32(tmp2) - 1)
                        End If
                        ' Each section's number is stored at its own position minus one. Slots
                        ' with no file keep zero.
                        AvailableAnnularData(tmp2 - 1) = tmp2


                    Catch ex As Exception

                    End Try

                Next

            End If
        Catch ex As Exception

        End Try


        '300514
        '<<<<<<End of Get Plate and Row numbers from Files>>>>>>
        NumberOfRows = AvailableFiles.Length
        ' Versions below 3 load both surfaces without 3D append and use the .fm2 naming. Later
        ' versions use the requested surface.
        If DataVersion < 3 Then
            FillTankDataControl(additional, Common.SurfaceType.Both, False)
            AllPlatesExist(AvailableFiles, DirectoryString, ".fm2")
            FillNonExistingPlates()
        ElseIf DataVersion >= 3 Then
            FillTankDataControl(additional, Surface, appendDefects_3D)
            AllPlatesExist(AvailableFiles, DirectoryString, ".FM3top")
            FillNonExistingPlates()
        End If
        Dim nLog As New Import_logg
        ' Logs the removal counter held in CommonAtt as it stands after loading.
        nLog.write_to_log("Number of defects removed below " & mm_of_defect_to_remove & " is " & Common.CommonAtt.mm_of_defect_to_remove_count)

    End Sub

    ''' <summary>
    ''' Flags a plate as missing when its PlateLength is zero or when it cannot be reached at all in
    ''' TankData.Tank. Each missing plate is appended to NonExistingPlates and logged with 1-based
    ''' row and plate numbers.
    ''' </summary>
    Public Sub AllPlatesExist(ByVal RowLengths() As Integer, ByVal DirPath As String, ByVal Extension As String)
        'Determines which plates in the Tank object do not have
        'a associated file by looking at the length in the Tank object
        Try
            Dim b, j, temp As Int32
            Dim fe As Boolean
            NumberOfRows = AvailableFiles.Length
            Dim DirectoryPath As String = DirectoryString

            Dim z As Int32 = 0
            Dim f As New Import_logg
            For i As Int32 = 0 To NumberOfRows - 1
                ' A row with a count of zero still checks plate index 0.
                temp = RowLengths(i) - 1
                If temp < 0 Then
                    temp = 0
                End If
                For j = 0 To temp
                    Try
                        If TankData.Tank.Row(i).Plates(j).PlateLength = 0 Then
                            fe = False
                        Else
                            fe = True
                        End If
                    Catch ex As Exception
                        fe = False
                    End Try
                    If fe = False Then
                        ' Entries are written from index 0 on each call. The array is resized only
                        ' when a missing plate is found.
                        ReDim Preserve NonExistingPlates(z)
                        NonExistingPlates(z).RowIndex = i
                        NonExistingPlates(z).PlateIndex = j
                        z += 1
                        f.write_to_log("r" & i + 1 & "p" & j + 1 & " not found")
                    End If
                Next

            Next

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Walks NonExistingPlates from the end backward, so higher plate indexes in a row are filled
    ''' first. A run of missing plates then copies values from a neighbour that was already filled.
    ''' </summary>
    Public Sub FillNonExistingPlates()
        Try
            If NonExistingPlates Is Nothing Then

            Else
                For i = NonExistingPlates.Length To 0 Step -1
                    Try

                        Try

                            TankData.Tank.Row(NonExistingPlates(i).RowIndex).Plates(NonExistingPlates(i).PlateIndex).PlateOrientation = TankData.Tank.Row(NonExistingPlates(i).RowIndex).Plates(NonExistingPlates(i).PlateIndex + 1).PlateOrientation
                        Catch ex As Exception
                            ' When the plate or its neighbour cannot be reached, the row's plate
                            ' array is resized so that PlateIndex exists.
                            ReDim Preserve TankData.Tank.Row(NonExistingPlates(i).RowIndex).Plates(NonExistingPlates(i).PlateIndex)
                        End Try
                        Try
                            '030324
                            TankData.Tank.Row(NonExistingPlates(i).RowIndex).Plates(NonExistingPlates(i).PlateIndex).PlateOrientation = TankData.Tank.Row(NonExistingPlates(i).RowIndex).Plates(NonExistingPlates(i).PlateIndex + 1).PlateOrientation
                            TankData.Tank.Row(NonExistingPlates(i).RowIndex).Plates(NonExistingPlates(i).PlateIndex).PlateWidth = TankData.Tank.Row(NonExistingPlates(i).RowIndex).Plates(NonExistingPlates(i).PlateIndex + 1).PlateWidth

                        Catch ex As Exception
                            ' 1000 is the fallback width when no next plate can supply one.
                            TankData.Tank.Row(NonExistingPlates(i).RowIndex).Plates(NonExistingPlates(i).PlateIndex).PlateWidth = 1000

                        End Try
                        Try
                            If TankData.Tank.Row(NonExistingPlates(i).RowIndex).Plates(NonExistingPlates(i).PlateIndex + 1).PlateWidth = 0 Then
                                TankData.Tank.Row(NonExistingPlates(i).RowIndex).Plates(NonExistingPlates(i).PlateIndex).PlateWidth = 1000
                            End If
                        Catch ex As Exception

                        End Try

                        Try
                            ' Length is copied from the next plate's width. When there is no next
                            ' plate, the plate's own width is used.
                            TankData.Tank.Row(NonExistingPlates(i).RowIndex).Plates(NonExistingPlates(i).PlateIndex).PlateLength = TankData.Tank.Row(NonExistingPlates(i).RowIndex).Plates(NonExistingPlates(i).PlateIndex + 1).PlateWidth
                        Catch ex As Exception
                            TankData.Tank.Row(NonExistingPlates(i).RowIndex).Plates(NonExistingPlates(i).PlateIndex).PlateLength = TankData.Tank.Row(NonExistingPlates(i).RowIndex).Plates(NonExistingPlates(i).PlateIndex).PlateWidth
                        End Try


                        TankData.Tank.Row(NonExistingPlates(i).RowIndex).Plates(NonExistingPlates(i).PlateIndex).Operator = Common.CommonAtt.NotAvailableString
                        TankData.Tank.Row(NonExistingPlates(i).RowIndex).Plates(NonExistingPlates(i).PlateIndex).TankDatum = "TL"
                        TankData.Tank.Row(NonExistingPlates(i).RowIndex).Plates(NonExistingPlates(i).PlateIndex).ScanMethod = "Fixed"
                        ' This fixed "H" overwrites any orientation copied from the neighbour
                        ' above.
                        TankData.Tank.Row(NonExistingPlates(i).RowIndex).Plates(NonExistingPlates(i).PlateIndex).PlateOrientation = "H"


                    Catch ex As Exception

                    End Try
                Next
            End If
        Catch ex As Exception

        End Try
    End Sub


End Class
