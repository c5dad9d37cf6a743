''' <summary>
''' Computes remaining wall thickness after a percentage loss and writes the legend on FormParent
''' from it. legend_thickness_labels resets Label8 through Label15 to the 20% to 90% steps, then
''' appends a plate line and an annular line, each only when its thickness is positive, using
''' thickness and the shared unit text.
''' </summary>
Public Class Thickness_calc

    ''' <summary>
    ''' Remaining thickness is the original minus that percentage of it; for example, 10 with a 30%
    ''' loss gives 10 - 3 = 7. A loss over 100 gives a negative result, because no range check is
    ''' made.
    ''' </summary>
    Public Function thickness(ByVal plate_thickness As Double, ByVal percentage_loss As Double) As Double
        Return plate_thickness - (((plate_thickness) * (percentage_loss / 100.0)))
    End Function

    ''' <summary>
    ''' Each label is reset first so that repeated calls do not keep appending lines to earlier
    ''' text. Both parameters are Integer, so a fractional thickness is converted to a whole number
    ''' before any value here is computed.
    ''' </summary>
    Public Sub legend_thickness_labels(ByVal plate_thickness As Integer, ByVal annular_thickness As Integer)
        FormParent.Label8.Text = "20%"
        FormParent.Label9.Text = "30%"
        FormParent.Label10.Text = "40%"
        FormParent.Label11.Text = "50%"
        FormParent.Label12.Text = "60%"
        FormParent.Label13.Text = "70%"
        FormParent.Label14.Text = "80%"
        FormParent.Label15.Text = "90%"

        ' A zero or negative plate thickness leaves the labels as bare percentages. For example,
        ' plate 12 at 20% appends the line "P:9.6" followed by the unit text.
        If plate_thickness > 0 Then
            FormParent.Label8.Text = FormParent.Label8.Text & vbNewLine & "P:" & Math.Round(thickness(plate_thickness, 20), 2) & " " & Common.CommonAtt.UnitTxt
            FormParent.Label9.Text = FormParent.Label9.Text & vbNewLine & "P:" & Math.Round(thickness(plate_thickness, 30), 2) & " " & Common.CommonAtt.UnitTxt
            FormParent.Label10.Text = FormParent.Label10.Text & vbNewLine & "P:" & Math.Round(thickness(plate_thickness, 40), 2) & " " & Common.CommonAtt.UnitTxt
            FormParent.Label11.Text = FormParent.Label11.Text & vbNewLine & "P:" & Math.Round(thickness(plate_thickness, 50), 2) & " " & Common.CommonAtt.UnitTxt
            FormParent.Label12.Text = FormParent.Label12.Text & vbNewLine & "P:" & Math.Round(thickness(plate_thickness, 60), 2) & " " & Common.CommonAtt.UnitTxt
            FormParent.Label13.Text = FormParent.Label13.Text & vbNewLine & "P:" & Math.Round(thickness(plate_thickness, 70), 2) & " " & Common.CommonAtt.UnitTxt
            FormParent.Label14.Text = FormParent.Label14.Text & vbNewLine & "P:" & Math.Round(thickness(plate_thickness, 80), 2) & " " & Common.CommonAtt.UnitTxt
            FormParent.Label15.Text = FormParent.Label15.Text & vbNewLine & "P:" & Math.Round(thickness(plate_thickness, 90), 2) & " " & Common.CommonAtt.UnitTxt

        End If

        ' Annular lines go below the plate lines when both are set, so a label can hold three
        ' lines; for example, annular 8 at 90% gives "A:0.8".
        If annular_thickness > 0 Then
            FormParent.Label8.Text = FormParent.Label8.Text & vbNewLine & "A:" & Math.Round(thickness(annular_thickness, 20), 2) & " " & Common.CommonAtt.UnitTxt
            FormParent.Label9.Text = FormParent.Label9.Text & vbNewLine & "A:" & Math.Round(thickness(annular_thickness, 30), 2) & " " & Common.CommonAtt.UnitTxt
            FormParent.Label10.Text = FormParent.Label10.Text & vbNewLine & "A:" & Math.Round(thickness(annular_thickness, 40), 2) & " " & Common.CommonAtt.UnitTxt
            FormParent.Label11.Text = FormParent.Label11.Text & vbNewLine & "A:" & Math.Round(thickness(annular_thickness, 50), 2) & " " & Common.CommonAtt.UnitTxt
            FormParent.Label12.Text = FormParent.Label12.Text & vbNewLine & "A:" & Math.Round(thickness(annular_thickness, 60), 2) & " " & Common.CommonAtt.UnitTxt
            FormParent.Label13.Text = FormParent.Label13.Text & vbNewLine & "A:" & Math.Round(thickness(annular_thickness, 70), 2) & " " & Common.CommonAtt.UnitTxt
            FormParent.Label14.Text = FormParent.Label14.Text & vbNewLine & "A:" & Math.Round(thickness(annular_thickness, 80), 2) & " " & Common.CommonAtt.UnitTxt
            FormParent.Label15.Text = FormParent.Label15.Text & vbNewLine & "A:" & Math.Round(thickness(annular_thickness, 90), 2) & " " & Common.CommonAtt.UnitTxt

        End If

    End Sub
End Class
