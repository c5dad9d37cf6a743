''' <summary>
''' The program's start: Sub Main builds Form1 as FormParent; without a licence it runs read-only.
''' </summary>
Public Class StartTests
    <Fact>
    Public Sub Form1StartsReadOnlyWithItsMenusAndTabs()
        Forms.FormParent = New Form1
        Dim f As Form1 = Forms.FormParent
        Assert.False(Form1.FULL_VERSION)
        Assert.True(f.TabControl1.TabPages.Count >= 7)
        Assert.Equal("File", f.MenuStrip1.Items(0).Text)
        Assert.False(f.MenuItem34.Visible)
    End Sub
End Class
