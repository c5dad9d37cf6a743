' LAYS OUT, IN SCALED PLATE COORDINATES, THE SECONDARY VERTICAL TRANSVERSE TRACKS OF ONE PLATE
' WITH THEIR NOTS AND DEFECT CELLS, STORING EVERY RECTANGLE IN PLATECOOR.
' SECONDARYVERTICALTRANSDEFECTS IS THE ENTRY POINT: IT RESIZES PLATECOOR.TRANS TO THE PLATE'S
' TRACK COUNT, CHOOSES AN ANCHOR EDGE FROM PLATEREFERENCE AND EACH TRACK'S SCANDIRECTION, FILLS
' THE TRACK RECT AND ITS NOTS, THEN PASSES THE TRACK INDEX TO SECONDARYVERTTRANSDEFECTS. THAT
' HELPER READS THE SAME SECTANK ENTRY AND THE TRACK RECT ALREADY STORED, SO THE RECT MUST BE SET
' BEFORE IT IS CALLED. ROW AND PLATE ARE 1-BASED IN BOTH METHODS, WHILE THE TRACK INDEX IS
' 0-BASED. A TRACK IS EITHER ANCHORED TO THE PLATE'S LEFT EDGE, WITH DEFECTS RUNNING LEFT TO RIGHT
' AND CHANNELS COUNTED DOWN FROM ITS TOP, OR MIRRORED ONTO THE RIGHT EDGE, WITH DEFECTS RUNNING
' RIGHT TO LEFT AND CHANNELS COUNTED UP FROM ITS BOTTOM.
Option Explicit On

Partial Public Class DrawPlate
    Inherits FillGraphicData

    'FUNCTION TO DRAW SECONDARY TRANSVERSE DEFECTS ON PLATE
    Private Sub SecondaryVertTransDefects(ByVal TopSide As Boolean, ByVal ToRight As Boolean, ByVal Row As Integer, ByVal Plate As Integer, ByVal Trans As Integer)

        'GET ARRAY VALUE
        Dim LengthD As Integer = SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).DefectArr.Length
        ' THE DEFECT ARRAY FOR THIS TRACK IS SIZED TO THE DEFECT COUNT AND REPLACED WITHOUT
        ' PRESERVE, SO A SECOND CALL FOR THE SAME TRACK DISCARDS THE EARLIER CELLS. WITH ZERO
        ' DEFECTS THIS YIELDS AN EMPTY ARRAY AND THE LOOPS BELOW DO NOT RUN.
        ' PLATECOOR.TRANS(TRANS) MUST ALREADY EXIST, WHICH THE CALLER'S REDIM OF PLATECOOR.TRANS
        ' PROVIDES.
        ReDim PlateCoor.Trans(Trans).Defects(LengthD - 1)

        'GET PLATE DIMENSIONS
        Dim Bottom As Integer = CInt(PlateCoor.PlateDimens.Bottom)
        ' DEFECT X POSITIONS USE THESE EDGES FROM PLATECOOR.PLATEDIMENS, NOT THE PLATELEFT AND
        ' PLATERIGHT ARGUMENTS THE CALLER USED FOR THE TRACK, SO DEFECTS LINE UP WITH THEIR TRACK
        ' ONLY WHILE BOTH DESCRIBE THE SAME PLATE. CINT ROUNDS EACH EDGE TO A WHOLE NUMBER.
        Dim Left As Integer = CInt(PlateCoor.PlateDimens.Left)
        Dim Top As Integer = CInt(PlateCoor.PlateDimens.Top)
        Dim Right As Integer = CInt(PlateCoor.PlateDimens.Right)

        ' THE LOOKUP ABOVE ALREADY SUBTRACTED 1 ITSELF; FROM HERE ON ROW AND PLATE ARE 0-BASED.
        ' MOVING THESE TWO LINES ABOVE THAT LOOKUP WOULD SHIFT IT BY TWO AND READ THE WRONG PLATE
        ' OR GO OUT OF RANGE.
        Row -= 1
        Plate -= 1

        'GET SCALED LOCATION OF DEFECTS
        Dim Defect As Integer
        Dim NotY As Double
        Dim Channel As Integer
        Dim DistanceT As Double

        'DRAW DEFECT FROM TOP/BOTTOM LEFT TO RIGHT
        If TopSide = True Then
            ' TOPSIDE CHOOSES WHETHER THE CHANNEL OFFSET IS MEASURED FROM THE TRACK'S TOP OR
            ' BOTTOM, AND TORIGHT CHOOSES WHETHER DISTANCE GROWS FROM THE LEFT EDGE OR THE RIGHT
            ' EDGE.
            If ToRight = True Then
                For Defect = 0 To LengthD - 1
                    Dim DistY As Integer = SecTank.Row(Row).Plates(Plate).Transverse(Trans).DefectArr(Defect).Distance
                    Channel = SecTank.Row(Row).Plates(Plate).Transverse(Trans).DefectArr(Defect).Channel
                    'GET/SCALE THE LENGTH BETWEEN NOT AND PLATE
                    DistanceT = (DistY - SecTank.Row(Row).Plates(Plate).Transverse(Trans).DistanceY) * PlateCoor.Scale
                    PlateCoor.Trans(Trans).Defects(Defect).Loss = SecTank.Row(Row).Plates(Plate).Transverse(Trans).DefectArr(Defect).Loss
                    PlateCoor.Trans(Trans).Defects(Defect).Channel = Channel
                    'DEFINE DEFECT RECTANGLE
                    PlateCoor.Trans(Trans).Defects(Defect).Rect.X = Left + DistanceT + PlateCoor.DefectLength + SecTank.Row(Row).Plates(Plate).Transverse(Trans).DistanceY * PlateCoor.Scale
                    ' CHANNELS COUNT DOWN FROM THE TRACK TOP. EXAMPLE: TRACK TOP 200, DEFECTWIDTH
                    ' 3, CHANNEL 4 GIVE Y 209.
                    NotY = PlateCoor.Trans(Trans).Rect.Top + PlateCoor.DefectWidth * (Channel - 1)
                    PlateCoor.Trans(Trans).Defects(Defect).Rect.Y = NotY
                    PlateCoor.Trans(Trans).Defects(Defect).Rect.Width = PlateCoor.DefectLength
                    PlateCoor.Trans(Trans).Defects(Defect).Rect.Height = PlateCoor.DefectWidth
                Next
                'DRAW DEFECT FROM TOP/BOTTOM RIGT TO LEFT
            Else
                ' SAME PER-DEFECT STEPS AS ABOVE, BUT DISTANCE IS MEASURED INWARD FROM THE RIGHT
                ' EDGE.
                For Defect = 0 To LengthD - 1
                    Dim DistY As Integer = SecTank.Row(Row).Plates(Plate).Transverse(Trans).DefectArr(Defect).Distance
                    Channel = SecTank.Row(Row).Plates(Plate).Transverse(Trans).DefectArr(Defect).Channel
                    'GET/SCALE THE LENGTH BETWEEN NOT AND PLATE
                    DistanceT = (DistY - SecTank.Row(Row).Plates(Plate).Transverse(Trans).DistanceY) * PlateCoor.Scale
                    PlateCoor.Trans(Trans).Defects(Defect).Loss = SecTank.Row(Row).Plates(Plate).Transverse(Trans).DefectArr(Defect).Loss
                    PlateCoor.Trans(Trans).Defects(Defect).Channel = Channel

                    ' THIS IS THE MIRROR OF THE LEFT-TO-RIGHT X: RIGHT - DISTANCE * SCALE -
                    ' DEFECTLENGTH. EXAMPLE: RIGHT 600 WITH THE NUMBERS USED ABOVE GIVES X 600 -
                    ' 80 - 4 - 20 = 496, SO THE CELL SPANS 496 TO 500.
                    PlateCoor.Trans(Trans).Defects(Defect).Rect.X = Right - DistanceT - PlateCoor.DefectLength - SecTank.Row(Row).Plates(Plate).Transverse(Trans).DistanceY * PlateCoor.Scale
                    ' AS IN THE LEFT-TO-RIGHT CASE, THE OFFSET IS CHANNEL - 1, SO CHANNEL 1 SITS
                    ' FLUSH WITH THE TRACK TOP.
                    NotY = PlateCoor.Trans(Trans).Rect.Top + PlateCoor.DefectWidth * (Channel - 1)
                    PlateCoor.Trans(Trans).Defects(Defect).Rect.Y = NotY
                    PlateCoor.Trans(Trans).Defects(Defect).Rect.Width = PlateCoor.DefectLength
                    PlateCoor.Trans(Trans).Defects(Defect).Rect.Height = PlateCoor.DefectWidth
                Next
            End If
            'DRAW DEFECT FROM BOTTOM TOP TO LEFT
        Else
            ' IN THE BOTTOM-SIDE BRANCHES THE VERTICAL OFFSET IS TAKEN UPWARD FROM THE TRACK
            ' RECT'S BOTTOM INSTEAD OF DOWNWARD FROM ITS TOP.
            If ToRight = True Then
                For Defect = 0 To LengthD - 1
                    Dim DistY As Integer = SecTank.Row(Row).Plates(Plate).Transverse(Trans).DefectArr(Defect).Distance
                    Channel = SecTank.Row(Row).Plates(Plate).Transverse(Trans).DefectArr(Defect).Channel
                    'GET/SCALE THE LENGTH BETWEEN NOT AND PLATE
                    DistanceT = (DistY - SecTank.Row(Row).Plates(Plate).Transverse(Trans).DistanceY) * PlateCoor.Scale
                    PlateCoor.Trans(Trans).Defects(Defect).Loss = SecTank.Row(Row).Plates(Plate).Transverse(Trans).DefectArr(Defect).Loss
                    PlateCoor.Trans(Trans).Defects(Defect).Channel = Channel

                    PlateCoor.Trans(Trans).Defects(Defect).Rect.X = Left + DistanceT + PlateCoor.DefectLength + SecTank.Row(Row).Plates(Plate).Transverse(Trans).DistanceY * PlateCoor.Scale
                    ' EXAMPLE: TRACK BOTTOM 248 AND DEFECTWIDTH 3 GIVE Y 245 FOR CHANNEL 16 AND Y
                    ' 248 - 48 = 200 FOR CHANNEL 1.
                    NotY = PlateCoor.Trans(Trans).Rect.Bottom - PlateCoor.DefectWidth * (17 - Channel)
                    PlateCoor.Trans(Trans).Defects(Defect).Rect.Y = NotY
                    PlateCoor.Trans(Trans).Defects(Defect).Rect.Width = PlateCoor.DefectLength
                    PlateCoor.Trans(Trans).Defects(Defect).Rect.Height = PlateCoor.DefectWidth
                Next
                'DRAW DEFECT FROM BOTTOM TOP TO RIGHT
            Else
                For Defect = 0 To LengthD - 1
                    Dim DistY As Integer = SecTank.Row(Row).Plates(Plate).Transverse(Trans).DefectArr(Defect).Distance
                    Channel = SecTank.Row(Row).Plates(Plate).Transverse(Trans).DefectArr(Defect).Channel
                    'GET/SCALE THE LENGTH BETWEEN NOT AND PLATE
                    DistanceT = (DistY - SecTank.Row(Row).Plates(Plate).Transverse(Trans).DistanceY) * PlateCoor.Scale
                    PlateCoor.Trans(Trans).Defects(Defect).Loss = SecTank.Row(Row).Plates(Plate).Transverse(Trans).DefectArr(Defect).Loss
                    PlateCoor.Trans(Trans).Defects(Defect).Channel = Channel
                    PlateCoor.Trans(Trans).Defects(Defect).Rect.X = Right - DistanceT - PlateCoor.DefectLength - SecTank.Row(Row).Plates(Plate).Transverse(Trans).DistanceY * PlateCoor.Scale
                    ' CHANNELS COUNT UP FROM THE TRACK BOTTOM, SO CHANNEL 1 SITS FLUSH WITH IT.
                    ' EXAMPLE: TRACK BOTTOM 248 AND DEFECTWIDTH 3 GIVE Y 245 FOR CHANNEL 1 AND Y
                    ' 236 FOR CHANNEL 4. THIS MIRRORS THE TOP-SIDE CASE, WHERE CHANNEL 1 SITS
                    ' FLUSH WITH THE TOP.
                    NotY = PlateCoor.Trans(Trans).Rect.Bottom - PlateCoor.DefectWidth * Channel
                    PlateCoor.Trans(Trans).Defects(Defect).Rect.Y = NotY
                    PlateCoor.Trans(Trans).Defects(Defect).Rect.Width = PlateCoor.DefectLength
                    PlateCoor.Trans(Trans).Defects(Defect).Rect.Height = PlateCoor.DefectWidth
                Next
            End If
        End If
    End Sub

    'FUNCTION TO DRAW SECONDARY VERTICAL TRANSVERJSE DEFECTS
    Private Sub SecondaryVerticalTransDefects(ByVal Row As Integer, ByVal Plate As Integer, ByVal PlateLeft As Integer, ByVal PlateRight As Integer, ByVal PlateTop As Integer, ByVal PlateBottom As Integer, ByVal ScaledTrackWidth As Integer, ByVal PlateReference As String)

        'GET ARRAY UBOUND VALUE
        Dim UBoundVal As Integer = SecTank.Row(Row - 1).Plates(Plate - 1).Transverse.Length
        'DEFINE INDEX COUNTER
        Dim CounterT As Integer = 0
        'REDIM ARRAY

        ReDim PlateCoor.Trans(UBoundVal - 1)

        'MAIN CASE STATEMENT TO DRAW VERTICAL TRANSVERSE DEFECTS
        Select Case PlateReference.ToUpper
            'DRAW LEFT BOTTOM PLATE REFERENCE BOTTOM LEFT
            Case "BL"
                ' PLATECOOR.TRANS WAS JUST REBUILT WITHOUT PRESERVE TO ONE ENTRY PER TRACK, SO ALL
                ' EARLIER TRACKS, NOTS AND DEFECTS ARE LOST. A PLATEREFERENCE OTHER THAN BL, BR,
                ' TR OR TL MATCHES NO CASE AND LEAVES EVERY ENTRY AT ITS DEFAULT. THE FOUR CASES
                ' SHARE THE SAME TWO LAYOUTS AND DIFFER ONLY IN WHICH ONE "SAME" SELECTS AND
                ' WHETHER Y IS MEASURED FROM THE PLATE BOTTOM OR TOP.
                Dim i As Integer
                For CounterT = 0 To UBoundVal - 1
                    ' IN THE BL CASE A "SAME" TRACK IS ANCHORED TO THE LEFT EDGE AND ANY OTHER
                    ' SCANDIRECTION IS ANCHORED TO THE RIGHT EDGE. THE TEST IGNORES LETTER CASE.
                    If SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(CounterT).ScanDirection.ToUpper = "SAME" Then
                        ' EXAMPLE: PLATELEFT 100, DISTANCEY 100, SCALE 0.2 GIVE X 120. WITH LENGTH
                        ' 1000 THE WIDTH BELOW IS 180, SO THE TRACK ENDS AT PLATELEFT + LENGTH *
                        ' SCALE = 300.
                        PlateCoor.Trans(CounterT).Rect.X = PlateLeft + SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(CounterT).DistanceY * PlateCoor.Scale
                        ' SUBTRACTING SCALEDTRACKWIDTH PUTS THE TRACK'S BOTTOM EDGE, NOT ITS TOP,
                        ' DISTANCEX * SCALE ABOVE THE PLATE BOTTOM. EXAMPLE: PLATEBOTTOM 800,
                        ' SCALEDTRACKWIDTH 48, DISTANCEX 250, SCALE 0.2 GIVE Y 702, SO THE BOTTOM
                        ' EDGE IS AT 750.
                        PlateCoor.Trans(CounterT).Rect.Y = PlateBottom - ScaledTrackWidth - SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(CounterT).DistanceX * PlateCoor.Scale
                        PlateCoor.Trans(CounterT).Rect.Height = ScaledTrackWidth
                        ' THE WIDTH IS (LENGTH - DISTANCEY) * SCALE IN EVERY BRANCH, SO THE TRACK
                        ' COVERS THE SPAN FROM DISTANCEY TO LENGTH, MEASURED FROM WHICHEVER EDGE
                        ' IT IS ANCHORED TO.
                        PlateCoor.Trans(CounterT).Rect.Width = SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(CounterT).Length * PlateCoor.Scale - SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(CounterT).DistanceY * PlateCoor.Scale
                        'GET NOTS VALUE
                        Dim NoTLengthS As Integer
                        ' AN EMPTY NOTSARR GIVES -1 HERE, SO THE REDIM BELOW MAKES AN EMPTY ARRAY
                        ' AND THE LOOP IS SKIPPED.
                        NoTLengthS = SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(CounterT).NotsArr.Length - 1
                        'LOOP THROUGH NOTS
                        ReDim PlateCoor.Trans(CounterT).Nots(NoTLengthS)
                        Dim Length As Integer = NoTLengthS

                        For i = 0 To Length
                            ' NOTS SHARE THE TRACK'S Y AND HEIGHT AND SPAN START TO ENDS FROM THE
                            ' LEFT EDGE. EXAMPLE: PLATELEFT 100, START 300, ENDS 400, SCALE 0.2
                            ' GIVE X 160 AND WIDTH 20.
                            PlateCoor.Trans(CounterT).Nots(i).Rect.X = PlateLeft + SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(CounterT).NotsArr(i).Start * PlateCoor.Scale
                            PlateCoor.Trans(CounterT).Nots(i).Rect.Y = PlateCoor.Trans(CounterT).Rect.Y
                            PlateCoor.Trans(CounterT).Nots(i).Rect.Width = (SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(CounterT).NotsArr(i).Ends - SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(CounterT).NotsArr(i).Start) * PlateCoor.Scale
                            PlateCoor.Trans(CounterT).Nots(i).Rect.Height = ScaledTrackWidth
                        Next

                        ' THE TRACK RECT IS COMPLETE AT THIS POINT, WHICH THE DEFECT HELPER NEEDS
                        ' BECAUSE IT READS RECT.TOP. TRUE, TRUE MATCHES THE LEFT ANCHOR: DISTANCES
                        ' RUN FROM THE LEFT EDGE AND CHANNELS COUNT DOWN FROM THE TOP.
                        SecondaryVertTransDefects(True, True, Row, Plate, CounterT)

                    Else
                        ' RIGHT-ANCHORED LAYOUT: THE TRACK IS THE MIRROR IMAGE OF THE
                        ' LEFT-ANCHORED ONE, SO ITS RIGHT EDGE LIES DISTANCEY * SCALE INSIDE
                        ' PLATERIGHT.
                        PlateCoor.Trans(CounterT).Rect.X = PlateRight - SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(CounterT).Length * PlateCoor.Scale
                        PlateCoor.Trans(CounterT).Rect.Y = PlateBottom - ScaledTrackWidth - SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(CounterT).DistanceX * PlateCoor.Scale
                        PlateCoor.Trans(CounterT).Rect.Height = ScaledTrackWidth
                        PlateCoor.Trans(CounterT).Rect.Width = SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(CounterT).Length * PlateCoor.Scale - SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(CounterT).DistanceY * PlateCoor.Scale
                        'GET NOTS VALUE
                        Dim NoTLengthS As Integer
                        NoTLengthS = SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(CounterT).NotsArr.Length - 1
                        'LOOP THROUGH NOTS
                        ReDim PlateCoor.Trans(CounterT).Nots(NoTLengthS)
                        Dim Length As Integer = NoTLengthS

                        For i = 0 To Length
                            ' MIRRORED NOTS RUN FROM PLATERIGHT - ENDS * SCALE TO PLATERIGHT -
                            ' START * SCALE. EXAMPLE: PLATERIGHT 600, START 300, ENDS 400, SCALE
                            ' 0.2 GIVE X 520 AND WIDTH 20.
                            PlateCoor.Trans(CounterT).Nots(i).Rect.X = PlateRight - SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(CounterT).NotsArr(i).Ends * PlateCoor.Scale
                            PlateCoor.Trans(CounterT).Nots(i).Rect.Y = PlateCoor.Trans(CounterT).Rect.Y
                            PlateCoor.Trans(CounterT).Nots(i).Rect.Width = (SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(CounterT).NotsArr(i).Ends - SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(CounterT).NotsArr(i).Start) * PlateCoor.Scale
                            PlateCoor.Trans(CounterT).Nots(i).Rect.Height = ScaledTrackWidth
                        Next

                        ' FALSE, FALSE MATCHES THE RIGHT ANCHOR: DISTANCES RUN FROM THE RIGHT EDGE
                        ' AND CHANNELS COUNT UP FROM THE TRACK BOTTOM.
                        SecondaryVertTransDefects(False, False, Row, Plate, CounterT)

                    End If
                Next
            Case "BR"
                Dim i As Integer
                For CounterT = 0 To UBoundVal - 1
                    ' BR REVERSES BL: HERE "SAME" SELECTS THE RIGHT-ANCHORED LAYOUT AND ANY OTHER
                    ' DIRECTION SELECTS THE LEFT-ANCHORED ONE. THE Y FORMULA STAYS MEASURED FROM
                    ' THE PLATE BOTTOM.
                    If SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(CounterT).ScanDirection.ToUpper = "SAME" Then
                        ' THE TRACK STARTS LENGTH IN FROM PLATERIGHT. EXAMPLE:
                        ' PLATERIGHT 600, LENGTH 1000, DISTANCEY 100 AND SCALE 0.2 GIVE X 400 AND
                        ' WIDTH 180.
                        PlateCoor.Trans(CounterT).Rect.X = PlateRight - SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(CounterT).Length * PlateCoor.Scale
                        PlateCoor.Trans(CounterT).Rect.Y = PlateBottom - ScaledTrackWidth - SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(CounterT).DistanceX * PlateCoor.Scale
                        PlateCoor.Trans(CounterT).Rect.Height = ScaledTrackWidth
                        PlateCoor.Trans(CounterT).Rect.Width = SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(CounterT).Length * PlateCoor.Scale - SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(CounterT).DistanceY * PlateCoor.Scale
                        'GET NOTS VALUE
                        Dim NoTLengthS As Integer
                        NoTLengthS = SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(CounterT).NotsArr.Length - 1

                        'LOOP THROUGH NOTS
                        ReDim PlateCoor.Trans(CounterT).Nots(NoTLengthS)
                        Dim Length As Integer = NoTLengthS

                        For i = 0 To Length
                            PlateCoor.Trans(CounterT).Nots(i).Rect.X = PlateRight - SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(CounterT).NotsArr(i).Ends * PlateCoor.Scale
                            PlateCoor.Trans(CounterT).Nots(i).Rect.Y = PlateCoor.Trans(CounterT).Rect.Y
                            PlateCoor.Trans(CounterT).Nots(i).Rect.Width = (SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(CounterT).NotsArr(i).Ends - SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(CounterT).NotsArr(i).Start) * PlateCoor.Scale
                            PlateCoor.Trans(CounterT).Nots(i).Rect.Height = ScaledTrackWidth
                        Next

                        SecondaryVertTransDefects(False, False, Row, Plate, CounterT)
                    Else
                        ' SAME LEFT-ANCHORED LAYOUT AS THE BL "SAME" BRANCH, WITH MATCHING NOTS
                        ' AND A TRUE, TRUE DEFECT CALL.
                        PlateCoor.Trans(CounterT).Rect.X = PlateLeft + SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(CounterT).DistanceY * PlateCoor.Scale
                        PlateCoor.Trans(CounterT).Rect.Y = PlateBottom - ScaledTrackWidth - SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(CounterT).DistanceX * PlateCoor.Scale
                        PlateCoor.Trans(CounterT).Rect.Height = ScaledTrackWidth
                        PlateCoor.Trans(CounterT).Rect.Width = SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(CounterT).Length * PlateCoor.Scale - SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(CounterT).DistanceY * PlateCoor.Scale
                        'GET NOTS VALUE
                        Dim NoTLengthS As Integer
                        NoTLengthS = SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(CounterT).NotsArr.Length - 1

                        'LOOP THROUGH NOTS
                        ReDim PlateCoor.Trans(CounterT).Nots(NoTLengthS)
                        Dim Length As Integer = NoTLengthS

                        For i = 0 To Length
                            PlateCoor.Trans(CounterT).Nots(i).Rect.X = PlateLeft + SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(CounterT).NotsArr(i).Start * PlateCoor.Scale
                            PlateCoor.Trans(CounterT).Nots(i).Rect.Y = PlateCoor.Trans(CounterT).Rect.Y
                            PlateCoor.Trans(CounterT).Nots(i).Rect.Width = (SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(CounterT).NotsArr(i).Ends - SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(CounterT).NotsArr(i).Start) * PlateCoor.Scale
                            PlateCoor.Trans(CounterT).Nots(i).Rect.Height = ScaledTrackWidth
                        Next
                        SecondaryVertTransDefects(True, True, Row, Plate, CounterT)
                    End If
                Next
            ' TR KEEPS BR'S CHOICE OF ANCHOR BUT MEASURES Y DOWN FROM THE PLATE TOP.
            Case "TR"
                For CounterT = 0 To UBoundVal - 1
                    If SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(CounterT).ScanDirection.ToUpper = "SAME" Then
                        PlateCoor.Trans(CounterT).Rect.X = PlateRight - SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(CounterT).Length * PlateCoor.Scale
                        ' HERE THE TRACK'S TOP EDGE SITS DISTANCEX * SCALE BELOW PLATETOP, WITH NO
                        ' TRACK-WIDTH CORRECTION. EXAMPLE: PLATETOP 50, DISTANCEX 250, SCALE 0.2
                        ' GIVE Y 100.
                        PlateCoor.Trans(CounterT).Rect.Y = PlateTop + SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(CounterT).DistanceX * PlateCoor.Scale
                        PlateCoor.Trans(CounterT).Rect.Height = ScaledTrackWidth
                        PlateCoor.Trans(CounterT).Rect.Width = SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(CounterT).Length * PlateCoor.Scale - SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(CounterT).DistanceY * PlateCoor.Scale
                        'GET NOTS VALUE
                        Dim NoTLengths As Integer
                        NoTLengths = SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(CounterT).NotsArr.Length - 1

                        'LOOP THROUGH NOTS
                        ReDim PlateCoor.Trans(CounterT).Nots(NoTLengths)
                        Dim i As Integer
                        Dim Length As Integer = NoTLengths
                        For i = 0 To Length
                            PlateCoor.Trans(CounterT).Nots(i).Rect.X = PlateRight - SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(CounterT).NotsArr(i).Ends * PlateCoor.Scale
                            PlateCoor.Trans(CounterT).Nots(i).Rect.Y = PlateCoor.Trans(CounterT).Rect.Y
                            PlateCoor.Trans(CounterT).Nots(i).Rect.Width = (SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(CounterT).NotsArr(i).Ends - SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(CounterT).NotsArr(i).Start) * PlateCoor.Scale
                            PlateCoor.Trans(CounterT).Nots(i).Rect.Height = ScaledTrackWidth
                        Next

                        SecondaryVertTransDefects(False, False, Row, Plate, CounterT)
                    Else
                        PlateCoor.Trans(CounterT).Rect.X = PlateLeft + SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(CounterT).DistanceY * PlateCoor.Scale
                        PlateCoor.Trans(CounterT).Rect.Y = PlateTop + SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(CounterT).DistanceX * PlateCoor.Scale
                        PlateCoor.Trans(CounterT).Rect.Height = ScaledTrackWidth
                        PlateCoor.Trans(CounterT).Rect.Width = SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(CounterT).Length * PlateCoor.Scale - SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(CounterT).DistanceY * PlateCoor.Scale
                        'GET NOTS VALUE
                        Dim NoTLengthS As Integer
                        NoTLengthS = SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(CounterT).NotsArr.Length - 1

                        'LOOP THROUGH NOTS
                        ReDim PlateCoor.Trans(CounterT).Nots(NoTLengthS)
                        Dim i As Integer
                        Dim Length As Integer = NoTLengthS
                        For i = 0 To Length
                            PlateCoor.Trans(CounterT).Nots(i).Rect.X = PlateLeft + SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(CounterT).NotsArr(i).Start * PlateCoor.Scale
                            PlateCoor.Trans(CounterT).Nots(i).Rect.Y = PlateCoor.Trans(CounterT).Rect.Y
                            PlateCoor.Trans(CounterT).Nots(i).Rect.Width = (SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(CounterT).NotsArr(i).Ends - SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(CounterT).NotsArr(i).Start) * PlateCoor.Scale
                            PlateCoor.Trans(CounterT).Nots(i).Rect.Height = ScaledTrackWidth
                        Next
                        SecondaryVertTransDefects(True, True, Row, Plate, CounterT)

                    End If
                Next
            ' TL KEEPS BL'S CHOICE OF ANCHOR, "SAME" MEANING LEFT-ANCHORED, AND MEASURES Y FROM
            ' THE PLATE TOP AS IN TR.
            Case "TL"
                For CounterT = 0 To UBoundVal - 1
                    If SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(CounterT).ScanDirection.ToUpper = "SAME" Then
                        PlateCoor.Trans(CounterT).Rect.X = PlateLeft + SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(CounterT).DistanceY * PlateCoor.Scale
                        PlateCoor.Trans(CounterT).Rect.Y = PlateTop + SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(CounterT).DistanceX * PlateCoor.Scale
                        PlateCoor.Trans(CounterT).Rect.Height = ScaledTrackWidth
                        PlateCoor.Trans(CounterT).Rect.Width = SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(CounterT).Length * PlateCoor.Scale - SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(CounterT).DistanceY * PlateCoor.Scale

                        ' THE DEFECTS ARE LAID OUT BEFORE THE NOTS IN THIS BRANCH. THE RESULT IS
                        ' THE SAME, BECAUSE THE HELPER READS ONLY THE TRACK RECT, WHICH IS ALREADY
                        ' SET.
                        SecondaryVertTransDefects(True, True, Row, Plate, CounterT)
                        'GET NOTS VALUE
                        Dim NoTLengths As Integer
                        NoTLengths = SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(CounterT).NotsArr.Length - 1

                        'LOOP THROUGH NOTS
                        ReDim PlateCoor.Trans(CounterT).Nots(NoTLengths)
                        Dim i As Integer
                        Dim Length As Integer = NoTLengths
                        For i = 0 To Length
                            PlateCoor.Trans(CounterT).Nots(i).Rect.X = PlateLeft + SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(CounterT).NotsArr(i).Start * PlateCoor.Scale
                            PlateCoor.Trans(CounterT).Nots(i).Rect.Y = PlateCoor.Trans(CounterT).Rect.Y
                            PlateCoor.Trans(CounterT).Nots(i).Rect.Width = (SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(CounterT).NotsArr(i).Ends - SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(CounterT).NotsArr(i).Start) * PlateCoor.Scale
                            PlateCoor.Trans(CounterT).Nots(i).Rect.Height = ScaledTrackWidth
                        Next
                    Else
                        PlateCoor.Trans(CounterT).Rect.X = PlateRight - SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(CounterT).Length * PlateCoor.Scale
                        PlateCoor.Trans(CounterT).Rect.Y = PlateTop + SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(CounterT).DistanceX * PlateCoor.Scale
                        PlateCoor.Trans(CounterT).Rect.Height = ScaledTrackWidth
                        PlateCoor.Trans(CounterT).Rect.Width = SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(CounterT).Length * PlateCoor.Scale - SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(CounterT).DistanceY * PlateCoor.Scale
                        'GET NOTS VALUE
                        Dim NoTLengths As Integer
                        NoTLengths = SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(CounterT).NotsArr.Length - 1

                        'LOOP THROUGH NOTS
                        ReDim PlateCoor.Trans(CounterT).Nots(NoTLengths)
                        Dim i As Integer
                        Dim Length As Integer = NoTLengths
                        For i = 0 To Length
                            PlateCoor.Trans(CounterT).Nots(i).Rect.X = PlateRight - SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(CounterT).NotsArr(i).Ends * PlateCoor.Scale
                            PlateCoor.Trans(CounterT).Nots(i).Rect.Y = PlateCoor.Trans(CounterT).Rect.Y
                            PlateCoor.Trans(CounterT).Nots(i).Rect.Width = (SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(CounterT).NotsArr(i).Ends - SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(CounterT).NotsArr(i).Start) * PlateCoor.Scale
                            PlateCoor.Trans(CounterT).Nots(i).Rect.Height = ScaledTrackWidth
                        Next

                        ' THE DEFECT CALL COMES LAST, AFTER THE RIGHT-ANCHORED RECT AND NOTS ARE
                        ' STORED, AS IN THE OTHER CASES.
                        SecondaryVertTransDefects(False, False, Row, Plate, CounterT)
                    End If
                Next
        End Select
    End Sub
End Class
