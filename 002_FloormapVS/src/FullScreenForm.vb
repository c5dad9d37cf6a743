''' <summary>
''' Shows the shared floor-map drawing at the size of the primary monitor, with drag panning,
''' mouse-wheel zoom and a readout of what lies under the cursor. Run stores GraphicsData.DrawData
''' in DrawDataTemp, fills and draws PictureBox1, then hides FormParent. Escape or MenuItem1 closes
''' the form, assigns DrawDataTemp back to DrawData and shows FormParent again. MouseDown, MouseMove
''' and MouseUp share the drag fields: a drag moves the CommonAtt scroll percentages and redraws on
''' release. With no drag under way, MouseMove calls SearchRowPlate, which hit-tests the cursor
''' against the DrawData rectangles and fills the fields that Label1 shows.
''' </summary>
Public Class FullScreenForm
   ''' <summary>
   ''' Set by MouseDown and cleared by MouseUp; it decides whether MouseMove pans the view or
   ''' updates the readout.
   ''' </summary>
   Dim FullScreenMouseDown As Boolean
   Dim PrevMouseScrollPos As MouseEventArgs
   ''' <summary>
   ''' Last percentage applied by MouseMove, so each move adds only the change since the previous
   ''' one; MouseDown and MouseUp reset it to zero.
   ''' </summary>
   Dim PrevPercentageX As Integer
   Dim PrevPercentageY As Integer
   Dim FullScreenMouse As MouseEventArgs
   Dim F As Font = New Font("Arial", 10, FontStyle.Regular)
   ''' <summary>
   ''' Line height of F; Label1 is sized to six of these lines, one blank line followed by the five
   ''' readout lines.
   ''' </summary>
   Dim strHeight As Integer = F.Height
   ''' <summary>
   ''' Filled by SearchRowPlate; a value of zero means the cursor is over no row, plate or defect.
   ''' </summary>
   Dim Loss, Chan, Platetext, RowText As Integer
   Dim NormTrack As String
   Dim NormChannel, NormLoss As Integer
   Dim ShowInfo As Boolean = True
   ''' <summary>
   ''' Must be called to open the view. DrawData is stored before the fill and draw at full-screen
   ''' size, because both close handlers assign it back before FormParent is shown again.
   ''' </summary>
   Public Sub Run()
      Dim Dd As New DrawGraphicData()
      Dim Fd As New FillGraphicData
      Dim Rec As Size = SystemInformation.PrimaryMonitorSize
      Dim Height As Integer = Rec.Height
      Dim Width As Integer = Rec.Width
      Me.Width = Width
      Me.Height = Height
      PictureBox1.Width = Me.Width
      PictureBox1.Height = Me.Height
      Dim Gd As New GraphicsData
      ' The value held here is what OnKeyUp and MenuItem1_Click later assign back to DrawData.
      GraphicsData.DrawDataTemp = GraphicsData.DrawData
      Fd.FillControl(PictureBox1, False, False, False)
      Draw()
      FormParent.Hide()
      MyBase.Show()
      Me.Cursor = Cursors.Default
   End Sub
   ''' <summary>
   ''' Escape does the same restore as MenuItem1_Click: close, put DrawData back, show FormParent.
   ''' </summary>
   Protected Overrides Sub OnKeyUp(ByVal e As KeyEventArgs)
      If e.KeyCode = Keys.Escape Then
         MyBase.Close()
         Dim Gd As New GraphicsData
         GraphicsData.DrawData = GraphicsData.DrawDataTemp
         FormParent.Show()

      End If
   End Sub
   Private Sub PictureBox1_MouseWheel(ByVal sender As Object, ByVal e As MouseEventArgs) Handles PictureBox1.MouseWheel

   End Sub

   Private Sub MenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem1.Click
      MyBase.Close()
      Dim Gd As New GraphicsData
      GraphicsData.DrawData = GraphicsData.DrawDataTemp
      FormParent.Show()
   End Sub
   Protected Overrides Sub OnMouseWheel(ByVal e As System.Windows.Forms.MouseEventArgs)
      ' One wheel notch gives a Delta of 120, so each notch changes the zoom by one step; a Delta
      ' of -240 lowers it by 2.
      CommonAtt.ZoomFactor += e.Delta / 120
      Dim Fd As New FillGraphicData
      Fd.FillControl(PictureBox1, False, False, False)
      ' The fill is redone at the new zoom, and the stored scroll-bar values start again from
      ' zero.
      CommonAtt.PreviousHScrollBarValue = 0
      CommonAtt.PreviousVScrollBarValue = 0
      Draw()
   End Sub
   ''' <summary>
   ''' Draws only the maximum-track view when CommonAtt.ShowMaxTrack is set. Otherwise it draws the
   ''' normal view, using the state of FormParent's CheckBox1.
   ''' </summary>
   Private Sub Draw()
      Dim Dd As New DrawGraphicData
      If CommonAtt.ShowMaxTrack Then
         Dd.DrawMaxTrack(PictureBox1)
      Else
         Dd.DrawControl(PictureBox1, FormParent.CheckBox1.CheckState)
      End If
   End Sub

   Private Sub PictureBox1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PictureBox1.Click

   End Sub

   Private Sub PictureBox1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseUp
      ' When a drag ends, FormParent.SetMaxAndMin is called first, then both movements are applied
      ' and the picture is redrawn once, not on every move.
      If FullScreenMouseDown Then
         Dim Fd As New FillGraphicData
         FormParent.SetMaxAndMin()
         Fd.VertMovement(False)
         Fd.HorMovement(False)
         Draw()
      End If
      ' A right click opens FullScreenMenu at the cursor, relative to PictureBox1, and raises
      ' RightContextMenuFlag.
      If e.Button = Windows.Forms.MouseButtons.Right Then
         Dim Contxt As Point = New Point
         Contxt.X = e.X
         Contxt.Y = e.Y
         CommonAtt.RightContextMenuFlag = True
         FullScreenMenu.Show(PictureBox1, Contxt)
      End If
      PrevPercentageY = Nothing
      PrevPercentageX = Nothing
      PrevMouseScrollPos = Nothing
      FullScreenMouseDown = False
   End Sub

   Private Sub PictureBox1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseMove
      FullScreenMouse = e
      If FullScreenMouseDown Then
         ' DiffX and DiffY are measured from the previous move event, because PrevMouseScrollPos
         ' is updated at the end of each move.
         Dim DiffX As Integer = e.X - PrevMouseScrollPos.X
         Dim DiffY As Integer = e.Y - PrevMouseScrollPos.Y
         ' Pixels become a fraction of the scroll range. With Maximum 1000, Scale 1 and DiffX 50,
         ' NewPercentageX is 1/1000*50*1 = 0.05.
         Dim NewPercentageX As Double = 1 / (CommonAtt.HScroll.Maximum) * DiffX * CommonAtt.Scale
         Dim NewPercentageY As Double = 1 / (CommonAtt.VScroll.Maximum) * DiffY * CommonAtt.Scale
         CommonAtt.HScroll.Percentage += (NewPercentageX - PrevPercentageX)
         CommonAtt.VScroll.Percentage += (NewPercentageY - PrevPercentageY)
         PrevPercentageX = NewPercentageX
         PrevPercentageY = NewPercentageY
         PrevMouseScrollPos = e
      Else
         ' With no button held, the readout follows the cursor.
         SearchRowPlate()
         Label1.Font = F
         Label1.Height = strHeight * 6
         ' SearchRowPlate clears RowText, Platetext, Loss, Chan and NormTrack first, so only what
         ' lies under the cursor now is shown.
         Label1.Text = vbNewLine + "   X:" + CStr(FullScreenMouse.X) + "   Y:" + CStr(FullScreenMouse.Y) + vbNewLine + "   Row:" + CStr(RowText) + "   Plate:" + CStr(Platetext) + vbNewLine + "   Track: " + NormTrack + vbNewLine + "   Discontinuity Loss: " + CStr(Loss) + vbNewLine + "   Discontinuity Channel:" + CStr(Chan)
      End If
   End Sub

   Private Sub PictureBox1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDown
      PrevMouseScrollPos = e
      PrevPercentageY = Nothing
      PrevPercentageX = Nothing
      FullScreenMouseDown = True
   End Sub
   ''' <summary>
   ''' Rows are scanned in order, then the plates in each row. A plate whose vertical band holds the
   ''' cursor sets the 1-based row number. If the cursor is also inside the plate's horizontal
   ''' range, the plate number is set and the search ends after that plate. A row whose PlateArr
   ''' cannot be read stops the scan.
   ''' </summary>
   Sub SearchRowPlate()
      Dim Point As MouseEventArgs = FullScreenMouse
      Dim CursorY As Integer = Point.Y
      ' Cleared first so that a miss shows zeros and an empty track.
      RowText = 0 : Platetext = 0 : Loss = 0 : Chan = 0 : NormTrack = ""
      Dim DrawTrData As New TankData()
      Dim Rd As New GraphicsData
      For RowIndex = 0 To TankData.Tank.Row.Length - 1
         Dim PlateUpper As Integer
         Try
            PlateUpper = GraphicsData.DrawData.Row(RowIndex).PlateArr.Length - 1
         Catch
            Exit For
         End Try
         For PlateIndex = 0 To PlateUpper
            If Point.Y >= GraphicsData.DrawData.Row(RowIndex).PlateArr(PlateIndex).PlateRect.Top AndAlso Point.Y <= GraphicsData.DrawData.Row(RowIndex).PlateArr(PlateIndex).PlateRect.Bottom Then
               RowText = RowIndex + 1
               If Point.X >= GraphicsData.DrawData.Row(RowIndex).PlateArr(PlateIndex).PlateRect.Left AndAlso Point.X <= GraphicsData.DrawData.Row(RowIndex).PlateArr(PlateIndex).PlateRect.Right Then
                  Platetext = PlateIndex + 1
                  ' Transverse and track details are looked up only while CommonAtt.LoadFlag is
                  ' set.
                  If CommonAtt.LoadFlag Then
                     ' Starts at -1 so that an unreadable TransArr skips the transverse loop and
                     ' goes on to the tracks.
                     Dim TransUpper As Integer = -1
                     Try
                        TransUpper = GraphicsData.DrawData.Row(RowIndex).PlateArr(PlateIndex).TransArr.Length - 1
                     Catch
                     End Try
                     ' Transverse rectangles are checked before tracks. A hit on one ends the
                     ' search, whether or not a defect matched.
                     For TransIndex = 0 To TransUpper
                        If Point.X >= GraphicsData.DrawData.Row(RowIndex).PlateArr(PlateIndex).TransArr(TransIndex).TransRect.Left AndAlso Point.X <= GraphicsData.DrawData.Row(RowIndex).PlateArr(PlateIndex).TransArr(TransIndex).TransRect.Right AndAlso Point.Y >= GraphicsData.DrawData.Row(RowIndex).PlateArr(PlateIndex).TransArr(TransIndex).TransRect.Top AndAlso Point.Y <= GraphicsData.DrawData.Row(RowIndex).PlateArr(PlateIndex).TransArr(TransIndex).TransRect.Bottom Then
                           ' Shown as, for example, "Transverse 3" when TransIndex is 2.
                           NormTrack = "Transverse " & (TransIndex + 1)
                           Dim TransDefectUpper As Integer
                           Try
                              TransDefectUpper = GraphicsData.DrawData.Row(RowIndex).PlateArr(PlateIndex).TransArr(TransIndex).TransDefect.Length - 1
                           Catch
                              ' An unreadable defect array ends the search but keeps the row,
                              ' plate and track already found.
                              Exit Sub
                           End Try
                           For TransDefectIndex = 0 To TransDefectUpper
                              If Point.X >= GraphicsData.DrawData.Row(RowIndex).PlateArr(PlateIndex).TransArr(TransIndex).TransDefect(TransDefectIndex).Rect.Left AndAlso Point.X <= GraphicsData.DrawData.Row(RowIndex).PlateArr(PlateIndex).TransArr(TransIndex).TransDefect(TransDefectIndex).Rect.Right AndAlso Point.Y >= GraphicsData.DrawData.Row(RowIndex).PlateArr(PlateIndex).TransArr(TransIndex).TransDefect(TransDefectIndex).Rect.Top AndAlso Point.Y <= GraphicsData.DrawData.Row(RowIndex).PlateArr(PlateIndex).TransArr(TransIndex).TransDefect(TransDefectIndex).Rect.Bottom Then
                                 Loss = GraphicsData.DrawData.Row(RowIndex).PlateArr(PlateIndex).TransArr(TransIndex).TransDefect(TransDefectIndex).Loss
                                 Chan = GraphicsData.DrawData.Row(RowIndex).PlateArr(PlateIndex).TransArr(TransIndex).TransDefect(TransDefectIndex).Channel
                                 Exit Sub
                              End If
                           Next
                           Exit Sub
                        End If
                     Next
                     ' Reached only when no transverse rectangle holds the cursor.
                     Dim TrackUpper As Integer
                     Try
                        TrackUpper = GraphicsData.DrawData.Row(RowIndex).PlateArr(PlateIndex).TrackArr.Length - 1
                     Catch
                        Exit Sub
                     End Try
                     For TrackIndex = 0 To TrackUpper
                        If Point.X >= GraphicsData.DrawData.Row(RowIndex).PlateArr(PlateIndex).TrackArr(TrackIndex).Rect.Left AndAlso Point.X <= GraphicsData.DrawData.Row(RowIndex).PlateArr(PlateIndex).TrackArr(TrackIndex).Rect.Right AndAlso Point.Y >= GraphicsData.DrawData.Row(RowIndex).PlateArr(PlateIndex).TrackArr(TrackIndex).Rect.Top AndAlso Point.Y <= GraphicsData.DrawData.Row(RowIndex).PlateArr(PlateIndex).TrackArr(TrackIndex).Rect.Bottom Then
                           ' The number is converted to text, so TrackIndex 2 shows as "3".
                           NormTrack = TrackIndex + 1
                           Dim TrackDefectUpper As Integer
                           Try
                              TrackDefectUpper = GraphicsData.DrawData.Row(RowIndex).PlateArr(PlateIndex).TrackArr(TrackIndex).TrackDefect.Length - 1
                           Catch
                              Exit Sub
                           End Try
                           ' There is no exit after a match, so when defect rectangles overlap,
                           ' the last one that matches sets Loss and Chan.
                           For TrackDefectIndex = 0 To TrackDefectUpper
                              If Point.X >= GraphicsData.DrawData.Row(RowIndex).PlateArr(PlateIndex).TrackArr(TrackIndex).TrackDefect(TrackDefectIndex).Rect.Left AndAlso Point.X <= GraphicsData.DrawData.Row(RowIndex).PlateArr(PlateIndex).TrackArr(TrackIndex).TrackDefect(TrackDefectIndex).Rect.Right AndAlso Point.Y >= GraphicsData.DrawData.Row(RowIndex).PlateArr(PlateIndex).TrackArr(TrackIndex).TrackDefect(TrackDefectIndex).Rect.Top AndAlso Point.Y <= GraphicsData.DrawData.Row(RowIndex).PlateArr(PlateIndex).TrackArr(TrackIndex).TrackDefect(TrackDefectIndex).Rect.Bottom Then
                                 Try
                                    Loss = GraphicsData.DrawData.Row(RowIndex).PlateArr(PlateIndex).TrackArr(TrackIndex).TrackDefect(TrackDefectIndex).Loss
                                    Chan = GraphicsData.DrawData.Row(RowIndex).PlateArr(PlateIndex).TrackArr(TrackIndex).TrackDefect(TrackDefectIndex).Channel
                                 Catch
                                    ' If a defect cannot be read, the defect scan for that track
                                    ' stops and any values already found are kept.
                                    Exit For
                                 End Try

                              End If
                           Next
                        End If
                     Next
                  End If
                  ' The search ends at the first plate that holds the cursor, whether or not
                  ' LoadFlag is set.
                  Exit Sub
               End If
            End If
         Next
      Next
   End Sub

   ''' <summary>
   ''' Switches Label1's visibility, ShowInfo and the menu text together, so each click reverses the
   ''' previous one.
   ''' </summary>
   Private Sub MenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem2.Click
      If ShowInfo Then
         MenuItem2.Text = "Hide Information"
         Label1.Visible = False
         ShowInfo = False
      Else
         MenuItem2.Text = "Show Information"
         Label1.Visible = True
         ShowInfo = True
      End If
   End Sub
End Class
