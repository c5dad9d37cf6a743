' Edits the condition percentage of one annular plate, held in TankData.Tank.Annular.Condition.
' The constructor starts from the one-based Form1.AnnularNumber, loads that plate's value into the
' track bar and lists plates 1 to NoOfPlates in the combo box. Moving the track bar updates a
' percentage label and a colour swatch. Button1 saves and closes, Button3 saves and stays open,
' and Button2 closes without saving; all three then call Forms.FormParent.DrawTank, and closing
' runs a fade-out.
Imports System.ComponentModel

Public Class Annular_Condition


    Dim Initial_Annular_Index As Integer
    Dim Selected_Annular_Index As Integer
    Dim No_Of_Annulars As Integer
    Dim Initial_Annular_Condition As Integer

    Sub New()

        ' This call is required by the designer.
        InitializeComponent()



        Dim Vartank As New TankData

        ' Subtracting 1 turns the one-based annular number into the array index, e.g. annular 3
        ' reads Condition(2).
        Initial_Annular_Index = Form1.AnnularNumber - 1
        Selected_Annular_Index = Initial_Annular_Index
        Initial_Annular_Condition = TankData.Tank.Annular.Condition(Initial_Annular_Index)
        ' A stored condition outside the track bar's Minimum to Maximum range makes this
        ' assignment throw ArgumentOutOfRangeException.
        TrackBar1.Value = Initial_Annular_Condition

        No_Of_Annulars = TankData.Tank.Annular.NoOfPlates

        Fill_AnnularConditions()

        ComboBox1.Text = Initial_Annular_Index + 1
        Label1.Text = TrackBar1.Value & " %"
        Panel1.BackColor = Select_Colour(Initial_Annular_Condition)

    End Sub
    Sub Fill_AnnularConditions()
        Dim Var_Tank As New TankData

        ComboBox1.Items.Clear()

        ' Items are added in index order, so SelectedIndex equals the zero-based plate index; zero
        ' plates leave the list empty.
        For i = 0 To No_Of_Annulars - 1
            ComboBox1.Items.Add(i + 1)
        Next

    End Sub

    Private Sub TrackBar1_Scroll(sender As Object, e As EventArgs) Handles TrackBar1.Scroll
        Label1.Text = TrackBar1.Value & " %"
        Panel1.BackColor = Select_Colour(TrackBar1.Value)
    End Sub
    ''' <summary>
    ''' Uses the same bands as ColourClass.GetColor, e.g. 45 gives Less50 and 90 or more gives
    ''' Less100.
    ''' </summary>
    Private Function Select_Colour(ByVal Val As Integer) As Color

        Dim Varcolour As New ColourClass
        Dim Vcolour As Color = Nothing

        Select Case Val
            Case Is < 20
                Vcolour = ColourClass.Colour.Less20
            Case Is < 30
                Vcolour = ColourClass.Colour.Less30
            Case Is < 40
                Vcolour = ColourClass.Colour.Less40
            Case Is < 50
                Vcolour = ColourClass.Colour.Less50
            Case Is < 60
                Vcolour = ColourClass.Colour.Less60
            Case Is < 70
                Vcolour = ColourClass.Colour.Less70
            Case Is < 80
                Vcolour = ColourClass.Colour.Less80
            Case Is < 90
                Vcolour = ColourClass.Colour.Less90
            Case Is >= 90
                Vcolour = ColourClass.Colour.Less100
        End Select

        Select_Colour = Vcolour

    End Function

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim Var_Tank As New TankData

        TankData.Tank.Annular.Condition(Selected_Annular_Index) = TrackBar1.Value

        ' Close runs the Closing handler's fade before it returns, so the parent redraws
        ' afterwards.
        Me.Close()
        Forms.FormParent.DrawTank()

    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click

        Dim Var_Tank As New TankData
        TankData.Tank.Annular.Condition(Selected_Annular_Index) = TrackBar1.Value

        Forms.FormParent.DrawTank()
    End Sub


    Private Sub ComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox1.SelectedIndexChanged
        ' Only the target plate changes; the track bar keeps its value, so saving writes that
        ' value to the newly chosen plate.
        Selected_Annular_Index = ComboBox1.SelectedIndex
        Me.Text = "Set Condition of annular " & ComboBox1.SelectedIndex + 1
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Me.Close()
        Forms.FormParent.DrawTank()
    End Sub

    Private Sub Annular_Condition_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        Dim Var_Slide_Closer As New Close_Form_effects()

        Var_Slide_Closer.close_form(Me)
    End Sub
End Class
