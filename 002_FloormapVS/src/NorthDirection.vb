''' <summary>
''' Serializable wrapper that holds a single integer angle for the north direction.
''' </summary>
<Serializable>
Public Class NorthDirection
    <Serializable>
    Public Structure North
        Public Angle As Integer
    End Structure
End Class
