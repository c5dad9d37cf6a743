<Serializable()>
Public Class Comments
    Private __numberOfComments As Integer

    ''' <summary>
    ''' Set and get the array size + 1
    ''' </summary>
    Public Property NumberOfComments() As Integer
        Get
            Return __numberOfComments
        End Get
        Set(value As Integer)
            ' This stores the count and sizes the array to it. Setting 3 gives
            ' Comment(0 to 2) and reads back 3. Preserve keeps existing entries.
            __numberOfComments = value
            ReDim Preserve Comment(__numberOfComments - 1)
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("Comment")> _
    Public Comment() As CommentType

    Public Class CommentType
        <System.Xml.Serialization.XmlAttribute()> _
        Public X As Decimal


        <System.Xml.Serialization.XmlAttribute()>
        Public Y As Decimal


        <System.Xml.Serialization.XmlElement()>
        Public CommentText As String

    End Class

End Class
