' Estimates a gridded value for month mo at the module-level latitude and longitude by reading
' rows of Short values from random-access files under datadir and blending the four grid nodes
' around the point. GhInt_Sat works on a global grid of 1/3-degree cells whose columns wrap round,
' then clamps or rejects the result against gcsi(mo). GhInt_Sat_hr works the same way on a
' 1/50-degree regional grid with no wrapping and no clamp. Both find the cell holding the point,
' read its row and the next row toward the point, and weight each node by (scale/r)² − 1.
' latitude, longitude, datadir and monname2 must be set before either is called, and -999 marks
' "no value".
Imports System.Math

Partial Module InterPolation

    Private f(,) As Single

    ''' <summary>
    ''' Returns -999 when |latitude| is 61 or more, or when the gcsi check rejects the value; file
    ''' errors are rethrown to the caller.
    ''' </summary>
    Friend Function GhInt_Sat(ByVal mo) As Single

        Dim v As Short
        Dim olat(3) As Single
        Dim d As Single
        Dim k As Single = -999
        Dim rin() As Single
        Dim iw As Short
        Dim kw As Short = -1
        Dim scale As Single
        Dim nd() As Short
        Dim nf As Short
        Dim nc As Short
        ' One grid row: 1080 columns, one per 1/3 degree of longitude, which fits the 2160-byte
        ' record length at two bytes per Short.
        ReDim nd(1080 - 1)
        ReDim rin(3)
        scale = 0.4716
        Try
            k = 0
            If Math.Abs(latitude) < 61 Then
                ' Rows start at record 1 near 62 N and run south, and columns start at 0 at 180 W.
                ' Example at latitude 45.1, longitude 10.2: nf = Int(16.9*3)+1 = 51 and nc =
                ' Int(190.2*3) = 570.
                nf = Int((62 - latitude) * 3) + 1
                nc = Int((180 + longitude) * 3)
                Dim t2 As String = monname2(mo)
                v = FreeFile()
                FileOpen(v, datadir & "Gsat_" & t2 & "_v72.rdm", OpenMode.Random, OpenAccess.Read, , 2160)
                FileGet(v, nd, nf)
                Dim maxlat, maxlon, maxlatb, minlatb, minlon, maxlonb As Single
                ' maxlat/maxlon is the centre of the cell, maxlatb one row south, minlatb one row
                ' north, minlon one column west and maxlonb one column east. In the example the
                ' centre is 45.167, 10.167, so the point lies south-east of it and row 52, column
                ' 571 are read.
                maxlat = 62 - nf / 3 + 1 / 6
                maxlon = nc / 3 - 180 + 1 / 6
                maxlatb = 62 - (nf + 1) / 3 + 1 / 6
                minlatb = 62 - (nf - 1) / 3 + 1 / 6
                minlon = (nc - 1) / 3 - 180 + 1 / 6
                maxlonb = (nc + 1) / 3 - 180 + 1 / 6

                ' rin(0) is the cell's own node, rin(1) its horizontal neighbour, rin(2) the
                ' diagonal one and rin(3) the vertical one, with olat holding their distances in
                ' the same order. The second FileGet overwrites nd, so the values from row nf must
                ' be read first.
                If longitude >= maxlon And longitude < maxlonb Then
                    If latitude >= maxlat And latitude < minlatb Then
                        olat(0) = Sqrt((latitude - maxlat) ^ 2 + (longitude - maxlon) ^ 2)
                        olat(1) = Sqrt((latitude - maxlat) ^ 2 + (longitude - maxlonb) ^ 2)
                        olat(2) = Sqrt((latitude - minlatb) ^ 2 + (longitude - maxlonb) ^ 2)
                        olat(3) = Sqrt((latitude - minlatb) ^ 2 + (longitude - maxlon) ^ 2)
                        rin(0) = nd(nc)
                        ' Mod 1080 wraps the column past 180 E back to column 0.
                        rin(1) = nd((nc + 1) Mod 1080)
                        FileGet(v, nd, nf - 1)
                        rin(2) = nd((nc + 1) Mod 1080)
                        rin(3) = nd(nc)
                    Else
                        olat(0) = Sqrt((latitude - maxlat) ^ 2 + (longitude - maxlon) ^ 2)
                        olat(1) = Sqrt((latitude - maxlat) ^ 2 + (longitude - maxlonb) ^ 2)
                        olat(2) = Sqrt((latitude - maxlatb) ^ 2 + (longitude - maxlonb) ^ 2)
                        olat(3) = Sqrt((latitude - maxlatb) ^ 2 + (longitude - maxlon) ^ 2)
                        rin(0) = nd(nc)
                        rin(1) = nd((nc + 1) Mod 1080)
                        FileGet(v, nd, nf + 1)
                        rin(2) = nd((nc + 1) Mod 1080)
                        rin(3) = nd(nc)
                    End If
                Else
                    If latitude >= maxlat And latitude < minlatb Then
                        olat(0) = Sqrt((latitude - maxlat) ^ 2 + (longitude - maxlon) ^ 2)
                        olat(1) = Sqrt((latitude - maxlat) ^ 2 + (longitude - minlon) ^ 2)
                        olat(2) = Sqrt((latitude - minlatb) ^ 2 + (longitude - minlon) ^ 2)
                        olat(3) = Sqrt((latitude - minlatb) ^ 2 + (longitude - maxlon) ^ 2)
                        rin(0) = nd(nc)
                        ' Adding 1079 and taking Mod 1080 gives nc - 1, with column 0 wrapping to
                        ' 1079.
                        rin(1) = nd((nc + 1079) Mod 1080)
                        FileGet(v, nd, nf - 1)
                        rin(2) = nd((nc + 1079) Mod 1080)
                        rin(3) = nd(nc)
                    Else
                        olat(0) = Sqrt((latitude - maxlat) ^ 2 + (longitude - maxlon) ^ 2)
                        olat(1) = Sqrt((latitude - maxlat) ^ 2 + (longitude - minlon) ^ 2)
                        olat(2) = Sqrt((latitude - maxlatb) ^ 2 + (longitude - minlon) ^ 2)
                        olat(3) = Sqrt((latitude - maxlatb) ^ 2 + (longitude - maxlon) ^ 2)
                        rin(0) = nd(nc)
                        rin(1) = nd((nc + 1079) Mod 1080)
                        FileGet(v, nd, nf + 1)
                        rin(2) = nd((nc + 1079) Mod 1080)
                        rin(3) = nd(nc)
                    End If
                End If

                ' Each node's weight is (scale/r)² − 1. It is positive only for nodes closer than
                ' scale and turns negative beyond it. A node at zero distance ends the loop and is
                ' used directly, because its weight would divide by zero.
                For iw = 0 To 3
                    If olat(iw) > 0 Then
                        d = d + (1 - (olat(iw) / scale) ^ 2) / (olat(iw) / scale) ^ 2
                    Else
                        d = 0
                        kw = iw
                        Exit For
                    End If
                Next

                If d > 0 And kw = -1 Then
                    For iw = 0 To 3
                        k = k + rin(iw) * (1 - (olat(iw) / scale) ^ 2) / (olat(iw) / scale) ^ 2
                    Next iw
                    ' Dividing by the sum of the weights turns the weighted total into a weighted
                    ' mean.
                    k = k / d
                Else
                    ' The point sits exactly on node kw, so that node's stored value is returned
                    ' unchanged.
                    k = rin(kw)
                End If
                FileClose(v)

            Else
                k = -999
            End If
            ' With gcsi = 100, 112 is clamped to 110 and 12 is raised to 15. Zero, 10 or less,
            ' and anything at or above 115 become -999.
            If k > -999 AndAlso (k = 0 Or k < 0.15 * gcsi(mo) Or k > 1.1 * gcsi(mo)) Then
                If k > 1.1 * gcsi(mo) And k < 1.15 * gcsi(mo) Then
                    k = 1.1 * gcsi(mo)
                ElseIf k > 0.1 * gcsi(mo) And k < 0.15 * gcsi(mo) Then
                    k = 0.15 * gcsi(mo)
                Else
                    k = -999
                End If
            End If

        Catch ex As Exception
            ' The new exception keeps only the message, so callers lose the original exception
            ' type and stack trace.
            Dim msg As String = ex.Message
            FileClose(v)
            k = -999
            Throw New Exception(msg)
        End Try

        Return k
    End Function

    ''' <summary>
    ''' Unlike GhInt_Sat, this function catches every error and returns -999 instead of rethrowing,
    ''' and it never compares the result with gcsi.
    ''' </summary>
    Friend Function GhInt_Sat_hr(ByVal mo) As Single
        Dim k As Single
        Dim l As Single
        Dim v As Short
        Dim olat(3) As Single
        Dim d As Single
        Dim iw As Short
        Dim rin() As Single
        Dim scale As Single
        Dim nd() As Short
        Dim nf As Short
        Dim nc As Short
        Dim maxlat, maxlon, maxlatb, minlatb, minlon, maxlonb As Single
        Dim kw As Short = -1
        ' Each row has 2450 columns at 1/50 degree, which matches the 4900-byte record length.
        ReDim nd(245 * 10 - 1)
        ReDim rin(3)
        scale = 0.0283
        ' Row 1 starts near 63 N. Example at latitude 45.105, longitude 10.215: nf =
        ' Int(17.905*50)+1 = 896 and nc = Int(29.205*50) = 1460.
        nf = Int((63.01 - latitude) * 50) + 1
        nc = Int((longitude + 18.99) * 50)
        l = -999
        k = 0
        ' Keeping nc between 1 and 2449 leaves room for nc-1 inside nd; at 2449 the nc+1 node
        ' falls outside nd and the result is -999.
        If nf > 0 And nf < (180 * 10) And nc > 0 And nc < (245 * 10) Then

            Dim t2 As String = monname2(mo)
            v = FreeFile()
            Try
                FileOpen(v, datadir & "Gsat_" & t2 & "_eu_v72.rdm", OpenMode.Random, OpenAccess.Read, , 4900)
                FileGet(v, nd, nf)
                ' The cell centres follow the same pattern as the global grid, with a 0.01-degree
                ' half-cell offset. In the example the centre is 45.10, 10.22, so the point is
                ' north-west of it and columns 1460 and 1459 of rows 896 and 895 are used.
                maxlat = 63.01 - nf / 50 + 0.01
                maxlon = nc / 50 - 18.99 + 0.01
                maxlatb = 63.01 - (nf + 1) / 50 + 0.01
                minlatb = 63.01 - (nf - 1) / 50 + 0.01
                minlon = (nc - 1) / 50 - 18.99 + 0.01
                maxlonb = (nc + 1) / 50 - 18.99 + 0.01

                If longitude >= maxlon And longitude < maxlonb Then
                    If latitude >= maxlat And latitude < minlatb Then
                        olat(0) = Sqrt((latitude - maxlat) ^ 2 + (longitude - maxlon) ^ 2)
                        olat(1) = Sqrt((latitude - maxlat) ^ 2 + (longitude - maxlonb) ^ 2)
                        olat(2) = Sqrt((latitude - minlatb) ^ 2 + (longitude - maxlonb) ^ 2)
                        olat(3) = Sqrt((latitude - minlatb) ^ 2 + (longitude - maxlon) ^ 2)
                        rin(0) = nd(nc)
                        rin(1) = nd(nc + 1)
                        FileGet(v, nd, nf - 1)
                        rin(2) = nd(nc + 1)
                        rin(3) = nd(nc)
                    Else
                        olat(0) = Sqrt((latitude - maxlat) ^ 2 + (longitude - maxlon) ^ 2)
                        olat(1) = Sqrt((latitude - maxlat) ^ 2 + (longitude - maxlonb) ^ 2)
                        olat(2) = Sqrt((latitude - maxlatb) ^ 2 + (longitude - maxlonb) ^ 2)
                        olat(3) = Sqrt((latitude - maxlatb) ^ 2 + (longitude - maxlon) ^ 2)
                        rin(0) = nd(nc)
                        rin(1) = nd(nc + 1)
                        FileGet(v, nd, nf + 1)
                        rin(2) = nd(nc + 1)
                        rin(3) = nd(nc)
                    End If
                Else
                    If latitude >= maxlat And latitude < minlatb Then
                        olat(0) = Sqrt((latitude - maxlat) ^ 2 + (longitude - maxlon) ^ 2)
                        olat(1) = Sqrt((latitude - maxlat) ^ 2 + (longitude - minlon) ^ 2)
                        olat(2) = Sqrt((latitude - minlatb) ^ 2 + (longitude - minlon) ^ 2)
                        olat(3) = Sqrt((latitude - minlatb) ^ 2 + (longitude - maxlon) ^ 2)
                        rin(0) = nd(nc)
                        rin(1) = nd(nc - 1)
                        FileGet(v, nd, nf - 1)
                        rin(2) = nd(nc - 1)
                        rin(3) = nd(nc)
                    Else
                        olat(0) = Sqrt((latitude - maxlat) ^ 2 + (longitude - maxlon) ^ 2)
                        olat(1) = Sqrt((latitude - maxlat) ^ 2 + (longitude - minlon) ^ 2)
                        olat(2) = Sqrt((latitude - maxlatb) ^ 2 + (longitude - minlon) ^ 2)
                        olat(3) = Sqrt((latitude - maxlatb) ^ 2 + (longitude - maxlon) ^ 2)
                        rin(0) = nd(nc)
                        rin(1) = nd(nc - 1)
                        FileGet(v, nd, nf + 1)
                        rin(2) = nd(nc - 1)
                        rin(3) = nd(nc)
                    End If
                End If

                ' The weighting matches GhInt_Sat, but a node's weight reaches zero at 0.0283
                ' degrees.
                For iw = 0 To 3
                    If olat(iw) > 0 Then
                        d = d + (1 - (olat(iw) / scale) ^ 2) / (olat(iw) / scale) ^ 2
                    Else
                        d = 0
                        kw = iw
                        Exit For
                    End If
                Next

                If d > 0 And kw = -1 Then
                    For iw = 0 To 3
                        k = k + rin(iw) * (1 - (olat(iw) / scale) ^ 2) / (olat(iw) / scale) ^ 2
                    Next iw
                    k = k / d
                Else
                    k = rin(kw)
                End If
                FileClose(v)
                l = k
                ' A zero result also sets ghi(mo) to -999, but the function still returns 0.
                If l = 0 Then ghi(mo) = -999


            Catch ex As Exception
                ' Any exception here closes the file and yields -999.
                FileClose(v)
                l = -999
            End Try

        End If
        Return l
    End Function


End Module
