' Holds the state for printing: four print documents, shared page settings, and counters, flags
' and temporary values used while pages are produced. The constructor keeps the given picture box
' and gives the tank document the shared page settings. Each page request from the tank document
' goes to PrintTank, with False as the second argument.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports Newtonsoft.Json
Imports MilaBex

Imports FloormapVS.Defect_List_Window

Imports FloormapVS.Form1

Imports MilaBex.RegionUI

Partial Public Class Printing

    Private nextPage As Integer

    Public Shared SilverLogo As Image
    Public Shared PageSettings As New PageSettings
    ''' <summary>
    ''' WithEvents lets the Handles clause below attach PrintReport to this document's PrintPage
    ''' event.
    ''' </summary>
    Public WithEvents DocTank As New PrintDocument
    Public WithEvents DocPlate As New PrintDocument
    Public WithEvents DocPatchPlate As New PrintDocument
    Public WithEvents DocPlateWithDefectsList As New PrintDocument
    Public Shared DefaultPrinterSettings As Boolean

    Public Shared picture_ratio As Integer = 3

    Private Picturebox1 As New PictureBox

    Private FirstListRun As Boolean

    Private FinishedAnnularsVerification As Boolean

    Private NotFirstPage As Boolean
   
    Private IndxedPlateCountPrint As Integer

    Private PrintPlateDataFlag As Boolean
    Private PrintPlateStatsFlag As Boolean
    Private PrintPlateVacFlag As Boolean


    Private PrintSelectedRow As Integer
    Private PrintSelectedPlate As Integer

    Private ZoomTemp As Double
    Private ScaleTemp, PlateScaleTemp As Double
    Private ScrollXTemp, ScrollYTemp As Double
    Private LayoutXTemp, LayoutYTemp As Integer
  

    Private FinishedPlateList As Boolean = False

    Private TypeCount As Integer = 0
    Private TankCount As Integer = 0

    Private TypeCountAnnular As Integer = 0

    Private LoRow, HiRow, LoPlate, HiPlate, RowCount, PlateCount As Integer

    Private PageCount As Integer = 1
    Private CurrentPageNumber As Integer = 1
    Private DefectCount As Integer
    Private TrackCount As Integer

    Private PlateListMorePages, TrackCompleted, AllInfo As Boolean
    Private PlateDefectInfo As PlateDefectInfo = New PlateDefectInfo

    Private PatchCount As Integer = 0
    Private DrawingPatchPlateList As Boolean = True

    Private Area_of_patch_plates_required As Double = 0

    Private NoDefectString As String = "N/A"

    ''' <summary>
    ''' Only DocTank gets the shared PageSettings here; the other three documents keep the settings
    ''' they were created with.
    ''' </summary>
    Public Sub New(ByVal Picturebox As PictureBox)
        Picturebox1 = Picturebox
        DocTank.DefaultPageSettings = PageSettings
    End Sub

    ''' <summary>
    ''' Runs once for each page the tank document prints. PrintTank gets this page's event
    ''' arguments, so whatever it sets in HasMorePages decides whether another call follows.
    ''' </summary>
    Private Sub PrintReport(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles DocTank.PrintPage

        Call PrintTank(e, False)

    End Sub

End Class
