''' <summary>
''' One customisation shape drawn on the tank view (line, square, circle, text or manway).
''' Saved with the tank, so it is serialisable. Positions are kept as offsets from the view
''' centre (XToCentre...) and turned back into pixels (XCoor, StartPointX...) at each draw.
''' </summary>
<Serializable()>
Public Class Shape
    Public Type As String
    Public XCoor As Double
    Public YCoor As Double
    Public StartPointX As Integer
    Public StartPointY As Integer
    Public EndPointX As Integer
    Public EndPointY As Integer
    Public XToCentre As Double
    Public YToCentre As Double
    Public XToCentreEnd As Double
    Public YToCentreEnd As Double
    Public Width As Double
    Public Height As Double
    Public Radius As Double
    Public Angle As Double
    Public LineColour As Color
    Public FillColour As Color
    Public LineWidth As Integer
    Public Filled As Boolean
    Public Text As String
    Public TextFont As Font
    Public TextColour As Color
End Class
