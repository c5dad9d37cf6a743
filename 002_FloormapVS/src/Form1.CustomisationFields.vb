' Declares part of the Form1 window's control fields: labels, panels, buttons, text boxes, a combo
' box, radio buttons, a check box, a DomainUpDown, context menus with menu items, and color and
' font dialogs. Each is a Friend WithEvents field, so other code in the same assembly can reach
' it, and methods anywhere in the partial Form1 class can bind to its events with Handles clauses.
' No field here is given an instance; each stays Nothing until something assigns a control to it.
Imports Newtonsoft.Json
Imports MilaBex
Imports System.Messaging

Partial Public Class Form1

    Inherits System.Windows.Forms.Form

#Region " Windows Form-Designer support "

    ''' <summary>
    ''' Because these fields are WithEvents, assigning a new control unhooks Handles-bound methods
    ''' from the old instance and hooks them to the new one, while assigning Nothing leaves those
    ''' methods uncalled.
    ''' </summary>
    Friend WithEvents Label93 As System.Windows.Forms.Label
    Friend WithEvents _3DMenu As System.Windows.Forms.ContextMenu
    Friend WithEvents MenuItem24 As System.Windows.Forms.MenuItem
    Friend WithEvents PictureBox17 As System.Windows.Forms.PictureBox
    Friend WithEvents Label95 As System.Windows.Forms.Label
    Friend WithEvents Label96 As System.Windows.Forms.Label
    ''' <summary>
    ''' After ShowDialog returns DialogResult.OK the chosen value is in the Color property; on
    ''' cancel Color keeps its earlier value.
    ''' </summary>
    Friend WithEvents ColorDialog1 As System.Windows.Forms.ColorDialog
    Friend WithEvents Label99 As System.Windows.Forms.Label
    Friend WithEvents DrawMenu As System.Windows.Forms.ContextMenu
    Friend WithEvents MenuItem25 As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' The picked font is read from the Font property after an OK result, and a cancelled dialog
    ''' leaves Font unchanged.
    ''' </summary>
    Friend WithEvents FontDialog1 As System.Windows.Forms.FontDialog
    Friend WithEvents Panel30 As System.Windows.Forms.Panel
    Friend WithEvents Panel33 As System.Windows.Forms.Panel
    Friend WithEvents Label104 As System.Windows.Forms.Label
    Friend WithEvents Button31 As System.Windows.Forms.Button
    Friend WithEvents Label103 As System.Windows.Forms.Label
    Friend WithEvents TextBox20 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox19 As System.Windows.Forms.TextBox
    Friend WithEvents Button21 As System.Windows.Forms.Button
    ''' <summary>
    ''' SelectedIndex is -1 while no item is selected, and unless ReadOnly is set, Text can hold
    ''' typed text that matches no item.
    ''' </summary>
    Friend WithEvents DomainUpDown1 As System.Windows.Forms.DomainUpDown
    Friend WithEvents Label101 As System.Windows.Forms.Label
    Friend WithEvents CheckBox11 As System.Windows.Forms.CheckBox
    Friend WithEvents Panel32 As System.Windows.Forms.Panel
    Friend WithEvents Label100 As System.Windows.Forms.Label
    Friend WithEvents Panel31 As System.Windows.Forms.Panel
    Friend WithEvents Label98 As System.Windows.Forms.Label
    Friend WithEvents Label97 As System.Windows.Forms.Label
    Friend WithEvents TextBox18 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox17 As System.Windows.Forms.TextBox
    Friend WithEvents Label102 As System.Windows.Forms.Label
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents Label105 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents TextBox21 As System.Windows.Forms.TextBox
    Friend WithEvents Button32 As System.Windows.Forms.Button
    Friend WithEvents Button33 As System.Windows.Forms.Button
    Friend WithEvents Button35 As System.Windows.Forms.Button
    Friend WithEvents Button36 As System.Windows.Forms.Button
    Friend WithEvents Button37 As System.Windows.Forms.Button
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents Label70 As System.Windows.Forms.Label
    Friend WithEvents Button38 As System.Windows.Forms.Button
    Friend WithEvents Label94 As System.Windows.Forms.Label
    Friend WithEvents Panel34 As System.Windows.Forms.Panel
    Friend WithEvents PlateMenu As System.Windows.Forms.ContextMenu
    Friend WithEvents MenuItem26 As System.Windows.Forms.MenuItem
    Friend WithEvents Panel35 As System.Windows.Forms.Panel
    Friend WithEvents Label107 As System.Windows.Forms.Label
    Friend WithEvents MenuItem27 As System.Windows.Forms.MenuItem
    Friend WithEvents ComboBox9 As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' WinForms clears the other radio buttons in the same parent container when one with AutoCheck
    ''' on is checked, so these two exclude each other only if they share a parent.
    ''' </summary>
    Friend WithEvents RadioButton19 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton20 As System.Windows.Forms.RadioButton
    Friend WithEvents Panel36 As System.Windows.Forms.Panel
    Friend WithEvents Label110 As System.Windows.Forms.Label
#End Region

End Class
