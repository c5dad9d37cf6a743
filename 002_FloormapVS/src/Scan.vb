''' <summary>
''' Holds one serialized scan: assigning the Base64 Data string immediately unpacks it into the
''' DataArray grid of Single readings, one column per sensor, so only the string and the scalar
''' fields need to be saved.
''' </summary>
<Serializable()> _
Public Class Scan

    Dim _Data As String

    Public Property Data() As String
        Get
            Return _Data
        End Get
        Set(ByVal Value As String)
            _Data = Value
            ' NumberOfSensors must be set before Data; StringToArray divides by it with integer
            ' division, so zero throws.
            StringToArray()
        End Set
    End Property

    Public Index As Integer
    Public X As Single
    Public Y As Single
    Public TrackWidth As Decimal
    Public TrackLength As Decimal
    Public Transverse As Boolean
    Public StartPos As Integer
    Public NumberOfSensors As Integer
    Public CalValue20 As Integer
    Public CalValue40 As Integer
    Public CalValue60 As Integer
    Public CalValue80 As Integer
    Public TrackNumber As Integer
    ''' <summary>
    ''' Skipped by XML serialization; it is rebuilt from Data whenever Data is set.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnore()> _
    Public DataArray(,) As Single

    Private Sub StringToArray()

        Dim ByteArray() As Byte = Convert.FromBase64String(_Data)

        ' The bound is an upper index, so 16 bytes give 4 elements, one per four-byte reading.
        Dim SingleArray((ByteArray.Length \ 4) - 1) As Single
        ConvertByteArrayToSingleArray(ByteArray, SingleArray)

        ' Integer division rounded up: 5 elements over 2 sensors give 3 rows.
        Dim Length As Integer = (SingleArray.Length + NumberOfSensors - 1) \ NumberOfSensors
        ' ReDim bounds are upper indices, giving Length + 1 rows and NumberOfSensors + 1 columns;
        ' the extra row and column stay zero. With 10 readings and 4 sensors, Length is 3.
        ReDim DataArray(Length, NumberOfSensors)
        Dim count As Integer = 0

        For i As Integer = 0 To Length - 1

            For j As Integer = 0 To NumberOfSensors - 1

                ' The last filled row may be partial: 10 readings over 4 sensors leave row 2 with
                ' two values and two zeros.
                If count < SingleArray.Length Then

                    DataArray(i, j) = SingleArray(count)

                    count += 1

                End If

            Next

        Next

        Application.DoEvents()

    End Sub

    Private Sub ConvertByteArrayToSingleArray(ByRef byteArray() As Byte, ByRef SingleArray() As Single)

        For x As Integer = 0 To (byteArray.Length \ 4) - 1
            ' BitConverter reads in the machine's byte order; trailing bytes that do not make a
            ' full four are skipped.
            SingleArray(x) = BitConverter.ToSingle(byteArray, x * 4)
        Next

    End Sub

End Class
