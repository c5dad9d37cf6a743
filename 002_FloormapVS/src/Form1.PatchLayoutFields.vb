' Holds the references to one section of the form's controls: a context menu with its menu items,
' plus panels, labels, radio buttons, track bars, buttons, text boxes, a group box, a check box
' and the LayoutPic picture box. Each field is declared WithEvents, so when a control is assigned
' to it, handlers with a matching Handles clause are detached from the old control and attached to
' the new one. Until a field is assigned it is Nothing, and using its members throws a
' NullReferenceException.
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' A ContextMenu keeps its entries in its MenuItems collection, and handlers bound through
    ''' Handles follow whichever instance this field currently holds.
    ''' </summary>
    Friend WithEvents ContextEditAnnular As System.Windows.Forms.ContextMenu
    Friend WithEvents MenuItem28 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem29 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem30 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem31 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem33 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem35 As System.Windows.Forms.MenuItem
    Friend WithEvents Panel37 As System.Windows.Forms.Panel
    Friend WithEvents Panel38 As System.Windows.Forms.Panel
    Friend WithEvents Label111 As System.Windows.Forms.Label
    Friend WithEvents Label113 As System.Windows.Forms.Label
    Friend WithEvents Panel39 As System.Windows.Forms.Panel
    Friend WithEvents Panel40 As System.Windows.Forms.Panel
    Friend WithEvents Label114 As System.Windows.Forms.Label
    Friend WithEvents Label115 As System.Windows.Forms.Label
    Friend WithEvents Label116 As System.Windows.Forms.Label
    Friend WithEvents Label117 As System.Windows.Forms.Label
    Friend WithEvents Label118 As System.Windows.Forms.Label
    ''' <summary>
    ''' Radio buttons that share a parent container uncheck each other automatically, so which of
    ''' them are exclusive depends on the panel or group box that contains them.
    ''' </summary>
    Friend WithEvents RadioButton21 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton22 As System.Windows.Forms.RadioButton
    Friend WithEvents Panel41 As System.Windows.Forms.Panel
    Friend WithEvents Panel42 As System.Windows.Forms.Panel
    Friend WithEvents Button34 As System.Windows.Forms.Button
    Friend WithEvents Label121 As System.Windows.Forms.Label
    Friend WithEvents RadioButton23 As System.Windows.Forms.RadioButton
    Friend WithEvents MenuItem36 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem37 As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' A TrackBar's Value is an integer kept between its Minimum and Maximum, so readers get whole
    ''' steps, not fractions.
    ''' </summary>
    Friend WithEvents TrackBar17 As System.Windows.Forms.TrackBar
    Friend WithEvents CheckBox4 As System.Windows.Forms.CheckBox
    Friend WithEvents Button39 As System.Windows.Forms.Button
    Friend WithEvents GroupBox20 As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' Text here is always a String, so numbers typed in need parsing, and empty text makes
    ''' conversions such as CInt throw.
    ''' </summary>
    Friend WithEvents TextBox22 As System.Windows.Forms.TextBox
    Friend WithEvents Label122 As System.Windows.Forms.Label
    Friend WithEvents Label123 As System.Windows.Forms.Label
    Friend WithEvents Label124 As System.Windows.Forms.Label
    Friend WithEvents TextBox26 As System.Windows.Forms.TextBox
    Friend WithEvents Label125 As System.Windows.Forms.Label
    Friend WithEvents Label126 As System.Windows.Forms.Label
    Friend WithEvents TextBox29 As System.Windows.Forms.TextBox
    Friend WithEvents Label127 As System.Windows.Forms.Label
    Friend WithEvents Button40 As System.Windows.Forms.Button
    Friend WithEvents Label128 As System.Windows.Forms.Label
    Friend WithEvents Label129 As System.Windows.Forms.Label
    Friend WithEvents MenuItem38 As System.Windows.Forms.MenuItem
    Friend WithEvents Button41 As System.Windows.Forms.Button
    Friend WithEvents Panel43 As System.Windows.Forms.Panel
    Friend WithEvents LayoutPic As System.Windows.Forms.PictureBox
    Friend WithEvents TrackBar18 As System.Windows.Forms.TrackBar
    Friend WithEvents Button42 As System.Windows.Forms.Button
    Friend WithEvents Label130 As System.Windows.Forms.Label
    Friend WithEvents Label131 As System.Windows.Forms.Label
    Friend WithEvents Label132 As System.Windows.Forms.Label
    Friend WithEvents Panel44 As System.Windows.Forms.Panel
End Class
