Imports System.IO

''' <summary>
''' Reads back a tank written by Save.saveTNK: the .tkf (TankSave) and the part files in the folder
''' beside it, in the order and types saveTNK writes them.
''' </summary>
Public Class Load

    Private bfLoad As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter()

    ''' <summary>
    ''' Asks for a .tkf and loads it into TankData and the other structures. Returns False on Cancel
    ''' or when the .tkf itself cannot be read.
    ''' </summary>
    Public Function LoadTNKData() As Boolean
        FormParent.OpenFileDialog1.Filter = "Tank Files (*.tkf)|*.tkf"
        FormParent.OpenFileDialog1.FileName = ""
        If FormParent.OpenFileDialog1.ShowDialog(FormParent) = DialogResult.Cancel Then
            Return False
        End If
        Form1.ShowProgress = True
        Return LoadTKF(FormParent.OpenFileDialog1.FileName)
    End Function

    ''' <summary>
    ''' Loads the demo tank shipped beside the program file (Demo\Demo.tkf and its part files in Demo\).
    ''' Runs on LoadTestExample's worker thread: sets Success and clears ThreadExecuting, which ends
    ''' LoadTestExample's wait loop.
    ''' </summary>
    Public Sub LoadTESTData()
        Try
            CommonAtt.Success = LoadTKF(Path.GetDirectoryName(GetType(Load).Assembly.Location) & "\Demo\Demo.tkf")
            If CommonAtt.Success Then
                ' Lays the plates out on the Tank View, shows the tank's profile and fills the annular boxes and slider
                ' ChangeAnnular reads, as LoadProcess and LoadThread do after LoadTNKData; LoadTestExample
                ' then draws it. Done on the form's thread, which pumps messages while it waits.
                FormParent.Invoke(New MethodInvoker(
                    Sub()
                        Dim Fill As New FillGraphicData
                        Fill.FillControl(FormParent.PictureBox1, True, False, False)
                        FormParent.setProfileText()
                        FormParent.TextBox1.Text = TankData.Tank.Annular.NoOfPlates
                        FormParent.TextBox2.Text = FormParent.Measure_Display(TankData.Tank.Annular.Width)
                        FormParent.TextBox3.Text = FormParent.Measure_Display(TankData.Tank.Annular.InnerDiameter)
                        FormParent.RadioButton21.Checked = TankData.Tank.Annular.IsPlateAbove
                        FormParent.TrackBar6.Value = TankData.Tank.Annular.AngleOffset
                    End Sub))
            End If
        Catch ex As Exception
            ' As in SaveTankFile: whatever fails, the wait loop is ended below.
            Debug.WriteLine(ex.ToString())
        End Try
        Form1.ProgVal = 100
        CommonAtt.ThreadExecuting = False
    End Sub

    ''' <summary>
    ''' Deserializes the objects saveTNK wrote one after another into FileName, in order.
    ''' </summary>
    Private Function ReadPart(ByVal FileName As String) As List(Of Object)
        Dim Values As New List(Of Object)
        Using myfsPart As New FileStream(FileName, FileMode.Open, FileAccess.Read)
            While myfsPart.Position < myfsPart.Length
                Values.Add(bfLoad.Deserialize(myfsPart))
            End While
        End Using
        Return Values
    End Function

    Private Function LoadTKF(ByVal sTnkName As String) As Boolean
        Dim sPath As String = Path.GetDirectoryName(sTnkName)
        Dim I, j As Integer
        Form1.UpperLabel = "Loading File...     Please Wait"
        Form1.LowerLabel = "Loading File from: " & sPath
        Form1.ProgVal = 20

        Dim newTank As DataStruct.TankSave
        Try
            newTank = ReadPart(sTnkName)(0)
        Catch ex As Exception
            MsgBox(ex.ToString)
            MsgBox("Load Failed", MsgBoxStyle.Critical, "Input Error")
            Return False
        End Try

        ' The same fields saveTNK copies into the TankSave; rows come from the .plf files below.
        TankData.Tank = New DataStruct.Tank
        TankData.Tank.Annular = newTank.Annular
        TankData.Tank.Client = newTank.Client
        TankData.Tank.Comments = newTank.Comments
        TankData.Tank.Company = newTank.Company
        TankData.Tank.EquipmentSerial = newTank.EquipmentSerial
        TankData.Tank.InspDate = newTank.InspDate
        TankData.Tank.Location = newTank.Location
        TankData.Tank.ManwayDiameter = newTank.ManwayDiameter
        TankData.Tank.NewDataType = newTank.NewDataType
        TankData.Tank.Operator = newTank.Operator
        TankData.Tank.ReportLogo = newTank.ReportLogo
        TankData.Tank.RowPlateNumbering = newTank.RowPlateNumbering
        TankData.Tank.Stats = newTank.Stats
        TankData.Tank.TankID = newTank.TankID
        TankData.Tank.TotalNoOfPlates = newTank.TotalNoOfPlates
        TankData.Tank.TotalNoOfRows = newTank.TotalNoOfRows
        TankData.Tank.shapes.Shapes = newTank.shapes.Shapes
        TankData.Tank.FileVersion = newTank.FileVersion
        ' ChangeAnnular takes the annular plate count from AnnularNumberTemp, as the wizard leaves it.
        Form1.AnnularNumberTemp = TankData.Tank.Annular.NoOfPlates

        ' Each part is read on its own; a missing or unreadable part leaves that structure as it was.
        Try
            AnnularPatch.AnnularPatches = ReadPart(sPath & "\Annular_Patches.dat")(0)
        Catch
        End Try
        Try
            TankData.North = ReadPart(sPath & "\Direction.dat")(0)
        Catch
        End Try
        Try
            CommonAtt.ShowNorth = ReadPart(sPath & "\Direction_Show.dat")(0)
        Catch
        End Try

        ''Load the setup, in saveTNK's order
        Try
            Dim S As List(Of Object) = ReadPart(sPath & "\Setup.dat")
            CommonAtt.CurrentImportResolution = S(0)
            CommonAtt.MachineUsed = S(1)
            CommonAtt.TrackWidth3D = S(2)
            CommonAtt.NumberOfChannelsToConsume = S(3)
            ' S(4) is the fixed 10 saveTNK writes in this slot.
            CommonAtt.SideOffset = S(5)
            CommonAtt.DefectWidthinMM = S(6)
            CommonAtt.DefectLengthinMM_3D = S(7)
            CommonAtt.defect_offset_3D = S(8)
            CommonAtt.DefaultStartOffset_3D = S(9)
            CommonAtt.NotJumpTrigger_3D = S(10)
            CommonAtt.NumberOfChannels_3D = S(11)
            CommonAtt.ChannelStart_3D = S(12)
            CommonAtt.ChannelEnd_3D = S(13)
            CommonAtt.NumberOfReadingsPerDefectBlock_3D = S(14)
            CommonAtt.DataDivisor_3D = S(15)
            CommonAtt.CurrentSurface_3D = S(16)
            ' The 3D defect width is not saved: Apply3DSettings sets the offset to half of it, and
            ' ApplyVS2iSettings sets it to 1.
            CommonAtt.DefectWidthinMM_3D = If(CommonAtt.MachineUsed = MachineType.FM3D, 2 * CommonAtt.defect_offset_3D, 1)
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
        Try
            Dim C As List(Of Object) = ReadPart(sPath & "\Common.dat")
            CommonAtt.XAnnularOffset = C(0)
            CommonAtt.YAnnularOffset = C(1)
            CommonAtt.AnnYOffsetTrackBarVal = C(2)
            CommonAtt.AnnXOffsetTrackBarVal = C(3)
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try

        Try
            TankData.Tank.ReportLogo = ReadPart(sPath & "\CompanyLogo.dat")(0)
        Catch
        End Try
        Try
            TankData.Thick = ReadPart(sPath & "\Thickness.dat")(0)
        Catch
        End Try
        Try
            TankData.Outer_Annulars = ReadPart(sPath & "\Outer_rings.dat")(0)
        Catch
        End Try
        Try
            TankData.Annular_tracks = ReadPart(sPath & "\Annular_tracks.dat")(0)
        Catch
        End Try
        Try
            TankData.NotComments = ReadPart(sPath & "\Comments.dat")(0)
        Catch
        End Try

        ''Load the Plate points: r<R>p<P>.plf, numbered from 1. Each row is as long as its highest plate number.
        Dim PlateCount As New Dictionary(Of Integer, Integer)
        For Each f As String In Directory.GetFiles(sPath, "r*p*.plf")
            Dim m = Text.RegularExpressions.Regex.Match(Path.GetFileName(f), "^r(\d+)p(\d+)\.plf$", Text.RegularExpressions.RegexOptions.IgnoreCase)
            If m.Success Then
                I = CInt(m.Groups(1).Value) - 1
                If Not PlateCount.ContainsKey(I) OrElse PlateCount(I) < CInt(m.Groups(2).Value) Then PlateCount(I) = CInt(m.Groups(2).Value)
            End If
        Next
        ReDim TankData.Tank.Row(If(PlateCount.Count = 0, 0, PlateCount.Keys.Max + 1) - 1)
        For I = 0 To TankData.Tank.Row.Length - 1
            TankData.Tank.Row(I).ID = I + 1
            TankData.Tank.Row(I).NoOfPlatesInRow = If(PlateCount.ContainsKey(I), PlateCount(I), 0)
            ReDim TankData.Tank.Row(I).Plates(TankData.Tank.Row(I).NoOfPlatesInRow - 1)
            For j = 0 To TankData.Tank.Row(I).Plates.Length - 1
                Try
                    Form1.UpperLabel = "Loading File: Row " & (I + 1) & ", Plate " & (j + 1) & ", Please Wait"
                    TankData.Tank.Row(I).Plates(j) = ReadPart(sPath & "\r" & (I + 1) & "p" & (j + 1) & ".plf")(0)
                Catch ex As Exception
                    Form1.UpperLabel = "Unable to load Row " & (I + 1) & ", Plate " & (j + 1) & vbCrLf & ex.ToString
                End Try
            Next
        Next
        Form1.ProgVal = 30

        ''Load the Pictures, and their files into the temp folder
        Try
            TankData.Real_Pictures = ReadPart(sPath & "\pictures.dat")(0)
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
        Try
            Dim rt As New Real_Representation_tool()
            rt.Temp_dir_remove()
            rt.Temp_dir_copy_all_from(sPath & "\pictures")
        Catch
        End Try

        Try
            CommonAtt.Annular_type = ReadPart(sPath & "\annular_type.dat")(0)
        Catch
        End Try
        Try
            CommonAtt.importThreshold = ReadPart(sPath & "\Import_Threshold.dat")(0)
        Catch
        End Try

        GC.Collect()
        Return True
    End Function

End Class
