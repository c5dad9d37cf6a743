' Maps between the plate editor's screen pixels, plate millimetres and the floormap's track,
' channel and distance grid. It also fills the editor's combo boxes and text boxes for the chosen
' tank row, plate or annular. FillRowComboEditData and FillPlateComboEditData set Form1.EditRow
' and Form1.EditPlate, and FillPlateData then copies that plate's size, orientation and datum into
' SinglePlateStruct.EditPlate, which the conversions below read. The mouse handlers turn pixel
' positions into plate units for the status bar, or find the drawn strip, track or defect under
' the cursor by testing the rectangles kept in EditPlate or PlateCoor. XYtoTrackDistance and
' XYtoANNULARTrackDistance first run SetFloormapSettings or SetFloormapSettings_Annular, try the
' transverse strips through CheckTransverse, and otherwise use FindTrack or FindANNULARTrack; they
' write the result into the shared EditDataTemp and grow the stored track arrays when the point
' lies past the last track.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports FloormapVS.DataStruct
Imports FloormapVS.Common
Imports Newtonsoft.Json
Imports FloormapVS
''' <summary>
''' Holds per-instance track layout settings (No_Channels, TrackWidth, SideOffset) that
''' SetFloormapSettings or SetFloormapSettings_Annular must refresh before any track or channel math
''' runs. It also holds shared state (XEditCoor, YEditCoor, EditDataTemp) that other instances and
''' forms read after a call. A New EditData starts with 16 channels and a 250 mm track width until
''' one of those setters runs, so results from a fresh instance depend on calling them first.
''' </summary>
Public Class EditData
    ''' <summary>
    ''' One located defect or edit point. Track, Row and Plate are 1-based, with Row and Plate
    ''' filled as Form1.EditRow + 1 and Form1.EditPlate + 1, while TrackLoop and DefectLoop are the
    ''' 0-based array indices that reach the same entry in TankData. IsTransverse says whether Track
    ''' counts transverse strips rather than ordinary tracks, and the two kinds are stored in
    ''' different arrays.
    ''' </summary>
    Public Structure EditDataCell
        Public Track As String
        Public Channel As Integer
        Public Distance As Integer
        Public Loss As Integer
        Public Type As String
        Public TrackLoop As Integer
        Public DefectLoop As Integer
        Public Row As Integer
        Public Plate As Integer
        Public IsTransverse As Boolean
        Public SurfaceOrigin As SurfaceSetting.SurfaceDataSetting
    End Structure
    ''' <summary>
    ''' Result slot for OverTransHorizontal and OverTransVertical: Distance is the position along
    ''' the strip in mm and Channel is already kept within 1 to the channel count.
    ''' </summary>
    Structure TransDetails

        Public Distance As Integer

        Public Channel As Integer

    End Structure
    ''' <summary>
    ''' Written only by the OverTrans methods, which CheckTransverse calls on a hit;
    ''' XYtoTrackDistance reads it right after CheckTransverse returns a non-zero index, so its
    ''' contents only describe the current point when that index is above 0.
    ''' </summary>
    Private TransLocation As TransDetails
    ''' <summary>
    ''' Per-strip copy of a transverse scan's geometry built inside CheckTransverse and passed to
    ''' the OverTrans methods. DistanceX is where the strip starts across its width, Start is the
    ''' transverse DistanceY, and ScanDirection is upper-cased so it can be compared with "SAME" and
    ''' "OPPOSITE".
    ''' </summary>
    Public Structure TransAttributes
        Dim DistanceX As Integer
        Dim Start As Integer
        Dim ScanDirection As String
    End Structure
    ''' <summary>
    ''' Channels per track used by the channel formulas; SetFloormapSettings and
    ''' SetFloormapSettings_Annular overwrite it, keeping 16 for VS2 and unknown machines and a
    ''' width-based count on FM3D.
    ''' </summary>
    Private No_Channels As Integer = 16      '  no of channels in each track
    ''' <summary>
    ''' Track width in mm; FM3D takes it from the plate's or annular's FloormapDataWidth, VS2 sets
    ''' 250, and any other machine keeps whatever the last setter call left.
    ''' </summary>
    Private TrackWidth As Integer = 250
    ''' <summary>
    ''' 25 on VS2 and 10 on FM3D; the setters copy it to CommonAtt.SideOffset, which the
    ''' remainder-based channel rules in XYtoTrackDistance_OLD read.
    ''' </summary>
    Private SideOffset As Integer
    ''' <summary>
    ''' Shared mouse position in plate units, written by EditDefectMouseTrack and reset to 0 by
    ''' FillPlateData; these are the values shown in status bar panel 0.
    ''' </summary>
    Public Shared XEditCoor As Integer
    Public Shared YEditCoor As Integer
    ''' <summary>
    ''' Instance results of PlateSpace: whole-number plate coordinates measured from the plate's
    ''' datum corner.
    ''' </summary>
    Public XCoor As Integer
    Public YCoor As Integer
    ''' <summary>
    ''' Shared edit result filled by XYtoTrackDistance or XYtoANNULARTrackDistance. Fields a call
    ''' does not set, such as Type, SurfaceOrigin and sometimes TrackLoop, keep the values from an
    ''' earlier call.
    ''' </summary>
    Public Shared EditDataTemp As EditDataCell

    ''' <summary>
    ''' Converts a pixel point on the edit picture into plate coordinates measured from the datum
    ''' corner named by EditPlate.PlateRef. Each axis first takes (pixel - PlateDimens edge) /
    ''' Scale; right-hand datums measure x back from the right edge and bottom datums measure y up
    ''' from the bottom by subtracting from Width or Height / Scale. Example with Scale 0.5, Left
    ''' 20, Width 400 and xin 120: "BL" gives (120 - 20) / 0.5 = 200, while "BR" gives 400 / 0.5 -
    ''' 200 = 600.
    ''' </summary>
    Public Sub PlateSpace(xin As Integer, yin As Integer)
        Dim X, Y As Double
        Dim Sc = Common.CommonAtt
        Dim PlateLength, PlateHeight As Double
        ' An annular plate returns here, leaving XCoor and YCoor as they were; annular pixel
        ' mapping is done in EditDefectMouseTrack instead.
        If Common.CommonAtt.DrawAnnularPlate = True Then
            Dim Anns As New AnnularStruct
            Dim DA As New DrawAnnulars
            Exit Sub
        End If
        Dim SPS As New SinglePlateStruct
        Dim PlateRef As String
        If SinglePlateStruct.EditPlate.PlateOrient = "H" Then
            PlateLength = SinglePlateStruct.EditPlate.PlateLen
            PlateHeight = SinglePlateStruct.EditPlate.PlateWidth
        Else
            PlateHeight = SinglePlateStruct.EditPlate.PlateLen
            PlateLength = SinglePlateStruct.EditPlate.PlateWidth
        End If

        Try

            ' A datum other than the four two-letter codes matches no Case, so that axis stays 0.
            PlateRef = SinglePlateStruct.EditPlate.PlateRef
            'Calculation for X
            If xin >= 0 Then

                Select Case PlateRef
                    Case "BR"

                        ' Right-hand datum: the negated expression equals (Width - (xin - Left)) /
                        ' Scale, so the plate's right edge maps to 0 and its left edge to Width /
                        ' Scale.
                        X = -(Math.Round((xin / (SinglePlateStruct.EditPlate.Scale)) - (SinglePlateStruct.EditPlate.PlateDimens.Left /
                                SinglePlateStruct.EditPlate.Scale) - (SinglePlateStruct.EditPlate.PlateDimens.Width /
                         SinglePlateStruct.EditPlate.Scale), 2))
                    Case "TR"

                        X = -(Math.Round((xin / (SinglePlateStruct.EditPlate.Scale)) - (SinglePlateStruct.EditPlate.PlateDimens.Left /
                                SinglePlateStruct.EditPlate.Scale) - (SinglePlateStruct.EditPlate.PlateDimens.Width /
                        SinglePlateStruct.EditPlate.Scale), 2))
                    Case "BL"

                        ' Left-hand datum: (xin - Left) / Scale, so the plate's left pixel edge
                        ' maps to 0.
                        X = Math.Round((xin / (SinglePlateStruct.EditPlate.Scale)) - (SinglePlateStruct.EditPlate.PlateDimens.Left /
                            (SinglePlateStruct.EditPlate.Scale)), 2)
                    Case "TL"

                        X = Math.Round((xin / (SinglePlateStruct.EditPlate.Scale)) - (SinglePlateStruct.EditPlate.PlateDimens.Left /
                            (SinglePlateStruct.EditPlate.Scale)), 2)
                End Select
            End If
            'Calculation for Y
            If yin >= 0 Then

                ' Bottom datums give (Height - (yin - Top)) / Scale, measured upward from the
                ' plate's bottom edge; top datums give (yin - Top) / Scale, measured down from the
                ' top edge.
                Select Case PlateRef
                    Case "BR"

                        Y = -(Math.Round((yin / (SinglePlateStruct.EditPlate.Scale)) -
                            (SinglePlateStruct.EditPlate.PlateDimens.Top /
                                (SinglePlateStruct.EditPlate.Scale)) - (SinglePlateStruct.EditPlate.PlateDimens.Height /
                        SinglePlateStruct.EditPlate.Scale), 2))
                    Case "BL"

                        Y = -(Math.Round((yin / (SinglePlateStruct.EditPlate.Scale)) -
                            (SinglePlateStruct.EditPlate.PlateDimens.Top /
                                (SinglePlateStruct.EditPlate.Scale)) - (SinglePlateStruct.EditPlate.PlateDimens.Height /
                        SinglePlateStruct.EditPlate.Scale), 2))
                    Case "TR"

                        Y = Math.Round((yin / (SinglePlateStruct.EditPlate.Scale)) -
                            (SinglePlateStruct.EditPlate.PlateDimens.Top /
                                (SinglePlateStruct.EditPlate.Scale)), 2)
                    Case "TL"

                        Y = Math.Round((yin / (SinglePlateStruct.EditPlate.Scale)) -
                            (SinglePlateStruct.EditPlate.PlateDimens.Top /
                                (SinglePlateStruct.EditPlate.Scale)), 2)
                End Select
            End If
            ' CInt rounds halves to the even whole number, so 200.5 becomes 200 and 201.5 becomes
            ' 202.
            XCoor = CInt(X)
            YCoor = CInt(Y)
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Tracks the mouse for the status bar: it reads the last mouse event kept in
    ''' CommonAtt.EditMouse, converts its pixels to plate units, stores them in XEditCoor and
    ''' YEditCoor and writes "X: ... Y: ..." with the unit text into panel 0. Annular plates use the
    ''' AnnPlate inner edges and PlateViewScale; flat plates use EditPlate.PlateDimens and Scale
    ''' with the same datum rules as PlateSpace. An exception in either branch leaves the status bar
    ''' text as it was.
    ''' </summary>
    Public Sub EditDefectMouseTrack()
        Dim x, y As Integer
        Dim mEdit As MouseEventArgs = Common.CommonAtt.EditMouse
        Dim eScale As New SinglePlateStruct
        If Common.CommonAtt.DrawAnnularPlate = True Then
            Dim eScaleF As New AnnularStruct
            Dim ss As New DrawAnnulars
            Try

                ' For annulars PlateRef holds the annular's StartCorner, copied by FillPlateData,
                ' and is compared with numbers here. Value 3 measures x back from the inner right
                ' edge, since the expression equals (innerRight - mouse X) / PlateViewScale; any
                ' other value measures from innerLeft.
                Select Case SinglePlateStruct.EditPlate.PlateRef
                    Case 3 ''IR
                        x = -(Math.Round(((mEdit.X / AnnularStruct.AnnPlate.PlateViewScale) - (AnnularStruct.AnnPlate.innerLeft /
                                                                           AnnularStruct.AnnPlate.PlateViewScale) - ((AnnularStruct.AnnPlate.innerRight - AnnularStruct.AnnPlate.innerLeft) /
                                                                                                               AnnularStruct.AnnPlate.PlateViewScale)), 2))
                    Case 2 ''IL
                        x = (Math.Round((mEdit.X / AnnularStruct.AnnPlate.PlateViewScale) - (AnnularStruct.AnnPlate.innerLeft /
                        AnnularStruct.AnnPlate.PlateViewScale), 2))
                    Case Else 'OL

                        x = (Math.Round((mEdit.X / AnnularStruct.AnnPlate.PlateViewScale) - (AnnularStruct.AnnPlate.innerLeft /
                            AnnularStruct.AnnPlate.PlateViewScale), 2))
                End Select
                ' y counts upward from the annular's bottom edge: bottom 500, mouse Y 300 and
                ' PlateViewScale 2 give (500 - 300) / 2 = 100.
                y = (Math.Round(((AnnularStruct.AnnPlate.bottom - mEdit.Y) / AnnularStruct.AnnPlate.PlateViewScale), 2))
                ' Assigning the rounded Double to Integer drops the two decimals with halves going
                ' to the even number.
                XEditCoor = x
                YEditCoor = y


                ' Measure_Display formats each value; the tab separates X from Y inside the single
                ' panel text.
                FormParent.StatusBar1.Panels.Item(0).Text = "X: " & FormParent.Measure_Display(XEditCoor) & " " & Common.CommonAtt.UnitTxt &
                             vbTab & "Y: " & FormParent.Measure_Display(YEditCoor) & " " & Common.CommonAtt.UnitTxt

                ' Update repaints the status bar immediately so the reading keeps pace with mouse
                ' moves instead of waiting for the next paint.
                FormParent.StatusBar1.Update()
            Catch ex As Exception


            End Try
            ' Annular plates stop here; the flat-plate code below reads EditPlate.PlateDimens,
            ' which only describes flat plates.
            Exit Sub
        End If
        Try

            ' x is computed only while the mouse lies between the plate's left and right pixel
            ' edges, inclusive; outside that range it keeps its starting 0, so the status bar
            ' shows 0 rather than a value off the plate.
            Select Case SinglePlateStruct.EditPlate.PlateRef

                Case "BR"
                    'Calculation for X
                    If mEdit.X >= SinglePlateStruct.EditPlate.PlateDimens.Left Then
                        If mEdit.X <= SinglePlateStruct.EditPlate.PlateDimens.Right Then
                            ' Right-hand datum: (Width - (mouse X - Left)) / Scale, the distance
                            ' back from the plate's right edge.
                            x = -(Math.Round((mEdit.X / SinglePlateStruct.EditPlate.Scale) - (SinglePlateStruct.EditPlate.PlateDimens.Left / SinglePlateStruct.EditPlate.Scale) - (SinglePlateStruct.EditPlate.PlateDimens.Width / SinglePlateStruct.EditPlate.Scale), 2))
                        End If
                    End If
                Case "TR"
                    If mEdit.X >= SinglePlateStruct.EditPlate.PlateDimens.Left Then
                        If mEdit.X <= SinglePlateStruct.EditPlate.PlateDimens.Right Then
                            x = -(Math.Round((mEdit.X / SinglePlateStruct.EditPlate.Scale) - (SinglePlateStruct.EditPlate.PlateDimens.Left / SinglePlateStruct.EditPlate.Scale) - (SinglePlateStruct.EditPlate.PlateDimens.Width / SinglePlateStruct.EditPlate.Scale), 2))
                        End If
                    End If
                Case "BL"
                    If mEdit.X >= SinglePlateStruct.EditPlate.PlateDimens.Left Then
                        If mEdit.X <= SinglePlateStruct.EditPlate.PlateDimens.Right Then
                            ' Left-hand datum: (mouse X - Left) / Scale, the distance from the
                            ' plate's left edge.
                            x = (Math.Round((mEdit.X / SinglePlateStruct.EditPlate.Scale) - (SinglePlateStruct.EditPlate.PlateDimens.Left / SinglePlateStruct.EditPlate.Scale), 2))
                        End If
                    End If
                Case "TL"
                    If mEdit.X >= SinglePlateStruct.EditPlate.PlateDimens.Left Then
                        If mEdit.X <= SinglePlateStruct.EditPlate.PlateDimens.Right Then
                            x = (Math.Round((mEdit.X / SinglePlateStruct.EditPlate.Scale) - (SinglePlateStruct.EditPlate.PlateDimens.Left / SinglePlateStruct.EditPlate.Scale), 2))
                        End If
                    End If
            End Select

            'Calculation for Y
            Select Case SinglePlateStruct.EditPlate.PlateRef
                Case "BR"
                    If mEdit.Y >= SinglePlateStruct.EditPlate.PlateDimens.Top Then
                        If mEdit.Y <= SinglePlateStruct.EditPlate.PlateDimens.Bottom Then
                            y = -(Math.Round((mEdit.Y / SinglePlateStruct.EditPlate.Scale) - (SinglePlateStruct.EditPlate.PlateDimens.Top / SinglePlateStruct.EditPlate.Scale) - (SinglePlateStruct.EditPlate.PlateDimens.Height / SinglePlateStruct.EditPlate.Scale), 2))
                        End If
                    End If
                Case "BL"
                    If mEdit.Y >= SinglePlateStruct.EditPlate.PlateDimens.Top Then
                        If mEdit.Y <= SinglePlateStruct.EditPlate.PlateDimens.Bottom Then
                            y = -(Math.Round((mEdit.Y / SinglePlateStruct.EditPlate.Scale) - (SinglePlateStruct.EditPlate.PlateDimens.Top / SinglePlateStruct.EditPlate.Scale) - (SinglePlateStruct.EditPlate.PlateDimens.Height / SinglePlateStruct.EditPlate.Scale), 2))
                        End If
                    End If
                Case "TR"
                    If mEdit.Y >= SinglePlateStruct.EditPlate.PlateDimens.Top Then
                        If mEdit.Y <= SinglePlateStruct.EditPlate.PlateDimens.Bottom Then
                            y = (Math.Round((mEdit.Y / SinglePlateStruct.EditPlate.Scale) - (SinglePlateStruct.EditPlate.PlateDimens.Top / SinglePlateStruct.EditPlate.Scale), 2))
                        End If
                    End If
                Case "TL"
                    If mEdit.Y >= SinglePlateStruct.EditPlate.PlateDimens.Top Then
                        If mEdit.Y <= SinglePlateStruct.EditPlate.PlateDimens.Bottom Then
                            y = (Math.Round((mEdit.Y / SinglePlateStruct.EditPlate.Scale) - (SinglePlateStruct.EditPlate.PlateDimens.Top / SinglePlateStruct.EditPlate.Scale), 2))
                        End If
                    End If
            End Select


            ' Both values become whole numbers here, since Math.Round to 2 places was assigned to
            ' an Integer.
            XEditCoor = x
            YEditCoor = y
            FormParent.StatusBar1.Panels.Item(0).Text = "X: " & FormParent.Measure_Display(XEditCoor) & " " & Common.CommonAtt.UnitTxt &
                             vbTab & "Y: " & FormParent.Measure_Display(YEditCoor) & " " & Common.CommonAtt.UnitTxt
            FormParent.StatusBar1.Update()
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Hit-tests a mouse event against the drawn annular layout in SinglePlateStruct.PlateCoor. A
    ''' track is picked by the vertical span of its rectangle, then its defects are searched for one
    ''' whose rectangle holds the point; the first such defect gives Loss and Channel from the drawn
    ''' defect and Distance and Type from TankData for annular CommonAtt.AnnularIndex. Only a defect
    ''' hit assigns the return value, so a point on a track but on no defect, or off every track,
    ''' returns an all-default cell. The X and Y parameters are not read.
    ''' </summary>
    Public Function FindEditANNULARMouseMove(e As MouseEventArgs, X As Integer, Y As Integer) As EditDataCell

        Dim ED As EditDataCell
        ED = Nothing
        Dim FP As Integer = Common.CommonAtt.AnnularIndex
        Dim SPS As New SinglePlateStruct
        With SinglePlateStruct.EditPlate
            Dim tr, co As Integer
            Dim TrackMapStart As Integer
            Dim TrackMapEnd As Integer
            Dim TrackMapStep As Integer
            ' PlateToFront False searches from the last track to the first, True from the first to
            ' the last; where rectangles overlap, the first track in search order that holds a hit
            ' defect wins.
            If Common.CommonAtt.PlateToFront = False Then
                TrackMapStart = SinglePlateStruct.PlateCoor.Track.Length - 1
                TrackMapEnd = 0
                TrackMapStep = -1
            Else
                TrackMapStart = 0
                TrackMapEnd = SinglePlateStruct.PlateCoor.Track.Length - 1
                TrackMapStep = 1
            End If
            For tr = TrackMapStart To TrackMapEnd Step TrackMapStep

                If e.Y >= SinglePlateStruct.PlateCoor.Track(tr).Rect.Top Then
                    If e.Y <= SinglePlateStruct.PlateCoor.Track(tr).Rect.Bottom Then
                        ' Track is 1-based; if no defect in this track is hit, the loop moves on
                        ' and a later matching track overwrites it.
                        ED.Track = tr + 1

                        Try
                            ' Defects are tried from the highest index down, so where defect
                            ' rectangles overlap the highest-indexed one is picked.
                            For co = SinglePlateStruct.PlateCoor.Track(tr).Defects.Length - 1 To 0 Step -1
                                If e.X >= SinglePlateStruct.PlateCoor.Track(tr).Defects(co).Rect.Left Then
                                    If e.X <= SinglePlateStruct.PlateCoor.Track(tr).Defects(co).Rect.Right Then
                                        If e.Y >= SinglePlateStruct.PlateCoor.Track(tr).Defects(co).Rect.Top Then
                                            If e.Y <= SinglePlateStruct.PlateCoor.Track(tr).Defects(co).Rect.Bottom Then
                                                Try

                                                    ED.Loss = SinglePlateStruct.PlateCoor.Track(tr).Defects(co).Loss
                                                    ' The same co indexes the drawn defect and
                                                    ' Annular_track(tr).DefectArr, so the drawn array
                                                    ' and the data array must keep the same order.
                                                    ED.Distance = TankData.Annular_tracks.Annular(FP).Annular_track(tr).DefectArr(co).Distance
                                                    ED.Channel = SinglePlateStruct.PlateCoor.Track(tr).Defects(co).Channel
                                                    ED.Type = TankData.Annular_tracks.Annular(FP).Annular_track(tr).DefectArr(co).Type
                                                    ED.Row = Form1.EditRow + 1
                                                    ED.Plate = Form1.EditPlate + 1
                                                    ED.TrackLoop = tr
                                                    ED.DefectLoop = co
                                                    ED.IsTransverse = False
                                                    FindEditANNULARMouseMove = ED
                                                Catch
                                                    ' If a TankData lookup throws, the fields already
                                                    ' filled are still returned.
                                                    FindEditANNULARMouseMove = ED
                                                End Try
                                                Exit Function
                                            End If
                                        End If
                                    End If
                                End If

                            Next
                        Catch
                            ' An exception while walking the defects, such as a track whose
                            ' Defects array is missing, ends the search with the default result.
                            Exit Function
                        End Try
                    End If
                End If
            Next
        End With
        Exit Function

    End Function
    ''' <summary>
    ''' Finds what the mouse is over on a flat plate using the rectangles in
    ''' SinglePlateStruct.EditPlate. Transverse strips are tested first unless
    ''' CommonAtt.HideTransverse is set, then ordinary tracks; on a horizontal plate strips are
    ''' matched by x and tracks by y, on a vertical plate the other way round. A strip or track hit
    ''' alone returns a cell with Track set and IsTransverse showing which kind; a defect hit inside
    ''' it also fills Loss, Channel, Distance, Type, the loop indices and SurfaceOrigin and returns
    ''' at once. Off every strip and track the result stays the default cell.
    ''' </summary>
    Public Function FindEditDataMouseMove(e As MouseEventArgs, X As Integer, Y As Integer) As EditDataCell
        Dim Co, TransCo, tr As Integer
        Dim ED As EditDataCell
        ED = Nothing
        Dim SPS As New SinglePlateStruct
        ' Orientation "H" takes this branch; every other value is handled as vertical.
        If SinglePlateStruct.EditPlate.PlateOrient = "H" Then
            Dim EndOfTransverse As Integer
            ' Reading Length throws when the plate has no transverse array, and the jump then goes
            ' straight to the track search.
            Try
                EndOfTransverse = SinglePlateStruct.EditPlate.Trans.Length - 1
            Catch ex As Exception
                GoTo CheckTrack
            End Try
            Dim TrackMapStart As Integer
            Dim TrackMapEnd As Integer
            Dim TrackMapStep As Integer
            If Common.CommonAtt.HideTransverse = False Then
                ' Strips are tried from the highest index down; a strip with no hit defect lets
                ' the loop continue to the next strip.
                For tr = EndOfTransverse To 0 Step -1
                    If e.X >= SinglePlateStruct.EditPlate.Trans(tr).Rect.Left Then
                        If e.X <= SinglePlateStruct.EditPlate.Trans(tr).Rect.Right Then
                            ED.Track = tr + 1
                            ED.IsTransverse = True
                            ' Assigned before the defect search so that a hit on the strip itself
                            ' is returned even when no defect inside it matches.
                            FindEditDataMouseMove = ED
                            Try
                                ' Defects inside the strip are tried from the highest index down,
                                ' and the first rectangle containing both e.X and e.Y ends the
                                ' call.
                                For TransCo = SinglePlateStruct.EditPlate.Trans(tr).Defects.Length - 1 To 0 Step -1
                                    If e.X >= SinglePlateStruct.EditPlate.Trans(tr).Defects(TransCo).Rect.Left Then
                                        If e.X <= SinglePlateStruct.EditPlate.Trans(tr).Defects(TransCo).Rect.Right Then
                                            If e.Y >= SinglePlateStruct.EditPlate.Trans(tr).Defects(TransCo).Rect.Top Then
                                                If e.Y <= SinglePlateStruct.EditPlate.Trans(tr).Defects(TransCo).Rect.Bottom Then

                                                    ED.Loss = SinglePlateStruct.EditPlate.Trans(tr).Defects(TransCo).Loss
                                                    ED.Channel = SinglePlateStruct.EditPlate.Trans(tr).Defects(TransCo).Channel
                                                    ' Distance and SurfaceOrigin index TankData through
                                                    ' Form1.EditRow and EditPlate, while Type uses
                                                    ' EditPlate.Row and Plate; FillPlateData copies the
                                                    ' first pair into the second, so they point at the
                                                    ' same plate after it has run.
                                                    ED.Distance = TankData.Tank.Row(Form1.EditRow).Plates(Form1.EditPlate).Transverse(tr).DefectArr(TransCo).Distance
                                                    ED.Type = TankData.Tank.Row(SinglePlateStruct.EditPlate.Row).Plates(SinglePlateStruct.EditPlate.Plate).Transverse(tr).DefectArr(TransCo).Type
                                                    ED.Row = Form1.EditRow + 1
                                                    ED.Plate = Form1.EditPlate + 1
                                                    ED.TrackLoop = tr
                                                    ED.DefectLoop = TransCo
                                                    ED.IsTransverse = True
                                                    ED.SurfaceOrigin = TankData.Tank.Row(Form1.EditRow).Plates(Form1.EditPlate).Transverse(tr).DefectArr(TransCo).TopOrBottom
                                                    FindEditDataMouseMove = ED
                                                    Exit Function
                                                End If
                                            End If
                                        End If
                                    End If
                                Next
                            Catch ex As Exception
                                ' An exception during the defect walk returns whatever result was
                                ' assigned before it.
                                Exit Function
                            End Try
                        End If

                    End If
                Next

            End If
CheckTrack:
            ' Same order rule as the annular search: PlateToFront False tries the last track
            ' first, True the first track first.
            If Common.CommonAtt.PlateToFront = False Then
                TrackMapStart = SinglePlateStruct.EditPlate.Track.Length - 1
                TrackMapEnd = 0
                TrackMapStep = -1
            Else
                TrackMapStart = 0
                TrackMapEnd = SinglePlateStruct.EditPlate.Track.Length - 1
                TrackMapStep = 1
            End If
            For tr = TrackMapStart To TrackMapEnd Step TrackMapStep

                If e.Y >= SinglePlateStruct.EditPlate.Track(tr).Rect.Top Then
                    If e.Y <= SinglePlateStruct.EditPlate.Track(tr).Rect.Bottom Then
                        ' Track is 1-based; a track with no hit defect lets the loop continue, and
                        ' a later matching track overwrites it.
                        ED.Track = tr + 1
                        Try
                            If Y > SinglePlateStruct.EditPlate.PlateWidth - 250 * SinglePlateStruct.EditPlate.Scale Then
                                ED.Channel = SinglePlateStruct.EditPlate.Track(tr).Defects(Co).Channel
                            End If
                        Catch
                        End Try
                        ' The track hit is returned even if the defect search below finds nothing.
                        FindEditDataMouseMove = ED

                        Try
                            For Co = SinglePlateStruct.EditPlate.Track(tr).Defects.Length - 1 To 0 Step -1
                                If e.X >= SinglePlateStruct.EditPlate.Track(tr).Defects(Co).Rect.Left Then
                                    If e.X <= SinglePlateStruct.EditPlate.Track(tr).Defects(Co).Rect.Right Then
                                        If e.Y >= SinglePlateStruct.EditPlate.Track(tr).Defects(Co).Rect.Top Then
                                            If e.Y <= SinglePlateStruct.EditPlate.Track(tr).Defects(Co).Rect.Bottom Then
                                                Try
                                                    ED.Loss = SinglePlateStruct.EditPlate.Track(tr).Defects(Co).Loss
                                                    ' The same Co indexes the drawn defect and the
                                                    ' track's DefectArr, so both arrays must stay in the
                                                    ' same order.
                                                    ED.Distance = TankData.Tank.Row(Form1.EditRow).Plates(Form1.EditPlate).Track(tr).DefectArr(Co).Distance
                                                    ED.Channel = SinglePlateStruct.EditPlate.Track(tr).Defects(Co).Channel
                                                    ED.Type = TankData.Tank.Row(SinglePlateStruct.EditPlate.Row).Plates(SinglePlateStruct.EditPlate.Plate).Track(tr).DefectArr(Co).Type
                                                    ED.Row = Form1.EditRow + 1
                                                    ED.Plate = Form1.EditPlate + 1

                                                    ED.TrackLoop = tr
                                                    ED.DefectLoop = Co
                                                    ED.IsTransverse = False
                                                    ED.SurfaceOrigin = TankData.Tank.Row(Form1.EditRow).Plates(Form1.EditPlate).Track(tr).DefectArr(Co).TopOrBottom
                                                    FindEditDataMouseMove = ED
                                                Catch
                                                    ' A failing TankData lookup still returns the fields
                                                    ' filled before it.
                                                    FindEditDataMouseMove = ED
                                                End Try
                                                Exit Function
                                            End If
                                        End If
                                    End If
                                End If

                            Next
                        Catch
                            ' An exception during the defect walk returns the last assigned
                            ' result, which at this point is the track hit.
                            Exit Function
                        End Try
                    End If
                End If
            Next
        Else
            ' Vertical plate: strips span rows here, so they are matched on e.Y rather than e.X.
            Dim EndOfTransverse As Integer
            Try
                EndOfTransverse = SinglePlateStruct.EditPlate.Trans.Length - 1
            Catch ex As Exception
                GoTo CheckTrackVertical
            End Try
            If Common.CommonAtt.HideTransverse = False Then
                For tr = EndOfTransverse To 0 Step -1
                    If e.Y >= SinglePlateStruct.EditPlate.Trans(tr).Rect.Top Then
                        If e.Y <= SinglePlateStruct.EditPlate.Trans(tr).Rect.Bottom Then
                            ' Set before the defect search so a bare strip hit is returned with
                            ' IsTransverse True.
                            ED.IsTransverse = True
                            ED.Track = tr + 1
                            FindEditDataMouseMove = ED
                            Try
                                For TransCo = SinglePlateStruct.EditPlate.Trans(tr).Defects.Length - 1 To 0 Step -1
                                    If e.X >= SinglePlateStruct.EditPlate.Trans(tr).Defects(TransCo).Rect.Left Then
                                        If e.X <= SinglePlateStruct.EditPlate.Trans(tr).Defects(TransCo).Rect.Right Then
                                            If e.Y >= SinglePlateStruct.EditPlate.Trans(tr).Defects(TransCo).Rect.Top Then
                                                If e.Y <= SinglePlateStruct.EditPlate.Trans(tr).Defects(TransCo).Rect.Bottom Then

                                                    ED.Loss = SinglePlateStruct.EditPlate.Trans(tr).Defects(TransCo).Loss
                                                    ED.Channel = SinglePlateStruct.EditPlate.Trans(tr).Defects(TransCo).Channel
                                                    ' On vertical plates Type, Distance and
                                                    ' SurfaceOrigin all index TankData through
                                                    ' Form1.EditRow and EditPlate.
                                                    ED.Distance = TankData.Tank.Row(Form1.EditRow).Plates(Form1.EditPlate).Transverse(tr).DefectArr(TransCo).Distance
                                                    ED.Type = TankData.Tank.Row(Form1.EditRow).Plates(Form1.EditPlate).Transverse(tr).DefectArr(TransCo).Type
                                                    ED.Row = Form1.EditRow + 1
                                                    ED.Plate = Form1.EditPlate + 1
                                                    ED.TrackLoop = tr
                                                    ED.DefectLoop = TransCo
                                                    ED.IsTransverse = True
                                                    ED.SurfaceOrigin = TankData.Tank.Row(Form1.EditRow).Plates(Form1.EditPlate).Transverse(tr).DefectArr(TransCo).TopOrBottom
                                                    FindEditDataMouseMove = ED
                                                    Exit Function
                                                End If
                                            End If
                                        End If
                                    End If

                                Next
                            Catch ex As Exception
                                Exit Function
                            End Try
                        End If
                    End If
                Next
            End If
CheckTrackVertical:
            ' Vertical tracks are columns matched on e.X, always tried from the last track down
            ' whatever PlateToFront says.
            For tr = SinglePlateStruct.EditPlate.Track.Length - 1 To 0 Step -1

                If e.X >= SinglePlateStruct.EditPlate.Track(tr).Rect.Left Then
                    If e.X <= SinglePlateStruct.EditPlate.Track(tr).Rect.Right Then
                        ED.Track = tr + 1
                        FindEditDataMouseMove = ED

                        Try
                            ' A defect must hold the point on both axes; the first found from the
                            ' highest index down ends the call.
                            For Co = SinglePlateStruct.EditPlate.Track(tr).Defects.Length - 1 To 0 Step -1
                                If e.X >= SinglePlateStruct.EditPlate.Track(tr).Defects(Co).Rect.Left Then
                                    If e.X <= SinglePlateStruct.EditPlate.Track(tr).Defects(Co).Rect.Right Then
                                        If e.Y >= SinglePlateStruct.EditPlate.Track(tr).Defects(Co).Rect.Top Then
                                            If e.Y <= SinglePlateStruct.EditPlate.Track(tr).Defects(Co).Rect.Bottom Then
                                                Try

                                                    ED.Loss = SinglePlateStruct.EditPlate.Track(tr).Defects(Co).Loss
                                                    ED.Channel = SinglePlateStruct.EditPlate.Track(tr).Defects(Co).Channel
                                                    ED.Distance = TankData.Tank.Row(Form1.EditRow).Plates(Form1.EditPlate).Track(tr).DefectArr(Co).Distance
                                                    ED.Type = TankData.Tank.Row(Form1.EditRow).Plates(Form1.EditPlate).Track(tr).DefectArr(Co).Type
                                                    ED.Row = Form1.EditRow + 1
                                                    ED.Plate = Form1.EditPlate + 1
                                                    ED.TrackLoop = tr
                                                    ED.DefectLoop = Co
                                                    ED.IsTransverse = False
                                                    ED.SurfaceOrigin = TankData.Tank.Row(Form1.EditRow).Plates(Form1.EditPlate).Track(tr).DefectArr(Co).TopOrBottom
                                                    FindEditDataMouseMove = ED

                                                Catch
                                                    FindEditDataMouseMove = ED
                                                End Try
                                                Exit Function
                                            End If
                                        End If
                                    End If
                                End If

                            Next
                        Catch
                            Exit Function
                        End Try
                    End If
                End If
            Next
        End If

    End Function
    ''' <summary>
    ''' Rebuilds ComboBox9 with annular numbers 1 to TankData.Tank.Annular.NoOfPlates and sets
    ''' Form1.EditAnnular, the 0-based annular index. The selection held before clearing is saved in
    ''' selIndex so it can be put back; ResetToFirstAnnular True instead selects "1" with index 0.
    ''' With no annulars the combo is left empty and EditAnnular is not touched.
    ''' </summary>
    Public Sub FillAnnularComboEditData(ByVal ResetToFirstAnnular As Boolean)
        Dim i As Integer
        ' Read before Items.Clear, since clearing the list discards the current selection.
        Dim selIndex As Integer = FormParent.ComboBox9.SelectedIndex
        FormParent.ComboBox9.Items.Clear()
        Dim NoAnn As Integer = TankData.Tank.Annular.NoOfPlates
        If NoAnn = 0 Then Exit Sub

        For i = 0 To NoAnn - 1
            FormParent.ComboBox9.Items.Add(i + 1)
        Next
        If FormParent.ComboBox9.SelectedIndex > 0 Then
            Try
                ' Text + 1 relies on late-bound conversion of the combo text to a number; if that
                ' fails the combo falls back to "1" and index 0.
                FormParent.ComboBox9.Text = FormParent.ComboBox9.Text + 1

                Form1.EditAnnular = FormParent.ComboBox9.Text


            Catch ex As Exception
                FormParent.ComboBox9.Text = 1
                Form1.EditAnnular = 0
            End Try
        Else
            ' A forced reset selects the first annular whatever was chosen before.
            If ResetToFirstAnnular = True Then
                FormParent.ComboBox9.Text = 1
                Form1.EditAnnular = 0
            Else
                Try
                    ' Only a saved index above 0 is restored; index 0 or no earlier selection
                    ' gives "1" and index 0.
                    If selIndex > 0 Then
                        FormParent.ComboBox9.SelectedIndex = selIndex
                        FormParent.ComboBox9.Text = selIndex + 1
                    Else
                        FormParent.ComboBox9.Text = 1
                        Form1.EditAnnular = 0
                    End If

                Catch ex As Exception

                End Try

            End If

        End If



    End Sub
    ''' <summary>
    ''' Refreshes the row, plate and whole-tank plate-number combos in order: ComboBox7 gets the row
    ''' numbers, FillPlateComboEditData fills the plate combo and loads that plate through
    ''' FillPlateData, and ComboBox15 lists 1 to FormParent.TotalNumberOfPlates. Panel55 is hidden
    ''' first and shown again only when the tank uses row and plate numbering.
    ''' </summary>
    Public Sub FillRowComboEditData()
        Dim i As Integer
        Dim IndexTemp As Integer

        FormParent.Panel55.Visible = False
        FormParent.ComboBox7.Items.Clear()
        For i = 0 To TankData.Tank.Row.Length - 1
            FormParent.ComboBox7.Items.Add(i + 1)
        Next
        If FormParent.ComboBox7.SelectedIndex > 0 Then
            ' Text + 1 relies on late-bound conversion of the combo text to a number, and the
            ' result is stored in EditRow as it stands.
            FormParent.ComboBox7.Text = FormParent.ComboBox7.Text + 1

            Form1.EditRow = FormParent.ComboBox7.Text


        Else
            ' Default is row "1", stored 0-based as EditRow 0.
            FormParent.ComboBox7.Text = 1
            Form1.EditRow = 0
        End If

        ' Runs after ComboBox7 has been filled, since it reads ComboBox7's selection to pick the
        ' row whose plates it lists.
        FillPlateComboEditData()
        IndexTemp = 0
        Try
            ' Saved before clearing so the user's plate-number choice survives the refill.
            IndexTemp = FormParent.ComboBox15.SelectedIndex
        Catch ex As Exception

        End Try
        FormParent.ComboBox15.Items.Clear()
        For i = 0 To FormParent.TotalNumberOfPlates - 1
            FormParent.ComboBox15.Items.Add(i + 1)
        Next
        ' An index past the new list, such as 12 when only 10 plates remain, falls back to the
        ' first entry.
        If IndexTemp >= FormParent.ComboBox15.Items.Count Then
            FormParent.ComboBox15.SelectedIndex = 0
            IndexTemp = 0
        Else
            FormParent.ComboBox15.SelectedIndex = IndexTemp
        End If
        ' Items(0) is read outside any Try, so this needs TotalNumberOfPlates to be at least 1.
        FormParent.ComboBox15.Text = FormParent.ComboBox15.Items(0)
        Try
            ' A saved index of -1, meaning nothing was selected, keeps the first entry set just
            ' above.
            If IndexTemp >= 0 Then
                FormParent.ComboBox15.Text = FormParent.ComboBox15.Items(IndexTemp)
                FormParent.ComboBox15.SelectedText = FormParent.ComboBox15.Text
            End If
        Catch ex As Exception

        End Try
        If TankData.Tank.RowPlateNumbering = True Then
            FormParent.Panel55.Visible = True
            ' With RowPlateNumbering the text shows the number RowPlateToNumber gives for
            ' CommonAtt.CurrRow and CurrPlate, replacing the index-based choice.
            FormParent.ComboBox15.Text = RowPlateNumberingClass.RowPlateToNumber(Common.CommonAtt.CurrRow, Common.CommonAtt.CurrPlate)
        End If


    End Sub
    ''' <summary>
    ''' Syncs Form1.EditRow with ComboBox7's selection, lists that row's plates 1 to n in ComboBox6,
    ''' sets Form1.EditPlate from ComboBox6's selection and then loads the plate with FillPlateData.
    ''' Both indices are 0-based while the combos show 1-based text; a selection of 0 or none gives
    ''' "1" and index 0.
    ''' </summary>
    Public Sub FillPlateComboEditData()
        Dim i As Integer
        FormParent.ComboBox6.Items.Clear()
        If FormParent.ComboBox7.SelectedIndex > 0 Then
            ' SelectedIndex is already 0-based, so it is stored as the row index directly, and the
            ' shown text is that index plus 1.
            Form1.EditRow = FormParent.ComboBox7.SelectedIndex
            FormParent.ComboBox7.Text = FormParent.ComboBox7.SelectedIndex + 1
        Else
            FormParent.ComboBox7.Text = 1
            Form1.EditRow = 0
        End If
        ' Needs EditRow to name an existing row that has a Plates array; otherwise this raises
        ' outside any Try.
        For i = 0 To TankData.Tank.Row(Form1.EditRow).Plates.Length - 1
            FormParent.ComboBox6.Items.Add(i + 1)
        Next
        If FormParent.ComboBox6.SelectedIndex > 0 Then
            FormParent.ComboBox6.Text = FormParent.ComboBox6.SelectedIndex + 1
            Form1.EditPlate = FormParent.ComboBox6.SelectedIndex
        Else
            FormParent.ComboBox6.Text = 1
            Form1.EditPlate = 0
        End If
        ' Must follow both index updates, because FillPlateData reads TankData at Form1.EditRow
        ' and Form1.EditPlate.
        FillPlateData()
    End Sub
    ''' <summary>
    ''' Copies the tank header fields into the editor's text boxes; the inspection date shows only
    ''' the text before its first space, and a value with no space is shown whole.
    ''' </summary>
    Public Sub FillTankData()
        FormParent.TextBox23.Text = TankData.Tank.TankID
        FormParent.TextBox24.Text = TankData.Tank.Location
        FormParent.TextBox25.Text = TankData.Tank.Client
        FormParent.TextBox27.Text = TankData.Tank.Company
        FormParent.TextBox28.Text = TankData.Tank.InspDate.Split(" "c)(0)

    End Sub
    ''' <summary>
    ''' Loads the chosen plate into SinglePlateStruct.EditPlate, the shared state read by
    ''' PlateSpace, the mouse handlers and XYtoTrackDistance, and shows its size and scan method.
    ''' For an annular only length, width and start corner are copied, and an AnnularIndex past the
    ''' annular list returns without changing EditPlate. For a flat plate the row and plate indices,
    ''' size, orientation and datum are copied after the combo boxes are set. The shared mouse
    ''' position is reset to 0 in both cases.
    ''' </summary>
    Public Sub FillPlateData()
        Dim EData As New EditData
        ' Cleared first so the position read over the previous plate is not carried over to the
        ' new one.
        XEditCoor = 0
        YEditCoor = 0
        If Common.CommonAtt.DrawAnnularPlate = True Then
            If Common.CommonAtt.AnnularIndex >= TankData.Annular_tracks.Annular.Length Then
                Exit Sub
            End If
            Try
                ' Any failure here is swallowed, leaving whichever fields were already copied.
                SinglePlateStruct.EditPlate.PlateLen = TankData.Annular_tracks.Annular(Common.CommonAtt.AnnularIndex).platelength
                SinglePlateStruct.EditPlate.PlateWidth = TankData.Annular_tracks.Annular(Common.CommonAtt.AnnularIndex).plateWidth
                ' PlateRef takes the annular's StartCorner, the value EditDefectMouseTrack
                ' compares with 2 and 3.
                SinglePlateStruct.EditPlate.PlateRef = TankData.Annular_tracks.Annular(Common.CommonAtt.AnnularIndex).StartCorner
            Catch ex As Exception

            End Try

        Else

            ' Measure_Display formats the stored length and width for the current unit before
            ' showing them.
            FormParent.TextBox6.Text = FormParent.Measure_Display(TankData.Tank.Row(Form1.EditRow).Plates(Form1.EditPlate).PlateLength)
            FormParent.TextBox7.Text = FormParent.Measure_Display(TankData.Tank.Row(Form1.EditRow).Plates(Form1.EditPlate).PlateWidth)
            ' The stored method "Fixed" is shown as "Parallel"; any other method name, such as
            ' "Raster", is shown as stored.
            If TankData.Tank.Row(Form1.EditRow).Plates(Form1.EditPlate).ScanMethod = "Fixed" Then
                FormParent.ComboBox3.Text = "Parallel"
            Else
                FormParent.ComboBox3.Text = TankData.Tank.Row(Form1.EditRow).Plates(Form1.EditPlate).ScanMethod
            End If
            ' These two only set combo boxes; EditPlate itself is filled from TankData right after
            ' them.
            SelectPlateOrient()
            SelectPlateReference()
            ' The editor's 0-based row and plate indices, used later to reach TankData from
            ' EditPlate alone.
            SinglePlateStruct.EditPlate.Row = Form1.EditRow
            SinglePlateStruct.EditPlate.Plate = Form1.EditPlate
            SinglePlateStruct.EditPlate.PlateLen = TankData.Tank.Row(Form1.EditRow).Plates(Form1.EditPlate).PlateLength
            SinglePlateStruct.EditPlate.PlateWidth = TankData.Tank.Row(Form1.EditRow).Plates(Form1.EditPlate).PlateWidth
            SinglePlateStruct.EditPlate.PlateOrient = TankData.Tank.Row(Form1.EditRow).Plates(Form1.EditPlate).PlateOrientation
            SinglePlateStruct.EditPlate.PlateRef = TankData.Tank.Row(Form1.EditRow).Plates(Form1.EditPlate).TankDatum

        End If
    End Sub
    ''' <summary>
    ''' Shows "Horizontal" for orientation "H" and "Vertical" for every other value, including a
    ''' missing one.
    ''' </summary>
    Private Sub SelectPlateOrient()
        If TankData.Tank.Row(Form1.EditRow).Plates(Form1.EditPlate).PlateOrientation = "H" Then
            FormParent.ComboBox4.Text = "Horizontal"
        Else
            FormParent.ComboBox4.Text = "Vertical"
        End If
    End Sub
    ''' <summary>
    ''' Repopulates ComboBox5 with the four datum corners and selects the one matching the plate's
    ''' TankDatum code ("TL", "TR", "BL", "BR" at indices 0 to 3). The combo is disabled while it
    ''' changes and enabled again afterwards even if the lookup fails; an unknown code leaves no
    ''' selection, and annular plates leave the list as it was.
    ''' </summary>
    Private Sub SelectPlateReference()
        Dim dr As String

        FormParent.ComboBox5.Enabled = False
        Try
            If Common.CommonAtt.DrawAnnularPlate = False Then
                FormParent.ComboBox5.Items.Clear()
                ' Item order must stay Top-Left, Top-Right, Bottom-Left, Bottom-Right, because the
                ' Select below sets SelectedIndex by those positions.
                FormParent.ComboBox5.Items.Add("Top - Left")
                FormParent.ComboBox5.Items.Add("Top - Right")
                FormParent.ComboBox5.Items.Add("Bottom - Left")
                FormParent.ComboBox5.Items.Add("Bottom - Right")
                dr = TankData.Tank.Row(Form1.EditRow).Plates(Form1.EditPlate).TankDatum
                Select Case dr
                    Case "TL"
                        FormParent.ComboBox5.SelectedIndex = 0
                        FormParent.ComboBox5.Text = "Top - Left"
                    Case "TR"
                        FormParent.ComboBox5.SelectedIndex = 1
                        FormParent.ComboBox5.Text = "Top - Right"
                    Case "BL"
                        FormParent.ComboBox5.SelectedIndex = 2
                        FormParent.ComboBox5.Text = "Bottom - Left"
                    Case "BR"
                        FormParent.ComboBox5.SelectedIndex = 3
                        FormParent.ComboBox5.Text = "Bottom - Right"
                End Select
            End If
        Catch ex As Exception

        End Try
        FormParent.ComboBox5.Enabled = True
    End Sub

    ''' <summary>
    ''' Draws the current edit plate (Form1.EditRow, EditPlate) into PictureBox10 at
    ''' CommonAtt.EditPlateScale through DrawPlate.DrawEditPlate, then repaints the box at once.
    ''' </summary>
    Public Sub DrawPlate()      ''BMP
        Dim DA As New DrawPlate
        DA.DrawEditPlate(Form1.EditRow, Form1.EditPlate, FormParent.PictureBox10, Common.CommonAtt.EditPlateScale, False)
        FormParent.PictureBox10.Update()
    End Sub
    Public Sub UpdateLength()

    End Sub
    Public Sub UpdateScanMethod()
    End Sub

    ''' <summary>
    ''' Returns the 1-based index of the transverse strip containing the plate point (x, y) in mm,
    ''' or 0 when no strip does, when transverse data is hidden, or when the plate has no transverse
    ''' array. Each strip's area is built from its DistanceX, DistanceY, Length and ScanDirection
    ''' and the plate's FloormapDataWidth; on a hit OverTransHorizontal or OverTransVertical fills
    ''' TransLocation with the distance along the strip and the channel. Any exception inside the
    ''' search ends it and returns the index found so far.
    ''' </summary>
    Private Function CheckTransverse(ByVal x As Integer, ByVal y As Integer) As Integer
        ' Exit Function here returns the Integer default 0.
        If Common.CommonAtt.HideTransverse = True Then Exit Function
        Dim PRow, PPla As Integer
        Dim SPS As New SinglePlateStruct

        ' The plate comes from EditPlate.Row and Plate, so FillPlateData must have loaded it
        ' first.
        PRow = SinglePlateStruct.EditPlate.Row
        PPla = SinglePlateStruct.EditPlate.Plate
        Dim PorO As String = SinglePlateStruct.EditPlate.PlateOrient
        Dim PRe As String = SinglePlateStruct.EditPlate.PlateRef
        Dim PD As DataStruct.Plate = TankData.Tank.Row(PRow).Plates(PPla)
        Dim TotalTrans As Integer = 1
        Try
            ' Length throws when Transverse is missing, which returns 0 below.
            TotalTrans = TankData.Tank.Row(PRow).Plates(PPla).Transverse.Length
        Catch ex As Exception
            TotalTrans = 0
            CheckTransverse = 0
            Exit Function
        End Try
        ' VB array bounds are upper bounds, so TA holds TotalTrans + 1 entries and every scan
        ' index fits.
        Dim TA(TotalTrans) As TransAttributes
        Dim scan As Integer
        Dim X1 As Integer
        Dim Y1 As Integer
        Dim X2 As Integer
        Dim Y2 As Integer
        ' Strip width in mm: FloormapDataWidth, or CommonAtt.TrackWidth3D when that is 0 or
        ' negative.
        Dim TransWidth As Integer = TankData.Tank.Row(PRow).Plates(PPla).FloormapDataWidth
        If TransWidth <= 0 Then TransWidth = Common.CommonAtt.TrackWidth3D
        With SinglePlateStruct.EditPlate
            Try

                ' "H" or "V" picks which axis runs across the strip; any other orientation finds
                ' nothing and returns 0.
                Select Case PorO
                    Case "H"
                        ' Horizontal: strips are tried from the last down and the loop does not
                        ' stop on a hit, so when strips overlap the lowest index is the one
                        ' returned and the one whose TransLocation is left.
                        For scan = TotalTrans - 1 To 0 Step -1

                            TA(scan).DistanceX = TankData.Tank.Row(PRow).Plates(PPla).Transverse(scan).DistanceX
                            TA(scan).Start = TankData.Tank.Row(PRow).Plates(PPla).Transverse(scan).DistanceY
                            TA(scan).ScanDirection = TankData.Tank.Row(PRow).Plates(PPla).Transverse(scan).ScanDirection
                            Try

                                TA(scan).ScanDirection = TA(scan).ScanDirection.ToUpper()
                            Catch
                            End Try
                            Select Case TankData.Tank.Row(PRow).Plates(PPla).TankDatum
                                Case "BR"
                                    ' The strip covers x from DistanceX to DistanceX plus the
                                    ' plate's FloormapDataWidth, and all four datums use the same
                                    ' bounds, as the channel math in OverTransHorizontal does.
                                    Y1 = TA(scan).DistanceX + TransWidth
                                    ' X1 to Y1 is the strip's span across x; X2 to Y2, set below,
                                    ' is its span along y.
                                    X1 = TA(scan).DistanceX
                                    Select Case TA(scan).ScanDirection.ToUpper()
                                        ' "SAME" runs from Start to Length measured from the near
                                        ' edge; "OPPOSITE" mirrors both ends across PlateWidth.
                                        ' Example with PlateWidth 2000, Start 100 and Length 1500:
                                        ' SAME covers y 100 to 1500, OPPOSITE covers y 500 to
                                        ' 1900.
                                        Case "SAME"
                                            X2 = TA(scan).Start
                                            Y2 = TankData.Tank.Row(PRow).Plates(PPla).Transverse(scan).Length
                                        Case "OPPOSITE"
                                            Y2 = TankData.Tank.Row(PRow).Plates(PPla).PlateWidth - TA(scan).Start
                                            X2 = TankData.Tank.Row(PRow).Plates(PPla).PlateWidth - TankData.Tank.Row(PRow).Plates(PPla).Transverse(scan).Length
                                    End Select
                                Case "BL"
                                    Y1 = TA(scan).DistanceX + TransWidth
                                    X1 = TA(scan).DistanceX
                                    Select Case TA(scan).ScanDirection.ToUpper()
                                        Case "SAME"
                                            X2 = TA(scan).Start
                                            Y2 = TankData.Tank.Row(PRow).Plates(PPla).Transverse(scan).Length
                                        Case "OPPOSITE"
                                            Y2 = TankData.Tank.Row(PRow).Plates(PPla).PlateWidth - TA(scan).Start
                                            X2 = TankData.Tank.Row(PRow).Plates(PPla).PlateWidth - TankData.Tank.Row(PRow).Plates(PPla).Transverse(scan).Length
                                    End Select

                                Case "TR"
                                    Y1 = TA(scan).DistanceX + TransWidth
                                    X1 = TA(scan).DistanceX
                                    Select Case TA(scan).ScanDirection.ToUpper()
                                        Case "SAME"
                                            Y2 = TankData.Tank.Row(PRow).Plates(PPla).Transverse(scan).Length
                                            X2 = TA(scan).Start
                                        Case "OPPOSITE"
                                            Y2 = TankData.Tank.Row(PRow).Plates(PPla).PlateWidth - TA(scan).Start
                                            X2 = TankData.Tank.Row(PRow).Plates(PPla).PlateWidth - TankData.Tank.Row(PRow).Plates(PPla).Transverse(scan).Length
                                    End Select
                                Case "TL"
                                    Y1 = TA(scan).DistanceX + TransWidth
                                    X1 = TA(scan).DistanceX
                                    Select Case TA(scan).ScanDirection.ToUpper()
                                        Case "SAME"
                                            Y2 = TankData.Tank.Row(PRow).Plates(PPla).Transverse(scan).Length
                                            X2 = TA(scan).Start
                                        Case "OPPOSITE"
                                            Y2 = TankData.Tank.Row(PRow).Plates(PPla).PlateWidth - TA(scan).Start
                                            X2 = TankData.Tank.Row(PRow).Plates(PPla).PlateWidth - TankData.Tank.Row(PRow).Plates(PPla).Transverse(scan).Length
                                    End Select
                            End Select

                            ' Both bounds are inclusive on each axis; Delete_defect True and False
                            ' apply the same test on horizontal plates.
                            If x >= X1 And x <= Y1 Then
                                If Form1.Delete_defect = True Then

                                    If y <= Y2 And y >= X2 Then
                                        OverTransHorizontal(PRe, PRow, PPla, scan, x, y, TA)
                                        CheckTransverse = scan + 1
                                    End If
                                Else
                                    If y <= Y2 And y >= X2 Then
                                        OverTransHorizontal(PRe, PRow, PPla, scan, x, y, TA)
                                        CheckTransverse = scan + 1
                                    End If
                                End If
                            End If
                        Next
                    ' Vertical: the strip spans y from DistanceX to DistanceX + TransWidth (X2 to
                    ' Y2) and runs along x between X1 and Y1, using the same SAME and OPPOSITE
                    ' rules, so PlateWidth 2000, Start 100 and Length 1500 give x 100 to 1500 or
                    ' 500 to 1900.
                    Case "V"
                        For scan = TotalTrans - 1 To 0 Step -1


                            TA(scan).DistanceX = TankData.Tank.Row(PRow).Plates(PPla).Transverse(scan).DistanceX
                            TA(scan).Start = TankData.Tank.Row(PRow).Plates(PPla).Transverse(scan).DistanceY
                            TA(scan).ScanDirection = TankData.Tank.Row(PRow).Plates(PPla).Transverse(scan).ScanDirection
                            ' A missing direction is left as it is here instead of being
                            ' upper-cased.
                            If TA(scan).ScanDirection IsNot Nothing Then TA(scan).ScanDirection = TA(scan).ScanDirection.ToUpper()
                            Select Case TankData.Tank.Row(PRow).Plates(PPla).TankDatum

                                Case "BR"
                                    X2 = TA(scan).DistanceX
                                    Y2 = TA(scan).DistanceX + TransWidth

                                    Select Case TA(scan).ScanDirection.ToUpper()
                                        Case "SAME"
                                            X1 = TA(scan).Start
                                            Y1 = TankData.Tank.Row(PRow).Plates(PPla).Transverse(scan).Length
                                        Case "OPPOSITE"
                                            Y1 = TankData.Tank.Row(PRow).Plates(PPla).PlateWidth - TA(scan).Start
                                            X1 = TankData.Tank.Row(PRow).Plates(PPla).PlateWidth - TankData.Tank.Row(PRow).Plates(PPla).Transverse(scan).Length
                                    End Select
                                Case "BL"
                                    X2 = TA(scan).DistanceX
                                    Y2 = TA(scan).DistanceX + TransWidth
                                    Select Case TA(scan).ScanDirection.ToUpper()
                                        Case "SAME"
                                            Y1 = TankData.Tank.Row(PRow).Plates(PPla).Transverse(scan).Length
                                            X1 = TA(scan).Start
                                        Case "OPPOSITE"
                                            X1 = TankData.Tank.Row(PRow).Plates(PPla).PlateWidth - TankData.Tank.Row(PRow).Plates(PPla).Transverse(scan).Length
                                            Y1 = TankData.Tank.Row(PRow).Plates(PPla).PlateWidth - TA(scan).Start
                                    End Select
                                Case "TR"
                                    X2 = TA(scan).DistanceX
                                    Y2 = TA(scan).DistanceX + TransWidth
                                    Select Case TA(scan).ScanDirection.ToUpper()
                                        Case "SAME"
                                            X1 = TA(scan).Start
                                            Y1 = TankData.Tank.Row(PRow).Plates(PPla).Transverse(scan).Length
                                        Case "OPPOSITE"
                                            Y1 = TankData.Tank.Row(PRow).Plates(PPla).PlateWidth - TA(scan).Start
                                            X1 = TankData.Tank.Row(PRow).Plates(PPla).PlateWidth - TankData.Tank.Row(PRow).Plates(PPla).Transverse(scan).Length
                                    End Select
                                Case "TL"
                                    X2 = TA(scan).DistanceX
                                    Y2 = TA(scan).DistanceX + TransWidth
                                    Select Case TA(scan).ScanDirection.ToUpper()
                                        Case "SAME"
                                            Y1 = TankData.Tank.Row(PRow).Plates(PPla).Transverse(scan).Length
                                            X1 = TA(scan).Start
                                        Case "OPPOSITE"
                                            X1 = TankData.Tank.Row(PRow).Plates(PPla).PlateWidth - TankData.Tank.Row(PRow).Plates(PPla).Transverse(scan).Length
                                            Y1 = TankData.Tank.Row(PRow).Plates(PPla).PlateWidth - TA(scan).Start
                                    End Select
                            End Select


                            ' The first strip hit, trying from the highest index down, is returned
                            ' at once, unlike the horizontal loop.
                            If y >= X2 And y <= Y2 Then
                                ' While deleting, a point anywhere across the strip's width counts
                                ' as a hit even beyond its scanned length; otherwise x must also
                                ' lie within X1 to Y1.
                                If Form1.Delete_defect = True Then
                                    OverTransVertical(PRe, PRow, PPla, scan, x, y, TA)
                                    CheckTransverse = scan + 1
                                    Exit Function
                                Else
                                    If x >= X1 And x <= Y1 Then
                                        OverTransVertical(PRe, PRow, PPla, scan, x, y, TA)
                                        CheckTransverse = scan + 1

                                        Exit Function
                                    End If
                                End If
                            End If
                        Next
                End Select
            Catch
            End Try
        End With
    End Function
    ''' <summary>
    ''' Works out, for a point inside transverse strip TransLoop on a horizontal plate, the distance
    ''' along the strip and the channel across it, and stores both in TransLocation. Distance is y
    ''' from the near edge, or PlateWidth - y for "OPPOSITE". The channel is the point's fraction
    ''' across the strip width times the channel count, counted from the strip's low-x or high-x
    ''' side depending on datum and direction, rounded with Math.Round and kept within 1 to the
    ''' channel count.
    ''' </summary>
    Private Sub OverTransHorizontal(ByVal PlateRef As String, ByVal RowIndex As Integer, ByVal PlateIndex As Integer, ByVal TransLoop As Integer, ByVal x As Integer,
                                  ByVal y As Integer, ByVal TA() As TransAttributes)
        Dim NoOfChannel As Integer = 16
        Dim TrackWidth As Integer = 250
        ' FM3D uses CommonAtt.NumberOfChannels_3D; VS2 and every other machine use 16.
        Select Case Common.CommonAtt.MachineUsed
            Case Common.MachineType.VS2
                NoOfChannel = 16
            Case Common.MachineType.FM3D
                NoOfChannel = Common.CommonAtt.NumberOfChannels_3D
            Case Else
                NoOfChannel = 16
                TrackWidth = 250
        End Select
        ' The plate's FloormapDataWidth, or TrackWidth3D when that is 0 or negative, always
        ' replaces the 250 set above.
        TrackWidth = TankData.Tank.Row(RowIndex).Plates(PlateIndex).FloormapDataWidth
        If TrackWidth <= 0 Then
            TrackWidth = Common.CommonAtt.TrackWidth3D
        End If
        Select Case PlateRef

            ' Example with DistanceX 1000, width 250, 16 channels and x 1100: "TL" with SAME
            ' counts from the high side, (1250 - 1100) / 250 * 16 = 9.6, channel 10; with OPPOSITE
            ' it counts from the low side, 100 / 250 * 16 = 6.4, channel 6. Math.Round sends
            ' halves to the even number, so 8.5 gives 8.
            Case "TL"
                If TA(TransLoop).ScanDirection = "OPPOSITE" Then
                    TransLocation.Distance = TankData.Tank.Row(RowIndex).Plates(PlateIndex).PlateWidth - y
                    TransLocation.Channel = Math.Round(CDbl(x - TA(TransLoop).DistanceX) / CDbl(TrackWidth) * NoOfChannel)
                Else
                    TransLocation.Distance = y
                    TransLocation.Channel = Math.Round(CDbl((TA(TransLoop).DistanceX + TrackWidth) - x) / CDbl(TrackWidth) * NoOfChannel)
                End If
            ' "TR" swaps the sides used by "TL": SAME counts from the low side and OPPOSITE from
            ' the high side.
            Case "TR"
                If TA(TransLoop).ScanDirection = "OPPOSITE" Then
                    TransLocation.Distance = TankData.Tank.Row(RowIndex).Plates(PlateIndex).PlateWidth - y

                    TransLocation.Channel = Math.Round(CDbl((TA(TransLoop).DistanceX + TrackWidth) - x) / CDbl(TrackWidth) * NoOfChannel)

                Else
                    TransLocation.Distance = y
                    TransLocation.Channel = Math.Round(CDbl(x - TA(TransLoop).DistanceX) / CDbl(TrackWidth) * NoOfChannel)
                End If
            Case "BL"
                If TA(TransLoop).ScanDirection = "OPPOSITE" Then
                    TransLocation.Distance = TankData.Tank.Row(RowIndex).Plates(PlateIndex).PlateWidth - y
                    TransLocation.Channel = Math.Round(CDbl((TA(TransLoop).DistanceX + TrackWidth) - x) / CDbl(TrackWidth) * NoOfChannel)

                Else

                    TransLocation.Distance = y
                    ' "BL" with SAME adds 1 before rounding, so the same point gives 6.4 + 1 =
                    ' 7.4, channel 7; "BR" with SAME does the same from the high side.
                    TransLocation.Channel = Math.Round(CDbl(x - TA(TransLoop).DistanceX) / CDbl(TrackWidth) * NoOfChannel + 1)
                End If
            Case "BR"

                If TA(TransLoop).ScanDirection = "OPPOSITE" Then
                    TransLocation.Distance = TankData.Tank.Row(RowIndex).Plates(PlateIndex).PlateWidth - y
                    TransLocation.Channel = Math.Round(CDbl(x - TA(TransLoop).DistanceX) / CDbl(TrackWidth) * NoOfChannel)
                Else
                    TransLocation.Distance = y
                    TransLocation.Channel = Math.Round(CDbl((TA(TransLoop).DistanceX + TrackWidth) - x) / CDbl(TrackWidth) * NoOfChannel + 1)
                End If


        End Select
        ' Only an exact 0 is raised to 1; inside the strip the fraction lies between 0 and 1, so
        ' values run from 0 up to the channel count, or one more on the "BL" and "BR" SAME paths,
        ' which the second check caps.
        If TransLocation.Channel = 0 Then TransLocation.Channel = 1
        If TransLocation.Channel > NoOfChannel Then TransLocation.Channel = NoOfChannel
    End Sub
    ''' <summary>
    ''' Vertical counterpart of OverTransHorizontal: the distance along the strip comes from x
    ''' (PlateWidth - x for "OPPOSITE") and the channel from y across the strip, with the same
    ''' channel count, width fallback, rounding and clamping.
    ''' </summary>
    Private Sub OverTransVertical(ByVal PlateRef As String, ByVal RowIndex As Integer, ByVal PlateIndex As Integer, ByVal TransLoop As Integer, ByVal x As Integer,
                                           ByVal y As Integer, ByVal TA() As TransAttributes)
        Dim NoOfChannel As Integer = 16
        Dim TrackWidth As Integer = 250
        Select Case Common.CommonAtt.MachineUsed
            Case Common.MachineType.VS2
                NoOfChannel = 16
            Case Common.MachineType.FM3D
                NoOfChannel = Common.CommonAtt.NumberOfChannels_3D
            Case Else
                NoOfChannel = 16
                TrackWidth = 250
        End Select
        TrackWidth = TankData.Tank.Row(RowIndex).Plates(PlateIndex).FloormapDataWidth
        If TrackWidth <= 0 Then
            TrackWidth = Common.CommonAtt.TrackWidth3D
        End If
        Select Case PlateRef

            ' Example with DistanceX 1000, width 250, 16 channels and y 1100, a fraction 0.4 from
            ' the low side: "TL" gives 6 for SAME and 10 for OPPOSITE, while "TR" gives 10 for
            ' SAME (16 - 6.4) and 6 for OPPOSITE (16 - 9.6).
            Case "TL"
                If TA(TransLoop).ScanDirection = "OPPOSITE" Then
                    TransLocation.Distance = TankData.Tank.Row(RowIndex).Plates(PlateIndex).PlateWidth - x
                    TransLocation.Channel = Math.Round(-(CDbl(y - (TA(TransLoop).DistanceX + TrackWidth)) / CDbl(TrackWidth)) * NoOfChannel)
                Else
                    TransLocation.Distance = x
                    TransLocation.Channel = Math.Round(CDbl(y - TA(TransLoop).DistanceX) / CDbl(TrackWidth) * NoOfChannel)
                End If
            Case "TR"
                If TA(TransLoop).ScanDirection = "OPPOSITE" Then
                    TransLocation.Distance = TankData.Tank.Row(RowIndex).Plates(PlateIndex).PlateWidth - x

                    TransLocation.Channel = Math.Round(NoOfChannel + CDbl(y - (TA(TransLoop).DistanceX + TrackWidth)) / CDbl(TrackWidth) * NoOfChannel)

                Else
                    TransLocation.Distance = x
                    TransLocation.Channel = Math.Round(NoOfChannel - (CDbl(y - TA(TransLoop).DistanceX) / CDbl(TrackWidth) * NoOfChannel))
                End If
            ' With the same point, "BL" gives 10 for SAME, measured from the high side, and 6 for
            ' OPPOSITE; "BR" gives 6 for SAME and 10 for OPPOSITE.
            Case "BL"
                If TA(TransLoop).ScanDirection = "OPPOSITE" Then
                    TransLocation.Distance = TankData.Tank.Row(RowIndex).Plates(PlateIndex).PlateWidth - x
                    TransLocation.Channel = Math.Round(NoOfChannel + CDbl(y - (TA(TransLoop).DistanceX + TrackWidth)) / CDbl(TrackWidth) * NoOfChannel)

                Else

                    TransLocation.Distance = x
                    TransLocation.Channel = Math.Round(CDbl(TA(TransLoop).DistanceX + TrackWidth - y) / CDbl(TrackWidth) * NoOfChannel)
                End If
            Case "BR"

                If TA(TransLoop).ScanDirection = "OPPOSITE" Then
                    TransLocation.Distance = TankData.Tank.Row(RowIndex).Plates(PlateIndex).PlateWidth - x
                    TransLocation.Channel = Math.Round(-(CDbl(y - (TA(TransLoop).DistanceX + TrackWidth)) / CDbl(TrackWidth)) * NoOfChannel)
                Else
                    TransLocation.Distance = x
                    TransLocation.Channel = Math.Round(CDbl(y - TA(TransLoop).DistanceX) / CDbl(TrackWidth) * NoOfChannel)
                End If


        End Select
        ' Same clamp as the horizontal case: exact 0 becomes 1 and anything above the channel
        ' count becomes the count.
        If TransLocation.Channel = 0 Then TransLocation.Channel = 1
        If TransLocation.Channel > NoOfChannel Then TransLocation.Channel = NoOfChannel
    End Sub
    ''' <summary>
    ''' Converts an annular point into track, channel and distance in the shared EditDataTemp. The
    ''' track comes from FindANNULARTrack, the channel from the remainder of (y - SideOffset) within
    ''' the track width, and the distance is x; Loss is cleared and IsTransverse set False. The
    ''' annular's Annular_track array is grown to hold the found track before the result is stored.
    ''' </summary>
    Public Sub XYtoANNULARTrackDistance(ByVal x As Integer, ByVal y As Integer)
        Dim SPS As New SinglePlateStruct
        Dim EDD As New EditData
        Dim PlateRef As String

        Dim Track As Integer

        Dim X1 As Double
        Dim Channel As Integer
        Dim AnnNo As Integer = Common.CommonAtt.AnnularIndex


        ' Sets TrackWidth and No_Channels for this annular, so it must run before TW copies
        ' TrackWidth.
        SetFloormapSettings_Annular(AnnNo)
        Dim TW As Integer = TrackWidth

        Dim RowIndex As Integer
        Dim PlateIndex As Integer
        ' Orientation and scan method are fixed here, so only the horizontal "Fixed" branches can
        ' set Channel; the other cases leave it 0, which the clamp below raises to 1.
        Dim PorO As String = "H"
        Dim scan As String = "Fixed"
        RowIndex = SinglePlateStruct.EditPlate.Row
        PlateIndex = SinglePlateStruct.EditPlate.Plate
        ' StartCorner 2 maps to "BL", which counts channels from the far side; every other corner
        ' maps to "BR".
        If TankData.Annular_tracks.Annular(AnnNo).StartCorner = 2 Then
            PlateRef = "BL"
        Else
            PlateRef = "BR"
        End If

        X1 = x
        Dim RempY As Integer
        ' The Fixed branches below recompute RempY without the scale factor, and their value is
        ' the one the channel uses.
        Math.DivRem(y - Convert.ToInt32(TankData.Annular_tracks.Annular(AnnNo).SideOffset * Common.CommonAtt.Scale), TW, RempY)
        Track = FindANNULARTrack(x, y, AnnNo)
        PlateSpace(x, y)

        EditDataTemp.Loss = 0
        EditDataTemp.IsTransverse = False
        Select Case PorO
            Case "H"
                Select Case PlateRef
                    Case "BL"
                        Select Case scan
                            Case "Fixed"
                                X1 = x
                                ' Math.DivRem keeps the sign of the dividend, so y inside the side
                                ' offset gives a negative remainder and a channel that the clamp
                                ' below corrects.
                                Math.DivRem(y - TankData.Annular_tracks.Annular(AnnNo).SideOffset, TW, RempY)
                                If Track = 0 Then Track = ((y - TankData.Annular_tracks.Annular(AnnNo).SideOffset) / TrackWidth) + 0.5
                                Dim TrackOffsetDependsOnPosition As Integer = 0
                                ' Channel = CInt(remainder / TrackWidth * No_Channels + 0.5).
                                ' Example with SideOffset 25, TrackWidth 250, 16 channels and y
                                ' 400: 375 leaves remainder 125, 125 / 250 * 16 + 0.5 = 8.5, and
                                ' CInt sends the half to the even number, giving 8.
                                Channel = CInt((RempY / TrackWidth) * No_Channels - 0.5 + 1)
                                ' "BL" mirrors the channel: 16 + 1 - 8 = 9.
                                Channel = No_Channels + 1 - (Channel + TrackOffsetDependsOnPosition)
                                If Channel > No_Channels Then Channel = No_Channels

                            Case "Raster"
                        End Select


                    Case "BR"
                        Select Case scan
                            Case "Fixed"
                                X1 = x
                                Math.DivRem(y - TankData.Annular_tracks.Annular(AnnNo).SideOffset, TW, RempY)
                                If Track = 0 Then Track = ((y - TankData.Annular_tracks.Annular(AnnNo).SideOffset) / TrackWidth) + 0.5

                                Dim TrackOffsetDependsOnPosition As Integer = 0
                                Channel = CInt((RempY / TrackWidth) * No_Channels - 0.5 + 1)

                                ' "BR" keeps the unmirrored channel, 8 in the same example.
                                Channel = Channel + TrackOffsetDependsOnPosition
                                If Channel > No_Channels Then Channel = No_Channels

                            Case "Raster"

                        End Select

                End Select
            Case "V"

                Select Case PlateRef
                    Case "TL"
                        Select Case scan
                            Case "Fixed", "Raster"

                        End Select

                    Case "TR"

                        Select Case scan
                            Case "Fixed", "Raster"


                        End Select
                    Case "BL"

                        Select Case scan
                            Case "Fixed", "Raster"

                        End Select
                    Case "BR"

                        Select Case (scan)
                            Case "Fixed"
                            Case "Raster"
                        End Select

                End Select
        End Select
        ' Final clamp to 1 through No_Channels, which also covers the mirrored value 17 that a
        ' remainder of 0 or less gives on "BL".
        If Channel > No_Channels Then Channel = No_Channels
        If Channel < 1 Then Channel = 1

        Dim TrackLen As Integer

        Try
            TrackLen = TankData.Annular_tracks.Annular(AnnNo).Annular_track.Length
        Catch ex As Exception
            TrackLen = 0
        End Try

        ' This grows the annular's Annular_track array so index Track - 1 exists. New tracks get
        ' a one-element DefectArr, and a Nothing Annular_track array counts as length 0.
        If Track > TrackLen Then
            ReDim Preserve TankData.Annular_tracks.Annular(AnnNo).Annular_track(Track - 1)
            For i = TrackLen To Track - 1
                ReDim TankData.Annular_tracks.Annular(AnnNo).Annular_track(i).DefectArr(0)
            Next

        End If

        EditDataTemp.Track = Track
        ' TrackLoop is the 0-based index of Track and is never set below 0.
        EditDataTemp.TrackLoop = Track - 1
        If EditDataTemp.TrackLoop < 0 Then EditDataTemp.TrackLoop = 0
        EditDataTemp.Channel = Channel
        EditDataTemp.Distance = X1
        ' Row and Plate record the flat-plate editor indices, 1-based, whichever annular is being
        ' edited.
        EditDataTemp.Row = Form1.EditRow + 1
        EditDataTemp.Plate = Form1.EditPlate + 1


    End Sub
    ''' <summary>
    ''' On FM3D returns half the difference between 300 and the current TrackWidth field, for
    ''' example 25 for a 250 mm track, and 0 on every other machine; FindTrack adds it to the
    ''' position before dividing by TrackWidth. The Integer result rounds halves to even, so a width
    ''' of 245 gives 27.5 and then 28. The value depends on which setter last updated TrackWidth.
    ''' </summary>
    Public Function CalculateFloormapDefectOffsetBasedOnTrackWidth() As Integer
        Dim Offset As Integer
        Select Case CommonAtt.MachineUsed
            Case MachineType.FM3D
                Offset = (300 - TrackWidth) / 2
            Case Else
                Offset = 0
        End Select
        Return Offset
    End Function
    ''' <summary>
    ''' Sets the per-machine track layout used by the channel math: channel count, track width and
    ''' side offset in this instance, plus SideOffset and DefectWidthinMM in CommonAtt, which other
    ''' code reads. It has to run before TrackWidth or No_Channels is read for a plate, which is why
    ''' XYtoTrackDistance and FindTrack call it first.
    ''' </summary>
    Public Sub SetFloormapSettings(ByVal RowIndex As Integer, ByVal PlateIndex As Integer)

        Select Case CommonAtt.MachineUsed
            Case MachineType.VS2
                No_Channels = 16
                TrackWidth = 250
                SideOffset = 25
                Common.CommonAtt.DefectWidthinMM = 15
                Common.CommonAtt.SideOffset = SideOffset
            Case MachineType.FM3D
                ' The plate's own data width; 0 or negative falls back to CommonAtt.TrackWidth3D.
                TrackWidth = TankData.Tank.Row(RowIndex).Plates(PlateIndex).FloormapDataWidth
                If TrackWidth <= 0 Then
                    TrackWidth = CommonAtt.TrackWidth3D
                End If
                ' FM3D scales NumberOfChannels_3D by the track width over 300 and rounds to even,
                ' so a width of 150 gives half of NumberOfChannels_3D and 300 gives all of it.
                No_Channels = Convert.ToInt32(TrackWidth / 300 * Common.CommonAtt.NumberOfChannels_3D)
                If TrackWidth = 0 Then
                    TrackWidth = CommonAtt.TrackWidth3D
                End If
                SideOffset = 10
                Common.CommonAtt.SideOffset = SideOffset
                ' DefectWidthinMM becomes DefectWidthinMM_3D rounded to a whole number of mm,
                ' halves going to even.
                Common.CommonAtt.DefectWidthinMM = Math.Round(CommonAtt.DefectWidthinMM_3D)

            ' Other machines change only No_Channels; TrackWidth and SideOffset keep their earlier
            ' values and CommonAtt is left alone.
            Case Else
                No_Channels = 16
        End Select
    End Sub
    ''' <summary>
    ''' Works like SetFloormapSettings for an annular plate. A FloormapDataWidth of 0 falls back to
    ''' TrackWidth3D before No_Channels is computed. A negative width is not replaced.
    ''' </summary>
    Public Sub SetFloormapSettings_Annular(ByVal AnnularIndex As Integer)

        Select Case CommonAtt.MachineUsed
            Case MachineType.VS2
                No_Channels = 16
                TrackWidth = 250
                SideOffset = 25
                Common.CommonAtt.DefectWidthinMM = 15
                Common.CommonAtt.SideOffset = SideOffset
            Case MachineType.FM3D
                TrackWidth = TankData.Annular_tracks.Annular(AnnularIndex).FloormapDataWidth
                If TrackWidth = 0 Then
                    TrackWidth = CommonAtt.TrackWidth3D
                End If
                ' Same 300-based scaling as the flat-plate setter, computed from the annular's own
                ' width.
                No_Channels = Convert.ToInt32(TrackWidth / 300 * Common.CommonAtt.NumberOfChannels_3D)
                SideOffset = 10
                Common.CommonAtt.SideOffset = SideOffset
                Common.CommonAtt.DefectWidthinMM = Math.Round(CommonAtt.DefectWidthinMM_3D)
            Case Else
                No_Channels = 16
        End Select
    End Sub
    ''' <summary>
    ''' Converts a mm point on the flat edit plate into track, channel and distance in the shared
    ''' EditDataTemp. It loads the plate's layout settings, tries the transverse strips through
    ''' CheckTransverse, and otherwise asks FindTrack for the track and the position inside it,
    ''' deriving the channel from that fraction by orientation, datum and scan method. The Track
    ''' array is grown to hold the track before EditDataTemp is filled. Row, plate, orientation and
    ''' datum come from SinglePlateStruct.EditPlate, so FillPlateData must have loaded the plate
    ''' first.
    ''' </summary>
    Public Function XYtoTrackDistance(ByVal x As Integer, ByVal y As Integer) As EditDataCell
        ''X and Y are in MM and will be used to save the final result in mm to be used as actual coordinate of the defect on the float

        Dim PlateRef As String
        Dim EditPoint As EditDataCell
        Dim Track As Integer
        Dim TrueY As Double
        Dim X1 As Double
        Dim Channel As Integer
        Dim RowIndex As Integer
        Dim PlateIndex As Integer
        Dim PorO As String
        Dim scan As String
        Dim SPS As New SinglePlateStruct
        RowIndex = SinglePlateStruct.EditPlate.Row
        PlateIndex = SinglePlateStruct.EditPlate.Plate
        PorO = SinglePlateStruct.EditPlate.PlateOrient
        PlateRef = SinglePlateStruct.EditPlate.PlateRef

        ' ScanMethod is compared case-sensitively with "Fixed" and "Raster"; any other value
        ' leaves Track 0 and Distance 0, and Channel is then raised to 1.
        scan = TankData.Tank.Row(RowIndex).Plates(PlateIndex).ScanMethod

        ' Must run before TW copies TrackWidth and before FindTrack is called.
        SetFloormapSettings(RowIndex, PlateIndex)

        Dim RempY As Integer
        Dim TW As Integer = TrackWidth
        Dim TransverseIndex As Integer
        ' PlateSpace updates XCoor and YCoor from the same x and y; nothing later in this function
        ' reads them.
        PlateSpace(x, y)

        EditDataTemp.Loss = 0
        ' EditDataCell is a structure, so EditPoint is a separate copy taken now; the writes below
        ' go to EditDataTemp and not to this copy.
        EditPoint = EditDataTemp

        ' A non-zero index also means TransLocation now holds the distance and channel for this
        ' point.
        TransverseIndex = CheckTransverse(x, y)
        If TransverseIndex > 0 Then
            Channel = TransLocation.Channel
            X1 = TransLocation.Distance
            EditDataTemp.IsTransverse = True
            EditDataTemp.Track = TransverseIndex
            ' The channel is divided by CommonAtt.NumberOfChannelsToConsume and stored as an
            ' Integer with halves going to even: channel 10 with a divisor of 2 gives 5, and
            ' channel 9 gives 4.5 and so 4.
            EditDataTemp.Channel = TransLocation.Channel / CommonAtt.NumberOfChannelsToConsume
            EditDataTemp.Distance = TransLocation.Distance
            EditDataTemp.Row = Form1.EditRow + 1
            EditDataTemp.Plate = Form1.EditPlate + 1

        Else
            ' Only the flag is reset here; Track, Channel and Distance are written after the
            ' branches below.
            EditDataTemp.IsTransverse = False
            Select Case PorO
                Case "H"
                    Select Case PlateRef
                        Case "TL"
                            Select Case scan
                                ' FindTrack returns the track and TrueY, the position across it as
                                ' a fraction of TrackWidth. "TL" Fixed counts channels upward from
                                ' that fraction: 0.4 with 16 channels gives CInt(6.4) = 6.
                                Case "Fixed"
                                    X1 = x
                                    Math.DivRem(y - TankData.Tank.Row(RowIndex).Plates(PlateIndex).SideOffset, TW, RempY)
                                    Track = FindTrack(x, y, RowIndex, PlateIndex, PorO, False, TrueY)
                                    X1 = x
                                    Channel = CInt(TrueY * No_Channels)
                                Case "Raster"
                                    Math.DivRem(y - TankData.Tank.Row(RowIndex).Plates(PlateIndex).SideOffset, TW, RempY)
                                    Track = FindTrack(x, y, RowIndex, PlateIndex, PorO, False, TrueY)
                                    ' Raster: Track Mod 2 is 1 on odd tracks, which reads as True
                                    ' and keeps x as the distance; even tracks measure from the
                                    ' far end as PlateLen - x and mirror the channel. On track 2
                                    ' with PlateLen 6000, x 1000 and TrueY 0.4, the distance is
                                    ' 5000 and the channel 16 - 6 = 10.
                                    If Track Mod 2 Then
                                        X1 = x
                                        Channel = CInt(TrueY * No_Channels)
                                    Else
                                        X1 = SinglePlateStruct.EditPlate.PlateLen - x
                                        Channel = No_Channels - CInt(TrueY * No_Channels)
                                    End If
                            End Select

                        ' "TR" mirrors the "TL" channels: the same 0.4 gives 10 on Fixed and odd
                        ' Raster tracks and 6 on even ones.
                        Case "TR"
                            Select Case scan
                                Case "Fixed"
                                    X1 = x
                                    Math.DivRem(y - TankData.Tank.Row(RowIndex).Plates(PlateIndex).SideOffset, TW, RempY)
                                    Track = FindTrack(x, y, RowIndex, PlateIndex, PorO, False, TrueY)
                                    X1 = x
                                    Channel = No_Channels - CInt(TrueY * No_Channels)
                                Case "Raster"
                                    Math.DivRem(y - TankData.Tank.Row(RowIndex).Plates(PlateIndex).SideOffset, TW, RempY)
                                    Track = FindTrack(x, y, RowIndex, PlateIndex, PorO, False, TrueY)
                                    If Track Mod 2 Then
                                        X1 = x
                                        Channel = No_Channels - CInt(TrueY * No_Channels)
                                    Else
                                        X1 = SinglePlateStruct.EditPlate.PlateLen - x
                                        Channel = CInt(TrueY * No_Channels)
                                    End If
                            End Select

                        ' "BL" counts like "TR", and "BR" below counts like "TL".
                        Case "BL"
                            Select Case scan
                                Case "Fixed"
                                    X1 = x
                                    Math.DivRem(y - TankData.Tank.Row(RowIndex).Plates(PlateIndex).SideOffset, TW, RempY)

                                    Track = FindTrack(x, y, RowIndex, PlateIndex, PorO, False, TrueY)
                                    X1 = x
                                    Channel = No_Channels - CInt(TrueY * No_Channels)
                                Case "Raster"
                                    Math.DivRem(y - TankData.Tank.Row(RowIndex).Plates(PlateIndex).SideOffset, TW, RempY)
                                    Track = FindTrack(x, y, RowIndex, PlateIndex, PorO, False, TrueY)
                                    If Track Mod 2 Then
                                        X1 = x
                                        Channel = No_Channels - CInt(TrueY * No_Channels)
                                    Else
                                        X1 = SinglePlateStruct.EditPlate.PlateLen - x
                                        Channel = CInt(TrueY * No_Channels)
                                    End If
                            End Select
                        Case "BR"
                            Select Case scan
                                Case "Fixed"
                                    X1 = x
                                    Math.DivRem(y - TankData.Tank.Row(RowIndex).Plates(PlateIndex).SideOffset, TW, RempY)
                                    Track = FindTrack(x, y, RowIndex, PlateIndex, PorO, False, TrueY)
                                    X1 = x
                                    Channel = CInt(TrueY * No_Channels)
                                Case "Raster"
                                    Math.DivRem(y - TankData.Tank.Row(RowIndex).Plates(PlateIndex).SideOffset, TW, RempY)
                                    Track = FindTrack(x, y, RowIndex, PlateIndex, PorO, False, TrueY)
                                    If Track Mod 2 Then
                                        X1 = x
                                        Channel = CInt(TrueY * No_Channels)
                                    Else
                                        X1 = SinglePlateStruct.EditPlate.PlateLen - x
                                        Channel = No_Channels - CInt(TrueY * No_Channels)
                                    End If
                            End Select
                    End Select
                ' Vertical plate: the distance runs along y and FindTrack lays the tracks out
                ' across x.
                Case "V"

                    Select Case PlateRef
                        ' On a vertical plate "TL" and "BR" count channels down from the top,
                        ' No_Channels - CInt(TrueY * No_Channels), while "TR" and "BL" count up.
                        Case "TL"
                            Select Case scan
                                Case "Fixed"
                                    X1 = y
                                    Math.DivRem(x - TankData.Tank.Row(RowIndex).Plates(PlateIndex).SideOffset, TW, RempY)
                                    Track = FindTrack(x, y, RowIndex, PlateIndex, PorO, False, TrueY)
                                    Channel = No_Channels - CInt(TrueY * No_Channels)
                                Case "Raster"
                                    Math.DivRem(y - TankData.Tank.Row(RowIndex).Plates(PlateIndex).SideOffset, TW, RempY)
                                    Track = FindTrack(x, y, RowIndex, PlateIndex, PorO, False, TrueY)
                                    If Track Mod 2 Then
                                        X1 = y
                                        Channel = No_Channels - CInt(TrueY * No_Channels)
                                    Else
                                        ' Even raster tracks measure the distance as PlateLen - y
                                        ' and flip the channel direction.
                                        X1 = SinglePlateStruct.EditPlate.PlateLen - y
                                        Channel = CInt(TrueY * No_Channels)
                                    End If
                            End Select


                        Case "TR"

                            Select Case scan
                                Case "Fixed"
                                    X1 = y
                                    Math.DivRem(x - TankData.Tank.Row(RowIndex).Plates(PlateIndex).SideOffset, TW, RempY)
                                    Track = FindTrack(x, y, RowIndex, PlateIndex, PorO, False, TrueY)
                                    Channel = CInt(TrueY * No_Channels)
                                Case "Raster"
                                    Math.DivRem(y - TankData.Tank.Row(RowIndex).Plates(PlateIndex).SideOffset, TW, RempY)
                                    Track = FindTrack(x, y, RowIndex, PlateIndex, PorO, False, TrueY)
                                    If Track Mod 2 Then
                                        X1 = y
                                        Channel = CInt(TrueY * No_Channels)
                                    Else
                                        X1 = SinglePlateStruct.EditPlate.PlateLen - y
                                        Channel = No_Channels - CInt(TrueY * No_Channels)
                                    End If
                            End Select
                        Case "BL"
                            Select Case scan
                                Case "Fixed"
                                    X1 = y
                                    Math.DivRem(x - TankData.Tank.Row(RowIndex).Plates(PlateIndex).SideOffset, TW, RempY)
                                    Track = FindTrack(x, y, RowIndex, PlateIndex, PorO, False, TrueY)
                                    Channel = CInt(TrueY * No_Channels)
                                Case "Raster"
                                    Math.DivRem(y - TankData.Tank.Row(RowIndex).Plates(PlateIndex).SideOffset, TW, RempY)
                                    Track = FindTrack(x, y, RowIndex, PlateIndex, PorO, False, TrueY)
                                    If Track Mod 2 Then
                                        X1 = y
                                        Channel = CInt(TrueY * No_Channels)
                                    Else
                                        X1 = SinglePlateStruct.EditPlate.PlateLen - y
                                        Channel = No_Channels - CInt(TrueY * No_Channels)
                                    End If
                            End Select
                        Case "BR"

                            Select Case (scan)
                                Case "Fixed"
                                    X1 = y
                                    Math.DivRem(x - TankData.Tank.Row(RowIndex).Plates(PlateIndex).SideOffset, TW, RempY)
                                    Track = FindTrack(x, y, RowIndex, PlateIndex, PorO, False, TrueY)
                                    Channel = No_Channels - CInt(TrueY * No_Channels)
                                Case "Raster"
                                    Math.DivRem(y - TankData.Tank.Row(RowIndex).Plates(PlateIndex).SideOffset, TW, RempY)
                                    Track = FindTrack(x, y, RowIndex, PlateIndex, PorO, False, TrueY)
                                    If Track Mod 2 Then
                                        X1 = y
                                        Channel = No_Channels - CInt(TrueY * No_Channels)
                                    Else
                                        X1 = SinglePlateStruct.EditPlate.PlateLen - y
                                        Channel = CInt(TrueY * No_Channels)
                                    End If
                            End Select
                    End Select
            End Select
            ' Clamp to 1 through No_Channels; CInt(TrueY * No_Channels) can be 0 at a track's
            ' start, negative for a position in a gap before the track, or above No_Channels when
            ' TrueY exceeds 1.
            If Channel > No_Channels Then Channel = No_Channels
            If Channel < 1 Then Channel = 1

            Dim TrackLen As Integer

            Try
                ' A plate without a Track array throws on Length and counts as 0 tracks.
                TrackLen = TankData.Tank.Row(RowIndex).Plates(PlateIndex).Track.Length
            Catch ex As Exception
                TrackLen = 0
            End Try

            ' Grows Track so index Track - 1 exists; Preserve keeps the existing tracks and each
            ' added track gets a one-element DefectArr.
            If Track > TrackLen Then
                ReDim Preserve TankData.Tank.Row(RowIndex).Plates(PlateIndex).Track(Track - 1)
                For i = TrackLen To Track - 1
                    ReDim TankData.Tank.Row(RowIndex).Plates(PlateIndex).Track(i).DefectArr(0)
                Next
            End If
            EditDataTemp.Track = Track
            ' Same NumberOfChannelsToConsume division and half-to-even rounding as the transverse
            ' case.
            EditDataTemp.Channel = (Channel / CommonAtt.NumberOfChannelsToConsume)
            EditDataTemp.Distance = X1
            EditDataTemp.Row = Form1.EditRow + 1
            EditDataTemp.Plate = Form1.EditPlate + 1
        End If
        Return EditPoint
    End Function
    ''' <summary>
    ''' Same flow as XYtoTrackDistance, but the channel comes from the remainder of the across
    ''' position within TrackWidth instead of FindTrack's fraction. A track that runs past the
    ''' plate's far edge gets extra rules using Remander, and the channel is stored without dividing
    ''' by NumberOfChannelsToConsume. Raster plates use PlateLen minus the along position on even
    ''' tracks, as XYtoTrackDistance does.
    ''' </summary>
    Public Function XYtoTrackDistance_OLD(ByVal x As Integer, ByVal y As Integer) As EditDataCell

        Dim TrueY As Double
        Dim PlateRef As String
        Dim EditPoint As EditDataCell
        Dim Track As Integer

        Dim X1 As Double
        Dim Channel, Remander As Integer
        Dim RowIndex As Integer
        Dim PlateIndex As Integer
        Dim PorO As String
        Dim scan As String
        Dim SPS As New SinglePlateStruct
        RowIndex = SinglePlateStruct.EditPlate.Row
        PlateIndex = SinglePlateStruct.EditPlate.Plate
        PorO = SinglePlateStruct.EditPlate.PlateOrient
        PlateRef = SinglePlateStruct.EditPlate.PlateRef

        scan = TankData.Tank.Row(RowIndex).Plates(PlateIndex).ScanMethod

        SetFloormapSettings(RowIndex, PlateIndex)

        Dim RempY As Integer
        Dim TW As Integer = TrackWidth
        Dim TransverseIndex As Integer
        PlateSpace(x, y)

        EditDataTemp.Loss = 0
        EditPoint = EditDataTemp

        TransverseIndex = CheckTransverse(x, y)
        If TransverseIndex > 0 Then
            Channel = TransLocation.Channel
            X1 = TransLocation.Distance
            EditDataTemp.IsTransverse = True
            EditDataTemp.Track = TransverseIndex
            EditDataTemp.Channel = TransLocation.Channel
            EditDataTemp.Distance = TransLocation.Distance
            EditDataTemp.Row = Form1.EditRow + 1
            EditDataTemp.Plate = Form1.EditPlate + 1

        Else
            EditDataTemp.IsTransverse = False
            Select Case PorO
                Case "H"
                    Select Case PlateRef
                        Case "TL"
                            Select Case scan
                                Case "Fixed"
                                    X1 = x
                                    ' RempY is (y - SideOffset) mod TrackWidth; with SideOffset
                                    ' 25, TrackWidth 250 and y 400 that is 375 mod 250 = 125.
                                    Math.DivRem(y - TankData.Tank.Row(RowIndex).Plates(PlateIndex).SideOffset, TW, RempY)
                                    Track = FindTrack(x, y, RowIndex, PlateIndex, PorO, False, TrueY)
                                    If Track = 0 Then Track = ((y - TankData.Tank.Row(RowIndex).Plates(PlateIndex).SideOffset) / TrackWidth) + 0.5 ' this code should not run again, by now defect already has FM column
                                    ' The track overhangs when Track * TrackWidth + 2 * SideOffset
                                    ' exceeds PlateWidth. With VS2 values (250, 25, 15),
                                    ' PlateWidth 1950 and Track 8, the overhang is 2050 - 1950 =
                                    ' 100, and Remander = 100 / 15 + 1 = 7.67, stored as 8.
                                    If Track * TrackWidth + (2 * CommonAtt.SideOffset) > SinglePlateStruct.EditPlate.PlateWidth Then
                                        Remander = (((Track * TrackWidth) + (2 * CommonAtt.SideOffset) - SinglePlateStruct.EditPlate.PlateWidth) / CommonAtt.DefectWidthinMM) + 1
                                        ' Base channel is RempY / TrackWidth * No_Channels + 0.5
                                        ' rounded half to even; a remainder of 125 gives 8.5 and
                                        ' so 8, while ChannelRaw keeps the unrounded 8.5.
                                        Channel = Math.Round((RempY / TrackWidth) * No_Channels - 0.5 + 1)
                                        Dim ChannelRaw As Double = (RempY / TrackWidth) * No_Channels + 0.5
                                        ' A point within one defect width of the far side offset,
                                        ' y at or above PlateWidth - SideOffset - DefectWidthinMM
                                        ' (1910 in the example), shifts the channel up by
                                        ' Remander.
                                        If y >= TankData.Tank.Row(RowIndex).Plates(PlateIndex).PlateWidth - CommonAtt.SideOffset - CommonAtt.DefectWidthinMM Then
                                            Channel = Channel + Remander
                                        Else
                                            ' Otherwise a raw value below No_Channels - Remander +
                                            ' 1.01 (9.01 in the example) also shifts up by
                                            ' Remander, giving 8 + 8 = 16, and a higher raw value
                                            ' shifts down by No_Channels - Remander.
                                            If ChannelRaw < No_Channels - Remander + (1.01) Then '1.01 just to ensure that rounding up not an issue
                                                Channel = Channel + Remander
                                            Else
                                                Channel = Channel - (No_Channels - Remander)
                                            End If
                                        End If
                                    Else
                                        ' A track that fits: the far-edge band takes the last
                                        ' channel and any other point the base channel.
                                        If y >= TankData.Tank.Row(RowIndex).Plates(PlateIndex).PlateWidth - CommonAtt.SideOffset - CommonAtt.DefectWidthinMM Then
                                            Channel = No_Channels
                                        Else
                                            Channel = Math.Round((RempY / TrackWidth) * No_Channels - 0.5 + 1)
                                        End If
                                    End If
                                Case "Raster"
                                    Math.DivRem(y - TankData.Tank.Row(RowIndex).Plates(PlateIndex).SideOffset, TW, RempY)
                                    Track = FindTrack(x, y, RowIndex, PlateIndex, PorO, False, TrueY)
                                    If Track = 0 Then Track = ((y - TankData.Tank.Row(RowIndex).Plates(PlateIndex).SideOffset) / TrackWidth) + 0.5 ' this code should not run again, by now defect already has FM column
                                    ' Odd raster tracks read forward with x as the distance; even
                                    ' tracks measure from PlateLen - x.
                                    If Track Mod 2 Then
                                        X1 = x
                                        If Track * TrackWidth + (2 * CommonAtt.SideOffset) > SinglePlateStruct.EditPlate.PlateWidth Then
                                            Remander = (((Track * TrackWidth) + (2 * CommonAtt.SideOffset) - SinglePlateStruct.EditPlate.PlateWidth) / CommonAtt.DefectWidthinMM) + 1
                                            Channel = Math.Round((RempY / TrackWidth) * No_Channels - 0.5 + 1)
                                            Dim ChannelRaw As Double = (RempY / TrackWidth) * No_Channels + 0.5
                                            If y >= TankData.Tank.Row(RowIndex).Plates(PlateIndex).PlateWidth - CommonAtt.SideOffset - CommonAtt.DefectWidthinMM Then
                                                Channel = Channel + Remander
                                            Else
                                                If ChannelRaw < No_Channels - Remander + (1.01) Then '1.01 just to ensure that rounding up not an issue
                                                    Channel = Channel + Remander
                                                Else
                                                    Channel = Channel - (No_Channels - Remander)
                                                End If
                                            End If
                                        Else
                                            If y >= TankData.Tank.Row(RowIndex).Plates(PlateIndex).PlateWidth - CommonAtt.SideOffset - CommonAtt.DefectWidthinMM Then
                                                Channel = No_Channels
                                            Else
                                                Channel = Math.Round((RempY / TrackWidth) * No_Channels - 0.5 + 1)
                                            End If
                                        End If
                                    Else
                                        X1 = SinglePlateStruct.EditPlate.PlateLen - x
                                        If Track * TrackWidth + (2 * CommonAtt.SideOffset) > SinglePlateStruct.EditPlate.PlateWidth Then
                                            Remander = (((Track * TrackWidth) + (2 * CommonAtt.SideOffset) - SinglePlateStruct.EditPlate.PlateWidth) / CommonAtt.DefectWidthinMM) + 1
                                            Channel = Math.Round((RempY / TrackWidth) * No_Channels - 0.5 + 1)
                                            Dim ChannelRaw As Double = (RempY / TrackWidth) * No_Channels + 0.5
                                            ' Reversed pass over an overhanging track mirrors the
                                            ' base channel: 17 - 8 = 9 with 16 channels.
                                            Channel = No_Channels + 1 - (Channel)

                                        Else
                                            If y >= TankData.Tank.Row(RowIndex).Plates(PlateIndex).PlateWidth - CommonAtt.SideOffset - CommonAtt.DefectWidthinMM Then
                                                Channel = Channel + Remander
                                            Else
                                                ' Mirrored base for a track that fits:
                                                ' Round(No_Channels - (raw - 0.5)), so a raw 8.5
                                                ' gives Round(8.5) = 8.
                                                Channel = Math.Round(No_Channels - 1 - ((RempY / TrackWidth) * No_Channels - 0.5) + 1) 'Added +1 to calculate with direction fix
                                            End If
                                        End If
                                    End If
                            End Select
                        Case "TR"
                            Select Case scan
                                Case "Fixed"
                                    X1 = x
                                    Math.DivRem(y - TankData.Tank.Row(RowIndex).Plates(PlateIndex).SideOffset, TW, RempY)
                                    Track = FindTrack(x, y, RowIndex, PlateIndex, PorO, False, TrueY)
                                    If Track = 0 Then Track = ((y - TankData.Tank.Row(RowIndex).Plates(PlateIndex).SideOffset) / TrackWidth) + 0.5 ' this code should not run again, by now defect already has FM column
                                    If Track * TrackWidth + (2 * CommonAtt.SideOffset) > SinglePlateStruct.EditPlate.PlateWidth Then
                                        Remander = (((Track * TrackWidth) + (2 * CommonAtt.SideOffset) - SinglePlateStruct.EditPlate.PlateWidth) / CommonAtt.DefectWidthinMM) + 1
                                        Channel = Math.Round((RempY / TrackWidth) * No_Channels - 0.5 + 1)
                                        Dim ChannelRaw As Double = (RempY / TrackWidth) * No_Channels + 0.5
                                        If y >= TankData.Tank.Row(RowIndex).Plates(PlateIndex).PlateWidth - CommonAtt.SideOffset - CommonAtt.DefectWidthinMM Then
                                            Channel = Channel + Remander
                                        Else
                                            If ChannelRaw < No_Channels - Remander + (1.01) Then '1.01 just to ensure that rounding up not an issue
                                                Channel = Channel + Remander
                                            Else
                                                Channel = Channel - (No_Channels - Remander)
                                            End If
                                        End If
                                        ' "TR" mirrors the overhang result, channel c becoming
                                        ' No_Channels + 1 - c, so 16 becomes 1.
                                        Channel = No_Channels + 1 - (Channel)

                                    Else
                                        If y >= TankData.Tank.Row(RowIndex).Plates(PlateIndex).PlateWidth - CommonAtt.SideOffset - CommonAtt.DefectWidthinMM Then
                                            Channel = Channel + Remander
                                        Else
                                            ' Mirrored base for a track that fits on "TR", the
                                            ' same formula as the reversed "TL" pass.
                                            Channel = Math.Round(No_Channels - 1 - ((RempY / TrackWidth) * No_Channels - 0.5) + 1)
                                        End If
                                    End If
                                Case "Raster"
                                    Math.DivRem(y - TankData.Tank.Row(RowIndex).Plates(PlateIndex).SideOffset, TW, RempY)
                                    Track = FindTrack(x, y, RowIndex, PlateIndex, PorO, False, TrueY)
                                    If Track = 0 Then Track = ((y - TankData.Tank.Row(RowIndex).Plates(PlateIndex).SideOffset) / TrackWidth) + 0.5 ' this code should not run again, by now defect already has FM column
                                    If Track Mod 2 Then
                                        X1 = x
                                        If Track * TrackWidth + (2 * CommonAtt.SideOffset) > SinglePlateStruct.EditPlate.PlateWidth Then
                                            Remander = (((Track * TrackWidth) + (2 * CommonAtt.SideOffset) - SinglePlateStruct.EditPlate.PlateWidth) / CommonAtt.DefectWidthinMM) + 1
                                            Channel = Math.Round((RempY / TrackWidth) * No_Channels - 0.5 + 1)
                                            Dim ChannelRaw As Double = (RempY / TrackWidth) * No_Channels + 0.5
                                            If y >= TankData.Tank.Row(RowIndex).Plates(PlateIndex).PlateWidth - CommonAtt.SideOffset - CommonAtt.DefectWidthinMM Then
                                                Channel = Channel + Remander
                                            Else
                                                If ChannelRaw < No_Channels - Remander + (1.01) Then '1.01 just to ensure that rounding up not an issue
                                                    Channel = Channel + Remander
                                                Else
                                                    Channel = Channel - (No_Channels - Remander)
                                                End If
                                            End If
                                            Channel = No_Channels + 1 - (Channel)

                                        Else
                                            If y >= TankData.Tank.Row(RowIndex).Plates(PlateIndex).PlateWidth - CommonAtt.SideOffset - CommonAtt.DefectWidthinMM Then
                                                Channel = Channel + Remander
                                            Else
                                                Channel = Math.Round(No_Channels - 1 - ((RempY / TrackWidth) * No_Channels - 0.5) + 1)
                                            End If
                                        End If
                                    Else
                                        X1 = SinglePlateStruct.EditPlate.PlateLen - x
                                        If Track * TrackWidth + (2 * CommonAtt.SideOffset) > SinglePlateStruct.EditPlate.PlateWidth Then
                                            Remander = (((Track * TrackWidth) + (2 * CommonAtt.SideOffset) - SinglePlateStruct.EditPlate.PlateWidth) / CommonAtt.DefectWidthinMM) + 1
                                            Channel = Math.Round((RempY / TrackWidth) * No_Channels - 0.5 + 1)
                                            Dim ChannelRaw As Double = (RempY / TrackWidth) * No_Channels + 0.5
                                            If y >= TankData.Tank.Row(RowIndex).Plates(PlateIndex).PlateWidth - CommonAtt.SideOffset - CommonAtt.DefectWidthinMM Then
                                                Channel = Channel + Remander
                                            Else
                                                If ChannelRaw < No_Channels - Remander + (1.01) Then '1.01 just to ensure that rounding up not an issue
                                                    Channel = Channel + Remander
                                                Else
                                                    Channel = Channel - (No_Channels - Remander)
                                                End If
                                            End If
                                        Else
                                            If y >= TankData.Tank.Row(RowIndex).Plates(PlateIndex).PlateWidth - CommonAtt.SideOffset - CommonAtt.DefectWidthinMM Then
                                                Channel = No_Channels
                                            Else
                                                Channel = Math.Round((RempY / TrackWidth) * No_Channels - 0.5 + 1)
                                            End If
                                        End If
                                    End If
                            End Select
                        ' "BL" uses the mirrored forms on Fixed and odd Raster tracks and the
                        ' unmirrored forms on even ones, the same pattern as "TR".
                        Case "BL"
                            Select Case scan
                                Case "Fixed"
                                    X1 = x
                                    Math.DivRem(y - TankData.Tank.Row(RowIndex).Plates(PlateIndex).SideOffset, TW, RempY)

                                    Track = FindTrack(x, y, RowIndex, PlateIndex, PorO, False, TrueY)
                                    If Track = 0 Then Track = ((y - TankData.Tank.Row(RowIndex).Plates(PlateIndex).SideOffset) / TrackWidth) + 0.5 ' this code should not run again, by now defect already has FM column
                                    If Track * TrackWidth + (2 * CommonAtt.SideOffset) > SinglePlateStruct.EditPlate.PlateWidth Then
                                        Remander = (((Track * TrackWidth) + (2 * CommonAtt.SideOffset) - SinglePlateStruct.EditPlate.PlateWidth) / CommonAtt.DefectWidthinMM) + 1
                                        Channel = Math.Round((RempY / TrackWidth) * No_Channels - 0.5 + 1)
                                        Dim ChannelRaw As Double = (RempY / TrackWidth) * No_Channels + 0.5
                                        If y >= TankData.Tank.Row(RowIndex).Plates(PlateIndex).PlateWidth - CommonAtt.SideOffset - CommonAtt.DefectWidthinMM Then
                                            Channel = Channel + Remander
                                        Else
                                            If ChannelRaw < No_Channels - Remander + (1.01) Then '1.01 just to ensure that rounding up not an issue
                                                Channel = Channel + Remander
                                            Else
                                                Channel = Channel - (No_Channels - Remander)
                                            End If
                                        End If
                                        Channel = No_Channels + 1 - (Channel)

                                    Else
                                        If y >= TankData.Tank.Row(RowIndex).Plates(PlateIndex).PlateWidth - CommonAtt.SideOffset - CommonAtt.DefectWidthinMM Then
                                            Channel = Channel + Remander
                                        Else
                                            Channel = Math.Round(No_Channels - 1 - ((RempY / TrackWidth) * No_Channels - 0.5) + 1)
                                        End If
                                    End If
                                Case "Raster"
                                    Math.DivRem(y - TankData.Tank.Row(RowIndex).Plates(PlateIndex).SideOffset, TW, RempY)
                                    Track = FindTrack(x, y, RowIndex, PlateIndex, PorO, False, TrueY)
                                    If Track = 0 Then Track = ((y - TankData.Tank.Row(RowIndex).Plates(PlateIndex).SideOffset) / TrackWidth) + 0.5 ' this code should not run again, by now defect already has FM column
                                    If Track Mod 2 Then
                                        X1 = x
                                        If Track * TrackWidth + (2 * CommonAtt.SideOffset) > SinglePlateStruct.EditPlate.PlateWidth Then
                                            Remander = (((Track * TrackWidth) + (2 * CommonAtt.SideOffset) - SinglePlateStruct.EditPlate.PlateWidth) / CommonAtt.DefectWidthinMM) + 1
                                            Channel = Math.Round((RempY / TrackWidth) * No_Channels - 0.5 + 1)
                                            Dim ChannelRaw As Double = (RempY / TrackWidth) * No_Channels + 0.5
                                            If y >= TankData.Tank.Row(RowIndex).Plates(PlateIndex).PlateWidth - CommonAtt.SideOffset - CommonAtt.DefectWidthinMM Then
                                                Channel = Channel + Remander
                                            Else
                                                If ChannelRaw < No_Channels - Remander + (1.01) Then '1.01 just to ensure that rounding up not an issue
                                                    Channel = Channel + Remander
                                                Else
                                                    Channel = Channel - (No_Channels - Remander)
                                                End If
                                            End If
                                            Channel = No_Channels + 1 - (Channel)

                                        Else
                                            If y >= TankData.Tank.Row(RowIndex).Plates(PlateIndex).PlateWidth - CommonAtt.SideOffset - CommonAtt.DefectWidthinMM Then
                                                Channel = Channel + Remander
                                            Else
                                                Channel = Math.Round(No_Channels - 1 - ((RempY / TrackWidth) * No_Channels - 0.5) + 1)  'Added +1 to calculate with direction
                                            End If
                                        End If
                                    Else
                                        X1 = SinglePlateStruct.EditPlate.PlateLen - x
                                        If Track * TrackWidth + (2 * CommonAtt.SideOffset) > SinglePlateStruct.EditPlate.PlateWidth Then
                                            Remander = (((Track * TrackWidth) + (2 * CommonAtt.SideOffset) - SinglePlateStruct.EditPlate.PlateWidth) / CommonAtt.DefectWidthinMM) + 1
                                            Channel = Math.Round((RempY / TrackWidth) * No_Channels - 0.5 + 1)
                                            Dim ChannelRaw As Double = (RempY / TrackWidth) * No_Channels + 0.5
                                            If y >= TankData.Tank.Row(RowIndex).Plates(PlateIndex).PlateWidth - CommonAtt.SideOffset - CommonAtt.DefectWidthinMM Then
                                                Channel = Channel + Remander
                                            Else
                                                If ChannelRaw < No_Channels - Remander + (1.01) Then '1.01 just to ensure that rounding up not an issue
                                                    Channel = Channel + Remander
                                                Else
                                                    Channel = Channel - (No_Channels - Remander)
                                                End If
                                            End If

                                        Else
                                            If y >= TankData.Tank.Row(RowIndex).Plates(PlateIndex).PlateWidth - CommonAtt.SideOffset - CommonAtt.DefectWidthinMM Then
                                                Channel = No_Channels
                                            Else
                                                Channel = Math.Round((RempY / TrackWidth) * No_Channels - 0.5 + 1)
                                            End If
                                        End If
                                    End If
                            End Select
                        ' "BR" follows the "TL" pattern: unmirrored on Fixed and odd Raster
                        ' tracks, mirrored on even ones.
                        Case "BR"
                            Select Case scan

                                Case "Fixed"
                                    X1 = x
                                    Math.DivRem(y - TankData.Tank.Row(RowIndex).Plates(PlateIndex).SideOffset, TW, RempY)
                                    Track = FindTrack(x, y, RowIndex, PlateIndex, PorO, False, TrueY)
                                    If Track = 0 Then Track = ((y - TankData.Tank.Row(RowIndex).Plates(PlateIndex).SideOffset) / TrackWidth) + 0.5 ' this code should not run again, by now defect already has FM column
                                    If Track * TrackWidth + (2 * CommonAtt.SideOffset) > SinglePlateStruct.EditPlate.PlateWidth Then
                                        Remander = (((Track * TrackWidth) + (2 * CommonAtt.SideOffset) - SinglePlateStruct.EditPlate.PlateWidth) / CommonAtt.DefectWidthinMM) + 1
                                        Channel = Math.Round((RempY / TrackWidth) * No_Channels - 0.5 + 1)
                                        Dim ChannelRaw As Double = (RempY / TrackWidth) * No_Channels + 0.5


                                        If y >= TankData.Tank.Row(RowIndex).Plates(PlateIndex).PlateWidth - CommonAtt.SideOffset - CommonAtt.DefectWidthinMM Then
                                            Channel = Channel + Remander
                                        Else
                                            If ChannelRaw < No_Channels - Remander + (1.01) Then '1.01 just to ensure that rounding up not an issue
                                                Channel = Channel + Remander
                                            Else
                                                Channel = Channel - (No_Channels - Remander)
                                            End If
                                        End If
                                    Else
                                        If y >= TankData.Tank.Row(RowIndex).Plates(PlateIndex).PlateWidth - CommonAtt.SideOffset - CommonAtt.DefectWidthinMM Then
                                            Channel = No_Channels
                                        Else
                                            Channel = Math.Round((RempY / TrackWidth) * No_Channels - 0.5 + 1)
                                        End If
                                    End If
                                Case "Raster"
                                    Math.DivRem(y - TankData.Tank.Row(RowIndex).Plates(PlateIndex).SideOffset, TW, RempY)
                                    Track = FindTrack(x, y, RowIndex, PlateIndex, PorO, False, TrueY)
                                    If Track = 0 Then Track = ((y - TankData.Tank.Row(RowIndex).Plates(PlateIndex).SideOffset) / TrackWidth) + 0.5 ' this code should not run again, by now defect already has FM column
                                    If Track Mod 2 Then
                                        X1 = x
                                        If Track * TrackWidth + (2 * CommonAtt.SideOffset) > SinglePlateStruct.EditPlate.PlateWidth Then
                                            Remander = (((Track * TrackWidth) + (2 * CommonAtt.SideOffset) - SinglePlateStruct.EditPlate.PlateWidth) / CommonAtt.DefectWidthinMM) + 1
                                            Channel = Math.Round((RempY / TrackWidth) * No_Channels - 0.5 + 1)
                                            Dim ChannelRaw As Double = (RempY / TrackWidth) * No_Channels + 0.5

                                            If y >= TankData.Tank.Row(RowIndex).Plates(PlateIndex).PlateWidth - CommonAtt.SideOffset - CommonAtt.DefectWidthinMM Then
                                                Channel = Channel + Remander
                                            Else
                                                If ChannelRaw < No_Channels - Remander + (1.01) Then '1.01 just to ensure that rounding up not an issue
                                                    Channel = Channel + Remander
                                                Else
                                                    Channel = Channel - (No_Channels - Remander)
                                                End If
                                            End If

                                        Else
                                            If y >= TankData.Tank.Row(RowIndex).Plates(PlateIndex).PlateWidth - CommonAtt.SideOffset - CommonAtt.DefectWidthinMM Then
                                                Channel = No_Channels
                                            Else
                                                Channel = Math.Round((RempY / TrackWidth) * No_Channels - 0.5 + 1)
                                            End If
                                        End If
                                    Else
                                        X1 = SinglePlateStruct.EditPlate.PlateLen - x


                                        If Track * TrackWidth + (2 * CommonAtt.SideOffset) > SinglePlateStruct.EditPlate.PlateWidth Then
                                            Remander = (((Track * TrackWidth) + (2 * CommonAtt.SideOffset) - SinglePlateStruct.EditPlate.PlateWidth) / CommonAtt.DefectWidthinMM) + 1
                                            Channel = Math.Round((RempY / TrackWidth) * No_Channels - 0.5 + 1)
                                            Dim ChannelRaw As Double = (RempY / TrackWidth) * No_Channels + 0.5

                                            If y >= TankData.Tank.Row(RowIndex).Plates(PlateIndex).PlateWidth - CommonAtt.SideOffset - CommonAtt.DefectWidthinMM Then
                                                Channel = Channel + Remander
                                            Else
                                                If ChannelRaw < No_Channels - Remander + (1.01) Then '1.01 just to ensure that rounding up not an issue
                                                    Channel = Channel + Remander
                                                Else
                                                    Channel = Channel - (No_Channels - Remander)
                                                End If
                                            End If
                                            Channel = No_Channels + 1 - (Channel)

                                        Else
                                            If y >= TankData.Tank.Row(RowIndex).Plates(PlateIndex).PlateWidth - CommonAtt.SideOffset - CommonAtt.DefectWidthinMM Then
                                                Channel = Channel + Remander
                                            Else
                                                Channel = Math.Round(No_Channels - 1 - ((RempY / TrackWidth) * No_Channels - 0.5) + 1)

                                            End If
                                        End If
                                    End If
                            End Select
                    End Select
                ' Vertical plate: the distance runs along y, while the remainder and the far-edge
                ' tests use x.
                Case "V"

                    Select Case PlateRef
                        Case "TL"
                            Select Case scan
                                Case "Fixed"
                                    X1 = y
                                    ' Track is found before RempY here, which changes nothing
                                    ' since neither depends on the other.
                                    Track = FindTrack(x, y, RowIndex, PlateIndex, PorO, False, TrueY)
                                    If Track = 0 Then Track = ((x - TankData.Tank.Row(RowIndex).Plates(PlateIndex).SideOffset) / TrackWidth) + 0.5 ' this code should not run again, by now defect already has FM column
                                    Math.DivRem(x - TankData.Tank.Row(RowIndex).Plates(PlateIndex).SideOffset, TW, RempY)
                                    If Track * TrackWidth + (2 * CommonAtt.SideOffset) > SinglePlateStruct.EditPlate.PlateWidth Then
                                        Remander = (((Track * TrackWidth) + (2 * CommonAtt.SideOffset) - SinglePlateStruct.EditPlate.PlateWidth) / CommonAtt.DefectWidthinMM) + 1
                                        Channel = Math.Round((RempY / TrackWidth) * No_Channels - 0.5 + 1)
                                        Dim ChannelRaw As Double = (RempY / TrackWidth) * No_Channels + 0.5
                                        If x >= TankData.Tank.Row(RowIndex).Plates(PlateIndex).PlateWidth - CommonAtt.SideOffset - CommonAtt.DefectWidthinMM Then
                                            Channel = Channel + Remander
                                        Else
                                            If ChannelRaw < No_Channels - Remander + (1.01) Then '1.01 just to ensure that rounding up not an issue
                                                Channel = Channel + Remander
                                            Else
                                                Channel = Channel - (No_Channels - Remander)
                                            End If
                                        End If
                                        Channel = No_Channels + 1 - (Channel)
                                    Else
                                        If x >= TankData.Tank.Row(RowIndex).Plates(PlateIndex).PlateWidth - CommonAtt.SideOffset - CommonAtt.DefectWidthinMM Then
                                            Channel = Channel + Remander
                                        Else
                                            Channel = Math.Round(No_Channels - 1 - ((RempY / TrackWidth) * No_Channels - 0.5) + 1)
                                        End If
                                    End If

                                Case "Raster"
                                    Math.DivRem(x - TankData.Tank.Row(RowIndex).Plates(PlateIndex).SideOffset, TW, RempY)
                                    Track = FindTrack(x, y, RowIndex, PlateIndex, PorO, False, TrueY)
                                    If Track = 0 Then Track = ((x - TankData.Tank.Row(RowIndex).Plates(PlateIndex).SideOffset) / TrackWidth) + 0.5 ' this code should not run again, by now defect already has FM column
                                    If Track Mod 2 Then
                                        X1 = y
                                        Math.DivRem(x - TankData.Tank.Row(RowIndex).Plates(PlateIndex).SideOffset, TW, RempY)
                                        If Track * TrackWidth + (2 * CommonAtt.SideOffset) > SinglePlateStruct.EditPlate.PlateWidth Then
                                            Remander = (((Track * TrackWidth) + (2 * CommonAtt.SideOffset) - SinglePlateStruct.EditPlate.PlateWidth) / CommonAtt.DefectWidthinMM) + 1
                                            Channel = Math.Round((RempY / TrackWidth) * No_Channels - 0.5 + 1)
                                            Dim ChannelRaw As Double = (RempY / TrackWidth) * No_Channels + 0.5
                                            If x >= TankData.Tank.Row(RowIndex).Plates(PlateIndex).PlateWidth - CommonAtt.SideOffset - CommonAtt.DefectWidthinMM Then
                                                Channel = Channel + Remander
                                            Else
                                                If ChannelRaw < No_Channels - Remander + (1.01) Then '1.01 just to ensure that rounding up not an issue
                                                    Channel = Channel + Remander
                                                Else
                                                    Channel = Channel - (No_Channels - Remander)
                                                End If
                                            End If
                                            Channel = No_Channels + 1 - (Channel)
                                        Else
                                            If x >= TankData.Tank.Row(RowIndex).Plates(PlateIndex).PlateWidth - CommonAtt.SideOffset - CommonAtt.DefectWidthinMM Then
                                                Channel = Channel + Remander
                                            Else
                                                Channel = Math.Round(No_Channels - 1 - ((RempY / TrackWidth) * No_Channels - 0.5) + 1)
                                            End If
                                        End If
                                    Else
                                        X1 = SinglePlateStruct.EditPlate.PlateLen - y

                                        If Track * TrackWidth + (2 * CommonAtt.SideOffset) > SinglePlateStruct.EditPlate.PlateWidth Then
                                            Remander = (((Track * TrackWidth) + (2 * CommonAtt.SideOffset) - SinglePlateStruct.EditPlate.PlateWidth) / CommonAtt.DefectWidthinMM) + 1
                                            Channel = Math.Round((RempY / TrackWidth) * No_Channels - 0.5 + 1)
                                            Dim ChannelRaw As Double = (RempY / TrackWidth) * No_Channels - 0.5 + 1
                                            If x >= TankData.Tank.Row(RowIndex).Plates(PlateIndex).PlateWidth - CommonAtt.SideOffset - CommonAtt.DefectWidthinMM Then
                                                Channel = Channel + Remander
                                            Else
                                                If ChannelRaw < No_Channels - Remander + (1.01) Then '1.01 just to ensure that rounding up not an issue
                                                    Channel = Channel + Remander
                                                Else
                                                    Channel = Channel - (No_Channels - Remander)
                                                End If
                                            End If

                                        Else
                                            ' Even raster tracks on a vertical "TL" plate that fit
                                            ' use the base channel with no far-edge rule.
                                            Channel = Math.Round((RempY / TrackWidth) * No_Channels - 0.5 + 1)
                                        End If
                                    End If
                            End Select

                        Case "TR"

                            Select Case scan
                                Case "Fixed"
                                    X1 = y
                                    Track = FindTrack(x, y, RowIndex, PlateIndex, PorO, False, TrueY)
                                    If Track = 0 Then Track = ((x - TankData.Tank.Row(RowIndex).Plates(PlateIndex).SideOffset) / TrackWidth) + 0.5 ' this code should not run again, by now defect already has FM column
                                    Math.DivRem(x - TankData.Tank.Row(RowIndex).Plates(PlateIndex).SideOffset, TW, RempY) '/no.channels gives remander mm, wide=W/nch
                                    If Track * TrackWidth + (2 * CommonAtt.SideOffset) > SinglePlateStruct.EditPlate.PlateWidth Then
                                        Remander = (((Track * TrackWidth) + (2 * CommonAtt.SideOffset) - SinglePlateStruct.EditPlate.PlateWidth) / CommonAtt.DefectWidthinMM) + 1
                                        Channel = Math.Round((RempY / TrackWidth) * No_Channels - 0.5 + 1)
                                        Dim ChannelRaw As Double = (RempY / TrackWidth) * No_Channels + 0.5

                                        If x >= TankData.Tank.Row(RowIndex).Plates(PlateIndex).PlateWidth - CommonAtt.SideOffset - CommonAtt.DefectWidthinMM Then
                                            Channel = Channel + Remander
                                        Else
                                            If ChannelRaw < No_Channels - Remander + (1.01) Then '1.01 just to ensure that rounding up not an issue
                                                Channel = Channel + Remander
                                            Else
                                                Channel = Channel - (No_Channels - Remander)
                                            End If
                                        End If

                                    Else
                                        ' On "TR" Fixed a track that fits takes RempY / TrackWidth
                                        ' * No_Channels + 0.5 rounded half to even, with no
                                        ' far-edge rule; a fraction of 0.5 with 16 channels gives
                                        ' 8.5 and so 8.
                                        Channel = Math.Round((RempY / TrackWidth) * No_Channels + 0.5)
                                    End If

                                Case "Raster"
                                    Math.DivRem(x - TankData.Tank.Row(RowIndex).Plates(PlateIndex).SideOffset, TW, RempY)
                                    Track = FindTrack(x, y, RowIndex, PlateIndex, PorO, False, TrueY)
                                    If Track = 0 Then Track = ((x - TankData.Tank.Row(RowIndex).Plates(PlateIndex).SideOffset) / TrackWidth) + 0.5 ' this code should not run again, by now defect already has FM column
                                    If Track Mod 2 Then
                                        X1 = y

                                        If Track * TrackWidth + (2 * CommonAtt.SideOffset) > SinglePlateStruct.EditPlate.PlateWidth Then
                                            Remander = (((Track * TrackWidth) + (2 * CommonAtt.SideOffset) - SinglePlateStruct.EditPlate.PlateWidth) / CommonAtt.DefectWidthinMM) + 1
                                            Channel = Math.Round((RempY / TrackWidth) * No_Channels - 0.5 + 1)
                                            Dim ChannelRaw As Double = (RempY / TrackWidth) * No_Channels + 0.5
                                            If x >= TankData.Tank.Row(RowIndex).Plates(PlateIndex).PlateWidth - CommonAtt.SideOffset - CommonAtt.DefectWidthinMM Then
                                                Channel = Channel + Remander
                                            Else
                                                If ChannelRaw < No_Channels - Remander + (1.01) Then '1.01 just to ensure that rounding up not an issue
                                                    Channel = Channel + Remander
                                                Else
                                                    Channel = Channel - (No_Channels - Remander)
                                                End If
                                            End If


                                        Else
                                            Channel = Math.Round((RempY / TrackWidth) * No_Channels + 0.5)
                                        End If
                                    Else
                                        X1 = SinglePlateStruct.EditPlate.PlateLen - y

                                        If Track * TrackWidth + (2 * CommonAtt.SideOffset) > SinglePlateStruct.EditPlate.PlateWidth Then
                                            Remander = (((Track * TrackWidth) + (2 * CommonAtt.SideOffset) - SinglePlateStruct.EditPlate.PlateWidth) / CommonAtt.DefectWidthinMM) + 1
                                            Channel = Math.Round((RempY / TrackWidth) * No_Channels - 0.5 + 1)
                                            Dim ChannelRaw As Double = (RempY / TrackWidth) * No_Channels + 0.5
                                            If x >= TankData.Tank.Row(RowIndex).Plates(PlateIndex).PlateWidth - CommonAtt.SideOffset - CommonAtt.DefectWidthinMM Then
                                                Channel = Channel + Remander
                                            Else
                                                If ChannelRaw < No_Channels - Remander + (1.01) Then '1.01 just to ensure that rounding up not an issue
                                                    Channel = Channel + Remander
                                                Else
                                                    Channel = Channel - (No_Channels - Remander)
                                                End If
                                            End If
                                            ' The fixed 18 mirrors channel c to 18 - c whatever
                                            ' No_Channels is, so 16 becomes 2.
                                            Channel = 18 - (Channel)
                                        Else
                                            ' The fixed 17 mirrors the raw value: a fraction of
                                            ' 0.5 with 16 channels gives 17 - 8.5 = 8.5, rounded
                                            ' to 8.
                                            Channel = Math.Round(17 - ((RempY / TrackWidth) * No_Channels + 0.5))
                                        End If
                                    End If
                            End Select
                        Case "BL"
                            Select Case scan
                                Case "Fixed"
                                    X1 = y
                                    Track = FindTrack(x, y, RowIndex, PlateIndex, PorO, False, TrueY)
                                    If Track = 0 Then Track = ((x - TankData.Tank.Row(RowIndex).Plates(PlateIndex).SideOffset) / TrackWidth) + 0.5 ' this code should not run again, by now defect already has FM column
                                    Math.DivRem(x - TankData.Tank.Row(RowIndex).Plates(PlateIndex).SideOffset, TW, RempY)
                                    If Track * TrackWidth + (2 * CommonAtt.SideOffset) > SinglePlateStruct.EditPlate.PlateWidth Then
                                        Remander = (((Track * TrackWidth) + (2 * CommonAtt.SideOffset) - SinglePlateStruct.EditPlate.PlateWidth) / CommonAtt.DefectWidthinMM) + 1
                                        Channel = Math.Round((RempY / TrackWidth) * No_Channels - 0.5 + 1)
                                        Dim ChannelRaw As Double = (RempY / TrackWidth) * No_Channels + 0.5
                                        If x >= TankData.Tank.Row(RowIndex).Plates(PlateIndex).PlateWidth - CommonAtt.SideOffset - CommonAtt.DefectWidthinMM Then
                                            Channel = Channel + Remander
                                        Else
                                            If ChannelRaw < No_Channels - Remander + (1.01) Then '1.01 just to ensure that rounding up not an issue
                                                Channel = Channel + Remander
                                            Else
                                                Channel = Channel - (No_Channels - Remander)
                                            End If
                                        End If

                                    Else
                                        ' "BL" Fixed on a track that fits takes the unmirrored
                                        ' base channel.
                                        Channel = Math.Round((RempY / TrackWidth) * No_Channels + 0.5)
                                    End If

                                Case "Raster"
                                    Math.DivRem(x - TankData.Tank.Row(RowIndex).Plates(PlateIndex).SideOffset, TW, RempY)
                                    Track = FindTrack(x, y, RowIndex, PlateIndex, PorO, False, TrueY)
                                    If Track = 0 Then Track = ((x - TankData.Tank.Row(RowIndex).Plates(PlateIndex).SideOffset) / TrackWidth) + 0.5 ' this code should not run again, by now defect already has FM column
                                    If Track Mod 2 Then
                                        X1 = y
                                        If Track * TrackWidth + (2 * CommonAtt.SideOffset) > SinglePlateStruct.EditPlate.PlateWidth Then
                                            Remander = (((Track * TrackWidth) + (2 * CommonAtt.SideOffset) - SinglePlateStruct.EditPlate.PlateWidth) / CommonAtt.DefectWidthinMM) + 1
                                            Channel = Math.Round((RempY / TrackWidth) * No_Channels - 0.5 + 1)
                                            Dim ChannelRaw As Double = (RempY / TrackWidth) * No_Channels - 0.5 + 1
                                            If x >= TankData.Tank.Row(RowIndex).Plates(PlateIndex).PlateWidth - CommonAtt.SideOffset - CommonAtt.DefectWidthinMM Then
                                                Channel = Channel + Remander
                                            Else
                                                If ChannelRaw < No_Channels - Remander + (1.01) Then '1.01 just to ensure that rounding up not an issue
                                                    Channel = Channel + Remander
                                                Else
                                                    Channel = Channel - (No_Channels - Remander)
                                                End If
                                            End If
                                        Else
                                            ' Within one defect width of the far edge the last
                                            ' channel is used.
                                            If x >= TankData.Tank.Row(RowIndex).Plates(PlateIndex).PlateWidth - CommonAtt.SideOffset - CommonAtt.DefectWidthinMM Then
                                                Channel = No_Channels
                                            Else
                                                Channel = Math.Round((RempY / TrackWidth) * No_Channels - 0.5 + 1)
                                            End If
                                        End If
                                    Else
                                        X1 = SinglePlateStruct.EditPlate.PlateLen - y
                                        If Track * TrackWidth + (2 * CommonAtt.SideOffset) > SinglePlateStruct.EditPlate.PlateWidth Then
                                            Remander = (((Track * TrackWidth) + (2 * CommonAtt.SideOffset) - SinglePlateStruct.EditPlate.PlateWidth) / CommonAtt.DefectWidthinMM) + 1
                                            Channel = Math.Round((RempY / TrackWidth) * No_Channels - 0.5 + 1)
                                            Dim ChannelRaw As Double = (RempY / TrackWidth) * No_Channels + 0.5
                                            If x >= TankData.Tank.Row(RowIndex).Plates(PlateIndex).PlateWidth - CommonAtt.SideOffset - CommonAtt.DefectWidthinMM Then
                                                Channel = Channel + Remander
                                            Else
                                                If ChannelRaw < No_Channels - Remander + (1.01) Then '1.01 just to ensure that rounding up not an issue
                                                    Channel = Channel + Remander
                                                Else
                                                    Channel = Channel - (No_Channels - Remander)
                                                End If
                                            End If
                                            Channel = No_Channels + 1 - (Channel)

                                        Else
                                            If x >= TankData.Tank.Row(RowIndex).Plates(PlateIndex).PlateWidth - CommonAtt.SideOffset - CommonAtt.DefectWidthinMM Then
                                                Channel = Channel + Remander
                                            Else
                                                Channel = Math.Round(No_Channels - 1 - ((RempY / TrackWidth) * No_Channels - 0.5) + 1)
                                            End If
                                        End If
                                    End If
                            End Select
                        Case "BR"

                            Select Case scan
                                Case "Fixed"
                                    X1 = y
                                    Track = FindTrack(x, y, RowIndex, PlateIndex, PorO, False, TrueY)
                                    If Track = 0 Then Track = ((x - TankData.Tank.Row(RowIndex).Plates(PlateIndex).SideOffset) / TrackWidth) + 0.5 ' this code should not run again, by now defect already has FM column
                                    Math.DivRem(x - TankData.Tank.Row(RowIndex).Plates(PlateIndex).SideOffset, TW, RempY)
                                    If Track * TrackWidth + (2 * CommonAtt.SideOffset) > SinglePlateStruct.EditPlate.PlateWidth Then
                                        Remander = (((Track * TrackWidth) + (2 * CommonAtt.SideOffset) - SinglePlateStruct.EditPlate.PlateWidth) / CommonAtt.DefectWidthinMM) + 1
                                        Channel = Math.Round((RempY / TrackWidth) * No_Channels - 0.5 + 1)
                                        Dim ChannelRaw As Double = (RempY / TrackWidth) * No_Channels + 0.5
                                        If x >= TankData.Tank.Row(RowIndex).Plates(PlateIndex).PlateWidth - CommonAtt.SideOffset - CommonAtt.DefectWidthinMM Then
                                            Channel = Channel + Remander
                                        Else
                                            If ChannelRaw < No_Channels - Remander + (1.01) Then '1.01 just to ensure that rounding up not an issue
                                                Channel = Channel + Remander
                                            Else
                                                Channel = Channel - (No_Channels - Remander)
                                            End If
                                        End If
                                        Channel = No_Channels + 1 - (Channel)
                                    Else
                                        ' "BR" Fixed on a track that fits mirrors with the fixed
                                        ' 17, like the reversed "TR" raster pass.
                                        Channel = Math.Round(17 - ((RempY / TrackWidth) * No_Channels + 0.5))
                                    End If
                                Case "Raster"
                                    Math.DivRem(x - TankData.Tank.Row(RowIndex).Plates(PlateIndex).SideOffset, TW, RempY)
                                    Track = FindTrack(x, y, RowIndex, PlateIndex, PorO, False, TrueY)
                                    If Track = 0 Then Track = ((x - TankData.Tank.Row(RowIndex).Plates(PlateIndex).SideOffset) / TrackWidth) + 0.5 ' this code should not run again, by now defect already has FM column
                                    If Track Mod 2 Then
                                        X1 = y
                                        If Track * TrackWidth + (2 * CommonAtt.SideOffset) > SinglePlateStruct.EditPlate.PlateWidth Then
                                            Remander = (((Track * TrackWidth) + (2 * CommonAtt.SideOffset) - SinglePlateStruct.EditPlate.PlateWidth) / CommonAtt.DefectWidthinMM) + 1
                                            Channel = Math.Round((RempY / TrackWidth) * No_Channels - 0.5 + 1)
                                            Dim ChannelRaw As Double = (RempY / TrackWidth) * No_Channels + 0.5
                                            If x >= TankData.Tank.Row(RowIndex).Plates(PlateIndex).PlateWidth - CommonAtt.SideOffset - CommonAtt.DefectWidthinMM Then
                                                Channel = Channel + Remander
                                            Else
                                                If ChannelRaw < No_Channels - Remander + (1.01) Then '1.01 just to ensure that rounding up not an issue
                                                    Channel = Channel + Remander
                                                Else
                                                    Channel = Channel - (No_Channels - Remander)
                                                End If
                                            End If
                                            ' Same fixed-18 mirror as the "TR" case.
                                            Channel = 18 - (Channel)

                                        Else
                                            Channel = Math.Round(17 - ((RempY / TrackWidth) * No_Channels + 0.5))
                                        End If
                                    Else
                                        X1 = SinglePlateStruct.EditPlate.PlateLen - y
                                        If Track * TrackWidth + (2 * CommonAtt.SideOffset) > SinglePlateStruct.EditPlate.PlateWidth Then
                                            Remander = (((Track * TrackWidth) + (2 * CommonAtt.SideOffset) - SinglePlateStruct.EditPlate.PlateWidth) / CommonAtt.DefectWidthinMM) + 1
                                            Channel = Math.Round((RempY / TrackWidth) * No_Channels - 0.5 + 1)
                                            Dim ChannelRaw As Double = (RempY / TrackWidth) * No_Channels + 0.5
                                            If x >= TankData.Tank.Row(RowIndex).Plates(PlateIndex).PlateWidth - CommonAtt.SideOffset - CommonAtt.DefectWidthinMM Then
                                                Channel = Channel + Remander
                                            Else
                                                If ChannelRaw < No_Channels - Remander + (1.01) Then '1.01 just to ensure that rounding up not an issue
                                                    Channel = Channel + Remander
                                                Else
                                                    Channel = Channel - (No_Channels - Remander)
                                                End If
                                            End If

                                        Else
                                            Channel = Math.Round((RempY / TrackWidth) * No_Channels + 0.5)
                                        End If
                                    End If
                            End Select
                    End Select
            End Select
            ' Clamp to 1 through No_Channels, which also catches sums such as Channel + Remander
            ' that pass the channel count.
            If Channel > No_Channels Then Channel = No_Channels
            If Channel < 1 Then Channel = 1

            Dim TrackLen As Integer

            Try
                TrackLen = TankData.Tank.Row(RowIndex).Plates(PlateIndex).Track.Length
            Catch ex As Exception
                TrackLen = 0
            End Try

            ' Same growth of the Track array as in XYtoTrackDistance, so index Track - 1 exists
            ' before the result is stored.
            If Track > TrackLen Then
                ReDim Preserve TankData.Tank.Row(RowIndex).Plates(PlateIndex).Track(Track - 1)
                For i = TrackLen To Track - 1
                    ReDim TankData.Tank.Row(RowIndex).Plates(PlateIndex).Track(i).DefectArr(0)
                Next

            End If
            EditDataTemp.Track = Track
            EditDataTemp.Channel = Channel
            EditDataTemp.Distance = X1
            EditDataTemp.Row = Form1.EditRow + 1
            EditDataTemp.Plate = Form1.EditPlate + 1
        End If
        Return EditPoint
    End Function

    ''' <summary>
    ''' Returns the 1-based annular track for the across position y: y minus the annular's
    ''' SideOffset, divided by TrackWidth, plus 0.5, converted with CInt. With SideOffset 25 and
    ''' TrackWidth 250, y 400 gives 375 / 250 + 0.5 = 2.0, track 2, and y 260 gives 1.44, track 1; y
    ''' 525 gives 2.5, which rounds to even, track 2. Results below 1 become 1, and the track is
    ''' also shown in status bar panel 2.
    ''' </summary>
    Private Function FindANNULARTrack(ByVal x As Integer, ByVal y As Integer, ByVal AnnularNumber As Integer) As Integer

        ' Loads this annular's TrackWidth before TW copies it.
        SetFloormapSettings_Annular(AnnularNumber)
        Dim SideOffset As Double = TankData.Annular_tracks.Annular(AnnularNumber).SideOffset
        Dim YY As Double = y - TankData.Annular_tracks.Annular(AnnularNumber).SideOffset

        Dim Iteration, Remander As Integer
        Dim TW As Double = TrackWidth

        Math.DivRem(Convert.ToInt32(YY), Convert.ToInt32(TW), Remander)
        Iteration = CInt(YY / (TW) + 0.5)
        If Common.CommonAtt.PlateToFront = False Then
            Try

            Catch ex As Exception

            End Try
            Dim platelength = TankData.Annular_tracks.Annular(AnnularNumber).plateWidth
            SideOffset = TankData.Annular_tracks.Annular(AnnularNumber).SideOffset
        End If

        ' A position inside the side offset gives 0 or less, which becomes track 1.
        If Iteration < 1 Then Iteration = 1
        With FormParent.StatusBar1.Panels.Item(2)
            .Text = Iteration
        End With

        Return Iteration
    End Function
    ''' <summary>
    ''' Lays out the tracks across the plate in mm and returns the 1-based index of the first track
    ''' ending at or past the position (y on "H", x on "V"). It also returns, through
    ''' PositionInTrackRatio, the position inside that track as a fraction of TrackWidth (below 0 for
    ''' a position in a gap before the track). Track 1 starts at the plate's
    ''' SideOffset, and each later track starts at the previous end minus that track's Overlap.
    ''' Example with SideOffset 25, TrackWidth 250 and overlaps of 10: tracks run 25-275, 265-515
    ''' and 505-755, and y 270 falls in track 1 with ratio 245 / 250 = 0.98, plus the FM3D offset.
    ''' </summary>
    Private Function FindTrack(ByVal x As Integer, ByVal y As Integer, ByVal RowIndex As Integer, PlateIndex As Integer,
                               ByVal orientation As String, ByRef IsTransverse As Boolean, ByRef PositionInTrackRatio As Double) As Integer
        Dim TrackIndex, DTIndex As Integer
        Dim Iteration As Integer = 0

        Dim TrackStart, TrackEnd As Object
        TrackStart = 0
        TrackEnd = 0

        Dim Offset As Integer
        Dim PreviousOverlap As Integer = 0
        ' Refreshes TrackWidth, which every start and end below depends on.
        SetFloormapSettings(RowIndex, PlateIndex)
        ' A position inside a side offset is taken at the nearest edge of the scanned area, so it
        ' falls in the first or the last laid-out track.
        Dim AcrossMin As Integer = TankData.Tank.Row(RowIndex).Plates(PlateIndex).SideOffset
        Dim AcrossMax As Integer = TankData.Tank.Row(RowIndex).Plates(PlateIndex).PlateWidth - AcrossMin
        ' A plate narrower than two side offsets skips the clamp and keeps the raw position.
        If AcrossMax >= AcrossMin Then
            x = Math.Min(Math.Max(x, AcrossMin), AcrossMax)
            y = Math.Min(Math.Max(y, AcrossMin), AcrossMax)
        End If
        ' Lays out ten tracks past the stored ones, so a point beyond the last recorded track
        ' still gets a number; the extra tracks reuse the last stored overlap.
        For DTIndex = 0 To TankData.Tank.Row(RowIndex).Plates(PlateIndex).Track.Length + 10
            Select Case orientation.ToUpper()
                Case "H"
                    If DTIndex = 0 Then
                        Offset = TankData.Tank.Row(RowIndex).Plates(PlateIndex).SideOffset
                        TrackStart = (TrackWidth * DTIndex) + Offset
                    Else
                        If DTIndex < TankData.Tank.Row(RowIndex).Plates(PlateIndex).Track.Length Then
                            ' The overlap is subtracted, so track DTIndex starts that many mm
                            ' before the previous track's end; track 0's overlap is never read.
                            Offset = -TankData.Tank.Row(RowIndex).Plates(PlateIndex).Track(DTIndex).Overlap
                            PreviousOverlap = Offset
                        Else
                            Offset = PreviousOverlap
                        End If
                        TrackStart = TrackEnd + Offset
                    End If


                    TrackEnd = TrackStart + TrackWidth
                    ' A track that would pass the far side offset is pulled back to end exactly at
                    ' PlateWidth - SideOffset, overlapping its neighbour more. With PlateWidth
                    ' 700, SideOffset 25 and TrackWidth 250, a third track laid at 505-755 moves
                    ' to 425-675.
                    If TrackEnd > TankData.Tank.Row(RowIndex).Plates(PlateIndex).PlateWidth - TankData.Tank.Row(RowIndex).Plates(PlateIndex).SideOffset Then
                        TrackEnd = TankData.Tank.Row(RowIndex).Plates(PlateIndex).PlateWidth - TankData.Tank.Row(RowIndex).Plates(PlateIndex).SideOffset
                        TrackStart = TrackEnd - TrackWidth
                    End If
                    ' Both ends are inclusive and tracks are tried in index order, so a point
                    ' inside an overlap belongs to the lower-numbered track, and a point in a gap
                    ' between two tracks to the next one.
                    If y <= TrackEnd Then
                        ' Counts the hit track; Exit For skips the trailing increment, so the
                        ' result is DTIndex + 1.
                        Iteration += 1
                        PositionInTrackRatio = ((y - (TrackStart)) + CalculateFloormapDefectOffsetBasedOnTrackWidth()) / (TrackWidth)
                        Exit For
                    End If
                ' Vertical plates lay the tracks across x with the same start, overlap and end
                ' rules.
                Case "V"
                    If DTIndex = 0 Then
                        Offset = TankData.Tank.Row(RowIndex).Plates(PlateIndex).SideOffset
                        TrackStart = (TrackWidth * DTIndex) + Offset
                    Else
                        If DTIndex < TankData.Tank.Row(RowIndex).Plates(PlateIndex).Track.Length Then
                            Offset = -TankData.Tank.Row(RowIndex).Plates(PlateIndex).Track(DTIndex).Overlap
                            PreviousOverlap = Offset
                        Else
                            Offset = PreviousOverlap
                        End If
                        TrackStart = TrackEnd + Offset
                    End If


                    TrackEnd = TrackStart + TrackWidth
                    If TrackEnd > TankData.Tank.Row(RowIndex).Plates(PlateIndex).PlateWidth - TankData.Tank.Row(RowIndex).Plates(PlateIndex).SideOffset Then
                        TrackEnd = TankData.Tank.Row(RowIndex).Plates(PlateIndex).PlateWidth - TankData.Tank.Row(RowIndex).Plates(PlateIndex).SideOffset
                        TrackStart = TrackEnd - TrackWidth
                    End If
                    If x <= TrackEnd Then
                        PositionInTrackRatio = ((x - (TrackStart)) + CalculateFloormapDefectOffsetBasedOnTrackWidth()) / (TrackWidth)
                        Iteration += 1

                        Exit For
                    End If
            End Select
            ' Each missed track adds one; if no track is hit, as with an orientation other than H
            ' or V, the count reaches the number of loop passes, Length + 11.
            Iteration += 1
        Next

        TrackIndex = Iteration
        If TrackIndex < 1 Then
            TrackIndex = 1
            PositionInTrackRatio = 0
        End If
        With FormParent.StatusBar1.Panels.Item(2)
            ' Panel 2 shows the track and the ratio rounded to two places, separated by spaces.
            .Text = TrackIndex.ToString + "    " + Math.Round(PositionInTrackRatio, 2).ToString
        End With

        Return TrackIndex
    End Function
End Class
