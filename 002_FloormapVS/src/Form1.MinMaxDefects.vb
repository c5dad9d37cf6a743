' Scans the loaded TankData for loss statistics of one annular or of one row-and-plate. Each
' function walks the nested track, transverse and polygon defect arrays. It keeps a running
' minimum or maximum of Loss and a count of defects that pass the loss thresholds, then returns
' both in a PlateDefectInfo. Missing arrays become zero lengths through local Try blocks, and an
' outer Try lets a failure part way through return whatever was gathered up to that point. The
' rest handles the plate picture box: entering it sets the cursor and starts TimerPlateView,
' leaving it stops the timer and clears the hover labels and shared texts, and the blob routines
' query DefectRectangles at the last stored mouse position.
Imports System.Drawing.Drawing2D
Imports MilaBex

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns the lowest loss over every track defect and polygon of one annular, and counts the
    ''' defects inside the Common.CommonAtt loss window. MinDefect starts at 100, so an annular that
    ''' has tracks but no defects reports 100, while one with no track array at all reports 0.
    ''' </summary>
    Function MinDefectOfAnnular(AnnularIndex As Integer) As PlateDefectInfo
        Dim AnnularDefects As Integer

        Dim MinDefect As Integer = 100
        Dim NumberOfDefects As Integer = 0
        Dim ArraySizeI As Integer
        Dim ArraySizeJ As Integer

        Dim LoopValueI As Integer

        Dim LoopValueJ As Integer

        Dim LoopValueK As Integer

        Dim ReturnStructure As PlateDefectInfo

        If TankData.Annular_tracks.Annular(AnnularIndex).Annular_track Is Nothing = False Then
            Try
                AnnularDefects = TankData.Annular_tracks.Annular(AnnularIndex).Annular_track.Length
            Catch ex As Exception
                AnnularDefects = 0
            End Try
            Try
                For LoopValueI = 0 To AnnularDefects - 1
                    Try
                        ' A track whose DefectArr is Nothing throws on Length; the catch makes its
                        ' size 0, so that track is skipped rather than ending the scan.
                        ArraySizeI = TankData.Annular_tracks.Annular(AnnularIndex).Annular_track(LoopValueI).DefectArr.Length
                    Catch ex As Exception
                        ArraySizeI = 0
                    End Try

                    For LoopValueJ = 0 To ArraySizeI - 1
                        ' The minimum takes every loss, including losses outside the threshold
                        ' window, so it can be lower than any counted defect.
                        If MinDefect > TankData.Annular_tracks.Annular(AnnularIndex).Annular_track(LoopValueI).DefectArr(LoopValueJ).Loss Then
                            MinDefect = TankData.Annular_tracks.Annular(AnnularIndex).Annular_track(LoopValueI).DefectArr(LoopValueJ).Loss
                        End If

                        ' A defect counts when its loss is at least MinLossThreshold and either
                        ' MaxLossThreshold is 100, which drops the upper check, or the loss is at
                        ' most MaxLossThreshold. With Min 20 and Max 60 a loss of 75 is not
                        ' counted, but with Max 100 it is.
                        If TankData.Annular_tracks.Annular(AnnularIndex).Annular_track(LoopValueI).DefectArr(LoopValueJ).Loss >= Common.CommonAtt.MinLossThreshold Then
                            If Common.CommonAtt.MaxLossThreshold = 100 Then
                                NumberOfDefects += 1
                            Else
                                If TankData.Annular_tracks.Annular(AnnularIndex).Annular_track(LoopValueI).DefectArr(LoopValueJ).Loss <= Common.CommonAtt.MaxLossThreshold Then
                                    NumberOfDefects += 1
                                End If
                            End If
                        End If
                    Next
                Next

                ' Polygons come from a separate structure, TankData.Tank.Annular.r. If its Poly is
                ' Nothing, Length throws and the outer catch keeps the track results already
                ' gathered.
                ArraySizeJ = TankData.Tank.Annular.r(AnnularIndex).Poly.Length
                LoopValueK = 0
                If ArraySizeJ > 0 Then

                    For LoopValueK = 0 To ArraySizeJ - 1
                        If MinDefect > TankData.Tank.Annular.r(AnnularIndex).Poly(LoopValueK).Loss Then
                            MinDefect = TankData.Tank.Annular.r(AnnularIndex).Poly(LoopValueK).Loss
                        End If
                        ' Polygon losses feed the same minimum and pass the same window test as
                        ' track defects, so both sources add into one count.
                        If TankData.Tank.Annular.r(AnnularIndex).Poly(LoopValueK).Loss >= Common.CommonAtt.MinLossThreshold Then
                            If Common.CommonAtt.MaxLossThreshold = 100 Then
                                NumberOfDefects += 1
                            Else
                                If TankData.Tank.Annular.r(AnnularIndex).Poly(LoopValueK).Loss <= Common.CommonAtt.MaxLossThreshold Then
                                    NumberOfDefects += 1
                                End If
                            End If
                        End If
                    Next
                End If

            Catch ex As Exception

            End Try

        Else
            ' With no track array the method reports 0 for both values and never looks at the
            ' polygons.
            MinDefect = 0

        End If

        ReturnStructure.MinDefect = MinDefect
        ReturnStructure.NumberOfDefects = NumberOfDefects
        Return ReturnStructure
    End Function
    ''' <summary>
    ''' Returns the highest loss on one plate across its track defects, transverse defects and first
    ''' defect polygon, together with the count of defects inside the threshold window. MaxDefect
    ''' starts at 0, so a plate with no defects reports 0 in both fields.
    ''' </summary>
    Function MaxDefectPerPlate(Row As Integer, Plate As Integer) As PlateDefectInfo
        Dim TrackTotalDefects As Integer
        Dim TransverseTotalDefects As Integer
        Dim TrackArraySize As Integer
        Dim TransverseArraySize As Integer
        Dim I As Integer
        Dim K As Integer
        Dim MaxDefect As Integer = 0
        Dim TrackLoopValue As Integer
        Dim TransverseLoopValue As Integer
        Dim L As Integer
        Dim PolygonLoss As Integer
        Dim ReturnStructure As PlateDefectInfo
        Dim DefectCounter As Integer = 0

        Try
            ' Track or Transverse arrays that are Nothing throw on Length here and are treated as
            ' empty.
            TrackTotalDefects = TankData.Tank.Row(Row).Plates(Plate).Track.Length

        Catch ex As Exception
            TrackTotalDefects = 0
        End Try
        Try
            TransverseTotalDefects = TankData.Tank.Row(Row).Plates(Plate).Transverse.Length
        Catch ex As Exception
            TransverseTotalDefects = 0
        End Try

        TrackArraySize = 0
        Dim DefectNo As Integer = 0
        Try

            For I = 0 To TrackTotalDefects - 1
                ' Tracks without a defect array are skipped by this check before Length is read.
                If TankData.Tank.Row(Row).Plates(Plate).Track(I).DefectArr Is Nothing = False Then
                    Try
                        TrackArraySize = TankData.Tank.Row(Row).Plates(Plate).Track(I).DefectArr.Length
                    Catch ex As Exception
                        TrackArraySize = 0
                    End Try

                    For K = 0 To TrackArraySize - 1
                        ' Track, transverse and polygon losses all feed this single running
                        ' maximum, whatever their size relative to the thresholds.
                        If MaxDefect < TankData.Tank.Row(Row).Plates(Plate).Track(I).DefectArr(K).Loss Then
                            MaxDefect = TankData.Tank.Row(Row).Plates(Plate).Track(I).DefectArr(K).Loss
                        End If
                        If TankData.Tank.Row(Row).Plates(Plate).Track(I).DefectArr(K).Loss >= Common.CommonAtt.MinLossThreshold Then

                            If Common.CommonAtt.MaxLossThreshold = 100 Then

                                DefectCounter += 1
                            Else

                                If TankData.Tank.Row(Row).Plates(Plate).Track(I).DefectArr(K).Loss <= Common.CommonAtt.MaxLossThreshold Then

                                    DefectCounter += 1
                                End If
                            End If
                        End If
                    Next
                End If
            Next
            TransverseLoopValue = 0
            For TransverseLoopValue = 0 To TransverseTotalDefects - 1
                If TankData.Tank.Row(Row).Plates(Plate).Transverse(TransverseLoopValue).DefectArr Is Nothing = False Then
                    Try
                        TransverseArraySize = TankData.Tank.Row(Row).Plates(Plate).Transverse(TransverseLoopValue).DefectArr.Length
                    Catch ex As Exception
                        TransverseArraySize = 0
                    End Try
                    ' A failure inside one transverse array is swallowed here, so the scan moves
                    ' on to the next transverse entry and keeps the values found so far.
                    Try
                        For L = 0 To TransverseArraySize - 1
                            If MaxDefect < TankData.Tank.Row(Row).Plates(Plate).Transverse(TransverseLoopValue).DefectArr(L).Loss Then
                                MaxDefect = TankData.Tank.Row(Row).Plates(Plate).Transverse(TransverseLoopValue).DefectArr(L).Loss
                            End If
                            If TankData.Tank.Row(Row).Plates(Plate).Transverse(TransverseLoopValue).DefectArr(L).Loss >= Common.CommonAtt.MinLossThreshold Then
                                ' This is the same window as in the track loops, written as one
                                ' condition: MaxLossThreshold = 100 passes any loss at or above
                                ' the minimum.
                                If TankData.Tank.Row(Row).Plates(Plate).Transverse(TransverseLoopValue).DefectArr(L).Loss <= Common.CommonAtt.MaxLossThreshold Or Common.CommonAtt.MaxLossThreshold = 100 Then
                                    DefectCounter += 1
                                End If
                            End If

                        Next
                    Catch ex As Exception

                    End Try
                End If
            Next

            For I = 0 To TrackTotalDefects - 1
                If TankData.Tank.Row(Row).Plates(Plate).Track(I).DefectArr Is Nothing = False Then
                    Try
                        TrackArraySize = TankData.Tank.Row(Row).Plates(Plate).Track(I).DefectArr.Length
                    Catch ex As Exception
                        TrackArraySize = 0
                    End Try
                    For K = 0 To TrackArraySize - 1
                        If MaxDefect < TankData.Tank.Row(Row).Plates(Plate).Track(I).DefectArr(K).Loss Then
                            MaxDefect = TankData.Tank.Row(Row).Plates(Plate).Track(I).DefectArr(K).Loss
                        End If
                        If TankData.Tank.Row(Row).Plates(Plate).Track(I).DefectArr(K).Loss >= Common.CommonAtt.MinLossThreshold Then
                            If Common.CommonAtt.MaxLossThreshold = 100 Then
                                DefectCounter += 1
                            Else
                                If TankData.Tank.Row(Row).Plates(Plate).Track(I).DefectArr(K).Loss <= Common.CommonAtt.MaxLossThreshold Then

                                    DefectCounter += 1

                                End If
                            End If
                        End If
                    Next
                End If
            Next

            ' Only the first DefectPoly entry is read. An empty DefectPoly array throws on index
            ' 0, and the outer catch then returns what the track and transverse loops produced.
            If TankData.Tank.Row(Row).Plates(Plate).DefectPoly Is Nothing = False Then
                For I = 0 To TankData.Tank.Row(Row).Plates(Plate).DefectPoly(0).Poly.Length - 1
                    PolygonLoss = TankData.Tank.Row(Row).Plates(Plate).DefectPoly(0).Poly(I).Loss
                    If MaxDefect < PolygonLoss Then
                        MaxDefect = PolygonLoss
                    End If
                    If PolygonLoss >= Common.CommonAtt.MinLossThreshold Then
                        If Common.CommonAtt.MaxLossThreshold = 100 Then
                            DefectCounter += 1
                        Else
                            If PolygonLoss <= Common.CommonAtt.MaxLossThreshold Then

                                DefectCounter += 1

                            End If
                        End If
                    End If
                Next
            End If
        Catch ex As Exception

        End Try
        ReturnStructure.MaxDefect = MaxDefect
        ReturnStructure.NumberOfDefects = DefectCounter
        Return ReturnStructure
    End Function

    ''' <summary>
    ''' Returns the lowest loss across a plate's track and transverse defects; polygons are not
    ''' read. The count here uses a fixed loss of 20 or more instead of the CommonAtt thresholds. A
    ''' plate with no defects reports a minimum of 100 and a count of 0.
    ''' </summary>
    Function MinDefectPerPlate(Row As Integer, Plate As Integer) As PlateDefectInfo
        Dim TrackTotalDefects As Integer
        Dim TransverseTotalDefects As Integer
        Dim TrackArraySize As Integer
        Dim TransverseArraySize As Integer
        Dim I As Integer
        Dim K As Integer
        Dim MinDefect As Integer = 100
        Dim TrackLoopValue As Integer
        Dim TransverseLoopValue As Integer
        Dim L As Integer

        Dim TransversedefArr As Integer
        Dim ReturnStructure As PlateDefectInfo
        Dim DefectCounter As Integer = 0


        Try
            TrackTotalDefects = TankData.Tank.Row(Row).Plates(Plate).Track.Length

        Catch ex As Exception
            TrackTotalDefects = 0
        End Try
        Try
            TransverseTotalDefects = TankData.Tank.Row(Row).Plates(Plate).Transverse.Length
        Catch ex As Exception
            TransverseTotalDefects = 0
        End Try


        TrackArraySize = 0
        Dim DefectNo As Integer = 0
        Try


            For I = 0 To TrackTotalDefects - 1
                Try
                    ' A track whose DefectArr is Nothing throws on Length and is treated as empty.
                    ' Here there is no prior Nothing check, so this catch is what skips the track.
                    TrackArraySize = TankData.Tank.Row(Row).Plates(Plate).Track(I).DefectArr.Length
                Catch ex As Exception
                    TrackArraySize = 0
                End Try

                For K = 0 To TrackArraySize - 1
                    If MinDefect > TankData.Tank.Row(Row).Plates(Plate).Track(I).DefectArr(K).Loss Then
                        MinDefect = TankData.Tank.Row(Row).Plates(Plate).Track(I).DefectArr(K).Loss
                    End If

                    If TankData.Tank.Row(Row).Plates(Plate).Track(I).DefectArr(K).Loss >= 20 Then
                        DefectCounter += 1

                    End If
                Next
            Next
            TransverseLoopValue = 0
            For TransverseLoopValue = 0 To TransverseTotalDefects - 1
                ' Transverse entries without a defect array are skipped; a failure inside one
                ' array is swallowed by the inner Try, so the remaining entries are still scanned.
                If TankData.Tank.Row(Row).Plates(Plate).Transverse(TransverseLoopValue).DefectArr Is Nothing = False Then
                    Try
                        TransverseArraySize = TankData.Tank.Row(Row).Plates(Plate).Transverse(TransverseLoopValue).DefectArr.Length
                    Catch ex As Exception
                        TransverseArraySize = 0
                    End Try
                    Try
                        For L = 0 To TransverseArraySize - 1

                            If MinDefect > TankData.Tank.Row(Row).Plates(Plate).Transverse(TransverseLoopValue).DefectArr(L).Loss Then
                                MinDefect = TankData.Tank.Row(Row).Plates(Plate).Transverse(TransverseLoopValue).DefectArr(L).Loss
                            End If


                            If TankData.Tank.Row(Row).Plates(Plate).Transverse(TransverseLoopValue).DefectArr(L).Loss >= 20 Then

                                DefectCounter += 1

                            End If
                        Next
                    Catch ex As Exception

                    End Try

                Else
                    TransverseArraySize = 0

                End If

            Next

        Catch ex As Exception

        End Try

        ReturnStructure.MinDefect = MinDefect
        ReturnStructure.NumberOfDefects = DefectCounter

        Return ReturnStructure
    End Function

    ''' <summary>
    ''' Shared, so a single value is seen by every Form1 instance.
    ''' </summary>
    Public Shared EditPlate As Integer


    Public Sub MouseOverBlobThread()

    End Sub
    ''' <summary>
    ''' Last mouse event saved for the blob routines. They read its Button, so it must be assigned
    ''' before either of them runs.
    ''' </summary>
    Dim CurrentMousePosForBlob As MouseEventArgs
    ''' <summary>
    ''' True only while MouseOverBlobThread2 is inside its DefectRectangles query.
    ''' </summary>
    Dim MouseBlobCheckInProgress As Boolean
    Dim listening As Boolean

    ''' <summary>
    ''' Runs the hover lookup only when no mouse button is held (Button = 0, MouseButtons.None). It
    ''' stores the result in CommonAtt.CurrentDefectInformation for other code to read.
    ''' </summary>
    Sub MouseOverBlobThread2()
        If CurrentMousePosForBlob.Button = 0 Then
            MouseBlobCheckInProgress = True
            Dim DefectRect As DefectRectangles
            DefectRect = New DefectRectangles
            ' In annular mode the overload also receives CurrentAnnular - 1, one less than the
            ' stored annular number, as the annular index.
            If Common.CommonAtt.DrawAnnularPlate = True Then
                Common.CommonAtt.CurrentDefectInformation = DefectRect.MouseOverBlob(CurrentMousePosForBlob, SinglePlateStruct.PlateCoor, Common.CommonAtt.CurrentAnnular - 1)
            Else
                Common.CommonAtt.CurrentDefectInformation = DefectRect.MouseOverBlob(CurrentMousePosForBlob, SinglePlateStruct.PlateCoor)
            End If

            MouseBlobCheckInProgress = False
        End If
    End Sub
    ''' <summary>
    ''' When no button is held, each call advances both Row and Plate of SinglePlateStruct.EditPlate
    ''' by one, so repeated calls keep moving them forward.
    ''' </summary>
    Sub MouseOverBlobEditThread()
        If CurrentMousePosForBlob.Button = 0 Then
            With SinglePlateStruct.EditPlate
                .Row += 1
                .Plate += 1
            End With
        End If
    End Sub
    Private Sub PictureBox3_DragOver(sender As Object, e As DragEventArgs) Handles PictureBox3.DragOver


    End Sub

    ''' <summary>
    ''' The plate cursor is shown only outside 3D view. The timer then ticks every 100 ms, and the
    ''' listening flag is raised while the pointer is over the box.
    ''' </summary>
    Private Sub PictureBox3_MouseEnter(sender As Object, e As EventArgs) Handles PictureBox3.MouseEnter
        If _3dView = False Then

            Cursor = PlateCursor
        End If
        TimerPlateView.Interval = 100


        TimerPlateView.Start()
        listening = True

    End Sub

    Private Sub PictureBox3_MouseLeave(sender As Object, e As EventArgs) Handles PictureBox3.MouseLeave

        If _3dView = False Then

            Cursor = Cursors.Default
        End If

        ' Stopping the timer ends the periodic ticks started on entry. The three hover labels are
        ' hidden and the shared label texts emptied, so no plate information stays on screen after
        ' the pointer leaves.
        TimerPlateView.Stop()
        Label66.Visible = False
        Label113.Visible = False
        Label191.Visible = False

        Common.CommonAtt.LabelText_EditPlateView = ""
        Common.CommonAtt.LabelText_PlateView = ""
        Common.CommonAtt.LabelText_PlateView_NotMessage = ""

    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles TimerPlateView.Tick
        MouseOverBlobThread()

    End Sub

    Private Sub PictureBox3_MouseHover(sender As Object, e As EventArgs) Handles PictureBox3.MouseHover

    End Sub

    ''' <summary>
    ''' Euclidean distance between two points: (0,0) and (3,4) give Sqrt(9 + 16) = 5. The ^ operator
    ''' works in Double, so squaring a large difference does not overflow Integer.
    ''' </summary>
    Public Function VectorDistance2D(Point1 As Point, Point2 As Point) As Double
        Return Math.Sqrt((Point2.X - Point1.X) ^ 2 + (Point2.Y - Point1.Y) ^ 2)
    End Function

End Class
