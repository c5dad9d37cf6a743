' Runs the product activation dialog: the user enters user, company and device serial details,
' fills in a computer serial from ClientSerial.GetSysInfo, then types an activation code. That
' code is checked against one computed by Encoder.CallEncode from the same fields. On a match, a
' licence record is written through SerialNumberObject. 'Generate Serial' must run before the copy
' button will work. The Active flag makes the verify button act twice: the first click checks the
' code, and the next click closes the dialog.
Imports System.Security.Permissions
Imports System.IO

Public Class Serial

    ''' <summary>
    ''' Becomes True only after a successful code match. From then on, Button2 returns
    ''' DialogResult.Yes instead of checking again.
    ''' </summary>
    Dim Active As Boolean = False

    Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        PictureBox1.SizeMode = PictureBoxSizeMode.StretchImage
        PictureBox1.Image = Common.CommonAtt.ProgressLOGO

        Label1.Text = "Before you can use the full version of the Floormap Reporting software, " & _
                      "you must activate the product using a serial number that can only be " & _
                      "supplied by Contoso Instruments." & vbCrLf & vbCrLf & _
                      "Please enter a 'User', 'Company' and the 'Floormap Serial Number', " & _
                        "then click on the 'Generate Serial' button.  ALL this information" & _
                        " plus the Floormap type and version number that is automatically " & _
                        "specified must be given to obtain an Activation code.  This code" & _
                        " is only suitable for the current computer." & vbCrLf & vbCrLf & _
                        "To obtain your Activation key, please contact Contoso Instruments" & _
                        " via one of the following options:" & vbCrLf & _
                        "Tel: +44 (1632) 960123" & vbCrLf & _
                        "Email: support@contoso.example : " & _
                        "You can copy the information using the 'Copy information' to paste into the email text."

        ' Only the product name differs between the branches, and that name is an input to the
        ' encoder. The version text uses the current culture, so it may show a comma as its
        ' decimal separator.
        If Form1.TWO_THOUSAND_PLUS Then
            ClientFloormapVers.Text = "Floormap 2000 Plus"
            Label2.Text = 6.3F.ToString
        Else
            ClientFloormapVers.Text = "Floormap"
            Label2.Text = 6.3F.ToString
        End If


    End Sub

    ''' <summary>
    ''' Checks the fields in order and stops at the first empty one with its own message. Only when
    ''' all three are filled does it fill in the computer serial.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles Button3.Click
        If ClientUserTB.Text.ToString = "" Then
            MessageBox.Show("Please enter a user name")
            Exit Sub
        End If
        If ClientCompanyTB.Text.ToString = "" Then
            MessageBox.Show("Please enter a company")
            Exit Sub
        End If
        If FloormapSerialNumberTB.Text.ToString = "" Then
            MessageBox.Show("Please enter the Floormap serial number (normally located on the back of the Floormap chassis)")
            Exit Sub
        End If
        SerialGenerator()
    End Sub

    ''' <summary>
    ''' The serial shown comes only from GetSysInfo. None of the entered fields go into it.
    ''' </summary>
    Private Sub SerialGenerator()

        Dim User As String = ClientUserTB.Text

        Dim ClientSerialInfo As New ClientSerial
        Dim Serial As String = ClientSerialInfo.GetSysInfo
        ClientSerialTB.Text = Serial

    End Sub

    ''' <summary>
    ''' End stops the whole application at once, not just this dialog.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles Button1.Click
        End
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles Button2.Click

        ' Setting DialogResult on a modal form closes it and hands Yes back to the caller.
        If Active = True Then DialogResult = Windows.Forms.DialogResult.Yes : Exit Sub

        ' The expected code uses user, company, product name and computer serial. The device
        ' serial box is not one of its inputs.
        Dim Enc As New Encoder
        Dim ComparisonStr As String = Enc.CallEncode(ClientUserTB.Text, _
                                                   ClientCompanyTB.Text, ClientFloormapVers.Text,
                                                    ClientSerialTB.Text)

        ' Both sides are lower-cased, trimmed of outer spaces, and have commas turned into
        ' periods. For example, an entry of " AB,12 " then equals an expected "ab.12". The
        ' normalised entry is written back into the text box.
        ComparisonStr = ComparisonStr.ToLower.Trim(" "c)
        ActivationTB.Text = ActivationTB.Text.ToLower.Trim(" "c)

        ComparisonStr = ComparisonStr.Replace(",", ".")
        ActivationTB.Text = ActivationTB.Text.Replace(",", ".")

        ' Compare returns 0 only when the two normalised strings are equal.
        If String.Compare(ComparisonStr, ActivationTB.Text) = 0 Then
            Label9.Text = "Verification Successful"
            SetRegistryActivated(ComparisonStr)
            Active = True
            Button2.Text = "Continue"
        Else
            Label9.Text = "Activation NOT Successful"
        End If

    End Sub

    ''' <summary>
    ''' Copies the current field values and the matched code into one record and writes it to the
    ''' default licence location. Any exception is caught with no action, so the caller still sets
    ''' Active whatever the write does.
    ''' </summary>
    Private Sub SetRegistryActivated(ByVal Code As String)

        Try
            'Populate an ojb with user,Company,serial etc etc
            Dim REGISTER As New SerialNumberObject

            REGISTER.User = ClientUserTB.Text
            REGISTER.Serial = ClientSerialTB.Text
            REGISTER.ActivationCode = Code
            REGISTER.Company = ClientCompanyTB.Text
            REGISTER.FloormapVersion = ClientFloormapVers.Text
            REGISTER.FloormapSerialNumber = FloormapSerialNumberTB.Text

            'Send obj to be writeen to file.

            REGISTER.WriteSerialFile(REGISTER, REGISTER.GetDefaultLicenceFileLocation)

        Catch ex As Exception

        End Try


    End Sub

    Private Sub Serial_Closing(ByVal sender As System.Object, _
    ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing

        ' Passes this form to Close_Form_effects.close_form while it closes. The close is not
        ' cancelled here.
        Dim CFE As New Close_Form_effects
        CFE.close_form(Me)

    End Sub

    ''' <summary>
    ''' Repeats the three checks from Button3 and also requires the computer serial. Then it puts
    ''' one labelled line per value, each ending in CRLF, on the clipboard for pasting into an
    ''' email.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As Object, _
  ByVal e As System.EventArgs) Handles Button4.Click
        If ClientUserTB.Text.ToString = "" Then
            MessageBox.Show("Please enter a user name")
            Exit Sub
        End If
        If ClientCompanyTB.Text.ToString = "" Then
            MessageBox.Show("Please enter a company")
            Exit Sub
        End If
        If FloormapSerialNumberTB.Text.ToString = "" Then
            MessageBox.Show("Please enter the Floormap serial number (normally located on the back of the Floormap chasis)")
            Exit Sub
        End If
        If ClientSerialTB.Text.ToString = "" Then
            MessageBox.Show("Please click 'Generate Serial' to generate the computer serial number")
            Exit Sub
        End If

        Dim OutPStr As String = ""
        OutPStr = OutPStr & "User:               " & ClientUserTB.Text.ToString & vbCrLf
        OutPStr = OutPStr & "Company:            " & ClientCompanyTB.Text.ToString & vbCrLf
        OutPStr = OutPStr & "Floormap_Version:   " & ClientFloormapVers.Text.ToString & vbCrLf
        OutPStr = OutPStr & "Floormap_Serial_Number:   " & FloormapSerialNumberTB.Text.ToString & vbCrLf
        OutPStr = OutPStr & "Version_Number:     " & Label2.Text.ToString & vbCrLf
        OutPStr = OutPStr & "Serial:             " & ClientSerialTB.Text.ToString & vbCrLf

        Clipboard.SetText(OutPStr)

    End Sub

    Private Sub ClientUserTB_TextChanged(sender As Object, e As EventArgs) Handles ClientUserTB.TextChanged

    End Sub
End Class
