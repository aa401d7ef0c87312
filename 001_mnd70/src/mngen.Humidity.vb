' Generates hourly dewpoint, relative humidity and pressure for a year held in shared module
' arrays, then derives hourly and monthly humidity quantities and their annual means. Months are
' handled one at a time. Unless imported dewpoints are used, a daily target humidity is built from
' the monthly mean, rain, ktdy, a five-column bew average and random noise. That target becomes an
' anchor dewpoint at hour tat(dofy); hourly values are interpolated between neighbouring anchors,
' and the month is repeated until its mean dewpoint lies within 2 of tdi(n), then fine-shifted to
' within 0.1. Pressure comes from a barometric height formula, and mixing ratio, Tpsychro output
' and enthalpy are summed into monthly slots 0 to 11 and annual slot 12. The ta, td, rh, rr_dy,
' ktdy and related day arrays must be filled before the call.
Partial Module mngen
    Sub HumidGen()
        Dim d As Short
        Dim i, j, k As Single
        Dim l, m As Short
        Dim o, am As Single
        Dim n, mon As Short
        Dim presMean, presDay, presPrev, presNext As Single
        Dim rhRand, rhDay, rhNext As Single
        Dim nHours As Short
        Dim rhBase As Single
        Dim corr As Single
        Dim tdMax, tdMaxMean, tdMin, tdMinMean As Single
        Dim tdDay, tdPrev, tdNext As Single
        Dim sunCorr As Boolean
        Dim iter As Short
        Dim addNoise As Boolean
        Dim useTrend As Boolean
        Dim nMeas As Short
        Dim diff As Single
        Dim wgt As Single
        Dim sumTd As Single
        Dim tdHour As Single
        Dim tdLast As Single
        Dim rndMax As Single
        Dim gMax As Single
        Dim noisePrev As Single
        Dim noise, gNew, rhHour, tdCorr As Single
        ' noisePrev and tdLast persist for the whole call, so the hourly noise and the 4-degree
        ' step limit chain across day, month and iteration boundaries; tdLast = -999 keeps the
        ' step limit off until the first hour is generated.
        noisePrev = 0
        tdLast = -999
        sunCorr = True
        addNoise = True
        ' rndMax and o bound the uniform daily humidity noise: (rndMax - o) * Rnd() + o spans -12
        ' up to just under 12, since Rnd returns values in [0, 1).
        rndMax = 12
        o = -12
        useTrend = True
        ' gMax and am only scale the Gaussian hourly noise, giving 0.3 * (1 - (-1)) = 0.6 times
        ' each Gauss draw.
        gMax = 1
        am = -1
        ' Rnd with a negative argument reseeds the generator from that argument, so the later Rnd
        ' draws repeat the same sequence from run to run.
        rhRand = Rnd(-0.153)
        n = 0
        ' Monthly relative humidity is recomputed from monthly dewpoint and air temperature for
        ' all 13 slots; slot 12 is overwritten just below, while slots 0 to 11 feed rhBase.
        Do Until n > 12
            rhi(n) = rhcalc(tdi(n), tti(n))
            n = n + 1
        Loop
        d = 1
        ' Slot 12 of each monthly array becomes an annual accumulator: months add into it and the
        ' end of the routine divides by 12, unless a month marks it -999.
        tdi(12) = 0
        rhi(12) = 0
        mxmon(12) = 0
        tsi(12) = 0
        tpsi(12) = 0
        enthmon(12) = 0
        ppi(12) = 0
        presMean = 1013 * (1 - 6.5 * (altitude / 1000) / (tti(12) + 288.15)) ^ 5.264
        n = 0
        ' Months run 0 to 11; l is the month length and bounds every day loop, and the month's
        ' day-of-year range starts at tnr(n + 1, sy(n + 1)).
        Do Until n > 11
            mon = n
            l = DaysPerMonth(n)
            ' Humidity is generated unless STyp is 6 with imp_td set; even then it is generated
            ' when rh at hour 12 of days 0, 100, 200 and 300 is negative in all four. Not binds
            ' only to the first group, so the second group alone is enough to enter this branch.
            If Not (STyp = 6 And imp_td) Or (rh(0, 12) < 0 And rh(100, 12) < 0 And rh(200, 12) < 0 And rh(300, 12) < 0) Then
                ' A monthly dewpoint outside -80 to 50 is replaced by one derived from monthly
                ' temperature and humidity, so the target used for diff is in a usable range.
                If tdi(n) < -80 Or tdi(n) > 50 Then
                    tdi(n) = TdfRH(tti(n), rhi(n))
                End If
                ' i is an offset added to rhBase by the outer correction loop; iter counts
                ' repeats, at most 20 before the loop stops.
                i = 0
                iter = 0
                Do
                    ' Base daily humidity maps the monthly value linearly and clamps it to 30..95;
                    ' for rhi = 60 and i = 0 it is 0.79 * 60 + 23 = 70.4.
                    rhBase = 0.79 * rhi(n) + 23 + i
                    If rhBase > 95 Then
                        rhBase = 95
                    End If
                    If rhBase < 30 Then
                        rhBase = 30
                    End If
                    ' For STyp 6, a ktm below 0.01 is replaced by the ratio ghi/ghex, or 0 when
                    ' ghex is not positive, because the day rules below treat ktm below 0.01
                    ' specially.
                    If (STyp = 6) And ktm(n) < 0.01 Then
                        If ghex(n) > 0 Then
                            ktm(n) = ghi(n) / ghex(n)
                        Else
                            ktm(n) = 0
                        End If
                    End If
                    dofm = 1
                    ' sumTd and nHours give the mean over all hours with air temperature; nMeas
                    ' counts hours kept from measured data, so a mostly measured STyp 6 month can
                    ' skip the correction.
                    sumTd = 0
                    nHours = 0
                    nMeas = 0
                    For dofm = 0 To l - 1
                        dofy = dofm + tnr(n + 1, sy(n + 1))
                        ' Days with ktdy below 0.01, or months with ktm below 0.01, get a fixed 90
                        ' without the bew, rain or noise adjustments; other days start from
                        ' rhBase.
                        If ktdy(dofy) < 0.01 Or ktm(n) < 0.01 Then
                            rhDay = 90
                        Else
                            rhDay = rhBase
                            ' When the mean of the day's five bew columns is above 5 the target
                            ' drops 5, otherwise it rises 5; rhBase 70.4 gives 65.4 or 75.4.
                            If (bew(dofy, 0) + bew(dofy, 1) + bew(dofy, 2) + bew(dofy, 3) + bew(dofy, 4)) / 5 > 5 Then
                                rhDay = rhDay - 5
                                If rhDay < 25 Then
                                    rhDay = 25
                                End If
                                If rhDay > 90 Then
                                    rhDay = 90
                                End If
                            Else
                                rhDay = rhDay + 5
                                If rhDay > 95 Then
                                    rhDay = 95
                                End If
                                If rhDay < 25 Then
                                    rhDay = 25
                                End If
                            End If
                            ' More than 5 of rain after a dry day adds 6, after a day with 5 or
                            ' more adds 12. From day 3 on, a dry day after two dry days with ktdy
                            ' * ghexdy above 100 subtracts 4; on day 2 one such prior day
                            ' subtracts 3; on days 0 and 1 a dry day alone subtracts 2.
                            If dofy > 1 Then
                                If rr_dy(dofy) > 5 And rr_dy(dofy - 1) = 0 Then
                                    rhDay = rhDay + 6
                                    If rhDay > 95 Then
                                        rhDay = 95
                                    End If
                                End If
                                If rr_dy(dofy) > 5 And rr_dy(dofy - 1) >= 5 Then
                                    rhDay = rhDay + 12
                                    If rhDay > 95 Then
                                        rhDay = 95
                                    End If
                                End If
                                If dofy > 2 Then
                                    If rr_dy(dofy) = 0 And rr_dy(dofy - 1) = 0 And ktdy(dofy - 1) * ghexdy(dofy - 1) > 100 And rr_dy(dofy - 2) = 0 And ktdy(dofy - 2) * ghexdy(dofy - 2) > 100 Then
                                        rhDay = rhDay - 4
                                        If rhDay < 20 Then
                                            rhDay = 20
                                        End If
                                    End If
                                Else
                                    If rr_dy(dofy) = 0 And rr_dy(dofy - 1) = 0 And ktdy(dofy - 1) * ghexdy(dofy - 1) > 100 Then
                                        rhDay = rhDay - 3
                                        If rhDay < 20 Then
                                            rhDay = 20
                                        End If
                                    End If
                                End If
                            Else
                                If rr_dy(dofy) = 0 Then
                                    rhDay = rhDay - 2
                                    If rhDay < 20 Then
                                        rhDay = 20
                                    End If
                                End If
                            End If
                            ' Uniform noise within -12..12 is added per day; draw order matters
                            ' because rhNext below also consumes Rnd.
                            If addNoise = True Then
                                rhRand = (rndMax - o) * Rnd() + o
                                rhDay = rhDay + rhRand
                            End If
                        End If
                        ' Whatever path was taken, rhDay ends in 25..97; the fixed 90 is left
                        ' unchanged.
                        If rhDay > 97 Then
                            rhDay = 97
                        End If
                        If rhDay < 25 Then
                            rhDay = 25
                        End If
                        ' Only the first day of the year computes its anchor dewpoint here. A
                        ' measured dewpoint inside -50..50 at hour tat(dofy) is kept; otherwise it
                        ' is derived from rhDay and the temperature at that hour, then the hour
                        ' before or after, and finally a monthly temperature minus 5.
                        If dofy = 0 Then
                            If ta(dofy, tat(dofy)) <> -999 Then
                                If td(dofy, tat(dofy)) > -50 And td(dofy, tat(dofy)) < 50 Then
                                    tdDay = td(dofy, tat(dofy))
                                Else
                                    tdDay = TdfRH(ta(dofy, tat(dofy)), rhDay)
                                End If
                            Else
                                If ta(dofy, tat(dofy) - 1) <> -999 Then
                                    tdDay = TdfRH(ta(dofy, tat(dofy) - 1), rhDay)
                                Else
                                    If ta(dofy, tat(dofy) + 1) <> -999 Then
                                        tdDay = TdfRH(ta(dofy, tat(dofy) + 1), rhDay)
                                    Else
                                        If dofy > 1 Then
                                            If ta(dofy - 1, tat(dofy)) <> -999 Then
                                                tdDay = TdfRH(ta(dofy - 1, tat(dofy)), rhDay)
                                            Else
                                                tdDay = TdfRH(tti(n) - 5, rhDay)
                                            End If
                                        Else
                                            tdDay = TdfRH(tti(0) - 5, rhDay)
                                        End If
                                    End If
                                End If
                            End If
                            tdPrev = tdDay
                        Else
                            ' Later days shift the previous anchor into tdPrev and take their
                            ' anchor from the tdNext left by the day processed just before, which
                            ' across a repeated pass or a new month is whichever day ran last;
                            ' their rhDay does not set the anchor.
                            tdPrev = tdDay
                            tdDay = tdNext
                        End If
                        ' The following day's anchor tdNext is built the same way from its own
                        ' rhNext; from day index 364 on there is no next day and tdNext equals
                        ' tdDay.
                        If dofy < 364 Then
                            If ktdy(dofy + 1) < 0.01 Or ktm(n) < 0.01 Then
                                rhNext = 90
                            Else
                                rhNext = rhBase
                                If (bew(dofy + 1, 0) + bew(dofy + 1, 1) + bew(dofy + 1, 2) + bew(dofy + 1, 3) + bew(dofy + 1, 4)) / 5 > 5 Then
                                    rhNext = rhNext - 5
                                    If rhNext < 25 Then
                                        rhNext = 25
                                    End If
                                    If rhNext > 90 Then
                                        rhNext = 90
                                    End If
                                Else
                                    rhNext = rhNext + 5
                                    If rhNext > 95 Then
                                        rhNext = 95
                                    End If
                                    If rhNext < 25 Then
                                        rhNext = 25
                                    End If
                                End If
                                ' rhNext has its own rule set: a dry next day always subtracts 2,
                                ' rain above 5 adds 5 or 10 depending on today's rain, and from
                                ' day 2 on the +6/+12 and -4/-3 rules are added on top, so its
                                ' value can exceed what rhDay would give that date.
                                If rr_dy(dofy + 1) = 0 Then
                                    rhNext = rhNext - 2
                                    If rhNext < 20 Then
                                        rhNext = 20
                                    End If
                                End If
                                If rr_dy(dofy + 1) > 5 And rr_dy(dofy) = 0 Then
                                    rhNext = rhNext + 5
                                    If rhNext > 95 Then
                                        rhNext = 95
                                    End If
                                End If
                                If rr_dy(dofy + 1) > 5 And rr_dy(dofy) >= 5 Then
                                    rhNext = rhNext + 10
                                    If rhNext > 95 Then
                                        rhNext = 95
                                    End If
                                End If
                                If dofy > 1 Then
                                    If rr_dy(dofy + 1) > 5 And rr_dy(dofy) = 0 Then
                                        rhNext = rhNext + 6
                                        If rhNext > 95 Then
                                            rhNext = 95
                                        End If
                                    End If
                                    If rr_dy(dofy + 1) > 5 And rr_dy(dofy) >= 5 Then
                                        rhNext = rhNext + 12
                                        If rhNext > 95 Then
                                            rhNext = 95
                                        End If
                                    End If
                                    If dofy < 363 Then
                                        If rr_dy(dofy + 1) = 0 And rr_dy(dofy) = 0 And ktdy(dofy) * ghexdy(dofy) > 100 And rr_dy(dofy - 1) = 0 And ktdy(dofy - 1) * ghexdy(dofy - 1) > 100 Then
                                            rhNext = rhNext - 4
                                            If rhNext < 20 Then
                                                rhNext = 20
                                            End If
                                        End If
                                    Else
                                        If rr_dy(dofy + 1) = 0 And rr_dy(dofy) = 0 And ktdy(dofy) * ghexdy(dofy) > 100 Then
                                            rhNext = rhNext - 3
                                            If rhNext < 20 Then
                                                rhNext = 20
                                            End If
                                        End If
                                    End If
                                Else
                                    If rr_dy(dofy + 1) = 0 Then
                                        rhNext = rhNext - 2
                                        If rhNext < 20 Then
                                            rhNext = 20
                                        End If
                                    End If
                                End If
                                If addNoise = True Then
                                    rhRand = (rndMax - o) * Rnd() + o
                                    rhNext = rhNext + rhRand
                                End If
                            End If
                            If rhNext > 97 Then
                                rhNext = 97
                            End If
                            If rhNext < 25 Then
                                rhNext = 25
                            End If
                            ' tdNext follows the same fallback chain as the first day's anchor,
                            ' using the next day's hour tat(dofy + 1).
                            If ta(dofy + 1, tat(dofy + 1)) <> -999 Then
                                If td(dofy + 1, tat(dofy + 1)) > -50 And td(dofy + 1, tat(dofy + 1)) < 50 Then
                                    tdNext = td(dofy + 1, tat(dofy + 1))
                                Else
                                    tdNext = TdfRH(ta(dofy + 1, tat(dofy + 1)), rhNext)
                                End If
                            Else
                                If ta(dofy + 1, tat(dofy + 1) - 1) <> -999 Then
                                    tdNext = TdfRH(ta(dofy + 1, tat(dofy + 1) - 1), rhNext)
                                Else
                                    If ta(dofy + 1, tat(dofy + 1) + 1) <> -999 Then
                                        tdNext = TdfRH(ta(dofy + 1, tat(dofy + 1) + 1), rhNext)
                                    Else
                                        If dofy > 1 Then
                                            If ta(dofy, 5) <> -999 Then
                                                tdNext = TdfRH(ta(dofy, tat(dofy + 1)), rhNext)
                                            Else
                                                tdNext = TdfRH(tti(n) - 5, rhNext)
                                            End If
                                        Else
                                            tdNext = TdfRH(tti(0) - 5, rhNext)
                                        End If
                                    End If
                                End If
                            End If
                        Else
                            tdNext = tdDay
                        End If
                        ' Both anchors are clamped to dpmi(n) - 6 .. dpmx(n) before hourly values
                        ' are formed; dpmx 18 caps an anchor of 20 at 18.
                        If tdDay > dpmx(n) Then
                            tdDay = dpmx(n)
                        End If
                        If tdNext > dpmx(n) Then
                            tdNext = dpmx(n)
                        End If
                        If tdDay < (dpmi(n) - 6) Then
                            tdDay = dpmi(n) - 6
                        End If
                        If tdNext < (dpmi(n) - 6) Then
                            tdNext = dpmi(n) - 6
                        End If
                        hi = 0
                        Do
                            ' Hours without air temperature get -999 for dewpoint and humidity and
                            ' are left out of every sum.
                            If ta(dofy, hi) = -999 Then
                                td(dofy, hi) = -999
                                rh(dofy, hi) = -999
                            Else
                                ' A measured dewpoint inside -50..50 is kept, capped at air
                                ' temperature, and humidity is recomputed from it; otherwise a
                                ' measured humidity above 0 and up to 100 yields the dewpoint.
                                If tdi(n) > -900 And td(dofy, hi) > -50 And td(dofy, hi) < 50 Then
                                    nMeas = nMeas + 1
                                    If td(dofy, hi) > ta(dofy, hi) Then
                                        td(dofy, hi) = ta(dofy, hi)
                                    End If
                                    rh(dofy, hi) = rhcalc(td(dofy, hi), ta(dofy, hi))
                                ElseIf rh(dofy, hi) > 0 And rh(dofy, hi) <= 100 Then
                                    td(dofy, hi) = TdfRH(ta(dofy, hi), rh(dofy, hi))
                                Else
                                    ' Only hours with no usable dewpoint are generated; an
                                    ' in-range dewpoint reaching here, when tdi(n) is -900 or
                                    ' below, is counted as measured in the Else branch.
                                    If td(dofy, hi) < -50 Or td(dofy, hi) > 50 Then
                                        ' Hours before the anchor hour move linearly from tdPrev
                                        ' toward tdDay, the anchor hour takes tdDay, and later
                                        ' hours move from tdDay toward tdNext, each by the hour
                                        ' fraction shown over 24.
                                        Select Case hi
                                            Case Is < tat(dofy)
                                                tdHour = tdPrev + (tdDay - tdPrev) * (hi + 12 - 2 + tat(dofy)) / 24
                                            Case tat(dofy)
                                                tdHour = tdDay
                                            Case Is > tat(dofy)
                                                If dofy < 365 Then
                                                    tdHour = tdDay + (tdNext - tdDay) * (hi - tat(dofy + 1)) / 24
                                                Else
                                                    tdHour = tdDay + (tdNext - tdDay) * (hi - tat(dofy)) / 24
                                                End If
                                        End Select
                                        ' On days where ktdy * ghexdy exceeds 100: with rhDay
                                        ' above 75, the anchor hour and the three after it gain
                                        ' 0.5 when air temperature is above 0; after those hours,
                                        ' with Gh positive, dewpoint drops 0.2 per degree the air
                                        ' has warmed since the anchor hour, so warming by 5 gives
                                        ' -1.0.
                                        If sunCorr = True Then
                                            If ktdy(dofy) * ghexdy(dofy) > 100 Then
                                                If rhDay > 75 Then
                                                    If hi >= tat(dofy) And hi <= tat(dofy) + 3 And ta(dofy, hi) > 0 Then
                                                        tdCorr = 0.5
                                                        tdHour = tdHour + tdCorr
                                                    End If
                                                End If
                                                If hi > tat(dofy) + 3 Then
                                                    If Gh(dofy, hi) > 0 And (ta(dofy, hi) - ta(dofy, tat(dofy))) > 0 And ta(dofy, hi) > 0 Then
                                                        tdCorr = -0.2 * (ta(dofy, hi) - ta(dofy, tat(dofy)))
                                                        tdHour = tdHour + tdCorr
                                                    End If
                                                End If
                                            End If
                                        End If
                                        ' Hourly noise is autocorrelated: each step keeps 0.9 of
                                        ' the previous noise and adds 0.6 times a Gauss draw, so
                                        ' dewpoint wanders smoothly rather than jumping; noisePrev
                                        ' is never reset between days or months.
                                        If addNoise = True Then
                                            gNew = 0.3 * Gauss() * (gMax - am)
                                            noise = 0.9 * noisePrev + gNew
                                            tdHour = tdHour + noise
                                            noisePrev = noise
                                        End If
                                        ' wet values 1, 2 and 3 raise the hour's humidity by 5, 10
                                        ' or 15 with floors 75, 80, 85 and ceilings 95, 97, 98,
                                        ' then convert back to dewpoint; 70 at wet 2 becomes 80.
                                        ' Other wet values leave the hour unchanged.
                                        If wet(dofy, hi) = 1 Then
                                            rhHour = rhcalc(tdHour, ta(dofy, hi))
                                            rhHour = rhHour + 5
                                            If rhHour < 75 Then
                                                rhHour = 75
                                            End If
                                            If rhHour > 95 Then
                                                rhHour = 95
                                            End If
                                            tdHour = TdfRH(ta(dofy, hi), rhHour)
                                        End If
                                        If wet(dofy, hi) = 2 Then
                                            rhHour = rhcalc(tdHour, ta(dofy, hi))
                                            rhHour = rhHour + 10
                                            If rhHour < 80 Then
                                                rhHour = 80
                                            End If
                                            If rhHour > 97 Then
                                                rhHour = 97
                                            End If
                                            tdHour = TdfRH(ta(dofy, hi), rhHour)
                                        End If
                                        If wet(dofy, hi) = 3 Then
                                            rhHour = rhcalc(tdHour, ta(dofy, hi))
                                            rhHour = rhHour + 15
                                            If rhHour < 85 Then
                                                rhHour = 85
                                            End If
                                            If rhHour > 98 Then
                                                rhHour = 98
                                            End If
                                            tdHour = TdfRH(ta(dofy, hi), rhHour)
                                        End If
                                        ' Hourly values get a wider band than the anchors, dpmi(n)
                                        ' - 4 .. dpmx(n) + 2.
                                        If tdHour > dpmx(n) + 2 Then
                                            tdHour = dpmx(n) + 2
                                        End If
                                        If tdHour < dpmi(n) - 4 Then
                                            tdHour = dpmi(n) - 4
                                        End If
                                        ' A generated dewpoint may change by at most 4 from the
                                        ' last generated hour: tdLast 10 and a new 15.5 give 14.
                                        ' Measured hours do not update tdLast, so the limit
                                        ' bridges runs of measured data.
                                        If dofy > 0 Or hi > 0 Then
                                            If tdLast > -999 Then
                                                If System.Math.Abs(tdHour - tdLast) > 4 Then
                                                    If (tdHour - tdLast) > 4 Then
                                                        tdHour = tdLast + 4
                                                    End If
                                                    If (tdHour - tdLast) < -4 Then
                                                        tdHour = tdLast - 4
                                                    End If
                                                End If
                                            End If
                                        End If
                                        ' Dewpoint is never stored above air temperature, which
                                        ' would mean humidity above 100; tdLast keeps the uncapped
                                        ' value.
                                        If tdHour > ta(dofy, hi) Then
                                            td(dofy, hi) = ta(dofy, hi)
                                        Else
                                            td(dofy, hi) = tdHour
                                        End If
                                        tdLast = tdHour
                                    Else
                                        nMeas = nMeas + 1
                                        If td(dofy, hi) > ta(dofy, hi) Then
                                            td(dofy, hi) = ta(dofy, hi)
                                        End If
                                    End If
                                    ' Humidity comes from the stored dewpoint, or is set to 80
                                    ' when the dewpoint is -50 or lower.
                                    If td(dofy, hi) > -50 Then
                                        rh(dofy, hi) = rhcalc(td(dofy, hi), ta(dofy, hi))
                                    Else
                                        rh(dofy, hi) = 80
                                    End If
                                End If
                                ' Every hour with air temperature enters the mean, measured or
                                ' generated.
                                sumTd = sumTd + td(dofy, hi)
                                nHours = nHours + 1
                            End If
                            hi = hi + 1
                        Loop Until hi > 23
                    Next dofm
                    ' For STyp 6, more than 18 measured hours per day on average (over 558 in a
                    ' 31-day month) sets diff to 0, which ends both correction loops. Otherwise
                    ' diff is target minus generated mean; with no hours it is the target itself.
                    If (STyp = 6) And nMeas > l * 18 Then
                        corr = 0
                        diff = 0
                    Else
                        If nHours > 0 Then
                            diff = tdi(n) - sumTd / nHours
                        Else
                            diff = tdi(n) - sumTd
                        End If
                    End If
                    ' The pass is accepted when the mean is within 2 of tdi(n), after 20 repeats,
                    ' or once rhBase is 85 or more.
                    If Not (System.Math.Abs(diff) > 2 And iter < 20 And rhBase < 85) Then
                        Exit Do
                    End If
                    iter = iter + 1
                    ' The first three repeats keep i and only redraw the noise; from the fourth, i
                    ' is set, not accumulated, to diff * 0.5 * iter: diff 3 on repeat 4 gives i =
                    ' 6, lifting rhBase 70.4 to 76.4. A positive diff means the month came out too
                    ' dry, so humidity rises.
                    If iter > 3 Then
                        i = diff * 0.5 * iter
                    End If
                    ' Every hour of the month is reset to -999 so the next pass regenerates all of
                    ' them, including hours that were kept from measurements.
                    For dofm = 0 To l - 1
                        dofy = dofm + tnr(n + 1, sy(n + 1))
                        For hi = 0 To 23
                            td(dofy, hi) = -999
                            rh(dofy, hi) = -999
                        Next hi
                    Next dofm
                Loop
                ' The fine loop then shifts the existing hourly dewpoints toward the target until
                ' the mean is within 0.1, for at most 20 rounds; iter restarts at 0.
                sumTd = 0
                iter = 0
                tdMinMean = 0
                tdMaxMean = 0
                Do While System.Math.Abs(diff) > 0.1 And iter < 20
                    sumTd = 0
                    m = 0
                    iter = iter + 1
                    For dofm = 0 To l - 1
                        dofy = dofm + tnr(n + 1, sy(n + 1))
                        tdMin = 100
                        tdMax = -100
                        For hi = 0 To 23
                            If ta(dofy, hi) <> -999 Then
                                ' Drier hours move more: weight 0.025 * (100 - rh) is 1.0 at 60 %
                                ' and 0 at 100 %, so with diff 0.8 an hour at 60 % rises 0.8. rh
                                ' comes from the last pass and is not updated inside this loop.
                                wgt = 0.025 * (100 - rh(dofy, hi))
                                td(dofy, hi) = td(dofy, hi) + (diff * wgt)
                                ' Clamping to air temperature, to dpmi(n) - 4 .. dpmx(n) + 2 and
                                ' to air temperature again keeps shifted values within the
                                ' generation bounds; the second cap matters when the band's lower
                                ' bound lies above air temperature.
                                If td(dofy, hi) > ta(dofy, hi) Then
                                    td(dofy, hi) = ta(dofy, hi)
                                End If
                                If td(dofy, hi) > (dpmx(n) + 2) Then
                                    td(dofy, hi) = dpmx(n) + 2
                                End If
                                If td(dofy, hi) < (dpmi(n) - 4) Then
                                    td(dofy, hi) = dpmi(n) - 4
                                End If
                                If td(dofy, hi) > ta(dofy, hi) Then
                                    td(dofy, hi) = ta(dofy, hi)
                                End If
                                sumTd = sumTd + td(dofy, hi)
                                m = m + 1
                                If td(dofy, hi) > tdMax Then
                                    tdMax = td(dofy, hi)
                                End If
                                If td(dofy, hi) < tdMin Then
                                    tdMin = td(dofy, hi)
                                End If
                            End If
                        Next hi
                        tdMaxMean = tdMaxMean + tdMax
                        tdMinMean = tdMinMean + tdMin
                    Next dofm
                    ' With 18 or fewer valid hours per day on average, diff becomes -999 and
                    ' shifting stops.
                    If m > l * 18 Then
                        diff = tdi(n) - sumTd / m
                        tdMaxMean = tdMaxMean / l
                        tdMinMean = tdMinMean / l
                    Else
                        diff = -999
                        Exit Do
                    End If
                Loop
            Else
                ' With imported dewpoint only ktm is derived for the month; the hourly dewpoints
                ' stay as imported.
                If ghex(n) > 0 Then
                    ktm(n) = ghi(n) / ghex(n)
                Else
                    ktm(n) = 0
                End If
            End If
            ' The pass below runs for every month, generated or imported, and rebuilds the monthly
            ' sums from zero.
            sumTd = 0
            mxmon(n) = 0
            m = 0
            ppi(n) = 0
            enthmon(n) = 0
            tpsi(n) = 0
            For dofm = 0 To l - 1
                dofy = dofm + tnr(n + 1, sy(n + 1))
                ' Pressure for the previous, current and next day uses the barometric height
                ' formula with taday + 288.15 as base, plus 20 times how far ktdy is above ktm.
                ' For altitude 500 and taday 15 it is 1013 * (1 - 3.25 / 303.15) ^ 5.264, about
                ' 957.1; ktdy 0.7 against ktm 0.5 adds 4. Missing taday or ktdy not above 0 uses a
                ' fixed 303.15 without the ktdy term; day 0 uses itself as the previous day.
                If dofy > 0 Then
                    If taday(dofy - 1) > -999 And ktdy(dofy - 1) > 0 Then
                        presPrev = 1013 * (1 - 6.5 * (altitude / 1000) / (taday(dofy - 1) + 288.15)) ^ 5.264 + ((ktdy(dofy - 1) - ktm(n)) * 20)
                    Else
                        presPrev = 1013 * (1 - 6.5 * (altitude / 1000) / (303.15)) ^ 5.264
                    End If
                Else
                    If taday(dofy) > -999 And ktdy(dofy) > 0 Then
                        presPrev = 1013 * (1 - 6.5 * (altitude / 1000) / (taday(dofy) + 288.15)) ^ 5.264 + ((ktdy(dofy) - ktm(n)) * 20)
                    Else
                        presPrev = 1013 * (1 - 6.5 * (altitude / 1000) / (303.15)) ^ 5.264
                    End If
                End If
                If taday(dofy) > -999 And ktdy(dofy) > 0 Then
                    presDay = 1013 * (1 - 6.5 * (altitude / 1000) / (taday(dofy) + 288.15)) ^ 5.264 + ((ktdy(dofy) - ktm(n)) * 20)
                Else
                    presDay = 1013 * (1 - 6.5 * (altitude / 1000) / (303.15)) ^ 5.264
                End If
                ' The last day of the year has no next day and uses its own values.
                If n < 11 Or dofm < l - 1 Then
                    If taday(dofy + 1) > -999 And ktdy(dofy + 1) > 0 Then
                        presNext = 1013 * (1 - 6.5 * (altitude / 1000) / (taday(dofy + 1) + 288.15)) ^ 5.264 + ((ktdy(dofy + 1) - ktm(n)) * 20)
                    Else
                        presNext = 1013 * (1 - 6.5 * (altitude / 1000) / (303.15)) ^ 5.264
                    End If
                Else
                    If taday(dofy) > -999 And ktdy(dofy) > 0 Then
                        presNext = 1013 * (1 - 6.5 * (altitude / 1000) / (taday(dofy) + 288.15)) ^ 5.264 + ((ktdy(dofy) - ktm(n)) * 20)
                    Else
                        presNext = 1013 * (1 - 6.5 * (altitude / 1000) / (303.15)) ^ 5.264
                    End If
                End If
                ' Hours before noon interpolate between the previous and current day, hours from
                ' noon on between the current and next day, so presDay holds at hour 12; hour 0
                ' lies halfway toward presPrev and hour 23 is 11/24 of the way to presNext.
                hi = 0
                Do
                    If hi < 12 Then
                        ' For STyp 6 with imp_pp, positive imported pressures are kept and only
                        ' the others are filled.
                        If Not ((STyp = 6) And imp_pp And prs(dofy, hi) > 0) Then
                            prs(dofy, hi) = ((hi - 12) / 24) * ((presDay - presPrev)) + presDay
                        End If
                    Else
                        If Not ((STyp = 6) And imp_pp And prs(dofy, hi) > 0) Then
                            prs(dofy, hi) = ((hi - 12) / 24) * ((presNext - presDay)) + presDay
                        End If
                    End If
                    ' Pressure sums cover all 24 hours, which is why ppi is later divided by l *
                    ' 24 rather than by the count of valid hours.
                    ppi(n) = ppi(n) + prs(dofy, hi)
                    ' Derived quantities need dewpoint and air temperature above -900; humidity is
                    ' floored at 10.
                    If td(dofy, hi) > -900 And ta(dofy, hi) > -900 Then
                        rh(dofy, hi) = rhcalc(td(dofy, hi), ta(dofy, hi))
                        If rh(dofy, hi) < 10 Then
                            rh(dofy, hi) = 10
                        End If
                        ' mx follows the 622 * e / (p - e) form with ep evaluated at the dewpoint
                        ' and prs as p; it is divided by 1000 in the enthalpy step.
                        mx(dofy, hi) = 622 * ep(td(dofy, hi)) / (prs(dofy, hi) - ep(td(dofy, hi)))
                        mxmon(n) = mxmon(n) + mx(dofy, hi)
                        tatf(dofy, hi) = Tpsychro(ta(dofy, hi), td(dofy, hi), prs(dofy, hi))
                        tpsi(n) = tpsi(n) + tatf(dofy, hi)
                        ' epy adds k times air temperature to mx / 1000 times (2500.5 + j times
                        ' air temperature), where k and j are polynomials in air temperature;
                        ' enthmon sums it for the month.
                        k = 5.240699000000001E-13 * ta(dofy, hi) ^ 4 - 2.979734E-10 * ta(dofy, hi) ^ 3 + 1.7296299999999999E-07 * ta(dofy, hi) ^ 2 + 1.0105100000000001E-05 * ta(dofy, hi) + 1.066156
                        j = 8.402695100000001E-08 * ta(dofy, hi) ^ 2 + 0.00022325979000000003 * ta(dofy, hi) + 1.8369061
                        epy(dofy, hi) = (k * ta(dofy, hi)) + (mx(dofy, hi) / 1000 * (2500.5 + (j * ta(dofy, hi))))
                        sumTd = sumTd + td(dofy, hi)
                        enthmon(n) += epy(dofy, hi)
                        m = m + 1
                    End If
                    hi = hi + 1
                Loop Until hi > 23
            Next dofm
            ' Monthly means are kept only with more than 18 valid hours per day on average;
            ' dewpoint, tpsi and mxmon divide by that count m, while pressure and enthalpy divide
            ' by all l * 24 hours. Monthly humidity is then recomputed from the mean dewpoint and
            ' tti(n).
            If m > l * 18 Then
                tpsi(n) = tpsi(n) / m
                tdi(n) = sumTd / m
                rhi(n) = rhcalc(tdi(n), tti(n))
                mxmon(n) = mxmon(n) / m
                ppi(n) = ppi(n) / (l * 24)
                enthmon(n) /= l * 24
                ' An annual slot accumulates only while it is not -999, so once any month fails
                ' the slot stays -999 for the rest of the year.
                If tpsi(12) <> -999 Then
                    tpsi(12) = tpsi(12) + tpsi(mon)
                End If
                If tdi(12) <> -999 Then
                    tdi(12) = tdi(12) + tdi(n)
                End If
                If rhi(12) <> -999 Then
                    rhi(12) = rhi(12) + rhi(n)
                End If
                If mxmon(12) <> -999 Then
                    mxmon(12) = mxmon(12) + mxmon(n)
                End If
                If ppi(12) <> -999 Then
                    ppi(12) = ppi(12) + ppi(n)
                End If
                If enthmon(12) <> -999 Then
                    enthmon(12) += enthmon(n)
                End If
            Else
                ' A month with too few valid hours marks its own means and the annual slots -999.
                tpsi(n) = -999
                tdi(n) = -999
                rhi(n) = -999
                mxmon(n) = -999
                tpsi(12) = -999
                tdi(12) = -999
                rhi(12) = -999
                mxmon(12) = -999
                ppi(12) = -999
                enthmon(12) = -999
            End If
            n = n + 1
        Loop
        ' Annual values are the plain mean of the twelve monthly values, skipped where a month
        ' marked the slot -999.
        If tpsi(12) <> -999 Then
            tpsi(12) = tpsi(12) / 12
        End If
        If tdi(12) <> -999 Then
            tdi(12) = tdi(12) / 12
        End If
        If rhi(12) <> -999 Then
            rhi(12) = rhi(12) / 12
        End If
        If mxmon(12) <> -999 Then
            mxmon(12) = mxmon(12) / 12
        End If
        If ppi(12) <> -999 Then
            ppi(12) = ppi(12) / 12
        End If
        If enthmon(12) <> -999 Then
            enthmon(12) /= 12
        End If
    End Sub
End Module
