' Splits stored minute and hourly irradiance into diffuse, beam, tilted-plane and cloud-cover
' values and builds monthly and annual means from them. It also picks the nearest record in a
' station data file and turns the current hour's global radiation into PAR. Every procedure reads
' and writes module-level arrays indexed by day of year (dofy) and hour or minute, and takes sun
' position from shared fields such as sinhs. So par_model relies on dofy, hi and sinhs being set
' by its caller, and diffuse_dirint sets them itself through SetDay and Sonnenwinkel.
Imports System.Math
Partial Module mngen

    ''' <summary>
    ''' Splits each minute's global value in ghmi into beam (from DirInt_min) and diffuse in dhmi,
    ''' bounds the beam using the hour's Gcs and gdif, then derives a 0–8 cloud value in bemi and
    ''' fills gkmi/dkmi. Minutes with the sun at or below the horizon are not written.
    ''' </summary>
    Public Sub diffuse_dirint()
        Dim DIRINT_res As Single, DiffAdjust As Single
        Dim Gmi(), Zsi() As Single
        Dim I0h As Single
        Dim albedo_m As Single = -999
        Dim min As Short
        ' Index 0, 1 and 2 hold the previous, current and next minute, and all three get the same
        ' zenith.
        ReDim Gmi(2)
        ReDim Zsi(2)
        ' Index 12 of each monthly array holds the annual figure, so it is cleared once before the
        ' month loop adds into it.
        DhMonth(12) = 0
        BmMonth(12) = 0
        gkmonth(12) = 0
        DkMonth(12) = 0
        'diffuse radiation and cloud cover are calculated for every minute of every day
        Try
            For mm As Short = 0 To 11
                DhMonth(mm) = 0
                BmMonth(mm) = 0
                gkmonth(mm) = 0
                DkMonth(mm) = 0
                dpm = DaysPerMonth(mm)
                For dofm = 0 To dpm - 1
                    dofy = dofm + tnr(mm + 1, sy(mm + 1))
                    SetDay(dofy)
                    I0h = I0(dofy)
                    For hi = 0 To 23
                        For min = 0 To 59
                            ' The time is passed as a fractional hour: hour 10, minute 30 gives
                            ' 10.5.
                            Sonnenwinkel(hi + min / 60, False)
                            If sinhs > 0 Then
                                Gmi(0) = ghmi(dofy, hi * 60 + min - 1)
                                Gmi(1) = ghmi(dofy, hi * 60 + min)
                                Gmi(2) = ghmi(dofy, hi * 60 + min + 1)
                                ' sinhs is the sine of the sun height, which equals the cosine of
                                ' the zenith, so Acos gives the zenith in radians.
                                Zs = CSng(Acos(sinhs))
                                Zsi(0) = Zs
                                Zsi(1) = Zs
                                Zsi(2) = Zs
                                If ghmi(dofy, hi * 60 + min) > 0 Then
                                    DIRINT_res = DirInt_min(Gmi(0), Gmi(1), Gmi(2), Zsi(0), Zsi(1), Zsi(2), albedo_m, I0h)
                                    ' DIRINT_res is normal-incidence beam, so multiplying by sinhs
                                    ' projects it onto the horizontal before subtracting it from
                                    ' global.
                                    dhmi(dofy, hi * 60 + min) = CShort(Gmi(1) - DIRINT_res * sinhs)
                                    If DIRINT_res > 0 Then
                                        ' Upper bound on normal beam: 1.3 times the hour's Gcs
                                        ' minus gdif, rescaled to normal incidence by dividing by
                                        ' sinhs.
                                        DiffAdjust = CSng(1.3 * (Gcs(dofy, hi) - gdif(dofy, hi)) / sinhs)
                                        ' If the bound would push minute diffuse below 30 % of the
                                        ' hour's gdif, the bound is lowered so diffuse lands
                                        ' exactly on that floor, or to zero when global is below
                                        ' it. Example: G=400, gdif=200, sinhs=0.5 gives floor 60
                                        ' and bound (400−60)/0.5=680.
                                        If (ghmi(dofy, hi * 60 + min) - DiffAdjust * sinhs) < (gdif(dofy, hi) * 0.3) Then
                                            If gdif(dofy, hi) * 0.3 < ghmi(dofy, hi * 60 + min) Then
                                                DiffAdjust = CSng((ghmi(dofy, hi * 60 + min) - gdif(dofy, hi) * 0.3) / sinhs)
                                            Else
                                                DiffAdjust = 0
                                            End If
                                        End If
                                        ' Only a smaller bound changes the beam, and diffuse is
                                        ' then recomputed from the clamped value.
                                        If DIRINT_res > DiffAdjust Then
                                            DIRINT_res = DiffAdjust
                                            dhmi(dofy, hi * 60 + min) = CShort(ghmi(dofy, hi * 60 + min) - DIRINT_res * sinhs)
                                        End If
                                    End If
                                    Dim dmt As Single
                                    ' Example: dh/G=0.5 and gdif/Gcs=0.2 give 0.5/0.8=0.625, times
                                    ' 1.15 is 0.719, so 8·√(0.281/0.825)=4.67 rounds to 5.
                                    dmt = CSng((1 - (dhmi(dofy, hi * 60 + min) / ghmi(dofy, hi * 60 + min))) / (1 - (gdif(dofy, hi) / Gcs(dofy, hi))))
                                    dmt = dmt * 1.15
                                    If dmt < 1 Then
                                        bemi(dofy, hi * 60 + min) = CShort(Round(8 * Sqrt((1 - dmt) / 0.825), 0))
                                    Else
                                        bemi(dofy, hi * 60 + min) = 0
                                    End If
                                    If bemi(dofy, hi * 60 + min) > 8 Then bemi(dofy, hi * 60 + min) = 8
                                    If bemi(dofy, hi * 60 + min) < 0 Then bemi(dofy, hi * 60 + min) = 0
                                    If FlNeigDeg > 0.0F Then
                                        'Defining the azimuth of the sun
                                        Dim AC2 As Single
                                        ' AC2 is clamped because rounding can push it outside the
                                        ' domain of Acos. When Cos(hs) is not positive, AC2=−1
                                        ' gives an angle of π, and the sign of ws decides the
                                        ' side.
                                        If Cos(hs) > 0 Then
                                            AC2 = CSng((sinPhicosDec * Cos(ws) - CosPhiSinDec) / Cos(hs))
                                        Else
                                            AC2 = -1
                                        End If
                                        If (AC2 > 1) Then AC2 = 1
                                        If (AC2 < -1) Then AC2 = -1
                                        Azs = CSng(Sign(ws) * Acos(AC2))
                                        'Calculate radiation on the tilted plane if FlNeigDeg >0
                                        tilt_minute(ghmi(dofy, hi * 60 + min), dhmi(dofy, hi * 60 + min), DIRINT_res, False, rhody(dofy))
                                        gkmi(dofy, hi * 60 + min) = gkmin
                                        dkmi(dofy, hi * 60 + min) = dkmin
                                    Else
                                        gkmi(dofy, hi * 60 + min) = ghmi(dofy, hi * 60 + min)
                                        dkmi(dofy, hi * 60 + min) = dhmi(dofy, hi * 60 + min)
                                    End If 'If FlNeigDeg > 0 
                                Else ' no global radiation on the horizontal plane 
                                    ' Sun up but no global: all outputs are zero, so the sums
                                    ' below add nothing for this minute.
                                    dhmi(dofy, hi * 60 + min) = 0
                                    DIRINT_res = 0
                                    gkmi(dofy, hi * 60 + min) = 0
                                    dkmi(dofy, hi * 60 + min) = 0
                                End If 'If ghmi(dofy, hi * 60 + min) > 0
                                DhMonth(mm) += dhmi(dofy, hi * 60 + min)
                                BmMonth(mm) += DIRINT_res
                                gkmonth(mm) += gkmi(dofy, hi * 60 + min)
                                DkMonth(mm) += dkmi(dofy, hi * 60 + min)
                            End If 'If sinhs >0
                        Next
                    Next
                Next
                DhMonth(mm) = DhMonth(mm) / (dpm * 24 * 60)
                gkmonth(mm) = gkmonth(mm) / (dpm * 24 * 60)
                DkMonth(mm) = DkMonth(mm) / (dpm * 24 * 60)
                BmMonth(mm) = BmMonth(mm) / (dpm * 24 * 60)
                ' anual values of global, direct and diffuse on horizonal and tilt surface
                gkmonth(12) = gkmonth(12) + gkmonth(mm)
                DkMonth(12) = DkMonth(12) + DkMonth(mm)
                DhMonth(12) = DhMonth(12) + DhMonth(mm)
                BmMonth(12) = BmMonth(12) + BmMonth(mm)
            Next mm
            DhMonth(12) = DhMonth(12) / 12
            gkmonth(12) = gkmonth(12) / 12
            DkMonth(12) = DkMonth(12) / 12
            BmMonth(12) = BmMonth(12) / 12
        Catch ex As Exception
            ' Only the message text is carried into the new exception; the original type and stack
            ' trace are not.
            Dim msg As String = ex.Message
            Throw New Exception(msg)
        End Try
    End Sub

    ''' <summary>
    ''' Finds the record in distr_0009.rdm with the smallest weighted distance to the site. It then
    ''' copies that record's twelve monthly five-value groups into dpmm..dpmmx.
    ''' </summary>
    Public Sub td_minmax()
        Dim dm As Single, sum_dist As Single, dsum_dist As Single
        Dim minpos As Short, ifil As Short = CShort(FreeFile())
        Dim i_lon As Single, i_lat As Single, i_alt As Single
        Dim dflat As Short
        ' 320 Singles are 1280 bytes, which matches the record length given to FileOpen, so each
        ' FileGet reads one whole record.
        Dim dat(319) As Single
        Dim sin_i_lat As Single
        Dim sin_i_lon As Single, delta_rho As Single
        Dim sin_latrad As Single, cos_latrad As Single, cos_i_lat As Single
        Dim cos_i_lon As Single
        Dim sin_lonrad As Single, cos_lonrad As Single
        Dim Ds As Single
        Dim datei As String
        Try
            FileOpen(ifil, datadir & "distr_0009.rdm", OpenMode.Random, OpenAccess.Read, OpenShare.Default, 1280)
            dflat = 0
            dm = 20000
            minpos = 0
            dsum_dist = 10000
            ' Reading stops at end of file, or as soon as the last scored record has a distance of
            ' 5 or less. Starting dsum_dist at 10000 lets the first pass run.
            Do While Not EOF(ifil) And dsum_dist > 5
                dflat = CShort(dflat + 1)
                FileGet(ifil, dat, dflat, False)
                i_lon = CSng(DGTORD * dat(1))
                i_lat = CSng(DGTORD * dat(2))
                i_alt = dat(3)
                ' Only records within 20 degrees of the site in both longitude and latitude are
                ' scored.
                If (Abs(i_lon - lonrad) * RDTODG < 20) And (Abs(i_lat - latrad) * RDTODG < 20) Then
                    sin_i_lat = CSng(Sin(i_lon))
                    cos_i_lat = CSng(Cos(i_lon))
                    sin_latrad = CSng(Sin(lonrad))
                    cos_latrad = CSng(Cos(lonrad))
                    sin_i_lon = CSng(Sin(i_lat))
                    cos_i_lon = CSng(Cos(i_lat))
                    sin_lonrad = CSng(Sin(latrad))
                    cos_lonrad = CSng(Cos(latrad))
                    ' Chord length between the two points on a unit sphere, using
                    ' x=cos(lat)·sin(lon), y=cos(lat)·cos(lon), z=sin(lat). The variable names do
                    ' not match the angle each one holds, so go by the assigned expression.
                    Ds = CSng(Sqrt((cos_i_lon * sin_i_lat - cos_lonrad * sin_latrad) ^ 2 + (cos_i_lon * cos_i_lat - cos_lonrad * cos_latrad) ^ 2 + (sin_i_lon - sin_lonrad) ^ 2))
                    ' Turns the chord into the central angle in radians.
                    sum_dist = CSng(2 * Asin(Ds / 2))
                    If sum_dist < 0 Then sum_dist = -sum_dist
                    If sum_dist > (PI / 2) Then sum_dist = CSng(sum_dist - (PI / 2))
                    ' The weight grows with the latitude difference in degrees and with the mean
                    ' sine of the two latitudes. Example: latitudes 45° and 46° give
                    ' 1+0.3·1·1.713=1.514.
                    delta_rho = CSng(1 + (0.3 * Abs(latrad - i_lat) * RDTODG * (1 + ((sin_i_lon + sin_lonrad) / 2))))
                    ' Distance along a radius of 6378, combined with 0.1 times the altitude
                    ' difference. In the example, 1° of latitude gives 111.3·1.514≈168.5.
                    dsum_dist = CSng(delta_rho * Sqrt((sum_dist * 6378) ^ 2 + (0.1 * (i_alt - altitude)) ^ 2))
                    ' The record whose id is 716120 is never selected, even when it is nearest.
                    If dsum_dist < dm And Not (CLng(dat(0)) = 716120) Then
                        dm = dsum_dist
                        minpos = dflat
                    End If
                End If
            Loop
            ' Reads the winning record back into dat; if no record was ever selected, minpos is
            ' still 0.
            FileGet(ifil, dat, minpos, False)
            FileClose(ifil)
        Catch ex As Exception
            Dim msg As String = ex.Message
            FileClose(ifil)
            Throw New Exception(msg)
        End Try
        datei = CStr(CLng(dat(0)))
        Dim ml As Short
        For ml = 0 To 11
            ' dtti is module-level and is recomputed for each month. dpmm(ml)
            ' always ends equal to tdi(ml), and the other four values are shifted by the same
            ' dtti.
            dpmm(ml) = dat(25 + ml * 26)
            dtti = dpmm(ml) - tdi(ml)
            dpmm(ml) = dpmm(ml) - dtti
            dpmi(ml) = dat(26 + ml * 26) - dtti
            dpmx(ml) = dat(27 + ml * 26) - dtti
            dpmmi(ml) = dat(28 + ml * 26) - dtti
            dpmmx(ml) = dat(29 + ml * 26) - dtti
        Next

    End Sub

    ''' <summary>
    ''' Converts the current hour's global radiation into ghpar using the clearness index and sun
    ''' height. It uses the tilted value Gkh when SHF is set or the plane is tilted, and Gh
    ''' otherwise.
    ''' </summary>
    Public Sub par_model()
        Dim kt As Single
        Dim PAR_perW As Single = 0.13

        If sinhs > 0.001 Then
            ' Example: kt=0.5 and sinhs=0.5 give a factor of (1.832+0.132+0.050)/4.6=0.438, so 500
            ' becomes about 219.
            kt = CSng(Gh(dofy, hi) / (I0(dofy) * sinhs))
            If kt > 1 Then kt = 1
            If SHF Or FlNeigDeg > 0.0F Then
                ' kt must be positive because Log is undefined at zero. Otherwise −999 marks a
                ' missing value, unless Gh is exactly 0.
                If Gkh(dofy, hi) > 0.0F And kt > 0 Then
                    ghpar(dofy, hi) = CSng(Gkh(dofy, hi) * (1.832 - 0.191 * Log(kt) + 0.099 * sinhs) / 4.6)
                ElseIf Gh(dofy, hi) = 0 Then
                    ghpar(dofy, hi) = 0.0F
                Else
                    ghpar(dofy, hi) = -999
                End If
                ' Leaving here keeps the horizontal branch below from overwriting the tilted
                ' result.
                Exit Sub
            End If
            If Gh(dofy, hi) > 0.0F And kt > 0 Then
                ghpar(dofy, hi) = CSng(Gh(dofy, hi) * (1.832 - 0.191 * Log(kt) + 0.099 * sinhs) / 4.6)
            ElseIf Gh(dofy, hi) = 0 Then
                ghpar(dofy, hi) = 0.0F
            Else
                ghpar(dofy, hi) = -999
            End If
        Else
            ' With the sine of the sun height at or below 0.001, PAR is set to zero.
            ghpar(dofy, hi) = 0.0F
        End If
    End Sub

    'calculates the monthly means of global, diffuse and direct radiation on the horizontal plane and of the direct beam radiation
    'Output ghmonth(), DhMonth(), BmMonth() and bkmonth()
    Public Sub calc_diffuse_monmean()
        SetAlbedoN()
        ghmonth(12) = 0
        DhMonth(12) = 0
        BmMonth(12) = 0
        gkmonth(12) = 0
        DkMonth(12) = 0
        BmhMonth(12) = 0
        For mm As Short = 0 To 11
            ghmonth(mm) = 0
            DhMonth(mm) = 0
            BmMonth(mm) = 0
            gkmonth(mm) = 0
            DkMonth(mm) = 0

            dpm = DaysPerMonth(mm)
            For dofm = 0 To dpm - 1
                dofy = dofm + tnr(mm + 1, sy(mm + 1))
                For hi = 0 To 23
                    ghmonth(mm) = ghmonth(mm) + Gh(dofy, hi)
                    DhMonth(mm) = DhMonth(mm) + dh(dofy, hi)
                    BmMonth(mm) = BmMonth(mm) + Bm(dofy, hi)
                    ' Horizontal beam for the hour, kept in bkz as global minus diffuse.
                    bkz(dofy, hi) = Gh(dofy, hi) - dh(dofy, hi)
                    bkmonth(mm) = bkmonth(mm) + bkz(dofy, hi)
                Next
            Next
            ' The annual sums are taken before the monthly division, so dividing by 8760 at the
            ' end gives an hour-weighted mean. January, for example, divides by 31·24=744.
            ghmonth(12) = ghmonth(12) + ghmonth(mm)
            DhMonth(12) = DhMonth(12) + DhMonth(mm)
            BmMonth(12) = BmMonth(12) + BmMonth(mm)
            bkmonth(12) = bkmonth(12) + bkmonth(mm)
            ghmonth(mm) = ghmonth(mm) / (dpm * 24)
            DhMonth(mm) = DhMonth(mm) / (dpm * 24)
            BmMonth(mm) = BmMonth(mm) / (dpm * 24)
            bkmonth(mm) = bkmonth(mm) / (dpm * 24)
        Next
        ghmonth(12) = ghmonth(12) / 8760
        DhMonth(12) = DhMonth(12) / 8760
        BmMonth(12) = BmMonth(12) / 8760
        bkmonth(12) = bkmonth(12) / 8760
    End Sub
End Module
