' Start-up wizard that offers the ways to bring a tank into the main window: loading a saved tank,
' importing VS, 2000 or FM3D inspection data, running an external tank generator, or opening the
' example tank. The constructor hides and rearranges controls according to Form1's
' TWO_THOUSAND_PLUS, FULL_VERSION and DEMO flags. Hovering over a start button shows its linked
' description panel, and HidePanelLinkers hides the others. After an import sets LoadFlag, Panel4
' asks for annular plate count, width, angle offset and diameter, and Button6 validates them and
' writes them to TankData.Tank.Annular and the main form. Closing the wizard always calls
' FormParent.enableForm, and when fewer than three annular plates are set it also switches off the
' main form's annular controls.
Imports System.ComponentModel
Imports System.IO
Imports System.Reflection
Imports System.Security.AccessControl
Imports System.Security.Principal
Imports FloormapVS.Common.CommonAtt
Imports FloormapVS.Forms

Public Class Wizard

    ''' <summary>
    ''' Illustrations loaded once by loadPictures; each Panel4 text box puts one of them in
    ''' PictureBox5 when it gains focus.
    ''' </summary>
    Dim InnerRadius As Bitmap
    Dim Angle As Bitmap
    Dim NoOfAnnulars As Bitmap
    Dim AnnularWidth As Bitmap
    Dim LoadBMP As Bitmap
    Dim FM2000 As Bitmap
    Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.BackColor = Colour_BackColour

        Me.ForeColor = Colour_ForeColourLight
        Me.Icon = Form1.AppIcon

        ' Stretching lets the leading image follow PictureBox1's height, which the Resize handler
        ' keeps equal to the form height.
        PictureBox1.SizeMode = PictureBoxSizeMode.StretchImage

        Me.SetStyle(ControlStyles.UserPaint, False)

        PictureBox5.SizeMode = PictureBoxSizeMode.StretchImage
        ' The bitmaps must exist before any text box can take focus, because the GotFocus handlers
        ' assign them directly to PictureBox5.
        loadPictures()

        PictureBox2.SizeMode = PictureBoxSizeMode.StretchImage
        PictureBox3.SizeMode = PictureBoxSizeMode.StretchImage

        ' The 2000 layout hides Panel2 and moves the Panel3 group and Button3 upward so that no
        ' gap is left.
        If Form1.TWO_THOUSAND_PLUS = True Then
            Panel3.Top = 96
            Panel3.Height = 240
            Panel9.Top = 32
            Button3.Top = 40
            PictureBox3.Top = 96
            PictureBox3.Height = 128
            Panel2.Visible = False
        End If

        'Check the full version creation variable; and remove FM3D settings
        If Form1.FULL_VERSION = False Then
            Panel15.Visible = False
            Button10.Visible = False
            PictureBox4.Visible = False
            Panel9.Visible = False
            PictureBox3.Visible = False
            Button3.Visible = False
            Button2.Visible = False
            Panel8.Visible = False
            BtnImportFM3D.Visible = False
        End If

        ' This runs after the FULL_VERSION block, so a demo build that is also not full hides the
        ' union of both sets. Only Panel11 and Button7, which open the example tank, are made
        ' visible.
        If Form1.DEMO = True Then
            Panel15.Visible = False
            Button10.Visible = False
            PictureBox4.Visible = False
            BtnImportFM3D.Visible = False
            Panel4.Visible = False
            Panel1.Visible = False
            Panel2.Visible = False
            Panel3.Visible = False
            Panel11.Visible = True
            Button7.Visible = True
        End If
    End Sub
    ''' <summary>
    ''' Resource names are the assembly name, a dot and the embedded file name, and they must match
    ''' exactly, including the space in "Annular Width.jpg". A missing name gives a Nothing stream,
    ''' Image.FromStream then throws, and the wizard cannot be constructed.
    ''' </summary>
    Private Sub loadPictures()
        Dim TheAssembly As Assembly = Assembly.GetExecutingAssembly()

        InnerRadius = Image.FromStream(TheAssembly.GetManifestResourceStream(CommonAtt.AssemblyName & ".diameter.jpg"))
        Angle = Image.FromStream(TheAssembly.GetManifestResourceStream(CommonAtt.AssemblyName & ".Angle.jpg"))
        NoOfAnnulars = Image.FromStream(TheAssembly.GetManifestResourceStream(CommonAtt.AssemblyName & ".NoOfAnnulars.jpg"))
        AnnularWidth = Image.FromStream(TheAssembly.GetManifestResourceStream(CommonAtt.AssemblyName & ".Annular Width.jpg"))
        LoadBMP = Image.FromStream(TheAssembly.GetManifestResourceStream(CommonAtt.AssemblyName & ".harddisk.jpg"))
    End Sub


    ''' <summary>
    ''' This runs after FormClosing, which has already called enableForm(0). The call here therefore
    ''' decides the final mode: 0 once a tank has been loaded or imported (LoadFlag), 1 otherwise.
    ''' </summary>
    Private Sub Wizard_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        'This method will detect when the current forrm has closed down and then activate and bring to the front the main form
        FormParent.Focus()
        If LoadFlag = True Then
            FormParent.enableForm(0)
        Else
            FormParent.enableForm(1)
        End If

        ' The integer 1 converts to True.
        FormParent.TopLevel = 1
    End Sub

    Private Sub Wizard_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        'This Method will resize the leading background image
        PictureBox1.Height = Me.Height
    End Sub
    Private Sub ShowBackground()

    End Sub

    ''' <summary>
    ''' The wizard hides while LoadProcess shows its own dialogs. It closes only when LoadProcess
    ''' returns True; a False result or an exception brings it back so the user can pick another
    ''' option.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        Me.Focus()
        Dim Flag As Boolean
        Try
            Me.Visible = False
            Try
                ' DrawWithLoad is set before LoadProcess runs so that the loaded tank is drawn
                ' straight away.
                Form1.DrawWithLoad = True ' draws the tank it loads, as LoadTank does
                Flag = FormParent.LoadProcess(True) 'Call this method to load the tank into the program.

                If Flag = True Then 'Re-enable the Main form.
                    FormParent.enableForm(0)
                    Me.Enabled = True
                End If
                If Flag = True Then
                    Me.Close()
                    FormParent.Focus()
                Else
                    Me.Visible = True
                End If
            Catch Ex_Main As Exception
                ShowBackground()
                Me.Visible = True
            End Try
        Catch Ex_Main As Exception
            ShowBackground()
            Me.Visible = True
        End Try
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ImportVS()

    End Sub
    ''' <summary>
    ''' The Button2 and Button10 paths both use this import. A Cancel from the threshold dialog
    ''' returns at once with the wizard shown again, and ImportVSProcess never runs.
    ''' </summary>
    Sub ImportVS()
        'Actions to be taken on clicking the FloorMapVS start button.
        Dim Imp As New Import
        Dim Flag As Boolean
        Me.Visible = False
        Me.Focus()
        Call FormParent.ShowVSTopBottomMessage()
        If Imp.setThreshold(Me, False) = System.Windows.Forms.DialogResult.Cancel Then
            Me.Visible = True
            Exit Sub
        End If
        Try
            Try
                Flag = FormParent.ImportVSProcess()
                Me.Visible = False
                ' The main form is re-enabled whether or not the import succeeded. Only success
                ' sets LoadFlag, which later decides the FormClosed mode.
                FormParent.enableForm(0)
                If Flag = True Then 'Re-enable the Main form.
                    FormParent.Focus()
                    LoadFlag = True
                Else
                    ShowBackground()
                    Me.Visible = True
                End If
                ' OverrideImport_Flag is True only while Button10 drives the import; the wizard
                ' then stays hidden and Button10 closes it. On the normal path the wizard returns,
                ' and Panel4 opens for the annular settings once LoadFlag is set.
                If OverrideImport_Flag = False Then
                    Me.Visible = True
                    If LoadFlag Then
                        Panel4.Visible = True
                        Panel4.BringToFront()
                        Try
                            ' The count is the number of imported annular tracks, and the width is
                            ' the first track's Theta. An empty track array throws on Annular(0)
                            ' and a missing one throws on Length; either way the catch leaves the
                            ' fields as they were.
                            TextBox1.Text = TankData.Annular_tracks.Annular.Length.ToString
                            TextBox2.Text = TankData.Annular_tracks.Annular(0).Theta
                        Catch ex1 As Exception

                        End Try
                        Button6.Text = "Apply changes"
                        Panel4.Top = PictureBox1.Top
                        TextBox1.Focus()

                    End If
                End If
                ' Leaving here skips the trailing ShowBackground and Visible lines. Those lines
                ' run only after one of the catches has handled an exception.
                Exit Sub
            Catch Ex_Main As Exception
                ShowBackground()
                Me.Visible = True
            End Try
        Catch ex As Exception
        End Try
        ShowBackground()
        Me.Visible = True
    End Sub

    ''' <summary>
    ''' Deletes the folder first when asked. Directory.Delete is not recursive, so a folder that
    ''' still holds files survives and is reused. Returns False on any exception but a platform
    ''' without access lists, and the caller then skips the import.
    ''' </summary>
    Public Shared Function SetTempFolderPermision(ByRef TempFolder As String, ByRef DeleteFolder As Boolean) As Boolean
        Try
            If DeleteFolder Then
                Try
                    Directory.Delete(TempFolder)
                Catch ex As Exception
                End Try
            End If

            ' The DirectoryInfo is built before the folder exists; GetAccessControl and
            ' SetAccessControl below act on the path after CreateDirectory has made it.
            Dim folder As New DirectoryInfo(TempFolder)
            Dim fsar As FileSystemAccessRule, wappend As DirectorySecurity
            Dim ismodified As Boolean

            ' Assign rule for setting file access rights
            fsar = New FileSystemAccessRule(New SecurityIdentifier(WellKnownSidType.WorldSid, Nothing), System.Security.AccessControl.FileSystemRights.Modify, InheritanceFlags.ContainerInherit Or InheritanceFlags.ObjectInherit, PropagationFlags.None, AccessControlType.Allow)

            ' Check is folder/file is already present
            If Not folder.Exists Then Directory.CreateDirectory(TempFolder)

            ' Fetch already applied access rights of folder/file
            wappend = folder.GetAccessControl()

            ' Append the rule
            wappend.AddAccessRule(fsar)
            ' AccessControlModification.Set replaces the Allow rules for that identity with this
            ' single rule. ismodified reports whether the security object accepted the change;
            ' nothing is written to disk until SetAccessControl.
            wappend.ModifyAccessRule(AccessControlModification.Set, fsar, ismodified)

            ' Check if access rights were modified successfully
            If ismodified = False Then
                MessageBox.Show("Unable to set directory for all users, please make sure that " & TempFolder & " has administrator privliges")
                Return False
            End If

            ' Set new access rights
            folder.SetAccessControl(wappend)
        Catch ex As PlatformNotSupportedException
            ' Without Windows access lists (Mono) the folder keeps the rights the system gives it.
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function


    ''' <summary>
    ''' Both BtnImportFM3D and Button9 route here. The threshold dialog opens with True, unlike the
    ''' VS import, and a Cancel returns before any file dialog appears.
    ''' </summary>
    Private Sub BtnImportFM3D_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnImportFM3D.Click, Button9.Click
        Dim opf_3D As OpenFileDialog
        Dim ExportFolder3D As String
        Dim files() As String
        Dim Imp As New Import
        Dim DeleteFolder As Boolean
        Me.Visible = False
        Me.Focus()
        If Imp.setThreshold(Me, True) = System.Windows.Forms.DialogResult.Cancel Then
            Me.Visible = True
            Exit Sub
        End If
        opf_3D = New OpenFileDialog()
        opf_3D.Filter = "FM3D Inspection File |*.fm3insp"
        opf_3D.ShowReadOnly = False
        opf_3D.CheckFileExists = True

        ' A fixed TEMP_EXPORT folder under the user profile is used, and a Windows backslash
        ' separator is built into the path. The folder is deleted first so that files from an
        ' earlier export are less likely to be picked up.
        ExportFolder3D = Environment.GetFolderPath(Environment.SpecialFolder.UserProfile) + "\TEMP_EXPORT"
        DeleteFolder = True
        If SetTempFolderPermision(ExportFolder3D, DeleteFolder) Then
            If opf_3D.ShowDialog(FormParent) = System.Windows.Forms.DialogResult.OK Then
                Me.Visible = False
                Me.Focus()
                ' Start3DAcquisitionConversion is expected to write its output into
                ' ExportFolder3D; the loop below reads from that folder.
                FormParent.Start3DAcquisitionConversion(opf_3D.FileName, ExportFolder3D, Common.ImportType.Tank)

                Dim TempFileLocation_3D As String = ""

                ' Only top-level files are listed. The first file whose extension matches
                ' ".FM3top" is used; the comparison ignores case, so ".fm3top" also matches. Its
                ' path is passed to Import3D through CommonAtt.TempFileLocation_3D.
                files = System.IO.Directory.GetFiles(ExportFolder3D + "\")

                For Each FilePath As String In files
                    TempFileLocation_3D = FilePath
                    If String.Compare(System.IO.Path.GetExtension(TempFileLocation_3D), ".FM3top", True) = 0 Then
                        If TempFileLocation_3D = Nothing Then
                            Exit For
                        End If
                        Common.CommonAtt.TempFileLocation_3D = TempFileLocation_3D
                        Import3D()
                        Exit Sub
                    End If

                Next

            End If
        End If
        ' Import3D exits above; else (no folder permission, a cancelled dialog, no top file) the
        ' wizard comes back.
        Me.Visible = True
    End Sub
    ''' <summary>
    ''' This follows the same flow as ImportVS, after ImportFM3DProcess has read the file stored in
    ''' TempFileLocation_3D. Only the Panel4 prefill differs.
    ''' </summary>
    Sub Import3D()
        Dim Flag As Boolean

        Try
            Try
                Flag = FormParent.ImportFM3DProcess()
                Me.Visible = False
                FormParent.enableForm(0)
                If Flag = True Then 'Re-enable the Main form.
                    FormParent.Focus()
                    LoadFlag = True
                Else
                    ShowBackground()
                    Me.Visible = True
                End If
                If OverrideImport_Flag = False Then
                    Me.Visible = True
                    If LoadFlag Then
                        Panel4.Visible = True
                        Panel4.BringToFront()
                        Try
                            ' Three or fewer tracks are shown as 0 annulars. For example, 3 tracks
                            ' display "0" and 12 display "12". A 0 applied through Button6 leaves
                            ' NoOfPlates below 3, so FormClosing then disables the main form's
                            ' annular controls.
                            If TankData.Annular_tracks.Annular.Length <= 3 Then
                                TextBox1.Text = 0
                                TextBox2.Text = TankData.Annular_tracks.Annular(0).Theta
                            Else
                                TextBox1.Text = TankData.Annular_tracks.Annular.Length.ToString
                                TextBox2.Text = TankData.Annular_tracks.Annular(0).Theta
                            End If
                        Catch ex1 As Exception
                        End Try
                        Button6.Text = "Apply changes"
                        Panel4.Top = PictureBox1.Top
                        TextBox1.Focus()
                    End If
                End If
                Exit Sub
            Catch Ex_Main As Exception
                ShowBackground()
                Me.Visible = True
            End Try
        Catch ex As Exception
        End Try
        ShowBackground()
        Me.Visible = True

    End Sub

    ''' <summary>
    ''' The return value of setThreshold is not tested, so Import2000Process runs whatever the
    ''' dialog returns. The result of the import is judged by LoadFlag rather than by a return
    ''' value, and Panel4 opens without prefilled values.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Me.Focus()
        Dim Imp As New Import
        Me.Visible = False
        Call FormParent.ShowVSTopBottomMessage()
        Imp.setThreshold(Me, False)
        Try
            FormParent.Import2000Process()
            If LoadFlag = True Then
                Me.Visible = True
                Button6.Text = "Apply changes"
                Panel4.Visible = True
                Panel4.BringToFront()
                Panel4.Top = PictureBox1.Top
                FormParent.Focus()
                TextBox1.Focus()
            Else
                ShowBackground()
                Me.Visible = True
            End If
        Catch Ex_Main As Exception
            ShowBackground()
            Me.Visible = True
        End Try
    End Sub


    Private Sub Button6_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button6.Click
        Dim Errors As String = ""
        Try
            Dim SomeDouble As Double = Convert.ToDouble(TextBox1.Text)
        Catch ex1 As Exception
            Errors += "Error in Number of Annulars" & vbCrLf
        End Try
        Try
            Dim SomeDouble As Double = Convert.ToDouble(TextBox2.Text)
        Catch ex2 As Exception
            Errors += "Error in Angular width" & vbCrLf
        End Try
        Try
            Dim SomeDouble As Double = Convert.ToDouble(TextBox3.Text)
        Catch ex3 As Exception
            Errors += "Error in Angular offset" & vbCrLf
        End Try
        Try
            Dim SomeDouble As Double = Convert.ToDouble(TextBox4.Text)
        Catch ex4 As Exception
            Errors += "Error in Tank diameter" & vbCrLf
        End Try
        If Errors <> "" Then

            MsgBox(Errors, MsgBoxStyle.Exclamation, "")

            Exit Sub
        End If
        FormParent.enableForm(0)
        Try
            FormParent.TextBox1.Text = TextBox1.Text
        Catch
            TextBox1.Text = 0
            FormParent.TextBox1.Text = 0

        End Try
        Try
            ' Width and diameter are converted to millimetres with Measure_ConvertToMM before they
            ' are stored. The text shown on the main form is later rebuilt from the stored
            ' millimetres with Measure_Display.
            FormParent.TextBox2.Text = FormParent.Measure_ConvertToMM(CDbl(TextBox2.Text))
        Catch ex5 As Exception
            TextBox2.Text = 0
            FormParent.TextBox2.Text = 0
        End Try
        Try
            FormParent.TrackBar6.Value = FormParent.Measure_ConvertToMM(Convert.ToInt32(TextBox3.Text))
        Catch
            TextBox3.Text = 0
            FormParent.TrackBar6.Value = 0
        End Try
        Try
            FormParent.TextBox3.Text = TextBox4.Text
        Catch ex6 As Exception
            TextBox4.Text = 0
            FormParent.TextBox3.Text = 0
        End Try
        Dim T As New TankData
        Try
            TankData.Tank.Annular.AngleOffset = Convert.ToInt32(TextBox3.Text)
        Catch ex7 As Exception
            TankData.Tank.Annular.AngleOffset = 0
        End Try

        Try
            TankData.Tank.Annular.InnerDiameter = FormParent.Measure_ConvertToMM(CDbl(TextBox4.Text))
        Catch ex8 As Exception
            TankData.Tank.Annular.InnerDiameter = 0
        End Try
        Try
            TankData.Tank.Annular.NoOfPlates = Convert.ToDouble(TextBox1.Text)
        Catch ex9 As Exception
            TankData.Tank.Annular.NoOfPlates = 0
        End Try
        Try
            TankData.Tank.Annular.Width = FormParent.Measure_ConvertToMM(CDbl(TextBox2.Text))
        Catch ex10 As Exception
            TankData.Tank.Annular.Width = 0

        End Try

        ' AnnularNumberTemp keeps a copy of the plate count on Form1 as well as in TankData.
        Form1.AnnularNumberTemp = TankData.Tank.Annular.NoOfPlates
        FormParent.TextBox3.Text = FormParent.Measure_Display(TankData.Tank.Annular.InnerDiameter)
        ' ReDim takes an upper bound, so 12 plates give 13 slots, indexes 0 to 12. Without
        ' Preserve, any radii held before are discarded.
        ReDim TankData.Tank.Annular.r(TankData.Tank.Annular.NoOfPlates)
        Me.Cursor = Cursors.Default
        FormParent.TextBox1.Update()
        FormParent.TextBox2.Update()
        FormParent.TextBox3.Update()
        ' DoEvents lets the updated main-form text boxes repaint before the tank view is reset and
        ' the annular combo box refilled. Those calls run only after TankData and the main form
        ' fields hold the new values.
        Application.DoEvents()
        FillAnnularTab()
        FormParent.ResetTankView()
        FormParent.ChangeAnnular()
        FormParent.FillAnnularComboBoxPlateView(True)
        FormParent.Focus()
        Me.Close()
    End Sub
    ''' <summary>
    ''' RadioButton1 sets RadioButton21 to its inverse. Three or more plates then force
    ''' RadioButton21 on and rewrite the main form's count and width from TankData. For example, 2
    ''' plates with RadioButton1 checked leave RadioButton21 off, while 12 plates turn it on
    ''' regardless.
    ''' </summary>
    Sub FillAnnularTab()
        If RadioButton1.Checked = True Then
            FormParent.RadioButton21.Checked = False
        Else
            FormParent.RadioButton21.Checked = True
        End If
        If TankData.Tank.Annular.NoOfPlates >= 3 Then
            FormParent.TextBox1.Text = TankData.Tank.Annular.NoOfPlates
            FormParent.TextBox2.Text = FormParent.Measure_Display(TankData.Tank.Annular.Width)
            FormParent.RadioButton21.Checked = True
        End If

    End Sub
    Private Sub TextBox1_TextChanged(sender As Object, e As EventArgs) Handles TextBox1.TextChanged


    End Sub
    ''' <summary>
    ''' Any key in one of the four Panel4 fields relabels Button6, marking the values as edits to be
    ''' applied.
    ''' </summary>
    Private Sub TextBox1_KeyUp(sender As Object, e As KeyEventArgs) Handles TextBox1.KeyUp
        Button6.Text = "Apply changes"
    End Sub
    Private Sub TextBox2_TextChanged(sender As Object, e As EventArgs) Handles TextBox2.TextChanged
    End Sub
    Private Sub TextBox2_KeyUp(sender As Object, e As KeyEventArgs) Handles TextBox2.KeyUp
        Button6.Text = "Apply changes"
    End Sub
    Private Sub TextBox3_KeyUp(sender As Object, e As KeyEventArgs) Handles TextBox3.KeyUp
        Button6.Text = "Apply changes"
    End Sub
    Private Sub TextBox4_KeyUp(sender As Object, e As KeyEventArgs) Handles TextBox4.KeyUp
        Button6.Text = "Apply changes"
    End Sub
    ''' <summary>
    ''' Labels 2 to 5 return to Panel4's colours before the label of the newly focused field is
    ''' highlighted.
    ''' </summary>
    Private Sub ResetLabelBackColours()


        Label2.BackColor = Panel4.BackColor
        Label3.BackColor = Panel4.BackColor
        Label4.BackColor = Panel4.BackColor
        Label5.BackColor = Panel4.BackColor

        Label2.ForeColor = Color.Black
        Label3.ForeColor = Color.Black
        Label4.ForeColor = Color.Black
        Label5.ForeColor = Color.Black
    End Sub
    ''' <summary>
    ''' Panel6 moves to 8 pixels above the focused box and spans 304 pixels from the left edge,
    ''' giving a highlight band. For example, a box at Top 120 puts Panel6 at 112.
    ''' </summary>
    Private Sub PanelScroll(TextBox As TextBox)
        Dim pos As Integer = TextBox.Top - 8
        Dim Width As Integer = 304
        Panel6.Top = pos
        Panel6.Width = Width
        Panel6.Left = 0
    End Sub
    ''' <summary>
    ''' Each field's GotFocus shows its illustration, highlights its label with Panel5's back colour
    ''' and white text, and moves the band. Wizard_Load gives Panel4 and Panel5 the same colour, so
    ''' the highlight shows mainly through the text colour.
    ''' </summary>
    Private Sub TextBox1_GotFocus(sender As Object, e As EventArgs) Handles TextBox1.GotFocus
        PictureBox5.Image = NoOfAnnulars
        Me.ResetLabelBackColours()

        Label2.BackColor = Panel5.BackColor

        Label2.ForeColor = Color.White
        Me.PanelScroll(TextBox1)
    End Sub
    Private Sub TextBox2_GotFocus(sender As Object, e As EventArgs) Handles TextBox2.GotFocus
        PictureBox5.Image = AnnularWidth
        Me.ResetLabelBackColours()

        Label3.BackColor = Panel5.BackColor
        Label3.ForeColor = Color.White
        Me.PanelScroll(TextBox2)
    End Sub
    Private Sub TextBox3_GotFocus(sender As Object, e As EventArgs) Handles TextBox3.GotFocus
        PictureBox5.Image = Angle
        Me.ResetLabelBackColours()

        Label4.BackColor = Panel5.BackColor

        Label4.ForeColor = Color.White
        Me.PanelScroll(TextBox3)


    End Sub

    Private Sub TextBox4_GotFocus(sender As Object, e As EventArgs) Handles TextBox4.GotFocus
        PictureBox5.Image = InnerRadius
        Me.ResetLabelBackColours()

        Label5.BackColor = Panel5.BackColor
        Label5.ForeColor = Color.White
        Me.PanelScroll(TextBox4)
    End Sub
    ''' <summary>
    ''' Each case hides every link panel except the one its caller shows. Case 1 keeps Panel7, 2
    ''' keeps Panel8, 3 keeps Panel9, 4 keeps Panel10, 5 keeps Panel13 and 0 keeps Panel15. Any
    ''' other number changes nothing.
    ''' </summary>
    Private Sub HidePanelLinkers(buttonNumber As Integer)
        'This methos will turn off each panels instance 
        Dim TheButton As Integer = buttonNumber
        Select Case TheButton
            Case 0 'NONE
                Panel7.Visible = False
                Panel8.Visible = False
                Panel9.Visible = False 'FM (classic)
                Panel10.Visible = False
                Panel13.Visible = False
            Case 1 'buton on new tank
                Panel8.Visible = False
                Panel9.Visible = False 'FM (classic)
                Panel10.Visible = False
                Panel13.Visible = False
                Panel15.Visible = False
            Case 2 'Button on Load tank
                Panel10.Visible = False
                Panel7.Visible = False
                Panel9.Visible = False 'FM (classic)
                Panel13.Visible = False
                Panel15.Visible = False
            Case 3 'button on VS/VS2/VS2i
                Panel7.Visible = False
                Panel10.Visible = False
                Panel8.Visible = False
                Panel13.Visible = False
                Panel15.Visible = False

            Case 4 'New Demo Tank
                Panel7.Visible = False
                Panel8.Visible = False
                Panel9.Visible = False 'FM (classic)
                Panel13.Visible = False
                Panel15.Visible = False

            Case 5 'FM3D Button
                Panel7.Visible = False
                Panel8.Visible = False
                Panel9.Visible = False 'FM (classic)
                Panel10.Visible = False
                Panel15.Visible = False

        End Select
    End Sub
    Private Sub Button1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Button1.MouseMove
        ' The Visible test makes each hover do its work only on first entry, not on every mouse
        ' move over the button.
        If Panel7.Visible = False Then
            Panel7.Visible = True
            HidePanelLinkers(1)
        End If
    End Sub


    Private Sub Button2_MouseMove(sender As Object, e As MouseEventArgs) Handles Button2.MouseMove
        If Panel8.Visible = False Then
            Panel8.Visible = True
            HidePanelLinkers(2)
        End If
    End Sub
    Private Sub Button3_MouseMove(sender As Object, e As MouseEventArgs) Handles Button3.MouseMove
        If Panel9.Visible = False Then
            Panel9.Visible = True
            HidePanelLinkers(3)
        End If
    End Sub

    Private Sub PictureBox2_MouseMove(sender As Object, e As MouseEventArgs) Handles PictureBox2.MouseMove
        If Panel7.Visible = False Then
            Panel7.Visible = True
            HidePanelLinkers(1)
        End If
    End Sub

    Private Sub BtnImportFM3D_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles BtnImportFM3D.MouseMove, Button9.MouseMove
        If Panel13.Visible = False Then
            Panel13.Visible = True
            HidePanelLinkers(5)
        End If
    End Sub

    ''' <summary>
    ''' This returns quietly while FormParent is Nothing; the Try also swallows any failure from the
    ''' main form's radio button.
    ''' </summary>
    Private Sub RadioButton2_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton2.CheckedChanged
        Try
            If FormParent Is Nothing Then Exit Sub
            FormParent.RadioButton21.Checked = False
        Catch ex As Exception

        End Try
    End Sub

    Private Sub RadioButton1_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton1.CheckedChanged
        Try
            FormParent.RadioButton21.Checked = True
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Choosing no annular plates clears both annular drawing switches, selects RadioButton23 on
    ''' the main form and closes the wizard.
    ''' </summary>
    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        AppruancesCheck = False
        DrawAnnularPlate = False
        FormParent.enableForm(0)
        FormParent.RadioButton23.Checked = True
        Me.Close()

    End Sub
    ''' <summary>
    ''' Getting focus, resizing or changing size each bring the wizard in front of the main form.
    ''' </summary>
    Protected Overrides Sub OnGotFocus(e As EventArgs)
        Me.BringToFront()

    End Sub
    Protected Overrides Sub OnResize(e As EventArgs)
        Try
            Me.BringToFront()
        Catch ex As Exception

        End Try
    End Sub

    Protected Overrides Sub OnSizeChanged(e As EventArgs)
        Try
            Me.BringToFront()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Close comes first and its closing handlers call enableForm. disableForm follows, so the main
    ''' form is disabled while LoadTestExample loads the example tank. Button7, the demo-only
    ''' button, does the same.
    ''' </summary>
    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        Me.Close()
        FormParent.disableForm()
        FormParent.LoadTestExample()
    End Sub

    Private Sub Button5_MouseMove(sender As Object, e As MouseEventArgs) Handles Button5.MouseMove

        If Panel10.Visible = False Then
            Panel10.Visible = True
            HidePanelLinkers(4)

        End If

    End Sub

    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click
        Me.Close()
        FormParent.disableForm()
        FormParent.LoadTestExample()
    End Sub
    Private Sub Wizard_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        'This closes the current form and highlights closed effects on the main form.
        Dim Effects As New Close_Form_effects
        Effects.close_form(Me)
    End Sub

    ''' <summary>
    ''' Every themed panel gets the shared background and light foreground colours at load time
    ''' rather than in the constructor.
    ''' </summary>
    Private Sub Wizard_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        'code for assignig background colours on panels.
        Panel1.BackColor = Colour_BackColour
        Panel1.ForeColor = Colour_ForeColourLight

        Panel11.BackColor = Colour_BackColour
        Panel11.ForeColor = Colour_ForeColourLight
        Panel12.BackColor = Colour_BackColour
        Panel12.ForeColor = Colour_ForeColourLight

        Panel14.BackColor = Colour_BackColour
        Panel14.ForeColor = Colour_ForeColourLight

        Panel16.BackColor = Colour_BackColour
        Panel16.ForeColor = Colour_ForeColourLight
        Panel17.BackColor = Colour_BackColour
        Panel17.ForeColor = Colour_ForeColourLight

        Panel18.BackColor = Colour_BackColour
        Panel18.ForeColor = Colour_ForeColourLight
        Panel19.BackColor = Colour_BackColour
        Panel19.ForeColor = Colour_ForeColourLight

        Panel2.BackColor = Colour_BackColour
        Panel2.ForeColor = Colour_ForeColourLight
        Panel3.BackColor = Colour_BackColour
        Panel3.ForeColor = Colour_ForeColourLight

        Panel4.BackColor = Colour_BackColour
        Panel4.ForeColor = Colour_ForeColourLight
        Panel5.BackColor = Colour_BackColour
        Panel5.ForeColor = Colour_ForeColourLight
        Panel6.BackColor = Colour_BackColour
        Panel6.ForeColor = Colour_ForeColourLight


    End Sub

    ''' <summary>
    ''' This runs on every close, including after Button6 and Button4. Fewer than three plates, such
    ''' as the 0 that Import3D can prefill, select RadioButton23 and switch off the main form's
    ''' annular trackbar, buttons, labels and panels.
    ''' </summary>
    Private Sub Wizard_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        FormParent.enableForm(0)
        If TankData.Tank.Annular.NoOfPlates < 3 Then
            FormParent.RadioButton23.Checked = True
            FormParent.Panel41.Enabled = False
            FormParent.TrackBar6.Enabled = False
            FormParent.Button23.Enabled = False
            FormParent.Label26.Enabled = False
            FormParent.Panel41.Enabled = False
            FormParent.Label121.Enabled = False
            FormParent.Panel46.Enabled = False
            FormParent.Button34.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' This method has no Handles clause; Button9's clicks and mouse moves go to the FM3D handlers
    ''' above.
    ''' </summary>
    Private Sub Button9_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Return
    End Sub

    Private Sub Button9_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If Panel10.Visible = False Then
            Panel10.Visible = True
            HidePanelLinkers(4)
        End If
    End Sub

    Private Sub PictureBox3_Click(sender As Object, e As EventArgs) Handles PictureBox3.Click
        Return
    End Sub

    ''' <summary>
    ''' The generator runs from a TankFileGenerator folder relative to the current directory, so the
    ''' current directory is switched there for the launch. Afterwards it is set to the
    ''' application's startup folder. If the exe is missing, exitCode stays 0 and nothing else
    ''' happens.
    ''' </summary>
    Private Sub Button10_Click(sender As Object, e As EventArgs) Handles Button10.Click
        Dim exitCode As Int32
        Dim ExportFolder3D As String

        ExportFolder3D = ".\TankFileGenerator"
        Directory.CreateDirectory(ExportFolder3D)
        Dim target As String = Application.StartupPath
        FileIO.FileSystem.CurrentDirectory = ExportFolder3D
        If FileIO.FileSystem.FileExists(".\TankFileGenerator.exe") Then
            Dim proc = Diagnostics.Process.Start(".\TankFileGenerator.exe")
            ' The wait blocks the UI thread until the generator exits; Integer.MaxValue
            ' milliseconds is about 24.8 days.
            proc.WaitForExit(Integer.MaxValue)
            exitCode = proc.ExitCode
        End If
        FileIO.FileSystem.CurrentDirectory() = target
        ' An exit code of 1 is taken to mean that a tank was generated. The first .fm2 file found
        ' anywhere under the user profile's TankFileGenerator\Generated_Tank folder is then
        ' imported.
        If exitCode = 1 Then
            Dim AppName = "TankFileGenerator"
            Dim tankName = "Generated_Tank"
            Dim UserFolder = System.Environment.GetFolderPath(Environment.SpecialFolder.UserProfile)
            Dim tankPath As String = System.IO.Path.Combine(UserFolder, AppName)
            Dim directoryString = System.IO.Path.Combine(tankPath, tankName)
            'check if the file generated by the savefiledialog

            Dim results = FileIO.FileSystem.GetFiles(directoryString, FileIO.SearchOption.SearchAllSubDirectories, "*.fm2")
            If results.Count > 0 Then
                ' The last backslash-separated part is the file name. For example,
                ' "Generated_Tank\T1.fm2" gives "T1.fm2", which is joined back onto
                ' directoryString.
                Dim Str() = Split(results.Item(0), "\")

                ' The override flag tells ImportVS not to reopen the wizard or Panel4. The flag is
                ' cleared after the import and again at the end, so that it never outlives this
                ' click.
                OverrideImport_Flag = True
                OverrideImport_DirectoryString = System.IO.Path.Combine(directoryString, Str(Str.Count() - 1).ToString())
                Me.Visible = False
                ImportVS()
                OverrideImport_Flag = False
                Me.Close()
            End If
        End If
        OverrideImport_Flag = False
    End Sub

    ''' <summary>
    ''' Unlike the other hovers, this one hides the other link panels before showing Panel15; case 0
    ''' leaves Panel15 untouched.
    ''' </summary>
    Private Sub Button10_MouseMove(sender As Object, e As MouseEventArgs) Handles Button10.MouseMove
        If Panel15.Visible = False Then
            HidePanelLinkers(0)
            Panel15.Visible = True
        End If
    End Sub


    Private Sub PictureBox2_Click(sender As Object, e As EventArgs) Handles PictureBox2.Click

    End Sub

    Private Sub Panel12_Paint(sender As Object, e As PaintEventArgs) Handles Panel12.Paint

    End Sub
End Class
