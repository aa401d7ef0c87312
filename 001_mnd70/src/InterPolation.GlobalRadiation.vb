' Estimates monthly global horizontal radiation for the current site from station measurements and
' stores it in the shared ghi array, with an annual mean in slot 12. GhInterPolGeo loads the
' radiation table and the user-station table from Jet databases. It searches a latitude–longitude
' box that widens in stages, with radius 200, 300, 500, 1000 and 2000, until enough stations
' qualify, and ranks them by an anisotropic distance that also counts altitude. Each kept
' station's monthly value is divided by GetGhex at its position, the ratios are averaged with
' inverse-distance weights and multiplied by GetGhex at the site, and the result is blended with
' satellite values when stations are distant. A station within one distance unit is used on its
' own, and high-latitude failures fall back to ZonalMean_GH.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.IO.FileInfo
Imports System.Math
Imports System.Data
Imports System.Data.OleDb

Partial Module InterPolation

    ''' <summary>
    ''' Returns nothing. Results go to the module-level ghi, nearestGh, NearestStationGh and
    ''' NStatGhFlag. Callers must first set latitude, longitude, altitude, latrad, lonrad (the
    ''' radian forms used with Sin and Cos below) and the userdir, datadir and outputdir paths.
    ''' </summary>
    Friend Sub GhInterPolGeo()

        Dim LonI, LatI As Single
        ' The WmonrArray, distaArray, latArstati, lonArstati and altArstati set holds every
        ' accepted candidate in indexes 0 to 120. The NameArray, distarray, LatArray, LonArray and
        ' altistati set holds the final stations, at most six after sorting.
        Dim NameArray(120), WmonrArray(120) As String
        ' A value of 0 in SindexArr/NastiDBArr marks a station from the radiation table. A user
        ' station carries its sindexdb number instead, and that number later selects monimpv6.bin
        ' as its data source.
        Dim SindexArr(120), NastiDBArr(120) As Short
        Dim distarray(120), distaArray(120) As Single
        Dim LatArray(120), latArstati(120) As Single
        Dim LonArray(120), lonArstati(120) As Single
        Dim altistati(120), altArstati(120) As Short
        ' Resultarray has six slots (0 to 5), so no more than six stations may reach the monthly
        ' weighting loop. This is why the station count is capped at 6 after sorting.
        Dim ghArray(6) As Single
        Dim Resultarray(5) As Single
        ' RoHorDb(month, station) holds the factor read from station_hhor7.txt, or -999 when the
        ' station has no record there.
        Dim RoHorDb(12, 6) As Single
        Dim Ros(12) As Single
        Dim mlat, mlon As Single
        Dim NearestAlfa, coslonrad As Single
        Dim latutemp, lattemp, longtemp, latinc As Single
        Dim alfarect, theweight As Single
        ' Declared As Object, so the arithmetic that uses W_res is late-bound; this compiles only
        ' because Option Strict is Off.
        Dim W_res As Object
        Dim W_b As Single
        Dim Hor As Short
        Dim nValidGh As Short
        Dim NearestDist As Single
        Dim Lnber As Integer
        Dim arraysize As Short
        Dim radius As Single
        Dim ytest, yutest, xotest2, xutest2 As Short
        Dim inc1, inc2, inc3, inc4, k As Short
        Dim n_index As Short
        Dim idum As Double
        Dim den As Single
        Dim cmonthfilter As Long
        Dim zaa, zs As String
        Dim year As Short
        Dim nom(), nomAvg() As Single
        Dim datarray(,) As Single
        Dim datarray2() As Single
        Dim SortedDistArray(), akminSort() As Single
        Dim sortedNameArray() As String
        Dim sumOfKastform, sumOfWeight, DistRatio As Single
        Dim gcm_ghi_x, gcm_ghi_r, GrsGhX, CorrGh_fromKK, MaxDiff As Single
        Dim Dis1, Dis2, AvgMon As Single
        Dim SQLClaus, FilterRad As String
        Dim FoundRec(), FoundRecSt() As DataRow

        'database connections
        Dim db As OleDbConnection    'database connection to the radiation data
        Dim dbuser As OleDbConnection    'database connection to user
        Dim myRadconn, myRadconnU As String  'connection definitions
        Dim myRadDataSource, myRadDataSourceU As String  'Datasource
        Dim myRadAdapt As OleDbDataAdapter             'Id and name of stations in radiation
        Dim myStatAdapt, myStatAdaptU As OleDbDataAdapter    'Id and name of stations in meta
        ' These are declared As Object, so the later Fill and Select calls are late-bound and rely
        ' on Option Strict Off.
        Dim myRadDataSet, myStations, myStationsU As Object      'data tables in memory
        Dim sRadSQLClause, sCHSQLCLause As String    'Sql clauses

        myRadDataSource = userdir & "dat2010pw.mdb"
        myRadconn = "Provider=Microsoft.Jet.OleDb.4.0;Data Source=" & myRadDataSource & ";Jet OLEDB:Database Password=DB_PASSWORD;"
        NotPossFlag = 0

        'loading database
        Try

            ' When Period_AdaptionR is 0, only records with y2 below 2000 are loaded; otherwise
            ' only records with y2 above 1996 are loaded. The test at 213 compares against these
            ' exact strings, so an edit here must be made there as well.
            If Period_AdaptionR = 0 Then
                sRadSQLClause = "SELECT * FROM radiation WHERE [y2] < 2000 "
            ElseIf Period_Adaption = 1 Then
                sRadSQLClause = "SELECT * FROM radiation WHERE [y2] > 1996 "
            Else
                sRadSQLClause = "SELECT * FROM radiation WHERE [y2] > 1996 "
            End If

2:          db = New System.Data.OleDb.OleDbConnection(myRadconn)   'declare connection
            ' Control returns to this point from 213 with an unfiltered query. Both tables are
            ' then reloaded and the station search starts again at the 200 stage.
            db.Open()

            myRadAdapt = New OleDbDataAdapter(sRadSQLClause, db)    'get the radiation data of the right time periode
            myRadDataSet = New DataTable("data")
            ' The whole result set is held in memory. Every later station lookup, including the
            ' per-month lookups by wmonr, uses DataTable.Select on this table rather than new SQL.
            myRadAdapt.Fill(myRadDataSet)

            sCHSQLCLause = "SELECT * FROM mn70_stations"
            myStatAdapt = New OleDbDataAdapter(sCHSQLCLause, db)
            myStations = New DataTable("stations")
            myStatAdapt.Fill(myStations)
            db.Close()

            myRadDataSourceU = userdir & "stnuser2010.mdb"
            myRadconnU = "Provider=Microsoft.Jet.OleDb.4.0;Data Source=" & myRadDataSourceU  'connection String    Fixed
            dbuser = New System.Data.OleDb.OleDbConnection(myRadconnU)   'declare connection
            dbuser.Open()
            sCHSQLCLause = "SELECT * FROM KS_USER"
            myStatAdaptU = New OleDbDataAdapter(sCHSQLCLause, dbuser)
            myStationsU = New DataTable("user_stations")
            myStatAdaptU.Fill(myStationsU)
            dbuser.Close()

            ' Starts the annual accumulator. Each valid month adds to it before the division by
            ' 12.
            ghi(12) = 0
            ' radius is both the cutoff for accepting a station and the divisor in the distance
            ' weight at 607. Each stage therefore sets it together with its box half-width.
            radius = 200.0
            ' The box spans ±2 degrees of latitude, and its longitude half-width is
            ' 2/cos(latitude), so the box covers similar ground east–west. For example, at
            ' latitude 60 cos is 0.5, xx is 4, and the box spans longitude ±4. Near the poles (cos
            ' ≤ 0.01), or when the width would pass 179, xx is capped at 179. Edges are rounded to
            ' whole degrees and tested with strict inequalities.
            ytest = CType(Fix(Round(latitude - 2, 0)), Short)
            yutest = CType(Fix(Round(latitude + 2, 0)), Short)
            Dim xx As Single
            If Cos(latrad) > 0.01 Then
                xx = CType(Round(2 / Cos(latrad), 0), Single)
                If xx > 179 Then xx = 179
            Else : xx = 179
            End If
            xotest2 = CType(Fix(Round(longitude - xx, 0)), Short)
            xutest2 = CType(Fix(Round(longitude + xx, 0)), Short)
            ' An east edge past 180 wraps to negative and a west edge below -180 to positive. The
            ' west edge is then greater than the east edge, which marks a box crossing the
            ' antimeridian.
            If xutest2 > 180 Then xutest2 = xutest2 - 360
            If xotest2 < -180 Then xotest2 = xotest2 + 360

            ' A west edge greater than the east edge is joined with OR, which keeps both strips on
            ' either side of the antimeridian. The ordinary case needs both bounds with AND.
            ' Example: longitude 178 with xx 4 gives edges 174 and 182→-178, so the filter is lon
            ' > 174 or lon < -178.
            If xotest2 > xutest2 Then
                sCHSQLCLause = "lat > " & ytest & " and lat < " & yutest & " and (lon > " & xotest2 & " or lon < " & xutest2 & ")"
            Else
                sCHSQLCLause = "lat > " & ytest & " and lat < " & yutest & " and lon > " & xotest2 & " and lon < " & xutest2
            End If

            SQLClaus = sCHSQLCLause
            FilterRad = "wmonr DESC"
            ' The filter uses DataTable expression syntax over current rows. Rows are sorted by
            ' wmonr descending, so several records of one station sit next to each other.
            FoundRec = myRadDataSet.Select(SQLClaus, FilterRad, DataViewRowState.CurrentRows)
            'the search radius is widened step by step along the latitude

            If FoundRec.Length <= 1 Then GoTo 4

            If FoundRec.Length > 10 Then GoTo 6

3:          radius = 300.0
            ' Stage 3 repeats the box construction with ±3 degrees and radius 300. More than ten
            ' candidates go to evaluation; otherwise the search keeps widening.
            ytest = CType(Fix(Round(latitude - 3, 0)), Short)
            yutest = CType(Fix(Round(latitude + 3, 0)), Short)
            If Cos(latrad) > 0.01 Then
                xx = CType(Round(3 / Cos(latrad), 0), Single)
                If xx > 179 Then xx = 179
            Else : xx = 179
            End If
            xotest2 = CType(Fix(Round(longitude - xx, 0)), Short)
            xutest2 = CType(Fix(Round(longitude + xx, 0)), Short)
            If xutest2 > 180 Then xutest2 = xutest2 - 360
            If xotest2 < -180 Then xotest2 = xotest2 + 360

            If xotest2 > xutest2 Then
                sCHSQLCLause = "lat > " & ytest & " and lat < " & yutest & " and (lon > " & xotest2 & " or lon < " & xutest2 & ")"
            Else
                sCHSQLCLause = "lat > " & ytest & " and lat < " & yutest & " and lon > " & xotest2 & " and lon < " & xutest2
            End If

            SQLClaus = sCHSQLCLause
            FilterRad = "wmonr DESC"
            FoundRec = myRadDataSet.Select(SQLClaus, FilterRad, DataViewRowState.CurrentRows)

            If FoundRec.Length > 10 Then GoTo 6

4:          radius = 500
            ' Stage 4 uses ±5 degrees and radius 500.
            ytest = CType(Fix(Round(latitude - 5, 0)), Short)
            yutest = CType(Fix(Round(latitude + 5, 0)), Short)
            If Cos(latrad) > 0.01 Then
                xx = CType(Round(5 / Cos(latrad), 0), Single)
                If xx > 179 Then xx = 179
            Else : xx = 179
            End If
            xotest2 = CType(Fix(Round(longitude - xx, 0)), Short)
            xutest2 = CType(Fix(Round(longitude + xx, 0)), Short)
            If xutest2 > 180 Then xutest2 = xutest2 - 360
            If xotest2 < -180 Then xotest2 = xotest2 + 360

            If xotest2 > xutest2 Then
                sCHSQLCLause = "lat > " & ytest & " and lat < " & yutest & " and (lon > " & xotest2 & " or lon < " & xutest2 & ")"
            Else
                sCHSQLCLause = "lat > " & ytest & " and lat < " & yutest & " and lon > " & xotest2 & " and lon < " & xutest2
            End If

            SQLClaus = sCHSQLCLause
            FilterRad = "wmonr DESC"
            FoundRec = myRadDataSet.Select(SQLClaus, FilterRad, DataViewRowState.CurrentRows)

            If FoundRec.Length > 10 Then GoTo 6

5:          radius = 1000
            ' Stage 5 uses ±10 degrees and radius 1000. The latitude half-width and the km radius
            ' grow together, roughly 100 radius units per degree.
            ytest = CType(Fix(Round(latitude - 10, 0)), Short)
            yutest = CType(Fix(Round(latitude + 10, 0)), Short)
            If Cos(latrad) > 0.01 Then
                xx = CType(Round(10 / Cos(latrad), 0), Single)
                If xx > 179 Then xx = 179
            Else : xx = 179
            End If
            xotest2 = CType(Fix(Round(longitude - xx, 0)), Short)
            xutest2 = CType(Fix(Round(longitude + xx, 0)), Short)
            If xutest2 > 180 Then xutest2 = xutest2 - 360
            If xotest2 < -180 Then xotest2 = xotest2 + 360

            If xotest2 > xutest2 Then
                sCHSQLCLause = "lat > " & ytest & " and lat < " & yutest & " and (lon > " & xotest2 & " or lon < " & xutest2 & ")"
            Else
                sCHSQLCLause = "lat > " & ytest & " and lat < " & yutest & " and lon > " & xotest2 & " and lon < " & xutest2
            End If

            SQLClaus = sCHSQLCLause
            FilterRad = "wmonr DESC"
            FoundRec = myRadDataSet.Select(SQLClaus, FilterRad, DataViewRowState.CurrentRows)

            If FoundRec.Length > 10 Then GoTo 6

            ' If the 1000 box still yields ten or fewer rows while a period filter is active, the
            ' filter is dropped: all records are reloaded and the search restarts at 200. On the
            ' second pass sRadSQLClause no longer matches either string, so the flow continues to
            ' the 2000 stage instead of looping again.
            If sRadSQLClause = "SELECT * FROM radiation WHERE [y2] > 1996 " Or sRadSQLClause = "SELECT * FROM radiation WHERE [y2] < 2000 " Then
                sRadSQLClause = "SELECT * FROM radiation"
                GoTo 2
            End If

7:          radius = 2000
            ' Stage 7 uses ±20 degrees and radius 2000. It is the last stage, and its rows go to
            ' evaluation whatever their number.
            ytest = CType(Fix(Round(latitude - 20, 0)), Short)
            yutest = CType(Fix(Round(latitude + 20, 0)), Short)
            If Cos(latrad) > 0.01 Then
                xx = CType(Round(20 / Cos(latrad), 0), Single)
                If xx > 179 Then xx = 179
            Else : xx = 179
            End If
            xotest2 = CType(Fix(Round(longitude - xx, 0)), Short)
            xutest2 = CType(Fix(Round(longitude + xx, 0)), Short)
            If xutest2 > 180 Then xutest2 = xutest2 - 360
            If xotest2 < -180 Then xotest2 = xotest2 + 360

            If xotest2 > xutest2 Then
                sCHSQLCLause = "lat > " & ytest & " and lat < " & yutest & " and (lon > " & xotest2 & " or lon < " & xutest2 & ")"
            Else
                sCHSQLCLause = "lat > " & ytest & " and lat < " & yutest & " and lon > " & xotest2 & " and lon < " & xutest2
            End If

            SQLClaus = sCHSQLCLause
            FilterRad = "wmonr DESC"
            FoundRec = myRadDataSet.Select(SQLClaus, FilterRad, DataViewRowState.CurrentRows)

6:          arraysize = 0     'count of stations
            ' Evaluates every candidate row from the current stage. Lnber starts at -1 and is
            ' raised at the top of each pass. A row whose zero-based column 4 is null is skipped
            ' with Continue Do.
            If FoundRec.Length > 0 Then
                Lnber = -1
                Do Until Lnber = FoundRec.Length - 1
                    Lnber = Lnber + 1
                    If IsDBNull(FoundRec(Lnber)(4)) Then
                        Continue Do
                    End If

                    ' DGTORD converts degrees to radians.
                    LatI = CType(DGTORD * CType(FoundRec(Lnber)("lat"), Single), Single)
                    LonI = CType(DGTORD * CType(FoundRec(Lnber)("lon"), Single), Single)
                    ' The station unit vector is (cos lat·sin lon, cos lat·cos lon, sin lat), and
                    ' the site vector is built the same way from latrad and lonrad. theweight is
                    ' the straight chord between the two points on a unit sphere.
                    mlat = CType(Sin(LonI), Single)
                    mlon = CType(Cos(LonI), Single)
                    NearestAlfa = CType(Sin(lonrad), Single)
                    coslonrad = CType(Cos(lonrad), Single)
                    latutemp = CType(Sin(LatI), Single)
                    lattemp = CType(Cos(LatI), Single)
                    longtemp = CType(Sin(latrad), Single)
                    latinc = CType(Cos(latrad), Single)

                    theweight = CType(Sqrt((lattemp * mlat - latinc * NearestAlfa) ^ 2 + (lattemp * mlon - latinc * coslonrad) ^ 2 + (latutemp - longtemp) ^ 2), Single)

                    ' 2·asin(chord/2) turns the chord into the central angle in radians.
                    ' Multiplying by 6378 below gives km along the surface; for example, 1 degree
                    ' is 0.01745 rad, which is about 111 km.
                    alfarect = CType(2 * Asin(theweight / 2), Single)   'rectangular distanz
                    If alfarect < 0 Then alfarect = -alfarect

                    If alfarect > System.Math.PI / 2 Then alfarect = CType(alfarect - System.Math.PI / 2, Single)

                    ' Anisotropy factor: 1 + 0.3 × latitude difference in degrees (RDTODG =
                    ' 180/π) × (1 + mean sine of both latitudes). For two points near 45°N that
                    ' are 1° apart in latitude: 1 + 0.3 × 1 × (1 + 0.707) ≈ 1.51. North–south
                    ' separation therefore counts more than east–west separation.
                    W_res = 1 + 0.3 * Abs(latrad - LatI) * RDTODG * (1 + (latutemp + longtemp) / 2) 'Anisotropie factor
                    ' The altitude difference counts 0.15 per unit of alt. It is combined with
                    ' ground distance by Pythagoras and then scaled by the anisotropy factor.
                    ' Example: 100 km apart on the same latitude with an alt difference of 1000
                    ' gives sqrt(100² + 150²) ≈ 180.3 and W_res = 1, so W_b is 180.3, inside the
                    ' 200 radius.
                    W_b = CType(W_res * Sqrt((alfarect * 6378) ^ 2 + (0.15 * (FoundRec(Lnber)("alt") - altitude)) ^ 2), Single)     'Distance

                    'distance in a map with anisotropie
                    If W_b < radius Then

                        ' Hor counts months whose gh value is not negative; negative entries are
                        ' treated as missing. It is recomputed only inside the radius, but both
                        ' acceptance tests below also require W_b under the radius, so a count
                        ' left from an earlier row is never used.
                        Hor = 0
                        If FoundRec(Lnber)("gh1") >= 0 Then Hor = Hor + 1
                        If FoundRec(Lnber)("gh2") >= 0 Then Hor = Hor + 1
                        If FoundRec(Lnber)("gh3") >= 0 Then Hor = Hor + 1
                        If FoundRec(Lnber)("gh4") >= 0 Then Hor = Hor + 1
                        If FoundRec(Lnber)("gh5") >= 0 Then Hor = Hor + 1
                        If FoundRec(Lnber)("gh6") >= 0 Then Hor = Hor + 1
                        If FoundRec(Lnber)("gh7") >= 0 Then Hor = Hor + 1
                        If FoundRec(Lnber)("gh8") >= 0 Then Hor = Hor + 1
                        If FoundRec(Lnber)("gh9") >= 0 Then Hor = Hor + 1
                        If FoundRec(Lnber)("gh10") >= 0 Then Hor = Hor + 1
                        If FoundRec(Lnber)("gh11") >= 0 Then Hor = Hor + 1
                        If FoundRec(Lnber)("gh12") >= 0 Then Hor = Hor + 1
                        'check GhDatabase availability

                    End If
                    'jump out check for approproiate distance and that GhDatabase is available
                    If W_b <= 1 And ((Hor > 6 And Abs(latitude) > 65) Or (Hor = 12 And Abs(latitude) <= 65)) Then
                        'close station rule
                        NameArray(0) = CStr(FoundRec(Lnber)("wmonr"))
                        distarray(0) = W_b
                        LatArray(0) = CType(FoundRec(Lnber)("lat"), Single)
                        altistati(0) = CType(FoundRec(Lnber)("alt"), Short)
                        LonArray(0) = CType(FoundRec(Lnber)("lon"), Single)
                        SindexArr(0) = 0
                        NastiDBArr(0) = SindexArr(0)

                        arraysize = 1
                        GoTo 11
                    End If

                    ' Other stations are kept when they lie inside the radius and have more than
                    ' six valid months. Collection stops adding once 121 entries, the array
                    ' capacity, are filled.
                    If (W_b < radius And Hor > 6 And arraysize < 121) Then
                        arraysize = arraysize + 1
                        WmonrArray(arraysize - 1) = CStr(FoundRec(Lnber)("wmonr"))
                        distaArray(arraysize - 1) = W_b
                        latArstati(arraysize - 1) = CType(FoundRec(Lnber)("lat"), Single)
                        altArstati(arraysize - 1) = CType(FoundRec(Lnber)("alt"), Short)
                        lonArstati(arraysize - 1) = CType(FoundRec(Lnber)("lon"), Single)
                        SindexArr(arraysize - 1) = 0
                        ' When NearCH and InOutCH both return True and LaKoX lies between 560 and
                        ' 680, the line y = -97 + 0.387·LaKoX splits the area. Station 67350 gets
                        ' 60 added when LaKoY is up to 60 below the line, and 67240 gets 60 when
                        ' LaKoY is up to 60 above it. Example: LaKoX = 600 puts the line at 135.2,
                        ' so 67350 is penalised for LaKoY between 75.2 and 135.2. Only the ranking
                        ' distance in distaArray changes.
                        If NearCH(longitude, latitude) Then
                            If InOutCH(LaKoX, LaKoY, datadir) Then
                                If LaKoX > 560 And LaKoX < 680 Then
                                    If LaKoY < -97 + 0.387 * LaKoX And LaKoY > -97 + 0.387 * LaKoX - 60 Then
                                        If FoundRec(Lnber)("wmonr") = "67350" Then
                                            distaArray(arraysize - 1) = CType(W_b + 60, Single)
                                        End If
                                    End If
                                End If
                            End If
                        End If
                        If NearCH(longitude, latitude) Then
                            If InOutCH(LaKoX, LaKoY, datadir) Then
                                If LaKoX > 560 And LaKoX < 680 Then
                                    If LaKoY > -97 + 0.387 * LaKoX And LaKoY < -97 + 0.387 * LaKoX + 60 Then
                                        If FoundRec(Lnber)("wmonr") = "67240" Then
                                            distaArray(arraysize - 1) = CType(W_b + 60, Single)
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If

                Loop

            End If

            ' If no station survived, the search widens: 200 or 300 goes to the 500 stage, 500 to
            ' 1000, and 1000 to 2000. These jumps bypass the period-filter reset at 213. At 2000
            ' processing continues with zero stations.
            If arraysize = 0 Then

                Select Case radius
                    Case 200.0 To 300.0
                        GoTo 4
                    Case 500.0
                        GoTo 5
                    Case 1000.0
                        GoTo 7
                End Select

            End If

            ' Reached with one or two stations, since zero was handled above. Only the 200 and 300
            ' stages widen here; larger radii accept so few stations.
            If arraysize < 3 Then

                Select Case radius
                    Case 200.0
                        GoTo 3
                    Case 300.0
                        GoTo 4
                End Select

            End If

            'user stations
            Dim radius2 As Single

            ' User stations are searched with a fixed ±3 degree box and radius2 of 300, whatever
            ' stage the table search reached. They are limited to STypdb = 17 and appended after
            ' the table stations in the same arrays.
            radius2 = 300.0
            ytest = CType(Fix(Round(latitude - 3, 0)), Short)
            yutest = CType(Fix(Round(latitude + 3, 0)), Short)
            If Cos(latrad) > 0.01 Then
                xx = CType(Round(3 / Cos(latrad), 0), Single)
                If xx > 179 Then xx = 179
            Else : xx = 179
            End If
            xotest2 = CType(Fix(Round(longitude - xx, 0)), Short)
            xutest2 = CType(Fix(Round(longitude + xx, 0)), Short)
            If xutest2 > 180 Then xutest2 = xutest2 - 360
            If xotest2 < -180 Then xotest2 = xotest2 + 360

            If xotest2 > xutest2 Then
                sCHSQLCLause = "lat > " & ytest & " and lat < " & yutest & " and (lon > " & xotest2 & " or lon < " & xutest2 & ") and STypdb = 17"
            Else
                sCHSQLCLause = "lat > " & ytest & " and lat < " & yutest & " and lon > " & xotest2 & " and lon < " & xutest2 & " and STypdb = 17"
            End If

            SQLClaus = sCHSQLCLause
            FilterRad = "lat DESC"
            ' Rows are ordered by latitude descending. Unlike table stations, user stations need
            ' no minimum count of valid months.
            FoundRec = myStationsU.Select(SQLClaus, FilterRad, DataViewRowState.CurrentRows)

            If (FoundRec.Length) > 0 Then
                Lnber = -1
                Do Until Lnber = FoundRec.Length - 1
                    Lnber = Lnber + 1
                    If IsDBNull(FoundRec(Lnber)(4)) Then
                        Continue Do
                    Else
                        ' The distance is computed exactly as for table stations, so both kinds
                        ' rank on the same scale.
                        LatI = CType(DGTORD * CType(FoundRec(Lnber)("lat"), Single), Single)
                        LonI = CType(DGTORD * CType(FoundRec(Lnber)("lon"), Single), Single)
                        mlat = CType(Sin(LonI), Single)
                        mlon = CType(Cos(LonI), Single)
                        NearestAlfa = CType(Sin(lonrad), Single)
                        coslonrad = CType(Cos(lonrad), Single)
                        latutemp = CType(Sin(LatI), Single)
                        lattemp = CType(Cos(LatI), Single)
                        longtemp = CType(Sin(latrad), Single)
                        latinc = CType(Cos(latrad), Single)

                        theweight = CType(Sqrt((lattemp * mlat - latinc * NearestAlfa) ^ 2 + (lattemp * mlon - latinc * coslonrad) ^ 2 + (latutemp - longtemp) ^ 2), Single)

                        alfarect = CType(2 * Asin(theweight / 2), Single)   'rectangular distance
                        If alfarect < 0 Then alfarect = -alfarect

                        If alfarect > System.Math.PI / 2 Then alfarect = CType(alfarect - System.Math.PI / 2, Single)

                        W_res = 1 + 0.3 * Abs(latrad - LatI) * RDTODG * (1 + (latutemp + longtemp) / 2) 'Anisotropie factor
                        W_b = CType(W_res * Sqrt((alfarect * 6378) ^ 2 + (0.15 * (FoundRec(Lnber)("alt") - altitude)) ^ 2), Single)     'Distance

                    End If

                    ' A user station within one unit also switches to the single-station path. Its
                    ' sindexdb goes into SindexArr(0), so label 11 reads its months from
                    ' monimpv6.bin.
                    If W_b <= 1 Then
                        NameArray(0) = CStr(FoundRec(Lnber)("sindexdb"))
                        SindexArr(0) = CType(FoundRec(Lnber)("sindexdb"), Short)
                        distarray(0) = W_b
                        LatArray(0) = CType(FoundRec(Lnber)("lat"), Single)
                        altistati(0) = CType(FoundRec(Lnber)("alt"), Short)
                        LonArray(0) = CType(FoundRec(Lnber)("lon"), Single)
                        NastiDBArr(0) = SindexArr(0)
                        arraysize = 1
                        GoTo 11
                    End If
                    If (W_b < radius2 And arraysize < 121) Then
                        arraysize = arraysize + 1
                        WmonrArray(arraysize - 1) = CStr(FoundRec(Lnber)("sindexdb"))
                        SindexArr(arraysize - 1) = CType(FoundRec(Lnber)("sindexdb"), Short)
                        distaArray(arraysize - 1) = W_b
                        latArstati(arraysize - 1) = CType(FoundRec(Lnber)("lat"), Single)
                        altArstati(arraysize - 1) = CType(FoundRec(Lnber)("alt"), Short)
                        lonArstati(arraysize - 1) = CType(FoundRec(Lnber)("lon"), Single)
                    End If


                Loop

            End If

            ' With more than five candidates, Array.Sort(keys, items) orders the names by
            ' distance. Array.IndexOf then finds each name's original slot so its altitude, index,
            ' latitude and longitude follow it. IndexOf returns the first match, so two entries
            ' with one identifier both take the first entry's attributes.
            If arraysize > 5 Then
                ReDim SortedDistArray(arraysize - 1)
                ReDim sortedNameArray(arraysize - 1)
                Array.Copy(distaArray, SortedDistArray, arraysize)
                Array.Copy(WmonrArray, sortedNameArray, arraysize)
                Array.Sort(SortedDistArray, sortedNameArray)
                For inc1 = 0 To arraysize - 1
                    k = Array.IndexOf(WmonrArray, sortedNameArray(inc1))
                    altistati(inc1) = altArstati(k)
                    NastiDBArr(inc1) = SindexArr(k)
                    LatArray(inc1) = latArstati(k)
                    LonArray(inc1) = lonArstati(k)
                Next
                If arraysize > 6 Then arraysize = 6
                ' Only the six nearest distances and names are kept. The other per-station arrays
                ' were reordered for all candidates, but only their first six slots are read
                ' later.
                Array.Copy(SortedDistArray, distarray, arraysize)     'get only the nearest stations
                Array.Copy(sortedNameArray, NameArray, arraysize)
            ElseIf arraysize > 0 Then
                ' One to five stations are copied in collection order without sorting. The nearest
                ' one is found separately at 611.
                Array.Copy(distaArray, distarray, arraysize)
                Array.Copy(WmonrArray, NameArray, arraysize)

                Array.Copy(altArstati, altistati, arraysize)
                Array.Copy(latArstati, LatArray, arraysize)
                Array.Copy(lonArstati, LonArray, arraysize)
                Array.Copy(SindexArr, NastiDBArr, arraysize)
            Else
                ' With no station at all, latitudes of 61 degrees or more go straight to the zonal
                ' fallback. Lower latitudes continue with zero stations, and their months then
                ' depend on satellite values.
                If Abs(latitude) >= 61 Then GoTo 13
            End If

            Try
                n_index = FreeFile()
                ' Each record holds an identifier followed by twelve monthly factors. The whole
                ' file is scanned, and every record whose identifier equals a selected station's
                ' name (converted to Double) fills that station's column. Factors start at -999,
                ' so stations missing from the file keep a non-positive factor and stay unscaled.
                ' A conversion or read error closes the file and is rethrown with its message.
                FileOpen(n_index, datadir & "station_hhor7.txt", OpenMode.Input)

                For inc3 = 0 To arraysize - 1
                    For inc4 = 0 To 11
                        RoHorDb(inc4, inc3) = -999.0
                    Next
                Next

                Do While Not EOF(n_index)
                    Input(n_index, idum)
                    For inc4 = 0 To 11
                        Input(n_index, Ros(inc4))
                    Next

                    For inc3 = 0 To arraysize - 1
                        If idum = CType(NameArray(inc3), Double) Then
                            For inc4 = 0 To 11
                                RoHorDb(inc4, inc3) = Ros(inc4)
                            Next
                        End If
                    Next

                Loop

                FileClose(n_index)

            Catch ex As Exception

                FileClose(n_index)
                Throw New Exception(ex.Message)

            End Try

            ' datarray(month, station) receives user-station monthly values. Table stations leave
            ' their columns unused, because their values come from the radiation table.
            ReDim datarray(12, arraysize)

            For inc1 = 0 To arraysize - 1
                If NastiDBArr(inc1) > 0 Then
                    ' monimpv6.bin is reopened for each user station and read in order until a
                    ' record's identifier equals the station's index. Each record has 123 fields:
                    ' identifier, a string, a year, 12 values kept in nom, 12 skipped, 12 kept in
                    ' nomAvg and 84 skipped. cmonthfilter is reset first because the loop stops as
                    ' soon as it matches.
                    cmonthfilter = 0
                    zaa = ""
                    year = 4000
                    zs = outputdir & "monimpv6.bin"
                    ReDim nom(12)
                    ReDim nomAvg(12)
                    Try
                        n_index = FreeFile()
                        FileOpen(n_index, zs, OpenMode.Input)

                        Do While Not EOF(n_index) And cmonthfilter <> NastiDBArr(inc1)
                            Input(n_index, cmonthfilter)
                            Input(n_index, zaa)
                            Input(n_index, year)
                            For inc2 = 0 To 11
                                Input(n_index, nom(inc2))
                            Next
                            For inc2 = 0 To 11
                                Input(n_index, den)
                            Next
                            For inc2 = 0 To 11
                                Input(n_index, nomAvg(inc2))
                            Next
                            For inc2 = 0 To 83
                                Input(n_index, den)
                            Next
                        Loop
                        FileClose(n_index)

                    Catch ex As Exception

                        FileClose(n_index)

                    End Try
                    If cmonthfilter = NastiDBArr(inc1) Then
                        For inc2 = 0 To 11
                            datarray(inc2, inc1) = nom(inc2)
                        Next
                    Else
                        For inc2 = 0 To 11
                            datarray(inc2, inc1) = -999.0
                        Next
                    End If
                End If
            Next

            'calculation of GH

            For inc2 = 0 To 11
                sumOfKastform = 0.0
                For inc3 = 0 To arraysize - 1
                    Resultarray(inc3) = -999.0
                    ' ghArray gets GetGhex for this month at the station's own position. It is the
                    ' divisor that turns a station value into a ratio, so stations at different
                    ' places can be averaged.
                    ghArray(inc3) = CType(GetGhex(inc2, LatArray(inc3), LonArray(inc3)), Single)
                    If NastiDBArr(inc3) = 0 Then
                        SQLClaus = "wmonr = " & NameArray(inc3)
                        FilterRad = "wmonr DESC"
                        FoundRecSt = myRadDataSet.Select(SQLClaus, FilterRad, DataViewRowState.CurrentRows)
                        If FoundRecSt.Length > 0 Then
                            ' Takes the first matching row's gh column for this month (gh1 to
                            ' gh12). A positive factor from station_hhor7.txt multiplies the value
                            ' before the division.
                            Resultarray(inc3) = CType(FoundRecSt(0)("gh" & (inc2 + 1)), Single)  'value for the month
                            If Resultarray(inc3) > 0 Then
                                If RoHorDb(inc2, inc3) > 0 Then Resultarray(inc3) = RoHorDb(inc2, inc3) * Resultarray(inc3)
                                If ghArray(inc3) > 2 Then
                                    Resultarray(inc3) = Resultarray(inc3) / ghArray(inc3)
                                Else
                                    Resultarray(inc3) = 0
                                End If
                            Else
                                ' A negative measurement counts as a real 0 when GetGhex at the
                                ' station is 2 or less. Otherwise it becomes -999 and is excluded
                                ' from the weighting.
                                If ghArray(inc3) <= 2 Then
                                    Resultarray(inc3) = 0
                                Else
                                    Resultarray(inc3) = -999
                                End If
                            End If


                        Else
                            Resultarray(inc3) = -999
                        End If

                    Else
                        ' For user stations the monimpv6.bin value is used. The ratio becomes 0
                        ' when GetGhex is 1 or less, a lower threshold than the 2 used for table
                        ' stations.
                        Resultarray(inc3) = datarray(inc2, inc3)
                        If RoHorDb(inc2, inc3) > 0 Then Resultarray(inc3) = RoHorDb(inc2, inc3) * Resultarray(inc3)
                        If ghArray(inc3) > 1 Then
                            Resultarray(inc3) = Resultarray(inc3) / ghArray(inc3)
                        Else
                            Resultarray(inc3) = 0
                        End If
                    End If
                    ' The weight is (1 − r)²/r² with r = distance/radius, using the radius of the
                    ' stage reached, also for user stations. For example, distance 50 at radius
                    ' 200 gives r = 0.25 and weight 9, while distance 100 gives weight 1. Zero
                    ' distance, distances at or beyond the radius, and missing ratios (−100 or
                    ' below) get no weight.
                    DistRatio = distarray(inc3) / radius
                    If Resultarray(inc3) > -100 And DistRatio > 0 And DistRatio < 1 Then sumOfKastform = sumOfKastform + (1 - DistRatio) ^ 2 / DistRatio ^ 2
                Next inc3

                ' With one to five stations, the names are sorted by distance into
                ' NearestStationGh and NearestDist is the smallest distance. Six stations are
                ' already sorted, so the first is nearest. With none, NearestDist is set to 10000,
                ' which pushes the blending below toward satellite values.
                If arraysize < 6 And arraysize > 0 Then
                    ReDim akminSort(arraysize - 1)
                    Array.Copy(NameArray, NearestStationGh, arraysize)
                    Array.Copy(distarray, akminSort, arraysize)
                    Array.Sort(akminSort, NearestStationGh)
                    NearestDist = akminSort(0)
                Else
                    If arraysize > 0 Then
                        NearestDist = distarray(0)
                        For inc1 = 0 To 5
                            NearestStationGh(inc1) = NameArray(inc1)
                        Next inc1

                    Else
                        NearestDist = 10000
                        NearestStationGh(0) = ""
                        NearestStationGh(1) = ""
                        NearestStationGh(2) = ""
                    End If

                End If
                ' nearestGh receives the same value in every month, because the station set does
                ' not change between months.
                nearestGh = NearestDist

                If arraysize > 0 Then
                    sumOfWeight = 0
                    For inc1 = 0 To arraysize - 1
                        DistRatio = distarray(inc1) / radius
                        If Resultarray(inc1) > -100 And DistRatio > 0 And DistRatio < 1 Then sumOfWeight = sumOfWeight + Resultarray(inc1) * ((1 - DistRatio) ^ 2 / DistRatio ^ 2)
                    Next
                    ' If the first station is within one unit and valid, its ratio times its own
                    ' GetGhex restores its measured, factor-scaled value. Otherwise the weighted
                    ' mean ratio is applied to GetGhex at the site. Example: ratios 0.5 with
                    ' weight 9 and 0.6 with weight 1 give (4.5 + 0.6)/10 = 0.51 times the site's
                    ' GetGhex.
                    If distarray(0) < 1 And Resultarray(0) > -100 Then
                        gcm_ghi_x = CType(Resultarray(0) * ghArray(0), Single)
                    Else
                        If sumOfKastform > 0 Then
                            gcm_ghi_x = CType((sumOfWeight / sumOfKastform) * GetGhex(inc2, latitude, longitude), Single)
                        Else
                            gcm_ghi_x = -999.0
                        End If
                    End If
                Else
                    gcm_ghi_x = -999.0
                    ghi(inc2) = -999.0
                End If

                ' Inside latitude 27–63 and longitude −19–30, the station estimate is trusted only
                ' up to 10 and fully replaced beyond 50. Elsewhere the limits are 30 and 200. In
                ' the first box, AvgMon is recomputed only in months 0 and 6, and other months
                ' reuse the last value.
                If latitude > 27 And latitude < 63 And longitude > -19 And longitude < 30 Then
                    Dis1 = 10
                    Dis2 = 50
                    If inc2 = 0 Or inc2 = 6 Then
                        AvgMon = Abs(altitude - get_mean_2km_altitude(latitude, longitude, inc2))
                    End If
                Else
                    Dis1 = 30
                    Dis2 = 200
                    AvgMon = Abs(altitude - AltitudeX_mr(latitude, longitude))
                End If

                ' Satellite values are used when the nearest station is beyond Dis1 or no station
                ' estimate exists, and only below 62 degrees latitude. Inside the box, a positive
                ' GhInt_Sat_hr value is preferred over GhInt_Sat.
                If (NearestDist > Dis1 Or gcm_ghi_x < -99) And Abs(latitude) < 62 Then

                    If latitude > 27 And latitude < 63 And longitude > -19 And longitude < 30 Then
                        CorrGh_fromKK = GhInt_Sat_hr(inc2)
                        If CorrGh_fromKK > 0 Then
                            GrsGhX = CorrGh_fromKK
                        Else
                            GrsGhX = GhInt_Sat(inc2)
                        End If
                    Else
                        GrsGhX = GhInt_Sat(inc2)
                    End If
                    ' Beyond Dis2 the satellite value replaces the station estimate, unless it is
                    ' negative.
                    If NearestDist > Dis2 Then
                        If GrsGhX >= 0 Then
                            ghi(inc2) = GrsGhX
                        Else
                            ghi(inc2) = CType(Round(gcm_ghi_x, 1), Single)
                        End If
                    Else
                        If GrsGhX >= 0 Then
                            gcm_ghi_r = CType(Round(gcm_ghi_x, 1), Single)
                            If gcm_ghi_r >= 0 And GrsGhX >= 0 Then
                                ' The satellite share grows linearly from Dis1 to Dis2. Example:
                                ' Dis1 = 10, Dis2 = 50 and a nearest distance of 30 give a 50/50
                                ' mix of station and satellite values.
                                MaxDiff = gcm_ghi_r * (1 - (NearestDist - Dis1) / (Dis2 - Dis1)) + GrsGhX * ((NearestDist - Dis1) / (Dis2 - Dis1))
                                NotPossFlag = 0
                                ' A large altitude offset shifts the result back toward the
                                ' station estimate. Below 200 the blend stands; between 200 and
                                ' 600 it mixes linearly; from 600 up only the station estimate is
                                ' used. Example: AvgMon = 400 gives half blend and half station
                                ' estimate.
                                If AvgMon < 200 Then
                                    ghi(inc2) = MaxDiff
                                Else
                                    If AvgMon < 600 Then
                                        ghi(inc2) = MaxDiff * (1 - (AvgMon - 200) / 400) + gcm_ghi_r * ((AvgMon - 200) / 400)
                                    Else
                                        ghi(inc2) = gcm_ghi_r
                                    End If

                                End If
                            Else
                                ' Reached when the station estimate is negative. A non-negative
                                ' satellite value is then used alone.
                                If gcm_ghi_r >= 0 Then
                                    ghi(inc2) = gcm_ghi_r
                                    NotPossFlag = 0
                                Else
                                    If GrsGhX >= 0 Then
                                        ghi(inc2) = GrsGhX
                                        NotPossFlag = 0
                                    Else
                                        ghi(inc2) = -999.0
                                        ghi(12) = -11988
                                    End If
                                End If
                            End If


                        Else
                            ghi(inc2) = CType(Round(gcm_ghi_x, 1), Single)
                            NotPossFlag = 0
                        End If
                    End If

                Else
                    ghi(inc2) = CType(Round(gcm_ghi_x, 1), Single)
                End If

                ' Only months above −99 enter the annual sum, while the division below is always
                ' by 12.
                If ghi(inc2) > -99 Then
                    ghi(12) = ghi(12) + ghi(inc2)
                End If

            Next inc2


            ghi(12) = CType(ghi(12) / 12, Single)
            ' The flag normally holds the station count. When the nearest station lies beyond Dis2
            ' below 62 degrees latitude, it ends at 90, because the inner line repeats the same
            ' distance test and overwrites 98 − arraysize.
            NStatGhFlag = arraysize

            If NearestDist > Dis2 And Abs(latitude) < 62 Then
                NStatGhFlag = 98 - arraysize
                If NearestDist > Dis2 Then NStatGhFlag = 90
            End If

            ' If March and September (indexes 2 and 8) are both negative at 61 degrees latitude or
            ' more, all results are discarded and the zonal fallback is used.
            If ghi(2) < 0 And ghi(8) < 0 And Abs(latitude) >= 61 Then GoTo 13

            ' Returning here skips the NotPossFlag test after the Try block. That test is
            ' therefore reached only from the single-station path at label 11.
            Exit Sub

11:

            ' Label 11 handles one very close station. The factor file is read as at 480, but only
            ' column 0 of RoHorDb is filled, since arraysize is 1.
            Try

                n_index = FreeFile()
                FileOpen(n_index, datadir & "station_hhor7.txt", OpenMode.Input)

                For inc3 = 0 To arraysize - 1
                    For inc4 = 0 To 11
                        RoHorDb(inc4, inc3) = -999.0
                    Next
                Next

                Do While Not EOF(n_index)
                    Input(n_index, idum)
                    For inc4 = 0 To 11
                        Input(n_index, Ros(inc4))
                    Next

                    For inc3 = 0 To arraysize - 1
                        If idum = CType(NameArray(inc3), Double) Then
                            For inc4 = 0 To 11
                                RoHorDb(inc4, inc3) = Ros(inc4)
                            Next
                        End If
                    Next

                Loop

                FileClose(n_index)

            Catch ex As Exception
                FileClose(n_index)
                Throw New Exception(ex.Message)

            End Try

            nearestGh = distarray(0)
            NearestStationGh(0) = NameArray(0)


            'monimpv6.bin einlesen
            ReDim datarray2(12)
            ' This path is entered before the per-station loop at 517 ever runs, so cmonthfilter
            ' still holds its initial 0 when the scan of monimpv6.bin starts.
            If NastiDBArr(0) > 0 Then
                zaa = ""
                zs = outputdir & "monimpv6.bin"
                ReDim nom(12)
                ReDim nomAvg(12)
                Try
                    n_index = FreeFile()
                    FileOpen(n_index, zs, OpenMode.Input)

                    year = 4000
                    Do While Not EOF(n_index) And cmonthfilter <> NastiDBArr(0)
                        Input(n_index, cmonthfilter)
                        Input(n_index, zaa)
                        Input(n_index, year)
                        For inc2 = 0 To 11
                            Input(n_index, nom(inc2))
                        Next
                        For inc2 = 0 To 11
                            Input(n_index, den)
                        Next
                        For inc2 = 0 To 11
                            Input(n_index, nomAvg(inc2))
                        Next
                        For inc2 = 0 To 83
                            Input(n_index, den)
                        Next

                    Loop
                    FileClose(n_index)

                Catch ex As Exception

                    FileClose(n_index)

                End Try
                If cmonthfilter = NastiDBArr(0) Then
                    For inc2 = 0 To 11
                        datarray2(inc2) = nom(inc2)
                    Next
                Else
                    For inc2 = 0 To 11
                        datarray2(inc2) = -999.0
                    Next
                End If
            End If

            'calculation of GH
            For inc2 = 0 To 11
                ' For a table station, the first row with this wmonr supplies the month's value. A
                ' negative value becomes 0 when GetGhex at the station is exactly 0, and a
                ' positive factor from station_hhor7.txt then scales it.
                If NastiDBArr(0) = 0 Then
                    SQLClaus = "wmonr = " & NameArray(0)
                    FilterRad = "wmonr DESC"
                    FoundRecSt = myRadDataSet.Select(SQLClaus, FilterRad, DataViewRowState.CurrentRows)

                    If FoundRecSt.Length > 0 Then
                        gcm_ghi_x = CType(FoundRecSt(0)("gh" & (inc2 + 1)), Single)     'gho at point with radiation
                        If gcm_ghi_x < 0 Then
                            ghArray(0) = CType(GetGhex(inc2, LatArray(0), LonArray(0)), Single)
                            If ghArray(0) = 0 Then gcm_ghi_x = 0
                        End If
                        If RoHorDb(inc2, 0) > 0 Then gcm_ghi_x = RoHorDb(inc2, 0) * gcm_ghi_x
                        ' If the first row still leaves a negative value, a second row of the same
                        ' station is tried with the same rules. This is possible because the table
                        ' can hold several records per wmonr.
                        If gcm_ghi_x < 0 And FoundRecSt.Length > 1 Then

                            gcm_ghi_x = CType(FoundRecSt(1)("gh" & (inc2 + 1)), Single)     'gho at point with radiation
                            If gcm_ghi_x < 0 Then
                                ghArray(0) = CType(GetGhex(inc2, LatArray(0), LonArray(0)), Single)
                                If ghArray(0) = 0 Then gcm_ghi_x = 0
                            End If
                            If RoHorDb(inc2, 0) > 0 Then gcm_ghi_x = RoHorDb(inc2, 0) * gcm_ghi_x
                        End If
                    Else
                        gcm_ghi_x = -999.0
                    End If

                Else
                    gcm_ghi_x = datarray2(inc2)
                End If

                ' The value is rounded to one decimal. nValidGh counts the months that enter the
                ' annual sum, and if no month counts, the mean becomes −999.
                ghi(inc2) = CType(Round(gcm_ghi_x, 1), Single)
                If ghi(inc2) > -99 Then
                    ghi(12) = ghi(12) + ghi(inc2)
                    nValidGh = nValidGh + 1
                End If

            Next inc2

            ghi(12) = CType(ghi(12) / 12, Single)
            If nValidGh = 0 Then ghi(12) = -999.0
            ' A flag of 99 marks a result taken from a single station without interpolation.
            NStatGhFlag = 99


        Catch ex As Exception

            ' Any error closes both connections if they exist, sets all 13 results to −999 and the
            ' flag to 0, and then throws a new exception that carries only the original message.
            Dim message2 As String = ex.Message
            If db IsNot Nothing Then db.Close()
            If dbuser IsNot Nothing Then dbuser.Close()
            For inc2 = 0 To 12
                ghi(inc2) = -999.0
            Next inc2
            NStatGhFlag = 0
            Throw New Exception(message2)

        End Try


        ' Boolean-to-Short conversion gives −1 for True, so the Or is non-zero when the annual
        ' mean is exactly −999. In that case ZonalMean_GH supplies the values, and the flag takes
        ' the station count of this path.
        If (NotPossFlag Or CType(ghi(12) = -999, Short)) Then
            Call ZonalMean_GH()
            NStatGhFlag = arraysize
        End If
        Exit Sub

13:     For inc2 = 0 To 12
            ' All results are set to −999 and the nearest distance to 20000 before ZonalMean_GH is
            ' called, so anything it does not set stays marked as missing. NStatGhFlag 0 marks
            ' that no station was used.
            ghi(inc2) = -999.0
        Next
        nearestGh = 20000
        NearestStationGh(0) = 0
        Call ZonalMean_GH()
        NStatGhFlag = 0

    End Sub

End Module
