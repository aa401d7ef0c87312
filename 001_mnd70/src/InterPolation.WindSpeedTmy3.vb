' Estimates twelve monthly mean wind speeds and an annual mean for the site at latitude, longitude
' and altitude from nearby stations in database tables, writing them to ffi(0) to ffi(11) and
' ffi(12). Both tables are loaded into memory once per pass. The code then widens a
' latitude/longitude box in steps (±2, 3, 5, 10, 20, 30 degrees) until enough stations lie inside
' the matching distance limit FFMax. When a box yields too few stations, it switches from the tmy3
' tables to the period tables and restarts the search. Each month is an inverse-distance weighted
' mean of up to six stations, corrected for station and site location classes from GetLageF. If
' nothing usable is found or an error occurs, every value becomes -999 and zonalmean_ff is called
' instead.
Imports System.Math
Imports mnd_70.globaldefinitions

Partial Module InterPolation

    ''' <summary>
    ''' Reads the module-level site values (latitude, longitude, latrad, lonrad, altitude, lokal)
    ''' and Period_Adaption. Writes ffi and NStatFFFlag. NStatFFFlag is the number of stations used,
    ''' 99 when one station is closer than 1, and 0 when the zonal fallback is used.
    ''' </summary>
    Friend Sub FFInterPolGeo_tmy3usa()
        'Geographische Interpolation der Windgeschwindigkeit aller Monate aus der tmy3-USA-Tabelle

        Dim nsmax, nsma As Short
        Dim roi, Entfernung, HandRho, cosphi, sinphi, cosphie, sinphie, sinrho, cosrho, coslam, sinlam As Single
        Dim nn As Single
        Dim FFMax As Single
        Dim zwx_bestand, zwx_werte As System.Data.OleDb.OleDbDataAdapter
        Dim zwx_win_timetable, zwx_stations As System.Object
        Dim deZeile(), nkZeile() As System.Data.DataRow
        Dim n, i, ii, i1, pos As Short
        Dim nkma, nkmax As Short
        Dim NStat As Short
        Dim SiNetMin As Single
        Dim hs, rbm As String
        Dim SiNetMin1 As Short
        Dim anz As Integer
        Dim Bedingung As String
        Dim EntfMin As Single

        Dim SiNetKon As String = Nothing
        Dim DatabasePath As String = Nothing
        Dim Connection As System.Data.OleDb.OleDbConnection = Nothing

        Dim LageF As Short
        Dim Sigmaphi As Single
        Dim dkm1 As Single
        Dim Gewicht As Single
        Dim ffgeschw As Single
        Dim ffkorrj As Single
        Dim nmonat As Short
        Dim flag As Boolean = False
        Dim abstand1 As Single

        Dim hierN As String = Nothing

        Dim LageSt(6) As Short
        Dim FF(120) As Short
        Dim StNr(120) As String
        Dim grFf(120) As Single
        Dim Hoehe(120) As Short
        Dim FFfahr(120) As Single
        Dim LageL(120) As Single
        Dim FFOr(120) As String
        ' FF0, grFf0, LageL0 and LokalSt hold at most the six stations finally used, while the
        ' 121-slot arrays collect every candidate from one box search.
        Dim FF0(6) As Single
        Dim grFf0(6) As Single
        Dim FF1(120) As Short
        Dim LageL0(6) As Single
        Dim LokalSt(6) As Single
        Dim FFx(120) As Single
        Dim FFy(120) As Single
        Dim FFkorrf(5) As Single

        ' The database file is read from the user directory, and the same connection string serves
        ' both the tmy3 tables and the period tables.
        DatabasePath = userdir & "dat2010pw.mdb"
        SiNetKon = "Provider=Microsoft.Jet.OleDb.4.0;Data Source=" & DatabasePath & ";Jet OLEDB:Database Password=DB_PASSWORD;"

        ' Offsets added per location class returned by GetLageF, so a class 0 to 3 maps to -1, 0,
        ' 1 or 3. A class outside 0 to 3 would raise an exception and end in the fallback.
        Dim ffkorr(3) As Single
        ffkorr(0) = -1
        ffkorr(1) = 0
        ffkorr(2) = 1
        ffkorr(3) = 3

        Try
            ' flag is set only when Period_Adaption is forced to 1 for a retry, and every exit
            ' path resets Period_Adaption to 0 when flag is set.
            flag = False
            rbm = "SELECT * FROM windspeed_tmy3"
            hierN = "SELECT * FROM mn70_tmy3"
            Do
                ' On a forced retry Period_Adaption has just been set to 1, so the reload takes
                ' windspeed_0009 together with mn70_stations.
                If flag = True Then
                    hierN = "SELECT * FROM mn70_stations"
                    If Period_Adaption = 1 Then
                        rbm = "SELECT * FROM windspeed_0009"
                    ElseIf Period_Adaption = 0 Then
                        rbm = "SELECT * FROM windspeed_6190"
                    Else
                        rbm = "SELECT * FROM windspeed_0009"
                    End If
                End If

                ' The connection is held only while both DataTables are filled. Every later Select
                ' runs against these in-memory tables.
                Connection = New System.Data.OleDb.OleDbConnection(SiNetKon)
                Connection.Open()
                zwx_bestand = New System.Data.OleDb.OleDbDataAdapter(rbm, Connection)
                zwx_win_timetable = New System.Data.DataTable("data")
                zwx_bestand.Fill(zwx_win_timetable)

                zwx_werte = New System.Data.OleDb.OleDbDataAdapter(hierN, Connection)
                zwx_stations = New System.Data.DataTable("stations")
                zwx_werte.Fill(zwx_stations)
                Connection.Close()

                ' ffi(12) is used as the running sum of the monthly values and is divided by 12
                ' after the month loop.
                ffi(12) = 0
                FFMax = 200
                Rem suche nach nächsten relevanten Stationen
                nsmax = Fix(Round(latitude - 2, 0))      'nsma und nsmax enthalten die Koordinatengrenzen des Quadranten, in dem gesucht wird
                nsma = Fix(Round(latitude + 2, 0))
                ' The longitude half-width grows with 1/cos(latitude) so the box covers similar
                ' ground east-west. At 40° it is Round(2/0.766) = 3 degrees. Near the poles it is
                ' capped at 179.
                If Cos(latrad) > 0.01 Then
                    nn = Round(2 / Cos(latrad), 0)
                    If nn > 179 Then nn = 179
                Else : nn = 179
                End If
                nkma = Fix(Round(longitude - nn, 0))
                nkmax = Fix(Round(longitude + nn, 0))
                ' The box is wrapped across the date line. For longitude 178 and nn 3 the bounds
                ' become 175 and 181, and 181 wraps to -179.
                If nkmax > 180 Then nkmax = nkmax - 360
                If nkma < -180 Then nkma = nkma + 360
                ' After wrapping, the lower bound exceeds the upper one, so the box is two
                ' longitude ranges joined by OR (lon > 175 or lon < -179).
                If nkma > nkmax Then
                    hierN = "lat > " & nsmax & " and lat < " & nsma & " and (lon > " & nkma & " or lon < " & nkmax & ")"
                Else
                    hierN = "lat > " & nsmax & " and lat < " & nsma & " and lon > " & nkma & " and lon < " & nkmax
                End If
                Bedingung = hierN
                hs = "wmonr DESC"

                'Durchsuche Quadranten Q1-Q4
                deZeile = zwx_win_timetable.Select(Bedingung, hs, DataViewRowState.CurrentRows)

                ' With at most one row in the tmy3 table, the loop reloads the windspeed_0009 and
                ' mn70_stations tables and repeats the ±2° search. Any other table jumps straight
                ' to the ±5° box.
                If deZeile.Length <= 1 Then
                    If rbm = "SELECT * FROM windspeed_tmy3" Then
                        rbm = "SELECT * FROM windspeed_0009"
                        hierN = "SELECT * FROM mn70_stations"
                        Continue Do
                    End If
                    GoTo L3
                End If

                ' More than 10 rows in a box is taken as enough, and the rows go straight to
                ' distance weighting.
                If deZeile.Length > 10 Then GoTo MND003

                Rem Durchsuche den Bereich Q1-Q4 +/- 3
                FFMax = 300
                nsmax = Fix(Round(latitude - 3, 0))      'nsma und nsmax enthalten die Koordinatengrenzen des Quadranten, in dem gesucht wird
                nsma = Fix(Round(latitude + 3, 0))
                If Cos(latrad) > 0.01 Then
                    nn = Round(3 / Cos(latrad), 0)
                    If nn > 179 Then nn = 179
                Else : nn = 179
                End If
                nkma = Fix(Round(longitude - nn, 0))
                nkmax = Fix(Round(longitude + nn, 0))
                If nkmax > 180 Then nkmax = nkmax - 360
                If nkma < -180 Then nkma = nkma + 360
                If nkma > nkmax Then
                    hierN = "lat > " & nsmax & " and lat < " & nsma & " and (lon > " & nkma & " or lon < " & nkmax & ")"
                Else
                    hierN = "lat > " & nsmax & " and lat < " & nsma & " and lon > " & nkma & " and lon < " & nkmax
                End If
                Bedingung = hierN
                hs = "wmonr DESC"

                'Durchsuche Quadranten Q1-Q4
                deZeile = zwx_win_timetable.Select(Bedingung, hs, DataViewRowState.CurrentRows)
                If deZeile.Length > 10 Then GoTo MND003

                ' After the ±3° box fails on the tmy3 table, the tables are switched before any
                ' wider box is tried.
                If rbm = "SELECT * FROM windspeed_tmy3" Then
                    rbm = "SELECT * FROM windspeed_0009"
                    hierN = "SELECT * FROM mn70_stations"
                    Continue Do
                End If
' The ±5°, ±10°, ±20° and ±30° stages below are also jump targets from the escalation after
' weighting. Each stage raises FFMax with the box size.
L3:

                'Durchsuche den Bereich Q1-Q4 +/- 5
                FFMax = 500
                nsmax = Fix(Round(latitude - 5, 0))      'nsma und nsmax enthalten die Koordinatengrenzen des Quadranten, in dem gesucht wird
                nsma = Fix(Round(latitude + 5, 0))
                If Cos(latrad) > 0.01 Then
                    nn = Round(5 / Cos(latrad), 0)
                    If nn > 179 Then nn = 179
                Else : nn = 179
                End If
                nkma = Fix(Round(longitude - nn, 0))
                nkmax = Fix(Round(longitude + nn, 0))
                If nkmax > 180 Then nkmax = nkmax - 360
                If nkma < -180 Then nkma = nkma + 360
                If nkma > nkmax Then
                    hierN = "lat > " & nsmax & " and lat < " & nsma & " and (lon > " & nkma & " or lon < " & nkmax & ")"
                Else
                    hierN = "lat > " & nsmax & " and lat < " & nsma & " and lon > " & nkma & " and lon < " & nkmax
                End If
                Bedingung = hierN
                hs = "wmonr DESC"

                'Durchsuche Quadranten Q1-Q4
                deZeile = zwx_win_timetable.Select(Bedingung, hs, DataViewRowState.CurrentRows)
                If deZeile.Length > 10 Then GoTo MND003

L4:
                'Durchsuche den Bereich Q1-Q4 +/- 10
                FFMax = 1000
                nsmax = Fix(Round(latitude - 10, 0))      'nsma und nsmax enthalten die Koordinatengrenzen des Quadranten, in dem gesucht wird
                nsma = Fix(Round(latitude + 10, 0))

                If Cos(latrad) > 0.01 Then
                    nn = Round(10 / Cos(latrad), 0)
                    If nn > 179 Then nn = 179
                Else : nn = 179
                End If
                nkma = Fix(Round(longitude - nn, 0))
                nkmax = Fix(Round(longitude + nn, 0))
                If nkmax > 180 Then nkmax = nkmax - 360
                If nkma < -180 Then nkma = nkma + 360
                If nkma > nkmax Then
                    hierN = "lat > " & nsmax & " and lat < " & nsma & " and (lon > " & nkma & " or lon < " & nkmax & ")"
                Else
                    hierN = "lat > " & nsmax & " and lat < " & nsma & " and lon > " & nkma & " and lon < " & nkmax
                End If
                Bedingung = hierN
                hs = "wmonr DESC"
                Rem Nach nächsten Stationen innerhalb der Q1-4 +/- 10 suchen
                deZeile = zwx_win_timetable.Select(Bedingung, hs, DataViewRowState.CurrentRows)
                If deZeile.Length > 10 Then GoTo MND003

L2:
                'Durchsuche den Bereich Q1-4 +/- 20
                FFMax = 2000
                nsmax = Fix(Round(latitude - 20, 0))      'nsma und nsmax enthalten die Koordinatengrenzen des Quadranten, in dem gesucht wird
                nsma = Fix(Round(latitude + 20, 0))
                If Cos(latrad) > 0.01 Then
                    nn = Round(20 / Cos(latrad), 0)
                    If nn > 179 Then nn = 179
                Else : nn = 179
                End If
                nkma = Fix(Round(longitude - nn, 0))
                nkmax = Fix(Round(longitude + nn, 0))
                If nkmax > 180 Then nkmax = nkmax - 360
                If nkma < -180 Then nkma = nkma + 360
                If nkma > nkmax Then
                    hierN = "lat > " & nsmax & " and lat < " & nsma & " and (lon > " & nkma & " or lon < " & nkmax & ")"
                Else
                    hierN = "lat > " & nsmax & " and lat < " & nsma & " and lon > " & nkma & " and lon < " & nkmax
                End If
                Bedingung = hierN
                hs = "wmonr DESC"
                deZeile = zwx_win_timetable.Select(Bedingung, hs, DataViewRowState.CurrentRows)
                If deZeile.Length > 10 Then GoTo MND003
L5:
                'Durchsuche den Bereich Q1-Q4 +/- 30
                FFMax = 3000
                nsmax = Fix(Round(latitude - 30, 0))      'nsma und nsmax enthalten die Koordinatengrenzen des Quadranten, in dem gesucht wird
                nsma = Fix(Round(latitude + 30, 0))
                If Cos(latrad) > 0.01 Then
                    nn = Round(30 / Cos(latrad), 0)
                    If nn > 179 Then nn = 179
                Else : nn = 179
                End If
                nkma = Fix(Round(longitude - nn, 0))
                nkmax = Fix(Round(longitude + nn, 0))
                If nkmax > 180 Then nkmax = nkmax - 360
                If nkma < -180 Then nkma = nkma + 360
                If nkma > nkmax Then
                    hierN = "lat > " & nsmax & " and lat < " & nsma & " and (lon > " & nkma & " or lon < " & nkmax & ")"
                Else
                    hierN = "lat > " & nsmax & " and lat < " & nsma & " and lon > " & nkma & " and lon < " & nkmax
                End If
                Bedingung = hierN
                hs = "wmonr DESC"
                deZeile = zwx_win_timetable.Select(Bedingung, hs, DataViewRowState.CurrentRows)
' Rows from the last Select are filtered by distance against the current FFMax. The ±30° box
' reaches this point whatever its row count.
MND003:
                i1 = 0
                If deZeile.Length > 0 Then
                    anz = -1
                    Do Until anz = (deZeile.Length - 1)
                        anz = anz + 1
                        ' Rows with a null in the fifth column are skipped entirely, so they never
                        ' count as candidates.
                        If IsDBNull(deZeile(anz).Item(4)) = False Then
                            roi = DGTORD * CType(deZeile(anz)("lat"), System.Single)        'Breite des gewählten Ortes
                            HandRho = DGTORD * CType(deZeile(anz)("lon"), System.Single)  'Länge des gewählten Ortes
                            sinlam = Sin(HandRho) : coslam = Cos(HandRho) : sinrho = Sin(lonrad) : cosrho = Cos(lonrad)
                            sinphie = Sin(roi) : cosphie = Cos(roi) : sinphi = Sin(latrad) : cosphi = Cos(latrad)
                            ' Chord length between the station and the site on the unit sphere.
                            ' 2*Asin(chord/2) turns it into the central angle in radians.
                            dkm1 = Sqrt((cosphie * sinlam - cosphi * sinrho) ^ 2 + (cosphie * coslam - cosphi * cosrho) ^ 2 + (sinphie - sinphi) ^ 2)
                            abstand1 = 2 * Asin(dkm1 / 2)
                            If abstand1 < 0 Then abstand1 = -abstand1
                            ' Angles beyond a quarter circle have PI/2 subtracted. Distances for
                            ' very remote stations therefore stay within that range.
                            If abstand1 > PI / 2 Then abstand1 = abstand1 - PI / 2
                            ' The penalty grows with the latitude difference. For the site at 40°
                            ' and a station at 41°, Gewicht = 1 + 0.3*1*(1 + 0.649) ≈ 1.49.
                            Gewicht = 1 + 0.3 * Abs(latrad - roi) * RDTODG * (1 + (sinphie + sinphi) / 2)

                            ' Distance is the angle times 6378 combined in quadrature with 0.3
                            ' times the altitude difference, then scaled by the latitude penalty.
                            Entfernung = Gewicht * Sqrt((abstand1 * 6378) ^ 2 + (0.3 * (deZeile(anz).Item("alt") - altitude)) ^ 2)
                            If Entfernung < FFMax Then
                                ffgeschw = CType(deZeile(anz)("ff3"), System.Single)
                            End If

                        Else
                            Continue Do
                        End If
                        ' A station within distance 1 that has a valid ff3 is used alone. Its own
                        ' monthly values are copied at Fort without weighting.
                        If (Entfernung <= 1 And ffgeschw > -990) Then
                            FFOr(0) = deZeile(anz)("wmonr")
                            FF0(0) = Entfernung
                            grFf0(0) = deZeile(anz)("lat")
                            FF1(0) = deZeile(anz)("alt")
                            LageL0(0) = deZeile(anz)("lon")
                            i1 = 1
                            GoTo Fort
                        End If
                        ' Candidates need a distance below FFMax and an ff3 above -990, which
                        ' marks missing data. i1 counts them.
                        If Entfernung < FFMax And ffgeschw > -990 Then
                            i1 = i1 + 1
                            ' The collection arrays are enlarged when more candidates arrive than
                            ' the 121 preallocated slots.
                            If i1 > StNr.Length Then
                                ReDim Preserve StNr(i1 - 1), FFfahr(i1 - 1), grFf(i1 - 1), Hoehe(i1 - 1), LageL(i1 - 1), FF1(i1 - 1)
                            End If
                            StNr(i1 - 1) = deZeile(anz)("wmonr")
                            FFfahr(i1 - 1) = Entfernung
                            grFf(i1 - 1) = deZeile(anz)("lat")
                            Hoehe(i1 - 1) = deZeile(anz)("alt")
                            LageL(i1 - 1) = deZeile(anz)("lon")
                        End If
                    Loop
                End If

                ' Three or more candidates go to weighting. With fewer, the search widens: 200–300
                ' to ±5°, 500 to ±10°, and from 1000 upward one or two candidates are accepted.
                If i1 > 2 Then
                    GoTo Suchen
                Else
                    Select Case FFMax
                        Case 200 To 300
                            GoTo L3
                        Case 500
                            GoTo L4
                        Case 1000
                            If i1 <> 0 Then GoTo Suchen
                            ' With no candidate at 1000 and Period_Adaption 0, the whole search
                            ' restarts from ±2° on the windspeed_0009 table. Otherwise it widens
                            ' to ±20°.
                            If Period_Adaption = 0 Then
                                Period_Adaption = 1
                                flag = True
                            Else
                                GoTo L2
                            End If
                        Case 2000
                            If i1 <> 0 Then GoTo Suchen
                            If Period_Adaption = 0 Then
                                Period_Adaption = 1
                                flag = True
                            Else
                                GoTo L5
                            End If
                        Case 3000
                            If i1 <> 0 Then GoTo Suchen
                            If Period_Adaption = 0 Then
                                Period_Adaption = 1
                                flag = True
                            Else
                                ' With no candidate even at ±30° after the retry, the loop ends
                                ' and control reaches L7, which fills -999 and uses the zonal
                                ' means.
                                Exit Do
                            End If
                        Case Else
                            GoTo Suchen
                    End Select
                End If
            Loop

            GoTo L7

Suchen:
            ' With more than five candidates, distances are sorted together with their station
            ' numbers and the six nearest are kept. Five or fewer are copied in collection order.
            If i1 > 5 Then
                Dim ZrFFfahr(i1 - 1) As Single
                Dim ZrFFOr(i1 - 1) As String
                Array.Copy(FFfahr, ZrFFfahr, i1)
                Array.Copy(StNr, ZrFFOr, i1)
                Array.Sort(ZrFFfahr, ZrFFOr)
                For i = 0 To i1 - 1
                    ' Heights are mapped back by looking up each sorted station number in StNr, so
                    ' a duplicate station number returns the height of its first occurrence.
                    pos = Array.IndexOf(StNr, ZrFFOr(i))
                    FF1(i) = Hoehe(pos)
                Next i
                If i1 > 6 Then
                    i1 = 6
                End If
                Array.Copy(ZrFFfahr, FF0, i1)
                Array.Copy(ZrFFOr, FFOr, i1)
            Else
                If i1 > 0 Then
                    Array.Copy(FFfahr, FF0, i1)
                    Array.Copy(StNr, FFOr, i1)
                    Array.Copy(Hoehe, FF1, i1)
                End If      ' i1<=5
            End If
            ' Each chosen station's location value comes from the stations table by station
            ' number. A station missing from that table keeps LokalSt 0.
            For i = 0 To i1 - 1
                Bedingung = "wmonr =" & FFOr(i)
                hs = "wmonr DESC"
                nkZeile = zwx_stations.Select(Bedingung, hs, DataViewRowState.CurrentRows)
                If nkZeile.Length > 0 Then
                    LokalSt(i) = CType(nkZeile(0)("Lokaldb"), System.Single)    'Lage der nächsten Station für FFtab(i)
                End If
            Next
            '++++++++++++++++++++++
            LageF = GetLageF(lokal, altitude)
            nmonat = 0

            ' Each pass handles one month, reading column ff1 to ff12 for every chosen station
            ' from the in-memory wind table.
            Do
                n = 0
                Sigmaphi = 0
                For ii = 0 To i1 - 1
                    FFkorrf(ii) = -999
                    LageSt(ii) = GetLageF(LokalSt(ii), FF1(ii))
                    Bedingung = "wmonr = " & FFOr(ii)
                    hs = "wmonr DESC"
                    nkZeile = zwx_win_timetable.Select(Bedingung, hs, DataViewRowState.CurrentRows)
                    If nkZeile.Length > 0 Then
                        FFkorrf(ii) = CType(nkZeile(0).Item("ff" & (nmonat + 1)), System.Single)
                    Else
                        FFkorrf(ii) = -999
                    End If

                    ' Weight ((1-d/FFMax)/(d/FFMax))^2. With FFMax 500, a station at 100 gets 16,
                    ' one at 250 gets 1, and one at 500 gets 0. Values at or below -100 and zero
                    ' distances add no weight.
                    ffkorrj = FF0(ii) / FFMax
                    If FFkorrf(ii) > -100 And ffkorrj > 0 Then
                        Sigmaphi = Sigmaphi + (1 - ffkorrj) ^ 2 / ffkorrj ^ 2
                    End If

                Next                                                                             'Minimale Entfernung Dachstation
                EntfMin = 10000
                For i = 0 To i1 - 1
                    If FF0(i) > 0 And FF0(i) < EntfMin Then
                        EntfMin = FF0(i)      'mindest Abstand
                    End If
                Next
                SiNetMin = 0 : SiNetMin1 = 0

                For i = 0 To i1 - 1
                    ffkorrj = FF0(i) / FFMax     'Abstand, Näherungswert
                    If FFkorrf(i) > -100 And ffkorrj > 0 Then
                        ' Where the value exceeds the station's class offset by more than 0.5, the
                        ' offset is removed before weighting. Otherwise the raw value is used.
                        If FFkorrf(i) - ffkorr(LageSt(i)) > 0.5 Then
                            SiNetMin = SiNetMin + (FFkorrf(i) - ffkorr(LageSt(i))) * ((1 - ffkorrj) ^ 2 / ffkorrj ^ 2)
                        Else
                            SiNetMin = SiNetMin + FFkorrf(i) * ((1 - ffkorrj) ^ 2 / ffkorrj ^ 2)
                        End If
                    End If
                Next

                ' When the first listed station lies within distance 1 and has a valid value, it
                ' is used directly. Otherwise the weighted mean is used. Both add the site's class
                ' offset, and with no weight the month is -999.
                If (FF0(0) < 1 And FFkorrf(0) > -80) Then
                    ffgeschw = FFkorrf(0) + ffkorr(LageF)
                ElseIf Sigmaphi > 0 Then
                    ffgeschw = SiNetMin / Sigmaphi + ffkorr(LageF)
                Else
                    ffgeschw = -999
                End If
                ffi(nmonat) = Round(ffgeschw, 1)
                NStat = i1
                ffi(12) = ffi(12) + ffi(nmonat)
                nmonat = nmonat + 1
            Loop Until nmonat > 11
            ' The annual mean is the mean of the twelve rounded months, but it becomes -999 if any
            ' month is missing.
            ffi(12) = ffi(12) / 12
            For i = 0 To 11
                If ffi(i) <= -990 Then ffi(12) = -999
            Next
            ' Period_Adaption is reset here because Exit Sub skips the reset after the Try block.
            NStatFFFlag = i1
            If flag = True Then Period_Adaption = 0
            Exit Sub

' Single-station path: the near station's twelve monthly columns are copied unchanged, with no
' class correction.
Fort:
            For nmonat = 0 To 11
                Bedingung = "wmonr = " & FFOr(0)
                hs = "wmonr DESC"
                nkZeile = zwx_win_timetable.Select(Bedingung, hs, DataViewRowState.CurrentRows)
                If nkZeile.Length > 0 Then
                    ffgeschw = CType(nkZeile(0)("ff" & (nmonat + 1)), System.Single)
                Else
                    ffgeschw = -999
                End If
                ffi(nmonat) = Round(ffgeschw, 1)
                ffi(12) = ffi(12) + ffi(nmonat)
            Next
            ffi(12) = ffi(12) / 12
            For i = 0 To 11
                If ffi(i) <= -990 Then ffi(12) = -999
            Next
            NStatFFFlag = 99

        Catch ex As Exception
            Dim bs As String = ex.Message
            ' Any exception closes the connection, marks every month and the annual mean -999, and
            ' falls back to zonalmean_ff, so callers always receive filled ffi values.
            If Connection IsNot Nothing Then Connection.Close()
            For nmonat = 0 To 12
                ffi(nmonat) = -999
            Next
            NStatFFFlag = 0
            zonalmean_ff()
        End Try

        ' Reached after the Fort path or the Catch block. It restores Period_Adaption when the
        ' retry forced it.
        If flag = True Then Period_Adaption = 0
        Exit Sub

' Fallback when the ±30° search finds no candidate even after the retry: every month is -999,
' NStatFFFlag is 0, and zonalmean_ff supplies the values.
L7:
        For nmonat = 0 To 12
            ffi(nmonat) = -999
        Next
        NStatFFFlag = 0
        zonalmean_ff()
        If flag = True Then Period_Adaption = 0
    End Sub

End Module
