' Handles the mouse-button release on the edit view (PictureBox10), which shows either one plate
' or one annular depending on Common.CommonAtt.DrawAnnularPlate. A right release first looks for a
' track to offer moves for, then hit-tests the UT verification areas and, on a hit, records the
' area in SelectedUTProveupID and opens the area menu; the helper methods above later act on that
' index to delete, validate or comment the area. A middle release, or a left release in an area
' mode, finishes a drag rectangle: it normalises the corners, draws the outline, then deletes
' defects, stores a new UT verification area or changes surface origin. Any other release clears
' the area modes, refreshes the view, prepares and opens the general context menus, or adds
' picture records, single defects or polygon vertices. All stages share state through
' Common.CommonAtt and the form's fields.
Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices
Imports Newtonsoft.Json
Imports System.IO.StringWriter
Imports System.Math
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.ServiceProcess
Imports System.Xml.Serialization
Imports MilaBex.ABS_action
Imports FloormapVS.Common.CommonAtt
Imports System.Net.Mail
Imports System.Security.Cryptography.X509Certificates
Imports System.Net.Security
Imports System.Data.OleDb
Imports System.Data.SqlClient
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' UT verification area picked by the last right click on the edit view (-1 = none); the
    ''' area context menu items act on it.
    ''' </summary>
    Private SelectedUTProveupID As Integer = -1

    ''' <summary>
    ''' Annular start corners (Annular_tracks.Annular().StartCorner) as UTProveUP places the areas:
    ''' from corner 3 X runs leftwards from the inner right edge, otherwise rightwards from the
    ''' inner left edge.
    ''' </summary>
    Private Enum STARTCORNER
        ''' <summary>
        ''' Only values 2 and 3 are named; any other StartCorner falls to Case Else in the hit test,
        ''' which places X the same way as corner 2.
        ''' </summary>
        BOTTOMRIGHT = 2
        TOPRIGHT = 3
    End Enum

    ''' <summary>
    ''' Ticks "Validate UT Verification" on the plate edit menu when the picked area is validated.
    ''' </summary>
    Private Sub ChangeTickOnUTProveUP()
        ' SelectedUTProveupID must already be a valid index into this plate's areas; the mouse-up
        ' handler assigns it just before calling, right before the menu opens.
        MenuItem92.Checked = TankData.Tank.Row(SinglePlateStruct.EditPlate.Row).Plates(SinglePlateStruct.EditPlate.Plate).UTProveUp(SelectedUTProveupID).Validate = DataStruct.Validation.Validated
    End Sub

    ''' <summary>
    ''' Ticks "Validate UT Verification" on the annular edit menu when the picked area is validated.
    ''' </summary>
    Private Sub ChangeTickOnUTProveUP_Annular()
        ' Same rule for the annular chosen by AnnularIndex: the picked index must exist in that
        ' annular's UTProveUp array.
        MenuItem93.Checked = TankData.Annular_tracks.Annular(Common.CommonAtt.AnnularIndex).UTProveUp(SelectedUTProveupID).Validate = DataStruct.Validation.Validated
    End Sub

    ''' <summary>
    ''' Drops the UT verification areas of zero width or height (a click without a drag) from the
    ''' annular's list. Slot 0 is never an area and stays.
    ''' </summary>
    Private Sub CheckForZeroUTVerificationAreas(ByVal AnnularIndex As Integer)
        ' The array must not be Nothing, because WithoutZeroAreas reads its Length; the stored
        ' field is replaced by a new array, so a reference taken before this call still points to
        ' the old one.
        TankData.Annular_tracks.Annular(AnnularIndex).UTProveUp = WithoutZeroAreas(TankData.Annular_tracks.Annular(AnnularIndex).UTProveUp)
    End Sub

    ''' <summary>
    ''' The same for the areas of a plate (0-based row and plate).
    ''' </summary>
    Private Sub CheckForZeroUTVerificationAreas(ByVal Row As Integer, ByVal Plate As Integer)
        TankData.Tank.Row(Row).Plates(Plate).UTProveUp = WithoutZeroAreas(TankData.Tank.Row(Row).Plates(Plate).UTProveUp)
    End Sub

    ''' <summary>
    ''' Copies the kept entries into a list in order, so surviving areas keep their relative order
    ''' and their indexes close up: with areas 0 to 3 where area 2 has width 0, the result holds old
    ''' 0, 1 and 3 at indexes 0, 1 and 2. An empty input gives an empty array.
    ''' </summary>
    Private Function WithoutZeroAreas(ByVal Areas As DataStruct.RectangleInformation()) As DataStruct.RectangleInformation()
        Dim Kept As New List(Of DataStruct.RectangleInformation)
        For i As Integer = 0 To Areas.Length - 1
            ' Both sizes must be positive, so a rectangle that is only a line (width 5, height 0)
            ' or has a negative size is dropped too.
            If i = 0 OrElse (Areas(i).Rect.Width > 0 AndAlso Areas(i).Rect.Height > 0) Then Kept.Add(Areas(i))
        Next
        Return Kept.ToArray()
    End Function

    ''' <summary>
    ''' The UT verification areas of the annular or plate on the edit view.
    ''' </summary>
    Private Function EditViewUTProveUps() As DataStruct.RectangleInformation()
        ' Branches on the same flag the mouse-up hit test uses, so the menu handlers read the same
        ' array the area was picked from.
        If Common.CommonAtt.DrawAnnularPlate Then Return TankData.Annular_tracks.Annular(Common.CommonAtt.AnnularIndex).UTProveUp
        Return TankData.Tank.Row(SinglePlateStruct.EditPlate.Row).Plates(SinglePlateStruct.EditPlate.Plate).UTProveUp
    End Function

    ''' <summary>
    ''' Deletes, validates or unvalidates the picked UT verification area, then redraws the edit
    ''' view. A deleted area is given zero width, which CheckForZeroUTVerificationAreas drops.
    ''' </summary>
    Private Sub ChangeUTProveUp(ByVal Change As UTChangeType)
        ' Areas is the stored array itself, and writing through an array element changes the
        ' stored entry whether the element type is a structure or a class, so the writes below
        ' take effect without storing anything back.
        Dim Areas As DataStruct.RectangleInformation() = EditViewUTProveUps()
        Select Case Change
            Case UTChangeType.Delete
                ' Zeroing the width marks the area instead of shifting the array here; the call
                ' below rebuilds the list without it.
                Areas(SelectedUTProveupID).Rect.Width = 0
                If Common.CommonAtt.DrawAnnularPlate Then
                    CheckForZeroUTVerificationAreas(Common.CommonAtt.AnnularIndex)
                Else
                    CheckForZeroUTVerificationAreas(SinglePlateStruct.EditPlate.Row, SinglePlateStruct.EditPlate.Plate)
                End If
                ' Areas after the deleted one have moved down by one, so the old index would now
                ' name a different area.
                SelectedUTProveupID = -1
            Case UTChangeType.MarkAsValidated
                Areas(SelectedUTProveupID).Validate = DataStruct.Validation.Validated
            Case UTChangeType.MarkAsUnvalidated
                Areas(SelectedUTProveupID).Validate = DataStruct.Validation.UnValidated
        End Select
        ' The redraw makes the removal or new validation state visible at once.
        If Common.CommonAtt.DrawAnnularPlate Then
            DrawAnnular(PictureBox10.CreateGraphics, PictureBox10, True)
        Else
            RedrawEditPlate()
        End If
    End Sub

    ''' <summary>
    ''' Both the plate menu and the annular menu route their delete entries here.
    ''' </summary>
    Private Sub MenuItem89_Click(sender As Object, e As EventArgs) Handles MenuItem89.Click, MenuItem91.Click
        ChangeUTProveUp(UTChangeType.Delete)
    End Sub

    ''' <summary>
    ''' Validate UT Verification is ticked while the picked area is validated; a click flips it.
    ''' </summary>
    Private Sub MenuItem92_Click(sender As Object, e As EventArgs) Handles MenuItem92.Click, MenuItem93.Click
        ' Checked is read from whichever of the two items was clicked, and each was set from its
        ' own view's data when its menu opened.
        ChangeUTProveUp(If(CType(sender, MenuItem).Checked, UTChangeType.MarkAsUnvalidated, UTChangeType.MarkAsValidated))
    End Sub

    ''' <summary>
    ''' Edit Comment: the verification dialog opens with the picked area's comment; Apply stores the
    ''' edited text.
    ''' </summary>
    Private Sub MenuItem94_Click(sender As Object, e As EventArgs) Handles MenuItem94.Click, MenuItem102.Click
        ' SelectedUTProveupID must still hold the index set by the right click that opened the
        ' menu.
        Dim Areas As DataStruct.RectangleInformation() = EditViewUTProveUps()
        Dim dialog As New EditSurface()
        dialog.StartPosition = FormStartPosition.CenterParent
        dialog.WindowType = EditSurface.DefectChange_WindowOption.ProveUp
        ' Preloading the text lets the dialog edit the stored comment instead of starting from
        ' blank.
        dialog.TextBox1.Text = Areas(SelectedUTProveupID).Comment
        dialog.ShowDialog()
        ' When SurfaceOriginApplyVal is -1 the stored comment is kept; any other value counts as
        ' Apply and the dialog's ProveUpComment replaces it.
        If Common.CommonAtt.SurfaceOriginApplyVal <> -1 Then Areas(SelectedUTProveupID).Comment = dialog.ProveUpComment
    End Sub


    ''' <summary>
    ''' Works in stages on the same release: UT area and track hit test, drag-area completion, view
    ''' refresh, context menu setup and left-click additions; a UT area hit or a finished drag area
    ''' exits early, so the later stages do not run for that release.
    ''' </summary>
    Private Sub PictureBox10_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles PictureBox10.MouseUp
        Try
            ' The inner Try covers only the track and UT area stage; an exception there is
            ' swallowed and handling carries on with the area stage.
            Try
                ' The UT area items start hidden, so any menu opened later in this handler shows
                ' without them unless an area is hit.
                SetupUTProveUpContextMenu(False)
                If e.Button = System.Windows.Forms.MouseButtons.Right Then


                    Dim mPoint As New Point
                    mPoint.X = e.X
                    mPoint.Y = e.Y
                    Dim grPath As New System.Drawing.Drawing2D.GraphicsPath
                    ' The track-move items stay hidden unless the click falls inside a track
                    ' rectangle.
                    MenuItem112.Visible = False
                    MenuItem113.Visible = False
                    If Common.CommonAtt.DrawAnnularPlate = False Then
                        Try
                            ' Track rectangles are in view pixels, so the mouse coordinates
                            ' compare directly; the first containing track wins, edges included.
                            For i As Integer = 0 To SinglePlateStruct.EditPlate.Track.Length - 1
                                If e.X >= SinglePlateStruct.EditPlate.Track(i).Rect.Left AndAlso e.X <= SinglePlateStruct.EditPlate.Track(i).Rect.Right AndAlso _
                                        e.Y >= SinglePlateStruct.EditPlate.Track(i).Rect.Top AndAlso e.Y <= SinglePlateStruct.EditPlate.Track(i).Rect.Bottom Then
                                    ' Example: a click inside track index 2 offers moving track 3
                                    ' to track 4, and through MenuItem113, track 3 to track 2.
                                    MenuItem112.Text = "Move track " & (i + 1).ToString & " to track " & (i + 2).ToString
                                    MenuItem112.Visible = True
                                    ' The first track has no lower neighbour, so only the move to
                                    ' the next track is offered.
                                    If i = 0 Then
                                        MenuItem113.Visible = False
                                    Else
                                        MenuItem113.Visible = True
                                        MenuItem113.Text = "Move track " & (i + 1).ToString & " to track " & i.ToString
                                    End If
                                    ' The move handlers read this index to know which track to
                                    ' shift.
                                    Common.CommonAtt.TrackToMove_Index = i
                                    Exit For
                                End If
                            Next
                        Catch ex As Exception

                        End Try
                    End If

                    ' UT areas are hit-tested only while they are drawn on the view.
                    If Common.CommonAtt.DrawUTProveUps = True Then

                        If Common.CommonAtt.DrawAnnularPlate = True Then
                            Dim selectedRect As Rectangle = Nothing
                            SelectedUTProveupID = -1
                            Try
                                If TankData.Annular_tracks.Annular(Common.CommonAtt.AnnularIndex).UTProveUp IsNot Nothing Then
                                    ' Scans from the last entry down to 1, so the most recently
                                    ' added area wins where areas overlap and slot 0 is never
                                    ' picked.
                                    For i As Integer = TankData.Annular_tracks.Annular(Common.CommonAtt.AnnularIndex).UTProveUp.Length - 1 To 1 Step -1
                                        ' Stored sizes are in the plate units returned by
                                        ' Get_Point_In_MM_Annular; multiplying by PlateViewScale
                                        ' gives view pixels.
                                        selectedRect.Width = TankData.Annular_tracks.Annular(Common.CommonAtt.AnnularIndex).UTProveUp(i).Rect.Width * AnnularStruct.AnnPlate.PlateViewScale
                                        selectedRect.Height = TankData.Annular_tracks.Annular(Common.CommonAtt.AnnularIndex).UTProveUp(i).Rect.Height * AnnularStruct.AnnPlate.PlateViewScale
                                        Select Case TankData.Annular_tracks.Annular(Common.CommonAtt.AnnularIndex).StartCorner
                                            Case STARTCORNER.BOTTOMRIGHT
                                                selectedRect.X = AnnularStruct.AnnPlate.innerLeft + (TankData.Annular_tracks.Annular(Common.CommonAtt.AnnularIndex).UTProveUp(i).Rect.X * AnnularStruct.AnnPlate.PlateViewScale)
                                            Case STARTCORNER.TOPRIGHT
                                                ' For start corner 3 the stored X is measured
                                                ' leftwards from innerRight, so the scaled X is
                                                ' subtracted: innerRight 800, X 100, scale 2 gives a
                                                ' left edge at 600.
                                                selectedRect.X = AnnularStruct.AnnPlate.innerRight - (TankData.Annular_tracks.Annular(Common.CommonAtt.AnnularIndex).UTProveUp(i).Rect.X * AnnularStruct.AnnPlate.PlateViewScale)
                                            Case Else
                                                selectedRect.X = AnnularStruct.AnnPlate.innerLeft + (TankData.Annular_tracks.Annular(Common.CommonAtt.AnnularIndex).UTProveUp(i).Rect.X * AnnularStruct.AnnPlate.PlateViewScale)
                                        End Select
                                        ' Stored Y grows upwards from the annular's bottom while
                                        ' pixel Y grows downwards, so the top edge is bottom minus
                                        ' scaled Y minus pixel height: bottom 500, Y 20, height
                                        ' 10, scale 2 gives 500 - 40 - 20 = 440.
                                        selectedRect.Y = AnnularStruct.AnnPlate.bottom - (TankData.Annular_tracks.Annular(Common.CommonAtt.AnnularIndex).UTProveUp(i).Rect.Y * AnnularStruct.AnnPlate.PlateViewScale) - selectedRect.Height
                                        ' One path is reused for every candidate; it is reset
                                        ' after each miss so it holds only the rectangle under
                                        ' test.
                                        grPath.AddRectangle(selectedRect)
                                        If grPath.IsVisible(e.X, e.Y) Then
                                            ' SelectedPatch receives the same index as
                                            ' SelectedUTProveupID.
                                            SelectedPatch = i
                                            SetupUTProveUpContextMenu(True)
                                            SelectedUTProveupID = i
                                            ChangeTickOnUTProveUP_Annular()
                                            ' Exit Sub skips every later stage, so the general
                                            ' annular menu is not set up or shown for this click.
                                            ContextEditAnnular.Show(PictureBox10, mPoint)
                                            Exit Sub
                                        Else
                                            SetupUTProveUpContextMenu(False)
                                            grPath.Reset()
                                        End If
                                    Next
                                End If
                            Catch ex As Exception

                            End Try
                        Else
                            Dim SelectedRect As New Rectangle

                            ' Is and = share precedence and group left to right, so this reads
                            ' (array Is Nothing) = False, meaning the array exists.
                            If TankData.Tank.Row(SinglePlateStruct.EditPlate.Row).Plates(SinglePlateStruct.EditPlate.Plate).UTProveUp Is Nothing = False Then
                                For i As Integer = TankData.Tank.Row(SinglePlateStruct.EditPlate.Row).Plates(SinglePlateStruct.EditPlate.Plate).UTProveUp.Length - 1 To 1 Step -1
                                    ' Plate areas are offset from PlateDimens' top-left corner
                                    ' with Y growing downwards, unlike the annular branch.
                                    SelectedRect.X = SinglePlateStruct.EditPlate.PlateDimens.X + (TankData.Tank.Row(SinglePlateStruct.EditPlate.Row).Plates(SinglePlateStruct.EditPlate.Plate).UTProveUp(i).Rect.X * SinglePlateStruct.EditPlate.Scale)
                                    SelectedRect.Y = SinglePlateStruct.EditPlate.PlateDimens.Y + (TankData.Tank.Row(SinglePlateStruct.EditPlate.Row).Plates(SinglePlateStruct.EditPlate.Plate).UTProveUp(i).Rect.Y * SinglePlateStruct.EditPlate.Scale)
                                    SelectedRect.Width = TankData.Tank.Row(SinglePlateStruct.EditPlate.Row).Plates(SinglePlateStruct.EditPlate.Plate).UTProveUp(i).Rect.Width * SinglePlateStruct.EditPlate.Scale
                                    SelectedRect.Height = TankData.Tank.Row(SinglePlateStruct.EditPlate.Row).Plates(SinglePlateStruct.EditPlate.Plate).UTProveUp(i).Rect.Height * SinglePlateStruct.EditPlate.Scale
                                    ' currValH and currValW keep the unscaled size of the last
                                    ' area tested, whether it was hit or not.
                                    currValH = TankData.Tank.Row(SinglePlateStruct.EditPlate.Row).Plates(SinglePlateStruct.EditPlate.Plate).UTProveUp(i).Rect.Height
                                    currValW = TankData.Tank.Row(SinglePlateStruct.EditPlate.Row).Plates(SinglePlateStruct.EditPlate.Plate).UTProveUp(i).Rect.Width
                                    grPath.AddRectangle(SelectedRect)
                                    If grPath.IsVisible(e.X, e.Y) Then
                                        SelectedUTProveupID = i
                                        ChangeTickOnUTProveUP()
                                        SetupUTProveUpContextMenu(True)
                                        ' As in the annular branch, Exit Sub keeps the general
                                        ' plate menu from also being set up.
                                        ContextEditMenu.Show(PictureBox10, mPoint)
                                        Exit Sub
                                    Else
                                        SetupUTProveUpContextMenu(False)
                                        grPath.Reset()
                                    End If
                                Next
                            End If
                        End If


                    End If


                End If
            Catch ex As Exception

            End Try


            ' Parsed as Middle Or ((area modes) And Left): a middle release always finishes a drag
            ' area, a left release only while a defect-delete or surface-origin area mode is on.
            If e.Button = System.Windows.Forms.MouseButtons.Middle Or ((SurfaceOrigin_AreaOfDefects Or DeleteAreaOfDefects) And e.Button = System.Windows.Forms.MouseButtons.Left) Then
                Dim tempMousePoints As New EditData
                ' EditMouse is set to this event before EditDefectMouseTrack runs, and the release
                ' point in plate units is then read from EditData.XEditCoor and YEditCoor.
                Common.CommonAtt.EditMouse = e
                tempMousePoints.EditDefectMouseTrack()
                Common.CommonAtt.DefectSelectionPoint_EndMM.X = EditData.XEditCoor
                Common.CommonAtt.DefectSelectionPoint_EndMM.Y = EditData.YEditCoor
                Dim swapMM As Point
                ' Normalises the drag so the pixel Start is the smaller X: when the release is
                ' left of the press, Start becomes the release X, End the press X, and the
                ' plate-unit start and end X swap with them. Press 300, release 120 gives Start
                ' 120, End 300; an equal X takes the swapping branch.
                If e.X > Common.CommonAtt.DefectSelectionPoint_InitialForDrawing.X Then
                    Common.CommonAtt.DefectSelectionPoint_EndForDrawing.X = e.X
                Else
                    Common.CommonAtt.DefectSelectionPoint_EndForDrawing.X = Common.CommonAtt.DefectSelectionPoint_InitialForDrawing.X
                    Common.CommonAtt.DefectSelectionPoint_StartForDrawing.X = e.X
                    swapMM.X = Common.CommonAtt.DefectSelectionPoint_EndMM.X
                    Common.CommonAtt.DefectSelectionPoint_EndMM.X = Common.CommonAtt.DefectSelectionPoint_StartMM.X
                    Common.CommonAtt.DefectSelectionPoint_StartMM.X = swapMM.X
                End If
                ' Y is normalised on its own, so a drag up and to the right swaps only the Y
                ' values.
                If e.Y > Common.CommonAtt.DefectSelectionPoint_InitialForDrawing.Y Then
                    Common.CommonAtt.DefectSelectionPoint_EndForDrawing.Y = e.Y
                Else
                    Common.CommonAtt.DefectSelectionPoint_EndForDrawing.Y = Common.CommonAtt.DefectSelectionPoint_InitialForDrawing.Y
                    Common.CommonAtt.DefectSelectionPoint_StartForDrawing.Y = e.Y
                    swapMM.Y = Common.CommonAtt.DefectSelectionPoint_EndMM.Y
                    Common.CommonAtt.DefectSelectionPoint_EndMM.Y = Common.CommonAtt.DefectSelectionPoint_StartMM.Y
                    Common.CommonAtt.DefectSelectionPoint_StartMM.Y = swapMM.Y
                End If
                ' Sizes are the pixel distances between the corners; a release exactly at the
                ' press point gives a 0 by 0 rectangle, which, stored as a UT area, is removed at
                ' once by CheckForZeroUTVerificationAreas.
                Common.CommonAtt.DefectSelectionRect.Width = Math.Abs(Common.CommonAtt.DefectSelectionPoint_EndForDrawing.X - Common.CommonAtt.DefectSelectionPoint_StartForDrawing.X)
                Common.CommonAtt.DefectSelectionRect.Height = Math.Abs(Common.CommonAtt.DefectSelectionPoint_EndForDrawing.Y - Common.CommonAtt.DefectSelectionPoint_StartForDrawing.Y)
                Common.CommonAtt.DefectSelectionRect.X = Common.CommonAtt.DefectSelectionPoint_StartForDrawing.X
                Common.CommonAtt.DefectSelectionRect.Y = Common.CommonAtt.DefectSelectionPoint_StartForDrawing.Y
                Dim tempGr As New System.Drawing.Drawing2D.GraphicsPath
                tempGr.AddRectangle(Common.CommonAtt.DefectSelectionRect)
                Dim g As Graphics = PictureBox10.CreateGraphics
                ' Copies the pixels under the previous outline back from EDITPLATEBMP, erasing it
                ' before the new outline is drawn.
                g.DrawImage(EDITPLATEBMP, Common.CommonAtt.DefectSelectionRect_Prev, Common.CommonAtt.DefectSelectionRect_Prev, GraphicsUnit.Pixel)
                g.DrawRectangle(Pens.Black, Common.CommonAtt.DefectSelectionRect)
                Common.CommonAtt.DefectSelectionRect_Prev = Common.CommonAtt.DefectSelectionRect
                ' DrawRectangle paints one pixel beyond Width and Height, so the saved rectangle
                ' is grown by one to make the next erase cover the right and bottom edges.
                Common.CommonAtt.DefectSelectionRect_Prev.Width += 1
                Common.CommonAtt.DefectSelectionRect_Prev.Height += 1
                If Common.CommonAtt.DeleteAreaOfDefects Then
                    ' Asks for confirmation and shows the normalised start and end corners in
                    ' plate units; No leaves the defects untouched.
                    Select Case MsgBox("Are you sure you wish to delete all discontinuities in area: " & vbCrLf & Common.CommonAtt.DefectSelectionPoint_StartMM.ToString & vbCrLf & Common.CommonAtt.DefectSelectionPoint_EndMM.ToString, vbYesNo, "Delete Discontinuities")
                        Case vbNo

                        Case vbYes
                            Me.Cursor = Cursors.WaitCursor
                            ' A failure while deleting is swallowed and the view is still redrawn
                            ' below.
                            Try
                                Dim editDataStat As New EditDataStats
                                ' The pixel selection rectangle is what gets passed, not the
                                ' plate-unit corners.
                                editDataStat.AdjustDefectsInSelectedArea(Common.CommonAtt.DefectSelectionRect, EditDataStats.OperationInSelectedArea.Delete)
                            Catch ex As Exception

                            End Try

                    End Select
                End If
                If Common.CommonAtt.SurfaceOrigin_AreaOfDefects Then
                    Dim dialog As New EditSurface()
                    dialog.StartPosition = FormStartPosition.CenterParent
                    ' The dialog opens in the shared surface-origin window type, and the user's
                    ' choice comes back in SurfaceOriginApplyVal, with -1 meaning nothing applied.
                    dialog.WindowType = Common.CommonAtt.SurfaceOrigin_WindowType
                    dialog.ShowDialog()
                    If Common.CommonAtt.SurfaceOriginApplyVal <> -1 Then
                        Dim SurfaceOrigin As New EditDataStats
                        Select Case Common.CommonAtt.SurfaceOriginApplyVal
                            ' The ProveUp choice stores the drag as a new UT verification area;
                            ' every other applied choice changes top or bottom for the defects
                            ' inside the pixel rectangle.
                            Case SurfaceSetting.SurfaceDataSetting.ProveUp
                                Dim ProveRectInfo As New DataStruct.RectangleInformation
                                ProveRectInfo.Rect = Common.CommonAtt.DefectSelectionRect
                                Dim updateClass As New UTProveUP
                                ' The top-left and bottom-right pixel corners are converted
                                ' separately into plate units, then combined into one rectangle.
                                Dim pointPT As New PointF
                                pointPT.X = ProveRectInfo.Rect.X
                                pointPT.Y = ProveRectInfo.Rect.Y
                                Dim leftTop As New PointF
                                If Common.CommonAtt.DrawAnnularPlate Then
                                    leftTop = updateClass.Get_Point_In_MM_Annular(pointPT, Common.CommonAtt.AnnularIndex, AnnularStruct.AnnPlate)
                                Else
                                    leftTop = updateClass.Get_Point_In_MM(pointPT, SinglePlateStruct.EditPlate)
                                End If
                                pointPT.X = ProveRectInfo.Rect.X + ProveRectInfo.Rect.Width
                                pointPT.Y = ProveRectInfo.Rect.Y + ProveRectInfo.Rect.Height
                                Dim rightBottom As New PointF
                                If Common.CommonAtt.DrawAnnularPlate Then
                                    rightBottom = updateClass.Get_Point_In_MM_Annular(pointPT, Common.CommonAtt.AnnularIndex, AnnularStruct.AnnPlate)
                                Else
                                    rightBottom = updateClass.Get_Point_In_MM(pointPT, SinglePlateStruct.EditPlate)
                                End If
                                ' On the annular the stored Y comes from the pixel bottom edge,
                                ' matching the hit test, which treats the stored Y as the
                                ' rectangle's lower edge; on a plate the top-left corner gives
                                ' both X and Y.
                                If Common.CommonAtt.DrawAnnularPlate Then
                                    ProveRectInfo.Rect.X = leftTop.X
                                    ProveRectInfo.Rect.Y = rightBottom.Y
                                    ProveRectInfo.Rect.Width = Math.Abs(rightBottom.X - leftTop.X)
                                    ProveRectInfo.Rect.Height = Math.Abs(rightBottom.Y - leftTop.Y)
                                Else
                                    ProveRectInfo.Rect.X = leftTop.X
                                    ProveRectInfo.Rect.Y = leftTop.Y
                                    ProveRectInfo.Rect.Width = Math.Abs(rightBottom.X - leftTop.X)
                                    ProveRectInfo.Rect.Height = Math.Abs(rightBottom.Y - leftTop.Y)
                                End If
                                ' Comment and date come from this release; Validate keeps the
                                ' value a new RectangleInformation starts with.
                                ProveRectInfo.Comment = dialog.ProveUpComment
                                ProveRectInfo.DateAdded = Date.Now
                                If Common.CommonAtt.DrawAnnularPlate Then
                                    ' Grows the annular array when the current index is past its
                                    ' end, so the new area has an annular to belong to.
                                    If Common.CommonAtt.AnnularIndex >= TankData.Annular_tracks.Annular.Length Then
                                        ReDim Preserve TankData.Annular_tracks.Annular(Common.CommonAtt.AnnularIndex)
                                    End If
                                    ' A missing list is created with slots 0 and 1: slot 0 is left
                                    ' at its default and the new area goes into slot 1. An
                                    ' existing list grows by one, so tempIndex is always the last
                                    ' slot.
                                    If TankData.Annular_tracks.Annular(Common.CommonAtt.AnnularIndex).UTProveUp Is Nothing Then
                                        ReDim TankData.Annular_tracks.Annular(Common.CommonAtt.AnnularIndex).UTProveUp(1)
                                    Else
                                        ReDim Preserve TankData.Annular_tracks.Annular(Common.CommonAtt.AnnularIndex).UTProveUp(TankData.Annular_tracks.Annular(Common.CommonAtt.AnnularIndex).UTProveUp.Length)
                                    End If
                                    Dim tempIndex As Integer = TankData.Annular_tracks.Annular(Common.CommonAtt.AnnularIndex).UTProveUp.Length - 1
                                    TankData.Annular_tracks.Annular(Common.CommonAtt.AnnularIndex).UTProveUp(tempIndex) = ProveRectInfo
                                    ' If the drag had no width or height, the new area is removed
                                    ' again here, along with any other zero-size entries.
                                    CheckForZeroUTVerificationAreas(Common.CommonAtt.AnnularIndex)
                                Else
                                    If TankData.Tank.Row(EditRow).Plates(EditPlate).UTProveUp Is Nothing Then
                                        ReDim TankData.Tank.Row(EditRow).Plates(EditPlate).UTProveUp(1)
                                    Else
                                        ReDim Preserve TankData.Tank.Row(EditRow).Plates(EditPlate).UTProveUp(TankData.Tank.Row(EditRow).Plates(EditPlate).UTProveUp.Length)
                                    End If
                                    Dim tempIndex As Integer = TankData.Tank.Row(EditRow).Plates(EditPlate).UTProveUp.Length - 1
                                    TankData.Tank.Row(EditRow).Plates(EditPlate).UTProveUp(tempIndex) = ProveRectInfo
                                    CheckForZeroUTVerificationAreas(EditRow, EditPlate)
                                End If
                            Case Else
                                ' AdjustDefectsInSelectedArea works on the pixel selection
                                ' rectangle for this change as well.
                                SurfaceOrigin.AdjustDefectsInSelectedArea(Common.CommonAtt.DefectSelectionRect, EditDataStats.OperationInSelectedArea.ChangeTopBottom)
                        End Select
                    End If
                End If
                ' Restores the cursor that a confirmed delete set to waiting.
                Me.Cursor = Cursors.Default
                If Common.CommonAtt.DrawAnnularPlate Then
                    Common.CommonAtt.DrawAnnularPlate = True
                    Try
                        ' A drawing error is swallowed so the annular panel update and the mode
                        ' reset below still run.
                        DrawAnnular(g, PictureBox10, True)
                    Catch ex As Exception

                    End Try

                    UpdatePlateViewAnnularInformation()
                Else
                    Dim tempObj As New DrawPlate

                    ' The plate scale is read from the zoom track bar in tenths: a value of 25
                    ' gives 2.5.
                    Common.CommonAtt.EditPlateScale = TrackBar20.Value / 10
                    tempObj.DrawEditPlate(EditRow, EditPlate, PictureBox10, Common.CommonAtt.EditPlateScale, False)

                End If
                ' g was created for this stage and is released before leaving.
                g.Dispose()
                ' The finishing calls run both here and on the normal path below, so every release
                ' passes through them.
                defectArea_Finished()
                SurfaceOriginArea_Finished(Common.CommonAtt.SurfaceOrigin_WindowType)
                Exit Sub
            End If
            ' Reached for every release that did not finish a drag area; the finishing calls run
            ' before the button-specific stages.
            defectArea_Finished()
            SurfaceOriginArea_Finished(Common.CommonAtt.SurfaceOrigin_WindowType)
            ' A left release ends the edit drag and refreshes the view: plate views always redraw,
            ' annular views only outside single-defect and polygon modes.
            If e.Button = System.Windows.Forms.MouseButtons.Left Then
                EditMouseDown = False
                If Common.CommonAtt.DrawAnnularPlate = False Then
                    Dim tempObj As New DrawPlate

                    Common.CommonAtt.EditPlateScale = TrackBar20.Value / 10
                    tempObj.DrawEditPlate(EditRow, EditPlate, PictureBox10, Common.CommonAtt.EditPlateScale, False)
                Else
                    If Common.CommonAtt.SingleDefect = False And Common.CommonAtt.NewPolygon = False Then
                        Dim tempAnn As New DrawAnnulars
                        ' The fresh drawing is cloned into both Image and BackgroundImage, and the
                        ' old images are disposed only after the new ones are assigned, so the box
                        ' is not left showing a disposed image.
                        Dim drawnAnn As Image = tempAnn.DrawAnnular(PictureBox10, Common.CommonAtt.AnnularScale, Common.CommonAtt.AnnularIndex, True, False)
                        Dim oldImage As Image = PictureBox10.Image
                        Dim oldBack As Image = PictureBox10.BackgroundImage
                        PictureBox10.Image = drawnAnn.Clone
                        PictureBox10.BackgroundImage = PictureBox10.Image.Clone()
                        drawnAnn.Dispose()
                        If oldImage IsNot Nothing Then oldImage.Dispose()
                        If oldBack IsNot Nothing Then oldBack.Dispose()
                    End If
                End If

            End If

            ' Context menu setup for a right release; a UT area hit has already exited, so this
            ' only runs when no area was picked.
            Try
                If e.Button = System.Windows.Forms.MouseButtons.Right Then
                    ' The event is kept in EditMouse and EditMouseDefect as well as used here for
                    ' the menu position.
                    Common.CommonAtt.EditMouse = e
                    Common.CommonAtt.EditMouseDefect = e
                    Dim menuLocation As New Point
                    Dim SearchTank As New EditData
                    menuLocation.X = e.X
                    menuLocation.Y = e.Y
                    Common.CommonAtt.EditMouse = e


                    'ANNULAR
                    If CommonAtt.DrawAnnularPlate = True Then
                        ' While a polygon is being drawn only the polygon items apply, and
                        ' finishing it needs at least two points.
                        If NewPolygon Then
                            MenuItem28.Enabled = False
                            MenuItem29.Enabled = True
                            MenuItem31.Enabled = False
                            MenuItem35.Enabled = False
                            If PolygonPoints.Length > 1 Then
                                MenuItem30.Enabled = True
                            End If
                        Else
                            MenuItem31.Enabled = False
                            ' A non-zero result becomes SelectedPoly and enables polygon deletion;
                            ' 0 leaves it disabled.
                            Dim check As Integer = CheckPoly(e.X, e.Y, Common.CommonAtt.AnnularIndex, AnnularStruct.AnnPlate.PlateViewScale, Common.CommonAtt.AnnDefectOrigin)
                            If check <> Nothing Or check <> 0 Then
                                SelectedPoly = check
                                MenuItem31.Enabled = True
                            End If
                            MenuItem28.Enabled = True
                            MenuItem29.Enabled = False
                            MenuItem31.Enabled = (check <> 0)
                            MenuItem30.Enabled = False
                        End If

                        Dim tempDataCellAnnular As New EditData.EditDataCell
                        Try
                            ' The data cell under the cursor decides the data items: loss at or
                            ' above MinLossThreshold allows moving left or right but not deleting.
                            tempDataCellAnnular = SearchTank.FindEditANNULARMouseMove(e, e.X, e.Y)
                            EditData.EditDataTemp = tempDataCellAnnular
                            StatusBar1.Panels(1).Text = "Track = " & tempDataCellAnnular.Track & "   Loss = " & tempDataCellAnnular.Loss
                            If EditData.EditDataTemp.Loss >= Common.CommonAtt.MinLossThreshold Then
                                MenuItem67.Enabled = False 'DELETE DATA
                                MenuItem65.Enabled = True 'MOVE DATA LEFT
                                MenuItem66.Enabled = True 'MOVE DATA RIGHT
                            Else
                                Try
                                    ' Below the threshold, deleting needs at least one annular
                                    ' track entry; a missing track array throws and counts as
                                    ' none.
                                    If TankData.Annular_tracks.Annular(Common.CommonAtt.AnnularIndex).Annular_track.Length < 1 Then
                                        MenuItem67.Enabled = False 'DELETE DATA
                                    Else
                                        MenuItem67.Enabled = True 'DELETE DATA
                                    End If
                                Catch ex As Exception
                                    MenuItem67.Enabled = False 'DELETE DATA
                                End Try
                                MenuItem65.Enabled = False 'MOVE DATA LEFT
                                MenuItem66.Enabled = False 'MOVE DATA RIGHT
                            End If
                        Catch ex As Exception

                        End Try

                        ' With picture references shown, a negative CheckPicturePolygon result
                        ' enables MenuItem59 and disables MenuItem60, and any other result does
                        ' the reverse; the result is also shown in the status bar.
                        If Common.CommonAtt.Show_Picture_references Then
                            Dim PicAddPoly As New DrawPlate
                            Dim tempStruct As New AnnularStruct
                            Dim checkPoly As Integer
                            Using picGr As Graphics = PictureBox10.CreateGraphics
                                checkPoly = PicAddPoly.CheckPicturePolygon(picGr, e.X, e.Y, 0, 0, Common.CommonAtt.AnnularIndex, True, 0, Nothing, AnnularStruct.AnnPlate.PlateViewScale)
                            End Using
                            StatusBar1.Panels(2).Text = checkPoly
                            If checkPoly < 0 Then
                                MenuItem59.Enabled = True 'PICTURE MESURMENTS
                                MenuItem60.Enabled = False
                            Else
                                MenuItem59.Enabled = False 'PICTURE MESURMENTS
                                MenuItem60.Enabled = True
                            End If
                        Else
                            MenuItem59.Enabled = True 'PICTURE MESURMENTS
                            MenuItem60.Enabled = False
                        End If
                        ' The general annular menu opens at the release point after all its items
                        ' are set.
                        ContextEditAnnular.Show(PictureBox10, menuLocation)
                    Else
                        'PLATE VIEW
                        If NewPolygon Then
                            ' During polygon drawing, the plate menu offers single defect and
                            ' angle, not a new polygon or picture record.
                            MenuItem64.Enabled = False 'NEW POLYGON
                            MenuItem71.Enabled = True 'SINGLE DEFECT
                            MenuItem72.Enabled = False 'NEW PICTURE RECORD
                            MenuItem73.Enabled = True 'ADD ANGLE
                            If PolygonPoints.Length > 1 Then
                                MenuItem30.Enabled = True 'FINISH POLYGON
                            End If
                        Else
                            MenuItem31.Enabled = False 'DELETE POLYGON
                            Dim searchPoly As New DrawPlate
                            ' CheckPolygon searches at the plate's view scale; a non-zero index
                            ' becomes SelectedPoly and enables polygon deletion.
                            Dim tempInt As Integer = searchPoly.CheckPolygon(e.X, e.Y, EditRow, EditPlate, SinglePlateStruct.EditPlate.Scale, True)
                            If tempInt <> Nothing Or tempInt <> 0 Then
                                SelectedPoly = tempInt
                                MenuItem74.Enabled = True 'DELETE POLYGON
                            Else
                                MenuItem74.Enabled = False
                            End If
                            MenuItem64.Enabled = True 'NEW POLYGON
                            MenuItem72.Enabled = True 'ADD PICTURE RECORD
                            MenuItem73.Enabled = False 'ADD ANGLE
                        End If

                        ' Finds which notation lies under the cursor so the comment item targets
                        ' it: transverse notations first, then track notations, otherwise the
                        ' plate itself.
                        Dim lastTrans As Integer
                        Dim ii As Integer
                        Try
                            ' A missing Trans array throws on Length, which skips the whole
                            ' transverse search.
                            lastTrans = SinglePlateStruct.EditPlate.Trans.Length - 1
                        Catch
                            GoTo skipTrans
                        End Try
                        For i As Integer = 0 To lastTrans
                            Dim tempInt As Integer
                            Try
                                ' A transverse entry without notations is skipped rather than
                                ' ending the search.
                                tempInt = SinglePlateStruct.EditPlate.Trans(i).Nots.Length - 1
                            Catch
                                Continue For
                            End Try
                            For ii = 0 To tempInt
                                If e.X >= SinglePlateStruct.EditPlate.Trans(i).Nots(ii).Rect.Left AndAlso e.X <= SinglePlateStruct.EditPlate.Trans(i).Nots(ii).Rect.Right AndAlso
                                                    e.Y >= SinglePlateStruct.EditPlate.Trans(i).Nots(ii).Rect.Top AndAlso e.Y <= SinglePlateStruct.EditPlate.Trans(i).Nots(ii).Rect.Bottom Then
                                    ' A hit records the target in the Comment_ fields and jumps
                                    ' past the remaining searches and the plate fallback.
                                    Comment_onPlate = False
                                    Comment_Trans = True
                                    Comment_Row = SinglePlateStruct.EditPlate.Row
                                    Comment_Plate = SinglePlateStruct.EditPlate.Plate
                                    Comment_Track = i
                                    Comment_NotID = ii


                                    GoTo skip
                                End If
                            Next
                        Next
skipTrans:
                        Dim firstTrack As Integer
                        Dim lastTrack As Integer
                        Dim incVal As Integer
                        ' PlateToFront sets the search direction, ascending from track 0 or
                        ' descending from the last, so where rectangles overlap the first one met
                        ' in that order wins.
                        If PlateToFront = True Then
                            firstTrack = 0
                            lastTrack = SinglePlateStruct.EditPlate.Track.Length - 1
                            incVal = 1
                        Else
                            firstTrack = SinglePlateStruct.EditPlate.Track.Length - 1
                            lastTrack = 0
                            incVal = -1
                        End If

                        For i As Integer = firstTrack To lastTrack Step incVal
                            Dim tempInt As Integer
                            Try
                                tempInt = SinglePlateStruct.EditPlate.Track(i).Nots.Length - 1
                            Catch
                                Continue For
                            End Try
                            For ii = 0 To tempInt
                                If e.X >= SinglePlateStruct.EditPlate.Track(i).Nots(ii).Rect.Left AndAlso e.X <= SinglePlateStruct.EditPlate.Track(i).Nots(ii).Rect.Right AndAlso
                                                    e.Y >= SinglePlateStruct.EditPlate.Track(i).Nots(ii).Rect.Top AndAlso e.Y <= SinglePlateStruct.EditPlate.Track(i).Nots(ii).Rect.Bottom Then
                                    Comment_onPlate = False
                                    Comment_Trans = False
                                    Comment_Row = SinglePlateStruct.EditPlate.Row
                                    Comment_Plate = SinglePlateStruct.EditPlate.Plate
                                    Comment_Track = i
                                    Comment_NotID = ii

                                    GoTo skip
                                End If
                            Next
                        Next

                        ' No notation is under the cursor, so the comment applies to the whole
                        ' plate and Comment_Track becomes -1.
                        Comment_onPlate = True
                        Comment_Trans = False
                        Comment_Row = SinglePlateStruct.EditPlate.Row
                        Comment_Plate = SinglePlateStruct.EditPlate.Plate
                        Comment_Track = -1
                        Comment_NotID = ii
skip:
                        Dim tempDataCell As New EditData.EditDataCell
                        Try
                            ' If the search throws, EditDataTemp keeps its previous value, and the
                            ' loss test below reads that value.
                            tempDataCell = SearchTank.FindEditDataMouseMove(e, e.X, e.Y)
                            EditData.EditDataTemp = tempDataCell
                            StatusBar1.Panels(2).Text = "Track = " & tempDataCell.Track
                        Catch ex As Exception

                        End Try

                        ' Same threshold rule as on the annular, except deleting is enabled
                        ' whenever the loss is below MinLossThreshold.
                        If EditData.EditDataTemp.Loss >= Common.CommonAtt.MinLossThreshold Then
                            MenuItem14.Enabled = False 'DELETE DATA
                            MenuItem15.Enabled = True 'MOVE DATA LEFT
                            MenuItem16.Enabled = True 'MOVE DATA RIGHT
                        Else
                            MenuItem14.Enabled = True 'DELETE DATA
                            MenuItem15.Enabled = False 'MOVE DATA LEFT
                            MenuItem16.Enabled = False 'MOVE DATA RIGHT

                        End If
                        ' The item reads Add or Modify depending on whether the target's stored
                        ' comment is empty; a missing row, plate, track or notation entry throws
                        ' and also gives Add Comment.
                        If Comment_onPlate = True Then
                            Try
                                If TankData.NotComments.Row(Comment_Row).Plates(Comment_Plate).Comment = "" Then
                                    MenuItem52.Text = "Add Comment"
                                Else
                                    MenuItem52.Text = "Modify Comment"
                                End If
                            Catch ex As Exception
                                MenuItem52.Text = "Add Comment"
                            End Try
                        ElseIf Comment_Trans = True Then
                            Try
                                If TankData.NotComments.Row(Comment_Row).Plates(Comment_Plate).Transverse(Comment_Track).NotsArr(Comment_NotID).Comment = "" Then
                                    MenuItem52.Text = "Add Comment"
                                Else
                                    MenuItem52.Text = "Modify Comment"
                                End If
                            Catch ex As Exception
                                MenuItem52.Text = "Add Comment"
                            End Try
                        Else
                            Try
                                If TankData.NotComments.Row(Comment_Row).Plates(Comment_Plate).Track(Comment_Track).NotsArr(Comment_NotID).Comment = "" Then
                                    MenuItem52.Text = "Add Comment"
                                Else
                                    MenuItem52.Text = "Modify Comment"
                                End If
                            Catch ex As Exception
                                MenuItem52.Text = "Add Comment"
                            End Try
                        End If
                        ' The plate fallback sets Comment_Track to -1, so a click on bare plate
                        ' leaves the comment item enabled.
                        If Comment_onPlate Then
                            If Comment_Trans = False Then
                                If Comment_Track = 0 Then
                                    MenuItem52.Enabled = False
                                Else
                                    MenuItem52.Enabled = True
                                End If
                            Else
                                MenuItem52.Enabled = True
                            End If
                        Else
                            MenuItem52.Enabled = True
                        End If
                        MenuItem56.Enabled = True 'GO TO NEXT DATA POINT
                        MenuItem57.Enabled = True 'GO TO LAST DATA POINT
                        ' With picture references shown, MenuItem72 stays enabled and MenuItem57
                        ' is disabled for a negative CheckPicturePolygon result; without them both
                        ' are disabled.
                        If Common.CommonAtt.Show_Picture_references Then
                            Dim PicAddPoly As New DrawPlate
                            Dim checkPoly As Integer
                            Using picGr As Graphics = PictureBox10.CreateGraphics
                                checkPoly = PicAddPoly.CheckPicturePolygon(picGr, e.X, e.Y,
                                                    SinglePlateStruct.EditPlate.Row, SinglePlateStruct.EditPlate.Plate, 0, False, SinglePlateStruct.EditPlate.PlateRef, SinglePlateStruct.EditPlate.PlateDimens, SinglePlateStruct.EditPlate.Scale)
                            End Using

                            If checkPoly < 0 Then
                                MenuItem72.Enabled = True 'PICTURE MESURMENTS
                                MenuItem57.Enabled = False
                            Else
                                MenuItem72.Enabled = True 'PICTURE MESURMENTS 
                                MenuItem57.Enabled = True
                            End If
                        Else
                            MenuItem72.Enabled = False 'PICTURE MESURMENTS
                            MenuItem57.Enabled = False
                        End If

                        ' The general plate menu opens at the release point after all its items
                        ' are set.
                        ContextEditMenu.Show(PictureBox10, menuLocation)
                    End If
                End If


                If e.Button = System.Windows.Forms.MouseButtons.Left Then
                    ' In picture-record mode the click is converted to plate units, a record is
                    ' added there, Button63 is clicked from code and the view is redrawn.
                    If addPicture Then
                        Dim tempX As Double
                        Dim tempY As Double
                        Try
                            If NewPolygon Then
                                Dim temp3dD As New AnnularStruct()

                                ' Measured from AnnDefectOrigin plus the edit offsets, Y flipped,
                                ' divided by the view scale and rounded to 2 decimals: origin
                                ' (100, 400), offsets 0, scale 2, click (160, 300) gives (30, 50).
                                tempX = Math.Round((e.X - Common.CommonAtt.AnnDefectOrigin.X + Common.CommonAtt.EditOffsetX) / AnnularStruct.AnnPlate.PlateViewScale, 2)
                                tempY = Math.Round((Common.CommonAtt.AnnDefectOrigin.Y - e.Y + Common.CommonAtt.EditOffsety) / AnnularStruct.AnnPlate.PlateViewScale, 2)
                            Else
                                Dim tempEditData As New EditData
                                Common.CommonAtt.EditMouse = e
                                tempEditData.EditDefectMouseTrack()
                                tempX = EditData.XEditCoor
                                tempY = EditData.YEditCoor
                            End If
                        Catch ex As Exception

                        End Try
                        ' If the conversion throws, tempX and tempY stay 0 and the record is
                        ' placed at 0, 0.
                        StatusBar1.Panels(1).Text = Measure_Display(tempX) & " " & Measure_Display(tempY)
                        Dim RepPic As New Real_Representation_tool
                        If CommonAtt.DrawAnnularPlate Then
                            ' Annular records pass ring number and annular index with True; plate
                            ' records pass row and plate with False.
                            RepPic.Add(0, 0, tempX, tempY, annular_ring_number, AnnularIndex, True)
                            Button63.PerformClick()
                            Dim tempAnn As New DrawAnnulars
                            ' The annular is redrawn at the zoom from TrackBar22 in tenths.
                            PictureBox10.Image = tempAnn.DrawAnnular(PictureBox10, TrackBar22.Value / 10, Common.CommonAtt.AnnularIndex, True, False).Clone
                            PictureBox10.BackgroundImage = PictureBox10.Image.Clone()
                        Else
                            RepPic.Add(EditRow, EditPlate, tempX, tempY, 0, 0, False)
                            Button63.PerformClick()
                            Dim tempObj As New DrawPlate
                            tempObj.DrawEditPlate(EditRow, EditPlate, PictureBox10, Common.CommonAtt.EditPlateScale, False)

                        End If
                    End If

                    ' Single-defect mode adds one defect at the click; polygon mode appends a
                    ' vertex.
                    If CommonAtt.DrawAnnularPlate Then
                        If Common.CommonAtt.SingleDefect Then
                            AddSingleAnnularDefect(e.X, e.Y)
                        Else
                            If NewPolygon Then
                                AnnularScale = TrackBar22.Value / 10
                                Dim tempNotations As New DrawAnnulars
                                Dim tempTemp3D As New AnnularStruct
                                ' The AnnularScale value read before the change is written back
                                ' before leaving.
                                Dim StoreTemp As Single = Common.CommonAtt.AnnularScale
                                Common.CommonAtt.AnnularScale = TrackBar22.Value / 10
                                Dim tempGR As New System.Drawing.Drawing2D.GraphicsPath
                                ' DrawAnnularPath returns the annular outline, and a vertex is
                                ' accepted only when the click falls inside it.
                                tempGR = tempNotations.DrawAnnularPath(tempGR, PictureBox10, True)
                                If tempGR.IsVisible(e.X, e.Y) Then
                                    ' PolygonPoints must already exist, since its Length is read;
                                    ' it holds the vertex in plate units, and polyPoints holds the
                                    ' raw pixel point at the same index.
                                    ReDim Preserve PolygonPoints(PolygonPoints.Length)
                                    ReDim Preserve polyPoints(PolygonPoints.Length)
                                    ' Y is flipped so it grows upwards from AnnDefectOrigin:
                                    ' origin (50, 250), scale 4, click (90, 210) gives vertex (10,
                                    ' 10).
                                    Dim dataX As Single = ((e.X - Common.CommonAtt.AnnDefectOrigin.X) / AnnularStruct.AnnPlate.PlateViewScale)
                                    Dim dataY As Single = ((Common.CommonAtt.AnnDefectOrigin.Y - e.Y) / AnnularStruct.AnnPlate.PlateViewScale)
                                    StatusBar1.Panels(1).Text = "From plate reference, " & "X: " & Measure_Display(dataX) & "Y: " & Measure_Display(dataY)
                                    StatusBar1.Panels(2).Text = "Origin.X: " & Measure_Display(AnnDefectOrigin.X) & vbTab & "Origin.Y: " & Measure_Display(AnnDefectOrigin.Y)
                                    PolygonPoints(PolygonPoints.Length - 1).X = dataX
                                    PolygonPoints(PolygonPoints.Length - 1).Y = dataY
                                    polyPoints(PolygonPoints.Length - 1).X = e.X
                                    polyPoints(PolygonPoints.Length - 1).Y = e.Y
                                    Dim SndEditClick As New Sound
                                    Try
                                        SndEditClick.PlaySoundFile(Application.StartupPath & "\sounds\NIMClick.wav")
                                    Catch

                                    End Try
                                    PictureBox10.Image = tempNotations.DrawAnnular(PictureBox10, TrackBar22.Value / 10, Common.CommonAtt.AnnularIndex, True, False).Clone
                                Else
                                    MsgBox("Point must lay on annular", MsgBoxStyle.Exclamation, "Milabex Inspection Mapping System")
                                    PictureBox10.Update()
                                End If
                                AnnularScale = StoreTemp
                                ' The handler ends after an annular vertex attempt, whether or not
                                ' the point was accepted.
                                Exit Sub
                            End If
                        End If
                    Else  '*** PLATE VIEW***
                        If SingleDefect Then
                            AddSinglePlateDefect(e.X, e.Y)
                            Exit Sub
                        Else
                            If NewPolygon Then
                                ' Both point arrays grow by one before the new vertex is written
                                ' into their last slot.
                                ReDim Preserve PolygonPoints(PolygonPoints.Length)
                                ReDim Preserve polyPoints(PolygonPoints.Length)

                                Dim tempPoint As New Point
                                Dim TempPoint1 As New Point
                                tempPoint = GetOriginOfPlate_EditPlate()
                                TempPoint1 = CalculatePolygonPlatePosition(EditRow, EditPlate)
                                ' Division and multiplication group left to right: origin (20,
                                ' 300), scale 2, factors (1, 1), click (120, 200) gives (50, 50).
                                Dim dataX As Single = ((e.X - tempPoint.X) / SinglePlateStruct.EditPlate.Scale * TempPoint1.X)
                                Dim dataY As Single = ((tempPoint.Y - e.Y) / SinglePlateStruct.EditPlate.Scale * TempPoint1.Y)
                                StatusBar1.Panels(1).Text = "From plate reference, " & "X: " & Measure_Display(dataX) & ", Y: " & Measure_Display(dataY)
                                StatusBar1.Panels(2).Text = "Origin.X: " & Measure_Display(tempPoint.X) & vbTab & "Origin.Y: " & Measure_Display(tempPoint.Y)

                                PolygonPoints(PolygonPoints.Length - 1).X = dataX
                                PolygonPoints(PolygonPoints.Length - 1).Y = dataY
                                polyPoints(PolygonPoints.Length - 1).X = e.X
                                polyPoints(PolygonPoints.Length - 1).Y = e.Y
                                Application.DoEvents()
                                Application.DoEvents()
                                ' Update forces the redraw showing the new vertex to paint before
                                ' the click sound plays.
                                RedrawEditPlate()
                                PictureBox10.Update()
                                Dim SndEditClick As New Sound
                                Try
                                    SndEditClick.PlaySoundFile(Application.StartupPath & "\sounds\NIMClick.wav")
                                Catch

                                End Try
                            Else
                                ' Outside polygon mode, a left release on a plate only repaints
                                ' the box.
                                PictureBox10.Update()
                            End If
                        End If
                    End If

                End If
            Catch

            End Try
        Catch ex As Exception

        End Try

    End Sub
End Class
