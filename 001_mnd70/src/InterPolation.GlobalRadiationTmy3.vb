' Estimates monthly global horizontal radiation for the current site from nearby measuring
' stations, and falls back to or blends with satellite-derived monthly values. The site is given
' by the module-level latitude, longitude, altitude and their radian forms. GhInterPolGeo_tmy3usa
' loads a station table and widens a lat/lon search box until enough stations qualify, then ranks
' them by an altitude- and latitude-weighted distance. It applies per-station monthly factors from
' station_hhor7.txt and forms an inverse-distance weighted mean of each station's ratio to a
' Sonne.GetGhex reference. Results go to the shared ghi array (twelve months, with the annual mean
' in index 12), plus nearestGh, NearestStationGh and NStatGhFlag; GhInt_Sat, GhInt_Sat_hr, LaKoX
' and LaKoY must be filled before the call, and ZonalMean_GH is called when no usable stations
' exist.
Partial Module InterPolation


    'Interpolation of monthly radiation values from stations
    Friend Sub GhInterPolGeo_tmy3usa()
        ' Candidate arrays use slots 0..120 and are filled in table order; the arrays ending in 1
        ' hold the final selection of at most six stations, which is sorted by distance only when
        ' more than five qualified.
        Dim Ri(120) As Single
        Dim xnorth(120) As Single
        Dim mfak(120) As Short
        Dim StationNr(120) As Short
        Dim StationName(120) As String
        Dim StationName1(120) As String
        Dim DisX1(120) As Single
        Dim xnorth1(120) As Single
        Dim mfak1(120) As Short
        Dim StationNr1(120) As Short
        Dim xeast1(120) As Single
        Dim xeast(120) As Single
        ' Per-station values for the month being processed: whs is the Sonne.GetGhex reference at
        ' the station, and qhsav is the corrected station value divided by it, or -999 when
        ' unusable; with at most six stations, indices 0..5 suffice.
        Dim qhsav(5) As Single
        Dim whs(6) As Single
        Dim StationIndex As Short
        Dim jmax As Integer
        Dim dlat, dlon As Single
        Dim slon, clon, slat, clat, sa, ca, sl1, cl, chord As Single
        Dim distfk As Single
        Dim altdiff As Object
        Dim ri1 As Single
        Dim horalt1 As Short
        Dim datalist As DataRow()
        Dim lall As DataRow()
        Dim FileNumber As Short
        Dim deltalon As Single
        Dim nameConnAccess As String
        Dim mystring As String
        Dim lonmin, lonmax As Short
        Dim latmin, latmax As Short
        Dim sqlc As String
        Dim sqlc1 As String
        Dim n, ncount, lm, l, ii As Short
        Dim ri21, wsum, nearest As Single
        Dim nsta, NstatGh As Short
        Dim MyConnection As System.Data.OleDb.OleDbConnection
        Dim MyCommand As System.Data.OleDb.OleDbDataAdapter
        Dim MyCommand1 As System.Data.OleDb.OleDbDataAdapter
        Dim fi1 As Double
        Dim sfaksav, sfak, GhInt_Sat1, grs3, grz3 As Single
        Dim SqlString11 As String
        Dim Ghor, GhorSat, cwsosum As Single
        Dim hdiff, dist22, dist23 As Single
        Dim rinit As Single         'initial search radius
        Dim myinitstring As String

        'user directory
        myinitstring = userdir & "dat2010pw.mdb"

        nameConnAccess = ("Provider=Microsoft.Jet.OleDb.4.0;" & _
            "Data Source=" & myinitstring & ";" & _
            "Jet OLEDB:Database Password=YOUR_DB_PASSWORD;")
        ' datamatrix(month, station) holds the monthly factors read from station_hhor7.txt for
        ' each selected station, or -999 where the file has no record; DhkAverage buffers one
        ' record.
        Dim datamatrix(12, 6), DhkAverage(12) As Single

        ' Reset here, and the code below only ever assigns it zero, so the fallback test after the
        ' Try hinges on ghi(12).
        NotPossFlag = 0
        'selection of search radius rinit n abhaengigkeit von latitius
        Try
            ' The radiation_tmy3 tables are tried first. If the smallest boxes find too few rows,
            ' sqlc switches to the radiation table and the whole load restarts at label 100; this
            ' happens at most once, because the switch is tested against the tmy3 query text.
            sqlc = "SELECT * FROM radiation_tmy3"
            sqlc1 = "SELECT * FROM mn70_tmy3"
100:

            ' Both tables are read into memory and the connection is closed at once; every later
            ' station lookup is a DataTable.Select filter on dstable, and sqlc1 is reused below as
            ' a filter string.
            MyConnection = New System.Data.OleDb.OleDbConnection(nameConnAccess)
            MyConnection.Open()
            MyCommand = New System.Data.OleDb.OleDbDataAdapter(sqlc, MyConnection)
            Dim dstable As Object = New DataTable("data")
            MyCommand.Fill(dstable)
            MyCommand1 = New System.Data.OleDb.OleDbDataAdapter(sqlc1, MyConnection)
            Dim dstable1 As Object = New DataTable("stations")
            MyCommand1.Fill(dstable1)
            MyConnection.Close()
            ' The annual accumulator starts at zero here and is reset again whenever a table
            ' switch jumps back to label 100.
            ghi(12) = 0
            rinit = 200
            ' Search for stations within a radius of 2 degrees from target
            latmin = Fix(System.Math.Round(latitude - 2, 0))
            latmax = Fix(System.Math.Round(latitude + 2, 0))

            ' The longitude half-width grows as 1/cos(latitude) so the box covers similar ground
            ' east-west, e.g. at 60 degrees cos is 0.5 and 2 becomes 4. Near the poles it is
            ' capped at 179.
            If System.Math.Cos(latrad) > 0.01 Then
                deltalon = CSng(System.Math.Round(2 / System.Math.Cos(latrad), 0))
                If deltalon > 179 Then deltalon = 179
            Else
                deltalon = 179
            End If

            lonmin = Fix(System.Math.Round(longitude - deltalon, 0))
            lonmax = Fix(System.Math.Round(longitude + deltalon, 0))
            ' Bounds past the antimeridian wrap around. E.g. longitude 178 with half-width 4 gives
            ' lonmin 174 and lonmax 182, which wraps to -178; then lonmin > lonmax and the filter
            ' becomes lon > 174 or lon < -178.
            If lonmax > 180 Then lonmax = lonmax - 360
            If lonmin < -180 Then lonmin = lonmin + 360
            If lonmin > lonmax Then
                sqlc1 = "lat > " & latmin & " and lat < " & latmax & " and (lon > " & lonmin & " or lon < " & lonmax & ")"
            Else
                sqlc1 = "lat > " & latmin & " and lat < " & latmax & " and lon > " & lonmin & " and lon < " & lonmax
            End If

            mystring = sqlc1
            SqlString11 = "wmonr DESC"

            ' Rows are ordered by descending station number, which fixes the order in which
            ' candidates are appended.
            datalist = CType(dstable.Select(mystring, SqlString11, DataViewRowState.CurrentRows), DataRow())
            ' With zero or one row in the 2 degree box, the tables are switched once and reloaded;
            ' otherwise control skips straight to the 5 degree box.
            If datalist.Length <= 1 Then
                If sqlc = "SELECT * FROM radiation_tmy3" Then
                    sqlc = "SELECT * FROM radiation"
                    sqlc1 = "SELECT * FROM mn70_stations"
                    GoTo 100
                End If
                GoTo 120
            End If
            ' More than ten rows counts as enough to evaluate; two to ten rows fall through to the
            ' 3 degree box.
            If datalist.Length > 10 Then GoTo 114
110:
            ' Second pass: a 3 degree box with rinit 300. The same longitude widening and wrapping
            ' repeat for each box size below.
            rinit = 300
            latmin = Fix(System.Math.Round(latitude - 3, 0))
            latmax = Fix(System.Math.Round(latitude + 3, 0))

            If System.Math.Cos(latrad) > 0.01 Then
                deltalon = CSng(System.Math.Round(3 / System.Math.Cos(latrad), 0))
                If deltalon > 179 Then deltalon = 179
            Else
                deltalon = 179
            End If

            lonmin = Fix(System.Math.Round(longitude - deltalon, 0))
            lonmax = Fix(System.Math.Round(longitude + deltalon, 0))

            If lonmax > 180 Then lonmax = lonmax - 360
            If lonmin < -180 Then lonmin = lonmin + 360
            If lonmin > lonmax Then
                sqlc1 = "lat > " & latmin & " and lat < " & latmax & " and (lon > " & lonmin & " or lon < " & lonmax & ")"
            Else
                sqlc1 = "lat > " & latmin & " and lat < " & latmax & " and lon > " & lonmin & " and lon < " & lonmax
            End If

            mystring = sqlc1
            SqlString11 = "wmonr DESC"

            datalist = CType(dstable.Select(mystring, SqlString11, DataViewRowState.CurrentRows), DataRow())
            If datalist.Length > 10 Then GoTo 114
            ' Still too few rows in the radiation_tmy3 data: restart with the other tables from
            ' the 2 degree box.
            If sqlc = "SELECT * FROM radiation_tmy3" Then
                sqlc = "SELECT * FROM radiation"
                sqlc1 = "SELECT * FROM mn70_stations"
                GoTo 100
            End If
120:
            ' Third pass: a 5 degree box with rinit 500. This is also where candidate evaluation
            ' sends control when smaller radii yield no or too few stations.
            rinit = 500
            latmin = Fix(System.Math.Round(latitude - 5, 0))
            latmax = Fix(System.Math.Round(latitude + 5, 0))

            If System.Math.Cos(latrad) > 0.01 Then
                deltalon = CSng(System.Math.Round(5 / System.Math.Cos(latrad), 0))
                If deltalon > 179 Then deltalon = 179
            Else
                deltalon = 179
            End If

            lonmin = Fix(System.Math.Round(longitude - deltalon, 0))
            lonmax = Fix(System.Math.Round(longitude + deltalon, 0))
            If lonmax > 180 Then lonmax = lonmax - 360
            If lonmin < -180 Then lonmin = lonmin + 360
            If lonmin > lonmax Then
                sqlc1 = "lat > " & latmin & " and lat < " & latmax & " and (lon > " & lonmin & " or lon < " & lonmax & ")"
            Else
                sqlc1 = "lat > " & latmin & " and lat < " & latmax & " and lon > " & lonmin & " and lon < " & lonmax
            End If

            mystring = sqlc1
            SqlString11 = "wmonr DESC"

            datalist = CType(dstable.Select(mystring, SqlString11, DataViewRowState.CurrentRows), DataRow())
            If datalist.Length > 10 Then GoTo 114
113:
            ' Fourth pass: a 10 degree box with rinit 1000.
            rinit = 1000
            latmin = Fix(System.Math.Round(latitude - 10, 0))
            latmax = Fix(System.Math.Round(latitude + 10, 0))

            If System.Math.Cos(latrad) > 0.01 Then
                deltalon = CSng(System.Math.Round(10 / System.Math.Cos(latrad), 0))
                If deltalon > 179 Then deltalon = 179
            Else
                deltalon = 179
            End If

            lonmin = Fix(System.Math.Round(longitude - deltalon, 0))
            lonmax = Fix(System.Math.Round(longitude + deltalon, 0))

            If lonmax > 180 Then lonmax = lonmax - 360
            If lonmin < -180 Then lonmin = lonmin + 360
            If lonmin > lonmax Then
                sqlc1 = "lat > " & latmin & " and lat < " & latmax & " and (lon > " & lonmin & " or lon < " & lonmax & ")"
            Else
                sqlc1 = "lat > " & latmin & " and lat < " & latmax & " and lon > " & lonmin & " and lon < " & lonmax
            End If

            mystring = sqlc1
            SqlString11 = "wmonr DESC"

            datalist = CType(dstable.Select(mystring, SqlString11, DataViewRowState.CurrentRows), DataRow())
            If datalist.Length > 10 Then GoTo 114
112:
            ' Last pass: a 20 degree box with rinit 2000; whatever it returns is evaluated with no
            ' further widening.
            rinit = 2000
            latmin = Fix(System.Math.Round(latitude - 20, 0))
            latmax = Fix(System.Math.Round(latitude + 20, 0))

            If System.Math.Cos(latrad) > 0.01 Then
                deltalon = CSng(System.Math.Round(20 / System.Math.Cos(latrad), 0))
                If deltalon > 179 Then deltalon = 179
            Else
                deltalon = 179
            End If

            lonmin = Fix(System.Math.Round(longitude - deltalon, 0))
            lonmax = Fix(System.Math.Round(longitude + deltalon, 0))
            If lonmax > 180 Then lonmax = lonmax - 360
            If lonmin < -180 Then lonmin = lonmin + 360
            If lonmin > lonmax Then
                sqlc1 = "lat > " & latmin & " and lat < " & latmax & " and (lon > " & lonmin & " or lon < " & lonmax & ")"
            Else
                sqlc1 = "lat > " & latmin & " and lat < " & latmax & " and lon > " & lonmin & " and lon < " & lonmax
            End If

            mystring = sqlc1
            SqlString11 = "wmonr DESC"

            datalist = CType(dstable.Select(mystring, SqlString11, DataViewRowState.CurrentRows), DataRow())
114:
            ' StationIndex counts accepted stations; the Select Case tests after the loop use it
            ' to send control back to a wider box.
            StationIndex = 0

            If datalist.Length > 0 Then
                For jmax = 0 To datalist.Length - 1
                    horalt1 = 0
                    ' horalt1 is reset to zero just before this test, so a row whose column 4 is
                    ' null never meets the month-count conditions below.
                    If Not IsDBNull(datalist(jmax).Item(4)) Then

                        '*** calculation of distance between site of X and the other sites
                        dlat = CSng(DGTORD * CSng(datalist(jmax).Item("lat")))
                        dlon = CSng(DGTORD * CSng(datalist(jmax).Item("lon")))
                        ' The station's unit vector is (ca*slon, ca*clon, sa). slat and clat hold
                        ' the sine and cosine of the target longitude, so the target vector is
                        ' (cl*slat, cl*clat, sl1), and chord is the straight-line gap between the
                        ' two on a unit sphere.
                        slon = System.Math.Sin(dlon)
                        clon = System.Math.Cos(dlon)
                        slat = System.Math.Sin(lonrad)
                        clat = System.Math.Cos(lonrad)
                        sa = System.Math.Sin(dlat)
                        ca = System.Math.Cos(dlat)
                        sl1 = System.Math.Sin(latrad)
                        cl = System.Math.Cos(latrad)
                        chord = CSng(System.Math.Sqrt(System.Math.Pow(ca * slon - cl * slat, 2) + System.Math.Pow(ca * clon - cl * clat, 2) + System.Math.Pow(sa - sl1, 2)))

                        ' Turns the chord into a central angle in radians; multiplied by 6378
                        ' below, it becomes kilometres.
                        distfk = 2 * System.Math.Asin(chord / 2)

                        If distfk < 0 Then distfk = -distfk
                        If distfk > System.Math.PI / 2 Then distfk = distfk - System.Math.PI / 2

                        ' A penalty factor grows with latitude difference in degrees, scaled by 1
                        ' plus the mean sine of both latitudes, so offsets cost more in the north.
                        ' E.g. 1 degree apart near 45N gives about 1 + 0.3*1.71 = 1.51.
                        altdiff = 1 + 0.3 * System.Math.Abs(latrad - dlat) * RDTODG * (1 + (sa + sl1) / 2)
                        ' Effective distance combines horizontal kilometres with 0.15 times the
                        ' altitude difference, then multiplies by the penalty factor. E.g. 30 km
                        ' apart with a height difference of 200 gives sqrt(900 + 900), about 42.4,
                        ' before the factor.
                        ri1 = CSng(altdiff * System.Math.Sqrt((distfk * 6378) ^ 2 + (0.15 * (datalist(jmax).Item("alt") - altitude)) ^ 2))
                        If ri1 < rinit Then

                            'number of months with data
                            horalt1 = 0
                            ' Counts months with non-negative values; negative entries mark
                            ' missing months and decide whether a station has enough months.
                            If datalist(jmax).Item("gh1") >= 0 Then
                                horalt1 = horalt1 + 1
                            End If
                            If datalist(jmax).Item("gh2") >= 0 Then
                                horalt1 = horalt1 + 1
                            End If
                            If datalist(jmax).Item("gh3") >= 0 Then
                                horalt1 = horalt1 + 1
                            End If
                            If datalist(jmax).Item("gh4") >= 0 Then
                                horalt1 = horalt1 + 1
                            End If
                            If datalist(jmax).Item("gh5") >= 0 Then
                                horalt1 = horalt1 + 1
                            End If
                            If datalist(jmax).Item("gh6") >= 0 Then
                                horalt1 = horalt1 + 1
                            End If
                            If datalist(jmax).Item("gh7") >= 0 Then
                                horalt1 = horalt1 + 1
                            End If
                            If datalist(jmax).Item("gh8") >= 0 Then
                                horalt1 = horalt1 + 1
                            End If
                            If datalist(jmax).Item("gh9") >= 0 Then
                                horalt1 = horalt1 + 1
                            End If
                            If datalist(jmax).Item("gh10") >= 0 Then
                                horalt1 = horalt1 + 1
                            End If
                            If datalist(jmax).Item("gh11") >= 0 Then
                                horalt1 = horalt1 + 1
                            End If
                            If datalist(jmax).Item("gh12") >= 0 Then
                                horalt1 = horalt1 + 1
                            End If
                        End If
                    End If

                    ' A station within distance 1 is taken as the site itself if it has all 12
                    ' months, or more than 6 above 65 degrees latitude. It alone is used, and
                    ' control jumps to label 111.
                    If ri1 <= 1 And ((horalt1 > 6 And System.Math.Abs(latitude) > 65) Or (horalt1 = 12 And System.Math.Abs(latitude) <= 65)) Then
                        StationName1(0) = datalist(jmax).Item("wmonr")
                        DisX1(0) = ri1
                        xnorth1(0) = CSng(datalist(jmax).Item("lat"))
                        mfak1(0) = datalist(jmax).Item("alt")
                        xeast1(0) = CSng(datalist(jmax).Item("lon"))
                        StationNr(0) = 0
                        StationNr1(0) = StationNr(0)
                        StationIndex = 1
                        GoTo 111
                    ElseIf ri1 < rinit And horalt1 > 6 And StationIndex < 121 Then
                        StationIndex = StationIndex + 1
                        StationName(StationIndex - 1) = datalist(jmax).Item("wmonr")
                        Ri(StationIndex - 1) = ri1
                        xnorth(StationIndex - 1) = CSng(datalist(jmax).Item("lat"))
                        mfak(StationIndex - 1) = datalist(jmax).Item("alt")
                        xeast(StationIndex - 1) = CSng(datalist(jmax).Item("lon"))
                        StationNr(StationIndex - 1) = 0

                        ' This applies when mnd_math.NearCH and InOutCH both return nonzero and
                        ' LaKoX lies between 560 and 680. The line LaKoY = -97 + 0.387*LaKoX
                        ' splits the area: within 60 below it, station 67350 gets 60 added to its
                        ' distance; within 60 above it, station 67240 does, which lowers that
                        ' station's weight.
                        If mnd_math.NearCH(longitude, latitude) <> 0 AndAlso mnd_math.InOutCH(LaKoX, LaKoY, datadir) <> 0 Then
                            If (LaKoX > 560 And LaKoX < 680) AndAlso (LaKoY < (-97 + 0.387 * LaKoX) And LaKoY > (-97 + 0.387 * LaKoX - 60)) Then
                                If datalist(jmax).Item("wmonr") = "67350" Then
                                    Ri(StationIndex - 1) = ri1 + 60
                                End If
                            End If
                        End If
                        If mnd_math.NearCH(longitude, latitude) <> 0 AndAlso mnd_math.InOutCH(LaKoX, LaKoY, datadir) <> 0 Then
                            If (LaKoX > 560 And LaKoX < 680) AndAlso (LaKoY > (-97 + 0.387 * LaKoX) And LaKoY < (-97 + 0.387 * LaKoX + 60)) Then
                                If datalist(jmax).Item("wmonr") = "67240" Then
                                    Ri(StationIndex - 1) = ri1 + 60
                                End If
                            End If
                        End If
                    End If
                Next jmax
            End If

            ' With no station accepted, the search widens: 200 or 300 go to 5 degrees, 500 to 10,
            ' 1000 to 20. At 2000 no case matches and processing continues with zero stations.
            If StationIndex = 0 Then
                Select Case rinit
                    Case 200 To 300
                        GoTo 120
                    Case 500
                        GoTo 113
                    Case 1000
                        GoTo 112
                End Select
            End If
            ' One or two stations at the two smallest radii also trigger widening; from 500 up,
            ' any positive count is used.
            If StationIndex < 3 Then
                Select Case rinit
                    Case 200
                        GoTo 110
                    Case 300
                        GoTo 120
                End Select
            End If

            ' More than five stations are sorted by distance, carrying their names along. The
            ' other arrays are rebuilt by finding each sorted name in the unsorted list, and only
            ' the six nearest are kept.
            If StationIndex > 5 Then

                Dim p1(StationIndex - 1) As Single
                Dim p2(StationIndex - 1) As String

                Array.Copy(Ri, p1, StationIndex)
                Array.Copy(StationName, p2, StationIndex)

                Array.Sort(p1, p2)

                For n = 0 To StationIndex - 1
                    ' Array.IndexOf returns the first slot holding that name, so a repeated
                    ' station number maps to its first occurrence.
                    ii = Array.IndexOf(StationName, p2(n))
                    mfak1(n) = mfak(ii)
                    StationNr1(n) = StationNr(ii)
                    xnorth1(n) = xnorth(ii)
                    xeast1(n) = xeast(ii)
                Next n

                If StationIndex > 6 Then
                    StationIndex = 6
                End If

                Array.Copy(p1, DisX1, StationIndex)
                Array.Copy(p2, StationName1, StationIndex)

            ElseIf StationIndex > 0 Then

                ' One to five stations are copied in table order, unsorted; a separate sort finds
                ' the nearest one later.
                Array.Copy(Ri, DisX1, StationIndex)
                Array.Copy(StationName, StationName1, StationIndex)
                Array.Copy(mfak, mfak1, StationIndex)
                Array.Copy(xnorth, xnorth1, StationIndex)
                Array.Copy(xeast, xeast1, StationIndex)
                Array.Copy(StationNr, StationNr1, StationIndex)

            ElseIf System.Math.Abs(latitude) >= 61 Then
                ' With no station at latitudes of 61 degrees or more, control goes straight to the
                ' all-missing fallback at label 790. Below 61 the months are processed with zero
                ' stations, and the satellite values decide the result.
                GoTo 790
            End If

            Try
                FileNumber = FreeFile()
                FileOpen(FileNumber, datadir & "station_hhor7.txt", OpenMode.Input)

                n = 0

                ' The -999 default marks stations without a record in station_hhor7.txt, so their
                ' values stay unscaled.
                For ncount = 0 To StationIndex - 1
                    For lm = 0 To 11
                        datamatrix(lm, ncount) = -999
                    Next
                Next
                ' Each record is a station number followed by twelve monthly factors; every record
                ' is read and matched against the selected names.
                While Not EOF(FileNumber)
                    n = n + 1
                    Input(FileNumber, fi1)

                    For lm = 0 To 11
                        Input(FileNumber, DhkAverage(lm))
                    Next

                    For ncount = 0 To StationIndex - 1
                        If fi1 = StationName1(ncount) Then
                            For lm = 0 To 11
                                datamatrix(lm, ncount) = DhkAverage(lm)
                            Next
                        End If
                    Next
                End While

                FileClose(FileNumber)

            Catch ex As Exception
                Dim Exceptionstring3 As String = ex.Message
                ' The handle from FreeFile is closed before rethrowing; the outer Catch then marks
                ' every ghi entry as missing.
                FileClose(FileNumber)
                Throw New Exception(ex.Message)
            End Try

            ' For each month, station values become ratios to the reference, get weighted, and are
            ' blended with the satellite value into ghi(l).
            For l = 0 To 11
                nsta = 0
                wsum = 0

                For ncount = 0 To StationIndex - 1

                    qhsav(ncount) = -999
                    ' Dividing by the reference at each station's position makes stations at
                    ' different latitudes comparable before interpolation.
                    whs(ncount) = Sonne.GetGhex(l, xnorth1(ncount), xeast1(ncount))

                    mystring = "wmonr = " & StationName1(ncount)
                    SqlString11 = "wmonr DESC"

                    lall = CType(dstable.Select(mystring, SqlString11, DataViewRowState.CurrentRows), DataRow())
                    If lall.Length > 0 Then

                        ' Monthly columns are named gh1 to gh12, so month index l reads column
                        ' l+1.
                        qhsav(ncount) = lall(0)("gh" & CStr(l + 1))

                        ' A positive value is scaled by its factor and turned into a ratio, or set
                        ' to 0 where the reference is 2 or less. A non-positive value becomes 0
                        ' under that same small reference; otherwise it becomes -999, which
                        ' excludes the station.
                        If qhsav(ncount) > 0 Then
                            If datamatrix(l, ncount) > 0 Then qhsav(ncount) = datamatrix(l, ncount) * qhsav(ncount)
                            If whs(ncount) > 2 Then
                                qhsav(ncount) = qhsav(ncount) / whs(ncount)
                            Else
                                qhsav(ncount) = 0.0
                            End If
                        Else
                            If whs(ncount) <= 2 Then
                                qhsav(ncount) = 0.0
                            Else
                                qhsav(ncount) = -999.0
                            End If
                        End If
                    Else
                        qhsav(ncount) = -999.0
                    End If
                    ' The weight is ((1 - r)/r)^2 with r = distance/rinit. With rinit 500, a
                    ' station at 100 gives r 0.2 and weight 16, and one at 250 gives weight 1.
                    ' Stations at distance 0 or marked -999 get no weight.
                    ri21 = DisX1(ncount) / rinit

                    If (qhsav(ncount) > -100 And ri21 > 0) Then
                        wsum = wsum + ((1 - ri21) ^ 2 / ri21 ^ 2)
                    End If

                Next ncount
                ' One to five stations are unsorted, so a sorted copy supplies the nearest
                ' distance and fills NearestStationGh in distance order; six stations are already
                ' sorted.
                If StationIndex < 6 And StationIndex > 0 Then

                    Dim p2(StationIndex - 1) As Single

                    Array.Copy(StationName1, NearestStationGh, StationIndex)
                    Array.Copy(DisX1, p2, StationIndex)

                    Array.Sort(p2, NearestStationGh)
                    nearest = p2(0)
                ElseIf StationIndex > 0 Then
                    nearest = DisX1(0)
                    For n = 0 To 5
                        NearestStationGh(n) = StationName1(n)
                    Next
                Else
                    ' With no stations, nearest is 10000, which exceeds both blending thresholds,
                    ' so a non-negative satellite value is taken when latitude is below 62.
                    nearest = 10000
                    NearestStationGh(0) = ""
                    NearestStationGh(1) = ""
                    NearestStationGh(2) = ""
                End If

                nearestGh = nearest
                If StationIndex > 0 Then
                    sfaksav = 0
                    NstatGh = 0
                    For n = 0 To StationIndex - 1
                        ri21 = DisX1(n) / rinit
                        If (qhsav(n) > -100 And ri21 > 0) Then
                            sfaksav = sfaksav + qhsav(n) * ((1 - ri21) ^ 2 / ri21 ^ 2)
                        End If
                    Next n

                    ' If the first station lies within distance 1 and has a ratio, that ratio
                    ' times its own reference gives back the station value. Otherwise the weighted
                    ' mean ratio is multiplied by the reference at the target.
                    If DisX1(0) < 1 And qhsav(0) > -100 Then
                        Ghor = qhsav(0) * whs(0)
                    ElseIf wsum > 0 Then
                        Ghor = CSng(sfaksav / wsum * Sonne.GetGhex(l, latitude, longitude))
                    Else
                        Ghor = -999
                    End If
                Else
                    Ghor = -999.0
                    ghi(l) = -999.0
                End If

                ' Inside 27..63 N and -19..30 E the thresholds are 10 and 50, and the height
                ' difference comes from horizont.get_mean_2km_altitude. That call runs only for
                ' months 0 and 6, so months 1 to 5 reuse the month-0 value and 7 to 11 the month-6
                ' value. Elsewhere the thresholds are 30 and 200, with mnd_math.AltitudeX_mr.
                If latitude > 27 And latitude < 63 And longitude > -19 And longitude < 30 Then
                    dist22 = 10
                    dist23 = 50
                    If l = 0 Or l = 6 Then
                        hdiff = System.Math.Abs(altitude - horizont.get_mean_2km_altitude(latitude, longitude, CStr(l)))
                    End If
                Else
                    dist22 = 30
                    dist23 = 200
                    hdiff = System.Math.Abs(altitude - mnd_math.AltitudeX_mr(latitude, longitude))
                End If

                'blend station values with satellite values
                If (nearest > dist22 Or Ghor < -99) And (System.Math.Abs(latitude) < 62) Then

                    ' Inside that box GhInt_Sat_hr is preferred. In the one-degree band at its
                    ' edge it is mixed linearly with GhInt_Sat, e.g. at latitude 27.5 each gets
                    ' weight 0.5; in a corner band the latitude and longitude mixes are averaged.
                    If latitude > 27 And latitude < 63 And longitude > -19 And longitude < 30 Then
                        GhInt_Sat1 = GhInt_Sat_hr(l)
                        If GhInt_Sat1 > 0 Then
                            If latitude >= 28 And latitude <= 62 And _
                                longitude >= -18 And longitude <= 29 Then
                                sfak = GhInt_Sat1
                                If sfak = 0 Then sfak = GhInt_Sat(l)
                            Else
                                If latitude < 28 Then grs3 = GhInt_Sat1 * (latitude - 27) + GhInt_Sat(l) * (28 - latitude)
                                If latitude > 62 Then grs3 = GhInt_Sat1 * (63 - latitude) + GhInt_Sat(l) * (latitude - 62)
                                If longitude < -18 Then grz3 = GhInt_Sat1 * (longitude + 19) + GhInt_Sat(l) * (-longitude - 18)
                                If longitude > 27 Then grz3 = GhInt_Sat1 * (-longitude + 30) + GhInt_Sat(l) * (longitude - 29)

                                'establish weighths of interpolation
                                If ((latitude < 28 Or latitude > 62) And (longitude < -18 Or longitude > 29)) Then
                                    sfak = (grz3 + grs3) / 2
                                Else
                                    If latitude < 28 Or latitude > 62 Then
                                        sfak = grs3
                                    End If
                                    If longitude < -18 Or longitude > 29 Then
                                        sfak = grz3
                                    End If
                                End If
                            End If
                        Else
                            sfak = GhInt_Sat(l)
                        End If

                    Else
                        sfak = GhInt_Sat(l)
                    End If

                    ' Beyond dist23, a non-negative satellite value replaces the station value
                    ' outright.
                    If nearest > dist23 Then
                        If sfak >= 0 Then
                            ghi(l) = sfak
                        Else
                            ghi(l) = System.Math.Round(Ghor, 1)
                        End If
                    Else
                        If sfak >= 0 Then
                            GhorSat = System.Math.Round(Ghor, 1)
                            If GhorSat >= 0 And sfak >= 0 Then
                                ' Between dist22 and dist23 the weight shifts linearly from
                                ' station to satellite; with 30 and 200 and nearest 115, each gets
                                ' 0.5.
                                cwsosum = GhorSat * (1 - (nearest - dist22) / (dist23 - dist22)) + sfak * ((nearest - dist22) / (dist23 - dist22))
                                NotPossFlag = 0
                                ' A large height difference shifts the result back toward the
                                ' station. Below 200 the blend is used as is; between 200 and 600
                                ' it fades linearly toward the station value (at 400, half each);
                                ' beyond 600 only the station value counts.
                                If hdiff < 200 Then
                                    ghi(l) = cwsosum
                                ElseIf hdiff < 600 Then
                                    ghi(l) = cwsosum * (1 - (hdiff - 200) / 400) + GhorSat * ((hdiff - 200) / 400)
                                Else
                                    ghi(l) = GhorSat
                                End If
                            ElseIf GhorSat >= 0 Then
                                ghi(l) = GhorSat
                                NotPossFlag = 0
                            ElseIf sfak >= 0 Then
                                ghi(l) = sfak
                                NotPossFlag = 0
                            Else
                                ghi(l) = -999.0
                                ghi(12) = -11988.0
                            End If
                        Else
                            ghi(l) = System.Math.Round(Ghor, 1)
                            NotPossFlag = 0
                        End If
                    End If

                Else
                    ghi(l) = System.Math.Round(Ghor, 1)
                End If
                ' Only months above -99 enter the annual sum, but the division below is always by
                ' 12.
                If ghi(l) > -99 Then ghi(12) += ghi(l)
            Next l
            ghi(12) = ghi(12) / 12

            NStatGhFlag = StationIndex

            ' When the nearest station lies beyond dist23 below 62 degrees latitude, the flag ends
            ' as 90, because the inner test repeats the outer one; otherwise it holds the station
            ' count.
            If nearest > dist23 And (System.Math.Abs(latitude) < 62) Then
                NStatGhFlag = 98 - StationIndex

                If nearest > dist23 Then NStatGhFlag = 90
            End If

            ' At 61 degrees latitude or more, if month indices 2 and 8 are both negative, the
            ' result is discarded in favour of the all-missing fallback.
            If ghi(2) < 0 And ghi(8) < 0 And (System.Math.Abs(latitude) >= 61) Then GoTo 790

            ' Leaving here skips the ZonalMean_GH check after the Try, so that check applies only
            ' to the single-station path at label 111.
            Exit Sub

111:
            Try
                FileNumber = FreeFile()
                FileOpen(FileNumber, datadir & "station_hhor7.txt", OpenMode.Input)

                n = 0

                For ncount = 0 To StationIndex - 1
                    For lm = 0 To 11
                        datamatrix(lm, ncount) = -999
                    Next
                Next
                While Not EOF(FileNumber)
                    n = n + 1
                    Input(FileNumber, fi1)

                    For lm = 0 To 11
                        Input(FileNumber, DhkAverage(lm))
                    Next
                    For ncount = 0 To StationIndex - 1
                        If fi1 = StationName1(ncount) Then
                            For lm = 0 To 11
                                datamatrix(lm, ncount) = DhkAverage(lm)
                            Next
                        End If
                    Next
                End While
                FileClose(FileNumber)

            Catch ex As Exception
                Dim Exceptionstring3 As String = ex.Message
                FileClose(FileNumber)
                Throw New Exception(ex.Message)
            End Try

            ' Single-station path: the station at the site supplies every month directly, scaled
            ' by its factor where positive, with no reference ratio and no satellite blending.
            nearestGh = DisX1(0)

            NearestStationGh(0) = StationName1(0)
            For l = 0 To 11

                mystring = "wmonr = " & StationName1(0)
                SqlString11 = "wmonr DESC"

                lall = CType(dstable.Select(mystring, SqlString11, DataViewRowState.CurrentRows), DataRow())
                If lall.Length > 0 Then
                    Ghor = lall(0)("gh" & CStr(l + 1))

                    ' A missing month becomes 0 when the reference at the station is 0; otherwise
                    ' it stays negative and is left out of the annual sum if below -99.
                    If Ghor < 0 Then
                        whs(0) = Sonne.GetGhex(l, xnorth1(0), xeast1(0))
                        If whs(0) = 0 Then Ghor = 0
                    End If

                    If datamatrix(l, 0) > 0 Then Ghor = datamatrix(l, 0) * Ghor

                Else
                    Ghor = -999
                End If

                ghi(l) = System.Math.Round(Ghor, 1)
                If ghi(l) > -99 Then ghi(12) += ghi(l)
            Next l

            ghi(12) = ghi(12) / 12

            ' 99 marks a result taken from a station at the site.
            NStatGhFlag = 99

        Catch ex As Exception
            Dim Exceptionstring As String = ex.Message
            ' Any failure closes the connection, sets all thirteen ghi entries to -999 and the
            ' flag to 0, then throws a new exception carrying only the original message.
            If MyConnection IsNot Nothing Then MyConnection.Close()
            For l = 0 To 12
                ghi(l) = -999
            Next
            NStatGhFlag = 0
            Throw New Exception(Exceptionstring)
        End Try

        ' Reached only after the single-station path; it calls ZonalMean_GH when NotPossFlag is
        ' nonzero or the annual mean is exactly -999.
        If (NotPossFlag Or (ghi(12) = -999)) Then
            ZonalMean_GH()
            NStatGhFlag = StationIndex
        End If
        GoTo 791

790:
        ' All-missing fallback: every month and the annual mean become -999, nearestGh becomes
        ' 20000 and the first nearest name becomes "0" before ZonalMean_GH is called.
        For l = 0 To 12
            ghi(l) = -999.0
        Next
        nearestGh = 20000
        NearestStationGh(0) = "0"
        ZonalMean_GH()
        NStatGhFlag = 0

791:
    End Sub 'GhInterPolGeo_tmy3usa
End Module
