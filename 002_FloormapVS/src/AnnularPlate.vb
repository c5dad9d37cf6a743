''' <summary>
''' Serializable Plate subtype carrying an annular index, two widths and two heights.
''' </summary>
<Serializable()>
Public Class AnnularPlate
    Inherits Plate

    Public AnnularIndex As Integer


    Public LongWidth As Decimal
    Public ShortWidth As Decimal

    Public SideHeight As Decimal

    Public MainHeight As Decimal

End Class
