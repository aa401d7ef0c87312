' Interpolates long-term monthly dew point at the current location from station climate tables in
' an Access database, and derives relative humidity from it. TdInterPolGeo loads the dew point
' table for the selected period and the station table. It then searches latitude/longitude boxes
' of growing size until enough stations lie within an effective radius that also penalises
' latitude and altitude differences. Each month, up to six nearest stations are blended by
' inverse-distance weights with an altitude correction, or a station within 1 km is copied
' unchanged. Results land in the shared arrays tdi and rhi (slots 0–11 monthly, 12 annual), and
' NStatTdFlag records the station count, 99 or 0; humidity is computed from tti, so those
' temperatures must already be in place.
Partial Module InterPolation


    ''' <summary>
    ''' Works entirely on module state: reads latitude, longitude, latrad, lonrad, altitude,
    ''' Period_Adaption, userdir and tti, and writes tdi, rhi, nearestTa, NotPossFlag and
    ''' NStatTdFlag. Control moves by GoTo between the search stages, the distance pass at jump, the
    ''' monthly weighting loop, the direct-copy path at earlystarter and the NotPossible fallback.
    ''' </summary>
    Friend Sub TdInterPolGeo()

        Dim access_connection As OleDb.OleDbConnection

        Dim Sibliste As String
        Dim Sibfilter As Object

        Dim access_cmd_tag, access_query As String
        Dim access_connection_query As String

        Dim diff_l As Single
        Dim s_low, s_up, diff_a, coslatmin As Short
        Dim sinLon2, cosLon2, sinLonRad, cosLonRad, sinLat2, cosLat2, sinLatRad, cosLatRad As Single
        Dim LatRad2, LonRad2, DistKm2, hh As Single

        Dim bxsql As String
        Dim myda, myda2 As OleDb.OleDbDataAdapter
        Dim my_ds, my_ds3 As Object
        Dim rsds(), ddo() As DataRow
        Dim d1, d2, d3, d5, tdMiss As Short
        Dim AnzStats, Anzahl, stationscount, idx As Short
        Dim tdd, timediff, DiffLats As Single
        Dim deffektiverradius, distkorrstufe As Single
        Dim naechsteDist, mindist, Lokal, atw As Single
        Dim coco As Integer

        ' The final selection arrays never hold more than six stations, because AnzStats is capped
        ' at 6 before they are filled; tempw's six slots rely on the same cap.
        Dim Statdistkm(6), StatLats(6), StatLon(6), LokalDbs(6) As Single
        Dim tempw(5) As Single
        ' Candidate arrays start with 121 slots and are enlarged with ReDim Preserve only when
        ' more stations qualify.
        Dim StatZ(120), StatZ1(120) As Short
        Dim Lats1(120), Statdistkm1(120), StatLon1(120) As Single
        Dim Stationen3(120), Stationnamen(120) As String
        Dim sortdist() As Single
        Dim sortnr() As String

        Sibliste = userdir & "dat2010pw.mdb"

        ' Jet OLE DB connection string for the database file in userdir.
        access_cmd_tag = "Provider=Microsoft.Jet.OleDb.4.0;Data Source=" & Sibliste & ";Jet OLEDB:Database Password=YOUR_DB_PASSWORD;"

        ' This routine only clears NotPossFlag; failure is reported through NStatTdFlag and the
        ' -999 values instead.
        NotPossFlag = 0

        Try

            access_connection = New OleDb.OleDbConnection(access_cmd_tag)
            access_connection.Open()

            'Datensätze

            If Period_Adaption = 1 Then
                ' Period_Adaption 0 selects dewpoint_6190; 1 and any other value select
                ' dewpoint_0009.
                bxsql = "SELECT * FROM dewpoint_0009"
            ElseIf Period_Adaption = 0 Then
                bxsql = "SELECT * FROM dewpoint_6190"
            Else
                bxsql = "SELECT * FROM dewpoint_0009"
            End If


            myda = New OleDb.OleDbDataAdapter(bxsql, access_connection)

            my_ds = New DataTable("data")
            ' Both tables are read whole into memory, so the connection can be closed at once and
            ' all later filtering runs through DataTable.Select.
            myda.Fill(my_ds)


            'Stationen holen

            bxsql = "SELECT * FROM mn70_stations"


            myda2 = New OleDb.OleDbDataAdapter(bxsql, access_connection)

            my_ds3 = New DataTable("stations")
            myda2.Fill(my_ds3)

            ' The connection is closed before any computation, which is why the NotPossible path
            ' has nothing to close.
            access_connection.Close()

            ' tdi(12) first accumulates the sum of the valid monthly values and later becomes
            ' their mean.
            tdi(12) = 0.0

            ' atw is the effective search radius in km for the current stage; the stages pair 200,
            ' 300, 500, 1000, 2000 and 3000 km with latitude half-widths of 2, 3, 5, 10, 20 and 30
            ' degrees.
            atw = 200.0

            ' Bounds are rounded to whole degrees and compared strictly, so latitude 47.6 gives
            ' lat > 46 and lat < 50.
            s_low = Fix(System.Math.Round(latitude - 2, 0))
            s_up = Fix(System.Math.Round(latitude + 2, 0))
            ' The longitude half-width is divided by cos(latitude) so the box covers similar
            ' ground distance; at 48° N, 2/0.669 rounds to 3 degrees. Near the poles (cosine at
            ' most 0.01), or whenever the result exceeds 179, it is held at 179.
            If System.Math.Cos(latrad) > 0.01 Then
                diff_l = CSng(System.Math.Round(2.0 / System.Math.Cos(latrad), 0))
                If diff_l > 179 Then diff_l = 179
            Else
                diff_l = 179
            End If
            diff_a = Fix(System.Math.Round(longitude - diff_l, 0))
            coslatmin = Fix(System.Math.Round(longitude + diff_l, 0))
            ' Wraps both edges back into -180..180.
            If coslatmin > 180 Then coslatmin = coslatmin - 360
            If diff_a < -180 Then diff_a = diff_a + 360


            ' When an edge was wrapped, the box crosses the antimeridian, so OR is needed.
            ' Longitude 178 with a half-width of 4 gives lon > 174 or lon < -178.
            If diff_a > coslatmin Then
                Sibfilter = "lat > " & s_low & " and lat < " & _
                      s_up & " and (lon > " & diff_a & " or lon < " & coslatmin & ")"
            Else
                Sibfilter = "lat > " & s_low & " and lat < " & _
                        s_up & " and lon > " & diff_a & " and lon < " & coslatmin
            End If


            access_query = Sibfilter
            access_connection_query = "wmonr DESC"

            ' Rows come ordered by wmonr descending, and candidates are later gathered in that
            ' order.
            ddo = my_ds.Select(access_query, access_connection_query, DataViewRowState.CurrentRows)

            ' At 200 km, zero or one box row skips straight to the 500 km stage, more than ten
            ' goes to the distance pass, and two to ten falls through to the 300 km stage.
            If ddo.Length <= 1 Then GoTo retestx

            If ddo.Length > 10 Then GoTo jump

' 300 km stage; like each later stage it proceeds with more than ten box rows and otherwise falls
' through to the next wider stage.
retestx00:

            atw = 300.0

            s_low = Fix(System.Math.Round(latitude - 3, 0))
            s_up = Fix(System.Math.Round(latitude + 3, 0))
            If System.Math.Cos(latrad) > 0.01 Then
                diff_l = CSng(System.Math.Round(3.0 / System.Math.Cos(latrad), 0))
                If diff_l > 179 Then diff_l = 179
            Else
                diff_l = 179
            End If
            diff_a = Fix(System.Math.Round(longitude - diff_l, 0))
            coslatmin = Fix(System.Math.Round(longitude + diff_l, 0))
            If coslatmin > 180 Then coslatmin = coslatmin - 360
            If diff_a < -180 Then diff_a = diff_a + 360


            If diff_a > coslatmin Then
                Sibfilter = "lat > " & s_low & " and lat < " & _
                      s_up & " and (lon > " & diff_a & " or lon < " & coslatmin & ")"
            Else
                Sibfilter = "lat > " & s_low & " and lat < " & _
                        s_up & " and lon > " & diff_a & " and lon < " & coslatmin
            End If

            access_query = Sibfilter
            access_connection_query = "wmonr DESC"

            ddo = my_ds.Select(access_query, access_connection_query, DataViewRowState.CurrentRows)

            If ddo.Length > 10 Then GoTo jump

' 500 km stage, also the target of the station-count checks after the distance pass at 200 and 300
' km.
retestx:
            atw = 500.0


            s_low = Fix(System.Math.Round(latitude - 5, 0))
            s_up = Fix(System.Math.Round(latitude + 5, 0))
            If System.Math.Cos(latrad) > 0.01 Then
                diff_l = CSng(System.Math.Round(5.0 / System.Math.Cos(latrad), 0))
                If diff_l > 179 Then diff_l = 179
            Else
                diff_l = 179
            End If
            diff_a = Fix(System.Math.Round(longitude - diff_l, 0))
            coslatmin = Fix(System.Math.Round(longitude + diff_l, 0))
            If coslatmin > 180 Then coslatmin = coslatmin - 360
            If diff_a < -180 Then diff_a = diff_a + 360


            If diff_a > coslatmin Then
                Sibfilter = "lat > " & s_low & " and lat < " & _
                      s_up & " and (lon > " & diff_a & " or lon < " & coslatmin & ")"
            Else
                Sibfilter = "lat > " & s_low & " and lat < " & _
                        s_up & " and lon > " & diff_a & " and lon < " & coslatmin
            End If


            access_query = Sibfilter
            access_connection_query = "wmonr DESC"

            ddo = my_ds.Select(access_query, access_connection_query, DataViewRowState.CurrentRows)

            If ddo.Length > 10 Then GoTo jump

' 1000 km stage.
retestxy:
            atw = 1000.0

            s_low = Fix(System.Math.Round(latitude - 10, 0))
            s_up = Fix(System.Math.Round(latitude + 10, 0))
            If System.Math.Cos(latrad) > 0.01 Then
                diff_l = CSng(System.Math.Round(10.0 / System.Math.Cos(latrad), 0))
                If diff_l > 179 Then diff_l = 179
            Else
                diff_l = 179
            End If
            diff_a = Fix(System.Math.Round(longitude - diff_l, 0))
            coslatmin = Fix(System.Math.Round(longitude + diff_l, 0))
            If coslatmin > 180 Then coslatmin = coslatmin - 360
            If diff_a < -180 Then diff_a = diff_a + 360

            If diff_a > coslatmin Then
                Sibfilter = "lat > " & s_low & " and lat < " & _
                      s_up & " and (lon > " & diff_a & " or lon < " & coslatmin & ")"
            Else
                Sibfilter = "lat > " & s_low & " and lat < " & _
                        s_up & " and lon > " & diff_a & " and lon < " & coslatmin
            End If

            access_query = Sibfilter
            access_connection_query = "wmonr DESC"

            ddo = my_ds.Select(access_query, access_connection_query, DataViewRowState.CurrentRows)

            If ddo.Length > 10 Then GoTo jump

' 2000 km stage.
retestxyz:
            atw = 2000.0

            s_low = Fix(System.Math.Round(latitude - 20, 0))
            s_up = Fix(System.Math.Round(latitude + 20, 0))
            If System.Math.Cos(latrad) > 0.01 Then
                diff_l = CSng(System.Math.Round(20.0 / System.Math.Cos(latrad), 0))
                If diff_l > 179 Then diff_l = 179
            Else
                diff_l = 179
            End If
            diff_a = Fix(System.Math.Round(longitude - diff_l, 0))
            coslatmin = Fix(System.Math.Round(longitude + diff_l, 0))
            If coslatmin > 180 Then coslatmin = coslatmin - 360
            If diff_a < -180 Then diff_a = diff_a + 360

            If diff_a > coslatmin Then
                Sibfilter = "lat > " & s_low & " and lat < " & _
                      s_up & " and (lon > " & diff_a & " or lon < " & coslatmin & ")"
            Else
                Sibfilter = "lat > " & s_low & " and lat < " & _
                        s_up & " and lon > " & diff_a & " and lon < " & coslatmin
            End If

            access_query = Sibfilter
            access_connection_query = "wmonr DESC"

            ddo = my_ds.Select(access_query, access_connection_query, DataViewRowState.CurrentRows)

            If ddo.Length > 10 Then GoTo jump

            'Wenn auch dann nix gefunden wurde -> 3000 km weitersuchen

retestxyzx:
            ' The 3000 km stage is the last, and its selection is used whatever its size.
            atw = 3000.0

            s_low = Fix(System.Math.Round(latitude - 30, 0))
            s_up = Fix(System.Math.Round(latitude + 30, 0))
            If System.Math.Cos(latrad) > 0.01 Then
                diff_l = CSng(System.Math.Round(30.0 / System.Math.Cos(latrad), 0))
                If diff_l > 179 Then diff_l = 179
            Else
                diff_l = 179
            End If
            diff_a = Fix(System.Math.Round(longitude - diff_l, 0))
            coslatmin = Fix(System.Math.Round(longitude + diff_l, 0))
            If coslatmin > 180 Then coslatmin = coslatmin - 360
            If diff_a < -180 Then diff_a = diff_a + 360

            If diff_a > coslatmin Then
                Sibfilter = "lat > " & s_low & " and lat < " & _
                      s_up & " and (lon > " & diff_a & " or lon < " & coslatmin & ")"
            Else
                Sibfilter = "lat > " & s_low & " and lat < " & _
                        s_up & " and lon > " & diff_a & " and lon < " & coslatmin
            End If

            access_query = Sibfilter
            access_connection_query = "wmonr DESC"

            ddo = my_ds.Select(access_query, access_connection_query, DataViewRowState.CurrentRows)

jump:

            ' The box count only chose the stage; the radius test below decides which rows
            ' actually count as stations.
            AnzStats = 0

            If ddo.Length > 0 Then

                For coco = 0 To ddo.Length - 1

                    ' Rows whose column at ordinal 4 is null are skipped before any distance is
                    ' computed.
                    If IsDBNull(ddo(coco)(4)) Then Continue For

                    If Not IsDBNull(ddo(coco)(4)) Then

                        ' Both points are placed on the unit sphere as (cos lat · sin lon, cos lat
                        ' · cos lon, sin lat); the length of their difference vector is the chord
                        ' between them.
                        LatRad2 = DGTORD * CSng(ddo(coco)("lat"))

                        LonRad2 = DGTORD * CSng(ddo(coco)("lon"))

                        sinLon2 = System.Math.Sin(LonRad2)
                        cosLon2 = System.Math.Cos(LonRad2)

                        sinLonRad = System.Math.Sin(lonrad)
                        cosLonRad = System.Math.Cos(lonrad)

                        sinLat2 = System.Math.Sin(LatRad2)
                        cosLat2 = System.Math.Cos(LatRad2)

                        sinLatRad = System.Math.Sin(latrad)
                        cosLatRad = System.Math.Cos(latrad)

                        DistKm2 = System.Math.Sqrt( _
                                     (cosLat2 * sinLon2 - cosLatRad * sinLonRad) ^ 2 + _
                                     (cosLat2 * cosLon2 - cosLatRad * cosLonRad) ^ 2 + (sinLat2 - _
                                     sinLatRad) ^ 2)

                        ' 2·asin(chord/2) turns the chord into the central angle in radians. Two
                        ' points 1 degree apart on a meridian give about 0.01745 rad, which times
                        ' 6378 is about 111 km.
                        hh = 2.0 * System.Math.Asin(DistKm2 / 2)
                        If hh < 0 Then hh = -hh
                        If hh > System.Math.PI / 2 Then hh = hh - System.Math.PI / 2

                        ' The penalty grows with the latitude difference in degrees and with the
                        ' mean of the two latitude sines. For a target at 50° N and a station at
                        ' 52° N it is 1 + 0.3 · 2 · 1.777 ≈ 2.07, so that station counts as
                        ' roughly twice as far away.
                        distkorrstufe = 1.0 + 0.3 * System.Math.Abs(latrad - LatRad2) * RDTODG * (1 + (sinLat2 + sinLatRad) / 2)

                        ' The effective radius combines ground distance in km with 0.4 times the
                        ' difference between the station's alt value and altitude, then scales the
                        ' result by the penalty.
                        deffektiverradius = distkorrstufe * System.Math.Sqrt((hh * 6378) ^ 2 + (0.4 * (ddo(coco)("alt") - altitude)) ^ 2)

                        ' tdd takes the station's td3 value only inside the radius. Here it serves
                        ' as a presence check: values at or below -990 mean missing.
                        If deffektiverradius < atw Then

                            tdd = ddo(coco)("td3")

                        End If

                    End If

                    ' A valid station within 1 effective km ends the pass at once, and
                    ' earlystarter copies its monthly values unchanged.
                    If deffektiverradius <= 1 And tdd > -990 Then

                        'Station liegt direkt am Ort, kein Gradient nötig
                        Stationen3(0) = ddo(coco)("wmonr")
                        Statdistkm(0) = deffektiverradius
                        StatLats(0) = ddo(coco)("lat")
                        StatZ(0) = ddo(coco)("alt")
                        StatLon(0) = ddo(coco)("lon")

                        AnzStats = 1
                        GoTo earlystarter

                    End If

                    ' Otherwise every valid station inside atw is appended to the candidate
                    ' arrays.
                    If deffektiverradius < atw And tdd > -990 Then

                        'alle Stationen im Umkreis atw sammeln

                        AnzStats = AnzStats + 1
                        If AnzStats > Stationnamen.Length Then
                            ReDim Preserve Stationnamen(AnzStats - 1), Statdistkm1(AnzStats - 1), Lats1(AnzStats - 1), StatZ1(AnzStats - 1), StatLon1(AnzStats - 1), StatZ(AnzStats - 1)
                        End If

                        Stationnamen(AnzStats - 1) = ddo(coco)("wmonr")
                        Statdistkm1(AnzStats - 1) = deffektiverradius
                        Lats1(AnzStats - 1) = ddo(coco)("lat")
                        StatZ1(AnzStats - 1) = ddo(coco)("alt")
                        StatLon1(AnzStats - 1) = ddo(coco)("lon")

                    End If

                Next

            End If

            'keine Station gefunden: Radius vergrößern
            If AnzStats = 0 Then
                ' With no candidates the radius widens: 200 and 300 km both continue at 500 km,
                ' and after 3000 km the fallback runs. The Single atw only ever holds these whole
                ' constants, so the cases match exactly.
                Select Case atw
                    Case 200 To 300
                        GoTo retestx
                    Case 500
                        GoTo retestxy
                    Case 1000
                        GoTo retestxyz
                    Case 2000
                        GoTo retestxyzx
                    Case 3000
                        GoTo NotPossible
                End Select
            End If

            'weniger als 3 Stationen: weitersuchen
            If AnzStats < 3 Then
                ' Fewer than three stations trigger a recheck only at the two smallest radii; from
                ' 500 km on, one or two stations are accepted.
                Select Case atw
                    Case 200
                        GoTo retestx00
                    Case 300
                        GoTo retestx
                End Select
            End If

            'nach Distanz sortieren, höchstens 6 Stationen
            If AnzStats > 5 Then

                ' Array.Sort(keys, items) orders the station numbers by distance. Altitudes are
                ' then reordered by finding each sorted number in Stationnamen, so a repeated
                ' number maps to its first occurrence. Only after sorting is the count cut to the
                ' six nearest.
                ReDim sortdist(AnzStats - 1)
                ReDim sortnr(AnzStats - 1)

                Array.Copy(Statdistkm1, sortdist, AnzStats)
                Array.Copy(Stationnamen, sortnr, AnzStats)

                Array.Sort(sortdist, sortnr)

                For d5 = 0 To AnzStats - 1

                    idx = Array.IndexOf(Stationnamen, sortnr(d5))
                    StatZ(d5) = StatZ1(idx)

                Next

                If AnzStats > 6 Then AnzStats = 6

                Array.Copy(sortdist, Statdistkm, AnzStats)
                Array.Copy(sortnr, Stationen3, AnzStats)

            ElseIf AnzStats > 0 Then

                ' With one to five stations the gathering order is kept; the weighted sum does not
                ' depend on order, but the direct-station test further down reads only slot 0.
                Array.Copy(Statdistkm1, Statdistkm, AnzStats)
                Array.Copy(Stationnamen, Stationen3, AnzStats)
                Array.Copy(StatZ1, StatZ, AnzStats)

            End If

            For d5 = 0 To AnzStats - 1

                ' LokalDbs receives each selected station's Lokaldb field from the station table;
                ' a station without a matching row leaves its slot untouched.
                access_query = "wmonr =" & Stationen3(d5)
                access_connection_query = "wmonr DESC"

                rsds = my_ds3.Select(access_query, access_connection_query, DataViewRowState.CurrentRows)

                If rsds.Length > 0 Then

                    LokalDbs(d5) = rsds(0)("Lokaldb")

                End If

            Next

            'Loop für alle 12 Monate
            d2 = 0

            ' Each pass handles month d2, reading column "td" & (d2 + 1) for every selected
            ' station.
            Do

                d1 = 0

                DiffLats = 0.0

                For d3 = 0 To AnzStats - 1

                    ' The slot resets to -999 so that a station without a data row is excluded by
                    ' the > -100 tests below.
                    tempw(d3) = -999

                    access_query = "wmonr = " & Stationen3(d3)
                    access_connection_query = "wmonr DESC"

                    rsds = my_ds.Select(access_query, access_connection_query, DataViewRowState.CurrentRows)

                    If rsds.Length > 0 Then

                        'Temperaturen finden

                        tempw(d3) = rsds(0)("td" & d2 + 1)

                    Else

                        tempw(d3) = -999

                    End If

                    ' The weight is ((1 − r/atw)/(r/atw))², i.e. (atw − r)²/r². At atw 500, a
                    ' station at 100 km weighs 16, one at 250 km weighs 1, and one near the edge
                    ' weighs almost 0. DiffLats sums the weights of stations with valid values.
                    timediff = Statdistkm(d3) / atw

                    If tempw(d3) > -100 And timediff > 0 Then

                        DiffLats = DiffLats + (1 - timediff) ^ 2 / timediff ^ 2

                    End If

                Next

                mindist = 2000.0
                naechsteDist = 10000.0


                For d5 = 0 To AnzStats - 1

                    ' naechsteDist becomes the smallest positive station distance and is published
                    ' through nearestTa; it stays 10000 if no distance is positive.
                    If Statdistkm(d5) > 0 And Statdistkm(d5) < naechsteDist Then naechsteDist = Statdistkm(d5)

                Next

                nearestTa = naechsteDist

                For d5 = 0 To AnzStats - 1

                    ' mindist is the smallest (target altitude − station altitude) among stations
                    ' within 1.5 times the nearest distance, starting from 2000. It turns negative
                    ' when those stations lie higher than the target.
                    If Statdistkm(d5) < (naechsteDist * 1.5) Then

                        If altitude - StatZ(d5) < mindist Then mindist = altitude - StatZ(d5)

                    End If

                Next

                Lokal = 0.0
                stationscount = 0

                For d5 = 0 To AnzStats - 1

                    timediff = Statdistkm(d5) / atw

                    If tempw(d5) > -100 And timediff > 0 Then

                        'Koeff. 0.002 K/m statt 0.005 K/m bei geringer Höhendifferenz

                        If (mindist > 200) Then
                            ' The lapse rate depends on mindist. For a station at 500 m and a
                            ' target at 1000 m with mindist 500, the value shifts by −2.5; with
                            ' mindist 150 the same station shifts by only −1.0.
                            Lokal = Lokal + (tempw(d5) + (StatZ(d5) - altitude) * 0.005) _
                                            * ((1 - timediff) ^ 2 / timediff ^ 2)
                        Else
                            Lokal = Lokal + (tempw(d5) + (StatZ(d5) - altitude) * 0.002) _
                                            * ((1 - timediff) ^ 2 / timediff ^ 2)
                        End If

                    End If

                Next d5


                ' A station closer than 1 km in slot 0 with a value above -80 is taken unchanged.
                ' Otherwise the weighted mean is used, and with no usable weight the month becomes
                ' -999.
                If Statdistkm(0) < 1 And tempw(0) > -80 Then

                    tdd = tempw(0)

                ElseIf DiffLats > 0 Then

                    tdd = Lokal / DiffLats

                Else

                    'keine Messungen

                    tdd = -999

                End If


                ' Monthly values are rounded to one decimal before they enter the annual sum.
                tdi(d2) = System.Math.Round(tdd, 1)

                Anzahl = AnzStats

                ' Humidity for the month comes from this dew point paired with the month's tti
                ' value.
                rhi(d2) = rhcalc(tdi(d2), tti(d2))

                ' Missing months are counted rather than summed, so that the annual value can be
                ' voided below.
                If tdi(d2) > -990 Then tdi(12) += tdi(d2) Else tdMiss = tdMiss + 1

                d2 = d2 + 1

            Loop Until d2 = 12

            ' Annual values are the mean of the twelve rounded monthly values; a missing month
            ' leaves them at -999.
            If tdMiss = 0 Then
                tdi(12) = tdi(12) / 12
                rhi(12) = rhcalc(tdi(12), tti(12))
            Else
                tdi(12) = -999.0
                rhi(12) = -999.0
            End If

            ' On this path NStatTdFlag reports how many stations were blended, from 1 to 6.
            NStatTdFlag = AnzStats

            Exit Sub

' Direct path for a station within 1 km: its twelve monthly columns are copied without weighting
' or altitude correction.
earlystarter:

            'Station direkt am Ort: deren Werte übernehmen

            For d2 = 0 To 11

                access_query = "wmonr = " & Stationen3(0)
                access_connection_query = "wmonr DESC"

                rsds = my_ds.Select(access_query, access_connection_query, DataViewRowState.CurrentRows)

                If rsds.Length > 0 Then

                    'Temperaturen finden

                    tdd = rsds(0)("td" & d2 + 1)

                Else

                    tdd = -999

                End If


                ' Rounding, the missing-month count and humidity follow the same rules as in the
                ' blended loop.
                tdi(d2) = System.Math.Round(tdd, 1)

                If tdi(d2) > -990 Then tdi(12) += tdi(d2) Else tdMiss = tdMiss + 1

                rhi(d2) = rhcalc(tdi(d2), tti(d2))

            Next

            If tdMiss = 0 Then
                tdi(12) = tdi(12) / 12
                rhi(12) = rhcalc(tdi(12), tti(12))
            Else
                tdi(12) = -999.0
                rhi(12) = -999.0
            End If

            ' 99 distinguishes the single-station copy from a blended station count.
            NStatTdFlag = 99


        Catch ex As Exception
            Dim myErrStr As String = ex.Message

            ' The connection is closed only if it was actually created before the failure.
            If access_connection IsNot Nothing Then access_connection.Close()

            ' All thirteen slots, annual included, are set to -999 before the work is handed to
            ' ZonalMean_td.
            For d2 = 0 To 12

                tdi(d2) = -999.0
                rhi(d2) = -999.0

            Next d2

            tdi(12) = -999.0
            rhi(12) = -999.0

            NStatTdFlag = 0

            ZonalMean_td()

        End Try


        Exit Sub

' Reached only when no station qualifies even at 3000 km; the result matches the exception path,
' minus the connection close.
NotPossible:

        For d2 = 0 To 12

            tdi(d2) = -999.0
            rhi(d2) = -999.0

        Next d2

        NStatTdFlag = 0

        ZonalMean_td()

    End Sub

End Module
