Partial Module mngen
    Sub ttdistr_interpolate()
        ' reading and interpolating long term averaged T-profiles of the nearest
        ' standard-stations. The profiles are valid for the first date of the next
        ' month. These data are used for the computation of monthly curves of the 
        ' diurnal variation of mixing height and for the on-line computation.
        '
        ' due to size restrictions, the data base had to be split into 2
        ' tables.
        ' these tables are called distr_0009a and distr_0009b
        '
        ' Variables:
        ' ----------
        ' db:                        database with the T-profile data
        ' connectionString:          ConnectionString of the database
        ' station, station2:         tables with the profiles of all stations
        ' mr, mr1:                   rows of station and station2 found by a search
        ' zs, zsd:                   counters over the stations
        ' abst:                      distance between the location and a station
        ' realdis:                   Array containing the smallest distances.
        ' stid:                      String-Array containing the station-numbers
        '                            corresponding to the realdis-values.
        ' ltdistr:                   Array containing the long-term averaged profiles
        '                            of the nearest stations.
        ' nstat:                     Is the number of stations found within the
        '                            specific radius
        ' radmax:                    is the actual radius, within which stations can
        '                            be looked for. At the beginning radmax is 1000 km.
        '                            if we don't find any station, radmax
        '                            is extended to 3000 km and finally to 5000 km.
        ' tsum:                      Sum of the weighting factors.
        ' dtr:                       weighting factor of a station
        ' nrec:                      Counter for the fields of the profiles



        Dim melde As Boolean
        Dim abst, rla, rbr, laenge As Single
        Dim sinrla, cosrla, sinlon, coslon, sinrbr, cosrbr, sinlat, coslat As Single
        Dim rsg As Single
        Dim mr(), mr1() As DataRow
        Dim radmax As Single
        Dim llon1, ulon1 As Short
        Dim zs, zsd, nrec, ulat, llat As Short
        Dim db, db1, db2 As String
        Dim connectionString As String
        Dim myaccessconnection As OleDb.OleDbConnection
        Dim myAccessCommand, myAccessCommand2 As OleDb.OleDbDataAdapter
        Dim station, station2 As Object
        Dim stid() As String
        Dim realdis() As Single
        Dim nstat As Short
        Dim tsum, kreisfrequenz As Single
        Dim ltdistr(,) As Single
        Dim ltsum As Single
        Dim bogenmass_laenge, dtr As Single

        '
        ' File in which the data of the stations lies
        db = userdir & "distributions.mdb"

        ' userdir is joined directly to the file name, so it must end with a path separator.
        connectionString = "Provider=Microsoft.Jet.OleDb.4.0;" & _
                "Data Source=" & db

        Dim astid(999) As String, arealdis(999) As Single
        ReDim stid(6), realdis(6), ltdistr(6, 319)


        ' connecting to the Accessdatabase
        ' --------------------------------
        myaccessconnection = New OleDb.OleDbConnection(connectionString)
        myaccessconnection.Open()

        '*********************************************

        ' Finding the nearest stations of the data-base:
        ' ----------------------------------------------
        ' First we look for stations within a certain radius around the location
        ' for which the profile is calculated. If no station is found
        ' the radius is expanded.
        ' The stations are sorted by the distance. Only the 6 nearest
        ' ones are remembered.


        db1 = "SELECT * FROM distr_0009a"
        myAccessCommand = New OleDb.OleDbDataAdapter(db1, myaccessconnection)
        station = New DataTable("stations")
        myAccessCommand.Fill(station)

        db2 = "SELECT * FROM distr_0009b"
        myAccessCommand2 = New OleDb.OleDbDataAdapter(db2, myaccessconnection)
        station2 = New DataTable("stations")
        myAccessCommand2.Fill(station2)

        ' The connection is closed once both tables are loaded; all later searches run on the
        ' in-memory tables.
        myaccessconnection.Close()
        '*********************************************

        ' selecting the desired data:
        ' ---------------------------
        ' search for stations within a radius of 1000 km around the location:


        radmax = 1000

        ' Determination of llat, ulat, llon1 and ulon1:
        ' for searching the desired profiles, a square has to be determined,
        ' outside the database entries are lying.
        llat = Fix(Math.Round(latitude - 10, 0))
        ' A box of 10 degrees latitude each way spans about 1110 km, just covering the 1000 km
        ' radius. The 30 and 45 degree boxes match 3000 and 5000 km the same way.
        ulat = Fix(Math.Round(latitude + 10, 0))

        If Math.Cos(latrad) > 0.01 Then
            ' Longitude degrees shrink with cos(latitude), so the half-width grows to keep the box
            ' about as wide in km; at 60 degrees latitude it is 20 degrees. Near the poles it is
            ' capped at 179.
            laenge = Math.Round(10 / Math.Cos(latrad), 0)
            If laenge > 179 Then laenge = 179
        Else
            laenge = 179
        End If

expand:
        llon1 = Fix(Math.Round(longitude - laenge, 0))
        ulon1 = Fix(Math.Round(longitude + laenge, 0))

        ' Wrapping ulon1 past 180 or llon1 past -180 can make llon1 > ulon1. The box then crosses the 180 degree
        ' meridian, and the filter joins both sides with OR.
        If ulon1 > 180 Then ulon1 = ulon1 - 360
        If llon1 < -180 Then llon1 = llon1 + 360

        ' The rectangle in which the stations are searched is now defined.

        If llon1 > ulon1 Then
            db1 = "lat > " & llat & _
                  " and lat < " & ulat & _
                  " and (lon > " & llon1 & " or lon < " & ulon1 & ")"
        Else
            db1 = "lat > " & llat & _
                  " and lat < " & ulat & _
                  " and lon > " & llon1 & " and lon < " & ulon1
        End If

        ' Find all stations within the given search-rectangle
        ' and sort the returned table according the station_number

        Dim sel1, sel2 As String
        sel1 = db1 : sel2 = "wmonr DESC"
        ' Select filters and sorts in memory, and both tables get the same filter and sort.
        mr = station.Select(sel1, sel2, DataViewRowState.CurrentRows)
        mr1 = station2.Select(sel1, sel2, DataViewRowState.CurrentRows)

        ' At first their is no station
        nstat = 0

        ' For all stations found compute the distance to the location
        If (mr.Length > 0) Then
            zs = -1
            Do While zs <> mr.Length - 1
                zs = zs + 1
                ' If the value of position/height is not empty
                If Not IsDBNull(mr(zs)(4)) Then


                    rbr = DGTORD * CSng(mr(zs)("lat"))
                    rla = DGTORD * CSng(mr(zs)("lon"))
                    sinrla = Math.Sin(rla)
                    cosrla = Math.Cos(rla)
                    sinlon = Math.Sin(lonrad)
                    coslon = Math.Cos(lonrad)
                    sinrbr = Math.Sin(rbr)
                    cosrbr = Math.Cos(rbr)
                    sinlat = Math.Sin(latrad)
                    coslat = Math.Cos(latrad)
                    ' rsg is the chord between the two points on a unit sphere, and 2*asin(rsg/2)
                    ' turns it into the central angle in radians.
                    rsg = Math.Sqrt((cosrbr * sinrla - coslat * sinlon) ^ 2 + (cosrbr * cosrla - coslat * coslon) ^ 2 + (sinrbr - sinlat) ^ 2)
                    bogenmass_laenge = 2 * Math.Asin((rsg / 2))

                    If bogenmass_laenge < 0 Then
                        bogenmass_laenge = -(bogenmass_laenge)
                    End If
                    If bogenmass_laenge > ((Math.PI / 2)) Then
                        bogenmass_laenge = bogenmass_laenge - (Math.PI / 2)
                    End If


                    ' Distance in km combines the great-circle arc times an Earth radius of 6378
                    ' km with a tenth of the altitude difference, added in quadrature. For
                    ' example, 1 degree of arc (about 111 km) and 500 of altitude difference give
                    ' sqrt(111^2 + 50^2), about 122.
                    abst = Math.Sqrt((bogenmass_laenge * 6378) ^ 2 + (0.1 * (mr(zs)("alt") - altitude)) ^ 2)

                Else
                    abst = radmax
                End If

                ' filling the arealdis()-array
                ' either we found a valid station at the location
                ' or we fill the array with the data

                If abst <= 5 Then ' nice case: we found a valid station at the location

                    ' A station within 5 km is used as it stands. Its profile is copied straight
                    ' into rdt and the interpolation is skipped.
                    stid(0) = mr(zs)("wmonr")
                    realdis(0) = abst
                    rdt(0) = mr(zs)("wmonr")
                    rdt(1) = mr(zs)("lon")
                    rdt(2) = mr(zs)("lat")
                    rdt(3) = mr(zs)("alt")


                    ' rdt keeps wmonr, lon, lat and alt in 0..3, Feld5..Feld160 of the first table
                    ' in 4..159, and Feld5..Feld164 of the second table in 160..319. rdt is never
                    ' sized here, so it must already reach index 319.
                    For nrec = 5 To 160
                        rdt(nrec - 1) = mr(zs)("Feld" & nrec)
                    Next nrec

                    For nrec = 5 To 164
                        ' mr1 is indexed with the row number from mr. Both tables must therefore
                        ' hold the same stations, so that the same filter and sort line them up
                        ' row by row.
                        rdt(nrec + 155) = mr1(zs)("Feld" & nrec)
                    Next nrec

                    nstat = 1
                    GoTo 15

                ElseIf abst < radmax And nstat < 1000 Then
                    ' we found a correct station
                    ' store the date in the array astid() and arealdis()
                    nstat = nstat + 1
                    ' nstat stays below 1000 here, so the index never passes the 999 bound of
                    ' astid and arealdis.
                    astid(nstat - 1) = mr(zs)("wmonr")
                    arealdis(nstat - 1) = abst
                End If
            Loop

        End If


        If (nstat > 5) Then
            'sort station array with distances (sortdis) and name array (sortid)
            Dim sortdis(nstat - 1) As Single, sortid(nstat - 1) As String
            Array.Copy(arealdis, sortdis, nstat)
            Array.Copy(astid, sortid, nstat)

            ' Array.Sort reorders sortid together with the distances. realdis(0) and stid(0) are
            ' the nearest station only on this branch, when more than 5 were found.
            Array.Sort(Of Single, String)(sortdis, sortid)

            ' assign at most 6 lines filled with the sorted values to the output arrays:
            If nstat > 6 Then nstat = 6
            Array.Copy(sortdis, realdis, nstat)
            Array.Copy(sortid, stid, nstat)

        ElseIf nstat > 0 Then
            Array.Copy(arealdis, realdis, nstat)
            Array.Copy(astid, stid, nstat)
        ElseIf radmax < 3000 Then
            ' No station was found within 1000 km, so the search widens to 3000 km with a 30
            ' degree box and runs again.
            radmax = 3000
            llat = Fix(Math.Round(latitude - 30, 0))
            ulat = Fix(Math.Round(latitude + 30, 0))
            If Math.Cos(latrad) > 0.01 Then
                laenge = Math.Round(30 / Math.Cos(latrad), 0)
                If laenge > 179 Then laenge = 179
            Else
                laenge = 179
            End If
            GoTo expand
        ElseIf radmax < 5000 Then
            ' The search widens further to 5000 km with a 45 degree box.
            radmax = 5000
            llat = Fix(Math.Round(latitude - 45, 0))
            ulat = Fix(Math.Round(latitude + 45, 0))
            If Math.Cos(latrad) > 0.01 Then
                laenge = Math.Round(45 / Math.Cos(latrad), 0)
                If laenge > 179 Then laenge = 179
            Else
                laenge = 179
            End If
            GoTo expand

            ' now we have a station list of <=6 "real stations".
        End If
        '**********************************************************
        ' fill the array ltdistr with the profiles of the stations found.
        '*************************************************************
        For zsd = 0 To nstat - 1
            ' search the date for station stid(zsd)
            db1 = "wmonr = " & stid(zsd)

            sel1 = db1 : sel2 = "wmonr DESC"
            mr = station.Select(sel1, sel2, DataViewRowState.CurrentRows)
            mr1 = station2.Select(sel1, sel2, DataViewRowState.CurrentRows)

            If mr.Length > 0 Then
                ' The header fields of rdt come from stid(0).
                If zsd = 0 Then
                    rdt(0) = mr(0)("wmonr")
                    rdt(1) = mr(0)("lon")
                    rdt(2) = mr(0)("lat")
                    rdt(3) = mr(0)("alt")
                End If

                For nrec = 5 To 160
                    ltdistr(zsd, nrec - 1) = mr(0)("Feld" & nrec)
                Next nrec
                For nrec = 5 To 164
                    ltdistr(zsd, nrec + 155) = mr1(0)("Feld" & nrec)
                Next nrec
            End If
        Next zsd

        ' interpolate the profiles of the stations with weights depending on
        ' the distances in the realdis array.

        melde = False

        'get sum of weighting factors

        tsum = 0.0

        For zsd = 0 To nstat - 1
            ' Distances of 5 km or less leave the routine earlier, so q is never zero here.
            kreisfrequenz = realdis(zsd) / radmax
            tsum = (tsum + (((1 - kreisfrequenz) ^ 2) / (kreisfrequenz ^ 2)))
        Next zsd
        ' begin of loop over the fields:

        For nrec = 4 To 319

            ltsum = 0.0

            ' begin of loop over stations to be considered

            For zsd = 0 To nstat - 1


                ' CC compute weighting factor per station --> dtr
                kreisfrequenz = realdis(zsd) / radmax
                ' Weights are ((1 - q)^2 / q^2) / tsum with q = distance / radmax, so they sum to
                ' 1. With radmax 1000, a station at 100 km weighs 81 and one at 500 km weighs 1
                ' before normalising. A station at radmax gets zero weight.
                dtr = (((1 - kreisfrequenz) ^ 2) / (kreisfrequenz ^ 2)) / tsum
                'ltsum is supposed to hold the interpolated value
                ltsum = ltsum + ltdistr(zsd, nrec) * dtr
            Next zsd


            ' Fill data in the shortterm array for final interpolation
            ' --------------------------------------------------------
            rdt(nrec) = ltsum
        Next nrec

15:
    End Sub


    Friend Function variability(G3a As Single, G3b As Single, G3c As Single, Z3a As Single, Z3b As Single, Z3c As Single, C3a As Single, C3b As Single, C3c As Single) As Single
        ' G3a/B/C are the three stations direction from the central point
        ' Z3a/b/c are the distances from the stations
        ' C3a/b/c are the weights of the stations
        ' the returned value is the estimated variability
        ' variability is a low when there are many stations around
        ' variability is a high only if there are few stations considered which
        ' have a very different direction from the central point
        ' Here we found a problem if there is no station within 90 deg from the
        ' central point. Here the returned value should be minimum the +90 deg station
        ' hence it is is (theoretically) infinity from all other stations which are
        ' less than 90 deg away from the central point
        '
        ' used by get_parameters
        '
        ' local Variables
        ' ---------------
        ' dg:         local copy of G3a,G3b,G3c
        ' dz:         local copy of Z3a,Z3b,Z3c
        ' dc:         local copy of C3a,C3b,C3c
        ' dv:         local output of variability

        Dim dg(2), dc(2), dz(2) As Single
        Dim i As Short
        Dim dv() As Single

        dg(0) = G3a : dg(1) = G3b : dg(2) = G3c
        dz(0) = Z3a : dz(1) = Z3b : dz(2) = Z3c
        dc(0) = C3a : dc(1) = C3b : dc(2) = C3c

        ReDim dv(2)

        '
        ' The direction (G) is forced to be linear with distance
        ' (to take into account that big weigths may happen only
        ' to small close by station far away from the point),
        ' then the direction is converted into an adimensional
        ' value/180 (if c(i) have an entry in metres, the adimensional
        ' factor put in dv() is the metres distance from the
        ' central spot of the two stations under consideration).

        If dg(1) < 1.0 Or dz(1) > Math.PI / 2 Then
            ' dz is in radians, as it is converted later with RDTODG degrees per radian. A
            ' middle direction below 1 or a middle station more than 90 degrees away returns 0.
            variability = 0.0
            Exit Function
        Else
            For i = 0 To 2
                If dc(i) > 0.0 Then
                    dv(i) = dg(i) / dc(i)
                Else
                    ' -999 flags a station with no positive weight. The tests below treat such a
                    ' station, or one 85 degrees or more away, as missing. Otherwise they return
                    ' the RMS of the two neighbouring differences; for example, dv = 10, 20, 40
                    ' gives sqrt((100 + 400) / 2), about 15.8.
                    dv(i) = -999
                End If
            Next i
        End If

        ' CC exception-handling if there is only one good station --> keep a
        ' better in mind the case of west-Greenland (variability should not
        ' be much lower than 1) and may be debugged better on a site in the
        ' middle of Sweden (e.g. SMHI)

        If dv(0) < -998.0 And dv(2) < -998.0 Then
            ' both west and east
            variability = 0.0
        ElseIf dv(0) < -998.0 Or dz(0) * RDTODG >= 85.0 Then
            ' just west
            variability = Math.Abs(dv(2) - dv(1))
        ElseIf dv(2) < -990.0 Or dz(2) * RDTODG >= 85.0 Then
            ' just east
            variability = Math.Abs(dv(1) - dv(0))
        Else
            ' Variability is then returned
            variability = Math.Sqrt((((dv(1) - dv(0)) ^ 2) + ((dv(2) - dv(1)) ^ 2)) / 2.0)

        End If


    End Function


    Sub sd_astronom_gen()
        '
        '
        ' called by model_main
        '
        ' Computes the total number of sunshine hours for each month of the
        ' year (used for moistenning process in the soil).
        '

        Dim loop_m As Short

        ' sda(12) accumulates the yearly total over the 12 months.
        sda(12) = 0
        For loop_m = 0 To 11
            dpm = Sonne.DaysPerMonth(loop_m)
            sda(loop_m) = 0
            For dofm = 0 To dpm - 1
                dofy = dofm + tnr(loop_m + 1, sy(loop_m + 1))
                ' ktdmax uses the actual day index, set before dofy is moved to mid-month.
                ktdmax(dofy) = 1.02
                ' dofy is reset to day 15 of the month, so every day of the month takes the
                ' mid-month value and writes the same sdaday entry. A 12 h day thus gives 372 h
                ' for a 31-day month.
                dofy = 15 + tnr(loop_m + 1, sy(loop_m + 1))
                Sonne.SetDay(dofy)
                If (d > 0 And latitude > 0 And Sonne.Wss() = 0) Or (d < 0 And latitude < 0 And Sonne.Wss() = 0) Then
                    sdaday(dofy) = 24
                Else
                    ' A Wss() of pi/2 gives 12 h.
                    sdaday(dofy) = (24 * (Sonne.Wss() / Math.PI))
                End If
                sda(loop_m) = sda(loop_m) + sdaday(dofy)
            Next dofm
            sda(12) = sda(12) + sda(loop_m)
        Next loop_m

    End Sub

  
End Module
