' Turns each month's rain total rri and rainy-day count rdi into daily amounts (rr_dy), hourly
' amounts (ppt) and an hourly directional value (drr), with monthly and yearly sums of drr in
' drrmon. For each month y it works in five stages: it picks the rainy days in ascending order of
' ktdy, gives them amounts that shrink from the first pick to the last, and lengthens the longest
' dry run. It then spreads each day's amount over hours chosen by bew and a noisy daily cycle, and
' converts each hourly amount to drr using ff, dd and the FlAziDeg/FlNeigDeg settings. All state
' is shared through module-level arrays indexed by day of year, found as day of month plus tnr(y +
' 1, sy(y + 1)).
Option Strict Off
Option Explicit On

Partial Module mngen


    Sub rainmaker()
        Dim drop, eta, j As Single
        Dim x, i, tpc As Short
        Dim de As Single
        Dim wda, gab, pcf, wd As Short
        Dim noise(), ds1() As Single
        Dim edc(30) As Integer
        Dim tf As Short
        Dim etp(30) As Single
        Dim tmin As Single
        Dim y, nh, nts, si As Short
        Dim rndSeed, dif As Single
        Dim rbm, gd As Short
        Dim p(30) As Single
        Dim tp(,) As Single
        Dim rrm As Short
        Dim rrc(30) As Integer
        Dim rrt(23) As Single
        Dim ds, rrf, hns As Single
        Dim oh_ As Short
        Dim fe, dec, Mr As Single

        ' The tp array is sized for 366 days by 24 hours, and noise and ds1 hold one value per
        ' hour of the day.
        ReDim tp(365, 23)
        ReDim noise(23)
        ReDim ds1(23)
        ' Calling Rnd with a negative argument reseeds the VB generator to a fixed point, so any
        ' later Rnd-based draws repeat the same sequence on every call of this routine.
        rndSeed = Rnd(-0.153)
        ' drrmon(12) holds the yearly total and is cleared once before the month loop, while
        ' drrmon(y) is cleared at the start of each month.
        drrmon(12) = 0
        y = 0

        Do
            drrmon(y) = 0 ' Monthly Sums

            ' This is the default number of rain events, 1.3 times the rainy-day count, truncated
            ' to Short by rounding.
            rbm = CShort(rdi(y) * 1.3) ' max number of events is the treshold for rainy events

            If rdi(y) > 2 Then
                ' fe rises as the mean amount per rainy day falls and is clamped to 1..3, so
                ' drizzly months get more events. Example: rdi=10 and rri=50 give a ratio of 5, fe
                ' = 0.971 + 3.445/5 ≈ 1.66, and rbm = 17.
                fe = 0.971 + 3.445 / (rri(y) / rdi(y))
                If fe < 1 Then fe = 1
                If fe > 3 Then fe = 3
                rbm = CShort(rdi(y) * fe)
                ' wd is the dry-run length that the gap-stretching step below aims for. With
                ' rdi=10, 22.041 - 6.507·ln 10 ≈ 7.06 rounds to 7, and 1.1·7 = 7.7 is stored as 8.
                ' It is set only here, but the gap step also requires rdi > 2, so it always uses
                ' this month's value.
                wd = 1.1 * CInt(22.041 - 6.507 * System.Math.Log(rdi(y))) ' hmax
            Else
                rbm = CShort(rdi(y) * 1.3)
            End If

            tpc = DaysPerMonth(y) ' days per month

            ' A month cannot have more events than days, because each event is placed on a
            ' distinct day-of-month index of p.
            If rbm > tpc Then rbm = tpc

            ' A month with no events or no rain skips to the Else branch, which zeroes ppt and drr
            ' for all of its hours.
            If rbm > 0 And rri(y) > 0 Then

                hns = rri(y) / rbm 'hns = average for each rainy day

                ' tmin starts at 1, so only days with ktdy below 1 can be chosen as rainy days.
                tmin = 1
                etp(0) = 0
                si = 0
                Do
                    etp(si) = 0
                    edc(si) = 0
                    si = si + 1
                Loop Until si > 30

                ' Each pass picks the day whose ktdy is the smallest value strictly greater than
                ' the previous pick. The result is that edc lists days in ascending ktdy order,
                ' and days with equal ktdy are not picked twice.
                For si = 0 To rbm - 1 'si=0 to n of rainy days-1
                    For dofm = 0 To tpc - 1
                        dofy = dofm + tnr(y + 1, sy(y + 1))
                        If si > 0 Then
                            If ktdy(dofy) < tmin And ktdy(dofy) > etp(si - 1) Then
                                tmin = ktdy(dofy)
                                tf = dofm
                            End If
                        ElseIf ktdy(dofy) < tmin Then
                            tmin = ktdy(dofy)
                            tf = dofm
                        End If
                    Next
                    ' If no day qualifies in a pass, etp gets 1 and edc keeps the day index tf
                    ' held from the previous pass.
                    etp(si) = tmin 'si-th-event
                    edc(si) = tf 'si-th-event
                    tmin = 1
                Next si

                ' p(0..30) is indexed by day of month and holds that day's rain amount.
                x = 0
                Do
                    p(x) = 0
                    x = x + 1
                Loop Until x > 30

                ' assign each raindata ... allocate singular events
                rrf = 0
                hns = rri(y) / rbm 'avg event height
                oh_ = 0
                For si = 0 To rbm - 1
                    x = edc(si)  ' reference day of month
                    ' dif runs from near 1 for the first event down to near 0 for the last. With
                    ' rbm=4 it takes the values 3.25/3.5, 2.25/3.5, 1.25/3.5 and 0.25/3.5.
                    dif = (rbm - si - 1 + 0.25) / (rbm - 0.5)
                    ' This is a quantile-style curve. For rbm=4 the factors (-ln(1-dif))^1.3333
                    ' are about 3.65, 1.04, 0.34 and 0.03, so the lowest-ktdy day gets about
                    ' 3.1·hns. The four sum to about 4.25·hns against a target of 4·hns. oh_
                    ' counts events above 1.
                    p(x) = 0.84 * hns * (-System.Math.Log(1 - dif)) ^ 1.3333
                    rrf = rrf + p(x) 'rrf is sum of all events
                    If p(x) > 1 Then oh_ = oh_ + 1
                Next si

                If rbm > 0 Then
                    ' If the event sum is off the monthly total by more than 1, all amounts are
                    ' scaled by rri(y)/rrf and the count of events above 1 is redone.
                    If System.Math.Abs(rrf - rri(y)) > 1 Then
                        oh_ = 0
                        x = 0
                        While x <= 30
                            ' The loop scales all 31 slots, but unused slots stay 0 because they
                            ' start at 0.
                            p(x) = p(x) * (rri(y) / rrf)
                            If p(x) > 1 Then oh_ = oh_ + 1
                            x = x + 1
                        End While
                    End If
                End If

                ' This scan finds the longest run of dry days. gab is its length and pcf is the
                ' last day of the first such run, because a tie does not replace it. The run
                ' covers days pcf-gab+1 to pcf, with rain on day pcf+1 to its right and on day
                ' pcf-gab to its left.
                wda = 0
                gab = 0
                For dofm = 0 To tpc - 1
                    dofy = dofm + tnr(y + 1, sy(y + 1))
                    If p(dofm) = 0 Then
                        wda = wda + 1
                    Else
                        wda = 0
                    End If
                    If wda > gab Then
                        gab = wda
                        pcf = dofm
                    End If
                Next

                ' Stretching happens only when the longest dry run is at least 2 days shorter than
                ' wd, shorter than 22 days, and the month has more than 2 rainy days.
                If (wd - gab) >= 2 And gab < 22 And rdi(y) > 2 Then
                    ' For a run ending after MAXREP and before day 22, the code moves the right
                    ' neighbour event first, then the left neighbour event, lengthening the run at
                    ' both ends by one day each.
                    If pcf > MAXREP And pcf < 22 Then
                        gd = 0
                        ' The code looks for the first later dry day that either has ktdy = 0 or
                        ' has GHmaxDy/ghexdy below 0.5. It moves the pcf+1 amount there, so the
                        ' dry run grows by a day while the monthly total is unchanged.
                        For i = pcf + 1 To tpc - 1
                            If ktdy(i + tnr(y + 1, sy(y + 1))) = 0 Then  ' if no data available
                                If p(i) = 0 And gd = 0 Then ' move the gap at first suitable place
                                    p(i) = p(pcf + 1)
                                    p(pcf + 1) = 0
                                    gd = -1
                                    ' Setting i to tpc-1 makes Next step past the upper bound,
                                    ' which ends the search after the first move. gd guards
                                    ' against a second move in the same pass.
                                    i = tpc - 1
                                End If
                            ElseIf p(i) = 0 And (GHmaxDy(i + tnr(y + 1, sy(y + 1))) / ghexdy(i + tnr(y + 1, sy(y + 1)))) < 0.5 And gd = 0 Then
                                p(i) = p(pcf + 1)
                                p(pcf + 1) = 0
                                gd = -1
                                i = tpc - 1
                            End If
                        Next i
                        gd = 0
                        ' The same search is run leftwards from the day before pcf-gab, moving the
                        ' left neighbour's amount. Setting i = 1 lets Next step to 0, which ends
                        ' the Step -1 loop.
                        For i = pcf - gab - 1 To 1 Step -1
                            If ktdy(i + tnr(y + 1, sy(y + 1))) = 0 Then
                                If p(i) = 0 And gd = 0 Then
                                    p(i) = p(pcf - gab)
                                    p(pcf - gab) = 0
                                    gd = -1
                                    i = 1
                                End If
                            ElseIf p(i) = 0 And (GHmaxDy(i + tnr(y + 1, sy(y + 1))) / ghexdy(i + tnr(y + 1, sy(y + 1)))) < 0.5 And gd = 0 Then
                                p(i) = p(pcf - gab)
                                p(pcf - gab) = 0
                                gd = -1
                                i = 1
                            End If
                        Next i
                    ElseIf pcf <= MAXREP Then   ' seched from left
                        gd = 0
                        For i = pcf + 1 To tpc - 1
                            If ktdy(i + tnr(y + 1, sy(y + 1))) = 0 Then
                                If p(i) = 0 And gd = 0 Then
                                    p(i) = p(pcf + 1)
                                    p(pcf + 1) = 0
                                    gd = -1
                                    i = tpc - 1
                                End If
                            ElseIf p(i) = 0 And (GHmaxDy(i + tnr(y + 1, sy(y + 1))) / ghexdy(i + tnr(y + 1, sy(y + 1)))) < 0.5 And gd = 0 Then
                                p(i) = p(pcf + 1)
                                p(pcf + 1) = 0
                                gd = -1
                                i = tpc - 1
                            End If
                        Next i
                        If p(pcf + 2) > 0 Then '  check right neighbour=  second step
                            gd = 0
                            For i = pcf + 2 To tpc - 1
                                If ktdy(i + tnr(y + 1, sy(y + 1))) = 0 Then
                                    If p(i) = 0 And gd = 0 Then
                                        p(i) = p(pcf + 2)
                                        p(pcf + 2) = 0
                                        gd = -1
                                        i = tpc - 1
                                    End If
                                ElseIf p(i) = 0 And (GHmaxDy(i + tnr(y + 1, sy(y + 1))) / ghexdy(i + tnr(y + 1, sy(y + 1)))) < 0.5 And gd = 0 Then
                                    p(i) = p(pcf + 2)
                                    p(pcf + 2) = 0
                                    gd = -1
                                    i = tpc - 1
                                End If
                            Next i
                        End If
                    Else ' seeched from right
                        gd = 0
                        For i = pcf - gab - 1 To 1 Step -1
                            If ktdy(i + tnr(y + 1, sy(y + 1))) = 0 Then
                                If p(i) = 0 And gd = 0 Then
                                    p(i) = p(pcf - gab)
                                    p(pcf - gab) = 0
                                    gd = -1
                                    i = 1
                                End If
                            ElseIf p(i) = 0 And (GHmaxDy(i + tnr(y + 1, sy(y + 1))) / ghexdy(i + tnr(y + 1, sy(y + 1)))) < 0.5 And gd = 0 Then
                                p(i) = p(pcf - gab)
                                p(pcf - gab) = 0
                                gd = -1
                                i = 1
                            End If
                        Next i
                        If p(pcf - gab - 1) > 0 Then ' = second step
                            gd = 0
                            For i = pcf - gab - 2 To 1 Step -1
                                If ktdy(i + tnr(y + 1, sy(y + 1))) = 0 Then
                                    If p(i) = 0 And gd = 0 Then
                                        p(i) = p(pcf - gab - 1)
                                        p(pcf - gab - 1) = 0
                                        gd = -1
                                        i = 1
                                    End If
                                ElseIf p(i) = 0 And (GHmaxDy(i + tnr(y + 1, sy(y + 1))) / ghexdy(i + tnr(y + 1, sy(y + 1)))) < 0.5 And gd = 0 Then
                                    p(i) = p(pcf - gab - 1)
                                    p(pcf - gab - 1) = 0
                                    gd = -1
                                    i = 1
                                End If
                            Next i
                        End If
                    End If
                End If

                ' Each day of the month is processed here. Its hourly arrays are cleared first, so
                ' hours not chosen below stay at 0.
                For dofm = 0 To tpc - 1
                    dofy = dofm + tnr(y + 1, sy(y + 1))
                    For hi = 0 To 23
                        drr(dofy, hi) = 0
                        ppt(dofy, hi) = 0
                    Next
                    rr_dy(dofy) = p(dofm)
                    If p(dofm) > 0 Then
                        ' This sets the number of rain hours from the day's amount relative to the
                        ' monthly mean hns, clamped to 1..24. Example: with p = hns = 5,
                        ' 1.5·(4.096 + 1.825 - 0.145) ≈ 8.66, which rounds to 9 hours.
                        nts = CShort(1.5 * (4.096 * p(dofm) / hns + 0.365 * hns - 0.029 * p(dofm)))
                        If nts > 24 Then nts = 24
                        If nts < 1 Then nts = 1
                        For hi = 0 To 23
                            ' dif is a daily cycle of 1 + 0.15·cos((hi+1)·π/12). It is lowest at
                            ' hour 11 (0.85) and highest at hour 23 (1.15).
                            dif = 1 + 0.15 * System.Math.Sin(System.Math.PI / 2 + (hi + 1) * System.Math.PI / 12)
                            If hi > 0 Then
                                ' The noise term is autocorrelated, with each hour keeping 0.7 of
                                ' the previous hour's noise. Hours close in time therefore get
                                ' similar ds1 scores.
                                noise(hi) = 0.7 * noise(hi - 1) + 0.2 * Gauss() 'store
                            Else
                                noise(hi) = 0.2 * Gauss()
                            End If
                            ds1(hi) = noise(hi) + dif
                        Next

                        ' The code counts hours with bew of at least 8. The threshold steps down
                        ' to 7, then 6, until enough hours exist for nts.
                        nh = 0
                        For hi = 0 To 23
                            If bew(dofy, hi) >= 8 Then nh = nh + 1
                        Next

                        If nh >= nts Then
                            ds = -10
                            si = 0
                            While si <= 23
                                rrt(si) = 0 'raintimes
                                rrc(si) = 0
                                si = si + 1
                            End While
                            ' Each pass takes the hour with the highest ds1 score strictly below
                            ' the previous pick, among hours meeting the bew threshold. The first
                            ' pass uses 10 as the ceiling. The result is that rrc lists rain hours
                            ' in descending ds1 order.
                            For si = 0 To nts - 1
                                For hi = 0 To 23
                                    If si > 0 Then
                                        If (ds1(hi) > ds) And (ds1(hi) < rrt(si - 1)) And (bew(dofy, hi) >= 8) Then
                                            ds = ds1(hi)
                                            rrm = hi
                                        End If
                                    Else
                                        If (ds1(hi) > ds) And (ds1(hi) < 10) And (bew(dofy, hi) >= 8) Then
                                            ds = ds1(hi)
                                            rrm = hi
                                        End If
                                    End If
                                Next
                                rrt(si) = ds
                                rrc(si) = rrm
                                ds = -10
                            Next si
                        Else
                            nh = 0
                            For hi = 0 To 23
                                If bew(dofy, hi) >= 7 Then nh = nh + 1
                            Next
                            If nh >= nts Then
                                ds = -10
                                rrt(0) = 10
                                For si = 0 To 23
                                    ' In the bew≥7 fallback, hours with bew = 8 get +0.5 added to
                                    ' ds1, so they rank ahead of hours with bew = 7.
                                    If bew(dofy, si) = 8 Then ds1(si) = ds1(si) + 0.5
                                    rrt(si) = 0
                                    rrc(si) = 0
                                Next si
                                For si = 0 To nts - 1
                                    For hi = 0 To 23
                                        If si > 0 Then
                                            If (ds1(hi) > ds) And (ds1(hi) < rrt(si - 1)) And (bew(dofy, hi) >= 7) Then
                                                ds = ds1(hi)
                                                rrm = hi
                                            End If
                                        Else
                                            If (ds1(hi) > ds) And (ds1(hi) < 10) And (bew(dofy, hi) >= 7) Then
                                                ds = ds1(hi)
                                                rrm = hi
                                            End If
                                        End If
                                    Next
                                    rrt(si) = ds
                                    rrc(si) = rrm
                                    ds = -10
                                Next si
                            Else
                                nh = 0
                                For hi = 0 To 23
                                    If bew(dofy, hi) >= 6 Then nh = nh + 1
                                Next
                                If nh >= nts Then
                                    ds = -10
                                    rrt(0) = 10
                                    For si = 0 To 23
                                        ' In the bew≥6 fallbacks, bonuses of +0.25 for bew = 7 and
                                        ' +0.5 for bew = 8 rank those hours ahead of hours with
                                        ' bew = 6.
                                        If bew(dofy, si) = 7 Then ds1(si) = ds1(si) + 0.25
                                        If bew(dofy, si) = 8 Then ds1(si) = ds1(si) + 0.5
                                        rrt(si) = 0
                                        rrc(si) = 0
                                    Next si
                                    For si = 0 To nts - 1
                                        For hi = 0 To 23
                                            If si > 0 Then
                                                If (ds1(hi) > ds) And (ds1(hi) < rrt(si - 1)) And (bew(dofy, hi) >= 6) Then
                                                    ds = ds1(hi)
                                                    rrm = hi
                                                End If
                                            Else
                                                If (ds1(hi) > ds) And (ds1(hi) < 10) And (bew(dofy, hi) >= 6) Then
                                                    ds = ds1(hi)
                                                    rrm = hi
                                                End If
                                            End If
                                        Next
                                        rrt(si) = ds
                                        rrc(si) = rrm
                                        ds = -10
                                    Next si
                                Else
                                    ' When too few hours reach bew 6, nts drops to that count. If
                                    ' the count is 0, no hour receives rain and the day's amount
                                    ' appears only in rr_dy.
                                    nts = nh
                                    ds = -10
                                    rrt(0) = 10
                                    For si = 0 To 23
                                        If bew(dofy, si) = 7 Then ds1(si) = ds1(si) + 0.25
                                        If bew(dofy, si) = 8 Then ds1(si) = ds1(si) + 0.5
                                        rrt(si) = 0
                                        rrc(si) = 0
                                    Next si
                                    For si = 0 To nts - 1
                                        For hi = 0 To 23
                                            If si > 0 Then
                                                If (ds1(hi) > ds) And (ds1(hi) < rrt(si - 1)) And (bew(dofy, hi) >= 6) Then
                                                    ds = ds1(hi)
                                                    rrm = hi
                                                End If
                                            Else
                                                If (ds1(hi) > ds) And (ds1(hi) < 10) And (bew(dofy, hi) >= 6) Then
                                                    ds = ds1(hi)
                                                    rrm = hi
                                                End If
                                            End If
                                        Next
                                        rrt(si) = ds
                                        rrc(si) = rrm
                                        ds = -10
                                    Next si
                                End If
                            End If
                        End If
                        For hi = 0 To 23
                            ppt(dofy, hi) = 0
                        Next
                        rrf = 0
                        For si = 0 To nts - 1
                            x = rrc(si)
                            ' Hourly shares use the same quantile-style curve as the daily
                            ' amounts, so the top-ranked hour gets the most rain. For nts=3 the
                            ' factors (-ln(1-dif))^1.7 are about 4.13, 0.54 and 0.02, which is
                            ' roughly 88%, 11% and 0.5% after scaling.
                            dif = (nts - si + 0.25 - 1) / (nts - 0.5)
                            ppt(dofy, x) = 0.6474 * (p(dofm) / nts) * (-System.Math.Log(1 - dif)) ^ 1.7
                            rrf = rrf + ppt(dofy, x)
                        Next si

                        For si = 0 To nts - 1 'every data becomes replaced by hourly ones
                            x = rrc(si)
                            ' Rescaling by p/rrf makes each day's hourly amounts add up exactly to
                            ' p(dofm).
                            ppt(dofy, x) = ppt(dofy, x) * (p(dofm) / rrf)
                            ' drop grows slowly with the hourly amount. For ppt = 1 it is 1.3, eta
                            ' ≈ 1.001 and dec ≈ 3.92, so Mr ≈ 0.229·ff.
                            drop = 1.3 * ppt(dofy, x) ^ 0.232
                            eta = drop * 0.7700972158645494
                            dec = -0.16603 + 4.91884 * eta - 0.888016 * eta ^ 2 + 0.054888 * eta ^ 3
                            ' Capping dec at 9.2 keeps de from falling below about 0.109.
                            If dec >= 9.2 Then dec = 9.2
                            de = 1 / dec
                            Mr = 0.9 * de * ff(dofy, x) * ppt(dofy, x)
                            If FlNeigDeg > 0 Then
                                ' j is the angle between FlAziDeg and dd, wrapped into -180..180.
                                ' For example, 350 - 10 = 340 becomes -20.
                                j = FlAziDeg - dd(dofy, x)
                                If j > 180 Then
                                    j = j - 360
                                End If
                                If j < -180 Then j = j + 360
                                ' Only directions within 90 degrees of FlAziDeg contribute, scaled
                                ' by the cosine of the angle. Other directions give 0, and when
                                ' FlNeigDeg is 0 or less no direction factor is applied.
                                If System.Math.Abs(j) < 90 Then
                                    ' DGTORD converts degrees to radians.
                                    Mr = Mr * System.Math.Cos(DGTORD * j)
                                Else
                                    Mr = 0
                                End If
                            End If
                            drr(dofy, x) = Mr
                            If drr(dofy, x) < 0 Then drr(dofy, x) = 0
                            ' Each hourly drr value, never negative, is added to both the month's
                            ' sum and the year's sum in drrmon(12).
                            drrmon(y) += drr(dofy, x)
                            drrmon(12) += drr(dofy, x)
                        Next si

                    Else  'every hour becomes zero .. no rainfall
                        ' Days without rain get zero in every hour of both ppt and drr.
                        For hi = 0 To 23
                            ppt(dofy, hi) = 0
                            drr(dofy, hi) = 0
                        Next
                    End If
                Next
            Else
                For dofm = 0 To tpc - 1
                    dofy = dofm + tnr(y + 1, sy(y + 1))
                    For hi = 0 To 23
                        ppt(dofy, hi) = 0
                        drr(dofy, hi) = 0
                    Next
                Next
            End If

            ' The outer loop covers months 0 to 11. Because drrmon(12) is not reset inside the
            ' loop, it ends up as the yearly total.
            y += 1
        Loop Until y > 11


        '========================================================
        ' END OF MAIN SUB
        '========================================================


    End Sub

End Module
