' Computes hourly long-wave fluxes, surface temperature and net radiation balance for every day of
' the year, plus daily, monthly and annual means, reading and writing shared arrays in
' globaldefinitions and the module-level ktx and kty. Each month takes three passes. The first
' gives daylit hours a ratio of measured irradiance to I0 scaled by sinhs and sunpart. The second
' fills the other hours by linear interpolation across the dark gap. The third derives tsurf, iru,
' ird, rbil, irv and ehx for every hour with complete inputs. The third pass needs the month's ktx
' from the first two, and -999 marks missing values throughout.
Imports System.Math

Partial Module mngen

#Region "Calculate long wave fluxes (Ird Iru Irv and Tsurf)"

    ''' <summary>
    ''' Loop counters dofm and hi are shared globals rather than locals. Each day's dofy is its day
    ''' of month plus the tnr offset picked by month+1 and sy(month+1).
    ''' </summary>
    Public Sub LWaveGen()
        Dim hourCount As Short
        Dim eveningPrev, ktxNextFirst, ktyNextFirst, morningPrev, ktxFirst, ktyFirst, eveningNext, ktxLast, ktyLast, morningNext, ktxPrevLast, ktyPrevLast As Single
        Dim daysInMonth, monthCount As Short
        ' Day slots are day of month plus one. Slots 0 and daysInMonth+1 pad the previous and next
        ' day at the month edges, so 33 entries cover 31 days plus both pads.
        Dim firstHour(32) As Short
        Dim lastHour(32) As Short
        Dim sunHours As Short
        Dim irvSky As Single
        Dim ktxDay(32, 23) As Single
        Dim ktyDay(32, 23) As Single

        ' Annual slot 12 starts at zero. Once a month sets it to -999 it stays so, because later
        ' additions are guarded by a -999 check.
        globaldefinitions.rbilmon(12) = 0
        globaldefinitions.irdmon(12) = 0
        globaldefinitions.irvmon(12) = 0
        globaldefinitions.irumon(12) = 0
        globaldefinitions.tsi(12) = 0

        Dim month As Short = 0
        Do
            daysInMonth = Sonne.DaysPerMonth(month)
            Dim vaporPressure, blackBodyAir As Single

            For globaldefinitions.dofm = 0 To daysInMonth - 1
                globaldefinitions.dofy = globaldefinitions.dofm + globaldefinitions.tnr(month + 1, globaldefinitions.sy(month + 1))
                sunHours = 0
                ' Declination is set once per day, and Sonnenwinkel is then called per hour,
                ' before hs and sinhs are read for that hour.
                Sonne.Declination(globaldefinitions.dofy)
                For globaldefinitions.hi = 0 To 23
                    Sonne.Sonnenwinkel(globaldefinitions.hi, True)
                    ' And binds tighter than Or, so an hour counts as daylit when hs exceeds
                    ' 0.0873, or when latitude is above 60 and hs exceeds 0.01.
                    If globaldefinitions.hs > 0.0873 Or globaldefinitions.latitude > 60 And globaldefinitions.hs > 0.01 Then
                        sunHours = sunHours + 1
                        ' Hours with missing Gh get -999 in both ratios but still count as daylit,
                        ' so they can become a day's first or last hour.
                        If globaldefinitions.Gh(globaldefinitions.dofy, globaldefinitions.hi) <> -999 Then
                            ' With SHF set, ktx is built from Gkh while kty always uses Gh; both
                            ' share the same denominator.
                            If globaldefinitions.SHF Then
                                ktxDay(globaldefinitions.dofm + 1, globaldefinitions.hi) = globaldefinitions.Gkh(globaldefinitions.dofy, globaldefinitions.hi) / (Sonne.I0(globaldefinitions.dofy) * globaldefinitions.sinhs * globaldefinitions.sunpart)
                            Else
                                ktxDay(globaldefinitions.dofm + 1, globaldefinitions.hi) = globaldefinitions.Gh(globaldefinitions.dofy, globaldefinitions.hi) / (Sonne.I0(globaldefinitions.dofy) * globaldefinitions.sinhs * globaldefinitions.sunpart)
                            End If
                            ktyDay(globaldefinitions.dofm + 1, globaldefinitions.hi) = globaldefinitions.Gh(globaldefinitions.dofy, globaldefinitions.hi) / (Sonne.I0(globaldefinitions.dofy) * globaldefinitions.sinhs * globaldefinitions.sunpart)
                        Else
                            ktxDay(globaldefinitions.dofm + 1, globaldefinitions.hi) = -999
                            ktyDay(globaldefinitions.dofm + 1, globaldefinitions.hi) = -999
                        End If
                        ' firstHour is taken when the counter reaches 1. lastHour is overwritten
                        ' on each daylit hour, so it ends on the final one.
                        If sunHours = 1 Then
                            firstHour(globaldefinitions.dofm + 1) = globaldefinitions.hi
                        End If
                        lastHour(globaldefinitions.dofm + 1) = globaldefinitions.hi
                    End If
                Next
            Next

            ' The pads copy day 1's first daylit ratio into the previous evening and the last
            ' day's into the next morning. Interpolation at the month edges therefore stays flat
            ' at those values instead of using a neighbouring month.
            lastHour(0) = lastHour(1)
            firstHour(daysInMonth + 1) = firstHour(daysInMonth)
            ktxDay(0, lastHour(0)) = ktxDay(1, firstHour(1))
            ktxDay(daysInMonth + 1, firstHour(daysInMonth + 1)) = ktxDay(daysInMonth, firstHour(daysInMonth))
            ktyDay(0, lastHour(0)) = ktyDay(1, firstHour(1))
            ktyDay(daysInMonth + 1, firstHour(daysInMonth + 1)) = ktyDay(daysInMonth, firstHour(daysInMonth))

            For globaldefinitions.dofm = 0 To daysInMonth - 1
                globaldefinitions.dofy = globaldefinitions.dofm + globaldefinitions.tnr(month + 1, globaldefinitions.sy(month + 1))
                ' The pads are re-applied before each day's neighbour values are read, so the
                ' endpoints below always see them.
                ktxDay(0, lastHour(0)) = ktxDay(1, firstHour(1))
                ktxDay(daysInMonth + 1, firstHour(daysInMonth + 1)) = ktxDay(daysInMonth, firstHour(daysInMonth))
                ktyDay(0, lastHour(0)) = ktyDay(1, firstHour(1))
                ktyDay(daysInMonth + 1, firstHour(daysInMonth + 1)) = ktyDay(daysInMonth, firstHour(daysInMonth))
                ' These are the interpolation endpoints: today's first and last daylit values, the
                ' previous day's last (slot dofm) and the next day's first (slot dofm+2).
                ktxFirst = ktxDay(globaldefinitions.dofm + 1, firstHour(globaldefinitions.dofm + 1))
                ktxLast = ktxDay(globaldefinitions.dofm + 1, lastHour(globaldefinitions.dofm + 1))
                ktxPrevLast = ktxDay(globaldefinitions.dofm - 1 + 1, lastHour(globaldefinitions.dofm - 1 + 1))
                ktxNextFirst = ktxDay(globaldefinitions.dofm + 1 + 1, firstHour(globaldefinitions.dofm + 1 + 1))
                ktyFirst = ktyDay(globaldefinitions.dofm + 1, firstHour(globaldefinitions.dofm + 1))
                ktyLast = ktyDay(globaldefinitions.dofm + 1, lastHour(globaldefinitions.dofm + 1))
                ktyNextFirst = ktyDay(globaldefinitions.dofm + 1 + 1, firstHour(globaldefinitions.dofm + 1 + 1))
                ktyPrevLast = ktyDay(globaldefinitions.dofm - 1 + 1, lastHour(globaldefinitions.dofm - 1 + 1))
                For globaldefinitions.hi = 0 To 23
                    ' Only hours outside firstHour..lastHour are rewritten; daylit ratios from the
                    ' first pass stay as computed.
                    If globaldefinitions.hi < firstHour(globaldefinitions.dofm + 1) Then
                        If ktxPrevLast = -999 Or ktxFirst = -999 Then
                            ktxDay(globaldefinitions.dofm + 1, globaldefinitions.hi) = -999
                            ktyDay(globaldefinitions.dofm + 1, globaldefinitions.hi) = -999
                        Else
                            ' The ratio moves linearly over the night gap from the previous
                            ' evening to this morning. Example: previous last hour 18, first hour
                            ' 6, hi 2 gives (24-18+2)/(24-18+6) = 8/12, so the value is two thirds
                            ' of the way from ktxPrevLast to ktxFirst, rounded to 3 decimals.
                            ktxDay(globaldefinitions.dofm + 1, globaldefinitions.hi) = Round((ktxFirst - ktxPrevLast) * ((24 - lastHour(globaldefinitions.dofm - 1 + 1) + globaldefinitions.hi) / (24 - lastHour(globaldefinitions.dofm - 1 + 1) + firstHour(globaldefinitions.dofm + 1))) + ktxPrevLast, 3)
                            ktyDay(globaldefinitions.dofm + 1, globaldefinitions.hi) = Round((ktyFirst - ktyPrevLast) * ((24 - lastHour(globaldefinitions.dofm - 1 + 1) + globaldefinitions.hi) / (24 - lastHour(globaldefinitions.dofm - 1 + 1) + firstHour(globaldefinitions.dofm + 1))) + ktyPrevLast, 3)
                        End If
                    End If
                    ' Hours after sunset run from today's last daylit value toward the next day's
                    ' first. A missing endpoint makes the whole gap -999.
                    If globaldefinitions.hi > lastHour(globaldefinitions.dofm + 1) Then
                        If ktxLast = -999 Or ktxNextFirst = -999 Then
                            ktxDay(globaldefinitions.dofm + 1, globaldefinitions.hi) = -999
                            ktyDay(globaldefinitions.dofm + 1, globaldefinitions.hi) = -999
                        Else
                            ' Example: last hour 18, next first hour 6, hi 21 gives
                            ' (21-18)/(24-18+6) = 3/12, so the value is a quarter of the way from
                            ' ktxLast to ktxNextFirst.
                            ktxDay(globaldefinitions.dofm + 1, globaldefinitions.hi) = Round((ktxNextFirst - ktxLast) * ((globaldefinitions.hi - lastHour(globaldefinitions.dofm + 1)) / (24 - lastHour(globaldefinitions.dofm + 1) + firstHour(globaldefinitions.dofm + 1 + 1))) + ktxLast, 3)
                            ktyDay(globaldefinitions.dofm + 1, globaldefinitions.hi) = Round((ktyNextFirst - ktyLast) * ((globaldefinitions.hi - lastHour(globaldefinitions.dofm + 1)) / (24 - lastHour(globaldefinitions.dofm + 1) + firstHour(globaldefinitions.dofm + 1 + 1))) + ktyLast, 3)
                        End If
                    End If
                    ' The yearly ktx and kty arrays, indexed by day of year and hour, receive the
                    ' completed day, so the flux pass below reads only from them.
                    ktx(globaldefinitions.dofy, globaldefinitions.hi) = ktxDay(globaldefinitions.dofm + 1, globaldefinitions.hi)
                    kty(globaldefinitions.dofy, globaldefinitions.hi) = ktyDay(globaldefinitions.dofm + 1, globaldefinitions.hi)
                Next
            Next

            ' Monthly sums restart here, and monthCount tallies valid hours across the whole month
            ' for the coverage test further down.
            globaldefinitions.tsi(month) = 0
            globaldefinitions.irumon(month) = 0
            globaldefinitions.irvmon(month) = 0
            globaldefinitions.rbilmon(month) = 0
            globaldefinitions.irdmon(month) = 0
            monthCount = 0

            For globaldefinitions.dofm = 0 To daysInMonth - 1
                globaldefinitions.dofy = globaldefinitions.dofm + globaldefinitions.tnr(month + 1, globaldefinitions.sy(month + 1))
                ' Daily sums restart here, and hourCount tallies this day's valid hours.
                globaldefinitions.irudy(globaldefinitions.dofy) = 0
                globaldefinitions.irddy(globaldefinitions.dofy) = 0
                globaldefinitions.irvdy(globaldefinitions.dofy) = 0
                globaldefinitions.rbildy(globaldefinitions.dofy) = 0
                hourCount = 0
                For globaldefinitions.hi = 0 To 23
                    If globaldefinitions.ta(globaldefinitions.dofy, globaldefinitions.hi) <> -999 Then
                        ' An hour needs every input present: ta, Gh, bew above -1, td above -100
                        ' and an interpolated ktx. Otherwise all five outputs become -999 and the
                        ' hour is left out of every sum.
                        If Not globaldefinitions.Gh(globaldefinitions.dofy, globaldefinitions.hi) = -999 And globaldefinitions.bew(globaldefinitions.dofy, globaldefinitions.hi) > -1 And globaldefinitions.td(globaldefinitions.dofy, globaldefinitions.hi) > -100 And ktx(globaldefinitions.dofy, globaldefinitions.hi) > -999 Then
                            ' Stefan-Boltzmann emission at air temperature in kelvin. For example,
                            ' ta 15 gives 288.15 K and about 390.9.
                            blackBodyAir = 5.67E-08 * (globaldefinitions.ta(globaldefinitions.dofy, globaldefinitions.hi) + 273.15) ^ 4
                            ' The Gh > 0 branch applies the irradiance-driven offset; Gh at or
                            ' below zero (but not -999) takes the polynomial in bew instead.
                            If globaldefinitions.Gh(globaldefinitions.dofy, globaldefinitions.hi) > 0 Then
                                If globaldefinitions.ff(globaldefinitions.dofy, globaldefinitions.hi) > 0 Then
                                    ' Example: Gh 500, rhody 0.2 and ff 3 give (0.015*0.8*500 -
                                    ' 0.7) = 5.3 times exp(-0.27) ≈ 0.763, so tsurf ≈ ta + 4.04.
                                    globaldefinitions.tsurf(globaldefinitions.dofy, globaldefinitions.hi) = globaldefinitions.ta(globaldefinitions.dofy, globaldefinitions.hi) + (0.015 * (1 - globaldefinitions.rhody(globaldefinitions.dofy)) * globaldefinitions.Gh(globaldefinitions.dofy, globaldefinitions.hi) - 0.7) * Exp(-0.09 * globaldefinitions.ff(globaldefinitions.dofy, globaldefinitions.hi))
                                Else
                                    ' With ff at or below zero, exp(-0.27) equals the ff > 0
                                    ' factor at ff = 3.
                                    globaldefinitions.tsurf(globaldefinitions.dofy, globaldefinitions.hi) = globaldefinitions.ta(globaldefinitions.dofy, globaldefinitions.hi) + (0.015 * (1 - globaldefinitions.rhody(globaldefinitions.dofy)) * globaldefinitions.Gh(globaldefinitions.dofy, globaldefinitions.hi) - 0.7) * Exp(-0.27)
                                End If
                            ElseIf globaldefinitions.ff(globaldefinitions.dofy, globaldefinitions.hi) > 0 Then
                                ' The bracket runs from -4.7 at bew 0 to about -3.75 at bew 8,
                                ' which keeps tsurf below ta, and the gap narrows as ff rises.
                                globaldefinitions.tsurf(globaldefinitions.dofy, globaldefinitions.hi) = globaldefinitions.ta(globaldefinitions.dofy, globaldefinitions.hi) + (0.0006 * globaldefinitions.bew(globaldefinitions.dofy, globaldefinitions.hi) ^ 3 - 0.037 * globaldefinitions.bew(globaldefinitions.dofy, globaldefinitions.hi) ^ 2 + 0.376 * globaldefinitions.bew(globaldefinitions.dofy, globaldefinitions.hi) - 4.7) * Exp(-0.218 * globaldefinitions.ff(globaldefinitions.dofy, globaldefinitions.hi))
                            Else
                                ' exp(-0.436) equals the ff > 0 factor at ff = 2.
                                globaldefinitions.tsurf(globaldefinitions.dofy, globaldefinitions.hi) = globaldefinitions.ta(globaldefinitions.dofy, globaldefinitions.hi) + (0.0006 * globaldefinitions.bew(globaldefinitions.dofy, globaldefinitions.hi) ^ 3 - 0.037 * globaldefinitions.bew(globaldefinitions.dofy, globaldefinitions.hi) ^ 2 + 0.376 * globaldefinitions.bew(globaldefinitions.dofy, globaldefinitions.hi) - 4.7) * Exp(-0.436)
                            End If
                            ' With snow calculation on, tsurf is capped at 0 wherever snta is
                            ' positive. Without it, the cap applies to the whole month when its
                            ' tti is below -3.
                            If globaldefinitions.calc_snow_flag Then
                                If globaldefinitions.snta(globaldefinitions.dofy, globaldefinitions.hi) > 0 Then
                                    If globaldefinitions.tsurf(globaldefinitions.dofy, globaldefinitions.hi) > 0 Then
                                        globaldefinitions.tsurf(globaldefinitions.dofy, globaldefinitions.hi) = 0
                                    End If
                                End If
                            ElseIf globaldefinitions.tti(month) < -3 AndAlso globaldefinitions.tsurf(globaldefinitions.dofy, globaldefinitions.hi) > 0 Then
                                globaldefinitions.tsurf(globaldefinitions.dofy, globaldefinitions.hi) = 0
                            End If
                            ' Upward flux is Stefan-Boltzmann emission at the capped tsurf, so it
                            ' must follow the snow cap.
                            globaldefinitions.iru(globaldefinitions.dofy, globaldefinitions.hi) = 5.67E-08 * (globaldefinitions.tsurf(globaldefinitions.dofy, globaldefinitions.hi) + 273.15) ^ 4
                            vaporPressure = mnd_math.ep(globaldefinitions.td(globaldefinitions.dofy, globaldefinitions.hi))
                            ' An existing positive ird is kept when STyp is 6 and imp_ld is set.
                            ' In every other case it is recomputed.
                            If Not (globaldefinitions.STyp = 6 And globaldefinitions.imp_ld And globaldefinitions.ird(globaldefinitions.dofy, globaldefinitions.hi) > 0) Then
                                ' ird is Stefan-Boltzmann emission at an effective temperature
                                ' that rises with the log of 100 times ep(td) and with air
                                ' temperature, and falls 13 K per unit of ktx.
                                globaldefinitions.ird(globaldefinitions.dofy, globaldefinitions.hi) = 5.67E-08 * (94 + 12.6 * Log(100 * vaporPressure) - 13 * ktx(globaldefinitions.dofy, globaldefinitions.hi) + 0.341 * (globaldefinitions.ta(globaldefinitions.dofy, globaldefinitions.hi) + 273.15)) ^ 4
                            End If
                            ' Net balance equals ird minus iru plus the share of Gh not reflected
                            ' by rhody.
                            globaldefinitions.rbil(globaldefinitions.dofy, globaldefinitions.hi) = globaldefinitions.ird(globaldefinitions.dofy, globaldefinitions.hi) - globaldefinitions.iru(globaldefinitions.dofy, globaldefinitions.hi) + globaldefinitions.Gh(globaldefinitions.dofy, globaldefinitions.hi) * (1 - globaldefinitions.rhody(globaldefinitions.dofy))
                            ' irvSky is half of ird plus a term scaled by blackBodyAir that
                            ' shrinks as bew/8 grows. irv then adds half of iru.
                            irvSky = globaldefinitions.ird(globaldefinitions.dofy, globaldefinitions.hi) * 0.5 + 0.031 * (1 - globaldefinitions.bew(globaldefinitions.dofy, globaldefinitions.hi) / 8 * (0.7067 + 0.00822 * globaldefinitions.ta(globaldefinitions.dofy, globaldefinitions.hi))) * blackBodyAir
                            globaldefinitions.irv(globaldefinitions.dofy, globaldefinitions.hi) = irvSky + 0.5 * globaldefinitions.iru(globaldefinitions.dofy, globaldefinitions.hi)
                            ' An existing positive ehx is kept when STyp is 1. ehx is not added to
                            ' any of the sums.
                            If Not (globaldefinitions.STyp = 1 And globaldefinitions.ehx(globaldefinitions.dofy, globaldefinitions.hi) > 0) Then
                                globaldefinitions.ehx(globaldefinitions.dofy, globaldefinitions.hi) = (1 - 0.84 * globaldefinitions.bew(globaldefinitions.dofy, globaldefinitions.hi) / 8) * (0.75 + 0.005 * globaldefinitions.td(globaldefinitions.dofy, globaldefinitions.hi)) + 0.84 * globaldefinitions.bew(globaldefinitions.dofy, globaldefinitions.hi) / 8
                            End If
                            ' Monthly sums gather every valid hour; tsurf is summed only monthly,
                            ' with no daily mean.
                            globaldefinitions.irdmon(month) += globaldefinitions.ird(globaldefinitions.dofy, globaldefinitions.hi)
                            globaldefinitions.irumon(month) += globaldefinitions.iru(globaldefinitions.dofy, globaldefinitions.hi)
                            globaldefinitions.irvmon(month) += globaldefinitions.irv(globaldefinitions.dofy, globaldefinitions.hi)
                            globaldefinitions.rbilmon(month) += globaldefinitions.rbil(globaldefinitions.dofy, globaldefinitions.hi)
                            globaldefinitions.tsi(month) = globaldefinitions.tsi(month) + globaldefinitions.tsurf(globaldefinitions.dofy, globaldefinitions.hi)
                            monthCount = monthCount + 1
                            globaldefinitions.irddy(globaldefinitions.dofy) = globaldefinitions.irddy(globaldefinitions.dofy) + globaldefinitions.ird(globaldefinitions.dofy, globaldefinitions.hi)
                            globaldefinitions.irudy(globaldefinitions.dofy) = globaldefinitions.irudy(globaldefinitions.dofy) + globaldefinitions.iru(globaldefinitions.dofy, globaldefinitions.hi)
                            globaldefinitions.irvdy(globaldefinitions.dofy) = globaldefinitions.irvdy(globaldefinitions.dofy) + globaldefinitions.irv(globaldefinitions.dofy, globaldefinitions.hi)
                            globaldefinitions.rbildy(globaldefinitions.dofy) = globaldefinitions.rbildy(globaldefinitions.dofy) + globaldefinitions.rbil(globaldefinitions.dofy, globaldefinitions.hi)
                            hourCount = hourCount + 1
                        Else
                            globaldefinitions.ird(globaldefinitions.dofy, globaldefinitions.hi) = -999
                            globaldefinitions.irv(globaldefinitions.dofy, globaldefinitions.hi) = -999
                            globaldefinitions.iru(globaldefinitions.dofy, globaldefinitions.hi) = -999
                            globaldefinitions.rbil(globaldefinitions.dofy, globaldefinitions.hi) = -999
                            globaldefinitions.tsurf(globaldefinitions.dofy, globaldefinitions.hi) = -999
                        End If
                    Else
                        globaldefinitions.ird(globaldefinitions.dofy, globaldefinitions.hi) = -999
                        globaldefinitions.irv(globaldefinitions.dofy, globaldefinitions.hi) = -999
                        globaldefinitions.iru(globaldefinitions.dofy, globaldefinitions.hi) = -999
                        globaldefinitions.rbil(globaldefinitions.dofy, globaldefinitions.hi) = -999
                        globaldefinitions.tsurf(globaldefinitions.dofy, globaldefinitions.hi) = -999
                    End If
                Next
                ' A daily mean needs at least 19 valid hours and divides by the valid-hour count,
                ' not by 24; otherwise the day is -999.
                If hourCount > 18 Then
                    globaldefinitions.irddy(globaldefinitions.dofy) = globaldefinitions.irddy(globaldefinitions.dofy) / hourCount
                    globaldefinitions.irudy(globaldefinitions.dofy) = globaldefinitions.irudy(globaldefinitions.dofy) / hourCount
                    globaldefinitions.irvdy(globaldefinitions.dofy) = globaldefinitions.irvdy(globaldefinitions.dofy) / hourCount
                    globaldefinitions.rbildy(globaldefinitions.dofy) = globaldefinitions.rbildy(globaldefinitions.dofy) / hourCount
                Else
                    globaldefinitions.irddy(globaldefinitions.dofy) = -999
                    globaldefinitions.irudy(globaldefinitions.dofy) = -999
                    globaldefinitions.irvdy(globaldefinitions.dofy) = -999
                    globaldefinitions.rbildy(globaldefinitions.dofy) = -999
                End If
            Next

            ' Monthly coverage must exceed 18 hours per day on average, e.g. more than 540 valid
            ' hours in a 30-day month. The means divide by valid hours.
            If monthCount > daysInMonth * 18 Then
                globaldefinitions.irdmon(month) = globaldefinitions.irdmon(month) / monthCount
                globaldefinitions.irumon(month) = globaldefinitions.irumon(month) / monthCount
                globaldefinitions.irvmon(month) = globaldefinitions.irvmon(month) / monthCount
                globaldefinitions.rbilmon(month) = globaldefinitions.rbilmon(month) / monthCount
                globaldefinitions.tsi(month) = globaldefinitions.tsi(month) / monthCount
                ' A monthly mean is added to the annual sum only while that sum is not -999.
                If globaldefinitions.irdmon(12) <> -999 Then
                    globaldefinitions.irdmon(12) = globaldefinitions.irdmon(12) + globaldefinitions.irdmon(month)
                End If
                If globaldefinitions.irvmon(12) <> -999 Then
                    globaldefinitions.irvmon(12) = globaldefinitions.irvmon(12) + globaldefinitions.irvmon(month)
                End If
                If globaldefinitions.irumon(12) <> -999 Then
                    globaldefinitions.irumon(12) = globaldefinitions.irumon(12) + globaldefinitions.irumon(month)
                End If
                If globaldefinitions.rbilmon(12) <> -999 Then
                    globaldefinitions.rbilmon(12) = globaldefinitions.rbilmon(12) + globaldefinitions.rbilmon(month)
                End If
                If globaldefinitions.tsi(12) <> -999 Then
                    globaldefinitions.tsi(12) = globaldefinitions.tsi(12) + globaldefinitions.tsi(month)
                End If
            Else
                ' A month with too few valid hours marks both its own slot and the annual slot 12
                ' as -999. The annual value then stays -999 for the rest of the run.
                globaldefinitions.irdmon(month) = -999
                globaldefinitions.irvmon(month) = -999
                globaldefinitions.irumon(month) = -999
                globaldefinitions.rbilmon(month) = -999
                globaldefinitions.tsi(month) = -999
                globaldefinitions.irumon(12) = -999
                globaldefinitions.irvmon(12) = -999
                globaldefinitions.irdmon(12) = -999
                globaldefinitions.rbilmon(12) = -999
                globaldefinitions.tsi(12) = -999
            End If
            month = month + 1
        Loop While month <= 11

        ' The annual value is the plain mean of the 12 monthly means, with each month weighted
        ' equally whatever its number of days.
        If globaldefinitions.tsi(12) <> -999 Then
            globaldefinitions.tsi(12) = globaldefinitions.tsi(12) / 12
        End If
        If globaldefinitions.irdmon(12) <> -999 Then
            globaldefinitions.irdmon(12) = globaldefinitions.irdmon(12) / 12
        End If
        If globaldefinitions.irvmon(12) <> -999 Then
            globaldefinitions.irvmon(12) = globaldefinitions.irvmon(12) / 12
        End If
        If globaldefinitions.irumon(12) <> -999 Then
            globaldefinitions.irumon(12) = globaldefinitions.irumon(12) / 12
        End If
        If globaldefinitions.rbilmon(12) <> -999 Then
            globaldefinitions.rbilmon(12) = globaldefinitions.rbilmon(12) / 12
        End If
    End Sub
#End Region

End Module
