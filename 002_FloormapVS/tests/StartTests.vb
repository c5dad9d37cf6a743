''' <summary>
''' The program's start: Sub Main builds Form1 as FormParent; without a licence it runs read-only,
''' and the start wizard opens over the main window when that is first shown.
''' </summary>
Public Class StartTests
    ''' <summary>
    ''' A Form1 built without an activated licence leaves the shared FULL_VERSION flag False, and
    ''' the test checks that MenuItem34 is hidden in that mode before the form is shown.
    ''' </summary>
    <Fact>
    Public Sub Form1StartsReadOnlyWithItsMenusAndTabs()
        Forms.FormParent = New Form1
        Dim f As Form1 = Forms.FormParent
        Assert.False(Form1.FULL_VERSION)
        Assert.True(f.TabControl1.TabPages.Count >= 7)
        Assert.Equal("File", f.MenuStrip1.Items(0).Text)
        Assert.False(f.MenuItem34.Visible)
        f.Show()
        Application.DoEvents()
        ' Show starts the first-shown handling, and DoEvents lets the wizard open; Single fails if
        ' no wizard, or more than one, is owned by f.
        Dim wiz = Application.OpenForms.OfType(Of Wizard).Single(Function(w) w.Owner Is f)
        Assert.Same(f, wiz.Owner)
        wiz.Dispose()
        f.Hide()
    End Sub

    <Fact>
    Public Sub SavedUnitsComeBackAtTheNextStart()
        Forms.FormParent = New Form1
        ' The current Settings.dat is kept so the Finally can put the user's file back, or delete
        ' the file this test created.
        Dim before As String = If(File.Exists("./Settings.dat"), File.ReadAllText("./Settings.dat"), Nothing)
        Try
            Forms.FormParent.SetImperial()
            Forms.FormParent.SaveSettings()
            ' The second Form1 must read the saved imperial units while it is built, as both the
            ' shared CurrentUnits and its menu check show.
            Forms.FormParent = New Form1
            Assert.Equal(Common.Unit.Imperial, Common.CommonAtt.CurrentUnits)
            Assert.True(Forms.FormParent.ImperialToolStripMenuItem.Checked)
        Finally
            ' The units are shared by every form: later tests start from metric.
            Forms.FormParent.SetMetric()
            If before Is Nothing Then File.Delete("./Settings.dat") Else File.WriteAllText("./Settings.dat", before)
        End Try
    End Sub

    <Fact>
    Public Sub AWrongActivationKeyIsRefusedAndWritesNoLicence()
        Forms.FormParent = New Form1
        Dim licence As String = New SerialNumberObject().GetDefaultLicenceFileLocation()
        ' Compared after the refusal: a wrong key must leave the licence file present or absent
        ' exactly as before.
        Dim hadLicence As Boolean = File.Exists(licence)
        Dim result As String = Nothing
        TestUi.Answering(Sub(f)
                             Dim s = DirectCast(f, Serial)
                             s.ClientUserTB.Text = "J Smith"
                             s.ClientCompanyTB.Text = "Acme"
                             s.FloormapSerialNumberTB.Text = "VS-7"
                             s.ActivationTB.Text = "12.3-45.6"
                             s.Button2.PerformClick()
                             ' Read before Close, while the dialog still holds the result label.
                             result = s.Label9.Text
                             s.Close()
                         End Sub, Sub() Forms.FormParent.ActivateThisSoftwareToolStripMenuItem.PerformClick())
        Assert.Equal("Activation NOT Successful", result)
        Assert.Equal(hadLicence, File.Exists(licence))
        Assert.False(Form1.FULL_VERSION)
    End Sub
End Class
