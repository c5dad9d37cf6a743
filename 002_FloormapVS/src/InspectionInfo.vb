'This class is to hold all the information about the inspection
'That way I don't have too many global variables
''' <summary>
''' Setters copy each value into TankData at once; values changed on TankData directly are not read
''' back here.
''' </summary>
Public Class InspectionInfo


    ''' <summary>
    ''' These are plain fields, unlike the properties below, so assigning them updates nothing in
    ''' TankData.
    ''' </summary>
    Public NomFloorThickness As Double
    Public NomCoatingThickness As Double
    Public MeasurmentUnits As Boolean


  ''' <summary>
  ''' Until set, each String property's getter returns Nothing because its backing field starts
  ''' unassigned; setting one also writes the same value to TankData.Tank.
  ''' </summary>
  Public Property InspectionCompany() As String
        Get
            Return __inspectionCompany
        End Get
        Set(ByVal value As String)
            __inspectionCompany = value
            TankData.Tank.Company = __inspectionCompany
        End Set
    End Property

    Private __inspectionCompany As String


    Public Property Client() As String
        Get
            Return __client
        End Get
        Set(ByVal value As String)
            __client = value
            TankData.Tank.Client = __client
        End Set
    End Property

    Private __client As String


    Public Property TankID() As String
        Get
            Return __tankID
        End Get
        Set(ByVal value As String)
            __tankID = value
            TankData.Tank.TankID = __tankID
        End Set
    End Property

    Private __tankID As String


    ''' <summary>
    ''' The date is kept as text with no parsing or checking, so any string is passed to
    ''' TankData.Tank.InspDate exactly as given.
    ''' </summary>
    Public Property InspectionDate() As String
        Get
            Return __inspectionDate
        End Get
        Set(ByVal value As String)
            __inspectionDate = value
            TankData.Tank.InspDate = __inspectionDate
        End Set
    End Property

    Private __inspectionDate As String


    Public Property Location() As String
        Get
            Return __location
        End Get
        Set(ByVal value As String)
            __location = value
            TankData.Tank.Location = __location
        End Set
    End Property

    Private __location As String


    Public Property EquipmentSerialNumber() As String
        Get
            Return __equipmentSerialNumber
        End Get
        Set(ByVal value As String)
            __equipmentSerialNumber = value
            TankData.Tank.EquipmentSerial = __equipmentSerialNumber
        End Set
    End Property

    Private __equipmentSerialNumber As String


    ''' <summary>
    ''' This setter only stores the value here; no TankData field receives it, so code reading
    ''' TankData won't see the operator.
    ''' </summary>
    Public Property InspectionOperator() As String
        Get
            Return __inspectionOperator
        End Get
        Set(ByVal value As String)
            __inspectionOperator = value
        End Set
    End Property

    Private __inspectionOperator As String


    Public Property NumberOfAnnulars() As Integer
        Get
            Return __numberOfAnnulars
        End Get
        Set(ByVal value As Integer)
            __numberOfAnnulars = value
            ' The annular count is stored in TankData as the number of annular plates.
            TankData.Tank.Annular.NoOfPlates = __numberOfAnnulars
        End Set
    End Property

    Private __numberOfAnnulars As Integer


    Public Property TankDiameter() As Double
        Get
            Return __tankDiameter
        End Get
        Set(ByVal value As Double)
            __tankDiameter = value
            ' The diameter becomes the annular InnerDiameter in TankData as given, with no
            ' conversion whatever MeasurmentUnits holds.
            TankData.Tank.Annular.InnerDiameter = __tankDiameter
        End Set
    End Property

    Private __tankDiameter As Double

    Public Property NorthDirection() As Double
        Get
            Return __northDirection
        End Get
        Set(ByVal value As Double)
            __northDirection = value
            ' Int rounds toward negative infinity before CInt, so 89.7 gives 89 and -0.5 gives -1;
            ' the full Double stays in __northDirection and is what the getter returns.
            TankData.North.Angle = CInt(Int(__northDirection))
        End Set
    End Property

    Private __northDirection As Double

End Class
