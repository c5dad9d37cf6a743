' Lets the user edit comments on non-scanned indications, resize patch plates, enter polygon
' points by coordinate, and toggle a few display options. The comment location picked on the edit
' view is stored in the Comment_* fields. MenuItem52 uses those fields to load the stored text
' into TextBox30 and open the comment group, and Button48 writes the text back, redraws and closes
' the group. The patch width and height boxes act on Enter: they check the size against the manway
' diameter, store it on either the annular patch or the tank plate's patch, redraw and call
' CopyCurrentPatchPlate. Button50 turns a typed millimetre point into screen pixels, using the
' datum corner and sign helpers defined here for floor plates, or the annular defect origin.
Imports System.IO.Ports
Imports Newtonsoft.Json
Imports System.Security.AccessControl
Imports System.Math


Imports System.Net.Sockets




Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Where the comment being edited in TextBox30 belongs, set when a comment is picked on the
    ''' edit view: the plate (Row, Plate) itself when Comment_onPlate is True, otherwise the
    ''' indication Comment_NotID on track or transverse Comment_Track (Comment_Trans True).
    ''' </summary>
    Private Comment_onPlate, Comment_Trans As Boolean
    ''' <summary>
    ''' All four are used directly as indexes into TankData.NotComments, so they are zero-based,
    ''' unlike SinglePlateStruct.PlateCoor below. Comment_Track indexes Transverse or Track
    ''' depending on Comment_Trans, and Comment_NotID may point past the end of NotsArr until
    ''' Button48 or MenuItem52 grows the array.
    ''' </summary>
    Private Comment_Row, Comment_Plate, Comment_Track, Comment_NotID As Integer


        Private Sub GroupBox1_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles GroupBox1.MouseMove
            ' Puts the arrow back whenever the pointer moves over this container, whatever cursor
            ' was set before.
            Me.Cursor = System.Windows.Forms.Cursors.Arrow
        End Sub

        Private Sub Panel1_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Panel1.MouseMove
            Me.Cursor = System.Windows.Forms.Cursors.Arrow
        End Sub

        Private Sub PictureBox3_Click(sender As Object, e As System.EventArgs) Handles PictureBox3.Click

        End Sub


        Private Sub TextBox28_TextChanged(sender As Object, e As System.EventArgs) Handles TextBox28.TextChanged
            'This triggers when the user changes the Inspection date
            Try
                ' Runs on every keystroke, so the tank's inspection date always matches the box.
                ' Any exception here, such as the assignment failing, is swallowed and the labels
                ' keep their previous text.
                TankData.Tank.InspDate = TextBox28.Text
                ' The header is rebuilt from the tank fields and the import threshold, and Label3
                ' gets an identical copy.
                Label1.Text = "Company: " + TankData.Tank.Company + vbCrLf + "Location: " & TankData.Tank.Location & vbCrLf & "TankID: " & TankData.Tank.TankID & vbCrLf & "Client: " & TankData.Tank.Client & vbCrLf & "Import Threshold: " & CStr(CommonAtt.importThreshold) & "%"
                Label3.Text = Label1.Text
                Label153.Text = "Import Threshold: " & CStr(CommonAtt.importThreshold) & "%"
                Label154.Text = "Import Threshold: " & CStr(CommonAtt.importThreshold) & "%"
            Catch ex As Exception

            End Try

        End Sub

        Private Sub MenuItem50_Click(sender As System.Object, e As System.EventArgs) Handles MenuItem50.Click, FilterToolStripMenuItem.Click
            ' One handler serves both the classic menu item and the tool strip item, so either one
            ' flips the same CommonAtt.FilterOn flag.
            If CommonAtt.FilterOn Then
                CommonAtt.FilterOn = False
                MenuItem50.Checked = False
            Else
                CommonAtt.FilterOn = True
                MenuItem50.Checked = True


            End If
            ' The tool strip check is set from the flag after the toggle in both branches, which
            ' keeps the two menu items showing the same state.
            FilterToolStripMenuItem.Checked = CommonAtt.FilterOn

        End Sub

        Private Sub MenuItem51_Click(sender As System.Object, e As System.EventArgs) Handles MenuItem51.Click
            'This opens the floormapping insert toolbar
            If GB26Expanded = False Then
                ' Clicks Button47 only when GroupBox26 is not already expanded, so choosing the
                ' menu item twice leaves it open.
                Button47.PerformClick()
            End If


        End Sub
    Private Sub Button48_Click(sender As System.Object, e As System.EventArgs) Handles Button48.Click
        'This sets the not comments

        Try
            ' A comment on the plate itself needs no array growth, because each plate has a single
            ' Comment field.
            If Comment_onPlate Then
                TankData.NotComments.Row(Comment_Row).Plates(Comment_Plate).Comment = TextBox30.Text
            Else
                If Comment_Trans = False Then


                    ' Grows NotsArr when the picked indication lies beyond its end. For example,
                    ' with a length of 3 and Comment_NotID 5, the array becomes 0 To 6 (length 7),
                    ' so index 5 exists and one spare slot follows it.
                    If Comment_NotID >= TankData.NotComments.Row(Comment_Row).Plates(Comment_Plate).Track(Comment_Track).NotsArr.Length Then
                        ReDim Preserve TankData.NotComments.Row(Comment_Row).Plates(Comment_Plate).Track(Comment_Track).NotsArr(0 To Comment_NotID + 1)
                    End If

                    TankData.NotComments.Row(Comment_Row).Plates(Comment_Plate).Track(Comment_Track).NotsArr(Comment_NotID).Comment = TextBox30.Text
                Else

                    ' Same growth rule as the track branch, applied to the transverse array at the
                    ' same Comment_Track index.
                    If Comment_NotID >= TankData.NotComments.Row(Comment_Row).Plates(Comment_Plate).Transverse(Comment_Track).NotsArr.Length Then
                        ReDim Preserve TankData.NotComments.Row(Comment_Row).Plates(Comment_Plate).Transverse(Comment_Track).NotsArr(0 To Comment_NotID + 1)
                    End If

                    TankData.NotComments.Row(Comment_Row).Plates(Comment_Plate).Transverse(Comment_Track).NotsArr(Comment_NotID).Comment = TextBox30.Text
                End If

            End If
            Dim DrawPlate As New DrawPlate
            ' Redraws the edit plate so the new comment shows at once. Any exception in the steps
            ' above, such as a row or plate index out of range, skips this redraw because the
            ' catch is empty.
            DrawPlate.DrawEditPlate(EditRow, EditPlate, PictureBox10, CommonAtt.EditPlateScale, False)
        Catch ex As Exception

        End Try
        ' These steps sit outside the Try, so they run even when saving failed. The group and its
        ' toggle stay disabled until MenuItem52 enables them again.
        Button47.PerformClick()
        GroupBox26.Enabled = False
        Button47.Enabled = False
    End Sub

    Private Sub TextBox26_KeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles TextBox26.KeyUp
            ' Nothing is validated or stored until Enter is pressed, so typing only changes the
            ' text.
            If e.KeyCode = Keys.Enter Then
                Try
                    Dim Width As Double
                    Dim patchHeight As Double
                    ' getting the width of the main plate 
                    Try
                        ' The box holds display units and is converted to millimetres. The 50 mm
                        ' minimum is enforced here: a smaller entry is reset to 50, written back
                        ' in display units, and the user is warned.
                        Width = Measure_ConvertToMM(CDbl(TextBox26.Text))
                        If Width < 50 Then
                            Width = 50
                            TextBox26.Text = Measure_Display(50).ToString
                            MessageBox.Show("Cannot set patch plate dimension less than " & Measure_Display(50) & CommonAtt.UnitTxt, "Patch plate", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        End If
                    Catch ex As Exception
                        ' When the text is not a number, the last accepted width (currValW) is
                        ' used for the manway check below.
                        Width = currValW
                    End Try

                    ' getting the height of the main plate
                    Try
                        ' The height is read here too, because whether a width is accepted depends
                        ' on both axes.
                        patchHeight = Measure_ConvertToMM(CDbl(TextBox29.Text))
                        If patchHeight < 50 Then
                            patchHeight = 50
                            TextBox29.Text = Measure_Display(50).ToString
                            MessageBox.Show("Cannot set patch plate dimension less than " & Measure_Display(50) & CommonAtt.UnitTxt, "Patch plate", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        End If
                    Catch ex As Exception
                        patchHeight = currValH
                    End Try
                    Try
                        ' The result is discarded. The call only makes non-numeric text throw,
                        ' which jumps to the "Numbers only" handler below.
                        Measure_Display(CDbl(TextBox26.Text))
                        If CommonAtt.DrawAnnularPlate Then
                            ' now the width will be between -150 to 150 so draw setSelectedManhole
                            If (patchHeight >= CommonAtt.ManwayDiameter) And (Width <= CommonAtt.ManwayDiameter) Or (patchHeight <= CommonAtt.ManwayDiameter) Then
                                ' The stored width is re-read from the text box rather than taken
                                ' from Width, so after a clamp it stores the converted clamp text.
                                AnnularPatch.AnnularPatches.Annular_Patch(CommonAtt.AnnularIndex).PatchPlate(CurrentPatch).Width = CSng(Measure_ConvertToMM(CDbl(TextBox26.Text)))
                                Dim DrawAnnulars As New DrawAnnulars
                                ' The annular view is redrawn into the shared PLATEBMP. The
                                ' picture box gets its own clone, so later drawing on PLATEBMP
                                ' does not change the displayed image.
                                CommonAttributes.PLATEBMP = CType(DrawAnnulars.DrawAnnular(PictureBox3, CommonAtt.AnnularScale, CommonAtt.AnnularIndex, False, False).Clone, Bitmap)
                                UpdatePlateViewAnnularInformation()
                                PictureBox3.Image = CType(CommonAttributes.PLATEBMP.Clone, Bitmap)
                                Try
                                    ' The patch's Comment holds the track bar position as text. A
                                    ' value above the maximum is capped, and text that does not
                                    ' parse sets the bar to 1.
                                    Dim trackValue As Integer = Convert.ToInt32(AnnularPatch.AnnularPatches.Annular_Patch(CommonAtt.AnnularIndex).PatchPlate(CurrentPatch).Comment)
                                    If trackValue > TrackBar21.Maximum Then
                                        trackValue = TrackBar21.Maximum
                                    End If
                                    TrackBar21.Value = trackValue
                                Catch ex As Exception
                                    TrackBar21.Value = 1
                                End Try

                                ' Records this width as the last accepted value, which is restored
                                ' on later bad or rejected input.
                                currValW = CSng(Measure_ConvertToMM(CDbl(TextBox26.Text)))
                            Else
                                MsgBox("Width must be less than manway diameter and" & vbNewLine & "only 1 axis may be greater than manway diameter", MsgBoxStyle.Exclamation, "Northwind Inspection Mapping System")
                                TextBox26.Text = CStr(Measure_Display(currValW))
                            End If
                        Else
                            If (patchHeight >= CommonAtt.ManwayDiameter) And (Width <= CommonAtt.ManwayDiameter) Or (patchHeight <= CommonAtt.ManwayDiameter) Then
                                ' PlateCoor.Row and PlateCoor.Plate are one-based, hence the -1
                                ' when indexing TankData.Tank.
                                TankData.Tank.Row(SinglePlateStruct.PlateCoor.Row - 1).Plates(SinglePlateStruct.PlateCoor.Plate - 1).PatchPlate(CurrentPatch).Width = CSng(Measure_ConvertToMM(CDbl(TextBox26.Text)))
                                Dim DrawPlate As New DrawPlate
                                DrawPlate.OnlyDraw(PictureBox3)
                                PictureBox3.Update()

                                Try
                                    Dim trackValue As Integer = Convert.ToInt32(TankData.Tank.Row(SinglePlateStruct.PlateCoor.Row - 1).Plates(SinglePlateStruct.PlateCoor.Plate - 1).PatchPlate(CurrentPatch).Comment)
                                    If trackValue > TrackBar21.Maximum Then
                                        trackValue = TrackBar21.Maximum
                                    End If
                                    TrackBar21.Value = trackValue
                                Catch ex As Exception
                                    TrackBar21.Value = 1
                                End Try
                                currValW = CSng(Measure_ConvertToMM(CDbl(TextBox26.Text)))
                            Else
                                MsgBox("Width must be less than manway diameter and" & vbNewLine & "only 1 axis may be greater than manway diameter", MsgBoxStyle.Exclamation, "Northwind Inspection Mapping System")
                                TextBox26.Text = CStr(Measure_Display(currValW))
                            End If

                        End If
                        ' Runs after either branch, including after a rejected size, so the
                        ' current patch is always copied once its handling is done.
                        CopyCurrentPatchPlate(CurrentPatch)
                    Catch ex As Exception

                        ' Reached when TextBox26 does not parse as a number; the last accepted
                        ' width is shown again.
                        MsgBox("Numbers only", MsgBoxStyle.Exclamation, "Northwind Inspection Mapping System")
                        TextBox26.Text = CStr(Measure_Display(currValW))

                    End Try
                Catch ex As Exception

                End Try
            End If

        End Sub

        Private Sub TextBox29_KeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles TextBox29.KeyUp
            ' Mirrors the width handler with the axes swapped; the height is committed only on
            ' Enter.
            If e.KeyCode = Keys.Enter Then


                Try
                    Dim Width As Double
                    Dim patchHeight As Double
                    ' getting the width of the main plate 
                    Try
                        Width = Measure_ConvertToMM(CDbl(TextBox26.Text))
                        If Width < 50 Then
                            Width = 50
                            TextBox26.Text = Measure_Display(50).ToString
                            MessageBox.Show("Cannot set patch plate dimension less than " & Measure_Display(50) & CommonAtt.UnitTxt, "Patch plate", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        End If
                    Catch ex As Exception
                        Width = currValW
                    End Try


                    ' getting the height of the main plate
                    Try
                        patchHeight = Measure_ConvertToMM(CDbl(TextBox29.Text))
                        If patchHeight < 50 Then
                            patchHeight = 50
                            TextBox29.Text = Measure_Display(50).ToString
                            MessageBox.Show("Cannot set patch plate dimension less than " & Measure_Display(50) & CommonAtt.UnitTxt, "Patch plate", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        End If
                    Catch ex As Exception
                        patchHeight = currValH
                    End Try

                    Try
                        ' The result is discarded; the call only makes non-numeric height text
                        ' throw, which leads to the "Numbers only" handler.
                        Convert.ToDouble(TextBox29.Text)

                        If CommonAtt.DrawAnnularPlate Then
                            ' now the width will be between -150 to 150 so draw setSelectedManhole
                            If (Width >= CommonAtt.ManwayDiameter) And (patchHeight <= CommonAtt.ManwayDiameter) Or (Width <= CommonAtt.ManwayDiameter) Then
                                AnnularPatch.AnnularPatches.Annular_Patch(CommonAtt.AnnularIndex).PatchPlate(CurrentPatch).Height = CSng(Measure_ConvertToMM(CDbl(TextBox29.Text)))

                                Dim DrawAnnulars As New DrawAnnulars
                                CommonAttributes.PLATEBMP = CType(DrawAnnulars.DrawAnnular(PictureBox3, CommonAtt.AnnularScale, CommonAtt.AnnularIndex, False, False).Clone, Bitmap)
                                UpdatePlateViewAnnularInformation()
                                PictureBox3.Image = CType(CommonAttributes.PLATEBMP.Clone, Bitmap)

                                With AnnularPatch.AnnularPatches.Annular_Patch(CommonAtt.AnnularIndex).PatchPlate(CurrentPatch)
                                    ' Unlike the width handler, which loads the track bar from
                                    ' Comment, this stores the track bar position into the patch's
                                    ' Comment.
                                    .Comment = TrackBar21.Value.ToString
                                End With

                                ' Remembers the accepted height so that later invalid input can be
                                ' reverted to it.
                                currValH = CSng(Measure_ConvertToMM(CDbl(TextBox29.Text)))

                            Else
                                MsgBox("Height must be less than manway diameter and" & vbNewLine & "only 1 axis may be greater than manway diameter", MsgBoxStyle.Exclamation)
                                TextBox29.Text = CStr(Measure_Display(currValH))
                            End If

                        Else
                            If (Width >= CommonAtt.ManwayDiameter) And (patchHeight <= CommonAtt.ManwayDiameter) Or (Width <= CommonAtt.ManwayDiameter) Then
                                ' The same one-based PlateCoor indexing as in the width handler
                                ' selects the tank plate's patch.
                                TankData.Tank.Row(SinglePlateStruct.PlateCoor.Row - 1).Plates(SinglePlateStruct.PlateCoor.Plate - 1).PatchPlate(CurrentPatch).Height = CSng(Measure_ConvertToMM(CDbl(TextBox29.Text)))

                                Dim DrawPlate As New DrawPlate
                                DrawPlate.OnlyDraw(PictureBox3)
                                PictureBox3.Update()

                                With TankData.Tank.Row(SinglePlateStruct.PlateCoor.Row - 1).Plates(SinglePlateStruct.PlateCoor.Plate - 1).PatchPlate(CurrentPatch)
                                    ' Saves the current track bar position as text on the floor
                                    ' patch, matching the annular branch.
                                    .Comment = TrackBar21.Value.ToString
                                End With

                                currValH = CSng(Measure_ConvertToMM(CDbl(TextBox29.Text)))

                            Else
                                MsgBox("Height must be less than manway diameter and" & vbNewLine & "only 1 axis may be greater than manway diameter", MsgBoxStyle.Exclamation, "Northwind Inspection Mapping System")
                                TextBox29.Text = CStr(Measure_Display(currValH))
                            End If
                        End If
                        ' As in the width handler, the current patch is copied whether the height
                        ' was accepted or rejected.
                        CopyCurrentPatchPlate(CurrentPatch)
                    Catch ex As Exception
                        MsgBox("Numbers only")
                        TextBox29.Text = CStr(Measure_Display(currValH))

                    End Try
                Catch ex As Exception

                End Try
            End If
        End Sub

        Private Sub MenuItem52_Click(sender As System.Object, e As System.EventArgs) Handles MenuItem52.Click
            ' first check whether a patch is selected for not type comments are disabled on patches 
            If Comment_onPlate Then
                Try
                    MsgBox("Can only add comment to non scanned area")
                Catch
                    TextBox30.Text = ""
                End Try

            Else
                ' Enables the save button, the group toggle and the group itself, which Button48
                ' disabled after the last save.
                Button48.Enabled = True
                Button47.Enabled = True
                GroupBox26.Enabled = True
                If GB26Expanded = False Then

                    Button47.PerformClick()


                End If
                If Comment_Trans Then
                    Try
                        ' Loads any existing transverse comment. If the index is beyond NotsArr,
                        ' the array is grown to Comment_NotID + 1 and the box is cleared to start
                        ' a new comment.
                        TextBox30.Text = TankData.NotComments.Row(Comment_Row).Plates(Comment_Plate).Transverse(Comment_Track).NotsArr(Comment_NotID).Comment

                    Catch
                        Try
                            ReDim Preserve TankData.NotComments.Row(Comment_Row).Plates(Comment_Plate).Transverse(Comment_Track).NotsArr(0 To Comment_NotID + 1)
                            TextBox30.Text = ""
                        Catch

                        End Try

                    End Try
                Else
                    Try

                        ' For a track comment, a failed lookup leaves TextBox30 with whatever text
                        ' it already held.
                        TextBox30.Text = TankData.NotComments.Row(Comment_Row).Plates(Comment_Plate).Track(Comment_Track).NotsArr(Comment_NotID).Comment
                    Catch

                    End Try


                End If


            End If

        End Sub


        Private Sub TextBox31_TextChanged(sender As System.Object, e As System.EventArgs) Handles TextBox31.TextChanged

        End Sub

        Public Function GetOriginOfPlate_EditPlate() As Point
        'This function will return the origin point from respect of its tank datum

        Dim FloorOrigin As Point

        ' The datum names the plate corner that plate coordinates are measured from, and the
        ' comparison is case-insensitive.
        Dim Datum As String = TankData.Tank.Row(EditRow).Plates(EditPlate).TankDatum.ToString.ToUpper

        Select Case Datum
            Case "BR"
                ' Bottom Right
                FloorOrigin.X = SinglePlateStruct.EditPlate.PlateDimens.X + SinglePlateStruct.EditPlate.PlateDimens.Width
                FloorOrigin.Y = SinglePlateStruct.EditPlate.PlateDimens.Y + SinglePlateStruct.EditPlate.PlateDimens.Height
            Case "BL"
                ' Bottom Left
                FloorOrigin.X = SinglePlateStruct.EditPlate.PlateDimens.X
                FloorOrigin.Y = SinglePlateStruct.EditPlate.PlateDimens.Y + SinglePlateStruct.EditPlate.PlateDimens.Height
            Case "TR"
                ' Top Right
                FloorOrigin.X = SinglePlateStruct.EditPlate.PlateDimens.X + SinglePlateStruct.EditPlate.PlateDimens.Width
                FloorOrigin.Y = SinglePlateStruct.EditPlate.PlateDimens.Y
            Case "TL"
                ' Top Left
                FloorOrigin.X = SinglePlateStruct.EditPlate.PlateDimens.X
                FloorOrigin.Y = SinglePlateStruct.EditPlate.PlateDimens.Y
        End Select

        Return FloorOrigin

    End Function

    Public Function GetOriginOfPlate_ViewPlate(ByVal Row As Integer, ByVal Plate As Integer) As Point
        'This function will return the origin point for viewing plate from respect of its tank datum

        Dim FloorOrigin As Point

        ' Same corner choice as the edit version, but the datum comes from the given Row and Plate
        ' while the rectangle is SinglePlateStruct.PlateCoor.PlateDimens.
        Dim Datum As String = TankData.Tank.Row(Row).Plates(Plate).TankDatum.ToString

        Datum = Datum.ToUpper()

        Select Case Datum
            Case "BR"
                ' Bottom Right
                FloorOrigin.X = SinglePlateStruct.PlateCoor.PlateDimens.X + SinglePlateStruct.PlateCoor.PlateDimens.Width
                FloorOrigin.Y = SinglePlateStruct.PlateCoor.PlateDimens.Y + SinglePlateStruct.PlateCoor.PlateDimens.Height
            Case "BL"
                ' Bottom Left
                FloorOrigin.X = SinglePlateStruct.PlateCoor.PlateDimens.X
                FloorOrigin.Y = SinglePlateStruct.PlateCoor.PlateDimens.Y + SinglePlateStruct.PlateCoor.PlateDimens.Height
            Case "TR"
                ' Top Right
                FloorOrigin.X = SinglePlateStruct.PlateCoor.PlateDimens.X + SinglePlateStruct.PlateCoor.PlateDimens.Width
                FloorOrigin.Y = SinglePlateStruct.PlateCoor.PlateDimens.Y
            Case "TL"
                ' Top Left
                FloorOrigin.X = SinglePlateStruct.PlateCoor.PlateDimens.X
                FloorOrigin.Y = SinglePlateStruct.PlateCoor.PlateDimens.Y
        End Select

        Return FloorOrigin

    End Function

    Public Function GetCentreOfPlate_ViewPlate(ByVal Row As Integer, ByVal Plate As Integer) As Point

        ' This function will return the Centre Point for Annular Floormap plates. 

        Dim Datum As String = TankData.Tank.Row(Row).Plates(Plate).TankDatum.ToString

        Datum.ToUpper()

        Dim CentrePoint As Point

        ' The centre is half the width and height from the top-left of PlateCoor.PlateDimens, and
        ' the result is assigned into Point's integer fields. For example, X=10, Width=101 gives
        ' 60.5, which is assigned to X as an integer.
        CentrePoint.X = SinglePlateStruct.PlateCoor.PlateDimens.X + (SinglePlateStruct.PlateCoor.PlateDimens.Width / 2)
        CentrePoint.Y = SinglePlateStruct.PlateCoor.PlateDimens.Y + (SinglePlateStruct.PlateCoor.PlateDimens.Height / 2)

        Return CentrePoint

    End Function


    Public Function GetAngleToRotateFor_PrintPlate() As Integer

        ' This function will return the angle to rotate. The angle will be in degrees.

        Dim AngleToRotate As Integer = 90

        ' Always returns 90 degrees; no input changes the value.
        Return AngleToRotate

    End Function

    Public Function CalculatePolygonPlatePosition(ByVal Row As Integer, ByVal Plate As Integer) As Point

        Dim Multiply As Point
        ' Returns the sign for each axis, so that offsets measured from the datum corner run into
        ' the plate. A right-hand datum makes X negative, and a top datum makes Y negative,
        ' because Button50 negates Y once more for screen space, where Y grows downward. An
        ' unknown datum returns (0, 0), which collapses every point onto the origin.
        Dim Datum As String = TankData.Tank.Row(Row).Plates(Plate).TankDatum.ToString.ToUpper

        Select Case Datum
            Case "BR"
                ' Bottom Right
                Multiply.X = -1
                Multiply.Y = 1
            Case "BL"
                ' Bottom Left
                Multiply.X = 1
                Multiply.Y = 1
            Case "TR"
                ' Top Right
                Multiply.X = -1
                Multiply.Y = -1
            Case "TL"
                ' Top Left
                Multiply.X = 1
                Multiply.Y = -1
        End Select

        Return Multiply

    End Function

    Public Function CalculatePolygonAnnularPosition(ByVal AnnularNumber As Integer) As Point

        Dim Multiply As Point

        ' Chooses the signs from the StartCorner of the annular at CommonAtt.AnnularIndex: corner
        ' 3 mirrors X, and every other value gives (1, 1).
        Select Case TankData.Annular_tracks.Annular(CommonAtt.AnnularIndex).StartCorner
            Case 2
                Multiply.X = 1
                Multiply.Y = 1
            Case 3
                Multiply.X = -1
                Multiply.Y = 1
            Case Else
                Multiply.X = 1
                Multiply.Y = 1
        End Select

        Return Multiply

    End Function

    Private Sub Button50_Click(sender As System.Object, e As System.EventArgs) Handles Button50.Click
            ' Points are added only while a new polygon is being drawn; otherwise the button does
            ' nothing.
            If CommonAtt.NewPolygon Then
                Dim AnnularStruct As New AnnularStruct



                Dim X, Y As Integer
                Dim x1, y1 As Single


                ' If either box fails to parse, no point is appended.
                Try
                    ' The typed values are converted to millimetres and rounded to whole numbers
                    ' by CInt, which rounds halves to even.
                    X = CInt(Measure_ConvertToMM(CDbl(TextBox31.Text)))
                    Y = CInt(Measure_ConvertToMM(CDbl(TextBox32.Text)))

                Catch ex As Exception
                    MsgBox("Numbers only", MsgBoxStyle.Exclamation, "Northwind Inspection Mapping System")
                    Exit Sub
                End Try

                ' Adds one slot to the millimetre list. From an empty array, 0 To 0 gives length
                ' 1, and the new point goes at index 0.
                ReDim Preserve CommonAtt.PolygonPoints(0 To CommonAtt.PolygonPoints.Length)

                ' The pixel list is sized from the already-grown PolygonPoints, and both lists are
                ' written at the same index below.
                ReDim Preserve CommonAtt.polyPoints(0 To CommonAtt.PolygonPoints.Length)

                If CommonAtt.DrawAnnularPlate Then

                    ' Annular points are placed from the defect origin at the annular view scale.
                    ' Y is negated because screen Y grows downward.
                    x1 = CommonAtt.AnnDefectOrigin.X + (AnnularStruct.AnnPlate.PlateViewScale * X)
                    y1 = CommonAtt.AnnDefectOrigin.Y + (AnnularStruct.AnnPlate.PlateViewScale * -Y)

                Else

                    ' Floor plates start from the datum corner of the edit plate. For datum "BR",
                    ' origin (110, 70), scale 0.5 and a point (40, 20) give x1 = 110 − 20 = 90 and
                    ' y1 = 70 − 10 = 60.
                    Dim FloorOrigin As Point = GetOriginOfPlate_EditPlate()
                    Dim Multiply As Point = CalculatePolygonPlatePosition(EditRow, EditPlate)

                    x1 = FloorOrigin.X + (SinglePlateStruct.EditPlate.Scale * X * Multiply.X)
                    y1 = FloorOrigin.Y + (SinglePlateStruct.EditPlate.Scale * -Y * Multiply.Y)

                End If

                StatusBar1.Panels(1).Text = "X: " + CStr(Measure_Display(X)) + "Y: " + CStr(Measure_Display(Y))
                StatusBar1.Panels(2).Text = "e.X: " + CStr(Measure_Display(x1)) + vbTab + "e.Y: " + CStr(Measure_Display(y1))

                ' PolygonPoints keeps plate millimetres, and polyPoints keeps the matching pixel
                ' positions, rounded to integers.
                CommonAtt.PolygonPoints(CommonAtt.PolygonPoints.Length - 1).X = X
                CommonAtt.PolygonPoints(CommonAtt.PolygonPoints.Length - 1).Y = Y
                CommonAtt.polyPoints(CommonAtt.PolygonPoints.Length - 1).X = CInt(x1)
                CommonAtt.polyPoints(CommonAtt.PolygonPoints.Length - 1).Y = CInt(y1)

                Dim p As Graphics
                ' Draws straight onto PictureBox10 rather than into a stored bitmap, so these
                ' marks disappear on the next repaint unless DrawPolyPoints is called again. The
                ' Graphics object is disposed right after use.
                p = PictureBox10.CreateGraphics()
                DrawPolyPoints(p)
                p.Dispose()

                ' Play Sound

                Dim play As Sound = New Sound()
           
                Try

                ' The click sound is loaded from the sounds folder beside the executable. If it is
                ' missing or playback fails, the error is ignored and the point is still kept.
                play.PlaySoundFile(Application.StartupPath() + "\sounds\NIMClick.wav")

            Catch

            End Try
        End If

    End Sub

        Private Sub Button51_Click(sender As System.Object, e As System.EventArgs) Handles Button51.Click
            ' Only forwards to MenuItem30's click handler.
            MenuItem30.PerformClick()
        End Sub

        Private Sub Button52_Click(sender As System.Object, e As System.EventArgs) Handles Button52.Click
            ' The check below runs after MenuItem29's handler, so it sees whatever point count
            ' that handler left.
            MenuItem29.PerformClick()

            ' With fewer than four stored points, the polygon menu items are disabled and the
            ' panel, group and track bar are shown again.
            If CommonAtt.PolygonPoints.Length < 4 Then
                Panel28.Visible = True
                MenuItem29.Enabled = False
                MenuItem71.Enabled = False

                GroupBox9.Enabled = True
                TrackBar22.Enabled = True
                Panel28.Visible = True
            End If

        End Sub

        Private Sub Panel23_Paint_1(sender As System.Object, e As System.Windows.Forms.PaintEventArgs) Handles Panel23.Paint

        End Sub

        Private Sub Label18_Click(sender As System.Object, e As System.EventArgs) Handles Label18.Click

        End Sub

        Private Sub CheckBox14_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBox14.CheckedChanged
            ' The new setting takes effect through a full DrawTank redraw, with a wait cursor
            ' shown while it runs.
            CommonAtt.DrawPatchesOnTanks = CheckBox14.Checked
            Me.Cursor = Cursors.WaitCursor
            DrawTank()
            Me.Cursor = Cursors.Default

        End Sub


        Private Sub TextBox26_TextChanged(sender As System.Object, e As System.EventArgs) Handles TextBox26.TextChanged

        End Sub
    End Class
