' Dialog for editing the plate and annular thicknesses stored in TankData.Thick. The constructor
' preloads both boxes and ignores read errors. Button1 parses each box as Double, stops with a
' message at the first invalid entry, and closes only when both parse.
Imports System.ComponentModel
Public Class Thickness_set

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim tank As New TankData
        Try
            TextBox1.Text = TankData.Thick.Thickness
        Catch ex As Exception

        End Try

        Try
            TextBox2.Text = TankData.Thick.Annular_Thickness
        Catch ex As Exception

        End Try

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim tank As New TankData
        Try
            TankData.Thick.Thickness = Convert.ToDouble(TextBox1.Text)
        Catch ex As Exception
            MsgBox("Invalid Plate thickness")
            Exit Sub
        End Try

        ' By this point the plate value is already stored, so an invalid annular entry keeps the
        ' new plate thickness while the dialog stays open.
        Try
            TankData.Thick.Annular_Thickness = Convert.ToDouble(TextBox2.Text)
        Catch ex As Exception
            MsgBox("Invalid Annular thickness")
            Exit Sub
        End Try
        Me.Close()
    End Sub

    Private Sub Thickness_set_Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Dim close_form As New Close_Form_effects
        close_form.close_form(Me)
    End Sub

    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged

    End Sub
End Class
