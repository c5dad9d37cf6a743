' Loads a second tank beside the one already open and draws both for comparison. LoadSecTank first
' parks the open tank's seven TankData structures in their TEMP_ fields and GraphicsData.DrawData
' in DrawDataTemp, clears the live ones and calls FormParent.LoadProcess. It then fills and draws
' the loaded tank as the secondary, puts the open tank back and fills it as the primary, keeping
' both draw results in ComparasonTankSEC and ComparasonTankPRI. Refresh repeats those fills and
' draws for SecTank and PriTank once ComparisonLoaded is set, and DrawTransparent overlays
' SECcompBMP on PRIcompBMP. LoadSecTank and Refresh draw with scroll offsets at 0 and ZoomFactor
' at CompareScale, then restore the user's values, since these shared values would otherwise stay
' changed for the rest of the program.
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Drawing.Imaging
Imports FloormapVS.Common
Public Class CompareTank

    ''' <summary>
    ''' Zoom used for every comparison fill and draw in place of the user's ZoomFactor; the Integer
    ''' 1 is widened to Double when assigned.
    ''' </summary>
    Private CompareScale As Integer = 1

    Public Function LoadSecTank(ByVal PB As System.Windows.Forms.PictureBox, ByVal PRIThumb As System.Windows.Forms.PictureBox, ByVal SECThumb As System.Windows.Forms.PictureBox) As Boolean
        ' The scroll offsets and zoom factor are kept at their full value, so they are restored
        ' exactly.
        Dim tempX As Double = CommonAtt.ScrollOffsetX
        Dim tempY As Double = CommonAtt.ScrollOffsetY
        Dim TempZoom = CommonAtt.ZoomFactor
        ' Set just after DrawData is copied to DrawDataTemp, so the Catch block puts tank and draw
        ' data back only once those copies belong to this call; an exception earlier leaves the
        ' live data untouched.
        Dim Swapped As Boolean = False
        Try
            Dim GD As New GraphicsData
            Dim DC As New DrawComparison
            Dim FG As New FillGraphicData


            CommonAtt.ScrollOffsetX = 0.0
            CommonAtt.ScrollOffsetY = 0.0
            CommonAtt.ZoomFactor = CompareScale

            ' All seven structures are parked before the live ones are replaced with empty
            ' objects; afterwards the loaded tank is taken from TankData.Tank, and these TEMP_
            ' copies are the only way back to the open tank.
            TankData.TEMP_North = TankData.North
            TankData.TEMP_Thick = TankData.Thick
            TankData.TEMP_Tank = TankData.Tank
            TankData.TEMP_VacTank = TankData.VacTank
            TankData.TEMP_EditTank = TankData.EditTank
            TankData.TEMP_LayoutTank = TankData.LayoutTank
            TankData.TEMP_Annular_tracks = TankData.Annular_tracks

            'retain transfer data 
            'restore

            GraphicsData.DrawDataTemp = GraphicsData.DrawData
            Swapped = True
            GraphicsData.DrawData = New DrawStruct.Tank

            CommonAtt.DefectCheck = True
            TankData.North = New NorthDirection.North
            TankData.Thick = New DataStruct.TankThickness
            TankData.Tank = New DataStruct.Tank
            TankData.VacTank = New DataStruct.Tank
            TankData.EditTank = New DataStruct.Tank
            TankData.LayoutTank = New DataStruct.Tank
            TankData.Annular_tracks = New DataStruct.Outer_Annulars_track_data
            ' DrawWithLoad stays False through the load and both fills, and is set back to True on
            ' the normal path and, when Swapped is set, in the Catch block.
            Form1.DrawWithLoad = False
            FormParent.Update()


            Dim Loaded As Boolean = FormParent.LoadProcess(False)
            If Loaded Then
                ' The order matters: FillControl and SECDrawControl run while TankData.Tank is the
                ' loaded tank, and DrawData is captured into ComparasonTankSEC before the open
                ' tank is put back and filled over it.
                TankData.SecTank = TankData.Tank
                FG.FillControl(FormParent.PictureBox14, True, False, False)
                GraphicsData.ComparasonTankSEC = GraphicsData.DrawData
                DC.SECDrawControl(FormParent.PictureBox14, True)

                TankData.North = TankData.TEMP_North
                TankData.Thick = TankData.TEMP_Thick
                TankData.Tank = TankData.TEMP_Tank
                TankData.VacTank = TankData.TEMP_VacTank
                TankData.EditTank = TankData.TEMP_EditTank
                TankData.LayoutTank = TankData.TEMP_LayoutTank
                TankData.Annular_tracks = TankData.TEMP_Annular_tracks

                FG.FillControl(FormParent.PictureBox14, True, False, False)

                GraphicsData.ComparasonTankPRI = GraphicsData.DrawData
                GraphicsData.DrawData = New DrawStruct.Tank
                TankData.PriTank = TankData.Tank

                FormParent.PictureBox14.Image = CommonAtt.PRIcompBMP
                FormParent.Label68.Text = "Primary Tank: " & TankData.PriTank.TankID & vbCrLf & "Date: " & TankData.PriTank.InspDate & vbCrLf & "Company: " & TankData.PriTank.Company
                FormParent.Label69.Text = "Comparison Tank: " & TankData.SecTank.TankID & vbCrLf & "Date: " & TankData.SecTank.InspDate & vbCrLf & "Company: " & TankData.SecTank.Company
                CommonAtt.ComparisonLoaded = True
                ' TabPages(5) is the sixth page, enabled only once a comparison has loaded; when
                ' GroupBox13 is under 10 pixels high, Button13's Click handler is run as if
                ' pressed.
                FormParent.TabControl1.TabPages(5).Enabled = True
                If (FormParent.GroupBox13.Height < 10) Then
                    FormParent.Button13.PerformClick()
                End If
            End If
            TankData.Tank = New DataStruct.Tank
            GraphicsData.DrawData = New DrawStruct.Tank

            ' This restore runs whether or not LoadProcess succeeded, so a False result still
            ' leaves the open tank and its earlier draw data live; after a success it repeats the
            ' restore done above.
            TankData.North = TankData.TEMP_North
            TankData.Thick = TankData.TEMP_Thick
            TankData.Tank = TankData.TEMP_Tank
            TankData.VacTank = TankData.TEMP_VacTank
            TankData.EditTank = TankData.TEMP_EditTank
            TankData.LayoutTank = TankData.TEMP_LayoutTank
            TankData.Annular_tracks = TankData.TEMP_Annular_tracks

            GraphicsData.DrawData = GraphicsData.DrawDataTemp

            CommonAtt.ScrollOffsetX = tempX
            CommonAtt.ScrollOffsetY = tempY
            CommonAtt.ZoomFactor = TempZoom

            Form1.DrawWithLoad = True
            PB.Cursor = Cursors.Default
            FormParent.RedrawComparisonTank()

            ' The function returns the result of LoadProcess.
            LoadSecTank = Loaded
        Catch ex As Exception
            ' On an exception, the saved tank, draw data, zoom and scroll values are put back. The
            ' function returns the last value assigned to LoadSecTank.
            If Swapped Then
                TankData.North = TankData.TEMP_North
                TankData.Thick = TankData.TEMP_Thick
                TankData.Tank = TankData.TEMP_Tank
                TankData.VacTank = TankData.TEMP_VacTank
                TankData.EditTank = TankData.TEMP_EditTank
                TankData.LayoutTank = TankData.TEMP_LayoutTank
                TankData.Annular_tracks = TankData.TEMP_Annular_tracks
                GraphicsData.DrawData = GraphicsData.DrawDataTemp
                Form1.DrawWithLoad = True
            End If
            CommonAtt.ScrollOffsetX = tempX
            CommonAtt.ScrollOffsetY = tempY
            CommonAtt.ZoomFactor = TempZoom
            MsgBox(ex.ToString)
            PB.Cursor = Cursors.Default
            GC.Collect()
        End Try
    End Function

    Public Function ThumbnailCallback() As Boolean
        Return False
    End Function

    ''' <summary>
    ''' The secondary is drawn onto a white bitmap first because a new Bitmap starts fully
    ''' transparent, so areas SECcompBMP leaves transparent come out white in its thumbnail;
    ''' PRIcompBMP is used as it is.
    ''' </summary>
    Private Sub DrawThumbnails(ByVal PRIThumb As System.Windows.Forms.PictureBox, ByVal SECThumb As System.Windows.Forms.PictureBox)
        ' FULL SIZE COMPARISON TANKS THUMBNAILS

        Dim myCallback As New Image.GetThumbnailImageAbort(AddressOf ThumbnailCallback)
        ' GetThumbnailImage returns an image of exactly the box's size, so an 800 by 400 bitmap in
        ' a 200 by 200 box is scaled by a quarter across and a half down, and its proportions are
        ' not kept.
        PRIThumb.BackgroundImage = CommonAtt.PRIcompBMP.GetThumbnailImage(PRIThumb.Width, PRIThumb.Height, myCallback, IntPtr.Zero)

        'FORMALIZE COMPARISON IMAGE
        Dim secondaryOnWhite As New Bitmap(CommonAtt.SECcompBMP.Width, CommonAtt.SECcompBMP.Height)
        Dim mainFigure As Graphics = Graphics.FromImage(secondaryOnWhite)
        mainFigure.Clear(Color.White)
        mainFigure.DrawImage(CommonAtt.SECcompBMP, 0, 0)

        SECThumb.BackgroundImage = secondaryOnWhite.GetThumbnailImage(SECThumb.Width, SECThumb.Height, myCallback, IntPtr.Zero)
        mainFigure.Dispose()
        secondaryOnWhite.Dispose()

    End Sub

    ''' <summary>
    ''' FullRefresh True refills both tanks and replaces ComparasonTankSEC and ComparasonTankPRI;
    ''' False skips FillControl, leaves those as they were and only repeats the two DrawControl
    ''' calls and the thumbnails. Draw is passed on as FillControl's last argument.
    ''' </summary>
    Public Sub Refresh(ByVal PRIThumb As System.Windows.Forms.PictureBox, ByVal SECThumb As System.Windows.Forms.PictureBox, ByVal FullRefresh As Boolean, ByVal Draw As Boolean)


        Dim FG As New FillGraphicData
        'to refresh CompPicBox when old defect threshold is changed on the comparison tank array
        ' PRIcompBMP as current.tank, SECcompBMP as sec tank

        If CommonAtt.ComparisonLoaded Then
            Dim GD As New GraphicsData
            Dim DC As New DrawComparison
            Dim tempX As Double = CommonAtt.ScrollOffsetX
            Dim tempY As Double = CommonAtt.ScrollOffsetY
            Dim TempZoom = CommonAtt.ZoomFactor

            CommonAtt.ScrollOffsetX = 0.0
            CommonAtt.ScrollOffsetY = 0.0
            CommonAtt.ZoomFactor = CompareScale

            GraphicsData.DrawDataTemp = GraphicsData.DrawData
            TankData.TEMP_Tank = TankData.Tank
            CommonAtt.DefectCheck = True

            Form1.DrawWithLoad = False

            TankData.Tank = TankData.SecTank
            If FullRefresh = True Then
                FG.FillControl(FormParent.PictureBox14, True, False, Draw)
                GraphicsData.ComparasonTankSEC = GraphicsData.DrawData
            End If

            DC.SECDrawControl(FormParent.PictureBox14, True)
            ' ZoomFactor is set to CompareScale again before the primary, so both tanks are
            ' handled at the same zoom even if the secondary pass changed it.
            CommonAtt.ZoomFactor = CompareScale
            TankData.Tank = TankData.PriTank

            If FullRefresh = True Then
                FG.FillControl(FormParent.PictureBox14, True, False, Draw)
                GraphicsData.ComparasonTankPRI = GraphicsData.DrawData
            End If

            DC.PRIDrawControl(FormParent.PictureBox14, True)
            DrawThumbnails(PRIThumb, SECThumb)

            TankData.Tank = TankData.TEMP_Tank
            GraphicsData.DrawData = GraphicsData.DrawDataTemp

            CommonAtt.ScrollOffsetX = tempX
            CommonAtt.ScrollOffsetY = tempY
            CommonAtt.ZoomFactor = TempZoom
            Form1.DrawWithLoad = True
        End If
        Try
            FormParent.Cursor = Cursors.Default
        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Draws PRIcompBMP unscaled into an offscreen bitmap the size of PB, blends SECcompBMP over it
    ''' and copies the result to PB through CreateGraphics; that drawing is not kept, so PB's next
    ''' repaint replaces it.
    ''' </summary>
    Public Sub DrawTransparent(ByVal PB As System.Windows.Forms.PictureBox, ByVal TransparanceyValue As Integer)


        Dim grfxs As Graphics = PB.CreateGraphics
        Dim DGD As New DrawGraphicData
        Dim bmp As New Bitmap(PB.Width, PB.Height)
        Dim g As Graphics = Graphics.FromImage(bmp)

        g.DrawImage(CommonAtt.PRIcompBMP, 0, 0)

        ' Only the alpha row differs from identity: / divides as floating point, so
        ' TransparanceyValue 40 gives 0.4 and an opaque secondary pixel becomes 40% opaque over
        ' the primary; 0 hides the secondary and 100 draws it unchanged.
        Dim colorMatrixElements As Single()() = {New Single() {1, 0, 0, 0, 0}, New Single() {0, 1, 0, 0, 0}, New Single() {0, 0, 1, 0, 0}, New Single() {0, 0, 0, TransparanceyValue / 100, 0}, New Single() {0, 0, 0, 0, 1}}
        Dim colorMatrix As New ColorMatrix(colorMatrixElements)

        'using matrix to ablet transparancy of sec images in comparisons
        Dim srcRect As New Rectangle() With { _
            .X = 0, _
            .Y = 0, _
            .Width = PB.Width, _
            .Height = PB.Height _
        }


        Dim imgAtt As New ImageAttributes()
        imgAtt.SetColorMatrix(colorMatrix, ColorMatrixFlag.[Default], ColorAdjustType.Bitmap)

        Dim loc As New Point() With { _
            .X = 0, _
            .Y = 0 _
        }


        g.DrawImage(CommonAtt.SECcompBMP, srcRect, 0.0F, 0.0F, CommonAtt.SECcompBMP.Width, CommonAtt.SECcompBMP.Height, GraphicsUnit.Pixel, imgAtt)

        grfxs.DrawImage(bmp, 0, 0)
        g.Dispose()
        grfxs.Dispose()
        imgAtt.Dispose()
        bmp.Dispose()
        bmp = Nothing

    End Sub

End Class
