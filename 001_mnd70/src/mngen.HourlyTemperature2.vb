' Builds hourly air temperatures ta(dofy, ih) for every day of the year and converts temperature
' and relative humidity into a frost point. TaGenHour2 first derives a clipped daily minimum and
' maximum for each day from taday and that day's irradiance share, and stores them in daymin and
' daymax. A second pass shapes each day's 24 hours: a night-time ramp towards the minimum, a
' daytime curve driven by cumulative irradiance, and an evening decline towards the next morning.
' The profile is then shifted towards taday and clipped to thmini and thmaxi. After each month it
' stores daily and monthly extremes, blends the hours around the month boundary and recomputes
' taday from the hourly values.
Partial Module mngen

    Sub TaGenHour2()
        '**********************************************************************
        'This subroutine generates the hourly values of air temperature
        '**********************************************************************

        Dim TaCorr As Single = 0.0
        Dim i, k, pastmax As Short
        Dim x, Tdx, SloCorr, tdnext As Single
        Dim ndays As Short
        Dim incrx As Single
        Dim ihs1, ih, ihs, ihs2, ihms As Short
        Dim a, hm2mo, hs0, hsx, rs As Single
        Dim dhms1(23), Dhour2(23) As Single
        Dim Tmax As Single
        Dim Dmax, Dbc As Short
        Dim thmax, thmin, Tdmax, Tdmin As Single
        Dim daymin(365), daymax(365) As Single
        Dim thmt50, thmt40, thmt30, thmt20, thmt10, thmt5 As Single
        Dim thmt21 As Short
        Dim Bit, tbl, Edm2, Gwm, Gw2m, Gwmcs, Bt, thm20a, ihsum, Tmean As Single
        Dim Dd, tdmx2, Td2mo, thm As Single
        Dim incra(24), tahour(24) As Single
        Dim tdcor(13) As Single
        Dim tb, tbn As Single

        ' incra and tahour have indices 0 to 24, so clearing 25 elements covers both arrays
        ' completely.
        Array.Clear(incra, 0, 25)
        Array.Clear(tahour, 0, 25)

        ' tdcor holds the monthly tti values shifted by one slot, with December's value copied
        ' into slot 0 and January's into slot 12.
        For i = 0 To 12 - 1
            tdcor(i) = tti(i)
        Next
        tdcor(0) = tti(12)
        tdcor(12) = tti(1)
        tb = tdcor(1)
        tbn = tdcor(1) - 0.5

        ' First pass: sets each day's minimum and maximum around its mean so that each month's
        ' daily extremes reach close to the month's thmini and thmaxi.
        For i = 0 To 11
            ndays = DaysPerMonth(i)

            ' Estimation of half-range of T at daily steps
            If ghi(i) > 0 Then
                ' SloCorr is the monthly mean range per unit of monthly irradiance, so a brighter
                ' day gets a proportionally wider range.
                SloCorr = (tddmax(i) - tddmin(i)) / ghi(i)
            Else
                SloCorr = 0
            End If
            thmax = -100.0
            thmin = 100.0
            dofm = 0
            Do While dofm <= ndays - 1
                dofy = dofm + tnr(i + 1, sy(i + 1))
                If ghdm(dofy) > 0.0 And SloCorr > 0.0 Then
                    Tdx = ghdm(dofy) * SloCorr
                Else
                    Tdx = 1.0
                End If
                ' Example: taday 10, ghdm 4 and SloCorr 2 give Tdx 8 and a range of 6 to 14; with
                ' thmini 7 the minimum becomes 7.
                Tdmin = taday(dofy) - Tdx / 2
                Tdmax = taday(dofy) + Tdx / 2
                If Tdmin < thmini(i) Then
                    Tdmin = thmini(i)
                End If
                If Tdmax > thmaxi(i) Then
                    Tdmax = thmaxi(i)
                End If
                ' ADD-min/max
                daymin(dofy) = Tdmin
                daymax(dofy) = Tdmax
                'die max temperaturen werden fistgelegt
                If daymax(dofy) > thmax Then
                    thmax = daymax(dofy)
                    Dmax = dofy
                End If
                If daymin(dofy) < thmin Then
                    thmin = daymin(dofy)
                    Dbc = dofy
                End If
                dofm = dofm + 1
            Loop
            ' If no day in the month came within 0.5 of the monthly limit, only the single most
            ' extreme day is moved to that limit minus or plus 0.5.
            If thmax < thmaxi(i) - 0.5 Then
                daymax(Dmax) = thmaxi(i) - 0.5
            End If
            If thmin > thmini(i) + 0.5 Then
                daymin(Dbc) = thmini(i) + 0.5
            End If
        Next

        ' Second pass: builds the 24 hourly values of each day and writes them into ta.
        For i = 0 To 11
            thm20a = 0.0
            ndays = DaysPerMonth(i)
            dofm = 0
            Do While dofm <= ndays - 1
                dofy = dofm + tnr(i + 1, sy(i + 1))
                Declination(dofy)
                rs = Wss()
                a = I0(dofy)
                Tmax = 0.0
                Gwm = 0.0
                Gw2m = 0.0
                Gwmcs = 0.0
                ihs = 0
                hm2mo = 0.0
                ihs1 = 11
                ihs2 = 14
                hs0 = 0.5
                hsx = 0.5
                ih = 0
                ' Sonnenwinkel is called before sinhs and hs are read, and those values are then
                ' used for the current hour.
                Do While ih <= 23
                    Sonnenwinkel(ih, True)
                    If sinhs > 0 Then
                        ihs = ihs + 1
                        If ihs = 1 Then
                            ihs1 = ih
                        End If
                        Gwm = Gwm + Gh(dofy, ih)
                        ' Dhour2 is cumulative Gh divided by a times the number of sunlit hours so
                        ' far, so it is a running ratio, and Tmax is its largest value.
                        Gw2m = Gw2m + a
                        Gwmcs = Gwmcs + Gcs(dofy, ih)
                        If Gw2m > 0.0 Then
                            Dhour2(ih) = Gwm / Gw2m
                        Else
                            Dhour2(ih) = 0.0
                        End If
                        If Gwmcs > 0.0 Then
                            dhms1(ih) = Gwm / Gwmcs
                        Else
                            dhms1(ih) = 0
                        End If
                        If Dhour2(ih) > Tmax Then Tmax = Dhour2(ih)
                        ihs2 = ih
                    End If
                    ' hs0 keeps the ratio from the first hour with a sun elevation above 5 degrees
                    ' and hsx keeps the ratio from the last such hour; both default to 0.5 when no
                    ' hour qualifies.
                    If hs * RDTODG > 5.0 Then
                        hm2mo = hm2mo + 1
                        If Gh(dofy, ih) > 0.0 Then
                            hsx = (1.0 - dh(dofy, ih) / Gh(dofy, ih)) / (1.0 - gdif(dofy, ih) / Gcs(dofy, ih))
                            If hm2mo = 1 Then
                                hs0 = (1.0 - dh(dofy, ih) / Gh(dofy, ih)) / (1.0 - gdif(dofy, ih) / Gcs(dofy, ih))
                            End If
                        End If
                    End If
                    tahour(ih) = 0
                    ih = ih + 1
                Loop
                ' These limits keep the morning ramp at least 3 hours long and leave at least one
                ' evening hour after the last sunlit hour.
                If ihs2 > 22 Then ihs2 = 22
                If ihs1 < 3 Then ihs1 = 3
                ihsum = 0.0
                ihs = 0
                Tdx = daymax(dofy) - daymin(dofy)
                Tdmin = daymin(dofy)
                Tdmax = daymax(dofy)
                Td2mo = -100.0
                k = 0
                ihms = 0
                pastmax = 0
                ih = 0
                Do While ih <= 23
                    Sonnenwinkel(ih, True)
                    ' Each day starts from the previous day's 23:00 value, so the days join
                    ' without a step; day 0 has no predecessor and starts above its minimum
                    ' instead.
                    If ih = 0 Then
                        If dofy > 0 Then
                            Dd = ta(dofy - 1, 23)
                        Else
                            Dd = daymin(0) + ihs1 * (0.231 + 0.458 * hs0)
                        End If
                        ' incrx is the per-hour change needed to go from Dd to the daily minimum
                        ' by sunrise hour ihs1.
                        incrx = (Tdmin - Dd) / (ihs1)
                    End If
                    If hs < 0 Or ih < ihs1 Or ih > ihs2 Then
                        If ih <= 12 Then
                            tahour(ih) = Dd + incrx * (ih + 1)
                            ' Example with Dd 12, Tdmin 6 and ihs1 6 (incrx -1): hours 0 to 2 give
                            ' 11, 10 and 9, then half steps give 8.5 and 8, then third steps give
                            ' about 7.67.
                            If ihs1 > 3 Then
                                If ih <= Fix(ihs1 / 3) Then
                                    tahour(ih) = Dd + incrx * (ih + 1)
                                ElseIf ih <= Fix(2 * ihs1 / 3) Then
                                    tahour(ih) = tahour(ih - 1) + incrx * 0.5
                                Else
                                    tahour(ih) = tahour(ih - 1) + incrx * 0.333
                                End If
                            End If
                        End If
                        ' thm holds the last night value before sunrise, and it is the base of the
                        ' daytime curve.
                        If ih <= 13 Then thm = tahour(ih)
                        If ih > 12 Then
                            ihms = ihms + 1
                            ' The evening slope Edm2 is computed once, at the first evening hour,
                            ' and every later hour reuses it.
                            If ihms = 1 Then
                                Bit = 0.231 + 0.458 * hsx
                                ' The last day of the year has no next day in daymin, so it
                                ' uses its own minimum.
                                If i < 11 Or dofm < ndays - 1 Then
                                    tdnext = Math.Max(daymin(dofy), daymin(dofy + 1))
                                Else
                                    tdnext = Tdmin
                                End If
                                If i < 11 Or dofm < ndays - 1 Then
                                    ' The slope aims at the next day's minimum at its sunrise
                                    ' hour. Example: 20 at the previous hour, ih 19, next minimum
                                    ' 8 and ihs1 6 give -12/11, about -1.09 per hour, and a
                                    ' projected 23:00 value of about 14.5.
                                    Edm2 = -(tahour(ih - 1) - daymin(dofy + 1)) / (24 - ih + ihs1)
                                    tdmx2 = tahour(ih - 1) + Edm2 * (23 - ih + 1)
                                    If tdmx2 < tdnext Then
                                        Edm2 = -(tahour(ih - 1) - tdnext) / (23 - ih + 1)
                                    End If
                                Else
                                    Edm2 = -(0.231 + 0.458 * hsx)
                                    tdmx2 = tahour(ih - 1) + Edm2 * (23 - ih + 1)
                                    If tdmx2 < Tdmin Then
                                        Edm2 = -(tahour(ih - 1) - Tdmin) / (23 - ih + 1)
                                    End If
                                End If
                            End If
                            tahour(ih) = tahour(ih - 1) + Edm2
                        End If
                    Else
                        k = k + 1
                        ' Bit scales the running irradiance ratio so that its peak Tmax lifts thm
                        ' exactly to the daily maximum, and the decline after the peak is 1.7
                        ' times steeper.
                        If k = 1 Then
                            If Tmax > 0 Then
                                Bit = (Tdmax - thm) / (Tmax)
                                tbl = 1.7F * Bit
                            Else
                                Bit = 0.0
                                tbl = 0.0
                            End If
                        End If
                        ' pastmax is a Short used as a Boolean: 0 until the hour whose Dhour2
                        ' equals Tmax, then -1, which makes Not pastmax false.
                        If Not pastmax Then
                            tahour(ih) = thm + Bit * Dhour2(ih)
                            If tahour(ih) > Td2mo Then
                                Td2mo = tahour(ih)
                            End If
                        Else
                            ' After the peak, Dhour2 is at most Tmax, so the temperature falls
                            ' from the running peak Td2mo in proportion to the drop in the ratio.
                            tahour(ih) = Td2mo + tbl * (Dhour2(ih) - Tmax)
                            If tahour(ih) > Td2mo Then
                                Td2mo = tahour(ih)
                            End If
                        End If
                        If Dhour2(ih) = Tmax Then
                            pastmax = -1
                        End If
                        ihs = ihs + 1
                    End If
                    ihsum = ihsum + tahour(ih)
                    ih = ih + 1
                Loop
                ihsum = ihsum / 24
                ' Bt spreads the mean bias as a ramp over the hours. Example: mean 11 and taday 10
                ' give Bt 1/12, which lowers hour 23 by about 1.92 and the daily mean by about
                ' 0.96.
                Bt = (ihsum - taday(dofy)) / 12
                thm20a = (ihsum - taday(dofy)) + thm20a

                ih = 0
                Do While ih <= 23
                    ta(dofy, ih) = tahour(ih) - Bt * ih
                    ' Values more than 1 degree outside the monthly limits are set to the limit
                    ' itself, not to the limit plus or minus 1.
                    If ta(dofy, ih) < thmini(i) - 1 Then
                        ta(dofy, ih) = thmini(i)
                    End If
                    If ta(dofy, ih) > thmaxi(i) + 1 Then
                        ta(dofy, ih) = thmaxi(i)
                    End If
                    ih = ih + 1
                Loop
                dofm += 1
            Loop

            ' thmt50 and thmt40 track the month's highest and lowest hourly values across all of
            ' its days.
            thmt50 = -50.0
            thmt40 = 40.0
            'calculation of the average daily air termperature
            Tmean = 0.0
            thmt10 = 0.0
            thmt5 = 0.0
            dofm = 0
            Do While dofm <= ndays - 1
                dofy = tnr(i + 1, sy(i + 1)) + dofm
                thmt30 = 60.0
                thmt20 = -80.0
                ' tat keeps 5 unless an hour before noon on that day sets a new running minimum
                ' for the month.
                thmt21 = 5
                ih = 0
                Do While ih <= 23
                    If ta(dofy, ih) > thmt50 Then thmt50 = ta(dofy, ih)
                    If ta(dofy, ih) < thmt40 Then
                        thmt40 = ta(dofy, ih)
                        If ih < 12 Then thmt21 = ih
                    End If
                    If ta(dofy, ih) > thmt20 Then
                        thmt20 = ta(dofy, ih)
                    End If
                    If ta(dofy, ih) < thmt30 Then
                        thmt30 = ta(dofy, ih)
                    End If
                    Tmean = Tmean + ta(dofy, ih)
                    ih = ih + 1
                Loop
                taminday(dofy) = thmt30
                tat(dofy) = thmt21
                tamaxday(dofy) = thmt20
                thmt10 = thmt30 + thmt10
                thmt5 = thmt20 + thmt5
                dofm = dofm + 1
            Loop
            tamindm(i) = thmt10 / ndays
            tamaxdm(i) = thmt5 / ndays
            'Interpolates between missing vauels
            If i > 0 Then
                ' Where the hours across the month boundary jump by 2 or more, hours 22 and 23 of
                ' the previous day and hours 0 and 1 of the first day are replaced by a straight
                ' line. Example: 10 at 21:00 and 5 at 02:00 give 9, 8, 7 and 6.
                If Math.Abs(ta(tnr(i + 1, sy(i + 1)) - 1, 23) - ta(tnr(i + 1, sy(i + 1)) + 1 - 1, 1)) >= 2 Then
                    x = ta(tnr(i + 1, sy(i + 1)) - 1, 21) - ta(tnr(i + 1, sy(i + 1)) + 1 - 1, 2)
                    For ih = 22 To 23
                        ta(tnr(i + 1, sy(i + 1)) - 1, ih) = ta(tnr(i + 1, sy(i + 1)) - 1, 21) - x * ((ih - 21) / 5.0)
                    Next

                    For ih = 0 To 1
                        ta(tnr(i + 1, sy(i + 1)) + 1 - 1, ih) = ta(tnr(i + 1, sy(i + 1)) - 1, 21) - x * ((ih + 3) / 5.0)
                    Next
                    ' Reuses dofy to recompute the mean, minimum and maximum of the two days whose
                    ' hours were just changed.
                    For dofy = tnr(i + 1, sy(i + 1)) - 1 To tnr(i + 1, sy(i + 1))
                        taday(dofy) = 0.0
                        taminday(dofy) = ta(dofy, 0)
                        tamaxday(dofy) = ta(dofy, 0)
                        For ih = 0 To 23
                            taday(dofy) = taday(dofy) + ta(dofy, ih)
                            If ta(dofy, ih) < taminday(dofy) Then taminday(dofy) = ta(dofy, ih)
                            If ta(dofy, ih) > tamaxday(dofy) Then tamaxday(dofy) = ta(dofy, ih)
                        Next
                        taday(dofy) = taday(dofy) / 24
                    Next
                End If
            End If

            ' Recomputes taday as the mean of the final hourly values of every day in the month,
            ' including the values after clipping and blending.
            ndays = DaysPerMonth(i)
            dofm = 0
            Do While dofm <= ndays - 1
                dofy = tnr(i + 1, sy(i + 1)) + dofm
                taday(dofy) = 0.0
                hi = 0
                Do While hi <= 23
                    taday(dofy) = taday(dofy) + ta(dofy, hi)
                    hi = hi + 1
                Loop
                taday(dofy) = taday(dofy) / 24
                dofm = dofm + 1
            Loop
            minti(i) = thmt40
            maxti(i) = thmt50
        Next

    End Sub

    ''' <summary>
    ''' Returns the frost point in degrees Celsius, using a relative humidity of 70 when RHx is 0,
    ''' and returns -999 when humidity or temperature is outside the accepted range.
    ''' </summary>
    Function TdfRH(ByVal TTx, ByVal RHx) As Single

        '**********************************************************************
        'Calculation of frost temperature
        '**********************************************************************
        If RHx = 0 Then RHx = 70
        ' Example: TTx 0 and RHx 50 give 1/273.15 + 0.000185 × 0.693, about 0.003789, whose
        ' inverse is about 263.9 K, or about -9.2 degrees.
        If RHx > 0 And RHx < 101 And TTx > -80 And TTx < 80 Then TdfRH = (1 / (273.15 + TTx) - 0.00018500000000000002 * Math.Log(RHx / 100)) ^ -1 - 273.15 Else TdfRH = -999
    End Function
End Module
