' Interpolates twelve monthly air temperatures and their annual mean into tti(0..11) and tti(12)
' for the site held in the module's latitude, longitude, altitude and lokal values. It loads a
' climate table, chosen by Period_Adaption, plus a station table and a user-station table. It then
' widens a lat/lon search box until enough stations lie within the current uncertainty radius, and
' adds nearby user stations whose monthly values come from monimpv6.bin. A station within distance
' 1 is copied directly (wmoselected). Otherwise up to six candidates are combined by an
' inverse-distance-squared mean after altitude and class corrections from DefaultValPram. The
' routine writes the shared tti, nearestTa, NearestStationTa, NStatTaFlag and Period_Adaption, and
' falls back to ZonalMean_TT when no usable result exists.
Imports System.Data.OleDb

Partial Module InterPolation

    Friend Sub TaInterPolGeo()

        ' Class index from GetLage for each of the up to six chosen stations; it selects the
        ' column of DefaultValPram used for that station.
        Dim NearestStnTaAlt(6) As Short
        ' The nearestTa* arrays collect every accepted candidate in search order, up to 121
        ' entries (indices 0..120), before they are reduced to the six nearest.
        Dim nearestTaWmos(120) As String
        Dim nearestTaalat(120) As Single
        Dim nearestTaAlt(120) As Short
        Dim nearestTaDistance(120) As Single
        Dim nearestTaallon(120) As Single
        Dim nearestTaLocalFlag(120) As Short
        ' The NearestStationTa_* arrays hold the chosen stations after sorting; index 0 is the
        ' nearest once sorting has run. LocalRead is 0 for climate-table stations and the
        ' user-station index otherwise.
        Dim NearestStationTa_Wmo(120) As String
        Dim NearestStationTa_Dist(6) As Single
        Dim NearestStationTa_Lat(120) As Single
        Dim NearestStationTa_Alt(120) As Short
        Dim NearestStationTa_Lon(6) As Single
        Dim NearestStationTa_LocalFlag(6) As Single
        Dim NearestStationTa_LocalRead(120) As Short
        ' Monthly value of each chosen station for the month being processed; -999 marks a value
        ' that is not usable.
        Dim help30(5) As Single
        ' Both databases are read from userdir. The per-station monthly values of user stations
        ' are read from monimpv6.bin under outputdir.
        Dim datafile_name As String = userdir & "dat2010pw.mdb"
        Dim datadstring As String = "Provider=Microsoft.Jet.OleDb.4.0;Data Source=" & datafile_name & ";Jet OLEDB:Database Password=DB_PASSWORD;"
        ' Help01(month, class) takes copies of DefaultValPram for the classes met in this run.
        ' Column 0 is never written, so it stays zero and class 0 gets no correction.
        Dim Help01(11, 10) As Single
        Dim i As Short

        ' Static, so the array is allocated once, but every call rewrites it. Rows are the twelve
        ' months and columns the class index from GetLage. Column 0 is all zero.
        Static DefaultValPram(,) As Single = New Single(11, 10) {}

        DefaultValPram(0, 0) = 0.0!
        DefaultValPram(1, 0) = 0.0!
        DefaultValPram(2, 0) = 0.0!
        DefaultValPram(3, 0) = 0.0!
        DefaultValPram(4, 0) = 0.0!
        DefaultValPram(5, 0) = 0.0!
        DefaultValPram(6, 0) = 0.0!
        DefaultValPram(7, 0) = 0.0!
        DefaultValPram(8, 0) = 0.0!
        DefaultValPram(9, 0) = 0.0!
        DefaultValPram(10, 0) = 0.0!
        DefaultValPram(11, 0) = 0.0!
        DefaultValPram(0, 1) = 1.8!
        DefaultValPram(1, 1) = 1.5!
        DefaultValPram(2, 1) = 1.2!
        DefaultValPram(3, 1) = 1.0!
        DefaultValPram(4, 1) = 0.8!
        DefaultValPram(5, 1) = 0.6!
        DefaultValPram(6, 1) = 0.8!
        DefaultValPram(7, 1) = 0.8!
        DefaultValPram(8, 1) = 1.1!
        DefaultValPram(9, 1) = 1.4!
        DefaultValPram(10, 1) = 1.7!
        DefaultValPram(11, 1) = 1.7!
        DefaultValPram(0, 2) = 0.3!
        DefaultValPram(1, 2) = 0.3!
        DefaultValPram(2, 2) = 0.2!
        DefaultValPram(3, 2) = 0.2!
        DefaultValPram(4, 2) = 0.2!
        DefaultValPram(5, 2) = 0.2!
        DefaultValPram(6, 2) = 0.1!
        DefaultValPram(7, 2) = 0.1!
        DefaultValPram(8, 2) = 0.1!
        DefaultValPram(9, 2) = 0.2!
        DefaultValPram(10, 2) = 0.2!
        DefaultValPram(11, 2) = 0.2!
        DefaultValPram(0, 3) = -1.6!
        DefaultValPram(1, 3) = -0.7!
        DefaultValPram(2, 3) = -0.5!
        DefaultValPram(3, 3) = -0.4!
        DefaultValPram(4, 3) = -0.4!
        DefaultValPram(5, 3) = -0.3!
        DefaultValPram(6, 3) = -0.3!
        DefaultValPram(7, 3) = -0.2!
        DefaultValPram(8, 3) = -0.2!
        DefaultValPram(9, 3) = -0.4!
        DefaultValPram(10, 3) = -0.7!
        DefaultValPram(11, 3) = -1.2!
        DefaultValPram(0, 4) = 1.2!
        DefaultValPram(1, 4) = 0.8!
        DefaultValPram(2, 4) = 0.0!
        DefaultValPram(3, 4) = -0.5!
        DefaultValPram(4, 4) = -0.7!
        DefaultValPram(5, 4) = -0.7!
        DefaultValPram(6, 4) = -0.4!
        DefaultValPram(7, 4) = -0.1!
        DefaultValPram(8, 4) = 0.4!
        DefaultValPram(9, 4) = 0.6!
        DefaultValPram(10, 4) = 0.7!
        DefaultValPram(11, 4) = 1.1!
        DefaultValPram(0, 5) = 1.1!
        DefaultValPram(1, 5) = 1.0!
        DefaultValPram(2, 5) = 0.8!
        DefaultValPram(3, 5) = 0.8!
        DefaultValPram(4, 5) = 0.8!
        DefaultValPram(5, 5) = 0.8!
        DefaultValPram(6, 5) = 0.8!
        DefaultValPram(7, 5) = 0.9!
        DefaultValPram(8, 5) = 0.9!
        DefaultValPram(9, 5) = 0.9!
        DefaultValPram(10, 5) = 1.1!
        DefaultValPram(11, 5) = 1.2!
        DefaultValPram(0, 6) = 3.4!
        DefaultValPram(1, 6) = 2.9!
        DefaultValPram(2, 6) = 1.9!
        DefaultValPram(3, 6) = 1.3!
        DefaultValPram(4, 6) = 1.3!
        DefaultValPram(5, 6) = 1.3!
        DefaultValPram(6, 6) = 1.5!
        DefaultValPram(7, 6) = 1.7!
        DefaultValPram(8, 6) = 1.8!
        DefaultValPram(9, 6) = 2.1!
        DefaultValPram(10, 6) = 2.8!
        DefaultValPram(11, 6) = 3.7!
        DefaultValPram(0, 7) = 1.8!
        DefaultValPram(1, 7) = 1.6!
        DefaultValPram(2, 7) = 1.1!
        DefaultValPram(3, 7) = 1.0!
        DefaultValPram(4, 7) = 1.0!
        DefaultValPram(5, 7) = 0.7!
        DefaultValPram(6, 7) = 0.9!
        DefaultValPram(7, 7) = 1.0!
        DefaultValPram(8, 7) = 1.0!
        DefaultValPram(9, 7) = 1.2!
        DefaultValPram(10, 7) = 1.6!
        DefaultValPram(11, 7) = 2.1!
        DefaultValPram(0, 8) = 0.9!
        DefaultValPram(1, 8) = 0.8!
        DefaultValPram(2, 8) = 0.6!
        DefaultValPram(3, 8) = 0.5!
        DefaultValPram(4, 8) = 0.4!
        DefaultValPram(5, 8) = 0.4!
        DefaultValPram(6, 8) = 0.3!
        DefaultValPram(7, 8) = 0.4!
        DefaultValPram(8, 8) = 0.4!
        DefaultValPram(9, 8) = 0.6!
        DefaultValPram(10, 8) = 0.7!
        DefaultValPram(11, 8) = 0.9!
        DefaultValPram(0, 9) = 1.7!
        DefaultValPram(1, 9) = 0.5!
        DefaultValPram(2, 9) = 1.0!
        DefaultValPram(3, 9) = 0.7!
        DefaultValPram(4, 9) = 0.7!
        DefaultValPram(5, 9) = 0.7!
        DefaultValPram(6, 9) = 0.8!
        DefaultValPram(7, 9) = 0.9!
        DefaultValPram(8, 9) = 0.9!
        DefaultValPram(9, 9) = 1.1!
        DefaultValPram(10, 9) = 1.4!
        DefaultValPram(11, 9) = 1.9!
        DefaultValPram(0, 10) = -3.9!
        DefaultValPram(1, 10) = -2.8!
        DefaultValPram(2, 10) = -1.7!
        DefaultValPram(3, 10) = -0.4!
        DefaultValPram(4, 10) = -0.4!
        DefaultValPram(5, 10) = -0.3!
        DefaultValPram(6, 10) = -0.3!
        DefaultValPram(7, 10) = -0.2!
        DefaultValPram(8, 10) = -0.2!
        DefaultValPram(9, 10) = -1.0!
        DefaultValPram(10, 10) = -2.2!
        DefaultValPram(11, 10) = -3.8!

        ' Reset on every call. It is tested at the end, together with a missing annual mean, to
        ' decide on the zonal-mean fallback.
        NotPossFlag = 0

        ' Any exception inside sets all thirteen tti entries to -999 and is rethrown as a plain
        ' Exception that carries only the message, so callers see neither the original type nor
        ' the stack trace.
        Try

            Dim ButtonPush As Boolean = False
' Restart point. Jumping back here reopens the databases and reloads the climate table, which
' matters after Period_Adaption has been switched to 0 further down.
ButtonInput:
            Dim datadstemp_conn As OleDbConnection
            datadstemp_conn = New OleDbConnection(datadstring)
            datadstemp_conn.Open()
            Dim sqlc As String
            ' Period_Adaption 0 reads temperature_6190, and every other value reads
            ' temperature_0009.
            If Period_Adaption = 0 Then
                sqlc = "SELECT * FROM temperature_6190"
            ElseIf Period_Adaption = 1 Then
                sqlc = "SELECT * FROM temperature_0009" 'Keine Allgemeingueltigkeitsberechnung im aktuellen Kalenderjahr
            Else
                sqlc = "SELECT * FROM temperature_0009"
            End If
            Dim dadaap As New OleDbDataAdapter(sqlc, datadstemp_conn)
            Dim data_table As Object = New DataTable("data")
            Dim stat_table As Object = New DataTable("stations")
            ' The Finally closes the connection even when a Fill fails, and the outer Catch then
            ' handles the error.
            Try
                dadaap.Fill(data_table)
                sqlc = "SELECT * FROM mn70_stations"
                Dim dadaap_stat As New OleDbDataAdapter(sqlc, datadstemp_conn)
                dadaap_stat.Fill(stat_table)
            Finally
                datadstemp_conn.Close()
            End Try

            Dim userfile_name As String
            userfile_name = userdir + "stnuser2010.mdb"
            Dim userdstemp As String
            userdstemp = "Provider=Microsoft.Jet.OleDb.4.0;Data Source=" + userfile_name

            ' The user-station database is opened without a password, and all of its KS_USER rows
            ' are loaded into memory.
            Dim userconn As OleDbConnection
            userconn = New OleDbConnection(userdstemp)
            userconn.Open()
            sqlc = "SELECT * FROM KS_USER"
            Dim dap As New OleDbDataAdapter(sqlc, userconn)
            Dim userdt As Object = New DataTable("user_stations")
            Try
                dap.Fill(userdt)
            Finally
                userconn.Close()
            End Try

            ' The annual sum starts from zero. A restart through ButtonInput resets it again
            ' before any month is added.
            tti(12) = 0.0F
            Dim uncertainty As Single
            ' Each search stage pairs a box half-width in degrees with an uncertainty radius: 2
            ' with 200, 3 with 300, 5 with 500, 10 with 1000, 20 with 2000 and 30 with 3000. The
            ' radius also normalises the distance weights later.
            uncertainty = 200 'Officialy mnd_70 was 200 and 300[km] radius
            Dim shortlat As Short
            Dim shortlong As Short
            Dim longmax As Short
            Dim longmin As Short
            ' shortlat and longmax are the lower and upper latitude bounds, and shortlong and
            ' longmin the lower and upper longitude bounds, each rounded to whole degrees.
            shortlat = Fix(Math.Round(latitude - 2, 0))
            longmax = Fix(Math.Round(latitude + 2, 0))
            Dim xhelp As Single
            ' The longitude half-width is divided by cos(latitude) so the box spans a similar
            ' ground distance. At latitude 60, cos is 0.5 and 2 degrees becomes 4. Near the poles,
            ' where cos falls to 0.01 or less, and whenever the result passes 179, it is held at
            ' 179.
            If Math.Cos(latrad) > 0.01 Then
                xhelp = Math.Round(2 / Math.Cos(latrad), 0)
                If xhelp > 179 Then xhelp = 179
            Else
                xhelp = 179
            End If
            shortlong = Fix(Math.Round(longitude - xhelp, 0))
            longmin = Fix(Math.Round(longitude + xhelp, 0))
            ' Each bound is wrapped back past 180 or -180. When that makes the lower bound exceed the
            ' upper bound, the OR form selects across the antimeridian. For example, longitude 178
            ' with half-width 4 gives lon > 174 or lon < -178.
            If longmin > 180 Then longmin = longmin - 360
            If shortlong < -180 Then shortlong = shortlong + 360
            Dim filter_expr As Object
            If shortlong > longmin Then
                filter_expr = "lat > " & shortlat & " and lat < " & longmax & " and (lon > " & shortlong & " or lon < " & longmin & ")"
            Else
                filter_expr = "lat > " & shortlat & " and lat < " & longmax & " and lon > " & shortlong & " and lon < " & longmin
            End If
            'data database nach messtellen durchsuchen
            Dim searchstring As String
            Dim sortstring As String
            searchstring = CStr(filter_expr)
            sortstring = "wmonr DESC"
            ' The bounds are strict inequalities. Rows come back sorted by wmonr descending, which
            ' fixes the order in which candidates are collected below.
            Dim foundrows As DataRow() = data_table.Select(searchstring, sortstring, DataViewRowState.CurrentRows)

            ' With one row or none, the 300 stage is skipped and the search goes straight to the
            ' 500 box. More than ten rows are treated as enough, and collection starts at once.
            If foundrows.Length <= 1 Then GoTo Nexttry2
            If foundrows.Length > 10 Then GoTo Foundstations

Nexttry1:
            ' Each stage below repeats the box construction with a larger half-width. A stage that
            ' still finds ten rows or fewer falls through to the next one, and the 3000 stage
            ' always continues to Foundstations.
            uncertainty = 300
            shortlat = Fix(Math.Round(latitude - 3, 0))
            longmax = Fix(Math.Round(latitude + 3, 0))
            If Math.Cos(latrad) > 0.01 Then
                xhelp = Math.Round(3 / Math.Cos(latrad), 0)
                If xhelp > 179 Then xhelp = 179
            Else
                xhelp = 179
            End If
            shortlong = Fix(Math.Round(longitude - xhelp, 0))
            longmin = Fix(Math.Round(longitude + xhelp, 0))
            If longmin > 180 Then longmin = longmin - 360
            If shortlong < -180 Then shortlong = shortlong + 360
            If shortlong > longmin Then
                filter_expr = "lat > " & shortlat & " and lat < " & longmax & " and (lon > " & shortlong & " or lon < " & longmin & ")"
            Else
                filter_expr = "lat > " & shortlat & " and lat < " & longmax & " and lon > " & shortlong & " and lon < " & longmin
            End If
            searchstring = CStr(filter_expr)
            sortstring = "wmonr DESC"
            foundrows = data_table.Select(searchstring, sortstring, DataViewRowState.CurrentRows)

            If foundrows.Length > 10 Then GoTo Foundstations

Nexttry2:
            uncertainty = 500
            shortlat = Fix(Math.Round(latitude - 5, 0))
            longmax = Fix(Math.Round(latitude + 5, 0))
            If Math.Cos(latrad) > 0.01 Then
                xhelp = Math.Round(5 / Math.Cos(latrad), 0)
                If xhelp > 179 Then xhelp = 179
            Else
                xhelp = 179
            End If
            shortlong = Fix(Math.Round(longitude - xhelp, 0))
            longmin = Fix(Math.Round(longitude + xhelp, 0))
            If longmin > 180 Then longmin = longmin - 360
            If shortlong < -180 Then shortlong = shortlong + 360
            If shortlong > longmin Then
                filter_expr = "lat > " & shortlat & " and lat < " & longmax & " and (lon > " & shortlong & " or lon < " & longmin & ")"
            Else
                filter_expr = "lat > " & shortlat & " and lat < " & longmax & " and lon > " & shortlong & " and lon < " & longmin
            End If
            searchstring = CStr(filter_expr)
            sortstring = "wmonr DESC"
            foundrows = data_table.Select(searchstring, sortstring, DataViewRowState.CurrentRows)

            If foundrows.Length > 10 Then GoTo Foundstations

Nexttry3:
            uncertainty = 1000
            shortlat = Fix(Math.Round(latitude - 10, 0))
            longmax = Fix(Math.Round(latitude + 10, 0))
            If Math.Cos(latrad) > 0.01 Then
                xhelp = Math.Round(10 / Math.Cos(latrad), 0)
                If xhelp > 179 Then xhelp = 179
            Else
                xhelp = 179
            End If
            shortlong = Fix(Math.Round(longitude - xhelp, 0))
            longmin = Fix(Math.Round(longitude + xhelp, 0))
            If longmin > 180 Then longmin = longmin - 360
            If shortlong < -180 Then shortlong = shortlong + 360
            If shortlong > longmin Then
                filter_expr = "lat > " & shortlat & " and lat < " & longmax & " and (lon > " & shortlong & " or lon < " & longmin & ")"
            Else
                filter_expr = "lat > " & shortlat & " and lat < " & longmax & " and lon > " & shortlong & " and lon < " & longmin
            End If
            searchstring = CStr(filter_expr)
            sortstring = "wmonr DESC"
            foundrows = data_table.Select(searchstring, sortstring, DataViewRowState.CurrentRows)

            If foundrows.Length > 10 Then GoTo Foundstations

Nexttry4:
            uncertainty = 2000
            shortlat = Fix(Math.Round(latitude - 20, 0))
            longmax = Fix(Math.Round(latitude + 20, 0))
            If Math.Cos(latrad) > 0.01 Then
                xhelp = Math.Round(20 / Math.Cos(latrad), 0)
                If xhelp > 179 Then xhelp = 179
            Else
                xhelp = 179
            End If
            shortlong = Fix(Math.Round(longitude - xhelp, 0))
            longmin = Fix(Math.Round(longitude + xhelp, 0))
            If longmin > 180 Then longmin = longmin - 360
            If shortlong < -180 Then shortlong = shortlong + 360
            If shortlong > longmin Then
                filter_expr = "lat > " & shortlat & " and lat < " & longmax & " and (lon > " & shortlong & " or lon < " & longmin & ")"
            Else
                filter_expr = "lat > " & shortlat & " and lat < " & longmax & " and lon > " & shortlong & " and lon < " & longmin
            End If
            searchstring = CStr(filter_expr)
            sortstring = "wmonr DESC"
            foundrows = data_table.Select(searchstring, sortstring, DataViewRowState.CurrentRows)

            If foundrows.Length > 10 Then GoTo Foundstations

Nexttry5:
            uncertainty = 3000
            shortlat = Fix(Math.Round(latitude - 30, 0))
            longmax = Fix(Math.Round(latitude + 30, 0))
            If Math.Cos(latrad) > 0.01 Then
                xhelp = Math.Round(30 / Math.Cos(latrad), 0)
                If xhelp > 179 Then xhelp = 179
            Else
                xhelp = 179
            End If
            shortlong = Fix(Math.Round(longitude - xhelp, 0))
            longmin = Fix(Math.Round(longitude + xhelp, 0))
            If longmin > 180 Then longmin = longmin - 360
            If shortlong < -180 Then shortlong = shortlong + 360
            If shortlong > longmin Then
                filter_expr = "lat > " & shortlat & " and lat < " & longmax & " and (lon > " & shortlong & " or lon < " & longmin & ")"
            Else
                filter_expr = "lat > " & shortlat & " and lat < " & longmax & " and lon > " & shortlong & " and lon < " & longmin
            End If
            searchstring = CStr(filter_expr)
            sortstring = "wmonr DESC"
            foundrows = data_table.Select(searchstring, sortstring, DataViewRowState.CurrentRows)

Foundstations:
            Dim index As Integer
            Dim nogoodmeas As Short
            Dim nogoodtt As Single
            Dim coslat1 As Single
            Dim sinlon1 As Single
            Dim coslon1 As Single
            Dim sinlonrad As Single
            Dim coslonrad As Single
            Dim sinlatrad As Single
            Dim lat1 As Single
            Dim lon1 As Single
            Dim lat2 As Single
            Dim stat_distance As Single
            Dim emp_horizontal_weight As Single
            Dim hba As Single
            ' The count is reset here, so each jump back to a wider search recollects candidates
            ' from scratch.
            nogoodmeas = 0


            If foundrows.Length > 0 Then
                index = -1
                Do Until index = foundrows.Length - 1
                    index = index + 1
                    ' Rows whose fifth column is null get nogoodtt = -999, which fails both
                    ' acceptance tests below.
                    If Not (IsDBNull(foundrows(index).Item(4))) Then
                        lat1 = DGTORD * CSng(foundrows(index)("lat"))
                        lon1 = DGTORD * CSng(foundrows(index)("lon"))
                        sinlon1 = Math.Sin(lon1)
                        coslon1 = Math.Cos(lon1)
                        sinlonrad = Math.Sin(lonrad)
                        coslonrad = Math.Cos(lonrad)
                        lat2 = Math.Sin(lat1)
                        coslat1 = Math.Cos(lat1)
                        sinlatrad = Math.Sin(latrad)
                        emp_horizontal_weight = Math.Cos(latrad)
                        ' Length of the chord between the two points as unit vectors (x from
                        ' cos·sin, y from cos·cos, z from sin). 2·asin(chord/2) then turns it into
                        ' the central angle in radians.
                        hba = Math.Sqrt((coslat1 * sinlon1 - emp_horizontal_weight * sinlonrad) ^ 2 + (coslat1 * coslon1 - emp_horizontal_weight * coslonrad) ^ 2 + (lat2 - sinlatrad) ^ 2)
                        stat_distance = 2 * Math.Asin(hba / 2)
                        If stat_distance < 0 Then stat_distance = -stat_distance
                        If stat_distance > Math.PI / 2 Then stat_distance = stat_distance - Math.PI / 2
                        ' Latitude-difference stretch factor. For a 2-degree difference with both
                        ' latitudes at 45 degrees (sines 0.707), it is 1 + 0.3·2·(1 + 0.707) ≈
                        ' 2.02, which roughly doubles the distance.
                        hba = 1 + 0.3 * Math.Abs(latrad - lat1) * RDTODG * (1 + (lat2 + sinlatrad) / 2)
                        ' The angle is scaled by 6378 and combined with 0.4 times the height
                        ' difference. An angle of 0.01 rad (63.8) and a 500 height difference
                        ' (200) give √(63.8² + 200²) ≈ 210 before the stretch factor is applied.
                        stat_distance = hba * Math.Sqrt((stat_distance * 6378) ^ 2 + (0.4 * (foundrows(index)("alt") - altitude)) ^ 2)
                        If stat_distance < uncertainty Then
                            ' The third month's column (tt3, the same column the month loop reads
                            ' for index 2) is used as the validity value. Values of -990 or below
                            ' reject the station.
                            nogoodtt = foundrows(index)("tt3")
                        End If
                    Else
                        nogoodtt = -999
                    End If
                    ' A valid station at distance 1 or less counts as the site itself. Its data
                    ' are used directly through wmoselected, and the interpolation is skipped.
                    If stat_distance <= 1 And nogoodtt > -990 Then
                        NearestStationTa_Wmo(0) = foundrows(index)("wmonr")
                        NearestStationTa_Dist(0) = stat_distance
                        NearestStationTa_Lat(0) = foundrows(index)("lat")
                        NearestStationTa_Alt(0) = foundrows(index)("alt")
                        NearestStationTa_Lon(0) = foundrows(index)("lon")
                        nogoodmeas = 1
                        nearestTaLocalFlag(0) = 0
                        NearestStationTa_LocalRead(0) = nearestTaLocalFlag(0)
                        GoTo wmoselected
                    End If
                    ' The cap of 121 keeps the collection index within the 0..120 bounds of the
                    ' candidate arrays.
                    If stat_distance < uncertainty And nogoodtt > -990 And nogoodmeas < 121 Then
                        nogoodmeas = nogoodmeas + 1 '          'laufindex fuer vueberpruefte Messtellen
                        nearestTaWmos(nogoodmeas - 1) = foundrows(index)("wmonr")
                        nearestTaDistance(nogoodmeas - 1) = stat_distance
                        nearestTaalat(nogoodmeas - 1) = foundrows(index)("lat")
                        nearestTaAlt(nogoodmeas - 1) = foundrows(index)("alt")
                        nearestTaallon(nogoodmeas - 1) = foundrows(index)("lon")
                        nearestTaLocalFlag(nogoodmeas - 1) = 0
                    End If
                Loop
            End If

            If nogoodmeas = 0 Then
                Dim nogoodHelp As Single
                nogoodHelp = uncertainty
                ' With no candidates, the search widens: 200 or 300 jump to the 500 stage, and 500
                ' jumps to 1000. From 1000 upward, Period_Adaption 1 is first changed to 0 and
                ' everything restarts with the other table. Only without that option does the
                ' search go wider, and at 3000 it ends at VK24.
                Select Case nogoodHelp
                    Case 200 To 300
                        GoTo Nexttry2
                    Case 500
                        GoTo Nexttry3
                    Case 1000
                        If nogoodmeas <> 0 Then GoTo VK25
                        If Period_Adaption = 1 Then
                            ' The change is made to the shared Period_Adaption, so it still holds
                            ' after this call returns.
                            Period_Adaption = 0
                            ButtonPush = True
                            GoTo ButtonInput
                        Else
                            GoTo Nexttry4
                        End If
                    Case 2000
                        If nogoodmeas <> 0 Then GoTo VK25
                        If Period_Adaption = 1 Then
                            Period_Adaption = 0
                            ButtonPush = True
                            GoTo ButtonInput
                        Else
                            GoTo Nexttry5
                        End If
                    Case 3000
                        If nogoodmeas = 0 Then
                            If Period_Adaption = 1 Then
                                Period_Adaption = 0
                                ButtonPush = True
                                GoTo ButtonInput
                            Else
                                GoTo VK24
                            End If
                        End If
                End Select
            End If

VK25:
            Dim fields As Short
            Dim fields2 As Short
            Dim fields3 As Short
            Dim dummie_u As Single
            Dim dummie2 As Single
            Dim dummie3 As Single
            Dim ipn As Short
            Dim next_local As Short
            Dim foundrowsx As DataRow()
            ' Fewer than three candidates at the two smallest radii also widen the search. A count
            ' of 2 at radius 200 reruns at 300, and at 300 it reruns at 500.
            If nogoodmeas < 3 Then
                Dim cuncertaintx4 As Single
                cuncertaintx4 = uncertainty
                Select Case cuncertaintx4
                    Case 200
                        GoTo Nexttry1
                    Case 300
                        GoTo Nexttry2
                End Select
            End If
            Dim dummie As Single
            Dim monthmissing As Boolean
            Dim uncertainty_user As Single
            ' User stations are always searched in a fixed 3-degree box with radius 300, whatever
            ' radius the main search ended at. Only rows with STypdb = 17 qualify.
            uncertainty_user = 300
            shortlat = Fix(Math.Round(latitude - 3, 0))
            longmax = Fix(Math.Round(latitude + 3, 0))
            If Math.Cos(latrad) > 0.01 Then
                xhelp = Math.Round(3 / Math.Cos(latrad), 0)
                If xhelp > 179 Then xhelp = 179
            Else
                xhelp = 179
            End If
            shortlong = Fix(Math.Round(longitude - xhelp, 0))
            longmin = Fix(Math.Round(longitude + xhelp, 0))
            If longmin > 180 Then longmin = longmin - 360
            If shortlong < -180 Then shortlong = shortlong + 360
            If shortlong > longmin Then
                filter_expr = "lat > " & shortlat & " and lat < " & longmax & " and (lon > " & shortlong & " or lon < " & longmin & ") and STypdb = 17"
            Else
                filter_expr = "lat > " & shortlat & " and lat < " & longmax & " and lon > " & shortlong & " and lon < " & longmin & " and STypdb = 17"
            End If
            searchstring = CStr(filter_expr)
            sortstring = "lat DESC"
            foundrows = userdt.Select(searchstring, sortstring, DataViewRowState.CurrentRows)

            'if there are data in the user database use them and compare with UC
            If foundrows.Length > 0 Then
                index = -1
                Do Until index = foundrows.Length - 1
                    index = index + 1
                    If Not (IsDBNull(foundrows(index).Item(4))) Then
                        lat1 = DGTORD * CSng(foundrows(index)("lat"))
                        lon1 = DGTORD * CSng(foundrows(index)("lon"))
                        sinlon1 = Math.Sin(lon1)
                        coslon1 = Math.Cos(lon1)
                        sinlonrad = Math.Sin(lonrad)
                        coslonrad = Math.Cos(lonrad)
                        lat2 = Math.Sin(lat1)
                        coslat1 = Math.Cos(lat1)
                        sinlatrad = Math.Sin(latrad)
                        emp_horizontal_weight = Math.Cos(latrad)
                        hba = Math.Sqrt((coslat1 * sinlon1 - emp_horizontal_weight * sinlonrad) ^ 2 + (coslat1 * coslon1 - emp_horizontal_weight * coslonrad) ^ 2 + (lat2 - sinlatrad) ^ 2)
                        stat_distance = 2 * Math.Asin(hba / 2)
                        If stat_distance < 0 Then stat_distance = -stat_distance
                        If stat_distance > Math.PI / 2 Then stat_distance = stat_distance - Math.PI / 2
                        hba = 1 + 0.3 * Math.Abs(latrad - lat1) * RDTODG * (1 + (lat2 + sinlatrad) / 2)
                        stat_distance = hba * Math.Sqrt((stat_distance * 6378) ^ 2 + (0.4 * (foundrows(index)("alt") - altitude)) ^ 2)
                    Else
                        ' A null fifth column sets the distance to the limit itself, so the strict
                        ' test below rejects the row.
                        stat_distance = uncertainty_user
                    End If

                    'if there is a station in the user database with a distance less than 300 km then use this as nearest station
                    If stat_distance < uncertainty_user Then
                        Dim mess_stat As Long = 0
                        Dim stat_text As String = ""
                        Dim meta_data_header As Short = 4000
                        Dim outputname As String = outputdir & "monimpv6.bin"
                        Dim teglow_u(12) As Single
                        Dim teghig_u(12) As Single
                        Try
                            ' monimpv6.bin is scanned sequentially. Each record holds id, text, a
                            ' header value, 12 values, 12 skipped values, 12 values (kept in
                            ' teghig_u) and 84 skipped values. The scan stops at the first id
                            ' equal to sindexdb or at end of file.
                            fields = FreeFile()

                            'Open data file
                            FileOpen(fields, outputname, OpenMode.Input)

                            'Loop through file searching for the correct header
                            Do While Not EOF(fields) And mess_stat <> CLng(foundrows(index)("sindexdb"))
                                Input(fields, mess_stat)
                                Input(fields, stat_text)
                                Input(fields, meta_data_header)

                                For i = 0 To 11
                                    Input(fields, teglow_u(i))
                                Next

                                For i = 0 To 11
                                    Input(fields, dummie_u)
                                Next

                                For i = 0 To 11
                                    Input(fields, teghig_u(i))
                                Next

                                For i = 0 To 83
                                    Input(fields, dummie_u)
                                Next
                            Loop
                            FileClose(fields)

                        Catch ex As Exception
                            FileClose(fields)
                        End Try

                        'Check station is valid before carrying on
                        If teghig_u(0) > -50 And teghig_u(6) > -50 Then
                            If stat_distance <= 1 Then
                                NearestStationTa_Wmo(0) = foundrows(index)("sindexdb")
                                ' The user-station index is stored as the local flag, so a
                                ' non-zero LocalRead later directs that station's monthly values
                                ' to be read from monimpv6.bin rather than from the climate table.
                                nearestTaLocalFlag(0) = foundrows(index)("sindexdb")
                                NearestStationTa_LocalRead(0) = nearestTaLocalFlag(0)
                                NearestStationTa_Dist(0) = stat_distance
                                NearestStationTa_Lat(0) = foundrows(index)("lat")
                                NearestStationTa_Alt(0) = foundrows(index)("alt")
                                NearestStationTa_Lon(0) = foundrows(index)("lon")
                                nogoodmeas = 1
                                ' As in the climate-table loop, a user station at distance 1 or
                                ' less ends the search and is used directly.
                                GoTo wmoselected
                            End If
                            If nogoodmeas < 121 Then
                                nogoodmeas = nogoodmeas + 1 'laufindex fuer vueberpruefte Messtellen
                                nearestTaWmos(nogoodmeas - 1) = foundrows(index)("sindexdb")
                                nearestTaLocalFlag(nogoodmeas - 1) = foundrows(index)("sindexdb")
                                nearestTaDistance(nogoodmeas - 1) = stat_distance
                                nearestTaalat(nogoodmeas - 1) = foundrows(index)("lat")
                                nearestTaAlt(nogoodmeas - 1) = foundrows(index)("alt")
                                nearestTaallon(nogoodmeas - 1) = foundrows(index)("lon")
                            End If
                        End If
                    End If
                Loop
            End If

            'Jetzt wird der Indexwert zu Messtellen und der stationsfaktor zu jeder nachbarestation gesucht und in der kanditatenliste mit den kandidatenwerten eingetragen
            If nogoodmeas > 5 Then
                ' With more than five candidates, the distances are sorted ascending.
                ' Array.Sort(keys, items) permutes the ids in step, so both arrays end up in
                ' distance order.
                Dim near_help(nogoodmeas - 1) As Single
                Dim nearta_wmonr_help(nogoodmeas - 1) As String
                Array.Copy(nearestTaDistance, near_help, nogoodmeas)
                Array.Copy(nearestTaWmos, nearta_wmonr_help, nogoodmeas)
                Array.Sort(near_help, nearta_wmonr_help)

                Dim iz As Short
                For ipn = 0 To nogoodmeas - 1
                    ' The sorted id is looked up in the unsorted list to carry altitude, latitude
                    ' and local flag over. IndexOf returns the first position with that id.
                    iz = Array.IndexOf(nearestTaWmos, nearta_wmonr_help(ipn))
                    NearestStationTa_Alt(ipn) = nearestTaAlt(iz)
                    NearestStationTa_Lat(ipn) = nearestTaalat(iz)
                    NearestStationTa_LocalRead(ipn) = nearestTaLocalFlag(iz)
                Next
                ' Only the six nearest are kept. Distances and ids are copied after the cap, while
                ' altitude, latitude and local flag were copied for all candidates.
                If nogoodmeas > 6 Then nogoodmeas = 6
                Array.Copy(near_help, NearestStationTa_Dist, nogoodmeas)
                Array.Copy(nearta_wmonr_help, NearestStationTa_Wmo, nogoodmeas)
            ElseIf nogoodmeas > 0 Then
                ' One to five candidates are kept in collection order, unsorted.
                Array.Copy(nearestTaDistance, NearestStationTa_Dist, nogoodmeas)
                Array.Copy(nearestTaWmos, NearestStationTa_Wmo, nogoodmeas)
                Array.Copy(nearestTaAlt, NearestStationTa_Alt, nogoodmeas)
                Array.Copy(nearestTaalat, NearestStationTa_Lat, nogoodmeas)
                Array.Copy(nearestTaLocalFlag, NearestStationTa_LocalRead, nogoodmeas)
            End If


Nearest_Alat:
            ' For climate-table stations, the Lokaldb value of the first matching station row
            ' becomes the local flag passed to GetLage. User stations get 0.
            For ipn = 0 To nogoodmeas - 1
                If NearestStationTa_LocalRead(ipn) = 0 Then
                    searchstring = "wmonr = " & NearestStationTa_Wmo(ipn)
                    sortstring = "wmonr DESC"
                    foundrowsx = stat_table.Select(searchstring, sortstring, DataViewRowState.CurrentRows)
                    'doesn't look if there are more entries and uses the first one in database
                    If foundrowsx.Length > 0 Then
                        NearestStationTa_LocalFlag(ipn) = foundrowsx(0)("Lokaldb")
                    End If
                Else
                    NearestStationTa_LocalFlag(ipn) = 0
                End If
            Next
            ' Class index of the site itself, used as a column of DefaultValPram when the site
            ' correction is added back.
            KaTi = GetLage(lokal, altitude)

            ' Help02(month, station) holds the monthly values of user stations. A station whose id
            ' is not found in the file gets -999 for every month, and the > -100 tests below
            ' exclude those values.
            Dim Help02(12, nogoodmeas) As Single
            For ipn = 0 To nogoodmeas - 1
                If NearestStationTa_LocalRead(ipn) > 0 Then
                    Dim stat_long As Long = 0
                    Dim textdaten As String = ""
                    Dim metadata_header As Short = 4000 'Die Kopfdaten fuer Messstationen sind immer 4000
                    Dim outputname As String = outputdir & "monimpv6.bin"
                    Dim teg_low(12) As Single
                    Dim teg_hig(12) As Single
                    Try
                        ' The same sequential scan of monimpv6.bin as above, keyed on the stored
                        ' local flag.
                        fields2 = FreeFile()

                        'Open data file
                        FileOpen(fields2, outputname, OpenMode.Input)

                        'Loop through file searching for the correct header
                        Do While Not EOF(fields2) And stat_long <> NearestStationTa_LocalRead(ipn)
                            Input(fields2, stat_long)
                            Input(fields2, textdaten)
                            Input(fields2, metadata_header)

                            For i = 0 To 11
                                Input(fields2, teg_low(i))
                            Next

                            For i = 0 To 11
                                Input(fields2, dummie2)
                            Next

                            For i = 0 To 11
                                Input(fields2, teg_hig(i))
                            Next

                            For i = 0 To 83
                                Input(fields2, dummie2)
                            Next

                        Loop
                        FileClose(fields2)

                    Catch ex As Exception
                        FileClose(fields2)

                    End Try
                    If stat_long = NearestStationTa_LocalRead(ipn) Then
                        For i = 0 To 11
                            Help02(i, ipn) = teg_hig(i)
                        Next
                    Else
                        For i = 0 To 11
                            Help02(i, ipn) = -999
                        Next
                    End If
                End If
            Next

            monthmissing = False
            ' One pass per month computes a weighted mean of the station values.
            For index = 0 To 11
                Dim w_nogood As Single
                Dim nrs As Single
                w_nogood = 0
                For ipn = 0 To nogoodmeas - 1
                    help30(ipn) = -999
                    ' The station class is recomputed in every month pass. It indexes both Help01
                    ' and DefaultValPram.
                    NearestStnTaAlt(ipn) = GetLage(NearestStationTa_LocalFlag(ipn), NearestStationTa_Alt(ipn))
                    If NearestStationTa_LocalRead(ipn) = 0 Then
                        searchstring = "wmonr = " & NearestStationTa_Wmo(ipn)
                        sortstring = "wmonr DESC"
                        foundrowsx = data_table.Select(searchstring, sortstring, DataViewRowState.CurrentRows)
                        'doesn't look if there are more entries and uses the first one in database
                        If foundrowsx.Length > 0 Then
                            ' Climate-table stations supply the column "tt" plus the month number
                            ' (tt1..tt12). A missing row gives -999.
                            help30(ipn) = foundrowsx(0)("tt" & (index + 1))
                        Else : help30(ipn) = -999
                        End If
                    Else
                        help30(ipn) = Help02(index, ipn)
                    End If
                    ' Weight (1-r)²/r², where r = distance/uncertainty. For radius 300, distances
                    ' 100 and 150 give r = 1/3 and 0.5 and weights 4 and 1, so the nearer station
                    ' counts four times as much. Zero distance is excluded by r > 0.
                    nrs = NearestStationTa_Dist(ipn) / uncertainty
                    If help30(ipn) > -100 And nrs > 0 Then w_nogood = w_nogood + (((1 - nrs) ^ 2) / (nrs ^ 2))
                Next
                Dim nearfak As Single
                Dim nearest_dist As Single
                nearfak = 2000
                ' For one to five stations, the published NearestStationTa names are sorted by
                ' distance here, and the smallest distance becomes nearest_dist. With six, the
                ' earlier sort already put the nearest first.
                If nogoodmeas < 6 And nogoodmeas > 0 Then
                    Dim near_help(nogoodmeas - 1) As Single
                    Array.Copy(NearestStationTa_Wmo, NearestStationTa, nogoodmeas)
                    Array.Copy(NearestStationTa_Dist, near_help, nogoodmeas)
                    Array.Sort(near_help, NearestStationTa)
                    nearest_dist = near_help(0)
                ElseIf nogoodmeas > 0 Then '5<x<121
                    nearest_dist = NearestStationTa_Dist(0)
                    For ipn = 0 To 5
                        NearestStationTa(ipn) = NearestStationTa_Wmo(ipn)
                    Next
                Else
                    ' No candidates: nearest distance 10000 and blank names. w_nogood then stays
                    ' 0, so every month becomes -999.
                    nearest_dist = 10000
                    NearestStationTa(0) = ""
                    NearestStationTa(1) = ""
                    NearestStationTa(2) = ""
                End If
                nearestTa = nearest_dist

                'Get difference in altitude between Messtelle and obs station
                For ipn = 0 To nogoodmeas - 1
                    ' nearfak becomes the smallest site-minus-station height among stations within
                    ' 1.5 times the nearest distance, starting from 2000. Above 200, which means
                    ' the site lies well above all of them, the steeper factor 0.005 is used;
                    ' otherwise 0.001 is used.
                    If NearestStationTa_Dist(ipn) < nearest_dist * 1.5 Then
                        If altitude - NearestStationTa_Alt(ipn) < nearfak Then nearfak = altitude - NearestStationTa_Alt(ipn)
                    End If
                Next
                Dim counter As Single
                counter = 0

                For ipn = 0 To nogoodmeas - 1
                    nrs = NearestStationTa_Dist(ipn) / uncertainty
                    If NearestStnTaAlt(ipn) > 0 Then
                        If NearestStationTa_Lat(ipn) >= 0 Then
                            ' The station's class correction for this month is copied. For a
                            ' station south of the equator, the month is shifted by six, so the
                            ' first month uses row 6 and month index 7 uses row 1.
                            Help01(index, NearestStnTaAlt(ipn)) = DefaultValPram(index, NearestStnTaAlt(ipn))
                        Else
                            next_local = (index + 6) Mod 12
                            Help01(index, NearestStnTaAlt(ipn)) = DefaultValPram(next_local, NearestStnTaAlt(ipn))
                        End If
                        ' Class 4 gets no correction for stations between -10 and 10 degrees
                        ' latitude.
                        If NearestStnTaAlt(ipn) = 4 And (NearestStationTa_Lat(ipn) < 10 And NearestStationTa_Lat(ipn) > -10) Then Help01(index, NearestStnTaAlt(ipn)) = 0
                    End If
                    If help30(ipn) > -100 And nrs > 0 Then
                        If nearfak > 200 Then
                            ' Each station value has its class correction removed and a height
                            ' correction added before weighting. A station 400 below the site with
                            ' nearfak above 200 contributes its value - correction - 2.0.
                            counter = counter + (((help30(ipn) - Help01(index, NearestStnTaAlt(ipn)) + (NearestStationTa_Alt(ipn) - altitude) * 0.005)) * (((1 - nrs) ^ 2) / (nrs ^ 2)))
                        Else
                            counter = counter + (((help30(ipn) - Help01(index, NearestStnTaAlt(ipn)) + (NearestStationTa_Alt(ipn) - altitude) * 0.001)) * (((1 - nrs) ^ 2) / (nrs ^ 2)))
                        End If
                    End If
                Next
                ' The site's own class correction is prepared with the same hemisphere month shift
                ' and the same class 4 tropical exception.
                If KaTi > 0 Then
                    If latitude >= 0 Then
                        Help01(index, KaTi) = DefaultValPram(index, KaTi)
                    Else
                        next_local = (index + 6) Mod 12
                        Help01(index, KaTi) = DefaultValPram(next_local, KaTi)
                    End If
                    If KaTi = 4 And (latitude <= 10 And latitude >= -10) Then
                        Help01(index, KaTi) = 0
                    End If
                End If
                ' If the first listed station is closer than 1 and its value is above -80, that
                ' value is used as it is. Otherwise the weighted mean is used with the site
                ' correction added back: weights 4 and 1 on adjusted values 10 and 5 give (40 +
                ' 5)/5 = 9 plus the correction.
                If NearestStationTa_Dist(0) < 1 And help30(0) > -80 Then
                    dummie = help30(0)
                ElseIf w_nogood > 0 Then
                    dummie = counter / w_nogood + Help01(index, KaTi)
                Else
                    dummie = -999
                End If
                tti(index) = Math.Round(dummie, 1)
                ' Any month at -990 or below marks the year as incomplete. Such months stay out of
                ' the annual sum, and the annual mean is set to -999 after the loop.
                If dummie <= -990 Then
                    monthmissing = True
                Else
                    tti(12) = tti(12) + tti(index)
                End If
            Next
            tti(12) = tti(12) / 12
            If monthmissing Then tti(12) = -999
            ' On this path, NStatTaFlag reports how many stations were used (at most six). Exit
            ' Sub skips the zonal-mean fallback after the Try block.
            NStatTaFlag = nogoodmeas
            Exit Sub
wmoselected:
            ' Single-station path: the distance and id at index 0 are published, and all twelve
            ' months come from that one station without any correction.
            nearestTa = NearestStationTa_Dist(0)
            NearestStationTa(0) = NearestStationTa_Wmo(0)
            Dim nearest_help12(12) As Single

            ' A user station's values come from monimpv6.bin with the same record scan, and -999
            ' is used for every month if its id is not found.
            If NearestStationTa_LocalRead(0) > 0 Then
                Dim nearest_stat_long As Long
                Dim nearest_text As String = ""
                Dim outputname As String = outputdir & "monimpv6.bin"
                Dim teg_low(12) As Single
                Dim teg_hig(12) As Single
                Try
                    fields3 = FreeFile()

                    'Open data file
                    FileOpen(fields3, outputname, OpenMode.Input)
                    Dim metadata_header As Short = 4000

                    'Loop through file searching for the correct header
                    Do While Not EOF(fields3) And nearest_stat_long <> NearestStationTa_LocalRead(0)
                        Input(fields3, nearest_stat_long)
                        Input(fields3, nearest_text)
                        Input(fields3, metadata_header)

                        For i = 0 To 11
                            Input(fields3, teg_low(i))
                        Next

                        For i = 0 To 11
                            Input(fields3, dummie3)
                        Next

                        For i = 0 To 11
                            Input(fields3, teg_hig(i))
                        Next

                        For i = 0 To 83
                            Input(fields3, dummie3)
                        Next
                    Loop
                    FileClose(fields3)
                Catch ex As Exception
                    FileClose(fields3)
                End Try
                If nearest_stat_long = NearestStationTa_LocalRead(0) Then
                    For i = 0 To 11
                        nearest_help12(i) = teg_hig(i)
                    Next
                Else
                    For i = 0 To 11
                        nearest_help12(i) = -999
                    Next
                End If
            End If

            monthmissing = False
            For index = 0 To 11
                ' A climate-table station's month comes from its first row in the loaded table, or
                ' -999 if no row matches.
                If NearestStationTa_LocalRead(0) = 0 Then
                    searchstring = "wmonr = " & NearestStationTa_Wmo(0)
                    sortstring = "wmonr DESC"
                    foundrowsx = data_table.Select(searchstring, sortstring, DataViewRowState.CurrentRows)
                    'doesn't look if there are more entries and uses the first one in database
                    If foundrowsx.Length > 0 Then
                        dummie = foundrowsx(0)("tt" & (index + 1))
                    Else : dummie = -999
                    End If
                Else
                    dummie = nearest_help12(index)
                End If
                tti(index) = Math.Round(dummie, 1)
                If dummie <= -990 Then
                    monthmissing = True
                Else
                    tti(12) = tti(12) + tti(index)
                End If
            Next
            tti(12) = tti(12) / 12
            If monthmissing Then tti(12) = -999
            ' Flag 99 marks a direct single-station result. It is overwritten with 0 below only if
            ' the zonal mean has to be used.
            NStatTaFlag = 99

        Catch ex As Exception
            Dim message As String
            message = (ex.Message)
            Dim index As Short
            For index = 0 To 12
                tti(index) = -999
            Next
            NStatTaFlag = 99
            Throw New Exception(message)

        End Try

        NStatTaFlag = 99 ' Flag, damit sichergestellt ist, dass zonal mean im Zweifel nicht berechnet wird

        ' If any month was missing, the annual mean is -999, and the zonal mean replaces the
        ' result.
        If NotPossFlag Or tti(12) = -999 Then
            ' ZonalMean_TT is expected to replace the tti values. It is reached only from the
            ' single-station path, because the interpolation path has already left through Exit
            ' Sub.
            Call ZonalMean_TT()
            NStatTaFlag = 0
        End If

        Exit Sub

' Reached when no station is found even at radius 3000 with the table switch used up. Every value
' is marked missing before the zonal mean is computed, and nearestTa is set to 20000.
VK24:   For i = 0 To 12
            tti(i) = -999
        Next
        NearestStationTa(0) = 0
        Call ZonalMean_TT()
        nearestTa = 20000

    End Sub


End Module
