''' <summary>
''' Reads terrain height, country codes and a Swiss in-or-out flag from random-access .rdm grid
''' files whose records are rows of two-byte integers, and converts between geographic and planar
''' grid coordinates. It also converts and formats radiation, temperature, wind and pressure values
''' for the unit the caller picks, and holds helpers for humidity, random numbers, the gamma
''' function, angles, time, padding and file-name strings. Shared state runs through module-level
''' values: GeoKoord2 reads latitude and longitude and writes LaKoX and LaKoY, chkoord2 reverses
''' this, and winddir_proportion fills the wind arrays from ff and dd. Across the converters, -999
''' marks a missing value and is passed through unconverted, except by UnitF and UnitkWhd_inv.
''' </summary>
Module mnd_math
    Function AltitudeX(ByVal datadirX As String, ByVal latitude As Single, ByVal longitude As Single) As Short
        ' UPDATE 15.12.2008
        ' This function extracts the topographical altitude from DTM3 model database at the given coordinates (latitude, longitude).
        ' Input parameters: DTM3 database directory (datadirX)! ending with "\"
        '                   Latitude  in (-90 ... 90)(latitue)
        '                   Longitude in (-180 ... 180)(longitude)
        ' Return value: altitude in meters above sea level
        Dim longitudeX As Single
        Dim str_longitude As String
        Dim latitudeX As Single
        Dim str_latitude As String
        Dim str_demfilename As String
        Dim row_number As Short
        Dim ffw As Short
        Dim ffw_srtm As Short
        Dim col_x, row_y As Single
        Dim srtm_x, srtm_y As Short
        Dim requested_nrow() As Short
        ' Holds one row of topo_8d.rdm: a record of 8640 bytes is 4320 two-byte values, read into
        ' indices 0 to 4319.
        Dim requested_row_srtm30(4320) As Short ' 4320 17.09.2013
        '
        ' find out the name of the DEM block to be used
        latitudeX = 2 * Int((latitude + 0.5) / 2) - 1
        str_latitude = CInt(latitudeX)
        ' Only single-digit non-negative values are zero-padded ("5" becomes "05"); a value such
        ' as -1 already has two characters and stays "-1".
        If Len(str_latitude) = 1 Then str_latitude = "0" & str_latitude
        longitudeX = 2 * Int((longitude + 0.5) / 2) - 1
        str_longitude = CInt(longitudeX)
        If Len(str_longitude) = 1 Then str_longitude = "0" & str_longitude
        str_demfilename = "dtm3_" & str_latitude & "_" & str_longitude
        ' 3601 x (1800/pi * dlambda/dphi * (pi/2-phi))
        row_number = Fix(3601.0 * System.Math.Cos((latitudeX + 1) / 57.296))
        ' The row buffer has to be sized before FileGet, because its length decides how many
        ' values are read.
        ReDim requested_nrow(row_number)
        If System.IO.File.Exists(datadirX & str_demfilename & ".rdm") Then

            ' extract the DEM data
            Try
                ffw = FreeFile()
                ' The record length is row_number*2 bytes, so one random-access record is exactly
                ' one grid row of two-byte values.
                FileOpen(ffw, datadirX & str_demfilename & ".rdm", OpenMode.Random, OpenAccess.Read, OpenShare.Default, row_number * 2)
                ' For 7.4/46.3 in block 45/5: col_x = Int(2.4*2501/3) = 2000 and row_y =
                ' Int(1.3*1200.3) = 1560. The row index counts up from the block's southern
                ' origin.
                col_x = Int((longitude - longitudeX) * (row_number / 3))
                row_y = Int((latitude - latitudeX) * 1200.3)
                ' Random-access record numbers start at 1, so the zero-based row row_y is record
                ' row_y+1.
                FileGet(ffw, requested_nrow, row_y + 1)
                AltitudeX = requested_nrow(col_x)
                FileClose(ffw)
            Catch ex As Exception
                ' The file is closed before the rethrow so the FreeFile number is released. Only
                ' the message travels on in the new exception; the original type and stack are
                ' dropped.
                Dim str_error As String = ex.Message
                FileClose(ffw)
                Throw New Exception(str_error)
            End Try
        Else ' dtm3 block not available
            ' With no DTM3 block, Get_altitude_srtm is tried first. A result below -998 is the
            ' -999 no-data mark and triggers the coarser global grid below.
            AltitudeX = Turbidity.Get_altitude_srtm(latitude, longitude)  ' compute value (5 s files required)
            If AltitudeX < -998 Then ' compute value from 30 sec DEM data 17.09.2013
                ' use 30 s DEM
                Try
                    ffw_srtm = FreeFile()
                    ' Each row of topo_8d.rdm holds 4320 values at 12 cells per degree, covering
                    ' 360 degrees of longitude.
                    FileOpen(ffw_srtm, datadirX & "topo_8d.rdm", OpenMode.Random, OpenAccess.Read, OpenShare.Default, 8640)
                    ' Coordinates outside the valid ranges give altitude 0, and the file is still
                    ' closed afterwards.
                    If longitude >= -180 And longitude <= 180 And latitude >= -90 And latitude <= 90 Then
                        ' Columns start at longitude 0 and run east. For longitude -7.4,
                        ' Int(-88.8) = -89, and the wrap below moves it to 4231. Rows count from
                        ' the north pole as record 1; latitude 46.3 gives Int(43.7*12)+1 = 525.
                        srtm_x = Int(longitude * 12) ' longitude
                        srtm_y = Int((90 - latitude) * 12) + 1 ' latitude
                        ' Whatever the comment says, this cap takes effect only for latitudes at
                        ' or below about -89.92, where the row would reach 2160 or 2161. Latitude
                        ' 90 already gives row 1.
                        If srtm_y > 2159 Then srtm_y = 2159 ' for lat = 90
                        If srtm_x < 0 Then srtm_x += 4320
                        If srtm_x > 4319 Then srtm_x -= 4320
                        FileGet(ffw_srtm, requested_row_srtm30, srtm_y)
                        AltitudeX = requested_row_srtm30(srtm_x)
                        ' Negative heights in the grid, such as sea floor, are reported as 0.
                        If AltitudeX < 0 Then AltitudeX = 0
                    Else
                        AltitudeX = 0
                    End If
                    FileClose(ffw_srtm)
                Catch ex As Exception
                    Dim str_error As String = ex.Message
                    FileClose(ffw_srtm)
                    Throw New Exception(str_error)
                End Try
            End If
        End If
    End Function

    ''' <summary>
    ''' Looks up elevation in a half-degree global grid, topo_30.rdm, in the module-level datadir
    ''' rather than a directory parameter. Lat and Lon are untyped, and the Short grid value is
    ''' returned as Single.
    ''' </summary>
    Function AltitudeX_mr(ByVal Lat, ByVal Lon) As Single
        Dim ffw As Short
        ' Extracts the topographical elevation from SRTM 3 Database at the given coordinates (Lat, Lon)
        Dim ext_x As Short
        Dim ext_y As Short
        Dim requested_nrow(719) As Short
        ffw = FreeFile()
        Try
            ' Each record is 2*(180*4) = 1440 bytes, which is 720 two-byte values: one latitude
            ' row at 0.5 degree spacing.
            FileOpen(ffw, datadir & "topo_30.rdm", OpenMode.Random, OpenAccess.Read, OpenShare.Default, 2 * (180 * 4))
            ' Both indices are 1-based and count from -180 and -90. Lon 7.4 gives Int(374.8)+1 =
            ' 375 and Lat 46.3 gives Int(272.6)+1 = 273, so rows run from south to north.
            ext_x = Int((180 + Lon) * 2) + 1
            ext_y = Int((90 + Lat) * 2) + 1
            '--------------------------  space for adjustments on borders ----------------------
            If ext_x < 1 Then ext_x = ext_x + 720
            If ext_x > 720 Then ext_x = ext_x - 720
            '-----------------------------------------------------------------------------------
            If ext_y > 360 Then ext_y = 360
            FileGet(ffw, requested_nrow, ext_y)
            FileClose(ffw)
        Catch ex As Exception
            Dim str_error As String = ex.Message
            FileClose(ffw)
            Throw New Exception(str_error)
        End Try
        ' The array is zero-based, so the 1-based column becomes ext_x-1. The read happens after
        ' the file is closed, because the row is already in memory.
        AltitudeX_mr = requested_nrow(ext_x - 1)
    End Function
    ''' <summary>
    ''' Returns -1 (the VB True value) when X lies in 5.55..11 and Y in 45..&lt;48, and 0 otherwise.
    ''' X and Y are passed ByRef but are not changed.
    ''' </summary>
    Function NearCH(ByRef X As Single, ByRef Y As Single) As Short
        NearCH = -1
        If ((X > 11) Or (X < 5.55) Or (Y < 45) Or (Y >= 48)) Then
            NearCH = 0
        End If
    End Function

    ''' <summary>
    ''' Returns the country code stored in nations_europe.rdm for a point, at 12 cells per degree.
    ''' If the cell is negative, it tries neighbouring cells. It returns -999 for points outside the
    ''' grid and on any file error; the error is swallowed, not rethrown.
    ''' </summary>
    Function nation_europe(ByVal latx As Single, ByVal lonx As Single, ByVal datadirX As String) As Short
        ' selected countries in Europe
        ' + Denmark
        ' + Ireland
        ' + Slovak Republic
        ' + Slovenia
        ' + Norway
        ' + Portugal
        ' + Romania
        ' + Hungary
        ' + Sweden
        ' + Spain
        ' + Czech Republic
        ' + Switzerland
        ' + Turkey
        ' 31.12.2019
        Dim ffw_eu As Short
        Dim no As Short = 1
        Dim requested_nrow(1200) As Short
        Dim yra, xra As Int16
        Try
            ffw_eu = FreeFile()
            FileOpen(ffw_eu, datadirX & "nations_europe.rdm", OpenMode.Random, OpenAccess.Read, OpenShare.Default, 1200 * 2)
            ' Rows are numbered from the north and columns from the west. For lat 46.3: 651 -
            ' Int(223.9) - 1 = 427. For lon 7.4: Int(464.04)+1 = 465.
            yra = (651 - Int(-331.7 + 12 * latx)) - 1
            xra = Int(375.24 + 12 * lonx) + 1
            ' These bounds leave room for the xra±1 and yra±1 neighbour reads below. The file is
            ' closed before the early return so the file number is freed.
            If xra < 1 Or xra > 1198 Or yra < 1 Or yra > 649 Then
                no = -999
                FileClose(ffw_eu)
                Return no
            End If
            FileGet(ffw_eu, requested_nrow, yra)
            no = requested_nrow(xra)
            ' Negative cells, such as sea or no data, are filled from the east neighbour, then the
            ' west, then the same column one record south (yra+1), then one record north (yra-1).
            ' If all of them are negative, the last negative value is returned.
            If no < 0 Then
                no = requested_nrow(xra + 1)
                If no < 0 Then
                    no = requested_nrow(xra - 1)
                    If no < 0 Then
                        FileGet(ffw_eu, requested_nrow, yra + 1)
                        no = requested_nrow(xra)
                        If no < 0 Then
                            FileGet(ffw_eu, requested_nrow, yra - 1)
                            no = requested_nrow(xra)
                        End If
                    End If
                End If
            End If
            FileClose(ffw_eu)
        Catch ex As Exception
            no = -999
            FileClose(ffw_eu)
        End Try
        nation_europe = no
    End Function
    ''' <summary>
    ''' Returns -1 when the 5-unit grid cell at (X, Y) in SRegRast.rdm is non-zero, and 0 when it is
    ''' zero or outside the 480..840 by 75..300 box. On a file error it leaves the initial -1.
    ''' </summary>
    Function InOutCH(ByVal X As Object, ByVal Y As Object, ByVal datadirX As Object) As Integer
        ' determine if the requested location is inside Switzerland
        Dim requested_row(72) As Short
        Dim xra As Short
        Dim yra As Short
        Dim ffw, InCh As Short
        InOutCH = -1 ' not known
        ' The box covers 72 columns (360/5) and 45 rows (225/5), which matches the 72-value row
        ' buffer.
        If (X < 480 Or X >= 840 Or Y < 75 Or Y >= 300) Then
            ' earlier answer, not really known
            InOutCH = 0 ' set to out Switzerland
        Else

            ' must look up data in database
            yra = 45 - Int((Y - 75) / 5) - 1
            ' Rows count down from the northern edge. For X=600, Y=200: yra = 45 - Int(125/5) - 1
            ' = 19 and xra = Int(120/5) = 24. Y=75 maps to row 44 and Y just under 300 maps to row
            ' 0.
            xra = Int((X - 480) / 5)
            ' first check for boundaries
            If (yra >= 0 And yra <= 44) Then
                ' open database file
                ffw = FreeFile()
                Try
                    ' Each record is 2*72 bytes, so one record holds one grid row of 72 two-byte
                    ' values.
                    FileOpen(ffw, datadirX & "SRegRast.rdm", OpenMode.Random, OpenAccess.Read, OpenShare.Default, 2 * 72)
                    FileGet(ffw, requested_row, yra)
                    ' A non-zero cell leaves the result at -1; only a zero cell sets 0.
                    InCh = requested_row(xra)
                    If InCh = 0 Then
                        InOutCH = 0
                    End If
                    FileClose(ffw)
                Catch ex As Exception
                    Dim str_error As String = ex.Message
                    FileClose(ffw)
                    ' The error message is discarded, and leaving here returns the -1 set at the
                    ' start.
                    Exit Function
                End Try
            Else
                ' outside of scope given by database
                InOutCH = 0
            End If
        End If
    End Function

    ''' <summary>
    ''' Projects the module-level latitude and longitude (in degrees) onto planar grid values in
    ''' kilometres, setting LaKoY (north) and LaKoX (east) with a cubic polynomial. chkoord2
    ''' approximately reverses it.
    ''' </summary>
    Friend Sub GeoKoord2()
        Dim l2, legfil As Double
        ' Degrees are turned into arc-seconds, shifted by the projection origin and scaled by
        ' 10000. At the origin itself legfil = l2 = 0, so LaKoY = 200.14707 and LaKoX = 600.07237
        ' after the division by 1000.
        legfil = (latitude * 3600 - 169028.66) / 10000
        l2 = (longitude * 3600 - 26782.5) / 10000
        LaKoY = 200147.07 + 308807.95 * legfil + 3745.25 * System.Math.Pow(l2, 2) + 76.63 * System.Math.Pow(legfil, 2) - 194.56 * System.Math.Pow(l2, 2) * legfil + 119.79 * System.Math.Pow(legfil, 3)
        ' The polynomial gives metres, and dividing by 1000 stores kilometres.
        LaKoY = LaKoY / 1000
        LaKoX = 600072.37 + 211455.93 * l2 - 10938.51 * l2 * legfil - 0.36 * l2 * System.Math.Pow(legfil, 2) - 44.54 * System.Math.Pow(l2, 3)
        LaKoX = LaKoX / 1000
    End Sub
    '------------------------------------------------------------------------
    Public Function UniRax(ByVal X As Single, ByVal stramonindexX As Short) As String
        ' Anything at or below -998 is treated as the -999 missing mark and formatted unchanged.
        If (X > -998) Then
            Select Case stramonindexX
                Case 1
                    ' Index 1 converts through Unitkwhd, so X = 100 gives 2.40. Index 2 and any
                    ' other index only round X to a whole number.
                    UniRax = Format(Unitkwhd(X), "0.00")
                Case 2
                    UniRax = Format(X, "0")
                Case Else
                    UniRax = Format(X, "0")
            End Select
        Else
            UniRax = Format(X, "0")
        End If
    End Function
    ''' <summary>
    ''' Index 1 here gives 1000*0.024*X = 24*X with one decimal, so X = 100 gives 2400.0. Other
    ''' indices keep X with two decimals.
    ''' </summary>
    Public Function UniRax2(ByVal X As Single, ByVal stramonindexX As Short) As String
        If (X > -998) Then
            Select Case stramonindexX
                Case 1
                    UniRax2 = Format(1000 * Unitkwhd(X), "0.0")
                Case 2
                    UniRax2 = Format(X, "0.00")
                Case Else
                    UniRax2 = Format(X, "0.00")
            End Select
        Else
            UniRax2 = Format(X, "0.00")
        End If
    End Function
    ''' <summary>
    ''' Same scheme as UniRax2, but with two decimals for index 1 and three for the rest.
    ''' </summary>
    Public Function UniRax3(ByVal X As Single, ByVal stramonindexX As Short) As String
        If (X > -998) Then
            Select Case stramonindexX
                Case 1
                    UniRax3 = Format(1000 * Unitkwhd(X), "0.00")
                Case 2
                    UniRax3 = Format(X, "0.000")
                Case Else
                    UniRax3 = Format(X, "0.000")
            End Select
        Else
            UniRax3 = Format(X, "0.000")
        End If
    End Function
    ''' <summary>
    ''' Multiplies by 0.024 (24 hours / 1000), so an average of 100 becomes 2.4 per day. Only the
    ''' exact value -999 is passed through; X is untyped.
    ''' </summary>
    Public Function Unitkwhd(ByVal X) As Single
        ' convert sunshine hours
        If X <> -999 Then
            Unitkwhd = 0.024 * X
        Else
            Unitkwhd = X
        End If
    End Function
    ''' <summary>
    ''' Returns a normal deviate with mean 0 and standard deviation 1 from two uniform Rnd draws,
    ''' using the Box-Muller form sqrt(-2 ln f2)*cos(2 pi u2).
    ''' </summary>
    Friend Function Gauss() As Single
        Dim nwh As Short = -1
        Dim f2 As Double
        Dim uw As Double = 0.0
        Dim u2 As Double = 0.0

        f2 = 0.0
        If nwh <> 0 Then
            f2 = Rnd
            u2 = Rnd
            ' Rnd can return 0, and Log(0) is undefined. Clamping f2 to 0.001 also caps the
            ' magnitude at sqrt(-2 ln 0.001), about 3.72.
            If f2 <= 0.0 Then f2 = 0.001
            uw = System.Math.Sqrt(-2.0 * System.Math.Log(f2))
            Gauss = uw * System.Math.Cos(2.0 * System.Math.PI * u2)
            nwh = 0
        Else
            Gauss = uw * System.Math.Sin(2.0 * System.Math.PI * u2)
            nwh = -1
        End If
    End Function
    ''' <summary>
    ''' Returns about 1/Gamma(1+1/X) by linear interpolation in a table at X = 1.0, 1.1, ... 3.9.
    ''' For example, e(10) = 1.128 matches 1/Gamma(1.5) for X = 2. Outside the table it falls back
    ''' to the Stirling-type factor.
    ''' </summary>
    Friend Function gamma_k(ByVal X) As Single
        ' Interpolation der Gammafunktion, aus Stundenwerten für GbK
        Dim r As Short
        Dim e(29) As Single
        Dim g1, g2, ggamma, ww As Single
        e(0) = 1.0
        e(1) = 1.036
        e(2) = 1.063
        e(3) = 1.083
        e(4) = 1.097
        e(5) = 1.108
        e(6) = 1.115
        e(7) = 1.121
        e(8) = 1.124
        e(9) = 1.127
        e(10) = 1.128
        e(11) = 1.129
        e(12) = 1.129
        e(13) = 1.129
        e(14) = 1.128
        e(15) = 1.127
        e(16) = 1.126
        e(17) = 1.125
        e(18) = 1.123
        e(19) = 1.121
        e(20) = 1.12
        e(21) = 1.118
        e(22) = 1.117
        e(23) = 1.115
        e(24) = 1.113
        e(25) = 1.111
        e(26) = 1.11
        e(27) = 1.108
        e(28) = 1.106
        e(29) = 1.105
        r = 1 + Int((X - 1) * 10) - 1
        ww = (X - 1) * 10 - Int((X - 1) * 10)
        r = 1 + Int((X - 1) * 10) - 1
        r = Int((X - 1) * 10)
        ' X below 1 gives r < 0, and X of 3.9 or more gives r > 28, leaving no r+1 entry. Both use
        ' 1/factor(1/X) instead.
        If r < 0 Or r > 28 Then
            ggamma = 1 / factor(1 / X)
        Else
            g1 = e(r)
            g2 = e(r + 1)
            ' Example X = 1.25: (X-1)*10 = 2.5, so r = 2 and ww = 0.5, giving 0.5*1.063 +
            ' 0.5*1.083 = 1.073.
            ggamma = (1 - ww) * g1 + ww * g2
        End If
        gamma_k = ggamma
    End Function
    ''' <summary>
    ''' Stirling-type approximation of Gamma(1+X) = X!, with the correction term 0.9/(12X).
    ''' factor(0.5) is about 0.883 against the exact 0.886.
    ''' </summary>
    Function factor(ByVal X) As Single
        factor = System.Math.Sqrt(2 * System.Math.PI * X) * (X ^ X) * System.Math.Exp(-X + (0.9 / (12 * X)))
    End Function
    ''' <summary>
    ''' Gives the angle of the point (X, Y) over the full circle, in (-pi, pi], with the same
    ''' quadrants as Math.Atan2(Y, X). Example X = -1, Y = -1: atan(1) - pi = -3pi/4. X = Y = 0
    ''' gives 0.
    ''' </summary>
    Function AtanS(ByVal X As Single, ByVal Y As Single) As Single
        If X = 0 Then
            AtanS = (System.Math.Sign(Y) * System.Math.PI / 2) * Ord(Y <> 0)

        ElseIf Y = 0 Then
            AtanS = System.Math.PI * Ord(X < 0)
        Else
            AtanS = System.Math.Atan(Y / X) - System.Math.PI * Ord(X < 0 And Y < 0) + System.Math.PI * Ord(X < 0 And Y > 0)
        End If
    End Function
    ''' <summary>
    ''' Maps a condition to 1 or 0. This is needed because a VB True converts to -1, which would
    ''' flip the signs in AtanS.
    ''' </summary>
    Function Ord(ByVal Bool) As Integer
        If Bool Then
            Ord = 1
        Else
            Ord = 0
        End If

    End Function
    ''' <summary>
    ''' The input is degree.minute notation: 46.30 means 46 deg 30 min, so 0.30/0.6 = 0.5 gives 46.5
    ''' degrees before scaling by DGTORD. Negative inputs keep their sign: -7.30 gives -7.5.
    ''' </summary>
    Function DegToRad(ByVal A As Single) As Single
        ' Convert angle from degree minute to radiant
        DegToRad = DGTORD * ((A - Fix(A)) / 0.6 + Fix(A))
    End Function
    ''' <summary>
    ''' Builds a four-character key from a name. It trims the first 8 characters, removes spaces,
    ''' dots, apostrophes and parentheses, and maps the listed lowercase accented letters to plain
    ''' ones. Example "St. Gallen": "St. Gall", then "StGall", then "StGa".
    ''' </summary>
    Function FileString(ByVal String1 As String) As String
        Dim i As Short
        Dim temp2 As String

        ' The 8-character cut happens before characters are removed, so only that prefix can feed
        ' the four-character result.
        temp2 = Trim(Left(String1, 8))
        i = InStr(temp2, " ")
        While i > 0
            Dim temp3 As String
            temp3 = Left(temp2, i - 1) & Right(temp2, Len(temp2) - i)
            i = InStr(temp3, " ")
            temp2 = temp3
        End While
        i = InStr(temp2, ".")
        While i > 0
            Dim temp3 As String
            temp3 = Left(temp2, i - 1) & Right(temp2, Len(temp2) - i)
            i = InStr(temp3, ".")
            temp2 = temp3
        End While
        ' Chr(39) is the apostrophe.
        i = InStr(temp2, Chr(39))
        While i > 0
            Dim temp3 As String
            temp3 = Left(temp2, i - 1) & Right(temp2, Len(temp2) - i)
            i = InStr(temp3, Chr(39))
            temp2 = temp3
        End While
        i = InStr(temp2, "(")
        While i > 0
            Dim temp3 As String
            temp3 = Left(temp2, i - 1) & Right(temp2, Len(temp2) - i)
            i = InStr(temp3, "(")
            temp2 = temp3
        End While
        i = InStr(temp2, ")")
        While i > 0
            Dim temp3 As String
            temp3 = Left(temp2, i - 1) & Right(temp2, Len(temp2) - i)
            i = InStr(temp3, ")")
            temp2 = temp3
        End While
        i = InStr(temp2, "ä")
        While i > 0
            Dim temp3 As String
            temp3 = Left(temp2, i - 1) & "a" & Right(temp2, Len(temp2) - i)
            i = InStr(temp3, "ä")
            temp2 = temp3
        End While
        i = InStr(temp2, "ö")
        While i > 0
            Dim temp3 As String
            temp3 = Left(temp2, i - 1) & "o" & Right(temp2, Len(temp2) - i)
            i = InStr(temp3, "ö")
            temp2 = temp3
        End While
        i = InStr(temp2, "ü")
        While i > 0
            Dim temp3 As String
            temp3 = Left(temp2, i - 1) & "u" & Right(temp2, Len(temp2) - i)
            i = InStr(temp3, "ü")
            temp2 = temp3
        End While
        i = InStr(temp2, "à")
        While i > 0
            Dim temp3 As String
            temp3 = Left(temp2, i - 1) & "a" & Right(temp2, Len(temp2) - i)
            i = InStr(temp3, "à")
            temp2 = temp3
        End While
        i = InStr(temp2, "é")
        While i > 0
            Dim temp3 As String
            temp3 = Left(temp2, i - 1) & "e" & Right(temp2, Len(temp2) - i)
            i = InStr(temp3, "é")
            temp2 = temp3
        End While
        i = InStr(temp2, "è")
        While i > 0
            Dim temp3 As String
            temp3 = Left(temp2, i - 1) & "e" & Right(temp2, Len(temp2) - i)
            i = InStr(temp3, "è")
            temp2 = temp3
        End While
        i = InStr(temp2, "ò")
        While i > 0
            Dim temp3 As String
            temp3 = Left(temp2, i - 1) & "o" & Right(temp2, Len(temp2) - i)
            i = InStr(temp3, "ò")
            temp2 = temp3
        End While
        i = InStr(temp2, "ó")
        While i > 0
            Dim temp3 As String
            temp3 = Left(temp2, i - 1) & "o" & Right(temp2, Len(temp2) - i)
            i = InStr(temp3, "ó")
            temp2 = temp3
        End While
        ' A name that has fewer than four characters left is returned shorter, not padded.
        FileString = Left(temp2, 4)
    End Function

    ''' <summary>
    ''' Maps the same lowercase accented letters as FileString to plain letters within the first 30
    ''' trimmed characters. Nothing is removed, and uppercase accented letters are kept.
    ''' </summary>
    Function clear_specialsigns(ByVal String1 As String) As String
        Dim i As Short
        Dim temp2 As String

        temp2 = Trim(Left(String1, 30))
        i = InStr(temp2, "ä")
        While i > 0
            Dim temp3 As String
            temp3 = Left(temp2, i - 1) & "a" & Right(temp2, Len(temp2) - i)
            i = InStr(temp3, "ä")
            temp2 = temp3
        End While
        i = InStr(temp2, "ö")
        While i > 0
            Dim temp3 As String
            temp3 = Left(temp2, i - 1) & "o" & Right(temp2, Len(temp2) - i)
            i = InStr(temp3, "ö")
            temp2 = temp3
        End While
        i = InStr(temp2, "ü")
        While i > 0
            Dim temp3 As String
            temp3 = Left(temp2, i - 1) & "u" & Right(temp2, Len(temp2) - i)
            i = InStr(temp3, "ü")
            temp2 = temp3
        End While
        i = InStr(temp2, "à")
        While i > 0
            Dim temp3 As String
            temp3 = Left(temp2, i - 1) & "a" & Right(temp2, Len(temp2) - i)
            i = InStr(temp3, "à")
            temp2 = temp3
        End While
        i = InStr(temp2, "é")
        While i > 0
            Dim temp3 As String
            temp3 = Left(temp2, i - 1) & "e" & Right(temp2, Len(temp2) - i)
            i = InStr(temp3, "é")
            temp2 = temp3
        End While
        i = InStr(temp2, "è")
        While i > 0
            Dim temp3 As String
            temp3 = Left(temp2, i - 1) & "e" & Right(temp2, Len(temp2) - i)
            i = InStr(temp3, "è")
            temp2 = temp3
        End While
        i = InStr(temp2, "ò")
        While i > 0
            Dim temp3 As String
            temp3 = Left(temp2, i - 1) & "o" & Right(temp2, Len(temp2) - i)
            i = InStr(temp3, "ò")
            temp2 = temp3
        End While
        i = InStr(temp2, "ó")
        While i > 0
            Dim temp3 As String
            temp3 = Left(temp2, i - 1) & "o" & Right(temp2, Len(temp2) - i)
            i = InStr(temp3, "ó")
            temp2 = temp3
        End While
        clear_specialsigns = Left(temp2, 30)
    End Function
    ''' <summary>
    ''' X is a mean flux. Month index m (0-11 monthly, 12 yearly, negative hourly) and days dpm feed
    ''' the period conversions.
    ''' </summary>
    Public Function UniGX(ByVal X As Single, ByVal m As Short, ByVal stramonindexX As Short, ByVal dpm As Short) As String
        ' This procedure prints the character string representing a shortwave
        ' incoming energy value according to the selected unit in the UI.

        If X <> -999 Then
            ' The unit index is zero-based, so 1 is added to line it up with these cases. Index 0
            ' keeps X, and 6 (case 7) gives the daily figure with two decimals.
            Select Case stramonindexX + 1
                Case 1
                    UniGX = Format(X, "0")
                Case 2
                    UniGX = Format(UnitMJm2m1(X, m, dpm), "0")
                Case 3
                    UniGX = Format(UnitkJh(X), "0")
                Case 4
                    UniGX = Format(UnitBtu(X), "0")
                Case 5
                    UniGX = Format(UnitkWh(X, m, dpm), "0")
                Case 6
                    UniGX = Format(UnitWh(X, m, dpm), "0")
                Case 7
                    UniGX = Format(Unitkwhd(X), "0.00")
                Case Else
                    UniGX = Format(X, "0")
            End Select
        Else
            UniGX = Format(X, "0")
        End If
    End Function

    ''' <summary>
    ''' Zero-based index: 0 gives X with one decimal, 1 gives tenths as a whole number, and 2 gives
    ''' Fahrenheit rounded to one decimal.
    ''' </summary>
    Public Function UniTX(ByVal X As Single, ByVal TempIndexX As Short) As String
        If X <> -999 Then
            Select Case TempIndexX + 1
                Case 1
                    UniTX = Format(X, "0.0")
                Case 2
                    UniTX = Format(Unit10m1(X), "0")
                Case 3
                    UniTX = Format(System.Math.Round(UnitF(X), 1), "0.0")
                Case Else
                    UniTX = Format(X, "0.0")
            End Select
        Else
            UniTX = Format(X, "0.0")
        End If
    End Function

    ''' <summary>
    ''' For months (m 0..11) the factor 0.0864 is 86400 s/day divided by 1e6, times the days in the
    ''' month. For the year (m = 12) it is 31.5. For hours (m &lt; 0) it is 3600/1e6. X = 100 with
    ''' dpm = 30 gives 259.2. For m above 12 no branch runs and the result stays 0.
    ''' </summary>
    Public Function UnitMJm2m1(ByVal X As Single, ByVal m As Short, ByVal dpm As Short) As Single
        If X <> -999 Then
            If (m >= 0 And m < 12) Then
                UnitMJm2m1 = X * 0.0864 * dpm
            ElseIf m = 12 Then
                UnitMJm2m1 = X * 31.5
            ElseIf m < 0 Then
                UnitMJm2m1 = X * 0.0036
            End If
        Else
            UnitMJm2m1 = X
        End If
    End Function
    ''' <summary>
    ''' Multiplies by 3.6, since a watt over one hour is 3.6 kJ.
    ''' </summary>
    Public Function UnitkJh(ByVal X As Single) As Single
        If X <> -999 Then
            UnitkJh = 3.6 * X
        Else
            UnitkJh = X
        End If
    End Function
    ''' <summary>
    ''' Applies the fixed factor 2.9528, which UniPX uses for the alternative pressure unit.
    ''' </summary>
    Public Function UnitHg(ByVal X As Single) As Single
        If X <> -999 Then
            UnitHg = 2.9528 * X
        Else
            UnitHg = X
        End If
    End Function
    ''' <summary>
    ''' A factor of 0.317 turns W/m2 into Btu per hour and square foot.
    ''' </summary>
    Public Function UnitBtu(ByVal X As Single) As Single
        If X <> -999 Then
            UnitBtu = 0.317 * X
        Else
            UnitBtu = X
        End If
    End Function
    ''' <summary>
    ''' Gives X*24*dpm/1000 for a month, X*8760/1000 for the year, and X/1000 for one hour. X = 100
    ''' with dpm = 31 gives 74.4.
    ''' </summary>
    Public Function UnitkWh(ByVal X As Single, ByVal m As Short, ByVal dpm As Short) As Single
        If X <> -999 Then
            If (m >= 0 And m < 12) Then
                UnitkWh = X * 0.024 * dpm
            ElseIf m = 12 Then
                UnitkWh = X * 8.76
            ElseIf m < 0 Then
                UnitkWh = X * 0.001
            End If
        Else
            UnitkWh = X
        End If
    End Function
    ''' <summary>
    ''' The same period logic as UnitkWh but without the /1000, so X = 100 with dpm = 31 gives
    ''' 74400.
    ''' </summary>
    Public Function UnitWh(ByVal X As Single, ByVal m As Short, ByVal dpm As Short) As Single
        If X <> -999 Then
            If (m >= 0 And m < 12) Then
                UnitWh = X * 24 * dpm
            ElseIf m = 12 Then
                UnitWh = X * 8760
            ElseIf m < 0 Then
                UnitWh = X
            End If
        Else
            UnitWh = X
        End If
    End Function

    ''' <summary>
    ''' Scales by 10, so a value in tenths can be shown as a whole number.
    ''' </summary>
    Public Function Unit10m1(ByVal X As Single) As Single
        If X <> -999 Then
            Unit10m1 = X * 10
        Else
            Unit10m1 = X
        End If
    End Function

    ''' <summary>
    ''' Both branches apply the same formula, so -999 is also converted, to -1766.2. UniTX checks
    ''' for -999 before calling this.
    ''' </summary>
    Public Function UnitF(ByVal X) As Single
        If (X <> -999) Then
            UnitF = 1.8 * X + 32
        Else
            UnitF = 1.8 * X + 32
        End If
    End Function

    ''' <summary>
    ''' Formats X with Y decimals (0 to 3; any other Y gives one decimal). It then turns a locale
    ''' decimal comma into a dot, so output files always use dots.
    ''' </summary>
    Public Function KoTrm(ByVal X As Single, ByVal Y As Short) As String
        Dim i As Short
        Select Case Y
            Case 0
                KoTrm = Format(X, "0")
            Case 1
                KoTrm = Format(X, "0.0")
            Case 2
                KoTrm = Format(X, "0.00")
            Case 3
                KoTrm = Format(X, "0.000")
            Case Else
                KoTrm = Format(X, "0.0")
        End Select
        ' Only the first comma is replaced; these formats have no grouping separators, so at most
        ' one can appear.
        i = InStr(KoTrm, ",")
        If i > 0 Then
            KoTrm = Left(KoTrm, i - 1) & "." & Right(KoTrm, Len(KoTrm) - i)
        End If
    End Function

    ''' <summary>
    ''' Converts decimal hours to hours.minutes: 7.5 becomes 7 + 0.5*0.6 = 7.30. The result is
    ''' rounded to two decimals.
    ''' </summary>
    Public Function HMS(ByVal X As Single) As Single
        ' Convert time from decimal format to hour minute format
        Dim hmsw As Object
        hmsw = System.Math.Round(Fix(X) + (X - Fix(X)) * 0.6, 2)
        ' Minute parts of 59.5 min or more would round to .60. Example 7.995: 0.995*0.6 = 0.597,
        ' so 8 is returned instead of 7.60.
        If ((X - Fix(X)) * 0.6) >= 0.595 Then hmsw = Fix(hmsw) + 1
        HMS = hmsw
    End Function
    ''' <summary>
    ''' After scaling by RDTODG, the fractional degrees become minutes after the point: 46.5 becomes
    ''' 46.30. This is the reverse of DegToRad.
    ''' </summary>
    Public Function RadToDeg(ByVal A) As Single
        ' Convert angle from radiant to degree minute
        RadToDeg = (A * RDTODG - Fix(A * RDTODG)) * 0.6 + Fix(A * RDTODG)
    End Function
    ''' <summary>
    ''' Left-pads with zeros to width Y. Y minus the trimmed length must not exceed 6, the largest
    ''' padding in the table, and strings already Y long or longer are returned trimmed.
    ''' </summary>
    Public Function LnTrm0(ByVal X As String, ByVal Y As Short) As String
        Static blanksb(6) As String
        Dim l As Short
        blanksb(0) = ""
        blanksb(1) = "0"
        blanksb(2) = "00"
        blanksb(3) = "000"
        blanksb(4) = "0000"
        blanksb(5) = "00000"
        blanksb(6) = "000000"
        X = Trim(X)
        l = Len(X)
        If Val(X) >= 0 Then
            If l < Y Then X = blanksb(Y - l) & X
        Else
            ' For negatives the sign stays in front and the total width still counts it. "-5" with
            ' Y = 3 has l = 2, so one zero gives "-05".
            If l < Y Then X = "-" & blanksb(Y - l) & Right(X, l - 1)
        End If
        LnTrm0 = X
    End Function

    ''' <summary>
    ''' The reverse of UniGX: X is given in the selected unit and is turned back into a mean flux.
    ''' The same zero-based index, m and dpm rules apply.
    ''' </summary>
    Public Function UniGXInv(ByVal X As Single, ByVal m As Short, ByVal StraInvIndexX As Short, ByVal dpm As Short) As String
        If X <> -999 Then
            Select Case StraInvIndexX + 1
                Case 1
                    UniGXInv = Format(X, "0")
                Case 2
                    UniGXInv = Format(UnitMJm2m1Inv(X, m, dpm), "0")
                Case 3
                    UniGXInv = Format(UnitkJhInv(X), "0")
                Case 4
                    UniGXInv = Format(UnitBtuInv(X), "0")
                Case 5
                    UniGXInv = Format(UnitkWhInv(X, m, dpm), "0")
                Case 6
                    ' UnitkWhInv/1000 equals X/(24*dpm) for a month, which is the inverse of
                    ' UnitWh.
                    UniGXInv = Format(UnitkWhInv(X, m, dpm) / 1000, "0")
                Case 7
                    UniGXInv = Format(UnitkWhd_inv(X), "0.00") 'all monthly sums (also hourly values are converted to diurnal sums for space heating)
                Case Else
                    UniGXInv = Format(X, "0")
            End Select
        Else
            ' Unlike UniGX, the -999 mark is written with one decimal here.
            UniGXInv = Format(X, "0.0")
        End If
    End Function

    ''' <summary>
    ''' The reverse of UniTX: tenths are divided by 10, and Fahrenheit is brought back to Celsius
    ''' and rounded to one decimal.
    ''' </summary>
    Public Function UniTXInv(ByVal X As Single, ByVal TempInvIndexX As Short) As String
        If X <> -999 Then
            Select Case TempInvIndexX + 1
                Case 1
                    UniTXInv = Format(X, "0.0")
                Case 2
                    UniTXInv = Format(Unit10m1Inv(X), "0")
                Case 3
                    UniTXInv = Format(System.Math.Round(UnitFInv(X), 1), "0.0")
                Case Else
                    UniTXInv = Format(X, "0.0")
            End Select
        Else
            UniTXInv = Format(X, "0.0")
        End If
    End Function
    ''' <summary>
    ''' Divides by the same period factors that UnitMJm2m1 multiplies by. dpm = 0 for a month would
    ''' divide by zero.
    ''' </summary>
    Public Function UnitMJm2m1Inv(ByVal X As Single, ByVal m As Short, ByVal dpm As Short) As Single
        If X <> -999 Then
            If (m >= 0 And m < 12) Then
                UnitMJm2m1Inv = X / (0.0864 * dpm)
            ElseIf m = 12 Then
                UnitMJm2m1Inv = X / 31.5
            ElseIf m < 0 Then
                UnitMJm2m1Inv = X / 0.0036
            End If
        Else
            UnitMJm2m1Inv = X
        End If
    End Function
    Public Function UnitkJhInv(ByVal X As Single) As Single
        If X <> -999 Then
            UnitkJhInv = X / 3.6
        Else
            UnitkJhInv = X
        End If
    End Function
    Public Function UnitBtuInv(ByVal X As Single) As Single
        If X <> -999 Then
            UnitBtuInv = X / 0.317
        Else
            UnitBtuInv = X
        End If
    End Function
    ''' <summary>
    ''' Divides by the same factors that UnitkWh multiplies by.
    ''' </summary>
    Public Function UnitkWhInv(ByVal X As Single, ByVal m As Short, ByVal dpm As Short) As Single
        If X <> -999 Then
            If (m >= 0 And m < 12) Then
                UnitkWhInv = X / (0.024 * dpm)
            ElseIf m = 12 Then
                UnitkWhInv = X / 8.76
            ElseIf m < 0 Then
                UnitkWhInv = X / 0.001
            End If
        Else
            UnitkWhInv = X
        End If
    End Function
    Public Function Unit10m1Inv(ByVal X As Single) As Single
        If X <> -999 Then
            Unit10m1Inv = X / 10
        Else
            Unit10m1Inv = X
        End If
    End Function

    ''' <summary>
    ''' (X-32)/1.8, so 68 gives 20. Unlike UnitF, the -999 mark is kept.
    ''' </summary>
    Public Function UnitFInv(ByVal X As Single) As Single
        If X <> -999 Then
            UnitFInv = (X - 32) / 1.8
        Else
            UnitFInv = X
        End If
    End Function
    ''' <summary>
    ''' Relative humidity is the ratio of saturation vapour pressures at the dew point and at the
    ''' air temperature. Td = 10 and T = 20 give 100*12.31/23.46, about 52%. Inputs outside the
    ''' accepted ranges give -999.
    ''' </summary>
    Public Function rhcalc(ByVal tdx As Single, ByVal ttx As Single) As Single
        ' read in dew point temperature and air temperature in celsius, returns rel. humid.
        If ((tdx > -80) And (tdx < 50) And (ttx > -80) And (ttx < 70)) Then
            rhcalc = 100 * ep(tdx) / ep(ttx)
        Else
            rhcalc = -999
        End If
    End Function
    ''' <summary>
    ''' The factor 41.6667 is 1/0.024, the reverse of Unitkwhd. For X = -999 no branch assigns, so 0
    ''' is returned; UniGXInv checks for -999 first.
    ''' </summary>
    Public Function UnitkWhd_inv(ByVal X As Single) As Single
        ' convert Sonnenstunden for space heating (average daily Wh/d m2)
        '   monthly values are not yet converted! fraction of hours in 
        '     winter half year is not yet estimated correctly!
        If X <> -999 Then
            UnitkWhd_inv = X * 41.6667
        End If
    End Function
    ''' <summary>
    ''' Hourly reverse conversion with zero-based index. Indices 5 and up fall to Else and keep X.
    ''' </summary>
    Public Function UniGX_hInv(ByVal X As Single, ByVal StraInvIndexX As Short) As String
        If X <> -999 Then
            Select Case StraInvIndexX + 1
                Case 1
                    UniGX_hInv = Format(X, "0")
                Case 2
                    UniGX_hInv = Format(UnitMJm2m1_hInv(X), "0")
                Case 3
                    UniGX_hInv = Format(UnitkJhInv(X), "0")
                Case 4
                    UniGX_hInv = Format(UnitBtuInv(X), "0")
                Case 5
                    UniGX_hInv = Format(UnitkWh_hInv(X), "0")
                Case Else
                    UniGX_hInv = Format(X, "0")
            End Select
        Else
            UniGX_hInv = Format(X, "0.0")
        End If
    End Function
    ''' <summary>
    ''' MJ per m2 in one hour gives 1e6/3600 W/m2, so 1000*X/3.6. For example, 0.36 gives 100.
    ''' </summary>
    Public Function UnitMJm2m1_hInv(ByVal X As Single) As Single
        If X <> -999 Then
            UnitMJm2m1_hInv = 1000 * X / 3.6
        Else
            UnitMJm2m1_hInv = X
        End If
    End Function
    ''' <summary>
    ''' kWh per m2 in one hour times 1000 gives the mean in W/m2.
    ''' </summary>
    Public Function UnitkWh_hInv(ByVal X As Single) As Single
        If X <> -999 Then
            UnitkWh_hInv = X * 1000
        Else
            UnitkWh_hInv = X
        End If
    End Function
    ''' <summary>
    ''' Turns the module-level grid values LaKoX and LaKoY (in km) back into latitude and longitude
    ''' in degrees and radians. It needs those values, and altitude, set before it is called.
    ''' </summary>
    Friend Sub chkoord2()
        Dim a1, a2, a3, Y1, Y0 As Double
        ' Values are taken relative to 600/200 km and expressed in units of 1000 km. At exactly
        ' 600/200 both are 0, giving longitude 2.6779094*100/36 = 7.43864 and latitude 46.95108.
        Y1 = (LaKoX * 1000 - 600000) / 1000000
        Y0 = (LaKoY * 1000 - 200000) / 1000000
        a1 = 2.6779094 + 4.728982 * Y1 + 0.791484 * Y1 * Y0 + 0.1306 * Y1 * System.Math.Pow(Y0, 2) - 0.0436 * System.Math.Pow(Y1, 3)
        a2 = 16.9023892 + 3.238272 * Y0 - 0.270978 * System.Math.Pow(Y1, 2) - 0.002528 * System.Math.Pow(Y0, 2) - 0.0447 * System.Math.Pow(Y1, 2) * Y0 - 0.014 * System.Math.Pow(Y0, 3)
        a3 = altitude + 49.55 - 12.6 * Y1 - 22.64 * Y0
        ' a1 and a2 are in units of 10000 arc-seconds, and 10000/3600 = 100/36 turns them into
        ' degrees.
        latitude = a2 * 100.0 / 36.0
        longitude = a1 * 100.0 / 36.0
        latrad = DGTORD * latitude
        lonrad = DGTORD * longitude
    End Sub
    ''' <summary>
    ''' Right-aligns with spaces to width Y, with at most 8 spaces of padding, then changes a
    ''' decimal comma to a dot.
    ''' </summary>
    Public Function LnTrm(ByVal X As String, ByVal Y As Short) As String
        Static blanksb(8) As String
        Dim l, i As Short
        blanksb(0) = ""
        blanksb(1) = " "
        blanksb(2) = "  "
        blanksb(3) = "   "
        blanksb(4) = "    "
        blanksb(5) = "     "
        blanksb(6) = "      "
        blanksb(7) = "       "
        blanksb(8) = "        "
        X = Trim(X)
        l = Len(X)
        If l < Y Then
            X = blanksb(Y - l) & X
        End If
        LnTrm = X
        'make dot for comma
        i = InStr(LnTrm, ",")
        If i > 0 Then
            LnTrm = Left(LnTrm, i - 1) & "." & Right(LnTrm, Len(LnTrm) - i)
        End If
    End Function

    ''' <summary>
    ''' Right-aligns with at most 4 spaces and adds a trailing dot only when padding was needed. A
    ''' string already Y long or longer gets neither.
    ''' </summary>
    Public Function LnTrP(ByVal X As String, ByVal Y As Short) As String
        Static blanksb(4) As String
        Dim l As Short
        blanksb(0) = ""
        blanksb(1) = " "
        blanksb(2) = "  "
        blanksb(3) = "   "
        blanksb(4) = "    "
        X = Trim(X)
        l = Len(X)
        If l < Y Then
            X = blanksb(Y - l) & X & "."
        End If
        LnTrP = X
    End Function
    ''' <summary>
    ''' A factor of 1.944 turns m/s into knots.
    ''' </summary>
    Public Function Unitkn(ByVal X As Single) As Single
        If X <> -999 Then
            Unitkn = X * 1.944
        Else
            Unitkn = X
        End If
    End Function
    ''' <summary>
    ''' Zero-based index: 0 gives m/s with one decimal, 1 gives tenths as a whole number, 2 gives
    ''' knots and 3 gives km/h.
    ''' </summary>
    Public Function UniFX(ByVal X As Single, ByVal windindexX As Short) As String
        If X <> -999 Then
            Select Case windindexX + 1
                Case 1
                    UniFX = Format(X, "0.0")
                Case 2
                    UniFX = Format(Unit10m1(X), "0")
                Case 3
                    UniFX = Format(Unitkn(X), "0.0")
                Case 4
                    UniFX = Format(Unitkmh(X), "0.0")
                Case Else
                    UniFX = Format(X, "0.0")
            End Select
        Else
            UniFX = Format(X, "0.0")
        End If
    End Function
    Public Function Unitkmh(ByVal X As Single) As Single
        If X <> -999 Then
            Unitkmh = X * 3.6
        Else
            Unitkmh = X
        End If
    End Function
    ''' <summary>
    ''' The pressure is written unconverted when DruckIndex is off or X is the -999 mark. It is
    ''' converted with UnitHg only when DruckIndex is set.
    ''' </summary>
    Public Function UniPX(ByVal X As Single) As String
        If (Not DruckIndex Or X = -999) <> 0 Then
            UniPX = Format(X, "0")
        ElseIf DruckIndex Then
            UniPX = Format(UnitHg(X), "0")
        Else
            UniPX = Format(X, "0")
        End If
    End Function
    '--------------------------------------------------------------------------------
    Public Function LnTrmLeft(ByVal X As String, ByVal Y As Short) As String
        ' align to the left
        Static blanksb(6) As String
        ' Pads on the right with at most 6 spaces to width Y, then changes the decimal comma to a
        ' dot.
        Dim l, i As Short
        blanksb(0) = ""
        blanksb(1) = " "
        blanksb(2) = "  "
        blanksb(3) = "   "
        blanksb(4) = "    "
        blanksb(5) = "     "
        blanksb(6) = "      "
        X = Trim(X)
        l = Len(X)
        If l < Y Then X = X & blanksb(Y - l)
        LnTrmLeft = X
        ' make dots for comma
        i = InStr(LnTrmLeft, ",")
        If i > 0 Then
            LnTrmLeft = Left(LnTrmLeft, i - 1) & "." & Right(LnTrmLeft, Len(LnTrmLeft) - i)
        End If
    End Function

    ''' <summary>
    ''' Fills the hourly wind components FFE/FFN and the exposure weights FFaNh/FFaSh/FFaEh/FFaWh
    ''' from ff (speed) and dd (direction in degrees). It then averages them per month into slots
    ''' 0-11 and into a yearly slot 12. It writes the shared dpm, dofy, dofm and hi, so dpm is left
    ''' holding December's day count.
    ''' </summary>
    Friend Sub winddir_proportion()
        'determine proportions of wind direction 
        ' from wind speed
        Dim ffwNh, ffwSh, ffwEh, ffwWh As Single
        Dim faktor As Short
        Dim ee_nord_s As Short
        '---------------------------------------------------------
        Dim ee_nord As Single
        Dim ee_west As Single
        ' Slot 12 is cleared first because it is built up by adding month by month below; without
        ' this, repeated calls would keep adding.
        ffei(12) = 0 : ffni(12) = 0 : FFAS(12) = 0 : FFAW(12) = 0 : FFAN(12) = 0 : FFAE(12) = 0
        For m As Short = 0 To 11
            ' dofy is the day-of-year index, the day within the month plus the month offset taken
            ' from tnr.
            dpm = DaysPerMonth(m)
            ffwWh = 0 : ffwNh = 0 : ffwSh = 0 : ffwEh = 0
            ffei(m) = 0 : ffni(m) = 0

            For dofm = 0 To dpm - 1  'tage
                dofy = dofm + tnr(m + 1, sy(m + 1))

                For hi = 0 To 23
                    ' calculate averages
                    FFE(dofy, hi) = ff(dofy, hi) * System.Math.Sin(dd(dofy, hi) * DGTORD) 'in m/s    sin of angle of street from north (1,0,-1)
                    FFN(dofy, hi) = ff(dofy, hi) * System.Math.Cos(dd(dofy, hi) * DGTORD) 'in m/s    cos of angle of street from north (-1,0,1)
                    If ff(dofy, hi) > 0 Then
                        'Wie hoch ist das vertikale Profil in Funktion der lokalen Windgeschwindigkeit?
                        faktor = 10
                        ' Calm-to-moderate wind (5 or below) gives base 10, up to 8 gives 5, and
                        ' stronger wind gives 0.
                        If ff(dofy, hi) > 5 Then faktor = 5
                        If ff(dofy, hi) > 8 Then faktor = 0
                        ' The directional share is 100 - 4*faktor, so the four weights always add
                        ' up to 100: 4*faktor + share*(cos^2 + sin^2).
                        ee_nord_s = 100 - faktor * 4
                        ee_west = System.Math.Sin(dd(dofy, hi) * DGTORD)  'sin of angle of street from north (1,0,-1)
                        ee_nord = System.Math.Cos(dd(dofy, hi) * DGTORD)  'cos of angle of street from north (-1,0,1)
                        FFaNh(dofy, hi) = faktor
                        FFaSh(dofy, hi) = faktor
                        ' winddirectionprotection:
                        If ee_nord >= 0 Then FFaNh(dofy, hi) += ee_nord_s * (ee_nord ^ 2) Else FFaSh(dofy, hi) += ee_nord_s * (ee_nord ^ 2)
                        FFaEh(dofy, hi) = faktor
                        FFaWh(dofy, hi) = faktor
                        If ee_west >= 0 Then FFaEh(dofy, hi) += ee_nord_s * (ee_west ^ 2) Else FFaWh(dofy, hi) += ee_nord_s * (ee_west ^ 2)
                    Else 'windstill: cold air is still
                        ' With no wind, the four weights of 25 still add up to 100.
                        FFaWh(dofy, hi) = 25  ' every direction the same 
                        FFaNh(dofy, hi) = 25
                        FFaEh(dofy, hi) = 25
                        FFaSh(dofy, hi) = 25 '2.4.99
                    End If
                    ffwWh += FFaWh(dofy, hi) : ffwNh += FFaNh(dofy, hi) : ffwEh += FFaEh(dofy, hi) : ffwSh += FFaSh(dofy, hi)
                    ffei(m) += FFE(dofy, hi) : ffni(m) += FFN(dofy, hi)
                Next hi
            Next dofm
            ' Each monthly value is the mean over all dpm*24 hours of that month.
            FFAW(m) = ffwWh / (dpm * 24) : FFAN(m) = ffwNh / (dpm * 24) : FFAE(m) = ffwEh / (dpm * 24) : FFAS(m) = ffwSh / (dpm * 24)
            FFAS(12) += FFAS(m) : FFAW(12) += FFAW(m) : FFAN(12) += FFAN(m) : FFAE(12) += FFAE(m)
            ffei(m) = ffei(m) / (dpm * 24) : ffni(m) = ffni(m) / (dpm * 24)
            ffei(12) += ffei(m) : ffni(12) += ffni(m)
        Next m
        ' The yearly slot is the plain mean of the 12 monthly means, so every month counts equally
        ' whatever its length.
        FFAS(12) = FFAS(12) / 12 : FFAW(12) = FFAW(12) / 12 : FFAN(12) = FFAN(12) / 12 : FFAE(12) = FFAE(12) / 12 : ffei(12) = ffei(12) / 12 : ffni(12) = ffni(12) / 12
    End Sub
    ''' <summary>
    ''' Magnus-type saturation vapour pressure in hPa, 6.11 at 0 degrees C. X is in degrees Celsius.
    ''' </summary>
    Public Function ep(ByVal X) As Single
        ' Clamping at -100 keeps the denominator 234.2+X positive, at 134.2 or more, so it never
        ' reaches zero at -234.2.
        If X < -100 Then X = -100
        ep = 6.11 * System.Math.Exp((17.1 * X) / (234.2 + X))
    End Function

End Module
