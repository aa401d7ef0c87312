' Builds a year of hourly air temperatures from daily means and irradiance, and supplies
' irradiance models: two diffuse-fraction curves for horizontal global light, a direct-normal
' estimate from three consecutive samples, and three ways to carry horizontal global and diffuse
' light onto a tilted plane. The temperature routine works in two passes: first a daily minimum
' and maximum for every day of the year, then an hourly shape per day that reads the next day's
' minimum and the previous day's last hour, so day order matters. The tilt routines read module
' state set beforehand (sinhs, hs, cosHs, Azs, the plane angles, dofy, hi). They write their
' results to module fields and, in two of them, to the hourly arrays Gkh, Dkh and BMh.
Imports System.math

Partial Module mngen

    ''' <summary>
    ''' Fills ta(day, hour) for every day of the year, then the daily extremes taminday/tamaxday,
    ''' the monthly means of those extremes tamindm/tamaxdm, and the monthly extremes minti/maxti.
    ''' Nights are straight lines between daily minima. Daylight hours follow the running ratio of
    ''' global to extraterrestrial irradiance, so the warmest hour falls where that ratio peaks.
    ''' Each day is then tilted so its mean lands close to taday.
    ''' </summary>
    Public Sub TaGenHourCs()
        Dim taen As Short
        Dim LocHsIndex As Short
        Dim HsIndex As Short
        Dim SumI0Day, SumZs As Single
        Dim n As Short
        Dim SumGh, SumI0Hour, SumGcSuHour As Single
        Dim locHsmax, locMonat As Short
        Dim ColSlopHour(), HoriSlopHour() As Single
        Dim dt21, gradient, SlMorgSlopeMax, bx As Single
        Dim dilla, AsMorgenSlopeMax As Single
        Dim dtm As Single
        Dim icount As Short
        Dim dt3 As Single
        Dim FuncMorgDiff, km As Single
        Dim Kh0min, Kh0minVor As Single
        Dim tto() As Single
        Dim taex() As Single
        Dim vgl As Single
        Dim TePeak As Single
        Dim TePeakStart As Single
        Dim HsMax As Short
        Dim da As Single
        Dim dc As Single
        Dim dd As Single
        Dim HoriSlopM As Single
        Dim SlopM As Single
        Dim nazi As Single
        Dim Zs, Zm As Single
        Dim TaNullTrans(24) As Single
        Dim LowerSlope As Single
        Dim dz As Single
        Dim TeNull(13) As Single
        Dim TaNull As Single
        Dim LocMonth, t, icount21 As Short
        Dim ta01() As Single
        Dim AmbTemp(,) As Single
        Dim tta0, ta2, Ta13, teneig, TaMaxi, dtNacht As Single
        ReDim ta01(24)
        ReDim AmbTemp(31, 24)
        ReDim HoriSlopHour(23)
        ReDim ColSlopHour(23)
        ReDim tto(365)
        ReDim taex(365)
        For t = 0 To 24
            TaNullTrans(t) = 0.0
            ta01(t) = 0.0
        Next
        For LocMonth = 0 To 11
            TeNull(LocMonth) = tti(LocMonth)
        Next LocMonth
        TeNull(0) = tti(12)
        TeNull(12) = tti(1)
        TaNull = TeNull(1)
        TePeakStart = TeNull(1) - 0.5
        For LocMonth = 0 To 11
            locMonat = DaysPerMonth(LocMonth)
            If ghi(LocMonth) > 0 Then
                ' da turns irradiance into temperature range; for example, tddmax 20, tddmin 10
                ' and ghi 5 give 2 degrees per unit of daily irradiance.
                da = (tddmax(LocMonth) - tddmin(LocMonth)) / ghi(LocMonth)
            Else
                da = 0.0
            End If
            dc = -100.0
            Zs = 100.0
            For dofm = 0 To locMonat - 1
                dofy = dofm + tnr(LocMonth + 1, sy(LocMonth + 1))
                If ghdm(dofy) > 0 And da > 0 Then
                    ' With ghdm 4 and da 2, dz is 8, so a taday of 10 gives a minimum of 6 and a
                    ' maximum of 14 before the clamps to thmini and thmaxi. A dark day or a zero
                    ' da falls back to a range of 1 degree.
                    dz = ghdm(dofy) * da
                Else
                    dz = 1.0
                End If
                Zm = taday(dofy) - dz / 2
                dtm = taday(dofy) + dz / 2
                If Zm < thmini(LocMonth) Then Zm = thmini(LocMonth)
                If dtm > thmaxi(LocMonth) Then dtm = thmaxi(LocMonth)
                ' Minima and maxima are stored for the whole year before any hourly shape is
                ' built, because each evening ramps toward the following day's minimum tto(dofy +
                ' 1).
                tto(dofy) = Zm
                taex(dofy) = dtm
                If taex(dofy) > dc Then
                    dc = taex(dofy)
                    n = dofy
                End If
                If tto(dofy) < Zs Then
                    Zs = tto(dofy)
                    HsIndex = dofy
                End If
            Next dofm
        Next LocMonth

        For LocMonth = 0 To 11
            SumZs = 0.0
            locMonat = DaysPerMonth(LocMonth)
            For dofm = 0 To locMonat - 1
                dofy = dofm + tnr(LocMonth + 1, sy(LocMonth + 1))

                Declination(dofy)
                teneig = Wss()
                SumI0Day = I0(dofy)
                vgl = 0.0
                SumGh = 0.0
                SumI0Hour = 0.0
                SumGcSuHour = 0.0
                icount = 0
                dd = 0.0
                locHsmax = 0
                ' From the first sunlit hour onward, sunlit hours add to running global,
                ' extraterrestrial and clear-sky sums, so HoriSlopHour(t) is a cumulative ratio
                ' rather than that hour's own clearness. vgl keeps its largest value and locHsmax
                ' the first sunlit hour.
                For t = 0 To 23
                    Sonnenwinkel(t, True)
                    If sinhs > 0 Then
                        icount = icount + 1
                        If icount = 1 Then locHsmax = t
                        SumGh = SumGh + Gh(dofy, t)
                        SumI0Hour = SumI0Hour + SumI0Day
                        SumGcSuHour = SumGcSuHour + Gcs(dofy, t)
                        If SumI0Hour > 0.0 Then
                            HoriSlopHour(t) = SumGh / SumI0Hour
                        Else
                            HoriSlopHour(t) = 0.0
                        End If

                        If SumGcSuHour > 0.0 Then
                            ColSlopHour(t) = SumGh / SumGcSuHour
                        Else
                            ColSlopHour(t) = 0.0
                        End If
                        If HoriSlopHour(t) > vgl Then vgl = HoriSlopHour(t)
                        HsMax = t
                    End If
                    SlMorgSlopeMax = 1.0
                    AsMorgenSlopeMax = 1.0
                    ta01(t) = 0.0
                Next
                If HsMax > 22 Then HsMax = 22
                ' The first sunlit hour is raised to at least 3, so the night ramp that ends there
                ' spans at least three hours; a day with no sunlit hour keeps 0 and is raised to 3
                ' too.
                If locHsmax < 3 Then locHsmax = 3
                gradient = 0.0
                icount = 0
                dz = taex(dofy) - tto(dofy)
                Zm = tto(dofy)
                dtm = taex(dofy)
                TePeak = -100
                LocHsIndex = 0
                icount21 = 0
                taen = 0
                For t = 0 To 23
                    Sonnenwinkel(t, True)
                    If t = 0 Then
                        If dofy > 0 Then
                            ' Hour 0 continues from the previous day's hour 23, so days must be
                            ' shaped in ascending order. Day 0 has no previous day and starts
                            ' 0.689 per hour, over locHsmax hours, above its own minimum.
                            tta0 = ta(dofy - 1, 23)
                        Else
                            tta0 = tto(0) + locHsmax * (0.231 + 0.458 * AsMorgenSlopeMax)
                        End If
                        ' The night slope reaches the minimum Zm at hour locHsmax - 1. For
                        ' example, starting at 12 with Zm 6 and locHsmax 6, dtNacht is -1 and
                        ' hours 0 to 5 read 11 down to 6. For day 0 it always works out to -0.689.
                        dtNacht = (Zm - tta0) / locHsmax
                    End If
                    If hs < 0 Then
                        If t <= 12 Then ta01(t) = tta0 + dtNacht * (t + 1)
                        If t <= 13 Then
                            Ta13 = ta01(t)
                        End If
                        If t > 12 Then
                            icount21 = icount21 + 1
                            If icount21 = 1 Then
                                FuncMorgDiff = 0.231 + 0.458 * SlMorgSlopeMax
                                ' The last day of the year has no next day in tto, so it
                                ' instead falls a fixed 0.689 per hour, with Zm as the floor.
                                If LocMonth < 11 Or dofm < locMonat - 1 Then
                                    ta2 = Math.Max(tto(dofy), tto(dofy + 1))
                                Else
                                    ta2 = Zm
                                End If
                                If LocMonth < 11 Or dofm < locMonat - 1 Then
                                    ' In the first evening hour, the slope aims at the next day's
                                    ' minimum, reached at the next day's first sunlit hour, so it
                                    ' spans the hours left today plus locHsmax. dt3 is where that
                                    ' slope leaves hour 23. If dt3 falls below the higher of
                                    ' today's and tomorrow's minima, the slope is recomputed to
                                    ' end exactly on that value at hour 23.
                                    dt21 = -(ta01(t - 1) - tto(dofy + 1)) / (24 - t + locHsmax)
                                    dt3 = ta01(t - 1) + dt21 * (23 - t + 1)
                                    If dt3 < ta2 Then
                                        dt21 = -(ta01(t - 1) - ta2) / (23 - t + 1) 'Abstieg: Anpassung Morgensteigung an Abend
                                    End If
                                Else
                                    dt21 = -(0.231 + 0.458 * SlMorgSlopeMax)
                                    dt3 = ta01(t - 1) + dt21 * (23 - t + 1)
                                    If dt3 < Zm Then
                                        dt21 = -(ta01(t - 1) - Zm) / (23 - t + 1) 'Abstieg

                                    End If

                                End If
                            End If
                            ta01(t) = ta01(t - 1) + dt21
                        End If
                    Else
                        LocHsIndex = LocHsIndex + 1

                        If LocHsIndex = 1 Then
                            If vgl > 0 Then
                                ' The daytime scale is chosen so the hour where HoriSlopHour
                                ' reaches vgl lands on the daily maximum. For example, Ta13 5, dtm
                                ' 15 and vgl 0.5 give FuncMorgDiff 20, so a ratio of 0.25 gives 10
                                ' and a ratio of 0.5 gives 15. bx, 1.7 times that scale, sets the
                                ' fall afterward.
                                FuncMorgDiff = (dtm - Ta13) / vgl
                                bx = 1.7F * FuncMorgDiff
                            Else
                                FuncMorgDiff = 0.0
                                bx = 0.0
                            End If
                        End If

                        ' taen is a Short used as a flag, and Not works bitwise on it. It must be
                        ' exactly 0 (still rising) or -1 (past the peak); any other nonzero value
                        ' would leave Not taen true.
                        If Not taen Then

                            ta01(t) = Ta13 + FuncMorgDiff * HoriSlopHour(t)
                            If ta01(t) > TePeak Then TePeak = ta01(t)
                        Else
                            ' After the peak, the temperature drops from TePeak by bx times how
                            ' far the ratio has fallen below vgl; with the numbers above, a ratio
                            ' of 0.45 gives 15 - 34 * 0.05 = 13.3.
                            ta01(t) = TePeak + bx * (HoriSlopHour(t) - vgl)
                            If ta01(t) > TePeak Then TePeak = ta01(t)
                        End If
                        If HoriSlopHour(t) = vgl Then
                            taen = -1
                        End If
                        icount = icount + 1
                    End If
                    gradient = gradient + ta01(t)
                Next
                gradient = gradient / 24
                ' dilla tilts the day so its mean moves toward taday. The subtracted dilla * t
                ' averages 11.5 * dilla over the 24 hours, so a mean of 11 against a taday of 10
                ' ends near 10.04 rather than exactly 10.
                dilla = (gradient - taday(dofy)) / 12

                SumZs = gradient - taday(dofy) + SumZs

                For t = 0 To 23
                    ta(dofy, t) = ta01(t) - dilla * t
                    ' Values more than one degree outside the monthly hourly bounds are set to the
                    ' bound itself, not to the bound plus or minus 1.
                    If ta(dofy, t) < thmini(LocMonth) - 1 Then ta(dofy, t) = thmini(LocMonth)
                    If ta(dofy, t) > thmaxi(LocMonth) + 1 Then ta(dofy, t) = thmaxi(LocMonth)
                Next
            Next dofm

            Kh0min = -50.0
            Kh0minVor = 40.0
            nazi = 0.0
            SlopM = 0.0
            HoriSlopM = 0.0
            For dofm = 0 To locMonat - 1
                dofy = tnr(LocMonth + 1, sy(LocMonth + 1)) + dofm
                TaMaxi = 60.0
                Km = -80.0
                For t = 0 To 23
                    ' Kh0min ends as the month's highest hourly value and Kh0minVor as its lowest,
                    ' from starting points of -50 and 40. TaMaxi and Km are each day's lowest and
                    ' highest values.
                    If ta(dofy, t) > Kh0min Then Kh0min = ta(dofy, t)
                    If ta(dofy, t) < Kh0minVor Then Kh0minVor = ta(dofy, t)
                    If ta(dofy, t) > Km Then Km = ta(dofy, t)
                    If ta(dofy, t) < TaMaxi Then TaMaxi = ta(dofy, t)
                    nazi = nazi + ta(dofy, t)
                Next
                taminday(dofy) = TaMaxi
                tamaxday(dofy) = Km
                SlopM = TaMaxi + SlopM
                HoriSlopM = Km + HoriSlopM
            Next dofm
            tamindm(LocMonth) = SlopM / locMonat
            tamaxdm(LocMonth) = HoriSlopM / locMonat

            If LocMonth > 0 Then
                ' This smooths the month boundary. When hour 23 of the previous month's last day
                ' and hour 1 of this month's first day differ by 2 or more, hours 22 and 23 and
                ' hours 0 and 1 are redrawn as a line from hour 22. The line uses the hour 21 to
                ' hour 2 difference spread over 5 steps. The daily extremes of both days are
                ' then taken again.
                If Math.Abs(ta(tnr(LocMonth + 1, sy(LocMonth + 1)) - 1, 23) - ta(tnr(LocMonth + 1, sy(LocMonth + 1)) + 1 - 1, 1)) >= 2.0 Then
                    LowerSlope = ta(tnr(LocMonth + 1, sy(LocMonth + 1)) - 1, 21) - ta(tnr(LocMonth + 1, sy(LocMonth + 1)) + 1 - 1, 2)

                    ' Example: hour 22 at 8, hour 21 at 9 and next-day hour 2 at 4 give LowerSlope
                    ' 5. Hours 23, 0 and 1 then become 7, 6 and 5, one degree per hour, and hour
                    ' 22 itself stays unchanged.
                    For t = 22 To 23
                        ta(tnr(LocMonth + 1, sy(LocMonth + 1)) - 1, t) = ta(tnr(LocMonth + 1, sy(LocMonth + 1)) - 1, 22) - LowerSlope * ((t - 22) / 5)
                    Next

                    For t = 0 To 1
                        ta(tnr(LocMonth + 1, sy(LocMonth + 1)) + 1 - 1, t) = ta(tnr(LocMonth + 1, sy(LocMonth + 1)) - 1, 22) - LowerSlope * ((t + 2) / 5)
                    Next
                    For dofy = tnr(LocMonth + 1, sy(LocMonth + 1)) - 1 To tnr(LocMonth + 1, sy(LocMonth + 1))
                        taminday(dofy) = ta(dofy, 0)
                        tamaxday(dofy) = ta(dofy, 0)
                        For t = 0 To 23
                            If ta(dofy, t) < taminday(dofy) Then taminday(dofy) = ta(dofy, t)
                            If ta(dofy, t) > tamaxday(dofy) Then tamaxday(dofy) = ta(dofy, t)
                        Next
                    Next
                End If
            End If

            ' minti and maxti, like tamindm and tamaxdm, come from values taken before the
            ' month-boundary smoothing above.
            minti(LocMonth) = Kh0minVor
            maxti(LocMonth) = Kh0min
        Next LocMonth
    End Sub

    ''' <summary>
    ''' Estimates direct normal irradiance for the middle of three consecutive samples: global G3,
    ''' zenith Z3 in radians and extraterrestrial INull. The middle clearness index picks a diffuse
    ''' fraction from a four-piece curve that depends on solar elevation. The neighbours' change in
    ''' normalised clearness adds a variability correction. The remaining beam share of global is
    ''' then divided by the sine of elevation. Neighbour values below -990 mark missing samples.
    ''' </summary>
    Public Function dirskart(ByVal G3a As Single, ByVal G3b As Single, ByVal G3c As Single, ByVal Z3a As Single, ByVal Z3b As Single, ByVal Z3c As Single, ByVal INull As Single) As Single

        Dim G3(), Z3(), m(), Go3() As Single
        Dim AS3(2), RIokin(2), Go(2), Z3R(2) As Single
        Dim Idiff As Double
        Dim ta, tb, tc, tr As Double
        Dim tkin As Double
        Dim d1, aa As Double
        Dim mm, kk, maxK As Double
        Dim lok As Double
        Dim b As Double
        Dim sa, sn As Double
        Dim [Do] As Double
        Dim reflafx As Double
        Dim i, j, j1 As Short
        ReDim m(2), Go3(2), G3(2), Z3(2)

        G3(0) = G3a
        G3(1) = G3b
        G3(2) = G3c

        Z3(0) = Z3a
        Z3(1) = Z3b
        Z3(2) = Z3c
        ' Returns no estimate when the middle global is under 1 or the sun is below the horizon.
        If (G3(1) < 1 Or Z3(1) > PI / 2) Then
            Return 0
        End If
        Idiff = Exp(-0.1184 * (altitude / 1000))
        j = 0 : j1 = 2
        ' A missing first or last sample narrows the loop to the samples present and leaves Go at
        ' -999, the flag tested later.
        If (G3(0) < -990 Or Z3(0) < -990) Then
            j = 1
            Go(0) = -999
        End If
        If (G3(2) < -990 Or Z3(2) < -990) Then
            j1 = 1

            Go(2) = -999
        End If
        For i = j To j1
            AS3(i) = Cos(Z3(i))
            If (AS3(i) < 0) Then
                Go(i) = -999
            Else
                Z3R(i) = Z3(i) * RDTODG
                ' Clearness index of each sample, with cos z floored at 0.0521791 so that a low
                ' sun cannot inflate it. Go is an air-mass-normalised clearness capped at 0.82;
                ' the later tests check it only for -999.
                RIokin(i) = G3(i) / (INull * Max(0.0521791, AS3(i)))
                'Entnorm rückrechnen
                m(i) = Min(15.25, 1.0 / (AS3(i) + 0.15 * (93.885 - Z3R(i)) ^ (-1.253)))
                Go(i) = (RIokin(i) / (1.031 * Exp(-1.4 / (0.9 + 9.4 / (m(i) * Idiff))) + 0.1))
                If (Go(i) > 0.82) Then Go(i) = 0.82
            End If
        Next

        ' tr is solar elevation in degrees. kk is the elevation-dependent upper clearness and maxK
        ' is 95% of it. At 30 degrees, kk is about 0.737, maxK about 0.700 and sa about 0.154.
        tr = RDTODG * (PI / 2 - Z3(1))
        kk = 0.83 - 0.56 * (Exp(-0.06 * tr))
        maxK = 0.95 * kk

        sa = 0.07 + 0.046 * (90.0 - tr) / (tr + 3.0)
        lok = 0.5 * (1.0 + Sin(PI * (RIokin(1) - 0.22) / (kk - 0.22) - PI / 2.0))
        If (tr < 1.4) Then sa = 1.0
        reflafx = 0.81 ^ ((1.0 / Sin(tr / RDTODG)) ^ 0.6)

        ta = 0.5 * (1.0 + Sin(PI * (maxK - 0.22) / (kk - 0.22) - PI / 2.0))
        ' lok and ta map a clearness between 0.22 and kk onto 0 to 1 along a half sine. sn is the
        ' middle-branch diffuse fraction evaluated at maxK, so the curve is continuous there.
        sn = 1.0 - (1.0 - sa) * (0.11 * Sqrt(ta) + 0.15 * ta + 0.74 * ta ^ 2)

        ' b is the clearness where the third piece meets the fourth: at kt = b the third piece
        ' gives d1, and so does the fourth, since 1 - b(1 - d1)/b = d1.
        b = (reflafx + sn * maxK / (1.0 - maxK)) / (1.0 + sn * maxK / (1.0 - maxK))
        For i = 0 To 2
            Go3(i) = RIokin(i) / kk
        Next
        ' Do is the variability of clearness relative to kk. It is zero with no neighbours, and
        ' the single difference when one neighbour is missing or has a zenith of 85 degrees or
        ' more. Otherwise it is the root mean square of both differences.
        If (Go(0) < -990 And Go(2) < -990) Then
            [Do] = 0.0
        ElseIf (Go(0) < -990 Or Z3R(0) >= 85) Then
            [Do] = Abs(Go3(2) - Go3(1))
        ElseIf (Go(2) < -990 Or Z3R(2) >= 85) Then
            [Do] = Abs(Go3(1) - Go3(0))

        Else
            [Do] = Sqrt(((Go3(1) - Go3(0)) ^ 2 + (Go3(2) - Go3(1)) ^ 2) / 2.0)

        End If
        '-------  unmittelbare Strahlung -------
        If (RIokin(1) <= 0.22) Then

            mm = 1.0
        ElseIf (RIokin(1) <= maxK) Then
            ' Up to 0.22 all global is diffuse. Between 0.22 and maxK the fraction falls along the
            ' half-sine curve and reaches sn at maxK. Below 1.4 degrees of elevation sa is 1, so
            ' this branch stays at 1.
            mm = 1 - (1 - sa) * (0.11 * Sqrt(lok) + 0.15 * lok + 0.74 * (lok ^ 2))
        ElseIf (RIokin(1) <= b) Then
            mm = (sn * maxK * (1 - RIokin(1))) / (RIokin(1) * (1.0 - maxK))
        Else
            d1 = (sn * maxK * (1.0 - b)) / (b * (1.0 - maxK))

            mm = 1.0 - (b * (1.0 - d1)) / RIokin(1)
        End If


        If ([Do] <= 0) Then
            mm = mm
        Else
            aa = 0.56 - 0.32 * Exp(-0.06 * tr)

            tb = (RIokin(1) - 0.14) / (aa - 0.14)
            tc = (RIokin(1) - aa) / 0.71
            ' The correction lowers the diffuse fraction for clearness between 0.14 and aa, and
            ' raises it up to 0.71 above aa, scaled by Do to the power 1.3 or 0.6. It vanishes at
            ' tb = 0 and 1 and at tc = 0 and 1.
            If (RIokin(1) > 0.14 And RIokin(1) <= aa) Then

                tkin = -3.0 * (tb ^ 2) * (1.0 - tb) * [Do] ^ 1.3

            ElseIf (RIokin(1) > aa And RIokin(1) <= aa + 0.71) Then

                tkin = 3.0 * tc * ((1.0 - tc) ^ 2) * [Do] ^ 0.6
            Else
                tkin = 0.0


            End If
            mm = mm + tkin
        End If

        ' Beam horizontal (global times one minus the diffuse fraction) divided by the sine of
        ' elevation gives direct normal; negative results are cut to 0.
        dirskart = (G3(1) - (G3(1) * mm)) / Sin(tr * DGTORD)
        If dirskart < 0 Then dirskart = 0
    End Function

    ''' <summary>
    ''' Diffuse horizontal from global GHx and extraterrestrial INull. The clearness RI picks a
    ''' diffuse fraction: 1 - 0.09 RI up to 0.22, a quartic up to 0.8, and a flat 0.165 above. Zero
    ''' or negative global returns 0.
    ''' </summary>
    Public Function differbs(ByVal GHx As Single, ByVal INull As Single) As Single
        Dim rapid, RI As Single

        If GHx > 0 Then
            RI = GHx / INull
        Else
            RI = 0
        End If
        If RI <= 0 Then
            rapid = 0
        ElseIf RI <= 0.22 Then
            rapid = GHx * (1.0 - 0.09 * RI)
        ElseIf ((RI > 0.22 And RI <= 0.8)) Then

            ' At RI 0.5 the quartic gives about 0.659, so a global of 400 yields about 264
            ' diffuse.
            rapid = GHx * (0.95111 - 0.1604 * RI + 4.388 * RI ^ 2 - 16.638 * RI ^ 3 + 12.336 * RI ^ 4)
        ElseIf RI > 0.8 Then
            rapid = (0.165 * GHx)
        End If

        Return rapid
    End Function
    'Letztes Update 20.06.2013
    Public Function differbs_min(ByVal GHx As Single, ByVal INull As Single) As Single ' 20.06.2013
        ' Up to clearness 0.2 the Erbs low-clearness branch 1 - 0.09*RI applies: about 0.98*GHx at 0.2,
        ' where the polynomial gives about 0.99*GHx.
        ' Above 0.9 the polynomial is held at its 0.9 value, about 0.365*GHx.
        Dim rapid, RI2, RI1 As Single

        If GHx > 0 Then
            RI2 = GHx / INull
        Else
            RI2 = 0
        End If
        If RI2 <= 0 Then
            rapid = 0
        ElseIf RI2 <= 0.2 Then
            rapid = GHx * (1.0 - 0.09 * RI2)
        ElseIf (RI2 > 0.2 And RI2 <= 0.9) Then
            rapid = GHx * (1.0369 - 0.8686 * RI2 + 6.6256 * (RI2 ^ 2) - 19.7542 * (RI2 ^ 3) + 13.9367 * (RI2 ^ 4))
            ' The cap keeps diffuse from exceeding global in this band.
            If rapid > GHx Then rapid = GHx
        ElseIf RI2 > 0.9 Then

            RI1 = 0.9
            rapid = GHx * (1.0369 - 0.8686 * RI1 + 6.6256 * (RI1 ^ 2) - 19.7542 * (RI1 ^ 3) + 13.9367 * (RI1 ^ 4))
        End If

        Return rapid
    End Function

    ''' <summary>
    ''' Tilted-plane irradiance in which the diffuse part blends a clear-sky angular function Rbser
    ''' with an overcast function Rdot, weighted by the diffuse ratio DH/Gh; isotropic ground
    ''' reflection rhox * rriso * Gh is added. The parameters are declared without types. Results go
    ''' to gk, Gkh, Dkh and BMh at the current dofy and hi, and a non-positive Gh or DH zeroes them.
    ''' </summary>
    Public Sub tiltgueymard(ByVal Gh, ByVal DH, ByVal beam, ByVal MitHori, ByVal rhox)


        Dim lok As Single
        Dim reflaf As Single
        Dim rimd As Single
        Dim geff As Single
        Dim lokv As Single
        Dim HasFkt, sinhsob, sRis, sRiss, sRissss, sRi, foteig, foteiwi, Rbser, Rds, Rdot As Single


        If ((Gh <= 0 Or DH <= 0)) Then
            dirk = 0.0 : difk = 0.0 : gk = 0.0
            BMh(dofy, hi) = 0.0 : Gkh(dofy, hi) = 0.0 : Dkh(dofy, hi) = 0.0
            Exit Sub
        End If

        ' Cosine of incidence on the plane, from sun elevation and azimuth against the tilt and
        ' plane azimuth. It is clamped to 0..1, so a sun behind the plane gives no direct part.
        CosTheta = sinhs * cosflneig + cosHs * sinflneig * Cos(Azs - flazi) '24.04.2013: Berechnung des Einfallswinkels zwischen neigungsbehafteter Fläche und Sonne aktiviert
        If CosTheta > 1.0 Then CosTheta = 1.0
        If CosTheta < 0.0 Then CosTheta = 0.0
        ' With the horizon on, the factor from horizont.SunShine scales both the plane's direct
        ' part and the beam stored in BMh. Without it, direct is zero whenever sinhs is not
        ' positive.
        If MitHori Then '23.04.2013: mit/ohne Horizont festgelegt
            HasFkt = horizont.SunShine(ts, dofy) '19.06.2013 
            dirk = beam * CosTheta * HasFkt
            beam = beam * HasFkt

        Else
            If sinhs <= 0 Then
                dirk = 0.0
            Else
                dirk = beam * CosTheta
            End If
        End If
        reflaf = rhox * rriso * Gh
        ' sinhsob is the elevation in degrees divided by 100, the variable of the clear-sky
        ' polynomials below.
        sinhsob = (hs * 0.01) * RDTODG
        sRis = -0.897 - 3.364 * sinhsob + 3.96 * sinhsob ^ 2 - 1.909 * sinhsob ^ 3
        sRiss = 4.448 - 12.962 * sinhsob + 34.601 * sinhsob ^ 2 - 48.784 * sinhsob ^ 3 + 27.511 * sinhsob ^ 4
        sRissss = -2.77 + 9.164 * sinhsob - 18.876 * sinhsob ^ 2 + 23.776 * sinhsob ^ 3 - 13.014 * sinhsob ^ 4
        sRi = 0.312 - 0.217 * sinhsob - 0.805 * sinhsob ^ 2 + 0.318 * sinhsob ^ 3
        foteig = (1.0 - 0.2249 * (sinflneig ^ 2) + 0.1231 * Sin(2.0 * FlNeigDeg * DGTORD) - 0.0342 * Sin(4.0 * FlNeigDeg * DGTORD)) / 0.7751
        foteiwi = 0.408 - 0.323 * sinhsob + 0.384 * sinhsob ^ 2 - 0.17 * sinhsob ^ 3
        Rbser = Exp(sRis + sRiss * CosTheta + sRissss * CosTheta ^ 2 + sRi * CosTheta ^ 3) + foteig * foteiwi
        ' lok runs from 0 (clear) to 1 (overcast). It is 0 up to a DH/Gh of about 0.2125, then
        ' follows two linear pieces that nearly meet at 0.227 (about 0.097 and 0.099), and is
        ' clamped at 1. A DH/Gh of 0.5 gives lok 0.430, rimd 0.930 and Rds about 0.122.
        If DH / Gh <= 0.227 Then
            lokv = 6.6667 * (DH / Gh) - 1.4167
        Else
            lokv = 1.2121 * (DH / Gh) - 0.1758
        End If
        lok = Max(Min(lokv, 1.0), 0.0)
        rimd = 0.5 + lok
        Rds = 2 * rimd / (PI * (3 + 2 * rimd))
        ' For a horizontal plane the bracket is zero and the first term is 1, so Rdot is 1. At 90
        ' degrees of tilt it is 0.5 - 0.571 * Rds.
        Rdot = Cos(FlNeigDeg * DGTORD / 2) ^ 2 + Rds * (sinflneig - FlNeigDeg * DGTORD * cosflneig - PI * Sin(FlNeigDeg * DGTORD / 2) ^ 2)
        ' Diffuse on the plane is DH weighted between the clear and overcast functions by lok,
        ' plus ground reflection; gk adds the direct part.
        geff = DH * ((1.0 - lok) * Rbser + lok * Rdot) + reflaf


        gk = dirk + geff
        Gkh(dofy, hi) = gk
        Dkh(dofy, hi) = geff
        BMh(dofy, hi) = beam
    End Sub ' Gueymard

    ''' <summary>
    ''' The beam share Kh of extraterrestrial I0(dofy) is treated as circumsolar and follows
    ''' CosTheta / sinhs. The rest of the diffuse is isotropic with cos²(tilt/2), and ground
    ''' reflection is added. Zero handling, the horizon option and the outputs match tiltgueymard.
    ''' </summary>
    Public Sub tilthay(ByVal Gh As Single, ByVal DH As Single, ByVal beam As Single, ByVal MitHori As Boolean, ByVal rhox As Single)

        Dim Kh As Single
        Dim hds, linefakt, rapid As Single
        Dim thetaz As Single
        Dim HasFkt As Single
        If ((Gh <= 0 Or DH <= 0)) Then
            dirk = 0.0 : difk = 0.0 : gk = 0.0
            BMh(dofy, hi) = 0.0 : Gkh(dofy, hi) = 0.0 : Dkh(dofy, hi) = 0.0
            Exit Sub
        End If

        '24.04.2013 Berechnung des Einfallswinkels aktiviert
        CosTheta = sinhs * cosflneig + cosHs * sinflneig * Cos(Azs - flazi)
        If CosTheta > 1.0 Then CosTheta = 1.0
        If CosTheta < 0.0 Then CosTheta = 0.0
        '23.04.2013 mit/ohne Horizont festgelegt
        If MitHori = True Then
            HasFkt = horizont.SunShine(ts, dofy)
            dirk = beam * CosTheta * HasFkt
            beam = beam * HasFkt
        Else
            If sinhs <= 0 Then
                dirk = 0.0
            Else
                dirk = beam * CosTheta
            End If
        End If

        Kh = (Gh - DH) / I0(dofy)
        linefakt = ((1.0 - Kh) * ((Cos(FlNeigDeg * DGTORD / 2)) ^ 2))
        thetaz = Acos(CosTheta) * RDTODG
        If thetaz < 90.0 Then
            ' Because CosTheta is clamped to at least 0, thetaz is at most 90, so this term is
            ' skipped only when CosTheta is 0. Example: Kh 0.5, tilt 30, CosTheta 0.9 and sinhs
            ' 0.6 give 0.5 * 0.933 + 0.5 * 1.5 = 1.217 times DH.
            linefakt = Kh * CosTheta / sinhs + linefakt
        End If

        hds = rhox * rriso * Gh
        rapid = linefakt * DH + hds
        gk = dirk + rapid
        Gkh(dofy, hi) = gk
        Dkh(dofy, hi) = rapid
        BMh(dofy, hi) = beam
    End Sub 'Hay Davies
    'letztes Update 20.06.2013
    Public Sub tilt_minute(ByVal Gh As Single, ByVal DH As Single, ByVal beam As Single, ByVal MitHori As Boolean, ByVal rhox As Single)

        ' Writes only gkmin and dkmin, with no zero-input exit and no horizon factor. Diffuse
        ' splits into a circumsolar share A1 (beam over extraterrestrial, at most 1), a horizon
        ' share Hb = 0.3 - 2 A1 that weighs cos(tilt) and exists only when A1 is below 0.15, and
        ' the isotropic rest. The three weights sum to 1.
        Dim IsoBruch, B, Hb, hifr As Single
        Dim A1, Bs, AsOt As Single
        B = rhox * rriso * Gh

        '24.04.2013 Berechnung des Einfallswinkels aktiviert
        CosTheta = sinhs * cosflneig + Cos(hs) * sinflneig * Cos(Azs - flazi)
        If CosTheta > 1.0 Then CosTheta = 1.0
        If CosTheta < 0.0 Then CosTheta = 0.0
        If sinhs <= 0 Then '15.05.2013 Korrektur
            dirk = 0
        Else
            dirk = beam * CosTheta
        End If
        IsoBruch = (Gh - DH) / I0(dofy)
        A1 = Min(IsoBruch, 1.0)
        Bs = Max(CosTheta / sinhs, 0.0)
        Hb = Max(0.3 - 2 * A1, 0.0)
        AsOt = Cos(FlNeigDeg * DGTORD / 2) ^ 2
        ' Example: A1 0.05 gives Hb 0.2 and an isotropic weight of 0.75.
        hifr = DH * (A1 * Bs + Hb * Cos(FlNeigDeg * DGTORD) + (1.0 - A1 - Hb) * AsOt) + B
        gkmin = dirk + hifr
        dkmin = hifr
    End Sub 'Tilt_Minute

End Module
