' Estimates monthly and annual air temperatures for the current site from nearby weather stations
' held in an Access database. Both tables are loaded into memory, and then a latitude/longitude
' box around the site is widened in steps until it holds enough stations. Each candidate gets a
' distance from the great-circle angle plus its altitude difference. Up to six stations are
' combined with inverse-distance weights, after removing a per-month correction for each station's
' location class and adjusting for altitude. Results go into the shared arrays tti,
' NearestStationTa, nearestTa and NStatTaFlag, with ZonalMean_TT as the fallback when no station
' is usable.
Partial Module InterPolation

    ''' <summary>
    ''' Reads the shared site values latitude, longitude, latrad, lonrad, altitude, lokal, userdir
    ''' and Period_Adaption. Writes tti(0..11) for the months and tti(12) for the annual mean, plus
    ''' the nearest-station outputs. Control moves between the search rings through labels, so the
    ''' value of abstandtti at each jump decides where the search resumes.
    ''' </summary>
    Friend Sub TaInterPolGeo_tmy3usa()
        ' Correction table indexed by month (0..11) and location class (0..10). It is refilled on
        ' every call. Column 0 is all zeros, so class 0 adds no correction.
        Static g(11, 10) As Single
        Dim dra() As DataRow
        Dim drs() As DataRow
        Dim sdi(6) As Short
        Dim ZO As Short
        Dim ZU As Short
        Dim V1 As Short
        Dim L2 As Short
        Dim L3 As Short
        Dim LB As Short
        Dim I As Short
        Dim loesch As Short
        Dim qe As Short
        Dim ZOE As Short
        Dim ZOE1 As Short
        Dim Zae As Short
        Dim abs_untlat_fak1 As Short
        Dim ii As Integer
        Dim co As Single
        Dim co1 As Single
        Dim ja As Single
        Dim nh As Single
        Dim s As Single
        Dim x1 As Single
        Dim dr1 As Single
        Dim dL1 As Single
        Dim dh1 As Single
        Dim L_r As Single
        Dim erdradmittel As Single
        Dim chord As Single
        Dim cst1 As Single
        Dim abs_untlat_fak2 As Single
        Dim distance As Single
        Dim t1a As Single
        Dim KA As Single
        Dim gewsum As Single
        Dim summe As Single
        Dim nearest As Single
        Dim nearTa As Single
        Dim abstandtti As Single
        Dim lamnichtda As Boolean
        Dim monatfehlt As Boolean

        Dim narr(6) As Single
        Dim narrlat(120) As Single
        Dim narrKe(120) As Short
        Dim narrlon(6) As Single
        Dim narrwmonr1(120) As String
        Dim narrwmonr2(120) As String
        Dim narr1(120) As Single
        Dim narrlat1(120) As Single
        Dim narrKe1(120) As Short
        Dim narrlonge(120) As Single
        Dim sdd1(120) As Short
        Dim sdd(120) As Short
        Dim sdi1(6) As Single
        Dim tmonat(5) As Single
        Dim newarr() As Single
        Dim narrwmonr() As String
        Dim newarrKe() As Single

        Dim sql As String
        Dim sql1 As String
        Dim SQL1a As String
        Dim sort As String
        Dim datasource As String
        Dim errormes As String
        Dim ffile As String
        Dim connz As String
        Dim dctable As Object
        Dim footable As Object
        Dim DataAdapter As OleDb.OleDbDataAdapter
        Dim myConnection As OleDb.OleDbConnection

        ffile = userdir & "dat2010pw.mdb"
        ' Builds a Jet OLE DB connection to the database file in the user directory. It is opened
        ' once per pass through aufr.
        connz = "Provider=Microsoft.Jet.OleDb.4.0;Data Source=" & ffile & ";Jet OLEDB:Database Password=DB_PASSWORD_PLACEHOLDER;"
        ' Per-call store of the correction chosen for each month and class. Cells are filled only
        ' while months are processed, and unfilled cells stay 0.
        Dim monate(11, 10) As Single

        g(0, 0) = 0.0
        g(1, 0) = 0.0
        g(2, 0) = 0.0
        g(3, 0) = 0.0
        g(4, 0) = 0.0
        g(5, 0) = 0.0
        g(6, 0) = 0.0
        g(7, 0) = 0.0
        g(8, 0) = 0.0
        g(9, 0) = 0.0
        g(10, 0) = 0.0
        g(11, 0) = 0.0
        g(0, 1) = 1.8
        g(1, 1) = 1.5
        g(2, 1) = 1.2
        g(3, 1) = 1.0
        g(4, 1) = 0.8
        g(5, 1) = 0.6
        g(6, 1) = 0.8
        g(7, 1) = 0.8
        g(8, 1) = 1.1
        g(9, 1) = 1.4
        g(10, 1) = 1.7
        g(11, 1) = 1.7
        g(0, 2) = 0.3
        g(1, 2) = 0.3
        g(2, 2) = 0.2
        g(3, 2) = 0.2
        g(4, 2) = 0.2
        g(5, 2) = 0.2
        g(6, 2) = 0.1
        g(7, 2) = 0.1
        g(8, 2) = 0.1
        g(9, 2) = 0.2
        g(10, 2) = 0.2
        g(11, 2) = 0.2
        g(0, 3) = -1.6
        g(1, 3) = -0.7
        g(2, 3) = -0.5
        g(3, 3) = -0.4
        g(4, 3) = -0.4
        g(5, 3) = -0.3
        g(6, 3) = -0.3
        g(7, 3) = -0.2
        g(8, 3) = -0.2
        g(9, 3) = -0.4
        g(10, 3) = -0.7
        g(11, 3) = -1.2
        g(0, 4) = 1.2
        g(1, 4) = 0.8
        g(2, 4) = 0.0
        g(3, 4) = -0.5
        g(4, 4) = -0.7
        g(5, 4) = -0.7
        g(6, 4) = -0.4
        g(7, 4) = -0.1
        g(8, 4) = 0.4
        g(9, 4) = 0.6
        g(10, 4) = 0.7
        g(11, 4) = 1.1
        g(0, 5) = 1.1
        g(1, 5) = 1.0
        g(2, 5) = 0.8
        g(3, 5) = 0.8
        g(4, 5) = 0.8
        g(5, 5) = 0.8
        g(6, 5) = 0.8
        g(7, 5) = 0.9
        g(8, 5) = 0.9
        g(9, 5) = 0.9
        g(10, 5) = 1.1
        g(11, 5) = 1.2
        g(0, 6) = 3.4
        g(1, 6) = 2.9
        g(2, 6) = 1.9
        g(3, 6) = 1.3
        g(4, 6) = 1.3
        g(5, 6) = 1.3
        g(6, 6) = 1.5
        g(7, 6) = 1.7
        g(8, 6) = 1.8
        g(9, 6) = 2.1
        g(10, 6) = 2.8
        g(11, 6) = 3.7
        g(0, 7) = 1.8
        g(1, 7) = 1.6
        g(2, 7) = 1.1
        g(3, 7) = 1.0
        g(4, 7) = 1.0
        g(5, 7) = 0.7
        g(6, 7) = 0.9
        g(7, 7) = 1.0
        g(8, 7) = 1.0
        g(9, 7) = 1.2
        g(10, 7) = 1.6
        g(11, 7) = 2.1
        g(0, 8) = 0.9
        g(1, 8) = 0.8
        g(2, 8) = 0.6
        g(3, 8) = 0.5
        g(4, 8) = 0.4
        g(5, 8) = 0.4
        g(6, 8) = 0.3
        g(7, 8) = 0.4
        g(8, 8) = 0.4
        g(9, 8) = 0.6
        g(10, 8) = 0.7
        g(11, 8) = 0.9
        g(0, 9) = 1.7
        g(1, 9) = 0.5
        g(2, 9) = 1.0
        g(3, 9) = 0.7
        g(4, 9) = 0.7
        g(5, 9) = 0.7
        g(6, 9) = 0.8
        g(7, 9) = 0.9
        g(8, 9) = 0.9
        g(9, 9) = 1.1
        g(10, 9) = 1.4
        g(11, 9) = 1.9
        g(0, 10) = -3.9
        g(1, 10) = -2.8
        g(2, 10) = -1.7
        g(3, 10) = -0.4
        g(4, 10) = -0.4
        g(5, 10) = -0.3
        g(6, 10) = -0.3
        g(7, 10) = -0.2
        g(8, 10) = -0.2
        g(9, 10) = -1.0
        g(10, 10) = -2.2
        g(11, 10) = -3.8


        ' Reset here and tested at the end to decide whether ZonalMean_TT runs.
        NotPossFlag = 0

        Try
            ' The first pass uses the tmy3 temperature table with its matching station index.
            ' Later passes switch tables and jump back to aufr.
            datasource = "SELECT * FROM temperature_tmy3"
            sql = "SELECT * FROM mn70_tmy3"

            lamnichtda = False
' Reload point. Each jump back here reopens the database and refills both tables from the
' currently selected queries.
aufr:
            ' Set only after a wider ring found nothing while Period_Adaption was 1. It switches
            ' to the mn70_stations index and picks a temperature table: temperature_6190 for
            ' Period_Adaption 0, otherwise temperature_0009.
            If lamnichtda Then
                sql = "SELECT * FROM mn70_stations"
                If Period_Adaption = 0 Then
                    datasource = "SELECT * FROM temperature_6190"
                ElseIf Period_Adaption = 1 Then
                    datasource = "SELECT * FROM temperature_0009"
                Else
                    datasource = "SELECT * FROM temperature_0009"
                End If

            End If

            ' Both tables are read fully into memory and the connection is closed in Finally.
            ' Every later lookup is a DataTable.Select on these copies.
            myConnection = New System.Data.OleDb.OleDbConnection(connz)
            myConnection.Open()

            Try
                DataAdapter = New System.Data.OleDb.OleDbDataAdapter(datasource, myConnection)
                dctable = New DataTable("data")
                DataAdapter.Fill(dctable)
                DataAdapter = New System.Data.OleDb.OleDbDataAdapter(sql, myConnection)
                footable = New DataTable("stations")
                DataAdapter.Fill(footable)
            Finally
                myConnection.Close()
            End Try
            ' The annual total is summed month by month into tti(12), so it must start at zero for
            ' each pass.
            tti(12) = 0.0
            ' Distance limit of the current ring. It also serves as the divisor for the weights
            ' and as the state read by the Select Case blocks after o7.
            abstandtti = 200.0
            ' First ring: latitude bounds of ±2 degrees, rounded to whole degrees. The filter uses
            ' strict inequalities.
            V1 = Fix(Math.Round(latitude - 2, 0))
            ZU = Fix(Math.Round(latitude + 2, 0))
            ' Longitude half-width grows as 1/cos(latitude) so the box covers similar ground in
            ' every direction, and it is capped at 179 near the poles. Example: latitude 60 gives
            ' cos 0.5 and co = 4.
            If Math.Cos(latrad) > 0.01 Then
                co = Math.Round(2 / Math.Cos(latrad), 0)
                If co > 179 Then
                    co = 179
                End If
            Else
                co = 179
            End If
            L2 = Fix(Math.Round(longitude - co, 0))
            ZO = Fix(Math.Round(longitude + co, 0))
            ' Bounds outside ±180 are wrapped into range. If the wrapped lower bound then exceeds
            ' the upper, the box crosses the antimeridian and needs an OR filter. Example:
            ' longitude 179 with co 2 gives L2 = 177 and ZO = -179, so the filter is "lon > 177 or
            ' lon < -179".
            If L2 < -180 Then
                L2 = L2 + 360
            End If
            If ZO > 180 Then
                ZO = ZO - 360
            End If
            If L2 > ZO Then
                sql = "lat > " & CStr(V1) & " and lat < " & CStr(ZU) & " and (lon > " & CStr(L2) & " or lon < " & CStr(ZO) & ")"
            Else
                sql = "lat > " & CStr(V1) & " and lat < " & CStr(ZU) & " and lon > " & CStr(L2) & " and lon < " & CStr(ZO)
            End If

            SQL1a = sql
            sort = "wmonr DESC"
            ' Late-bound Select on the temperature table, returning matching rows sorted by
            ' descending station number.
            drs = dctable.Select(SQL1a, sort, DataViewRowState.CurrentRows)

            ' With at most one row in the smallest box, a tmy3 pass moves to the 2000–2009 table
            ' and the station index and reloads. Any other pass jumps straight to the 5-degree
            ' ring.
            If drs.Length <= 1 Then
                If datasource = "SELECT * FROM temperature_tmy3" Then
                    datasource = "SELECT * FROM temperature_0009"
                    sql = "SELECT * FROM mn70_stations"
                    GoTo aufr
                Else
                    GoTo weiter3
                End If
            End If

            ' More than 10 candidates is enough to go on and evaluate distances.
            If drs.Length > 10 Then GoTo o7 '10 stations

' Second ring: ±3 degrees with a 300 limit.
o2:
            abstandtti = 300.0
            V1 = Fix(Math.Round(latitude - 3, 0))
            ZU = Fix(Math.Round(latitude + 3, 0))
            If Math.Cos(latrad) > 0.01 Then

                co = Math.Round(3 / Math.Cos(latrad), 0)
                If co > 179 Then
                    co = 179
                End If
            Else
                co = 179
            End If

            L2 = Fix(Math.Round(longitude - co, 0))
            If L2 < -180 Then
                L2 = L2 + 360
            End If
            ZO = Fix(Math.Round(longitude + co, 0))
            If ZO > 180 Then
                ZO = ZO - 360
            End If
            If L2 > ZO Then
                sql = "lat > " & CStr(V1) & " and lat < " & CStr(ZU) & " and (lon > " & CStr(L2) & " or lon < " & CStr(ZO) & ")"
            Else
                sql = "lat > " & CStr(V1) & " and lat < " & CStr(ZU) & " and lon > " & CStr(L2) & " and lon < " & CStr(ZO)
            End If

            SQL1a = sql
            sort = "wmonr DESC"
            drs = dctable.Select(SQL1a, sort, DataViewRowState.CurrentRows)

            If drs.Length > 10 Then GoTo o7 '10 stations

            ' If the 3-degree box still has 10 or fewer rows on the tmy3 tables, the code switches
            ' to the "temperature" table and reloads before any wider ring is tried.
            If datasource = "SELECT * FROM temperature_tmy3" Then
                datasource = "SELECT * FROM temperature"
                sql = "SELECT * FROM mn70_stations"
                GoTo aufr
            End If

' Third ring: ±5 degrees with a 500 limit.
weiter3:

            abstandtti = 500.0
            V1 = Fix(Math.Round(latitude - 5, 0))
            ZU = Fix(Math.Round(latitude + 5, 0))
            If Math.Cos(latrad) > 0.01 Then

                co = Math.Round(5 / Math.Cos(latrad), 0)
                If co > 179 Then
                    co = 179
                End If
            Else
                co = 179
            End If
            L2 = Fix(Math.Round(longitude - co, 0))
            If L2 < -180 Then
                L2 = L2 + 360
            End If
            ZO = Fix(Math.Round(longitude + co, 0))
            If ZO > 180 Then
                ZO = ZO - 360
            End If
            If L2 > ZO Then
                sql = "lat > " & CStr(V1) & " and lat < " & CStr(ZU) & " and (lon > " & CStr(L2) & " or lon < " & CStr(ZO) & ")"
            Else
                sql = "lat > " & CStr(V1) & " and lat < " & CStr(ZU) & " and lon > " & CStr(L2) & " and lon < " & CStr(ZO)
            End If

            SQL1a = sql
            sort = "wmonr DESC"
            drs = dctable.Select(SQL1a, sort, DataViewRowState.CurrentRows)

            If drs.Length > 10 Then GoTo o7

' Fourth ring: ±10 degrees with a 1000 limit.
weiter4:

            abstandtti = 1000.0
            V1 = Fix(Math.Round(latitude - 10, 0))
            ZU = Fix(Math.Round(latitude + 10, 0))
            If Math.Cos(latrad) > 0.01 Then

                co = Math.Round(10 / Math.Cos(latrad), 0)
                If co > 179 Then
                    co = 179
                End If
            Else
                co = 179
            End If
            L2 = Fix(Math.Round(longitude - co, 0))
            If L2 < -180 Then
                L2 = L2 + 360
            End If
            ZO = Fix(Math.Round(longitude + co, 0))
            If ZO > 180 Then
                ZO = ZO - 360
            End If
            If L2 > ZO Then
                sql = "lat > " & CStr(V1) & " and lat < " & CStr(ZU) & " and (lon > " & CStr(L2) & " or lon < " & CStr(ZO) & ")"
            Else
                sql = "lat > " & CStr(V1) & " and lat < " & CStr(ZU) & " and lon > " & CStr(L2) & " and lon < " & CStr(ZO)
            End If

            SQL1a = sql
            sort = "wmonr DESC"
            drs = dctable.Select(SQL1a, sort, DataViewRowState.CurrentRows)

            If drs.Length > 10 Then GoTo o7

' Fifth ring: ±20 degrees with a 2000 limit.
weiter5:

            abstandtti = 2000.0
            V1 = Fix(Math.Round(latitude - 20, 0))
            ZU = Fix(Math.Round(latitude + 20, 0))
            If Math.Cos(latrad) > 0.01 Then
                co = Math.Round(20 / Math.Cos(latrad), 0)
                If co > 179 Then
                    co = 179
                End If

            Else
                co = 179
            End If
            L2 = Fix(Math.Round(longitude - co, 0))
            If L2 < -180 Then
                L2 = L2 + 360
            End If
            ZO = Fix(Math.Round(longitude + co, 0))
            If ZO > 180 Then
                ZO = ZO - 360
            End If
            If L2 > ZO Then
                sql = "lat > " & CStr(V1) & " and lat < " & CStr(ZU) & " and (lon > " & CStr(L2) & " or lon < " & CStr(ZO) & ")"
            Else
                sql = "lat > " & CStr(V1) & " and lat < " & CStr(ZU) & " and lon > " & CStr(L2) & " and lon < " & CStr(ZO)
            End If


            SQL1a = sql
            sort = "wmonr DESC"
            drs = dctable.Select(SQL1a, sort, DataViewRowState.CurrentRows)

            If drs.Length > 10 Then GoTo o7

' Last ring: ±30 degrees with a 3000 limit. It falls through to o7 whatever the row count.
weiter6:

            abstandtti = 3000.0
            V1 = Fix(Math.Round(latitude - 30, 0))
            ZU = Fix(Math.Round(latitude + 30, 0))
            If Math.Cos(latrad) > 0.01 Then

                co = Math.Round(30 / Math.Cos(latrad), 0)
                If co > 179 Then
                    co = 179
                End If


            Else
                co = 179
            End If
            L2 = Fix(Math.Round(longitude - co, 0))
            If L2 < -180 Then
                L2 = L2 + 360
            End If
            ZO = Fix(Math.Round(longitude + co, 0))
            If ZO > 180 Then
                ZO = ZO - 360
            End If
            If L2 > ZO Then
                sql = "lat > " & CStr(V1) & " and lat < " & CStr(ZU) & " and (lon > " & CStr(L2) & " or lon < " & CStr(ZO) & ")"
            Else
                sql = "lat > " & CStr(V1) & " and lat < " & CStr(ZU) & " and lon > " & CStr(L2) & " and lon < " & CStr(ZO)
            End If
            SQL1a = sql
            sort = "wmonr DESC"
            drs = dctable.Select(SQL1a, sort, DataViewRowState.CurrentRows)
' Works out a distance for each row, keeps those inside abstandtti, and counts them in L3.
o7:
            L3 = 0
            If drs.Length > 0 Then
                ii = -1
                Do While ii <> drs.Length - 1
                    ii = ii + 1
                    t1a = -999
                    ' A null in column 4 skips the distance step, so t1a stays -999 and the row is
                    ' not kept.
                    If IsDBNull(drs(ii).Item(4)) = False Then
                        ' Station latitude and longitude in radians. Trigonometry for both site
                        ' and station follows.
                        erdradmittel = DGTORD * CSng(drs(ii).Item("lat"))
                        L_r = DGTORD * CSng(drs(ii).Item("lon"))
                        x1 = Math.Sin(L_r)
                        ja = Math.Cos(L_r)
                        dr1 = Math.Sin(lonrad)
                        nh = Math.Cos(lonrad)
                        dL1 = Math.Sin(erdradmittel)
                        co1 = Math.Cos(erdradmittel)
                        dh1 = Math.Sin(latrad)
                        s = Math.Cos(latrad)
                        ' Straight-line distance between the two points as unit vectors (cos
                        ' lat·sin lon, cos lat·cos lon, sin lat). 2·asin(chord/2) turns it into
                        ' the central angle.
                        chord = Math.Sqrt((co1 * x1 - s * dr1) ^ 2 + (co1 * ja - s * nh) ^ 2 + (dL1 - dh1) ^ 2)
                        cst1 = 2 * Math.Asin(chord / 2)
                        If cst1 < 0 Then cst1 = -cst1
                        If cst1 > Math.PI / 2 Then
                            cst1 = cst1 - Math.PI / 2
                        End If

                        ' Penalty for latitude difference: 1 + 0.3 × |Δlat in degrees| × (1 + mean
                        ' of the two latitude sines). Example: site at 0° and station at 2° give
                        ' 0.6 × 1.017, so the factor is about 1.61.
                        abs_untlat_fak2 = 1 + 0.3 * Math.Abs(latrad - erdradmittel) * RDTODG * (1 + (dL1 + dh1) / 2)

                        ' Arc length on a sphere of radius 6378, combined with 0.4 times the
                        ' altitude difference, then scaled by the penalty. Example: an angle of
                        ' 0.01 and an altitude difference of 100 give sqrt(63.8² + 40²) ≈ 75.3
                        ' before scaling.
                        distance = abs_untlat_fak2 * Math.Sqrt(Math.Pow(cst1 * 6378, 2) + (0.4 * (drs(ii).Item("alt") - altitude)) ^ 2)

                        If distance < abstandtti Then

                            ' The tt3 value is read only to mark the station as usable. A value
                            ' above -990 counts as present.
                            t1a = drs(ii).Item("tt3")
                        End If
                    End If
                    ' A usable station within distance 1 is taken as the site itself, and its
                    ' monthly values are copied directly at o9.
                    If distance <= 1 And t1a > -990 Then
                        narrwmonr1(0) = drs(ii).Item("wmonr")
                        narr(0) = distance
                        narrlat(0) = drs(ii).Item("lat")
                        narrKe(0) = drs(ii).Item("alt")
                        narrlon(0) = drs(ii).Item("lon")
                        L3 = 1
                        sdd1(0) = 0
                        sdd(0) = sdd1(0)
                        GoTo o9

                    ElseIf distance < abstandtti And t1a > -990 And L3 < 121 Then
                        L3 = L3 + 1
                        narrwmonr2(L3 - 1) = drs(ii).Item("wmonr")
                        narr1(L3 - 1) = distance
                        narrlat1(L3 - 1) = drs(ii).Item("lat")
                        narrKe1(L3 - 1) = drs(ii).Item("alt")
                        narrlonge(L3 - 1) = drs(ii).Item("lon")
                        sdd1(L3 - 1) = 0

                    End If

                Loop
            End If
            ' With no station kept, the search moves to the next ring. From the 1000, 2000 and
            ' 3000 rings, Period_Adaption 1 is first reset to 0 and the tables are reloaded
            ' instead. After the 3000 ring with nothing found, control goes to notpa.
            If L3 = 0 Then

                Select Case abstandtti
                    Case 200 To 300
                        GoTo weiter3
                    Case 500
                        GoTo weiter4
                    Case 1000
                        If L3 = 0 Then
                            If Period_Adaption = 1 Then
                                Period_Adaption = 0
                                lamnichtda = True
                                GoTo aufr

                            End If
                            GoTo weiter5

                        End If

                    Case 2000
                        If L3 = 0 Then
                            If Period_Adaption = 1 Then
                                Period_Adaption = 0
                                lamnichtda = True
                                GoTo aufr

                            End If
                            GoTo weiter6

                        End If

                    Case 3000
                        If L3 = 0 Then
                            If Period_Adaption = 1 Then
                                Period_Adaption = 0
                                lamnichtda = True
                                GoTo aufr
                            End If
                            GoTo notpa

                        End If

                End Select

            End If
            ' Fewer than three stations in the first two rings is not enough. The 200 ring retries
            ' at 300, and the 300 ring retries at 500.
            If L3 < 3 Then
                Select Case abstandtti
                    Case 200
                        GoTo o2
                    Case 300
                        GoTo weiter3
                End Select
            End If

            ' For more than five stations, the distances are sorted together with their station
            ' numbers as keys. Each station's altitude, latitude and sdd are then found again by
            ' station number, which requires numbers to be distinct among the candidates. Only the
            ' six nearest are kept.
            If L3 > 5 Then
                ReDim newarr(L3 - 1)
                ReDim narrwmonr(L3 - 1)
                Array.Copy(narr1, newarr, L3)
                Array.Copy(narrwmonr2, narrwmonr, L3)
                Array.Sort(newarr, narrwmonr)
                For ZOE = 0 To L3 - 1
                    Zae = Array.IndexOf(narrwmonr2, narrwmonr(ZOE))
                    narrKe(ZOE) = narrKe1(Zae)
                    narrlat(ZOE) = narrlat1(Zae)
                    sdd(ZOE) = sdd1(Zae)
                Next ZOE

                If L3 > 6 Then
                    L3 = 6
                End If
                Array.Copy(newarr, narr, L3)
                Array.Copy(narrwmonr, narrwmonr1, L3)
            ElseIf L3 > 0 Then
                Array.Copy(narr1, narr, L3)
                Array.Copy(narrwmonr2, narrwmonr1, L3)
                Array.Copy(narrKe1, narrKe, L3)
                Array.Copy(narrlat1, narrlat, L3)
                Array.Copy(sdd1, sdd, L3)
            End If

            ' sdd entries are only ever set to 0 above, so each station looks up its Lokaldb value
            ' in the station table. A station that is not found keeps sdi1 at 0.
            For ZOE = 0 To L3 - 1

                If sdd(ZOE) = 0 Then 'Station aus Datenbank nach wmonr suchen
                    sql1 = "wmonr = " & narrwmonr1(ZOE)
                    sort = "wmonr DESC"
                    dra = footable.Select(sql1, sort, DataViewRowState.CurrentRows)

                    If dra.Length > 0 Then
                        sdi1(ZOE) = dra(0).Item("Lokaldb")
                    End If
                Else 'Station ist in dieser Datenbank
                    sdi1(ZOE) = 0 ' der lokale Datensatz ist also "0"
                End If

            Next

            ' Location class of the site. It is used as the g column for the site correction, and
            ' 0 means no correction.
            KaTi = GetLage(lokal, altitude)

            '###################################################################################################
            'die Temperaturwerte holen
            qe = 0
            monatfehlt = False
            ' One pass per month. Month qe reads column "tt" & (qe+1), so January is tt1.
            Do

                LB = 0
                gewsum = 0.0
                For ZOE1 = 0 To L3 - 1
                    tmonat(ZOE1) = -999
                    ' Class of each station from its Lokaldb value and altitude. It selects that
                    ' station's g column.
                    sdi(ZOE1) = GetLage(sdi1(ZOE1), narrKe(ZOE1))

                    sql1 = "wmonr = " & narrwmonr1(ZOE1)
                    sort = "wmonr DESC"
                    dra = dctable.Select(sql1, sort, DataViewRowState.CurrentRows)

                    If dra.Length > 0 Then
                        tmonat(ZOE1) = dra(0).Item("tt" & CStr(qe + 1))
                    Else
                        tmonat(ZOE1) = -999
                    End If

                    ' Relative distance from 0 up to below 1. The weight (1−KA)²/KA² gives 9 at KA
                    ' 0.25 and 1 at KA 0.5, while KA = 0 is skipped to avoid dividing by zero.
                    KA = narr(ZOE1) / abstandtti

                    ' Monthly values of -100 or less count as missing and add no weight.
                    If tmonat(ZOE1) > -100 And KA > 0 Then
                        gewsum = gewsum + ((1 - KA) ^ 2) / (KA ^ 2)
                    End If
                Next
                ' nearest becomes the smallest site-minus-station altitude among stations within
                ' 1.5 times the nearest distance. It chooses the lapse factor below.
                nearest = 2000
                ' With one to five stations the list is not yet sorted, so station numbers are
                ' sorted by distance into NearestStationTa. Six stations are already sorted.
                If L3 < 6 And L3 > 0 Then
                    ReDim newarrKe(L3 - 1)
                    Array.Copy(narrwmonr1, NearestStationTa, L3)
                    Array.Copy(narr, newarrKe, L3)
                    Array.Sort(newarrKe, NearestStationTa)

                    nearTa = newarrKe(0)

                ElseIf L3 > 0 Then
                    nearTa = narr(0)
                    For ZOE = 0 To 5
                        NearestStationTa(ZOE) = narrwmonr1(ZOE)
                    Next
                Else
                    nearTa = 10000
                    NearestStationTa(0) = ""
                    NearestStationTa(1) = ""
                    NearestStationTa(2) = ""
                End If
                nearestTa = nearTa
                ' _________________________________________________________
                For ZOE = 0 To L3 - 1
                    If narr(ZOE) < nearTa * 1.5 Then
                        If altitude - narrKe(ZOE) < nearest Then
                            nearest = altitude - narrKe(ZOE)
                        End If
                    End If
                Next
                'berechnen des mittleren Wertes
                summe = 0
                I = 0
                For ZOE = 0 To L3 - 1
                    KA = narr(ZOE) / abstandtti
                    ' Station correction for this month. Stations south of the equator use the row
                    ' six months ahead, so January (0) reads row 6. Class 4 within ±10° latitude
                    ' gets no correction.
                    If sdi(ZOE) > 0 Then
                        If narrlat(ZOE) >= 0 Then

                            monate(qe, sdi(ZOE)) = g(qe, sdi(ZOE))   '### TEMPERATURMONATSMITTEL N

                        Else
                            abs_untlat_fak1 = (qe + 6) Mod 12
                            monate(qe, sdi(ZOE)) = g(abs_untlat_fak1, sdi(ZOE))
                        End If
                        If sdi(ZOE) = 4 And (narrlat(ZOE) < 10 And narrlat(ZOE) > -10) Then


                            monate(qe, sdi(ZOE)) = 0

                        End If

                    End If

                    ' Adds the weighted anomaly: station value minus its class correction plus an
                    ' altitude adjustment. Example: a station at 200 and site at 500 add −300 ×
                    ' 0.005 = −1.5 when nearest > 200, or −0.3 with 0.001 otherwise.
                    If tmonat(ZOE) > -100 And KA > 0 Then
                        If nearest > 200 Then
                            summe = summe + (tmonat(ZOE) - monate(qe, sdi(ZOE)) + (narrKe(ZOE) - altitude) * 0.005) * ((1 - KA) ^ 2 / KA ^ 2)
                        Else
                            summe = summe + (tmonat(ZOE) - monate(qe, sdi(ZOE)) + (narrKe(ZOE) - altitude) * 0.001) * ((1 - KA) ^ 2 / KA ^ 2)
                        End If

                    End If
                Next

                ' Site correction, using the same southern six-month shift and the same class 4
                ' tropical rule as the stations.
                If KaTi > 0 Then

                    If latitude >= 0 Then
                        monate(qe, KaTi) = g(qe, KaTi)   '### TEMPERATURMONATSMITTEL N
                    Else
                        abs_untlat_fak1 = (qe + 6) Mod 12   'süd
                        monate(qe, KaTi) = g(abs_untlat_fak1, KaTi)
                    End If
                    If KaTi = 4 And (latitude <= 10 And latitude >= -10) Then
                        monate(qe, KaTi) = 0
                    End If

                End If
                '####################################################################
                If narr(0) < 1 And tmonat(0) > -80 Then
                    t1a = tmonat(0)
                ElseIf gewsum > 0 Then
                    t1a = summe / gewsum + monate(qe, KaTi)
                Else
                    t1a = -999
                End If

                ' Values are rounded to one decimal. A missing month is -999 and makes the annual
                ' value -999.
                tti(qe) = CSng(Math.Round(t1a, 1))
                loesch = L3
                If t1a = -999 Then
                    monatfehlt = True
                Else
                    tti(12) = tti(12) + tti(qe)
                End If
                qe = qe + 1
            Loop While qe <= 11
            ' Always divides by 12, so the annual value is valid only when no month was flagged.
            tti(12) = tti(12) / 12
            If monatfehlt Then tti(12) = -999

            ' The number of stations used is recorded. This path returns here, so the fallback
            ' code after End Try does not run for it.
            NStatTaFlag = L3
            Exit Sub

' Single-station path: monthly values are copied straight from that station's row, and NStatTaFlag
' 99 marks this case.
o9:
            nearestTa = narr(0)
            NearestStationTa(0) = narrwmonr1(0)
            qe = 0
            monatfehlt = False
            Do

                sql1 = "wmonr = " & narrwmonr1(0)
                sort = "wmonr DESC"
                dra = dctable.Select(sql1, sort, DataViewRowState.CurrentRows)
                If dra.Length > 0 Then
                    t1a = dra(0).Item("tt" & CStr(qe + 1))
                Else
                    t1a = -999
                End If
                tti(qe) = CSng(Math.Round(t1a, 1))

                ' Values of -990 or less mark the month as missing and leave it out of the annual
                ' total.
                If t1a <= -990 Then
                    monatfehlt = True
                Else
                    tti(12) = tti(12) + tti(qe)
                End If
                qe = qe + 1

            Loop While qe <= 11

            tti(12) = tti(12) / 12
            If monatfehlt Then tti(12) = -999
            NStatTaFlag = 99
        Catch ex As Exception
            errormes = ex.Message
            qe = 0
            Do

                tti(qe) = -999
                qe = qe + 1
            Loop While qe <= 12
            NStatTaFlag = 99

            Throw New System.Exception(errormes)

        End Try

        NStatTaFlag = 99
        '########################################################################

        If NotPossFlag Or tti(12) = -999 Then
            ' Reached after the single-station path. The annual mean is -999 when any month was
            ' missing.
            ZonalMean_TT()
            NStatTaFlag = False
        End If

        If lamnichtda = True Then

            Exit Sub

        End If


        Exit Sub

' Reached only from the 3000 ring when nothing was found and Period_Adaption was not 1. All values
' become -999 before ZonalMean_TT runs, and nearestTa is set to 20000.
notpa: 'wenn keine Station gefunden wird *****************************************

        For qe = 0 To 12
            tti(qe) = -999
        Next qe
        NearestStationTa(0) = 0

        ZonalMean_TT()
        nearestTa = 20000
    End Sub

End Module
