Partial Class ReportGenerator
    Inherits System.Windows.Forms.Form

    Friend WithEvents CheckBox31 As CheckBox
    Friend WithEvents CheckBox32 As CheckBox
    Friend WithEvents GroupBox11 As GroupBox
    Friend WithEvents Label42 As Label
    Friend WithEvents Label43 As Label
    Friend WithEvents Label44 As Label
    Friend WithEvents CheckBox33 As CheckBox
    Friend WithEvents CheckBox34 As CheckBox
    Friend WithEvents Label45 As Label
    Friend WithEvents Label46 As Label
    Friend WithEvents Label47 As Label
    Friend WithEvents Label48 As Label
    Friend WithEvents Label49 As Label
    Friend WithEvents Label50 As Label
    Friend WithEvents CheckBox35 As CheckBox
    Friend WithEvents Label51 As Label
    Friend WithEvents CheckBox36 As CheckBox
    Friend WithEvents CheckBox37 As CheckBox
    Friend WithEvents CheckBox38 As CheckBox
    Friend WithEvents CheckBox39 As CheckBox
    Friend WithEvents CheckedListBox3 As CheckedListBox
    Friend WithEvents RadioButton7 As RadioButton
    Friend WithEvents RadioButton8 As RadioButton
    Friend WithEvents Label52 As Label
    Friend WithEvents CheckBox40 As CheckBox
    Friend WithEvents CheckBox41 As CheckBox
    Friend WithEvents CheckBox42 As CheckBox
    Friend WithEvents Label54 As Label
    Friend WithEvents Label58 As Label
    Friend WithEvents Label57 As Label
    Friend WithEvents Label56 As Label
    Friend WithEvents Label55 As Label
    Friend WithEvents Label53 As Label
    Friend WithEvents Label61 As Label
    Friend WithEvents Label60 As Label
    Friend WithEvents Label59 As Label
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        TrackBar1.Value = Forms.FormParent.TrackBar2.Value
        TrackBar2.Value = Forms.FormParent.TrackBar3.Value
        Label3.Text = CStr(Forms.FormParent.TrackBar2.Value) & " %"
        Label4.Text = CStr(Forms.FormParent.TrackBar3.Value) & " %"
        TransparentSetting_Temp = Common.CommonAtt.Trackfill
        Show_BloatedDefects_Temp = Common.CommonAtt.ShowBloatedDefects
        Show_Picture_references_Temp = Common.CommonAtt.Show_Picture_references
        Show_PrintPatchesOnTank_Temp = Common.CommonAtt.PrintPatchesOnTank

        If CheckBox8.Checked = True Then
            GroupBox6.Enabled = True
        Else
            GroupBox6.Enabled = False
        End If

        Dim TD As New TankData
        If Not TankData.Tank.Annular.IsPlateAbove Then
            Common.CommonAtt.PrintAnnulars = False
            CheckBox8.Checked = False
            GroupBox6.Enabled = False
            CheckBox8.Enabled = False
        Else
            Common.CommonAtt.PrintAnnulars = True
            GroupBox6.Enabled = True
            CheckBox8.Enabled = True
        End If
        If Common.CommonAtt.ShowPatches = True Then
            CheckBox13.Checked = True
        Else
            CheckBox13.Checked = False
        End If
        If Common.CommonAtt.ToInches = False Then
            RadioButton3.Checked = True
        Else
            RadioButton4.Checked = True
        End If
        Common.CommonAtt.PrintPlateTopAndBottom = True
        If Common.CommonAtt.DrawUTProveUps Then
            CheckBox32.Checked = True
        Else
            CheckBox32.Checked = False
        End If

        Common.CommonAtt.PrintNumberingSystem = CheckBox19.Checked
        setupDefaultPage()

        If Common.CommonAtt.MachineUsed = Common.MachineType.FM3D Then
            Label31.Visible = True
            CheckBox2.Visible = True
            Label33.Visible = True
            CheckBox29.Visible = True
            Label50.Visible = True
            CheckBox42.Visible = True
        Else
            Label31.Visible = False
            CheckBox2.Visible = False
            Label33.Visible = False
            CheckBox29.Visible = False
            Label50.Visible = False
            CheckBox42.Visible = False
        End If

    End Sub

    Private Sub setupDefaultPage()
        ' Sets up the default page settings with minimum margins of 100.

        Dim PrintDialog1 As New System.Windows.Forms.PageSetupDialog
        PrintDialog1.Reset()
        PrintDialog1.PageSettings = Printing.PageSettings
        PrintDialog1.AllowPrinter = True
        PrintDialog1.Document = PT.DocTank

        PrintDialog1.PageSettings.Landscape = True
        PrintDialog1.AllowOrientation = False
        PrintDialog1.AllowMargins = True
        PrintDialog1.MinMargins.Bottom = 100
        PrintDialog1.MinMargins.Top = 100
        PrintDialog1.MinMargins.Right = 100
        PrintDialog1.MinMargins.Left = 100
        PrintDialog1.ShowNetwork = True
        Printing.PageSettings = PrintDialog1.PageSettings
        PrintDialog1.PageSettings.Landscape = False
        Printing.PageSettings = PrintDialog1.PageSettings

    End Sub

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean) 'release resources when closing.
        Common.CommonAtt.Trackfill = TransparentSetting_Temp
        Common.CommonAtt.ShowBloatedDefects = Show_BloatedDefects_Temp
        Common.CommonAtt.Show_Picture_references = Show_Picture_references_Temp
        Common.CommonAtt.PrintPatchesOnTank = Show_PrintPatchesOnTank_Temp


        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents CheckBox10 As CheckBox
    Friend WithEvents CheckBox9 As CheckBox
    Friend WithEvents CheckBox12 As CheckBox
    Friend WithEvents RadioButton10 As RadioButton
    Friend WithEvents RadioButton9 As RadioButton
    Friend WithEvents CheckBox11 As CheckBox
    Friend WithEvents Button39 As Button
    Friend WithEvents Button40 As Button
    Friend WithEvents Button37 As Button
    Friend WithEvents PictureBox14 As PictureBox
End Class
