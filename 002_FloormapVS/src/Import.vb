''' <summary>
''' Drives the import of tank data files into the shared Tank structure and keeps companion arrays
''' sized to match it. A fresh import first asks through CheckLoaded whether to save an already
''' loaded tank, clears Tank.Row to one element and applies the view settings for its format. It
''' then hands the file choice to a reader object and, on success, resets the shared percentage
''' values. Additional imports skip the save prompt and the clearing, so data is added to what is
''' loaded. setThreshold shows the ImportThreshold dialog unless an override flag is set, and
''' RedimNotComments and ReDim_Pictures resize NotComments and Real_Pictures to Tank's counts.
''' </summary>
Public Class Import
    Dim InitiateImport As Boolean
    Public Function setThreshold(ByVal FormParent As Form, Optional ByVal ShowResolutionSelection As Boolean = False) As DialogResult
        ' When the override flag is set the dialog is skipped and OK is returned, so the caller
        ' goes on with the current CommonAtt threshold values.
        If CommonAtt.OverrideImport_Flag = True Then
            Return (DialogResult.OK)
        Else
            Dim ImportThresh As ImportThreshold = New ImportThreshold
            ' Without a resolution choice the combo is forced to index 2; its SelectedIndexChanged
            ' handler writes that index into CommonAtt.CurrentImportResolution, and the group box
            ' is disabled so the user cannot change it.
            If ShowResolutionSelection = False Then
                ImportThresh.ComboBox1.SelectedIndex = 2
                ImportThresh.GroupBox1.Enabled = False
            End If
            ' ShowDialog blocks until the dialog closes; Outcome stays Cancel unless Button1 was
            ' clicked, so closing the dialog any other way reports Cancel.
            ImportThresh.ShowDialog()
            Return (ImportThresh.Outcome)
        End If
    End Function
    ''' <summary>
    ''' Sizes NotComments to mirror Tank: a row per tank row, a plate per plate, and per plate its
    ''' track and transverse arrays, each with a NotsArr as long as the tank's. With additional
    ''' False the row array is recreated and old comments are dropped; with True, Preserve keeps
    ''' existing entries and adds slots for newly imported rows.
    ''' </summary>
    Public Sub RedimNotComments(ByVal additional As Boolean)
        If additional = False Then
            ReDim NotComments.Row(Tank.Row.Length - 1)
        Else
            ReDim Preserve NotComments.Row(Tank.Row.Length - 1)
        End If

        Dim nr As Integer = Tank.Row.Length - 1
        Dim np As Integer
        Dim nt As Integer
        Dim r As Integer
        Dim p As Integer
        Dim t As Integer
        Try
            ' r is still 0 here, so if the first tank row has no plates, nothing below row level
            ' is sized.
            If Tank.Row(r).Plates Is Nothing Then Exit Sub

            For r = 0 To nr
                np = Tank.Row(r).Plates.Length - 1
                ReDim Preserve NotComments.Row(r).Plates(np)

                For p = 0 To np
                    ' A plate without a track array throws on Length, and the catch gives it a
                    ' single track slot instead.
                    Try
                        nt = Tank.Row(r).Plates(p).Track.Length - 1
                        ReDim Preserve NotComments.Row(r).Plates(p).Track(nt)
                        For t = 0 To nt
                            Try
                                nt = Tank.Row(r).Plates(p).Track(t).NotsArr.Length - 1
                                ReDim Preserve NotComments.Row(r).Plates(p).Track(t).NotsArr(nt)
                            Catch ex As Exception
                                ' A track whose NotsArr is Nothing throws on Length and gets a
                                ' one-element comment array.
                                NotComments.Row(r).Plates(p).Track(t).NotsArr = New NotInfo.Nots(0) {}
                            End Try
                        Next

                    Catch ex As Exception
                        ReDim Preserve NotComments.Row(r).Plates(p).Track(0)
                    End Try
                Next
                For p = 0 To np
                    Try
                        nt = Tank.Row(r).Plates(p).Transverse.Length - 1
                        ReDim Preserve NotComments.Row(r).Plates(p).Transverse(nt)
                        For t = 0 To nt
                            ' Transverse entries without NotsArr get one comment slot, matching
                            ' the track case above.
                            If Tank.Row(r).Plates(p).Transverse(t).NotsArr Is Nothing Then
                                ReDim Preserve NotComments.Row(r).Plates(p).Transverse(t).NotsArr(0)

                            Else
                                Try
                                    nt = Tank.Row(r).Plates(p).Transverse(t).NotsArr.Length - 1

                                    ReDim Preserve NotComments.Row(r).Plates(p).Transverse(t).NotsArr(nt)
                                Catch ex As Exception
                                    ReDim Preserve NotComments.Row(r).Plates(p).Transverse(t).NotsArr(0)
                                End Try
                            End If
                        Next

                    Catch ex As Exception
                        ' A plate without a transverse array gets a single transverse slot.
                        ReDim Preserve NotComments.Row(r).Plates(p).Transverse(0)
                    End Try
                Next
            Next

        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Resizes Real_Pictures with Preserve so existing pictures are kept. Rows match Tank.Row, and
    ''' each row's Plate array matches that row's plate count; rows with no plates stay unsized. The
    ''' Ring array is then grown to index CommonAtt.annular_ring_number, and that ring's Annular
    ''' array is sized to Tank.Annular.r. Any failure in that last step is ignored.
    ''' </summary>
    Public Sub ReDim_Pictures()
        Dim nr As Integer = Tank.Row.Length - 1
        Dim np As Integer
        Dim r As Integer

        ReDim Preserve Real_Pictures.Row(Tank.Row.Length - 1)

        For r = 0 To nr
            If Not Tank.Row(r).Plates Is Nothing Then
                Try
                    np = Tank.Row(r).Plates.Length - 1
                    ReDim Preserve Real_Pictures.Row(r).Plate(np)

                Catch ex As Exception
                End Try
            End If
        Next
        Try
            ReDim Preserve Real_Pictures.Ring(CommonAtt.annular_ring_number)
            ReDim Preserve Real_Pictures.Ring(CommonAtt.annular_ring_number).Annular(Tank.Annular.r.Length - 1)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Starts a fresh import through the GetOldData reader. It returns False when the user cancels
    ''' the save prompt, when SelectFile returns Nothing or when the reader throws; in the last two
    ''' cases LoadFlag is cleared.
    ''' </summary>
    Public Function imp_FM2000() As Boolean
        InitiateImport = CheckLoaded()
        If InitiateImport = True Then
            Forms.FormParent.ApplyVS2iSettings()

            ' Clears the tank to a single empty row before reading, so the new file does not merge
            ' with old data.
            ReDim Tank.Row(0)
            Dim ObContent As New GetOldData.ObtainOldData

            Try
                Dim a As Array = ObContent.SelectFile(Forms.FormParent.OpenFileDialog1, Forms.FormParent)
                If a Is Nothing Then
                    CommonAtt.LoadFlag = False
                    Return (False)
                End If
                ' The percentage values shared through Tank.Stats and CommonAtt are zeroed for the
                ' newly loaded data.
                Tank.Stats.PreviousPercentage = 0
                CommonAtt.PrevPercentModify = 0
                CommonAtt.PrevPercentModifyTop = 0
                CommonAtt.PrevPercentModifyBoth = 0
                CommonAtt.PrevPercentModifyBottom = 0
                CommonAtt.PercentModify = 0

            Catch ex As Exception
                CommonAtt.LoadFlag = False
                Return (False)
            End Try
            imp_FM2000 = True
        Else
            imp_FM2000 = False
        End If

        GC.Collect()
    End Function
    ''' <summary>
    ''' Same sequence as imp_FM2000, but it reads with the GetNewData reader.
    ''' </summary>
    Public Function imp_FMVS() As Boolean
        InitiateImport = CheckLoaded()
        If InitiateImport = True Then
            Forms.FormParent.ApplyVS2iSettings()
            ReDim Tank.Row(0)
            Dim ObContent As New GetNewData

            Try
                Dim a As Array = ObContent.SelectFile(Forms.FormParent.OpenFileDialog1, Forms.FormParent)
                If a Is Nothing Then
                    CommonAtt.LoadFlag = False
                    Return (False)
                End If
                Tank.Stats.PreviousPercentage = 0
                CommonAtt.PrevPercentModify = 0
                CommonAtt.PrevPercentModifyTop = 0
                CommonAtt.PrevPercentModifyBoth = 0
                CommonAtt.PrevPercentModifyBottom = 0
                CommonAtt.PercentModify = 0
            Catch ex As Exception
                CommonAtt.LoadFlag = False
                Return (False)
            End Try
            Return (True)
        Else
            Return (False)
        End If
    End Function
    ''' <summary>
    ''' Same flow for the 3D format. Settings use the chosen import resolution, and the file is read
    ''' from CommonAtt.TempFileLocation_3D rather than picked in the open dialog; False here
    ''' contrasts with True in imp_additional_FM3D.
    ''' </summary>
    Public Function imp_FM3() As Boolean
        InitiateImport = CheckLoaded()
        If InitiateImport = True Then
            Forms.FormParent.Apply3DSettings(CommonAtt.CurrentImportResolution)

            ReDim Tank.Row(0)
            Dim ObContent As New GetNewData

            Try
                Dim a As Array = ObContent.SelectFM3File(CommonAtt.TempFileLocation_3D, False)
                If a Is Nothing Then
                    CommonAtt.LoadFlag = False
                    Return (False)
                End If
                Tank.Stats.PreviousPercentage = 0
                CommonAtt.PrevPercentModify = 0
                CommonAtt.PercentModify = 0
                CommonAtt.PrevPercentModifyTop = 0
                CommonAtt.PrevPercentModifyBoth = 0
                CommonAtt.PrevPercentModifyBottom = 0
            Catch ex As Exception
                CommonAtt.LoadFlag = False
                Return (False)
            End Try
            Return (True)
        Else
            Return (False)
        End If
    End Function
    ''' <summary>
    ''' Adds another file to the loaded tank. There is no save prompt and Tank.Row is not cleared,
    ''' so SelectFile_additional works on top of the existing rows.
    ''' </summary>
    Public Function imp_additional_FMVS() As Boolean
        Forms.FormParent.ApplyVS2iSettings()
        Dim ObContent As New GetNewData
        Try
            Dim a As Array = ObContent.SelectFile_additional(Forms.FormParent.OpenFileDialog1, Forms.FormParent)
            If a Is Nothing Then
                CommonAtt.LoadFlag = False
                Return (False)
            End If
        Catch ex As Exception
            CommonAtt.LoadFlag = False
            imp_additional_FMVS = False
        End Try
        Return (True)
    End Function
    ''' <summary>
    ''' 3D counterpart of imp_additional_FMVS, reading from the temp location with the additional
    ''' flag set to True.
    ''' </summary>
    Public Function imp_additional_FM3D() As Boolean
        Forms.FormParent.Apply3DSettings(CommonAtt.CurrentImportResolution)

        Dim ObContent As New GetNewData
        Try
            Dim a As Array = ObContent.SelectFM3File(CommonAtt.TempFileLocation_3D, True)
            If a Is Nothing Then
                CommonAtt.LoadFlag = False
                Return (False)
            End If
        Catch ex As Exception
            CommonAtt.LoadFlag = False
            imp_additional_FM3D = False
        End Try
        Return (True)
    End Function
    ''' <summary>
    ''' Asks whether to save a loaded tank before it is replaced. MsgBox returns 2 for Cancel, which
    ''' aborts the import, and 7 for No, which continues without saving. The remaining result, Yes,
    ''' saves through Save.saveTNK and continues. With nothing loaded the import goes ahead without
    ''' asking.
    ''' </summary>
    Private Function CheckLoaded() As Boolean
        If CommonAtt.LoadFlag = True Then
            Dim x = MsgBox("Do wish to save the current Tank file", MsgBoxStyle.MsgBoxSetForeground + MsgBoxStyle.Exclamation + MsgBoxStyle.YesNoCancel + MsgBoxStyle.DefaultButton1, "Save Settings")
            If x = 2 Then
                Return (False)
            ElseIf x = 7 Then
                Return (True)
            Else
                Dim o As New Save
                o.saveTNK()
                Return (True)
            End If
        Else
            Return (True)
        End If
    End Function
End Class
