''' <summary>
''' Nests serializable picture records: a tank holds rows of plates and rings of annulars, and each
''' plate or annular carries an array of Representation entries giving a comment, image file name,
''' position, size and importance.
''' </summary>
<Serializable>
Public Class Pictures
    <Serializable>
    Public Structure Representation
        Public comment As String
        Public picture_filename As String
        Public X As Integer
        Public Y As Integer
        Public importance As Integer
        Public width As Integer
        Public height As Integer
    End Structure
    <Serializable>
    Public Structure plate

        Public Real_Representation() As Representation
    End Structure
    <Serializable>
    Public Structure Row
        Public Plate() As plate
    End Structure
    <Serializable>
    Public Structure Annular
        Public Real_Representation() As Representation
    End Structure
    <Serializable>
    Public Structure Ring

        Public Annular() As Annular
    End Structure
    <Serializable>
    Public Structure Tank


        ''' <summary>
        ''' Both arrays start as Nothing until they are sized.
        ''' </summary>
        Public Ring() As Ring
        Public Row() As Row

    End Structure

End Class
