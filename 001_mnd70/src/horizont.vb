' Builds a site's horizon profile and derives sky and sunshine quantities from it. The profile
' comes from a file of azimuth/elevation pairs, from a local terrain tile by ray casting
' (calc_horizonline), or from an online XML reply (get_xml_online_file); the last two write a .hor
' file and hand it to HoriChoose. HoriChoose fills AzHor/HHor in radians, sets the shading flags
' and sector means, and integrates the sky fraction through RdZZ_numint. RdZZ_numint, Trapezoid
' and Interpolate share the module fields Sum, Spacing, Nspaces, Rep, Old and Neu, so the two
' helpers may only run inside that integration loop. CrossHori, SunAbove and SunShine turn a day's
' list of crossing times in SAU into the sunlit fraction of one hour, passing split points through
' CrossHr.
Imports System.Math
Imports System.Xml

Module horizont

    ''' <summary>
    ''' Sum, Spacing, Nspaces and Rep carry the running state of one Romberg integration from
    ''' RdZZ_numint through each Trapezoid and Interpolate call; RdZZ_numint resets all four before
    ''' its first pass.
    ''' </summary>
    Dim Sum As Double
    Dim Spacing As Double
    ''' <summary>
    ''' Neu holds the current row of Richardson estimates and Old the previous row; RdZZ_numint
    ''' sizes both before integrating and erases them afterwards.
    ''' </summary>
    Dim Neu() As Double
    Dim Old() As Double
    Dim Nspaces As Short
    Dim Rep As Short
    ''' <summary>
    ''' Set to the text of the coverage element by get_xml_online_file and read by calc_horizonline
    ''' right after that call; it starts each query as "no".
    ''' </summary>
    Dim coverage_yn As String

    ''' <summary>
    ''' Split points of one hour, written by CrossHori and read by SunShine: the hour start, any
    ''' crossing times inside the hour, then the hour end.
    ''' </summary>
    Dim CrossHr(21) As Single

    'Find_HorAzi searches for the index of the entry in the hor file
    'and the actual azimuth
    Function Find_HorAzi(ByVal Azimut As Single) As Integer
        ' Linear scan for the first entry whose azimuth exceeds Azimut; the result is that index
        ' plus one, which Interpolate_Hor reads as the pair (result−2, result−1). Example with
        ' AzHor = −π, 0, π and Azimut 0.5: the scan stops at i = 2 and returns 3, so the segment
        ' 0..π is used. The count test caps i at HorPt−1, so an azimuth past the last entry
        ' returns HorPt, and one below the first entry returns 1, for which Interpolate_Hor gives
        ' 0.
        Dim i As Short
        i = 0
        While Azimut >= AzHor(i) And i < HorPt - 1
            i = i + 1
        End While

        Find_HorAzi = i + 1
    End Function

    Function FnDK(ByVal Azi As Single, ByVal ELE As Single)
        'Function used for calculating the declination of a star
        'use: dk=fndk(azsun, eleh)
        Dim cn As Double
        ' Solves sin(dk) = sin(ELE)·sinphi − cos(ELE)·cosphi·cos(Azi) for the declination in
        ' radians. Rounding can push cn just past ±1, so it is clamped before Asin, which would
        ' otherwise return NaN.
        cn = System.Math.Sin(ELE) * sinphi - System.Math.Cos(ELE) * cosphi * System.Math.Cos(Azi)
        If cn > 1 Then cn = 1
        If cn < -1 Then cn = -1
        FnDK = System.Math.Asin(cn)
    End Function

    Function FnST(ByVal Azi As Single, ByVal ELE As Single, ByVal dk As Single)
        'function used to calculate the time of a given elevation.
        'the function works for the sun or other stars
        'It gives the Hourangle Start (or end) of the star in Hours
        'use: st = fnst(azsun, eleh, dksun)
        'requires: dk
        Dim cn As Double, u As Single
        ' When u is zero the elevation term would divide by zero, so only −tanphi·tan(dk) is used.
        ' In both branches Sign(Azi) picks the side of 12: for cn = 0, Acos gives π/2, times
        ' 3.819718 is 6, so a negative azimuth yields 6 and a positive one 18; an azimuth of
        ' exactly 0 gives 12.
        u = cosphi * System.Math.Cos(dk)
        If u = 0 Then
            cn = -tanphi * System.Math.Tan(dk)
            If cn > 1 Then cn = 1
            If cn < -1 Then cn = -1
            FnST = (System.Math.Sign(Azi) * System.Math.Acos(cn)) * 3.819718 + 12
        Else
            cn = System.Math.Sin(ELE) / u - (tanphi * System.Math.Tan(dk))
            ' Clamping keeps Acos defined when the requested elevation cannot be reached; cn = 1
            ' then gives 12, and cn = −1 gives 0 or 24 depending on the sign of Azi.
            If cn > 1 Then cn = 1
            If cn < -1 Then cn = -1
            FnST = (System.Math.Sign(Azi) * System.Math.Acos(cn)) * 3.819718 + 12
        End If

    End Function

    Function Hor_To_Azi(ByVal Azimut As Single) As Single
        'Gives the elevation of the horizon at a given azimut
        Dim i As Short
        ' Azimut must be in radians, the unit AzHor holds once HoriChoose has converted it.
        i = Find_HorAzi(Azimut)
        Hor_To_Azi = Interpolate_Hor(i, Azimut)
    End Function

    Sub HoriChoose(ByRef horiname As String)
        '#####read and check hori file

        Dim x, Y As Single
        Dim hili As Short

        ' AzHor and HHor first receive the file's degrees, are then overwritten with the merged,
        ' interpolated list in radians, and are finally trimmed to HorPt entries.
        ReDim AzHor(360)
        ReDim HHor(360)

        Dim d1 As Short
        Dim aueazi() As Single
        Dim AUX As Short
        Dim AUXA As Single
        Dim Azhorz(360, 25) As Object
        Dim DiffAzi As Single
        Dim auelev() As Single
        Dim coHorz(360, 25) As Object
        Dim k, j1 As Short
        Dim Anz_Sat() As Short
        Dim AnzHorzBet As Short
        Dim addi(360) As Integer

        ReDim aueazi(360)
        ReDim auelev(360)
        ReDim Anz_Sat(8)
        ' The flags and HorPt start cleared on every call, because the reading loop only ever sets
        ' them.
        SHFGT5 = False
        SHF = False

        HorPt = 0

        Try
            hili = FreeFile()
            FileOpen(hili, horiname, OpenMode.Input, OpenAccess.Read)

            'read the horizon file (azimuth, elevation)
            While Not EOF(hili)
                ' Each Input pair is azimuth then elevation in degrees. Any pair outside −180..180
                ' or 0..90 jumps to Leer, which discards the whole horizon, not just that pair.
                Input(hili, x)
                Input(hili, Y)
                If x < -180 Or x > 180 Or Y < 0 Or Y > 90 Then
                    GoTo Leer
                End If

                ' SHFGT5 marks any point above 5 degrees, SHF any point of 3 degrees or more;
                ' SHFGT5 therefore also sets SHF.
                If Y > 5 Then
                    SHFGT5 = True
                    SHF = True
                End If
                If Y >= 3 Then SHF = True

                AzHor(HorPt) = x
                HHor(HorPt) = Y
                HorPt += 1
            End While

            ' hh7(0..7) become the mean elevations of eight 45-degree sectors and hh7(8) their
            ' mean; all stay 0 unless some point exceeds 5 degrees.
            shfgt15 = False
            For j1 = 0 To 7
                hh7(j1) = 0
                Anz_Sat(j1) = 0
            Next
            hh7(8) = 0
            If SHFGT5 Then
                For k = 1 To HorPt - 1
                    ' Sector index is Int((az + 192.5) / 45): az = −180 gives 0, az = 0 gives 4
                    ' and az = 170 gives 8, clamped to 7, so the last sector also takes the points
                    ' near +180. The loop starts at k = 1, so the first file entry is not counted.
                    AUX = Int((AzHor(k) + 180 + 12.5) / 45)
                    If AUX > 7 Then AUX = 7
                    hh7(AUX) = hh7(AUX) + HHor(k)
                    Anz_Sat(AUX) = Anz_Sat(AUX) + 1
                Next
                hh7(8) = 0

                For j1 = 0 To 7
                    ' A sector without points counts as 2 degrees; shfgt15 is set when any sector
                    ' mean is above 10.
                    If Anz_Sat(j1) > 0 Then hh7(j1) = hh7(j1) / Anz_Sat(j1) Else hh7(j1) = 2
                    hh7(8) = hh7(8) + hh7(j1)
                    If hh7(j1) > 10 Then shfgt15 = True
                Next
                hh7(8) = hh7(8) / 8
            End If


            ' Interpolated values are inserted at every 10 degrees (|azimuth| < 150)
            For k = 1 To HorPt - 1
                AnzHorzBet = 0
                ' Only segments with at least one end within ±140 degrees get extra points. Int
                ' floors, so for −35 to −12 it yields −4 and −2, d1 = 2 and candidates −30 and
                ' −20; for 5 to 32 the candidates are 10, 20 and 30.
                If System.Math.Abs(AzHor(k)) <= 140 Or System.Math.Abs(AzHor(k - 1)) <= 140 Then

                    DiffAzi = AzHor(k) - AzHor(k - 1)
                    d1 = Int(AzHor(k) / 10) - Int(AzHor(k - 1) / 10)
                    If d1 > 0 Then
                        For j1 = 0 To d1 - 1
                            AUXA = 10 * (Int(AzHor(k - 1) / 10) + j1 + 1)
                            ' A candidate is kept only if it lies at least 1 degree from both file
                            ' points and below 150 in magnitude; its elevation is linear between
                            ' the two ends, and addi(k) counts how many were stored under k.
                            If System.Math.Abs(AUXA - AzHor(k)) >= 1 And System.Math.Abs(AUXA - AzHor(k - 1)) >= 1 And System.Math.Abs(AUXA) < 150 Then
                                Azhorz(k, AnzHorzBet) = AUXA
                                coHorz(k, AnzHorzBet) = HHor(k) + (AzHor(k) - Azhorz(k, AnzHorzBet)) * ((HHor(k - 1) - HHor(k)) / DiffAzi)
                                AnzHorzBet += 1
                            End If
                        Next
                    End If
                End If
                addi(k) = AnzHorzBet
            Next

            'Merge the interpolated values with the values of the file
            AUX = HorPt
            ' Rebuilds the list in aueazi/auelev with each segment's interpolated points placed
            ' before file entry k, keeping the file's azimuth order; addi(0) is never raised above
            ' 0, so nothing precedes the first entry.
            HorPt = 0
            For k = 0 To AUX - 1
                If addi(k) > 0 Then
                    For j1 = 0 To addi(k) - 1
                        'Füllt die Azimuth
                        aueazi(HorPt) = Azhorz(k, j1)
                        'Füllt die Höhen
                        auelev(HorPt) = coHorz(k, j1)
                        HorPt += 1
                    Next
                End If
                aueazi(HorPt) = AzHor(k)
                auelev(HorPt) = HHor(k)
                HorPt += 1
            Next
            For k = 0 To HorPt - 1
                ' DGTORD is pi/180. From here on AzHor and HHor are in radians, which is what
                ' Hor_To_Azi and ZZ expect.
                AzHor(k) = DGTORD * aueazi(k)
                HHor(k) = DGTORD * auelev(k)
            Next
            FileClose(hili)

        Catch dumm As Exception

            ' The file is closed before the message is rethrown as a plain Exception, so only the
            ' message text reaches the caller.
            Dim tmp As String = dumm.Message
            FileClose(hili)
            Throw New System.Exception(tmp)

        End Try

        If HorPt > 0 Then
            ReDim Preserve AzHor(HorPt - 1)
            ReDim Preserve HHor(HorPt - 1)


            ' rdiso is the mean over the full circle of the ZZ integrand for the current
            ' orientation and horizon; rriso is its complement.
            rdiso = RdZZ_numint()
            rriso = 1 - rdiso

            'Calc reflected and scattered radiation for an isotrop sky
            'for equatorial orientation
            If (flazi = 0) And (sinflneig = 0) Then
                rdiso0 = rdiso
                RrIso0 = rriso
            Else
                Dim flinc1, sinlinc1, coslinc1 As Single
                flinc1 = flazi
                sinlinc1 = sinflneig
                coslinc1 = cosflneig
                flazi = 0
                sinflneig = 0
                cosflneig = 1
                rdiso0 = RdZZ_numint()
                RrIso0 = 1 - rdiso0
                flazi = flinc1
                sinflneig = sinlinc1
                cosflneig = coslinc1

            End If
            TaSaSu()
        Else
            ' With no points the flags are cleared, both arrays become Nothing and TaSaSu is not
            ' called.
            SHFGT5 = False
            shfgt15 = False
            HorPt = 0
            AzHor = Nothing
            HHor = Nothing
        End If

        Exit Sub
' Reached by GoTo from the reading loop on an out-of-range pair; it closes the file and clears the
' horizon the same way as an empty file.
Leer:
        FileClose(hili)
        HorPt = 0
        SHFGT5 = False
        SHF = False
        shfgt15 = False
        AzHor = Nothing
        HHor = Nothing
    End Sub

    Private Sub Interpolate()
        '
        ' Make one interpolating step with Richardson's extrapolation
        Dim q As Single
        Dim i As Short

        Try
            q = 1
            ' Richardson step with q = 4, 16, 64, …: Neu(i) = (q·Neu(i−1) − Old(i−1)) / (q − 1),
            ' so for Rep = 1 it is (4·Neu(0) − Old(0)) / 3. It needs Neu(0) from this pass's
            ' Trapezoid and Old from the previous pass, so it must follow Trapezoid.
            For i = 1 To Rep
                q = 4 * q
                Neu(i) = (q * Neu(i - 1) - Old(i - 1)) / (q - 1)
            Next
        Catch dumm As Exception
            Dim tmp As String = dumm.Message

            Throw New System.Exception(tmp + " (Interpolate)")
        End Try


    End Sub
    Function Interpolate_Hor(ByVal HorNr As Short, ByVal AziRad As Single) As Single
        'Interpolates the elevation of the horizon, for a given azimuth
        Dim x1, x2, y1, y2, AZI As Single
        ' Straight line through entries HorNr−2 and HorNr−1, evaluated at AziRad; past the last
        ' entry the last segment is extended. HorNr of 0 or 1 yields 0.
        If HorNr > 1 Then
            y1 = HHor(HorNr - 2)
            x1 = AzHor(HorNr - 2)
            y2 = HHor(HorNr - 1)
            x2 = AzHor(HorNr - 1)
            AZI = y1 + (((y2 - y1) / (x2 - x1)) * (AziRad - x1))
        Else
            AZI = 0
        End If
        Interpolate_Hor = AZI
    End Function


    Function RdZZ_numint() As Single

        'Numerical integration routine, according Press, Flannery, Teukolsky, Vetterling

        'Numerical integration seems to work better for flatter surfaces
        'than the analytic solution

        Dim i As Short

        ' Romberg integration of ZZ over −π..π; the first estimate uses ZZ(π) alone over one panel
        ' of width 2π.
        ReDim Old(98)
        ReDim Neu(98)
        Rep = 0
        Nspaces = 1
        Spacing = PI + PI
        Sum = ZZ(PI)
        Old(0) = Spacing * Sum

        ' Each pass doubles the panels through Trapezoid, extrapolates a new row through
        ' Interpolate, and copies that row to Old for the next pass.
        Do
            Rep = Rep + 1
            Trapezoid()
            Interpolate()
            For i = 0 To Rep
                Old(i) = Neu(i)
            Next

        Loop Until (System.Math.Abs(Neu(Rep - 1) - Neu(Rep)) <= 0.0000063 And Rep > 5) Or Rep >= 99

        ' The loop ends when the two highest-order estimates differ by at most 6.3e-6 after more
        ' than five passes, or after 99 passes; dividing by 2π turns the integral into a mean over
        ' the circle.
        RdZZ_numint = Neu(Rep) / (PI + PI)

        Erase Neu
        Erase Old

    End Function

    Private Sub Trapezoid()
        'Source: Press, Flannery, Teukolsky, Vetterling

        Dim j As Short

        Try
            ' Adds ZZ at the midpoint of every current panel to Sum, then halves Spacing, so
            ' Spacing·Sum is the trapezoid value on twice as many panels. Pass one (Nspaces 1,
            ' Spacing 2π) adds ZZ(0); pass two adds ZZ(−π/2) and ZZ(π/2).
            For j = 1 To Nspaces
                Sum = Sum + ZZ((j - 0.5) * Spacing - PI)
            Next

            Spacing = 0.5 * Spacing
            Neu(0) = Spacing * Sum
            Nspaces = 2 * Nspaces

        Catch dumm As Exception
            Dim tmp As String = dumm.Message

            Throw New System.Exception(tmp + " (Trapezoid)")
        End Try

    End Sub

    Private Function ZZ(ByVal A As Single) As Double

        'Integrand for the numerical integration
        Try
            Dim A0 As Single
            ' A0 is the cosine of the angle between azimuth A and flazi; magnitudes under 1e-4 are
            ' set to 0, which drops the tilt term for near-perpendicular directions.
            A0 = System.Math.Cos(A - flazi)
            If System.Math.Abs(A0) < 0.0001 Then A0 = 0
            Dim AHor As Double
            ' The effective elevation is the larger of the horizon at A and the AtanS value for
            ' the tilt; with sinflneig = 0 and cosflneig = 1 the integrand reduces to cos² of that
            ' elevation.
            AHor = System.Math.Max(Hor_To_Azi(A), mnd_math.AtanS(cosflneig, -sinflneig * A0))
            ZZ = cosflneig * System.Math.Pow(System.Math.Cos(AHor), 2) - sinflneig * (AHor + 0.5 * System.Math.Sin(2 * AHor)) * A0

        Catch dumm As Exception
            Dim tmp As String = dumm.Message

            Throw New System.Exception(tmp + " (ZZ)")

        End Try

    End Function

    ''' <summary>
    ''' Derives a 360-degree horizon from the terrain tile around latitude/longitude by ray casting,
    ''' smooths it, writes it as a .hor file and loads it through HoriChoose; when the tile file is
    ''' absent it calls get_xml_online_file instead.
    ''' </summary>
    Sub calc_horizonline()
        Dim rauhi, elem As Single
        Dim dx, k As Short
        Dim Auxlon As Single
        Dim lonstr As String
        Dim Auxlat As Single
        Dim latstr, sunshiade As String
        Dim rauhi0, neigung As Single
        Dim hili, tmp, i, j As Short
        Dim rlon, rlat As Single
        Dim emin, nmin As Short
        Dim hhmax, hhmin As Single
        Dim koho(360) As Integer
        Dim kodist(360) As Integer
        Dim imin, n, imax As Short
        Dim highestaltitude As Single
        Dim emax, nmax, nl, nb As Short
        Dim bb() As Short
        Dim zf0() As Integer
        Dim Toosp As Short
        Dim elev(,) As Object

        Try
            maxelmax = 0
            sunshiade = ""

            'name of the dtm3 file (2 x 2 degrees)
            Auxlat = 2 * Int((latitude + 0.5) / 2) - 1
            ' Auxlat, set just above, is 2·Int((latitude + 0.5) / 2) − 1 and is always odd:
            ' latitude 46.7 gives 45, 47.6 gives 47. A one-digit value gets a leading zero, so 5
            ' becomes "05"; Auxlon is built the same way.
            latstr = CStr(CInt(Auxlat))
            If Len(latstr) = 1 Then latstr = "0" + latstr
            Auxlon = 2 * Int((longitude + 0.5) / 2) - 1
            lonstr = CStr(CInt(Auxlon))
            If Len(lonstr) = 1 Then lonstr = "0" + lonstr

            sunshiade = "dtm3_" + latstr + "_" + lonstr

            'number of values in a row of the dtm3 file
            hili = CShort(Fix(3601 * System.Math.Cos(((Auxlat + 1)) / 57.296)))

            ' hili is 3601·cos(Auxlat + 1 degrees) truncated, with 57.296 converting degrees to
            ' radians; for Auxlat 45, cos 46° ≈ 0.695 gives 2501. It sets the row length and the
            ' record length of hili·2 bytes read into the Short array bb.
            ReDim bb(hili)

            ' test if the dtm3 file exists
            If Not System.IO.File.Exists(datadir + sunshiade + ".rdm") Then

                ' the dtm3 file does not exist: get the horizon online
                get_xml_online_file()
                ' "yes" means get_xml_online_file has already written and loaded a horizon.
                If coverage_yn = "yes" Then Exit Sub

            Else


                If sunshiade <> "" Then
                    rlon = longitude
                    rlat = latitude
                    highestaltitude = altitude
                    ' The window reaches dx = 300 cells each way from the site cell; k = dx is the
                    ' site's index in the window as long as no edge clamping occurred.
                    dx = 300
                    k = dx
                    rauhi0 = 0.017453292
                    'Calculate the extension of the file around the starpoint
                    emin = CShort(Int((rlon - Auxlon) * (hili / 3)) - dx)
                    emax = CShort(Int((rlon - Auxlon) * (hili / 3)) + dx)
                    nmin = CShort(Int((rlat - Auxlat) * 1200.3) - dx)
                    nmax = CShort(Int((rlat - Auxlat) * 1200.3) + dx)
                    If emin < 0 Then emin = 0
                    If nmin < 0 Then nmin = 0
                    If emax >= hili Then emax = hili
                    If nmax >= 3600 Then emax = 3600

                    ' elev is declared As Object, so every arithmetic use below works on boxed
                    ' Short values through late binding.
                    ReDim elev(emax - emin - 1, nmax - nmin - 1)

                    Try

                        'Open File
                        tmp = FreeFile()
                        FileOpen(tmp, datadir + sunshiade + ".rdm", OpenMode.Random, OpenAccess.Read, , hili * 2)

                        n = -1
                        ' FileGet record numbers start at 1, so row i is record i + 1; row 0 reads
                        ' record 1 and rows from 3600 on read record 3600.
                        For i = nmin To nmax - 1

                            If i > 0 Then
                                FileGet(tmp, bb, i + 1, False, False)
                            Else
                                FileGet(tmp, bb, 1, False, False)
                            End If
                            If i >= 3600 Then FileGet(tmp, bb, 3600, False, False)

                            Toosp = nmax - nmin - (i - nmin) - 1

                            For j = emin To emax - 1

                                If j < hili Then
                                    elev(j - emin, i - nmin) = bb(j)
                                Else
                                    elev(j - emin, Toosp) = bb(hili - 2)
                                End If

                            Next
                        Next
                        FileClose(tmp)

                    Catch dumm As Exception
                        Dim tmp1 As String = dumm.Message
                        FileClose(tmp)
                        Throw New System.Exception(tmp1)
                    End Try

                    'Remove single spikes (> 300 m) in the elevation data
                    For i = nmin + 1 To nmax - 2

                        ' A cell more than 300 above both horizontal neighbours is replaced by
                        ' their mean; the vertical pass below then runs on the already corrected
                        ' grid. Edge rows and columns are not changed.
                        For j = emin + 1 To emax - 2

                            If elev(j - emin, i - nmin) - elev(j - emin - 1, i - nmin) > 300 And elev(j - emin, i - nmin) - elev(j - emin + 1, i - nmin) > 300 Then
                                elev(j - emin, i - nmin) = 0.5 * (elev(j - emin - 1, i - nmin) + elev(j - emin + 1, i - nmin))
                            End If
                        Next
                    Next
                    For j = emin + 1 To emax - 2

                        For i = nmin + 1 To nmax - 2
                            If elev(j - emin, i - nmin) - elev(j - emin, i - nmin - 1) > 300 And elev(j - emin, i - nmin) - elev(j - emin, i - nmin + 1) > 300 Then
                                elev(j - emin, i - nmin) = 0.5 * (elev(j - emin, i - nmin - 1) + elev(j - emin, i - nmin + 1))
                            End If
                        Next
                    Next
                    ' The site height is the window's centre cell, raised to the given altitude
                    ' when that is higher, so the horizon is seen from the higher of the two.
                    highestaltitude = elev(k, k)

                    'The site is not lower than the given altitude
                    If altitude > highestaltitude Then highestaltitude = altitude


                    imax = 360
                    hhmin = 0
                    hhmax = 0
                    For j = 0 To CShort(imax - 1)

                        ' Ray j points j degrees round (rauhi0 is one degree in radians) and steps
                        ' i = 1..k−1 cells from the centre, offset by (i·sin, i·cos) rounded; j =
                        ' 90 moves along the first elev index, j = 0 along the second.
                        rauhi = CSng(j * rauhi0)
                        hhmin = 0
                        imin = 0
                        hhmax = 0
                        For i = 1 To k - 1
                            nl = CShort(System.Math.Round(i * System.Math.Sin(rauhi) + k))
                            nb = CShort(System.Math.Round(i * System.Math.Cos(rauhi) + k))
                            ' elem is the horizontal distance at 92.6 per cell step, and the
                            ' elevation angle in degrees is atan(height difference / elem) /
                            ' rauhi0. Example: 5 steps at j = 0 give elem 463, and terrain 100
                            ' above the site gives about 12.2 degrees.
                            elem = CSng(92.6 * System.Math.Sqrt((nl - 300) ^ 2 + (nb - 300) ^ 2))
                            ' Indices past the window's upper end use its last row or column
                            ' instead.
                            If (nl <= emax - emin - 1) Then
                                If (nb <= nmax - nmin - 1) Then
                                    neigung = System.Math.Atan((elev(nl, nb) - highestaltitude) / elem) / rauhi0
                                Else
                                    neigung = System.Math.Atan((elev(nl, nmax - nmin - 1) - highestaltitude) / elem) / rauhi0
                                End If
                            Else
                                If (nb <= nmax - nmin - 1) Then
                                    neigung = System.Math.Atan((elev(emax - emin - 1, nb) - highestaltitude) / elem) / rauhi0
                                Else
                                    neigung = System.Math.Atan((elev(emax - emin - 1, nmax - nmin - 1) - highestaltitude) / elem) / rauhi0
                                End If
                            End If
                            ' Only the steepest angle is kept, starting from 0, so a ray that
                            ' never rises above the site gives 0 with imin 0; imin records the
                            ' step of the maximum.
                            If neigung > hhmin Then
                                hhmin = neigung
                                imin = i
                            End If
                        Next

                        ' koho(j) is rounded to whole degrees; kodist(j) keeps the step of the
                        ' maximum, which sets the smoothing width below.
                        koho(j) = System.Math.Round(hhmin)
                        kodist(j) = imin
                    Next j
                    ReDim zf0(360)
                    ' zf0 starts as a copy of koho. The filters below change zf0, and the loop
                    ' after them copies the result back to koho. The running means further down
                    ' read koho, so they do not see values they have already smoothed.
                    Array.Copy(koho, zf0, koho.Length)
                    ' Spike filters for runs of one to five neighbouring values, applied wider and
                    ' then narrower again. A run standing more than 2 to 6 degrees above both
                    ' sides is set to the mean of the value before it and one after it. zf0 is
                    ' Integer, so halves round to even: for 3, 10, 11, 4 the width-two filter sets
                    ' both 10 and 11 to 4.
                    For j = 1 To imax - 2
                        If (zf0(j) - zf0(j - 1) > 2) And (zf0(j) - zf0(j + 1) > 2) Then
                            zf0(j) = 0.5 * (zf0(j - 1) + zf0(j + 1))
                        End If
                    Next

                    For j = 1 To imax - 3
                        If (zf0(j) - zf0(j - 1) > 3) And (zf0(j + 1) - zf0(j - 1) > 3) And (zf0(j) - zf0(j + 2) > 3) And (zf0(j + 1) - zf0(j + 2) > 3) Then
                            zf0(j) = 0.5 * (zf0(j - 1) + zf0(j + 2))
                            zf0(j + 1) = zf0(j)
                            ' Moves j past the second value of the run just replaced so it is not
                            ' tested again as a new spike.
                            j = j + 1
                        End If
                    Next
                    For j = 1 To imax - 4
                        If (zf0(j) - zf0(j - 1) > 4) And (zf0(j + 1) - zf0(j - 1) > 4) And (zf0(j + 1) - zf0(j + 3) > 4) And (zf0(j + 2) - zf0(j + 3) > 4) Then
                            zf0(j) = 0.5 * (zf0(j - 1) + zf0(j + 2))
                            zf0(j + 1) = zf0(j)
                            zf0(j + 2) = zf0(j)
                            j = j + 2
                        End If
                    Next
                    For j = 1 To imax - 4
                        If (zf0(j) - zf0(j - 1) > 5) And (zf0(j + 1) - zf0(j - 1) > 5) And (zf0(j + 2) - zf0(j + 4) > 5) And (zf0(j + 3) - zf0(j + 4) > 5) Then
                            zf0(j) = 0.5 * (zf0(j - 1) + zf0(j + 2))
                            zf0(j + 1) = zf0(j)
                            zf0(j + 2) = zf0(j)
                            zf0(j + 3) = zf0(j)
                            j = j + 3
                        End If
                    Next
                    For j = 1 To imax - 5
                        If (zf0(j) - zf0(j - 1) > 6) And (zf0(j + 1) - zf0(j - 1) > 6) And (zf0(j + 2) - zf0(j - 1) > 6) And (zf0(j + 2) - zf0(j + 5) > 6) And (zf0(j + 3) - zf0(j + 5) > 6) And (zf0(j + 4) - zf0(j + 5) > 6) Then
                            zf0(j) = 0.5 * (zf0(j - 1) + zf0(j + 2))
                            zf0(j + 1) = zf0(j)
                            zf0(j + 2) = zf0(j)
                            zf0(j + 3) = zf0(j)
                            zf0(j + 4) = zf0(j)
                            j = j + 4
                        End If
                    Next
                    For j = 1 To imax - 4
                        If (zf0(j) - zf0(j - 1) > 5) And (zf0(j + 1) - zf0(j - 1) > 5) And (zf0(j + 2) - zf0(j + 4) > 5) And (zf0(j + 3) - zf0(j + 4) > 5) Then
                            zf0(j) = 0.5 * (zf0(j - 1) + zf0(j + 2))
                            zf0(j + 1) = zf0(j)
                            zf0(j + 2) = zf0(j)
                            zf0(j + 3) = zf0(j)
                            j = j + 3
                        End If
                    Next
                    For j = 1 To imax - 4
                        If (zf0(j) - zf0(j - 1) > 4) And (zf0(j + 1) - zf0(j - 1) > 4) And (zf0(j + 1) - zf0(j + 3) > 4) And (zf0(j + 2) - zf0(j + 3) > 4) Then
                            zf0(j) = 0.5 * (zf0(j - 1) + zf0(j + 2))
                            zf0(j + 1) = zf0(j)
                            zf0(j + 2) = zf0(j)
                            j = j + 2
                        End If
                    Next
                    For j = 1 To imax - 3
                        If (zf0(j) - zf0(j - 1) > 3) And (zf0(j + 1) - zf0(j - 1) > 3) And (zf0(j) - zf0(j + 2) > 3) And (zf0(j + 1) - zf0(j + 2) > 3) Then
                            zf0(j) = 0.5 * (zf0(j - 1) + zf0(j + 2))
                            zf0(j + 1) = zf0(j)
                            j = j + 1
                        End If
                    Next

                    For j = 1 To imax - 2
                        If (zf0(j) - zf0(j - 1) > 2) And (zf0(j) - zf0(j + 1) > 2) Then
                            zf0(j) = 0.5 * (zf0(j - 1) + zf0(j + 1))
                        End If
                    Next
                    For j = 0 To imax - 1
                        koho(j) = zf0(j)

                    Next

                    ' Running mean whose width follows kodist: step 1 uses 11 values, 2 uses 9,
                    ' 3–4 use 7, 5–8 use 5 and 9–12 use 3, so nearer obstacles are smoothed over
                    ' more azimuths; steps of 0 or above 12 leave the value unchanged. For j up to
                    ' 5 and from 354 on, a 3-value mean is used when kodist is below 9; j = 0 and
                    ' 359 never change.
                    For j = 1 To imax - 2
                        If j > 5 And j < imax - 6 Then

                            If kodist(j) = 1 Then
                                zf0(j) = (koho(j - 5) + koho(j - 4) + koho(j - 3) + koho(j - 2) + koho(j - 1) + koho(j) + koho(j + 1) + koho(j + 2) + koho(j + 3) + koho(j + 4) + koho(j + 5)) / 11
                            End If
                            If (kodist(j) > 1) And (kodist(j) <= 2) Then
                                zf0(j) = (koho(j - 4) + koho(j - 3) + koho(j - 2) + koho(j - 1) + koho(j) + koho(j + 1) + koho(j + 2) + koho(j + 3) + koho(j + 4)) / 9
                            End If
                            If (kodist(j) <= 4) And (kodist(j) > 2) Then
                                zf0(j) = (koho(j - 3) + koho(j - 2) + koho(j - 1) + koho(j) + koho(j + 1) + koho(j + 2) + koho(j + 3)) / 7
                            End If
                            If (kodist(j) <= 8) And (kodist(j) > 4) Then
                                zf0(j) = (koho(j - 2) + koho(j - 1) + koho(j) + koho(j + 1) + koho(j + 2)) / 5
                            End If
                            If (kodist(j) <= 12) And (kodist(j) > 8) Then
                                zf0(j) = (koho(j - 1) + koho(j) + koho(j + 1)) / 3

                            End If
                        Else
                            If kodist(j) < 9 Then
                                zf0(j) = (koho(j - 1) + koho(j) + koho(j + 1)) / 3

                            End If
                        End If


                    Next
                    ' maxelmax ends as the largest smoothed elevation, starting from 0.
                    For j = 0 To imax - 1
                        koho(j) = zf0(j)
                        If koho(j) > maxelmax Then maxelmax = koho(j)
                    Next
                    Erase zf0


                    ' Above 2 degrees the profile is written; otherwise a flat 0-degree horizon
                    ' every 60 degrees is written, so HoriChoose is given a file in both branches.
                    If maxelmax > 2 Then


                        Try
                            tmp = FreeFile()
                            FileOpen(tmp, outputdir + "dtmh_" + Format(latitude, "0.000") + "_" + Format(longitude, "0.000") + ".hor", OpenMode.Output)
                            ' Index j is written as azimuth j − 180. A point equal to both
                            ' neighbours is left out, since linear interpolation restores it; the
                            ' first and last are always written, and +180 repeats koho(0) to close
                            ' the circle.
                            For j = 0 To 359
                                If (j > 0) And (j < 359) Then
                                    If Not ((koho(j - 1) = koho(j)) And (koho(j) = koho(j + 1))) Then
                                        PrintLine(tmp, (j - 180), (koho(j)))
                                    End If
                                Else
                                    PrintLine(tmp, (j - 180), (koho(j)))
                                End If

                            Next
                            PrintLine(tmp, " 180", (koho(0)))
                            FileClose(tmp)

                        Catch dumm As Exception
                            Dim tmp1 As String = dumm.Message
                            FileClose(tmp)
                            Throw New System.Exception(tmp1)
                        End Try
                        HoriChoose(outputdir + "dtmh_" + Format(latitude, "0.000") + "_" + Format(longitude, "0.000") + ".hor")

                    Else


                        Try
                            tmp = FreeFile()
                            FileOpen(tmp, outputdir + "dtmh_" + Format(latitude, "0.000") + "_" + Format(longitude, "0.000") + ".hor", OpenMode.Output)
                            For j = 0 To 5
                                PrintLine(tmp, (j * 60 - 180), ("0"))
                            Next
                            PrintLine(tmp, " 180", ("0"))
                            FileClose(tmp)

                        Catch dumm As Exception
                            Dim tmp1 As String = dumm.Message
                            FileClose(tmp)
                            Throw New System.Exception(tmp1)
                        End Try
                        HoriChoose(outputdir + "dtmh_" + Format(latitude, "0.000") + "_" + Format(longitude, "0.000") + ".hor")


                    End If

                End If
            End If

        Catch ex As Exception

            Throw New System.Exception(ex.Message)

        End Try

    End Sub

    ''' <summary>
    ''' Returns a mean terrain height around the given point: a regional 2 km lookup inside a fixed
    ''' latitude/longitude box, otherwise a 3 x 3 SRTM average or single lookup when the tile file
    ''' is absent, or a 21 x 21 mean from the local tile.
    ''' </summary>
    Public Function get_mean_2km_altitude(ByVal latitude As Single, ByVal longitude As Single, ByVal mon As String) As Single

        Dim Auxlat As Single
        Dim Auxlon As Single
        Dim C2 As String
        Dim latstr, lonstr As String
        Dim hili, tmp, i, j, dx, k, n, t5 As Short
        Dim rlon, rlat, highest, highestaltitude, Sum As Single
        Dim emin, emax, nmin, nmax, Toosp As Short
        Dim bb() As Short
        Dim elev(,) As Object

        Try

            maxelmax = 0


            C2 = ""

            Auxlat = 2 * Int((latitude + 0.5) / 2) - 1
            latstr = CStr(CInt(Auxlat))
            If Len(latstr) = 1 Then latstr = "0" + latstr
            Auxlon = 2 * Int((longitude + 0.5) / 2) - 1
            lonstr = CStr(CInt(Auxlon))
            If Len(lonstr) = 1 Then lonstr = "0" + lonstr

            C2 = "dtm3_" + latstr + "_" + lonstr

            hili = CShort(Fix(3601 * System.Math.Cos(((Auxlat + 1)) / 57.296)))

            ReDim bb(hili)

            ' Values of −300 or lower count as no data here and below; a valid regional value
            ' leaves through Exit Try as the result.
            If latitude > 33 And latitude < 60.35 And longitude > -11 And longitude < 28 Then
                t5 = CShort(Turbidity.Get_Altitude_europe_2km(latitude, longitude))
                get_mean_2km_altitude = t5

                If t5 > -300 Then Exit Try


            End If

            If Not System.IO.File.Exists(datadir + C2 + ".rdm") Then

                ' the dtm3 file does not exist
                ' use the mean altitude of the srtm data around the point
                Sum = 0
                ' SRTM average of the point and its eight neighbours 0.005 degrees away; only the
                ' centre value is checked against −300. Example: nine values summing to 4500 give
                ' 500.
                Sum = Turbidity.Get_altitude_srtm(latitude, longitude)
                If Sum > -300 Then
                    Sum = Sum + Turbidity.Get_altitude_srtm(latitude, longitude - 0.005)
                    Sum = Sum + Turbidity.Get_altitude_srtm(latitude, longitude + 0.005)
                    Sum = Sum + Turbidity.Get_altitude_srtm(latitude - 0.005, longitude - 0.005)
                    Sum = Sum + Turbidity.Get_altitude_srtm(latitude - 0.005, longitude + 0)
                    Sum = Sum + Turbidity.Get_altitude_srtm(latitude - 0.005, longitude + 0.005)
                    Sum = Sum + Turbidity.Get_altitude_srtm(latitude + 0.005, longitude - 0.005)
                    Sum = Sum + Turbidity.Get_altitude_srtm(latitude + 0.005, longitude + 0)
                    Sum = Sum + Turbidity.Get_altitude_srtm(latitude + 0.005, longitude + 0.005)

                    t5 = CShort(Sum / 9)
                    get_mean_2km_altitude = t5
                    Exit Try

                Else
                    ' When the centre SRTM value is missing, a single Get_Altitude value is
                    ' returned.
                    t5 = CShort(Turbidity.Get_Altitude(latitude, longitude))
                    get_mean_2km_altitude = t5
                    Exit Try

                End If

            Else


                If C2 <> "" Then
                    rlon = longitude
                    rlat = latitude
                    ' Window, reading and spike removal follow calc_horizonline, with k = dx as
                    ' the site cell; the result is the mean of the 441 cells centred on elev(k,
                    ' k).
                    highest = altitude
                    dx = 300
                    k = dx
                    'Calculate the extension of the file around the starpoint
                    emin = CShort(Int((rlon - Auxlon) * (hili / 3)) - dx)
                    emax = CShort(Int((rlon - Auxlon) * (hili / 3)) + dx)
                    nmin = CShort(Int((rlat - Auxlat) * 1200.3) - dx)
                    nmax = CShort(Int((rlat - Auxlat) * 1200.3) + dx)
                    If emin < 0 Then emin = 0
                    If nmin < 0 Then nmin = 0
                    If emax >= hili Then emax = hili
                    If nmax >= 3600 Then emax = 3600

                    ReDim elev(emax - emin - 1, nmax - nmin - 1)

                    Try

                        'Open File
                        tmp = FreeFile()
                        FileOpen(tmp, datadir + C2 + ".rdm", OpenMode.Random, OpenAccess.Read, , hili * 2)

                        n = -1
                        For i = nmin To nmax - 1

                            If i > 0 Then
                                FileGet(tmp, bb, i + 1, False, False)
                            Else
                                FileGet(tmp, bb, 1, False, False)
                            End If
                            If i >= 3600 Then FileGet(tmp, bb, 3600, False, False)

                            Toosp = nmax - nmin - (i - nmin) - 1

                            For j = emin To emax - 1

                                If j < hili Then
                                    elev(j - emin, i - nmin) = bb(j)
                                Else
                                    elev(j - emin, Toosp) = bb(hili - 2)
                                End If

                            Next
                        Next
                        FileClose(tmp)

                    Catch dumm As Exception
                        Dim tmp1 As String = dumm.Message
                        FileClose(tmp)
                        Throw New System.Exception(tmp1)
                    End Try

                    'Remove single spikes (> 300 m) in the elevation data
                    For i = nmin + 1 To nmax - 2

                        For j = emin + 1 To emax - 2
                            If elev(j - emin, i - nmin) - elev(j - emin - 1, i - nmin) > 300 And elev(j - emin, i - nmin) - elev(j - emin + 1, i - nmin) > 300 Then
                                elev(j - emin, i - nmin) = 0.5 * (elev(j - emin - 1, i - nmin) + elev(j - emin + 1, i - nmin))
                            End If
                        Next
                    Next
                    For j = emin + 1 To emax - 2

                        For i = nmin + 1 To nmax - 2
                            If elev(j - emin, i - nmin) - elev(j - emin, i - nmin - 1) > 300 And elev(j - emin, i - nmin) - elev(j - emin, i - nmin + 1) > 300 Then
                                elev(j - emin, i - nmin) = 0.5 * (elev(j - emin, i - nmin - 1) + elev(j - emin, i - nmin + 1))
                            End If
                        Next
                    Next

                    'mean of the 21 x 21 values around the point
                    highestaltitude = 0
                    For j = -1 * 10 To 10
                        For i = -1 * 10 To 10
                            highestaltitude = highestaltitude + elev(k + j, k + i)
                        Next
                    Next

                    get_mean_2km_altitude = highestaltitude / 441

                End If
            End If

        Catch ex As Exception
            Dim tmp2 As String = ex.Message
            ' The function value is set to −999 but the exception is rethrown, so callers receive
            ' the exception rather than that value.
            get_mean_2km_altitude = -999
            Throw New System.Exception(tmp2)

        End Try
    End Function

    Function CrossHori(ByVal MidHr As Single, ByVal jouranee As Short) As Integer

        ' Fills CrossHr with the start of the hour (MidHr - 0.5), the rise and set times
        ' of the sun (SAU) within the hour and the end of the hour (MidHr + 0.5)
        ' Returns the index of the last entry (0 if there is no rise or set time)
        Dim Hr1 As Single
        Dim Hr2 As Single
        Dim C1 As Short
        Dim i1 As Short

        Hr1 = MidHr - 0.5
        Hr2 = MidHr + 0.5
        C1 = 0
        CrossHr(0) = Hr1
        ' Times are taken in SAU's stored order, so CrossHr is ascending only if SAU is. Example:
        ' MidHr 7.5 with one crossing at 7.2 gives 7, 7.2, 8 and returns 2; with no time inside
        ' the hour it returns 1 for 7, 8.
        If AnzSAu(jouranee) > 0 Then
            For i1 = 0 To AnzSAu(jouranee) - 1
                If (SAU(i1, jouranee) > Hr1) And (SAU(i1, jouranee) < Hr2) Then
                    C1 = C1 + 1
                    CrossHr(C1) = SAU(i1, jouranee)
                End If
            Next i1
            C1 = C1 + 1
            CrossHr(C1) = Hr2
        Else
            CrossHori = 0
            Exit Function
        End If
        CrossHori = C1

    End Function


    ''' <summary>
    ''' Counts the SAU times that heur has passed and uses the parity: an even count gives 0
    ''' (below), an odd count −1 (True). For 6.1 and 18.3, heur 12 passes one and gives −1, heur 20
    ''' passes both and gives 0, heur 5 passes none and gives 0, so the rule treats each day as
    ''' starting below the horizon.
    ''' </summary>
    Public Function SunAbove(ByVal heur, ByVal jour) As Integer
        Dim i As Short
        'determine if the sun is above the horizon at the given hour
        If AnzSAu(jour) = 0 Then
            SunAbove = 0                'no sun above
            Exit Function
        End If

        i = 0
        While heur > SAU(i, jour) And i <= AnzSAu(jour) - 1
            i = i + 1
        End While

        i = i + 1

        If i Mod 2 Then SunAbove = 0 Else SunAbove = -1
    End Function
    Function SunShine(ByVal MidStd, ByVal tagja) As Single
        'returns the time of the day with sun over the horizon between MidStd-0.5 and MidStd+0.5
        'tagja denotes the year-day for which the computation should be performed
        Dim Maxi As Single
        Dim Sunflag As Short
        Dim HHAu As Single
        Dim i1 As Short
        Dim Compt As Short

        ' CrossHori's count picks the case: 0 means the day has no crossings, 1 means none inside
        ' the hour so the state at MidStd gives 0 or 1, and otherwise each sub-interval counts in
        ' full when the sun is above at its midpoint. Example: 7, 7.2, 8 gives 0.2 below and 0.8
        ' above, so 0.8; sums above 1 are capped at 1.
        Maxi = 0
        Sunflag = CrossHori(MidStd, tagja)
        Select Case (Sunflag)
            Case 0
                SunShine = 0
            Case 1
                If SunAbove(MidStd, tagja) Then SunShine = 1 Else SunShine = 0
            Case Else
                For i1 = 1 To Sunflag
                    HHAu = CrossHr(i1) - CrossHr(i1 - 1)
                    Compt = SunAbove(CrossHr(i1 - 1) + HHAu / 2, tagja)

                    If Compt Then
                        Maxi = Maxi + HHAu
                    End If
                Next i1
                If Maxi > 1.0 Then Maxi = 1
                SunShine = Maxi
        End Select

    End Function


    ''' <summary>
    ''' Requests the site's horizon as XML from an online service and, when the reply reports
    ''' coverage, writes it to the same .hor file name calc_horizonline uses and loads it through
    ''' HoriChoose.
    ''' </summary>
    Sub get_xml_online_file()

        Dim azi(360), elev(360) As Short
        Dim anz_sh As Short
        Dim uripath As String

        Dim C1, j, m As Short
        Dim aux As String
        Dim xmlFile As XmlTextReader

        aux = mnd_math.KoTrm(latitude, 3) + "," + mnd_math.KoTrm(longitude, 3)

        uripath = "http://horizon.example/mn_horizon/mn_horizon.aspx?latlon=" + aux + "&altitude=" + Format(altitude, "0")

        ' Starting from "no" means a reply without a coverage element writes no file and leaves
        ' the current horizon as it is.
        coverage_yn = "no"
        xmlFile = New XmlTextReader(uripath)
        Try
        xmlFile.WhitespaceHandling = WhitespaceHandling.Significant
        xmlFile.XmlResolver = Nothing

        ' Azimuth and elevation values are collected in document order into separate arrays of at
        ' most 361 each and paired by position; j and m start at 0, and anz_sh counts the
        ' elevation values. Finally closes the reader even when reading fails.
        While xmlFile.Read()
            If xmlFile.Name = "coverage" Then
                coverage_yn = xmlFile.ReadString
            End If

            If xmlFile.Name = "value_azimuth" Then

                If j <= UBound(azi) Then
                    azi(j) = Val(xmlFile.ReadString)
                    j = j + 1
                End If

            End If
            If xmlFile.Name = "value_elevation" Then

                If m <= UBound(elev) Then
                    elev(m) = Val(xmlFile.ReadString)
                    m = m + 1
                End If

            End If

        End While
        anz_sh = m
        Finally
            xmlFile.Close()
        End Try


        ' With more than three points each pair is written as read, and a +180 point with the
        ' first elevation closes the circle if the last azimuth is below 180; after the For loop m
        ' equals anz_sh, so azi(m − 1) is the last azimuth written.
        If anz_sh > 3 And coverage_yn = "yes" Then

            Try
                C1 = FreeFile()
                FileOpen(C1, outputdir + "dtmh_" + Format(latitude, "0.000") + "_" + Format(longitude, "0.000") + ".hor", OpenMode.Output)
                For m = 0 To anz_sh - 1


                    PrintLine(C1, (azi(m)), (elev(m)))

                Next
                If azi(m - 1) < 180 Then
                    PrintLine(C1, " 180", (elev(0)))
                End If
                FileClose(C1)

                HoriChoose(outputdir + "dtmh_" + Format(latitude, "0.000") + "_" + Format(longitude, "0.000") + ".hor")

            Catch dumm As Exception
                Dim tmp As String = dumm.Message
                FileClose(C1)
                Throw New System.Exception(tmp)
            End Try


        End If

        ' Covered but with three or fewer points, a flat 0-degree horizon every 60 degrees is
        ' written and loaded instead.
        If anz_sh <= 3 And coverage_yn = "yes" Then


            Try
                C1 = FreeFile()

                FileOpen(C1, outputdir + "dtmh_" + Format(latitude, "0.000") + "_" + Format(longitude, "0.000") + ".hor", OpenMode.Output)
                For m = 0 To 5
                    PrintLine(C1, (m * 60 - 180), ("0"))
                Next
                PrintLine(C1, " 180", ("0"))
                FileClose(C1)

            Catch dumm As Exception
                Dim tmp As String = dumm.Message
                FileClose(C1)
                Throw New System.Exception(tmp)
            End Try

            HoriChoose(outputdir + "dtmh_" + Format(latitude, "0.000") + "_" + Format(longitude, "0.000") + ".hor")

        End If
    End Sub

End Module
