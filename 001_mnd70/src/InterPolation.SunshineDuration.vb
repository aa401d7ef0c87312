' Interpolates twelve monthly sunshine-duration values and their sum into the shared sdi array for
' the current location (latitude, longitude, latrad, lonrad, altitude), using stations from the
' "sunshine" table of the user's database. It first widens a latitude/longitude box in steps until
' the table yields more than ten candidate rows, computes a height-adjusted distance to each
' candidate, and keeps those inside the step's radius delati. A station at distance 1 or less is
' used on its own. Otherwise up to six stations are combined by inverse-distance weighting, and
' each value can be shifted by per-month offsets from sdkorr.txt. NStatSDFlag reports the station
' count, 99 for a single coincident station, or 0 with all values set to -999 on failure.
Option Strict Off
Option Explicit On

Imports System.Data.OleDb
Partial Module InterPolation

    ''' <summary>
    ''' Control flows through numbered labels: 0 to 4 widen the search, 5 selects and weights
    ''' stations, 6 handles a coincident station, 7 marks everything missing and 8 is the single
    ''' exit.
    ''' </summary>
    Friend Sub SdInterPolGeo()
        Dim distdum As Single

        Dim NStat As Int16
        Dim NStatSD As Int16

        ' Candidate buffers are indexed in parallel by recordcount-1 and are enlarged at label 5
        ' when more rows come back than they hold.
        Dim sc(120) As Single
        Dim Dstatnr(120) As String

        ' These hold at most six stations, which matches the cap applied to recordcount before
        ' weighting.
        Dim dstatdistsort(6) As Single

        Dim frq As Double

        Dim delong As Single
        Dim delati As Single
        Dim stationswert As Single
        Dim sinteil As Single
        Dim dstatwertgew As Single

        Dim kanal As Int16

        Dim rdum As Single
        Dim fdum As Int16
        Dim i, j, k, l, m As Int16
        Dim irec As Integer
        Dim n As Int16
        Dim sqansatz As Single
        Dim dflat(6), dflong(6) As Single
        Dim statlat(120), statlong(120) As Single
        Dim statalt(120) As Int16
        Dim dstatalt(120) As Int16
        Dim index1(120) As Int16
        Dim statdist(120), statwert(120) As Single
        ' Holds the six per-station monthly values; index n follows dstatdistsort and Dstatnrs.
        Dim dstatwert(5) As Single


        Dim Dstatsd As Single
        Dim Dstatnrs(120) As String
        Dim dum() As Single
        Dim dumnr() As String

        Dim latrate, longrate As Single
        Dim sinlongst, coslongst, sinlongsd, coslongsd As Single
        Dim sinlatst, coslatst, sinlatsd, coslatsd As Single
        Dim DistanceRad, ankfakt, dstatdiffgew As Single


        '************************************************
        '08-2000, added some lines to read in missing sdkorr.txt values
        Dim mistsdinterpol As Single
        Dim zeile As Int16
        Dim statdum As Double
        Dim kanaelekorr As Int16
        Dim sdkorr As Boolean

        '************************************************
        Dim FileDum As Int16
        Dim LogBuch As Boolean
        '*************************************************

        Dim recordcount As Int16

        Dim sqdistance As Single

        '***********************************************************************

        Dim Query As String
        Dim opnstations, opndata, conn As String
        Dim conmq As OleDbConnection
        Dim configuration As String
        Dim myobjDAll1 As DataRow()
        Dim myobjDStat As DataRow()

        Dim sql, expression, sortOrder As String
        Dim sdstr As String

        ' The whole sunshine table is loaded once and filtered in memory with DataTable.Select, so
        ' the connection only needs to stay open for the two Fill calls.
        opnstations = globaldefinitions.userdir & "dat2010pw.mdb"
        conn = "Provider=Microsoft.Jet.OleDb.4.0;Data Source=" & opnstations & ";Jet OLEDB:Database Password=DB_PASSWORD;"


        Dim kanaldum(12) As Single


        Try
            conmq = New OleDbConnection(conn)
            conmq.Open()
            Dim lowerlongtemp As Int16
            Dim hilongtemp As Int16

            'read data
            sql = "SELECT * FROM sunshine"
            Dim dataad As New OleDbDataAdapter(sql, conmq)
            Dim datads As Object = New DataTable("data")
            dataad.Fill(datads)

            'read stations
            sql = "SELECT * FROM mn70_stations"
            Dim stationsad As New OleDbDataAdapter(sql, conmq)
            Dim stationsds As Object = New DataTable("stations")
            stationsad.Fill(stationsds)


            'close database
            conmq.Close()
            'entweder nen Fehler Absetzen, oder warten bis der Fehler kommt


            '************************************************
            sdi(12) = 0


            ' delati is both the acceptance radius for a station and the divisor that normalises
            ' distances in the weighting, so each search step sets it together with its box size.
            delati = 200

            'Extraktion der unterschiedlichen Datenbereiche !

            Dim lowerlati As Int16
            Dim hilati As Int16

            ' The box is rounded to whole degrees and the filter uses strict comparisons, e.g.
            ' latitude 50.3 gives lat > 48 and lat < 52.
            lowerlati = Fix(Math.Round(latitude - 2, 0))
            hilati = Fix(Math.Round(latitude + 2, 0))

            ' The longitude half-width grows as 1/cos(latitude) so the box keeps roughly the same
            ' east-west extent, e.g. at 60 degrees cos is 0.5 and delong becomes 4. Near the poles
            ' it is capped at 179 to keep the box within one turn of the globe.
            If (Math.Cos(latrad) > 0.01) Then
                delong = Math.Round(2 / Math.Cos(latrad), 0)
                If delong > 179 Then
                    delong = 179
                End If
            Else
                delong = 179
            End If


            ' The bounds are folded back into -180..180; when the box crosses the 180 meridian the
            ' lower bound ends up above the upper one.
            lowerlongtemp = Fix(Math.Round(longitude - delong, 0))
            hilongtemp = Fix(Math.Round(longitude + delong, 0))

            If (hilongtemp > 180) Then
                hilongtemp = hilongtemp - 360
            End If
            If (lowerlongtemp < -180) Then
                lowerlongtemp = lowerlongtemp + 360
            End If

            ' A wrapped box needs OR instead of AND, e.g. longitude 178 with delong 4 gives hi
            ' 182, folded to -178, and low 174, so the filter becomes lon > 174 or lon < -178.
            If lowerlongtemp > hilongtemp Then
                expression = "lat > " & lowerlati & " and lat < " & hilati & " and (lon > " & lowerlongtemp & " or lon < " & hilongtemp & ")"
            Else
                expression = "lat > " & lowerlati & " and lat < " & hilati & " and lon > " & lowerlongtemp & " and lon < " & hilongtemp
            End If

            ' Rows come back in descending wmonr order, which is the order used later when five or
            ' fewer stations are kept unsorted.
            sortOrder = "wmonr DESC"
            myobjDAll1 = datads.Select(expression, sortOrder, DataViewRowState.CurrentRows)

            ' 0 Stuck
            ' 1 Stuck
            ' 2 Stuck

            If myobjDAll1.Length <= 1 Then GoTo 1
            ' One row or none skips straight to the 5 degree step; more than ten rows is enough
            ' and goes to station selection, otherwise the 3 degree step runs next.
            If myobjDAll1.Length > 10 Then GoTo 5

0:          delati = 300
            ' Same box logic with a 3 degree half-height and radius 300; each later label repeats
            ' it with larger values.
            lowerlati = Fix(Math.Round(latitude - 3, 0))
            hilati = Fix(Math.Round(latitude + 3, 0))

            If (Math.Cos(latrad) > 0.01) Then
                delong = Math.Round(3 / Math.Cos(latrad), 0)
                If delong > 179 Then
                    delong = 179
                End If
            Else
                delong = 179
            End If

            lowerlongtemp = Fix(Math.Round(longitude - delong, 0))
            hilongtemp = Fix(Math.Round(longitude + delong, 0))

            If (hilongtemp > 180) Then
                hilongtemp = hilongtemp - 360
            End If
            If (lowerlongtemp < -180) Then
                lowerlongtemp = lowerlongtemp + 360
            End If

            If lowerlongtemp > hilongtemp Then
                expression = "lat > " & lowerlati & " and lat < " & hilati & " and (lon > " & lowerlongtemp & " or lon < " & hilongtemp & ")"
            Else
                expression = "lat > " & lowerlati & " and lat < " & hilati & " and lon > " & lowerlongtemp & " and lon < " & hilongtemp
            End If

            sortOrder = "wmonr DESC"
            myobjDAll1 = datads.Select(expression, sortOrder, DataViewRowState.CurrentRows)

            If myobjDAll1.Length > 10 Then GoTo 5
1:          delati = 500
            ' Half-height 5 degrees, radius 500.
            lowerlati = Fix(Math.Round(latitude - 5, 0))
            hilati = Fix(Math.Round(latitude + 5, 0))

            If (Math.Cos(latrad) > 0.01) Then
                delong = Math.Round(5 / Math.Cos(latrad), 0)
                If delong > 179 Then
                    delong = 179
                End If
            Else
                delong = 179
            End If


            lowerlongtemp = Fix(Math.Round(longitude - delong, 0))
            hilongtemp = Fix(Math.Round(longitude + delong, 0))

            If (hilongtemp > 180) Then
                hilongtemp = hilongtemp - 360
            End If
            If (lowerlongtemp < -180) Then
                lowerlongtemp = lowerlongtemp + 360
            End If

            If lowerlongtemp > hilongtemp Then
                expression = "lat > " & lowerlati & " and lat < " & hilati & " and (lon > " & lowerlongtemp & " or lon < " & hilongtemp & ")"
            Else
                expression = "lat > " & lowerlati & " and lat < " & hilati & " and lon > " & lowerlongtemp & " and lon < " & hilongtemp
            End If


            sortOrder = "wmonr DESC"
            myobjDAll1 = datads.Select(expression, sortOrder, DataViewRowState.CurrentRows)
            If myobjDAll1.Length > 10 Then GoTo 5

2:          delati = 1000
            ' Half-height 10 degrees, radius 1000.
            lowerlati = Fix(Math.Round(latitude - 10, 0))
            hilati = Fix(Math.Round(latitude + 10, 0))

            If (Math.Cos(latrad) > 0.01) Then
                delong = Math.Round(10 / Math.Cos(latrad), 0)
                If delong > 179 Then
                    delong = 179
                End If
            Else
                delong = 179
            End If

            lowerlongtemp = Fix(Math.Round(longitude - delong, 0))
            hilongtemp = Fix(Math.Round(longitude + delong, 0))

            If (hilongtemp > 180) Then
                hilongtemp = hilongtemp - 360
            End If
            If (lowerlongtemp < -180) Then
                lowerlongtemp = lowerlongtemp + 360
            End If

            If lowerlongtemp > hilongtemp Then
                expression = "lat > " & lowerlati & " and lat < " & hilati & " and (lon > " & lowerlongtemp & " or lon < " & hilongtemp & ")"
            Else
                expression = "lat > " & lowerlati & " and lat < " & hilati & " and lon > " & lowerlongtemp & " and lon < " & hilongtemp
            End If


            sortOrder = "wmonr DESC"
            myobjDAll1 = datads.Select(expression, sortOrder, DataViewRowState.CurrentRows)
            If myobjDAll1.Length > 10 Then GoTo 5

3:          delati = 2000
            ' Half-height 20 degrees, radius 2000.
            lowerlati = Fix(Math.Round(latitude - 20, 0))
            hilati = Fix(Math.Round(latitude + 20, 0))

            If (Math.Cos(latrad) > 0.01) Then
                delong = Math.Round(20 / Math.Cos(latrad), 0)
                If delong > 179 Then
                    delong = 179
                End If
            Else
                delong = 179
            End If

            lowerlongtemp = Fix(Math.Round(longitude - delong, 0))
            hilongtemp = Fix(Math.Round(longitude + delong, 0))

            If (hilongtemp > 180) Then
                hilongtemp = hilongtemp - 360
            End If
            If (lowerlongtemp < -180) Then
                lowerlongtemp = lowerlongtemp + 360
            End If

            If lowerlongtemp > hilongtemp Then
                expression = "lat > " & lowerlati & " and lat < " & hilati & " and (lon > " & lowerlongtemp & " or lon < " & hilongtemp & ")"
            Else
                expression = "lat > " & lowerlati & " and lat < " & hilati & " and lon > " & lowerlongtemp & " and lon < " & hilongtemp
            End If

            sortOrder = "wmonr DESC"
            myobjDAll1 = datads.Select(expression, sortOrder, DataViewRowState.CurrentRows)
            If myobjDAll1.Length > 10 Then GoTo 5

4:          delati = 3000
            ' Last step, half-height 30 degrees, radius 3000; its result goes to label 5 however
            ' many rows it returns.
            lowerlati = Fix(Math.Round(latitude - 30, 0))
            hilati = Fix(Math.Round(latitude + 30, 0))

            If (Math.Cos(latrad) > 0.01) Then
                delong = Math.Round(30 / Math.Cos(latrad), 0)
                If delong > 179 Then
                    delong = 179
                End If
            Else
                delong = 179
            End If

            lowerlongtemp = Fix(Math.Round(longitude - delong, 0))
            hilongtemp = Fix(Math.Round(longitude + delong, 0))

            If (hilongtemp > 180) Then
                hilongtemp = hilongtemp - 360
            End If
            If (lowerlongtemp < -180) Then
                lowerlongtemp = lowerlongtemp + 360
            End If

            If lowerlongtemp > hilongtemp Then
                expression = "lat > " & lowerlati & " and lat < " & hilati & " and (lon > " & lowerlongtemp & " or lon < " & hilongtemp & ")"
            Else
                expression = "lat > " & lowerlati & " and lat < " & hilati & " and lon > " & lowerlongtemp & " and lon < " & hilongtemp
            End If

            sortOrder = "wmonr DESC"
            myobjDAll1 = datads.Select(expression, sortOrder, DataViewRowState.CurrentRows)

5:          recordcount = 0

            ' Only the candidate buffers are enlarged; arrays sized for six stations stay as they
            ' are.
            If myobjDAll1.Length > sc.Length Then
                ReDim sc(myobjDAll1.Length - 1), Dstatnr(myobjDAll1.Length - 1), statlat(myobjDAll1.Length - 1), statlong(myobjDAll1.Length - 1), statalt(myobjDAll1.Length - 1), dstatalt(myobjDAll1.Length - 1)
            End If
            If myobjDAll1.Length > 0 Then
                For irec = 0 To myobjDAll1.Length - 1
                    ' A row whose fifth column is null is marked missing through Dstatsd = -999
                    ' and cannot be accepted below.
                    If Not IsDBNull(myobjDAll1(irec).Item(4)) Then
                        latrate = DGTORD * CSng(myobjDAll1(irec)("lat"))
                        longrate = DGTORD * CSng(myobjDAll1(irec)("lon"))
                        sinlongst = Math.Sin(longrate)
                        coslongst = Math.Cos(longrate)
                        sinlongsd = Math.Sin(lonrad)
                        coslongsd = Math.Cos(lonrad)
                        sinlatst = Math.Sin(latrate)
                        coslatst = Math.Cos(latrate)
                        sinlatsd = Math.Sin(latrad)
                        coslatsd = Math.Cos(latrad)

                        ' Chord length between the two points as unit vectors built from latitude
                        ' and longitude.
                        sqdistance = Math.Sqrt((coslatst * sinlongst - coslatsd * sinlongsd) ^ 2 + (coslatst * coslongst - coslatsd * coslongsd) ^ 2 + (sinlatst - sinlatsd) ^ 2)

                        ' Turns the chord into the central angle in radians: angle =
                        ' 2*asin(chord/2).
                        DistanceRad = 2 * Math.Asin(sqdistance / 2)

                        If DistanceRad < 0 Then
                            DistanceRad = -DistanceRad
                        End If

                        If DistanceRad > Math.PI / 2 Then
                            DistanceRad = DistanceRad - Math.PI / 2
                        End If

                        ' Distance penalty for latitude offset: one plus 0.3 per degree of
                        ' latitude difference, scaled by one plus the mean sine of the two
                        ' latitudes.
                        ankfakt = 1 + 0.3 * Math.Abs(latrad - latrate) * RDTODG * (1 + (sinlatst + sinlatsd) / 2)

                        ' Effective distance combines the great-circle term DistanceRad*6378 with
                        ' 0.4 times the height difference, then multiplies by ankfakt.
                        sqansatz = ankfakt * Math.Sqrt((DistanceRad * 6378) ^ 2 + (0.4 * (myobjDAll1(irec)("alt") - altitude)) ^ 2)

                        ' Column sd3 is read only to check that the station has data; the monthly
                        ' values are fetched again per month further down.
                        If sqansatz < delati Then
                            Dstatsd = myobjDAll1(irec)("sd3")
                        End If

                    Else
                        Dstatsd = -999
                    End If

                    ' A station at effective distance 1 or less with valid data replaces any
                    ' collected list and is handled alone at label 6.
                    If (sqansatz <= 1 And Dstatsd > -990) Then

                        Dstatnrs(0) = myobjDAll1(irec)("wmonr")
                        dstatdistsort(0) = sqansatz
                        dflat(0) = myobjDAll1(irec)("lat")
                        dstatalt(0) = myobjDAll1(irec)("alt")
                        dflong(0) = myobjDAll1(irec)("lon")
                        recordcount = 1
                        GoTo 6
                    End If

                    ' Stations inside the radius with valid data are appended in table order, so
                    ' before sorting, index 0 is the highest wmonr, not the nearest.
                    If (sqansatz < delati And Dstatsd > -990) Then
                        recordcount = recordcount + 1
                        Dstatnr(recordcount - 1) = myobjDAll1(irec)("wmonr")
                        sc(recordcount - 1) = sqansatz
                        statlat(recordcount - 1) = myobjDAll1(irec)("lat")
                        statalt(recordcount - 1) = myobjDAll1(irec)("alt")
                        statlong(recordcount - 1) = myobjDAll1(irec)("lon")
                    End If

                Next irec

            End If


            ' No usable station widens the search one step; after the 3000 radius step the result
            ' is all missing at label 7.
            If recordcount = 0 Then
                'all stations missing, return missing data
                Select Case delati
                    Case 200 To 300
                        GoTo 1
                    Case 500
                        GoTo 2
                    Case 1000
                        GoTo 3
                    Case 2000
                        GoTo 4
                    Case 3000
                        GoTo 7
                End Select
            End If

            ' Fewer than three stations retries only the two smallest radii; from 500 upward one
            ' or two stations are accepted.
            If recordcount < 3 Then
                Select Case delati
                    Case 200
                        GoTo 0
                    Case 300
                        GoTo 1
                End Select
            End If

            ' With more than five stations the list is sorted by distance and cut to the six
            ' nearest; with five or fewer it stays in table order.
            If recordcount > 5 Then


                ReDim dum(recordcount - 1)
                ReDim dumnr(recordcount - 1)
                Array.Copy(sc, dum, recordcount)
                Array.Copy(Dstatnr, dumnr, recordcount)


                ' Array.Sort with a second array reorders the station numbers together with their
                ' distances.
                Array.Sort(dum, dumnr)
                Dim stringind As Int16
                For i = 0 To recordcount - 1
                    ' Altitudes were not carried through the sort, so each one is found again
                    ' through the station number's position in Dstatnr.
                    stringind = Array.IndexOf(Dstatnr, dumnr(i))
                    dstatalt(i) = statalt(stringind)
                Next i

                If recordcount > 6 Then
                    recordcount = 6
                End If

                Array.Copy(dum, dstatdistsort, recordcount)
                Array.Copy(dumnr, Dstatnrs, recordcount)

            Else
                'careful!!
                If recordcount > 0 Then

                    ' Unsorted path: distances, station numbers and altitudes are copied in the
                    ' order they were collected.
                    Array.Copy(sc, dstatdistsort, recordcount)
                    Array.Copy(Dstatnr, Dstatnrs, recordcount)

                    Array.Copy(statalt, dstatalt, recordcount)
                End If

            End If

            'add new files to module in the format "Stationsnummer, sd deviation 1-12 for every month"
            'ordner de datei neu.


            'read in additional sd factors for missing data, every month
            'user local file


            Try
                ' sdkorr.txt is read as comma-separated records of a station number followed by
                ' twelve monthly offsets.
                fdum = FreeFile()
                sdkorr = False
                FileOpen(fdum, datadir & "sdkorr.txt", OpenMode.Input)

                i = 0
                Do While Not EOF(fdum) ' Loop bis Dateiende
                    i = i + 1
                    ' kanaldum is overwritten record by record; its values matter only when the
                    ' loop stops on a match.
                    Input(fdum, statdum)
                    For k = 0 To 11
                        Input(fdum, kanaldum(k))
                    Next k

                    ' Only the record for Dstatnrs(0) is used, and its offsets are later added to
                    ' every station's value for that month.
                    If statdum = Dstatnrs(0) Then
                        sdkorr = True
                        Exit Do
                    End If
                Loop
                FileClose(fdum)
            Catch ex As Exception
                Dim errtext2 As String = ex.Message
                FileClose(fdum)
                ' The rethrown error reaches the outer Catch, which sets all months to -999.
                Throw New Exception(ex.Message)

            End Try


            'Anpassung der Gewichtungsmasse. Dreieck mit der Breite 20 Grad.
            For kanal = 0 To 11

                NStatSD = 0
                sinteil = 0

                ' Each of the selected stations is looked up again by wmonr to read its value for
                ' column sd1..sd12 of the current month.
                For n = 0 To recordcount - 1
                    dstatwert(n) = -999

                    sdstr = "wmonr = " & Dstatnrs(n)
                    sortOrder = "wmonr DESC"
                    myobjDStat = datads.Select(sdstr, sortOrder, DataViewRowState.CurrentRows)


                    If myobjDStat.Length > 0 Then
                        dstatwert(n) = myobjDStat(0).Item("sd" & CStr(kanal + 1))
                        If sdkorr Then
                            dstatwert(n) = dstatwert(n) + kanaldum(kanal)
                        End If

                    Else
                        dstatwert(n) = -999 'noch fehlend ???
                    End If
                    ' The normalised distance d lies between 0 and 1 for accepted stations, since
                    ' each passed sqansatz < delati.
                    dstatdiffgew = dstatdistsort(n) / delati


                    If dstatwert(n) > -100 And dstatdiffgew > 0 Then
                        ' Weight (1-d)^2/d^2 falls steeply with distance, e.g. d = 0.5 gives 1 and
                        ' d = 0.25 gives 9. Values of -100 or less count as missing and add no
                        ' weight.
                        sinteil = sinteil + (1 - dstatdiffgew) ^ 2 / dstatdiffgew ^ 2
                    End If
                Next n

                distdum = 10000
                For i = 0 To recordcount - 1
                    If dstatdistsort(i) > 0 And dstatdistsort(i) < distdum Then
                        distdum = dstatdistsort(i)
                    End If
                Next i

                dstatwertgew = 0
                NStatSD = 0

                'Berechnung der Sicht Stationswerte in Abhaengigkeit der inversen Distanz.

                For i = 0 To recordcount - 1

                    dstatdiffgew = dstatdistsort(i) / delati


                    If (dstatwert(i)) > -100 And dstatdiffgew > 0 Then
                        ' Each value gets 0.001 per unit of height difference between station and
                        ' location, e.g. 500 higher adds 0.5. Stations at 0.25 and 0.5 with values
                        ' 5.0 and 6.0 and no height difference give (5*9 + 6*1)/10 = 5.1.
                        dstatwertgew = dstatwertgew + (dstatwert(i) + (dstatalt(i) - altitude) * 0.001) * ((1 - dstatdiffgew) ^ 2 / dstatdiffgew ^ 2)
                    End If
                Next i

                ' A first station closer than 1 with a value above -80 is taken unweighted;
                ' without any weight the month is -999.
                If (dstatdistsort(0) < 1 And dstatwert(0) > -80) Then
                    Dstatsd = dstatwert(0)
                ElseIf sinteil > 0 Then
                    Dstatsd = dstatwertgew / sinteil
                Else
                    Dstatsd = -999
                End If


                ' Values are rounded to one decimal; sdi(12) adds up the twelve months, missing
                ' ones included.
                sdi(kanal) = Math.Round(Dstatsd, 1)
                NStat = recordcount
                sdi(12) = sdi(12) + sdi(kanal)

            Next kanal
            ' The flag holds the number of stations used, at most six.
            NStatSDFlag = recordcount

            GoTo 8



6:
            ' Coincident station: the same sdkorr.txt lookup as above, for that station only.
            Try
                fdum = FreeFile()
                sdkorr = False
                FileOpen(fdum, datadir & "sdkorr.txt", OpenMode.Input)

                i = 0
                Do While Not EOF(fdum) ' Loop bis Dateiende
                    i = i + 1
                    Input(fdum, statdum)
                    For k = 0 To 11
                        Input(fdum, kanaldum(k))
                    Next k

                    If statdum = Dstatnrs(0) Then
                        sdkorr = True
                        Exit Do
                    End If
                Loop
                FileClose(fdum)
            Catch ex As Exception
                Dim errtext2 As String = ex.Message
                FileClose(fdum) ' Datei schließen
                NStatSDFlag = 0

                Throw New Exception(ex.Message)

            End Try

            ' Each month takes the station's own value plus its offset, with no weighting or
            ' height correction.
            For kanal = 0 To 11
                sdstr = "wmonr = " & Dstatnrs(0)
                sortOrder = "wmonr DESC"
                myobjDStat = datads.Select(sdstr, sortOrder, DataViewRowState.CurrentRows)
                If myobjDStat.Length > 0 Then
                    Dstatsd = myobjDStat(0).Item("sd" & CStr(kanal + 1))
                    If sdkorr Then
                        Dstatsd = Dstatsd + kanaldum(kanal)
                    End If
                Else
                    Dstatsd = -999 'noch fehlend ???
                End If

                sdi(kanal) = Math.Round(Dstatsd, 1)

                sdi(12) = sdi(12) + sdi(kanal)

            Next kanal

            ' 99 tells callers that a single coincident station supplied the values.
            NStatSDFlag = 99

        Catch ex As Exception

            Dim errtext As String = ex.Message
            ' Any failure, including the rethrown file errors, leaves every month and the sum at
            ' -999 and the flag at 0.
            If conmq IsNot Nothing Then conmq.Close()
            For kanal = 0 To 12
                sdi(kanal) = -999
                sdi(12) = -999
            Next
            NStatSDFlag = 0
        End Try

        GoTo 8

7:      For kanal = 0 To 12

            ' Reached only when even the widest search finds no usable station; sdi(12) is covered
            ' by the loop bound of 12.
            sdi(kanal) = -999

        Next

        NStatSDFlag = 0

8:
    End Sub

End Module
