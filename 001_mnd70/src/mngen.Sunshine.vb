' Generates hourly sunshine minutes in sd and the companion array sdhor for the hours of the year.
' It also builds monthly totals in hours in sdic and sdich, with the annual sum at index 12. When
' gen_variante is 3, each hour with hs above zero gets its full astronomically possible minutes.
' Otherwise a threshold fac and a steepness slope on the clear-sky transmittance kty are tuned
' month by month until the monthly total meets the target sdi(mi). If that tuning fails, or sdi(3)
' or sdi(9) is missing, a fallback picks for each month the one of five linear ramps on Bm whose
' total lies closest to the target, and fills missing targets in sdi from the result. It reads
' shared state that SetDay and SetHour set (hs, ts), so those calls come before each use.
Partial Module mngen


    Public Sub sunshine_Gen() 'sigmoide fitting
        Dim ffac As Single
        Dim fac As Single

        Dim srad_estimatet As Single
        Dim curtem As Single
        Dim dtr As Single
        Dim slope As Single
        Dim omegaStart As Single
        Dim omegaEnd As Single
        Dim CTY As Single
        Dim DV As Single
        Dim PV As Single

        Dim mi As Short
        Dim n_iter As Short

        ' Starting steepness of the Gaussian falloff, more negative with height: at altitude 1000
        ' it is -10.239 - 1.368 = -11.607. The fitting loop tunes it and carries it from one month
        ' into the next without resetting it.
        slope = -10.239 - 0.001368 * altitude
        ' Index 12 holds the annual total, built up by adding each month in turn.
        sdic(12) = 0
        sdich(12) = 0


        If gen_variante = 3 Then
            If sdi(3) > -900 And sdi(9) > -900 Then
                ' With this variant no transmittance weighting is applied, so each hour with hs
                ' above zero receives its full possible minutes.
                ffac = 1.0

                For mi = 0 To 11
                    dpm = DaysPerMonth(mi)
                    Call SetDay(dofy)
                    ' dtr is taken once per month and serves as the hour-angle limit, in radians,
                    ' that the hour bounds below are compared with.
                    dtr = Wss()

                    sdic(mi) = 0 : sdich(mi) = 0

                    For dofm = 0 To dpm - 1

                        ' tnr gives the day of year of the month's first day for the year in sy,
                        ' so dofy steps through the month's days.
                        dofy = tnr(mi + 1, sy(mi + 1)) + dofm

                        For hi = 0 To 23

                            ' SetHour refreshes the shared hs and ts read below for this hour.
                            Call SetHour(hi, True)

                            If hs > 0 Then
                                ' Bounds of the hour as hour angles: 0.2617996 is pi/12, the
                                ' radians per hour, so ts = 12 gives -0.1309 to +0.1309 around
                                ' noon.
                                omegaStart = (ts - 12.5) * 0.2617996F
                                omegaEnd = (ts - 11.5) * 0.2617996F
                                ' An hour that contains the day's start or end counts only the
                                ' minutes inside the limit; e.g. ts = 6.5 gives bounds -1.571 and
                                ' -1.309, and with dtr = 1.4 the result is 60*(1.4-1.309)/0.2618 ≈
                                ' 20.9 minutes.
                                If omegaStart < -dtr Then
                                    srad_estimatet = 60 * (dtr + omegaEnd) / 0.2617996F
                                ElseIf omegaEnd > dtr Then
                                    srad_estimatet = 60 * (dtr - omegaStart) / 0.2617996F
                                Else
                                    srad_estimatet = 60
                                End If

                                ' With SHFGT5 set, sdhor comes from the SunShine factor for this
                                ' time rather than from the hour fraction, so the two arrays can
                                ' differ.
                                If SHFGT5 Then
                                    curtem = SunShine(ts, dofy)
                                    sdhor(dofy, hi) = curtem * 60 * ffac
                                    sd(dofy, hi) = ffac * srad_estimatet
                                Else
                                    sd(dofy, hi) = ffac * srad_estimatet
                                    sdhor(dofy, hi) = sd(dofy, hi)
                                End If
                            End If

                            sdic(mi) += sd(dofy, hi) : sdich(mi) += sdhor(dofy, hi)

                        Next hi
                    Next dofm

                    ' Minutes summed over the month become hours, the unit of the targets in sdi.
                    sdic(mi) /= 60

                    sdich(mi) /= 60

                    sdic(12) += sdic(mi)
                    sdich(12) += sdich(mi)

                Next mi
            End If

        Else

            If sdi(3) > -900 And sdi(9) > -900 Then

                For mi = 0 To 11
                    dpm = DaysPerMonth(mi)
                    Call SetDay(dofy)
                    dtr = Wss()

                    ' fac restarts at 0.75 for each month, while slope keeps whatever value the
                    ' previous month left.
                    n_iter = 0
                    fac = 0.75

                    ' Fitting loop: rebuild the whole month with the current fac and slope,
                    ' compare its total with sdi(mi), adjust one of the two and repeat.
                    Do

                        globaldefinitions.sdic(mi) = 0
                        globaldefinitions.sdich(mi) = 0

                        n_iter = n_iter + 1

                        For dofm = 0 To dpm - 1

                            dofy = tnr(mi + 1, sy(mi + 1)) + dofm

                            For hi = 0 To 23

                                Call SetHour(hi, True)

                                CTY = kty(dofy, hi) 'calculated clear-sky transmittance

                                ' Weighting by transmittance: at or below 0.1 no sunshine, above
                                ' fac full sunshine, and in between a Gaussian drop; with slope
                                ' -10.239, fac 0.75 and CTY 0.55, exp(-10.239*0.04) ≈ 0.664, so a
                                ' full hour gives about 39.8 minutes.
                                If CTY <= 0.1 Then
                                    ffac = 0

                                ElseIf CTY > fac Then
                                    ffac = 1
                                Else
                                    ffac = Math.Exp(slope * Math.Pow((CTY - fac), 2))
                                End If

                                If hs > 0 Then 'alles weitere wird nur bei Sonnenschein gemacht:
                                    omegaStart = (ts - 12.5) * 0.2617996F
                                    omegaEnd = (ts - 11.5) * 0.2617996F
                                    If omegaStart < -dtr Then
                                        srad_estimatet = 60 * (dtr + omegaEnd) / 0.2617996F
                                    ElseIf omegaEnd > dtr Then
                                        srad_estimatet = 60 * (dtr - omegaStart) / 0.2617996F
                                    Else
                                        srad_estimatet = 60
                                    End If

                                    If SHFGT5 Then
                                        curtem = SunShine(ts, dofy)
                                        sdhor(dofy, hi) = curtem * 60 * ffac
                                        sd(dofy, hi) = ffac * srad_estimatet
                                    Else
                                        sd(dofy, hi) = ffac * srad_estimatet
                                        sdhor(dofy, hi) = sd(dofy, hi)
                                    End If

                                Else
                                    ' Hours with hs not above zero get no sunshine in this
                                    ' variant.
                                    sd(dofy, hi) = 0
                                    sdhor(dofy, hi) = 0
                                End If 'hs > 0

                                ' Clamping keeps every hourly value within 0 to 60 minutes,
                                ' whatever the SunShine factor yields.
                                If sd(dofy, hi) < 0 Then sd(dofy, hi) = 0
                                If sd(dofy, hi) > 60 Then sd(dofy, hi) = 60
                                If sdhor(dofy, hi) < 0 Then sdhor(dofy, hi) = 0
                                If sdhor(dofy, hi) > 60 Then sdhor(dofy, hi) = 60

                                sdic(mi) += sd(dofy, hi)
                                sdich(mi) += sdhor(dofy, hi)

                            Next hi 'Stunden

                        Next dofm 'Tage

                        sdic(mi) /= 60
                        sdich(mi) /= 60

                        ' While fac stays inside 0.66 to 0.92 it is the parameter moved: a higher
                        ' fac needs higher transmittance for full sunshine and lowers the total.
                        ' So too much sunshine raises it, by 0.02 when the total exceeds the
                        ' target by over half and by 0.01 otherwise, and too little lowers it the
                        ' same way.
                        If fac > 0.66 And fac < 0.92 Then

                            If sdic(mi) > sdi(mi) Then
                                If sdic(mi) > sdi(mi) * 1.5 Then
                                    fac = fac + 0.02
                                Else
                                    fac = fac + 0.01
                                End If
                            Else
                                If sdi(mi) > sdic(mi) * 1.5 Then
                                    fac = fac - 0.02
                                Else
                                    fac = fac - 0.01
                                End If
                            End If

                        ElseIf slope > -60 And slope < -6 Then
                            'Differenz zwischen Schwelle und Modellparameter

                            If sdic(mi) > sdi(mi) Then
                                ' A factor of 1.05 makes slope more negative, so the drop below
                                ' fac is steeper and the total falls; 0.95 does the reverse.
                                slope = slope * 1.05 'Zähler
                            Else
                                slope = slope * 0.95 'Nenner
                            End If

                        Else 'Abbruchbedingung der Zählschleife

                            ' Once both fac and slope have left their ranges, setting 121 ends the
                            ' loop and marks the month as failed for the check after it.
                            n_iter = 121

                        End If

                        ' The tolerance widens after 49 rounds, from 5 hours or 5 percent to 10
                        ' hours or 10 percent. If sdic(mi) is zero, the ratio test gives infinity
                        ' or NaN in Single arithmetic and cannot pass, leaving the absolute test
                        ' and the count.
                        If n_iter < 50 Then
                            DV = 5 : PV = 0.05
                        Else
                            DV = 10 : PV = 0.1
                        End If
                    Loop Until Math.Abs(sdic(mi) - sdi(mi)) < DV Or Math.Abs(1 - sdi(mi) / sdic(mi)) < PV Or n_iter > 120

                    ' A failed month stops the month loop, and the fallback below then recomputes
                    ' sd and the totals for every month.
                    If n_iter > 120 Then 'Abbruchbedingung der Parameterschleifen

                        Exit For

                    End If

                    If sdic(12) <> -999 Then sdic(12) += sdic(mi)
                    If sdich(12) <> -999 Then sdich(12) += sdich(mi)

                Next mi

            Else
                ' Without both the sdi(3) and sdi(9) targets no fitting is tried and the fallback
                ' is forced.
                n_iter = 121
            End If

            'nochmal probieren, wenn Iteration nicht erfolgreich war
            If n_iter > 120 Then 'Abbruchbedingung der Parameterschleifen

                Dim SSB() As Single
                Dim SSBS() As Short
                Dim SZ As Single
                Dim SZL As Single
                Dim SZP As Single
                Dim SZPL As Single
                Dim SZPP As Single

                ' SSB holds the absolute deviation of each of the five candidate totals from the
                ' month's target.
                ReDim SSB(4)

                sdic(12) = 0 : sdich(12) = 0

                ' Whether the annual target was missing is recorded before sdi(12) is reset to 0,
                ' so the month loop can tell how to update it.
                Dim sdiYearMissing As Boolean = (sdi(12) = -999)
                If sdiYearMissing Then sdi(12) = 0

                For mi = 0 To 11 'Monate

                    dpm = DaysPerMonth(mi)

                    SZ = 0
                    SZL = 0
                    SZP = 0
                    SZPL = 0
                    SZPP = 0

                    sdic(mi) = 0
                    sdich(mi) = 0

                    For dofm = 0 To dpm - 1 'Tage
                        dofy = tnr(mi + 1, sy(mi + 1)) + dofm

                        For hi = 0 To 23 'Stunden

                            ' Five candidate ramps turn Bm into minutes, each 100 wide and
                            ' starting at 50, 100, 150, 200 or 250. Each adds 0 below its start,
                            ' 60 above its end and a linear share in between, e.g. Bm 180 gives
                            ' 48, 18 and 0 for the ramps starting at 100, 150 and 200.
                            If Bm(dofy, hi) < 50 Then
                                SZ += 0
                                SZL += 0
                                SZP += 0
                                SZPL += 0
                                SZPP += 0

                            ElseIf Bm(dofy, hi) < 100 Then
                                SZ += 60 * (Bm(dofy, hi) - 50) / 100
                                SZL += 0
                                SZP += 0
                                SZPL += 0
                                SZPP += 0

                            ElseIf Bm(dofy, hi) < 150 Then
                                SZ += 60 * (Bm(dofy, hi) - 50) / 100
                                SZL += 60 * (Bm(dofy, hi) - 100) / 100
                                SZP += 0
                                SZPL += 0
                                SZPP += 0

                            ElseIf Bm(dofy, hi) < 200 Then
                                SZ += 60
                                SZL += 60 * (Bm(dofy, hi) - 100) / 100
                                SZP += 60 * (Bm(dofy, hi) - 150) / 100
                                SZPL += 0
                                SZPP += 0

                            ElseIf Bm(dofy, hi) < 250 Then
                                SZ += 60
                                SZL += 60
                                SZP += 60 * (Bm(dofy, hi) - 150) / 100
                                SZPL += 60 * (Bm(dofy, hi) - 200) / 100
                                SZPP += 0

                            ElseIf Bm(dofy, hi) < 300 Then
                                SZ += 60
                                SZL += 60
                                SZP += 60
                                SZPL += 60 * (Bm(dofy, hi) - 200) / 100
                                SZPP += 60 * (Bm(dofy, hi) - 250) / 100

                            ElseIf Bm(dofy, hi) < 350 Then
                                SZ += 60
                                SZL += 60
                                SZP += 60
                                SZPL += 60
                                SZPP += 60 * (Bm(dofy, hi) - 250) / 100
                            Else
                                SZ += 60
                                SZL += 60
                                SZP += 60
                                SZPL += 60
                                SZPP += 60

                            End If
                        Next hi
                    Next dofm

                    ' Totals are converted from minutes to hours to compare with sdi(mi).
                    SZ /= 60 : SZL /= 60 : SZP /= 60 : SZPL /= 60 : SZPP /= 60

                    ReDim SSBS(4)

                    If sdi(mi) > -999 Then
                        SSB(0) = Math.Abs(SZ - sdi(mi))
                        SSB(1) = Math.Abs(SZL - sdi(mi))
                        SSB(2) = Math.Abs(SZP - sdi(mi))
                        SSB(3) = Math.Abs(SZPL - sdi(mi))
                        SSB(4) = Math.Abs(SZPP - sdi(mi))
                        SSBS(0) = 1
                        SSBS(1) = 2
                        SSBS(2) = 3
                        SSBS(3) = 4
                        SSBS(4) = 5
                        ' Sorting the deviations carries the ramp numbers 1 to 5 along, so SSBS(0)
                        ' ends up naming the ramp closest to the target.
                        Array.Sort(SSB, SSBS)
                    Else
                        ' With no monthly target, the ramp starting at 100 is used.
                        SSBS(0) = 2
                    End If


                    For dofm = 0 To dpm - 1

                        dofy = tnr(mi + 1, sy(mi + 1)) + dofm

                        For hi = 0 To 23

                            ' Only the chosen ramp writes sd, with the same bounds that produced
                            ' its total above.
                            If SSBS(0) = 1 Then

                                If Bm(dofy, hi) < 50 Then
                                    sd(dofy, hi) = 0

                                ElseIf Bm(dofy, hi) < 150 Then
                                    sd(dofy, hi) = 60 * (Bm(dofy, hi) - 50) / 100
                                Else
                                    sd(dofy, hi) = 60
                                End If
                            End If

                            If SSBS(0) = 2 Then

                                If Bm(dofy, hi) < 100 Then
                                    sd(dofy, hi) = 0

                                ElseIf Bm(dofy, hi) < 200 Then
                                    sd(dofy, hi) = 60 * (Bm(dofy, hi) - 100) / 100
                                Else
                                    sd(dofy, hi) = 60
                                End If
                            End If

                            If SSBS(0) = 3 Then

                                If Bm(dofy, hi) < 150 Then
                                    sd(dofy, hi) = 0

                                ElseIf Bm(dofy, hi) < 250 Then
                                    sd(dofy, hi) = 60 * (Bm(dofy, hi) - 150) / 100
                                Else
                                    sd(dofy, hi) = 60
                                End If
                            End If

                            If SSBS(0) = 4 Then

                                If Bm(dofy, hi) < 200 Then
                                    sd(dofy, hi) = 0

                                ElseIf Bm(dofy, hi) < 300 Then
                                    sd(dofy, hi) = 60 * (Bm(dofy, hi) - 200) / 100
                                Else
                                    sd(dofy, hi) = 60
                                End If
                            End If

                            If SSBS(0) = 5 Then

                                If Bm(dofy, hi) < 250 Then
                                    sd(dofy, hi) = 0

                                ElseIf Bm(dofy, hi) < 350 Then
                                    sd(dofy, hi) = 60 * (Bm(dofy, hi) - 250) / 100
                                Else
                                    sd(dofy, hi) = 60
                                End If
                            End If

                            ' Here sdhor scales the fallback minutes by the SunShine factor,
                            ' whereas the other branches scale a full 60 minutes.
                            If SHFGT5 Then
                                Call SetHour(hi, True)
                                curtem = SunShine(ts, dofy)
                                globaldefinitions.sdhor(dofy, hi) = curtem * sd(dofy, hi)

                                sdich(mi) += sdhor(dofy, hi)
                            Else
                                sdich(mi) += sd(dofy, hi)
                            End If

                            sdic(mi) += sd(dofy, hi)

                        Next 'Stunden
                    Next 'Tage

                    sdic(mi) /= 60
                    sdich(mi) /= 60

                    sdic(12) += sdic(mi)
                    sdich(12) += sdich(mi)

                    ' A missing monthly target is filled with the computed total, the sdhor-based
                    ' one when SHFGT5 is set.
                    If sdi(mi) < -998 Then

                        If SHFGT5 Then
                            sdi(mi) = sdich(mi)
                        Else
                            sdi(mi) = sdic(mi)
                        End If

                        ' A missing annual total is rebuilt from every month below rather than
                        ' added to here.
                        If Not sdiYearMissing Then
                            sdi(12) += sdi(mi)
                        End If

                    End If

                    ' With the annual target missing, every month's sdi, whether given or filled,
                    ' is summed into it.
                    If sdiYearMissing Then sdi(12) += sdi(mi)
                Next
            End If

        End If


    End Sub

End Module
