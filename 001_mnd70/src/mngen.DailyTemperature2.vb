' Generates a daily mean temperature for every day of the year into taday, then each month's
' lowest and highest day into minti and maxti. Monthly statistics come from rdt in blocks of 26
' values per month and are shifted so they agree with the current monthly means in tti. For each
' month, a random walk of day-to-day changes, with mean and spread chosen from ghdm, decides which
' days are warm and which are cold. The days are then ranked and given values interpolated from
' the seven tdm levels. Finally the coldest four days of January (north) or July (south) are
' pulled toward taj.
Imports System.Math

Partial Module mngen

    ''' <summary>
    ''' Reads module state (rdt, tti, tdi, ghdm, ghi, GHmaxDy, tnr, sy, latitude, latrad), which
    ''' must be filled before the call. Overwrites tdm, thmini, thmaxi, the dpm arrays, taday, minti
    ''' and maxti.
    ''' </summary>
    Public Sub TaGenDay2()

        '' Local variables
        Dim mean_today, sd_today, dta, dt1aa As Single
        Dim dayspm, sa, j, k, i As Short
        Dim tempmax, temp_average_month, tempmin, tem_min_month_sum, rndtemp, max_slope, no_tscal, sd_prev As Single
        Dim dmonth(), wmaesla(), smaesla() As Single
        Dim no_slope, diff_tempav As Single
        Dim dtem(), dt1() As Single
        Dim dfi, tem_sum As Single
        Dim tdftam(), tremp(), hea() As Single
        Dim taj As Single
        Dim tmean(), dtti1() As Single
        Dim stamin As String
        Dim mean_prev As Single
        Dim wbesla(), sbesla() As Single
        Dim kk() As Integer
        Dim zz(), ytemp() As Single
        Dim tae_mean As Single
        Dim off_set As Short
        Dim ty() As Single
        Dim whole_gap As Single
        Dim min_day As Short
        '' End of main variables

        Static ag(36) As Short

        ReDim tmean(12)
        ReDim dtti1(12)
        ReDim hea(743)
        sa = FreeFile()

        ReDim dmonth(12)
        ReDim dt1(12)
        ReDim dtem(12)
        ReDim tremp(12)
        ReDim tdftam(12)
        ReDim smaesla(12)
        ReDim wmaesla(12)
        ReDim sbesla(12)
        ReDim wbesla(12)

        ' Rnd with a negative argument reseeds Visual Basic's generator from that value, so later
        ' Rnd draws repeat from run to run.
        rndtemp = Rnd(-0.153)

        ttdistr_interpolate()

        stamin = CStr(CLng(rdt(0)))

        For i = 0 To 11
            dtti1(i) = rdt(12 + i * 26 - 1)
            ' dtti is the offset between the file's monthly mean and tti(i), and every value read
            ' for the month is reduced by it. For example, a file mean of 5.0 with tti 6.0 gives
            ' dtti = -1, which raises all values by 1.
            dtti = dtti1(i) - tti(i)
            dmonth(i) = rdt(21 + i * 26 - 1)
            tddmin(i) = rdt(13 + i * 26 - 1)
            tddmax(i) = rdt(14 + i * 26 - 1)

            'rdt(4 + k + i * 26) is the data read from the data file
            'mean values per month for tded(1-7)
            For k = 0 To 6
                ' The seven tdm levels of month i sit at block offsets 4 to 10, are shifted like
                ' the mean, and later become the rank values of the days.
                tdm(k, i) = rdt(4 + k + i * 26) - dtti
            Next k

            ' A value below -998 marks an unset minimum, and it is also reloaded from the file
            ' whenever imp_tdist is False.
            If thmini(i) < -998 Or imp_tdist = False Then
                thmini(i) = rdt(15 + i * 26 - 1) - dtti
            End If
            'correct possible errors in data for tded(1) (centred between t0 and td2), corrected if necessary
            If thmini(i) > (tdm(0, i) - 0.5) Then
                ' The lowest level is extrapolated linearly from the next two. For example, tdm1 =
                ' 2 and tdm2 = 3 give tdm0 = 1, which is then kept at or above thmini.
                tdm(0, i) = tdm(1, i) - (tdm(2, i) - tdm(1, i))
                If tdm(0, i) < thmini(i) Then tdm(0, i) = thmini(i)
                If tdm(1, i) < thmini(i) Then tdm(1, i) = thmini(i) + 0.1
            End If

            If thmaxi(i) < -998 Or imp_tdist = False Then
                thmaxi(i) = rdt(16 + i * 26 - 1) - dtti
                ' In July north of 30° and January south of -30°, the file maximum gets 0.5 added
                ' here.
                If latitude > 30 AndAlso i = 6 Then
                    thmaxi(i) = thmaxi(i) + 0.5
                End If
                If latitude < -30 AndAlso i = 0 Then
                    thmaxi(i) = thmaxi(i) + 0.5
                End If
            End If

            'correct possible errors in data for tded(7) (centred between td6 and t0 of the next year), corrected if necessary
            If thmaxi(i) < (tdm(6, i) + 0.5) Then
                ' This mirrors the minimum check: the top level is extrapolated from levels 4 and
                ' 5 and capped at thmaxi.
                tdm(6, i) = tdm(5, i) + (tdm(5, i) - tdm(4, i))
                If tdm(6, i) > thmaxi(i) Then tdm(6, i) = thmaxi(i)
                If tdm(5, i) > thmaxi(i) Then tdm(5, i) = thmaxi(i) - 0.1
            End If
            'modifications of MIN and MAX temperatures for the northern hemisphere
            If latitude > 30 Then
                ' This applies whatever the source of thmaxi, so a July maximum just loaded from
                ' the file ends 1.0 above the file value.
                If i = 6 Then thmaxi(i) = thmaxi(i) + 0.5
                If i = 0 Then thmini(i) = thmini(i) - 0.0
            End If
            'modifications of MIN and MAX temperatures for the southern hemisphere
            If latitude < -30 Then
                If i = 0 Then thmaxi(i) = thmaxi(i) + 0.5
                If i = 6 Then thmini(i) = thmini(i) - 0.0
            End If

            ' These four per-month values are the means and spreads of the day-to-day change,
            ' chosen later by the ghdm test.
            wbesla(i) = rdt(17 + i * 26 - 1)
            wmaesla(i) = rdt(18 + i * 26 - 1)
            sbesla(i) = rdt(19 + i * 26 - 1)
            smaesla(i) = rdt(20 + i * 26 - 1)
        Next i

        ' The three values after the monthly blocks use the January or July shift. They can lower
        ' the bottom level of the cold month and raise the top level of the warm month, never the
        ' reverse.
        If latrad > 0 Then
            dtti = dtti1(0) - tti(0)
            If rdt(317) - dtti < tdm(0, 0) Then tdm(0, 0) = rdt(317) - dtti
            ' taj is the reference for the coldest four-day mean in the final correction, and it
            ' uses the same shift as the cold month.
            taj = rdt(316) - dtti
            dtti = dtti1(6) - tti(6)
            If rdt(318) - dtti > tdm(6, 6) Then tdm(6, 6) = rdt(318) - dtti
        Else
            dtti = dtti1(6) - tti(6)
            If rdt(318) - dtti < tdm(0, 6) Then tdm(0, 6) = rdt(318) - dtti
            taj = rdt(316) - dtti
            dtti = dtti1(0) - tti(0)
            If rdt(317) - dtti > tdm(6, 0) Then tdm(6, 0) = rdt(317) - dtti
        End If

        'dpmm, dpmi, dpmx, dpmmi and dpmmx store average values read from the data file for each month
        For i = 0 To 11
            ' With this dtti, dpmm(i) comes out equal to tdi(i), and the other four values keep
            ' their distance from the file mean.
            dtti = rdt(25 + i * 26) - tdi(i)
            dpmm(i) = rdt(25 + i * 26) - dtti
            dpmi(i) = rdt(26 + i * 26) - dtti
            dpmx(i) = rdt(27 + i * 26) - dtti
            dpmmi(i) = rdt(28 + i * 26) - dtti
            dpmmx(i) = rdt(29 + i * 26) - dtti
        Next i

        'monthly mean temperatures, month 12 has the same value as month 1
        For i = 0 To 11
            tmean(i) = tti(i)
        Next i
        ' tmean(12) lets December pair with January when the month-end target (tmean(i) +
        ' tmean(i+1)) / 2 is formed.
        tmean(12) = tmean(0)

        'generate temperatures for all the months (12 months, Jan to Dec)
        For i = 0 To 11

            'get the days per month
            dayspm = Sonne.DaysPerMonth(i)

            tem_sum = 0

            For dofm = 0 To dayspm - 1
                ' tnr(i+1, sy(i+1)) gives the day-of-year index of the month's first day.
                dofy = dofm + tnr(i + 1, sy(i + 1))

                'mean and deviation of the daily change for the actual day
                If ghdm(dofy) >= 1 And ghdm(dofy) > 0.8 * GHmaxDy(dofy) Then
                    ' Only days passing both radiation tests pick new values. Otherwise mean_today
                    ' and sd_today keep the previous day's values, and they start at zero.
                    If ghdm(dofy) > 0.5 * ghi(i) Then
                        mean_today = sbesla(i) / 24
                        sd_today = smaesla(i) / 24
                    Else
                        mean_today = wbesla(i) / 24
                        sd_today = wmaesla(i) / 24
                    End If
                End If

                'mean and deviation of the daily change for the previous day
                If dofy > 0 Then
                    ' The step uses the average of today's and yesterday's statistics, so a single
                    ' day's classification only half changes the drift.
                    If ghdm(dofy - 1) > 0.5 * ghi(i) Then
                        mean_prev = sbesla(i) / 24
                        sd_prev = smaesla(i) / 24
                    Else
                        mean_prev = wbesla(i) / 24
                        sd_prev = wmaesla(i) / 24
                    End If
                    dta = (mean_today + mean_prev) / 2
                    dt1aa = (sd_today + sd_prev) / 2
                End If

                'gauss normal distribution between +/- standard deviation
                If ghdm(dofy) > 0 Then
                    ' Days with ghdm of 0 or below get a change with no drift term, only the
                    ' random spread.
                    no_tscal = dta + mnd_math.Gauss() * dt1aa
                Else
                    no_tscal = mnd_math.Gauss() * dt1aa
                End If

                'change from one day to the next is added to the temperature of the previous day
                If dofy > 0 Then
                    ' The /24 above and the *24 here cancel, so the step is in the file's daily
                    ' units. Each day builds on the day before, across month boundaries too.
                    taday(dofy) = taday(dofy - 1) + no_tscal * 24
                Else
                    ' The very first day of the year starts from December's mean.
                    taday(dofy) = tti(11)
                End If
            Next

            'deviation of the generated temperature from the mean of the monthly values
            diff_tempav = taday(dofy - 1) - (tmean(i) + tmean(i + 1)) / 2

            ' The tolerance widens to 4 when adjacent monthly means differ by more than 4 or the
            ' spread is large.
            If Abs(tmean(i) - tmean(i + 1)) > 4 Or dt1aa > 3 Then
                dfi = 4
            Else
                dfi = 2
            End If

            If Abs(diff_tempav) > dfi Then

                'removes a proportion of the deviation from each day in month
                If diff_tempav > dfi Then
                    ' After the loop dofm equals dayspm. For example, a deviation of 5 with dfi 2
                    ' over 30 days gives a slope of 0.1, so the last day drops by 2.9. The trend
                    ' leaves day 0 untouched.
                    max_slope = (diff_tempav - dfi) / dofm
                Else
                    max_slope = (diff_tempav + dfi) / dofm
                End If

                tem_sum = 0
                For dofm = 0 To dayspm - 1
                    dofy = dofm + tnr(i + 1, sy(i + 1))
                    no_slope = 0
                    taday(dofy) = taday(dofy) - max_slope * dofm
                    tem_sum += taday(dofy)
                Next
            End If

            tempmin = 50
            tempmax = -90
            ReDim ytemp(30)
            ReDim zz(30)
            ReDim kk(30)

            ' ytemp holds the month's values in rank order, from the lowest tdm level at slot 0 to
            ' the highest at the last slot.
            ytemp(0) = tdm(0, i)
            ytemp(dayspm - 1) = tdm(6, i)

            'temperatures for the days of the month by interpolation between the tded values
            For dofm = 0 To dayspm - 1
                dofy = dofm + tnr(i + 1, sy(i + 1))

                If dofm = 1 Then
                    ytemp(dofm) = (tdm(0, i) + tdm(1, i)) / 2
                End If

                If dofm = 2 Then ytemp(dofm) = tdm(1, i)

                ' For example, slot 3 is tdm1 × 2/3 + tdm2 × 1/3, a straight line from slot 2 to
                ' slot 5.
                If dofm > 2 And dofm < 5 Then ytemp(dofm) = tdm(1, i) * ((5 - dofm) / 3) + tdm(2, i) * ((dofm - 2) / 3)

                If dofm = 5 Then ytemp(dofm) = tdm(2, i)

                ' The anchors are tdm3 at slot 15 in both long layouts, then tdm4 at 25 and tdm5
                ' at 28 for 31 days, or 24 and 27 for 30 days. The slot before last is always the
                ' midpoint of tdm5 and tdm6.
                If dayspm > 29 Then
                    If dofm > 5 And dofm < 15 Then ytemp(dofm) = tdm(2, i) * ((15 - dofm) / 10) + tdm(3, i) * ((dofm - 5) / 10)
                    If dofm = 15 Then ytemp(dofm) = tdm(3, i)
                    If dayspm = 31 Then
                        If dofm > 15 And dofm < 25 Then ytemp(dofm) = tdm(3, i) * ((25 - dofm) / 10) + tdm(4, i) * ((dofm - 15) / 10)
                        If dofm = 25 Then ytemp(dofm) = tdm(4, i)
                        If dofm > 25 And dofm < 28 Then ytemp(dofm) = tdm(4, i) * ((28 - dofm) / 3) + tdm(5, i) * ((dofm - 25) / 3)
                        If dofm = 28 Then ytemp(dofm) = tdm(5, i)
                        If dofm = 29 Then ytemp(dofm) = (tdm(5, i) + tdm(6, i)) / 2
                    Else
                        If dofm > 15 And dofm < 24 Then ytemp(dofm) = tdm(3, i) * ((24 - dofm) / 9) + tdm(4, i) * ((dofm - 15) / 9)
                        If dofm = 24 Then ytemp(dofm) = tdm(4, i)
                        If dofm > 24 And dofm < 27 Then ytemp(dofm) = tdm(4, i) * ((27 - dofm) / 3) + tdm(5, i) * ((dofm - 24) / 3)
                        If dofm = 27 Then ytemp(dofm) = tdm(5, i)
                        If dofm = 28 Then ytemp(dofm) = (tdm(5, i) + tdm(6, i)) / 2
                    End If

                Else 'months with less than 30 days - february
                    ' In short months tdm3 falls at slot 14 and tdm4 at 23, and the midpoint slots
                    ' 24 and 26 bracket tdm5 at 25.
                    If dofm > 5 And dofm < 14 Then ytemp(dofm) = tdm(2, i) * ((14 - dofm) / 9) + tdm(3, i) * ((dofm - 5) / 9)
                    If dofm = 14 Then ytemp(dofm) = tdm(3, i)
                    If dofm > 14 And dofm < 23 Then ytemp(dofm) = tdm(3, i) * ((23 - dofm) / 9) + tdm(4, i) * ((dofm - 14) / 9)
                    If dofm = 23 Then ytemp(dofm) = tdm(4, i)
                    If dofm = 24 Then ytemp(dofm) = (tdm(4, i) + tdm(5, i)) * 0.5
                    If dofm = 25 Then ytemp(dofm) = tdm(5, i)
                    If dofm = 26 Then ytemp(dofm) = (tdm(5, i) + tdm(6, i)) / 2
                End If
            Next

            zz(0) = -100

            'sorting the days of the month by their generated temperature
            For j = 0 To dayspm - 1
                ' This is a selection by repeated minimum. zz(j) is the smallest temperature
                ' strictly above zz(j-1), and kk(j) is its day within the month. Because the test
                ' is strict, two days with the same temperature yield only one entry; the unfilled
                ' later slots keep kk = 0.
                zz(j) = 100
                For k = 0 To dayspm - 1
                    dofy = k + tnr(i + 1, sy(i + 1))

                    If j > 0 Then
                        'next higher temperature above the previous minimum
                        If taday(dofy) < zz(j) And taday(dofy) > zz(j - 1) Then
                            zz(j) = taday(dofy)
                            kk(j) = k
                        End If
                    ElseIf taday(dofy) < zz(j) Then
                        zz(j) = taday(dofy)
                        kk(j) = k
                    End If
                Next k
            Next j

            For k = 0 To dayspm - 1
                If kk(k) < 0 Then kk(k) = 0
            Next k

            'the interpolated temperatures are assigned to the days in the order of their generated temperatures
            For dofm = 0 To dayspm - 1
                ' The j-th coldest generated day receives ytemp(j). The random walk thus sets only
                ' the order of the days, and the values follow the tdm distribution.
                taday(kk(dofm) + tnr(i + 1, sy(i + 1))) = ytemp(dofm)
            Next

            'corrections for the minimum temperature of the coldest month
            If i = 0 And latrad > 0 Or i = 6 And latrad < 0 Then

                min_day = 0
                ReDim ty(30)
                whole_gap = 100

                ' Day 181 is July 1 in a 365-day year, the day-of-year index of the southern cold
                ' month.
                If i = 6 Then
                    off_set = 181
                Else
                    off_set = 0
                End If

                ' Each window j..j+3 lies inside the month, and min_day is its starting day of
                ' year.
                For j = 0 + off_set To dayspm - 4 + off_set

                    ty(j - off_set) = (taday(j) + taday(j + 1) + taday(j + 2) + taday(j + 3)) / 4

                    If ty(j - off_set) < whole_gap Then
                        whole_gap = ty(j - off_set)
                        min_day = j
                    End If
                Next j

                ' For example, a coldest window mean of -8 with taj = -10 gives tae_mean = 2.
                ' Deviations of 0.25 or less, or exactly 1, are left unchanged.
                tae_mean = whole_gap - taj
                If Abs(tae_mean) > 0.25 And Abs(tae_mean) < 1 Then

                    For j = 0 To 3
                        If latrad > 0 Then
                            ' A day already equal to the bottom level is not shifted, and shifted
                            ' days are floored at that level.
                            If tdm(0, 0) <> taday(j + min_day) Then
                                taday(j + min_day) = taday(j + min_day) - tae_mean
                            End If

                            If taday(j + min_day) < tdm(0, 0) Then
                                taday(j + min_day) = tdm(0, 0)
                            End If
                        Else
                            If tdm(0, 6) <> taday(j + min_day) Then
                                taday(j + min_day) = taday(j + min_day) - tae_mean
                            End If

                            If taday(j + min_day) < tdm(0, 6) Then
                                taday(j + min_day) = tdm(0, 6)
                            End If
                        End If
                    Next j

                ElseIf Abs(tae_mean) > 1 Then

                    If latrad > 0 Then
                        For j = 0 To 3
                            If tdm(0, 0) <> taday(j + min_day) Then
                                taday(j + min_day) = taday(j + min_day) - tae_mean
                            End If
                            If taday(j + min_day) < tdm(0, 0) Then
                                taday(j + min_day) = tdm(0, 0)
                            End If
                        Next j

                        ' For larger deviations, four neighbouring days get the opposite shift,
                        ' capped at the top level, to keep the month's total near its value. The
                        ' neighbours lie before the window when it starts after day 15, and after
                        ' it otherwise.
                        If min_day > 15 Then
                            For j = 0 To 3
                                If taday(j + min_day - 4) <> tdm(6, 0) Then
                                    taday(j + min_day - 4) = taday(j + min_day - 4) + tae_mean
                                End If
                                If taday(j + min_day - 4) > tdm(6, 0) Then taday(j + min_day - 4) = tdm(6, 0)
                            Next j
                        Else
                            For j = 0 To 3
                                If taday(j + min_day + 4) <> tdm(6, 0) Then
                                    taday(j + min_day + 4) = taday(j + min_day + 4) + tae_mean
                                End If
                                If taday(j + min_day + 4) > tdm(6, 0) Then taday(j + min_day + 4) = tdm(6, 0)
                            Next j
                        End If
                    Else
                        For j = 0 To 3
                            If tdm(0, 6) <> taday(j + min_day) Then
                                taday(j + min_day) = taday(j + min_day) - tae_mean
                            End If
                            If taday(j + min_day) < tdm(0, 6) Then taday(j + min_day) = tdm(0, 6)
                        Next j

                        ' 196 is 181 + 15, the same mid-month rule counted from July 1.
                        If min_day > 196 Then
                            For j = 0 To 3
                                If taday(j + min_day - 4) <> tdm(6, 6) Then taday(j + min_day - 4) = taday(j + min_day - 4) + tae_mean
                                If taday(j + min_day - 4) > tdm(6, 6) Then taday(j + min_day - 4) = tdm(6, 6)
                            Next j
                        Else
                            For j = 0 To 3
                                If taday(j + min_day + 4) <> tdm(6, 6) Then taday(j + min_day + 4) = taday(j + min_day + 4) + tae_mean
                                If taday(j + min_day + 4) > tdm(6, 6) Then taday(j + min_day + 4) = tdm(6, 6)
                            Next j
                        End If
                    End If
                End If
            End If

            ' The start values -50 and 40 act as bounds. If every day is below -50, maxti stays
            ' -50, and if every day is above 40, minti stays 40.
            tempmax = -50
            tempmin = 40
            tem_sum = 0
            tem_min_month_sum = 0
            temp_average_month = 0

            For dofm = 0 To dayspm - 1
                dofy = tnr(i + 1, sy(i + 1)) + dofm
                If taday(dofy) > tempmax Then tempmax = taday(dofy)
                If taday(dofy) < tempmin Then tempmin = taday(dofy)
                tem_sum += taday(dofy)
            Next

            'minimum and maximum values of each month
            minti(i) = tempmin
            ' These hold the extremes of the final adjusted days, after the coldest-window
            ' correction.
            maxti(i) = tempmax
        Next i

    End Sub

End Module
