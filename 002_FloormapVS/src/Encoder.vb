''' <summary>
''' Builds a short code string from a user, company, version and ID. Each input is trimmed,
''' upper-cased and turned into character codes, and the codes are then combined position by
''' position with bitwise And and Or. The resulting numbers are joined into a digit string, masked
''' against a fixed seed text and formatted as eleven fields with a hyphen at index 5. CallEncode
''' returns whatever the private Encode produces, which is "FALSE" if any step throws; GetSysInfo
''' stands apart and reports the OS major version.
''' </summary>
Public Class Encoder

    ''Encode - Char to ASCII

    Function CallEncode(User As String, Company As String, FloormapVers As String, ID As String) As String
        Dim Seed As String
        Seed = Encode(User, Company, FloormapVers, ID)
        Return Seed
    End Function

    Private Function Encode(User As String, Company As String, FloormapVers As String, ID As String) As String
        '######################################################
        Dim intchar As Integer
        Try
            Dim strUser As String = User
            Dim strID As String = ID
            Dim strCompany As String = Company
            Dim strFloormapVers As String = FloormapVers

            strUser.Trim(" ")
            strID.Trim(" ")
            strCompany.Trim(" ")
            strFloormapVers.Trim(" ")
            ' Each input loses its leading and trailing spaces and is upper-cased, so " abc" and
            ' "ABC" encode the same.
            strUser = strUser.TrimEnd(" ")
            strUser = strUser.TrimStart(" ")
            strID = strID.TrimStart(" ")
            strID = strID.TrimEnd(" ")
            strUser = strUser.ToUpper()
            strID = strID.ToUpper()
            strCompany = strCompany.TrimEnd(" ")
            strCompany = strCompany.TrimStart(" ")
            strFloormapVers = strFloormapVers.TrimStart(" ")
            strFloormapVers = strFloormapVers.TrimEnd(" ")
            strCompany = strCompany.ToUpper()
            strFloormapVers = strFloormapVers.ToUpper()
            Dim chrUser() As Char = strUser.ToCharArray()
            Dim chrID() As Char = strID.ToCharArray()
            Dim chrCompany() As Char = strCompany.ToCharArray()
            Dim chrFloormapVers() As Char = strFloormapVers.ToCharArray()

            Dim UserIntChar() As Integer = New Integer() {0}
            Dim IDIntChar() As Integer = New Integer() {0}
            Dim CompIntChar() As Integer = New Integer() {0}
            Dim VersIntChar() As Integer = New Integer() {0}

            Dim i As Integer = 0

            For i = 0 To chrUser.Length - 1
                ' The array grows by one slot per character and starts as {0}, so an empty input
                ' leaves a single 0. intchar is shared by all four loops and reset between them.
                ReDim Preserve UserIntChar(intchar)
                ' Inner spaces become the digit 4 in the user name and 1 in the other three inputs
                ' before their UTF-16 codes are taken.
                If chrUser(i) = " " Then
                    chrUser(i) = "4"
                End If
                UserIntChar(intchar) = Convert.ToInt32(chrUser(i))
                intchar += 1
            Next

            intchar = 0

            For i = 0 To chrID.Length - 1
                ReDim Preserve IDIntChar(intchar)
                If chrID(i) = " " Then
                    chrID(i) = "1"
                End If
                IDIntChar(intchar) = Convert.ToInt32(chrID(i))
                intchar += 1
            Next

            intchar = 0

            For i = 0 To chrCompany.Length - 1
                ReDim Preserve CompIntChar(intchar)
                If chrCompany(i) = " " Then
                    chrCompany(i) = "1"
                End If
                CompIntChar(intchar) = Convert.ToInt32(chrCompany(i))
                intchar += 1
            Next

            intchar = 0

            For i = 0 To chrFloormapVers.Length - 1
                ReDim Preserve VersIntChar(intchar)
                If chrFloormapVers(i) = " " Then
                    chrFloormapVers(i) = "1"
                End If
                VersIntChar(intchar) = Convert.ToInt32(chrFloormapVers(i))
                intchar += 1
            Next

            Dim Distance As Integer
            ' Find the distance to process:

            Dim intVals As Integer
            ' Distance ends as the smallest last index among the four arrays. For example, inputs
            ' of lengths 5, 3, 8 and 4 give 2.
            For intVals = 0 To 3
                Select Case intVals
                    Case 0
                        Distance = UserIntChar.Length - 1
                    Case 1
                        If IDIntChar.Length - 1 < Distance Then
                            Distance = IDIntChar.Length - 1
                        End If
                    Case 2
                        If CompIntChar.Length - 1 < Distance Then
                            Distance = CompIntChar.Length - 1
                        End If
                    Case 3
                        If VersIntChar.Length - 1 < Distance Then
                            Distance = VersIntChar.Length - 1
                        End If
                End Select
            Next

            Dim ENCODEint() As Integer
            intchar = 0
            ' ENCODEint gets Distance * 3 + 1 slots, so with Distance 2 the loop runs i from 0 to
            ' 6, past the end of the shorter arrays.
            ReDim ENCODEint(Distance * 3)
            For i = 0 To Distance * 3
                Dim uinval As Integer
                Dim idval As Integer
                Dim companyval As Integer
                Dim versval As Integer

                ' Reading past an array's end throws, and the value then falls back to i itself.
                Try
                    uinval = Convert.ToInt16(UserIntChar(i)) - 2
                Catch ex As Exception
                    uinval = i
                End Try
                Try
                    idval = Convert.ToInt16(IDIntChar(i)) - 31
                Catch ex As Exception
                    idval = i
                End Try
                Try
                    companyval = Convert.ToInt16(CompIntChar(i)) - 29
                Catch ex As Exception
                    companyval = i
                End Try
                Try
                    versval = Convert.ToInt16(VersIntChar(i))
                Catch ex As Exception
                    versval = i
                End Try

                ' And binds tighter than Or, so this computes (uinval And idval) Or (companyval
                ' And versval). When all four fall back to i, the entry is i; with uinval 63 and
                ' idval 35, the left term is 35.
                ENCODEint(i) = uinval And idval Or companyval And _
                    versval
                intchar += 1
            Next

            ' The values are appended in decimal with no separator, so 35, 7 and 12 give "35712".
            ' A negative value adds its minus sign.
            Dim s As String = ""
            Dim intCount As Integer
            For intCount = 0 To ENCODEint.Length - 1
                s = s & ENCODEint(intCount)
            Next


            '#######################################################

            Dim SeedText As String = "ContosoMappingCo"
            Dim seedCounter As Integer = 0
            Dim chText() As Char = SeedText.ToCharArray()
            Dim chSeed() As Char = s.ToCharArray()
            ' There are SeedText.Length + 1 Single slots, all 0 at first. Only the first
            ' intFilterLength slots get a value, and intFilterLength is the shorter of the seed
            ' text and the digit string.
            Dim intfilter(SeedText.Length) As Single
            Dim intFilterLength As Integer

            If chText.Length < chSeed.Length Then
                intFilterLength = chText.Length
            Else
                intFilterLength = chSeed.Length
            End If

            For seedCounter = 0 To intFilterLength - 1
                Dim intsChar As Int16 = Convert.ToInt16(chText(seedCounter))
                Dim intSeedVal As Int16 = Convert.ToInt16(chSeed(seedCounter))

                ' Each filled slot is the bitwise And of a seed-text character code and a
                ' digit-string character code, which is 48 to 57 for a digit and 45 for a minus
                ' sign.
                intfilter(seedCounter) = intsChar And intSeedVal

            Next

            Dim RandomRespLength As Integer
            RandomRespLength = intfilter.Length
            Dim strAppend As String = ""
            ' Eleven fields are built, and index 5 is always a hyphen, so intfilter(5) is never
            ' used. Every other field is the slot divided by 10 and formatted in the current
            ' culture: 48 gives "4.8", 40 gives "4" and an unfilled slot gives "0".
            For seedCounter = 0 To 10
                Dim strConvertor As String = seedCounter.ToString()

                Select Case strConvertor
                    Case "5"
                        strAppend = strAppend + "-"
                    Case Else
                        strAppend = strAppend + Convert.ToString(intfilter(seedCounter) / 10)
                End Select

            Next

            Return strAppend

        Catch ex As Exception

            ' Any exception above makes the result "FALSE" instead of a code.
            Encode = "FALSE"
            Application.DoEvents()
        End Try
    End Function

    Protected Function GetSysInfo() As String

        Dim strSysInfo As String
        ' The Integer major version is implicitly converted to text, so 10 becomes "10".
        strSysInfo = System.Environment.OSVersion.Version.Major

        Return (strSysInfo)

    End Function

End Class
