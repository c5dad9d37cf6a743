' Keeps obstruction points with decimal X and Y as XML attributes, and resizes their array through
' the count property.
Imports System.Xml.Serialization

<Serializable()>
Public Class Obstructions
    <XmlElement("Obstructions")> Public j() As ObType
    Dim __numberOfObstructions As Integer

    Public Property NumberOfObstructions() As Integer
        Get
            Return __numberOfObstructions
        End Get
        Set(value As Integer)
            ' The field keeps the upper index, not the count: setting 3 stores 2 and keeps three
            ' existing elements, indices 0 to 2, so the getter then returns 2.
            __numberOfObstructions = value - 1
            ReDim Preserve j(__numberOfObstructions)
        End Set
    End Property

    Public Class ObType
        <XmlAttribute> Public X As Decimal
        <XmlAttribute> Public Y As Decimal
        <XmlElement> Public aa As Integer

    End Class
End Class
