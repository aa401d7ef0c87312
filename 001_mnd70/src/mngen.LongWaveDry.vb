' Derives hourly longwave radiation terms and a radiation balance for dry conditions, month by
' month, from the module's hourly arrays of global radiation, air temperature, dew point and bew.
' Each month runs in three passes. The first pass turns daylight radiation into two indices, dij
' and kti. The second fills the night hours by straight-line interpolation between neighbouring
' days, storing all 24 hours in ktx and kty. The third estimates surface temperature and the
' upward, downward and irv fluxes per hour, then averages them into daily means, monthly means and
' a 12-month mean kept at index 12. Declination runs once per day before the hourly Sonnenwinkel
' calls, and -999 marks a missing value throughout.
Partial Module mngen
    Public Sub LWaveGenDRY()
        '***********************************************************************
        '   long wave incoming radiation DRY conditions
        '***********************************************************************
        Dim hsd(), hsu() As Short 'sunrise and sunset from data
        Dim dij(,), kti(,) As Single
        Dim lm, rm, rs, ls, lp, rp, lv, rv As Single
        Dim lmchk, lschk, rmchk, rpchk As Single
        Dim hz, mgt, runit, dlm, month As Short
        Dim bwt4, ep0, irdt As Single

        ' Rows 0 and dlm+1 hold padding for the day before and after the month. With at most 31
        ' days, the highest row used is 32.
        ReDim hsd(32), hsu(32), dij(32, 23), kti(32, 23)
        ' Index 12 starts at zero and collects the sum of monthly means, which is divided by 12 at
        ' the end.
        rbilmon(12) = 0.0 : irdmon(12) = 0.0 : irvmon(12) = 0.0 : irumon(12) = 0.0
        tsi(12) = 0.0

        For month = 0 To 11
            dlm = Sonne.DaysPerMonth(month)
            For dofm = 0 To dlm - 1   'l. Monat
                ' calculate the day of the year
                dofy = dofm + tnr(month + 1, sy(month + 1))
                hz = 0
                Call Declination(dofy) 'calculate solar geometry for actual day
                For hi = 0 To 23  'd. Halbtag
                    Call Sonnenwinkel(hi, True) 'solar geometry for one hour
                    ' 0.0873 is about 5 degrees in radians. North of latitude 60 the bar drops to
                    ' 0.01, so low-sun hours still count on long polar days.
                    If hs > 0.0873 Or ((latitude > 60) And hs > 0.01) Then 'unterste 5° nicht
                        hz = hz + 1
                        If Gh(dofy, hi) <> -999 Then
                            If SHF = True Then
                                ' SHF switches dij to Gkh, but kti always uses Gh, so the two
                                ' indices are equal whenever SHF is false.
                                dij(dofm + 1, hi) = Gkh(dofy, hi) / (I0(dofy) * sinhs * sunpart)
                            Else
                                dij(dofm + 1, hi) = Gh(dofy, hi) / (I0(dofy) * sinhs * sunpart)
                            End If
                            kti(dofm + 1, hi) = Gh(dofy, hi) / (I0(dofy) * sinhs * sunpart)
                        Else
                            dij(dofm + 1, hi) = -999
                            kti(dofm + 1, hi) = -999
                        End If
                        ' hsu ends as the first counted hour of the day and hsd as the last. A day
                        ' with no counted hour keeps the values of an earlier day.
                        If hz = 1 Then
                            hsu(dofm + 1) = hi
                        End If
                        hsd(dofm + 1) = hi
                    End If
                Next hi
            Next dofm
            '
            '   Werte vor Sonnenaufgang
            '
            hsd(0) = hsd(1)
            ' No neighbouring day exists inside the month, so row 0 and row dlm+1 take the first
            ' and last day's sunrise values. Day 1 therefore ramps from its own sunrise value,
            ' giving a flat fill before sunrise.
            hsu(dlm + 1) = hsu(dlm)
            dij(0, hsd(0)) = dij(1, hsu(1))
            dij(dlm + 1, hsu(dlm + 1)) = dij(dlm, hsu(dlm))
            kti(0, hsd(0)) = kti(1, hsu(1))
            kti(dlm + 1, hsu(dlm + 1)) = kti(dlm, hsu(dlm))

            For dofm = 0 To dlm - 1          'l. Monat
                ' calculate the day of the year
                dofy = dofm + tnr(month + 1, sy(month + 1))
                ' These repeat the padding above with the same values, so they change nothing from
                ' day to day.
                dij(0, hsd(0)) = dij(1, hsu(1))
                dij(dlm + 1, hsu(dlm + 1)) = dij(dlm, hsu(dlm))
                kti(0, hsd(0)) = kti(1, hsu(1))
                kti(dlm + 1, hsu(dlm + 1)) = kti(dlm, hsu(dlm))
                ' lm and rm are today's first and last daylight dij, ls is the previous day's
                ' last, and rp is the next day's first. lv, rv, rs and lp are the matching kti
                ' values.
                lm = dij(dofm + 1, hsu(dofm + 1))
                rm = dij(dofm + 1, hsd(dofm + 1))
                ls = dij(dofm - 1 + 1, hsd(dofm - 1 + 1))
                rp = dij(dofm + 1 + 1, hsu(dofm + 1 + 1))
                lv = kti(dofm + 1, hsu(dofm + 1))
                rv = kti(dofm + 1, hsd(dofm + 1))
                lp = kti(dofm + 1 + 1, hsu(dofm + 1 + 1))
                rs = kti(dofm - 1 + 1, hsd(dofm - 1 + 1))
                lmchk = lm : lschk = ls : rmchk = rm : rpchk = rp
                For hi = 0 To 23
                    'täglicher Gang  vor Sonnenauf- und untergang
                    If hi < hsu(dofm + 1) Then
                        ' The -999 check for both indices reads only the dij endpoints.
                        If lmchk = -999 Or lschk = -999 Then
                            dij(dofm + 1, hi) = -999
                            kti(dofm + 1, hi) = -999
                        Else
                            ' Worked example: the previous day's last hour is 18 and today's first
                            ' is 6, so the night spans 24-18+6 = 12 hours. At hour 3 the weight is
                            ' (24-18+3)/12 = 0.75, giving ls + 0.75*(lm-ls).
                            dij(dofm + 1, hi) = System.Math.Round((lm - ls) * ((24 - hsd(dofm - 1 + 1) + hi) / (24 - hsd(dofm - 1 + 1) + hsu(dofm + 1))) + ls, 3)
                            kti(dofm + 1, hi) = System.Math.Round((lv - rs) * ((24 - hsd(dofm - 1 + 1) + hi) / (24 - hsd(dofm - 1 + 1) + hsu(dofm + 1))) + rs, 3)
                        End If
                    End If
                    If hi > hsd(dofm + 1) Then
                        If rmchk = -999 Or rpchk = -999 Then
                            dij(dofm + 1, hi) = -999
                            kti(dofm + 1, hi) = -999
                        Else
                            ' Worked example: today's last hour is 18 and the next day's first is
                            ' 6, so the span is 12 hours. At hour 21 the weight is (21-18)/12 =
                            ' 0.25, giving rm + 0.25*(rp-rm).
                            dij(dofm + 1, hi) = System.Math.Round((rp - rm) * ((hi - hsd(dofm + 1)) / (24 - hsd(dofm + 1) + hsu(dofm + 1 + 1))) + rm, 3)
                            kti(dofm + 1, hi) = System.Math.Round((lp - rv) * ((hi - hsd(dofm + 1)) / (24 - hsd(dofm + 1) + hsu(dofm + 1 + 1))) + rv, 3)
                        End If
                    End If
                    ' Daylight hours are skipped by both tests above, so they keep their
                    ' first-pass values.
                    ktx(dofy, hi) = dij(dofm + 1, hi)
                    kty(dofy, hi) = kti(dofm + 1, hi)
                Next hi
            Next dofm

            '-------------------------------------------------------------------------------------------
            ' Berechnung der langw. Bilanz des Strahlungs- und Energieumsatzes
            '******************************************************************
            '   long wave incoming radiation
            '******************************************************************
            tsi(month) = 0.0 : irumon(month) = 0.0 : rbilmon(month) = 0.0 : mgt = 0
            For dofm = 0 To dlm - 1          'l. Monat
                ' calculate the day of the year
                dofy = dofm + tnr(month + 1, sy(month + 1))
                irudy(dofy) = 0.0 : irddy(dofy) = 0.0 : irvdy(dofy) = 0.0 : rbildy(dofy) = 0.0
                runit = 0
                For hi = 0 To 23
                    If ta(dofy, hi) <> -999 Then
                        ' An hour counts only if Gh, bew, td and the interpolated ktx are all
                        ' present. Otherwise all five outputs for that hour become -999.
                        If Gh(dofy, hi) <> -999 And bew(dofy, hi) > -1 And td(dofy, hi) > -100 And ktx(dofy, hi) > -999 Then
                            ' Bilanz  nach Dingman(1994), Waves and Energy Fluxes in: Hydrologie,Hamburg 1994:257
                            bwt4 = 5.67E-08 * (ta(dofy, hi) + 273.15) ^ 4.0 'Nach dem ersten Glied des BI: Taylor-Reihe
                            'tsurf(Schmittgastf)
                            If Gh(dofy, hi) > 0 Then
                                ' Daytime surface temperature rises above air temperature with the
                                ' absorbed part of Gh. The offset is damped exponentially by ff.
                                tsurf(dofy, hi) = ta(dofy, hi) + (0.015 * (1 - rhody(dofy)) * Gh(dofy, hi) - 0.7) * System.Math.Exp(-0.09 * ff(dofy, hi))
                            Else
                                ' At night the offset is a cubic in bew, damped more strongly by
                                ' ff.
                                tsurf(dofy, hi) = ta(dofy, hi) + (((0.0006 * bew(dofy, hi) ^ 3.0) - (0.037 * bew(dofy, hi) ^ 2.0) + (0.376 * bew(dofy, hi)) - 4.7) * System.Math.Exp(-0.218 * ff(dofy, hi)))
                            End If
                            ' With snow on the ground, or without snow modelling in a month whose
                            ' tti is below -3, the surface is capped at 0 degrees.
                            If calc_snow_flag = True Then
                                If snta(dofy, hi) > 0 Then
                                    If tsurf(dofy, hi) > 0.0 Then tsurf(dofy, hi) = 0.0
                                End If
                            Else
                                If tti(month) < -3.0 Then
                                    If tsurf(dofy, hi) > 0.0 Then tsurf(dofy, hi) = 0.0
                                End If
                            End If
                            ' Stefan-Boltzmann emission from the surface in kelvin, with
                            ' emissivity taken as 1.
                            iru(dofy, hi) = 5.67E-08 * (tsurf(dofy, hi) + 273.15) ^ 4
                            ' A non-negative ird already present is kept. Negative values,
                            ' including -999, are recomputed.
                            If ird(dofy, hi) < 0 Then
                                ep0 = ep((td(dofy, hi)))
                                ' The bracket acts as an effective sky temperature in kelvin. It
                                ' rises with the log of ep0 and with air temperature, and falls by
                                ' 13 per unit of ktx.
                                ird(dofy, hi) = 5.67E-08 * (94 + 12.6 * System.Math.Log(100 * ep0) - 13 * ktx(dofy, hi) + 0.341 * (ta(dofy, hi) + 273.15)) ^ 4
                            End If
                            '-------------------------------------------------------------------------------------------
                            rbil(dofy, hi) = ird(dofy, hi) - iru(dofy, hi) + Gh(dofy, hi) * (1 - rhody(dofy))
                            ' irdt is half of ird plus a small share of bwt4, reduced as bew/8
                            ' grows.
                            irdt = 0.5 * ird(dofy, hi) + (0.031 * (1.0 - (bew(dofy, hi) / 8 * (0.7067 + 0.00822 * ta(dofy, hi)))) * bwt4)
                            ' Like ird, irv is only filled when negative. It adds half the surface
                            ' emission to irdt.
                            If irv(dofy, hi) < 0 Then
                                irv(dofy, hi) = irdt + (0.5 * iru(dofy, hi))
                            End If
                            ' ehx is filled only when negative and goes into none of the sums
                            ' below.
                            If ehx(dofy, hi) < 0 Then
                                'Monteith, Unsworth.2008, Principles of environmental Physics,3ED,P. 298 (lang)
                                ehx(dofy, hi) = (1.0 - (0.84 * bew(dofy, hi) / 8.0)) * (0.75 + (0.005 * td(dofy, hi))) + (0.84 * bew(dofy, hi) / 8.0)
                            End If
                            ' monatswerte bilden
                            irdmon(month) = irdmon(month) + ird(dofy, hi)
                            irumon(month) = irumon(month) + iru(dofy, hi)
                            irvmon(month) = irvmon(month) + irv(dofy, hi)
                            rbilmon(month) = rbilmon(month) + rbil(dofy, hi)
                            tsi(month) = tsi(month) + tsurf(dofy, hi)
                            ' mgt counts valid hours for the month, and runit counts them for the
                            ' day.
                            mgt = mgt + 1
                            irddy(dofy) = irddy(dofy) + ird(dofy, hi)
                            irudy(dofy) = irudy(dofy) + iru(dofy, hi)
                            irvdy(dofy) = irvdy(dofy) + irv(dofy, hi)
                            rbildy(dofy) = rbildy(dofy) + rbil(dofy, hi)
                            runit = runit + 1
                        Else
                            ird(dofy, hi) = -999
                            irv(dofy, hi) = -999
                            iru(dofy, hi) = -999
                            rbil(dofy, hi) = -999
                            tsurf(dofy, hi) = -999
                        End If
                    Else
                        ird(dofy, hi) = -999
                        irv(dofy, hi) = -999
                        iru(dofy, hi) = -999
                        rbil(dofy, hi) = -999
                        tsurf(dofy, hi) = -999
                    End If

                Next hi
                ' A daily mean needs at least 19 valid hours out of 24. Otherwise the day is
                ' marked -999.
                If runit > 18 Then
                    irddy(dofy) = irddy(dofy) / runit
                    irudy(dofy) = irudy(dofy) / runit
                    irvdy(dofy) = irvdy(dofy) / runit
                    rbildy(dofy) = rbildy(dofy) / runit
                Else
                    irddy(dofy) = -999
                    irudy(dofy) = -999
                    irvdy(dofy) = -999
                    rbildy(dofy) = -999
                End If
            Next dofm
            ' moanstwerte biladen
            If mgt > dlm * 18 Then
                ' A monthly mean needs more than 18 valid hours per day on average, for example
                ' more than 540 hours in a 30-day month.
                irdmon(month) = irdmon(month) / mgt
                irumon(month) = irumon(month) / mgt
                irvmon(month) = irvmon(month) / mgt
                rbilmon(month) = rbilmon(month) / mgt
                tsi(month) = tsi(month) / mgt
                ' Each guard stops adding to a yearly value once an earlier month has set it to
                ' -999.
                If irdmon(12) <> -999 Then irdmon(12) = irdmon(12) + irdmon(month)
                If irvmon(12) <> -999 Then irvmon(12) = irvmon(12) + irvmon(month)
                If irumon(12) <> -999 Then irumon(12) = irumon(12) + irumon(month)
                If rbilmon(12) <> -999 Then rbilmon(12) = rbilmon(12) + rbilmon(month)
                If tsi(12) <> -999 Then tsi(12) = tsi(12) + tsi(month)
            Else
                irdmon(month) = -999
                irvmon(month) = -999
                irumon(month) = -999
                rbilmon(month) = -999
                tsi(month) = -999
                ' A single failed month marks every yearly value at index 12 as missing for the
                ' rest of the run.
                irumon(12) = -999
                irvmon(12) = -999
                irdmon(12) = -999
                rbilmon(12) = -999
                tsi(12) = -999
            End If
        Next month
        ' Dividing by 12 gives the mean of the twelve monthly means, done only when every month
        ' passed.
        If tsi(12) <> -999 Then tsi(12) = tsi(12) / 12.0
        If irdmon(12) <> -999 Then irdmon(12) = irdmon(12) / 12.0
        If irvmon(12) <> -999 Then irvmon(12) = irvmon(12) / 12.0
        If irumon(12) <> -999 Then irumon(12) = irumon(12) / 12.0
        If rbilmon(12) <> -999 Then rbilmon(12) = rbilmon(12) / 12.0
    End Sub

End Module
