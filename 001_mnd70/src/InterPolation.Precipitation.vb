' Estimates twelve monthly mean rain-rate values and their annual sum for the point held in
' latitude, longitude and altitude, using precipitation records from nearby stations. The routine
' loads a precipitation table. It then selects stations inside a latitude/longitude box that
' widens in steps (2, 3, 5, 10, 20 and 30 degrees) until enough stations fall within the distance
' limit that goes with each step. A station at a weighted distance of at most 1 is copied
' directly. Otherwise up to six stations are combined with inverse-distance weights. Results go to
' rri and NStatRRFlag, and Period_Adaption is restored on every exit if the search switched
' tables.
Imports System.Math

Partial Module InterPolation


    ''' <summary>
    ''' Writes rri(0) to rri(11) for the months and rri(12) for their sum. It also sets NStatRRFlag
    ''' to the number of stations used, 99 for a directly copied station, or 0 when no data is
    ''' found. A value of -999 marks missing data throughout.
    ''' </summary>
    Friend Sub RRInterPolGeo()
        '-------------------------------------------------------------------------------
        ' Name       : RRInterPolGeo()
        ' Definition : Routine to perform geometrical interpolation of monthly
        '              mean rain rate values in mm, based on values of
        '              neighbouring climatological stations. The station data are
        '              read from the station database.
        '-------------------------------------------------------------------------------

        Dim avss As Single
        Dim rrget As Single
        Dim period_adaption_enabled As Boolean
        Dim coslatstat1, coslon, coslat, ccoslatstat As Single
        Dim sorting As Short
        Dim LonDiff As Single
        Dim ddist, DistRatio, NFoundSum, lp As Single
        Dim RowsFound() As DataRow
        Dim longstatlow, longstathigh As Short
        Dim latrstat1 As Single
        Dim n, m1, n1, latstatlow, latstathigh As Short
        Dim distance As Single
        Dim myString As String
        Dim obsflag As Short
        Dim DistFix As Single
        Dim NstatRR As Short
        Dim FoundSum As Single
        Dim latstatHR As Single
        Dim i2 As Integer
        Dim sinlatstat1, sinlon, sinlat, ssinlatstat As Single
        Dim num(120) As Short
        Dim Tempy(6), dist(6), lonc(6) As Single
        Dim y(120), lat(120), longit(120) As Single
        Dim latc(120), StationLabel(120) As String
        Dim alt(120) As Short
        Dim distq As Single
        Dim myDist(5) As Single
        Dim dbName As String = globaldefinitions.userdir & "dat2010pw.mdb"
        Dim F2 As String = "Provider=Microsoft.Jet.OleDb.4.0;Data Source=" & dbName & ";Jet OLEDB:Database Password=YOUR_DB_PASSWORD;"
        Dim odbcConnection As System.Data.OleDb.OleDbConnection = Nothing
        Dim DataAdapter, DataAdapter2 As System.Data.OleDb.OleDbDataAdapter
        Dim Dataset, Dataset2 As System.Object
        Dim count As Short
        Dim templon() As Single
        Dim tempNum() As String
        Dim Selector, Sortvar As String

        Try

            ' Records that Period_Adaption was switched from 1 to 0 during the search, so that
            ' each exit path can set it back to 1.
            period_adaption_enabled = False

' Jumped back to after Period_Adaption has been set to 0, so the connection is reopened and the
' data reloaded from the other table.
StartSearch:
            odbcConnection = New System.Data.OleDb.OleDbConnection(F2)
            odbcConnection.Open()
            ' Period_Adaption = 1 reads precipitation_0009, any other value reads
            ' precipitation_6190. Rows are later matched on wmonr, lat, lon and alt and read
            ' through the columns rr1 to rr12.
            If Period_Adaption = 1 Then
                myString = "SELECT * FROM precipitation_0009"
            Else
                myString = "SELECT * FROM precipitation_6190"
            End If
            DataAdapter = New System.Data.OleDb.OleDbDataAdapter(myString, odbcConnection)
            Dataset = New System.Data.DataTable("data")
            DataAdapter.Fill(Dataset)

            myString = "SELECT * FROM mn70_stations"
            DataAdapter2 = New System.Data.OleDb.OleDbDataAdapter(myString, odbcConnection)
            Dataset2 = New System.Data.DataTable("stations")
            DataAdapter2.Fill(Dataset2)
            odbcConnection.Close()

            ' rri(12) accumulates the annual sum, so it must start at zero before the monthly
            ' loop, including after a restart.
            rri(12) = 0

            ' latstatHR marks the current search stage and is the distance limit that a station
            ' must stay below. The same value later scales the weights.
            latstatHR = 200

            ' First stage is plus or minus 2 degrees of latitude around the point, rounded to
            ' whole degrees.
            latstatlow = Fix(Round(latitude - 2, 0))
            latstathigh = Fix(Round(latitude + 2, 0))
            ' A degree of longitude shrinks with cos(latitude), so the half-width is widened to
            ' cover similar ground. For example, at 60 degrees cos is 0.5 and LonDiff = 2 / 0.5 =
            ' 4. Near the poles (cos at most 0.01), or when the quotient exceeds 179, the
            ' half-width is capped at 179.
            If Cos(latrad) > 0.01 Then
                LonDiff = Round(2 / Cos(latrad), 0)
                If LonDiff > 179 Then LonDiff = 179
            Else
                LonDiff = 179
            End If
            longstatlow = Fix(Round(longitude - LonDiff, 0))
            longstathigh = Fix(Round(longitude + LonDiff, 0))
            ' Bounds past 180 are wrapped. For example, longitude 179 with LonDiff 4 gives high
            ' 183, which wraps to -177, and low 175. Then low > high, so the filter uses OR (lon >
            ' 175 or lon < -177) to span the date line.
            If (longstathigh > 180) Then longstathigh = longstathigh - 360
            If (longstatlow < -180) Then longstatlow = longstatlow + 360
            If (longstatlow > longstathigh) Then
                Selector = "lat > " & latstatlow & " and lat < " & latstathigh & " and (lon > " & longstatlow & " or lon < " & longstathigh & ")"
            Else
                Selector = "lat > " & latstatlow & " and lat < " & latstathigh & " and lon > " & longstatlow & " and lon < " & longstathigh
            End If

            Sortvar = "wmonr DESC"

            ' DataTable.Select applies the filter string and returns matching rows sorted by
            ' descending station number. That order decides which stations are collected first.
            RowsFound = Dataset.Select(Selector, Sortvar, DataViewRowState.CurrentRows)
            ' More than ten rows in the 2-degree box go straight to weighting. Two to ten rows
            ' retry with a 3-degree box and limit 300. Zero or one row, or a 3-degree box with ten
            ' or fewer rows, falls through to the 5-degree stage.
            If (RowsFound.Length > 1) Then
                If (RowsFound.Length <= 10) Then

                    latstatHR = 300

                    latstatlow = Fix(Round(latitude - 3, 0))

                    latstathigh = Fix(Round(latitude + 3, 0))
                    If Cos(latrad) > 0.01 Then
                        LonDiff = Round(3 / Cos(latrad), 0)
                        If LonDiff > 179 Then LonDiff = 179
                    Else
                        LonDiff = 179
                    End If
                    longstatlow = Fix(Round(longitude - LonDiff, 0))
                    longstathigh = Fix(Round(longitude + LonDiff, 0))
                    If (longstathigh > 180) Then longstathigh = longstathigh - 360
                    If (longstatlow < -180) Then longstatlow = longstatlow + 360
                    If (longstatlow > longstathigh) Then
                        Selector = "lat > " & latstatlow & " and lat < " & latstathigh & " and (lon > " & longstatlow & " or lon < " & longstathigh & ")"
                    Else
                        Selector = "lat > " & latstatlow & " and lat < " & latstathigh & " and lon > " & longstatlow & " and lon < " & longstathigh
                    End If

                    Sortvar = "wmonr DESC"

                    RowsFound = Dataset.Select(Selector, Sortvar, DataViewRowState.CurrentRows)
                    If RowsFound.Length > 10 Then GoTo joeran
                Else
                    GoTo joeran
                End If
            End If

            '-----------------------------------------------------------------'
Search500:
            ' Each later stage repeats the same box construction with a larger half-width and
            ' limit, and jumps to weighting once more than ten rows match.
            latstatHR = 500

            latstatlow = Fix(Round(latitude - 5, 0))

            latstathigh = Fix(Round(latitude + 5, 0))
            If Cos(latrad) > 0.01 Then
                LonDiff = Round(5 / Cos(latrad), 0)
                If LonDiff > 179 Then LonDiff = 179
            Else
                LonDiff = 179
            End If
            longstatlow = Fix(Round(longitude - LonDiff, 0))
            longstathigh = Fix(Round(longitude + LonDiff, 0))
            If (longstathigh > 180) Then longstathigh = longstathigh - 360
            If (longstatlow < -180) Then longstatlow = longstatlow + 360
            If (longstatlow > longstathigh) Then

                Selector = "lat > " & latstatlow & " and lat < " & latstathigh & " and (lon > " & longstatlow & " or lon < " & longstathigh & ")"
            Else
                Selector = "lat > " & latstatlow & " and lat < " & latstathigh & " and lon > " & longstatlow & " and lon < " & longstathigh
            End If

            Sortvar = "wmonr DESC"

            RowsFound = Dataset.Select(Selector, Sortvar, DataViewRowState.CurrentRows)
            If RowsFound.Length > 10 Then GoTo joeran

            '-----------------------------------------------------------------'
Search1000:
            latstatHR = 1000

            latstatlow = Fix(Round(latitude - 10, 0))

            latstathigh = Fix(Round(latitude + 10, 0))
            If Cos(latrad) > 0.01 Then
                LonDiff = Round(10 / Cos(latrad), 0)
                If LonDiff > 179 Then LonDiff = 179
            Else
                LonDiff = 179
            End If
            longstatlow = Fix(Round(longitude - LonDiff, 0))
            longstathigh = Fix(Round(longitude + LonDiff, 0))
            If (longstathigh > 180) Then longstathigh = longstathigh - 360
            If (longstatlow < -180) Then longstatlow = longstatlow + 360
            If (longstatlow > longstathigh) Then
                Selector = "lat > " & latstatlow & " and lat < " & latstathigh & " and (lon > " & longstatlow & " or lon < " & longstathigh & ")"
            Else
                Selector = "lat > " & latstatlow & " and lat < " & latstathigh & " and lon > " & longstatlow & " and lon < " & longstathigh
            End If

            Sortvar = "wmonr DESC"

            RowsFound = Dataset.Select(Selector, Sortvar, DataViewRowState.CurrentRows)
            If RowsFound.Length > 10 Then GoTo joeran
            '-----------------------------------------------------------------'
Search2000:
            latstatHR = 2000

            latstatlow = Fix(Round(latitude - 20, 0))

            latstathigh = Fix(Round(latitude + 20, 0))
            If Cos(latrad) > 0.01 Then
                LonDiff = Round(20 / Cos(latrad), 0)
                If LonDiff > 179 Then LonDiff = 179
            Else
                LonDiff = 179
            End If
            longstatlow = Fix(Round(longitude - LonDiff, 0))
            longstathigh = Fix(Round(longitude + LonDiff, 0))
            If (longstathigh > 180) Then longstathigh = longstathigh - 360
            If (longstatlow < -180) Then longstatlow = longstatlow + 360
            If (longstatlow > longstathigh) Then
                Selector = "lat > " & latstatlow & " and lat < " & latstathigh & " and (lon > " & longstatlow & " or lon < " & longstathigh & ")"
            Else
                Selector = "lat > " & latstatlow & " and lat < " & latstathigh & " and lon > " & longstatlow & " and lon < " & longstathigh
            End If

            Sortvar = "wmonr DESC"

            RowsFound = Dataset.Select(Selector, Sortvar, DataViewRowState.CurrentRows)
            If RowsFound.Length > 10 Then GoTo joeran

Search3000:
            ' The last stage (30 degrees, limit 3000) passes its rows on to weighting whatever
            ' their count.
            latstatHR = 3000
            latstatlow = Fix(Round(latitude - 30, 0))

            latstathigh = Fix(Round(latitude + 30, 0))
            If Cos(latrad) > 0.01 Then
                LonDiff = Round(30 / Cos(latrad), 0)
                If LonDiff > 179 Then LonDiff = 179
            Else
                LonDiff = 179
            End If
            longstatlow = Fix(Round(longitude - LonDiff, 0))
            longstathigh = Fix(Round(longitude + LonDiff, 0))
            If (longstathigh > 180) Then longstathigh = longstathigh - 360
            If (longstatlow < -180) Then longstatlow = longstatlow + 360
            If (longstatlow > longstathigh) Then
                Selector = "lat > " & latstatlow & " and lat < " & latstathigh & " and (lon > " & longstatlow & " or lon < " & longstathigh & ")"
            Else
                Selector = "lat > " & latstatlow & " and lat < " & latstathigh & " and lon > " & longstatlow & " and lon < " & longstathigh
            End If

            Sortvar = "wmonr DESC"

            RowsFound = Dataset.Select(Selector, Sortvar, DataViewRowState.CurrentRows)

joeran:

            ' obsflag counts accepted stations. It is reset here so that a wider stage rebuilds
            ' the station lists from scratch.
            obsflag = 0
            If (RowsFound.Length > 0) Then

                For i2 = 0 To RowsFound.Length - 1
                    rrget = -999
                    ' A row whose fifth column is null keeps rrget at -999 and cannot be accepted.
                    If Not IsDBNull(RowsFound(i2).Item(4)) Then
                        ' DGTORD is pi / 180, converting degrees to radians.
                        distance = DGTORD * CSng(RowsFound(i2)("lat"))
                        ' Despite their names, distance holds the station latitude and latrstat1
                        ' the station longitude, both in radians.
                        latrstat1 = DGTORD * CSng(RowsFound(i2)("lon"))
                        sinlatstat1 = Sin(latrstat1)
                        coslatstat1 = Cos(latrstat1)
                        sinlon = Sin(lonrad)
                        coslon = Cos(lonrad)
                        sinlat = Sin(distance)
                        coslat = Cos(distance)
                        ssinlatstat = Sin(latrad)
                        ccoslatstat = Cos(latrad)
                        ' ddist is the straight-line chord between the two points as unit vectors
                        ' (cos lat·sin lon, cos lat·cos lon, sin lat). 2·Asin(chord/2) turns it
                        ' into the central angle in radians.
                        ddist = Sqrt((coslat * sinlatstat1 - ccoslatstat * sinlon) ^ 2 + (coslat * coslatstat1 - ccoslatstat * coslon) ^ 2 + (sinlat - ssinlatstat) ^ 2)
                        distq = 2 * Asin(ddist / 2)
                        If (distq < 0) Then distq = -distq
                        If (distq > PI / 2) Then distq = distq - PI / 2
                        ' lp penalises latitude difference as 1 + 0.3 × latitude difference in
                        ' degrees × (1 + mean sine of both latitudes). For example, a 2-degree
                        ' difference near 45N gives 1 + 0.3 × 2 × 1.707 ≈ 2.02.
                        lp = 1 + 0.3 * Abs(latrad - distance) * RDTODG * (1 + (sinlat + ssinlatstat) / 2)
                        ' Combines the great-circle length (angle × 6378, the Earth radius in km)
                        ' with 0.2 × the altitude difference, then scales by lp. For example, 0.01
                        ' rad and an altitude difference of 100 give sqrt(63.8² + 20²) ≈ 66.8
                        ' before lp is applied.
                        avss = lp * Sqrt((distq * 6378) ^ 2 + (0.2 * (RowsFound(i2)("alt") - altitude)) ^ 2)
                        If (avss < latstatHR) Then
                            ' rr3 serves only as a presence test here; the monthly values are read
                            ' again later by station number.
                            rrget = RowsFound(i2)("rr3")
                        End If
                    End If
                    ' A station with data at weighted distance 1 or less is treated as the point
                    ' itself. Its record goes to slot 0 and all other stations are ignored.
                    If (avss <= 1) And (rrget > -990) Then
                        latc(0) = RowsFound(i2)("wmonr")
                        dist(0) = avss
                        Tempy(0) = RowsFound(i2)("lat")
                        num(0) = RowsFound(i2)("alt")
                        lonc(0) = RowsFound(i2)("lon")
                        obsflag = 1
                        GoTo joeran2
                    ElseIf (avss < latstatHR) And (rrget > -990) Then
                        obsflag = obsflag + 1
                        ' The lists start with 121 slots and grow with ReDim Preserve when more
                        ' stations are accepted.
                        If obsflag > y.Length Then
                            ReDim Preserve StationLabel(obsflag - 1), y(obsflag - 1), lat(obsflag - 1), alt(obsflag - 1), longit(obsflag - 1), num(obsflag - 1)
                        End If
                        StationLabel(obsflag - 1) = RowsFound(i2)("wmonr")
                        y(obsflag - 1) = avss
                        lat(obsflag - 1) = RowsFound(i2)("lat")
                        alt(obsflag - 1) = RowsFound(i2)("alt")
                        longit(obsflag - 1) = RowsFound(i2)("lon")
                    End If
                Next i2
            End If

            ' Fewer than three stations triggers a wider stage. From the 1000 stage on, one or two
            ' stations are accepted. When none is found and Period_Adaption is 1, it switches to 0
            ' and restarts at the 2-degree stage on the other table. Otherwise the search keeps
            ' widening, and after the 3000 stage it gives up.
            If (obsflag < 3) Then

                Select Case latstatHR
                    Case 200 To 300
                        GoTo Search500
                    Case 500
                        GoTo Search1000
                    Case 1000
                        If (obsflag = 0) Then
                            If (Period_Adaption = 1) Then
                                Period_Adaption = 0
                                period_adaption_enabled = True
                                GoTo StartSearch
                            Else
                                GoTo Search2000
                            End If
                        Else
                            GoTo part
                        End If
                    Case 2000
                        If (obsflag = 0) Then
                            If (Period_Adaption = 1) Then
                                Period_Adaption = 0
                                period_adaption_enabled = True
                                GoTo StartSearch
                            Else
                                GoTo Search3000
                            End If
                        Else
                            GoTo part
                        End If
                    Case 3000
                        If (obsflag = 0) Then
                            If (Period_Adaption = 1) Then
                                Period_Adaption = 0
                                period_adaption_enabled = True
                                GoTo StartSearch
                            Else
                                GoTo NoStations
                            End If
                        Else
                            GoTo part
                        End If
                    Case Else
                        GoTo part
                End Select
            End If

part:
            ' With six or more stations, distances and labels are sorted together by distance and
            ' only the six nearest are kept. Altitudes are matched back by label, so duplicate
            ' labels take the first one's altitude. With five or fewer, the collection order is
            ' kept.
            If (obsflag > 5) Then
                ReDim templon(0 To obsflag - 1)
                ReDim tempNum(0 To obsflag - 1)
                ' Take 6 stations closest to the required point
                Array.Copy(y, templon, obsflag)
                Array.Copy(StationLabel, tempNum, obsflag)
                Array.Sort(templon, tempNum)
                For n = 0 To obsflag - 1
                    count = Array.IndexOf(StationLabel, tempNum(n))
                    num(n) = alt(count)
                Next

                If obsflag > 6 Then obsflag = 6

                Array.Copy(templon, dist, obsflag)
                Array.Copy(tempNum, latc, obsflag)
            Else
                If (obsflag > 0) Then
                    Array.Copy(y, dist, obsflag)
                    Array.Copy(StationLabel, latc, obsflag)
                    Array.Copy(alt, num, obsflag)
                End If
            End If

            ' The month loop runs m1 from 0 to 11 and reads columns rr1 to rr12.
            m1 = 0
            Do
                sorting = 0
                NFoundSum = 0
                For n1 = 0 To obsflag - 1
                    myDist(n1) = -999
                    ' Each kept station's row is looked up again by its number in the table
                    ' already loaded.
                    Selector = "wmonr = " & latc(n1)
                    Sortvar = "wmonr DESC"
                    RowsFound = Dataset.Select(Selector, Sortvar, DataViewRowState.CurrentRows)
                    If RowsFound.Length > 0 Then
                        myDist(n1) = RowsFound(0).Item("rr" & m1 + 1)
                    Else
                        myDist(n1) = -999
                    End If
                    ' The weight is (1 − r)² / r² with r = distance / latstatHR. With limit 500, a
                    ' station at 100 gives 0.64 / 0.04 = 16 and one at 250 gives 1, while a
                    ' station at the limit would get 0. Values of -100 or lower and zero distances
                    ' are excluded.
                    DistRatio = dist(n1) / latstatHR
                    If (myDist(n1) > -100 And DistRatio > 0) Then NFoundSum = NFoundSum + (((1 - DistRatio) ^ 2) / (DistRatio ^ 2))
                Next n1

                DistFix = 10000
                For n1 = 0 To obsflag - 1
                    If (dist(n1) > 0 And dist(n1) < DistFix) Then DistFix = dist(n1)
                Next n1

                FoundSum = 0
                For n1 = 0 To obsflag - 1
                    DistRatio = dist(n1) / latstatHR
                    ' FoundSum uses the same weights and filters as NFoundSum, so their quotient
                    ' is the weighted mean.
                    If (myDist(n1) > -100 And DistRatio > 0) Then FoundSum = FoundSum + myDist(n1) * (((1 - DistRatio) ^ 2) / (DistRatio ^ 2))
                Next n1
                ' The first kept station is used as is when closer than 1 with a value above -80.
                ' dist(0) is the nearest station only when the sorting branch ran.
                If dist(0) < 1 And myDist(0) > -80 Then
                    rrget = myDist(0)
                Else
                    If (NFoundSum > 0) Then
                        rrget = FoundSum / NFoundSum
                    Else
                        rrget = -999
                    End If
                End If
                ' Each month is rounded to one decimal before it is added to the annual sum.
                rri(m1) = Round(rrget, 1)
                NstatRR = obsflag
                rri(12) = rri(12) + rri(m1)
                m1 = m1 + 1
            Loop Until m1 > 11
            ' If any month is missing, the annual sum is set to -999 instead of a total distorted
            ' by -999 terms.
            For m1 = 0 To 11
                If rri(m1) <= -990 Then rri(12) = -999
            Next
            If period_adaption_enabled Then Period_Adaption = 1
            ' Holds the number of stations combined, between 1 and 6.
            NStatRRFlag = obsflag
            Exit Sub
joeran2:
            ' Direct copy: all twelve months come from the single station in latc(0).
            m1 = 0
            Do
                Selector = "wmonr = " & latc(0)
                Sortvar = "wmonr DESC"
                RowsFound = Dataset.Select(Selector, Sortvar, DataViewRowState.CurrentRows)
                If RowsFound.Length > 0 Then
                    rrget = RowsFound(0).Item("rr" & m1 + 1)
                Else
                    rrget = -999
                End If
                rri(m1) = Round(rrget, 1)
                rri(12) = rri(12) + rri(m1)
                m1 = m1 + 1
            Loop Until m1 > 11
            For m1 = 0 To 11
                If rri(m1) <= -990 Then rri(12) = -999
            Next

            ' The value 99 marks a result copied from one station rather than interpolated.
            NStatRRFlag = 99
        Catch ex As Exception
            Dim errorstring As String
            errorstring = ex.Message
            ' Any exception leaves all thirteen values at -999 and hands over to zonalmean_rr.
            If odbcConnection IsNot Nothing Then odbcConnection.Close()
            For m1 = 0 To 12
                rri(m1) = -999
            Next
            NStatRRFlag = 0
            Call zonalmean_rr()
        End Try
        If period_adaption_enabled Then Period_Adaption = 1
        Exit Sub

' Reached when the 3000 stage finds no station and no table switch remains.
NoStations:
        For m1 = 0 To 12
            rri(m1) = -999
        Next
        NStatRRFlag = 0
        Call zonalmean_rr()
        If period_adaption_enabled Then Period_Adaption = 1
    End Sub


End Module
