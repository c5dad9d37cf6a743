' Builds and prepares the main window at start-up. The constructor shows a splash screen, checks
' the licence and creates the designer controls. It then runs the setup routines in a fixed order
' (desktop, colours, pictures, default variables, collapsed group boxes, print margins) and loads
' the saved settings last. Most of these routines write defaults into the shared Common.CommonAtt
' store. Saved settings are JSON in Settings.dat in the working directory and are read after the
' defaults, so they override the units chosen here. The last two methods switch the shared
' measurement values between a VS2 machine and a 3D import at one of four resolutions.
Imports System.Reflection
Imports System.IO
Imports System.Messaging
Imports Newtonsoft.Json
Imports System.Drawing.Drawing2D

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region " Classes and Structures "


#End Region

    ''' <summary>
    ''' Returns True only when a default printer exists. On each early exit the function keeps its
    ''' default of False and disables the two print menu items. Any exception thrown after the
    ''' printer check is swallowed by the outer catch.
    ''' </summary>
    Public Function SetupPrintMargins() As Boolean

        ' Applied to all four sides. Margins of the standard PageSettings are in hundredths of an
        ' inch, so 39 is about 0.39 inch, roughly 9.9 mm.
        Dim MillMargin As Integer = 39

        Try
            Dim pd As New System.Drawing.Printing.PrinterSettings

            Dim prnNameStr As String

            Try
                ' Reading PrinterName is the probe for whether any printer exists; the catch
                ' treats a throw here as no printer installed.
                prnNameStr = pd.PrinterName
            Catch ex As Exception ' No printers found on system
                Common.CommonAtt.PrinterAvailable = False
                MenuItem17.Enabled = False
                PrintReportToolStripMenuItem.Enabled = False
                Exit Function
            End Try

            ' PrinterSettings reports this text (Mono: an empty name) when no default printer is
            ' set, so it is treated the same as having no printers.
            If prnNameStr = "<no default printer>" Or prnNameStr = "" Then
                Common.CommonAtt.PrinterAvailable = False
                MenuItem17.Enabled = False
                PrintReportToolStripMenuItem.Enabled = False
                Exit Function
            Else
                Common.CommonAtt.PrinterAvailable = True
            End If

            SetupPrintMargins = True

            ' The Printing helper is built around PictureBox1. The default printer's paper size is
            ' copied into its page settings before the margins are set.
            Dim PRT As New Printing(PictureBox1)

            PRT.PageSettings.PaperSize = pd.DefaultPageSettings.PaperSize

            PRT.PageSettings.Margins.Bottom = MillMargin
            PRT.PageSettings.Margins.Top = MillMargin
            PRT.PageSettings.Margins.Left = MillMargin
            PRT.PageSettings.Margins.Right = MillMargin

            ' With OriginAtMargins on, drawing coordinates start at the margin corner rather than
            ' at the physical corner of the page, so the 39 margin shifts every printed item.
            PRT.DocTank.OriginAtMargins = True


        Catch
        End Try
    End Function

    ''' <summary>
    ''' Sets the shared palette in Common.CommonAtt first and then paints each tab, panel, radio
    ''' button, group box, track bar and button from it. The palette lines must therefore stay ahead
    ''' of the control lines.
    ''' </summary>
    Public Sub ChooseColours()

        Dim ColourClass As New ColourClass()

        Common.CommonAtt.Colour_BackColour = Color.FromArgb(84, 22, 109)       'for panels and back colours
        Common.CommonAtt.Colour_ButtonColour = Color.FromArgb(49, 175, 74)      'for buttons
        Common.CommonAtt.Colour_SelectedButtonColour = Color.Red
        Common.CommonAtt.Colour_ForeColourLight = Color.White
        Common.CommonAtt.Colour_ForeColourDark = Color.Black
        Common.CommonAtt.Colour_GroupBoxBackColour = Color.White
        Common.CommonAtt.Colour_GroupBoxForeColour = Color.Black

        BackColor = Common.CommonAtt.Colour_BackColour
        ForeColor = Common.CommonAtt.Colour_ForeColourDark

        Tank_View.BackColor = Common.CommonAtt.Colour_BackColour
        Tank_View.ForeColor = Common.CommonAtt.Colour_ForeColourDark
        Plate_View.BackColor = Common.CommonAtt.Colour_BackColour
        Plate_View.ForeColor = Common.CommonAtt.Colour_ForeColourDark
        Edit_Data.BackColor = Common.CommonAtt.Colour_BackColour
        Edit_Data.ForeColor = Common.CommonAtt.Colour_ForeColourDark
        Tank_Comparison.BackColor = Common.CommonAtt.Colour_BackColour
        Tank_Comparison.ForeColor = Common.CommonAtt.Colour_ForeColourDark

        Plate_Comparison.BackColor = Common.CommonAtt.Colour_BackColour
        Plate_Comparison.ForeColor = Common.CommonAtt.Colour_ForeColourDark
        Tank_Customisation.BackColor = Common.CommonAtt.Colour_BackColour
        Tank_Customisation.ForeColor = Common.CommonAtt.Colour_ForeColourDark
        Weld_Inspection.BackColor = Common.CommonAtt.Colour_BackColour
        Weld_Inspection.ForeColor = Common.CommonAtt.Colour_ForeColourDark

        Panel1.BackColor = Common.CommonAtt.Colour_BackColour       'back panels
        Panel1.ForeColor = Common.CommonAtt.Colour_ForeColourDark

        ' Panel8 is the one back panel given light text instead of dark.
        Panel8.BackColor = Common.CommonAtt.Colour_BackColour
        Panel8.ForeColor = Common.CommonAtt.Colour_ForeColourLight

        Panel2.BackColor = Common.CommonAtt.Colour_BackColour       'back panels
        Panel2.ForeColor = Common.CommonAtt.Colour_ForeColourDark
        Panel3.BackColor = Common.CommonAtt.Colour_BackColour       'back panels
        Panel3.ForeColor = Common.CommonAtt.Colour_ForeColourDark
        Panel4.BackColor = Common.CommonAtt.Colour_BackColour       'back panels
        Panel4.ForeColor = Common.CommonAtt.Colour_ForeColourDark
        Panel7.BackColor = Common.CommonAtt.Colour_BackColour       'back panels
        Panel7.ForeColor = Common.CommonAtt.Colour_ForeColourDark
        Panel5.BackColor = Common.CommonAtt.Colour_BackColour       'back panels
        Panel5.ForeColor = Common.CommonAtt.Colour_ForeColourDark
        Panel6.BackColor = Common.CommonAtt.Colour_BackColour       'back panels
        Panel6.ForeColor = Common.CommonAtt.Colour_ForeColourDark

        Panel43.BackColor = Common.CommonAtt.Colour_BackColour
        Panel43.ForeColor = Common.CommonAtt.Colour_ForeColourDark

        RadioButton19.BackColor = Common.CommonAtt.Colour_BackColour       'radiobuttons
        RadioButton19.ForeColor = Common.CommonAtt.Colour_ForeColourLight
        RadioButton20.BackColor = Common.CommonAtt.Colour_BackColour
        RadioButton20.ForeColor = Common.CommonAtt.Colour_ForeColourLight

        GroupBox28.BackColor = Common.CommonAtt.Colour_BackColour      'groupboxes
        GroupBox28.ForeColor = Common.CommonAtt.Colour_ForeColourLight
        GroupBox29.BackColor = Common.CommonAtt.Colour_BackColour
        GroupBox29.ForeColor = Common.CommonAtt.Colour_ForeColourLight

        TrackBar20.BackColor = Common.CommonAtt.Colour_BackColour
        TrackBar20.ForeColor = Common.CommonAtt.Colour_ForeColourLight
        TrackBar22.BackColor = Common.CommonAtt.Colour_BackColour
        TrackBar22.ForeColor = Common.CommonAtt.Colour_ForeColourLight


        Button1.BackColor = Common.CommonAtt.Colour_ButtonColour      'buttons
        Button1.ForeColor = Common.CommonAtt.Colour_ForeColourLight
        Button2.BackColor = Common.CommonAtt.Colour_ButtonColour
        Button2.ForeColor = Common.CommonAtt.Colour_ForeColourLight
        Button3.BackColor = Common.CommonAtt.Colour_ButtonColour
        Button3.ForeColor = Common.CommonAtt.Colour_ForeColourLight
        Button4.BackColor = Common.CommonAtt.Colour_ButtonColour
        Button4.ForeColor = Common.CommonAtt.Colour_ForeColourLight
        Button5.BackColor = Common.CommonAtt.Colour_ButtonColour
        Button5.ForeColor = Common.CommonAtt.Colour_ForeColourLight
        Button6.BackColor = Common.CommonAtt.Colour_ButtonColour
        Button6.ForeColor = Common.CommonAtt.Colour_ForeColourLight
        Button7.BackColor = Common.CommonAtt.Colour_ButtonColour
        Button7.ForeColor = Common.CommonAtt.Colour_ForeColourLight
        Button8.BackColor = Common.CommonAtt.Colour_ButtonColour
        Button8.ForeColor = Common.CommonAtt.Colour_ForeColourLight
        Button9.BackColor = Common.CommonAtt.Colour_ButtonColour
        Button9.ForeColor = Common.CommonAtt.Colour_ForeColourLight
        Button10.BackColor = Common.CommonAtt.Colour_ButtonColour
        Button10.ForeColor = Common.CommonAtt.Colour_ForeColourLight
        Button11.BackColor = Common.CommonAtt.Colour_ButtonColour
        Button11.ForeColor = Common.CommonAtt.Colour_ForeColourLight
        Button12.BackColor = Common.CommonAtt.Colour_ButtonColour
        Button12.ForeColor = Common.CommonAtt.Colour_ForeColourLight
        Button13.BackColor = Common.CommonAtt.Colour_ButtonColour
        Button13.ForeColor = Common.CommonAtt.Colour_ForeColourLight
        Button14.BackColor = Common.CommonAtt.Colour_ButtonColour
        Button14.ForeColor = Common.CommonAtt.Colour_ForeColourLight
        Button15.BackColor = Common.CommonAtt.Colour_ButtonColour
        Button15.ForeColor = Common.CommonAtt.Colour_ForeColourLight
        Button16.BackColor = Common.CommonAtt.Colour_ButtonColour
        Button16.ForeColor = Common.CommonAtt.Colour_ForeColourLight
        Button17.BackColor = Common.CommonAtt.Colour_ButtonColour
        Button17.ForeColor = Common.CommonAtt.Colour_ForeColourLight
        Button18.BackColor = Common.CommonAtt.Colour_ButtonColour
        Button18.ForeColor = Common.CommonAtt.Colour_ForeColourLight
        Button19.BackColor = Common.CommonAtt.Colour_ButtonColour
        Button19.ForeColor = Common.CommonAtt.Colour_ForeColourLight
        Button25.BackColor = Common.CommonAtt.Colour_ButtonColour
        Button25.ForeColor = Common.CommonAtt.Colour_ForeColourLight
        Button49.BackColor = Common.CommonAtt.Colour_ButtonColour
        Button49.ForeColor = Common.CommonAtt.Colour_ForeColourLight
        Button47.BackColor = Common.CommonAtt.Colour_ButtonColour
        Button47.ForeColor = Common.CommonAtt.Colour_ForeColourLight
        Button62.BackColor = Common.CommonAtt.Colour_ButtonColour
        Button62.ForeColor = Common.CommonAtt.Colour_ForeColourLight
        Button39.BackColor = Common.CommonAtt.Colour_ButtonColour
        Button39.ForeColor = Common.CommonAtt.Colour_ForeColourLight

        Button18.BackColor = Common.CommonAtt.Colour_ButtonColour
        Button18.ForeColor = Common.CommonAtt.Colour_ForeColourLight

        Button18.BackColor = Common.CommonAtt.Colour_ButtonColour
        Button18.ForeColor = Common.CommonAtt.Colour_ForeColourLight

        ' The nine Less colours, the plate colour, the coordinate text colour and the reference
        ' colour are all read from designer colours of panels. Changing one of them means changing
        ' that panel's BackColor in the designer. Less20 and the track colour both come from
        ' Panel18.
        ColourClass.Colour.Less20 = Panel18.BackColor
        ColourClass.Colour.Less30 = Panel9.BackColor
        ColourClass.Colour.Less40 = Panel10.BackColor
        ColourClass.Colour.Less50 = Panel11.BackColor
        ColourClass.Colour.Less60 = Panel12.BackColor
        ColourClass.Colour.Less70 = Panel13.BackColor
        ColourClass.Colour.Less80 = Panel14.BackColor
        ColourClass.Colour.Less90 = Panel15.BackColor
        ColourClass.Colour.Less100 = Panel16.BackColor
        Common.CommonAtt.PlateColour = Panel17.BackColor
        Common.CommonAtt.TrackColour = Color.FromArgb(128, Panel18.BackColor)     'opaque 50%
        Common.CommonAtt.CoordinateText = Panel23.BackColor

        Common.CommonAtt.RefColour = Panel35.BackColor

        ' TrackColourTransparent keeps the track's RGB but sets alpha to 0, which makes it fully
        ' transparent. For example, a track RGB of (10,20,30) gives ARGB (0,10,20,30).
        Dim Red As Integer = Common.CommonAtt.TrackColour.R
        Dim Green As Integer = Common.CommonAtt.TrackColour.G
        Dim Blue As Integer = Common.CommonAtt.TrackColour.B

        Common.CommonAtt.TrackColourTransparent = Drawing.Color.FromArgb(0, Red, Green, Blue)

        Red = Color.White.R
        Green = Color.White.G
        Blue = Color.White.B

        ' The Not colours are fixed values: opaque white for both back and fore, and black on
        ' light pink for the COMMENT pair.
        Common.CommonAtt.NotBackColor = Color.FromArgb(255, 255, 255, 255)
        Common.CommonAtt.NotForeColor = Color.FromArgb(255, 255, 255, 255)
        Common.CommonAtt.NotCOMMENTForeColor = Color.Black
        Common.CommonAtt.NotCOMMENTBackColor = Color.LightPink

    End Sub


    ''' <summary>
    ''' Puts the default view, unit, threshold, scroll and display flags into Common.CommonAtt and
    ''' sets matching control states. It reads TrackBar1, TrackBar2, TrackBar3 and the size of
    ''' PictureBox1, so it must run after InitializeComponent. LoadSettings runs later and may
    ''' replace the units set here.
    ''' </summary>
    Public Sub initializeVariables()

        Set_Title()

        Control.CheckForIllegalCrossThreadCalls = False


        Common.CommonAtt.CurrentSurface_3D = Common.SurfaceType.Both
        Common.CommonAtt.ExportOptions = New DefectListExportSettings

        ' Metric is the starting unit; UnitTxt, dp and ToInches below are set to match it.
        Common.CommonAtt.CurrentUnits = Common.Unit.Metric

        Common.CommonAtt.UnitTxt = " mm"

        Common.CommonAtt.dp = Common.CommonAtt.dp_mm

        Common.CommonAtt.ToInches = False

        ' CheckOnClick lets each unit menu item toggle its own tick; millimetres starts ticked.
        MillimetersToolStripMenuItem.CheckOnClick = True        'initialise unit radio buttons in the toolbox
        ImperialToolStripMenuItem.CheckOnClick = True

        MillimetersToolStripMenuItem.Checked = True

        Me.KeyPreview = True

        MyBase.IsInputKey(Keys.Shift)

        ' In a non-full build these menu entries are hidden. FULL_VERSION is decided in New before
        ' this runs, from DEMO and the activation check.
        If FULL_VERSION = False Then
            MenuItem5.Enabled = False     'Save_under_another_name
            MenuItem5.Visible = False     'Save_under_another_name
            MenuItem34.Visible = False    ' 3D PLOT
            ImportToolStripMenuItem.Visible = False
            CreateNewTankToolStripMenuItem.Visible = False
            ToolStripSeparator4.Visible = False
            ToolStripSeparator9.Visible = False
        End If

        If TWO_THOUSAND_PLUS = True Then
            MenuItem6.Enabled = False
            MenuItem6.Visible = False
            MenuItem61.Enabled = False
            MenuItem61.Visible = False
            MenuItem62.Enabled = False
            MenuItem62.Visible = False
        End If

        ' For a non-full build these controls are disabled rather than hidden.
        If FULL_VERSION = False Then
            Button4.Enabled = False
            CheckBox13.Enabled = False
            Label140.Enabled = False
            TrackBar19.Enabled = False
        End If

        Common.CommonAtt.MeasurePatchPlateCentre = False

        ' importThreshold starts at 20 with the filter off, and the menu tick is cleared to match.
        Common.CommonAtt.importThreshold = 20
        Common.CommonAtt.FilterOn = False
        MenuItem50.Checked = False

        Common.CommonAtt.ShowNorth = True
        Common.CommonAtt.NorthAngle = 180
        Common.CommonAtt.Trackfill = True
        Common.CommonAtt.OverlayAllDefectsOnTracksPlateView = True
        Common.CommonAtt.PlateToFront = False
        Common.CommonAtt.HideTransverse = False
        Common.CommonAtt.HidePlateTracks = False
        Common.CommonAtt.OverlayAllDefectsOnTracksPrint = True
        Common.CommonAtt.DrawPatchesOnTanks = True
        Common.CommonAtt.DefectCheck = True
        Common.CommonAtt.LoadFlag = False
        Common.CommonAtt.RowPlateText = True
        Common.CommonAtt.TextCheck = True

        Common.CommonAtt.DrawTracksCheckBox = True

        ' Zoom is the trackbar value divided by 10, so a value of 15 gives 1.5. The loss
        ' thresholds take the trackbar values directly as percentages, as the labels below show.
        Common.CommonAtt.ZoomFactor = TrackBar1.Value / 10
        Common.CommonAtt.MaxLossThreshold = TrackBar3.Value
        Common.CommonAtt.MinLossThreshold = TrackBar2.Value

        ' All six scroll ranges are centred on zero, running from -250 to 250, and each value
        ' starts at 0, so panning begins unshifted.
        Common.CommonAtt.HScroll.Value = 0
        Common.CommonAtt.HScroll.Maximum = 250
        Common.CommonAtt.HScroll.Minimum = -250

        Common.CommonAtt.VScroll.Value = 0
        Common.CommonAtt.VScroll.Maximum = 250
        Common.CommonAtt.VScroll.Minimum = -250

        Common.CommonAtt.LayoutHScroll.Value = 0
        Common.CommonAtt.LayoutHScroll.Maximum = 250
        Common.CommonAtt.LayoutHScroll.Minimum = -250

        Common.CommonAtt.LayoutVScroll.Value = 0
        Common.CommonAtt.LayoutVScroll.Maximum = 250
        Common.CommonAtt.LayoutVScroll.Minimum = -250

        Common.CommonAtt.HScrollPlate.Value = 0
        Common.CommonAtt.HScrollPlate.Maximum = 250
        Common.CommonAtt.HScrollPlate.Minimum = -250

        Common.CommonAtt.VScrollPlate.Value = 0
        Common.CommonAtt.VScrollPlate.Maximum = 250
        Common.CommonAtt.VScrollPlate.Minimum = -250

        ' RefPosition starts at the centre of the picture box; for example, 800 by 600 gives 400,
        ' 300.
        RefPosition.X = PictureBox1.Width / 2
        RefPosition.Y = PictureBox1.Height / 2


        Dim s As String

        ' The same text goes to two labels each, so both copies of a threshold read alike, for
        ' example "Maximum Threshold Value: 80 %".
        s = "Maximum Threshold Value: " & TrackBar3.Value & " %"
        Label19.Text = s
        Label43.Text = s
        s = "Minimum Threshold Value: " & TrackBar2.Value & " %"
        Label18.Text = s
        Label44.Text = s
        TrackBar12.Value = PlateZoomDefault
        ' RemoveAt(2) drops the third tab page. The pages after it shift down by one index, so
        ' code that uses tab indexes sees the shortened list.
        TabControl1.Enabled = False         'disable tabs for sensepass
        TabControl1.TabPages.RemoveAt(2)

        Common.CommonAtt.ZoomAppru = 0.7

        Dim sIndex As Integer

        ' The loop is inclusive, giving 361 entries from 0 to 360.
        For sIndex = 0 To 360
            DomainUpDown1.Items.Add(sIndex)
        Next
        ' Assigning the number 0 converts it to the text "0", which matches the first entry.
        DomainUpDown1.Text = 0

        'Legend Font
        Common.CommonAtt.font = New Drawing.Font("arial", 10, FontStyle.Regular)

        Common.CommonAtt.DrawTankPlateReference = True
        Common.CommonAtt.AppruancesCheck = True

        Common.CommonAtt.RowPlateText = True
        Common.CommonAtt.TextCheck = True
        Common.CommonAtt.a3DWindowed = True

        ' Panel44 takes the form's current size; New only maximizes the form after this method
        ' returns.
        Panel44.Width = Me.Width
        Panel44.Height = Me.Height

        Common.CommonAtt.BloatedDefectSize = 10


    End Sub


    ''' <summary>
    ''' Collapses the group boxes. Each one is hidden, given zero height and placed at the bottom
    ''' edge of the button it sits under.
    ''' </summary>
    Private Sub initializeGroupBoxes()

        GroupBox1.Visible = False
        GroupBox2.Visible = False
        GroupBox3.Visible = False
        GroupBox4.Visible = False

        GroupBox1.Height = 0
        GroupBox2.Height = 0
        GroupBox3.Height = 0
        GroupBox4.Height = 0


        GroupBox1.Top = Button1.Bottom
        GroupBox2.Top = Button2.Bottom
        GroupBox3.Top = Button3.Bottom
        GroupBox4.Top = Button4.Bottom

        GroupBox5.Visible = False
        GroupBox6.Visible = False
        GroupBox23.Visible = False
        GroupBox7.Visible = False
        GroupBox20.Visible = False

        GroupBox5.Height = 0
        GroupBox6.Height = 0
        GroupBox23.Height = 0
        GroupBox7.Height = 0
        GroupBox20.Height = 0

        GroupBox5.Top = Button5.Bottom
        GroupBox6.Top = Button6.Bottom
        ' Not every pair shares a number: GroupBox23 sits under Button7, GroupBox7 under Button25
        ' and GroupBox20 under Button39.
        GroupBox23.Top = Button7.Bottom
        GroupBox7.Top = Button25.Bottom
        GroupBox20.Top = Button39.Bottom

        GroupBox26.Visible = False    'copy 3D defects
        GroupBox26.Height = 0
        GroupBox26.Top = Button47.Bottom

        GroupBox49.Visible = False    'copy plate defects to patch
        GroupBox49.Height = 0
        GroupBox49.Top = Button49.Bottom

        GroupBox30.Visible = False    'copy tank to patch 
        GroupBox30.Height = 0         'copy tank to patch
        GroupBox30.Top = Button62.Bottom  'copy tank to patch

        ' GroupBox9 is enabled but still starts hidden like the others.
        GroupBox9.Enabled = True
        GroupBox8.Visible = False
        GroupBox9.Visible = False
        GroupBox10.Visible = False

        GroupBox8.Height = 0
        GroupBox9.Height = 0
        GroupBox10.Height = 0

        GroupBox8.Top = Button8.Bottom
        GroupBox9.Top = Button9.Bottom
        GroupBox10.Top = Button10.Bottom

        GroupBox11.Visible = False
        GroupBox12.Visible = False
        GroupBox13.Visible = False

        GroupBox11.Height = 0
        GroupBox12.Height = 0
        GroupBox13.Height = 0

        GroupBox11.Top = Button11.Bottom
        GroupBox12.Top = Button12.Bottom
        GroupBox13.Top = Button13.Bottom

        GroupBox14.Visible = False
        GroupBox15.Visible = False
        GroupBox16.Visible = False

        GroupBox14.Height = 0
        GroupBox15.Height = 0
        GroupBox16.Height = 0

        GroupBox14.Top = Button14.Bottom
        GroupBox15.Top = Button15.Bottom
        GroupBox16.Top = Button16.Bottom


        GroupBox17.Visible = False
        GroupBox18.Visible = False
        GroupBox19.Visible = False

        GroupBox17.Height = 0
        GroupBox18.Height = 0
        GroupBox19.Height = 0

        GroupBox17.Top = Button17.Bottom
        GroupBox18.Top = Button18.Bottom
        GroupBox19.Top = Button19.Bottom

    End Sub


#Region "FORM CLASS STUFF"

#Region "OVERRIDES"

    ''' <summary>
    ''' The order of steps matters. The splash is shown before the slow work, InitializeComponent
    ''' must run before any method that touches controls, and the settings file is read last so it
    ''' overrides the defaults. Any exception shows its full text in a message box, and End then
    ''' stops the whole application.
    ''' </summary>
    Public Sub New()

        MyBase.New()

        Try

            ' A demo build is forced into limited mode first. The activation check further down
            ' can only raise FULL_VERSION again when DEMO is False.
            If DEMO = True Then FULL_VERSION = False         'limit the menus for demo versions only

            Common.CommonAtt.AssemblyName = "FloormapVS"

            Dim thisExe As System.Reflection.Assembly
            thisExe = System.Reflection.Assembly.GetExecutingAssembly()

            Dim AssemblyNames() = thisExe.GetManifestResourceNames()

            ' The resource name is the assembly name plus the logo file name. If no such resource
            ' exists the stream is Nothing, Image.FromStream throws, and the outer catch ends the
            ' program.
            Dim LOGOinput As System.IO.Stream = thisExe.GetManifestResourceStream(Common.CommonAtt.AssemblyName & ".milabex-logo.png")    'logo in bitmap progress bar

            Common.CommonAtt.ProgressLOGO = CType(Image.FromStream(LOGOinput), Bitmap)

            ' Current row and plate both start at 1, the first.
            Common.CommonAtt.CurrRow = 1
            Common.CommonAtt.CurrPlate = 1

            ' Loading Timer for loading screen (Splash Screen)...
            S = New Splash
            ' The timer drives the splash screen through TimerEventProcessor every 30 ms, and
            ' TimerCount must be zero before the first tick.
            Dim tmr As New Timer
            AddHandler tmr.Tick, AddressOf Me.TimerEventProcessor

            ' Set and start timer interval.
            tmr.Interval = 30
            TimerCount = 0 ' Ensure timer count starts at 0.
            tmr.Start()
            ' The timer ticks only while messages are pumped, so its first step, which shows the
            ' splash, runs here at once.
            TimerEventProcessor(tmr, EventArgs.Empty)


            Dim TD As New TankData
            ' Shape(0) declares an upper bound of 0, so the array holds one element at index 0.
            TankData.Tank.shapes.Shapes = New Shape(0) {}   ' need to set up a zero element array to avoid problems with lines below

            ' DoEvents lets pending messages, such as the splash paint, run while the constructor
            ' is still busy. A failure in either call is ignored.
            Try
                Application.EnableVisualStyles()
                Application.DoEvents()
            Catch ex As Exception

            End Try

            ' Double buffering, with all painting done in WM_PAINT, reduces flicker when the form
            ' redraws.
            Me.SetStyle(ControlStyles.DoubleBuffer, True)
            Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)

            WindowsVersion = Environment.OSVersion.Version      'check the operating system version

            Dim AC As New AppCheck()            'Application Activation Check
            ' Only a licence activated on this computer makes the full version.
            If DEMO = False AndAlso AC.IsActivated() Then FULL_VERSION = True

            InitializeComponent()

            ' Each setup step below reads or sets controls made by InitializeComponent, and
            ' ChooseColours reads designer panel colours, so none of these steps can move above
            ' InitializeComponent.
            setupDesktop()

            ChooseColours()

            LoadPictures()

            initializeVariables()

            initializeGroupBoxes()

            DGD = New DrawGraphicData       'defined as global allows Defect to update spectrum as they are drawn as DGD included i the Common.vb file - 17.11.17

            ' The result is ignored here; printer availability is kept in
            ' Common.CommonAtt.PrinterAvailable instead.
            SetupPrintMargins()

            PopulatePatchPlateCombobox()

            ActivationPanel.Visible = False             'Application Activation Check

            ' StartWizard runs while the splash is still up. The timer is stopped and the splash
            ' is closed and disposed only after it returns.
            StartWizard()

            tmr.Stop()          'stop the timer for the loading screen
            S.Close()
            S.Dispose()

            ' Loaded after initializeVariables so that a saved unit choice replaces the metric
            ' default.
            LoadSettings()

            Common.CommonAtt.DrawUTProveUps = True
            UpdateUTProveUpMenuTicks()

            ' The mouse-over thread is only created here; it is not started.
            MouseOver_Defect_Thread = New Threading.Thread(AddressOf MouseOverBlobThread2)
            Me.WindowState = FormWindowState.Maximized

        Catch ex As Exception

            ' ex.ToString includes the exception type, the message and the stack trace.
            MsgBox(ex.ToString)

            End
        End Try

    End Sub

#End Region

#End Region

#Region "MethodsToDo"

    ''' <summary>
    ''' Copies the current unit into the Settings object and writes it as JSON to Settings.dat in
    ''' the working directory, replacing any earlier file. Any failure, such as a read-only folder,
    ''' is silently ignored.
    ''' </summary>
    Sub SaveSettings()

        Try

            Settings.CurrentUnits = Common.CommonAtt.CurrentUnits

            File.WriteAllText("./Settings.dat", JsonConvert.SerializeObject(Settings))

        Catch ex As Exception

        End Try

    End Sub

    Sub LoadSettings()
        ' Load user settings into configuration class

        Try
            ' A missing or unreadable file throws here, and the catch keeps the defaults from
            ' initializeVariables, including metric units.
            Settings = JsonConvert.DeserializeObject(Of Common.Settings)(File.ReadAllText("./Settings.dat"))      ' Load the settings into the configuration class

            Common.CommonAtt.CurrentUnits = Settings.CurrentUnits

            ' Any unit value other than the two known ones falls back to metric.
            Select Case Common.CommonAtt.CurrentUnits
                Case Common.Unit.Metric
                    SetMetric()
                Case Common.Unit.Imperial
                    SetImperial()
                Case Else
                    SetMetric()
            End Select


        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Switches the shared measurement values to the VS2 machine. It applies the VS2i defect width
    ''' and side offset, uses one channel per defect, and sets the 3D track and defect widths to
    ''' plain values.
    ''' </summary>
    Sub ApplyVS2iSettings()

        Common.CommonAtt.MachineUsed = Common.MachineType.VS2
        Common.CommonAtt.DefectWidthinMM = Common.CommonAtt.DefectWidthinMM_VS2i
        Common.CommonAtt.SideOffset = Common.CommonAtt.SideOffset_VS2i
        ' The offset is half the defect width, so a width of 10 gives 5. It must follow the width
        ' assignment above.
        Common.CommonAtt.defect_offset = Common.CommonAtt.DefectWidthinMM / 2
        Common.CommonAtt.NumberOfChannelsToConsume = 1
        Common.CommonAtt.TrackWidth3D = Common.CommonAtt.TrackWidth
        Common.CommonAtt.DefectWidthinMM_3D = 1

    End Sub

    ''' <summary>
    ''' Sets up the shared values for a 3D import at the chosen resolution. The Select fixes the
    ''' defect length, width and channel count, and every value after it is derived from those, so
    ''' the Select must come first.
    ''' </summary>
    Sub Apply3DSettings(ImportResolution As Common.ImportResolution)

        Common.CommonAtt.TrackWidth3D = Common.CommonAtt.TrackWidth_3D

        ' Note that the channel count rises with resolution: 15x15 uses 3 channels while
        ' 20x20 uses 4.
        Select Case ImportResolution
            Case Common.ImportResolution.is_5x6
                ' In each case the first number of the resolution is the width and the second is
                ' the length, so 5x6 gives width 5 and length 6. The 15x15 case uses a length of
                ' 16.
                Common.CommonAtt.DefectLengthinMM_3D = 6
                Common.CommonAtt.DefectWidthinMM = 5
                Common.CommonAtt.NumberOfChannelsToConsume = 1
            Case Common.ImportResolution.is_10x10
                Common.CommonAtt.DefectLengthinMM_3D = 10
                Common.CommonAtt.DefectWidthinMM = 10
                Common.CommonAtt.NumberOfChannelsToConsume = 2
            Case Common.ImportResolution.is_15x15
                Common.CommonAtt.DefectLengthinMM_3D = 16
                Common.CommonAtt.DefectWidthinMM = 15
                Common.CommonAtt.NumberOfChannelsToConsume = 3
            Case Common.ImportResolution.is_20x20
                Common.CommonAtt.DefectLengthinMM_3D = 20
                Common.CommonAtt.DefectWidthinMM = 20
                Common.CommonAtt.NumberOfChannelsToConsume = 4
            ' Unknown values fall back to the 5x6 case.
            Case Else
                Common.CommonAtt.DefectLengthinMM_3D = 6
                Common.CommonAtt.DefectWidthinMM = 5
                Common.CommonAtt.NumberOfChannelsToConsume = 1
        End Select

        ' Examples: 1 channel gives 4.6875, 2 give 9.375, 3 give 14.0625, and 4 give 18.75.
        Common.CommonAtt.DefectWidthinMM_3D = Common.CommonAtt.DefectWidthinMM_3D_Physical * Common.CommonAtt.NumberOfChannelsToConsume
        Common.CommonAtt.SideOffset = Common.CommonAtt.SideOffset_3D
        ' The non-3D offset is zeroed, and the 3D offset is set below from the 3D width.
        Common.CommonAtt.defect_offset = 0
        Common.CommonAtt.TrackWidth3D = Common.CommonAtt.TrackWidth_3D
        ' CaptureInterval_3D must be set before the readings per block are divided by it.
        Common.CommonAtt.CaptureInterval_3D = 2
        ' Half the 3D width; with the one-channel width of 4.6875 this gives 2.34375.
        Common.CommonAtt.defect_offset_3D = Common.CommonAtt.DefectWidthinMM_3D / 2
        Common.CommonAtt.DefaultStartOffset_3D = 160
        ' Twice the length, for example 12 for 5x6 or 32 for 15x15.
        Common.CommonAtt.NotJumpTrigger_3D = Common.CommonAtt.DefectLengthinMM_3D * 2
        Common.CommonAtt.NumberOfChannels_3D = 64
        Common.CommonAtt.ChannelStart_3D = 131
        ' 131 plus 64 channels gives 195.
        Common.CommonAtt.ChannelEnd_3D = Common.CommonAtt.ChannelStart_3D + Common.CommonAtt.NumberOfChannels_3D
        ' Length divided by the interval of 2 gives 3 for 5x6, 5 for 10x10, 8 for 15x15 and 10 for
        ' 20x20. Every length is even, so the division is exact.
        Common.CommonAtt.NumberOfReadingsPerDefectBlock_3D = Common.CommonAtt.DefectLengthinMM_3D / Common.CommonAtt.CaptureInterval_3D
        Common.CommonAtt.DataDivisor_3D = 1
        Common.CommonAtt.CurrentSurface_3D = Common.SurfaceType.Both
        ' MachineUsed is set last, after all the 3D values are in place.
        Common.CommonAtt.MachineUsed = Common.MachineType.FM3D

    End Sub


#End Region


End Class
