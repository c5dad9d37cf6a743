''' <summary>
''' Maps defect percentages to drawing colours. The nine band colours sit in the Shared Colour
''' structure and are not assigned in this class. GetColor picks a band by ten-point steps.
''' GetSurfaceIdentityColour chooses a mode: banded colour, or red, blue or green shades when the 3D
''' surface mode is IdentifyTopBottom, or fixed white or black, or grey. Both functions store their
''' result in the instance field TColour before returning it.
''' </summary>
Public Class ColourClass
    ''' <summary>
    ''' Shared by every instance; Annular_Condition reads it directly.
    ''' </summary>
    Public Shared Colour As Col


    Dim hue As Double, _
        saturation As Double, _
        value As Double

    Dim hi As Integer

    Dim f As Double

    Dim v As Integer, _
        p As Integer, _
        q As Integer, _
        t As Integer
    Private TColour As Color
    Private IdentifyColourForTopBottoma As Integer
    Public Structure Col
        Public Less20 As Color
        Public Less30 As Color
        Public Less40 As Color
        Public Less50 As Color
        Public Less60 As Color
        Public Less70 As Color
        Public Less80 As Color
        Public Less90 As Color
        Public Less100 As Color


    End Structure



    ''' <summary>
    ''' Each band spans ten points above 20: 35 gives Less40, negatives give Less20, and 90 or more
    ''' all give Less100.
    ''' </summary>
    Public Function GetColor(ByVal PercentageVal As Integer) As Color

        Select Case PercentageVal


            Case Is < 20
                TColour = Colour.Less20
            Case Is < 30
                TColour = Colour.Less30
            Case Is < 40
                TColour = Colour.Less40
            Case Is < 50
                TColour = Colour.Less50
            Case Is < 60
                TColour = Colour.Less60
            Case Is < 70
                TColour = Colour.Less70
            Case Is < 80
                TColour = Colour.Less80
            Case Is < 90
                TColour = Colour.Less90
            Case Is < 100
                TColour = Colour.Less100
            Case Is >= 100
                TColour = Colour.Less100
        End Select


        GetColor = TColour


    End Function
    Public Enum DefectDrawingColour
        Colour
        White
        Black
        GreyScale
    End Enum
    Public Function GetSurfaceIdentityColour(ByRef percentageOfDefect As Integer, ByRef PercentageTopSurface As Integer, ByVal ColourOutput As DefectDrawingColour) As Color

        Select Case ColourOutput

            Case DefectDrawingColour.Colour
                If Common.CommonAtt.CurrentSurface_3D = Common.SurfaceType.IdentifyTopBottom Then

                    ' Intensity starts at 155 and rises with the defect, capped at 255: 40 gives
                    ' 195, 120 gives 255.
                    IdentifyColourForTopBottoma = 155 + percentageOfDefect
                    If IdentifyColourForTopBottoma > 255 Then IdentifyColourForTopBottoma = 255
                    ' A top-surface value of 0 gives a blue shade, 100 gives a red one, and any
                    ' other value gives a green one.
                    If PercentageTopSurface = 0 Then
                        TColour = Color.FromArgb(255, 50, 50, IdentifyColourForTopBottoma)
                    ElseIf PercentageTopSurface = 100 Then
                        TColour = Color.FromArgb(255, IdentifyColourForTopBottoma, 0, 0)
                    Else
                        TColour = Color.FromArgb(255, 50, IdentifyColourForTopBottoma, 50)
                    End If
                Else
                    TColour = GetColor(percentageOfDefect)
                End If

            Case DefectDrawingColour.White

                TColour = Color.White
            Case DefectDrawingColour.Black

                TColour = Color.Black
            Case DefectDrawingColour.GreyScale

                ' Scales 0 to 100 onto 0 to 255, e.g. 50 gives 127.5, rounded to 128; values
                ' outside 0 to 100 push a channel beyond 0 to 255 and FromArgb throws
                ' ArgumentException.
                TColour = Color.FromArgb(255, percentageOfDefect * 2.55, percentageOfDefect * 2.55, percentageOfDefect * 2.55)

        End Select


        GetSurfaceIdentityColour = TColour


    End Function


End Class
