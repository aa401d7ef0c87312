' Shifts a site's monthly climate arrays (tti, ghi, rri, rdi, tdi; index 12 holds the annual
' value) toward a target year, then optionally swaps in extreme-value series. calc_cchange2 reads
' per-scenario, per-period monthly change grids from random-access files at the grid cell for
' longitude/latitude. It scales the change linearly to yearx and adds it to the values held on
' entry. handle_extremes keeps a copy of tti/ghi in ttiori/ghiori, calls ReadStatistics, and then,
' depending on the mode flags, replaces months with the ti10n/ti10x or gh10n/gh10x series.
' Everything runs through module-level state: datadir, scenX, yearx, longitude, latitude and the
' arrays.
Imports System.Math
Imports mnd_70.Sonne
Imports mnd_70.mngen
Partial Module InterPolation

    ''' <summary>
    ''' Two phases: first fill tt_fut/rr_fut/gh_fut (period k, month i) for all four periods, then
    ''' blend them by yearx into tti/rri/ghi and derive tdi and rdi from the result.
    ''' </summary>
    Friend Sub calc_cchange2()
        ' Führt die Temperaturanpassung durch
        Dim i As Short, j As Short, k As Short
        Dim fid As Short
        Dim ym As String
        Dim gsin As String
        Dim x As Short, y As Short
        Dim tmp(359) As Single
        Dim szen$()

        ' Ausgangswerte sichern
        For i = 0 To 12
            ' The values on entry become the baseline that every change is added to, so a second
            ' call would stack its changes on top of an already adjusted state.
            tt90(i) = tti(i)
            gh90(i) = ghi(i)
            rr90(i) = rri(i)
            rd90(i) = rdi(i)
        Next

        ' scenX is 1-based here: 1 selects SRB1, 2 SRA1B, 3 SRA2.
        szen = New String() {"SRB1", "SRA1B", "SRA2"} ' IPCC-Szenarien

        Dim tapr As Single
        ' Period k=3 has its own file except for scenX=3, which reuses the 2080-2099 file and
        ' extrapolates from it.
        Dim yt() = New String() {"2011-2030", "2046-2065", "2080-2099", "2180-2199"}
        Dim tapr1 As Single
        Dim tgrao As Single
        For k = 0 To 3
            tt_fut(k, 12) = 0
            For i = 0 To 11
                ' Month number as a two-digit file suffix, e.g. i=0 gives "01" and i=11 gives
                ' "12".
                gsin = i + 1
                If Len(gsin) = 1 Then gsin = "0" & gsin
                fid = FreeFile()
                If scenX = 3 And k = 3 Then
                    ym = yt(2)
                Else
                    ym = yt(k)
                End If
                Try
                    ' A record length of 1440 bytes is 360 Singles, matching tmp(359), so each
                    ' record holds one 1-degree latitude row and the record number is the latitude
                    ' row.
                    FileOpen(fid, datadir & "tt_" & szen(scenX - 1) & "_" _
                             & ym & "_" & gsin & ".rdm", OpenMode.Random, OpenAccess.Read,, 1440)
                    ' 1-based grid cell, e.g. longitude 8.5 and latitude 47.4 give
                    ' x=Int(188.5)+1=189 and y=Int(137.4)+1=138, so the value comes from record
                    ' 138 at tmp(188).
                    x = Int(180 + longitude) + 1
                    y = Int(90 + latitude) + 1
                    ' Wraps the longitude column into 1..360, e.g. longitude 180 gives x=361,
                    ' which becomes 1.
                    If x < 1 Then x = x + 360
                    If x > 360 Then x = x - 360
                    ' Latitude 90 would give row 181, so it is clamped to the last row.
                    If y > 180 Then y = 180
                    FileGet(fid, tmp, y)
                    tapr = Round(tmp(x - 1), 3)
                    ' Extends the trend by half the step since period 1, e.g. tapr=3.0 and
                    ' tt_fut(1,i)=2.0 give 3.5. This works because period 1 is filled earlier in
                    ' the k loop.
                    If scenX = 3 And k = 3 Then tapr = tapr + ((tapr - tt_fut(1, i)) * 0.5)
                    tt_fut(k, i) = tapr
                    ' Slot 12 collects the twelve monthly values and is divided by 12 after the
                    ' month loop.
                    tt_fut(k, 12) = tt_fut(k, 12) + tapr
                    FileClose(fid)
                Catch ex As Exception
                    Dim err1 As String = ex.Message
                    FileClose(fid)
                    ' The file is closed before the error is passed on. The new exception keeps
                    ' only the message, not the original type or stack.
                    Throw New Exception(err1)
                End Try

            Next
            tt_fut(k, 12) = tt_fut(k, 12) / 12

            ' rr_fut(k,12) stays a sum of the twelve months; unlike the tt and gh blocks, it is
            ' not divided by 12.
            rr_fut(k, 12) = 0
            For i = 0 To 11
                gsin = i + 1
                If Len(gsin) = 1 Then gsin = "0" & gsin
                fid = FreeFile()
                If scenX = 3 And k = 3 Then
                    ym = yt(2)
                Else
                    ym = yt(k)
                End If
                Try
                    FileOpen(fid, datadir & "rr_" & szen(scenX - 1) & "_" _
                             & ym & "_" & gsin & ".rdm", OpenMode.Random, OpenAccess.Read,, 1440)
                    x = Int(180 + longitude) + 1
                    y = Int(90 + latitude) + 1
                    If x < 1 Then x = x + 360
                    If x > 360 Then x = x - 360
                    If y > 180 Then y = 180
                    FileGet(fid, tmp, y)
                    tapr1 = Round(tmp(x - 1), 3)
                    If scenX = 3 And k = 3 Then tapr1 = tapr1 + ((tapr1 - rr_fut(1, i)) * 0.5)
                    rr_fut(k, i) = tapr1
                    rr_fut(k, 12) = rr_fut(k, 12) + tapr1
                    FileClose(fid)
                Catch ex As Exception
                    Dim err1 As String = ex.Message
                    FileClose(fid)
                    Throw New Exception(err1)
                End Try

            Next

            ' Same lookup and extrapolation as for temperature, applied to the gh_ files.
            gh_fut(k, 12) = 0
            For i = 0 To 11
                gsin = i + 1
                If Len(gsin) = 1 Then gsin = "0" & gsin
                fid = FreeFile()
                If scenX = 3 And k = 3 Then
                    ym = yt(2)
                Else
                    ym = yt(k)
                End If
                Try
                    FileOpen(fid, datadir & "gh_" & szen(scenX - 1) & "_" _
                             & ym & "_" & gsin & ".rdm", OpenMode.Random, OpenAccess.Read,, 1440)
                    x = Int(180 + longitude) + 1
                    y = Int(90 + latitude) + 1
                    If x < 1 Then x = x + 360
                    If x > 360 Then x = x - 360
                    If y > 180 Then y = 180
                    FileGet(fid, tmp, y)
                    tgrao = Round(tmp(x - 1), 3)
                    If scenX = 3 And k = 3 Then tgrao = tgrao + ((tgrao - gh_fut(1, i)) * 0.5)
                    gh_fut(k, i) = tgrao
                    gh_fut(k, 12) = gh_fut(k, 12) + tgrao
                    FileClose(fid)
                Catch ex As Exception
                    Dim err1 As String = ex.Message
                    FileClose(fid)
                    Throw New Exception(err1)
                End Try

            Next
            gh_fut(k, 12) = gh_fut(k, 12) / 12
        Next
        '
        rri(12) = 0 : tti(12) = 0 : tdi(12) = 0 : ghi(12) = 0 : rdi(12) = 0
        For i = 0 To 11
            Select Case i
                Case 0, 1, 12 : j = 0 ' Winter
                Case 2 To 4 : j = 1   ' Frühling
                Case 5 To 7 : j = 2   ' Sommer
                Case 8 To 10 : j = 3   ' Herbst
            End Select '
            ' Piecewise-linear blend over anchor years. Up to 2020, period 0's change is scaled
            ' from 1975 (factor 0) to 2020 (factor 1); e.g. yearx 2000 gives 25/45≈0.56. The next
            ' spans run 2020-2055 from period 0 to 1, 2055-2090 from 1 to 2 and 2090-2190 from 2
            ' to 3. For years above 2600 none of these branches applies, and tti(i) keeps its
            ' entry value.
            If yearx <= 2020 Then tti(i) = tt90(i) + tt_fut(0, i) * (yearx - 1975) / 45
            If yearx > 2020 And yearx <= 2055 Then tti(i) = tt90(i) + tt_fut(0, i) _
                + (tt_fut(1, i) - tt_fut(0, i)) * (yearx - 2020) / (2055 - 2020)
            If yearx > 2055 And yearx <= 2090 Then tti(i) = tt90(i) + tt_fut(1, i) _
                + (tt_fut(2, i) - tt_fut(1, i)) * (yearx - 2055) / (2090 - 2055)
            If yearx > 2090 And yearx <= 2190 Then tti(i) = tt90(i) + tt_fut(2, i) _
                + (tt_fut(3, i) - tt_fut(2, i)) * (yearx - 2090) / (2190 - 2090)
            ' After 2190, period 3 is extended by up to half of the step from period 2 to period
            ' 3, reached at 2300.
            If yearx > 2190 And yearx <= 2300 Then tti(i) = CSng(tt90(i) + tt_fut(3, i) _
                + (tt_fut(3, i) - tt_fut(2, i)) * 0.5 * (yearx - 2190) / (2300 - 2190))
            ' From 2300 to 2600 the extension runs from 0.55 to 0.80 of the step from period 2 to
            ' period 3.
            If yearx > 2300 And yearx <= 2600 Then tti(i) = CSng(tt90(i) + tt_fut(3, i) _
                + (tt_fut(3, i) - tt_fut(2, i)) * 0.55 _
                    + (tt_fut(3, i) - tt_fut(2, i)) * 0.25 * (yearx - 2300) / (2600 - 2300))
            tti(12) = tti(12) + tti(i)
            ' rri uses the same anchor years but is converted with CShort, so each month is
            ' rounded to a whole number. rri(12) becomes the annual sum.
            If yearx <= 2020 Then rri(i) = CShort(rr90(i) + rr_fut(0, i) * (yearx - 1975) / 45)
            If yearx > 2020 And yearx <= 2055 Then rri(i) = CShort(rr90(i) + rr_fut(0, i) _
                + (rr_fut(1, i) - rr_fut(0, i)) * (yearx - 2020) / (2055 - 2020))
            If yearx > 2055 And yearx <= 2090 Then rri(i) = CShort(rr90(i) + rr_fut(1, i) _
                + (rr_fut(2, i) - rr_fut(1, i)) * (yearx - 2055) / (2090 - 2055))
            If yearx > 2090 And yearx <= 2190 Then rri(i) = CShort(rr90(i) + rr_fut(2, i) _
                + (rr_fut(3, i) - rr_fut(2, i)) * (yearx - 2090) / (2190 - 2090))
            If yearx > 2190 And yearx <= 2300 Then rri(i) = CShort(rr90(i) + rr_fut(3, i) _
                + (rr_fut(3, i) - rr_fut(2, i)) * 0.5 * (yearx - 2190) / (2300 - 2190))
            If yearx > 2300 And yearx <= 2600 Then rri(i) = CShort(rr90(i) + rr_fut(3, i) _
                + (rr_fut(3, i) - rr_fut(2, i)) * 0.55 _
                    + (rr_fut(3, i) - rr_fut(2, i)) * 0.25 * (yearx - 2300) / (2600 - 2300))
            rri(12) = rri(12) + rri(i)
            If yearx <= 2020 Then ghi(i) = gh90(i) + gh_fut(0, i) * (yearx - 1975) / 45
            If yearx > 2020 And yearx <= 2055 Then ghi(i) = gh90(i) + gh_fut(0, i) _
                + (gh_fut(1, i) - gh_fut(0, i)) * (yearx - 2020) / (2055 - 2020)
            If yearx > 2055 And yearx <= 2090 Then ghi(i) = gh90(i) + gh_fut(1, i) _
                + (gh_fut(2, i) - gh_fut(1, i)) * (yearx - 2055) / (2090 - 2055)
            If yearx > 2090 And yearx <= 2190 Then ghi(i) = gh90(i) + gh_fut(2, i) _
                + (gh_fut(3, i) - gh_fut(2, i)) * (yearx - 2090) / (2190 - 2090)
            If yearx > 2190 And yearx <= 2300 Then ghi(i) = CSng(gh90(i) + gh_fut(3, i) _
                + (gh_fut(3, i) - gh_fut(2, i)) * 0.5 * (yearx - 2190) / (2300 - 2190))
            If yearx > 2300 And yearx <= 2600 Then ghi(i) = CSng(gh90(i) + gh_fut(3, i) _
                + (gh_fut(3, i) - gh_fut(2, i)) * 0.55 _
                    + (gh_fut(3, i) - gh_fut(2, i)) * 0.25 * (yearx - 2300) / (2600 - 2300))
            ' Keeps ghi between 20% and 90% of gcsi for the month, e.g. gcsi=100 bounds ghi to
            ' 20..90.
            If ghi(i) < gcsi(i) * 0.2 Then ghi(i) = gcsi(i) * 0.2
            ' Max = 0.9 * ekor (Wolkenknoten = 2)
            If ghi(i) > gcsi(i) * 0.9 Then ghi(i) = gcsi(i) * 0.9
            ghi(12) = ghi(12) + ghi(i)
            ' The dewpoint is recomputed from the new temperature and the unchanged rhi.
            tdi(i) = TdfRH(tti(i), rhi(i))
            tdi(12) = tdi(12) + tdi(i)
            ' Rain days change by 0.04 per unit of rainfall change, e.g. rri 25 above rr90 adds 1
            ' day. At this point rdi still equals rd90, which was saved at the start.
            rdi(i) = CShort(rdi(i) + 0.04 * (rri(i) - rr90(i)))
            ' Floor of 10% of the baseline days. A month with more than 10 rain units keeps at
            ' least one rain day.
            If rdi(i) < 0.1 * rd90(i) Then rdi(i) = CShort(0.1 * rd90(i))
            If rdi(i) < 1 And rri(i) > 10 Then rdi(i) = 1
            ' nie mehr als alle tage des monats haben!
            If rdi(i) > Sonne.DaysPerMonth(i) Then rdi(i) = Sonne.DaysPerMonth(i)
            rdi(12) = rdi(12) + rdi(i)
        Next
        ' Temperature, dewpoint and gh annual slots become means, while rri(12) and rdi(12) remain
        ' annual sums.
        tti(12) = tti(12) / 12 : tdi(12) = tdi(12) / 12 : ghi(12) = ghi(12) / 12
    End Sub
    ''' <summary>
    ''' Applies the extreme-value settings from ReadStatistics, first to temperature (with dewpoint
    ''' follow-up), then to ghi.
    ''' </summary>
    Friend Sub handle_extremes()
        '
        ' hier wird mit den aus 'readstatistics' geholten Extremwerten Ta_extr etc gearbeitet
        ' Bei Min- bzw. Maximumbildung wird an den fraglichen Zeitschritten die Datei ti10n bzw ti10x genommen.
        ' Falls es sich nur um Mittelung handelt, wird die Monatsmittelung der vorhandenen Zeitreihe vorgenommen.
        Dim index As Short
        Dim at_old(12) As Single
        ' Copies all 13 slots before anything is replaced, so ttiori/ghiori keep the values as
        ' they were before this step.
        Array.Copy(tti, ttiori, 13)
        Array.Copy(ghi, ghiori, 13)
        ' Supplies the flags (Ta_extr, Ta_year, Ta_WiMo, Ta_SoMo and the Gh counterparts) and the
        ' ti10n/ti10x/gh10n/gh10x series used below.
        ReadStatistics()

        If Ta_extr > 0 Then
            ' The snapshot lets the dewpoint loop below tell which months actually changed.
            Array.Copy(tti, at_old, 13)
            ' Ta_year 1 decides per season; 0 and 2 replace the whole year with the minimum or
            ' maximum series. Any other value leaves tti as it is.
            If Ta_year = 1 Then
                tti(12) = 0 ' winter
                For index = 0 To 2
                    ' Mode 0 takes the ti10n value, 1 keeps the current month, and 2 takes ti10x.
                    ' Months 0-2 and 9-11 follow Ta_WiMo.
                    Select Case Ta_WiMo
                        Case 0 : tti(index) = ti10n(index) : tti(12) += ti10n(index)
                        Case 1 : tti(12) += tti(index)
                        Case 2 : tti(index) = ti10x(index) : tti(12) += ti10x(index)
                    End Select
                Next
                ' Months 3-8 follow Ta_SoMo instead.
                For index = 3 To 8
                    Select Case Ta_SoMo
                        Case 0 : tti(index) = ti10n(index) : tti(12) += ti10n(index)
                        Case 1 : tti(12) += tti(index)
                        Case 2 : tti(index) = ti10x(index) : tti(12) += ti10x(index)
                    End Select
                Next
                For index = 9 To 11
                    Select Case Ta_WiMo
                        Case 0 : tti(index) = ti10n(index) : tti(12) += ti10n(index)
                        Case 1 : tti(12) += tti(index)
                        Case 2 : tti(index) = ti10x(index) : tti(12) += ti10x(index)
                    End Select
                Next
                tti(12) = tti(12) / 12
            ElseIf Ta_year = 0 Then
                ' Copies all 13 slots, so the annual value comes from the series itself rather
                ' than being recomputed.
                Array.Copy(ti10n, tti, 13)
            ElseIf Ta_year = 2 Then
                Array.Copy(ti10x, tti, 13)
            End If
            tdi(12) = 0
            For index = 0 To 11
                ' tdi is recomputed only where the temperature changed, but the annual dewpoint
                ' mean is rebuilt over all twelve months.
                If at_old(index) <> tti(index) Then
                    tdi(index) = TdfRH(tti(index), rhi(index))
                End If
                tdi(12) = tdi(12) + tdi(index)
            Next index

            tdi(12) = tdi(12) / 12
        End If


        If gh_extr > 0 Then
            ' SGF is cleared whenever a gh extreme is requested, before the mode is checked.
            SGF = False
            ' Same scheme as temperature, using Gh_WiMo for months 0-2 and 9-11 and Gh_SoMo for
            ' months 3-8. Unlike calc_cchange2, no gcsi bounds are applied here.
            If Gh_year = 1 Then
                ' Zeit-Info von Winter, Sommer, Herbst
                ghi(12) = 0
                For index = 0 To 2
                    Select Case Gh_WiMo
                        Case 0 : ghi(index) = gh10n(index) : ghi(12) += gh10n(index)
                        Case 1 : ghi(12) += ghi(index)
                        Case 2 : ghi(index) = gh10x(index) : ghi(12) += gh10x(index)
                    End Select
                Next
                For index = 3 To 8
                    Select Case Gh_SoMo
                        Case 0 : ghi(index) = gh10n(index) : ghi(12) += gh10n(index)
                        Case 1 : ghi(12) += ghi(index)
                        Case 2 : ghi(index) = gh10x(index) : ghi(12) += gh10x(index)
                    End Select
                Next
                For index = 9 To 11
                    Select Case Gh_WiMo
                        Case 0 : ghi(index) = gh10n(index) : ghi(12) += gh10n(index)
                        Case 1 : ghi(12) += ghi(index)
                        Case 2 : ghi(index) = gh10x(index) : ghi(12) += gh10x(index)
                    End Select
                Next
                ghi(12) = ghi(12) / 12
            ElseIf Gh_year = 0 Then
                ' Whole-year replacement including slot 12. Gh_year 2 uses the gh10x series
                ' instead.
                Array.Copy(gh10n, ghi, 13)
            ElseIf Gh_year = 2 Then
                Array.Copy(gh10x, ghi, 13)
            End If
        End If

    End Sub

End Module
