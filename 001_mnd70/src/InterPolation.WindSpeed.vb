' Interpolates twelve monthly wind speeds and their annual mean into ffi for the site given by the
' module's latitude, longitude, altitude and lokal values, using station records from an Access
' database. It loads a windspeed table and the station list, then widens a latitude/longitude box
' in stages (search radius 200 up to 3000) until enough stations lie inside the radius. Each
' station's distance is the great-circle distance, stretched by the latitude and altitude
' differences. Up to six nearest stations are blended with inverse-distance weights after each
' station's GetLageF correction is removed and the site's is added. A station within 1 is copied
' directly, and when nothing usable is found the results are set to -999 and zonalmean_ff is
' called.
Imports System.Data.OleDb

Partial Module InterPolation

    ''' <summary>
    ''' Results go to ffi(0..11) as monthly values and ffi(12) as their mean, with -999 marking a
    ''' missing value. NStatFFFlag becomes the number of stations blended, 99 for a direct copy, or
    ''' 0 on failure. If this routine switches Period_Adaption, it puts it back to 0 on every exit
    ''' path.
    ''' </summary>
    Friend Sub FFInterPolGeo()

        '///////////////////////////////////////////////////////////// ###############################################

        ' Declarations

        Dim query As Object, sort As String
        Dim counter As Short, k As Short, m As Short, n As Short
        Dim faktortab(6) As Short
        Dim StationList(120) As Short
        Dim wmo_selection(120) As String
        ' The candidate arrays start with 121 slots (bound 120) and grow with ReDim Preserve when
        ' more stations qualify.
        Dim lat(120) As Single
        Dim alt(120) As Short
        Dim distance(120) As Single
        Dim lon(120) As Single
        Dim wmonr(120) As String
        ' The arrays with bound 6 or 5 hold the chosen stations after sorting and capping, so at
        ' most six stations take part in the blend.
        Dim diststat(6), latstat(6) As Single
        Dim StatHoehe(120) As Short
        Dim lonstat(6), lokalstat(6) As Single
        Dim faktor(120), faktorff(120) As Single
        Dim stationfaktor(5) As Single
        Dim lambdarad, phirad, lambdastatrad, phistatrad As Single, deltaphirad, gammastatrad As Single
        Dim funkl, fsta, distfaktor, entfernung, disttemp As Single
        Dim latregion As Short, lonregion As Short, latregionua As Short, lonregionua As Short
        Dim Path As String
        Dim dist_um As Single
        Dim DBVerb As OleDbConnection = Nothing
        Dim Source As String
        Dim da As OleDbDataAdapter
        Dim ds As Object
        Dim dastat As OleDbDataAdapter
        Dim dsstat As Object
        Dim drows() As DataRow
        Dim kpos As Short, latdiff As Single
        Dim Sql As String, tempquery As String
        Dim numsta, JI, KI As Short, II As Integer
        Dim wrz As Single, wr1 As Single
        Dim lati As Single
        Dim suchradius As Single, ffw As Single
        Dim cx As Single, cy As Single, c0 As Single
        Dim numsta2 As Short
        '///////////////////////////////////////////////////////////// ###############################################

        Dim persadapt As Boolean

        Dim Selection() As DataRow

        '///////////////////////////////////////////////////////////// ###############################################
        ' This routine interpolates the monthly windspeed for the selected position from the surrounding stations.
        ' Stations further away contribute to the interpolation with a smaller weight.
        '///////////////////////////////////////////////////////////// ###############################################

        ' Datenbankverbindung aufbauen

        Path = userdir & "dat2010pw.mdb"
        ' Opens the Access database in userdir through the Jet OLE DB provider; the same
        ' connection string is reused if the outer loop runs a second time.
        Source = "Provider=Microsoft.Jet.OleDb.4.0;Data Source=" & Path & ";Jet OLEDB:Database Password=<password>;"

        ' Location corrections indexed by the category GetLageF returns, so that result must lie
        ' in 0..3; a station's correction is subtracted and the site's is added.
        Dim kkoeff() As Single = {-1.0F, 0.0F, 1.0F, 3.0F}

        Try

            persadapt = False

            ' Normally runs once. It repeats only when a stage at radius 1000, 2000 or 3000 finds
            ' no station while Period_Adaption is 0; Period_Adaption is then set to 1 and the
            ' whole search restarts on the windspeed_0009 table.
            Do
                '///////////////////////////////////////////////////////////// ###############################################
                ' read monthly data from the data base to the memory
                '///////////////////////////////////////////////////////////// ###############################################

                DBVerb = New OleDbConnection(Source)
                DBVerb.Open()

                ' Period_Adaption 0 selects windspeed_6190; every other value selects
                ' windspeed_0009.
                If Period_Adaption = 1 Then
                    Sql = "SELECT * FROM windspeed_0009"
                ElseIf Period_Adaption = 0 Then
                    Sql = "SELECT * FROM windspeed_6190"
                Else
                    Sql = "SELECT * FROM windspeed_0009"
                End If

                da = New OleDbDataAdapter(Sql, DBVerb)
                ds = New DataTable("data")
                ' ds is declared Object, so the later Select calls on it are late-bound against
                ' this DataTable.
                da.Fill(ds)

                ' Read stations ID's
                Sql = "SELECT * FROM mn70_stations"
                dastat = New OleDbDataAdapter(Sql, DBVerb)
                dsstat = New DataTable("stations")
                dastat.Fill(dsstat)
                ' Both tables are held in memory, so the connection can close before any
                ' filtering.
                DBVerb.Close()

                '///////////////////////////////////////////////////////////// ###############################################
                ' Ende Datenbankverbindung

                ffi(12) = 0


                ' von hier an geht es los mit der Interpolation

                suchradius = 200.0F

                ' definition of areas for inter(extra)polation and selection of stations

                ' Erhöhung des Suchradius

                '///////////////////////////////////////////////////////////// ###############################################
                ' + und - 2 Grad am Nord- und Südpol

                latregion = CShort(Fix(Math.Round(latitude - 2.0F, 0)))
                ' Latitude box of ±2 degrees, rounded to whole degrees; the filter uses strict
                ' inequalities.
                latregionua = CShort(Fix(Math.Round(latitude + 2.0F, 0)))


                ' The longitude half-width grows as 1/cos of the site latitude so the box keeps a
                ' similar east-west extent; at latitude 60 cos is 0.5, so ±2 becomes ±4. Near the
                ' poles, or when the quotient exceeds 179, it is held at 179.
                If Math.Cos(latrad) > 0.01 Then
                    dist_um = CSng(Math.Round(2.0F / Math.Cos(latrad), 0))
                    If dist_um > 179.0F Then dist_um = 179.0F
                Else
                    dist_um = 179.0F
                End If

                lonregion = CShort(Fix(Math.Round(longitude - dist_um, 0)))
                lonregionua = CShort(Fix(Math.Round(longitude + dist_um, 0)))

                ' Wraps across the date line. At longitude 175 with half-width 10, the upper bound
                ' 185 becomes -175 and the lower bound stays 165. lonregion then exceeds
                ' lonregionua, so the OR form of the filter is used.
                If (lonregionua > 180) Then lonregionua = CShort(lonregionua - 360)
                If (lonregion < -180) Then lonregion = CShort(lonregion + 360)


                If lonregion > lonregionua Then
                    query = "lat > " & latregion & " and lat < " & latregionua & " and (lon > " & lonregion & " or lon < " & lonregionua & ")"
                Else
                    query = "lat > " & latregion & " and lat < " & latregionua & " and lon > " & lonregion & " and lon < " & lonregionua
                End If
                tempquery = query
                sort = "wmonr DESC"
                ' DataTable.Select returns the matching rows ordered by wmonr descending; stations
                ' keep this order when fewer than six qualify.
                drows = ds.Select(tempquery, sort, DataViewRowState.CurrentRows)

                ' With zero or one row in the ±2 box, the radius-300 stage is skipped and the
                ' search goes straight to ±5. More than ten rows at any stage jumps to the
                ' distance scan.
                If drows.Length > 1 Then

                    If drows.Length > 10 Then
                        GoTo Apa3
                    Else

                        suchradius = 300.0F

                        '///////////////////////////////////////////////////////////// ###############################################
                        ' + und - 3 Grad am Nord- und Südpol

                        latregion = CShort(Fix(Math.Round(latitude - 3.0F, 0)))
                        latregionua = CShort(Fix(Math.Round(latitude + 3.0F, 0)))

                        If Math.Cos(latrad) > 0.01 Then
                            dist_um = CSng(Math.Round(3.0F / Math.Cos(latrad), 0))
                            If dist_um > 179.0F Then dist_um = 179.0F
                        Else
                            dist_um = 179.0F
                        End If

                        lonregion = CShort(Fix(Math.Round(longitude - dist_um, 0)))
                        lonregionua = CShort(Fix(Math.Round(longitude + dist_um, 0)))

                        If (lonregionua > 180) Then lonregionua = CShort(lonregionua - 360)
                        If (lonregion < -180) Then lonregion = CShort(lonregion + 360)

                        If lonregion > lonregionua Then
                            query = "lat > " & latregion & " and lat < " & latregionua & " and (lon > " & lonregion & " or lon < " & lonregionua & ")"
                        Else
                            query = "lat > " & latregion & " and lat < " & latregionua & " and lon > " & lonregion & " and lon < " & lonregionua
                        End If
                        tempquery = query
                        sort = "wmonr DESC"
                        drows = ds.Select(tempquery, sort, DataViewRowState.CurrentRows)

                        If drows.Length > 10 Then
                            GoTo Apa3
                        End If

                    End If

                End If

' The stages below repeat the same box building with wider spans. They are reached by falling
' through or by GoTo from the Select Case when fewer than three stations were accepted.
Apa0:
                suchradius = 500.0F

                '///////////////////////////////////////////////////////////// ###############################################
                ' + und - 5 Grad am Nord- und Südpol

                latregion = CShort(Fix(Math.Round(latitude - 5.0F, 0)))
                latregionua = CShort(Fix(Math.Round(latitude + 5.0F, 0)))

                If Math.Cos(latrad) > 0.01 Then
                    dist_um = CSng(Math.Round(5.0F / Math.Cos(latrad), 0))
                    If dist_um > 179.0F Then dist_um = 179.0F
                Else
                    dist_um = 179.0F
                End If

                lonregion = CShort(Fix(Math.Round(longitude - dist_um, 0)))
                lonregionua = CShort(Fix(Math.Round(longitude + dist_um, 0)))

                If (lonregionua > 180) Then lonregionua = CShort(lonregionua - 360)
                If (lonregion < -180) Then lonregion = CShort(lonregion + 360)

                If lonregion > lonregionua Then
                    query = "lat > " & latregion & " and lat < " & latregionua & " and (lon > " & lonregion & " or lon < " & lonregionua & ")"
                Else
                    query = "lat > " & latregion & " and lat < " & latregionua & " and lon > " & lonregion & " and lon < " & lonregionua
                End If
                tempquery = query
                sort = "wmonr DESC"
                drows = ds.Select(tempquery, sort, DataViewRowState.CurrentRows)

                If drows.Length > 10 Then
                    GoTo Apa3
                End If

Apa1:
                suchradius = 1000.0F

                '///////////////////////////////////////////////////////////// ###############################################
                ' + und - 10 Grad am Nord- und Südpol

                latregion = CShort(Fix(Math.Round(latitude - 10.0F, 0)))
                latregionua = CShort(Fix(Math.Round(latitude + 10.0F, 0)))

                If Math.Cos(latrad) > 0.01 Then
                    dist_um = CSng(Math.Round(10.0F / Math.Cos(latrad), 0))
                    If dist_um > 179.0F Then dist_um = 179.0F
                Else
                    dist_um = 179.0F
                End If

                lonregion = CShort(Fix(Math.Round(longitude - dist_um, 0)))
                lonregionua = CShort(Fix(Math.Round(longitude + dist_um, 0)))

                If (lonregionua > 180) Then lonregionua = CShort(lonregionua - 360)
                If (lonregion < -180) Then lonregion = CShort(lonregion + 360)

                If lonregion > lonregionua Then
                    query = "lat > " & latregion & " and lat < " & latregionua & " and (lon > " & lonregion & " or lon < " & lonregionua & ")"
                Else
                    query = "lat > " & latregion & " and lat < " & latregionua & " and lon > " & lonregion & " and lon < " & lonregionua
                End If
                tempquery = query
                sort = "wmonr DESC"
                drows = ds.Select(tempquery, sort, DataViewRowState.CurrentRows)

                If drows.Length > 10 Then
                    GoTo Apa3
                End If

Apa2:
                suchradius = 2000.0F

                '///////////////////////////////////////////////////////////// ###############################################
                ' + und - 20 Grad am Nord- und Südpol

                latregion = CShort(Fix(Math.Round(latitude - 20.0F, 0)))
                latregionua = CShort(Fix(Math.Round(latitude + 20.0F, 0)))

                If Math.Cos(latrad) > 0.01 Then
                    dist_um = CSng(Math.Round(20.0F / Math.Cos(latrad), 0))
                    If dist_um > 179.0F Then dist_um = 179.0F
                Else
                    dist_um = 179.0F
                End If

                lonregion = CShort(Fix(Math.Round(longitude - dist_um, 0)))
                lonregionua = CShort(Fix(Math.Round(longitude + dist_um, 0)))

                If (lonregionua > 180) Then lonregionua = CShort(lonregionua - 360)
                If (lonregion < -180) Then lonregion = CShort(lonregion + 360)

                If lonregion > lonregionua Then
                    query = "lat > " & latregion & " and lat < " & latregionua & " and (lon > " & lonregion & " or lon < " & lonregionua & ")"
                Else
                    query = "lat > " & latregion & " and lat < " & latregionua & " and lon > " & lonregion & " and lon < " & lonregionua
                End If
                tempquery = query
                sort = "wmonr DESC"
                drows = ds.Select(tempquery, sort, DataViewRowState.CurrentRows)

                If drows.Length > 10 Then
                    GoTo Apa3
                End If

Apa2b:
                ' Last stage: there is no row-count check, and the scan runs on whatever the ±30
                ' box holds.
                suchradius = 3000.0F

                '///////////////////////////////////////////////////////////// ###############################################
                ' + und - jetzt 30 , noch mehr geht nicht.

                latregion = CShort(Fix(Math.Round(latitude - 30.0F, 0)))
                latregionua = CShort(Fix(Math.Round(latitude + 30.0F, 0)))

                If Math.Cos(latrad) > 0.01 Then
                    dist_um = CSng(Math.Round(30.0F / Math.Cos(latrad), 0))
                    If dist_um > 179.0F Then dist_um = 179.0F
                Else
                    dist_um = 179.0F
                End If

                lonregion = CShort(Fix(Math.Round(longitude - dist_um, 0)))
                lonregionua = CShort(Fix(Math.Round(longitude + dist_um, 0)))

                If (lonregionua > 180) Then lonregionua = CShort(lonregionua - 360)
                If (lonregion < -180) Then lonregion = CShort(lonregion + 360)

                If lonregion > lonregionua Then
                    query = "lat > " & latregion & " and lat < " & latregionua & " and (lon > " & lonregion & " or lon < " & lonregionua & ")"
                Else
                    query = "lat > " & latregion & " and lat < " & latregionua & " and lon > " & lonregion & " and lon < " & lonregionua
                End If
                tempquery = query
                sort = "wmonr DESC"
                drows = ds.Select(tempquery, sort, DataViewRowState.CurrentRows)

Apa3:
                ' numsta counts the stations accepted at the current radius. It restarts at zero
                ' each time the scan is entered, and the selection arrays are overwritten from
                ' index 0.
                numsta = 0

                If drows.Length > 0 Then

                    For II = 0 To drows.Length - 1
                        ' Rows whose fifth column is null are skipped entirely.
                        If Not IsDBNull(drows(II).Item(4)) Then
                            ' latdiff and lati hold the station latitude and longitude in radians.
                            latdiff = CSng(DGTORD * CSng(drows(II)("lat")))
                            lati = CSng(DGTORD * CSng(drows(II)("lon")))

                            lambdarad = CSng(Math.Sin(lati))
                            funkl = CSng(Math.Cos(lati))
                            lambdastatrad = CSng(Math.Sin(lonrad))
                            fsta = CSng(Math.Cos(lonrad))
                            deltaphirad = CSng(Math.Sin(latdiff))
                            gammastatrad = CSng(Math.Cos(latdiff))
                            phirad = CSng(Math.Sin(latrad))
                            phistatrad = CSng(Math.Cos(latrad))

                            ' Chord length between station and site as unit vectors (cos lat·sin
                            ' lon, cos lat·cos lon, sin lat). 2·asin(chord/2) turns it into the
                            ' central angle in radians, and multiplying by 6378 gives kilometres.
                            entfernung = CSng(Math.Sqrt((gammastatrad * lambdarad - phistatrad * lambdastatrad) ^ 2 + (gammastatrad * funkl - phistatrad * fsta) ^ 2 + (deltaphirad - phirad) ^ 2))
                            wrz = CSng(2.0F * Math.Asin(entfernung / 2.0F))
                            If wrz < 0 Then wrz = -wrz
                            If wrz > Math.PI / 2 Then wrz = CSng(wrz - Math.PI / 2)

                            ' Stretch factor that grows with the latitude difference: 1 +
                            ' 0.3·|Δlat in degrees|·(1 + mean of the two latitude sines). For a
                            ' site at 45 and a station at 47 this is about 1 + 0.3·2·1.72 ≈ 2.03.
                            distfaktor = CSng(1.0 + 0.3 * Math.Abs(latrad - latdiff) * RDTODG * (1.0F + (deltaphirad + phirad) / 2.0F))
                            ' The altitude difference, scaled by 0.3, is combined with the
                            ' horizontal distance; the result is compared with suchradius.
                            disttemp = CSng(distfaktor * Math.Sqrt((wrz * 6378.0F) ^ 2 + (0.3 * (drows(II)("alt") - altitude)) ^ 2))
                            ' ffw takes the ff3 value only for a station inside the radius. Below
                            ' it serves as a validity check, requiring a value above -990.
                            If disttemp < suchradius Then ffw = drows(II)("ff3")
                        Else
                            Continue For
                        End If

                        ' A valid station within 1 of the site is taken alone: Apaone copies its
                        ' monthly values without interpolation.
                        If (disttemp <= 1.0F) And (ffw > -990) Then
                            wmonr(0) = drows(II)("wmonr")
                            diststat(0) = disttemp
                            latstat(0) = drows(II)("lat")
                            StatHoehe(0) = drows(II)("alt")
                            lonstat(0) = drows(II)("lon")
                            numsta = 1
                            GoTo Apaone
                        ElseIf disttemp < suchradius And ffw > -990 Then
                            numsta = numsta + 1
                            ' Beyond the initial 121 slots, the candidate arrays grow one slot per
                            ' accepted station and keep their contents.
                            If numsta > distance.Length Then
                                ReDim Preserve wmo_selection(numsta - 1), distance(numsta - 1), lat(numsta - 1), alt(numsta - 1), lon(numsta - 1), StatHoehe(numsta - 1)
                            End If

                            wmo_selection(numsta - 1) = drows(II)("wmonr")
                            distance(numsta - 1) = disttemp
                            lat(numsta - 1) = drows(II)("lat")
                            alt(numsta - 1) = drows(II)("alt")
                            lon(numsta - 1) = drows(II)("lon")
                        End If

                    Next II
                End If

                ' Fewer than three stations widens the search. At 1000 and above, one or two
                ' stations are accepted as they are. With zero stations the code moves to the next
                ' stage, switches the table and restarts the loop, or, at 3000 with
                ' Period_Adaption not 0, gives up at Verlass1.
                If numsta < 3 Then
                    Select Case suchradius
                        ' This range also covers 300, so a miss at the second stage goes on to ±5.
                        Case 200.0F To 300.0F
                            GoTo Apa0
                        Case 500.0F
                            GoTo Apa1
                        Case 1000.0F
                            If numsta <> 0 Then Exit Do
                            If Period_Adaption <> 0 Then GoTo Apa2
                            ' persadapt records the switch so that Period_Adaption is put back to
                            ' 0 on every exit path.
                            Period_Adaption = 1
                            persadapt = True
                        Case 2000.0F
                            If numsta <> 0 Then Exit Do
                            If Period_Adaption <> 0 Then GoTo Apa2b
                            Period_Adaption = 1
                            persadapt = True
                        Case 3000.0F
                            If numsta <> 0 Then Exit Do
                            If Period_Adaption <> 0 Then GoTo Verlass1
                            Period_Adaption = 1
                            persadapt = True
                        Case Else
                            Exit Do
                    End Select
                Else
                    Exit Do
                End If
            Loop

Apastat:
            ' Array.Sort with two arrays sorts the distances and reorders the station numbers to
            ' match, so temp7 lists the stations nearest first.
            If numsta > 5 Then
                Dim temp6(numsta - 1) As Single
                Dim temp7(numsta - 1) As String
                Array.Copy(distance, temp6, numsta)
                Array.Copy(wmo_selection, temp7, numsta)
                Array.Sort(temp6, temp7)

                For KI = 0 To numsta - 1
                    ' Altitudes follow the sorted order by finding each station number's first
                    ' position in wmo_selection; a station number listed twice gets the first
                    ' entry's altitude.
                    k = CShort(Array.IndexOf(wmo_selection, temp7(KI)))
                    StatHoehe(KI) = alt(k)
                Next
                ' Only the six nearest are kept, matching the bounds of the per-station arrays.
                If numsta > 6 Then numsta = 6
                Array.Copy(temp6, diststat, numsta)
                Array.Copy(temp7, wmonr, numsta)
            ElseIf numsta > 0 Then
                Array.Copy(distance, diststat, numsta)
                Array.Copy(wmo_selection, wmonr, numsta)
                Array.Copy(alt, StatHoehe, numsta)
            End If

            ' Each chosen station gets its Lokaldb value from the station table; if the station is
            ' not listed, lokalstat stays 0.
            For KI = 0 To numsta - 1
                tempquery = "wmonr =" & wmonr(KI)
                sort = "wmonr DESC"
                Selection = dsstat.Select(tempquery, sort, DataViewRowState.CurrentRows)
                If Selection.Length > 0 Then
                    lokalstat(KI) = Selection(0)("Lokaldb")
                End If
            Next

            ' Höhenkor des Standortes bestimmen

            kpos = GetLageF(lokal, altitude)
            ' kpos is the site category from lokal and altitude; it selects the correction added
            ' to the blended value.
            counter = 0

            ' One pass per month: counter 0..11 reads columns ff1..ff12.
            Do

                m = 0
                cy = 0
                For JI = 0 To numsta - 1
                    ' -999 marks a station's missing month; values at or below -100 are left out
                    ' of both sums.
                    stationfaktor(JI) = -999
                    faktortab(JI) = GetLageF(lokalstat(JI), StatHoehe(JI))

                    tempquery = "wmonr = " & wmonr(JI)
                    sort = "wmonr DESC"
                    Selection = ds.Select(tempquery, sort, DataViewRowState.CurrentRows)
                    If Selection.Length > 0 Then
                        stationfaktor(JI) = CSng(Selection(0).Item("ff" & counter + 1))
                    Else
                        stationfaktor(JI) = -999
                    End If
                    ' The weight is (1 − r)²/r² with r = distance/suchradius, which lies between 0
                    ' and 1 for accepted stations. r = 0.5 gives weight 1 and r = 0.25 gives 9, so
                    ' nearer stations dominate.
                    wr1 = diststat(JI) / suchradius 'für Integration

                    If stationfaktor(JI) > -100 And wr1 > 0.0F Then
                        cy = cy + ((1.0F - wr1) ^ 2) / (wr1 ^ 2)
                    End If
                Next

                c0 = 10000.0F
                For KI = 0 To numsta - 1
                    If diststat(KI) > 0.0F And diststat(KI) < c0 Then c0 = diststat(KI)
                Next

                cx = 0.0F
                n = 0
                For KI = 0 To numsta - 1
                    wr1 = diststat(KI) / suchradius 'für Integration
                    ' Interpolation

                    If stationfaktor(KI) > -100 And wr1 > 0 Then
                        ' The station's own correction is removed only when the corrected value
                        ' stays above 0.5; otherwise the raw value is used.
                        If stationfaktor(KI) - kkoeff(faktortab(KI)) > 0.5 Then
                            cx = cx + (stationfaktor(KI) - kkoeff(faktortab(KI))) * (((1.0F - wr1) ^ 2) / (wr1 ^ 2))
                        Else
                            cx = cx + stationfaktor(KI) * (((1.0F - wr1) ^ 2) / (wr1 ^ 2))
                        End If
                    End If
                Next

                ' A valid station closer than 1 in slot 0 is used directly with the site
                ' correction. Otherwise the result is the weighted mean cx/cy plus the site
                ' correction, or -999 when no station had a valid value.
                If diststat(0) < 1.0F And stationfaktor(0) > -80 Then
                    ffw = stationfaktor(0) + kkoeff(kpos)
                Else
                    If cy > 0.0F Then
                        ffw = (cx / cy + kkoeff(kpos))
                    Else
                        ffw = -999
                    End If
                End If


                ' Complete the interpolated monthly data
                ffi(counter) = CSng(Math.Round(ffw, 1))
                numsta2 = numsta

                ' ffi(12) collects the twelve months and becomes their mean after the loop; a
                ' month at -999 leaves it at -999.
                ffi(12) = ffi(12) + ffi(counter)
                counter = counter + 1

            Loop Until counter > 11

            ' After the loop ffi(12) is divided by 12, and any month at or below -990 forces the
            ' mean to -999.
            ffi(12) = ffi(12) / 12.0F
            For counter = 0 To 11
                If ffi(counter) <= -990 Then ffi(12) = -999
            Next
            ' Number of stations that took part, at most six.
            NStatFFFlag = numsta

            If persadapt = True Then
                Period_Adaption = 0
            End If
            Exit Sub

Apaone:
            ' Copies the twelve values of the single close station and applies the same mean rule;
            ' flag 99 marks this path.
            counter = 0

            Do
                tempquery = "wmonr = " & wmonr(0)
                sort = "wmonr DESC"
                Selection = ds.Select(tempquery, sort, DataViewRowState.CurrentRows)
                If Selection.Length > 0 Then
                    ffw = CSng(Selection(0).Item("ff" & counter + 1))
                Else
                    ffw = -999
                End If

                ffi(counter) = CSng(Math.Round(ffw, 1))

                ffi(12) = ffi(12) + ffi(counter)
                counter = counter + 1

            Loop Until counter > 11

            ffi(12) = ffi(12) / 12.0F
            For counter = 0 To 11
                If ffi(counter) <= -990 Then ffi(12) = -999
            Next
            NStatFFFlag = 99
        Catch ex As Exception
            ' Any exception closes the connection, marks all thirteen outputs missing, sets the
            ' flag to 0 and hands over to zonalmean_ff, as the no-station path does.
            Dim imain As String = ex.Message
            If DBVerb IsNot Nothing Then DBVerb.Close()
            For counter = 0 To 12
                ffi(counter) = -999
            Next
            NStatFFFlag = 0
            zonalmean_ff()
        End Try

        If persadapt = True Then
            Period_Adaption = 0
        End If
        Exit Sub

' Reached only from the radius-3000 stage when no station was accepted and Period_Adaption was not
' 0.
Verlass1:
        For counter = 0 To 12
            ffi(counter) = -999
        Next
        NStatFFFlag = 0
        zonalmean_ff()

        If persadapt = True Then
            Period_Adaption = 0
        End If

    End Sub

End Module
