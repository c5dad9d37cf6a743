''' <summary>
''' Holds a shared patch plate: coordinate points, each with X, Y and a loss value, plus jagged
''' short data.
''' </summary>
Public Class XYStruct
    Public Shared PatchPlate As XandY
    Public Structure XandY
        Public Coors() As Coordinates
        Public Data()() As Short
    End Structure
    Public Structure Coordinates
        Public X As Integer
        Public Y As Integer
        Public Loss As Integer
    End Structure

    Public Sub New()

    End Sub
End Class
