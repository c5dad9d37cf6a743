''' <summary>
''' Keeps picture and PDF attachments for each row's plates and each ring's annular segments in the
''' shared TankData.Real_Pictures arrays. It also keeps copies of the attached files in a working
''' folder under the user profile. Add gets a file from the parent form's open dialog and copies it
''' into that folder. For images, it first shows a Real_Representation form to collect a comment,
''' then calls AddRealRepresentation to grow the matching array and store position, file name and
''' comment; PDFs are stored at once with no comment. delete closes the gap left by a removed entry,
''' and the Temp_dir methods create, empty, export and import the working folder.
''' </summary>
Public Class Real_Representation_tool


    ''' <summary>
    ''' Returns False on every path, including cancel. The Double coordinates are rounded to Integer
    ''' with VB banker's rounding before storage, so 12.5 becomes 12 and 13.5 becomes 14.
    ''' </summary>
    Function Add(Row As Integer, plate As Integer, x#, y#, ring_index As Integer, annular_index As Integer, IsAnnular As Boolean) As Boolean

        Dim td As New TankData

        Dim OpenFileDialog1_Filter As String

        ' The dialog belongs to the parent form, so its filter is saved here and put back before
        ' each exit.
        OpenFileDialog1_Filter = FormParent.OpenFileDialog1.Filter
        FormParent.OpenFileDialog1.Filter = "JPEG (*.jpg)|*.jpg|BMP (*.bmp)|*.bmp|PDF (*.pdf)|*.pdf|All Files|*.*"

        FormParent.OpenFileDialog1.FileName = ""
        FormParent.OpenFileDialog1.ShowDialog(FormParent)
        Dim F_name$ = FormParent.OpenFileDialog1.FileName

        Dim F_ext$ = IO.Path.GetExtension(F_name)

        ' A cancelled dialog leaves FileName empty, so the extension is empty too. A chosen file
        ' without any extension takes this same early exit.
        Select Case F_ext.ToLower
            Case "" ' no file selected
                Add = True
                FormParent.OpenFileDialog1.Filter = OpenFileDialog1_Filter
                Add = False
                FormParent.OpenFileDialog1.Filter = OpenFileDialog1_Filter
                Exit Function
        End Select


        Dim file_name$ = IO.Path.GetFileName(F_name)
        Temp_dir_create()   '<<<<<<<<<<<<<<<<<<  create temp dir  >>>>>>>>>>>>>>>>>>>>>>
        ' Only the bare file name is kept, so files with equal names from different folders share
        ' one path in the working folder. File.Copy does not overwrite, so the exception is
        ' swallowed and the existing copy stays.
        Dim F_name_temp$ = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), Common.CommonAtt.Temp_DIR, file_name)
        Try
            IO.File.Copy(F_name, F_name_temp) ' copy the original file to temp dir
        Catch ex As Exception

        End Try

        Dim CurrLen%
        ' PDFs are stored straight away; only image files get the preview and comment dialog.
        Select Case F_ext.ToLower
            Case ".pdf"
                Dim _x% = x
                Dim _y% = y

                AddRealRepresentation(_x, _y, file_name, IsAnnular, CurrLen%, ring_index, annular_index, Row, plate)
                y = _y
                x = _x

                MsgBox(file_name & " Document added")
            Case Else
                Try
                    ' Loads from the working-folder copy. If that copy is missing, FromFile
                    ' throws, the Catch below swallows it, and nothing is stored.
                    Dim RealImage As New Bitmap(Drawing.Image.FromFile(F_name_temp))
                    Dim w = RealImage.Width
                    Dim imageHeight = RealImage.Height

                    ' Aspect ratio of the image; a 1600×800 picture gives 2, which doubles the
                    ' form's default width.
                    Dim pw = w / imageHeight

                    Dim RR As New Real_Representation
                    RR.Width = RR.Width * pw
                    RR.Show_Save_button = True
                    RR.Owner = FormParent
                    RR.Icon = FormParent.Icon
                    RR.Text = "Add Marker to Row " & (Row + 1) & ", Plate " & (plate + 1) & "  | " & file_name
                    RR.TextBox1.Enabled = True
                    RR.Button1.Visible = True
                    RR.PictureBox1.SizeMode = PictureBoxSizeMode.StretchImage
                    RR.PictureBox1.Image = RealImage

                    ' Cancel starts as True, so an entry is stored only if the dialog sets it to
                    ' False before closing.
                    RR.Cancel = True
                    RR.TextBox1.SelectAll()
                    RR.ShowDialog() ' this one executes form code after it is closed so we need it
                    If RR.Cancel = False Then

                        Dim _x% = x
                        Dim _y% = y

                        ' CurrLen comes back holding the index of the new slot, which the lines
                        ' below use to attach the comment.
                        AddRealRepresentation(_x, _y, file_name, IsAnnular, CurrLen%, ring_index, annular_index, Row, plate)

                        y = _y
                        x = _x

                        If IsAnnular Then
                            TankData.Real_Pictures.Ring(ring_index).Annular(annular_index).Real_Representation(CurrLen%).comment = RR.TextBox1.Text

                        Else
                            TankData.Real_Pictures.Row(Row).Plate(plate).Real_Representation(CurrLen%).comment = RR.TextBox1.Text
                        End If
                    End If
                    RealImage = Nothing
                Catch ex As Exception

                End Try

        End Select

        Add = False
        FormParent.OpenFileDialog1.Filter = OpenFileDialog1_Filter

    End Function


    ''' <summary>
    ''' Appends one marker to the plate's or annular segment's list and returns its index in
    ''' CurrLen, which the caller uses to set the comment.
    ''' </summary>
    Public Sub AddRealRepresentation(ByRef x%, ByRef y%, ByRef Filename$, ByRef IsAnnular As Boolean, ByRef CurrLen%, ByRef ring_index%, ByRef annular_index%, ByRef Row As Integer, ByRef Plate As Integer)
        ' Reading Length throws when the array was never allocated, which moves control to the
        ' Catch. With three existing entries, CurrLen is 3, ReDim Preserve makes four slots, and
        ' the new entry goes at index 3.
        If IsAnnular = True Then
            Try
                CurrLen = TankData.Real_Pictures.Ring(ring_index).Annular(annular_index).Real_Representation.Length
                ReDim Preserve TankData.Real_Pictures.Ring(ring_index).Annular(annular_index).Real_Representation(CurrLen)
            Catch ex As Exception
                Try
                    ' Makes a fresh one-slot array. This only fails when the ring or annular entry
                    ' itself is missing or out of range.
                    ReDim TankData.Real_Pictures.Ring(ring_index).Annular(annular_index).Real_Representation(0)
                Catch ex2 As Exception
                    ' The ring or its Annular list is missing or too short: ReDim Preserve grows
                    ' them just far enough to hold the indices and keeps the other markers.
                    If TankData.Real_Pictures.Ring.Length <= ring_index Then ReDim Preserve TankData.Real_Pictures.Ring(ring_index)
                    ReDim Preserve TankData.Real_Pictures.Ring(ring_index).Annular(annular_index)
                    ReDim TankData.Real_Pictures.Ring(ring_index).Annular(annular_index).Real_Representation(0)
                End Try
                ' Every fallback leaves a one-slot array, so the new entry is always at index 0.
                CurrLen = 0
            End Try

            TankData.Real_Pictures.Ring(ring_index).Annular(annular_index).Real_Representation(CurrLen).X = x
            TankData.Real_Pictures.Ring(ring_index).Annular(annular_index).Real_Representation(CurrLen).Y = y
            TankData.Real_Pictures.Ring(ring_index).Annular(annular_index).Real_Representation(CurrLen).picture_filename = Filename

        Else
            Try
                CurrLen = TankData.Real_Pictures.Row(Row).Plate(Plate).Real_Representation.Length
                ReDim Preserve TankData.Real_Pictures.Row(Row).Plate(Plate).Real_Representation(CurrLen)
            Catch ex As Exception
                Try
                    ' Each nested fallback grows one more outer level: first the Plate list, then
                    ' the Row list. ReDim Preserve keeps entries that already exist. If the last
                    ' attempt fails, its error is swallowed, and the assignments below throw to
                    ' the caller.
                    ReDim TankData.Real_Pictures.Row(Row).Plate(Plate).Real_Representation(0)
                Catch ex2 As Exception
                    Try
                        ReDim Preserve TankData.Real_Pictures.Row(Row).Plate(Plate)
                        ReDim TankData.Real_Pictures.Row(Row).Plate(Plate).Real_Representation(0)
                    Catch ex3 As Exception
                        Try
                            ReDim Preserve TankData.Real_Pictures.Row(Row)
                            ReDim Preserve TankData.Real_Pictures.Row(Row).Plate(Plate)
                            ReDim TankData.Real_Pictures.Row(Row).Plate(Plate).Real_Representation(0)
                        Catch ex4 As Exception

                        End Try

                    End Try

                End Try
                CurrLen = 0
            End Try


            TankData.Real_Pictures.Row(Row).Plate(Plate).Real_Representation(CurrLen).X = x
            TankData.Real_Pictures.Row(Row).Plate(Plate).Real_Representation(CurrLen).Y = y
            TankData.Real_Pictures.Row(Row).Plate(Plate).Real_Representation(CurrLen).picture_filename = Filename
        End If
    End Sub

    ''' <summary>
    ''' Only reaches row/plate entries; annular entries get their comment set directly in Add.
    ''' </summary>
    Sub update_text(row As Integer, plate As Integer, index As Integer, text As String)
        Dim td As New TankData

        TankData.Real_Pictures.Row(row).Plate(plate).Real_Representation(index).comment = text


    End Sub

    ''' <summary>
    ''' Shifts every entry after index one place left, then trims the last slot. With four entries
    ''' and index 1, entries 2 and 3 move to 1 and 2, leaving three. Removing the only entry gives n
    ''' = 0 and ReDim to -1, an empty array, so a later Length read returns 0 instead of throwing.
    ''' </summary>
    Sub delete(row As Integer, plate As Integer, index As Integer, ring_index As Integer, annular_index As Integer, IsAnnular As Boolean)
        Dim td As New TankData

        If IsAnnular = True Then

            Dim n = TankData.Real_Pictures.Ring(ring_index).Annular(annular_index).Real_Representation.Length - 1

            For i = index To n - 1
                TankData.Real_Pictures.Ring(ring_index).Annular(annular_index).Real_Representation(i) = TankData.Real_Pictures.Ring(ring_index).Annular(annular_index).Real_Representation(i + 1)
            Next
            ReDim Preserve TankData.Real_Pictures.Ring(ring_index).Annular(annular_index).Real_Representation(n - 1)

        Else

            Dim n = TankData.Real_Pictures.Row(row).Plate(plate).Real_Representation.Length - 1

            For i = index To n - 1
                TankData.Real_Pictures.Row(row).Plate(plate).Real_Representation(i) = TankData.Real_Pictures.Row(row).Plate(plate).Real_Representation(i + 1)
            Next
            ReDim Preserve TankData.Real_Pictures.Row(row).Plate(plate).Real_Representation(n - 1)
        End If


    End Sub

    ''' <summary>
    ''' Failures are swallowed, so callers cannot tell if the folder exists afterward.
    ''' </summary>
    Sub Temp_dir_create()
        Try
            Dim temp_dir = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), Common.CommonAtt.Temp_DIR)
            If IO.Directory.Exists(temp_dir) Then
                Exit Sub
            End If
            IO.Directory.CreateDirectory(temp_dir)
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' First tries a recursive delete. If that fails, it clears file attributes such as read-only
    ''' and deletes the top-level files one at a time. The folder and any subfolders are left in
    ''' place, and each file error is ignored.
    ''' </summary>
    Sub Temp_dir_remove()

        Dim temp_dir = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), Common.CommonAtt.Temp_DIR)

        Try
            IO.Directory.Delete(temp_dir, True)
        Catch ex As Exception

            Try
                Dim files = IO.Directory.GetFiles(temp_dir)
                For i = 0 To files.Length - 1
                    IO.File.SetAttributes(files(i), IO.FileAttributes.Normal)

                    Try
                        IO.File.Delete(files(i))
                    Catch ex2 As Exception

                    End Try
                Next
            Catch ex3 As Exception

            End Try

        End Try

    End Sub

    ''' <summary>
    ''' Resets both lists to one default slot each rather than to empty arrays. The inner Annular
    ''' and Plate arrays of that slot are unallocated, so the next Add rebuilds them through the
    ''' fallbacks.
    ''' </summary>
    Sub Remove_all_markers()
        Dim td As New TankData
        ReDim TankData.Real_Pictures.Ring(0)
        ReDim TankData.Real_Pictures.Row(0)

    End Sub
    ''' <summary>
    ''' GetFiles runs outside any Try, so a missing working folder throws to the caller. Files
    ''' already in the target are not overwritten, and each failed copy is skipped silently.
    ''' </summary>
    Sub Temp_dir_copy_all_to(to_dir As String)

        Dim source_dir = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), Common.CommonAtt.Temp_DIR)
        Dim files = IO.Directory.GetFiles(source_dir)
        Dim f_name$

        Try
            If IO.Directory.Exists(to_dir) = False Then
                IO.Directory.CreateDirectory(to_dir)
            End If
        Catch ex As Exception

        End Try

        For i = 0 To files.Length - 1
            Try
                Dim source_file = source_dir & "\" & IO.Path.GetFileName(files(i))
                f_name = to_dir & "\" & IO.Path.GetFileName(files(i))
                IO.File.Copy(source_file, f_name)

            Catch ex As Exception

            End Try
        Next

    End Sub

    ''' <summary>
    ''' Fills the working folder from source_dir, for example a saved project folder. A missing
    ''' source_dir throws from GetFiles, and files with names already present in the working folder
    ''' are kept as they are.
    ''' </summary>
    Sub Temp_dir_copy_all_from(source_dir As String)

        Dim temp_dir = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), Common.CommonAtt.Temp_DIR)


        Try
            If IO.Directory.Exists(temp_dir) = False Then
                IO.Directory.CreateDirectory(temp_dir)
            End If
        Catch ex As Exception

        End Try

        Dim files = IO.Directory.GetFiles(source_dir)
        For i = 0 To files.Length - 1
            Try
                Dim F_name = temp_dir & "\" & IO.Path.GetFileName(files(i))
                IO.File.Copy(source_dir & "\" & IO.Path.GetFileName(files(i)), F_name)
            Catch ex As Exception

            End Try

        Next
    End Sub

End Class
