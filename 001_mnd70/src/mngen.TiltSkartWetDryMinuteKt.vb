' Turns one year of hourly radiation and precipitation into derived series: tiltskart splits
' global irradiance on a tilted plane into direct, sky-diffuse and ground-reflected parts; wetdry
' gives hours a wetness level from 0 to 3 and cools wet hours; ktmin_gen2 expands each hourly
' global value into 60 minute values whose mean returns to the hourly value. All three work
' through module-level arrays indexed by day of year and hour. They also share the module
' variables dofy and hi. tiltskart expects sinhs, cosHs and Azs to be set for the current hour
' before it is called. wetdry walks the year as one flat index dofy*24+hi so its look-back crosses
' midnight, and ktmin_gen2 carries the previous hour's last deviation and clearness forward so
' minute series join smoothly.
Imports System.Math

Partial Module mngen

    ''' <summary>
    ''' Results go to dirk and gk and to Gkh, Dkh and BMh at (dofy, hi); rhox scales the ground
    ''' reflection and MitHori switches on horizon shading.
    ''' </summary>
    Sub tiltskart(ByVal Gh As Single, _
                  ByVal DH As Single, _
                  ByVal beam As Single, _
                  ByVal MitHori As Boolean, _
                  ByVal rhox As Single)

        Dim idifh As Single
        Dim Dhrs, f, beamhrs As Single
        Dim Anisotr, Ghs, rgo, difkt As Single
        Dim Hor As Single
        Dim rid As Single

        ' A zero or negative global or diffuse value zeroes every output for the hour, including
        ' the stored beam, before any sun geometry is used.
        If Gh <= 0.0 Or DH <= 0.0 Then
            dirk = 0.0 : difk = 0.0 : gk = 0.0
            BMh(dofy, hi) = 0.0
            Gkh(dofy, hi) = 0.0
            Dkh(dofy, hi) = 0.0
            Exit Sub
        End If

        ' Ground-reflected part, rhox times rriso times Gh; it is added into the diffuse total at
        ' the end, so Dkh includes it.
        rgo = rhox * rriso * Gh

        'Einfallswinkel Modul auf Tilt
        CosTheta = sinhs * cosflneig + cosHs * sinflneig * Cos(Azs - flazi)
        ' Clamping to 0..1 gives a plane facing away from the sun no direct light and no negative
        ' anisotropic weight below.
        If CosTheta > 1.0 Then CosTheta = 1.0
        If CosTheta < 0.0 Then CosTheta = 0.0

        'Direkteinstrahlung
        If MitHori Then
            ' The horizon factor from SunShine scales both the tilted direct value and the beam
            ' later stored in BMh; the sun-elevation test of the other branch is not applied here.
            Hor = SunShine(ts, dofy)
            dirk = beam * CosTheta * Hor
            beam = beam * Hor
        Else
            If sinhs <= 0.0 Then
                dirk = 0.0
            Else
                dirk = beam * CosTheta
            End If
        End If

        'Diffus Klaren und bewölkten Himmel mischen

        'Klarhimmelindex
        Dhrs = Gh - DH
        beamhrs = I0(dofy)
        ' The horizontal beam part Gh - DH over I0(dofy) gives the anisotropy weight idifh, capped
        ' at 1. Example: Gh 500, DH 200 and I0 1000 give 0.3.
        rid = Dhrs / beamhrs
        idifh = Min(rid, 1.0)

        ' Ratio of tilted to horizontal sun cosines gives the circumsolar gain; a plane turned
        ' away from the sun gets 0.
        Anisotr = Max(CosTheta / sinhs, 0.0)

        ' The horizon-band weight shrinks as idifh grows and is 0 from idifh 0.15 up: idifh 0.1
        ' gives 0.1, idifh 0.3 gives 0.
        Ghs = Max(0.3 - 2 * idifh, 0.0)

        ' Isotropic sky view factor of the plane; DGTORD converts degrees to radians. A 30
        ' degree tilt gives cos(15)^2, about 0.933.
        f = (System.Math.Cos(FlNeigDeg * DGTORD / 2)) ^ 2
        ' The three diffuse weights sum to 1: idifh follows the sun ratio, Ghs the cosine of the
        ' tilt, and the rest the isotropic factor f. With idifh 0.3 and Ghs 0, 30% of DH follows
        ' Anisotr and 70% gets f.
        difkt = (DH * _
               (idifh * Anisotr _
                + Ghs * Math.Cos(FlNeigDeg * DGTORD) _
                + (1 - idifh - Ghs) * f)) + rgo

        gk = dirk + difkt
        Gkh(dofy, hi) = gk
        Dkh(dofy, hi) = difkt
        BMh(dofy, hi) = beam
    End Sub


    ''' <summary>
    ''' Each hour gets a level in wet(dofy, hi). Hours with rain take 1 to 3 from their own amount.
    ''' Dry hours take 0 to 2 from recent rain set against the radiation received since.
    ''' </summary>
    Sub wetdry()

        Dim reg_ratio As Single
        Dim akk() As Single
        Dim akn() As Single
        Dim tnrw_l As Long
        Dim nwet As Long
        Dim z As Short
        Dim jj As Short
        Dim mon As Short

        ' Flat hourly arrays with room for 366 days (8784 hours): akn holds precipitation, akk the
        ' radiation term Gh*(1-rhody), and tnrw the levels already assigned.
        ReDim akn(8784), akk(8784)
        Dim tnrw(8784) As Single

        ' The first pass fills akn and akk for the whole year, so the look-back in the second pass
        ' reads only finished values.
        For mon = 0 To 11
            dpm = DaysPerMonth(mon)
            For dofm = 0 To dpm - 1
                dofy = dofm + tnr(mon + 1, sy(mon + 1))
                For hi = 0 To 23
                    tnrw_l = dofy * 24 + hi
                    akn(tnrw_l) = ppt(dofy, hi)
                    akk(tnrw_l) = Gh(dofy, hi) * (1 - rhody(dofy))
                Next hi
            Next dofm
        Next mon

        'wetdays
        '  akk = klaerungsindex
        nwet = 0
        For mon = 0 To 11
            dpm = DaysPerMonth(mon)
            For dofm = 0 To dpm - 1
                dofy = dofm + tnr(mon + 1, sy(mon + 1))
                For hi = 0 To 23
                    tnrw_l = dofy * 24 + hi
                    ' Hours with at least 0.1 precipitation take their level from that amount: up
                    ' to 1 gives level 1, above 1 up to 5 gives level 2, above 5 gives level 3.
                    If Not (ppt(dofy, hi) >= 0.1) Then
                        GoTo dox1
                    End If
                    wet(dofy, hi) = 1
                    If ppt(dofy, hi) > 1 And ppt(dofy, hi) <= 5 Then
                        wet(dofy, hi) = 2
                    End If
                    If ppt(dofy, hi) > 5 Then
                        wet(dofy, hi) = 3
                    End If

                    Dim rr As Single
                    ' Wet hours cool by 0.2 per unit of precipitation, at most 2: 4 gives 0.8, 15
                    ' gives 2. With STyp 6, ta changes only when
                    ' generate_temperature_for_hourlyimportdata is set.
                    rr = ppt(dofy, hi) * 0.2
                    rr = Min(rr, 2.0F)

                    If STyp <> 6 Or (STyp = 6 And generate_temperature_for_hourlyimportdata) Then
                        ta(dofy, hi) = ta(dofy, hi) - rr
                    End If

                    GoTo dox2

dox1:
                    ' The first 11 hours of the year have too little history for the look-back and
                    ' keep whatever value wet already holds.
                    If tnrw_l <= 10 Then
                        GoTo dox2
                    End If

                    ' z counts the run of dry hours ending at this one, the current hour included
                    ' at jj 0, up to MAXREP+1.
                    z = 0
                    For jj = 0 To MAXREP ' die letzten x tage!

                        If akn(tnrw_l - jj) < 0.1 Then
                            z = jj + 1
                        Else
                            Exit For
                        End If
                    Next jj

                    ' Eleven or more dry hours in a row make the hour fully dry.
                    If z >= 11 Then
                        wet(dofy, hi) = 0
                        GoTo dox2
                    End If

                    'regenhoehe

                    Dim regen, summe As Single
                    ' Sums rain over up to 5 hours going back from index tnrw_l - z, the hour just
                    ' before the dry run, and stops at the first hour already classed dry in tnrw.
                    ' Example: z 3 at hour 100 sums hours 97, 96, 95 and so on.
                    regen = 0.0
                    For jj = 1 To 5
                        If tnrw_l - z - jj + 1 > 0 Then
                            If tnrw(tnrw_l - z - jj + 1) <= 0 Then
                                Exit For
                            End If
                            regen = regen + akn(tnrw_l - z - jj + 1)
                        End If

                    Next jj

                    ' summe adds akk over indices tnrw_l-1 down to tnrw_l-z.
                    summe = 0.0
                    For jj = 1 To z
                        summe = summe + akk(tnrw_l - jj)
                    Next jj

                    ' The rain-to-radiation ratio picks the level: below 0.01 gives dry, up to 1
                    ' gives level 1, above 1 gives level 2, and no radiation counts as 2. Example:
                    ' regen 3 and summe 150 give 0.02, so level 1.
                    If summe > 0.0 Then
                        reg_ratio = regen / summe
                    Else
                        reg_ratio = 2.0
                    End If

                    If reg_ratio < 0.01 Then
                        wet(dofy, hi) = 0
                    Else
                        If reg_ratio > 1.0 Then
                            wet(dofy, hi) = 2
                        Else
                            wet(dofy, hi) = 1
                        End If
                    End If

dox2:
                    ' tnrw keeps each hour's level so the rain look-back of later hours can stop
                    ' at a dry hour; nwet counts hours with a level above 0.
                    If wet(dofy, hi) > 0 Then
                        nwet = nwet + 1
                    End If
                    tnrw(tnrw_l) = wet(dofy, hi)

                Next hi
            Next dofm
        Next mon
    End Sub

    'Stundenwerte Minuten Generieren

    Sub ktmin_gen2()

        ' Minute clearness is drawn as a first-order autoregressive series around a trend through
        ' neighbouring hours. Each hour is redrawn until its mean matches Gh, then stored in ghmi
        ' and summed into ghmonth.
        Dim i As Short
        Dim Ghhr, akt_ghhr As Single
        Dim ktz, sctatd As Short
        Dim akt_ktd, beamhrs As Single

        Dim ii, flag, mon As Short
        Dim fss, statmittel As Single

        Dim sctastunde, rp, xx, yy, fx, sdvatd, sdvagho, sdvamin As Single
        Dim rho_ktd, but, sdfak As Single
        Dim abw_tz, rsi, rzi As Single
        Dim z, y As Short

        Dim Gh_mi(59), gol() As Single

        Dim ktd_med(,), ktd_u(,), rho_med(,), rho_u(,) As Single

        ReDim gol(59)

        ' 8 by 8 tables, indexed first by the daily clearness bin and then by the hourly clearness
        ' bin.
        ReDim ktd_med(8, 8), rho_med(8, 8), ktd_u(8, 8), rho_u(8, 8)

        Try
            i = FreeFile()
            Try
                FileOpen(i, datadir + "acsd_all4_mes_c.txt", OpenMode.Input, OpenAccess.Read)

                ' The file holds 32 rows of 8 values: rows 0-7 ktd_med, 8-15 rho_med, 16-23 rho_u,
                ' 24-31 ktd_u. A missing or unreadable file ends the routine with message "4".
                For z = 0 To 31
                    ' Each file row fills the second index and its 8 values fill the first, so row
                    ' 3 of a block sets (0..7, 3).
                    If z >= 0 And z <= 7 Then
                        For y = 0 To 7
                            Input(i, ktd_med(y, z))
                        Next y
                    End If
                    If z >= 8 And z <= 15 Then
                        For y = 0 To 7
                            Input(i, rho_med(y, z - 8))
                        Next y
                    End If
                    If z >= 16 And z <= 23 Then
                        For y = 0 To 7
                            Input(i, rho_u(y, z - 16))
                        Next y
                    End If
                    If z >= 24 And z <= 31 Then
                        For y = 0 To 7
                            Input(i, ktd_u(y, z - 24))
                        Next y
                    End If
                Next z
                FileClose(i)
            Catch
                FileClose(i)
                Throw
            End Try
            SetAlbedoN()
            ' statmittel carries the previous daylight hour's clearness and is set only once per
            ' call, so it crosses day boundaries; akt_ktd is reset each day.
            Ghhr = 0.0 : statmittel = 0.0
            gkmonth(12) = 0.0
            ghmonth(12) = 0.0 : DhMonth(12) = 0.0 : BmMonth(12) = 0.0

            For mon = 0 To 11
                gkmonth(mon) = 0.0
                ghmonth(mon) = 0.0
                DhMonth(mon) = 0.0
                BmMonth(mon) = 0.0
                dpm = DaysPerMonth(mon)

                For dofm = 0 To dpm - 1
                    dofy = dofm + tnr(mon + 1, sy(mon + 1))
                    SetDay(dofy)
                    beamhrs = I0(dofy)
                    akt_ktd = 0.0
                    For hi = 0 To 23
                        Sonnenwinkel(hi, True)
                        Taup = td(dofy, hi)
                        If (Gh(dofy, hi) > 0.0 And hs > 0.0) Then
                            ' Hourly clearness is Gh over the horizontal extraterrestrial value
                            ' I0*sinhs*sunpart.
                            sctastunde = Gh(dofy, hi) / (beamhrs * sinhs * sunpart)
                            ' Interior hours look ahead to hour hi+1 (0 when there is no sun then)
                            ' and back to the stored previous clearness. Sonnenwinkel(hi, True) is
                            ' then called again so sinhs and sunpart refer to this hour. Hours 0
                            ' and 23 use their own clearness on both sides.
                            If hi > 0 And hi < 23 Then
                                Sonnenwinkel(hi + 1, True)
                                If sunpart > 0.0 Then
                                    sdvamin = Gh(dofy, hi + 1) / (beamhrs * sinhs * sunpart)
                                Else
                                    sdvamin = 0.0
                                End If
                                sdvagho = statmittel
                                statmittel = sctastunde
                                Sonnenwinkel(hi, True)
                            Else
                                sdvamin = sctastunde
                                sdvagho = sctastunde
                            End If

                            'mittleres stündliches ktd
                            ktz = (Int((ktdy(dofy) + 0.05) * 10) - 1)
                            ktz = Max(ktz, 0)
                            ktz = Min(ktz, 7)
                            sctatd = (Int((sctastunde + 0.05) * 10) - 1)
                            sctatd = Max(sctatd, 0)
                            sctatd = Min(sctatd, 7)

                            ' fss, taken from rho_med, becomes the noise amplitude, and rho_ktd,
                            ' taken from ktd_med, the minute-to-minute correlation, raised by 10%
                            ' and kept within 0.4..0.98.
                            fss = rho_med(ktz, sctatd)
                            rho_ktd = ktd_med(ktz, sctatd)

                            ' saisonale Abweichung
                            abw_tz = 1.1
                            rho_ktd = abw_tz * rho_ktd
                            rho_ktd = Min(rho_ktd, 0.98)
                            rho_ktd = Max(rho_ktd, 0.4)

                            sdfak = 1.0
                            ' With sdfak at 1.0, this scaling leaves fss unchanged.
                            If sctastunde > 0.2 And sctastunde < 0.7 Then fss = fss * sdfak

                            ' fss stays within 0.002..0.5 and never exceeds the daily clearness.
                            fss = Min(fss, 0.5)
                            fss = Max(fss, 0.002)
                            fss = Min(fss, ktdy(dofy))

                            ' rsi and rzi are the upper and lower bounds on minute clearness,
                            ' taken from ktd_u clamped to 0.4..1 and from rho_u clamped to
                            ' 0.02..0.5.
                            rsi = ktd_u(ktz, sctatd)
                            rsi = Min(rsi, 1.0)
                            rsi = Max(rsi, 0.4)

                            rzi = rho_u(ktz, sctatd)
                            rzi = Min(rzi, 0.5)
                            rzi = Max(rzi, 0.02)

                            'Streuung um den Mittelwert
                            sdvatd = Sqrt(1 - rho_ktd ^ 2)

                            fx = 1 / sinhs
                            flag = 0
                            ' -899 makes the first Until test fail, so at least one 60-minute
                            ' series is drawn.
                            Ghhr = -899.0
                            ' A series is accepted within 5% or 1 of Gh; after MAXREP tries within
                            ' 10% or 2; after 10*MAXREP tries within 20%. The loop stops after
                            ' 20*MAXREP tries. And binds tighter than Or, so the 3.0 absolute test
                            ' ends the loop from the first try.
                            Do Until Abs(Ghhr / Gh(dofy, hi) - 1) < 0.05 Or Abs(Ghhr - Gh(dofy, hi)) < 1.0 _
                                Or flag > MAXREP And (Abs(Ghhr / Gh(dofy, hi) - 1) < 0.1 Or Abs(Ghhr - Gh(dofy, hi)) < 2.0) _
                                Or flag > MAXREP * 10 And Abs(Ghhr / Gh(dofy, hi) - 1) < 0.2 Or Abs(Ghhr - Gh(dofy, hi)) < 3.0 Or flag > MAXREP * 20

                                Ghhr = 0.0
                                For ii = 0 To 59
                                    Sonnenwinkel(hi + (ii / 60), False)
                                    If sinhs > 0 Then
                                        rp = Rnd()
                                        ' The uniform draw rp passes through a symmetric power
                                        ' transform that is zero at rp 0.5. sdvatd =
                                        ' Sqrt(1-rho_ktd^2) offsets the variance gain 1/(1-rho^2)
                                        ' of the recursion; rho 0.9 gives 0.436.
                                        but = fss * sdvatd * (rp ^ 0.135 - (1 - rp) ^ 0.135) / 0.1975
                                        ' Minute 0 continues from akt_ktd, the last deviation of
                                        ' the previous accepted hour of the same day.
                                        If ii > 0 Then
                                            Gh_mi(ii) = rho_ktd * Gh_mi(ii - 1) + but
                                        Else
                                            Gh_mi(ii) = rho_ktd * akt_ktd + but
                                        End If
                                        ' Trend yy is linear: midway between the previous and
                                        ' current clearness at minute 0, the current clearness at
                                        ' minute 30, heading toward the midpoint with the next
                                        ' hour by minute 59. Example: 0.4, 0.6 and 0.5 give 0.5,
                                        ' 0.6 and about 0.552.
                                        If ii >= 30 Then
                                            yy = (ii - 30) / 60 * (sdvamin - sctastunde) + sctastunde
                                        Else
                                            yy = (ii - 30) / 60 * (sctastunde - sdvagho) + sctastunde
                                        End If

                                        xx = Gh_mi(ii) + yy
                                        ' mit Satz von van der Wardens arbeiten
                                        If xx < rzi Then xx = rzi
                                        If xx > rsi Then xx = rsi

                                        ghmi(dofy, hi * 60 + ii) = xx * (beamhrs * sinhs * sunpart)

                                    Else
                                        ' Minutes with the sun down get zero global, diffuse and
                                        ' tilted values.
                                        ghmi(dofy, hi * 60 + ii) = 0
                                        dhmi(dofy, hi * 60 + ii) = 0
                                        gkmi(dofy, hi * 60 + ii) = 0
                                    End If
                                    Ghhr = Ghhr + ghmi(dofy, hi * 60 + ii)

                                Next ii
                                ' The mean counts all 60 minutes, with night minutes as zero.
                                Ghhr = Ghhr / 60
                                flag = flag + 1
                            Loop
                            ' After the loop ii is 60, so this keeps minute 59's deviation for the
                            ' start of the next hour.
                            akt_ktd = Gh_mi(ii - 1)
                            If Gh(dofy, hi) > 0.0 And Ghhr > 0.0 Then
                                ' If the mean still misses Gh by more than 2%, each daylight
                                ' minute is scaled by Gh/Ghhr and clamped again to the bounds in
                                ' irradiance units, so the mean can still differ slightly.
                                If Abs(((Ghhr - Gh(dofy, hi)) / Gh(dofy, hi))) > 0.02 Then
                                    akt_ghhr = 0.0
                                    For ii = 0 To 59
                                        Sonnenwinkel(hi + (ii / 60), False)
                                        If sinhs > 0 Then
                                            ghmi(dofy, hi * 60 + ii) = ghmi(dofy, hi * 60 + ii) * (Gh(dofy, hi) / Ghhr)
                                            If ghmi(dofy, hi * 60 + ii) < beamhrs * sinhs * sunpart * rzi Then _
                                                ghmi(dofy, hi * 60 + ii) = beamhrs * sinhs * sunpart * rzi
                                            If ghmi(dofy, hi * 60 + ii) > beamhrs * sinhs * sunpart * rsi Then _
                                                ghmi(dofy, hi * 60 + ii) = beamhrs * sinhs * sunpart * rsi
                                            akt_ghhr = akt_ghhr + ghmi(dofy, hi * 60 + ii)
                                            ghmonth(mon) = ghmonth(mon) + ghmi(dofy, hi * 60 + ii)
                                        Else
                                            ghmi(dofy, hi * 60 + ii) = 0
                                        End If
                                    Next ii
                                    akt_ghhr = akt_ghhr / 60
                                Else
                                    For ii = 0 To 59
                                        ghmonth(mon) = ghmonth(mon) + ghmi(dofy, hi * 60 + ii)
                                    Next ii
                                End If
                            End If
                        End If
                    Next hi
                Next dofm

                ' Monthly mean over every minute of the month, night included; slot 12 becomes the
                ' plain mean of the 12 monthly means, not weighted by days.
                ghmonth(mon) = ghmonth(mon) / (dpm * 24 * 60)
                ghmonth(12) = ghmonth(12) + ghmonth(mon)

            Next mon
            ghmonth(12) = ghmonth(12) / 12.0
        Catch ex As Exception
            ' Any failure in the routine, in the file or in the computation, surfaces only as
            ' message "4", and the inner exception's text is dropped.
            Throw New Exception("4")
        End Try
    End Sub

End Module
