' Holds obstruction points for XML serialization, with X and Y as attributes and z as an element;
' setting the count resizes the array.
Option Explicit On
Option Strict On
Option Infer Off

Imports System.Xml.Serialization

<Serializable>
Public Class Obstructions
    Public Class ObType
        <XmlAttribute>
        Public X As Decimal
        <XmlAttribute>
        Public Y As Decimal
        <XmlElement>
        Public z As Integer
    End Class
    Private __numberOfObstructions As Integer
    Public Property NumberOfObstructions() As Integer
        Get
            Return __numberOfObstructions

        End Get

        Set(ByVal value As Integer)
            __numberOfObstructions = value
            ' Setting 3 gives indices 0 to 2 and keeps existing entries, and any added slots are
            ' Nothing; setting 0 leaves an empty array.
            ReDim Preserve Obstructions(__numberOfObstructions - 1)
        End Set
    End Property
    <XmlElement("Obstructions")>
    Public Obstructions() As ObType
End Class
