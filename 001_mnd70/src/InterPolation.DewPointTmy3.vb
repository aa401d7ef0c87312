Imports System.Math

Partial Module InterPolation
    '''-------------------------------------------------------------------------
    ''' Macro-Subroutine:
    '''        TdInterPolGeo_tmy3usa
    ''' Geographic interpolation of dew point temperature climate data
    ''' using main and comparison stations.
    '''-------------------------------------------------------------------------
    Friend Sub TdInterPolGeo_tmy3usa()
        '''-------------------------------------------------------------------------
        ''' Local Variables: 
        '''-------------------------------------------------------------------------
        Dim lonstat2() As Single = New Single(120) {} ' longitude of the stations
        Dim latstat2() As Single = New Single(120) {} ' latitude of the stations
        Dim altstat() As Short = New Short(120) {} ' altitude of the stations
        Dim distance() As Single = New Single(120) {} ' distance of the stations
        Dim wmonr() As String = New String(120) {} ' WMO number of the station
        Dim coeff() As Single = New Single(120) {}
        Dim ta0(6) As Single                ' distance of selected station
        Dim lstat0(6) As Single             ' latitude of synoptic station
        Dim hstat0() As Short = New Short(120) {} ' altitude of selected station
        Dim vsby0(6) As Single              ' value of field Lokaldb
        Dim wmonr0() As String = New String(120) {} ' WMO number of selected station
        Dim lonstat0(6) As Single           ' longitude of synoptic station
        Dim sqrsum As Single                ' square sum of weights
        Dim coeffp As Single                ' coefficient calculated
        Dim Sum1 As Single                  ' used to store weighted sum
        Dim i As Short                      ' 
        Dim k As Integer                    ' 
        Dim sortcrit As String              ' sort criterion used in reg database
        Dim empty() As Short = New Short(120) {}
        Dim hsort() As Single               ' distance sorted
        Dim hsortnew() As Single = New Single(120) {}
        Dim wmonr0rev() As String           ' wmonr sorted by distance
        Dim tdv0(5) As Single               ' dew point of selected station

        Dim m As Short, llimit As Short
        Dim Stp As Short
        Dim NStatTd9 As Short
        Dim m9 As Short
        Dim string1 As String
        Dim lat1 As Single, lon1 As Single
        Dim dist2 As Single
        Dim dist As Single                  ' search distance
        Dim latmin As Short, latmax As Short
        Dim lonmin As Short, lonmax As Short
        Dim deltalon As Single
        Dim charph As Single
        Dim latcorr As Single               ' latitude correction factor
        Dim distreal As Single              ' corrected distance of the station
        Dim Td As Single                    ' dew point
        Dim locmdbfile As String
        Dim locconnectstring As String

        ' initial definition of query
        ' pay attention not to have a dynamic link. This will slow database
        ' access down considerably!
        ' Jet OLEDB 4.0 * is very important
        locmdbfile = userdir & "dat2010pw.mdb"
        locconnectstring = "Provider=Microsoft.Jet.OleDb.4.0;Data Source=" & locmdbfile & ";Jet OLEDB:Database Password=YOUR_DB_PASSWORD;"

        NotPossFlag = 0

        Try
            Dim Dbase As String             ' database 
            Dim Dbaseb As String            ' database 
            Dim Selcritb As String          ' select criterion used for db
            Dim strQuery As String          ' sql query
            Dim dtable As Object
            Dim dtable2 As Object
            Dim RegvDataAdapter As System.Data.OleDb.OleDbDataAdapter
            Dim RegvDataAdapter2 As System.Data.OleDb.OleDbDataAdapter
            Dim Rows2() As System.Data.DataRow   ' temporary table variable
            Dim j As Short                      ' local helper variable
            Dim Stations() As System.Data.DataRow   ' temporary table variable

            Dbase = "SELECT * FROM dewpoint_tmy3"
            Dbaseb = "SELECT * FROM mn70_tmy3"


LabCall:
            ' define where command to database 
            Dim locconnection As New System.Data.OleDb.OleDbConnection(locconnectstring)
            ' Both tables are read whole into memory. All later selection runs through
            ' DataTable.Select, without the connection.
            locconnection.Open()
            Try
                RegvDataAdapter = New System.Data.OleDb.OleDbDataAdapter(Dbase, locconnection)
                dtable = New System.Data.DataTable("data")
                RegvDataAdapter.Fill(dtable)
                RegvDataAdapter2 = New System.Data.OleDb.OleDbDataAdapter(Dbaseb, locconnection)
                dtable2 = New System.Data.DataTable("stations")
                RegvDataAdapter2.Fill(dtable2)
            Finally
                locconnection.Close()
            End Try

            ' the usual entry point

            tdi(12) = 0

            ' only rather far away stations are used for the average, because
            ' only this leads to a stable diurnal cycle

            dist = 200

            ' introduce latmin, latmax, lonmin, lonmax
            latmin = CShort(Fix(System.Math.Round(latitude - 2, 0)))
            latmax = CShort(Fix(System.Math.Round(latitude + 2, 0)))
            ' Near the poles the cosine approaches zero, so the half-width is capped at 179
            ' degrees.
            If Cos(latrad) > 0.01 Then
                deltalon = System.Math.Round(2 / Cos(latrad), 0)
                If deltalon > 179 Then deltalon = 179
            Else
                deltalon = 179
            End If
            lonmin = CShort(Fix(System.Math.Round(longitude - deltalon, 0)))
            lonmax = CShort(Fix(System.Math.Round(longitude + deltalon, 0)))
            ' Longitude past 180 wraps to the negative side. Example: a site at 178 with
            ' half-width 4 gives lonmax 182 - 360 = -178.
            If lonmax > 180 Then lonmax = lonmax - 360
            If lonmin < -180 Then lonmin = lonmin + 360


            ' check if there are enough stations in calculated grid
            If lonmin > lonmax Then
                Selcritb = "lat > " & latmin & " and lat < " & latmax _
                        & " and (lon > " & lonmin & " or lon < " & lonmax & ")"
            Else
                Selcritb = "lat > " & latmin & " and lat < " & latmax _
                        & " and lon > " & lonmin & " and lon < " & lonmax
            End If

            strQuery = Selcritb
            sortcrit = "wmonr DESC"            ' highest rank should be at the beginning of the database
            Rows2 = dtable.Select(strQuery, sortcrit, DataViewRowState.CurrentRows) ' read the main station dataset sorted
            ' One row or none in the 200 km window switches to the dewpoint_0009 and mn70_stations
            ' tables and reloads. More than ten rows skips the wider windows.
            If Rows2.Length <= 1 Then
                ' if reglamation database is finished use backup db
                If Dbase = "SELECT * FROM dewpoint_tmy3" Then
                    Dbase = "SELECT * FROM dewpoint_0009"  ' database with dewpoint data
                    Dbaseb = "SELECT * FROM mn70_stations" '
                    GoTo LabCall
                End If ' else go to higher distance range
                GoTo LabM500
            ElseIf Rows2.Length > 10 Then
                GoTo LabStfound
            End If
LabMnext:
            ' 300 
            ' introduce latmin, latmax, lonmin, lonmax
            dist = 300
            latmin = CShort(Fix(System.Math.Round(latitude - 3, 0)))
            latmax = CShort(Fix(System.Math.Round(latitude + 3, 0)))
            If Cos(latrad) > 0.01 Then
                deltalon = System.Math.Round(3 / Cos(latrad), 0)
                If deltalon > 179 Then deltalon = 179
            Else
                deltalon = 179
            End If
            lonmin = CShort(Fix(System.Math.Round(longitude - deltalon, 0)))
            lonmax = CShort(Fix(System.Math.Round(longitude + deltalon, 0)))
            If lonmax > 180 Then lonmax = lonmax - 360
            If lonmin < -180 Then lonmin = lonmin + 360

            If lonmin > lonmax Then
                Selcritb = "lat > " & latmin & " and lat < " & latmax _
                        & " and (lon > " & lonmin & " or lon < " & lonmax & ")"
            Else
                Selcritb = "lat > " & latmin & " and lat < " & latmax _
                        & " and lon > " & lonmin & " and lon < " & lonmax
            End If
            strQuery = Selcritb
            sortcrit = "wmonr DESC"            ' highest rank should be at the beginning of the database
            Rows2 = dtable.Select(strQuery, sortcrit, DataViewRowState.CurrentRows)  ' read the database sorted
            If Rows2.Length > 10 Then
                GoTo LabStfound
            ElseIf Dbase = "SELECT * FROM dewpoint_tmy3" Then
                Dbase = "SELECT * FROM dewpoint_0009"  ' database with dewpoint data
                Dbaseb = "SELECT * FROM mn70_stations" '
                GoTo LabCall
            End If
LabM500:
            '500 
            ' introduce latmin, latmax, lonmin, lonmax
            dist = 500
            latmin = CShort(Fix(System.Math.Round(latitude - 5, 0)))
            latmax = CShort(Fix(System.Math.Round(latitude + 5, 0)))
            If Cos(latrad) > 0.01 Then
                deltalon = System.Math.Round(5 / Cos(latrad), 0)
                If deltalon > 179 Then deltalon = 179
            Else
                deltalon = 179
            End If
            lonmin = CShort(Fix(System.Math.Round(longitude - deltalon, 0)))
            lonmax = CShort(Fix(System.Math.Round(longitude + deltalon, 0)))
            If lonmax > 180 Then lonmax = lonmax - 360
            If lonmin < -180 Then lonmin = lonmin + 360

            If lonmin > lonmax Then
                Selcritb = "lat > " & latmin & " and lat < " & latmax _
                        & " and (lon > " & lonmin & " or lon < " & lonmax & ")"
            Else
                Selcritb = "lat > " & latmin & " and lat < " & latmax _
                        & " and lon > " & lonmin & " and lon < " & lonmax
            End If
            strQuery = Selcritb
            sortcrit = "wmonr DESC"            ' highest rank should be at the beginning of the database
            Rows2 = dtable.Select(strQuery, sortcrit, DataViewRowState.CurrentRows)  ' read the database sorted
            If Rows2.Length > 10 Then
                GoTo LabStfound
            End If
5000:
            ' 1000
            ' introduce latmin, latmax, lonmin, lonmax
            dist = 1000
            latmin = CShort(Fix(System.Math.Round(latitude - 10, 0)))
            latmax = CShort(Fix(System.Math.Round(latitude + 10, 0)))
            If Cos(latrad) > 0.01 Then
                deltalon = System.Math.Round(10 / Cos(latrad), 0)
                If deltalon > 179 Then deltalon = 179
            Else
                deltalon = 179
            End If
            lonmin = CShort(Fix(System.Math.Round(longitude - deltalon, 0)))
            lonmax = CShort(Fix(System.Math.Round(longitude + deltalon, 0)))
            If lonmax > 180 Then lonmax = lonmax - 360
            If lonmin < -180 Then lonmin = lonmin + 360

            If lonmin > lonmax Then
                Selcritb = "lat > " & latmin & " and lat < " & latmax _
                        & " and (lon > " & lonmin & " or lon < " & lonmax & ")"
            Else
                Selcritb = "lat > " & latmin & " and lat < " & latmax _
                        & " and lon > " & lonmin & " and lon < " & lonmax
            End If
            strQuery = Selcritb
            sortcrit = "wmonr DESC"            ' highest rank should be at the beginning of the database
            Rows2 = dtable.Select(strQuery, sortcrit, DataViewRowState.CurrentRows)  ' read the database sorted
            If Rows2.Length > 10 Then
                GoTo LabStfound
            End If
10000:
            ' 2000
            ' introduce latmin, latmax, lonmin, lonmax
            dist = 2000
            latmin = CShort(Fix(System.Math.Round(latitude - 20, 0)))
            latmax = CShort(Fix(System.Math.Round(latitude + 20, 0)))
            If Cos(latrad) > 0.01 Then
                deltalon = System.Math.Round(20 / Cos(latrad), 0)
                If deltalon > 179 Then deltalon = 179
            Else
                deltalon = 179
            End If
            lonmin = CShort(Fix(System.Math.Round(longitude - deltalon, 0)))
            lonmax = CShort(Fix(System.Math.Round(longitude + deltalon, 0)))
            If lonmax > 180 Then lonmax = lonmax - 360
            If lonmin < -180 Then lonmin = lonmin + 360

            If lonmin > lonmax Then
                Selcritb = "lat > " & latmin & " and lat < " & latmax _
                        & " and (lon > " & lonmin & " or lon < " & lonmax & ")"
            Else
                Selcritb = "lat > " & latmin & " and lat < " & latmax _
                        & " and lon > " & lonmin & " and lon < " & lonmax
            End If
            strQuery = Selcritb
            sortcrit = "wmonr DESC"            ' highest rank should be at the beginning of the database
            Rows2 = dtable.Select(strQuery, sortcrit, DataViewRowState.CurrentRows)  ' read the database sorted
            If Rows2.Length > 10 Then
                GoTo LabStfound
            End If
15000:
            ' 3000
            ' introduce latmin, latmax, lonmin, lonmax
            dist = 3000
            latmin = CShort(Fix(System.Math.Round(latitude - 30, 0)))
            latmax = CShort(Fix(System.Math.Round(latitude + 30, 0)))
            If Cos(latrad) > 0.01 Then
                deltalon = System.Math.Round(30 / Cos(latrad), 0)
                If deltalon > 179 Then deltalon = 179
            Else
                deltalon = 179
            End If
            lonmin = CShort(Fix(System.Math.Round(longitude - deltalon, 0)))
            lonmax = CShort(Fix(System.Math.Round(longitude + deltalon, 0)))
            If lonmax > 180 Then lonmax = lonmax - 360
            If lonmin < -180 Then lonmin = lonmin + 360

            If lonmin > lonmax Then
                Selcritb = "lat > " & latmin & " and lat < " & latmax _
                        & " and (lon > " & lonmin & " or lon < " & lonmax & ")"
            Else
                Selcritb = "lat > " & latmin & " and lat < " & latmax _
                        & " and lon > " & lonmin & " and lon < " & lonmax
            End If
            strQuery = Selcritb
            sortcrit = "wmonr DESC"            ' highest rank should be at the beginning of the database
            Rows2 = dtable.Select(strQuery, sortcrit, DataViewRowState.CurrentRows)  ' read the database sorted
' Rows2 from the last window is used here even if it has ten rows or fewer, or none.
LabStfound:
            j = 0
            If (Rows2.Length > 0) Then
                For k = 0 To Rows2.Length - 1
                    If (Not IsDBNull(Rows2(k).Item(4))) Then ' check that we have not a null value here to avoid exception
                        lat1 = CSng(DGTORD * CSng(Rows2(k).Item("lat"))) ' --> Rad
                        lon1 = CSng(DGTORD * CSng(Rows2(k).Item("lon"))) ' --> Rad
                        Dim sinlon As Single = Sin(lon1)
                        Dim coslon As Single = Cos(lon1)
                        Dim sinlonrad As Single = Sin(lonrad)
                        Dim coslonrad As Single = Cos(lonrad)
                        Dim sinlatm As Single = Sin(lat1)
                        Dim coslatm As Single = Cos(lat1)
                        Dim sinlatrad As Single = Sin(latrad)
                        Dim coslatrad As Single = Cos(latrad)
                        ' Chord length between site and station on the unit sphere, built from
                        ' their Cartesian coordinates. latrad and lonrad hold the site position in
                        ' radians.
                        dist2 = Sqrt((coslatm * sinlon - coslatrad * sinlonrad) ^ 2 + _
                               (coslatm * coslon - coslatrad * coslonrad) ^ 2 + _
                               (sinlatm - sinlatrad) ^ 2)
                        ' Converts the chord to the central angle in radians, so charph * 6378 is
                        ' the great-circle distance in km. Example: 1 degree of arc gives 0.01745
                        ' * 6378 = 111.3 km.
                        charph = 2 * Asin(dist2 / 2)
                        If charph < 0 Then charph = -charph
                        If charph > PI / 2 Then
                            charph = charph - PI / 2
                        End If
                        ' Lengthens the distance for stations at another latitude, more so further
                        ' poleward. Example: site at 45 N and station at 46 N gives 1 + 0.3 * 1 *
                        ' (1 + (0.719 + 0.707) / 2) = 1.51.
                        latcorr = 1 + 0.3 * Abs(latrad - lat1) * RDTODG * (1 + (sinlatm + sinlatrad) / 2)
                        ' now distance is corrected for latitude and height difference
                        distreal = latcorr * Sqrt((charph * 6378) ^ 2 + (0.4 * (Rows2(k).Item("alt") - altitude)) ^ 2)
                        ' td3 is read only for a station inside the radius. Both tests below also
                        ' require that, so Td never carries a value from an earlier station into
                        ' them. Values at or below -990 mark missing data.
                        If distreal < dist Then
                            Td = CSng(Rows2(k).Item("td3"))
                        End If

                        ' test alternative weighting function
                        If distreal <= 1 And Td > -990 Then
                            ' autoconsistence - use nearest station
                            wmonr0(0) = Rows2(k).Item("wmonr") ' select wmonr from database
                            ta0(0) = distreal
                            lstat0(0) = Rows2(k).Item("lat") ' select lat form database
                            hstat0(0) = Rows2(k).Item("alt") ' select alt from database
                            lonstat0(0) = Rows2(k).Item("lon") ' select long from database
                            j = 1
                            GoTo LabS
                        ElseIf distreal < dist And Td > -990 Then
                            j = j + 1 ' increase station count
                            If j > wmonr.Length Then
                                ReDim Preserve wmonr(j - 1), distance(j - 1), latstat2(j - 1), altstat(j - 1), lonstat2(j - 1), hstat0(j - 1)
                            End If
                            wmonr(j - 1) = Rows2(k).Item("wmonr") ' select wmonr from database
                            distance(j - 1) = distreal
                            latstat2(j - 1) = Rows2(k).Item("lat") ' select lat form database
                            altstat(j - 1) = Rows2(k).Item("alt") ' select alt from database
                            lonstat2(j - 1) = Rows2(k).Item("lon") ' select long from database
                        End If
                    End If
                Next k

                ' now sort stations as to distance 
            End If
            ' With no usable station the radius widens to the next step. After 3000 km, the zonal
            ' mean at label 20000 takes over.
            If j = 0 Then
                ' if no station is found increase distance
                Select Case dist
                    Case 200 To 300
                        GoTo LabM500
                    Case 500
                        GoTo 5000
                    Case 1000
                        GoTo 10000
                    Case 2000
                        GoTo 15000
                    Case 3000
                        GoTo 20000
                End Select
            End If
            ' Fewer than three stations at 200 or 300 km also widens the search. From 500 km on,
            ' any count is used.
            If j < 3 Then
                Select Case dist
                    Case 200
                        GoTo LabMnext
                    Case 300
                        GoTo LabM500
                End Select
            End If
            ' Array.Sort reorders wmonr0rev together with the distances. Altitudes are then looked
            ' up again by WMO number, and Array.IndexOf takes the first match.
            If j > 5 Then
                ReDim hsort(j - 1) ' good stations count
                ReDim wmonr0rev(j - 1) ' good stations count
                Array.Copy(distance, hsort, j)
                Array.Copy(wmonr, wmonr0rev, j)
                ' sort the stations by distance
                Array.Sort(hsort, wmonr0rev)
                For k = 0 To j - 1
                    m = Array.IndexOf(wmonr, wmonr0rev(k))
                    hstat0(k) = altstat(m)
                Next k

                ' choose at maximum 6 stations
                If j > 6 Then j = 6
                Array.Copy(hsort, ta0, j)
                Array.Copy(wmonr0rev, wmonr0, j)
            ElseIf j > 0 Then
                Array.Copy(distance, ta0, j)
                Array.Copy(wmonr, wmonr0, j)
                Array.Copy(altstat, hstat0, j)
            End If

            For k = 0 To j - 1
                string1 = "wmonr =" & wmonr0(k)
                sortcrit = "wmonr DESC"            ' highest rank should be at the beginning of the database
                Stations = dtable2.Select(string1, sortcrit, DataViewRowState.CurrentRows)
                If Stations.Length > 0 Then
                    vsby0(k) = CSng(Stations(0).Item("Lokaldb"))
                End If
            Next k


            ' monthly values (m9 = 0 to 11)

            For m9 = 0 To 11
                NStatTd9 = 0
                sqrsum = 0
                For i = 0 To j - 1
                    tdv0(i) = -999 '
                    string1 = "wmonr = " & wmonr0(i)
                    sortcrit = "wmonr DESC"            ' highest rank should be at the beginning of the database
                    Stations = dtable.Select(string1, sortcrit, DataViewRowState.CurrentRows)
                    If Stations.Length > 0 Then
                        ' "td" & m9 + 1 builds td1 to td12, since + binds tighter than &.
                        tdv0(i) = CSng(Stations(0).Item("td" & m9 + 1))
                    Else
                        tdv0(i) = -999
                    End If
                    coeffp = ta0(i) / dist
                    If tdv0(i) > -100 And coeffp > 0 Then
                        ' The weight (1 - d/dist)^2 / (d/dist)^2 falls to zero at the search
                        ' radius. Example with dist 500: a station at 100 km weighs 16 and one at
                        ' 400 km weighs 0.0625. coeffp > 0 keeps a zero distance from dividing by
                        ' zero.
                        sqrsum = sqrsum + ((1 - coeffp) ^ 2 / coeffp ^ 2)
                    End If
                Next i

                Dim d0ta3m As Single  ' smallest altitude difference of nearest stations
                Dim d0ta3a As Single  ' distance of nearest station

                ' 2000 caps the height difference. 10000 exceeds every search radius, so the first
                ' station with a positive distance replaces it.
                d0ta3m = 2000 : d0ta3a = 10000
                For k = 0 To j - 1
                    If ta0(k) > 0 And ta0(k) < d0ta3a Then d0ta3a = ta0(k)
                Next k
                nearestTa = d0ta3a
                For k = 0 To j - 1
                    ' Only stations no further than 1.5 times the nearest one decide the height
                    ' factor.
                    If ta0(k) < (d0ta3a * 1.5) Then
                        If altitude - hstat0(k) < d0ta3m Then d0ta3m = altitude - hstat0(k)
                    End If
                Next
                Sum1 = 0
                Stp = 0
                For k = 0 To j - 1
                    coeffp = ta0(k) / dist
                    ' This uses the same filter as the weight sum, so Sum1 / sqrsum is a weighted
                    ' mean. A value at or below -100 counts as missing.
                    If tdv0(k) > -100 And coeffp > 0 Then
                        ' Shifts the station value to the site height. The factor is 0.005 per
                        ' unit when the site lies more than 200 above every station within 1.5
                        ' times the nearest distance, and 0.002 otherwise. Example: a station 300
                        ' below the site lowers its value by 1.5 or by 0.6.
                        If d0ta3m > 200 Then
                            Sum1 = Sum1 + (tdv0(k) + (hstat0(k) - altitude) * 0.005) * ((1 - coeffp) ^ 2 / coeffp ^ 2)
                        Else
                            Sum1 = Sum1 + (tdv0(k) + (hstat0(k) - altitude) * 0.002) * ((1 - coeffp) ^ 2 / coeffp ^ 2)
                        End If
                    End If
                Next k
                ' A station within 1 km that has a usable value is taken as is, instead of the
                ' weighted mean.
                If ta0(0) < 1 And tdv0(0) > (-80) Then
                    Td = tdv0(0)
                ElseIf sqrsum > 0 Then
                    Td = Sum1 / sqrsum
                Else
                    ' A month with no usable weight keeps -999 as the missing marker.
                    Td = -999
                End If

                ' Monthly values are rounded to 0.1 before they enter the annual mean.
                tdi(m9) = System.Math.Round(Td, 1)
                llimit = j

                ' rhcalc pairs this month's dew point with tti of the same index.
                rhi(m9) = rhcalc(tdi(m9), tti(m9))
                tdi(12) = tdi(12) + tdi(m9)
            Next

            ' Index 12 holds the annual mean of the twelve rounded monthly values.
            tdi(12) = tdi(12) / 12
            rhi(12) = rhcalc(tdi(12), tti(12))
            For m9 = 0 To 11
                If tdi(m9) <= -990 Then tdi(12) = -999 : rhi(12) = -999
            Next
            ' NStatTdFlag records how many stations were used, at most six. 99 marks the single
            ' nearby station and 0 the zonal fallback.
            NStatTdFlag = j
            Exit Sub
LabS:
            ' autoconsistence - values of the nearest station
            For m9 = 0 To 11
                string1 = "wmonr = " & wmonr0(0)
                sortcrit = "wmonr DESC"            ' highest rank should be at the beginning of the database
                Stations = dtable.Select(string1, sortcrit, DataViewRowState.CurrentRows)
                If Stations.Length > 0 Then
                    Td = CSng(Stations(0).Item("td" & m9 + 1))
                Else
                    Td = -999
                End If
                tdi(m9) = System.Math.Round(Td, 1)
                tdi(12) = tdi(12) + tdi(m9)
                rhi(m9) = rhcalc(tdi(m9), tti(m9))
            Next

            tdi(12) = tdi(12) / 12
            rhi(12) = rhcalc(tdi(12), tti(12))
            For m9 = 0 To 11
                If tdi(m9) <= -990 Then tdi(12) = -999 : rhi(12) = -999
            Next
            NStatTdFlag = 99
        Catch ex As Exception
            Dim string2 As String = ex.Message
            For m9 = 0 To 12
                tdi(m9) = -999
                rhi(m9) = -999
            Next
            tdi(12) = -999
            rhi(12) = -999
            NStatTdFlag = 0
            zonalmean_td()
        End Try
        Exit Sub
20000:
        ' Reached only when no station qualifies even at 3000 km.
        For m9 = 0 To 12
            tdi(m9) = -999
            rhi(m9) = -999
        Next
        NStatTdFlag = 0
        zonalmean_td()
    End Sub

End Module
