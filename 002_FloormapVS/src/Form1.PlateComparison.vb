' Draws a moving cross-hair and square compare box over a primary and a secondary plate view, and
' fills label groups with the cursor's plate coordinates and the largest-loss defect inside that
' box. GetPlateInfo and GetSecPlateInfo read CurrentMousePos and one plate of SinglePlateStruct
' each, while Pic15Mouse and Pic16Mouse paint straight onto the controls and undo the previous
' frame by copying pixels back from the clean bitmaps in CommonAtt. All four methods recompute the
' shared CompareBox_Scaled first, so its value reflects whichever ran last. Mouse and menu
' handlers reset the views when the cursor leaves, track clicks versus drags, and set File menu
' items for demo, print and full-version states.
Option Strict On
Imports System.Math
Imports System.IO.Ports
Imports Newtonsoft.Json
Imports System.Threading
Imports System.Drawing.Printing
Imports System.Windows.Forms.ListView


Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Overlay comparison state of the primary (PictureBox15) and secondary (PictureBox16)
    ''' plate views: the compare box in pixels, the box and cross-hair position drawn last (erased
    ''' on the next move), the views' graphics and the lock that keeps one redraw at a time.
    ''' </summary>
    Private CompareBox_Scaled As Integer
    ''' <summary>
    ''' Hold the box drawn last on each view, so the next redraw knows which pixels to restore
    ''' before drawing the new one.
    ''' </summary>
    Private CompareRect15, CompareRect16 As Rectangle
    Private PrevMousePos15, PrevMousePos16 As Point
    Private PMg, SMg As Graphics
    Private PriMouseLayer, SecMouseLayer As Graphics
    ''' <summary>
    ''' One brush for both views; its colour is set again before every fill, so no earlier state
    ''' carries over.
    ''' </summary>
    Private CompareBrush As New SolidBrush(Color.Empty)
    ''' <summary>
    ''' Lock object shared by Pic15Mouse and Pic16Mouse, so one view's erase-and-draw sequence never
    ''' interleaves with the other's use of CompareBrush and CompareBox_Scaled.
    ''' </summary>
    Private Semaphore As New Object

    ''' <summary>
    ''' Updates Label72..Label76 for the primary plate from the current cursor position, and clears
    ''' the defect labels when no defect qualifies. Any exception in the body is swallowed, and the
    ''' labels keep what they last showed.
    ''' </summary>
    Sub GetPlateInfo()
        Try
            ' Converts the compare-box half size from plate units to pixels. With CompareBox 5 and
            ' Scale 2 the box spans 10 pixels on each side of the cursor, 20 in all.
            CompareBox_Scaled = CInt(CompareBox * SinglePlateStruct.PriPlate.Scale)
            Dim Shift, iTrack, iDefect, k, i As Integer
            Dim CurrXY As Point
            CurrXY = CurrentMousePos

            Dim MaxLoss = 0
            Dim kk As Integer

            'Display nearest measurements
            If CurrXY.X >= SinglePlateStruct.PriPlate.PlateDimens.Left = True And CurrXY.X <= SinglePlateStruct.PriPlate.PlateDimens.Right = True Then
                Select Case SinglePlateStruct.PriPlate.PlateRef
                    Case "BR"
                        Label72.Text = "X: " & Measure_Display(-Round(CurrXY.X / SinglePlateStruct.PriPlate.Scale - SinglePlateStruct.PriPlate.PlateDimens.Left / SinglePlateStruct.PriPlate.Scale - SinglePlateStruct.PriPlate.PlateDimens.Width / SinglePlateStruct.PriPlate.Scale, CommonAtt.dp)) & CommonAtt.UnitTxt

                    Case "TR"
                        Label72.Text = "X: " & Measure_Display(-Round(CurrXY.X / SinglePlateStruct.PriPlate.Scale - SinglePlateStruct.PriPlate.PlateDimens.Left / SinglePlateStruct.PriPlate.Scale - SinglePlateStruct.PriPlate.PlateDimens.Width / SinglePlateStruct.PriPlate.Scale, CommonAtt.dp)) & CommonAtt.UnitTxt

                    Case "BL"
                        Label72.Text = "X: " & Measure_Display(Round(CurrXY.X / SinglePlateStruct.PriPlate.Scale - SinglePlateStruct.PriPlate.PlateDimens.Left / SinglePlateStruct.PriPlate.Scale, CommonAtt.dp)) & CommonAtt.UnitTxt

                    Case "TL"
                        Label72.Text = "X: " & Measure_Display(Round(CurrXY.X / SinglePlateStruct.PriPlate.Scale - SinglePlateStruct.PriPlate.PlateDimens.Left / SinglePlateStruct.PriPlate.Scale, CommonAtt.dp)) & CommonAtt.UnitTxt

                End Select
            End If

            ' Y works the same way: "TR"/"TL" measure down from the top, (Y - Top) / Scale, and
            ' "BR"/"BL" measure up from the bottom, (Top + Height - Y) / Scale. Both are rounded
            ' to CommonAtt.dp decimal places before formatting.
            If CurrXY.Y >= SinglePlateStruct.PriPlate.PlateDimens.Top = True And CurrXY.Y <= SinglePlateStruct.PriPlate.PlateDimens.Bottom = True Then
                Select Case SinglePlateStruct.PriPlate.PlateRef
                    Case "BR"
                        Label73.Text = "Y: " & Measure_Display(-Round(CurrXY.Y / SinglePlateStruct.PriPlate.Scale - SinglePlateStruct.PriPlate.PlateDimens.Top / SinglePlateStruct.PriPlate.Scale - SinglePlateStruct.PriPlate.PlateDimens.Height / SinglePlateStruct.PriPlate.Scale, CommonAtt.dp)) & CommonAtt.UnitTxt
                    Case "BL"
                        Label73.Text = "Y: " & Measure_Display(-Round(CurrXY.Y / SinglePlateStruct.PriPlate.Scale - SinglePlateStruct.PriPlate.PlateDimens.Top / SinglePlateStruct.PriPlate.Scale - SinglePlateStruct.PriPlate.PlateDimens.Height / SinglePlateStruct.PriPlate.Scale, CommonAtt.dp)) & CommonAtt.UnitTxt
                    Case "TR"
                        Label73.Text = "Y: " & Measure_Display(Round(CurrXY.Y / SinglePlateStruct.PriPlate.Scale - SinglePlateStruct.PriPlate.PlateDimens.Top / SinglePlateStruct.PriPlate.Scale, CommonAtt.dp)) & CommonAtt.UnitTxt
                    Case "TL"
                        Label73.Text = "Y: " & Measure_Display(Round(CurrXY.Y / SinglePlateStruct.PriPlate.Scale - SinglePlateStruct.PriPlate.PlateDimens.Top / SinglePlateStruct.PriPlate.Scale, CommonAtt.dp)) & CommonAtt.UnitTxt
                End Select
            End If

            ' If the plate has no transverse array, reading Length throws, and control jumps
            ' straight to the track search.
            Try
                Shift = SinglePlateStruct.PriPlate.Trans.Length - 1
            Catch
                GoTo Track
            End Try

            'trans
            For k = 0 To Shift
                ' A transverse is searched only when the whole compare box lies inside its
                ' rectangle. With a 10-pixel half size and the cursor at (100, 100), the box
                ' 90..110 must fit within the transverse on both axes.
                If CurrXY.X - CompareBox_Scaled >= SinglePlateStruct.PriPlate.Trans(k).Rect.Left AndAlso CurrXY.X + CompareBox_Scaled <= SinglePlateStruct.PriPlate.Trans(k).Rect.Right AndAlso CurrXY.Y - CompareBox_Scaled >= SinglePlateStruct.PriPlate.Trans(k).Rect.Top AndAlso CurrXY.Y + CompareBox_Scaled <= SinglePlateStruct.PriPlate.Trans(k).Rect.Bottom Then
                    'defect
                    Dim tempShift As Integer
                    ' A transverse with no defect array ends the whole method here, so the track
                    ' search and the label clearing for that call do not run.
                    Try
                        tempShift = SinglePlateStruct.PriPlate.Trans(k).Defects.Length - 1
                    Catch
                        Exit Sub
                    End Try
                    For i = 0 To tempShift

                        'Display details of nearest defect
                        If SinglePlateStruct.PriPlate.Trans(k).Defects(i).Loss > 0 AndAlso CurrXY.X - CompareBox_Scaled <= SinglePlateStruct.PriPlate.Trans(k).Defects(i).Rect.Left AndAlso CurrXY.X + CompareBox_Scaled >= SinglePlateStruct.PriPlate.Trans(k).Defects(i).Rect.Right AndAlso CurrXY.Y - CompareBox_Scaled <= SinglePlateStruct.PriPlate.Trans(k).Defects(i).Rect.Top AndAlso CurrXY.Y + CompareBox_Scaled >= SinglePlateStruct.PriPlate.Trans(k).Defects(i).Rect.Bottom AndAlso MaxLoss < SinglePlateStruct.PriPlate.Trans(k).Defects(i).Loss Then
                            MaxLoss = SinglePlateStruct.PriPlate.Trans(k).Defects(i).Loss
                            Label74.Text = "Track: Transverse " & CStr(k + 1)
                            Label75.Text = "Loss: " & SinglePlateStruct.PriPlate.Trans(k).Defects(i).Loss
                            Label76.Text = "Channel: " & SinglePlateStruct.PriPlate.Trans(k).Defects(i).Channel
                        End If
                    Next
                End If
            Next

Track:

            ' Track defects use the same inside-the-box test. A track without a defect array ends
            ' the track loop at once, and any later tracks are not searched.
            kk = 0
            For iTrack = 0 To SinglePlateStruct.PriPlate.Track.Length - 1 'Track
                Dim defectShift As Integer
                Try
                    defectShift = SinglePlateStruct.PriPlate.Track(iTrack).Defects.Length - 1
                Catch
                    Exit For
                End Try
                For iDefect = 0 To defectShift 'Defect
                    ' MaxLoss carries the best loss across both loops. A track defect replaces a
                    ' transverse result only with a strictly larger loss, so on a tie the earlier
                    ' match stays.
                    If SinglePlateStruct.PriPlate.Track(iTrack).Defects(iDefect).Loss > 0 AndAlso CurrXY.X - CompareBox_Scaled <= SinglePlateStruct.PriPlate.Track(iTrack).Defects(iDefect).Rect.Left AndAlso CurrXY.X + CompareBox_Scaled >= SinglePlateStruct.PriPlate.Track(iTrack).Defects(iDefect).Rect.Right AndAlso CurrXY.Y - CompareBox_Scaled <= SinglePlateStruct.PriPlate.Track(iTrack).Defects(iDefect).Rect.Top AndAlso CurrXY.Y + CompareBox_Scaled >= SinglePlateStruct.PriPlate.Track(iTrack).Defects(iDefect).Rect.Bottom Then

                        Try
                            If MaxLoss < SinglePlateStruct.PriPlate.Track(iTrack).Defects(iDefect).Loss Then
                                MaxLoss = SinglePlateStruct.PriPlate.Track(iTrack).Defects(iDefect).Loss
                                Label74.Text = "Track: " & CStr(iTrack + 1)
                                Label75.Text = "Loss: " & SinglePlateStruct.PriPlate.Track(iTrack).Defects(iDefect).Loss
                                Label76.Text = "Channel:" & SinglePlateStruct.PriPlate.Track(iTrack).Defects(iDefect).Channel
                            End If
                        Catch
                            Exit For
                        End Try


                    End If
                Next
            Next
            ' No qualifying defect with positive loss was found, so the three defect labels are
            ' blanked rather than left showing an earlier result.
            If MaxLoss = 0 Then
                Label75.Text = ""
                Label76.Text = ""
                Label74.Text = ""
            End If
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Secondary-plate counterpart of GetPlateInfo, writing to Label77..Label79, Label82 and
    ''' Label83. It returns early when CommonAtt.SinglePlateAvailable is False, after
    ''' CompareBox_Scaled has already been set from the secondary scale.
    ''' </summary>
    Sub GetSecPlateInfo()
        Try
            CompareBox_Scaled = CInt(CompareBox * SinglePlateStruct.SecPlate.Scale)
            If CommonAtt.SinglePlateAvailable = False Then Exit Sub
            Dim Shift, iTrack, iDefect, k, i As Integer
            Dim CurrXY As Point
            CurrXY = CurrentMousePos

            Dim MaxLoss = 0
            Dim kk As Integer

            'Display nearest measurements
            If CurrXY.X >= SinglePlateStruct.SecPlate.PlateDimens.Left = True And CurrXY.X <= SinglePlateStruct.SecPlate.PlateDimens.Right = True Then
                Select Case SinglePlateStruct.SecPlate.PlateRef
                    Case "BR"
                        Label77.Text = "X: " & Measure_Display(-Round(CurrXY.X / SinglePlateStruct.SecPlate.Scale - SinglePlateStruct.SecPlate.PlateDimens.Left / SinglePlateStruct.SecPlate.Scale - SinglePlateStruct.SecPlate.PlateDimens.Width / SinglePlateStruct.SecPlate.Scale, CommonAtt.dp)) & CommonAtt.UnitTxt

                    Case "TR"
                        Label77.Text = "X: " & Measure_Display(-Round(CurrXY.X / SinglePlateStruct.SecPlate.Scale - SinglePlateStruct.SecPlate.PlateDimens.Left / SinglePlateStruct.SecPlate.Scale - SinglePlateStruct.SecPlate.PlateDimens.Width / SinglePlateStruct.SecPlate.Scale, CommonAtt.dp)) & CommonAtt.UnitTxt

                    Case "BL"
                        Label77.Text = "X: " & Measure_Display(Round(CurrXY.X / SinglePlateStruct.SecPlate.Scale - SinglePlateStruct.SecPlate.PlateDimens.Left / SinglePlateStruct.SecPlate.Scale, CommonAtt.dp)) & CommonAtt.UnitTxt

                    Case "TL"
                        Label77.Text = "X: " & Measure_Display(Round(CurrXY.X / SinglePlateStruct.SecPlate.Scale - SinglePlateStruct.SecPlate.PlateDimens.Left / SinglePlateStruct.SecPlate.Scale, CommonAtt.dp)) & CommonAtt.UnitTxt

                End Select
            End If

            ' Y readout measured from the top for "TR"/"TL" and from the bottom for "BR"/"BL", as
            ' on the primary plate.
            If CurrXY.Y >= SinglePlateStruct.SecPlate.PlateDimens.Top = True And CurrXY.Y <= SinglePlateStruct.SecPlate.PlateDimens.Bottom = True Then
                Select Case SinglePlateStruct.SecPlate.PlateRef
                    Case "BR"
                        Label78.Text = "Y: " & Measure_Display(-Round(CurrXY.Y / SinglePlateStruct.SecPlate.Scale - SinglePlateStruct.SecPlate.PlateDimens.Top / SinglePlateStruct.SecPlate.Scale - SinglePlateStruct.SecPlate.PlateDimens.Height / SinglePlateStruct.SecPlate.Scale, CommonAtt.dp)) & CommonAtt.UnitTxt
                    Case "BL"
                        Label78.Text = "Y: " & Measure_Display(-Round(CurrXY.Y / SinglePlateStruct.SecPlate.Scale - SinglePlateStruct.SecPlate.PlateDimens.Top / SinglePlateStruct.SecPlate.Scale - SinglePlateStruct.SecPlate.PlateDimens.Height / SinglePlateStruct.SecPlate.Scale, CommonAtt.dp)) & CommonAtt.UnitTxt
                    Case "TR"
                        Label78.Text = "Y: " & Measure_Display(Round(CurrXY.Y / SinglePlateStruct.SecPlate.Scale - SinglePlateStruct.SecPlate.PlateDimens.Top / SinglePlateStruct.SecPlate.Scale, CommonAtt.dp)) & CommonAtt.UnitTxt
                    Case "TL"
                        Label78.Text = "Y: " & Measure_Display(Round(CurrXY.Y / SinglePlateStruct.SecPlate.Scale - SinglePlateStruct.SecPlate.PlateDimens.Top / SinglePlateStruct.SecPlate.Scale, CommonAtt.dp)) & CommonAtt.UnitTxt
                End Select
            End If

            ' A missing transverse array skips directly to the track search.
            Try
                Shift = SinglePlateStruct.SecPlate.Trans.Length - 1
            Catch
                GoTo Track
            End Try

            'trans
            For k = 0 To Shift
                ' The compare box must fit entirely inside the transverse before its defects are
                ' checked.
                If CurrXY.X - CompareBox_Scaled >= SinglePlateStruct.SecPlate.Trans(k).Rect.Left AndAlso CurrXY.X + CompareBox_Scaled <= SinglePlateStruct.SecPlate.Trans(k).Rect.Right AndAlso CurrXY.Y - CompareBox_Scaled >= SinglePlateStruct.SecPlate.Trans(k).Rect.Top AndAlso CurrXY.Y + CompareBox_Scaled <= SinglePlateStruct.SecPlate.Trans(k).Rect.Bottom Then
                    'defect
                    Dim tempShift As Integer
                    ' A transverse without defects returns from the method immediately, so the
                    ' labels are not cleared on this call.
                    Try
                        tempShift = SinglePlateStruct.SecPlate.Trans(k).Defects.Length - 1
                    Catch
                        Exit Sub
                    End Try
                    For i = 0 To tempShift
                        'Display details of nearest defect
                        If SinglePlateStruct.SecPlate.Trans(k).Defects(i).Loss > 0 AndAlso CurrXY.X - CompareBox_Scaled <= SinglePlateStruct.SecPlate.Trans(k).Defects(i).Rect.Left AndAlso CurrXY.X + CompareBox_Scaled >= SinglePlateStruct.SecPlate.Trans(k).Defects(i).Rect.Right AndAlso CurrXY.Y - CompareBox_Scaled <= SinglePlateStruct.SecPlate.Trans(k).Defects(i).Rect.Top AndAlso CurrXY.Y + CompareBox_Scaled >= SinglePlateStruct.SecPlate.Trans(k).Defects(i).Rect.Bottom AndAlso MaxLoss < SinglePlateStruct.SecPlate.Trans(k).Defects(i).Loss Then
                            MaxLoss = SinglePlateStruct.SecPlate.Trans(k).Defects(i).Loss
                            Label79.Text = "Track: Transverse " & CStr(k + 1)
                            Label82.Text = "Loss: " & SinglePlateStruct.SecPlate.Trans(k).Defects(i).Loss
                            Label83.Text = "Channel: " & SinglePlateStruct.SecPlate.Trans(k).Defects(i).Channel

                        End If
                    Next
                End If
            Next

Track:

            kk = 0
            ' Track defects can only replace a transverse result with a strictly larger loss,
            ' because MaxLoss is shared by both loops.
            For iTrack = 0 To SinglePlateStruct.SecPlate.Track.Length - 1 'Track
                Dim defectShift As Integer
                Try
                    defectShift = SinglePlateStruct.SecPlate.Track(iTrack).Defects.Length - 1
                Catch
                    Exit For
                End Try
                For iDefect = 0 To defectShift 'Defect
                    If SinglePlateStruct.SecPlate.Track(iTrack).Defects(iDefect).Loss > 0 AndAlso CurrXY.X - CompareBox_Scaled <= SinglePlateStruct.SecPlate.Track(iTrack).Defects(iDefect).Rect.Left AndAlso CurrXY.X + CompareBox_Scaled >= SinglePlateStruct.SecPlate.Track(iTrack).Defects(iDefect).Rect.Right AndAlso CurrXY.Y - CompareBox_Scaled <= SinglePlateStruct.SecPlate.Track(iTrack).Defects(iDefect).Rect.Top AndAlso CurrXY.Y + CompareBox_Scaled >= SinglePlateStruct.SecPlate.Track(iTrack).Defects(iDefect).Rect.Bottom Then

                        Try
                            If MaxLoss < SinglePlateStruct.SecPlate.Track(iTrack).Defects(iDefect).Loss Then
                                MaxLoss = SinglePlateStruct.SecPlate.Track(iTrack).Defects(iDefect).Loss
                                Label79.Text = "Track: " & CStr(iTrack + 1)
                                Label82.Text = "Loss: " & SinglePlateStruct.SecPlate.Track(iTrack).Defects(iDefect).Loss
                                Label83.Text = "Channel:" & SinglePlateStruct.SecPlate.Track(iTrack).Defects(iDefect).Channel
                            End If
                        Catch
                            Exit For
                        End Try


                    End If
                Next
            Next
            ' When nothing qualified, the secondary defect labels are emptied.
            If MaxLoss = 0 Then
                Label82.Text = ""
                Label83.Text = ""
                Label79.Text = ""
            End If
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Redraws the cross-hair and compare box on PictureBox15 at CurrentMousePos after erasing the
    ''' ones drawn at the previous position. Drawing goes straight to the control's surface, so
    ''' nothing persists past a repaint. The erase copies source and destination rectangles of equal
    ''' size from PRIcompPlate, which assumes the bitmap is shown unscaled at the control's origin.
    ''' </summary>
    Private Sub Pic15Mouse()
        'Get the mapping scale factor if it's changed
        CompareBox_Scaled = CInt(CompareBox * SinglePlateStruct.PriPlate.Scale)

        'Destinatiob g (use the offset compare destination)
        PMg = PictureBox15.CreateGraphics()

        ' Nothing is drawn unless the move flag is set; the graphics object is still created.
        If Pic15MouseMoveFlag = True Then
            ' HRect is the one-pixel column and VRect the one-pixel row of the previous cross-hair
            ' lines, each spanning the full control.
            Dim VRect, HRect As Rectangle
            HRect = New Rectangle()
            HRect.X = PrevMousePos15.X
            HRect.Y = 0
            HRect.Width = 1
            HRect.Height = PictureBox15.Height
            VRect = New Rectangle
            VRect.X = 0
            VRect.Y = PrevMousePos15.Y
            VRect.Width = PictureBox15.Width
            VRect.Height = 1

            'Lock the object for multiple thread concurrent access
            SyncLock Semaphore
                ' Restores the clean plate pixels under the old lines before anything new is
                ' drawn. Reversing this order would wipe parts of the new cross-hair.
                PMg.DrawImage(CommonAtt.PRIcompPlate, HRect, HRect, GraphicsUnit.Pixel)
                PMg.DrawImage(CommonAtt.PRIcompPlate, VRect, VRect, GraphicsUnit.Pixel)

                ' The outline from DrawRectangle reaches one pixel past Width and Height, so the
                ' restore area is widened by 5. A 20-pixel box at x 80 has its right edge drawn at
                ' 100, and the 25-pixel restore covers 80..104.
                CompareRect15.Width += 5
                CompareRect15.Height += 5
                PMg.DrawImage(CommonAtt.PRIcompPlate, CompareRect15, CompareRect15, GraphicsUnit.Pixel)

                'Draw compare box
                CompareRect15.X = CurrentMousePos.X - CompareBox_Scaled
                CompareRect15.Y = CurrentMousePos.Y - CompareBox_Scaled
                CompareRect15.Width = 2 * CompareBox_Scaled
                CompareRect15.Height = CompareRect15.Width
                ' Each of the four lines runs from a control edge to the nearest side of the box,
                ' so the cross-hair stops at the box and does not cross it.
                PMg.DrawLine(Pens.Black, 0, CurrentMousePos.Y, CompareRect15.X, CurrentMousePos.Y)
                PMg.DrawLine(Pens.Black, PictureBox15.Width, CurrentMousePos.Y, CompareRect15.Right, CurrentMousePos.Y)
                PMg.DrawLine(Pens.Black, CurrentMousePos.X, 0, CurrentMousePos.X, CompareRect15.Y)
                PMg.DrawLine(Pens.Black, CurrentMousePos.X, PictureBox15.Height, CurrentMousePos.X, CompareRect15.Bottom)

                ' Alpha 50 keeps the pink fill translucent, so the plate stays visible under the
                ' box.
                CompareBrush.Color = Color.FromArgb(50, 255, 128, 128)
                PMg.FillRectangle(CompareBrush, CompareRect15)
                PMg.DrawRectangle(Pens.Black, CompareRect15)

                ' Stored for the next call, which erases the cross-hair at this position.
                PrevMousePos15 = CurrentMousePos
            End SyncLock

            HRect = Nothing
            HRect = Nothing
        End If

        'Release the graphics resource
        PriMouseLayer = Nothing
    End Sub
    ''' <summary>
    ''' Same erase-then-draw sequence for PictureBox16, restoring pixels from SECcompPlate and
    ''' scaling the box with the secondary plate's scale. It shares Semaphore with Pic15Mouse.
    ''' </summary>
    Private Sub Pic16Mouse()
        'Get the mapping scale factor if it's changed
        CompareBox_Scaled = CInt(CompareBox * SinglePlateStruct.SecPlate.Scale)

        'Destinatiob g (use the offset compare destination)
        SMg = PictureBox16.CreateGraphics()

        ' Drawing happens only while the secondary view's move flag is set.
        If Pic16MouseMoveFlag = True Then
            Dim VRect, HRect As Rectangle
            HRect = New Rectangle()
            HRect.X = PrevMousePos16.X
            HRect.Y = 0
            HRect.Width = 1
            HRect.Height = PictureBox16.Height
            VRect = New Rectangle
            VRect.X = 0
            VRect.Y = PrevMousePos16.Y
            VRect.Width = PictureBox16.Width
            VRect.Height = 1

            'Lock the object for multiple thread concurrent access
            SyncLock Semaphore
                ' The old cross-hair column and row are restored from the clean secondary bitmap
                ' first.
                SMg.DrawImage(CommonAtt.SECcompPlate, HRect, HRect, GraphicsUnit.Pixel)
                SMg.DrawImage(CommonAtt.SECcompPlate, VRect, VRect, GraphicsUnit.Pixel)

                ' The restore area is enlarged by 5 pixels to cover the outline drawn beyond the
                ' box's width and height.
                CompareRect16.Width += 5
                CompareRect16.Height += 5
                SMg.DrawImage(CommonAtt.SECcompPlate, CompareRect16, CompareRect16, GraphicsUnit.Pixel)

                'Draw compare box
                CompareRect16.X = CurrentMousePos.X - CompareBox_Scaled
                CompareRect16.Y = CurrentMousePos.Y - CompareBox_Scaled
                CompareRect16.Width = 2 * CompareBox_Scaled
                CompareRect16.Height = CompareRect16.Width
                SMg.DrawLine(Pens.Black, 0, CurrentMousePos.Y, CompareRect16.X, CurrentMousePos.Y)
                SMg.DrawLine(Pens.Black, PictureBox16.Width, CurrentMousePos.Y, CompareRect16.Right, CurrentMousePos.Y)
                SMg.DrawLine(Pens.Black, CurrentMousePos.X, 0, CurrentMousePos.X, CompareRect16.Y)
                SMg.DrawLine(Pens.Black, CurrentMousePos.X, PictureBox16.Height, CurrentMousePos.X, CompareRect16.Bottom)

                CompareBrush.Color = Color.FromArgb(50, 255, 128, 128)
                SMg.FillRectangle(CompareBrush, CompareRect16)
                SMg.DrawRectangle(Pens.Black, CompareRect16)

                ' Remembered so the following redraw knows where to erase.
                PrevMousePos16 = CurrentMousePos
            End SyncLock

            HRect = Nothing
            VRect = Nothing
        End If

        'Release the graphics resource
        SecMouseLayer = Nothing
    End Sub

    ''' <summary>
    ''' A right-button release counts as a click only when no drag was recorded since MouseDown, and
    ''' only then does the context menu open at the pointer's screen position. On every release the
    ''' offset labels are refreshed and the drag state is reset.
    ''' </summary>
    Private Sub PictureBox16_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox16.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Right And Not CompMouseHasMoved Then
            ContextMenuPlateCompare.Show(PictureBox16.PointToScreen(e.Location))
        End If
        UpdateOffsetLabels()

        CompMouseDown = False
        CompMouseHasMoved = False

        ' Clearing the clip lets the cursor move over the whole screen again after the press.
        Cursor.Clip = Nothing

    End Sub

    ''' <summary>
    ''' Starts a possible drag: the press point goes into CommonAtt.CompMouseX/Y, and the moved flag
    ''' is cleared so MouseUp treats the press as a click unless it gets set before release.
    ''' </summary>
    Private Sub PictureBox16_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox16.MouseDown
        CompMouseHasMoved = False

        CommonAtt.CompMouseX = e.X
        CommonAtt.CompMouseY = e.Y
        CompMouseDown = True

    End Sub

    ''' <summary>
    ''' On leaving the primary view, both views go back to their clean bitmaps. Both update methods
    ''' are then called with a button-less event at (-100, -100), a point outside either control, so
    ''' they run as if the cursor were off the plates.
    ''' </summary>
    Private Sub PictureBox15_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox15.MouseLeave
        'Reset the layer to the true raw image.

        'Make sure the mouse indicators are removed.


        PictureBox15.Image = CommonAtt.PRIcompPlate

        PictureBox16.Image = CommonAtt.SECcompPlate
        Dim ee As New System.Windows.Forms.MouseEventArgs(MouseButtons.None, 0, -100, -100, 0)

        UpdateComparePlateViewPrimary(ee)
        UpdateComparePlateViewSecondary(ee)


        Cursor.Show()

    End Sub

    ''' <summary>
    ''' Mirror of the primary view's leave handler, so leaving either view resets both views the
    ''' same way.
    ''' </summary>
    Private Sub PictureBox16_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox16.MouseLeave
        'Reset the layer to the true raw image.

        'Make sure the mouse indicators are removed.


        PictureBox15.Image = CommonAtt.PRIcompPlate
        PictureBox16.Image = CommonAtt.SECcompPlate
        Dim e2 As New System.Windows.Forms.MouseEventArgs(MouseButtons.None, 0, -100, -100, 0)

        UpdateComparePlateViewPrimary(e2)
        UpdateComparePlateViewSecondary(e2)

        Cursor_Show()

    End Sub

    ''' <summary>
    ''' Only shows an informational message; no other action is taken.
    ''' </summary>
    Private Sub MenuItem24_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem24.Click
        MsgBox("Not Yet implemented", MsgBoxStyle.Information, "Future Upgrade")
    End Sub

    Private Sub Panel6_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel6.Paint
    End Sub

    ''' <summary>
    ''' ScrollAppru receives the group box's current expanded state and returns the new one, which
    ''' is stored back for the next click. This button also sets CommonAtt.AllowSymbolsModifier to
    ''' True.
    ''' </summary>
    Private Sub Button17_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button17.Click
        GB17Expanded = ScrollAppru(Button17, GroupBox17, 17, GB17Expanded)
        CommonAtt.AllowSymbolsModifier = True
    End Sub

    ''' <summary>
    ''' Expands or collapses GroupBox18 and keeps the returned state.
    ''' </summary>
    Private Sub Button18_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button18.Click
        GB18Expanded = ScrollAppru(Button18, GroupBox18, 18, GB18Expanded)
    End Sub

    ''' <summary>
    ''' Expands or collapses GroupBox19 and keeps the returned state.
    ''' </summary>
    Private Sub Button19_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button19.Click
        GB19Expanded = ScrollAppru(Button19, GroupBox19, 19, GB19Expanded)
    End Sub

    ''' <summary>
    ''' Runs when the File menu is opened from either the classic menu or the tool strip, so its
    ''' items are set just before they are shown.
    ''' </summary>
    Private Sub MenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem1.Click, FileToolStripMenuItem.Click

        ' In DEMO mode, loading, saving and wizard entries are hidden on both menus.
        If DEMO Then


            Me.MenuItem4.Visible = False
            Me.MenuItem37.Visible = False
            Me.MenuItem5.Visible = False
            Me.MenuItem23.Visible = False
            Me.MenuItem9.Visible = False
            Me.MenuItem8.Visible = False
            Me.MenuItem20.Visible = False
            LoadTankToolStripMenuItem.Visible = False
            LoadTestExampleToolStripMenuItem.Visible = False
            OpenWizardToolStripMenuItem.Visible = False
            SaveToolStripMenuItem.Visible = False
        End If

        ' Print items are relabelled and enabled only when SetupPrintMargins returns True;
        ' otherwise they keep their previous text and state.
        If SetupPrintMargins() Then
            ' The print item text follows what is currently drawn, annular or plate, and is kept
            ' the same on both menus.
            If CommonAtt.DrawAnnularPlate Then
                MenuItem18.Text = "Print Current Annular"
                PrintCurrentPlateToolStripMenuItem.Text = "Print Current Annular"
            Else
                MenuItem18.Text = "Print Current Plate"
                PrintCurrentPlateToolStripMenuItem.Text = "Print Current Plate"
            End If
            ' Printing the current plate is enabled only while the second tab (index 1) is
            ' selected.
            If TabControl1.SelectedIndex = 1 Then
                MenuItem18.Enabled = True
                PrintCurrentPlateToolStripMenuItem.Enabled = True
            Else
                MenuItem18.Enabled = False
                PrintCurrentPlateToolStripMenuItem.Enabled = False
            End If
        End If
        ' Without the full version, MenuItem5 and Import are hidden, whether or not DEMO is set.
        If FULL_VERSION = False Then
            MenuItem5.Visible = False
            ImportToolStripMenuItem.Visible = False
        End If


    End Sub

End Class
