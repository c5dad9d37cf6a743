' Saves the job held in TankData, CommonAtt and AnnularPatch to disk after asking for a file name
' through FormParent's save dialog, and asks before replacing a file that already exists.
' oldsaveTNK serializes the whole TankData.Tank object into one .tnk file with a BinaryFormatter.
' saveTNK writes a .tkf file holding a copy of the tank's header fields, then writes many
' companion .dat files, one .plf file per plate and a pictures folder beside it. Both report
' progress through Form1's ShowProgress, UpperLabel, LowerLabel and ProgVal. Both set
' CommonAtt.LoadFlag only when their outer Try completes without an exception.
Imports System.IO

Public Class Save

    ''' <summary>
    ''' Writes the whole TankData.Tank graph as a single binary stream to a .tnk file. Any exception
    ''' from the outer Try shows the error, closes the stream, reports "Save Failed" and leaves
    ''' LoadFlag unchanged.
    ''' </summary>
    Public Sub oldsaveTNK()
        Dim Fname As String
        Dim myfs As System.IO.FileStream
        Dim bfSave As System.Runtime.Serialization.Formatters.Binary.BinaryFormatter


        Debug.WriteLine(CommonAtt.Database & " - " & System.IO.Directory.GetCurrentDirectory())
        FormParent.Cursor = Cursors.WaitCursor
        ' The filter limits the dialog to .tnk files, so the name it returns normally ends in
        ' .tnk.
        FormParent.SaveFileDialog1.Filter = "Tank Files (*.tnk)|*.tnk"
        Debug.WriteLine("tankdata path " & FormParent.SaveFileDialog1.InitialDirectory)

        ' Cancelling restores the cursor and leaves before anything is written.
        If FormParent.SaveFileDialog1.ShowDialog(FormParent) = DialogResult.Cancel Then
            GC.Collect()
            FormParent.Cursor = Cursors.Default
            Exit Sub
        End If

        Dim f1 = FormParent.SaveFileDialog1.FileName

        ' DirectoryInfo is built on the chosen file path only to get its Parent folder and Name.
        ' An invalid path makes the constructor throw, and the method then leaves quietly.
        Dim di As IO.DirectoryInfo
        Try
            di = New IO.DirectoryInfo(f1)
        Catch ex As Exception
            GC.Collect()
            FormParent.Cursor = Cursors.Default
            Exit Sub
        End Try

        ' Lists the .tnk files in the target folder and compares each full path with the chosen
        ' one to find out whether the file already exists.
        Dim aryFI() As String = IO.Directory.GetFiles(di.Parent.FullName, "*.tnk")
        Dim fi As String
        For Each fi In aryFI
            If fi = di.FullName Then
                Dim SaveOverwrite As New SaveOverwrite
                SaveOverwrite.TopMost = True
                SaveOverwrite.Owner = FormParent
                SaveOverwrite.Label1.Text = "'" & di.Name & "' File already exists, Do you wish to overwrite?"
                SaveOverwrite.Text = "Overwrite file '" & di.Name & "'"
                ' The prompt is sized from the measured width of its message plus twice Panel1's
                ' width, so a long file name still fits on one line.
                Dim SF As SizeF = SaveOverwrite.CreateGraphics.MeasureString(SaveOverwrite.Label1.Text, SaveOverwrite.Label1.Font)
                SaveOverwrite.Width = CInt((SF.Width + SaveOverwrite.Panel1.Width * 2))
                SaveOverwrite.Label1.Width = CInt(SF.Width)
                SaveOverwrite.StartPosition = FormStartPosition.CenterParent
                Dim result As DialogResult = SaveOverwrite.ShowDialog(FormParent)
                Application.DoEvents()
                ' Only an explicit No cancels the save. Any other result falls through to writing,
                ' and Exit For stops the search after the first match.
                If result = DialogResult.No Then
                    GC.Collect()
                    FormParent.Cursor = Cursors.Default
                    Exit Sub

                End If
                Exit For
            End If
        Next

        Form1.ShowProgress = True
        Fname = FormParent.SaveFileDialog1.FileName

        Form1.UpperLabel = "Saving File"
        Form1.LowerLabel = "Saving File to: " & Fname
        Form1.ProgVal = 20
        Application.DoEvents()

        Dim Path As String = FormParent.SaveFileDialog1.FileName
        ' FileMode.Create truncates an existing file. That is why the overwrite prompt has to come
        ' before this line.
        myfs = New System.IO.FileStream(Path, System.IO.FileMode.Create, System.IO.FileAccess.ReadWrite)

        Try
            Dim myTank As New TankData  'class instance Variable
            Form1.ProgVal = 40
            bfSave = New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter()
            Form1.ProgVal = 60
            ' Full assembly names and type information on every object are written into the
            ' stream. Whatever reads this file back has to be able to resolve those exact types.
            bfSave.AssemblyFormat = System.Runtime.Serialization.Formatters.FormatterAssemblyStyle.Full
            bfSave.TypeFormat = System.Runtime.Serialization.Formatters.FormatterTypeStyle.TypesAlways
            Form1.UpperLabel = "Saving File...     Please Wait"
            ' The version number is stamped on the live tank object itself before it is
            ' serialized, so it stays set in memory after the save.
            TankData.Tank.FileVersion = CSng(2.0)
            Try
                ' A serialization error is only shown here. The method then goes on to close the
                ' stream and set LoadFlag as if the save had worked.
                bfSave.Serialize(myfs, (TankData.Tank))
            Catch ex As Exception
                MsgBox(ex.ToString)
            End Try

            Form1.ProgVal = 90
            myfs.Close()
            Form1.ProgVal = 100
        Catch ex As Exception
            MsgBox(ex.ToString)
            Try
                myfs.Close()
            Catch
            End Try

            FormParent.Cursor = Cursors.Default
            MsgBox("Save Failed", MsgBoxStyle.Critical, "Output Error")
            GC.Collect()
            Exit Sub
        End Try

        ' LoadFlag is set after the stream has been closed. It is never set on the cancel,
        ' bad-path or "No" paths.
        CommonAtt.LoadFlag = True

        GC.Collect()
        FormParent.Cursor = Cursors.Default
    End Sub



    ''' <summary>
    ''' Save the current job defined by global variables
    ''' </summary>
    Public Sub saveTNK()
        ' Splits the job across a .tkf header file and a set of companion files in the folder
        ' named by sPath. A failure in one companion file is caught on its own, and the rest are
        ' still written.
        Dim Fname As String
        Dim myfs As System.IO.FileStream
        Dim myfsPart As System.IO.FileStream
        Dim bfSave As System.Runtime.Serialization.Formatters.Binary.BinaryFormatter


        Debug.WriteLine(CommonAtt.Database & " - " & System.IO.Directory.GetCurrentDirectory())
        FormParent.Cursor = Cursors.WaitCursor
        ' The filter limits the dialog to .tkf files, so the name it returns normally ends in
        ' .tkf.
        FormParent.SaveFileDialog1.Filter = "Tank Files (*.tkf)|*.tkf"
        Debug.WriteLine("tankdata path " & FormParent.SaveFileDialog1.InitialDirectory)

        ' SaveTank runs this on a worker thread; the dialogs are shown on the main form's thread.
        If ShowDialogOnFormThread(FormParent.SaveFileDialog1) = DialogResult.Cancel Then
            ' Cancelling restores the cursor and leaves before any file or folder is created.
            GC.Collect()
            FormParent.Cursor = Cursors.Default
            Exit Sub
        End If

        Dim f1 = FormParent.SaveFileDialog1.FileName

        Dim di As IO.DirectoryInfo
        Try
            di = New IO.DirectoryInfo(f1)
        Catch ex As Exception
            GC.Collect()
            FormParent.Cursor = Cursors.Default
            Exit Sub
        End Try

        ' Lists the .tkf files in the target folder and compares each full path with the chosen
        ' one to find out whether the file already exists.
        Dim aryFI() As String = IO.Directory.GetFiles(di.Parent.FullName, "*.tkf")
        Dim fi As String
        For Each fi In aryFI
            If fi = di.FullName Then
                ' The overwrite prompt is built and shown inside FormParent.Invoke, so it runs on
                ' the form's thread. Invoke returns Object, which is cast back to the DialogResult
                ' the lambda returns.
                Dim result As DialogResult = CType(FormParent.Invoke(New Func(Of DialogResult)(
                    Function()
                        Dim SaveOverwrite As New SaveOverwrite
                        SaveOverwrite.TopMost = True
                        SaveOverwrite.Owner = FormParent
                        SaveOverwrite.Label1.Text = "'" & di.Name & "' File already exists, Do you wish to overwrite?"
                        SaveOverwrite.Text = "Overwrite file '" & di.Name & "'"
                        Dim SF As SizeF = SaveOverwrite.CreateGraphics.MeasureString(SaveOverwrite.Label1.Text, SaveOverwrite.Label1.Font)
                        SaveOverwrite.Width = CInt((SF.Width + SaveOverwrite.Panel1.Width * 2))
                        SaveOverwrite.Label1.Width = CInt(SF.Width)
                        SaveOverwrite.StartPosition = FormStartPosition.CenterParent
                        Return SaveOverwrite.ShowDialog(FormParent)
                    End Function)), DialogResult)
                Application.DoEvents()
                ' Only an explicit No cancels the save. Any other answer continues to the write,
                ' and Exit For ends the search after the first match.
                If result = DialogResult.No Then
                    GC.Collect()
                    FormParent.Cursor = Cursors.Default
                    Exit Sub

                End If
                Exit For
            End If
        Next

        Form1.ShowProgress = True
        Fname = FormParent.SaveFileDialog1.FileName
        Form1.UpperLabel = "Saving File"
        Form1.ProgVal = 20

        ''Save the TankData
        ''Save Each of the Rows
        Dim sTnkName As String
        Try
            sTnkName = FormParent.SaveFileDialog1.FileName
            Dim sPath As String = Path.GetDirectoryName(sTnkName)

            ''Check for the existence of a file with the same filename
            If File.Exists(Path.GetDirectoryName(sTnkName) & "\" & Path.GetFileName(sTnkName)) Then
                Try
                    File.Delete(sPath & "\" & Path.GetFileName(sTnkName))
                Catch
                End Try

                myfs = New IO.FileStream(sPath & "\" & Path.GetFileName(sTnkName), IO.FileMode.Create, IO.FileAccess.ReadWrite)
            Else
                'Remove the extension from the file name and create the directory.
                sPath = sPath & "\" & Path.GetFileNameWithoutExtension(sTnkName)
                Directory.CreateDirectory(sPath)
                ' The full path of the new .tkf file must stay under 255 characters. If it does
                ' not, the method shows a message and leaves, but the folder it just created is
                ' kept.
                If (sPath & "\" & Path.GetFileName(sTnkName)).Length < 255 Then
                    myfs = New IO.FileStream(sPath & "\" & Path.GetFileName(sTnkName), IO.FileMode.Create, IO.FileAccess.ReadWrite)
                Else
                    MessageBox.Show("Save path name is too long.  Please make path length less than 255 characters.")
                    Exit Sub
                End If
            End If

            Form1.LowerLabel = "Saving File to: " & sPath
            Dim myTank As New TankData  'class instance Variable


            Dim I, j As Integer
            Dim temp As String

            Form1.ProgVal = 40
            bfSave = New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter()
            Form1.ProgVal = 60
            ' Full assembly names and type information on every object are written into the
            ' stream. Every file this formatter writes has to be read back with the same types
            ' available.
            bfSave.AssemblyFormat = System.Runtime.Serialization.Formatters.FormatterAssemblyStyle.Full
            bfSave.TypeFormat = System.Runtime.Serialization.Formatters.FormatterTypeStyle.TypesAlways
            Form1.UpperLabel = "Saving File...     Please Wait"
            Try
                'We are already copying the pictures separately
                'As such why keep them in the data
                'We will save a complete blank file with out the images
                Dim newTank As DataStruct.TankSave
                ' The header copy takes only the listed fields from TankData.Tank and leaves out
                ' Row. Plate data is written afterwards as one .plf file per plate.
                newTank = New DataStruct.TankSave
                newTank.Annular = (TankData.Tank.Annular)
                newTank.Client = (TankData.Tank.Client)
                newTank.Comments = (TankData.Tank.Comments)
                newTank.Company = (TankData.Tank.Company)
                newTank.EquipmentSerial = (TankData.Tank.EquipmentSerial)
                newTank.InspDate = (TankData.Tank.InspDate)
                newTank.Location = (TankData.Tank.Location)
                newTank.ManwayDiameter = (TankData.Tank.ManwayDiameter)
                newTank.NewDataType = (TankData.Tank.NewDataType)
                newTank.Operator = (TankData.Tank.Operator)
                newTank.ReportLogo = (TankData.Tank.ReportLogo)
                newTank.RowPlateNumbering = (TankData.Tank.RowPlateNumbering)
                newTank.Stats = (TankData.Tank.Stats)
                newTank.TankID = (TankData.Tank.TankID)
                newTank.TotalNoOfPlates = (TankData.Tank.TotalNoOfPlates)
                newTank.TotalNoOfRows = (TankData.Tank.TotalNoOfRows)
                Try
                    ' If the shapes cannot be assigned, the whole save stops with a message.
                    newTank.shapes.Shapes = (TankData.Tank.shapes.Shapes)
                Catch ex As Exception
                    MessageBox.Show("Unable to save shapes, Exiting : " & ex.ToString)
                    Exit Sub
                End Try

                ' The version is stamped on the copy, not on the live tank, unlike in oldsaveTNK.
                newTank.FileVersion = CSng(2.0)

                Try
                    bfSave.Serialize(myfs, newTank)
                Catch ex As Exception
                    MsgBox(ex.ToString)
                End Try


                ''We will now save many smaller files.
                ''Save the Annular Patches
                Try
                    ' Each companion file has its own Try. A failure skips only that file. Most of
                    ' them fail silently, and a few show the exception.
                    myfsPart = New IO.FileStream(sPath & "\Annular_Patches.dat", IO.FileMode.Create, IO.FileAccess.ReadWrite)
                    bfSave.Serialize(myfsPart, AnnularPatch.AnnularPatches)
                    myfsPart.Close()

                Catch ex As Exception
                End Try

                ''Save the North point
                ''Save the display options
                Try
                    myfsPart = New IO.FileStream(sPath & "\Direction.dat", IO.FileMode.Create, IO.FileAccess.ReadWrite)
                    ' The stored North.Angle is refreshed from CommonAtt.NorthAngle before it is
                    ' written, so the file holds the angle currently in use.
                    TankData.North.Angle = CommonAtt.NorthAngle
                    bfSave.Serialize(myfsPart, TankData.North)
                    myfsPart.Close()
                Catch
                End Try

                Try
                    myfsPart = New IO.FileStream(sPath & "\Direction_Show.dat", IO.FileMode.Create, IO.FileAccess.ReadWrite)
                    bfSave.Serialize(myfsPart, CommonAtt.ShowNorth)
                    myfsPart.Close()
                Catch
                End Try


                ''Save the setup
                Try
                    ' Setup.dat holds seventeen values serialized back to back with no names. A
                    ' reader has to deserialize them in exactly this order. The literal 10 and
                    ' SurfaceType.Both are written at fixed positions whatever the current
                    ' settings are.
                    myfsPart = New IO.FileStream(sPath & "\Setup.dat", IO.FileMode.Create, IO.FileAccess.ReadWrite)
                    bfSave.Serialize(myfsPart, CommonAtt.CurrentImportResolution)
                    bfSave.Serialize(myfsPart, CommonAtt.MachineUsed)
                    bfSave.Serialize(myfsPart, CommonAtt.TrackWidth3D)
                    bfSave.Serialize(myfsPart, CommonAtt.NumberOfChannelsToConsume)
                    bfSave.Serialize(myfsPart, 10)
                    bfSave.Serialize(myfsPart, CommonAtt.SideOffset)
                    bfSave.Serialize(myfsPart, CommonAtt.DefectWidthinMM)
                    bfSave.Serialize(myfsPart, CommonAtt.DefectLengthinMM_3D) 'New
                    bfSave.Serialize(myfsPart, CommonAtt.defect_offset_3D) 'New
                    bfSave.Serialize(myfsPart, CommonAtt.DefaultStartOffset_3D) 'new
                    bfSave.Serialize(myfsPart, CommonAtt.NotJumpTrigger_3D) 'New
                    bfSave.Serialize(myfsPart, CommonAtt.NumberOfChannels_3D) 'New
                    bfSave.Serialize(myfsPart, CommonAtt.ChannelStart_3D) 'New
                    bfSave.Serialize(myfsPart, CommonAtt.ChannelEnd_3D) 'New
                    bfSave.Serialize(myfsPart, CommonAtt.NumberOfReadingsPerDefectBlock_3D) 'New
                    bfSave.Serialize(myfsPart, CommonAtt.DataDivisor_3D) 'New
                    bfSave.Serialize(myfsPart, Common.SurfaceType.Both)
                    myfsPart.Close()
                Catch ex As Exception
                    MsgBox(ex.ToString)
                End Try
                Try
                    myfsPart = New IO.FileStream(sPath & "\Common.dat", IO.FileMode.Create, IO.FileAccess.ReadWrite)


                    ' Common.dat stores the two annular offsets, then the Y track-bar value before
                    ' the X one. Swapping any of them would break a reader that follows this
                    ' order.
                    bfSave.Serialize(myfsPart, CommonAtt.XAnnularOffset)
                    bfSave.Serialize(myfsPart, CommonAtt.YAnnularOffset)
                    bfSave.Serialize(myfsPart, CommonAtt.AnnYOffsetTrackBarVal)
                    bfSave.Serialize(myfsPart, CommonAtt.AnnXOffsetTrackBarVal)
                    myfsPart.Close()
                Catch ex As Exception
                    MsgBox(ex.ToString)
                End Try

                ''Save the Report Logo
                Try
                    ' The report logo is written again here, apart from the header copy, into its
                    ' own file.
                    myfsPart = New IO.FileStream(sPath & "\CompanyLogo.dat", IO.FileMode.Create, IO.FileAccess.ReadWrite)
                    bfSave.Serialize(myfsPart, (TankData.Tank.ReportLogo))
                    myfsPart.Close()
                Catch
                End Try


                ''Save the Thickness points
                Try
                    myfsPart = New IO.FileStream(sPath & "\Thickness.dat", IO.FileMode.Create, IO.FileAccess.ReadWrite)
                    bfSave.Serialize(myfsPart, (TankData.Thick))
                    myfsPart.Close()
                Catch
                End Try


                ''Save the Outer Ring Data
                Try
                    myfsPart = New IO.FileStream(sPath & "\Outer_rings.dat", IO.FileMode.Create, IO.FileAccess.ReadWrite)
                    bfSave.Serialize(myfsPart, (TankData.Outer_Annulars))
                    myfsPart.Close()
                Catch
                End Try

                ''Save the annular tracks
                Try
                    myfsPart = New IO.FileStream(sPath & "\Annular_tracks.dat", IO.FileMode.Create, IO.FileAccess.ReadWrite)
                    bfSave.Serialize(myfsPart, (TankData.Annular_tracks))
                    myfsPart.Close()
                Catch
                End Try
                'Save the tank comments
                Try
                    myfsPart = New IO.FileStream(sPath & "\Comments.dat", IO.FileMode.Create, IO.FileAccess.ReadWrite)
                    bfSave.Serialize(myfsPart, (TankData.NotComments))
                    myfsPart.Close()
                Catch
                End Try
                ''Save the Plate points
                For I = 0 To TankData.Tank.Row.Length - 1
                    For j = 0 To TankData.Tank.Row(I).Plates.Length - 1
                        Try
                            Form1.UpperLabel = "Saving File: Row " & (I + 1) & ", Plate " & (j + 1) & ", Please Wait"
                            temp = sPath & "\r" & (I + 1) & "p" & (j + 1) & ".plf"
                            Try
                                ' A failed delete is ignored. FileMode.Create on the next line
                                ' replaces any file that is still there.
                                File.Delete(temp)
                            Catch
                            End Try
                            myfsPart = New IO.FileStream(temp, IO.FileMode.Create, IO.FileAccess.ReadWrite)

                            bfSave.Serialize(myfsPart, (TankData.Tank.Row(I).Plates(j)))
                            myfsPart.Close()
                        Catch ex As Exception
                            ' A plate that fails is reported only in the progress label, and the
                            ' loop goes on to the next plate.
                            Form1.UpperLabel = "Unable to save Row " & (I + 1) & ", Plate " & (j + 1) & vbCrLf & ex.ToString
                        End Try

                    Next
                Next

                ''Save the Pictures
                Try
                    ' pictures.dat holds the serialized TankData.Real_Pictures collection. The
                    ' picture files themselves are copied to a separate folder just below.
                    myfsPart = New IO.FileStream(sPath & "\pictures.dat", IO.FileMode.Create, IO.FileAccess.ReadWrite)
                    bfSave.Serialize(myfsPart, (TankData.Real_Pictures))
                    myfsPart.Close()
                Catch ex As Exception
                    MsgBox(ex.ToString)
                End Try

                ''As of version 2011_9 we are now copying the pictures separately
                ''This enables us to restore the data to a central location or remote working
                ''It should also reduce the size of the "tank.dat" file
                ''However to avoid changing the structure here we are going to copy the pictures into
                ''a folder each time only if the load was acquired from the database

                Try
                    Dim rt As New Real_Representation_tool()
                    ' Picture files are copied into a "pictures" subfolder of sPath. Any failure
                    ' during the copy is ignored.
                    rt.Temp_dir_copy_all_to(sPath & "\pictures")
                Catch
                End Try

                ''Save the annular type
                Try
                    ' The annular type and the import threshold each get their own one-value file.
                    ' A failure skips only that file.
                    myfsPart = New IO.FileStream(sPath & "\annular_type.dat", IO.FileMode.Create, IO.FileAccess.ReadWrite)
                    bfSave.Serialize(myfsPart, CommonAtt.Annular_type)
                    myfsPart.Close()
                Catch
                End Try


                ''Save the Import Threshold
                Try
                    myfsPart = New IO.FileStream(sPath & "\Import_Threshold.dat", IO.FileMode.Create, IO.FileAccess.ReadWrite)
                    bfSave.Serialize(myfsPart, CommonAtt.importThreshold)
                    myfsPart.Close()
                Catch
                End Try

            Catch
            End Try

            ' Reached even when the inner block stopped part way, because its Catch swallows
            ' everything. The header stream is flushed and closed in either case.
            Form1.ProgVal = 90
            myfs.Flush()
            myfs.Close()
            Form1.ProgVal = 100

            GC.Collect()
        Catch ex As Exception
            ' Only failures outside the inner block get here, such as creating the folder or
            ' opening the .tkf stream. LoadFlag then stays unchanged.
            MsgBox(ex.ToString)
            FormParent.Cursor = Cursors.Default
            MsgBox("Save Failed", MsgBoxStyle.Critical, "Output Error")
            GC.Collect()
            Exit Sub
        End Try

        ' LoadFlag is set even if some companion or plate files failed on their own.
        CommonAtt.LoadFlag = True

        GC.Collect()
        FormParent.Cursor = Cursors.Default
    End Sub


End Class
