''' <summary>
''' Finds rectangular defect regions on a tank floor plate or annular plate and serves them to the
''' display, the defect list and printing. Detection paints the defects white on black into an
''' off-screen 2000 by 2000 bitmap, runs a blob detector over it, and collects loss statistics from
''' the defect cells inside each blob. It then converts each pixel rectangle to millimetres and
''' stores the results in TankData, per plate or per annular. The drawing, hit-test, list and print
''' methods read those stored rectangles back, so a Get…Blobs call must have filled them first. The
''' bitmap, the blob array and the mouse-over matrix are instance fields that each call overwrites.
''' Global view state such as SinglePlateStruct.PlateCoor and the annular scale and origin is
''' changed during detection; some methods put it back and others leave it changed.
''' </summary>
Public Class DefectRectangles
    'This subroutine will be used to get all the blobs in ultrasound mode
    Dim CC As New ColourClass
    Private BorderColour As Color = Color.Black                 'This holds the colour of the border
    Private FillColour_Unvalidated As Color = Color.FromArgb(80, 250, 0, 0) 'This holds the colour of the primary points fill
    Private FillColour_Validated As Color = Color.FromArgb(80, 40, 250, 40) 'This holds the colour of the validated points fill
    Private FillColour_Defects As Color = Color.FromArgb(50, 1, 1, 1)     'This holds the colour of the defect rectangle on the plates
    Private FillColour_SelectedDefects As Color = Color.FromArgb(100, 1, 1, 255)     'This holds the colour of the selected defect rectangle on the plates
    ''' <summary>
    ''' DrawDefectHighlight also grows every highlighted rectangle by this amount on each side, so a
    ''' 10 by 6 patch is filled and outlined as 14 by 10.
    ''' </summary>
    Private BorderWidth As Integer = 2                          'This holds the width of borders
    Private UpperRefColour As Color = Color.FromArgb(80, 255, 250, 40) 'This holds the color of the Upper reference points
    Private Picturebox_GenerateBlobs As PictureBox              'This holds the picture box for generating blobs
    ''' <summary>
    ''' The blob bitmap takes its size from the picture box, so every detected rectangle is in the
    ''' pixel space of this 2000 by 2000 canvas until it is converted to millimetres.
    ''' </summary>
    Private PictureBoxWidth As Integer = 2000                            'This holds the width of the picture to generate blobs
    Private PictureBoxHeight As Integer = 2000                           'This holds the height of the picture to generate blobs
    Private dp As New DrawPlate
    Private g As Graphics
    ''' <summary>
    ''' A new detector is created before each detection. Its GetRectangles result is stored in
    ''' DefectBlobs.
    ''' </summary>
    Private BDI As MilaBex.SignalProcessing.BlobDetection_Image
    ''' <summary>
    ''' Holds pixel rectangles from the latest detection only. Each Get…Blobs or Get…Images call
    ''' replaces it, so the instance holds the blobs of the last plate or annular it processed.
    ''' </summary>
    Private DefectBlobs() As Rectangle                              'This holds the blob rectnagles
    ''' <summary>
    ''' In the image methods this bitmap is used twice: first white on black for detection, then
    ''' cleared to white and redrawn in colour, so thumbnails are cut from the coloured render at
    ''' the same pixel rectangles.
    ''' </summary>
    Private BackBufferDrawPlate As Bitmap                           'This bitmap holds the image where all the defects will be drawn
    Private g_singleDefect As Graphics
    Private bru As New SolidBrush(Color.Aqua)
    Private bruSelected As New SolidBrush(Color.Red)
    ''' <summary>
    ''' Shared by both MouseOverBlob overloads and by DrawDefectLocations_Annular.
    ''' GetRectangleGraphcisBlob_Annular only adds to the matrix, so it has to be reset before each
    ''' annular rectangle is built, or the transforms pile up.
    ''' </summary>
    Private gp_MouseOver As New Drawing2D.GraphicsPath()
    Private Matrix_MouseOver As New Drawing2D.Matrix()
    Private DrawRect As RectangleF
    Private Scale As Double
    Private BlobUpperCorner As RectangleF
    Private Rotation_pt As New PointF
    ''' <summary>
    ''' Its member order must match PlateReference, because ConvertPlateReferenceToString parses a
    ''' code here and then reads the PlateReference name at the same position; TL at 0 becomes "Top
    ''' Left".
    ''' </summary>
    Enum PlateReferenceText
        TL
        TR
        BL
        BR
    End Enum
    ''' <summary>
    ''' DrawPolygonNormalised compares orientation text against these names with underscores
    ''' replaced by spaces, so renaming or reordering members changes which flip a thumbnail gets.
    ''' </summary>
    Enum PlateReference
        Top_Left
        Top_Right
        Bottom_Left
        Bottom_Right
    End Enum

#Region "This region deals with finding the blobs and computing basic statistics"
    ''' <summary>
    ''' Detects the blobs on one plate and returns them with their positions in millimetres and
    ''' their loss statistics. RowIndex and PlateIndex count from 0. The plate is rendered, blobs
    ''' are found in pixel space, each blob's statistics are gathered while still in pixels, and
    ''' then the blob is converted to millimetres. With no blobs the returned array is empty, not
    ''' Nothing. When Draw is set, red outlines are drawn and the result is shown in the main form's
    ''' PictureBox3.
    ''' </summary>
    Public Function GetDefectBlobs_Plate(ByVal RowIndex As Integer, ByVal PlateIndex As Integer, ByVal Draw As Boolean) As DataStruct.RectangleInformation()
        ' Held so that PlateCoor can be assigned back just before the return; the scroll fields
        ' zeroed below belong to the shared structure that other views read.
        Dim PlateCoor As SinglePlateStruct.SinglePlate = SinglePlateStruct.PlateCoor
        SinglePlateStruct.PlateCoor.VertScroll = 0 'Need to eleminate this to get the correct blobs
        SinglePlateStruct.PlateCoor.HorScroll = 0
        SinglePlateStruct.PlateCoor.PreviousVScrollBarValue = 0
        SinglePlateStruct.PlateCoor.PreviousHScrollBarValue = 0


        Picturebox_GenerateBlobs = New PictureBox
        Picturebox_GenerateBlobs.Width = PictureBoxWidth
        Picturebox_GenerateBlobs.Height = PictureBoxHeight
        ' The generator takes 1-based row and plate numbers, while TankData arrays are 0-based,
        ' hence the +1. GetBlobStats later subtracts 1 from SinglePlate.Row and Plate to reach
        ' TankData.
        Dim SinglePlate As SinglePlateStruct.SinglePlate = dp.GenerateSinglePlate(RowIndex + 1, PlateIndex + 1, Picturebox_GenerateBlobs, 10, False, False)
        ' Created at the picture box size after the plate is generated, so the defects drawn next
        ' land in the same 2000 by 2000 space that the returned SinglePlate's scale and
        ' PlateDimens describe.
        BackBufferDrawPlate = New Bitmap(Picturebox_GenerateBlobs.Width, Picturebox_GenerateBlobs.Height)
        g = Graphics.FromImage(BackBufferDrawPlate)
        ' Defects are painted white on black so the blob detector sees them as the only bright
        ' regions. Antialiased, a defect thinner than a pixel (a 1 mm cell is 0.5 px here) still
        ' lights the pixels it covers: without it libgdiplus (Mono) paints nothing for such cells.
        g.Clear(Color.Black)
        g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias

        dp.DefectDrawing(SinglePlate, g, RowIndex, PlateIndex, ColourClass.DefectDrawingColour.White, Common.CommonAtt.ShowBloatedDefects)
        ' Restored before the loop, so the optional red outlines are drawn without antialiasing.
        g.SmoothingMode = Drawing2D.SmoothingMode.Default
        BDI = New MilaBex.SignalProcessing.BlobDetection_Image
        ' Detection runs before any red outline is drawn, so the outlines never become part of a
        ' blob.
        DefectBlobs = BDI.GetRectangles(BackBufferDrawPlate)
        ' One entry per blob. When nothing is found the upper bound is -1, which gives an empty
        ' array.
        Dim RectInfo(DefectBlobs.Length - 1) As DataStruct.RectangleInformation
        Dim current As Integer = 0
        For Each Defect As Rectangle In DefectBlobs
            If Draw Then g.DrawRectangle(Pens.Red, Defect)
            RectInfo(current).Rect = Defect
            ' GetBlobStats is passed the pixel rectangle because it compares it with the plate's
            ' defect cells in the same pixel space. Converting to millimetres first would make the
            ' containment test meaningless.
            GetBlobStats(RectInfo(current), SinglePlate, False)
            ' Gives the blob's top-left corner in millimetres from the drawn plate's top-left
            ' edge.
            Dim PointInMM As PointF = Convert_ScreenRect_To_MM(New PointF(Defect.X, Defect.Y), SinglePlate)
            RectInfo(current).Rect.X = PointInMM.X 'Setting the dimensions of thd defect rectangles
            RectInfo(current).Rect.Y = PointInMM.Y 'Setting the dimensions of thd defect rectangles
            ' Pixels are divided by the plate scale to get millimetres. At 0.5 pixels per
            ' millimetre, a blob 12 pixels wide is 24 mm wide.
            RectInfo(current).Rect.Width = Defect.Width / SinglePlate.Scale
            RectInfo(current).Rect.Height = Defect.Height / SinglePlate.Scale
            Dim Pwidth, Plen As Integer
            ' For "H" plates the plate length lies along X, so width and length swap. Any other
            ' value leaves both at 0.
            Select Case SinglePlate.PlateOrient
                Case "V"
                    Pwidth = SinglePlate.PlateWidth
                    Plen = SinglePlate.PlateLen
                Case "H"
                    Pwidth = SinglePlate.PlateLen
                    Plen = SinglePlate.PlateWidth
            End Select
            ' The centre is measured from the plate's reference corner. For TL, a corner at (100,
            ' 50) mm with size 24 by 10 gives (112, 55). For BR on a 2000 by 6000 plate it gives
            ' (2000 - 100 - 12, 6000 - 50 - 5) = (1888, 5945). Point holds integers, so the values
            ' are rounded. Any other PlateRef leaves CentreOfDefect at its default.
            Select Case SinglePlate.PlateRef
                Case "BR"
                    RectInfo(current).CentreOfDefect = (New Point(Pwidth - PointInMM.X - (RectInfo(current).Rect.Width / 2), Plen - PointInMM.Y - (RectInfo(current).Rect.Height / 2)))
                Case "TR"
                    RectInfo(current).CentreOfDefect = (New Point(Pwidth - PointInMM.X - (RectInfo(current).Rect.Width / 2), PointInMM.Y + (RectInfo(current).Rect.Height / 2)))
                Case "TL"
                    RectInfo(current).CentreOfDefect = (New Point(PointInMM.X + (RectInfo(current).Rect.Width / 2), PointInMM.Y + (RectInfo(current).Rect.Height / 2)))
                Case "BL"
                    RectInfo(current).CentreOfDefect = (New Point(PointInMM.X + (RectInfo(current).Rect.Width / 2), Plen - PointInMM.Y - (RectInfo(current).Rect.Height / 2)))
            End Select
            current += 1
        Next
        ' Only when Draw is set, copies of the finished bitmap go to the main form's PictureBox3
        ' as both image and background, and the control is repainted at once.
        If Draw Then
            Forms.FormParent.PictureBox3.Image = BackBufferDrawPlate.Clone
            Forms.FormParent.PictureBox3.BackgroundImage = BackBufferDrawPlate.Clone
            Forms.FormParent.PictureBox3.Update()
        End If
        SinglePlateStruct.PlateCoor = PlateCoor
        Return RectInfo
    End Function
    ''' <summary>
    ''' Fills a blob's count, sum, maximum and average of loss, its TopOrBottom sum and average, and
    ''' an area figure. It scans every track cell of SinglePlate and, for plates only, every
    ''' transverse cell. A cell counts when its rectangle lies inside the blob's pixel rectangle.
    ''' TopOrBottom values are read from TankData at the same track and cell indices, so
    ''' SinglePlate's cell arrays must line up index for index with the stored tank arrays.
    ''' </summary>
    Public Sub GetBlobStats(ByRef Blob As DataStruct.RectangleInformation, ByVal SinglePlate As SinglePlateStruct.SinglePlate, ByVal IsAnnular As Boolean)
        Dim TotalDefects As Integer
        Dim Rect As RectangleF = Blob.Rect
        Dim DefectArea As Single
        ' Any exception in the scan ends it silently, leaving Blob with whatever totals were
        ' gathered up to that point.
        Try
            Blob.NumberOfDefectPixels = 0
            Blob.Sum = 0
            Dim KeepTrackOfArea As Integer = 0
            For I As Integer = 0 To SinglePlate.Track.Length - 1
                Try
                    TotalDefects = SinglePlate.Track(I).Defects.Length - 1
                Catch
                End Try
                For J As Integer = 0 To TotalDefects
                    ' Containment allows a 1 pixel overhang on each side. With a blob from Left 40
                    ' to Right 60, a cell from 39 to 61 still counts (39 + 1 >= 40 and 61 - 1 <=
                    ' 60), but a cell starting at 38 does not.
                    If SinglePlate.Track(I).Defects(J).Rect.Left + 1 >= Rect.Left AndAlso SinglePlate.Track(I).Defects(J).Rect.Right - 1 <= Rect.Right AndAlso SinglePlate.Track(I).Defects(J).Rect.Top + 1 >= Rect.Top AndAlso SinglePlate.Track(I).Defects(J).Rect.Bottom - 1 <= Rect.Bottom Then
                        ' Only the first matching cell's size is recorded. AreaofDefectPixels is
                        ' that size times the count, so it is exact only when every cell has the
                        ' same size: a first cell of 2 by 2 with 15 matches gives 60.
                        If KeepTrackOfArea = 0 Then
                            DefectArea = SinglePlate.Track(I).Defects(J).Rect.Width * SinglePlate.Track(I).Defects(J).Rect.Height
                            KeepTrackOfArea += 1
                        End If
                        Blob.Sum += SinglePlate.Track(I).Defects(J).Loss
                        Blob.NumberOfDefectPixels += 1

                        ' For annulars, the TopOrBottom value comes from the annular selected in
                        ' Common.CommonAtt.AnnularIndex, because this method takes no annular
                        ' number.
                        If IsAnnular Then
                            Blob.TopSurfaceSum += TankData.Annular_tracks.Annular(Common.CommonAtt.AnnularIndex).Annular_track(I).DefectArr(J).TopOrBottom 'This is for Topsurface defects
                        Else
                            Blob.TopSurfaceSum += TankData.Tank.Row(SinglePlate.Row - 1).Plates(SinglePlate.Plate - 1).Track(I).DefectArr(J).TopOrBottom 'This is for Topsurface defects
                        End If
                        If SinglePlate.Track(I).Defects(J).Loss > Blob.Max Then Blob.Max = SinglePlate.Track(I).Defects(J).Loss
                    End If
                Next
            Next
            ' Transverse cells exist only on plates, so annular blobs are built from track cells
            ' alone.
            If IsAnnular = False Then
                For I As Integer = 0 To SinglePlate.Trans.Length - 1
                    Try
                        TotalDefects = SinglePlate.Trans(I).Defects.Length - 1
                    Catch
                    End Try
                    For J As Integer = 0 To TotalDefects
                        If SinglePlate.Trans(I).Defects(J).Rect.Left + 1 >= Rect.Left AndAlso SinglePlate.Trans(I).Defects(J).Rect.Right - 1 <= Rect.Right AndAlso SinglePlate.Trans(I).Defects(J).Rect.Top + 1 >= Rect.Top AndAlso SinglePlate.Trans(I).Defects(J).Rect.Bottom - 1 <= Rect.Bottom Then
                            If KeepTrackOfArea = 0 Then
                                DefectArea = SinglePlate.Trans(I).Defects(J).Rect.Width * SinglePlate.Trans(I).Defects(J).Rect.Height
                                KeepTrackOfArea += 1
                            End If
                            Blob.Sum += SinglePlate.Trans(I).Defects(J).Loss
                            Blob.NumberOfDefectPixels += 1
                            If IsAnnular = False Then
                                Blob.TopSurfaceSum += TankData.Tank.Row(SinglePlate.Row - 1).Plates(SinglePlate.Plate - 1).Transverse(I).DefectArr(J).TopOrBottom 'This is for Topsurface defects
                            End If
                            If SinglePlate.Trans(I).Defects(J).Loss > Blob.Max Then Blob.Max = SinglePlate.Trans(I).Defects(J).Loss
                        End If
                    Next
                Next
            End If

            ' Both averages divide by the count of matched cells. Three cells with TopOrBottom 0,
            ' 0 and 150 give a TopSurfaceAverage of 50, which CreateList reports as "Both".
            Blob.Average = Blob.Sum / (Blob.NumberOfDefectPixels)
            Blob.TopSurfaceAverage = Blob.TopSurfaceSum / (Blob.NumberOfDefectPixels)
            Blob.AreaofDefectPixels = DefectArea * Blob.NumberOfDefectPixels
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Annular counterpart of GetDefectBlobs_Plate. It forces the annular view to scale 0.8 and
    ''' origin 0 so the rendering is repeatable, then detects blobs and converts them to millimetres
    ''' measured from the annular's inner edge and bottom. Unlike
    ''' GetDefectBlob_Images_Single_Annular, it does not put the scale or origin back, so they stay
    ''' changed after the call. Any exception is swallowed and whatever RectInfo holds at that
    ''' moment is returned.
    ''' </summary>
    Public Function GetDefectBlobs_Annular(ByVal AnnularIndex As Integer, ByVal Draw As Boolean) As DataStruct.RectangleInformation()
        ' Starts as two default entries. If anything throws before the ReDim below, the caller
        ' receives these two empty rectangles rather than Nothing.
        Dim RectInfo(1) As DataStruct.RectangleInformation
        Try

            Picturebox_GenerateBlobs = New PictureBox
            Picturebox_GenerateBlobs.Width = PictureBoxWidth
            Picturebox_GenerateBlobs.Height = PictureBoxHeight

            AnnularStruct.AnnPlate.PlateViewScale = 0.8
            Common.CommonAtt.AnnularViewX = 0
            Common.CommonAtt.AnnularViewY = 0
            Dim DA As New DrawAnnulars
            ' Draws the annular into the off-screen picture box so that AnnularStruct.AnnPlate's
            ' inner edges and bottom, read later by Convert_ScreenRect_To_MM_Annular, describe
            ' this 0.8 scale rendering.
            DA.DrawAnnular(Picturebox_GenerateBlobs, AnnularStruct.AnnPlate.PlateViewScale, AnnularIndex, False, True)
            BackBufferDrawPlate = New Bitmap(Picturebox_GenerateBlobs.Width, Picturebox_GenerateBlobs.Height)
            g = Graphics.FromImage(BackBufferDrawPlate)
            g.Clear(Color.Black)
            DA.DrawDefects(AnnularIndex, g, ColourClass.DefectDrawingColour.White)

            ' When Draw is set, the bare defect bitmap is shown before detection, and the loop
            ' below shows it again after each red outline, so every blob repaints PictureBox3 with
            ' two fresh copies.
            If Draw Then
                Forms.FormParent.PictureBox3.Image = BackBufferDrawPlate.Clone
                Forms.FormParent.PictureBox3.BackgroundImage = BackBufferDrawPlate.Clone
                Forms.FormParent.PictureBox3.Update()
            End If

            BDI = New MilaBex.SignalProcessing.BlobDetection_Image
            DefectBlobs = BDI.GetRectangles(BackBufferDrawPlate)
            ' Replaces the two placeholder entries with one entry per blob, or an empty array when
            ' none are found.
            ReDim RectInfo(DefectBlobs.Length - 1)
            Dim current As Integer = 0
            For Each Defect As Rectangle In DefectBlobs
                If Draw Then
                    g.DrawRectangle(Pens.Red, Defect)
                    Forms.FormParent.PictureBox3.Image = BackBufferDrawPlate.Clone
                    Forms.FormParent.PictureBox3.BackgroundImage = BackBufferDrawPlate.Clone
                    Forms.FormParent.PictureBox3.Update()

                End If

                RectInfo(current).Rect = Defect
                ' Statistics are taken in pixel space from the track cells held in
                ' SinglePlateStruct.PlateCoor, with IsAnnular set so that transverse cells are
                ' skipped.
                GetBlobStats(RectInfo(current), SinglePlateStruct.PlateCoor, True)
                Dim PointInMM As PointF = Convert_ScreenRect_To_MM_Annular(New PointF(Defect.X, Defect.Y), AnnularIndex, AnnularStruct.AnnPlate)
                RectInfo(current).Rect.X = PointInMM.X 'Setting the dimensions of thd defect rectangles
                RectInfo(current).Rect.Y = PointInMM.Y 'Setting the dimensions of thd defect rectangles
                ' Divides by the forced 0.8 scale, so a blob 16 pixels wide is 20 mm wide.
                RectInfo(current).Rect.Width = Defect.Width / AnnularStruct.AnnPlate.PlateViewScale
                RectInfo(current).Rect.Height = Defect.Height / AnnularStruct.AnnPlate.PlateViewScale

                ' For StartCorner 2 and 3, the centre lies half the width right of the corner and
                ' half the height below it, because Y is measured upward from the bottom. A corner
                ' at (40, 300) with size 20 by 10 gives (50, 295). Other StartCorner values leave
                ' CentreOfDefect at its default.
                Select Case TankData.Annular_tracks.Annular(AnnularIndex).StartCorner
                    Case 2
                        RectInfo(current).CentreOfDefect = (New Point(PointInMM.X + (RectInfo(current).Rect.Width / 2), PointInMM.Y - (RectInfo(current).Rect.Height / 2)))
                    Case 3
                        RectInfo(current).CentreOfDefect = (New Point(PointInMM.X + (RectInfo(current).Rect.Width / 2), PointInMM.Y - (RectInfo(current).Rect.Height / 2)))
                End Select

                current += 1
            Next
        Catch ex As Exception
        End Try

        Return RectInfo
    End Function
    ''' <summary>
    ''' Runs detection over the whole tank, but only when the FM3D machine type is selected;
    ''' otherwise it does nothing. It stores each plate's and each annular's rectangles in TankData.
    ''' With OnlyNonFilledPlates, any plate or annular that already holds rectangles is skipped, so
    ''' earlier results and manual edits survive.
    ''' </summary>
    Public Sub GetDefectBlobs_All_Plates_and_Annulars(ByVal OnlyNonFilledPlates As Boolean)
        If Common.CommonAtt.MachineUsed = Common.MachineType.FM3D Then
            Dim RectCollection() As DataStruct.RectangleInformation
            For RowIndex As Integer = 0 To TankData.Tank.Row.Length - 1
                For PlateIndex As Integer = 0 To TankData.Tank.Row(RowIndex).Plates.Length - 1
                    If OnlyNonFilledPlates Then
                        Try
                            ' A plate whose DefectRectangles is still Nothing throws on Length.
                            ' The empty Catch then falls through, so a plate that was never
                            ' processed is detected like one with an empty array.
                            If TankData.Tank.Row(RowIndex).Plates(PlateIndex).DefectRectangles.Length <> 0 Then
                                Continue For
                            End If
                        Catch ex As Exception
                        End Try
                    End If

                    'This Sub will help to search all plates for defects
                    RectCollection = GetDefectBlobs_Plate(RowIndex, PlateIndex, False)

                    ' Not Nothing for a completed detection, since GetDefectBlobs_Plate returns an
                    ' empty array when it finds no blobs.
                    If RectCollection IsNot Nothing Then
                        TankData.Tank.Row(RowIndex).Plates(PlateIndex).DefectRectangles = RectCollection
                    End If
                Next
            Next
            ' Same pass for the annulars. Here the result is stored without a Nothing check,
            ' because GetDefectBlobs_Annular returns an array in every case.
            For AnnularIndex As Integer = 0 To TankData.Annular_tracks.Annular.Length - 1
                If OnlyNonFilledPlates Then
                    Try
                        If TankData.Annular_tracks.Annular(AnnularIndex).DefectRectangles.Length <> 0 Then
                            Continue For
                        End If
                    Catch ex As Exception
                    End Try
                End If
                RectCollection = GetDefectBlobs_Annular(AnnularIndex, False)
                TankData.Annular_tracks.Annular(AnnularIndex).DefectRectangles = RectCollection
            Next
        End If
    End Sub

    ''' <summary>
    ''' Detects one plate and replaces its stored rectangles. RowIndex and PlateIndex are 0-based
    ''' array positions. Any failure leaves the stored rectangles as they were.
    ''' </summary>
    Public Sub GetDefectBlobs_Single_Plate(ByVal RowIndex As Integer, ByVal PlateIndex As Integer)
        Try
            'This Sub will help to search a single plate for defects
            Dim RectCollection() As DataStruct.RectangleInformation = GetDefectBlobs_Plate(RowIndex, PlateIndex, False)

            Dim Row As Integer = SinglePlateStruct.PlateCoor.Row
            Dim Plate As Integer = SinglePlateStruct.PlateCoor.Plate
            If Row = 0 Then Row = 1
            'Note that the RowIndex and the PlateIndex is not the same as the row and plate numbers
            TankData.Tank.Row(RowIndex).Plates(PlateIndex).DefectRectangles = RectCollection

        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Detects one annular and stores the result. Detection runs before the array check below.
    ''' </summary>
    Public Sub GetDefectBlobs_Single_Annular(ByVal AnnularIndex As Integer)
        Dim RectCollection() As DataStruct.RectangleInformation = GetDefectBlobs_Annular(AnnularIndex, False)
        ' When AnnularIndex is past the end, ReDim Preserve extends the array so the slot exists.
        ' Annulars already present keep their data, and any slots added in between hold default
        ' values.
        If AnnularIndex >= TankData.Annular_tracks.Annular.Length Then
            ReDim Preserve TankData.Annular_tracks.Annular(AnnularIndex)
        End If
        TankData.Annular_tracks.Annular(AnnularIndex).DefectRectangles = RectCollection
    End Sub
    ''' <summary>
    ''' Returns one bitmap per detected blob, cut from a coloured rendering of the plate, followed
    ''' by thumbnails of the plate's polygon defects. Detection repeats GetDefectBlobs_Plate's
    ''' steps, so the blobs come out in the same order as the stored DefectRectangles. CreateList
    ''' relies on that to pair entry X with rectangle X. Polygon data are read from the plate named
    ''' in SinglePlateStruct.PlateCoor, not from RowIndex and PlateIndex, so both must refer to the
    ''' same plate.
    ''' </summary>
    Public Function GetDefectBlob_Images_Single_Plate(ByVal RowIndex As Integer, ByVal PlateIndex As Integer) As Bitmap()
        Dim PlateCoor As SinglePlateStruct.SinglePlate = SinglePlateStruct.PlateCoor
        SinglePlateStruct.PlateCoor.VertScroll = 0 'Need to eleminate this to get the correct blobs
        SinglePlateStruct.PlateCoor.HorScroll = 0
        SinglePlateStruct.PlateCoor.PreviousVScrollBarValue = 0
        SinglePlateStruct.PlateCoor.PreviousHScrollBarValue = 0

        Picturebox_GenerateBlobs = New PictureBox
        Picturebox_GenerateBlobs.Width = PictureBoxWidth
        Picturebox_GenerateBlobs.Height = PictureBoxHeight
        Dim SinglePlate As SinglePlateStruct.SinglePlate = dp.GenerateSinglePlate(RowIndex + 1, PlateIndex + 1, Picturebox_GenerateBlobs, 10, False, False)
        BackBufferDrawPlate = New Bitmap(Picturebox_GenerateBlobs.Width, Picturebox_GenerateBlobs.Height)
        g = Graphics.FromImage(BackBufferDrawPlate)
        g.Clear(Color.Black)
        ' As in GetDefectBlobs_Plate, so these blobs are the same ones.
        g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias

        dp.DefectDrawing(SinglePlate, g, RowIndex, PlateIndex, ColourClass.DefectDrawingColour.White, Common.CommonAtt.ShowBloatedDefects)
        BDI = New MilaBex.SignalProcessing.BlobDetection_Image
        DefectBlobs = BDI.GetRectangles(BackBufferDrawPlate)
        ' Once the blobs are known, the same bitmap is cleared to white and redrawn in colour;
        ' only this coloured version is used for the cut-outs below.
        g.Clear(Color.White)

        dp.DefectDrawing(SinglePlate, g, RowIndex, PlateIndex, ColourClass.DefectDrawingColour.Colour, Common.CommonAtt.ShowBloatedDefects)
        Dim RectInfo(DefectBlobs.Length - 1) As DataStruct.RectangleInformation
        Dim ImageDefectPatch As Bitmap
        Dim CurrentDefect As Rectangle
        Dim current As Integer = 0
        Dim NumberOfPolygons As Integer = 0
        Try
            ' NumberOfPolygons ends as the last index of the first DefectPoly entry's polygon
            ' array, not the count. A Nothing or empty DefectPoly throws, is caught, and leaves it
            ' at 0.
            If TankData.Tank.Row(SinglePlateStruct.PlateCoor.Row - 1).Plates(SinglePlateStruct.PlateCoor.Plate - 1).DefectPoly Is Nothing = False Then
                NumberOfPolygons = TankData.Tank.Row(SinglePlateStruct.PlateCoor.Row - 1).Plates(SinglePlateStruct.PlateCoor.Plate - 1).DefectPoly(0).Poly.Length - 1
            End If
        Catch ex As Exception
        End Try
        ' Sized for every blob plus every polygon. With 5 blobs and 3 polygons, NumberOfPolygons
        ' is 2 and the upper bound 7, giving 8 slots: 0 to 4 for blobs and 5 to 7 for polygons.
        ' With no polygons there is one spare slot left as Nothing.
        Dim BitmapArr(DefectBlobs.Length + NumberOfPolygons) As Bitmap
        For Each CurrentDefect In DefectBlobs
            ImageDefectPatch = New Bitmap(CurrentDefect.Width, CurrentDefect.Height)
            g_singleDefect = Graphics.FromImage(ImageDefectPatch)
            ' The destination is the blob's size at (0, 0), so the source rectangle is copied
            ' pixel for pixel into the top-left of the patch.
            Dim DestRect As New Rectangle(CurrentDefect.Location, CurrentDefect.Size)
            DestRect.X = 0
            DestRect.Y = 0
            g_singleDefect.DrawImage(BackBufferDrawPlate, DestRect, CurrentDefect, GraphicsUnit.Pixel)
            BitmapArr(current) = ImageDefectPatch.Clone
            current += 1
        Next
        If NumberOfPolygons > 0 Then

            For loopP As Integer = 0 To NumberOfPolygons
                Dim Polygon As DataStruct.Polygon = TankData.Tank.Row(SinglePlateStruct.PlateCoor.Row - 1).Plates(SinglePlateStruct.PlateCoor.Plate - 1).DefectPoly(0).Poly(loopP)
                ' The plate's reference code, such as "TL", becomes "Top Left", which
                ' DrawPolygonNormalised matches to choose a flip.
                Dim SurfaceSide As String = ConvertPlateReferenceToString(TankData.Tank.Row(SinglePlateStruct.PlateCoor.Row - 1).Plates(SinglePlateStruct.PlateCoor.Plate - 1).TankDatum)
                If Polygon.Poly Is Nothing = False Then
                    ' DrawPolygonNormalised makes the thumbnail 100 pixels high, and both sides
                    ' are then scaled by 30/100. A polygon twice as wide as it is tall gives 200
                    ' by 100, then 60 by 30.
                    Dim AreaOfPoly As Integer = 100
                    Dim heightPoly As Integer = 30
                    Dim PolySizeDecrease As Double = heightPoly / AreaOfPoly
                    Dim TempBitmap As Bitmap = DrawPolygonNormalised(Polygon, AreaOfPoly, SurfaceSide)
                    BitmapArr(current) = New Bitmap(TempBitmap, New Size(TempBitmap.Width * PolySizeDecrease, heightPoly))
                    current += 1
                End If
            Next
        End If

        ' Puts back the scroll values zeroed at the start.
        SinglePlateStruct.PlateCoor = PlateCoor
        Return BitmapArr
    End Function
    ''' <summary>
    ''' Annular counterpart of GetDefectBlob_Images_Single_Plate. It saves the annular view scale
    ''' and origin, forces scale 0.8 and origin 0 for a repeatable render, and restores them once
    ''' rendering is finished. Blob cut-outs come first, then thumbnails of the annular's polygons
    ''' whose loss is within the list thresholds. Polygons are read for
    ''' Common.CommonAtt.AnnularIndex, not for the AnnularIndex argument.
    ''' </summary>
    Public Function GetDefectBlob_Images_Single_Annular(ByVal AnnularIndex As Integer) As Bitmap()

        'Save current values
        Dim PlateCoor As SinglePlateStruct.SinglePlate = SinglePlateStruct.PlateCoor
        Dim PVScale As Double = AnnularStruct.AnnPlate.PlateViewScale
        Dim AnnularViewX As Double = Common.CommonAtt.AnnularViewX
        Dim AnnularViewY As Double = Common.CommonAtt.AnnularViewY
        Dim AnnularScale As Double = Common.CommonAtt.AnnularScale

        SinglePlateStruct.PlateCoor.VertScroll = 0 'Need to eleminate this to get the correct blobs
        SinglePlateStruct.PlateCoor.HorScroll = 0
        SinglePlateStruct.PlateCoor.PreviousVScrollBarValue = 0
        SinglePlateStruct.PlateCoor.PreviousHScrollBarValue = 0


        Picturebox_GenerateBlobs = New PictureBox
        Picturebox_GenerateBlobs.Width = PictureBoxWidth
        Picturebox_GenerateBlobs.Height = PictureBoxHeight



        ' Same scale and origin as GetDefectBlobs_Annular, so the blobs found here match the
        ' stored annular rectangles.
        AnnularStruct.AnnPlate.PlateViewScale = 0.8

        Common.CommonAtt.AnnularViewX = 0
        Common.CommonAtt.AnnularViewY = 0
        Dim DA As New DrawAnnulars
        DA.DrawAnnular(Picturebox_GenerateBlobs, AnnularStruct.AnnPlate.PlateViewScale, AnnularIndex, False, True)
        BackBufferDrawPlate = New Bitmap(Picturebox_GenerateBlobs.Width, Picturebox_GenerateBlobs.Height)
        g = Graphics.FromImage(BackBufferDrawPlate)
        g.Clear(Color.Black)
        DA.DrawDefects(AnnularIndex, g, ColourClass.DefectDrawingColour.White)

        BDI = New MilaBex.SignalProcessing.BlobDetection_Image
        DefectBlobs = BDI.GetRectangles(BackBufferDrawPlate)
        g.Clear(Color.White)
        DA.DrawDefects(AnnularIndex, g, ColourClass.DefectDrawingColour.Colour)
        Dim ImageDefectPatch As Bitmap
        Dim CurrentDefect As Rectangle
        Dim current As Integer = 0
        Dim NumberOfPolygons As Integer

        ' The view state can be restored here because the cropping below reads only the finished
        ' bitmap, not the view settings.
        Common.CommonAtt.AnnularScale = AnnularScale
        AnnularStruct.AnnPlate.PlateViewScale = PVScale

        Common.CommonAtt.AnnularViewX = AnnularViewX
        Common.CommonAtt.AnnularViewY = AnnularViewY

        ' One spare slot beyond the blobs. It is grown below only if the annular has polygons.
        Dim BitmapArr(DefectBlobs.Length) As Bitmap
        For Each CurrentDefect In DefectBlobs
            ImageDefectPatch = New Bitmap(CurrentDefect.Width, CurrentDefect.Height)
            g_singleDefect = Graphics.FromImage(ImageDefectPatch)
            Dim DestRect As New Rectangle(CurrentDefect.Location, CurrentDefect.Size)
            DestRect.X = 0
            DestRect.Y = 0
            g_singleDefect.DrawImage(BackBufferDrawPlate, DestRect, CurrentDefect, GraphicsUnit.Pixel)
            BitmapArr(current) = ImageDefectPatch.Clone
            current += 1
        Next
        NumberOfPolygons = 0
        Try
            ' Any failure while making polygon thumbnails is swallowed, so the blob images are
            ' still returned.
            If TankData.Tank.Annular.r(Common.CommonAtt.AnnularIndex).Poly Is Nothing = False Then
                NumberOfPolygons = TankData.Tank.Annular.r(Common.CommonAtt.AnnularIndex).Poly.Length - 1
                ' Grows to the number of blobs plus the number of polygons. With 4 blobs and 3
                ' polygons the upper bound is 6, giving 7 slots, and the blob images at 0 to 3 are
                ' kept.
                ReDim Preserve BitmapArr(DefectBlobs.Length + NumberOfPolygons)
                For loopP As Integer = 0 To NumberOfPolygons
                    Dim PolyLoss As Integer = TankData.Tank.Annular.r(Common.CommonAtt.AnnularIndex).Poly(loopP).Loss
                    ' A polygon whose loss lies outside the thresholds gets no image. Later
                    ' thumbnails move down by one, and the unused slots at the end stay Nothing.
                    If PolyLoss < Common.CommonAtt.MinLossThreshold Or PolyLoss > Common.CommonAtt.MaxLossThreshold Then Continue For
                    Dim Polygon As DataStruct.Polygon = TankData.Tank.Annular.r(Common.CommonAtt.AnnularIndex).Poly(loopP)
                    Dim SurfaceSide As String = TankData.Annular_tracks.Annular(Common.CommonAtt.AnnularIndex).StartCorner
                    If Polygon.Poly Is Nothing = False Then
                        Dim AreaOfPoly As Integer = 100
                        Dim heightPoly As Integer = 30
                        Dim PolySizeDecrease As Double = heightPoly / AreaOfPoly
                        Dim TempBitmap As Bitmap = DrawPolygonNormalised(Polygon, AreaOfPoly, SurfaceSide)
                        BitmapArr(current) = New Bitmap(TempBitmap, New Size(TempBitmap.Width * PolySizeDecrease, heightPoly))
                        current += 1
                    End If
                Next
            End If
        Catch ex As Exception
        End Try
        SinglePlateStruct.PlateCoor = PlateCoor
        Return BitmapArr

    End Function

#End Region

#Region "Public subs and functions to be used by other classes for various. Functions are mainly conversions and adjustments"

    ''' <summary>
    ''' Converts a point on the rendered plate to millimetres from the plate's drawn top-left
    ''' corner, rounded to 2 decimals: (e.X - PlateDimens.Left) / Scale. With Left 50, Scale 0.5 and
    ''' e.X 250, X is 400 mm.
    ''' </summary>
    Public Function Convert_ScreenRect_To_MM(ByVal e As PointF, ByVal Plate As SinglePlateStruct.SinglePlate) As PointF
        Dim Singleplate As New SinglePlateStruct
        Dim DefectPoint As New PointF
        DefectPoint.X = Math.Round((e.X / Plate.Scale - Plate.PlateDimens.Left / Plate.Scale), 2)
        DefectPoint.Y = Math.Round((e.Y / Plate.Scale - Plate.PlateDimens.Top / Plate.Scale), 2)
        Return DefectPoint
    End Function
    ''' <summary>
    ''' Converts a point on the rendered annular to millimetres, using the annular's scale and
    ''' edges. X is measured from the inner left edge for StartCorner 2 and from the inner right
    ''' edge for 3; any other StartCorner leaves X at 0. Y is measured upward from the annular's
    ''' bottom.
    ''' </summary>
    Public Function Convert_ScreenRect_To_MM_Annular(ByVal e As PointF, ByVal AnnularNumber As Integer, ByVal Annular As AnnularStruct.Annular) As PointF
        Dim Singleplate As New SinglePlateStruct
        Dim DefectPoint As New PointF

        Dim Scale As Object = Annular.PlateViewScale
        Dim ScaledWidth As Integer = (Annular.innerRight - Annular.innerLeft) / Scale
        Select Case TankData.Annular_tracks.Annular(AnnularNumber).StartCorner
            Case 2
                ' With innerLeft 100, e.X 340 and scale 0.8, X = 340 / 0.8 - 100 / 0.8 = 300 mm.
                DefectPoint.X = Math.Round((e.X / Scale - Annular.innerLeft / Scale), 2)
            Case 3
                DefectPoint.X = Math.Round((AnnularStruct.AnnPlate.innerRight / Scale - e.X / Scale), 2)
        End Select



        ' The sign is flipped so that Y grows upward. With bottom 1600, e.Y 1200 and scale 0.8, Y
        ' = -(1500 - 2000) = 500 mm.
        DefectPoint.Y = -Math.Round((e.Y / Scale - Annular.bottom / Scale), 2)
        Return DefectPoint
    End Function
    ''' <summary>
    ''' Turns the drag start and end points of a drawn rectangle into its Rect, on the plate named
    ''' by SinglePlateStruct.PlateCoor. Either corner may be the start. Returns False when the
    ''' rectangle has no width or no height, and True once Rect is set and StartPt and EndPt are
    ''' cleared.
    ''' </summary>
    Public Function FinalizeDimensions(ByVal CurrentPatch As Integer) As Boolean
        Dim Singleplate As New SinglePlateStruct
        Dim DefectPoint As New PointF

        Dim StartPt As PointF = TankData.Tank.Row(SinglePlateStruct.PlateCoor.Row - 1).Plates(SinglePlateStruct.PlateCoor.Plate - 1).DefectRectangles(CurrentPatch).StartPt
        Dim EndPt As PointF = TankData.Tank.Row(SinglePlateStruct.PlateCoor.Row - 1).Plates(SinglePlateStruct.PlateCoor.Plate - 1).DefectRectangles(CurrentPatch).EndPt
        Dim UpperCorner As PointF
        Dim DownerCorner As PointF
        ' Orders each axis separately. Start (30, 80) and end (10, 20) give upper corner (10, 20)
        ' and lower corner (30, 80), so Rect becomes X 10, Y 20, width 20, height 60.
        If StartPt.X <= EndPt.X Then
            UpperCorner.X = StartPt.X
            DownerCorner.X = EndPt.X
        Else
            UpperCorner.X = EndPt.X
            DownerCorner.X = StartPt.X
        End If
        If StartPt.Y <= EndPt.Y Then
            UpperCorner.Y = StartPt.Y
            DownerCorner.Y = EndPt.Y
        Else
            UpperCorner.Y = EndPt.Y
            DownerCorner.Y = StartPt.Y
        End If
        Dim Status As Boolean
        ' Zero size on either axis, such as a click without a drag, makes the rectangle empty.
        If (DownerCorner.X - UpperCorner.X) <= 0 Or (DownerCorner.Y - UpperCorner.Y) <= 0 Then
            Try
                ' Removes the last element of the array, so CurrentPatch is discarded only when it
                ' is the last element. A failure to shrink is ignored, and False is still
                ' returned.
                ReDim Preserve TankData.Tank.Row(SinglePlateStruct.PlateCoor.Row - 1).Plates(SinglePlateStruct.PlateCoor.Plate - 1).DefectRectangles(TankData.Tank.Row(SinglePlateStruct.PlateCoor.Row - 1).Plates(SinglePlateStruct.PlateCoor.Plate - 1).DefectRectangles.Length - 2)
            Catch

            End Try
            Return False
        Else
            Status = True
        End If
        TankData.Tank.Row(SinglePlateStruct.PlateCoor.Row - 1).Plates(SinglePlateStruct.PlateCoor.Plate - 1).DefectRectangles(CurrentPatch).Rect.X = UpperCorner.X
        TankData.Tank.Row(SinglePlateStruct.PlateCoor.Row - 1).Plates(SinglePlateStruct.PlateCoor.Plate - 1).DefectRectangles(CurrentPatch).Rect.Y = UpperCorner.Y
        TankData.Tank.Row(SinglePlateStruct.PlateCoor.Row - 1).Plates(SinglePlateStruct.PlateCoor.Plate - 1).DefectRectangles(CurrentPatch).Rect.Width = (DownerCorner.X - UpperCorner.X)
        TankData.Tank.Row(SinglePlateStruct.PlateCoor.Row - 1).Plates(SinglePlateStruct.PlateCoor.Plate - 1).DefectRectangles(CurrentPatch).Rect.Height = (DownerCorner.Y - UpperCorner.Y)
        ' Clearing the drag points marks the rectangle as finished.
        TankData.Tank.Row(SinglePlateStruct.PlateCoor.Row - 1).Plates(SinglePlateStruct.PlateCoor.Plate - 1).DefectRectangles(CurrentPatch).StartPt = Nothing
        TankData.Tank.Row(SinglePlateStruct.PlateCoor.Row - 1).Plates(SinglePlateStruct.PlateCoor.Plate - 1).DefectRectangles(CurrentPatch).EndPt = Nothing
        Return Status
    End Function


    ''' <summary>
    ''' Returns the first stored rectangle on the plate whose rotated, scaled outline contains the
    ''' mouse position, or Nothing when none does or on any error. When outlines overlap, the lower
    ''' index wins. It builds each outline with the same matrix that DrawDefectLocations_Plate uses,
    ''' so hit-testing matches what is drawn.
    ''' </summary>
    Public Function MouseOverBlob(ByVal e As System.Windows.Forms.MouseEventArgs, ByVal PlateCoor As SinglePlateStruct.SinglePlate) As DataStruct.RectangleInformation
        Try
            If TankData.Tank.Row(PlateCoor.Row - 1).Plates(PlateCoor.Plate - 1).DefectRectangles Is Nothing Then Return Nothing

            Dim TotalDefects As Integer = TankData.Tank.Row(PlateCoor.Row - 1).Plates(PlateCoor.Plate - 1).DefectRectangles.Length - 1
            Dim PatchRect As Rectangle
            ' The maximum shown for the current defect is cleared before searching, even when no
            ' rectangle is hit.
            Common.CommonAtt.CurrentDefectInformation.Max = 0
            For X As Integer = 0 To TotalDefects
                GetRectangleGraphcisBlob(PatchRect, Matrix_MouseOver, PlateCoor, PlateCoor.Row - 1, PlateCoor.Plate - 1, X)
                Dim MouseOverPatch As New Drawing2D.GraphicsPath()
                MouseOverPatch.AddRectangle(PatchRect)
                MouseOverPatch.Transform(Matrix_MouseOver)

                ' IsVisible tests the transformed path in the same device coordinates the mouse
                ' event reports.
                If MouseOverPatch.IsVisible(e.X, e.Y) Then
                    Return TankData.Tank.Row(PlateCoor.Row - 1).Plates(PlateCoor.Plate - 1).DefectRectangles(X)
                End If
            Next
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Annular version of MouseOverBlob. It returns the first annular rectangle whose transformed
    ''' outline contains the mouse position. An annular number beyond the array, a Nothing rectangle
    ''' array, or any error gives Nothing.
    ''' </summary>
    Public Function MouseOverBlob(ByVal e As System.Windows.Forms.MouseEventArgs, ByVal PlateCoor As SinglePlateStruct.SinglePlate, ByVal AnnularNumber As Integer) As DataStruct.RectangleInformation
        Try
            If AnnularNumber >= TankData.Annular_tracks.Annular.Length Then Return Nothing

            If TankData.Annular_tracks.Annular(AnnularNumber).DefectRectangles Is Nothing Then Return Nothing

            Dim PatchRect As Rectangle

            gp_MouseOver = New Drawing2D.GraphicsPath()
            Matrix_MouseOver = New Drawing2D.Matrix()
            ' GetRectangleGraphcisBlob_Annular reads its scale from PlateCoor, so the shared
            ' PlateCoor.Scale is set to the annular view scale; it stays at that value after the
            ' call.
            SinglePlateStruct.PlateCoor.Scale = AnnularStruct.AnnPlate.PlateViewScale

            For X As Integer = 0 To TankData.Annular_tracks.Annular(AnnularNumber).DefectRectangles.Length - 1
                ' Reset for each rectangle, because GetRectangleGraphcisBlob_Annular only adds
                ' translation and rotation to the matrix it is given.
                Matrix_MouseOver.Reset()
                GetRectangleGraphcisBlob_Annular(PatchRect, Matrix_MouseOver, SinglePlateStruct.PlateCoor, AnnularNumber, X)

                gp_MouseOver.Reset()
                gp_MouseOver.AddRectangle(PatchRect)

                gp_MouseOver.Transform(Matrix_MouseOver)

                If gp_MouseOver.IsVisible(e.X, e.Y) Then
                    Return TankData.Annular_tracks.Annular(AnnularNumber).DefectRectangles(X)
                End If
            Next
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Highlights a plate's stored rectangles on the given Graphics. Unless DrawOnlySelected is
    ''' set, every rectangle with a non-zero size is highlighted, and then the rectangle at
    ''' CurrentDefectID is highlighted again on top. Each rectangle gets its own transform from
    ''' GetRectangleGraphcisBlob, applied to g and reset afterwards.
    ''' </summary>
    Public Sub DrawDefectLocations_Plate(ByVal g As Graphics, ByVal PlateCoor As SinglePlateStruct.SinglePlate, ByVal RowIndex As Integer, ByVal PlateIndex As Integer, ByVal ShowNumber As Boolean, ByVal Printing As Boolean, ByVal CurrentDefectID As Integer, ByVal DrawOnlySelected As Boolean)

        Try

            If TankData.Tank.Row Is Nothing Then Exit Sub
            If TankData.Tank.Row(RowIndex).Plates(PlateIndex).DefectRectangles Is Nothing Then Exit Sub
            Dim TotalDefects As Integer = TankData.Tank.Row(RowIndex).Plates(PlateIndex).DefectRectangles.Length - 1
            If TotalDefects = -1 Then Exit Sub
            Dim PatchRect As Rectangle
            Dim Matrix As New Drawing2D.Matrix
            Dim GraphicsData As New GraphicsData
            Dim UnValidatedBrush As New Drawing2D.HatchBrush(Common.CommonAtt.RefHatchStyle, Common.CommonAtt.RefColour, Color.White)
            Dim MyPen As New Pen(BorderColour, BorderWidth)
            'First, let's color the defect rectangles
            If DrawOnlySelected = False Then
                For I As Integer = 0 To TotalDefects
                    ' Only rectangles with both width and height 0 are skipped; a zero-width
                    ' rectangle with some height is still drawn.
                    If TankData.Tank.Row(RowIndex).Plates(PlateIndex).DefectRectangles(I).Rect.Width = 0 And TankData.Tank.Row(RowIndex).Plates(PlateIndex).DefectRectangles(I).Rect.Height = 0 Then Continue For
                    GetRectangleGraphcisBlob(PatchRect, Matrix, PlateCoor, RowIndex, PlateIndex, I)

                    g.Transform = Matrix
                    bru.Color = FillColour_Defects
                    DrawDefectHighlight(g, PatchRect)
                    g.ResetTransform()
                Next
            End If

            ' -1 means nothing is selected. An index beyond the last rectangle is ignored.
            If CurrentDefectID <> -1 AndAlso CurrentDefectID <= TotalDefects Then
                GetRectangleGraphcisBlob(PatchRect, Matrix, PlateCoor, RowIndex, PlateIndex, CurrentDefectID)

                g.Transform = Matrix
                bruSelected.Color = FillColour_SelectedDefects
                DrawDefectHighlight(g, PatchRect)
                g.ResetTransform()
            End If

        Catch ex As Exception
            ' Makes sure a failure part way through does not leave the caller's Graphics with a
            ' defect's transform.
            g.ResetTransform()
        End Try
    End Sub
    ''' <summary>
    ''' Builds the transform that places one stored plate rectangle on screen. PatchRect receives
    ''' the rectangle's size in pixels (millimetres times Scale), and its X and Y are left as the
    ''' caller passed them. Matrix first translates to the plate's drawn origin plus the rectangle's
    ''' scaled offset, then rotates by Rotaton degrees. It writes the instance fields Scale,
    ''' DrawRect, Rotation_pt and BlobUpperCorner as scratch values.
    ''' </summary>
    Private Sub GetRectangleGraphcisBlob(ByRef PatchRect As Rectangle, ByRef Matrix As Drawing2D.Matrix, ByRef PlateCoor As SinglePlateStruct.SinglePlate, ByVal RowIndex As Integer, ByVal PlateIndex As Integer, ByVal DefectRectangleIndex As Integer)
        'Get the graphics matrix for a single  because the transformation is more complex. it involves rotating on the
        'centre of the patch, then translating to the relative position on the plate. these operations are "prepended" to 
        'matrix
        Scale = PlateCoor.Scale
        DrawRect.Width = PlateCoor.PlateDimens.Width * Scale
        DrawRect.Height = PlateCoor.PlateDimens.Height * Scale
        DrawRect.X = PlateCoor.PlateDimens.X
        DrawRect.Y = PlateCoor.PlateDimens.Y
        ' The caller may pass a matrix that was already used, so it is cleared before the
        ' translation and rotation are added.
        Matrix.Reset()
        ' The pivot is the rectangle's scaled corner plus half of the plate's scaled size. With
        ' PlateDimens at (100, 50), size 400 by 1000, Scale 0.5 and a rectangle at (200, 300), the
        ' translation is (200, 200), DrawRect is 200 by 500, and the pivot is (300, 450).
        Rotation_pt.X = DrawRect.X + (TankData.Tank.Row(RowIndex).Plates(PlateIndex).DefectRectangles(DefectRectangleIndex).Rect.X * Scale) + (DrawRect.Width / 2)
        Rotation_pt.Y = DrawRect.Y + (TankData.Tank.Row(RowIndex).Plates(PlateIndex).DefectRectangles(DefectRectangleIndex).Rect.Y * Scale) + (DrawRect.Height / 2)
        BlobUpperCorner = PatchRect
        BlobUpperCorner.Width = DrawRect.Width / 100
        BlobUpperCorner.Height = DrawRect.Height / 100
        PatchRect.Width = TankData.Tank.Row(RowIndex).Plates(PlateIndex).DefectRectangles(DefectRectangleIndex).Rect.Width * Scale
        PatchRect.Height = TankData.Tank.Row(RowIndex).Plates(PlateIndex).DefectRectangles(DefectRectangleIndex).Rect.Height * Scale
        Matrix.Translate(DrawRect.X + (TankData.Tank.Row(RowIndex).Plates(PlateIndex).DefectRectangles(DefectRectangleIndex).Rect.X * Scale), DrawRect.Y + (TankData.Tank.Row(RowIndex).Plates(PlateIndex).DefectRectangles(DefectRectangleIndex).Rect.Y * Scale))
        ' Append applies the rotation after the translation, around a pivot given in screen
        ' coordinates.
        Matrix.RotateAt(TankData.Tank.Row(RowIndex).Plates(PlateIndex).DefectRectangles(DefectRectangleIndex).Rotaton, Rotation_pt, Drawing2D.MatrixOrder.Append)
    End Sub


    ''' <summary>
    ''' Builds the size and transform for one stored annular rectangle. The ByRef DrawRect receives
    ''' the size in pixels, using the scale held in PlateCoor. The matrix moves the rectangle's
    ''' local origin to the inner left edge (StartCorner 2 and any other value) or the inner right
    ''' edge (StartCorner 3), offset by the rectangle's scaled X, and up from the bottom by its
    ''' scaled Y. It then rotates about the rectangle's own centre. The matrix is not reset here, so
    ''' callers reset it first.
    ''' </summary>
    Private Sub GetRectangleGraphcisBlob_Annular(ByRef DrawRect As Rectangle, ByRef Matrix As Drawing2D.Matrix, ByRef PlateCoor As SinglePlateStruct.SinglePlate, ByVal AnnularNumber As Integer, ByVal DefectRectangleIndex As Integer)

        ' Size in pixels is millimetres times PlateCoor.Scale; at 0.8, a 25 by 10 mm rectangle is
        ' 20 by 8 pixels.
        DrawRect.Width = TankData.Annular_tracks.Annular(AnnularNumber).DefectRectangles(DefectRectangleIndex).Rect.Width * PlateCoor.Scale
        DrawRect.Height = TankData.Annular_tracks.Annular(AnnularNumber).DefectRectangles(DefectRectangleIndex).Rect.Height * PlateCoor.Scale

        Dim BlobUpperCorner As Rectangle = DrawRect

        BlobUpperCorner.X = BlobUpperCorner.X + 1
        BlobUpperCorner.Y = BlobUpperCorner.Y + 1
        If Common.CommonAtt.MeasureDefectRectanglesCentre Then
            BlobUpperCorner.Width = DrawRect.Width / 2000
            BlobUpperCorner.Height = DrawRect.Height / 2000
        Else
            BlobUpperCorner.Width = DrawRect.Width / 20
            BlobUpperCorner.Height = DrawRect.Height / 20
            If BlobUpperCorner.Width < 2 Or BlobUpperCorner.Width < 2 Then
                BlobUpperCorner.Width = DrawRect.Width / 10
                BlobUpperCorner.Height = DrawRect.Height / 10
            End If
        End If

        Dim rotationPoint As PointF
        Try

            Dim Radius2 As Integer = Convert.ToInt32(TankData.Annular_tracks.Annular(AnnularNumber).DefectRectangles(DefectRectangleIndex).Comment)
            Dim RadiiSize As Integer

            If TankData.Annular_tracks.Annular(AnnularNumber).DefectRectangles(DefectRectangleIndex).Rect.Width < TankData.Annular_tracks.Annular(AnnularNumber).DefectRectangles(DefectRectangleIndex).Rect.Height Then
                RadiiSize = TankData.Annular_tracks.Annular(AnnularNumber).DefectRectangles(DefectRectangleIndex).Rect.Width
            Else
                RadiiSize = TankData.Annular_tracks.Annular(AnnularNumber).DefectRectangles(DefectRectangleIndex).Rect.Height
            End If

            Dim CornerRadius As Integer = (Radius2 / 100) * (RadiiSize / 2)
        Catch ex As Exception
        End Try

        Try
            ' With innerLeft 100, bottom 1600, a rectangle at (50, 200) mm and scale 0.8, the
            ' translation is (140, 1440). For StartCorner 3 with innerRight 900 it is (860, 1440).
            Select Case TankData.Annular_tracks.Annular(AnnularNumber).StartCorner
                Case 2
                    Matrix.Translate(AnnularStruct.AnnPlate.innerLeft + (TankData.Annular_tracks.Annular(AnnularNumber).DefectRectangles(DefectRectangleIndex).Rect.X * PlateCoor.Scale), AnnularStruct.AnnPlate.bottom - (TankData.Annular_tracks.Annular(AnnularNumber).DefectRectangles(DefectRectangleIndex).Rect.Y * PlateCoor.Scale))
                Case 3
                    Matrix.Translate(AnnularStruct.AnnPlate.innerRight - (TankData.Annular_tracks.Annular(AnnularNumber).DefectRectangles(DefectRectangleIndex).Rect.X * PlateCoor.Scale), AnnularStruct.AnnPlate.bottom - (TankData.Annular_tracks.Annular(AnnularNumber).DefectRectangles(DefectRectangleIndex).Rect.Y * PlateCoor.Scale))
                Case Else
                    Matrix.Translate(AnnularStruct.AnnPlate.innerLeft + (TankData.Annular_tracks.Annular(AnnularNumber).DefectRectangles(DefectRectangleIndex).Rect.X * PlateCoor.Scale), AnnularStruct.AnnPlate.bottom - (TankData.Annular_tracks.Annular(AnnularNumber).DefectRectangles(DefectRectangleIndex).Rect.Y * PlateCoor.Scale))
            End Select
        Catch ex As Exception
            ' If reading StartCorner or the edges throws, this fallback also shifts by half the
            ' rectangle size: right by half the width and up by half the height.
            Matrix.Translate(AnnularStruct.AnnPlate.innerLeft + (TankData.Annular_tracks.Annular(AnnularNumber).DefectRectangles(DefectRectangleIndex).Rect.X * PlateCoor.Scale) + (DrawRect.Width / 2), AnnularStruct.AnnPlate.bottom - (TankData.Annular_tracks.Annular(AnnularNumber).DefectRectangles(DefectRectangleIndex).Rect.Y * PlateCoor.Scale) - (DrawRect.Height / 2))
        End Try
        ' Expressed in the rectangle's local coordinates, which is (width / 2, height / 2) when
        ' DrawRect starts at 0.
        rotationPoint = New PointF(DrawRect.X + (DrawRect.Width / 2), DrawRect.Y + (DrawRect.Height / 2))

        ' Without a MatrixOrder argument RotateAt prepends, so the rotation acts in local space
        ' before the translation, turning the rectangle about its own centre.
        Matrix.RotateAt(TankData.Annular_tracks.Annular(AnnularNumber).DefectRectangles(DefectRectangleIndex).Rotaton, rotationPoint)
    End Sub

    ''' <summary>
    ''' Highlights an annular's stored rectangles, and the selected one again on top, in the same
    ''' way as DrawDefectLocations_Plate. It uses Scale for the pixel size and the shared
    ''' Matrix_MouseOver for each transform. An error on one rectangle is swallowed, so the rest are
    ''' still drawn.
    ''' </summary>
    Public Sub DrawDefectLocations_Annular(ByVal g As Graphics, ByVal AnnularNumber As Integer, ByVal Scale As Double, ByVal Printing As Boolean, ByVal ShowNumber As Boolean, ByVal TranslateAndRotate As Boolean, ByVal TranslateAndRotateMatrix As Drawing2D.Matrix, ByVal CurrentDefectID As Integer, ByVal DrawOnlySelected As Boolean)
        Try
            If AnnularNumber >= TankData.Annular_tracks.Annular.Length Then Exit Sub
            If TankData.Annular_tracks.Annular(AnnularNumber).DefectRectangles Is Nothing Then Exit Sub
            Dim TotalDefects As Integer = TankData.Annular_tracks.Annular(AnnularNumber).DefectRectangles.Length - 1
            Dim PatchRect As Rectangle
            Dim SinglePlateCoor As New SinglePlateStruct
            Dim UnValidatedBrush As New Drawing2D.HatchBrush(Common.CommonAtt.RefHatchStyle, Common.CommonAtt.RefColour, Color.White)

            'First, let's color the defect rectangles
            If DrawOnlySelected = False Then
                For I As Integer = 0 To TotalDefects
                    Try
                        ' The shared PlateCoor.Scale is overwritten with this drawing scale,
                        ' because GetRectangleGraphcisBlob_Annular takes its scale from there.
                        SinglePlateStruct.PlateCoor.Scale = Scale
                        GetRectangleGraphcisBlob_Annular(PatchRect, Matrix_MouseOver, SinglePlateStruct.PlateCoor, AnnularNumber, I)
                        g.Transform = Matrix_MouseOver

                        Try
                            DrawDefectHighlight(g, PatchRect)
                        Catch ex As Exception
                        End Try

                        ' The matrix is reset after each rectangle, so the next rectangle starts
                        ' clean. The first rectangle builds on whatever state Matrix_MouseOver had
                        ' when the method was called.
                        Matrix_MouseOver.Reset()
                        g.ResetTransform()
                    Catch ex As Exception
                    End Try
                Next
            End If

            If CurrentDefectID <> -1 AndAlso CurrentDefectID <= TotalDefects Then
                SinglePlateStruct.PlateCoor.Scale = Scale
                GetRectangleGraphcisBlob_Annular(PatchRect, Matrix_MouseOver, SinglePlateStruct.PlateCoor, AnnularNumber, CurrentDefectID)
                g.Transform = Matrix_MouseOver
                Try
                    DrawDefectHighlight(g, PatchRect)
                Catch ex As Exception

                End Try

                Matrix_MouseOver.Reset()
                g.ResetTransform()
            End If
        Catch ex As Exception
            g.ResetTransform()
        End Try
    End Sub

    ''' <summary>
    ''' Built when the instance is created from BorderColour, BorderWidth and
    ''' FillColour_SelectedDefects. This works because those fields are declared and initialised
    ''' earlier in the class. Changing them afterwards does not change this pen or the brush below.
    ''' </summary>
    Private borderPen As New System.Drawing.Pen(BorderColour, BorderWidth)
    Private fillBrush As New SolidBrush(FillColour_SelectedDefects)
    Private CommonDT As DataTable
    ''' <summary>
    ''' Fills and outlines DrawRect grown by BorderWidth on every side, in whatever transform g
    ''' currently has. With BorderWidth 2, (0, 0, 20, 10) is drawn as (-2, -2, 24, 14).
    ''' </summary>
    Private Sub DrawDefectHighlight(ByRef g As Graphics, ByRef DrawRect As Rectangle)
        g.FillRectangle(fillBrush, DrawRect.X - BorderWidth, DrawRect.Y - BorderWidth, DrawRect.Width + BorderWidth * 2, DrawRect.Height + BorderWidth * 2)
        g.DrawRectangle(borderPen, DrawRect.X - BorderWidth, DrawRect.Y - BorderWidth, DrawRect.Width + BorderWidth * 2, DrawRect.Height + BorderWidth * 2)
    End Sub

    ''' <summary>
    ''' Draws every stored rectangle of one plate on the tank overview. Each rectangle is placed
    ''' relative to that plate's rectangle in GraphicsData and turned about its own centre. When
    ''' Printing a vertical plate, each rectangle is first given a 90 degree base transform. g ends
    ''' with ResetTransform after every rectangle, so any transform the caller had set is gone from
    ''' the first rectangle onward.
    ''' </summary>
    Public Sub DrawDefectLocations_Tank(ByVal g As Graphics, ByVal Row As Integer, ByVal Plate As Integer, ByVal Scale As Double, ByVal Printing As Boolean, ByVal ShowNumber As Boolean)
        Try
            Dim TotalDefects As Integer = TankData.Tank.Row(Row).Plates(Plate).DefectRectangles.Length - 1
            Dim PatchRect As Rectangle
            Dim SinglePlateCoor As New SinglePlateStruct
            Dim bru As New SolidBrush(Color.Aqua)
            Dim UnValidatedBrush As New Drawing2D.HatchBrush(Common.CommonAtt.RefHatchStyle, Common.CommonAtt.RefColour, Color.White)
            Dim myPen As New Pen(BorderColour, BorderWidth)

            'First, let's color the defect rectangles
            For I As Integer = 0 To TotalDefects
                Try
                    ' Only a vertical plate being printed gets the base transform: a shift by the
                    ' plate's drawn width, then a 90 degree turn about the plate's top-right
                    ' corner.
                    If Printing AndAlso TankData.Tank.Row(Row).Plates(Plate).PlateOrientation.ToUpper = "V" Then
                        g.ResetTransform()
                        ' The Graphics.Transform getter returns a copy, so the copy is reset and
                        ' rebuilt, and then assigned back.
                        Dim TranslateMatrix As System.Drawing.Drawing2D.Matrix = g.Transform
                        TranslateMatrix.Reset()
                        TranslateMatrix.Translate(SinglePlateStruct.PlateCoor.PlateDimens.Right - SinglePlateStruct.PlateCoor.PlateDimens.X, 0)

                        Dim Origin As New PointF
                        Origin.X = SinglePlateStruct.PlateCoor.PlateDimens.Right
                        Origin.Y = SinglePlateStruct.PlateCoor.PlateDimens.Y

                        TranslateMatrix.RotateAt(90, Origin, System.Drawing.Drawing2D.MatrixOrder.Append)
                        g.Transform = TranslateMatrix
                    End If

                    PatchRect.Width = TankData.Tank.Row(Row).Plates(Plate).DefectRectangles(I).Rect.Width * Scale
                    PatchRect.Height = TankData.Tank.Row(Row).Plates(Plate).DefectRectangles(I).Rect.Height * Scale
                    ' The rectangle is centred on the local origin so that RotateTransform turns
                    ' it about its own centre. A 20 by 10 patch becomes (-10, -5, 20, 10).
                    PatchRect.X = -PatchRect.Width / 2
                    PatchRect.Y = -PatchRect.Height / 2
                    ' Moves the local origin to the patch centre on the overview. With PlateRect
                    ' at (300, 40), scale 0.2 and a 50 by 20 mm rectangle at (100, 60), the patch
                    ' is 10 by 4 pixels and the origin lands at (325, 54).
                    g.TranslateTransform(GraphicsData.DrawData.Row(Row).PlateArr(Plate).PlateRect.Left + (TankData.Tank.Row(Row).Plates(Plate).DefectRectangles(I).Rect.X * Scale) + PatchRect.Width / 2, GraphicsData.DrawData.Row(Row).PlateArr(Plate).PlateRect.Top + (TankData.Tank.Row(Row).Plates(Plate).DefectRectangles(I).Rect.Y * Scale) + (PatchRect.Height / 2))
                    ' RotateTransform prepends by default, so the turn happens in the local frame
                    ' before the translation.
                    g.RotateTransform(TankData.Tank.Row(Row).Plates(Plate).DefectRectangles(I).Rotaton)
                    bru.Color = FillColour_Defects
                    Try
                        g.FillRectangle(bru, PatchRect)
                        g.DrawRectangle(myPen, PatchRect)
                    Catch ex As Exception

                    End Try

                    ' Clears this rectangle's transform so the next one starts from identity, or
                    ' from the print base set again at the top of the loop.
                    g.ResetTransform()

                Catch ex As Exception
                End Try
            Next
        Catch ex As Exception
            g.ResetTransform()
        End Try


    End Sub

    ''' <summary>
    ''' Builds a rounded-rectangle path for a patch drawn at plateRect. The corner radius rad is
    ''' given in unscaled units, limited to half the shorter side, then scaled to pixels. Unless
    ''' rectangles are measured from their centre, a corner marker is added at the top-left. With
    ''' ShowNumber, the patch number is added as text sized to fit. A negative rad gives an empty,
    ''' closed path.
    ''' </summary>
    Public Function RectangePath(ByVal plateRect As Rectangle, ByVal rad As Integer, ByVal scale As Double, ByVal PatchNumber As Integer, ByVal ShowNumber As Boolean, ByVal Printing As Boolean) As Drawing2D.GraphicsPath
        Dim PatchPath As New Drawing2D.GraphicsPath()
        If rad >= 0 Then
            Dim Singleplate As New SinglePlateStruct
            ' The radius is limited to half of each side in unscaled units. With plateRect 40 by
            ' 20 pixels, scale 2 and rad 8: the width allows 10, which 8 fits, but the height
            ' allows only 5, so rad becomes 5, and then 10 pixels after scaling.
            If plateRect.Width / scale < rad * 2 Then
                rad = plateRect.Width / scale / 2
            End If
            If plateRect.Height / scale < rad * 2 Then
                rad = plateRect.Height / scale / 2
            End If
            rad = rad * scale
            ' At least 1 pixel, so the corner arcs below never get a zero-size bounding box.
            If rad = 0 Then rad = 1

            Dim px As Double = plateRect.X
            Dim py As Double = plateRect.Y
            Dim d As Double = plateRect.Width
            Dim D2 As Double = plateRect.Height
            ' The eight points are the ends of the four straight edges, clockwise from the left
            ' end of the top edge, each set in from its corner by rad.
            Dim p1 As New PointF(px + rad, py)
            Dim p2 As New PointF(px + d - rad, py)
            Dim p3 As New PointF(px + d, py + rad)
            Dim p4 As New PointF(px + d, py + D2 - rad)
            Dim p5 As New PointF(px + d - rad, py + D2)
            Dim p6 As New PointF(px + rad, py + D2)
            Dim p7 As New PointF(px, py + D2 - rad)
            Dim p8 As New PointF(px, py + rad)
            Dim CenterPoint As New PointF(px + (rad / 2), py + (rad / 2))
            ' Each arc's box is a 2 * rad square in one corner: top-right, bottom-right,
            ' bottom-left and top-left, in that order.
            Dim r1 As New RectangleF(p2.X - rad, py, rad * 2, rad * 2)
            Dim r12 As New RectangleF(p2.X - rad, p4.Y - rad, rad * 2, rad * 2)
            Dim r21 As New RectangleF(p7.X, p7.Y - rad, rad * 2, rad * 2)
            Dim r22 As New RectangleF(px, py, rad * 2, rad * 2)

            ' The edges and arcs alternate clockwise. Each arc sweeps 90 degrees starting at 270,
            ' 0, 90 and 180, joining the edges into one outline.
            PatchPath.AddLine(p1, p2)
            PatchPath.AddArc(r1, 270, 90)
            PatchPath.AddLine(p3, p4)
            PatchPath.AddArc(r12, 0, 90)
            PatchPath.AddLine(p5, p6)
            PatchPath.AddArc(r21, 90, 90)
            PatchPath.AddLine(p7, p8)
            PatchPath.AddArc(r22, 180, 90)
            ' The corner marker is 10 pixels. Patches 10 pixels tall or less use a quarter of
            ' their height instead, so a patch 8 pixels tall gets a 2 pixel marker.
            Dim CornerCircleWidth As Double = 10
            If CornerCircleWidth >= (p6.Y - p1.Y) Then CornerCircleWidth = (p6.Y - p1.Y) / 4

            If Common.CommonAtt.MeasureDefectRectanglesCentre = False Then
                ' A radius larger than the marker gives a diagonal marker to a point half a radius
                ' in from the corner. Otherwise a square notch with sides of CornerCircleWidth is
                ' drawn in the top-left corner.
                If rad > CornerCircleWidth Then
                    PatchPath.AddLine(p1, CenterPoint)
                    PatchPath.AddLine(CenterPoint, p8)
                    PatchPath.AddArc(r22, 180, 90)
                Else
                    Dim EndCorner As New PointF
                    Dim midCorner As New PointF
                    Dim FinalCorner As New PointF
                    EndCorner.Y = py
                    EndCorner.X = px + CornerCircleWidth
                    midCorner.X = EndCorner.X
                    midCorner.Y = py + CornerCircleWidth
                    FinalCorner.Y = py + CornerCircleWidth
                    FinalCorner.X = px
                    PatchPath.AddLine(p1, EndCorner)
                    PatchPath.AddLine(EndCorner, midCorner)
                    PatchPath.AddLine(midCorner, FinalCorner)
                    PatchPath.AddLine(FinalCorner, p8)

                    PatchPath.AddArc(r22, 180, 90)
                End If
            End If

            If ShowNumber = True Then

                ' The font size is half the smaller side, in unscaled units, divided by the number
                ' of digits. A 60 by 30 pixel patch at scale 2 numbered 12 gives min(15, 7.5) / 2
                ' = 3.75, drawn at 7.5 pixels.
                Dim height As Double = ((p6.Y - p1.Y) / scale) / 2
                Dim width As Double = ((p3.X - p8.X) / scale) / 2
                Dim FontSize As Double
                If height > width Then
                    FontSize = width / (PatchNumber.ToString.Length)
                Else
                    FontSize = height / (PatchNumber.ToString.Length)

                End If
                Dim myPoint As New PointF
                ' The text starts half its em size left of and above the patch centre, so it sits
                ' near the middle.
                myPoint.X = (p2.X - p1.X) / 2 - ((FontSize * scale) / 2) + p1.X - 1
                myPoint.Y = (p6.Y - p1.Y) / 2 - ((FontSize * scale) / 2) + p1.Y
                PatchPath.AddString(PatchNumber.ToString, Common.CommonAtt.font.FontFamily, Common.CommonAtt.font.Style, FontSize * scale, myPoint, StringFormat.GenericDefault)

            End If
        End If
        ' Closes the final figure so that fills and hit tests treat the path as closed.
        PatchPath.CloseFigure()
        Return PatchPath
    End Function

    ''' <summary>
    ''' Stores a corner radius percentage in the selected rectangle's Comment and redraws the view.
    ''' GetRectangleGraphcisBlob_Annular reads the value back with Convert.ToInt32. The annular
    ''' branch writes to the annular in Common.CommonAtt.AnnularIndex.
    ''' </summary>
    Public Sub Round_the_patch(ByVal Row As Integer, ByVal Plate As Integer, ByVal AnnularNumber As Integer, ByVal selectedPatch As Integer, ByVal radius As Integer, ByVal isAnnular As Boolean)
        If isAnnular = True Then

            ' Comment holds the radius as text.
            TankData.Annular_tracks.Annular(Common.CommonAtt.AnnularIndex).DefectRectangles(selectedPatch).Comment = radius

            Dim DA As New DrawAnnulars
            ' The annular is redrawn at the current annular scale, and a copy is kept in PLATEBMP
            ' and shown in PictureBox3.
            Common.CommonAttributes.PLATEBMP = DA.DrawAnnular(Forms.FormParent.PictureBox3, Common.CommonAtt.AnnularScale, Common.CommonAtt.AnnularIndex, False, False).Clone
            Forms.FormParent.PictureBox3.Image = Common.CommonAttributes.PLATEBMP
        Else
            ' For a plate, Row and Plate are 0-based array positions.
            TankData.Tank.Row(Row).Plates(Plate).DefectRectangles(selectedPatch).Comment = radius
            Dim dp As New DrawPlate
            dp.OnlyDraw(Forms.FormParent.PictureBox3)
            Forms.FormParent.PictureBox3.Update()
        End If


    End Sub



#End Region

#Region "Disposing subs "
    Public Overridable Sub Dispose()


    End Sub
    Sub SaveList()

    End Sub
    Sub MakeChange(ByVal Row As Integer, ByVal Column As Integer, ByVal NewVal As String)

    End Sub
#End Region

    ''' <summary>
    ''' Row and Plate are 1-based numbers here, used as they are in the heading and reduced by 1 for
    ''' image detection. A separate instance is used, so this object's blob fields are not touched.
    ''' Returns PrintList's flag saying whether more pages follow.
    ''' </summary>
    Public Function PrintPlateList(ByVal e As System.Drawing.Printing.PrintPageEventArgs, ByRef DataGridView1 As DataGridView, ByVal Row As Integer, ByVal Plate As Integer) As Boolean
        Dim PlateIdentification As String = "Row: " & Row & ", Plate: " & Plate

        Dim DF As New DefectRectangles
        Dim DefectPicutres() As Bitmap = DF.GetDefectBlob_Images_Single_Plate(Row - 1, Plate - 1)
        Return PrintList(e, DataGridView1, PlateIdentification, DefectPicutres)

    End Function

    Public Function PrintAnnularList(ByVal e As System.Drawing.Printing.PrintPageEventArgs, ByRef DataGridView1 As DataGridView, ByVal AnnularIndex As Integer) As Boolean
        ' The heading shows the 0-based AnnularIndex plus 1.
        Dim PlateIdentification As String = "Annular: " & AnnularIndex + 1
        Dim DF As New DefectRectangles
        Dim DefectPicutres() As Bitmap = DF.GetDefectBlob_Images_Single_Annular(AnnularIndex)
        Return PrintList(e, DataGridView1, PlateIdentification, DefectPicutres)

    End Function
    Public Function PrintList(ByVal e As System.Drawing.Printing.PrintPageEventArgs, ByRef DataGridView1 As DataGridView, ByVal PlateIdentification As String, DefectImages As Bitmap()) As Boolean

        Dim Margin As Integer = 30
        Dim MarginY As Integer = 30
        e.PageSettings.Landscape = False
        Dim g As System.Drawing.Graphics = e.Graphics
        Dim PrintFont As New System.Drawing.Font("Arial", 9, System.Drawing.FontStyle.Regular)
        Dim PrintFontBold As New System.Drawing.Font("Arial", 9, System.Drawing.FontStyle.Bold)
        Dim TitleFont As New System.Drawing.Font("Arial", 14, System.Drawing.FontStyle.Bold)
        Dim SmallTitleFont As New System.Drawing.Font("Arial", 10, System.Drawing.FontStyle.Bold)
        Dim PrintFontUnderlined As New System.Drawing.Font("Arial", 12, System.Drawing.FontStyle.Regular)
        Dim PrintFontBoldUnderlined As New System.Drawing.Font("Arial", 12, System.Drawing.FontStyle.Bold)
        Dim TitleBrush As New System.Drawing.SolidBrush(Color.Black)
        Dim LineBrush As New System.Drawing.SolidBrush(Color.Red)
        Dim BrushHeader As New System.Drawing.SolidBrush(Color.Blue)
        Dim PrintRect As New RectangleF
        ' The heading block is 80 percent of the printable width and 10 percent of the printable
        ' height.
        PrintRect.Width = ((e.PageSettings.Bounds.Width) - (Margin * 2)) * 0.8
        PrintRect.Height = ((e.PageSettings.Bounds.Height) - (MarginY * 2)) * 0.1
        PrintRect.X = Margin
        PrintRect.Y = MarginY
        g.DrawString("List of discontinuities", TitleFont, TitleBrush, PrintRect)
        ' Each heading line moves down by the title font's height, even for lines printed in the
        ' smaller font.
        PrintRect.Y = PrintRect.Y + TitleFont.Height
        g.DrawString(vbTab & PlateIdentification, SmallTitleFont, TitleBrush, PrintRect)
        PrintRect.Y = PrintRect.Y + TitleFont.Height
        g.DrawString(vbTab & "Tank: " & TankData.Tank.TankID, SmallTitleFont, TitleBrush, PrintRect)
        PrintRect.Y = PrintRect.Y + TitleFont.Height
        ' Only the text before the first space of InspDate is printed, so a value that includes a
        ' time shows just its first part.
        g.DrawString(vbTab & "Date: " & TankData.Tank.InspDate.Split(" ")(0), SmallTitleFont, TitleBrush, PrintRect)

        PrintRect.Y = PrintRect.Y + (TitleFont.Height + TitleFont.Height)
        g.DrawString("All X and Y coordinates are taken perpendicular from the plate reference to the CENTRE of area concerned.", PrintFontBold, LineBrush, PrintRect)

        '''''''''''''''''''''''''''''''''''''''Drawing the company logo'''''''''''''''''''''''''''''''''''''''''''''''
        Dim RectToDrawImage As New Rectangle()
        ' The logo starts halfway across the printable width and is 40 percent of that width and 7
        ' percent of the printable height.
        RectToDrawImage.X = (e.PageSettings.Bounds.Width - (Margin * 2)) * 0.5
        RectToDrawImage.Y = MarginY + 1
        RectToDrawImage.Width = ((e.PageSettings.Bounds.Width) - (Margin * 2)) * 0.4
        RectToDrawImage.Height = ((e.PageSettings.Bounds.Height) - (MarginY * 2)) * 0.07
        Try
            ' NoLogo suppresses the logo. Otherwise the tank's own ReportLogo is preferred over
            ' the common logo, and any drawing error is ignored.
            If Common.CommonAtt.NoLogo = False Then
                If TankData.Tank.ReportLogo Is Nothing Then
                    g.DrawImage(Common.CommonAtt.CompanyLogo, RectToDrawImage)
                Else
                    g.DrawImage(TankData.Tank.ReportLogo, RectToDrawImage)
                End If
            End If
        Catch ex As Exception
        End Try

        '''''''''''''''''''''''''''''''''''''''End logo '''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Dim CollumnHeaderRect As New RectangleF
        ' The table area is 90 percent of the printable width, and every column width below is a
        ' percentage of it.
        CollumnHeaderRect.X = 40 + Margin
        CollumnHeaderRect.Y = PrintRect.Bottom + 40 + MarginY
        CollumnHeaderRect.Width = ((e.PageSettings.Bounds.Width) - (Margin * 2)) * 0.9
        CollumnHeaderRect.Height = e.PageSettings.Bounds.Height - (MarginY * 2) - PrintRect.Bottom
        ' Used as the smallest image height: no row image is shorter than two lines of bold text.
        Dim PicSize As Single = PrintFontBold.Height
        Dim Res As Single = (e.PageSettings.Bounds.Size.Width - (Margin * 2)) / 140

        ' Entry Y gives column Y's width as a percentage of the table width. The tenth entry, 25,
        ' is the image column. The array needs at least as many entries as the grid has columns,
        ' ten as CreateList builds it.
        Dim CollumnHeaderPercArr() As Integer = {5, 10, 10, 10, 10, 10, 10, 16, 10, 25}
        If TankData.Tank.RowPlateCUSTOMText = True Then
            CollumnHeaderPercArr = {5, 10, 10, 10, 10, 10, 10, 16, 10, 25}
        ElseIf TankData.Tank.RowPlateNumbering = True Then
            CollumnHeaderPercArr = {5, 10, 10, 10, 10, 10, 10, 16, 10, 25}
        Else
            CollumnHeaderPercArr = {5, 10, 10, 10, 10, 10, 10, 16, 10, 25}

        End If
        ' The column headers start four bold lines above the bottom of the heading block.
        PrintRect.Y = PrintRect.Bottom - (PrintFontBold.Height * 4) - 2
        PrintRect.X = Margin

        Dim MaxAmp As Double = 0
        ' Besides printing each header, the inner loop finds MaxAmp, the largest value in columns
        ' 4 and 5 (length and width) over the data rows. That value sets the scale of the row
        ' images below.
        For Y As Integer = 0 To DataGridView1.ColumnCount - 1
            PrintRect.Width = CollumnHeaderPercArr(Y) * 0.01 * CollumnHeaderRect.Width
            PrintRect.Height = PrintFontBold.Height * 2
            g.DrawString(DataGridView1.Columns(Y).HeaderText.ToString, PrintFontBold, TitleBrush, PrintRect)
            PrintRect.X = PrintRect.X + (CollumnHeaderPercArr(Y) * 0.01 * CollumnHeaderRect.Width)

            ' The grid's last row is never read, here or in the row loop below.
            For I As Integer = 0 To DataGridView1.RowCount - 2
                If DataGridView1.Item(4, I).Value > MaxAmp Then MaxAmp = DataGridView1.Item(4, I).Value
                If DataGridView1.Item(5, I).Value > MaxAmp Then MaxAmp = DataGridView1.Item(5, I).Value
            Next
        Next

        ' The first data row starts three bold lines below the header row.
        PrintRect.Y = PrintRect.Y + (PrintFontBold.Height * 3)
        PrintRect.X = Margin
        If DataGridView1.RowCount > 1 Then
            ' Resumes at the row where the previous page stopped; 0 on a first page.
            Dim MinEntry As Integer = Common.CommonAtt.RowCount_PrintDefectList
            For I As Integer = MinEntry To DataGridView1.RowCount - 2
                Try
                    Dim width, height As Integer
                    Dim Image_width As Integer = DataGridView1.Item(4, I).Value
                    Dim Image_height As Integer = DataGridView1.Item(5, I).Value
                    ' The image width is the image column's width times column 2's value over 1.3
                    ' times MaxAmp. If that is wider than the column, a third of the column width
                    ' is used. With a 177.75 pixel column, a value of 400 and MaxAmp 1000, the
                    ' width is about 55 pixels.
                    If Image_width > Image_height Then
                        width = CollumnHeaderPercArr(DataGridView1.ColumnCount - 1) * 0.01 * CollumnHeaderRect.Width * (DataGridView1.Item(2, I).Value / (MaxAmp * 1.3))
                        If width > CollumnHeaderPercArr(DataGridView1.ColumnCount - 1) * 0.01 * CollumnHeaderRect.Width Then
                            width = CollumnHeaderPercArr(DataGridView1.ColumnCount - 1) * 0.01 * CollumnHeaderRect.Width / 3
                        End If
                        ' The height keeps the row's length to width ratio from columns 4 and 5:
                        ' length 50 and width 20 turn a 55 pixel width into 22 pixels.
                        height = width * (Image_height / Image_width)
                    Else
                        width = CollumnHeaderPercArr(DataGridView1.ColumnCount - 1) * 0.01 * CollumnHeaderRect.Width * (DataGridView1.Item(2, I).Value / (MaxAmp * 1.3))
                        If width > CollumnHeaderPercArr(DataGridView1.ColumnCount - 1) * 0.01 * CollumnHeaderRect.Width Then
                            width = CollumnHeaderPercArr(DataGridView1.ColumnCount - 1) * 0.01 * CollumnHeaderRect.Width / 3
                        End If
                        height = width * (Image_height / Image_width)
                    End If
                    ' Raised to two bold line heights when smaller, so small defects stay visible.
                    If height < (PicSize * 2) Then height = (PicSize * 2)
                    ' The page-full test comes before any of the row is drawn. The row is
                    ' remembered and printed whole at the top of the next page.
                    If PrintRect.Y >= e.PageSettings.Bounds.Bottom - (MarginY * 4) Then
                        Common.CommonAtt.RowCount_PrintDefectList = I
                        Return True
                    End If
                    ' Every column except the last is printed as text; the last is the image
                    ' column.
                    For X As Integer = 0 To DataGridView1.ColumnCount - 2
                        PrintRect.Width = CollumnHeaderPercArr(X) * 0.01 * CollumnHeaderRect.Width
                        g.MeasureString(DataGridView1.Item(X, I).Value.ToString, PrintFont)
                        g.DrawString(DataGridView1.Item(X, I).Value.ToString, PrintFont, TitleBrush, PrintRect)
                        PrintRect.X = PrintRect.X + (CollumnHeaderPercArr(X) * 0.01 * CollumnHeaderRect.Width)
                    Next
                    PrintRect.Width = width
                    PrintRect.Height = height

                    Try
                        If DefectImages(I) IsNot Nothing Then
                            ' Only the height computed above is kept; the width is recomputed from
                            ' the image's own aspect. A 60 by 30 image at height 22 is drawn 44
                            ' wide.
                            PrintRect.Width = DefectImages(I).Width * (PrintRect.Height / DefectImages(I).Height)
                            g.DrawImage(DefectImages(I), PrintRect)
                        End If
                    Catch ex As Exception
                    End Try
                    ' The next row starts below this row's image height, with a 2 pixel gap.
                    PrintRect.Y = PrintRect.Y + PrintRect.Height + 2
                    PrintRect.X = Margin
                Catch ex As Exception
                End Try
            Next
        End If
        ' Reset so the next print job starts at the first row.
        Common.CommonAtt.RowCount_PrintDefectList = 0
        Return False
    End Function

    Private Function ConvertPlateReferenceToString(ByVal StartCorner As String) As String
        ' Enum.Parse turns a code such as "BR" into its position, 3, which gives "Bottom Right".
        ' It also accepts a numeric string, so "2" gives "Bottom Left". Text that is neither
        ' throws.
        Dim CornerInInteger As Integer = [Enum].Parse(GetType(PlateReferenceText), StartCorner)
        Return [Enum].GetName(GetType(PlateReference), CornerInInteger).Replace("_", " ")
    End Function

    ''' <summary>
    ''' Rebuilds the grid with ten columns and one row for each stored rectangle whose rounded
    ''' maximum loss lies within the thresholds, followed by the polygon defects. The annular or the
    ''' plate is chosen by isAnnular; the plate is the one named in SinglePlateStruct.PlateCoor.
    ''' Thumbnail X is paired with rectangle X, so the image method must find the same blobs in the
    ''' same order as the stored rectangles. Any error is shown in a message box.
    ''' </summary>
    Public Sub CreateList(ByRef DataGridView1 As DataGridView, ByRef isAnnular As Boolean)
        Try
            DataGridView1.Visible = True
            Dim DefectBlobRows As New DataGridViewRow()
            'Get a list of defects for a plate with a loss value >= MinLossThreshold 
            DataGridView1.Rows.Clear()
            ' Columns are cleared too, because PrintList and the code below find columns by
            ' position: X, Y and PlateRef are 1 to 3, Length and Width are 4 and 5, and the image
            ' column is last.
            DataGridView1.Columns.Clear()
            DataGridView1.AutoResizeColumns(DataGridViewAutoSizeColumnsMode.AllCells)

            Dim dataGridViewImageColumn1 As New DataGridViewImageColumn()
            dataGridViewImageColumn1.Name = "Image"
            dataGridViewImageColumn1.HeaderText = "Defect image"
            dataGridViewImageColumn1.ImageLayout = DataGridViewImageCellLayout.Zoom

            'Insert the collumn names
            DataGridView1.Columns.Add("Defect ID", "ID")
            DataGridView1.Columns.Add("X", "X (" & Common.CommonAtt.UnitTxt & ")")
            DataGridView1.Columns.Add("Y", "Y (" & Common.CommonAtt.UnitTxt & ")")
            DataGridView1.Columns.Add("PlateRef", "Plate Reference")
            DataGridView1.Columns.Add("Length", "Length (" & Common.CommonAtt.UnitTxt & ")")
            DataGridView1.Columns.Add("Width", "Width (" & Common.CommonAtt.UnitTxt & ")")
            DataGridView1.Columns.Add("Area", "Area (" & Common.CommonAtt.UnitTxt & "2)")
            DataGridView1.Columns.Add("Top/Bottom", "Top/Bottom")
            DataGridView1.Columns.Add("Max", "Maximum Loss (%)")
            DataGridView1.Columns.Add(dataGridViewImageColumn1)

            ' In Fill mode the FillWeight values below are relative shares of the grid width, not
            ' pixels.
            DataGridView1.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            DataGridView1.Columns.Item(1).DefaultCellStyle.WrapMode = DataGridViewTriState.True
            DataGridView1.Columns(0).FillWeight = 15 'Defect ID
            DataGridView1.Columns(1).FillWeight = 20 'X
            DataGridView1.Columns(2).FillWeight = 20 'Y
            DataGridView1.Columns(3).FillWeight = 30 'Plate reference
            DataGridView1.Columns(4).FillWeight = 30 'Length
            DataGridView1.Columns(5).FillWeight = 30 'Width
            DataGridView1.Columns(6).FillWeight = 30 'Area
            DataGridView1.Columns(7).FillWeight = 30 'Top/Bottom
            'Maximum loss column
            DataGridView1.Columns(8).FillWeight = 25
            'Image column
            DataGridView1.Columns(DataGridView1.Columns.Count - 1).FillWeight = 50
            Dim DF As New DefectRectangles
            ' A separate instance produces the images, so this object's blob fields are not
            ' changed.
            If isAnnular Then
                Dim DefectPicutres() As Bitmap = DF.GetDefectBlob_Images_Single_Annular(Common.CommonAtt.AnnularIndex)
                ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                For X As Integer = 0 To TankData.Annular_tracks.Annular(Common.CommonAtt.AnnularIndex).DefectRectangles.Length - 1
                    ' Rounded to a whole number before the inclusive threshold test. Math.Round
                    ' rounds halves to even, so 20.5 becomes 20 and 19.5 also becomes 20.
                    Dim Max As Integer = CInt(Math.Round(TankData.Annular_tracks.Annular(Common.CommonAtt.AnnularIndex).DefectRectangles(X).Max, 0))
                    If Max >= Common.CommonAtt.MinLossThreshold And Max <= Common.CommonAtt.MaxLossThreshold Then
                        DefectBlobRows = New DataGridViewRow()
                        DefectBlobRows.CreateCells(DataGridView1)

                        Dim C As Integer = 0

                        ' The ID is the 1-based position in DefectRectangles, so filtered-out
                        ' rectangles leave gaps in the numbering.
                        DefectBlobRows.Cells(C).Value = X + 1

                        C += 1
                        ' X and Y come from CentreOfDefect, measured from the reference corner set
                        ' during detection, and are passed through the form's Measure_Display.
                        DefectBlobRows.Cells(C).Value = Forms.FormParent.Measure_Display(Math.Round(TankData.Annular_tracks.Annular(Common.CommonAtt.AnnularIndex).DefectRectangles(X).CentreOfDefect.X, Common.CommonAtt.dp)).ToString
                        'CentreOfDefect
                        C += 1
                        DefectBlobRows.Cells(C).Value = Forms.FormParent.Measure_Display(Math.Round(TankData.Annular_tracks.Annular(Common.CommonAtt.AnnularIndex).DefectRectangles(X).CentreOfDefect.Y, Common.CommonAtt.dp)).ToString

                        C += 1
                        DefectBlobRows.Cells(C).Value = ConvertPlateReferenceToString(TankData.Annular_tracks.Annular(Common.CommonAtt.AnnularIndex).StartCorner)

                        C += 1
                        ' Column 4 shows Rect.Width plus 2 and column 5 shows Rect.Height minus 3,
                        ' each passed through Measure_Display. A 20 by 10 rectangle is listed as
                        ' 22 by 7.
                        DefectBlobRows.Cells(C).Value = Forms.FormParent.Measure_Display(Math.Round(TankData.Annular_tracks.Annular(Common.CommonAtt.AnnularIndex).DefectRectangles(X).Rect.Width + 2, Common.CommonAtt.dp))
                        Dim V As Object = DefectBlobRows.Cells(C).Value

                        C += 1
                        'Width
                        DefectBlobRows.Cells(C).Value = Forms.FormParent.Measure_Display(Math.Round(TankData.Annular_tracks.Annular(Common.CommonAtt.AnnularIndex).DefectRectangles(X).Rect.Height - 3, Common.CommonAtt.dp))
                        Dim X2 As Object = DefectBlobRows.Cells(C).Value
                        C += 1

                        ' Area is the product of the two displayed values, so displayed sides of
                        ' 22 and 7 give 154.
                        DefectBlobRows.Cells(C).Value = Math.Round(V * X2, Common.CommonAtt.dp)

                        C += 1
                        ' In Both and IdentifyTopBottom modes the surface comes from
                        ' TopSurfaceAverage. At or below 1 it is Bottom, from 100 to 140 Top,
                        ' exactly 150 Both, and between 1 and 100 also Both. Any other value, such
                        ' as 145, leaves the cell empty. Bottom and Top modes write their own
                        ' surface for every row.
                        Select Case Common.CommonAtt.CurrentSurface_3D
                            Case Common.SurfaceType.Both
                                If TankData.Annular_tracks.Annular(Common.CommonAtt.AnnularIndex).DefectRectangles(X).TopSurfaceAverage <= 1 Then
                                    DefectBlobRows.Cells(C).Value = "Bottom"
                                ElseIf (TankData.Annular_tracks.Annular(Common.CommonAtt.AnnularIndex).DefectRectangles(X).TopSurfaceAverage >= 100 And TankData.Annular_tracks.Annular(Common.CommonAtt.AnnularIndex).DefectRectangles(X).TopSurfaceAverage <= 140) Then
                                    DefectBlobRows.Cells(C).Value = "Top"
                                ElseIf TankData.Annular_tracks.Annular(Common.CommonAtt.AnnularIndex).DefectRectangles(X).TopSurfaceAverage = 150 Then
                                    DefectBlobRows.Cells(C).Value = "Both"
                                ElseIf (TankData.Annular_tracks.Annular(Common.CommonAtt.AnnularIndex).DefectRectangles(X).TopSurfaceAverage > 1 And TankData.Annular_tracks.Annular(Common.CommonAtt.AnnularIndex).DefectRectangles(X).TopSurfaceAverage < 100) Then
                                    DefectBlobRows.Cells(C).Value = "Both"
                                Else
                                End If
                            Case Common.SurfaceType.Bottom
                                DefectBlobRows.Cells(C).Value = "Bottom"
                            Case Common.SurfaceType.Top
                                DefectBlobRows.Cells(C).Value = "Top"
                            Case Common.SurfaceType.IdentifyTopBottom
                                If TankData.Annular_tracks.Annular(Common.CommonAtt.AnnularIndex).DefectRectangles(X).TopSurfaceAverage <= 1 Then
                                    DefectBlobRows.Cells(C).Value = "Bottom"
                                ElseIf (TankData.Annular_tracks.Annular(Common.CommonAtt.AnnularIndex).DefectRectangles(X).TopSurfaceAverage >= 100 And TankData.Annular_tracks.Annular(Common.CommonAtt.AnnularIndex).DefectRectangles(X).TopSurfaceAverage <= 140) Then
                                    DefectBlobRows.Cells(C).Value = "Top"
                                ElseIf TankData.Annular_tracks.Annular(Common.CommonAtt.AnnularIndex).DefectRectangles(X).TopSurfaceAverage = 150 Then
                                    DefectBlobRows.Cells(C).Value = "Both"
                                ElseIf (TankData.Annular_tracks.Annular(Common.CommonAtt.AnnularIndex).DefectRectangles(X).TopSurfaceAverage > 1 And TankData.Annular_tracks.Annular(Common.CommonAtt.AnnularIndex).DefectRectangles(X).TopSurfaceAverage < 100) Then
                                    DefectBlobRows.Cells(C).Value = "Both"
                                End If
                        End Select
                        C += 1
                        DefectBlobRows.Cells(C).Value = Max
                        C += 1
                        ' Pairing is by position X, so this cell gets the image of the blob found
                        ' at the same position during image detection.
                        DefectBlobRows.Cells(C).Value = DefectPicutres(X).Clone
                        C += 1
                        DataGridView1.Rows.Add(DefectBlobRows)

                        ' Rows are 2 pixels high per millimetre of Rect.Height, limited to between
                        ' 2.5 font heights and 100. A 30 mm rectangle gives 60, a 70 mm rectangle
                        ' gives 100, and a 5 mm rectangle is raised to the minimum.
                        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Height = Math.Round(TankData.Annular_tracks.Annular(Common.CommonAtt.AnnularIndex).DefectRectangles(X).Rect.Height * 2, 0)
                        If DataGridView1.Rows(DataGridView1.Rows.Count - 1).Height > 100 Then DataGridView1.Rows(DataGridView1.Rows.Count - 1).Height = 100
                        If DataGridView1.Rows(DataGridView1.Rows.Count - 1).Height < (DataGridView1.Font.Height * 2.5) Then
                            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Height = CInt(Math.Round(DataGridView1.Font.Height * 2.5))
                        End If
                    End If
                Next

                Try
                    ' Polygon defects for the annular come from TankData.Tank.Annular.r and are
                    ' listed only on the FM3D machine. Any error here is swallowed, and the
                    ' rectangle rows already added stay.
                    If TankData.Tank.Annular.r(Common.CommonAtt.AnnularIndex).Poly Is Nothing = False Then
                        For X As Integer = 0 To TankData.Tank.Annular.r(Common.CommonAtt.AnnularIndex).Poly.Length - 1
                            Dim Max As Integer = CInt(Math.Round(TankData.Tank.Annular.r(Common.CommonAtt.AnnularIndex).Poly(X).Loss, 0))
                            If Max >= Common.CommonAtt.MinLossThreshold And Max <= Common.CommonAtt.MaxLossThreshold Then
                                Dim currentDefect As DataStruct.Polygon = TankData.Tank.Annular.r(Common.CommonAtt.AnnularIndex).Poly(X)
                                Dim Orientation As String
                                ' A StartCorner of 0 is listed with position 2, which
                                ' ConvertPlateReferenceToString turns into "Bottom Left".
                                If TankData.Annular_tracks.Annular(Common.CommonAtt.AnnularIndex).StartCorner = 0 Then
                                    Orientation = ConvertPlateReferenceToString(2)
                                Else
                                    Orientation = ConvertPlateReferenceToString(TankData.Annular_tracks.Annular(Common.CommonAtt.AnnularIndex).StartCorner)
                                End If
                                If Common.CommonAtt.MachineUsed = Common.MachineType.FM3D Then
                                    ' Both, IdentifyTopBottom and any other mode list every
                                    ' polygon that has points. Bottom mode lists only polygons
                                    ' whose SurfaceOrigin is 0, and Top mode only those whose
                                    ' origin is Top.
                                    Select Case Common.CommonAtt.CurrentSurface_3D
                                        Case Common.SurfaceType.Both
                                            If currentDefect.Poly Is Nothing = False Then
                                                ' Polygon IDs are "M - " plus the 0-based polygon
                                                ' index, unlike the 1-based rectangle IDs.
                                                AddDefectPolygonToDefectList(DataGridView1, currentDefect, "M - " & X.ToString, Orientation)
                                            End If
                                        Case Common.SurfaceType.Bottom
                                            If currentDefect.SurfaceOrigin = 0 AndAlso currentDefect.Poly Is Nothing = False Then
                                                AddDefectPolygonToDefectList(DataGridView1, currentDefect, "M - " & X.ToString, Orientation)
                                            End If
                                        Case Common.SurfaceType.Top
                                            If currentDefect.SurfaceOrigin = SurfaceSetting.SurfaceDataSetting.Top AndAlso currentDefect.Poly Is Nothing = False Then
                                                AddDefectPolygonToDefectList(DataGridView1, currentDefect, "M - " & X.ToString, Orientation)
                                            End If
                                        Case Common.SurfaceType.IdentifyTopBottom
                                            If currentDefect.Poly Is Nothing = False Then
                                                AddDefectPolygonToDefectList(DataGridView1, currentDefect, "M - " & X.ToString, Orientation)
                                            End If
                                        Case Else
                                            If currentDefect.Poly Is Nothing = False Then
                                                AddDefectPolygonToDefectList(DataGridView1, currentDefect, "M - " & X.ToString, Orientation)
                                            End If
                                    End Select

                                End If
                            End If
                        Next

                    End If
                Catch ex As Exception
                End Try

            Else
                ' The plate branch uses the plate named in SinglePlateStruct.PlateCoor for the
                ' images, the rectangles and the polygons alike.
                Dim DefectPicutres() As Bitmap = DF.GetDefectBlob_Images_Single_Plate(SinglePlateStruct.PlateCoor.Row - 1, SinglePlateStruct.PlateCoor.Plate - 1)
                For X As Integer = 0 To TankData.Tank.Row(SinglePlateStruct.PlateCoor.Row - 1).Plates(SinglePlateStruct.PlateCoor.Plate - 1).DefectRectangles.Length - 1
                    Dim Max As Integer = CInt(Math.Round(TankData.Tank.Row(SinglePlateStruct.PlateCoor.Row - 1).Plates(SinglePlateStruct.PlateCoor.Plate - 1).DefectRectangles(X).Max, 0))
                    If Max >= Common.CommonAtt.MinLossThreshold And Max <= Common.CommonAtt.MaxLossThreshold Then
                        Dim C As Integer = 0
                        DefectBlobRows = New DataGridViewRow()
                        DefectBlobRows.CreateCells(DataGridView1)
                        DefectBlobRows.Cells(C).Value = X + 1
                        C += 1
                        'CentreOfDefect

                        DefectBlobRows.Cells(C).Value = Forms.FormParent.Measure_Display(Math.Round(TankData.Tank.Row(SinglePlateStruct.PlateCoor.Row - 1).Plates(SinglePlateStruct.PlateCoor.Plate - 1).DefectRectangles(X).CentreOfDefect.X, Common.CommonAtt.dp)).ToString
                        C += 1
                        DefectBlobRows.Cells(C).Value = Forms.FormParent.Measure_Display(Math.Round(TankData.Tank.Row(SinglePlateStruct.PlateCoor.Row - 1).Plates(SinglePlateStruct.PlateCoor.Plate - 1).DefectRectangles(X).CentreOfDefect.Y, Common.CommonAtt.dp)).ToString
                        C += 1
                        DefectBlobRows.Cells(C).Value = ConvertPlateReferenceToString(TankData.Tank.Row(SinglePlateStruct.PlateCoor.Row - 1).Plates(SinglePlateStruct.PlateCoor.Plate - 1).TankDatum)

                        C += 1
                        DefectBlobRows.Cells(C).Value = Forms.FormParent.Measure_Display(Math.Round(TankData.Tank.Row(SinglePlateStruct.PlateCoor.Row - 1).Plates(SinglePlateStruct.PlateCoor.Plate - 1).DefectRectangles(X).Rect.Width + 2, Common.CommonAtt.dp))
                        ' Length and width are raised to at least DefectWidthinMM_3D after
                        ' Measure_Display. If that minimum is 5 and the listed value is 3, the
                        ' cell shows 5.
                        If DefectBlobRows.Cells(C).Value < Forms.FormParent.Measure_Display(Common.CommonAtt.DefectWidthinMM_3D) Then
                            DefectBlobRows.Cells(C).Value = Forms.FormParent.Measure_Display(Math.Round(Common.CommonAtt.DefectWidthinMM_3D, Common.CommonAtt.dp))
                        End If
                        Dim V As Object = DefectBlobRows.Cells(C).Value


                        C += 1
                        DefectBlobRows.Cells(C).Value = Forms.FormParent.Measure_Display(Math.Round(TankData.Tank.Row(SinglePlateStruct.PlateCoor.Row - 1).Plates(SinglePlateStruct.PlateCoor.Plate - 1).DefectRectangles(X).Rect.Height - 3, Common.CommonAtt.dp))
                        If DefectBlobRows.Cells(C).Value < Forms.FormParent.Measure_Display(Common.CommonAtt.DefectWidthinMM_3D) Then
                            DefectBlobRows.Cells(C).Value = Forms.FormParent.Measure_Display(Math.Round(Common.CommonAtt.DefectWidthinMM_3D, Common.CommonAtt.dp))
                        End If
                        Dim X2 As Object = DefectBlobRows.Cells(C).Value
                        C += 1
                        DefectBlobRows.Cells(C).Value = Math.Round(V * X2, Common.CommonAtt.dp)

                        C += 1
                        Select Case Common.CommonAtt.CurrentSurface_3D
                            Case Common.SurfaceType.Both
                                If TankData.Tank.Row(SinglePlateStruct.PlateCoor.Row - 1).Plates(SinglePlateStruct.PlateCoor.Plate - 1).DefectRectangles(X).TopSurfaceAverage <= 1 Then
                                    DefectBlobRows.Cells(C).Value = "Bottom"
                                ElseIf (TankData.Tank.Row(SinglePlateStruct.PlateCoor.Row - 1).Plates(SinglePlateStruct.PlateCoor.Plate - 1).DefectRectangles(X).TopSurfaceAverage >= 100 And TankData.Tank.Row(SinglePlateStruct.PlateCoor.Row - 1).Plates(SinglePlateStruct.PlateCoor.Plate - 1).DefectRectangles(X).TopSurfaceAverage <= 140) Then
                                    DefectBlobRows.Cells(C).Value = "Top"
                                ElseIf TankData.Tank.Row(SinglePlateStruct.PlateCoor.Row - 1).Plates(SinglePlateStruct.PlateCoor.Plate - 1).DefectRectangles(X).TopSurfaceAverage = 150 Then
                                    DefectBlobRows.Cells(C).Value = "Both"
                                ElseIf (TankData.Tank.Row(SinglePlateStruct.PlateCoor.Row - 1).Plates(SinglePlateStruct.PlateCoor.Plate - 1).DefectRectangles(X).TopSurfaceAverage > 1 And TankData.Tank.Row(SinglePlateStruct.PlateCoor.Row - 1).Plates(SinglePlateStruct.PlateCoor.Plate - 1).DefectRectangles(X).TopSurfaceAverage < 100) Then
                                    DefectBlobRows.Cells(C).Value = "Both"
                                Else
                                End If
                            Case Common.SurfaceType.Bottom
                                DefectBlobRows.Cells(C).Value = "Bottom"
                            Case Common.SurfaceType.Top
                                DefectBlobRows.Cells(C).Value = "Top"
                            Case Common.SurfaceType.IdentifyTopBottom
                                If TankData.Tank.Row(SinglePlateStruct.PlateCoor.Row - 1).Plates(SinglePlateStruct.PlateCoor.Plate - 1).DefectRectangles(X).TopSurfaceAverage <= 1 Then
                                    DefectBlobRows.Cells(C).Value = "Bottom"
                                ElseIf (TankData.Tank.Row(SinglePlateStruct.PlateCoor.Row - 1).Plates(SinglePlateStruct.PlateCoor.Plate - 1).DefectRectangles(X).TopSurfaceAverage >= 100 And TankData.Tank.Row(SinglePlateStruct.PlateCoor.Row - 1).Plates(SinglePlateStruct.PlateCoor.Plate - 1).DefectRectangles(X).TopSurfaceAverage <= 140) Then
                                    DefectBlobRows.Cells(C).Value = "Top"
                                ElseIf TankData.Tank.Row(SinglePlateStruct.PlateCoor.Row - 1).Plates(SinglePlateStruct.PlateCoor.Plate - 1).DefectRectangles(X).TopSurfaceAverage = 150 Then
                                    DefectBlobRows.Cells(C).Value = "Both"
                                ElseIf (TankData.Tank.Row(SinglePlateStruct.PlateCoor.Row - 1).Plates(SinglePlateStruct.PlateCoor.Plate - 1).DefectRectangles(X).TopSurfaceAverage > 1 And TankData.Tank.Row(SinglePlateStruct.PlateCoor.Row - 1).Plates(SinglePlateStruct.PlateCoor.Plate - 1).DefectRectangles(X).TopSurfaceAverage < 100) Then
                                    DefectBlobRows.Cells(C).Value = "Both"
                                End If
                        End Select
                        C += 1
                        DefectBlobRows.Cells(C).Value = Max
                        C += 1
                        DefectBlobRows.Cells(C).Value = DefectPicutres(X).Clone
                        C += 1
                        DataGridView1.Rows.Add(DefectBlobRows)
                        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Height = Math.Round(TankData.Tank.Row(SinglePlateStruct.PlateCoor.Row - 1).Plates(SinglePlateStruct.PlateCoor.Plate - 1).DefectRectangles(X).Rect.Height * 2, 0)
                        If DataGridView1.Rows(DataGridView1.Rows.Count - 1).Height > 100 Then DataGridView1.Rows(DataGridView1.Rows.Count - 1).Height = 100
                        If DataGridView1.Rows(DataGridView1.Rows.Count - 1).Height < (DataGridView1.Font.Height * 2.5) Then
                            DataGridView1.Rows(DataGridView1.Rows.Count - 1).Height = CInt(Math.Round(DataGridView1.Font.Height * 2.5))
                        End If
                    End If

                Next
                Try
                    ' Only the first DefectPoly entry's polygons are listed.
                    If TankData.Tank.Row(SinglePlateStruct.PlateCoor.Row - 1).Plates(SinglePlateStruct.PlateCoor.Plate - 1).DefectPoly Is Nothing = False Then
                        For X As Integer = 0 To TankData.Tank.Row(SinglePlateStruct.PlateCoor.Row - 1).Plates(SinglePlateStruct.PlateCoor.Plate - 1).DefectPoly(0).Poly.Length - 1
                            Dim Max As Integer = CInt(Math.Round(TankData.Tank.Row(SinglePlateStruct.PlateCoor.Row - 1).Plates(SinglePlateStruct.PlateCoor.Plate - 1).DefectPoly(0).Poly(X).Loss, 0))
                            If Max >= Common.CommonAtt.MinLossThreshold And Max <= Common.CommonAtt.MaxLossThreshold Then
                                Dim currentDefect As DataStruct.Polygon = TankData.Tank.Row(SinglePlateStruct.PlateCoor.Row - 1).Plates(SinglePlateStruct.PlateCoor.Plate - 1).DefectPoly(0).Poly(X)
                                Dim SurfaceSide As String = ConvertPlateReferenceToString(TankData.Tank.Row(SinglePlateStruct.PlateCoor.Row - 1).Plates(SinglePlateStruct.PlateCoor.Plate - 1).TankDatum)
                                If Common.CommonAtt.MachineUsed = Common.MachineType.FM3D Then
                                    Select Case Common.CommonAtt.CurrentSurface_3D
                                        Case Common.SurfaceType.Both
                                            If currentDefect.Poly Is Nothing = False Then
                                                AddDefectPolygonToDefectList(DataGridView1, currentDefect, "M - " & X.ToString, SurfaceSide)
                                            End If
                                        Case Common.SurfaceType.Bottom
                                            If currentDefect.SurfaceOrigin = 0 AndAlso currentDefect.Poly Is Nothing = False Then
                                                AddDefectPolygonToDefectList(DataGridView1, currentDefect, "M - " & X.ToString, SurfaceSide)
                                            End If
                                        Case Common.SurfaceType.Top
                                            If currentDefect.SurfaceOrigin = SurfaceSetting.SurfaceDataSetting.Top AndAlso currentDefect.Poly Is Nothing = False Then
                                                AddDefectPolygonToDefectList(DataGridView1, currentDefect, "M - " & X.ToString, SurfaceSide)
                                            End If
                                        Case Common.SurfaceType.IdentifyTopBottom
                                            If currentDefect.Poly Is Nothing = False Then
                                                AddDefectPolygonToDefectList(DataGridView1, currentDefect, "M - " & X.ToString, SurfaceSide)
                                            End If
                                        Case Else
                                            If currentDefect.Poly Is Nothing = False Then
                                                AddDefectPolygonToDefectList(DataGridView1, currentDefect, "M - " & X.ToString, SurfaceSide)
                                            End If
                                    End Select

                                End If
                            End If
                        Next
                    End If
                Catch ex As Exception
                End Try
            End If


        Catch ex As Exception
            ' Unlike the inner handlers, which swallow errors, a failure anywhere else in building
            ' the list is shown to the user.
            MessageBox.Show(ex.ToString)
        End Try

    End Sub
    ''' <summary>
    ''' Adds one grid row for a polygon defect, in the same column order as the rectangle rows. The
    ''' polygon is skipped when its rounded loss is outside the thresholds. Orienation is used only
    ''' to flip the thumbnail. The PlateRef column is worked out again from the current annular or
    ''' plate.
    ''' </summary>
    Private Sub AddDefectPolygonToDefectList(ByRef DataGridView1 As DataGridView, ByRef Polygon As DataStruct.Polygon, ByVal DefectID As String, ByVal Orienation As String)
        Dim Max As Integer = CInt(Math.Round(Polygon.Loss, 0))
        If Max < Common.CommonAtt.MinLossThreshold Or Max > Common.CommonAtt.MaxLossThreshold Then Exit Sub

        Dim ColumnNumber As Integer = 0
        Dim NewRowData As New DataGridViewRow()
        NewRowData.CreateCells(DataGridView1)
        NewRowData.Cells(ColumnNumber).Value = DefectID
        ColumnNumber += 1
        ' The polygon's smallest X is used as the X position.
        NewRowData.Cells(ColumnNumber).Value = Forms.FormParent.Measure_Display(PolygonDefect_GetLeft(Polygon.Poly))

        ColumnNumber += 1
        ' The Y position is the polygon's largest Y, which PolygonDefect_GetTop returns.
        NewRowData.Cells(ColumnNumber).Value = Forms.FormParent.Measure_Display(PolygonDefect_GetTop(Polygon.Poly))

        ColumnNumber += 1
        ' DrawAnnularPlate chooses whether the reference comes from the current annular's
        ' StartCorner or from the current plate's TankDatum.
        If Common.CommonAtt.DrawAnnularPlate = True Then
            NewRowData.Cells(ColumnNumber).Value = ConvertPlateReferenceToString(TankData.Annular_tracks.Annular(Common.CommonAtt.AnnularIndex).StartCorner)
            ColumnNumber += 1
        Else
            NewRowData.Cells(ColumnNumber).Value = ConvertPlateReferenceToString(TankData.Tank.Row(SinglePlateStruct.PlateCoor.Row - 1).Plates(SinglePlateStruct.PlateCoor.Plate - 1).TankDatum)
            ColumnNumber += 1
        End If


        ' The width and height are the polygon's bounding-box sizes, and Area below is their
        ' displayed product.
        NewRowData.Cells(ColumnNumber).Value = Forms.FormParent.Measure_Display(PolygonDefect_GetWidth(Polygon.Poly))

        Dim V As Object = NewRowData.Cells(ColumnNumber).Value
        ColumnNumber += 1
        NewRowData.Cells(ColumnNumber).Value = Forms.FormParent.Measure_Display(PolygonDefect_GetHeight(Polygon.Poly))
        Dim X2 As Object = NewRowData.Cells(ColumnNumber).Value
        ColumnNumber += 1

        NewRowData.Cells(ColumnNumber).Value = Math.Round(V * X2, Common.CommonAtt.dp)

        ColumnNumber += 1
        ' A SurfaceOrigin of 0 is Bottom and Top is Top. Any other origin is listed as Both.
        If Polygon.SurfaceOrigin = 0 Then
            NewRowData.Cells(ColumnNumber).Value = "Bottom"
        ElseIf Polygon.SurfaceOrigin = SurfaceSetting.SurfaceDataSetting.Top Then
            NewRowData.Cells(ColumnNumber).Value = "Top"
        Else
            NewRowData.Cells(ColumnNumber).Value = "Both"
        End If
        ColumnNumber += 1
        NewRowData.Cells(ColumnNumber).Value = Max

        ColumnNumber += 1

        'Create thumbnail of polygon
        Dim BmpWidth = 100
        ' The thumbnail is drawn 100 pixels high and then scaled by 90/100 on both sides, so a
        ' polygon twice as wide as tall becomes 180 by 90.
        Dim bmpHight = 90
        Dim fact As Double = bmpHight / BmpWidth

        Dim PolyBitmap As Bitmap = DrawPolygonNormalised(Polygon, BmpWidth, Orienation)

        NewRowData.Cells(ColumnNumber).Value = New Bitmap(PolyBitmap, New Size(PolyBitmap.Width * fact, bmpHight))

        DataGridView1.Rows.Add(NewRowData)
        ' Every polygon row is exactly as high as its thumbnail.
        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Height = bmpHight
    End Sub
    ''' <summary>
    ''' Renders a polygon defect into a bitmap sizeInPixels high, with the width following the
    ''' polygon's aspect ratio. The polygon is filled with a colour chosen from its Loss and
    ''' SurfaceOrigin and outlined in black. The bitmap is then flipped to match the plate reference
    ''' named in PlateOrientation.
    ''' </summary>
    Public Function DrawPolygonNormalised(ByVal Polygon As DataStruct.Polygon, ByVal sizeInPixels As Integer, ByVal PlateOrientation As String) As Bitmap
        'Get the polygon 
        'Draw the plate
        'Draw the defect


        Dim RectWidth As Double = PolygonDefect_GetWidth(Polygon.Poly)
        Dim RectHeight As Double = PolygonDefect_GetHeight(Polygon.Poly)
        Dim PolyFact As Double = RectWidth / RectHeight

        Dim bmpHight As Integer = sizeInPixels
        ' A polygon 40 wide and 20 tall drawn at size 100 gives a 200 by 100 bitmap.
        Dim bmpWidth As Integer = Math.Round(sizeInPixels * PolyFact, 0)

        Dim bmp As New Bitmap(bmpWidth, bmpHight)
        Dim g As Graphics = Graphics.FromImage(bmp)
        Try
            Dim NormalizedPoints As Point() = NormaliszePolygonPoints(Polygon, bmpWidth, bmpHight)
            Dim CColor As Color = CC.GetSurfaceIdentityColour(Polygon.Loss, Polygon.SurfaceOrigin, ColourClass.DefectDrawingColour.Colour)
            g.FillPolygon(New SolidBrush(CColor), NormalizedPoints)

            g.DrawPolygon(New Pen(Color.Black), NormalizedPoints)
        Finally
            ' The Graphics is disposed even when drawing fails, and the bitmap is returned either
            ' way.
            If g IsNot Nothing Then DirectCast(g, IDisposable).Dispose()
        End Try


        'Rotate the image to the plate reference
        Select Case PlateOrientation
            ' Top Left is flipped top to bottom (a 180 degree turn plus a horizontal flip), Top
            ' Right is turned 180 degrees, Bottom Left is left as drawn, and Bottom Right is
            ' mirrored left to right. Any other text leaves the bitmap unchanged.
            Case [Enum].GetName(GetType(PlateReference), 0).ToString.Replace("_", " ")
                bmp.RotateFlip(RotateFlipType.Rotate180FlipX)
            Case [Enum].GetName(GetType(PlateReference), 1).ToString.Replace("_", " ")
                bmp.RotateFlip(RotateFlipType.Rotate180FlipNone)
            Case [Enum].GetName(GetType(PlateReference), 2).ToString.Replace("_", " ")
            Case [Enum].GetName(GetType(PlateReference), 3).ToString.Replace("_", " ")
                bmp.RotateFlip(RotateFlipType.RotateNoneFlipX)
        End Select

        Return bmp
    End Function
    ''' <summary>
    ''' Maps a polygon's points into a bitmap of the given size. X runs from the bounding box's left
    ''' edge, and Y runs down from its largest Y, so larger Y values appear higher in the image. The
    ''' return type is not declared, so the result is an Object that DrawPolygonNormalised treats as
    ''' a Point array.
    ''' </summary>
    Private Function NormaliszePolygonPoints(ByVal Polygon As DataStruct.Polygon, ByVal bmpWidth As Integer, ByVal bmpHeight As Integer)
        If Polygon.Poly Is Nothing Then Return New Point(1)
        Dim RectLeft As Double = PolygonDefect_GetLeft(Polygon.Poly)
        Dim RectTop As Double = PolygonDefect_GetTop(Polygon.Poly)
        Dim RectWidth As Double = PolygonDefect_GetWidth(Polygon.Poly)
        Dim RectHeight As Double = PolygonDefect_GetHeight(Polygon.Poly)
        Dim NormalizedPoints(Polygon.Poly.Length - 1) As Point
        Dim internalCount As Integer = 0
        For Each CurrentPoint As Point In Polygon.Poly
            ' With the bounding box starting at left 10, width 40, and a 200 pixel wide bitmap, a
            ' point with X 30 maps to 20 / 40 * 200 = 100.
            NormalizedPoints(internalCount).X = CInt(((CurrentPoint.X - RectLeft) / RectWidth) * bmpWidth)
            ' With top 50, height 20 and a 100 pixel high bitmap, a point with Y 40 maps to 10 /
            ' 20 * 100 = 50.
            NormalizedPoints(internalCount).Y = CInt(((RectTop - CurrentPoint.Y) / RectHeight) * bmpHeight)
            internalCount += 1
        Next
        Return NormalizedPoints
    End Function
    ''' <summary>
    ''' Smallest X, with the search starting at 100000; an empty array returns 100000. For points
    ''' (10, 20), (50, 40) and (30, 60) it returns 10.
    ''' </summary>
    Public Function PolygonDefect_GetLeft(ByVal Poly As Point()) As Double
        Dim Left As Double = 100000.0
        For Each CurrentPoint As Point In Poly
            If CurrentPoint.X < Left Then Left = CurrentPoint.X
        Next
        Return Left
    End Function
    ''' <summary>
    ''' Largest X, with the search starting at 0, minus the smallest X. For the same three points it
    ''' is 50 - 10 = 40.
    ''' </summary>
    Public Function PolygonDefect_GetWidth(ByVal Poly As Point()) As Double
        Dim Right As Double = 0.0
        For Each CurrentPoint As Point In Poly
            If CurrentPoint.X > Right Then Right = CurrentPoint.X
        Next
        Return Math.Abs(Right - PolygonDefect_GetLeft(Poly))
    End Function
    ''' <summary>
    ''' Largest Y, with the search starting at 0; for the same points it is 60.
    ''' </summary>
    Public Function PolygonDefect_GetTop(ByVal Poly As Point()) As Double
        Dim Top As Double = 0.0
        For Each CurrentPoint As Point In Poly
            If CurrentPoint.Y > Top Then Top = CurrentPoint.Y
        Next
        Return Top
    End Function
    ''' <summary>
    ''' Largest Y minus smallest Y; for the same points it is 60 - 20 = 40.
    ''' </summary>
    Public Function PolygonDefect_GetHeight(ByVal Poly As Point()) As Double
        Dim bottom As Double = Double.MaxValue
        For Each CurrentPoint As Point In Poly
            If CurrentPoint.Y < bottom Then bottom = CurrentPoint.Y
        Next
        Return Math.Abs(PolygonDefect_GetTop(Poly) - bottom)
    End Function
    ''' <summary>
    ''' Gives a stored plate rectangle's X distance from the plate's reference corner. The plate's
    ''' size across X is its length for "H" plates and its width otherwise. The rectangle's X is
    ''' replaced by RotationDistance's point when it is rotated, and by its centre in
    ''' centre-measuring mode. Right-hand references measure from the far edge. Any error, or an
    ''' unknown reference, gives 0.
    ''' </summary>
    Public Function DistanceFromRefX(ByVal RowIndex As Integer, ByVal PlateIndex As Integer, ByVal PatchLoop As Integer, ByVal PlateRef As String) As Double
        Try
            Dim PlateWidth As Double 'Get the full width of the plate that is being checked
            If TankData.Tank.Row(RowIndex).Plates(PlateIndex).PlateOrientation = "H" Then
                With TankData.Tank.Row(RowIndex).Plates(PlateIndex)
                    PlateWidth = TankData.Tank.Row(RowIndex).Plates(PlateIndex).PlateLength
                End With
            Else
                With TankData.Tank.Row(RowIndex).Plates(PlateIndex)
                    PlateWidth = TankData.Tank.Row(RowIndex).Plates(PlateIndex).PlateWidth
                End With
            End If

            Dim X As Double = TankData.Tank.Row(RowIndex).Plates(PlateIndex).DefectRectangles(PatchLoop).Rect.X
            Dim Width As Double = TankData.Tank.Row(RowIndex).Plates(PlateIndex).DefectRectangles(PatchLoop).Rect.Width
            Dim Height As Double = TankData.Tank.Row(RowIndex).Plates(PlateIndex).DefectRectangles(PatchLoop).Rect.Height
            Dim OpePt As Point
            If TankData.Tank.Row(RowIndex).Plates(PlateIndex).DefectRectangles(PatchLoop).Rotaton > 0 Then
                OpePt = RotationDistance(X, TankData.Tank.Row(RowIndex).Plates(PlateIndex).DefectRectangles(PatchLoop).Rect.Y, Width, Height, TankData.Tank.Row(RowIndex).Plates(PlateIndex).DefectRectangles(PatchLoop).Rotaton)
                X = OpePt.X
            End If
            ' Centre mode takes precedence and uses the unrotated rectangle's centre, even when it
            ' is rotated.
            If Common.CommonAtt.MeasureDefectRectanglesCentre Then
                X = TankData.Tank.Row(RowIndex).Plates(PlateIndex).DefectRectangles(PatchLoop).Rect.X + (Width / 2)
            End If
            ' On a plate 2000 wide, X 300 gives 1700 for BR and TR, and 300 for BL and TL.
            Select Case PlateRef
                Case "BR"
                    DistanceFromRefX = PlateWidth - X
                Case "BL"
                    DistanceFromRefX = X
                Case "TL"
                    DistanceFromRefX = X
                Case "TR"
                    DistanceFromRefX = PlateWidth - X
            End Select
        Catch ex As Exception
            DistanceFromRefX = 0
        End Try
    End Function
    ''' <summary>
    ''' Y counterpart of DistanceFromRefX. The plate's size along Y is its width for "H" plates and
    ''' its length otherwise, and the bottom references measure from the far edge.
    ''' </summary>
    Public Function DistanceFromRefY(ByVal RowIndex As Integer, ByVal PlateIndex As Integer, ByVal PatchLoop As Integer, ByVal PlateRef As String) As Double
        Try
            Dim PlateLength As Double
            If TankData.Tank.Row(RowIndex).Plates(PlateIndex).PlateOrientation = "H" Then
                With TankData.Tank.Row(RowIndex).Plates(PlateIndex)
                    PlateLength = TankData.Tank.Row(RowIndex).Plates(PlateIndex).PlateWidth
                End With
            Else
                With TankData.Tank.Row(RowIndex).Plates(PlateIndex)
                    PlateLength = TankData.Tank.Row(RowIndex).Plates(PlateIndex).PlateLength
                End With
            End If

            Dim Y As Double = TankData.Tank.Row(RowIndex).Plates(PlateIndex).DefectRectangles(PatchLoop).Rect.Y
            Dim Width As Double = TankData.Tank.Row(RowIndex).Plates(PlateIndex).DefectRectangles(PatchLoop).Rect.Width
            Dim Height As Double = TankData.Tank.Row(RowIndex).Plates(PlateIndex).DefectRectangles(PatchLoop).Rect.Height
            Dim OpePt As Point
            If TankData.Tank.Row(RowIndex).Plates(PlateIndex).DefectRectangles(PatchLoop).Rotaton > 0 Then
                OpePt = RotationDistance(TankData.Tank.Row(RowIndex).Plates(PlateIndex).DefectRectangles(PatchLoop).Rect.X, Y, Width, Height, TankData.Tank.Row(RowIndex).Plates(PlateIndex).DefectRectangles(PatchLoop).Rotaton)
                Y = OpePt.Y
            End If
            If Common.CommonAtt.MeasureDefectRectanglesCentre Then
                Y = TankData.Tank.Row(RowIndex).Plates(PlateIndex).DefectRectangles(PatchLoop).Rect.Y + (Height / 2)
            End If
            ' On a plate 6000 long, Y 1000 gives 5000 for BR and BL, and 1000 for TL and TR.
            Select Case PlateRef
                Case "BR"
                    DistanceFromRefY = PlateLength - Y
                Case "BL"
                    DistanceFromRefY = PlateLength - Y
                Case "TL"
                    DistanceFromRefY = Y
                Case "TR"
                    DistanceFromRefY = Y
            End Select
        Catch ex As Exception
            DistanceFromRefY = 0
        End Try
    End Function

    ''' <summary>
    ''' Returns the point that DistanceFromRefX/Y use for a rotated rectangle, worked from its
    ''' centre and half-diagonal. Example: corner (0, 0), size 6 by 8, angle 90. The centre is (3,
    ''' 4), the half-diagonal 5 and the base angle 36.87. sin(53.13) = 0.8 gives XOffset 4 and YOffset 3, so
    ''' the result is (7, 1). Point holds integers, so the result is rounded.
    ''' </summary>
    Private Function RotationDistance(ByVal X As Double, ByVal Y As Double, ByVal PatchWidth As Double, ByVal PatchHeight As Double, ByVal RotationAngle As Integer) As Point
        Dim CentreX As Double = X + (PatchWidth / 2)
        Dim CentreY As Double = Y + (PatchHeight / 2)
        Dim DiagonalDistance As Double = Math.Sqrt((PatchWidth / 2) ^ 2 + (PatchHeight / 2) ^ 2)
        ' The base angle, in degrees, between the centre-to-corner diagonal and the vertical
        ' through the centre.
        Dim OgAangle As Double = GetAngle(PatchWidth / 2, CentreX, CentreY, DiagonalDistance)
        Dim NewYPosition As Double
        ' The sine of the rotation minus the base angle, times the half-diagonal, gives the
        ' horizontal offset from the centre; the vertical offset follows from Pythagoras.
        Dim SinAngle As Double = Math.Sin((RotationAngle - OgAangle) * (Math.PI / 180))
        Dim XOffset As Double = SinAngle * DiagonalDistance 'X
        Dim DistanceSquared As Double = DiagonalDistance ^ 2 - XOffset ^ 2
        Dim YOffset As Double = Math.Sqrt((Math.Sqrt(DistanceSquared ^ 2)))
        If DistanceSquared < 0 Then
            NewYPosition = CentreY - -YOffset
        Else
            NewYPosition = CentreY - YOffset
        End If
        ' Between 90 and 270 degrees past the base angle, the point is mirrored below the centre.
        ' In the 6 by 8 example turned 180 degrees, sin(143.13) = 0.6 gives XOffset 3 and YOffset
        ' 4. The Y result 0 is mirrored to 8, giving (6, 8).
        If ((RotationAngle > (90 + OgAangle)) And (RotationAngle < (270 + OgAangle))) Then
            NewYPosition = (2 * CentreY) - NewYPosition
        End If
        ' The offset is relative to the centre, so the centre X is added to get a plate
        ' coordinate.
        XOffset = XOffset + CentreX
        Return New Point With {.X = XOffset, .Y = NewYPosition}
    End Function
    ''' <summary>
    ''' Arcsine of opposite over radius, in degrees: 3 over 5 gives 36.87.
    ''' </summary>
    Private Function GetAngle(ByVal opposite As Double, ByVal CenX As Double, ByVal CenY As Double, ByVal radius As Double) As Double
        Return Math.Asin(opposite / radius) * (180 / Math.PI)
    End Function


End Class
