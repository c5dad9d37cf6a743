Public Class Reset

    ''' <summary>
    ''' Reset the offset variables to make sure defects print out correctly.
    ''' Not sure why these variables are getting set wrong, but this can be called in the 
    ''' print head of the various prints to make sure things are set correctly
    ''' before entering the loop that prints the defects.
    ''' </summary>
    Public Sub Reset_attributes()
        ' Zeroing the annular and scroll offsets before the defect loop keeps earlier adjustments
        ' from shifting printed defect positions.
        CommonAtt.XAnnularOffset = 0
        CommonAtt.YAnnularOffset = 0

        CommonAtt.ScrollOffsetX = 0
        CommonAtt.ScrollOffsetY = 0
    End Sub
End Class
