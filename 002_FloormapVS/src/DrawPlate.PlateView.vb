' Renders the single-plate view of a tank floor into an off-screen bitmap and hands the finished
' image to a PictureBox. DrawPlate layers everything in a fixed order: the reference drawing, the
' plate fill, vacuum boxes, tracks, transverses, an optional defect overlay pass, datum arrows,
' polygons, patches, picture references, UT prove-up areas, defect rectangles and the zoom frame.
' Later layers paint over earlier ones. Row and plate numbers in SinglePlateStruct.PlateCoor and
' Common.CommonAtt are 1-based and become array indices by subtracting one. DrawBarePlate makes a
' reduced image of the plate with only its vacuum boxes, and DrawCrackString writes the
' measurement label for one vacuum box beside the side it belongs to.
Imports MilaBex
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.Math

Partial Public Class DrawPlate
    Inherits FillGraphicData

    Sub DrawPlate(ByVal Ctrl As PictureBox, ByVal ShowNonScanned As Boolean)

        ' Nothing is drawn and the control keeps its old image while no parent form exists.
        If Not Forms.FormParent Is Nothing Then
            Dim d2 As New ColourClass()
            ' The back buffer is rebuilt when it is missing or no longer matches the control size.
            ' It is disposed and set to Nothing at the end of every call, so in practice a fresh
            ' bitmap is made each time.
            If BackBufferDrawPlate Is Nothing Then
                BackBufferDrawPlate = New Bitmap(Ctrl.Width, Ctrl.Height)
            End If
            If BackBufferDrawPlate.Width <> Ctrl.Width Or BackBufferDrawPlate.Height <> Ctrl.Height Then
                BackBufferDrawPlate = New Bitmap(Ctrl.Width, Ctrl.Height)
            End If
            ' All later drawing goes through gPlate, which paints onto the back buffer and starts
            ' from a white background.
            gPlate = Graphics.FromImage(BackBufferDrawPlate)
            gPlate.Clear(Color.White)

            Try


                ' The reference drawing goes first so the plate and everything after it paint over
                ' it. A failure here is swallowed so the plate itself still appears.
                Call DrawPlateRef(gPlate)

            Catch ex As Exception

            End Try


            Try


                If TankData.NotComments.Row IsNot Nothing Then

                    ' A plate with an empty comment whose operator equals NotAvailableString is
                    ' marked as non-existent with the bExist brush. Every other plate gets the
                    ' normal Nb fill. Both cases get the same outline.
                    If TankData.NotComments.Row(SinglePlateStruct.PlateCoor.Row - 1).Plates(SinglePlateStruct.PlateCoor.Plate - 1).Comment = "" Then

                        If TankData.Tank.Row(SinglePlateStruct.PlateCoor.Row - 1).Plates(SinglePlateStruct.PlateCoor.Plate - 1).Operator = Common.CommonAtt.NotAvailableString Then 'black box for non existher plates

                            gPlate.FillRectangle(bExist, SinglePlateStruct.PlateCoor.PlateDimens)

                        Else

                            gPlate.FillRectangle(Nb, SinglePlateStruct.PlateCoor.PlateDimens)

                        End If

                        gPlate.DrawRectangle(P, SinglePlateStruct.PlateCoor.PlateDimens.X, SinglePlateStruct.PlateCoor.PlateDimens.Y, SinglePlateStruct.PlateCoor.PlateDimens.Width, SinglePlateStruct.PlateCoor.PlateDimens.Height)
                    Else

                        gPlate.FillRectangle(Nb, SinglePlateStruct.PlateCoor.PlateDimens)

                        gPlate.DrawRectangle(P, SinglePlateStruct.PlateCoor.PlateDimens.X, SinglePlateStruct.PlateCoor.PlateDimens.Y, SinglePlateStruct.PlateCoor.PlateDimens.Width, SinglePlateStruct.PlateCoor.PlateDimens.Height)
                    End If

                End If


            Catch ex As Exception

                ' Any failure while reading the comment or operator, such as an index outside the
                ' row or plate arrays, falls back to the normal fill and outline, so the plate is
                ' never left blank.
                gPlate.FillRectangle(Nb, SinglePlateStruct.PlateCoor.PlateDimens)

                gPlate.DrawRectangle(P, SinglePlateStruct.PlateCoor.PlateDimens.X, SinglePlateStruct.PlateCoor.PlateDimens.Y, SinglePlateStruct.PlateCoor.PlateDimens.Width, SinglePlateStruct.PlateCoor.PlateDimens.Height)

            End Try

            Dim UB As Int32

            Dim LenBox As Int32

            Try


                If TankData.Tank.Row IsNot Nothing Then

                    ' The vacuum count is taken from CurrRow and CurrPlate, not from PlateCoor.Row
                    ' and PlateCoor.Plate. Any failure leaves zero boxes to draw.
                    LenBox = TankData.Tank.Row(Common.CommonAtt.CurrRow - 1).Plates(Common.CommonAtt.CurrPlate - 1).Vacuum.Length

                End If

            Catch
                LenBox = 0
            End Try

            Try

                ' The loop below reads PlateCoor.Vacs for indices 0 to LenBox-1 straight after
                ' this call. An exception on any box silently skips the remaining boxes.
                Call PrintCoorVac(Common.CommonAtt.CurrRow, Common.CommonAtt.CurrPlate, 0)

                For Xloop = 0 To LenBox - 1

                    gPlate.FillRectangle(Brushes.Red, SinglePlateStruct.PlateCoor.Vacs(Xloop).Rect)
                    gPlate.DrawRectangle(Pens.Black, SinglePlateStruct.PlateCoor.Vacs(Xloop).Rect)

                Next

            Catch ex As Exception

            End Try
            'To Avoid Over lay of defect on track. Because the fuction calls itself twice for Side Tracks : Start.
            Dim Initial As Boolean = Common.CommonAtt.OverlayAllDefectsOnTracksPlateView
            ' Both overlay flags are cleared so the per-track passes below draw without the
            ' overlay. Only the plate-view flag is put back afterwards; the print flag stays False
            ' once this method has run.
            Common.CommonAtt.OverlayAllDefectsOnTracksPlateView = False
            Common.CommonAtt.OverlayAllDefectsOnTracksPrint = False

            Dim Track_index As Integer

            Try

                If SinglePlateStruct.PlateCoor.Track IsNot Nothing Then

                    ' Drawing order decides overlap. With PlateToFront the loop runs from the last
                    ' index down, so track 0 is painted last and ends up on top.
                    If Common.CommonAtt.PlateToFront = True Then 'Display the last track or last transv back to Front

                        For Track_index = SinglePlateStruct.PlateCoor.Track.Length - 1 To 0 Step -1

                            DrawTracksANDDefects(gPlate, Track_index, ShowNonScanned, False, False)

                        Next

                        ' After the descending loop finishes, Track_index has been stepped past 0.
                        If Track_index = 0 Then

                            For Cnt = 0 To SinglePlateStruct.PlateCoor.Trans.Length - 1

                                DrawTracksANDDefects(gPlate, Cnt, ShowNonScanned, False, False)

                            Next

                        End If

                    Else
                        For Track_index = 0 To SinglePlateStruct.PlateCoor.Track.Length - 1

                            DrawTracksANDDefects(gPlate, Track_index, ShowNonScanned, False, False)

                        Next

                        ' After the ascending loop Track_index equals Track.Length, so it is 0
                        ' only when Track is an empty array. Transverse indices are then drawn
                        ' through the track routine instead. For example, 3 tracks leave 3 here
                        ' and skip this block.
                        If Track_index = 0 Then

                            For Cnt = 0 To SinglePlateStruct.PlateCoor.Trans.Length - 1

                                DrawTracksANDDefects(gPlate, Cnt, ShowNonScanned, False, False)

                            Next

                        End If
                    End If

                End If

            Catch ex As Exception

            End Try

            ' The flag is restored here so the overlay decision further down sees the caller's
            ' setting.
            Common.CommonAtt.OverlayAllDefectsOnTracksPlateView = Initial

            ' Each transverse is drawn in its own Try, so one failing index does not stop the
            ' rest. If reading the length fails, len becomes -1 and the loop does not run.
            If Common.CommonAtt.HideTransverse = False Then

                If Not SinglePlateStruct.PlateCoor.Trans Is Nothing Then
                    Dim len As Int32

                    Try

                        len = SinglePlateStruct.PlateCoor.Trans.Length - 1

                    Catch ex As Exception
                        len = -1
                    End Try

                    For Cnt = 0 To len

                        Try

                            Call DrawTransverse(gPlate, Cnt, ShowNonScanned)


                        Catch ex As Exception

                        End Try

                    Next

                Else

                    'SO there will be no error message for missing transverses

                End If

            End If

            ' This second pass repeats the track drawing with its last argument True, after the
            ' transverses, so the overlaid defects sit above the transverse graphics.
            If Common.CommonAtt.OverlayAllDefectsOnTracksPlateView Then

                If Common.CommonAtt.PlateToFront = True Then 'Display the last track or last transv back to Front

                    If SinglePlateStruct.PlateCoor.Track IsNot Nothing Then

                        For Track_index = SinglePlateStruct.PlateCoor.Track.Length - 1 To 0 Step -1

                            DrawTracksANDDefects(gPlate, Track_index, False, False, True)

                        Next

                    End If

                    ' In front-to-back mode, transverse indices are used only when there are no
                    ' tracks, whether Track is Nothing or has length 0.
                    If SinglePlateStruct.PlateCoor.Track Is Nothing OrElse SinglePlateStruct.PlateCoor.Track.Length = 0 Then

                        If SinglePlateStruct.PlateCoor.Trans IsNot Nothing Then

                            For Cnt = 0 To SinglePlateStruct.PlateCoor.Trans.Length - 1

                                DrawTracksANDDefects(gPlate, Cnt, False, False, True)

                            Next

                        End If

                    End If

                Else
                    If SinglePlateStruct.PlateCoor.Track IsNot Nothing Then

                        For Track_index = 0 To SinglePlateStruct.PlateCoor.Track.Length - 1

                            DrawTracksANDDefects(gPlate, Track_index, False, False, True)

                        Next

                    End If

                    ' Track_index is 0 here when Track is Nothing or empty. With Track Nothing it
                    ' keeps the value from the first pass, so the transverse overlay replaces the
                    ' track overlay.
                    If Track_index = 0 Then

                        If SinglePlateStruct.PlateCoor.Trans IsNot Nothing Then

                            For Cnt = 0 To SinglePlateStruct.PlateCoor.Trans.Length - 1

                                DrawTracksANDDefects(gPlate, Cnt, False, False, True)

                            Next

                        End If

                    End If

                End If

            End If

            ' Draws two red 12-pixel arrows from a corner point 40 pixels above the bottom. For a
            ' 500-pixel-high buffer the Y arrow runs from y 460 up to 374 at x 20, and the X arrow
            ' runs from x 14 to 115 at y 460, with arrowheads at the far ends.
            If Common.CommonAtt.ShowTankDatum Then
                Dim pnYaxis As New Pen(Color.Red, 12)

                pnYaxis.EndCap = LineCap.ArrowAnchor

                gPlate.DrawLine(pnYaxis, 20, BackBufferDrawPlate.Height - 40, 20, BackBufferDrawPlate.Height - 126)

                pnYaxis.Dispose()

                Dim pnXaxis As New Pen(Color.Red, 12)

                pnXaxis.EndCap = LineCap.ArrowAnchor

                gPlate.DrawLine(pnXaxis, 14, BackBufferDrawPlate.Height - 40, 115, BackBufferDrawPlate.Height - 40)

                pnXaxis.Dispose()

                Dim fntAxisTxt As New Font("Arial", 8)
                fntAxisTxt.Dispose()

            End If

            '3 Sep 19
            DrawPolygon(gPlate, SinglePlateStruct.PlateCoor.Row - 1, SinglePlateStruct.PlateCoor.Plate - 1, SinglePlateStruct.PlateCoor.Scale, False)

            ' Patch drawing errors are ignored so the remaining layers still draw.
            If Common.CommonAtt.ShowPatches Then

                Dim PatchClass As New Patch

                Try
                    PatchClass.DrawPatches(gPlate, SinglePlateStruct.PlateCoor.Row - 1, SinglePlateStruct.PlateCoor.Plate - 1, SinglePlateStruct.PlateCoor.Scale, False, True)
                Catch
                End Try
            End If

            Try

                ' Picture references are drawn with zero offsets into the plate area. Errors are
                ' swallowed.
                If Common.CommonAtt.Show_Picture_references = True Then
                    Draw_real_representations(SinglePlateStruct.PlateCoor.Row - 1, SinglePlateStruct.PlateCoor.Plate - 1, SinglePlateStruct.PlateCoor.Scale, gPlate, SinglePlateStruct.PlateCoor.PlateRef, SinglePlateStruct.PlateCoor.PlateDimens, 0, 0, False)
                End If
            Catch ex As Exception
            End Try
            '25 May 16
            'draw dictionaly defect areas on plate if they exist
            '1 June 16
            Dim UTP As New UTProveUP
            ' UT prove-up areas and defect rectangles are drawn without a Try, so an exception
            ' here leaves the method before the image is handed to the control.
            UTP.DrawUTProveUP_Plate(gPlate, SinglePlateStruct.PlateCoor, SinglePlateStruct.PlateCoor.Row - 1, SinglePlateStruct.PlateCoor.Plate - 1, True, False)

            Dim DRClass As New DefectRectangles
            ' The defect routine receives the parent form's CurrentDefectID.
            DRClass.DrawDefectLocations_Plate(gPlate, SinglePlateStruct.PlateCoor, SinglePlateStruct.PlateCoor.Row - 1, SinglePlateStruct.PlateCoor.Plate - 1, False, False, Forms.FormParent.CurrentDefectID, True)

            'Draw the frame 
            If Common.CommonAtt.IsZoomFramePlate = True Then

                ' The zoom frame bitmap is drawn at the origin over everything else, and
                ' FramePlateDrawn records that this has happened.
                gPlate.DrawImage(Common.CommonAttributes.ReversableFrameBMP, 0, 0)

                Common.CommonAtt.FramePlateDrawn = True

            End If
            ' A copy of the buffer is stored and shown, so disposing the back buffer below does
            ' not invalidate the image the control displays.
            Common.CommonAttributes.PLATEBMP = BackBufferDrawPlate.Clone()

            Ctrl.Image = Common.CommonAttributes.PLATEBMP

            ' The Graphics object is released before its bitmap. Setting the field to Nothing
            ' forces the next call to allocate a new buffer.
            gPlate.Dispose()
            BackBufferDrawPlate.Dispose()
            BackBufferDrawPlate = Nothing

        End If

    End Sub

    ''' <summary>
    ''' Builds a minimal image: reference drawing, plate fill and outline, datum arrows and the
    ''' vacuum boxes of CurrentVacRow/CurrectVacPlate. The image is stored in BarePlate and shown on
    ''' Ctrl.
    ''' </summary>
    Sub DrawBarePlate(ByVal Ctrl As PictureBox)

        Dim d As New ColourClass
        ' A local bitmap is used here, so this method does not touch the shared back buffer of
        ' DrawPlate.
        Dim BMP As New Bitmap(Ctrl.Width, Ctrl.Height)
        Dim G As Graphics = Graphics.FromImage(BMP)
        G.Clear(Color.White)

        DrawPlateRef(G)

        G.FillRectangle(Nb, SinglePlateStruct.PlateCoor.PlateDimens)
        G.DrawRectangle(P, SinglePlateStruct.PlateCoor.PlateDimens.X, SinglePlateStruct.PlateCoor.PlateDimens.Y, SinglePlateStruct.PlateCoor.PlateDimens.Width, SinglePlateStruct.PlateCoor.PlateDimens.Height)

        Dim pnYaxis As New Pen(Color.Red, 12)

        pnYaxis.EndCap = LineCap.ArrowAnchor

        ' These arrows sit lower than in DrawPlate. For a 500-pixel-high bitmap the Y arrow runs
        ' from y 486 to 394 at x 20, and the X arrow runs along y 480 from x 20 to 115.
        G.DrawLine(pnYaxis, 20, BMP.Height - 14, 20, BMP.Height - 106)

        pnYaxis.Dispose()

        Dim pnXaxis As New Pen(Color.Red, 12)

        pnXaxis.EndCap = LineCap.ArrowAnchor

        G.DrawLine(pnXaxis, 20, BMP.Height - 20, 115, BMP.Height - 20)

        pnXaxis.Dispose()

        Dim fntAxisTxt As New Font("Arial", 8)
        fntAxisTxt.Dispose()

        Dim UB As Int32

        Dim LenBox As Int32

        Try


            ' The vacuum row and plate come from CurrentVacRow and CurrectVacPlate, which can
            ' differ from the row and plate used in DrawPlate.
            LenBox = TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum.Length

        Catch ex As Exception

            ' If the Vacuum array cannot be read, it is replaced inside TankData by a one-element
            ' array (ReDim x(0) gives length 1). LenBox then becomes 1 and the shared data keeps
            ' that entry.
            ReDim TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(0)

            LenBox = TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum.Length
        End Try

        ' The box loop reads PlateCoor.Vacs straight after this call, so the call must stay ahead
        ' of the loop.
        SetCoorVac()

        For Cnt = 0 To LenBox - 1

            G.FillRectangle(Brushes.Red, SinglePlateStruct.PlateCoor.Vacs(Cnt).Rect)
            G.DrawRectangle(Pens.Black, SinglePlateStruct.PlateCoor.Vacs(Cnt).Rect)

        Next

        ' A clone is shown so the local bitmap can be disposed right after.
        Common.CommonAtt.BarePlate = BMP.Clone
        Ctrl.Image = Common.CommonAtt.BarePlate

        G.Dispose()
        BMP.Dispose()

    End Sub

    '28 July 16
    Sub DrawCrackString(ByVal g As Graphics, ByVal Xloop As Int32)

        ' Writes the length, start, end and caption label for vacuum box Xloop of the current
        ' vacuum plate. Side 1 puts it below the box, side 3 above, and sides 2 and 4 beside it as
        ' rotated text.
        Dim Ystr As String = ""
        Dim rf As New RectangleF
        rf.Width = 0
        rf.Height = 0

        Dim Len As Int32

        Dim Orien As StringFormat = New StringFormat()

        Dim Orientation As StringFormat = New StringFormat(StringFormatFlags.DirectionVertical)

        Dim VacSide As Int32

        VacSide = TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(Xloop).Side

        Orien.Alignment = StringAlignment.Near

        ' The length is measured along X first and along Y only when X2 equals X1. For example, X1
        ' 10 and X2 40 give 30. X1 40 and X2 10 give -30, so no label is drawn.
        Len = TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(Xloop).X2 - _
        TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(Xloop).X1

        If Len = 0 Then

            Len = TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(Xloop).Y2 - _
            TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(Xloop).Y1

        End If

        ' Any other Side value still reaches the placement Select with an empty string and matches
        ' no case, so nothing is drawn.
        If Len > 0 Then

            Select Case VacSide

                Case Is = 1 'Top

                    ' In the else branch Start and End are swapped, so Start shows the larger
                    ' coordinate. With X1 10 and X2 40 the label reads Length 30, Start 10, End
                    ' 40. The subtraction binds tighter than the & joins, so the number appears
                    ' and not a text fragment.
                    If TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(Xloop).X1 < TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(Xloop).X2 Then

                        Ystr = "Length: " & TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(Xloop).X2 - _
                        TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(Xloop).X1 & " " & Common.CommonAtt.UnitTxt & vbCrLf & "Start: " & _
                        TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(Xloop).X1 & vbCrLf & "End: " & _
                        TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(Xloop).X2 & vbCrLf & "Caption: " & _
                        TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(Xloop).Caption

                    Else

                        Ystr = "Length: " & TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(Xloop).X2 - _
                        TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(Xloop).X1 & " " & Common.CommonAtt.UnitTxt & vbCrLf & "Start: " & _
                        TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(Xloop).X2 & vbCrLf & "End: " & _
                        TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(Xloop).X1 & vbCrLf & "Caption: " & _
                        TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(Xloop).Caption

                    End If

                ' Side 3 builds the same X-based text as side 1; only the placement below differs.
                Case Is = 3

                    If TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(Xloop).X1 < TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(Xloop).X2 Then

                        Ystr = "Length: " & TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(Xloop).X2 - _
                        TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(Xloop).X1 & " " & Common.CommonAtt.UnitTxt & vbCrLf & "Start: " & _
                        TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(Xloop).X1 & vbCrLf & "End: " & _
                        TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(Xloop).X2 & vbCrLf & "Caption: " & _
                        TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(Xloop).Caption

                    Else

                        Ystr = "Length: " & TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(Xloop).X2 - _
                        TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(Xloop).X1 & " " & Common.CommonAtt.UnitTxt & vbCrLf & "Start: " & _
                        TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(Xloop).X2 & vbCrLf & "End: " & _
                        TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(Xloop).X1 & vbCrLf & "Caption: " & _
                        TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(Xloop).Caption

                    End If

                ' Sides 2 and 4 measure along Y, because their boxes lie along the plate's
                ' vertical edges.
                Case Is = 2

                    If TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(Xloop).Y1 < TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(Xloop).Y2 Then

                        Ystr = "Length: " & TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(Xloop).Y2 - _
                        TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(Xloop).Y1 & " " & Common.CommonAtt.UnitTxt & vbCrLf & "Start: " & _
                        TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(Xloop).Y1 & vbCrLf & "End: " & _
                        TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(Xloop).Y2 & vbCrLf & "Caption: " & _
                        TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(Xloop).Caption

                    Else

                        Ystr = "Length: " & TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(Xloop).Y2 - _
                        TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(Xloop).Y1 & " " & Common.CommonAtt.UnitTxt & vbCrLf & "Start: " & _
                        TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(Xloop).Y2 & vbCrLf & "End: " & _
                        TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(Xloop).Y1 & vbCrLf & "Caption: " & _
                        TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(Xloop).Caption

                    End If

                Case Is = 4

                    If TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(Xloop).Y1 < TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(Xloop).Y2 Then

                        Ystr = "Length: " & TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(Xloop).Y2 - _
                        TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(Xloop).Y1 & " " & Common.CommonAtt.UnitTxt & vbCrLf & "Start: " & _
                            TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(Xloop).Y1 & vbCrLf & "End: " & _
                        TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(Xloop).Y2 & vbCrLf & "Caption: " & _
                        TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(Xloop).Caption

                    Else

                        Ystr = "Length: " & TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(Xloop).Y2 - _
                        TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(Xloop).Y1 & " " & Common.CommonAtt.UnitTxt & vbCrLf & "Start: " & _
                          TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(Xloop).Y2 & vbCrLf & "End: " & _
                          TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(Xloop).Y1 & vbCrLf & "Caption: " & _
                          TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(Xloop).Caption

                    End If

            End Select
            Dim s1, s2, s3 As SizeF

            Select Case VacSide

                Case Is = 1

                    s1 = CrackStringSize(g, Ystr, Orien)

                    rf.Width = s1.Width
                    rf.Height = s1.Height

                    ' Side 1 text is placed 4 pixels under the box's bottom edge, aligned with its
                    ' left edge, in a rectangle sized to the measured text.
                    rf.X = SinglePlateStruct.PlateCoor.Vacs(Xloop).Rect.X
                    rf.Y = SinglePlateStruct.PlateCoor.Vacs(Xloop).Rect.Bottom + 4

                    g.DrawString(Ystr, CrackFont, CrackBrush, rf, Orien)

                    ' Every case resets the transform so later drawing on g is not shifted or
                    ' rotated. This also clears any transform the caller had set.
                    g.ResetTransform()

                Case Is = 2

                    s2 = CrackStringSize(g, Ystr, Orien)

                    rf.Width = s2.Width
                    rf.Height = s2.Height

                    rf.X = 0
                    rf.Y = 4

                    ' After RotateTransform(90) the text runs down the screen from the translated
                    ' point and its lines stack leftward. Shifting the origin s2.Height + 25 right
                    ' of Rect.X makes room for that block next to the box.
                    g.TranslateTransform(SinglePlateStruct.PlateCoor.Vacs(Xloop).Rect.X + s2.Height + 25, SinglePlateStruct.PlateCoor.Vacs(Xloop).Rect.Top)
                    g.RotateTransform(90)
                    g.DrawString(Ystr, CrackFont, CrackBrush, rf, Orien)

                    g.ResetTransform()

                Case Is = 3

                    s3 = CrackStringSize(g, Ystr, Orien)

                    rf.X = SinglePlateStruct.PlateCoor.Vacs(Xloop).Rect.X
                    ' Side 3 text sits above the box: its top is the measured text height plus 4
                    ' pixels above Rect.Top.
                    rf.Y = SinglePlateStruct.PlateCoor.Vacs(Xloop).Rect.Top - s3.Height - 4

                    rf.Width = s3.Width
                    rf.Height = s3.Height

                    g.DrawString(Ystr, CrackFont, CrackBrush, rf, Orien)
                    g.ResetTransform()

                Case Is = 4

                    Dim s As SizeF

                    s = CrackStringSize(g, Ystr, Orien)

                    ' The layout width is the plate height, so the rotated text can run the full
                    ' plate length. The layout height uses the text width.
                    rf.Width = SinglePlateStruct.PlateCoor.PlateDimens.Height
                    rf.Height = s.Width

                    rf.X = 0
                    rf.Y = 4

                    ' RotateTransform(-90) makes the text run up the screen from the box's bottom,
                    ' with its lines stacking rightward. The origin is moved s.Height + 25 left of
                    ' Rect.Right to leave room for the block.
                    g.TranslateTransform(SinglePlateStruct.PlateCoor.Vacs(Xloop).Rect.Right - s.Height - 25, SinglePlateStruct.PlateCoor.Vacs(Xloop).Rect.Bottom)
                    g.RotateTransform(-90)
                    g.DrawString(Ystr, CrackFont, CrackBrush, rf, Orien)

                    g.ResetTransform()

            End Select

        End If

    End Sub

End Class
