' Holds three routines that read and write module-level state: the hour and day counters hi and
' dofy, the hourly grids Gh and Gcs, the location fields and the rdyT output array. CheckH0 steps
' hi and dofy back by one hour. check_timedifference estimates an hour offset between Gh and Gcs
' for winter and summer days and stores it in import_time_diff. It uses hi and dofy as its loop
' counters, so it leaves them changed for later callers. tt_smm_interpolate fills rdyT from the
' nearest stations in the tt_smm table and records the nearest distance and station number.
Partial Module InterPolation


    ''' <summary>
    ''' Moves hi back one hour; at 0 it wraps to 23 and moves dofy back a day, but not below 0. For
    ''' m from 1 to 11 with dofy under 31, it then adds tnr(m + 1, sy(m + 1)). For example, hi = 0,
    ''' dofy = 5 and m = 3 give hi = 23 and dofy = tnr(4, sy(4)) + 4.
    ''' </summary>
    Public Sub CheckH0(ByVal m As Short)
        If hi = 0 Then
            hi = 23
            If dofy > 0 Then
                dofy = dofy - 1
            End If
        Else
            hi = hi - 1
        End If
        ' The test uses dofy after the decrement above. VB's And evaluates all three conditions.
        If m > 0 And m < 12 And dofy < 31 Then dofy = tnr(m + 1, sy(m + 1)) + dofy
    End Sub
    ''' <summary>
    ''' For each of the two series, finds the hour at which the per-hour maximum crosses 200, once
    ''' in the evening and once in the morning. It stores the Gh crossing minus the Gcs crossing,
    ''' averaged, first for winter days and then for summer days.
    ''' </summary>
    Private Sub check_timedifference()
        Dim mr(24) As Single, mg(24) As Single, nr(24) As Long, ng(24) As Long, mrmax As Single, mrmin As Single, k0r As Short, k1r As Short

        Dim mrmax1 As Single, mrmax2 As Single, mgmax As Single, mgmin As Single, k0g As Short, k1g As Short, dhg As Single, dhr As Single
        For hi = 0 To 23
            mr(hi) = 0 : mg(hi) = 0
        Next hi
        ' The winter window is days 0 to ts1-7 plus days ts2+7 to 364. Negative values are
        ' skipped, and maxima start from 0.
        For dofy = 0 To ts1 - 7
            For hi = 0 To 23
                If Gh(dofy, hi) >= 0 Then
                    If Gh(dofy, hi) > mr(hi) Then mr(hi) = Gh(dofy, hi)
                    nr(hi) = nr(hi) + 1
                End If
                If Gcs(dofy, hi) >= 0 Then
                    If Gcs(dofy, hi) > mg(hi) Then mg(hi) = Gcs(dofy, hi)
                    ng(hi) = ng(hi) + 1
                End If

            Next hi
        Next dofy
        For dofy = ts2 + 7 To 364
            For hi = 0 To 23
                If Gh(dofy, hi) >= 0 Then
                    If Gh(dofy, hi) > mr(hi) Then mr(hi) = Gh(dofy, hi)
                    nr(hi) = nr(hi) + 1
                End If
                If Gcs(dofy, hi) >= 0 Then
                    If Gcs(dofy, hi) > mg(hi) Then mg(hi) = Gcs(dofy, hi)
                    ng(hi) = ng(hi) + 1
                End If

            Next hi
        Next dofy

        ' The ascending scan leaves k1 at the last hour in 11..21 whose maximum is above 220 and
        ' k0 at the first hour at or below 180. k1r starts at 0 from Dim.
        k0r = 0 : k0g = 0
        For hi = 11 To 21
            If mr(hi) > 220 Then mrmax = mr(hi) : k1r = hi
            If mr(hi) <= 180 And k0r = 0 Then mrmin = mr(hi) : k0r = hi
            If mg(hi) > 220 Then mgmax = mg(hi) : k1g = hi
            If mg(hi) <= 180 And k0g = 0 Then mgmin = mg(hi) : k0g = hi
        Next hi

        ' This is the slope in hours per unit of value between the two bracketing hours. For
        ' example, k1r = 16 with 250 and k0r = 18 with 150 give dhr = 2 / -100 = -0.02.
        dhr = (k0r - k1r) / (mrmin - mrmax)
        dhg = (k0g - k1g) / (mgmin - mgmax)
        ' Linear interpolation finds the hour where each series equals 200: 16 - (-0.02 * 50) = 17
        ' in the example above. The result is the Gh crossing minus the Gcs crossing.
        mrmax1 = k1r - dhr * (mrmax - 200) - (k1g - dhg * (mgmax - 200))

        k0r = 0 : k1r = 0 : k0g = 0 : k1g = 0
        ' The descending scan leaves k1 at the earliest hour in 2..11 above 220 and k0 at the
        ' latest hour at or below 180, which brackets the morning rise.
        For hi = 11 To 2 Step -1
            If mr(hi) > 220 Then mrmax = mr(hi) : k1r = hi
            If mr(hi) <= 180 And k0r = 0 Then mrmin = mr(hi) : k0r = hi
            If mg(hi) > 220 Then mgmax = mg(hi) : k1g = hi
            If mg(hi) <= 180 And k0g = 0 Then mgmin = mg(hi) : k0g = hi
        Next hi

        dhr = (k0r - k1r) / (mrmin - mrmax)
        dhg = (k0g - k1g) / (mgmin - mgmax)
        mrmax2 = k1r - dhr * (mrmax - 200) - (k1g - dhg * (mgmax - 200))


        ' The winter offset is the mean of the evening and morning crossing differences.
        import_time_diff_winter = (mrmax1 + mrmax2) / 2
        For hi = 0 To 23
            mr(hi) = 0 : mg(hi) = 0
        Next hi
        ' With integer division, 365 \ 2 = 182, so the summer window runs from ts2-175 to ts1+175,
        ' half a year away from the winter window.
        For dofy = ts2 - 365 \ 2 + 7 To 365 \ 2 + ts1 - 7
            For hi = 0 To 23
                If Gh(dofy, hi) >= 0 Then
                    If Gh(dofy, hi) > mr(hi) Then mr(hi) = Gh(dofy, hi)
                    nr(hi) = nr(hi) + 1
                End If
                If Gcs(dofy, hi) >= 0 Then
                    If Gcs(dofy, hi) > mg(hi) Then mg(hi) = Gcs(dofy, hi)
                    ng(hi) = ng(hi) + 1
                End If
            Next hi
        Next dofy
        k0r = 0 : k1r = 0 : k0g = 0 : k1g = 0
        For hi = 11 To 21
            If mr(hi) > 220 Then mrmax = mr(hi) : k1r = hi
            If mr(hi) <= 180 And k0r = 0 Then mrmin = mr(hi) : k0r = hi
            If mg(hi) > 220 Then mgmax = mg(hi) : k1g = hi
            If mg(hi) <= 180 And k0g = 0 Then mgmin = mg(hi) : k0g = hi
        Next hi
        dhr = (k0r - k1r) / (mrmin - mrmax)
        dhg = (k0g - k1g) / (mgmin - mgmax)
        mrmax1 = k1r - dhr * (mrmax - 200) - (k1g - dhg * (mgmax - 200))
        k0r = 0 : k1r = 0 : k0g = 0 : k1g = 0
        For hi = 11 To 2 Step -1
            If mr(hi) > 220 Then mrmax = mr(hi) : k1r = hi
            If mr(hi) <= 180 And k0r = 0 Then mrmin = mr(hi) : k0r = hi
            If mg(hi) > 220 Then mgmax = mg(hi) : k1g = hi
            If mg(hi) <= 180 And k0g = 0 Then mgmin = mg(hi) : k0g = hi
        Next hi
        dhr = (k0r - k1r) / (mrmin - mrmax)
        dhg = (k0g - k1g) / (mgmin - mgmax)
        mrmax2 = k1r - dhr * (mrmax - 200) - (k1g - dhg * (mgmax - 200))
        import_time_diff_summer = (mrmax1 + mrmax2) / 2
        ' The offset is accepted only when the winter and summer estimates agree within 0.6.
        ' Otherwise import_time_diff is set to -999.
        If Math.Abs(import_time_diff_winter - import_time_diff_summer) < 0.6 Then
            import_time_diff = (import_time_diff_winter + import_time_diff_summer) / 2
        Else
            import_time_diff = -999
        End If
    End Sub

    ''' <summary>
    ''' Loads the tt_smm table from distributions.mdb and searches a lat/lon box around the target
    ''' for stations. The box widens step by step until candidates appear. A station within 5 is
    ''' copied straight into rdyT; otherwise rdyT(4..55) becomes a weighted mean over the nearest
    ''' six stations or fewer.
    ''' </summary>
    Public Sub tt_smm_interpolate()
        Dim s0 As Single, s1 As Single, s2 As Single, s3 As Single, Q As Single, Q0 As Single, Q1 As Single, Q2 As Single, bf As Single, ws As Single, sqr As Single
        Dim basf As Single, dist As Single, distmax As Single, latmin As Short, latmax As Short, lonmin As Short, lonmax As Short, suchstring As String
        Dim dzeilen As Short, k As Short, d() As DataRow, wmo(6) As String, distance(6) As Single
        Dim ycor(999) As String, xcor(999) As Single
        Dim delx As Single, xs(6, 55) As Single, soll As Single, wbb As Single, inonr As Boolean, kj As Short, btds As Single, btde As Single
        Dim DB_Path As String, strConn As String

        DB_Path = userdir & "distributions.mdb"
        strConn = "Provider=Microsoft.Jet.OleDb.4.0;Data Source=" & DB_Path

        Try
            Dim Ole_conn As New System.Data.OleDb.OleDbConnection(strConn)
            Ole_conn.Open()
            suchstring = "SELECT * FROM tt_smm"
            Dim oleAdp As New System.Data.OleDb.OleDbDataAdapter(suchstring, Ole_conn)
            Dim stationTable As Object = New Data.DataTable("stations")
            Try
                ' Finally closes the connection even if Fill fails. Later Select calls work on the
                ' in-memory table.
                oleAdp.Fill(stationTable)
            Finally
                Ole_conn.Close()
            End Try

            nearestdist_tt = 100000
            distmax = 400

            ' The box spans ±10 degrees of latitude. The longitude half-width is divided by
            ' cos(latitude) so that it covers similar ground, capped at 179, and set to 179 when
            ' the cosine is 0.01 or less.
            latmin = Fix(Math.Round(latitude - 10, 0))
            latmax = Fix(Math.Round(latitude + 10, 0))
            If Math.Cos((latrad)) > 0.01 Then
                delx = Math.Round(10 / Math.Cos((latrad)), 0)
                If delx > 179 Then delx = 179
            Else
                delx = 179
            End If
nlayer:
            lonmin = Fix(Math.Round(longitude - delx, 0))
            lonmax = Fix(Math.Round(longitude + delx, 0))
            ' Bounds that pass ±180 are wrapped. If lonmin then exceeds lonmax, the box straddles
            ' the dateline, and the filter uses OR between the two longitude limits.
            If lonmax > 180 Then lonmax = lonmax - 360
            If lonmin < -180 Then lonmin = lonmin + 360
            If lonmin > lonmax Then
                suchstring = "lat > " & latmin & " and lat < " & latmax & " and (lon > " & lonmin & " or lon < " & lonmax & ")"
            Else
                suchstring = "lat > " & latmin & " and lat < " & latmax & " and lon > " & lonmin & " and lon < " & lonmax
            End If

            d = stationTable.Select(suchstring, "wmonr DESC", DataViewRowState.CurrentRows)

            dzeilen = 0
            If d.Length > 0 Then
                k = -1
                Do Until (k = d.Length - 1)
                    k = k + 1
                    ' When column 4 is null, dist is set to distmax, which fails both branches
                    ' below, so the row is skipped.
                    If IsDBNull(d(k).Item(4)) = False Then
                        btds = DGTORD * CSng(d(k).Item("lat")) : btde = DGTORD * CSng(d(k).Item("lon"))
                        s1 = Math.Sin(btde) : s0 = Math.Cos(btde)
                        s2 = Math.Sin(btds) : s3 = Math.Cos(btds)
                        Q = Math.Sin(latrad) : Q0 = Math.Cos(latrad)
                        Q1 = Math.Sin(lonrad) : Q2 = Math.Cos(lonrad)
                        ' ws is the chord between the two unit vectors, and bf = 2·asin(ws/2) is
                        ' the central angle between them.
                        ws = Math.Sqrt((s3 * s1 - Q0 * Q1) ^ 2 + (s3 * s0 - Q0 * Q2) ^ 2 + (s2 - Q) ^ 2)
                        bf = 2 * Math.Asin(ws / 2)
                        If bf < 0 Then bf = -bf
                        If bf > Math.PI / 2 Then bf = bf - Math.PI / 2
                        ' The angle is scaled by 6378, and 0.1 times the altitude difference is
                        ' added as a vertical component.
                        dist = Math.Sqrt((bf * 6378) ^ 2 + (0.1 * (d(k).Item("alt") - altitude)) ^ 2)
                    Else
                        dist = distmax
                    End If
                    ' A station within 5 is taken as is: row columns 5..56 go into rdyT(4..55),
                    ' and the weighting below is skipped.
                    If dist <= 5 Then
                        wmo(0) = d(k).Item("wmonr")
                        distance(0) = dist
                        rdyT(0) = d(k).Item("wmonr")
                        rdyT(1) = d(k).Item("lon")
                        rdyT(2) = d(k).Item("lat")
                        rdyT(3) = d(k).Item("alt")
                        For kj = 4 To 55
                            rdyT(kj) = d(k).Item(kj + 1)
                        Next kj
                        dzeilen = 1 : GoTo sprung
                    ElseIf (dist < distmax) And (dzeilen < 1000) Then
                        dzeilen = dzeilen + 1
                        ycor(dzeilen - 1) = d(k).Item("wmonr")
                        xcor(dzeilen - 1) = dist
                    End If
                Loop        ' Dies ist das Ende der Do-Schleife
            End If
            If dzeilen > 1 Then
                Dim sort2(dzeilen - 1) As Single, sort1(dzeilen - 1) As String
                Array.Copy(xcor, sort2, dzeilen)
                Array.Copy(ycor, sort1, dzeilen)
                Array.Sort(sort2, sort1) 'sort so that distance(0) is min dist to target point
                ' Only the six nearest stations are kept, since wmo, distance and xs have six
                ' rows.
                If dzeilen > 6 Then dzeilen = 6
                Array.Copy(sort2, distance, dzeilen)
                Array.Copy(sort1, wmo, dzeilen)
            ElseIf dzeilen > 0 Then
                Array.Copy(xcor, distance, dzeilen)
                Array.Copy(ycor, wmo, dzeilen)
            Else
                ' With no candidates, the search is retried with distmax 1000 and a ±10 box, then
                ' 2000 with ±20, then 4000 with ±40. After that the target is marked as having no
                ' station.
                If distmax < 1000 Then
                    distmax = 1000
                    latmin = Fix(Math.Round(latitude - 10, 0))
                    latmax = Fix(Math.Round(latitude + 10, 0))
                    If Math.Cos((latrad)) > 0.01 Then
                        delx = Math.Round(10 / Math.Cos((latrad)), 0)
                        If delx > 179 Then delx = 179
                    Else
                        delx = 179
                    End If
                    GoTo nlayer
                ElseIf distmax < 2000 Then
                    distmax = 2000
                    latmin = Fix(Math.Round(latitude - 20, 0))
                    latmax = Fix(Math.Round(latitude + 20, 0))
                    If Math.Cos((latrad)) > 0.01 Then
                        delx = Math.Round(20 / Math.Cos((latrad)), 0)
                        If delx > 179 Then delx = 179
                    Else
                        delx = 179
                    End If
                    GoTo nlayer
                ElseIf distmax < 4000 Then
                    distmax = 4000
                    latmin = Fix(Math.Round(latitude - 40, 0))
                    latmax = Fix(Math.Round(latitude + 40, 0))
                    If Math.Cos((latrad)) > 0.01 Then
                        delx = Math.Round(40 / Math.Cos((latrad)), 0)
                        If delx > 179 Then delx = 179
                    Else
                        delx = 179
                    End If

                    GoTo nlayer
                Else
                    distance(0) = 100000
                    GoTo sprung
                End If
            End If
            'now, that all parameters (stations) are collected into wmo(k) k=0...5
            'We do it again for each nearby wmo-station:
            For k = 0 To dzeilen - 1
                ' Each chosen station is looked up again by wmonr, and its row is copied into
                ' xs(k, ...) using the same layout as rdyT.
                suchstring = "wmonr = " & wmo(k)
                d = stationTable.Select(suchstring, "wmonr DESC", DataViewRowState.CurrentRows)
                If d.Length > 0 Then
                    xs(k, 0) = d(0).Item("wmonr")
                    xs(k, 1) = d(0).Item("lon")
                    xs(k, 2) = d(0).Item("lat")
                    xs(k, 3) = d(0).Item("alt")
                    For kj = 4 To 55
                        xs(k, kj) = d(0).Item(kj + 1)
                    Next kj
                End If

            Next k

            inonr = False

            soll = 0
            ' Each weight is (1-basf)²/basf² with basf = distance/distmax, normalised by soll. For
            ' distmax 400 and distances 100 and 200, the raw weights are 9 and 1, which normalise
            ' to 0.9 and 0.1.
            For k = 0 To dzeilen - 1
                ' basf is above 0 because distances of 5 or less leave the routine earlier, and
                ' below 1 because candidates need dist < distmax.
                basf = distance(k) / distmax
                soll = soll + ((1 - basf) ^ 2 / basf ^ 2)
            Next k

            For kj = 4 To 55
                sqr = 0
                For k = 0 To dzeilen - 1
                    basf = distance(k) / distmax
                    wbb = ((1 - basf) ^ 2 / basf ^ 2) / soll
                    sqr = sqr + xs(k, kj) * wbb
                Next k
                rdyT(kj) = sqr
            Next kj

        Catch ex As Exception
            ' Any exception is treated like finding no station.
            distance(0) = 100000
        End Try


' Also reached after an exception or when no station lies within 4000. distance(0) then holds
' 100000, which sends ReadStatistics to its secondary source.
sprung:

        ' Publishes the nearest distance and station number, which are the first entries after
        ' sorting.
        nearestdist_tt = distance(0)
        nearestwmo_tt = wmo(0)
    End Sub


End Module
