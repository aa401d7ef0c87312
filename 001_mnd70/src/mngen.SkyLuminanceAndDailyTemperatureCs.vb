' Turns stored hourly radiation into hourly luminance values and their monthly means. It also
' turns each month's block of rdt temperature values into hourly profile points (tdm), bounds and
' a day-by-day temperature curve. SkyLuminance walks every day and hour and relies on SetHour to
' refresh hs, Zs and am, which its formulas read; it calls par_model once per modelled hour. Both
' temperature routines rebase rdt values by each month's offset dtti between the stored mean and
' tti, fill taday by linear interpolation, and then overwrite tti, minti and maxti with statistics
' of that curve. Because tti is both read and replaced, a second call works from the smoothed
' values.
Imports System.Math
Partial Module mngen

#Region "Global declarations"

#End Region

    ''' <summary>
    ''' Fills ghlum and dhlum for every day and hour. Index 0..11 of ghlumm, dhlumm and ghparm
    ''' receives each month's mean over all dpm*24 hours, with dark hours counted as zero luminance.
    ''' Index 12 receives the mean of the twelve monthly means. SHF chooses whether Gkh/Dkh/BMh or
    ''' Gh/dh/Bm feed the formulas.
    ''' </summary>
    Public Sub SkyLuminance()

        Dim m, rg, npar As Short
        Dim Dp1!, Dp2!, Dm!
        Dim airmass! ' model
        ' Column rg of a..d gives the global model and column rg of a1..d1 the diffuse model; each
        ' result is irradiance times (a + b*Dp1 + c*cos Zs + d*ln Dm).
        Dim a() As Single = {96.63, 107.54, 98.73, 92.72, 86.73, 88.34, 78.63, 99.65}   'coefficients for model
        Dim b() As Single = {-0.47, 0.79, 0.7, 0.56, 0.98, 1.39, 1.47, 1.86}
        Dim c() As Single = {11.5, 1.79, 4.4, 8.36, 7.1, 6.06, 4.93, -4.46}
        Dim d() As Single = {-9.16, -1.19, -6.95, -8.31, -10.94, -7.6, -11.37, -3.15}
        Dim a1() As Single = {97.24, 107.22, 104.97, 102.39, 100.71, 106.42, 141.88, 152.23}
        Dim b1() As Single = {-0.46, 1.15, 2.96, 5.59, 5.94, 3.83, 1.9, 0.35}
        Dim c1() As Single = {12.0, 0.59, -5.53, -13.95, -22.75, -36.15, -53.24, -45.27}
        Dim d1() As Single = {-8.91, -3.95, -8.77, -13.9, -23.74, -28.83, -14.03, -7.98}

        ' Index 12 starts at zero, receives each monthly mean once and is divided by 12 after the
        ' loop.
        ghlumm(12) = 0.0
        dhlumm(12) = 0.0
        ghparm(12) = 0.0

        For m = 0 To 11
            dpm = DaysPerMonth(m)
            SetDay(dofy)
            ghlumm(m) = 0.0
            dhlumm(m) = 0.0
            ghparm(m) = 0.0
            npar = 0

            For dofm = 0 To dpm - 1
                dofy = dofm + tnr(m + 1, sy(m + 1))
                For hi = 0 To 23
                    SetHour(hi, True)
                    ' Only hours with hs above 0.017 and positive dh are modelled; all others get
                    ' zero luminance but still count in the monthly divisor.
                    If hs > 0.017 And dh(dofy, hi) > 0 Then
                        Dp1 = Exp(0.07 * td(dofy, hi) - 0.075)
                        Dp2 = 1.014 * (Zs ^ 3)

                        If SHF Then
                            ' The ratio grows with beam/diffuse: beam/diffuse = 0.5 and Zs = 1
                            ' give Dp2 = 1.014 and (1 + 0.5 + 1.014) / 2.014 ≈ 1.25, which falls
                            ' in bin rg = 2.
                            airmass = (1.0F + (BMh(dofy, hi) / Dkh(dofy, hi)) + Dp2) / (1.0F + Dp2)
                        Else
                            airmass = (1.0F + (Bm(dofy, hi) / dh(dofy, hi)) + Dp2) / (1.0F + Dp2)
                        End If
                        'Select parameter values
                        If airmass <= 1.065 Then
                            rg = 0
                        ElseIf airmass > 1.065 And airmass <= 1.23 Then
                            rg = 1
                        ElseIf airmass > 1.23 And airmass <= 1.5 Then
                            rg = 2
                        ElseIf airmass > 1.5 And airmass <= 1.95 Then
                            rg = 3
                        ElseIf airmass > 1.95 And airmass <= 2.8 Then
                            rg = 4
                        ElseIf airmass > 2.8 And airmass <= 4.5 Then
                            rg = 5
                        ElseIf airmass > 4.5 And airmass <= 6.2 Then
                            rg = 6
                        Else
                            rg = 7
                        End If
                        ' Dm scales diffuse by am over the day's I0; its logarithm enters both
                        ' luminance formulas, so it must be positive.
                        If SHF Then
                            Dm = Dkh(dofy, hi) * am / I0(dofy)
                        Else
                            Dm = dh(dofy, hi) * am / I0(dofy)
                        End If
                        If SHF Then
                            ghlum(dofy, hi) = Gkh(dofy, hi) * (a(rg) + b(rg) * Dp1 + c(rg) * Cos(Zs) + d(rg) * Log(Dm))
                            dhlum(dofy, hi) = Dkh(dofy, hi) * (a1(rg) + b1(rg) * Dp1 + c1(rg) * Cos(Zs) + d1(rg) * Log(Dm))
                        Else
                            ghlum(dofy, hi) = Gh(dofy, hi) * (a(rg) + b(rg) * Dp1 + c(rg) * Cos(Zs) + d(rg) * Log(Dm))
                            dhlum(dofy, hi) = dh(dofy, hi) * (a1(rg) + b1(rg) * Dp1 + c1(rg) * Cos(Zs) + d1(rg) * Log(Dm))
                        End If
                        ' Diffuse luminance is capped at the global value for the same hour.
                        If ghlum(dofy, hi) < dhlum(dofy, hi) Then dhlum(dofy, hi) = ghlum(dofy, hi)
                        ' par_model runs after the luminance values are set; npar counts the hours
                        ' it ran, so ghparm becomes zero for a month with none.
                        par_model()
                        npar = npar + 1
                    Else
                        ghlum(dofy, hi) = 0
                        dhlum(dofy, hi) = 0
                    End If
                    ghlumm(m) = ghlumm(m) + ghlum(dofy, hi)
                    dhlumm(m) = dhlumm(m) + dhlum(dofy, hi)

                    ' ghpar is added for every hour, lit or not, so the monthly sum includes
                    ' whatever ghpar holds for dark hours.
                    ghparm(m) = ghparm(m) + ghpar(dofy, hi)
                Next
            Next
            ghlumm(m) = ghlumm(m) / (dpm * 24)
            dhlumm(m) = dhlumm(m) / (dpm * 24)
            If npar > 0 Then ghparm(m) = ghparm(m) / (dpm * 24) Else ghparm(m) = 0.0

            ' The annual slot is skipped while it holds -999; otherwise the monthly means
            ' accumulate here.
            If ghlumm(12) <> -999 Then ghlumm(12) = ghlumm(12) + ghlumm(m)
            If dhlumm(12) <> -999 Then dhlumm(12) = dhlumm(12) + dhlumm(m)
            If ghparm(12) <> -999 Then ghparm(12) = ghparm(12) + ghparm(m)

        Next

        If ghlumm(12) <> -999 Then ghlumm(12) = ghlumm(12) / 12
        If dhlumm(12) <> -999 Then dhlumm(12) = dhlumm(12) / 12
        If ghparm(12) <> -999 Then ghparm(12) = ghparm(12) / 12

    End Sub


    ''' <summary>
    ''' Variant that widens tddmin/tddmax by 4 on each side and takes tmin and tmax from offsets 21
    ''' and 22 of each block. Its daily curve interpolates between the monthly tti values, anchored
    ''' at day 15.
    ''' </summary>
    Public Sub TaGenDayCs7()

        Static ah(36) As Short     'array used for rndstat for Tg generation
        Dim i, j, d, f1 As Short
        Dim sumti!, ra!, mit!, mat!, ssti!
        Dim randi!
        Dim tt1!(12), tti1!(12)
        Dim taint!(743)
        Dim ts As String
        f1 = FreeFile()
        Dim hh!(12)
        ' Rnd with a negative argument reseeds the VB generator, so the random sequence that
        ' follows repeats from run to run.
        randi = Rnd(-0.153)
        ttdistr_interpolate()
        ts = CStr(CLng(rdt(0)))
        'temperature offset calculations
        For i = 0 To 11
            ' Month i owns the 26 rdt values starting at i*26; the value at offset 11 minus tti(i)
            ' gives dtti, which is subtracted from the other values taken from that block.
            tti1(i) = rdt(11 + i * 26)
            dtti = tti1(i) - tti(i)         'temperature deviation fron the average  at individual months
            tddmin(i) = rdt(12 + i * 26) - dtti - 4
            tddmax(i) = rdt(13 + i * 26) - dtti + 4
            For j = 0 To 6
                tdm(j, i) = rdt(4 + j + i * 26) - dtti   'j=0 tmin, 1=tm1, 2=tm2, 3=tm3, 4=tm4, 5=tm, 6=tmax
            Next

            tdm(0, i) = rdt(21 + i * 26) - dtti
            tdm(6, i) = rdt(22 + i * 26) - dtti

            ' A value below -990 marks thmini as unset, and it is then filled from offset 23.
            If thmini(i) < -990 Then
                thmini(i) = rdt(23 + i * 26) - dtti

            End If

            ' When thmini is not at least 0.5 below tmin, tmin is re-extrapolated as 2*tdm(1) -
            ' tdm(2) and kept at or above thmini. For example, tdm(1) = 5, tdm(2) = 8 and thmini =
            ' 3 give 2, which is raised to 3. tdm(1) is lifted to thmini + 0.1 if it lies below.
            If thmini(i) > tdm(0, i) - 0.5 Then

                tdm(0, i) = tdm(1, i) - (tdm(2, i) - tdm(1, i))
                If tdm(0, i) < thmini(i) Then
                    tdm(0, i) = thmini(i)
                End If
                If tdm(1, i) < thmini(i) Then
                    tdm(1, i) = thmini(i) + 0.1
                End If
            End If
            If thmaxi(i) < -990 Then
                thmaxi(i) = rdt(24 + i * 26) - dtti
                ' Month 6 north of 30 and month 0 south of -30 gain 0.5 here when thmaxi was unset
                ' and another 0.5 below, so an unset value ends 1.0 higher.
                If latitude > 30 AndAlso i = 6 Then thmaxi(i) = thmaxi(i) + 0.5
                If latitude < -30 AndAlso i = 0 Then thmaxi(i) = thmaxi(i) + 0.5

            End If

            ' Mirrors the minimum rule: tmax becomes 2*tdm(5) - tdm(4), capped at thmaxi, and
            ' tdm(5) is pulled to thmaxi - 0.1 if it exceeds it.
            If thmaxi(i) < tdm(6, i) + 0.5 Then
                tdm(6, i) = tdm(5, i) + (tdm(5, i) - tdm(4, i))
                If tdm(6, i) > thmaxi(i) Then
                    tdm(6, i) = thmaxi(i)
                End If
                If tdm(5, i) > thmaxi(i) Then
                    tdm(5, i) = thmaxi(i) - 0.1
                End If
            End If

            If latitude > 30 Then

                If i = 6 Then thmaxi(i) = thmaxi(i) + 0.5
                If i = 0 Then thmini(i) = thmini(i) - 0
            End If
            If latitude < -30 Then
                If i = 0 Then thmaxi(i) = thmaxi(i) + 0.5
                If i = 6 Then thmini(i) = thmini(i) - 0


            End If
        Next
        ' rdt(317) and rdt(318) act on months 0 and 6, each shifted by that month's own dtti. When
        ' latrad > 0, month 0's tmin can only drop and month 6's tmax only rise; otherwise the
        ' slots and months swap roles.
        If latrad > 0 Then
            dtti = tti1(0) - tti(0)
            If rdt(317) - dtti < tdm(0, 0) Then tdm(0, 0) = rdt(317) - dtti
            ra = rdt(316) - dtti
            dtti = tti1(6) - tti(6)
            If rdt(318) - dtti > tdm(6, 6) Then tdm(6, 6) = rdt(318) - dtti
        Else
            dtti = tti1(6) - tti(6)
            If rdt(318) - dtti < tdm(0, 6) Then tdm(0, 6) = rdt(318) - dtti
            ra = rdt(316) - dtti
            dtti = tti1(0) - tti(0)
            If rdt(317) - dtti > tdm(6, 0) Then tdm(6, 0) = rdt(317) - dtti
        End If


        ' dtti is recomputed for each month: dpmm(i) ends equal to tdi(i), and the other four
        ' values are shifted by that same dtti.
        For i = 0 To 11
            dpmm(i) = rdt(25 + i * 26)
            dtti = dpmm(i) - tdi(i)
            dpmm(i) = dpmm(i) - dtti
            dpmi(i) = rdt(26 + i * 26) - dtti   'dpmm( ) modified, others not modified
            dpmx(i) = rdt(27 + i * 26) - dtti
            dpmmi(i) = rdt(28 + i * 26) - dtti
            dpmmx(i) = rdt(29 + i * 26) - dtti
        Next


        'tti calculations based on previous

        For i = 0 To 11
            ' tt1 copies tti before the loop below replaces it, with January repeated at index 12.
            tt1(i) = tti(i)
        Next
        tt1(12) = tt1(0)


        'all monthly average t_i (tti) are set to middle of each month

        For i = 0 To 11
            d = DaysPerMonth(i)
            For dofm = 0 To d - 1
                dofy = dofm + tnr(i + 1, sy(i + 1))
                ' From day 15 on, a day interpolates toward the next month's tti; earlier days
                ' interpolate back from the previous month. The span is the difference of two tnr
                ' offsets, and December and January wrap over 31 days. For example, tti(i) = 10,
                ' tti(i+1) = 14, span 31 and dofm = 20 give 10 + 5/31*4 ≈ 10.65.
                If dofm >= 15 Then
                    If i < 11 Then
                        taday(dofy) = (dofm - 15) / (tnr(i + 1, sy(i + 1)) - tnr(i, sy(i))) * (tti(i + 1) - tti(i)) + tti(i)
                    Else
                        taday(dofy) = (dofm - 15) / 31 * (tti(0) - tti(i)) + tti(i)
                    End If
                Else
                    ' tti(i - 1), and tti(0) for December, have already been replaced by their
                    ' interpolated means when read here, so the month order shapes the curve.
                    If i > 0 Then
                        taday(dofy) = (dofm - 15) / (tnr(i, sy(i)) - tnr(i - 1, sy(i - 1))) * (tti(i) - tti(i - 1)) + tti(i)
                    Else
                        taday(dofy) = (dofm - 15) / 31 * (tti(i) - tti(11)) + tti(i)
                    End If
                End If
            Next
            ' next daily Tai calculation

            mit = -50
            mat = 40
            ssti = 0.0
            Dim tempTav As Single = 0
            sumti = 0
            For dofm = 0 To d - 1
                dofy = dofm + tnr(i + 1, sy(i + 1))
                If taday(dofy) > mit Then mit = taday(dofy)
                If taday(dofy) < mat Then mat = taday(dofy)
                ssti = ssti + taday(dofy)
            Next
            ssti = ssti / d
            minti(i) = mat
            maxti(i) = mit
            ' tti(i) is replaced by the mean of the daily values just built, and minti and maxti
            ' by their extremes.
            tti(i) = ssti
        Next

    End Sub
    ''' <summary>
    ''' Prepares tdm, the limits and the dew point values as the day-15 variant does, but without
    ''' the ±4 widening or the offset 21/22 overrides. Its daily curve interpolates a per-month
    ''' anchor chosen from tdm rather than tti.
    ''' </summary>
    Public Sub TaGenDayCs()
        Static ai(36) As Short     'array used for rndstat for Tg generation
        Dim i, j, d, f1 As Short
        Dim sumti!, ra!, mit!, mat!, ssti!
        Dim randi!
        Dim tt1!(12), tti1!(12)
        Dim taint!(743)
        Dim ts As String
        f1 = FreeFile()
        Dim hh!(12)

        randi = Rnd(-0.153)
        ttdistr_interpolate()
        ts = CStr(CLng(rdt(0)))
        For i = 0 To 11
            tti1(i) = rdt(11 + i * 26)
            dtti = tti1(i) - tti(i)         'temperature deviation fron the average  at individual months
            ' Here tddmin and tddmax take the block values with no dtti shift and no margin.
            tddmin(i) = rdt(12 + i * 26)
            tddmax(i) = rdt(13 + i * 26)
            For j = 0 To 6    'j=0 tmin, 1=tm1, 2=tm2, 3=tm3, 4=tm4, 5=tm, 6=tmax
                tdm(j, i) = rdt(4 + j + i * 26) - dtti   'temperature at hours 2 (1), 7 (2), 10.5 (3), 12.5 (4), 14.5 (5), 17 (6), 21 (7) in tdm(0...6)
            Next

            If thmini(i) < -990 Then
                thmini(i) = rdt(23 + i * 26) - dtti
            End If

            If thmini(i) > tdm(0, i) - 0.5 Then
                tdm(0, i) = tdm(1, i) - (tdm(2, i) - tdm(1, i))
                If tdm(0, i) < thmini(i) Then
                    tdm(0, i) = thmini(i)    'If suggested minimal temperature (thmini) in the data is lower than estimated tmin then take the suggested one.
                End If
                If tdm(1, i) < thmini(i) Then tdm(1, i) = thmini(i) + 0.1
            End If

            If thmaxi(i) < -990 Then
                thmaxi(i) = rdt(24 + i * 26) - dtti
                If latitude > 30 AndAlso i = 6 Then thmaxi(i) = thmaxi(i) + 0.5
                If latitude < -30 AndAlso i = 0 Then thmaxi(i) = thmaxi(i) + 0.5
            End If

            If thmaxi(i) < tdm(6, i) + 0.5 Then
                tdm(6, i) = tdm(5, i) + (tdm(5, i) - tdm(4, i))
                If tdm(6, i) > thmaxi(i) Then
                    tdm(6, i) = thmaxi(i)
                End If
                If tdm(5, i) > thmaxi(i) Then
                    tdm(5, i) = thmaxi(i) - 0.1
                End If
            End If

            If latitude > 30 Then
                If i = 6 Then thmaxi(i) = thmaxi(i) + 0.5
                If i = 0 Then thmini(i) = thmini(i) - 0
            End If
            If latitude < -30 Then
                If i = 0 Then thmaxi(i) = thmaxi(i) + 0.5
                If i = 6 Then thmini(i) = thmini(i) - 0
            End If
        Next
        If latrad > 0 Then
            dtti = tti1(0) - tti(0)
            If rdt(317) - dtti < tdm(0, 0) Then tdm(0, 0) = rdt(317) - dtti
            ra = rdt(316) - dtti
            dtti = tti1(6) - tti(6)
            If rdt(318) - dtti > tdm(6, 6) Then tdm(6, 6) = rdt(318) - dtti
        Else
            dtti = tti1(6) - tti(6)
            If rdt(318) - dtti < tdm(0, 6) Then tdm(0, 6) = rdt(318) - dtti
            ra = rdt(316) - dtti
            dtti = tti1(0) - tti(0)
            If rdt(317) - dtti > tdm(6, 0) Then tdm(6, 0) = rdt(317) - dtti
        End If

        For i = 0 To 11
            dpmm(i) = rdt(25 + i * 26)
            dtti = dpmm(i) - tdi(i)
            dpmm(i) = dpmm(i) - dtti
            dpmi(i) = rdt(26 + i * 26) - dtti   'dpmm( ) modified, others not modified
            dpmx(i) = rdt(27 + i * 26) - dtti
            dpmmi(i) = rdt(28 + i * 26) - dtti
            dpmmx(i) = rdt(29 + i * 26) - dtti
        Next


        'tti calculations based on previous

        For i = 0 To 11
            tt1(i) = tti(i)
        Next
        tt1(12) = tt1(0)

        'then daily temperature cycle calculations based on tdm

        For i = 0 To 11
            ' The anchor depends on ghi(i): above 180 it is tdm(4), above 90 tdm(3), otherwise
            ' tdm(2), so ghi = 120 selects tdm(3). hh(12) repeats January so that December can
            ' interpolate forward.
            If ghi(i) > 180 Then
                hh(i) = tdm(4, i)
            Else
                If ghi(i) > 90 Then
                    hh(i) = tdm(3, i)
                Else
                    hh(i) = tdm(2, i)
                End If
            End If
        Next
        hh(12) = hh(0)

        For i = 0 To 11
            d = DaysPerMonth(i)
            For dofm = 0 To d - 1
                dofy = dofm + tnr(i + 1, sy(i + 1))
                ' From day 14 on, the curve heads toward hh(i + 1) over the next pair of tnr
                ' offsets. For December this reads hh(12) and tnr(13, ...), so tnr must have that
                ' row. Before day 14 the curve comes back from hh(i - 1), and January wraps to
                ' hh(11).
                If dofm >= 14 Then
                    taday(dofy) = (dofm - 14) / (tnr(i + 2, sy(i + 2)) - tnr(i + 1, sy(i + 1))) * (hh(i + 1) - hh(i)) + hh(i)
                Else
                    If i > 0 Then
                        taday(dofy) = (dofm - 14) / (tnr(i + 1, sy(i + 1)) - tnr(i, sy(i))) * (hh(i) - hh(i - 1)) + hh(i)
                    Else
                        taday(dofy) = (dofm - 14) / (tnr(i + 1, sy(i + 1)) - tnr(i, sy(i))) * (hh(i) - hh(11)) + hh(i)
                    End If
                End If
            Next

            mit = -50
            mat = 40
            ssti = 0.0
            Dim tempTav As Single = 0
            sumti = 0
            For dofm = 0 To d - 1
                dofy = dofm + tnr(i + 1, sy(i + 1))
                If taday(dofy) > mit Then mit = taday(dofy)
                If taday(dofy) < mat Then mat = taday(dofy)
                ssti = ssti + taday(dofy)
            Next
            ssti = ssti / d
            minti(i) = mat
            maxti(i) = mit
            ' Replacing tti here does not feed back into the interpolation, which reads only hh.
            tti(i) = ssti
        Next

    End Sub

End Module
