' Two lookups read a fixed-record grid file from the folder in datadirX, turn latitude and
' longitude into a row and column, and sample that cell plus the cells directly left, right, above
' and below it. snowlast_fr reads fr_snow.rdm and maps each sampled code to a category, then to
' one of four base values. It adds an altitude term to each value and returns the largest.
' windlast_de reads de_wind.rdm, reduces the largest sampled value to a zone from 1 to 4, and
' picks a load for that zone, with some latitude, longitude or lokal exceptions. Both return -999
' when the point lies within five cells of the grid edge or any error occurs, and both close the
' file on every path.
Partial Module InterPolation

    Public Function snowlast_fr(datadirX As String, lat As Single, lon As Single, alt As Single) As Single

        Dim filenumber As Short
        ' The 390-byte record length passed to FileOpen matches 195 two-byte Shorts, so one
        ' FileGet fills one grid row into this array.
        Dim zeile(195) As Short

        Dim i As Short
        Dim monat(4), cor(4), n(4) As Single
        ' Indexes 1 to 95 receive a class string below, but index 0 is never set, so a category of
        ' 0 matches no Case and leaves n at 0.
        Dim corstring(95) As String
        For i = 1 To 95
            corstring(i) = "1"
        Next i

        ' These entries overwrite the default class "1" for selected categories; "4" is the
        ' highest class and maps to 0.9.
        corstring(1) = "3"
        corstring(4) = "2"
        corstring(5) = "2"
        corstring(7) = "3"
        corstring(9) = "3"
        corstring(11) = "4"
        corstring(12) = "2"
        corstring(25) = "2"
        corstring(26) = "3"
        corstring(30) = "2"
        corstring(31) = "3"
        corstring(34) = "3"
        corstring(38) = "3"
        corstring(39) = "2"
        corstring(42) = "2"
        corstring(43) = "2"
        corstring(48) = "2"
        corstring(54) = "2"
        corstring(57) = "2"
        corstring(66) = "4"
        corstring(73) = "3"
        corstring(74) = "3"
        corstring(81) = "3"
        corstring(83) = "3"
        corstring(84) = "2"
        corstring(88) = "2"
        corstring(90) = "3"

        Dim m As Short
        Dim buchst As Short

        Try

            filenumber = FreeFile()
            FileOpen(filenumber, datadirX + "fr_snow.rdm", OpenMode.Random, OpenAccess.Read, OpenShare.Default, 390)

            ' The grid runs at 1/12 degree with rows counted downward from the north. For lat
            ' 45.0, 12*6.7412 = 80.89 truncates to 80, giving buchst 111. For lon 2.0, 12*7.91898
            ' = 95.03 gives m 95.
            buchst = 191 - Int(12 * (lat - 38.2588))
            m = Int(12 * (lon + 5.91898))

            ' The five-cell margin keeps m±1 and buchst±1 inside the file and the array when the
            ' neighbours are read.
            If (m < 5 Or m > 190 Or buchst < 5 Or buchst > 186) Then
                snowlast = -999
                snowlast_fr = snowlast
                FileClose(filenumber)
                Exit Function
            End If

            ' monat(0) is the centre cell, 1 and 2 are its right and left neighbours, 3 is the
            ' next record and 4 is the previous record, all in column m.
            FileGet(filenumber, zeile, buchst, False, False)
            monat(0) = zeile(m)
            monat(1) = zeile(m + 1)
            monat(2) = zeile(m - 1)
            FileGet(filenumber, zeile, buchst + 1, False, False)
            monat(3) = zeile(m)
            FileGet(filenumber, zeile, buchst - 1, False, False)
            monat(4) = zeile(m)

            FileClose(filenumber)

            ' Each raw cell code becomes a category index. A code missing from this list leaves
            ' cor(i) at 0, its default.
            For i = 0 To 4
                If (monat(i) = 4) Then cor(i) = 1
                If (monat(i) = 5) Then cor(i) = 2
                If (monat(i) = 18) Then cor(i) = 3
                If (monat(i) = 20) Then cor(i) = 4
                If (monat(i) = 21) Then cor(i) = 6
                If (monat(i) = 34) Then cor(i) = 7
                If (monat(i) = 35) Then cor(i) = 8
                If (monat(i) = 38) Then cor(i) = 9
                If (monat(i) = 47) Then cor(i) = 10
                If (monat(i) = 48) Then cor(i) = 11
                If (monat(i) = 53) Then cor(i) = 12
                If (monat(i) = 69) Then cor(i) = 67
                If (monat(i) = 115) Then cor(i) = 13
                If (monat(i) = 149) Then cor(i) = 14
                If (monat(i) = 152) Then cor(i) = 15
                If (monat(i) = 171) Then cor(i) = 16
                If (monat(i) = 172) Then cor(i) = 17
                If (monat(i) = 177) Then cor(i) = 18
                If (monat(i) = 194) Then cor(i) = 19
                If (monat(i) = 195) Then cor(i) = 20
                If (monat(i) = 197) Then cor(i) = 21
                If (monat(i) = 198) Then cor(i) = 22
                If (monat(i) = 201) Then cor(i) = 23
                If (monat(i) = 228) Then cor(i) = 79
                If (monat(i) = 242) Then cor(i) = 24
                If (monat(i) = 243) Then cor(i) = 25
                If (monat(i) = 246) Then cor(i) = 26
                If (monat(i) = 266) Then cor(i) = 91
                If (monat(i) = 270) Then cor(i) = 27
                If (monat(i) = 271) Then cor(i) = 28
                If (monat(i) = 278) Then cor(i) = 29
                If (monat(i) = 292) Then cor(i) = 30
                If (monat(i) = 301) Then cor(i) = 32
                If (monat(i) = 306) Then cor(i) = 33
                If (monat(i) = 351) Then cor(i) = 68
                If (monat(i) = 352) Then cor(i) = 20
                If (monat(i) = 353) Then cor(i) = 31
                If (monat(i) = 354) Then cor(i) = 43
                If (monat(i) = 355) Then cor(i) = 52
                If (monat(i) = 356) Then cor(i) = 70
                If (monat(i) = 357) Then cor(i) = 74
                If (monat(i) = 358) Then cor(i) = 87
                If (monat(i) = 359) Then cor(i) = 05
                If (monat(i) = 360) Then cor(i) = 65
                If (monat(i) = 361) Then cor(i) = 92
                If (monat(i) = 363) Then cor(i) = 34
                If (monat(i) = 378) Then cor(i) = 35
                If (monat(i) = 381) Then cor(i) = 36
                If (monat(i) = 382) Then cor(i) = 37
                If (monat(i) = 386) Then cor(i) = 38
                If (monat(i) = 412) Then cor(i) = 39
                If (monat(i) = 535) Then cor(i) = 40
                If (monat(i) = 582) Then cor(i) = 41
                If (monat(i) = 583) Then cor(i) = 42
                If (monat(i) = 584) Then cor(i) = 44
                If (monat(i) = 585) Then cor(i) = 45
                If (monat(i) = 590) Then cor(i) = 46
                If (monat(i) = 591) Then cor(i) = 47
                If (monat(i) = 596) Then cor(i) = 48
                If (monat(i) = 621) Then cor(i) = 49
                If (monat(i) = 631) Then cor(i) = 50
                If (monat(i) = 635) Then cor(i) = 51
                If (monat(i) = 641) Then cor(i) = 53
                If (monat(i) = 653) Then cor(i) = 54
                If (monat(i) = 654) Then cor(i) = 55
                If (monat(i) = 678) Then cor(i) = 56
                If (monat(i) = 679) Then cor(i) = 57
                If (monat(i) = 705) Then cor(i) = 58
                If (monat(i) = 708) Then cor(i) = 59
                If (monat(i) = 739) Then cor(i) = 60
                If (monat(i) = 767) Then cor(i) = 61
                If (monat(i) = 792) Then cor(i) = 75
                If (monat(i) = 795) Then cor(i) = 62
                If (monat(i) = 885) Then cor(i) = 63
                If (monat(i) = 886) Then cor(i) = 64
                If (monat(i) = 887) Then cor(i) = 66
                If (monat(i) = 914) Then cor(i) = 69
                If (monat(i) = 956) Then cor(i) = 71
                If (monat(i) = 959) Then cor(i) = 72
                If (monat(i) = 962) Then cor(i) = 73
                If (monat(i) = 970) Then cor(i) = 77
                If (monat(i) = 971) Then cor(i) = 76
                If (monat(i) = 972) Then cor(i) = 93
                If (monat(i) = 1021) Then cor(i) = 80
                If (monat(i) = 1086) Then cor(i) = 81
                If (monat(i) = 1087) Then cor(i) = 82
                If (monat(i) = 1102) Then cor(i) = 90
                If (monat(i) = 1153) Then cor(i) = 95
                If (monat(i) = 1154) Then cor(i) = 94
                If (monat(i) = 1159) Then cor(i) = 83
                If (monat(i) = 1166) Then cor(i) = 84
                If (monat(i) = 1172) Then cor(i) = 85
                If (monat(i) = 1182) Then cor(i) = 86
                If (monat(i) = 1193) Then cor(i) = 88
                If (monat(i) = 1239) Then cor(i) = 89
                If (monat(i) = 1241) Then cor(i) = 78
            Next i

            ' Each category is turned into a base value through its class. Because n is a fresh
            ' local, an unmatched category contributes 0 here.
            For i = 0 To 4
                Select Case corstring((cor(i)))

                    Case "1"
                        n(i) = 0.45
                    Case "2"
                        n(i) = 0.55
                    Case "3"
                        n(i) = 0.65
                    Case "4"
                        n(i) = 0.9
                End Select

                ' Category 83 ignores its class and depends on latitude instead, for example 0.55
                ' south of 43.25 and 0.45 from 43.6 north. This runs before the altitude term is
                ' added.
                If (cor(i) = 83) Then
                    If (lat < 43.25) Then n(i) = 0.55
                    If (lat >= 43.25 And lat < 43.6) Then n(i) = 0.65
                    If (lat >= 43.6) Then n(i) = 0.45
                End If

                ' The three linear pieces join at 500 (0.45) and at 1000 (1.95). For alt 800,
                ' (240-105)/100 adds 1.35. Altitudes of 200 or less, or above 2000, add nothing.
                If (alt > 200 And alt <= 500) Then
                    n(i) += (0.15 * alt - 30) / 100
                End If
                If (alt > 500 And alt <= 1000) Then
                    n(i) += (0.3 * alt - 105) / 100
                End If
                If (alt > 1000 And alt <= 2000) Then
                    n(i) += (0.45 * alt - 255) / 100
                End If

            Next i

            ' The result is the maximum of the five sampled values, starting from 0, so an
            ' all-unmatched neighbourhood at low altitude gives 0. The result is also stored in
            ' snowlast.
            snowlast = 0
            For i = 0 To 4
                If (n(i) > snowlast) Then snowlast = n(i)
            Next i

            snowlast_fr = snowlast

        Catch

            ' Any exception, including a failed open or read, yields -999 like an out-of-grid
            ' point.
            snowlast = -999
            snowlast_fr = snowlast
            FileClose(filenumber)

        End Try

    End Function

    Public Function windlast_de(datadirX As String, latitude As Single, longitude As Single, altitude As Single, lokal As Short) As Single

        Dim filenumber As Short
        ' 1802 bytes per record hold 901 Shorts, indexes 0 to 900, one row of the wind grid.
        Dim waerme(901) As Short
        Dim laengen As Short

        Dim zeile As Short
        Dim windgeschw As Single
        Dim i As Short
        Dim windgeschwinterp(4) As Short

        Try
            filenumber = FreeFile()
            FileOpen(filenumber, datadirX + "de_wind.rdm", OpenMode.Random, OpenAccess.Read, OpenShare.Default, 1802)

            ' laengen is the record number, taken from latitude, and zeile is the column, taken
            ' from longitude. For latitude 50.0, Int(283.3) = 283 gives laengen 427. For longitude
            ' 10.0, Int(417.2)+1 gives zeile 418.
            laengen = 711 - Int(-3895.7 + 83.58 * latitude) - 1
            zeile = Int(-431.6 + 84.88 * longitude) + 1

            ' The margin of five keeps the neighbour reads at zeile±1 and laengen±1 inside the
            ' grid.
            If (zeile < 5 Or zeile > 895 Or laengen < 5 Or laengen > 706) Then
                windgeschw = -999
                windlast_de = windgeschw
                FileClose(filenumber)
                Exit Function
            End If

            FileGet(filenumber, waerme, laengen, False, False)
            windgeschwinterp(0) = waerme(zeile)
            windgeschwinterp(1) = waerme(zeile + 1)
            windgeschwinterp(2) = waerme(zeile - 1)
            FileGet(filenumber, waerme, laengen + 1, False, False)
            windgeschwinterp(3) = waerme(zeile)
            FileGet(filenumber, waerme, laengen - 1, False, False)
            windgeschwinterp(4) = waerme(zeile)

            FileClose(filenumber)


            'Interpolation

            windgeschw = 10
            ' Taking the maximum from a start of 10 means raw values below 10 never lower the
            ' result, so the zone is at least 1.
            For i = 0 To 4
                If (windgeschwinterp(i) > windgeschw) Then windgeschw = windgeschwinterp(i)
            Next i
            ' A raw maximum of 30 gives zone 3, and 57 gives 5.7, which is clamped to 4.
            windgeschw = windgeschw / 10
            If (windgeschw < 1) Then windgeschw = 1
            If (windgeschw > 4) Then windgeschw = 4

            windlast_de = 0.5
            ' A Case matches only an exact whole value. A quotient such as 2.3 matches nothing and
            ' keeps the 0.5 set just above.
            Select Case windgeschw
                Case 1
                    windlast_de = 0.5 : Exit Function
                Case 2
                    windlast_de = 0.65
                    ' Zone 2 is raised to 0.85 only inside this longitude band north of 53.9.
                    If (longitude > 10 And longitude < 11.25 And latitude > 53.9) Then
                        windlast_de = 0.85 : Exit Function
                    Else : GoTo aussprung
                    End If
                Case 3
                    windlast_de = 0.8
                    ' In zone 3, points east of 10.25 get 1.05 instead of 0.8.
                    If (longitude > 10.25) Then
                        windlast_de = 1.05 : Exit Function
                    Else : GoTo aussprung
                    End If
                Case 4
                    windlast_de = 1.25
                    ' Only lokal = 3 west of 10.25 raises zone 4 from 1.25 to 1.4; other lokal
                    ' values are ignored.
                    If (longitude < 10.25 And lokal = 3) Then windlast_de = 1.4
            End Select
' Every path that did not exit early ends here with the load already set.
aussprung:

        Catch

            ' Errors return -999, the same value used for points outside the grid.
            windgeschw = -999
            windlast_de = windgeschw
            FileClose(filenumber)

        End Try

    End Function

End Module
