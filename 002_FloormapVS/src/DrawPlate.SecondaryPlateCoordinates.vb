Imports FloormapVS.Common.PublicFunctions
Imports FloormapVS.FlashWarningMessage
Imports FloormapVS.Common.PublicVariables
Imports FloormapVS.Common.CommonVariables
Imports MilaBex

Partial Public Class DrawPlate
    Inherits FillGraphicData

#Region "Private Methods"

    ''' <summary>
    ''' Sets the x, y, hight and width coordinates of secondary tank depending on the orientation
    ''' </summary>
    ''' <param name="Ctrl">Indicates the parent control on which the tank has to be drawn</param>
    ''' <remarks>Tank does not have an object, we have to create it depending upon the requirement. Also we will setting its coordinates</remarks>
    Private Sub SecondaryFillplateCoordinates(Ctrl As Control)
        'Sets the offset value for the plate
        Dim PlateOffset As Integer = Common.CommonAtt.CompPlateOffsetX

        'Checks whether the oriantation is horizontal if it is horizontal
        If TankData.SecTank.Row(SinglePlateStruct.PlateCoor.Row - 1).
            Plates(SinglePlateStruct.PlateCoor.Plate - 1).PlateOrientation = "H" Then

            'Sets the y coordinate to the center of the control
            SinglePlateStruct.PlateCoor.PlateDimens.Y = Ctrl.Height / 2 -
            SinglePlateStruct.PlateCoor.PlateWidth * SinglePlateStruct.PlateCoor.Scale / 2 + Common.CommonAtt.CompPlateOffsetY

            'Sets the width to the plate's length
            SinglePlateStruct.PlateCoor.PlateDimens.Width =
                SinglePlateStruct.PlateCoor.PlateLen * SinglePlateStruct.PlateCoor.Scale

            'Sets the height to the plate's width
            SinglePlateStruct.PlateCoor.PlateDimens.Height =
                SinglePlateStruct.PlateCoor.PlateWidth * SinglePlateStruct.PlateCoor.Scale

            'Sets the x coordinate to the center of the control minus plate's width
            Dim X As Integer = Ctrl.Width / 2 - SinglePlateStruct.PlateCoor.PlateDimens.Width / 2
            ' VB "/" yields a Double, and storing it in the Integer rounds half to even: a
            ' 400-wide control and a 101-wide plate give 200 - 50.5 = 149.5, stored as 150. The X
            ' offset is added only after this centring, while the Y offset is already part of Y.
            SinglePlateStruct.PlateCoor.PlateDimens.X = X + PlateOffset

        Else

            'Sets the width to the plate's width
            SinglePlateStruct.PlateCoor.PlateDimens.Width =
                SinglePlateStruct.PlateCoor.PlateWidth * SinglePlateStruct.PlateCoor.Scale

            'Sets the height to the plate's length
            SinglePlateStruct.PlateCoor.PlateDimens.Height =
                SinglePlateStruct.PlateCoor.PlateLen * SinglePlateStruct.PlateCoor.Scale

            'Sets the y coordinate to the center of the control minus plate's length
            SinglePlateStruct.PlateCoor.PlateDimens.Y = Ctrl.Height / 2 -
                SinglePlateStruct.PlateCoor.PlateLen * SinglePlateStruct.PlateCoor.Scale / 2 + Common.CommonAtt.CompPlateOffsetY

            'Sets the x coordinate to the center of the control
            Dim X As Integer = (Ctrl.Width - SinglePlateStruct.PlateCoor.PlateDimens.Width) / 2
            ' Same centring as the horizontal branch, written as one division: (400 - 101) / 2 =
            ' 149.5, stored as 150.
            SinglePlateStruct.PlateCoor.PlateDimens.X = X + PlateOffset

        End If
        ' This forces a blocking collection of all generations every time the coordinates are set.
        GC.Collect()
    End Sub


#End Region

End Class
