''' <summary>
''' Pure data types with no methods, nesting into one tree: a Tank holds Rows, each Row holds
''' Plates, and each Plate holds Track and Transverse arrays whose elements carry their own Nots or
''' TransNots arrays. All levels are marked Serializable, so the whole tree can be serialized from a
''' Tank.
''' </summary>
<Serializable>
Public Class NotInfo
    <Serializable>
    Public Structure Nots
        Public ID As Integer
        Public TrackNumber As Integer
        Public Start As Integer
        Public Ends As Integer
        Public Comment As String
    End Structure
    ''' <summary>
    ''' Same fields as Nots, but a separate type, so a Trans array cannot take Track entries.
    ''' </summary>
    <Serializable>
    Public Structure TransNots
        Public ID As Integer
        Public TrackNumber As Integer
        Public Start As Integer
        Public Ends As Integer
        Public Comment As String
    End Structure
    <Serializable>
    Public Structure Track
        Public IsVirtual As Boolean
        Public ID As Integer
        Public NoOfReadings As Integer
        Public Length As Integer
        Public Comment As String
        ''' <summary>
        ''' Declared without a size, so it stays Nothing until sized or assigned.
        ''' </summary>
        Public NotsArr() As NotInfo.Nots
    End Structure
    <Serializable>
    Public Structure Trans
        Public IsVirtual As Boolean
        Public ID As Integer
        Public DistanceX As Integer
        Public DistanceY As Integer
        Public Length As Integer
        Public ScanDirection As String
        Public NotsArr() As NotInfo.TransNots
    End Structure

    <Serializable>
    Public Structure Plate
        Public Comment As String
        Public Track() As NotInfo.Track
        Public Transverse() As NotInfo.Trans
    End Structure

    <Serializable>
    Public Structure Row
        Public ID As Integer
        ''' <summary>
        ''' Stored apart from Plates, and nothing here keeps it equal to Plates' length.
        ''' </summary>
        Public NoOfPlatesInRow As Integer
        Public Plates() As NotInfo.Plate
    End Structure

    <Serializable>
    Public Structure Tank
        Public Row() As NotInfo.Row
    End Structure

        
End Class
