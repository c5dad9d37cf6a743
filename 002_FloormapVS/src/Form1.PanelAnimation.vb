' Animates the side menu, where each group box sits under a header button and grows from height 0
' or shrinks back in 15 px steps while every button and box below it is moved down or up on each
' step. The entry functions set the shared TempGB, GroupBoxID and ScrollInProgress before an
' animation runs, and each animation clears ScrollInProgress and records its box's GBnExpanded
' flag when it ends. ScrollComp and ScrollCompPlate run their animations on the UI thread through
' Invoke from a short-lived worker thread, while ScrollAppru calls its animations directly and
' waits for them. The rest holds form enable and disable helpers, a cancel flag setter, the
' profile label text, a reset of the statistics arrays and the handler for the 2000 data import
' menu items.
Imports System.Data.Sql
Imports FloormapVS.Common
Imports FloormapVS.Import
Imports System.Xml.XPath

Partial Public Class Form1
    Inherits Form

    ''' <summary>
    ''' The menu group box being expanded or collapsed and its number, set before the scroll
    ''' thread starts and read by it.
    ''' </summary>
    Private TempGB As GroupBox
    ''' <summary>
    ''' Each animation method maps this number to one group box through its Select Case, and a
    ''' number it does not list leaves the target height at 0.
    ''' </summary>
    Private GroupBoxID As Integer
    ''' <summary>
    ''' Margin (px) kept below the lowest control of an expanded group box.
    ''' </summary>
    Const ExtraScroll As Integer = 8


    ''' <summary>
    ''' Collapses TempGB for the chain Button5, GroupBox5, Button6, GroupBox6, Button39, GroupBox20,
    ''' Button7, GroupBox23, Button25, GroupBox7. It re-stacks the whole chain on every step, so the
    ''' same code works whichever box in the chain is shrinking.
    ''' </summary>
    Private Sub CompressThread2()
        Dim StepSize As Integer = -15
        Dim CurrentTabIDHeight As Integer

        ' The start height is the lowest control point of the chosen box plus ExtraScroll. An ID
        ' with no case leaves it at 0, and the loop then runs once at height 0.
        Select Case GroupBoxID
            Case 5
                CurrentTabIDHeight = GetLowestControlPoint(GroupBox5) + ExtraScroll
            Case 6
                CurrentTabIDHeight = GetLowestControlPoint(GroupBox6) + ExtraScroll
            Case 23
                CurrentTabIDHeight = GetLowestControlPoint(GroupBox23) + ExtraScroll
            Case 7
                CurrentTabIDHeight = GetLowestControlPoint(GroupBox7) + ExtraScroll
            Case 20
                CurrentTabIDHeight = GetLowestControlPoint(GroupBox20) + ExtraScroll
        End Select


        ' Example: a start height of 100 + 8 = 108 gives i = 108, 93, 78, 63, 48, 33, 18, 3. The
        ' loop stops at the last value that is still at least 0, so the box can end a few pixels
        ' tall rather than at exactly 0.
        For i As Integer = CurrentTabIDHeight To 0 Step StepSize
            TempGB.Height = i
            ' Each box's top is placed 8 px above its button's bottom, so the box overlaps the
            ' lower edge of its header button.
            GroupBox5.Top = Button5.Bottom - 8
            ' The box counts as closed while its height is 8 or less. For example, at height 3 its
            ' bottom is Button5.Bottom - 5, so the next button goes 8 px under Button5; at height
            ' 93 it goes 8 px under the box.
            If GroupBox5.Bottom <= Button5.Bottom Then
                Button6.Top = Button5.Bottom + 8
            Else
                Button6.Top = GroupBox5.Bottom + 8
            End If

            ' The order matters: each button's Top is read from the box placed just before it in
            ' this same pass, so reordering these steps would place buttons against positions from
            ' the previous step.
            GroupBox6.Top = Button6.Bottom - 8
            If GroupBox6.Bottom <= Button6.Bottom Then
                Button39.Top = Button6.Bottom + 8
            Else
                Button39.Top = GroupBox6.Bottom + 8
            End If

            ' The chain does not follow the numbers: GroupBox20 sits under Button39 and GroupBox23
            ' under Button7.
            GroupBox20.Top = Button39.Bottom - 8
            If GroupBox20.Bottom <= Button39.Bottom Then
                Button7.Top = Button39.Bottom + 8
            Else
                Button7.Top = GroupBox20.Bottom + 8
            End If

            GroupBox23.Top = Button7.Bottom - 8
            If GroupBox23.Bottom <= Button7.Bottom Then
                Button25.Top = Button7.Bottom + 8
            Else
                Button25.Top = GroupBox23.Bottom + 8
            End If

            ' GroupBox7 is the last box in this chain, so it is only aligned and nothing below it
            ' is moved.
            GroupBox7.Top = Button25.Bottom - 8
            ' The loop holds the UI thread, so normal paint messages would wait until it ends.
            ' Update paints TempGB's invalidated area at once, which makes each step visible.
            TempGB.Update()
        Next

        Select Case GroupBoxID
            Case 5
                GB5Expanded = False
            Case 6
                GB6Expanded = False
            Case 23
                GB23Expanded = False
            Case 7
                GB7Expanded = False
            Case 20
                GB20Expanded = False
        End Select
        ' The guard is cleared only after the flag is recorded, so a new toggle cannot start while
        ' this animation is still running.
        ScrollInProgress = False
    End Sub

    ''' <summary>
    ''' Grows TempGB from height 0 up to its content height plus ExtraScroll, using the same
    ''' per-step re-stacking of the Button5 to GroupBox7 chain as CompressThread2.
    ''' </summary>
    Private Sub ExpandThread2()
        Dim StartHeight As Integer = 0
        Dim StepSize As Integer = 15


        ' Every box is aligned under its button before the target height is measured and before
        ' the first step is drawn.
        GroupBox5.Top = Button5.Bottom - 8
        GroupBox6.Top = Button6.Bottom - 8
        GroupBox20.Top = Button39.Bottom - 8
        GroupBox23.Top = Button7.Bottom - 8
        GroupBox7.Top = Button25.Bottom - 8

        Dim CurrentTabIDHeight As Integer


        Select Case GroupBoxID
            Case 5
                CurrentTabIDHeight = GetLowestControlPoint(GroupBox5) + ExtraScroll
            Case 6
                CurrentTabIDHeight = GetLowestControlPoint(GroupBox6) + ExtraScroll
            Case 23
                CurrentTabIDHeight = GetLowestControlPoint(GroupBox23) + ExtraScroll
            Case 7
                CurrentTabIDHeight = GetLowestControlPoint(GroupBox7) + ExtraScroll
            Case 20
                CurrentTabIDHeight = GetLowestControlPoint(GroupBox20) + ExtraScroll
        End Select


        ' Example: a target of 108 gives i = 0, 15, ..., 105, so the final height is the largest
        ' multiple of 15 not above the target. Any target below 15 gives a single step at height
        ' 0.
        For i As Integer = StartHeight To CurrentTabIDHeight Step StepSize
            TempGB.Height = i
            GroupBox5.Top = Button5.Bottom - 8
            If GroupBox5.Bottom <= Button5.Bottom Then
                Button6.Top = Button5.Bottom + 8
            Else
                Button6.Top = GroupBox5.Bottom + 8
            End If

            GroupBox6.Top = Button6.Bottom - 8
            If GroupBox6.Bottom <= Button6.Bottom Then
                Button39.Top = Button6.Bottom + 8
            Else
                Button39.Top = GroupBox6.Bottom + 8
            End If

            GroupBox20.Top = Button39.Bottom - 8
            If GroupBox20.Bottom <= Button39.Bottom Then
                Button7.Top = Button39.Bottom + 8
            Else
                Button7.Top = GroupBox20.Bottom + 8
            End If

            GroupBox23.Top = Button7.Bottom - 8
            If GroupBox23.Bottom <= Button7.Bottom Then
                Button25.Top = Button7.Bottom + 8
            Else
                Button25.Top = GroupBox23.Bottom + 8
            End If

            GroupBox7.Top = Button25.Bottom - 8
            TempGB.Update()
        Next


        ' The expanded flag is set only after the loop finishes, so code that reads it sees True
        ' only once the box is at full height.
        Select Case GroupBoxID
            Case 5
                GB5Expanded = True
            Case 6
                GB6Expanded = True
            Case 23
                GB23Expanded = True
            Case 7
                GB7Expanded = True
            Case 20
                GB20Expanded = True
        End Select

        ScrollInProgress = False
    End Sub

    ''' <summary>
    ''' Collapses TempGB for the six-box chain Button8, GroupBox8, Button9, GroupBox9, Button10,
    ''' GroupBox10, Button47, GroupBox26, Button49, GroupBox49, Button62, GroupBox30. It uses the
    ''' same 15 px steps and the same 8 px overlap and gap rules as CompressThread2.
    ''' </summary>
    Private Sub CompressThread3()
        Dim StepSize As Integer = -15
        Dim CurrentTabIDHeight As Integer


        Select Case GroupBoxID

            Case 8
                CurrentTabIDHeight = GetLowestControlPoint(GroupBox8) + ExtraScroll
            Case 9
                CurrentTabIDHeight = GetLowestControlPoint(GroupBox9) + ExtraScroll
            Case 10
                CurrentTabIDHeight = GetLowestControlPoint(GroupBox10) + ExtraScroll
            Case 26
                CurrentTabIDHeight = GetLowestControlPoint(GroupBox26) + ExtraScroll
            Case 49
                CurrentTabIDHeight = GetLowestControlPoint(GroupBox49) + ExtraScroll
            Case 30
                CurrentTabIDHeight = GetLowestControlPoint(GroupBox30) + ExtraScroll

        End Select


        ' The loop counts down from the measured height in steps of 15 and ends at the last value
        ' that is not negative.
        For i As Integer = CurrentTabIDHeight To 0 Step StepSize
            TempGB.Height = i
            GroupBox8.Top = Button8.Bottom - 8
            If GroupBox8.Bottom <= Button8.Bottom Then
                Button9.Top = Button8.Bottom + 8
            Else
                Button9.Top = GroupBox8.Bottom + 8
            End If

            GroupBox9.Top = Button9.Bottom - 8
            If GroupBox9.Bottom <= Button9.Bottom Then
                Button10.Top = Button9.Bottom + 8
            Else
                Button10.Top = GroupBox9.Bottom + 8
            End If

            GroupBox10.Top = Button10.Bottom - 8
            If GroupBox10.Bottom <= Button10.Bottom Then
                Button47.Top = Button10.Bottom + 8
            Else
                Button47.Top = GroupBox10.Bottom + 8
            End If

            ' From here on the boxes sit under buttons with other numbers: GroupBox26 under
            ' Button47, GroupBox49 under Button49 and GroupBox30 under Button62.
            GroupBox26.Top = Button47.Bottom - 8
            If GroupBox26.Bottom <= Button47.Bottom Then
                Button49.Top = Button47.Bottom + 8
            Else
                Button49.Top = GroupBox26.Bottom + 8
            End If

            GroupBox49.Top = Button49.Bottom - 8
            If GroupBox49.Bottom <= Button49.Bottom Then
                Button62.Top = Button49.Bottom + 8
            Else
                Button62.Top = GroupBox49.Bottom + 8
            End If

            ' GroupBox30 closes this chain, so after it is aligned only the repaint remains.
            GroupBox30.Top = Button62.Bottom - 8

            TempGB.Update()
        Next


        Select Case GroupBoxID
            Case 8
                GB8Expanded = False
            Case 9
                GB9Expanded = False
            Case 10
                GB10Expanded = False
            Case 26
                GB26Expanded = False
            Case 49
                GB49Expanded = False
            Case 30
                GB30Expanded = False
        End Select
        ScrollInProgress = False
    End Sub

    ''' <summary>
    ''' Expands TempGB within the same six-box chain as CompressThread3, aligning all six boxes
    ''' under their buttons before it measures the target height.
    ''' </summary>
    Private Sub ExpandThread3()
        Dim StartHeight As Integer = 0
        Dim StepSize As Integer = 15

        GroupBox8.Top = Button8.Bottom - 8
        GroupBox9.Top = Button9.Bottom - 8
        GroupBox10.Top = Button10.Bottom - 8
        GroupBox26.Top = Button47.Bottom - 8
        GroupBox49.Top = Button49.Bottom - 8
        GroupBox30.Top = Button62.Bottom - 8


        Dim CurrentTabIDHeight As Integer


        Select Case GroupBoxID
            Case 8
                CurrentTabIDHeight = GetLowestControlPoint(GroupBox8) + ExtraScroll
            Case 9
                CurrentTabIDHeight = GetLowestControlPoint(GroupBox9) + ExtraScroll
            Case 10
                CurrentTabIDHeight = GetLowestControlPoint(GroupBox10) + ExtraScroll
            Case 26
                CurrentTabIDHeight = GetLowestControlPoint(GroupBox26) + ExtraScroll
            Case 49
                CurrentTabIDHeight = GetLowestControlPoint(GroupBox49) + ExtraScroll
            Case 30
                CurrentTabIDHeight = GetLowestControlPoint(GroupBox30) + ExtraScroll
        End Select

        ' Heights run 0, 15, 30 and so on up to the largest multiple of 15 not above the target,
        ' with the chain re-stacked on each step.
        For i As Integer = StartHeight To CurrentTabIDHeight Step StepSize
            TempGB.Height = i
            GroupBox8.Top = Button8.Bottom - 8

            If GroupBox8.Bottom <= Button8.Bottom Then
                Button9.Top = Button8.Bottom + 8
            Else
                Button9.Top = GroupBox8.Bottom + 8
            End If


            GroupBox9.Top = Button9.Bottom - 8

            If GroupBox9.Bottom <= Button9.Bottom Then
                Button10.Top = Button9.Bottom + 8
            Else
                Button10.Top = GroupBox9.Bottom + 8
            End If


            GroupBox10.Top = Button10.Bottom - 8
            If GroupBox10.Bottom <= Button10.Bottom Then
                Button47.Top = Button10.Bottom + 8
            Else
                Button47.Top = GroupBox10.Bottom + 8
            End If


            GroupBox26.Top = Button47.Bottom - 8
            If GroupBox26.Bottom <= Button47.Bottom Then
                Button49.Top = Button47.Bottom + 8
            Else
                Button49.Top = GroupBox26.Bottom + 8
            End If

            GroupBox49.Top = Button49.Bottom - 8
            If GroupBox49.Bottom <= Button49.Bottom Then
                Button62.Top = Button49.Bottom + 8
            Else
                Button62.Top = GroupBox49.Bottom + 8
            End If

            GroupBox30.Top = Button62.Bottom - 8

            TempGB.Update()
        Next

        Select Case GroupBoxID
            Case 8
                GB8Expanded = True
            Case 9
                GB9Expanded = True
            Case 10
                GB10Expanded = True
            Case 26
                GB26Expanded = True
            Case 49
                GB49Expanded = True
            Case 30
                GB30Expanded = True
        End Select
        ScrollInProgress = False
    End Sub

    ''' <summary>
    ''' Toggles panel 11, 12 or 13 by starting ExpandThread4 or CompressThread4 from a new thread, which
    ''' runs them on the form's thread (see ScrollButton).
    ''' </summary>
    Private Function ScrollComp _
        (button As Button, groupbox As GroupBox, ID As Integer, GBExpanded As Boolean) As Boolean
        ' Nothing converts to False for a Boolean, so when an animation is already running the
        ' function changes nothing and returns False.
        ScrollComp = Nothing

        Dim threadTimer As Threading.Thread
        If ScrollInProgress = False Then
            ' The guard is set before the worker thread starts, so a second click is ignored until
            ' the animation method clears it.
            ScrollInProgress = True
            GroupBoxID = ID
            TempGB = groupbox
            ' A box that is not expanded is made visible first, so its growth from height 0 can be
            ' seen.
            If GBExpanded = False Then
                groupbox.Visible = True
                ' The worker thread only calls Invoke, which runs ExpandThread4 on the form's
                ' thread and blocks the worker until it returns. The invoked method can only run
                ' once the UI thread gets back to its message loop.
                threadTimer = New Threading.Thread(Sub() Invoke(New MethodInvoker(AddressOf ExpandThread4)))
                ' This priority applies only to the worker, which mostly waits inside Invoke; the
                ' animation itself runs on the UI thread.
                threadTimer.Priority = Threading.ThreadPriority.Highest
                threadTimer.Start()
                ' These colours are set while the animation is still queued, so they are already
                ' in place when the first step is drawn.
                button.BackColor = CommonAtt.Colour_SelectedButtonColour
                button.ForeColor = CommonAtt.Colour_ForeColourLight
                groupbox.BackColor = CommonAtt.Colour_GroupBoxBackColour
                groupbox.ForeColor = CommonAtt.Colour_GroupBoxForeColour
                ' The result tells the caller which way the toggle went: True when an expand was
                ' started and False when a collapse was started.
                ScrollComp = True
                groupbox.Refresh()
            Else
                ' The collapse branch uses the same Invoke pattern with CompressThread4. Its box
                ' keeps its current colours and is only hidden.
                threadTimer = New Threading.Thread(Sub() Invoke(New MethodInvoker(AddressOf CompressThread4)))
                threadTimer.Priority = Threading.ThreadPriority.Highest
                threadTimer.Start()
                button.BackColor = CommonAtt.Colour_ButtonColour
                button.ForeColor = CommonAtt.Colour_ForeColourLight
                ScrollComp = False
                ' The box is hidden straight away, before the queued collapse steps run on the UI
                ' thread.
                groupbox.Visible = False
            End If
        End If
    End Function

    ''' <summary>
    ''' Collapses TempGB in the chain Button11, GroupBox11, Button12, GroupBox12, Button13,
    ''' GroupBox13.
    ''' </summary>
    Private Sub CompressThread4()
        Dim StepSize As Integer = -15
        Dim CurrentTabIDHeight As Integer

        ' Only IDs 11 and 12 have cases here. With ID 13 the start height stays 0, so TempGB is
        ' set to height 0 in a single step.
        Select Case GroupBoxID
            Case 11
                CurrentTabIDHeight = GetLowestControlPoint(GroupBox11) + ExtraScroll
            Case 12
                CurrentTabIDHeight = GetLowestControlPoint(GroupBox12) + ExtraScroll
        End Select


        For i As Integer = CurrentTabIDHeight To 0 Step StepSize
            TempGB.Height = i
            GroupBox11.Top = Button11.Bottom - 8
            If GroupBox11.Bottom <= Button11.Bottom Then
                Button12.Top = Button11.Bottom + 8
            Else
                Button12.Top = GroupBox11.Bottom + 8
            End If

            GroupBox12.Top = Button12.Bottom - 8
            If GroupBox12.Bottom <= Button12.Bottom Then
                Button13.Top = Button12.Bottom + 8
            Else
                Button13.Top = GroupBox12.Bottom + 8
            End If

            ' GroupBox13 ends this chain and is only aligned under Button13.
            GroupBox13.Top = Button13.Bottom - 8

            TempGB.Update()
        Next

        ' This Select does list ID 13, so GB13Expanded is still cleared after the single step.
        Select Case GroupBoxID
            Case 11
                GB11Expanded = False
            Case 12
                GB12Expanded = False
            Case 13
                GB13Expanded = False
        End Select
        ScrollInProgress = False
    End Sub

    ''' <summary>
    ''' Expands TempGB in the three-box chain from Button11 to GroupBox13, and all three IDs 11, 12
    ''' and 13 have a target height here.
    ''' </summary>
    Private Sub ExpandThread4()
        Dim StartHeight As Integer = 0
        Dim StepSize As Integer = 15


        GroupBox11.Top = Button11.Bottom - 8
        GroupBox12.Top = Button12.Bottom - 8
        GroupBox13.Top = Button13.Bottom - 8


        Dim CurrentTabIDHeight As Integer

        Select Case GroupBoxID
            Case 11
                CurrentTabIDHeight = GetLowestControlPoint(GroupBox11) + ExtraScroll
            Case 12
                CurrentTabIDHeight = GetLowestControlPoint(GroupBox12) + ExtraScroll
            Case 13
                CurrentTabIDHeight = GetLowestControlPoint(GroupBox13) + ExtraScroll
        End Select


        ' With a target of 50, for example, the heights are 0, 15, 30 and 45.
        For i As Integer = StartHeight To CurrentTabIDHeight Step StepSize
            TempGB.Height = i
            GroupBox11.Top = Button11.Bottom - 8
            If GroupBox11.Bottom <= Button11.Bottom Then
                Button12.Top = Button11.Bottom + 8
            Else
                Button12.Top = GroupBox11.Bottom + 8
            End If

            GroupBox12.Top = Button12.Bottom - 8
            If GroupBox12.Bottom <= Button12.Bottom Then
                Button13.Top = Button12.Bottom + 8
            Else
                Button13.Top = GroupBox12.Bottom + 8
            End If

            GroupBox13.Top = Button13.Bottom - 8


            TempGB.Update()
        Next

        Select Case GroupBoxID
            Case 11
                GB11Expanded = True
            Case 12
                GB12Expanded = True
            Case 13
                GB13Expanded = True
        End Select
        ScrollInProgress = False
    End Sub

    ''' <summary>
    ''' Toggles panels 14, 15 and 16 in the same way as ScrollComp, starting ExpandThread5 or
    ''' CompressThread5 through Invoke on a new thread. It returns False without acting while an
    ''' animation is running.
    ''' </summary>
    Private Function ScrollCompPlate _
        (button As Button, groupbox As GroupBox, ID As Integer, GBExpanded As Boolean) As Boolean
        ScrollCompPlate = Nothing

        Dim threadTimer As Threading.Thread
        If ScrollInProgress = False Then
            ScrollInProgress = True
            GroupBoxID = ID
            TempGB = groupbox
            If GBExpanded = False Then
                groupbox.Visible = True
                ' The new thread only marshals ExpandThread5 onto the form's thread and waits for
                ' it to finish there.
                threadTimer = New Threading.Thread(Sub() Invoke(New MethodInvoker(AddressOf ExpandThread5)))
                threadTimer.Priority = Threading.ThreadPriority.Highest
                threadTimer.Start()
                button.BackColor = CommonAtt.Colour_SelectedButtonColour
                button.ForeColor = CommonAtt.Colour_ForeColourLight
                groupbox.BackColor = CommonAtt.Colour_GroupBoxBackColour
                groupbox.ForeColor = CommonAtt.Colour_GroupBoxForeColour
                ScrollCompPlate = True
                groupbox.Refresh()
            Else
                threadTimer = New Threading.Thread(Sub() Invoke(New MethodInvoker(AddressOf CompressThread5)))
                threadTimer.Priority = Threading.ThreadPriority.Highest
                threadTimer.Start()
                button.BackColor = CommonAtt.Colour_ButtonColour
                button.ForeColor = CommonAtt.Colour_ForeColourLight
                ScrollCompPlate = False
                ' As in ScrollComp, the box is hidden before the queued collapse steps run.
                groupbox.Visible = False
            End If
        End If
    End Function

    ''' <summary>
    ''' Collapses TempGB in the chain Button14, GroupBox14, Button15, GroupBox15, Button16,
    ''' GroupBox16, covering IDs 14 to 16.
    ''' </summary>
    Private Sub CompressThread5()
        Dim StepSize As Integer = -15
        Dim CurrentTabIDHeight As Integer

        Select Case GroupBoxID
            Case 14
                CurrentTabIDHeight = GetLowestControlPoint(GroupBox14) + ExtraScroll
            Case 15
                CurrentTabIDHeight = GetLowestControlPoint(GroupBox15) + ExtraScroll
            Case 16
                CurrentTabIDHeight = GetLowestControlPoint(GroupBox16) + ExtraScroll
        End Select


        ' Heights count down by 15 from the measured start and end at the last value that is not
        ' negative.
        For i As Integer = CurrentTabIDHeight To 0 Step StepSize
            TempGB.Height = i
            GroupBox14.Top = Button14.Bottom - 8
            If GroupBox14.Bottom <= Button14.Bottom Then
                Button15.Top = Button14.Bottom + 8
            Else
                Button15.Top = GroupBox14.Bottom + 8
            End If

            GroupBox15.Top = Button15.Bottom - 8
            If GroupBox15.Bottom <= Button15.Bottom Then
                Button16.Top = Button15.Bottom + 8
            Else
                Button16.Top = GroupBox15.Bottom + 8
            End If

            GroupBox16.Top = Button16.Bottom - 8

            TempGB.Update()
        Next

        Select Case GroupBoxID
            Case 14
                GB14Expanded = False
            Case 15
                GB15Expanded = False
            Case 16
                GB16Expanded = False
        End Select
        ScrollInProgress = False
    End Sub

    ''' <summary>
    ''' Expands TempGB in the same chain from Button14 to GroupBox16, aligning the three boxes
    ''' before it measures the target height.
    ''' </summary>
    Private Sub ExpandThread5()
        Dim StartHeight As Integer = 0
        Dim StepSize As Integer = 15


        GroupBox14.Top = Button14.Bottom - 8
        GroupBox15.Top = Button15.Bottom - 8
        GroupBox16.Top = Button16.Bottom - 8


        Dim CurrentTabIDHeight As Integer

        Select Case GroupBoxID
            Case 14
                CurrentTabIDHeight = GetLowestControlPoint(GroupBox14) + ExtraScroll
            Case 15
                CurrentTabIDHeight = GetLowestControlPoint(GroupBox15) + ExtraScroll
            Case 16
                CurrentTabIDHeight = GetLowestControlPoint(GroupBox16) + ExtraScroll
        End Select


        ' Heights count up by 15 from 0 to the largest multiple of 15 not above the target.
        For i As Integer = StartHeight To CurrentTabIDHeight Step StepSize
            TempGB.Height = i
            GroupBox14.Top = Button14.Bottom - 8
            If GroupBox14.Bottom <= Button14.Bottom Then
                Button15.Top = Button14.Bottom + 8
            Else
                Button15.Top = GroupBox14.Bottom + 8
            End If

            GroupBox15.Top = Button15.Bottom - 8
            If GroupBox15.Bottom <= Button15.Bottom Then
                Button16.Top = Button15.Bottom + 8
            Else
                Button16.Top = GroupBox15.Bottom + 8
            End If

            GroupBox16.Top = Button16.Bottom - 8

            TempGB.Update()
        Next

        Select Case GroupBoxID
            Case 14
                GB14Expanded = True
            Case 15
                GB15Expanded = True
            Case 16
                GB16Expanded = True
        End Select
        ScrollInProgress = False
    End Sub

    ''' <summary>
    ''' Toggles panels 17 to 19 without a worker thread. The animation runs directly on the calling
    ''' thread, so the function returns only after the box has finished moving and ScrollInProgress
    ''' is cleared again.
    ''' </summary>
    Private Function ScrollAppru _
        (button As Button, groupbox As GroupBox, ID As Integer, GBExpanded As Boolean) As Boolean
        ' Pending messages are processed before the guard is checked, so paint and input already
        ' queued are handled before the animation takes over the thread.
        Application.DoEvents()
        ScrollAppru = Nothing


        If ScrollInProgress = False Then
            ScrollInProgress = True
            GroupBoxID = ID
            TempGB = groupbox

            If GBExpanded = False Then
                groupbox.Visible = True
                ' This is a plain synchronous call, unlike the Invoke pattern in ScrollComp, so
                ' the colours below are applied only after the box has reached full height.
                ExpandThreadAppru()
                ' Processes the paint and input messages that queued up while the animation loop
                ' held the thread.
                Application.DoEvents()
                button.BackColor = CommonAtt.Colour_SelectedButtonColour
                button.ForeColor = CommonAtt.Colour_ForeColourLight
                groupbox.BackColor = CommonAtt.Colour_GroupBoxBackColour
                groupbox.ForeColor = CommonAtt.Colour_GroupBoxForeColour
                ScrollAppru = True
                groupbox.Refresh()
            Else
                CompressThreadAppru()
                Application.DoEvents()
                button.BackColor = CommonAtt.Colour_ButtonColour
                button.ForeColor = CommonAtt.Colour_ForeColourLight
                ScrollAppru = False
                ' The box is hidden only after CompressThreadAppru has already shrunk it, which
                ' differs from the order in ScrollComp.
                groupbox.Visible = False
            End If
        End If
    End Function
    ''' <summary>
    ''' Collapses TempGB in the chain Button17, GroupBox17, Button18, GroupBox18, Button19,
    ''' GroupBox19, covering IDs 17 to 19.
    ''' </summary>
    Private Sub CompressThreadAppru()
        Dim StepSize As Integer = -15
        Dim CurrentTabIDHeight As Integer

        Select Case GroupBoxID
            Case 17
                CurrentTabIDHeight = GetLowestControlPoint(GroupBox17) + ExtraScroll
            Case 18
                CurrentTabIDHeight = GetLowestControlPoint(GroupBox18) + ExtraScroll
            Case 19
                CurrentTabIDHeight = GetLowestControlPoint(GroupBox19) + ExtraScroll
        End Select



        ' Example: a start height of 38 gives i = 38, 23, 8, and at height 8 the box counts as
        ' closed for placing the next button.
        For i As Integer = CurrentTabIDHeight To 0 Step StepSize
            TempGB.Height = i
            GroupBox17.Top = Button17.Bottom - 8
            If GroupBox17.Bottom <= Button17.Bottom Then
                Button18.Top = Button17.Bottom + 8
            Else
                Button18.Top = GroupBox17.Bottom + 8
            End If

            GroupBox18.Top = Button18.Bottom - 8
            If GroupBox18.Bottom <= Button18.Bottom Then
                Button19.Top = Button18.Bottom + 8
            Else
                Button19.Top = GroupBox18.Bottom + 8
            End If

            GroupBox19.Top = Button19.Bottom - 8

            TempGB.Update()
        Next

        Select Case GroupBoxID
            Case 17
                GB17Expanded = False
            Case 18
                GB18Expanded = False
            Case 19
                GB19Expanded = False
        End Select
        ScrollInProgress = False
    End Sub

    ''' <summary>
    ''' Expands TempGB in the same chain from Button17 to GroupBox19, called directly by ScrollAppru
    ''' on the same thread.
    ''' </summary>
    Private Sub ExpandThreadAppru()
        Dim StartHeight As Integer = 0
        Dim StepSize As Integer = 15

        GroupBox17.Top = Button17.Bottom - 8
        GroupBox18.Top = Button18.Bottom - 8
        GroupBox19.Top = Button19.Bottom - 8


        Dim CurrentTabIDHeight As Integer

        Select Case GroupBoxID
            Case 17
                CurrentTabIDHeight = GetLowestControlPoint(GroupBox17) + ExtraScroll
            Case 18
                CurrentTabIDHeight = GetLowestControlPoint(GroupBox18) + ExtraScroll
            Case 19
                CurrentTabIDHeight = GetLowestControlPoint(GroupBox19) + ExtraScroll
        End Select


        ' Example: a target of 38 gives heights 0, 15 and 30.
        For i As Integer = StartHeight To CurrentTabIDHeight Step StepSize
            TempGB.Height = i
            GroupBox17.Top = Button17.Bottom - 8
            If GroupBox17.Bottom <= Button17.Bottom Then
                Button18.Top = Button17.Bottom + 8
            Else
                Button18.Top = GroupBox17.Bottom + 8
            End If

            GroupBox18.Top = Button18.Bottom - 8
            If GroupBox18.Bottom <= Button18.Bottom Then
                Button19.Top = Button18.Bottom + 8
            Else
                Button19.Top = GroupBox18.Bottom + 8
            End If

            GroupBox19.Top = Button19.Bottom - 8

            TempGB.Update()
        Next

        Select Case GroupBoxID
            Case 17
                GB17Expanded = True
            Case 18
                GB18Expanded = True
            Case 19
                GB19Expanded = True
        End Select
        ScrollInProgress = False
    End Sub

    ''' <summary>
    ''' Disables only TabControl1 and Button28. The menu stays usable, and enableForm reverses the
    ''' change.
    ''' </summary>
    Public Sub disableForm()
        TabControl1.Enabled = False
        Button28.Enabled = False
    End Sub

    ''' <summary>
    ''' With menuOnly True, only the menu is enabled and TabControl1 is kept disabled. Otherwise the
    ''' form, menu and tabs are all enabled, and once loading is flagged Button28 is enabled and the
    ''' logo screen is hidden.
    ''' </summary>
    Public Sub enableForm(menuOnly As Boolean)
        Try
            If menuOnly = True Then
                MenuItem1.Enabled = True
                TabControl1.Enabled = False
            Else
                Me.Enabled = True
                MenuItem1.Enabled = True
                TabControl1.Enabled = True
                If LoadFlag = True Then
                    Button28.Enabled = True
                    ' LogoHide is called on a new Logo instance created here, not on a stored
                    ' reference.
                    Dim logoScreen As New Logo
                    logoScreen.LogoHide()
                    Me.Update()
                End If

                ' Processes queued messages so the newly enabled controls are drawn before the
                ' method goes on.
                Application.DoEvents()
            End If

        Catch ex As Exception

        End Try
        ' This block runs even if the first one failed, because any exception there is discarded
        ' by its empty Catch.
        Try
            If LoadFlag = True Then
                If GB2Expanded = False Then
                    ' PerformClick raises Button2's Click as if the user had clicked it. It does
                    ' this only when the button can be selected, meaning it and its parents are
                    ' enabled and visible.
                    Button2.PerformClick()
                End If

                Button3.Update()
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Stops nothing itself; it only sets the two fields that mark the load as cancelled and no
    ''' longer running.
    ''' </summary>
    Public Sub CancelLoad()
        cancelled = True
        ThreadExecuting = False


    End Sub

    Public Sub setProfileText()
        ' The text starts with a line break, so the label shows an empty first line before
        ' Company, Location, TankID and Client.
        Label1.Text = vbNewLine & "Company: " & Tank.Company & vbNewLine & "Location: " & Tank.Location & vbNewLine & "TankID: " & Tank.TankID & vbNewLine & "Client: " & Tank.Client
        Label1.Update()
    End Sub

''' <summary>
''' In VB, Info(1) is an upper bound, so each range is replaced by a new array of two elements
''' holding default values. Any data held in the old arrays is dropped.
''' </summary>
Private Sub ResetStatisticsData()
            Tank.StatData.a20To30 = New DataStruct.Info(1) {}
            Tank.StatData.a30To40 = New DataStruct.Info(1) {}
            Tank.StatData.a40To50 = New DataStruct.Info(1) {}
            Tank.StatData.a50To60 = New DataStruct.Info(1) {}
            Tank.StatData.a60To70 = New DataStruct.Info(1) {}
            Tank.StatData.a70To80 = New DataStruct.Info(1) {}
            Tank.StatData.a80To90 = New DataStruct.Info(1) {}
            Tank.StatData.a90To100 = New DataStruct.Info(1) {}
    End Sub


    ''' <summary>
    ''' One handler serves both the classic menu item and the tool strip item.
    ''' </summary>
    Private Sub MenuItem7_Click(sender As Object, e As System.EventArgs) Handles MenuItem7.Click, Floormap2000DataToolStripMenuItem.Click
        Try
            Dim ImportWindow As New Import
            ' The Import window is configured with this form and False but is not shown or kept
            ' after this handler returns.
            ImportWindow.setThreshold(Me, False)
            Import2000Process()
        Catch ex As Exception
            ' Any exception from the setup or the import is reported to the user by its message
            ' only, and the form stays open.
            MessageBox.Show(ex.Message)
        End Try
    End Sub

End Class
