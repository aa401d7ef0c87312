' Builds a daily mean temperature series Taday for each day of the year, month by month, from the
' parameter array rdt and the monthly means tti. For each month it first runs a Gaussian random
' walk, whose step mean and spread depend on the daily radiation ghdm, to decide which days are
' relatively warm or cold. If the walk drifts too far from the midpoint of this and the next
' month's mean, it is pulled back. It then ranks the walk's days and gives the day of rank r a
' value Tam(r) interpolated between seven per-month levels tdm, so the walk sets the order and tdm
' sets the values. The coldest month gets an extra 4-day correction, and each month's extremes go
' to minti and maxti; months must be built in order because each continues from the previous
' month's days.
Imports System.Math
Imports wpf_gui
Partial Module mngen

    Public Sub TaGenDay3()
        Static dayflags(36) As Short
        Dim i, Days, j, k, l As Short
        Dim TamMAX, tsdo, tamin2, tsdu As Single
        Dim rndinit, hil, hiltd As Single
        Dim tp0, hiltmx, hilseldd, GaussSumCorr, tn22 As Single
        Dim hildder, hildday, hiltdd1, hiltdd2, hiltddx, bigdd As Single
        Dim tmin2 As Single
        Dim day_start As String

        Dim TiTa(12), tmin_lim(12) As Single
        Dim tday(743) As Single

        i = FreeFile()
        Dim xTa(12), hdo(12), hdu(12), ldu(12), ldo(12), sdo_x(12), sdo_mo(12), sdu_x(12), sdu_mo(12) As Single

        ' Rnd with a negative argument reseeds Visual Basic's generator from that argument, so
        ' Rnd-based draws repeat identically on every run.
        rndinit = Rnd(-0.153)
        ttdistr_interpolate()
        day_start = CStr(CLng(rdt(0)))

        'Input of parameters, beginning with minimum temperatures------------------------------------
        For l = 0 To 11 ' 12 Loop

            ' Each month owns a block of 26 rdt entries starting at l*26; for example, month 1
            ' reads tmin_lim from rdt(37). dtti is the offset between that block's reference
            ' minimum and tti(l), and it is subtracted from every level read below so the levels
            ' line up with tti.
            tmin_lim(l) = rdt(12 + l * 26 - 1)
            dtti = tmin_lim(l) - tti(l)
            xTa(l) = rdt(21 + l * 26 - 1)
            tddmin(l) = rdt(13 + l * 26 - 1)
            tddmax(l) = rdt(14 + l * 26 - 1)

            For k = 0 To 6
                ' Reads the seven levels from rdt(4 + l*26) to rdt(10 + l*26); the lowest and
                ' highest are then replaced by the dedicated entries just below.
                tdm(k, l) = rdt(4 + k + l * 26) - dtti
            Next k

            tdm(0, l) = rdt(22 + l * 26 - 1) - dtti
            tdm(6, l) = rdt(23 + l * 26 - 1) - dtti

            ' A value below -998 marks thmini as unset; it is also re-read whenever imp_tdist is
            ' off, otherwise an imported value is kept.
            If thmini(l) < -998 Or Not imp_tdist Then
                thmini(l) = rdt(24 + l * 26 - 1) - dtti
            End If

            ' The absolute minimum must sit at least 0.5 below the lowest level; if not, tdm(0) is
            ' extrapolated from the next two levels and clamped. Example: tdm(1)=2 and tdm(2)=5
            ' give -1, which is raised to 0 if thmini is 0.
            If thmini(l) > tdm(0, l) - 0.5 Then
                tdm(0, l) = tdm(1, l) - (tdm(2, l) - tdm(1, l))
                If tdm(0, l) < thmini(l) Then tdm(0, l) = thmini(l)
                If tdm(1, l) < thmini(l) Then tdm(1, l) = thmini(l) + 0.1
            End If

            If thmaxi(l) < -998 Or Not imp_tdist Then
                thmaxi(l) = rdt(25 + l * 26 - 1) - dtti
                If latitude > 30 AndAlso l = 6 Then thmaxi(l) = thmaxi(l) + 0.5
                If latitude < -30 AndAlso l = 0 Then thmaxi(l) = thmaxi(l) + 0.5
            End If

            ' Mirror of the minimum check: tdm(6) is extrapolated upward and capped at thmaxi, and
            ' tdm(5) is kept 0.1 below thmaxi.
            If thmaxi(l) < tdm(6, l) + 0.5 Then
                tdm(6, l) = tdm(5, l) + (tdm(5, l) - tdm(4, l))
                If tdm(6, l) > thmaxi(l) Then tdm(6, l) = thmaxi(l)
                If tdm(5, l) > thmaxi(l) Then tdm(5, l) = thmaxi(l) - 0.1
            End If

            ' This runs after the tdm(6) check, so beyond 30 degrees latitude the summer month's
            ' thmaxi is raised again, by 1.0 in total when it was freshly read above.
            If latitude > 30 Then
                If l = 6 Then thmaxi(l) = thmaxi(l) + 0.5
                If l = 0 Then thmini(l) = thmini(l) - 0.0
            End If
            If latitude < -30 Then
                If l = 0 Then thmaxi(l) = thmaxi(l) + 0.5
                If l = 6 Then thmini(l) = thmini(l) - 0.0
            End If

            ' Two step parameter pairs per month: the _x pair is used after days with radiation
            ' above half the monthly mean ghi, the _mo pair otherwise.
            sdu_mo(l) = rdt(17 + l * 26 - 1)
            sdo_mo(l) = rdt(18 + l * 26 - 1)
            sdu_x(l) = rdt(19 + l * 26 - 1)
            sdo_x(l) = rdt(20 + l * 26 - 1)

        Next l

        ' Month 0 is winter when latrad is positive, month 6 otherwise. rdt(317) may lower the
        ' winter month's lowest level and rdt(318) may raise the summer month's highest level. tp0
        ' is the target for the coldest 4-day mean used in the smoothing below.
        If latrad > 0 Then
            dtti = tmin_lim(0) - tti(0)
            If rdt(317) - dtti < tdm(0, 0) Then tdm(0, 0) = rdt(317) - dtti
            tp0 = rdt(316) - dtti
            dtti = tmin_lim(6) - tti(6)
            If rdt(318) - dtti > tdm(6, 6) Then tdm(6, 6) = rdt(318) - dtti
        Else
            dtti = tmin_lim(6) - tti(6)
            If rdt(318) - dtti < tdm(0, 6) Then tdm(0, 6) = rdt(318) - dtti
            tp0 = rdt(316) - dtti
            dtti = tmin_lim(0) - tti(0)
            If rdt(317) - dtti > tdm(6, 0) Then tdm(6, 0) = rdt(317) - dtti
        End If

        For l = 0 To 11

            ' Because dtti is rdt(25+l*26) - tdi(l), dpmm(l) ends up equal to tdi(l) and the other
            ' four keep their distance from rdt(25+l*26); for example, rdt(25)=10 and tdi(0)=8
            ' give dtti=2 and dpmi(0)=rdt(26)-2.
            dtti = rdt(25 + l * 26) - tdi(l)
            dpmm(l) = rdt(25 + l * 26) - dtti
            dpmi(l) = rdt(26 + l * 26) - dtti
            dpmx(l) = rdt(27 + l * 26) - dtti
            dpmmi(l) = rdt(28 + l * 26) - dtti
            dpmmx(l) = rdt(29 + l * 26) - dtti

        Next l

        For l = 0 To 11
            TiTa(l) = tti(l)
        Next l

        ' Wraps December to January so TiTa(l + 1) exists for l = 11.
        TiTa(12) = TiTa(0)
        For l = 0 To 11
            Days = DaysPerMonth(l)

            GaussSumCorr = 0
            For dofm = 0 To Days - 1 ' month-loop

                dofy = dofm + tnr(l + 1, sy(l + 1))

                ' On days with enough radiation the step parameters are chosen by that day's
                ' radiation; otherwise the earlier choice is kept, since these locals persist
                ' across days and months.
                If ghdm(dofy) >= 1 And ghdm(dofy) > 0.8 * GHmaxDy(dofy) Then
                    If ghdm(dofy) > 0.5 * ghi(l) Then
                        hildder = sdu_x(l) / 24
                        hildday = sdo_x(l) / 24
                    Else
                        hildder = sdu_mo(l) / 24
                        hildday = sdo_mo(l) / 24
                    End If
                End If

                If dofy > 0 Then
                    If ghdm(dofy - 1) > 0.5 * ghi(l) Then
                        hiltdd1 = sdu_x(l) / 24
                        hiltdd2 = sdo_x(l) / 24
                    Else
                        hiltdd1 = sdu_mo(l) / 24
                        hiltdd2 = sdo_mo(l) / 24
                    End If

                    ' Step mean and spread average today's and yesterday's choices; both are
                    ' divided by 24 above and multiplied back below, so two means of 0.48 give a
                    ' 0.48 step before noise.
                    hiltddx = (hildder + hiltdd1) / 2
                    bigdd = (hildday + hiltdd2) / 2
                End If
                If ghdm(dofy) > 0 Then
                    ' Without radiation on the day only the zero-mean noise term is used.
                    hiltd = hiltddx + mnd_math.Gauss() * bigdd
                Else
                    hiltd = mnd_math.Gauss() * bigdd
                End If

                If dofy > 0 Then
                    ' Each day builds on the previous one, and day 0 starts from December's mean
                    ' tti(11). A month's first day builds on the previous month's last day, which
                    ' by then already holds its ranked level.
                    Taday(dofy) = Taday(dofy - 1) + hiltd * 24
                Else
                    Taday(dofy) = tti(11)
                End If

            Next dofm
            ' After the loop dofy is the month's last day, so this compares the second-to-last day
            ' with the midpoint of this and next month's mean.
            hiltmx = (Taday(dofy - 1) - ((TiTa(l) + TiTa(l + 1)) / 2))
            If Abs(TiTa(l) - TiTa(l + 1)) > 4 Or bigdd > 3 Then
                hilseldd = 4.0
            Else : hilseldd = 2.0
            End If
            ' If the walk has drifted past the tolerance, a linear ramp is subtracted so the
            ' excess vanishes by month end; dofm equals Days after the loop. Example: hiltmx=7,
            ' tolerance 2 and Days=31 give hil≈0.161, lowering day 30 by about 4.84.
            If Abs(hiltmx) > hilseldd Then
                If hiltmx > hilseldd Then
                    hil = (hiltmx - hilseldd) / dofm
                Else
                    hil = (hiltmx + hilseldd) / dofm
                End If
                GaussSumCorr = 0
                For dofm = 0 To Days - 1
                    dofy = dofm + tnr(l + 1, sy(l + 1))

                    tn22 = 0
                    Taday(dofy) = Taday(dofy) - hil * dofm
                    GaussSumCorr = GaussSumCorr + Taday(dofy)
                Next dofm

            End If

            tamin2 = 50
            TamMAX = -90

            Dim Tam(30) As Single
            Dim tamin(30) As Single
            Dim ittam(30) As Integer
            ' Tam(r) is the value for the day of rank r, coldest first, linearly interpolated
            ' between the seven levels at fixed ranks. For a 31-day month the anchors are 0, 2, 5,
            ' 15, 25, 28 and 30, with midpoints at 1 and 29; rank 10, for example, is the average
            ' of tdm(2) and tdm(3).
            Tam(0) = tdm(0, l)

            Tam(Days - 1) = tdm(6, l)

            For dofm = 0 To Days - 1
                dofy = dofm + tnr(l + 1, sy(l + 1))


                If dofm = 1 Then
                    Tam(dofm) = (tdm(0, l) + tdm(1, l)) / 2
                End If
                If dofm = 2 Then Tam(dofm) = tdm(1, l)
                If dofm > 2 And dofm < 5 Then
                    Tam(dofm) = tdm(1, l) * ((5 - dofm) / 3) + tdm(2, l) * ((dofm - 2) / 3)
                End If
                If dofm = 5 Then
                    Tam(dofm) = tdm(2, l)
                End If

                If Days > 29 Then


                    If dofm > 5 And dofm < 15 Then
                        Tam(dofm) = tdm(2, l) * ((15 - dofm) / 10) + tdm(3, l) * ((dofm - 5) / 10)
                    End If
                    If dofm = 15 Then
                        Tam(dofm) = tdm(3, l)
                    End If
                    If Days = 31 Then
                        If dofm > 15 And dofm < 25 Then
                            Tam(dofm) = tdm(3, l) * ((25 - dofm) / 10) + tdm(4, l) * ((dofm - 15) / 10)
                        End If
                        If dofm = 25 Then Tam(dofm) = tdm(4, l)
                        If dofm > 25 And dofm < 28 Then
                            Tam(dofm) = tdm(4, l) * ((28 - dofm) / 3) + tdm(5, l) * ((dofm - 25) / 3)
                        End If
                        If dofm = 28 Then
                            Tam(dofm) = tdm(5, l)
                        End If
                        If dofm = 29 Then
                            Tam(dofm) = (tdm(5, l) + tdm(6, l)) / 2
                        End If
                    Else
                        If dofm > 15 And dofm < 24 Then
                            Tam(dofm) = tdm(3, l) * ((24 - dofm) / 9) + tdm(4, l) * ((dofm - 15) / 9)
                        End If
                        If dofm = 24 Then Tam(dofm) = tdm(4, l)
                        If dofm > 24 And dofm < 27 Then
                            Tam(dofm) = tdm(4, l) * ((27 - dofm) / 3) + tdm(5, l) * ((dofm - 24) / 3)
                        End If
                        If dofm = 27 Then
                            Tam(dofm) = tdm(5, l)
                        End If
                        If dofm = 28 Then
                            Tam(dofm) = (tdm(5, l) + tdm(6, l)) / 2
                        End If


                    End If

                Else
                    ' Months of up to 29 days use anchors 0, 2, 5, 14, 23, 25 and Days-1, with
                    ' midpoints at 1, 24 and 26.
                    If dofm > 5 And dofm < 14 Then
                        Tam(dofm) = tdm(2, l) * ((14 - dofm) / 9) + tdm(3, l) * ((dofm - 5) / 9)
                    End If
                    If dofm = 14 Then Tam(dofm) = tdm(3, l)
                    If dofm > 14 And dofm < 23 Then
                        Tam(dofm) = tdm(3, l) * ((23 - dofm) / 9) + tdm(4, l) * ((dofm - 14) / 9)
                    End If
                    If dofm = 23 Then
                        Tam(dofm) = tdm(4, l)
                    End If

                    If dofm = 24 Then
                        Tam(dofm) = (tdm(4, l) + tdm(5, l)) * 0.5
                    End If

                    If dofm = 25 Then
                        Tam(dofm) = tdm(5, l)
                    End If
                    If dofm = 26 Then
                        Tam(dofm) = (tdm(5, l) + tdm(6, l)) / 2
                    End If

                End If

            Next dofm

            tamin(0) = -100

            ' Pass j finds the smallest walk value strictly above the previous pass's value, so
            ' ittam(j) is the day of rank j. With tied values only one of the tied days gets a
            ' rank, and unfilled ranks keep day index 0.
            For j = 0 To Days - 1
                tamin(j) = 100

                For k = 0 To Days - 1
                    dofy = k + tnr(l + 1, sy(l + 1))


                    If j > 0 Then
                        If Taday(dofy) < tamin(j) And Taday(dofy) > tamin(j - 1) Then
                            tamin(j) = Taday(dofy)
                            ittam(j) = k
                        End If
                    Else
                        If Taday(dofy) < tamin(j) Then
                            tamin(j) = Taday(dofy)
                            ittam(j) = k
                        End If
                    End If
                Next k


            Next j

            For k = 0 To Days - 1
                If ittam(k) < 0 Then
                    ittam(k) = 0
                End If
            Next k


            ' Replaces each day's walk value by the level of its rank, so the month takes the tdm
            ' profile while keeping the walk's warm and cold order.
            For dofm = 0 To Days - 1
                Taday(ittam(dofm) + tnr(l + 1, sy(l + 1))) = Tam(dofm)
            Next dofm

            'smoothing special points
            If l = 0 And latrad > 0 Or l = 6 And latrad < 0 Then
                ' Entered for month 0 when latrad is positive and for month 6 when it is negative,
                ' as And binds tighter than Or. lower will hold the day-of-year index that starts
                ' the coldest 4-day window.
                Dim lower As Short = 0
                Dim tm(30) As Single
                Dim tmmin As Single = 100.0
                Dim ttm6 As Short


                ' Taday is indexed here by day of year directly, so month 6 windows start at
                ' offset 181 rather than via tnr.
                If l = 6 Then
                    ttm6 = 181
                Else
                    ttm6 = 0
                End If


                For j = (0 + ttm6) To (Days - 4 + ttm6)
                    tm(j - ttm6) = (Taday(j) + Taday(j + 1) + Taday(j + 2) + Taday(j + 3)) / 4

                    If tm(j - ttm6) < tmmin Then
                        tmmin = tm(j - ttm6)
                        lower = j
                    End If

                Next j


                ' tmin2 is how far the coldest 4-day mean sits from tp0. Between 0.25 and 1 the
                ' four days are shifted by tmin2 and clamped at the lowest level; a mean of -8.5
                ' against a tp0 of -9 lowers them by 0.5. Differences of 0.25 or less, or exactly
                ' 1, are left alone.
                tmin2 = tmmin - tp0
                If Abs(tmin2) > 0.25 And Abs(tmin2) < 1 Then
                    For j = 0 To 3
                        If latrad > 0 Then
                            If tdm(0, 0) <> Taday(j + lower) Then Taday(j + lower) = Taday(j + lower) - tmin2
                            If Taday(j + lower) < tdm(0, 0) Then Taday(j + lower) = tdm(0, 0)
                        Else
                            If tdm(0, 6) <> Taday(j + lower) Then Taday(j + lower) = Taday(j + lower) - tmin2

                            If Taday(j + lower) < tdm(0, 6) Then Taday(j + lower) = tdm(0, 6)
                        End If
                    Next j
                ElseIf Abs(tmin2) > 1 Then
                    If latrad > 0 Then
                        For j = 0 To 3
                            If tdm(0, 0) <> Taday(j + lower) Then Taday(j + lower) = Taday(j + lower) - tmin2
                            If Taday(j + lower) < tdm(0, 0) Then Taday(j + lower) = tdm(0, 0)

                        Next j
                        ' For larger differences four neighbouring days are shifted the other way
                        ' and capped at the highest level, offsetting the change in the monthly
                        ' sum. These are the four days before the window if it starts after day 15
                        ' of the month, otherwise the four after it.
                        If lower > 15 Then
                            For j = 0 To 3
                                If Taday(j + lower - 4) <> tdm(6, 0) Then Taday(j + lower - 4) = Taday(j + lower - 4) + tmin2
                                If Taday(j + lower - 4) > tdm(6, 0) Then Taday(j + lower - 4) = tdm(6, 0)
                            Next j
                        Else
                            For j = 0 To 3
                                If Taday(j + lower + 4) <> tdm(6, 0) Then Taday(j + lower + 4) = Taday(j + lower + 4) + tmin2
                                If Taday(j + lower + 4) > tdm(6, 0) Then Taday(j + lower + 4) = tdm(6, 0)
                            Next j
                        End If
                    Else
                        For j = 0 To 3
                            If tdm(0, 6) <> Taday(j + lower) Then Taday(j + lower) = Taday(j + lower) - tmin2
                            If Taday(j + lower) < tdm(0, 6) Then Taday(j + lower) = tdm(0, 6)

                        Next j
                        ' 196 is 181 + 15, the same day-15 threshold relative to the start of
                        ' month 6.
                        If lower > 196 Then
                            For j = 0 To 3
                                If Taday(j + lower - 4) <> tdm(6, 6) Then Taday(j + lower - 4) = Taday(j + lower - 4) + tmin2
                                If Taday(j + lower - 4) > tdm(6, 6) Then Taday(j + lower - 4) = tdm(6, 6)
                            Next j
                        Else
                            For j = 0 To 3
                                If Taday(j + lower + 4) <> tdm(6, 6) Then Taday(j + lower + 4) = Taday(j + lower + 4) + tmin2
                                If Taday(j + lower + 4) > tdm(6, 6) Then Taday(j + lower + 4) = tdm(6, 6)
                            Next j
                        End If
                    End If
                End If
            End If
            ' The start values act as bounds: a month whose days all exceed 40 reports 40 as its
            ' minimum, and one whose days all lie below -50 reports -50 as its maximum.
            TamMAX = -50
            tamin2 = 40

            GaussSumCorr = 0

            tsdu = 0 : tsdo = 0
            For dofm = 0 To Days - 1
                dofy = tnr(l + 1, sy(l + 1)) + dofm
                If Taday(dofy) > TamMAX Then TamMAX = Taday(dofy)
                If Taday(dofy) < tamin2 Then tamin2 = Taday(dofy)
                GaussSumCorr = GaussSumCorr + Taday(dofy)
            Next dofm

            ' minti and maxti record the month's final range after ranking and smoothing.
            minti(l) = tamin2
            maxti(l) = TamMAX

        Next l

    End Sub

End Module
