' Builds hourly global horizontal irradiance for a year from daily means, in two stages that share
' module-level arrays. KThGenSODA_mp spreads each day's mean ghdm along the clear-sky profile Gcs
' into ghmp and stores monthly hourly means in ghmpi. KThGenSODA_hv_v2 then reads ghmp as a
' baseline clearness index and adds autocorrelated random noise per day. It repeats each month
' until its mean meets ghi and writes Gh, so KThGenSODA_mp must run first. For each day,
' Sonne.Declination is called before Sonne.Sonnenwinkel, and each Sonnenwinkel call refreshes hs,
' sinhs and sunpart, which the following lines read.
Option Strict Off
Option Explicit On
Partial Module mngen
    ''' <summary>
    ''' Each hour is ghdm times Gcs/GHmaxDy, which keeps the clear-sky shape and changes only its
    ''' level; for example, ghdm 200 with Gcs 600 and GHmaxDy 300 gives 400 for that hour.
    ''' </summary>
    Public Sub KThGenSODA_mp()
        Dim tt As Single
        Dim hmmm_avg As Single
        Dim jahr As Short
        Dim AnzahlTage As Short
        Dim avghmm As Single
        For jahr = 0 To 11
            AnzahlTage = Sonne.DaysPerMonth(jahr)
            ' Months whose ghi is not positive go to the Else branch, which zeroes every hour of
            ' the month and its ghmpi entry.
            If ghi(jahr) > 0 Then
                For dofm = 0 To AnzahlTage - 1
                    ' Day-of-year is the month's start offset from tnr plus the day in the month;
                    ' the same formula is used in every loop, so ghmp, ghdm, Gh and ktdy stay
                    ' aligned.
                    dofy = dofm + tnr(jahr + 1, sy(jahr + 1))
                    tt = Sonne.I0(dofy)
                    If ghdm(dofy) > 0 Then
                        Call Sonne.Declination(dofy)
                        avghmm = 0
                        For hi = 0 To 23
                            Call Sonne.Sonnenwinkel(hi, True)
                            If hs > 0.01 Then
                                ghmp(dofy, hi) = ghdm(dofy) * (Gcs(dofy, hi) / GHmaxDy(dofy))

                                ' Clamps the hour to at least 2% of the extraterrestrial
                                ' horizontal value and at most 4% above clear sky. While hs is
                                ' under 0.1745, it also caps the hour at 80% of the
                                ' extraterrestrial horizontal value.
                                If ghmp(dofy, hi) < 0.02 * tt * sinhs * sunpart Then ghmp(dofy, hi) = 0.02 * tt * sinhs * sunpart
                                If ghmp(dofy, hi) > Gcs(dofy, hi) * 1.04 Then ghmp(dofy, hi) = Gcs(dofy, hi) * 1.04
                                If ghmp(dofy, hi) > tt * sinhs * sunpart * 0.8 And hs < 0.1745 Then ghmp(dofy, hi) = tt * sinhs * sunpart * 0.8

                                ' g0h keeps the extraterrestrial horizontal value and is zero
                                ' whenever hs is at or below 0.01.
                                g0h(dofy, hi) = Sonne.I0(dofy) * sinhs * sunpart
                            Else
                                ghmp(dofy, hi) = 0
                                g0h(dofy, hi) = 0
                            End If
                            ghmpi(jahr) = ghmpi(jahr) + ghmp(dofy, hi)
                            avghmm = avghmm + ghmp(dofy, hi)
                        Next hi
                        avghmm = avghmm / 24.0!

                        ' If the clamps moved the 24-hour mean more than 2% away from ghdm, every
                        ' hour is scaled by ghdm/avghmm and clamped again; for example, ghdm 200
                        ' and avghmm 180 give an 11.1% gap and a factor of 1.111.
                        If Math.Abs((avghmm - ghdm(dofy)) / ghdm(dofy)) > 0.02 Then
                            hmmm_avg = 0.0!
                            For hi = 0 To 23
                                ghmpi(jahr) = ghmpi(jahr) - ghmp(dofy, hi)
                                ghmp(dofy, hi) = ghmp(dofy, hi) * (ghdm(dofy) / avghmm)

                                If ghmp(dofy, hi) < 0.02 * tt * sinhs * sunpart Then ghmp(dofy, hi) = 0.02 * tt * sinhs * sunpart
                                If ghmp(dofy, hi) > Gcs(dofy, hi) * 1.04 Then ghmp(dofy, hi) = Gcs(dofy, hi) * 1.04

                                ' This second pass also adds a floor of 8% of the clear-sky value.
                                If ghmp(dofy, hi) < 0.08 * Gcs(dofy, hi) Then ghmp(dofy, hi) = 0.08 * Gcs(dofy, hi)

                                ghmpi(jahr) = ghmpi(jahr) + ghmp(dofy, hi)
                                hmmm_avg = hmmm_avg + ghmp(dofy, hi)
                            Next hi
                            hmmm_avg = hmmm_avg / 24
                            ' ghdm is overwritten with the re-clamped mean, so the second stage
                            ' aims at the reconciled daily mean.
                            ghdm(dofy) = hmmm_avg
                        End If
                    Else
                        For hi = 0 To 23
                            ghmp(dofy, hi) = 0.0!
                        Next
                    End If
                Next dofm
            Else
                For dofm = 0 To AnzahlTage - 1
                    dofy = dofm + tnr(jahr + 1, sy(jahr + 1))
                    For hi = 0 To 23
                        ghmp(dofy, hi) = 0.0!
                    Next
                Next dofm
                ghmpi(jahr) = 0.0!
            End If
            ' Dividing the month's summed hours by days × 24 gives its mean hourly value;
            ' ghmpi(12) collects these, and the last line of the method turns it into the mean of
            ' the 12 monthly means.
            ghmpi(jahr) = ghmpi(jahr) / (AnzahlTage * 24)
            ghmpi(12) = ghmpi(12) + ghmpi(jahr)
        Next jahr
        ghmpi(12) = ghmpi(12) / 12
    End Sub

    ''' <summary>
    ''' Produces Gh by overlaying AR(1) noise on the clearness index of ghmp. Each day is retried
    ''' until its mean matches ghdm and each month until its mean matches ghi, and the hours are
    ''' then rescaled to remove the remaining monthly bias.
    ''' </summary>
    Public Sub KThGenSODA_hv_v2()
        Dim hamaxtag As Short
        Dim Rueckschlag As Short
        Dim MinZeit As Single
        Dim hamaxzeit As Single
        Dim avghagm As Single
        Dim scalingfactor As Single
        Dim ghilimit
        Dim hagl
        Dim D0 As Single
        Dim tt As Single
        Dim hmin As Single
        Dim hmax As Single
        Dim testmittel_hmmm As Single
        Dim hmmm_avg As Single
        Dim bolarhmmm_avg As Single
        Dim rt As Single
        Dim DevMin As Single
        Dim d As Single
        Dim cgmrep As Short
        Dim monat As Short
        Dim avgmax_sum As Single
        Dim Mittelindex As Single
        Dim monatsmittel As Single
        Dim AnzahlTage As Short
        Dim avghmm As Single
        Dim hamintag As Short
        Dim tstart As Short
        Dim stunde As Short
        Dim Img_tilt As Single
        Dim RNG As Single
        Dim Zufallsgroesse(0 To 24) As Single
        Dim hagm(30, 23) As Single
        Dim hagm_start(30, 23) As Single
        Dim UVZufallsg(30) As Single
        Dim Rmittel(0 To 23) As Single
        Dim kta_diff(31, 23) As Single

        ' Rnd with a negative argument reseeds the generator, so every run draws the same sequence
        ' from the later Rnd() calls.
        RNG = Rnd(-0.153)
        ' NotPossFlag stays 0 on success and becomes -1 when the emergency path or an exception
        ' clears Gh.
        NotPossFlag = 0
        avgmax_sum = 0.0!
        Try
            For monat = 0 To 11

                AnzahlTage = Sonne.DaysPerMonth(monat)
                If ghi(monat) > 2.0# Then
                    monatsmittel = 0.0!
                    ' ktm is the monthly clearness index: measured monthly mean over the
                    ' extraterrestrial monthly mean.
                    ktm(monat) = ghi(monat) / ghex(monat)

                    Rueckschlag = Int(20 * ktm(monat) - 4.001)
                    If ktm(monat) <= 0.3 Then
                        Rueckschlag = 1
                    End If
                    If ktm(monat) > 0.7 Then
                        Rueckschlag = MAXREP
                    End If

                    avghmm = 0
                    hamintag = 0
                    ghilimit = 0.05
                    hagl = 3

                    ' Regenerates the whole month until the ratio avghmm is within ghilimit of 1
                    ' or the daily-mean average is within hagl of ghi; because of the hamintag > 0
                    ' test, at least one pass always runs.
                    Do Until (Math.Abs(1 - avghmm) < ghilimit Or Math.Abs((monatsmittel / AnzahlTage) - ghi(monat)) < hagl) And (hamintag > 0)

                        monatsmittel = 0.0!

                        For dofm = 0 To AnzahlTage - 1
                            dofy = dofm + tnr(monat + 1, sy(monat + 1))
                            If ktdy(dofy) > 0.0! Then
                                tt = Sonne.I0(dofy)
                                Call Sonne.Declination(dofy)

                                ' rt is the lag-one autocorrelation, a cubic in the daily
                                ' clearness ktdy; for ktdy 0.5, 0.148 + 1.178 − 1.29875 + 0.46975
                                ' = 0.497. The 0.999 cap keeps 1 − rt² positive.
                                rt = 0.148 + 2.356 * ktdy(dofy) - 5.195 * ktdy(dofy) ^ 2 + 3.758 * ktdy(dofy) ^ 3
                                If rt > 0.999 Then
                                    rt = 0.999
                                End If
                                ' sqrt(1 − rt²) is the innovation scale that keeps an AR(1) series
                                ' with coefficient rt at a steady spread.
                                bolarhmmm_avg = Math.Sqrt(1 - rt ^ 2)

                                ' The noise spread peaks at 0.322 for ktdy 0.4 and drops to about
                                ' 0.0056 at ktdy 0.7, so days of middling clearness vary most.
                                UVZufallsg(dofm) = 0.32 * Math.Exp(-50 * (ktdy(dofy) - 0.4) ^ 2) + 0.002

                                For hi = 0 To 23
                                    Call Sonne.Sonnenwinkel(hi, True)
                                    If hs > 0.01 Then
                                        ' The baseline index is ghmp over the extraterrestrial
                                        ' horizontal value; kta_diff is the matching clear-sky
                                        ' index, and later lines use it as the bounds.
                                        hagm_start(dofm, hi) = ghmp(dofy, hi) / (tt * sinhs * sunpart)
                                        kta_diff(dofm, hi) = Gcs(dofy, hi) / (tt * sinhs * sunpart)
                                    Else
                                        hagm_start(dofm, hi) = 0.0
                                        kta_diff(dofm, hi) = 0.0
                                    End If
                                Next hi

                                cgmrep = 0
                                Do
                                    testmittel_hmmm = 0.0!
                                    avghagm = 0.0!
                                    hamaxtag = 0
                                    hmin = 2
                                    hmax = -1
                                    For stunde = 0 To 23

                                        Call Sonne.Sonnenwinkel(stunde, True)

                                        ' Only hours with hs above 0.01 and a positive clear-sky
                                        ' index get noise; hamaxtag counts them, so the first such
                                        ' hour starts the AR chain without a predecessor.
                                        If hs > 0.01 And kta_diff(dofm, stunde) > 0.0 Then
                                            hamaxtag = hamaxtag + 1
                                            Rmittel(stunde) = -0.11

                                            RNG = Rnd()

                                            ' (p^0.135 − (1−p)^0.135)/0.1975 approximates the
                                            ' standard normal quantile of a uniform p, so Img_tilt
                                            ' is roughly normal with spread UVZufallsg × sqrt(1 −
                                            ' rt²).
                                            Img_tilt = UVZufallsg(dofm) * bolarhmmm_avg * (RNG ^ 0.135 - (1 - RNG) ^ 0.135) / 0.1975

                                            If hamaxtag > 1 Then
                                                Zufallsgroesse(stunde) = rt * Zufallsgroesse(stunde - 1) + Img_tilt
                                            Else
                                                Zufallsgroesse(stunde) = Img_tilt
                                            End If
                                            Rmittel(stunde) = Zufallsgroesse(stunde) + hagm_start(dofm, stunde)

                                            testmittel_hmmm = testmittel_hmmm + Rmittel(stunde)

                                            ' The lowest and highest index are recorded together
                                            ' with their noise and hour; the rescaling step below
                                            ' needs all three.
                                            If Rmittel(stunde) < hmin Then
                                                hmin = Rmittel(stunde)
                                                DevMin = Zufallsgroesse(stunde)
                                                MinZeit = stunde
                                            End If
                                            If Rmittel(stunde) > hmax Then
                                                hmax = Rmittel(stunde)
                                                D0 = Zufallsgroesse(stunde)
                                                hamaxzeit = stunde
                                            End If
                                            avghagm = avghagm + (Rmittel(stunde) * tt * sinhs * sunpart)
                                        Else
                                            ' Hours without noise also zero Gcs and gdif in the
                                            ' shared arrays, not just the local series.
                                            Rmittel(stunde) = 0.0
                                            Zufallsgroesse(stunde) = 0.0
                                            Gcs(dofy, stunde) = 0.0
                                            gdif(dofy, stunde) = 0.0
                                        End If
                                        hagm(dofm, stunde) = Rmittel(stunde)
                                    Next stunde

                                    ' An hour below 0.05 or above 0.8 shrinks the noise. The
                                    ' factor is the gap from baseline to bound over that hour's
                                    ' noise, and the max case is tested second, so it overrides;
                                    ' for example, kta_diff 0.7, baseline 0.6 and noise 0.3 give
                                    ' (0.77 − 0.6)/0.3 ≈ 0.567.
                                    If hmin < 0.05 Or hmax > 0.8 Then

                                        avghagm = 0
                                        scalingfactor = 1
                                        If hmin < 0.05 And DevMin < 0.0 Then
                                            If (0.08 * kta_diff(dofm, MinZeit) - hagm_start(dofm, MinZeit)) < 0 Then
                                                scalingfactor = Math.Abs((0.08 * kta_diff(dofm, MinZeit) - hagm_start(dofm, MinZeit)) / DevMin)
                                            End If
                                        End If
                                        If hmax > 0.8 And D0 > 0.0 Then
                                            If (1.1 * kta_diff(dofm, hamaxzeit) - hagm_start(dofm, hamaxzeit)) > 0 Then
                                                scalingfactor = Math.Abs((1.1 * kta_diff(dofm, hamaxzeit) - hagm_start(dofm, hamaxzeit)) / D0)
                                            End If
                                        End If
                                        ' The 0.1 floor keeps some noise even when the bounds are
                                        ' tight.
                                        If scalingfactor < 0.1 Then scalingfactor = 0.1
                                        For stunde = 0 To 23
                                            Call Sonne.Sonnenwinkel(stunde, True)
                                            ' Each daylit hour is rebuilt with the scaled noise
                                            ' and clamped to between 0.08 and 1.1 times its
                                            ' clear-sky index.
                                            If hs > 0.0 Then
                                                Rmittel(stunde) = Zufallsgroesse(stunde) * scalingfactor + hagm_start(dofm, stunde)
                                                If Rmittel(stunde) < 0.08 * kta_diff(dofm, stunde) Then
                                                    Rmittel(stunde) = 0.08 * kta_diff(dofm, stunde)
                                                End If
                                                If Rmittel(stunde) > kta_diff(dofm, stunde) * 1.1 Then
                                                    Rmittel(stunde) = kta_diff(dofm, stunde) * 1.1
                                                End If
                                                hagm(dofm, stunde) = Rmittel(stunde)
                                                avghagm = avghagm + (Rmittel(stunde) * tt * sinhs * sunpart)
                                            End If
                                        Next stunde
                                    End If
                                    ' The day is accepted when its mean is within 5% or 1 unit of
                                    ' ghdm. After MAXREP tries, 10% or 2 units suffice if
                                    ' mean/GHmaxDy lies in (0.02, 1.05]. Because And binds tighter
                                    ' than Or, the last group accepts any day within 3 units or
                                    ' once cgmrep exceeds 1200.
                                    cgmrep = cgmrep + 1
                                    avghagm = avghagm / 24
                                Loop Until Math.Abs(avghagm / ghdm(dofy) - 1) < 0.05 Or Math.Abs(avghagm - ghdm(dofy)) < 1 Or (cgmrep > MAXREP And avghagm / GHmaxDy(dofy) <= 1.05 And avghagm / GHmaxDy(dofy) > 0.02 And (Math.Abs(avghagm / ghdm(dofy) - 1) < 0.1 Or Math.Abs(avghagm - ghdm(dofy)) < 2)) Or (cgmrep > 100 And avghagm / GHmaxDy(dofy) <= 1.05 And avghagm / GHmaxDy(dofy) >= 0.02 And Math.Abs(avghagm / ghdm(dofy) - 1) < 0.2 Or Math.Abs(avghagm - ghdm(dofy)) < 3 Or cgmrep > 1200)

                                ' A gap still above 2% is removed by scaling every hour by
                                ' ghdm/avghagm; avghagm is then recomputed from hours with hs
                                ' above zero.
                                If Math.Abs((avghagm - ghdm(dofy)) / ghdm(dofy)) > 0.02 Then
                                    hmmm_avg = 0.0!
                                    For hi = 0 To 23
                                        Call Sonne.Sonnenwinkel(hi, True)
                                        hagm(dofm, hi) = hagm(dofm, hi) * (ghdm(dofy) / avghagm)
                                        If hs > 0.0! Then hmmm_avg = hmmm_avg + (hagm(dofm, hi) * tt * sinhs * sunpart)
                                    Next hi
                                    hmmm_avg = hmmm_avg / 24
                                    avghagm = hmmm_avg

                                End If

                                monatsmittel = monatsmittel + avghagm
                            Else
                                For hi = 0 To 23
                                    Gh(dofy, hi) = 0.0!
                                    hagm(dofm, hi) = 0.0!
                                Next hi

                            End If
                        Next dofm
                        ' avghmm is the generated monthly mean over the target; for example, 1.04
                        ' when the month came out 4% high.
                        avghmm = monatsmittel / (AnzahlTage * ghi(monat))
                        ' Once past 100 passes, the tolerances loosen to 10% and 5; once past 200,
                        ' the month is abandoned through emergency_1.
                        If hamintag > 100 Then
                            ghilimit = 0.1
                            hagl = 5
                            If hamintag > 200 Then GoTo emergency_1

                        End If
                        hamintag = hamintag + 1
                    Loop
                    avgmax_sum = avgmax_sum + avghmm
                    Mittelindex = 0.0!
                    For dofm = 0 To AnzahlTage - 1
                        dofy = dofm + tnr(monat + 1, sy(monat + 1))
                        If ktdy(dofy) > 0.0! Then
                            Call Sonne.Declination(dofy)

                            d = 0!
                            If avghmm > 0.0! Then
                                ' Dividing I0 by avghmm removes the monthly bias: with avghmm
                                ' 1.04, every hour drops by about 3.8%.
                                tt = Sonne.I0(dofy) / avghmm
                            Else
                                tt = Sonne.I0(dofy)
                            End If
                            For stunde = 0 To 23                                              'zählt stunden des tages
                                Call Sonne.Sonnenwinkel(stunde, True)
                                If sinhs > 0.0! Then
                                    Gh(dofy, stunde) = tt * sinhs * hagm(dofm, stunde) * sunpart
                                    ' The cap over clear sky depends on how clear the day is
                                    ' against its clear-sky maximum: above 0.9 it is 4%, above
                                    ' 0.75 it is 7%, otherwise 10%.
                                    If (ktdy(dofy) * ghexdy(dofy) / GHmaxDy(dofy)) > 0.9 Then
                                        If Gh(dofy, stunde) > 1.04 * Gcs(dofy, stunde) Then Gh(dofy, stunde) = 1.04 * Gcs(dofy, stunde)
                                    ElseIf (ktdy(dofy) * ghexdy(dofy) / GHmaxDy(dofy)) > 0.75 Then
                                        If Gh(dofy, stunde) > 1.07 * Gcs(dofy, stunde) Then Gh(dofy, stunde) = 1.07 * Gcs(dofy, stunde)
                                    Else
                                        If Gh(dofy, stunde) > 1.1 * Gcs(dofy, stunde) Then Gh(dofy, stunde) = 1.1 * Gcs(dofy, stunde)
                                    End If
                                Else
                                    Gh(dofy, stunde) = 0.0
                                End If
                                d = d + Gh(dofy, stunde)
                                ' td is set to −999 unless imp_td is set or it already holds −100
                                ' or less; dh is always set to −999.
                                If imp_td = False And td(dofy, stunde) > -100.0! Then
                                    td(dofy, stunde) = -999
                                End If
                                dh(dofy, stunde) = -999.0!
                            Next stunde
                            ' ghdm is replaced by the mean of the final Gh hours, so it matches
                            ' what was written.
                            ghdm(dofy) = d / 24.0!                                         'Tagesmittel neu berechnen
                            Mittelindex = (d / 24.0!) + Mittelindex
                        Else
                            For stunde = 0 To 23
                                Gh(dofy, stunde) = 0.0!
                            Next
                        End If
                    Next dofm
                Else
                    ' Months whose ghi is at most 2 get zero Gh, ghdm and ktdy, and the same −999
                    ' markers for td and dh.
                    Mittelindex = 0.0!
                    For dofm = 0 To AnzahlTage - 1
                        dofy = dofm + tnr(monat + 1, sy(monat + 1))

                        For stunde = 0 To 23
                            Gh(dofy, stunde) = 0.0
                            If imp_td = False And td(dofy, stunde) > -100.0! Then
                                td(dofy, stunde) = -999
                            End If
                            dh(dofy, stunde) = -999.0!
                        Next
                        ghdm(dofy) = 0.0!
                        ktdy(dofy) = 0.0!
                    Next dofm
                End If
            Next monat

            ' Reached only after all 12 months; Exit Sub keeps the emergency block below from
            ' running.
            NotPossFlag = 0
            Exit Sub
emergency_1:
            ' Clears Gh for every day of year before dofy, the day reached when the month failed,
            ' and sets NotPossFlag to −1 for the caller.
            For tstart = 0 To dofy - 1
                For hi = 0 To 23
                    Gh(tstart, hi) = 0.0!
                Next hi
            Next tstart
            NotPossFlag = -1
        Catch ex As Exception
            ' Clears Gh the same way, then throws a new Exception carrying only the message, so
            ' the original type and stack trace are not passed on.
            Dim ErrorMsg As String = ex.Message
            For tstart = 0 To dofy - 1
                For hi = 0 To 23
                    Gh(tstart, hi) = 0.0!
                Next hi
            Next tstart
            NotPossFlag = -1
            Throw New Exception(ErrorMsg)
        End Try
    End Sub

End Module
