' Builds, draws and prints a single plate of TankData.Tank, using the shared
' SinglePlateStruct.PlateCoor record as the working state that the scale setup, the coordinate
' fill routines and the draw or print routines all read and write. The plate entry points follow
' one order: set Row and Plate, choose a scale, copy size, datum and orientation from the plate,
' fill plate coordinates, then track coordinates, then defect coordinates, and finally draw or
' print. Row and plate numbers arrive one-based and become zero-based indexes into Tank.Row and
' Plates. The move-path routines lay a red outline of the plate, its tracks and its Trans
' rectangles, shifted by an offset, over a stored bitmap, reading either PlateCoor or EditPlate.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing

Partial Public Class DrawPlate
    Inherits FillGraphicData

    ''' <summary>
    ''' Fills PlateCoor for the given one-based row and plate and returns it. Each stage after the
    ''' guard is wrapped, so a failure leaves later fields as they were and the partly filled record
    ''' is still returned. With ApplyToPlateView False the result is handed back but PlateCoor is
    ''' set back to its value on entry, so a caller can get a plate's geometry without replacing the
    ''' plate held for the view.
    ''' </summary>
    Public Function GenerateSinglePlate(ByVal Row As Integer, ByVal Plate As Integer, ByVal Ctrl As Control, ByVal Scale As Double, ByVal ShowNonScanned As Boolean, ByVal ApplyToPlateView As Boolean) As SinglePlateStruct.SinglePlate
        If Row < -1 Or Plate < -1 Then
            Return SinglePlateStruct.PlateCoor
        End If
        ' Holds the entry state of PlateCoor so it can be put back at the end when
        ' ApplyToPlateView is False.
        Dim tempPlate As SinglePlateStruct.SinglePlate = SinglePlateStruct.PlateCoor
        SinglePlateStruct.PlateCoor.Row = Row
        SinglePlateStruct.PlateCoor.Plate = Plate
        ' The caller's scale is divided by ten, so a Scale of 5 reaches SetScaleHor or
        ' SetScaleVert as 0.5.
        Scale /= 10.0#
        Try
            ' Only an orientation of exactly "H" selects horizontal scaling; any other value takes
            ' the vertical branch. Both get the plate length and zero-based indexes.
            If TankData.Tank.Row(Row - 1).Plates(Plate - 1).PlateOrientation = "H" Then
                SetScaleHor(Ctrl, CInt(TankData.Tank.Row(Row - 1).Plates(Plate - 1).PlateLength), Scale, SinglePlateStruct.PlateCoor.Row - 1, SinglePlateStruct.PlateCoor.Plate - 1)
            Else
                SetScaleVert(Ctrl, CInt(TankData.Tank.Row(Row - 1).Plates(Plate - 1).PlateLength), Scale, SinglePlateStruct.PlateCoor.Row - 1, SinglePlateStruct.PlateCoor.Plate - 1)
            End If
            SinglePlateStruct.PlateCoor.PlateWidth = CInt(TankData.Tank.Row(Row - 1).Plates(Plate - 1).PlateWidth)
            SinglePlateStruct.PlateCoor.PlateLen = CInt(TankData.Tank.Row(Row - 1).Plates(Plate - 1).PlateLength)
            ' A missing datum (ToUpper on Nothing throws) leaves PlateRef empty rather than
            ' abandoning the plate.
            Try
                SinglePlateStruct.PlateCoor.PlateRef = TankData.Tank.Row(Row - 1).Plates(Plate - 1).TankDatum.ToUpper
            Catch ex As Exception
                SinglePlateStruct.PlateCoor.PlateRef = ""
            End Try
            ' If the orientation can't be upper-cased, PlateOrient keeps whatever it held before,
            ' possibly from an earlier plate.
            Try
                SinglePlateStruct.PlateCoor.PlateOrient = TankData.Tank.Row(Row - 1).Plates(Plate - 1).PlateOrientation.ToUpper
            Catch ex As Exception

            End Try
            ' Runs only after scale, size, datum and orientation have been set on PlateCoor.
            FillPlateCoordinates(Ctrl)
            Try
                ' Track and Trans are reset to one default element first, so if the track fill
                ' throws they hold a single empty entry instead of the previous plate's
                ' rectangles.
                ReDim SinglePlateStruct.PlateCoor.Track(0)
                ReDim SinglePlateStruct.PlateCoor.Trans(0)
                FillTrackCoordinates(Row, Plate)
            Catch ex As Exception
            End Try
            ' Defects are filled only for plates that have a Track array.
            If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track IsNot Nothing Then
                Dim LastTrack As Integer
                Try
                    ' Index of the last track; an empty array gives -1, which is passed on
                    ' unchanged.
                    LastTrack = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track.Length - 1
                Catch ex As Exception
                    LastTrack = 0
                End Try
                Try
                    FillDefectCoordinates(Row, Plate, LastTrack)
                Catch ex As Exception
                End Try
            End If
        Catch ex As Exception

        End Try
        ' True leaves the new plate in PlateCoor, where DrawPlate and the move-path routines read
        ' it.
        If ApplyToPlateView = True Then
            Return SinglePlateStruct.PlateCoor
        Else
            Dim res As SinglePlateStruct.SinglePlate = SinglePlateStruct.PlateCoor
            SinglePlateStruct.PlateCoor = tempPlate
            Return res
        End If

    End Function

    ''' <summary>
    ''' Generates into PlateCoor and then draws it; Ctrl must be a PictureBox or the CType cast
    ''' throws, and that exception isn't caught here.
    ''' </summary>
    Public Sub DrawSinglePlate(ByVal Row As Integer, ByVal Plate As Integer, ByVal Ctrl As Control, ByVal Scale As Double, ByVal ShowNonScanned As Boolean)
        GenerateSinglePlate(Row, Plate, Ctrl, Scale, ShowNonScanned, True)
        DrawPlate(CType(Ctrl, PictureBox), ShowNonScanned)
    End Sub

    Public Sub DrawMovePath(ctrl As PictureBox, XOffset As Integer, YOffset As Integer)
        Try
            ' The frame is composed off-screen: stored plate bitmap first, then the red outline,
            ' then the whole frame is copied onto the control in one DrawImage call.
            Dim BMP As New Bitmap(ctrl.Width, ctrl.Height)
            Dim gr As Graphics = Graphics.FromImage(BMP)
            Dim gp As New GraphicsPath
            DrawPlatePath(gp, XOffset, YOffset)
            gr.DrawImage(Common.CommonAttributes.PLATEBMP, 0, 0)
            Dim myPen As Pen
            myPen = New Pen(Color.Red)
            myPen.Width = 2
            gr.DrawPath(myPen, gp)
            myPen.Dispose()
            ' Drawing through CreateGraphics isn't kept by the control, so the outline is lost on
            ' the next repaint of the PictureBox.
            Using ctrlGr As Graphics = ctrl.CreateGraphics
                ctrlGr.DrawImage(BMP, 0, 0)
            End Using
            gp.Dispose()
            gr.Flush()
            gr.Dispose()
            BMP.Dispose()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Adds the plate, track and Trans rectangles of PlateCoor to gp, each shifted by the offset.
    ''' RectangleF is a structure, so shifting the local copies leaves PlateCoor unchanged: a plate
    ''' at X 100 with XOffset 15 is added at X 115 while PlateDimens stays at 100.
    ''' </summary>
    Public Sub DrawPlatePath(gp As GraphicsPath, XOffset As Integer, YOffset As Integer)
        Try
            Dim Plate As New RectangleF
            Dim Track As New RectangleF
            Dim Trans As New RectangleF
            Plate = SinglePlateStruct.PlateCoor.PlateDimens
            Plate.X += XOffset
            Plate.Y += YOffset
            gp.AddRectangle(Plate)
            For i As Integer = 0 To SinglePlateStruct.PlateCoor.Track.Length - 1
                ' A bad track entry is skipped and the remaining tracks are still added.
                Try
                    Track = SinglePlateStruct.PlateCoor.Track(i).Rect
                    Track.X += XOffset
                    Track.Y += YOffset
                    gp.AddRectangle(Track)
                Catch ex As Exception
                End Try
            Next
            ' If Trans is Nothing, reading its Length throws and the method ends with only the
            ' plate and tracks in the path; a Nothing Track array instead lands in the outer
            ' handler before any Trans is added.
            Try
                For i As Integer = 0 To SinglePlateStruct.PlateCoor.Trans.Length - 1
                    Try
                        Trans = SinglePlateStruct.PlateCoor.Trans(i).Rect
                        Trans.X += XOffset
                        Trans.Y += YOffset
                        gp.AddRectangle(Trans)
                    Catch ex As Exception
                    End Try
                Next
            Catch ex As Exception
                Exit Sub
            End Try
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Same overlay as DrawMovePath, but outlines EditPlate over the stored edit bitmap.
    ''' </summary>
    Public Sub DrawEditMovePath(ctrl As PictureBox, XOffset As Integer, YOffset As Integer)
        Try
            Dim BMP As New Bitmap(ctrl.Width, ctrl.Height)
            Dim gr As Graphics = Graphics.FromImage(BMP)
            Dim gp As New GraphicsPath
            DrawEditPlatePath(gp, XOffset, YOffset)
            gr.DrawImage(Common.CommonAtt.EDITPLATEBMP, 0, 0)
            Dim myPen As Pen
            myPen = New Pen(Color.Red)
            myPen.Width = 2
            gr.DrawPath(myPen, gp)
            myPen.Dispose()
            Using ctrlGr As Graphics = ctrl.CreateGraphics
                ctrlGr.DrawImage(BMP, 0, 0)
            End Using
            gp.Dispose()
            gr.Flush()
            gr.Dispose()
            BMP.Dispose()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Reads EditPlate instead of PlateCoor; the same offset, skip and early-exit rules as
    ''' DrawPlatePath apply.
    ''' </summary>
    Public Sub DrawEditPlatePath(gp As GraphicsPath, XOffset As Integer, YOffset As Integer)
        Try
            Dim Plate As New RectangleF
            Dim Track As New RectangleF
            Dim Trans As New RectangleF
            Plate = SinglePlateStruct.EditPlate.PlateDimens
            Plate.X += XOffset
            Plate.Y += YOffset
            gp.AddRectangle(Plate)
            For i As Integer = 0 To SinglePlateStruct.EditPlate.Track.Length - 1
                Try
                    Track = SinglePlateStruct.EditPlate.Track(i).Rect
                    Track.X += XOffset
                    Track.Y += YOffset
                    gp.AddRectangle(Track)
                Catch ex As Exception
                End Try
            Next
            Try
                For i As Integer = 0 To SinglePlateStruct.EditPlate.Trans.Length - 1
                    Try
                        Trans = SinglePlateStruct.EditPlate.Trans(i).Rect
                        Trans.X += XOffset
                        Trans.Y += YOffset
                        gp.AddRectangle(Trans)
                    Catch ex As Exception
                    End Try
                Next
            Catch ex As Exception
                Exit Sub
            End Try
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Lays out one plate for a print page in PlateCoor, prints it through e.Graphics, then
    ''' restores the PlateCoor saved in TempPlate.
    ''' </summary>
    Public Sub PrintSinglePlate(ByVal Row As Integer, ByVal Plate As Integer, ByVal Ctrl As Control, ByVal g As Graphics, ByVal e As PrintPageEventArgs)
        SinglePlateStruct.TempPlate = SinglePlateStruct.PlateCoor
        Row -= 1
        Plate -= 1
        Dim Scale As Double
        ' ScaleLen and ScaleWidth are both reassigned below; what counts is control pixels per
        ' unit of plate length (ScaleLen) and per unit of plate width (ScaleWidth).
        Dim ScaleLen As Double = Ctrl.Width / Ctrl.Height
        Dim ScaleWidth As Double = TankData.Tank.Row(Row).Plates(Plate).PlateLength / TankData.Tank.Row(Row).Plates(Plate).PlateWidth
        ScaleLen = Ctrl.Width / TankData.Tank.Row(Row).Plates(Plate).PlateLength
        ScaleWidth = Ctrl.Height / TankData.Tank.Row(Row).Plates(Plate).PlateWidth
        ' Picks a print scale from those ratios. With an 800x600 control: length 2000 and width
        ' 1000 give 0.4 and 0.6, so the first test gives 0.44; length 4000 and width 2000 give 0.2
        ' and 0.3, no threshold test passes and ScaleLen < ScaleWidth gives 0.83; length 2500 and
        ' width 2000 give 0.32 and 0.3, ending at 0.4.
        If ScaleLen > 0.58 Or ScaleWidth > 0.58 Then
            Scale = 0.44
        ElseIf ScaleLen > 0.4 And ScaleWidth > 0.23 Then
            Scale = 0.4
        ElseIf ScaleLen > 0.4 Or ScaleWidth > 0.5 Then
            Scale = 0.8
        ElseIf ScaleLen > 0.4 Or ScaleWidth > 0.6 Then
            Scale = 0.5
        ElseIf ScaleLen < ScaleWidth Then
            Scale = 0.83
        Else
            Scale = 0.4
        End If
        ' Printing always uses horizontal scaling, measured on the longer of length and width,
        ' whatever the plate's orientation.
        If TankData.Tank.Row(Row).Plates(Plate).PlateLength > TankData.Tank.Row(Row).Plates(Plate).PlateWidth Then
            SetScaleHor(Ctrl, CInt(TankData.Tank.Row(Row).Plates(Plate).PlateLength), Scale, Row, Plate)
        Else
            SetScaleHor(Ctrl, CInt(TankData.Tank.Row(Row).Plates(Plate).PlateWidth), Scale, Row, Plate)
        End If
        ' The on-screen scroll offsets are zeroed for the print layout.
        SinglePlateStruct.PlateCoor.HorScroll = 0
        SinglePlateStruct.PlateCoor.VertScroll = 0
        ' PlateCoor keeps one-based numbers while the locals are now zero-based.
        SinglePlateStruct.PlateCoor.Row = Row + 1
        SinglePlateStruct.PlateCoor.Plate = Plate + 1
        SinglePlateStruct.PlateCoor.PlateWidth = CInt(TankData.Tank.Row(Row).Plates(Plate).PlateWidth)
        SinglePlateStruct.PlateCoor.PlateLen = CInt(TankData.Tank.Row(Row).Plates(Plate).PlateLength)
        SinglePlateStruct.PlateCoor.PlateRef = TankData.Tank.Row(Row).Plates(Plate).TankDatum.ToUpper
        SinglePlateStruct.PlateCoor.PlateOrient = TankData.Tank.Row(Row).Plates(Plate).PlateOrientation.ToUpper
        Dim LastTrack As Integer
        If TankData.Tank.Row(Row).Plates(Plate).Track IsNot Nothing Then
            LastTrack = TankData.Tank.Row(Row).Plates(Plate).Track.Length - 1
        Else
            ' -1 marks a plate with no Track array and sends it to the default arrays below.
            LastTrack = -1
        End If
        FillPlateCoordinatesPRINT(Ctrl, 0)
        ' Only plates with at least one track get track and defect coordinates. With none,
        ' Track is set to two default entries and Trans to one.
        If LastTrack >= 0 Then
            FillTrackCoordinatesPRINT(Row + 1, Plate + 1)
            FillDefectCoordinatesPRINT(Row + 1, Plate + 1, LastTrack)
        Else
            ReDim SinglePlateStruct.PlateCoor.Track(1)
            ReDim SinglePlateStruct.PlateCoor.Trans(0)
        End If
        PrintPlate(Ctrl, e.Graphics, e)
        ' Puts back the layout that was in PlateCoor before printing.
        SinglePlateStruct.PlateCoor = SinglePlateStruct.TempPlate
    End Sub

    ''' <summary>
    ''' Prints one plate at a fixed 0.8 scale, shifted horizontally by offsetX, through the
    ''' five-argument PrintVacPlate overload. Unlike PrintSinglePlate it leaves this plate's layout
    ''' in PlateCoor and does not zero the scroll offsets.
    ''' </summary>
    Public Sub PrintVacPlate(ByVal Row As Integer, ByVal Plate As Integer, ByVal Ctrl As Control, ByVal g As Graphics, ByVal e As PrintPageEventArgs, ByVal offsetX As Double)
        SinglePlateStruct.PlateCoor.Row = Row
        SinglePlateStruct.PlateCoor.Plate = Plate
        Dim Scale As Double = 0.8
        SetScaleHor(Ctrl, CInt(TankData.Tank.Row(Row - 1).Plates(Plate - 1).PlateLength), Scale, SinglePlateStruct.PlateCoor.Row - 1, SinglePlateStruct.PlateCoor.Plate - 1)
        SinglePlateStruct.PlateCoor.PlateWidth = CInt(TankData.Tank.Row(Row - 1).Plates(Plate - 1).PlateWidth)
        SinglePlateStruct.PlateCoor.PlateLen = CInt(TankData.Tank.Row(Row - 1).Plates(Plate - 1).PlateLength)
        SinglePlateStruct.PlateCoor.PlateRef = TankData.Tank.Row(Row - 1).Plates(Plate - 1).TankDatum.ToUpper
        SinglePlateStruct.PlateCoor.PlateOrient = TankData.Tank.Row(Row - 1).Plates(Plate - 1).PlateOrientation.ToUpper
        Dim LastTrack As Integer = 0
        If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track IsNot Nothing Then
            LastTrack = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track.Length - 1
        End If
        FillPlateCoordinatesPRINT(Ctrl, offsetX)
        ' Unlike PrintSinglePlate, an empty but non-Nothing Track array still goes to the track
        ' and defect fills, with LastTrack -1.
        If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track IsNot Nothing Then
            FillTrackCoordinatesPRINT(Row, Plate)
            FillDefectCoordinatesPRINT(Row, Plate, LastTrack)
        Else
            ReDim SinglePlateStruct.PlateCoor.Track(1)
            ReDim SinglePlateStruct.PlateCoor.Trans(0)
        End If
        ' offsetX is rounded to an Integer with CInt's round-half-to-even rule, so 12.5 becomes
        ' 12.
        PrintVacPlate(Ctrl, e.Graphics, Row, Plate, CInt(offsetX))
    End Sub

    ''' <summary>
    ''' Lays out and draws a plate with FillCompPlateCoordinates in place of FillPlateCoordinates,
    ''' always passing True for ShowNonScanned. TempPlate receives the earlier PlateCoor first.
    ''' </summary>
    Public Sub DrawPRIPlate(ByVal Row As Integer, ByVal Plate As Integer, ByVal Ctrl As Control, ByVal Scale As Double)
        SinglePlateStruct.TempPlate = SinglePlateStruct.PlateCoor
        SinglePlateStruct.PlateCoor.Row = Row
        SinglePlateStruct.PlateCoor.Plate = Plate
        Scale /= 10.0#
        If TankData.Tank.Row(SinglePlateStruct.PlateCoor.Row - 1).Plates(SinglePlateStruct.PlateCoor.Plate - 1).PlateOrientation = "H" Then
            SetScaleHor(Ctrl, CInt(TankData.Tank.Row(Row - 1).Plates(Plate - 1).PlateLength), Scale, SinglePlateStruct.PlateCoor.Row - 1, SinglePlateStruct.PlateCoor.Plate - 1)
        Else
            SetScaleVert(Ctrl, CInt(TankData.Tank.Row(Row - 1).Plates(Plate - 1).PlateLength), Scale, SinglePlateStruct.PlateCoor.Row - 1, SinglePlateStruct.PlateCoor.Plate - 1)
        End If
        SinglePlateStruct.PlateCoor.PlateWidth = CInt(TankData.Tank.Row(Row - 1).Plates(Plate - 1).PlateWidth)
        SinglePlateStruct.PlateCoor.PlateLen = CInt(TankData.Tank.Row(Row - 1).Plates(Plate - 1).PlateLength)
        SinglePlateStruct.PlateCoor.PlateRef = TankData.Tank.Row(Row - 1).Plates(Plate - 1).TankDatum.ToUpper
        SinglePlateStruct.PlateCoor.PlateOrient = TankData.Tank.Row(Row - 1).Plates(Plate - 1).PlateOrientation.ToUpper
        FillCompPlateCoordinates(Ctrl)
        ' A failed track fill leaves Track as a single default element.
        Try
            FillTrackCoordinates(Row, Plate)
        Catch ex As Exception
            ReDim SinglePlateStruct.PlateCoor.Track(0)
        End Try
        Try
            ' A Nothing Track array throws here, so defect filling is skipped.
            Dim LastTrack As Integer = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track.Length - 1
            FillDefectCoordinates(Row, Plate, LastTrack)
        Catch ex As Exception
        End Try
        DrawPlate(CType(Ctrl, PictureBox), True)
    End Sub

    ''' <summary>
    ''' Centres the PriPlate rectangle in the control, then adds the scroll offsets: HorScroll to X
    ''' and PreviousVScrollBarValue to Y. Horizontal plates are laid out with length across, others
    ''' with length down.
    ''' </summary>
    Private Sub PrimaryFillPlateCoordinates(ByVal Ctrl As Control)
        Dim HorScroll, RefPos As Integer
        HorScroll = SinglePlateStruct.PriPlate.HorScroll
        If TankData.Tank.Row(SinglePlateStruct.PriPlate.Row - 1).Plates(SinglePlateStruct.PriPlate.Plate - 1).PlateOrientation = "H" Then
            ' Example: control 600x400, PlateLen 2000, PlateWidth 1000, Scale 0.2 give Width 400
            ' and Height 200, Y = 200 - 100 + vertical scroll, and RefPos = 300 - 200 = 100, so X
            ' = 100 + HorScroll.
            SinglePlateStruct.PriPlate.PlateDimens.Y = CSng(Ctrl.Height / 2 - SinglePlateStruct.PriPlate.PlateWidth * SinglePlateStruct.PriPlate.Scale / 2 + SinglePlateStruct.PriPlate.PreviousVScrollBarValue)
            SinglePlateStruct.PriPlate.PlateDimens.Width = CSng(SinglePlateStruct.PriPlate.PlateLen * SinglePlateStruct.PriPlate.Scale)
            SinglePlateStruct.PriPlate.PlateDimens.Height = CSng(SinglePlateStruct.PriPlate.PlateWidth * SinglePlateStruct.PriPlate.Scale)
            RefPos = CInt(Ctrl.Width / 2 - SinglePlateStruct.PriPlate.PlateDimens.Width / 2)
            SinglePlateStruct.PriPlate.PlateDimens.X = CSng(RefPos + HorScroll)
        Else
            SinglePlateStruct.PriPlate.PlateDimens.Width = CSng(SinglePlateStruct.PriPlate.PlateWidth * SinglePlateStruct.PriPlate.Scale)
            SinglePlateStruct.PriPlate.PlateDimens.Height = CSng(SinglePlateStruct.PriPlate.PlateLen * SinglePlateStruct.PriPlate.Scale)
            SinglePlateStruct.PriPlate.PlateDimens.Y = CSng(Ctrl.Height / 2 - SinglePlateStruct.PriPlate.PlateLen * SinglePlateStruct.PriPlate.Scale / 2 + SinglePlateStruct.PriPlate.PreviousVScrollBarValue)
            ' Same centring with width and length swapped on screen.
            RefPos = CInt((Ctrl.Width - SinglePlateStruct.PriPlate.PlateDimens.Width) / 2)
            SinglePlateStruct.PriPlate.PlateDimens.X = CSng(RefPos + HorScroll)
        End If
        ' Forces a full garbage collection on every call.
        GC.Collect()
    End Sub

End Class
