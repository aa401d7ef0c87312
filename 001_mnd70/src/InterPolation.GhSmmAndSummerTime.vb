' Builds the site's station-derived row rdyG from the gh_smm table and shifts hourly series back
' by one hour over a seasonal day range. gh_smm_interpolate searches a latitude/longitude window
' around the site for stations, widening it up to three times. It then either copies a station
' within 5 of the site outright or blends up to six nearest stations by normalized distance
' weights. It reports the nearest distance and station number in nearestdist_gh and nearestwmo_gh.
' set_summertime_begin_end sets the day range ts1/ts2 that correct_summertime reads when it shifts
' the selected arrays.
Imports System.Math
Imports System.Data.OleDb

Partial Module InterPolation

    ''' <summary>
    ''' Writes shared state rdyG, nearestdist_gh and nearestwmo_gh, and resets nearestdist_tt; it
    ''' reads latitude, longitude, latrad, lonrad and altitude, which must already be set.
    ''' </summary>
    Sub gh_smm_interpolate()

        Dim d As Single
        Dim i As Single
        Dim j As Single
        Dim k As Single
        Dim l As Single
        Dim m As Single
        Dim am As Single
        Dim da As Single
        Dim dis As Single
        Dim t As Single
        Dim ti As Single
        Dim xq As Single
        Dim xs As Single
        Dim cons As Short
        Dim ta As Short
        Dim cnt As Short
        Dim p As Single
        Dim wgt As Single
        ' No separator is added between userdir and the file name, so userdir has to end with one.
        Dim fn As String = userdir & "distributions.mdb"
        Dim conn As String = "Provider=Microsoft.Jet.OleDb.4.0;Data Source=" & fn
        Dim cnth As OleDbConnection
        Dim cmdh As OleDbDataAdapter
        Dim dsh As Object
        Dim strqueryh As String
        Dim strquery As String
        Dim selmin As String
        Dim sorting As String
        Dim dist As Single

        Dim rows() As DataRow
        Dim distmax As Single
        Dim summe As Single
        Dim dg() As Single
        Dim wmonos() As String
        Dim distvec() As Single
        ' Candidate buffers for one search pass; the cnt < 1000 guard keeps index cnt - 1 within 0
        ' to 999.
        Dim xap(999) As Single
        Dim xapw(999) As String
        ' Up to six stations, with columns laid out like rdyG: 0 station number, 1 lon, 2 lat, 3
        ' alt, and 4 to 127 taken from table columns 7 to 130.
        Dim gh(6, 127) As Single
        Dim distweight As Single

        ' The chosen stations, nearest first after sorting; element 0 is what gets reported at
        ' nextfile.
        Dim wmono(6) As String
        Dim distw(6) As Single


        Try
            cnth = New OleDbConnection(conn)
            cnth.Open()

            strqueryh = "SELECT * FROM gh_smm"
            cmdh = New OleDbDataAdapter(strqueryh, cnth)
            dsh = New DataTable("stations")
            ' The whole table is loaded once and the connection closed; every later filter runs in
            ' memory through DataTable.Select.
            cmdh.Fill(dsh)
            cnth.Close()

            nearestdist_tt = 100000.0

            Dim latsu As Short
            Dim latso As Short

            ' First pass: 400 of distance, latitude ±5 degrees, and a longitude half width of 10 /
            ' cos(latitude), so the window covers a similar east-west ground span, e.g. at
            ' latitude 60 cos is 0.5 and l is 20.
            distmax = 400.0
            latsu = Fix(Math.Round(latitude - 5, 0))
            latso = Fix(Math.Round(latitude + 5, 0))
            'symmetric
            If Cos(latrad) > 0.01 Then
                l = Round(10.0 / Cos(latrad), 0)
                If l > 179.0 Then l = 179.0
            Else
                l = 179.0
            End If


            Do
                ' Window edges wrap across ±180: at longitude 175 with l = 10, cons is 165 and ta
                ' is 185 - 360 = -175, so cons > ta and the OR filter below is used.
                cons = Fix(Math.Round(longitude - l, 0))
                ta = Fix(Math.Round(longitude + l, 0))
                If ta > 180 Then ta = ta - 360
                If cons < -180 Then cons = cons + 360


                If cons > ta Then
                    strquery = "lat > " & latsu & " and lat < " & latso & " and (lon > " & _
                    cons & " or lon < " & ta & ")"
                Else
                    strquery = "lat > " & latsu & " and lat < " & latso & " and lon > " & _
                    cons & " and lon < " & ta
                End If

                selmin = strquery
                sorting = "wmonr DESC"
                ' Sorting by descending station number decides which station wins when several lie
                ' within 5, because the first one hit ends the search.
                rows = dsh.Select(selmin, sorting, DataViewRowState.CurrentRows)
                cnt = 0

                If rows.Length > 0 Then
                    For ii As Int16 = 0 To rows.Length - 1
                        ' Rows with a null in column 4 are skipped without a distance.
                        If Not IsDBNull(rows(ii).Item(4)) Then

                            xq = DGTORD * CSng(rows(ii)("lat"))
                            xs = DGTORD * CSng(rows(ii)("lon"))
                            da = Sin(xs)
                            d = Cos(xs)
                            dis = Sin(lonrad)
                            i = Cos(lonrad)
                            t = Sin(xq)
                            j = Cos(xq)
                            ti = Sin(latrad)
                            k = Cos(latrad)
                            ' Chord length between the two points as unit vectors on a sphere; the
                            ' next line turns it into the central angle.
                            m = Sqrt((j * da - k * dis) ^ 2 + (j * d - k * i) ^ 2 + (t - ti) ^ 2)
                            am = 2 * Asin(m / 2)
                            If am < 0 Then am = -am
                            ' Radius 6378 times the angle gives the surface distance, and the
                            ' altitude difference, scaled by 0.1, is added in quadrature: with no
                            ' horizontal offset, an altitude difference of 1000 gives dist 100.
                            dist = Sqrt((6378 * am) ^ 2 + (0.1 * (rows(ii)("alt") - altitude)) ^ 2)
                        Else
                            Continue For
                        End If

                        ' Close enough to use this station directly: rdyG is filled from it,
                        ' interpolation is skipped, and distw(0) keeps this distance for the
                        ' report.
                        If dist <= 5 Then
                            wmono(0) = rows(ii)("wmonr")
                            distw(0) = dist

                            rdyG(0) = rows(ii)("wmonr")
                            rdyG(1) = rows(ii)("lon")
                            rdyG(2) = rows(ii)("lat")
                            rdyG(3) = rows(ii)("alt")

                            For r1 As Int16 = 4 To 127
                                rdyG(r1) = rows(ii).Item(r1 + 3)
                            Next
                            cnt = 1
                            ' The jump leaves the Try block and goes straight to the reporting
                            ' lines.
                            GoTo nextfile

                        ElseIf dist < distmax And cnt < 1000 Then
                            cnt += 1

                            ' Only stations inside the current distmax are kept, at most 1000 per
                            ' pass.
                            xapw(cnt - 1) = rows(ii).Item("wmonr")
                            xap(cnt - 1) = dist

                        End If
                    Next
                End If

                If cnt > 1 Then
                    ReDim distvec(cnt - 1)
                    ReDim wmonos(cnt - 1)
                    Array.Copy(xap, distvec, cnt)
                    Array.Copy(xapw, wmonos, cnt)

                    ' Sorting with keys keeps each station number paired with its distance; only
                    ' the six nearest are then kept.
                    Array.Sort(distvec, wmonos)
                    If cnt > 6 Then cnt = 6
                    Array.Copy(distvec, distw, cnt)
                    Array.Copy(wmonos, wmono, cnt)
                    Exit Do
                ElseIf cnt > 0 Then
                    ' A single candidate needs no sort.
                    Array.Copy(xap, distw, cnt)
                    Array.Copy(xapw, wmono, cnt)
                    Exit Do
                Else
                    'try again
                End If


                'once more try with larger distances and later with more stations 
                If distmax < 1000.0 Then
                    distmax = 1000.0
                    latsu = Fix(Math.Round(latitude - 10, 0))
                    latso = Fix(Math.Round(latitude + 10, 0))
                    If Cos(latrad) > 0.01 Then
                        l = Round(10.0 / Cos(latrad), 0)
                        If l > 179.0 Then l = 179.0
                    Else
                        l = 179.0
                    End If

                ElseIf distmax < 2000.0 Then
                    distmax = 2000.0
                    latsu = Fix(Math.Round(latitude - 20, 0))
                    latso = Fix(Math.Round(latitude + 20, 0))
                    If Cos(latrad) > 0.01 Then
                        l = Round(20.0 / Cos(latrad), 0)
                        If l > 179.0 Then l = 179.0
                    Else
                        l = 179.0
                    End If
                Else
                    If distmax >= 6000.0 Then Throw New System.InvalidOperationException("No station found within the search distance.")
                    distmax = 6000.0
                    latsu = Fix(Math.Round(latitude - 60, 0))
                    latso = Fix(Math.Round(latitude + 60, 0))
                    If Cos(latrad) > 0.01 Then
                        l = Round(40.0 / Cos(latrad), 0)
                        If l > 179.0 Then l = 179.0
                    Else
                        l = 179.0
                    End If
                End If


            Loop

            ' Each chosen station's full row is read again by number; if the number occurs more
            ' than once, the first row is used.
            For i = 0 To cnt - 1

                strquery = "wmonr = " & wmono(i)
                selmin = strquery
                sorting = "wmonr DESC"
                rows = dsh.Select(selmin, sorting, DataViewRowState.CurrentRows)

                If rows.Length > 0 Then

                    gh(i, 0) = rows(0)("wmonr")

                    gh(i, 1) = rows(0)("lon")
                    gh(i, 2) = rows(0)("lat")
                    gh(i, 3) = rows(0)("alt")

                    For r1 As Int16 = 4 To 127
                        gh(i, r1) = rows(0).Item(r1 + 3)
                    Next
                End If

            Next

            ' dg(p) will hold, for each column, the sum of the weights of the stations that have a
            ' value there.
            ReDim dg(127)
            For p = 0 To 127
                dg(p) = 0.0
            Next

            For i = 0 To cnt - 1
                ' wgt is distance over the final distmax, e.g. 100 / 400 = 0.25 gives the weight
                ' 0.75² / 0.25² = 9, and 200 / 400 gives 1.
                wgt = distw(i) / distmax
                For p = 4 To 127
                    ' Values of -999 or below count as missing and add no weight.
                    If gh(i, p) > -999.0 Then
                        dg(p) += ((1 - wgt) ^ 2 / wgt ^ 2)
                    End If
                Next
            Next
            For p = 4 To 127
                summe = 0.0
                For i = 0 To cnt - 1
                    wgt = distw(i) / distmax
                    ' Stations reach this step only at distances above 5 and below distmax, so wgt
                    ' lies strictly between 0 and 1 and the raw weight is finite. With the weights
                    ' 9 and 1 and values 10 and 20, the result is (90 + 20) / 10 = 11.
                    distweight = ((1 - wgt) ^ 2 / wgt ^ 2) / dg(p)
                    If gh(i, p) > -999.0 Then
                        summe += (gh(i, p)) * distweight
                    End If
                Next
                ' A column missing at every station leaves summe, and so rdyG(p), at 0; rdyG(0) to
                ' rdyG(3) are not written on this path.
                rdyG(p) = summe
            Next

        Catch ex As Exception
            ' Without a usable station the distance sends ReadStatistics to its secondary source.
            distw(0) = 100000.0
        End Try


nextfile:

        ' Reached after a direct copy, after interpolation, or after the Catch.
        nearestdist_gh = distw(0)
        nearestwmo_gh = wmono(0)

    End Sub

    ''' <summary>
    ''' Each flag selects which arrays are shifted; chkdh moves both dh and Bm.
    ''' </summary>
    Sub correct_summertime(ByVal chkgh As Boolean, ByVal chkdh As Boolean, _
                          ByVal chkta As Boolean, ByVal chktd As Boolean, _
                          ByVal chkff As Boolean, ByVal chkrr As Boolean, ByVal chkpp As Boolean, ByVal chkld As Boolean)
        'move values in all fields that have values from the summertime-affected period backwards by an hour

        Dim i As Short

        ' North of the equator the period lies within one year, so days ts1 to ts2 - 1 are shifted
        ' in a single run.
        If latitude > 0.0 Then
            'year not split
            For dofy = ts1 To ts2 - 1
                ' Ascending hours let each hour read its successor before that successor is
                ' overwritten.
                For hi = 0 To 22
                    If chkgh = True Then
                        Gh(dofy, hi) = Gh(dofy, hi + 1)
                    End If
                    If chkdh = True Then
                        dh(dofy, hi) = dh(dofy, hi + 1)
                    End If
                    If chkdh = True Then
                        Bm(dofy, hi) = Bm(dofy, hi + 1)
                    End If
                    If chkta = True Then
                        ta(dofy, hi) = ta(dofy, hi + 1)
                    End If
                    If chktd = True Then
                        td(dofy, hi) = td(dofy, hi + 1)
                    End If
                    If chkrr = True Then
                        ppt(dofy, hi) = ppt(dofy, hi + 1)
                    End If
                    If chkff = True Then
                        ff(dofy, hi) = ff(dofy, hi + 1)
                    End If
                    If chkpp = True Then
                        prs(dofy, hi) = prs(dofy, hi + 1)
                    End If
                    If chkld = True Then
                        ird(dofy, hi) = ird(dofy, hi + 1)
                    End If
                Next hi
                ' After Next hi the loop variable is 23, so the last hour takes the next day's
                ' hour 0; that day is shifted later in the ascending day loop, so its value is
                ' still unshifted here. Day ts2 - 1 pulls from day ts2, which is left as it is.
                If chkgh = True Then
                    Gh(dofy, hi) = Gh(dofy + 1, 0)
                End If
                If chkdh = True Then
                    dh(dofy, hi) = dh(dofy + 1, 0)
                End If
                If chkdh = True Then
                    Bm(dofy, hi) = Bm(dofy + 1, 0)
                End If
                If chkta = True Then
                    ta(dofy, hi) = ta(dofy + 1, 0)
                End If
                If chktd = True Then
                    td(dofy, hi) = td(dofy + 1, 0)
                End If
                If chkrr = True Then
                    ppt(dofy, hi) = ppt(dofy + 1, 0)
                End If
                If chkff = True Then
                    ff(dofy, hi) = ff(dofy + 1, 0)
                End If
                If chkpp = True Then
                    prs(dofy, hi) = prs(dofy + 1, 0)
                End If
                If chkld = True Then
                    ird(dofy, hi) = ird(dofy + 1, 0)
                End If
            Next dofy
        Else

            ' South of the equator the period crosses the year end, so it is shifted in two runs:
            ' from day 182 + ts1 to day 364, then from day 0. Both ts1 and ts2 are read on this side.
            For dofy = 182 + ts1 To 364
                ' With ts1 = 86 this run covers days 268 to 364.
                For hi = 0 To 22
                    If chkgh = True Then
                        Gh(dofy, hi) = Gh(dofy, hi + 1)
                    End If
                    If chkdh = True Then
                        dh(dofy, hi) = dh(dofy, hi + 1)
                    End If
                    If chkdh = True Then
                        Bm(dofy, hi) = Bm(dofy, hi + 1)
                    End If
                    If chkta = True Then
                        ta(dofy, hi) = ta(dofy, hi + 1)
                    End If
                    If chktd = True Then
                        td(dofy, hi) = td(dofy, hi + 1)
                    End If
                    If chkrr = True Then
                        ppt(dofy, hi) = ppt(dofy, hi + 1)
                    End If
                    If chkff = True Then
                        ff(dofy, hi) = ff(dofy, hi + 1)
                    End If
                    If chkpp = True Then
                        prs(dofy, hi) = prs(dofy, hi + 1)
                    End If
                    If chkld = True Then
                        ird(dofy, hi) = ird(dofy, hi + 1)
                    End If
                Next hi
                ' At day 364 this reads day 365, so the arrays must reach index 365.
                If chkgh = True Then
                    Gh(dofy, hi) = Gh(dofy + 1, 0)
                End If
                If chkdh = True Then
                    dh(dofy, hi) = dh(dofy + 1, 0)
                End If
                If chkdh = True Then
                    Bm(dofy, hi) = Bm(dofy + 1, 0)
                End If
                If chkta = True Then
                    ta(dofy, hi) = ta(dofy + 1, 0)
                End If
                If chktd = True Then
                    td(dofy, hi) = td(dofy + 1, 0)
                End If
                If chkrr = True Then
                    ppt(dofy, hi) = ppt(dofy + 1, 0)
                End If
                If chkff = True Then
                    ff(dofy, hi) = ff(dofy + 1, 0)
                End If
                If chkpp = True Then
                    prs(dofy, hi) = prs(dofy + 1, 0)
                End If
                If chkld = True Then
                    ird(dofy, hi) = ird(dofy + 1, 0)
                End If
            Next dofy


            ' With ts2 = 299 this run covers days 0 to 116; day 116 takes its last hour from day
            ' 117.
            For dofy = 0 To ts2 - 182 - 1

                For hi = 0 To 22
                    If chkgh = True Then
                        Gh(dofy, hi) = Gh(dofy, hi + 1)
                    End If
                    If chkdh = True Then
                        dh(dofy, hi) = dh(dofy, hi + 1)
                    End If
                    If chkdh = True Then
                        Bm(dofy, hi) = Bm(dofy, hi + 1)
                    End If
                    If chkta = True Then
                        ta(dofy, hi) = ta(dofy, hi + 1)
                    End If
                    If chktd = True Then
                        td(dofy, hi) = td(dofy, hi + 1)
                    End If
                    If chkrr = True Then
                        ppt(dofy, hi) = ppt(dofy, hi + 1)
                    End If
                    If chkff = True Then
                        ff(dofy, hi) = ff(dofy, hi + 1)
                    End If
                    If chkpp = True Then
                        prs(dofy, hi) = prs(dofy, hi + 1)
                    End If
                    If chkld = True Then
                        ird(dofy, hi) = ird(dofy, hi + 1)
                    End If
                Next hi
                If chkgh = True Then
                    Gh(dofy, hi) = Gh(dofy + 1, 0)
                End If
                If chkdh = True Then
                    dh(dofy, hi) = dh(dofy + 1, 0)
                End If
                If chkdh = True Then
                    Bm(dofy, hi) = Bm(dofy + 1, 0)
                End If
                If chkta = True Then
                    ta(dofy, hi) = ta(dofy + 1, 0)
                End If
                If chktd = True Then
                    td(dofy, hi) = td(dofy + 1, 0)
                End If
                If chkrr = True Then
                    ppt(dofy, hi) = ppt(dofy + 1, 0)
                End If
                If chkff = True Then
                    ff(dofy, hi) = ff(dofy + 1, 0)
                End If
                If chkpp = True Then
                    prs(dofy, hi) = prs(dofy + 1, 0)
                End If
                If chkld = True Then
                    ird(dofy, hi) = ird(dofy + 1, 0)
                End If
            Next dofy

        End If

    End Sub

    Sub set_summertime_begin_end()


        ' Day indices used as array positions by correct_summertime; these values apply to every
        ' site and year not matched below.
        ts1 = 86
        ts2 = 299
        ' Only sites above latitude 30 with longitude strictly between -20 and 50, and only the
        ' years 2006 to 2015, get their own pair; other years keep the defaults.
        If latitude > 30.0 And longitude > -20 And longitude < 50 Then
            If yearx = 2006 Then
                ts1 = 84
                ts2 = 301
            End If
            If yearx = 2007 Then
                ts1 = 83
                ts2 = 300
            End If
            If yearx = 2008 Then
                ts1 = 88
                ts2 = 298
            End If
            If yearx = 2009 Then
                ts1 = 87
                ts2 = 297
            End If
            If yearx = 2010 Then
                ts1 = 86
                ts2 = 303
            End If
            If yearx = 2011 Then
                ts1 = 85
                ts2 = 302
            End If
            If yearx = 2012 Then
                ts1 = 83
                ts2 = 300
            End If
            If yearx = 2013 Then
                ts1 = 89
                ts2 = 299
            End If
            If yearx = 2014 Then
                ts1 = 88
                ts2 = 298
            End If
            If yearx = 2015 Then
                ts1 = 87
                ts2 = 297
            End If
        End If
    End Sub

End Module
