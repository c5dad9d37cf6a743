' Declares the fields of a partial Windows Forms dialog: its checkboxes, group boxes, track bars,
' checked lists, radio buttons and buttons, plus print, page setup, print preview and open-file
' dialogs. Alongside them it keeps a Printing helper and scratch copies of display flags. Because
' the controls are declared WithEvents, Handles clauses in other parts of the partial class can
' bind to their events.
Imports System.Drawing.Imaging
Imports MilaBex
Imports System.Drawing.Printing
Imports System.Drawing.Drawing2D
Imports System.Xml.Serialization
Imports System.ComponentModel
Imports System.Drawing.Drawing2D.WarpMode
Imports System.Drawing.Drawing2D.WrapMode
Imports System.Math


Partial Public Class ReportGenerator
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Millimetres per inch; multiplying by it converts inches to millimetres, so 2 inches gives
    ''' 50.8 mm.
    ''' </summary>
    Const InchToMM As Single = 25.4

    Friend WithEvents CheckBox30 As CheckBox
    ''' <summary>
    ''' These scratch flags are declared with Dim, so they are Private to the class and start False.
    ''' </summary>
    Dim TransparentSetting_Temp As Boolean
    Dim Show_BloatedDefects_Temp As Boolean
    Dim Show_Picture_references_Temp As Boolean
    Dim Show_PrintPatchesOnTank_Temp As Boolean
    Friend WithEvents PrintDialog1 As PrintDialog
    Friend WithEvents PageSetupDialog1 As PageSetupDialog
    Friend WithEvents PrintPreviewDialog1 As PrintPreviewDialog
    Friend WithEvents Button1 As Button
    Friend WithEvents OpenFileDialog1 As OpenFileDialog
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents CheckBox1 As CheckBox
    Friend WithEvents CheckBox2 As CheckBox
    Friend WithEvents CheckBox3 As CheckBox
    Friend WithEvents Button2 As Button
    Friend WithEvents GroupBox4 As GroupBox
    Friend WithEvents CheckBox4 As CheckBox
    Friend WithEvents CheckBox6 As CheckBox
    Friend WithEvents GroupBox5 As GroupBox
    Friend WithEvents TrackBar1 As TrackBar
    Friend WithEvents TrackBar2 As TrackBar
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents CheckBox5 As CheckBox
    Friend WithEvents CheckedListBox1 As CheckedListBox
    Friend WithEvents Label5 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents CheckBox7 As CheckBox
    Friend WithEvents Panel1 As Panel
    Friend WithEvents GroupBox6 As GroupBox
    Friend WithEvents CheckedListBox2 As CheckedListBox
    Friend WithEvents CheckBox8 As CheckBox
    Friend WithEvents RadioButton1 As RadioButton
    Friend WithEvents RadioButton2 As RadioButton
    Friend WithEvents CheckBox13 As CheckBox
    Friend WithEvents RadioButton3 As RadioButton
    Friend WithEvents RadioButton4 As RadioButton
    Friend WithEvents GroupBox7 As GroupBox
    Friend WithEvents Button3 As Button
    Friend WithEvents Button4 As Button
    Friend WithEvents CheckBox14 As CheckBox
    Private components As System.ComponentModel.IContainer
    Friend WithEvents CheckBox15 As CheckBox
    Friend WithEvents CheckBox16 As CheckBox
    Friend WithEvents CheckBox17 As CheckBox
    Friend WithEvents CheckBox18 As CheckBox
    Friend WithEvents GroupBox8 As GroupBox
    Friend WithEvents CheckBox19 As CheckBox
    Friend WithEvents Button5 As Button
    Friend WithEvents Button6 As Button

    ''' <summary>
    ''' A field initializer runs when the form is constructed, so Forms.FormParent.PictureBox1 is
    ''' read at that moment; if FormParent is Nothing then, construction throws a
    ''' NullReferenceException.
    ''' </summary>
    Dim PT As New Printing(Forms.FormParent.PictureBox1)
    ''' <summary>
    ''' Starts False, as every Boolean field does, until some code sets it.
    ''' </summary>
    Dim FinishedInitialisingForm As Boolean

    ''' <summary>
    ''' In a comma list sharing one As clause, every name gets that type, so all three of the first
    ''' names are Object; a Boolean stored in any of these fields is boxed.
    ''' </summary>
    Dim temp_ShowPatches, temp_Show_Picture_references, temp_HideTransverseTracks As Object, temp_PlateToFront As Object
    Dim temp_HidePlateTracks As Object, temp_ShowBloatedDefects As Object, temp_DrawUTProveUps As Object
    Dim temp_DrawPatchesOnTanks As Object
    Dim SelectAll As Boolean

End Class
