''' <summary>
''' Asks for the custom ID of one plate (Edit Data, custom plate numbering). Form1 uses the
''' default instance: it sets Label1 and Current_CustomText, and after OK reads Output.
''' </summary>
Public Class CustomPlateEntry
    Inherits System.Windows.Forms.Form

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button

    ''' <summary>
    ''' The ID entered, set when OK is pressed.
    ''' </summary>
    Public Output As String
    ''' <summary>
    ''' Set by Form1 while the Enter that closed the dialog is still to be released, so that
    ''' key-up does not open the dialog again.
    ''' </summary>
    Public OutputNotUsed As Boolean

    Public Sub New()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Size = New System.Drawing.Size(296, 20)
        Me.TextBox1.Location = New System.Drawing.Point(12, 32)
        Me.TextBox1.Size = New System.Drawing.Size(296, 20)
        Me.Button1.Location = New System.Drawing.Point(152, 62)
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.Text = "OK"
        Me.Button1.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Button2.Location = New System.Drawing.Point(233, 62)
        Me.Button2.Size = New System.Drawing.Size(75, 23)
        Me.Button2.Text = "Cancel"
        Me.Button2.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ClientSize = New System.Drawing.Size(320, 95)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label1, Me.TextBox1, Me.Button1, Me.Button2})
        Me.AcceptButton = Me.Button1
        Me.CancelButton = Me.Button2
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Custom Plate ID"
        Me.ResumeLayout(False)
    End Sub

    ''' <summary>
    ''' The plate's current custom ID, shown selected for editing.
    ''' </summary>
    Public Property Current_CustomText As String
        Get
            Return TextBox1.Text
        End Get
        Set(value As String)
            TextBox1.Text = value
            TextBox1.SelectAll()
        End Set
    End Property

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Output = TextBox1.Text
    End Sub
End Class
