''' <summary>
''' Keeps the canvas edges, size, centre, scale and mouse position in shared fields, so every
''' instance and caller reads and writes one copy. DrawApp fills the controls and copies the region
''' coordinates and scale from RegionCoordinates.Coor and Common.CommonAtt into those fields.
''' Initialize instead takes the edges straight from a control.
''' </summary>
Public Class Appruances
    Public Shared CanvasWidth As Double
    Public Shared CanvasHeight As Double
    Public Shared CanvasLeft As Double
    Public Shared CanvasRight As Double
    Public Shared CanvasTop As Double
    Public Shared CanvasBottom As Double
    Public Shared CanvasXCentre As Double
    Public Shared CanvasYCentre As Double
    Public Shared CentreX As Double
    Public Shared CentreY As Double


    Public Shared Scale As Double
    Public Shared MouseX As Integer
    Public Shared MouseY As Integer
    ''' <summary>
    ''' Ctrl is filled first, then the shared fields are set and Ctrl is forced to repaint with
    ''' Update before Picturebox1 is filled. The canvas fields therefore hold the RegionCoordinates
    ''' values by the time the second control is painted.
    ''' </summary>
    Public Sub DrawApp(Ctrl As Control, Picturebox1 As Control)

        Dim gr As Graphics
        Dim dr As New DrawGraphicData
        'Graphical bitmap

        Dim bmp = New Bitmap(Ctrl.Width, Ctrl.Height)
        gr = Graphics.FromImage(bmp)
        gr.Dispose()
        bmp.Dispose()

        Dim fill As New FillGraphicData
        fill.FillControl(Ctrl, True, False, False)

        Dim Coordinates As New RegionCoordinates
        CentreX = RegionCoordinates.Coor.CentreX
        CentreY = RegionCoordinates.Coor.CentreY
        CanvasBottom = RegionCoordinates.Coor.CtrlBottom
        CanvasHeight = RegionCoordinates.Coor.CtrlHeight
        CanvasLeft = RegionCoordinates.Coor.CtrlLeft
        CanvasRight = RegionCoordinates.Coor.CtrlRight
        CanvasTop = RegionCoordinates.Coor.CtrlTop
        CanvasWidth = RegionCoordinates.Coor.CtrlWidth
        Scale = Common.CommonAtt.Scale
        Ctrl.Update()
        fill.FillControl(Picturebox1, True, False, False)


    End Sub
    Public Sub Initialize(Ctrl As Control)
        ' The centres come from the edge fields as they stand before this call, because the edges
        ' are only overwritten below. For example, left 0 and right 801 give 801 \ 2 = 400.
        CanvasXCentre = (CanvasRight - CanvasLeft) \ 2
        CanvasYCentre = (CanvasBottom - CanvasTop) \ 2
        CentreX = Ctrl.Left + CanvasXCentre
        CentreY = Ctrl.Top + CanvasYCentre
        CanvasWidth = Ctrl.Width
        CanvasHeight = Ctrl.Height
        CanvasLeft = Ctrl.Left
        CanvasRight = Ctrl.Right
        CanvasTop = Ctrl.Top
        CanvasBottom = Ctrl.Bottom
    End Sub
End Class
