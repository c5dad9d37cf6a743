Imports FloormapVS.XYStruct
Imports System.Xml.Serialization

''' <summary>
''' Marked Serializable and saved by XML; Scans and Obst are skipped. XmlSerializer uses the
''' parameterless constructor when reading, so loading a plate also raises the tank's plate count.
''' </summary>
<Serializable()>
Public Class Plate
    ' Remember that the tank is being filled from row 1 onwards

    'Serialised
    '-----------
    Private __row As Integer
    Private __column As Integer
    Private __index As Integer

    Public DatumLocated As DatumLocation
    'These objects are not serialised as they are held in separate files
    <XmlIgnore>
    Public Scans() As Scan
    <XmlIgnore>
    Public Obst As Obstructions

    Public Raster As Boolean
    Public MeasurmentUnit As Measurement
    Public InspectionDate As Date
    Public DatumX As Single
    Public DatumY As Single
    '-----------

    Public Property Row As Integer 'Stores the row number for correct placement on the file system
        Get
            Return __row
        End Get
        Set(ByVal Value As Integer)
            __row = Value

            'Local variable which is used to set the plate reference - the part refers to the Vessel Row
            Dim RowIndex As Integer = __row

            'Increases the number of rows in the tank object
            If TankData.Tank.Row.Length <= RowIndex Then
                ' ReDim Preserve keeps the existing rows and makes RowIndex the upper bound, so
                ' Row = 5 gives six slots, 0 to 5.
                ReDim Preserve TankData.Tank.Row(RowIndex)
            End If

        End Set
    End Property

    Public Property Column As Integer 'Stores the column number for correct placement on the file system
        Get
            Return __column
        End Get
        Set(ByVal Value As Integer)
            __column = Value

            'Local variable which is used to set the plate reference - the part refers to the Vessel part which is matched to the Plate.ini' file
            Dim PlateIndex As Integer = __column

            'Increases the number of plates in the tank object
            If TankData.Tank.Row(Row).Plates Is Nothing OrElse TankData.Tank.Row(Row).Plates.Length <= PlateIndex Then
                ' This reads Row, so Row must be set before Column on each plate.
                ReDim Preserve TankData.Tank.Row(Row).Plates(PlateIndex)
            End If

        End Set
    End Property

    Public Property Index As Integer 'Refers to the plate to extract from the Plate.Ini file
        Get
            Return __index
        End Get
        Set(ByVal Value As Integer)
            __index = Value
        End Set
    End Property

    Public Sub New() 'Automatically increments the plate count
        ' Every construction counts, including temporary or deserialised plates.
        TankData.Tank.TotalNoOfPlates += 1
    End Sub

End Class
