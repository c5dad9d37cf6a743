''' <summary>
''' Animates two logo picture boxes on FormParent: PictureBox7 is collapsed to zero height or grown
''' back to its full height, and PictureBox9 is shrunk to zero width or widened to its full width.
''' Each public routine creates a 1 ms WinForms Timer whose Tick handler changes the size by a step
''' that grows each tick. The routine then spins on Application.DoEvents until that handler sets the
''' shared ScrollFinished flag. Once the animation ends, the matching Form1 flag (LogoSquashed or
''' CoverSquashed) is updated. That flag also decides whether the next call animates at all.
''' LogoScrollCount and ScrollFinished are reset at the start of each animation, so only one
''' animation should run at a time.
''' </summary>
Public Class Logo
    Dim ScrollFinished As Boolean
    Dim LogoHeight As Integer = 72 'height of original logo frame
    Dim LogoWidth As Integer = 236 'width of original logo frame
    Dim LogoScrollCount As Integer

    ''' <summary>
    ''' Sets the target height that the stretch tick handler snaps PictureBox7 to when it finishes.
    ''' </summary>
    Sub setHeight(ByVal Height As Integer)
        LogoHeight = Height
    End Sub

    Sub LogoStretch(OriginalHeight As Integer)
        If Form1.LogoSquashed = True Then 'only animate if it's currently squashed
            setHeight(OriginalHeight)
            Dim LogoScrollTime As New Timer
            LogoScrollTime.Interval = 1
            LogoScrollCount = 0
            ScrollFinished = False
            ' AddressOf resolves to the two-argument overload, which is the tick handler, not this
            ' routine.
            AddHandler LogoScrollTime.Tick, AddressOf LogoStretch
            LogoScrollTime.Start()
            ' Blocks the caller but keeps the message loop running so the timer ticks can fire.
            ' The loop exits only after the tick handler sets ScrollFinished.
            Do Until ScrollFinished
                Application.DoEvents()
            Loop
            Form1.LogoSquashed = False
            LogoScrollTime.Stop()
            LogoScrollTime.Dispose()
            GC.Collect()
        End If
    End Sub

    Private Sub LogoStretch(ByVal myObject As Object, ByVal myEventArgs As EventArgs)
        ' The step grows by 3 each tick (4, 7, 10, ...), so the box speeds up as it opens.
        LogoScrollCount += 3
        ' Finishes once the box is within 10 pixels of LogoHeight and snaps it to the exact
        ' height. A large final step therefore never overshoots the target.
        If FormParent.PictureBox7.Height >= LogoHeight - 10 Then
            FormParent.PictureBox7.Height = LogoHeight
            FormParent.PictureBox7.Refresh()
            ScrollFinished = True
            Exit Sub
        Else
            If FormParent.PictureBox7.Height >= 100 Then
                ScrollFinished = True
                FormParent.PictureBox7.Height = LogoHeight
                FormParent.PictureBox7.Refresh()
            End If
        End If
        FormParent.PictureBox7.Height += 1 + LogoScrollCount
        FormParent.PictureBox7.Refresh()
    End Sub

    Public Sub LogoSquash()
        Dim LogoScrollTime As New Timer
        LogoScrollTime.Interval = 1
        LogoScrollCount = 0
        ScrollFinished = False
        AddHandler LogoScrollTime.Tick, AddressOf LogoSquash
        LogoScrollTime.Enabled = True
        LogoScrollTime.Start()

        Do Until ScrollFinished
            Application.DoEvents()
        Loop
        Form1.LogoSquashed = True
        LogoScrollTime.Stop()
        LogoScrollTime = Nothing
        GC.Collect()
        Exit Sub
    End Sub

    Private Sub LogoSquash(ByVal myObject As Object, ByVal myEventArgs As EventArgs)
        ' Each tick removes 1 + LogoScrollCount pixels: 4, 7, 10, and so on. Once the height
        ' reaches zero or below, the next tick clamps it to 0 and ends the loop.
        LogoScrollCount += 3
        Dim tmp As Integer = FormParent.PictureBox7.Height
        If FormParent.PictureBox7.Height <= 0 Then
            FormParent.PictureBox7.Height = 0
            FormParent.PictureBox7.Refresh()
            ScrollFinished = True
            Exit Sub
        End If
        FormParent.PictureBox7.Height -= 1 + LogoScrollCount
        FormParent.PictureBox7.Refresh()
    End Sub

    Public Sub LogoOver()
        If Form1.CoverSquashed = True Then
            'The logo can only be brought over if it is currently squashed
            Dim LogoScrollTime As New Timer
            LogoScrollTime.Interval = 1
            LogoScrollCount = 0
            ScrollFinished = False
            AddHandler LogoScrollTime.Tick, AddressOf LogoWiden
            LogoScrollTime.Start()
            Do Until ScrollFinished
                Application.DoEvents()
            Loop
            Form1.CoverSquashed = False
            LogoScrollTime.Stop()
            LogoScrollTime = Nothing
            GC.Collect()
        End If
    End Sub

    Private Sub LogoWiden(ByVal myObject As Object, ByVal myEventArgs As EventArgs)
        ' Snaps to the full width once three quarters is reached (177 of 236). Starting from 0,
        ' the steps 8, 13, 18, ... give widths 8, 21, 39, 62, 90, 123, 161, 204. The ninth tick
        ' then sets 236.
        If FormParent.PictureBox9.Width >= 3 * (LogoWidth / 4) Then
            FormParent.PictureBox9.Width = LogoWidth
            FormParent.PictureBox9.Refresh()
            ScrollFinished = True
            Exit Sub
        End If
        If FormParent.PictureBox9.Width < LogoWidth Then
            LogoScrollCount += 5
            FormParent.PictureBox9.Width += 3 + LogoScrollCount
            FormParent.PictureBox9.Refresh()
        End If
    End Sub

    Public Sub LogoHide()
        If Form1.CoverSquashed = False Then
            'The logo can only be contracted to the right if it is not currently squashed
            Dim LogoScrollTime As New Timer
            LogoScrollTime.Interval = 1
            LogoScrollCount = 0
            ScrollFinished = False
            AddHandler LogoScrollTime.Tick, AddressOf LogoContract
            LogoScrollTime.Start()
            Do Until ScrollFinished
                ' Ends the wait early if CoverSquashed is set to True elsewhere while DoEvents
                ' runs. The timer is stopped here so no further contract ticks fire.
                If Form1.CoverSquashed = True Then
                    Try
                        LogoScrollTime.Stop()
                        ScrollFinished = True
                    Catch ex As Exception
                        ScrollFinished = True
                    End Try
                End If
                Application.DoEvents()
            Loop
            Form1.CoverSquashed = True
            LogoScrollTime.Stop()
            LogoScrollTime.Dispose()
            GC.Collect()
        End If
    End Sub

    Private Sub LogoContract(ByVal myObject As Object, ByVal myEventArgs As EventArgs)
        ' The step is 3 + LogoScrollCount, growing 8, 13, 18, ... per tick until the width reaches
        ' zero.
        LogoScrollCount += 5
        Dim tmp As Integer = FormParent.PictureBox9.Width
        If FormParent.PictureBox9.Width <= 0 Then
            FormParent.PictureBox9.Width = 0
            FormParent.PictureBox9.Refresh()
            ScrollFinished = True
            Exit Sub
        End If
        FormParent.PictureBox9.Width -= 3 + LogoScrollCount
        FormParent.PictureBox9.Refresh()
    End Sub

End Class
