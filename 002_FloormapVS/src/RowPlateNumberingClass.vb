''' <summary>
''' Turns a 1-based row and plate into the plate number shown on the tank drawing when plates are
''' numbered rather than named by row/plate: the running count row by row, or with raster text the
''' serpentine count, where the second, fourth... rows (odd indices) count down from their right.
''' It is the inverse of Form1.PlateToRowPlate. Rows of 5 and 4 plates give row 2, plate 1 the
''' number 6, or 9 with raster text. A row or plate outside the tank, such as 0 for no plate, gives 0.
''' </summary>
Public Class RowPlateNumberingClass

    Public Shared Function RowPlateToNumber(ByVal Row As Integer, ByVal Plate As Integer) As Integer

        If TankData.Tank.Row Is Nothing OrElse Row < 1 OrElse Row > TankData.Tank.Row.Length Then Return 0
        Dim RowLen As Integer = TankData.Tank.Row(Row - 1).Plates.Length
        If Plate < 1 OrElse Plate > RowLen Then Return 0

        Dim Before As Integer = 0
        For RowIndex = 0 To Row - 2
            Before += TankData.Tank.Row(RowIndex).Plates.Length
        Next

        If TankData.Tank.RowPlateRasterText AndAlso (Row - 1) Mod 2 = 1 Then
            Return Before + RowLen - Plate + 1
        End If
        Return Before + Plate

    End Function

End Class
