' Estimates wind direction at the shared position (latitude, longitude, altitude) by interpolating
' from nearby stations in the winddirection table of an Access database. It searches
' latitude/longitude boxes that widen step by step, for ranges of 200, 300, 500, 1000, 2000 and
' 3000, until enough stations fall inside. It then takes up to six stations ranked by a distance
' that adds penalties for altitude and latitude difference. For each of the columns dd1 to dd12 it
' writes a distance-weighted value into ddi(0..11), and it writes a resultant direction weighted
' by ffi into ddi(12). On any exception, or when nothing lies within the widest range, every ddi
' entry becomes -999.
Imports System.Data.OleDb
Imports System.Math

Partial Module InterPolation

    ''' <summary>
    ''' Reads the shared userdir, latitude, longitude, latrad, lonrad, altitude, DGTORD, RDTODG and
    ''' ffi, and writes ddi(0) to ddi(12).
    ''' </summary>
    Friend Sub DDInterPolGeo()

        '******************************************************************
        '*    compute interpolated wind direction from nearby stations    *
        '******************************************************************
        Dim con As OleDbConnection
        Dim da4 As OleDbDataAdapter
        Dim myds4 As Object
        Dim da5 As OleDbDataAdapter
        Dim myds5 As Object
        Dim dimpe As Short
        Dim dist, arc, dist1(), dd0, dd1 As Single
        Dim d1, d2, d3, d4, e1, e2, e3, e4 As Single
        Dim f1 As Single
        Dim range As Single
        Dim i As Integer
        Dim ln0() As String
        Dim cdist, dist2() As Single
        Dim weights(), suma, sumaa, factor, lowdist As Single
        Dim var As Single
        Dim ddsum, ddy As Single
        Dim cpath As String
        Dim ConnectString As String
        Dim dapw1 As String
        Dim S, S1 As String
        Dim Scrit As Object
        Dim latlow, lathigh, lonlow, lonhigh As Short
        Dim foundRows() As DataRow
        Dim foundRowsa() As DataRow
        Dim kkk() As Short
        Dim stations() As String
        Dim sort0() As Short
        Dim sort1(), sort2() As Single
        Dim lo2(), la2() As Single
        Dim kpe, jpe, kkpe, vcount, weights0, dim0 As Short
        Dim dds(), rwd As Single
        Dim kk0(120) As Short
        '
        ReDim stations(120)
        ReDim sort1(120)
        ReDim sort0(120)
        ReDim dist2(120)
        ReDim sort2(120)
        ReDim ln0(120)
        ' dist1, weights, kkk and dds hold the chosen stations, and at most six are ever kept.
        ReDim dist1(6)
        ReDim weights(6)
        ReDim kkk(120)
        ReDim dds(6)
        ReDim lo2(120)
        ReDim la2(120)
        ' dds2 holds one station's value per chosen station for the column being processed, with
        ' -999 marking a missing value.
        Dim dds2(5) As Single
        '
        cpath = userdir + "dat2010pw.mdb"
        ' Opens the Jet OLE DB database dat2010pw.mdb from the user directory.
        ConnectString = "Provider=Microsoft.Jet.OleDb.4.0;Data Source=" + cpath + ";Jet OLEDB:Database Password=<password>;"
        Try
            con = New OleDbConnection(ConnectString)
            con.Open()
            '
            dapw1 = "SELECT * FROM winddirection"
            da4 = New OleDbDataAdapter(dapw1, con)
            myds4 = New DataTable("data")
            ' Loads the whole table into memory, and every later lookup is a DataTable.Select on
            ' it, so the connection can be closed right after the fills.
            da4.Fill(myds4)
            '
            dapw1 = "SELECT * FROM mn70_stations"
            da5 = New OleDbDataAdapter(dapw1, con)
            myds5 = New DataTable("stations")
            da5.Fill(myds5)
            con.Close()
            '
            ddi(12) = 0
            '
            range = 200
            latlow = CShort(Fix(Round(latitude - 2, 0)))
            lathigh = CShort(Fix(Round(latitude + 2, 0)))
            ' Widens the longitude span by 1/cos(latitude) to cover a similar ground distance,
            ' capped at 179. For example, at 60° latitude f1 = Round(2/0.5) = 4, so longitude ±4°.
            ' Near the poles, where cos ≤ 0.01, f1 is set straight to 179.
            If Cos(latrad) > 0.01 Then
                f1 = Round(2 / Cos(latrad), 0)
                If f1 > 179 Then f1 = 179
            Else
                f1 = 179
            End If
            lonlow = CShort(Fix(Round(longitude - f1, 0)))
            lonhigh = CShort(Fix(Round(longitude + f1, 0)))
            ' Wraps a bound that crosses ±180. For example, longitude 178 with f1 = 4 gives
            ' lonhigh 182 → -178 and lonlow 174.
            If lonhigh > 180 Then lonhigh = lonhigh - 360
            If lonlow < -180 Then lonlow = lonlow + 360
            ' After wrapping lonlow is greater than lonhigh, so the box crosses the date line and
            ' the longitude test becomes an OR. The bounds are strict inequalities.
            If lonlow > lonhigh Then
                Scrit = "lat > " & latlow & " and lat < " & lathigh & " and (lon > " & lonlow & " or lon < " & lonhigh & ")"
            Else
                Scrit = "lat > " & latlow & " and lat < " & lathigh & " and lon > " & lonlow & " and lon < " & lonhigh
            End If
            S = Scrit
            S1 = "wmonr DESC"
            foundRows = myds4.Select(S, S1, DataViewRowState.CurrentRows)
            ' With at most one row, the 3° box is skipped and the search goes to 5°. With more
            ' than ten rows they are used at once, and with two to ten rows the next box is tried.
            If foundRows.Length <= 1 Then GoTo 222
            If foundRows.Length > 10 Then GoTo 20
111:        range = 300
            latlow = CShort(Fix(Round(latitude - 3, 0)))
            lathigh = CShort(Fix(Round(latitude + 3, 0)))
            If Cos(latrad) > 0.01 Then
                f1 = Round(3 / Cos(latrad), 0)
                If f1 > 179 Then f1 = 179
            Else
                f1 = 179
            End If
            lonlow = CShort(Fix(Round(longitude - f1, 0)))
            lonhigh = CShort(Fix(Round(longitude + f1, 0)))
            If lonhigh > 180 Then lonhigh = lonhigh - 360
            If lonlow < -180 Then lonlow = lonlow + 360
            If lonlow > lonhigh Then
                Scrit = "lat > " & latlow & " and lat < " & lathigh & " and (lon > " & lonlow & " or lon < " & lonhigh & ")"
            Else
                Scrit = "lat > " & latlow & " and lat < " & lathigh & " and lon > " & lonlow & " and lon < " & lonhigh
            End If
            S = Scrit
            S1 = "wmonr DESC"
            foundRows = myds4.Select(S, S1, DataViewRowState.CurrentRows)
            If foundRows.Length > 10 Then GoTo 20
222:        range = 500
            latlow = CShort(Fix(Round(latitude - 5, 0)))
            lathigh = CShort(Fix(Round(latitude + 5, 0)))
            If Cos(latrad) > 0.01 Then
                f1 = Round(5 / Cos(latrad), 0)
                If f1 > 179 Then f1 = 179
            Else
                f1 = 179
            End If
            lonlow = CShort(Fix(Round(longitude - f1, 0)))
            lonhigh = CShort(Fix(Round(longitude + f1, 0)))
            If lonhigh > 180 Then lonhigh = lonhigh - 360
            If lonlow < -180 Then lonlow = lonlow + 360
            If lonlow > lonhigh Then
                Scrit = "lat > " & latlow & " and lat < " & lathigh & " and (lon > " & lonlow & " or lon < " & lonhigh & ")"
            Else
                Scrit = "lat > " & latlow & " and lat < " & lathigh & " and lon > " & lonlow & " and lon < " & lonhigh
            End If
            S = Scrit
            S1 = "wmonr DESC"
            foundRows = myds4.Select(S, S1, DataViewRowState.CurrentRows)
            If foundRows.Length > 10 Then GoTo 20
333:        range = 1000
            latlow = CShort(Fix(Round(latitude - 10, 0)))
            lathigh = CShort(Fix(Round(latitude + 10, 0)))
            If Cos(latrad) > 0.01 Then
                f1 = Round(10 / Cos(latrad), 0)
                If f1 > 179 Then f1 = 179
            Else
                f1 = 179
            End If
            lonlow = CShort(Fix(Round(longitude - f1, 0)))
            lonhigh = CShort(Fix(Round(longitude + f1, 0)))
            If lonhigh > 180 Then lonhigh = lonhigh - 360
            If lonlow < -180 Then lonlow = lonlow + 360
            If lonlow > lonhigh Then
                Scrit = "lat > " & latlow & " and lat < " & lathigh & " and (lon > " & lonlow & " or lon < " & lonhigh & ")"
            Else
                Scrit = "lat > " & latlow & " and lat < " & lathigh & " and lon > " & lonlow & " and lon < " & lonhigh
            End If
            S = Scrit
            S1 = "wmonr DESC"
            foundRows = myds4.Select(S, S1, DataViewRowState.CurrentRows)
            If foundRows.Length > 10 Then GoTo 20
444:        range = 2000
            latlow = CShort(Fix(Round(latitude - 20, 0)))
            lathigh = CShort(Fix(Round(latitude + 20, 0)))
            If Cos(latrad) > 0.01 Then
                f1 = Round(20 / Cos(latrad), 0)
                If f1 > 179 Then f1 = 179
            Else
                f1 = 179
            End If
            lonlow = CShort(Fix(Round(longitude - f1, 0)))
            lonhigh = CShort(Fix(Round(longitude + f1, 0)))
            If lonhigh > 180 Then lonhigh = lonhigh - 360
            If lonlow < -180 Then lonlow = lonlow + 360
            If lonlow > lonhigh Then
                Scrit = "lat > " & latlow & " and lat < " & lathigh & " and (lon > " & lonlow & " or lon < " & lonhigh & ")"
            Else
                Scrit = "lat > " & latlow & " and lat < " & lathigh & " and lon > " & lonlow & " and lon < " & lonhigh
            End If
            S = Scrit
            S1 = "wmonr DESC"
            foundRows = myds4.Select(S, S1, DataViewRowState.CurrentRows)
            If foundRows.Length > 10 Then GoTo 20
555:        range = 3000
            latlow = CShort(Fix(Round(latitude - 30, 0)))
            lathigh = CShort(Fix(Round(latitude + 30, 0)))
            If Cos(latrad) > 0.01 Then
                f1 = Round(30 / Cos(latrad), 0)
                If f1 > 179 Then f1 = 179
            Else
                f1 = 179
            End If
            lonlow = CShort(Fix(Round(longitude - f1, 0)))
            lonhigh = CShort(Fix(Round(longitude + f1, 0)))
            If lonhigh > 180 Then lonhigh = lonhigh - 360
            If lonlow < -180 Then lonlow = lonlow + 360
            If lonlow > lonhigh Then
                Scrit = "lat > " & latlow & " and lat < " & lathigh & " and (lon > " & lonlow & " or lon < " & lonhigh & ")"
            Else
                Scrit = "lat > " & latlow & " and lat < " & lathigh & " and lon > " & lonlow & " and lon < " & lonhigh
            End If
            S = Scrit
            S1 = "wmonr DESC"
            foundRows = myds4.Select(S, S1, DataViewRowState.CurrentRows)
20:         vcount = 0
            If foundRows.Length() <= 0 Then GoTo 40
            ' Enlarges the candidate arrays so that every row can be stored.
            If foundRows.Length > stations.Length Then
                ReDim stations(foundRows.Length - 1)
                ReDim dist2(foundRows.Length - 1)
                ReDim sort1(foundRows.Length - 1)
                ReDim sort0(foundRows.Length - 1)
                ReDim sort2(foundRows.Length - 1)
                ReDim kkk(foundRows.Length - 1)
            End If
            i = -1
            Do
                i = i + 1
                ' A null in the fifth column marks the row unusable, so var is set to -999 and the
                ' distance step is skipped.
                If IsDBNull(foundRows(i).Item(4)) = True Then var = -999 : GoTo 31
                dd0 = DGTORD * CSng(foundRows(i).Item("lat"))
                dd1 = DGTORD * CSng(foundRows(i).Item("lon"))
                d1 = Sin(dd1)
                e1 = Cos(dd1)
                d2 = Sin(lonrad)
                e2 = Cos(lonrad)
                d3 = Sin(dd0)
                e3 = Cos(dd0)
                d4 = Sin(latrad)
                e4 = Cos(latrad)
                ' Places both points on the unit sphere as (cos lat·sin lon, cos lat·cos lon, sin
                ' lat) and takes the straight-line chord between them.
                cdist = Sqrt((e3 * d1 - e4 * d2) ^ 2 + (e3 * e1 - e4 * e2) ^ 2 + (d3 - d4) ^ 2)
                ' Converts the chord c to the central angle 2·asin(c/2) in radians. Multiplying by
                ' 6378 then gives kilometres along the surface.
                arc = 2 * Asin(cdist / 2)
                If arc < 0 Then arc = -arc
                If arc > 1.5707963267948966 Then arc = arc - 1.5707963267948966
                ' Latitude penalty: rwd = 1 + 0.3 × |Δlat in degrees| × (1 + mean of the two
                ' sines). For a station 1° north of the equator, rwd ≈ 1 + 0.3 × 1 × 1.009 ≈ 1.30.
                rwd = 1 + 0.3 * Abs(latrad - dd0) * RDTODG * (1 + (d3 + d4) / 2)
                ' Combines surface distance with one tenth of the altitude difference, then scales
                ' by rwd. Following the example, 111.3 km with no altitude difference gives about
                ' 145.
                dist = rwd * Sqrt((arc * 6378) ^ 2 + (0.1 * (foundRows(i).Item("alt") - altitude)) ^ 2)
                ' var takes the dd3 value only for rows inside range, and the tests below then use
                ' it as a presence check.
                If dist < range Then
                    var = CType(foundRows(i).Item("dd3"), Single)
                End If
31:             If dist <= 1 And var > -990 Then
                    ln0(0) = CType(foundRows(i).Item("wmonr"), String)
                    dist1(0) = dist
                    weights(0) = CType(foundRows(i).Item("lat"), Single)
                    kkk(0) = CType(foundRows(i).Item("alt"), Short)
                    dds(0) = CType(foundRows(i).Item("lon"), Single)
                    vcount = 1
                    GoTo 4000
                End If
                ' Appends the candidate. sort0 keeps the altitude and sort1/sort2 the coordinates,
                ' in the same order as stations.
                If dist < range And var > -990 Then
                    vcount = vcount + 1
                    stations(vcount - 1) = CType(foundRows(i).Item("wmonr"), String)
                    dist2(vcount - 1) = dist
                    sort1(vcount - 1) = CType(foundRows(i).Item("lat"), Single)
                    sort0(vcount - 1) = CType(foundRows(i).Item("alt"), Short)
                    sort2(vcount - 1) = CType(foundRows(i).Item("lon"), Single)
                End If
            Loop While i <> foundRows.Length - 1
40:         If vcount = 0 Then
                Select Case range
                    Case 200 To 300
                        GoTo 222
                    Case 500
                        GoTo 333
                    Case 1000
                        GoTo 444
                    Case 2000
                        GoTo 555
                    Case 3000
                        GoTo 6000
                End Select
            End If
            ' Fewer than three candidates in the two smallest boxes also trigger a wider search.
            ' From 500 upward, one or two are accepted.
            If vcount < 3 Then
                Select Case range
                    Case 200
                        GoTo 111
                    Case 300
                        GoTo 222
                End Select
            End If
            ' With more than five candidates, the distances are sorted with the station ids as
            ' companion items, so that the nearest come first.
            If vcount > 5 Then
                Dim sort1a(vcount - 1) As Single
                Dim stations1a(vcount - 1) As String
                Array.Copy(dist2, sort1a, vcount)
                Array.Copy(stations, stations1a, vcount)
                Array.Sort(sort1a, stations1a)
                For jpe = 0 To vcount - 1
                    ' Looks up each sorted station's original slot by id so that its altitude can
                    ' follow the new order into kkk.
                    dimpe = Array.IndexOf(stations, stations1a(jpe))
                    kkk(jpe) = sort0(dimpe)
                Next jpe
                ' Only the six nearest are used from here on.
                If vcount > 6 Then vcount = 6
                Array.Copy(sort1a, dist1, vcount)
                Array.Copy(stations1a, ln0, vcount)
            ElseIf vcount > 0 Then
                Array.Copy(dist2, dist1, vcount)
                Array.Copy(stations, ln0, vcount)
                Array.Copy(sort0, kkk, vcount)
            End If
            ' Interpolates each of the columns dd1 to dd12 in turn.
            For kpe = 0 To 11
                weights0 = 0
                suma = 0
                For kkpe = 0 To vcount - 1
                    dds2(kkpe) = -999
                    ' Looks up the chosen station's row again by its station number and reads the
                    ' current column.
                    S = "wmonr = " + ln0(kkpe)
                    S1 = "wmonr DESC"
                    foundRowsa = myds4.Select(S, S1, DataViewRowState.CurrentRows)
                    If foundRowsa.Length > 0 Then
                        dds2(kkpe) = CSng(foundRowsa(0).Item("dd" + (kpe + 1).ToString))
                    Else
                        dds2(kkpe) = -999
                    End If
                    ' The weight is (1 − f)²/f² with f = distance/range. For range 500, a distance
                    ' of 100 gives f = 0.2 and weight 16, while 250 gives weight 1. Values of -100
                    ' or lower are left out of both sums.
                    factor = dist1(kkpe) / range
                    If dds2(kkpe) > -100 And factor > 0 Then suma = suma + (((1 - factor) ^ 2) / (factor ^ 2))
                Next kkpe
                lowdist = 10000
                For jpe = 0 To vcount - 1
                    If dist1(jpe) > 0 And dist1(jpe) < lowdist Then lowdist = dist1(jpe)
                Next jpe
                sumaa = 0
                Dim var0 As Short = 0
                For jpe = 0 To vcount - 1
                    factor = dist1(jpe) / range
                    If dds2(jpe) > -100 And factor > 0 Then sumaa = sumaa + (dds2(jpe) * (((1 - factor) ^ 2) / (factor ^ 2)))
                Next jpe
                ' Slot 0 within 1 with a valid value is used as is. Otherwise the result is the
                ' weighted mean, and it is -999 when no station contributed.
                If dist1(0) < 1 And dds2(0) > -80 Then
                    var = dds2(0)
                ElseIf suma > 0 Then
                    var = sumaa / suma
                Else
                    var = -999
                End If
                ' Stores the result as a whole number. The vector sums below skip missing values
                ' (≤ -990).
                ddi(kpe) = CShort(Round(var, 1))
                dim0 = vcount
                ' Accumulates ffi-weighted cosine and sine components so that ddi(12) can be found
                ' as a resultant angle.
                If ddi(kpe) > -990 Then ddsum = ffi(kpe) * Cos(ddi(kpe) * DGTORD) + ddsum
                If ddi(kpe) > -990 Then ddy = ffi(kpe) * Sin(ddi(kpe) * DGTORD) + ddy
            Next kpe
            ' When ffi(12) is not positive, ddi(12) is 0 / 12, which is 0.
            If ffi(12) <= 0 Then
                ddi(12) = CShort(ddi(12) / 12)
                Exit Sub
            End If
            ' With positive sine, 90 − atan(cos/sin) gives the angle back: components (1, 1) give
            ' 90 − 45 = 45.
            If ddy > 0 Then
                ddi(12) = CShort(90 - RDTODG * Atan(ddsum / ddy))
                Exit Sub
            End If
            ' With negative sine, 270 − atan(cos/sin) covers 180–360: cos 0.5 and sin −0.866 give
            ' 270 − (−30) = 300.
            If ddy < 0 Then
                ddi(12) = CShort(270 - RDTODG * Atan(ddsum / ddy))
                Exit Sub
            End If
            ' A zero sine with a positive cosine gives 360 rather than 0. With a negative cosine
            ' it gives 180, and when both are zero ddi(12) stays 0.
            If ddsum > 0 Then
                ddi(12) = 360
                Exit Sub
            End If
            If ddsum < 0 Then ddi(12) = 180
            Exit Sub
4000:       kpe = 0
            Do
                S = "wmonr = " + ln0(0)
                S1 = "wmonr DESC"
                foundRowsa = myds4.Select(S, S1, DataViewRowState.CurrentRows)
                If foundRowsa.Length > 0 Then
                    var = CSng(foundRowsa(0).Item("dd" + (kpe + 1).ToString))
                Else
                    var = -999
                End If
                ddi(kpe) = CShort(Round(var, 1))
                If ddi(kpe) > -990 Then ddsum = ffi(kpe) * Cos(ddi(kpe) * DGTORD) + ddsum
                If ddi(kpe) > -990 Then ddy = ffi(kpe) * Sin(ddi(kpe) * DGTORD) + ddy
                kpe = kpe + 1
            Loop While kpe <= 11
            If ffi(12) <= 0 Then
                ddi(12) = CShort(ddi(12) / 12)
                Exit Sub
            End If
            If ddy > 0 Then
                ddi(12) = CShort(90 - RDTODG * Atan(ddsum / ddy))
                Exit Sub
            End If
            If ddy < 0 Then
                ddi(12) = CShort(270 - RDTODG * Atan(ddsum / ddy))
                Exit Sub
            End If
            If ddsum > 0 Then
                ddi(12) = 360
                Exit Sub
            End If
            If ddsum < 0 Then ddi(12) = 180
        Catch ex As Exception
            ' Any failure, whether opening, filling or converting a value, marks all thirteen
            ' outputs as missing.
            Dim aa As String = ex.Message
            kpe = 0
            Do
                ddi(kpe) = -999
                ddi(12) = -999
                kpe = kpe + 1
            Loop While kpe <= 12
        End Try
        Exit Sub
6000:   kpe = 0
        Do
            ddi(kpe) = -999
            kpe = kpe + 1
        Loop While kpe <= 12
    End Sub

End Module
