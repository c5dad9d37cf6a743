Imports System.Drawing.Printing

Partial Public Class Printing


    ''' <summary>
    ''' The assigned numbers, not the declaration order, fix each corner: top left 0, top right 1,
    ''' bottom left 2, bottom right 3.
    ''' </summary>
    Enum Location
        ''' <summary>
        ''' Bottom left
        ''' </summary>
        Bottom_Left = 2
        ''' <summary>
        ''' Top left
        ''' </summary>
        Top_Left = 0
        ''' <summary>
        ''' Bottom right
        ''' </summary>
        Bottom_Right = 3
        ''' <summary>
        ''' Top right
        ''' </summary>
        Top_Right = 1
    End Enum
    ''' <summary>
    ''' The plate side a discontinuity lies on, numbered as Vacuum.Side stores it.
    ''' </summary>
    Enum SideType
        TOP = 1
        RIGHT = 2
        BOTTOM = 3
        LEFT = 4
    End Enum


    Function get_color(ByVal loss As Integer) As System.Drawing.Color
        Dim clr As Color
        Dim color_table As New ColourClass()

        ' Cases are tested top down, so each band is ten points wide: a loss of 35 gives Less40,
        ' anything below 20, negatives included, gives Less20, and 90 or more gives Less100.
        Select Case loss
            Case Is < 20#
                clr = ColourClass.Colour.Less20
            Case Is < 30#
                clr = ColourClass.Colour.Less30
            Case Is < 40#
                clr = ColourClass.Colour.Less40
            Case Is < 50#
                clr = ColourClass.Colour.Less50
            Case Is < 60#
                clr = ColourClass.Colour.Less60
            Case Is < 70#
                clr = ColourClass.Colour.Less70
            Case Is < 80#
                clr = ColourClass.Colour.Less80
            Case Is < 90#
                clr = ColourClass.Colour.Less90
            Case Is >= 90
                clr = ColourClass.Colour.Less100
        End Select

        Return clr
    End Function


End Class
