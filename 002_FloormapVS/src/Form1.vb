' Runs the startup splash fade from a timer tick counter, sizes the main form to the primary
' monitor and lays out its picture boxes, and loads the embedded images, cursors and icon into
' shared attributes and controls. The splash form S and WindowsVersion must be assigned before the
' timer starts ticking, since the tick handler uses S on its first tick and WindowsVersion once
' the count passes 70. Several images are shared between controls and the shared attribute holder.
' The shared progress fields pass state between a worker thread and the form's polling loop.
Imports MilaBex

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Tick counter for the splash sequence. Zero shows the splash, the count then steps by 2 up to
    ''' 70, then by 1 while fading, and the form closes once it reaches 100.
    ''' </summary>
    Dim TimerCount As Integer
    Dim WindowsVersion As Version
    ''' <summary>
    ''' Splash form shown and faded by TimerEventProcessor.
    ''' </summary>
    Dim S As Splash
    ''' <summary>
    ''' Progress of the running load, import, save or export: written by the worker thread and
    ''' read by the polling loop that fills the Progress form. Shared, so every caller sees the
    ''' same values.
    ''' </summary>
    Public Shared ProgVal As Integer
    Public Shared UpperLabel As String
    Public Shared LowerLabel As String
    ''' <summary>
    ''' Set from the embedded icon in LoadPictures. Stays Nothing if that icon fails to load.
    ''' </summary>
    Public Shared AppIcon As System.Drawing.Icon
    ''' <summary>
    ''' Fill of the picture reference markers drawn on the tank, plate and annular views.
    ''' </summary>
    Public Image_Ref_brush As Brush = New SolidBrush(Color.Blue)

    ''' <summary>
    ''' Ratio of the primary monitor size to PictureBox1, stored as an Integer. For example, a width
    ''' of 1920 over 640 gives 3, and fractional ratios are rounded.
    ''' </summary>
    Dim DefaultHeight As Integer
    Dim DefaultWidth As Integer
    ''' <summary>
    ''' Both cursors are built from embedded .cur resources in LoadPictures.
    ''' </summary>
    Dim PlateCursor As Cursor
    Dim BlankCursor As Cursor
    Dim img As Bitmap

    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox5 As System.Windows.Forms.PictureBox
    Friend WithEvents UnitsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MillimetersToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ImperialToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label67 As System.Windows.Forms.Label
    Friend WithEvents Label106 As System.Windows.Forms.Label
    Friend WithEvents Label188 As System.Windows.Forms.Label
    Friend WithEvents ImperialftToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label189 As System.Windows.Forms.Label
    Friend WithEvents Button71 As System.Windows.Forms.Button
    Friend WithEvents Label190 As System.Windows.Forms.Label
    Friend WithEvents ComboBox17 As System.Windows.Forms.ComboBox
    Friend WithEvents MenuItem107 As System.Windows.Forms.MenuItem
    Friend WithEvents RadioButton38 As System.Windows.Forms.RadioButton
    Friend WithEvents CheckBox24 As System.Windows.Forms.CheckBox
    Friend WithEvents Panel64 As System.Windows.Forms.Panel
    Friend WithEvents MenuItem108 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem109 As System.Windows.Forms.MenuItem
    Friend WithEvents CheckBox25 As System.Windows.Forms.CheckBox
    Friend WithEvents MenuItem110 As System.Windows.Forms.MenuItem
    Friend WithEvents Label191 As System.Windows.Forms.Label
    Friend WithEvents MenuItem111 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem112 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem113 As System.Windows.Forms.MenuItem
    Friend WithEvents UnregisterThisSoftwareToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ActivateThisSoftwareToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Panel65 As System.Windows.Forms.Panel
    Friend WithEvents Button72 As System.Windows.Forms.Button
    Friend WithEvents Label194 As System.Windows.Forms.Label
    Friend WithEvents Label192 As System.Windows.Forms.Label
    Friend WithEvents Label193 As System.Windows.Forms.Label
    Friend WithEvents Button73 As System.Windows.Forms.Button
    Friend WithEvents Label196 As System.Windows.Forms.Label
    Friend WithEvents Label195 As System.Windows.Forms.Label
    Friend WithEvents TrackBar24 As System.Windows.Forms.TrackBar
    Friend WithEvents Timer_MouseHover As System.Windows.Forms.Timer
    Friend WithEvents Label197 As System.Windows.Forms.Label
    Friend WithEvents Panel_DefectList As System.Windows.Forms.Panel
    Friend WithEvents Button_Export_List As System.Windows.Forms.Button
    Friend WithEvents TableLayoutPanel_ExportDefectList As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Button_Export_JSON As System.Windows.Forms.Button
    Friend WithEvents Button_Export_Excel As System.Windows.Forms.Button
    Friend WithEvents DiscontinuityListExportAllToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

    Public Sub TimerEventProcessor(ByVal myObject As Object, ByVal myEventArgs As EventArgs)

        ' Trace: the first tick shows the splash and sets the count to 1. The next 35 ticks raise
        ' it by 2, giving 71. From then on each tick adds 1, so 71 becomes 72 with opacity 1 -
        ' 2/30 ≈ 0.93, and 99 becomes 100 with opacity 0. The following tick takes the last
        ' branch.
        Select Case TimerCount
            Case 0
                S.StartPosition = FormStartPosition.CenterScreen
                TimerCount += 1
                S.Show()
                S.Refresh()
                S.Update()
            Case Is <= 70
                TimerCount += 2
            Case Is < 100
                TimerCount += 1
                ' On a Windows major version below 5 the opacity is left untouched, so the splash
                ' stays fully opaque until the form closes.
                If WindowsVersion.Major < 5 Then
                Else
                    S.Opacity = 1.0 - ((TimerCount - 70) / 30)
                End If
            Case Is >= 100
                ' The shared exit flag is raised before this form, not the splash, is closed.
                Common.CommonAtt.TimerExit = True
                Me.Close()
        End Select

    End Sub

    Public Sub setupDesktop()

        ' **** SCREEN SIZE ******
        Dim ScreenSize As System.Drawing.Size
        ScreenSize = SystemInformation.PrimaryMonitorSize

        ' These ratios use the monitor size before the form is resized below.
        DefaultWidth = ScreenSize.Width / PictureBox1.Width
        DefaultHeight = ScreenSize.Height / PictureBox1.Height

        Dim DefaultScreenHeight As Integer = ScreenSize.Height
        Dim DefaultScreenWidth As Integer = ScreenSize.Width
        ' The form is made as large as the whole primary monitor.
        Me.Width = DefaultScreenWidth
        Me.Height = DefaultScreenHeight
        ' End stops the process at once, so a screen narrower than 800 pixels never reaches the
        ' layout code below.
        If Width < 800 Then
            MsgBox("Screen Size is less than 800x600, Please adjust Desktop resolution to minimum size", MsgBoxStyle.Critical, "Screen Size Exception")
            End
        End If

        StartPosition = FormStartPosition.CenterScreen
        Set_Title()

        ' PictureBox9 fills the strip to the right of PictureBox1. For example, on a 1920 screen
        ' with a 1280 picture box it gets 640.
        PictureBox9.Width = Me.Width - PictureBox1.Width
        PictureBox9.Height = PictureBox1.Height


    End Sub

    Public Sub LoadPictures()

        ' Any failure is swallowed by the outer Catch, and every resource after the failing one
        ' stays unset.
        Try
            Dim myAssembly As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()

            Dim _imageNames = myAssembly.GetManifestResourceNames()

            '* PICTURE BOX 1 MAIN PICTURE
            PictureBox1.SizeMode = PictureBoxSizeMode.StretchImage
            ' Resource names are the assembly name, a dot and the file name. A wrong name gives a
            ' Nothing stream, and Image.FromStream then throws into the outer Catch.
            Dim input = myAssembly.GetManifestResourceStream(Common.CommonAtt.AssemblyName & ".SIMS Background 2.png")

            Common.CommonAtt.Background = Image.FromStream(input)

            PictureBox1.Image = Common.CommonAtt.Background
            PictureBox1.Refresh()
            ' DoEvents lets the background paint before the remaining resources are loaded.
            Application.DoEvents()

            input = myAssembly.GetManifestResourceStream(Common.CommonAtt.AssemblyName & ".Blank.png")
            Common.CommonAtt.BlankBackground = Image.FromStream(input)

            '* PROGRESS LOGO FOR BOTTOM RIGHT SIDE
            Dim LOGOinput = myAssembly.GetManifestResourceStream(Common.CommonAtt.AssemblyName & ".milabex-logo.png")
            Common.CommonAtt.ProgressLOGO = Image.FromStream(LOGOinput)
            ' The printing logo reads its own stream instead of sharing LOGOinput with
            ' ProgressLOGO.
            Printing.SilverLogo = Image.FromStream(myAssembly.GetManifestResourceStream(Common.CommonAtt.AssemblyName & ".milabex-logo.png"))

            '* CURSOR FOR PICTURE BOX 1
            Dim Cursorinput = myAssembly.GetManifestResourceStream(Common.CommonAtt.AssemblyName & ".Cursor1.cur")
            PlateCursor = New Cursor(Cursorinput)

            Dim CursorEmptyinput = myAssembly.GetManifestResourceStream(Common.CommonAtt.AssemblyName & ".Cursor_Blank.cur")
            BlankCursor = New Cursor(CursorEmptyinput)

            '* MAIN CLOCK LOGO
            Dim MAINLOGOinput = myAssembly.GetManifestResourceStream(Common.CommonAtt.AssemblyName & ".milabex-logo-rotated.jpg")
            Common.CommonAtt.MainLOGO = Image.FromStream(MAINLOGOinput)

            Dim COMPANYLOGOinput = myAssembly.GetManifestResourceStream(Common.CommonAtt.AssemblyName & ".milabex-logo.png")
            Common.CommonAtt.CompanyLogo = Image.FromStream(COMPANYLOGOinput)

            Dim input7 = myAssembly.GetManifestResourceStream(Common.CommonAtt.AssemblyName & ".milabex-logo.png")

            img = System.Drawing.Bitmap.FromStream(input7)

            input7.Close()
            ' This inner Try lets a failed icon load leave the form's existing icon in place while
            ' loading continues.
            Try

                Dim input8 = myAssembly.GetManifestResourceStream(Common.CommonAtt.AssemblyName & ".TankIcon.ico")
                AppIcon = New Drawing.Icon(input8)
                Me.Icon = AppIcon
            Catch ex As Exception

            End Try

            ' PictureBox7 and PictureBox5 display the same ProgressLOGO image instance.
            PictureBox7.SizeMode = PictureBoxSizeMode.StretchImage
            PictureBox7.Image = Common.CommonAtt.ProgressLOGO
            PictureBox5.SizeMode = PictureBoxSizeMode.StretchImage
            PictureBox5.Image = Common.CommonAtt.ProgressLOGO

            '* CREATE BACKGROUND FOR UNUSED PICTUREBOX PICTUREBOX
            Common.CommonAtt.SideLOGO = CType(Common.CommonAtt.BlankBackground.Clone(), Bitmap)
            PictureBox9.SizeMode = PictureBoxSizeMode.StretchImage
            PictureBox9.Image = Common.CommonAtt.SideLOGO

        Catch ex As Exception

        End Try

    End Sub


End Class
