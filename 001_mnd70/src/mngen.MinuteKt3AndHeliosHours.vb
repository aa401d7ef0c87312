' Turns hourly Gh values into 60 random minute values per hour, and copies hourly results for five
' plane orientations into shared arrays. ktmin_gen3 first loads four 8x8 coefficient tables. Then,
' for every day and every hour with sun, it builds a two-part beta mixture over the ratio Gh/Gcs
' and takes 60 quantiles from it. It puts these in an order driven by an autocorrelated random
' series and scales them so their mean tracks Gh, writing ghmi and monthly means in ghmonth.
' HeliosHourData calls SetPlane and HeliosTiltHour for each plane and stores the output in GkHel.
' Both routines read and set module-level state such as dofy, hi and sinhs, so the order of calls
' inside them matters.
Imports System.Math

Partial Module mngen

    ' ktmin_gen3 is for use with the regression equations to determine ktdd from ktdy for each month
    Public Sub ktmin_gen3()
        ' Generates ghmi minute by minute for the whole year. Only table dd is used after loading,
        ' as the per-hour upper cap ktd_alf.
        Dim aged, agedmax, kD_gr, begd, begdmax, fkond, fkondmax, bc1, dx0 As Single
        Dim a(8, 8), b(8, 8), c(8, 8), dd(8, 8) As Single
        Dim filenr As Short
        Dim taud, z1, gmsum, Gkom, Rz, Auft As Single
        Dim ii, im, ib, ih1, bg1, kt2, mon, mi As Short
        Dim TdGrid(299), FVt(299) As Single
        Dim i, deld, kti, tdhs, kt1, tdbin, mitte, gradmax, ktd_alf, Gdd, gradmin, bs As Single
        Dim TdH(59), Fid(59), Sange2(59), rnd1(59), Fi(59), Sange(59) As Single
        Dim stetad As Single
        Dim is_1 As Long
        Dim SaInd(59), SaInd1(59) As Short
        Dim rho, P, densfg, density, densmax, fvnorm, RT6, epsmaxd, eps0d As Single
        Dim sbeta, ktsave, ktdd, ktm0, b1, z5, mue, Ru, f1, fmind, fmaxd, eps1, x2, Aufz, epsd As Single
        Dim Fi0, Arnd As Single

        filenr = FreeFile()
        Try
            ' The file holds 32 rows of 8 values. Rows 0-7 fill a, rows 8-15 fill b, rows 16-23
            ' fill c and rows 24-31 fill dd, with the second index being the row within each
            ' block. If reading fails, the file is closed and the routine ends with message "4".
            FileOpen(filenr, datadir & "acsd_all4_mes_c.txt", OpenMode.Input, OpenAccess.Read)
            For im = 0 To 31
                If im >= 0 And im <= 7 Then
                    For ib = 0 To 7
                        Input(filenr, a(ib, im))
                    Next
                End If
                If im >= 8 And im <= 15 Then
                    For ib = 0 To 7
                        Input(filenr, b(ib, im - 8))
                    Next
                End If
                If im >= 16 And im <= 23 Then
                    For ib = 0 To 7
                        Input(filenr, c(ib, im - 16))
                    Next
                End If
                If im >= 24 And im <= 31 Then
                    For ib = 0 To 7
                        Input(filenr, dd(ib, im - 24))
                    Next
                End If
            Next
            FileClose(filenr)
        Catch
            FileClose(filenr)
            Throw New Exception("4")
        End Try

        Try
            Call SetAlbedoN()
            Gkom = 0 : Auft = 0.0F
            ' Index 12 of each monthly array holds the yearly figure. It is cleared once here,
            ' while indexes 0-11 are cleared inside the month loop.
            gkmonth(12) = 0.0F : ghmonth(12) = 0.0F : DhMonth(12) = 0.0F : BmMonth(12) = 0.0F
            Gdd = 0.0F
            For mon = 0 To 11
                gkmonth(mon) = 0.0F : ghmonth(mon) = 0.0F : DhMonth(mon) = 0.0F : BmMonth(mon) = 0.0F
                dpm = DaysPerMonth(mon)
                For dofm = 0 To dpm - 1
                    dofy = dofm + tnr(mon + 1, sy(mon + 1))
                    Call SetDay(dofy)
                    Rz = I0(dofy)
                    ' Fi0 carries the last value of the autocorrelated series from one hour to the
                    ' next, and it restarts at 0 each day.
                    Fi0 = 0.0F
                    For hi = 0 To 23
                        Call Sonnenwinkel(hi, True)
                        Taup = td(dofy, hi)
                        is_1 = 0
                        If Gh(dofy, hi) > 0.0F And hs > 0.0F Then
                            deld = (Gh(dofy, hi) / (Rz * sinhs * sunpart))
                            bg1 = Int((ktdy(dofy) + 0.05) * 10) - 1
                            bg1 = Max(bg1, 0) : bg1 = Min(bg1, 7)
                            kt2 = Int((deld + 0.05) * 10) - 1 : kt2 = Max(kt2, 0) : kt2 = Min(kt2, 7)
                            ktd_alf = dd(bg1, kt2)
                            ktd_alf = Min(ktd_alf, 1.0F)
                            ktd_alf = Max(ktd_alf, 0.4)
                            bs = 0.01F
                            ii = hi - 1
                            ' Neighbour ratios are computed only for hours 0..23; others count as 0.
                            If ii >= 0 And ii <= 23 Then
                                If Gcs(dofy, ii) <> 0.0F Then kt1 = Gh(dofy, ii) / (Gcs(dofy, ii) * 1.0F) Else kt1 = 0.0F
                            Else
                                kt1 = 0.0F
                            End If
                            ii = hi + 1
                            If ii >= 0 And ii <= 23 Then
                                If Gcs(dofy, ii) > 0.0F Then tdbin = Gh(dofy, ii) / (Gcs(dofy, ii) * 1.0F) Else tdbin = 0.0F
                            Else
                                tdbin = 0.0F
                            End If
                            ii = hi
                            If ii >= 0 And ii <= 23 Then
                                If Gcs(dofy, ii) > 0.0F Then tdhs = Gh(dofy, ii) / (Gcs(dofy, ii) * 1.0F) Else tdhs = 0.0F
                            Else
                                tdhs = 0.0F
                            End If
                            If tdbin = 0.0F Then tdbin = tdhs
                            If kt1 = 0.0F Then kt1 = tdhs
                            ' Spread of this hour's Gh/Gcs ratio against its neighbours. With
                            ' tdhs=0.6, kt1=0.5 and tdbin=0.7, it is sqrt((0.01+0.01)/2) = 0.1.
                            sbeta = Sqrt(((tdhs - kt1) ^ 2 + (tdhs - tdbin) ^ 2) / 2)
                            ' With tdhs=0.6 and sbeta=0.1, b1 ≈ 0.125 + 0.030 = 0.155, which gives
                            ' taud ≈ 0.88 + 42*0.024 ≈ 1.90.
                            b1 = (0.87 * tdhs ^ 2 * (1 - tdhs) + 0.39 * tdhs ^ 0.5 * sbeta)
                            If b1 < 0.001 Then b1 = 0.001
                            taud = 0.88 + 42 * b1 ^ 2
                            kD_gr = gamma_k(1.0F + 1.0F / taud) : Ru = Rnd() : mue = 0.0F : P = 0.0F
                            ' Inverse-transform draw from the Weibull CDF
                            ' 1-exp(-(kD_gr*mue)^taud), stepping mue by 0.01 until the CDF reaches
                            ' the uniform Ru. Because mue is raised after each test, it ends one
                            ' step past the crossing.
                            While P < Ru
                                P = 1.0F - Exp(-(kD_gr * mue) ^ taud)
                                mue = mue + 0.01
                            End While
                            ktdd = mue * b1 : bc1 = (0.6 - 1.3 * ktdd) * (tdhs - 0.2) : ktm0 = ktdd * (1 + 0.7155 * bc1) : ktm0 = ktm0 * 1.0F : ktdd = ktm0
                            epsmaxd = 0.014F : eps0d = 0.006F
                            ' gradmin and gradmax bound the support of the mixture built below. A
                            ' gradmin under 0.03 is lifted to 0.03, or set to 0 when gradmax is
                            ' 0.05 or less.
                            gradmin = (tdhs - 0.03) * Exp(-11 * ktdd ^ 1.4) - 0.09
                            gradmax = (tdhs - 1.5) * Exp(-9 * ktdd ^ 1.3) + 1.5
                            If gradmin < 0.03 Then
                                If gradmax > 0.05 Then gradmin = 0.03F Else gradmin = 0.0F
                            End If
                            ' eps1 is tdhs rescaled onto [gradmin, gradmax]. fmind and fmaxd are
                            ' the means of the low and high beta parts.
                            f1 = ktdd / (gradmax - gradmin) : eps1 = (tdhs - gradmin) / (gradmax - gradmin)
                            fmind = eps1 * (0.01 + 0.98 * Exp(-60 * f1 ^ 3.3))
                            fmaxd = (eps1 - 1.0F) * (0.01 + 0.98 * Exp(-11 * f1 ^ 2)) + 1
                            ' Weight chosen so that epsd*fmind + (1-epsd)*fmaxd equals eps1. The
                            ' mixture mean therefore stays at the hour's scaled ratio.
                            epsd = (fmaxd - eps1) / (fmaxd - fmind)
                            ' Method-of-moments beta shapes: a = m²(1-m)/v - m and b =
                            ' (m(1-m)-v)(1-m)/v. Here the variance v is 0.014 for the low part and
                            ' 0.006 for the high part, and every shape is floored at 0.03.
                            aged = fmind ^ 2 * (1 - fmind) / epsmaxd - fmind : aged = Max(aged, 0.03)
                            agedmax = fmaxd ^ 2 * (1 - fmaxd) / eps0d - fmaxd : agedmax = Max(agedmax, 0.03)
                            begd = (fmind * (1 - fmind) - epsmaxd) * (1 - fmind) / epsmaxd : begd = Max(begd, 0.03)
                            begdmax = (fmaxd * (1 - fmaxd) - eps0d) * (1 - fmaxd) / eps0d : begdmax = Max(begdmax, 0.03)
                            fkond = gamma_k(aged + begd) / (gamma_k(aged) * gamma_k(begd)) : fkond = Min(fkond, 10.0)
                            fkondmax = gamma_k(agedmax + begdmax) / (gamma_k(agedmax) * gamma_k(begdmax)) : fkondmax = Min(fkondmax, 10.0)
                            dx0 = 0.0033333334F : Aufz = 0.0F
                            ' Builds a 300-point grid from 0.0025 to about 1.4975 and accumulates
                            ' the mixture density into FVt. Each step width is the change in x2
                            ' since the last positive x2 (Aufz), so points outside [gradmin,
                            ' gradmax] add nothing.
                            For ih1 = 0 To 299
                                FVt(ih1) = 0.0F
                                TdGrid(ih1) = (0.0016666666666666668 + ih1 * dx0) * 1.5
                                x2 = (TdGrid(ih1) - gradmin) / (gradmax - gradmin)
                                If x2 < 0.0F Or x2 > 1.0F Then
                                    density = 0.0F : densmax = 0.0F : densfg = 0.0F
                                Else
                                    density = epsd * fkond * x2 ^ (aged - 1) * (1 - x2) ^ (begd - 1)
                                    densmax = (1 - epsd) * fkondmax * x2 ^ (agedmax - 1) * (1 - x2) ^ (begdmax - 1)
                                    densfg = density + densmax
                                End If
                                If ih1 > 0 Then FVt(ih1) = FVt(ih1) + (FVt(ih1 - 1) + densfg * (x2 - Aufz)) Else FVt(ih1) = FVt(ih1) + densfg * (x2 - Aufz)
                                If x2 > 0.0F Then Aufz = x2
                            Next
                            ' Scales the cumulative sum so FVt(299) becomes 1. If the total is
                            ' zero, FVt stays all zeros.
                            If FVt(299) > 0.0F Then
                                fvnorm = 1.0F / FVt(299)
                                For ih1 = 0 To 299
                                    FVt(ih1) = FVt(ih1) * fvnorm
                                Next
                            End If
                            ' Takes 60 quantiles at the probabilities (k+0.5)/60 by a forward scan
                            ' capped at index 298. For k=0 the target is 0.00833. After each hit
                            ' the scan backs up 3 cells, because the next target is higher.
                            ib = 0
                            For ih1 = 0 To 59
                                i = 0.008333333333333333 + ih1 / 60
                                While FVt(ib) < i And ib < 298
                                    ib = ib + 1
                                End While
                                rnd1(ih1) = TdGrid(ib)
                                If ib < 3 Then ib = 0 Else ib = ib - 3
                            Next
                            ktsave = ktm0
                            rho = 0.9713F
                            stetad = 1.0F / sinhs
                            For mi = 0 To 59
                                ' RT6 is the well-known Tukey-lambda approximation of a standard
                                ' normal draw. It drives an AR(1) series with coefficient 0.9713
                                ' over the 60 minutes.
                                Arnd = Rnd() : RT6 = ((Arnd ^ 0.135 - (1.0F - Arnd) ^ 0.135) / 0.1975)
                                If mi > 0 Then Fi(mi) = rho * Fi(mi - 1) + RT6 Else Fi(mi) = rho * Fi0 + RT6
                                SaInd(mi) = mi
                            Next
                            ' mi is 60 after the loop, so this saves Fi(59) for the next hour.
                            Fi0 = Fi(mi - 1)
                            Array.Copy(Fi, Sange, 60)
                            ' Sorting a copy with SaInd as the item array leaves SaInd(k) equal to
                            ' the minute whose Fi has rank k.
                            Array.Sort(Sange, SaInd)
                            For mi = 0 To 59
                                kti = rnd1(SaInd(mi))
                                ' mitte ramps linearly within the hour. It starts at tdhs -
                                ' (tdhs-kt1)/2 at minute 0, reaches tdhs at minute 30, and ends
                                ' near tdhs + (29/60)(tdbin-tdhs) at minute 59. Its sum with a
                                ' quantile picked by noise rank gives the sort key Fid.
                                If mi >= 30 Then mitte = (mi - 30) / 60 * (tdbin - tdhs) + tdhs Else mitte = (mi - 30) / 60 * (tdhs - kt1) + tdhs
                                Fid(mi) = mitte + kti
                                SaInd1(mi) = mi
                            Next
                            ' After this sort, minute mi gets the quantile at the index of the
                            ' mi-th smallest Fid. The hour keeps the same 60 values and only their
                            ' order changes.
                            Array.Copy(Fid, Sange2, 60) : Array.Sort(Sange2, SaInd1)
                            Gkom = 0.0F
                            Call Sonnenwinkel(hi, True)
                            ' z5 is sinhs for the whole hour, taken before the per-minute calls.
                            ' It scales Gcs by sinhs/z5 for each minute.
                            z5 = sinhs
                            For mi = 0 To 59
                                Call Sonnenwinkel(hi + mi / 60, False)
                                TdH(mi) = rnd1(SaInd1(mi))
                                If TdH(mi) > gradmax Then TdH(mi) = gradmax
                                If mi = 0 Then
                                    If Abs(TdH(0) - Gdd) > 0.05 And kt1 > 0.85 And tdhs > 0.85 Then TdH(0) = TdH(0)
                                End If
                                If sinhs > 0.0F And z5 > 0.0F Then
                                    z1 = Gcs(dofy, hi) * (sinhs / z5) * sunpart * 1.0F : ghmi(dofy, hi * 60 + mi) = TdH(mi) * z1
                                Else
                                    If sinhs > 0.0F Then
                                        z1 = Gcs(dofy, hi) * sunpart * 1.0F : ghmi(dofy, hi * 60 + mi) = TdH(mi) * z1
                                    Else
                                        ghmi(dofy, hi * 60 + mi) = 0
                                        dhmi(dofy, hi * 60 + mi) = 0
                                        gkmi(dofy, hi * 60 + mi) = 0
                                    End If
                                End If
                                ' No minute may exceed Rz*sinhs*sunpart.
                                If ghmi(dofy, hi * 60 + mi) > (Rz * sinhs * sunpart) Then ghmi(dofy, hi * 60 + mi) = (Rz * sinhs * sunpart)
                                Gkom = Gkom + ghmi(dofy, hi * 60 + mi)
                            Next
                            Gkom = Gkom / 60.0F
                            Gdd = TdH(59)
                        Else
                            For mi = 0 To 59
                                ghmi(dofy, hi * 60 + mi) = 0
                                dhmi(dofy, hi * 60 + mi) = 0
                                gkmi(dofy, hi * 60 + mi) = 0
                            Next
                        End If
                        ' If the minute mean misses Gh by more than 2% (for example Gh=400 and
                        ' Gkom=420 gives 5%), every sunlit minute is scaled by Gh/Gkom. Each is
                        ' then clamped between bs and ktd_alf times Rz*sinhs*sunpart, so the mean
                        ' can still differ from Gh afterwards.
                        If Gh(dofy, hi) > 0.0F And Gkom > 0.0F Then
                            If Abs((Gkom - Gh(dofy, hi)) / Gh(dofy, hi)) > 0.02 Then
                                gmsum = 0.0F
                                For mi = 0 To 59
                                    Call Sonnenwinkel(hi + mi / 60, False)
                                    If sinhs > 0.0F Then
                                        ghmi(dofy, hi * 60 + mi) = ghmi(dofy, hi * 60 + mi) * (Gh(dofy, hi) / Gkom)
                                        If ghmi(dofy, hi * 60 + mi) < (Rz * sinhs * sunpart * bs) Then ghmi(dofy, hi * 60 + mi) = (Rz * sinhs * sunpart * bs)
                                        If ghmi(dofy, hi * 60 + mi) > (Rz * sinhs * sunpart * ktd_alf) Then ghmi(dofy, hi * 60 + mi) = (Rz * sinhs * sunpart * ktd_alf)
                                        gmsum = gmsum + ghmi(dofy, hi * 60 + mi)
                                        ghmonth(mon) = ghmonth(mon) + ghmi(dofy, hi * 60 + mi)
                                    Else
                                        ghmi(dofy, hi * 60 + mi) = 0
                                    End If
                                Next
                                gmsum = gmsum / 60.0F
                            Else
                                For mi = 0 To 59
                                    ghmonth(mon) = ghmonth(mon) + ghmi(dofy, hi * 60 + mi)
                                Next
                            End If
                        End If
                    Next
                Next
                ' Divides by every minute of the month, night included. For a 30-day month that is
                ' 43200 minutes.
                ghmonth(mon) = ghmonth(mon) / (dpm * 24 * 60)
                ghmonth(12) = ghmonth(12) + ghmonth(mon)
            Next
            ' The yearly value is the plain mean of the 12 monthly means, not weighted by days.
            ghmonth(12) = ghmonth(12) / 12.0F
        Catch ex As Exception
            Dim fehler As String = ex.Message
            ' FileClose with no argument closes every file opened with FileOpen. Any failure
            ' during generation is rethrown with message "4", the same as a read failure.
            FileClose()
            Throw New Exception("4")
        End Try
    End Sub

    ''' <summary>
    ''' Runs HeliosTiltHour for four vertical planes at the azimuths in FlAli(0..3), then once for a
    ''' horizontal plane. It stores each hourly result in GkHel, with negative values set to 0. Slot
    ''' 0 is the horizontal plane and slots 1-4 are the vertical ones, following i = ij+1 wrapped to
    ''' 0. It skips all work only when STyp is 1, SHF is false and both probe entries of GkHel are
    ''' at least -990. When SHF is set, rdiso is recomputed for each plane and rriso is its
    ''' complement to 1. For Formattyp 24, the albedo is fixed per plane: within 35° of the equator
    ''' it is 0.25 for vertical planes and 0.2 for horizontal. Elsewhere it is 0.175 for azimuths
    ''' ±90, and 0.25 or 0.1 for azimuths 0 and 180 depending on the sign of latitude. Only the
    ''' horizontal pass also copies Dkh and BMh into DkHel and BnHel, over days 0 to 365.
    ''' </summary>
    Public Sub HeliosHourData()
        Static FlAli(4) As Single
        Dim i, ij As Short
        FlAli(0) = -90.0F : FlAli(1) = 0.0F : FlAli(2) = 90.0F : FlAli(3) = 180.0F
        FlAli(4) = 0
        If STyp <> 1 Or SHF Or (GkHel(1, 90, 12) < -990.0F Or GkHel(2, 270, 14) < -990.0F) Then

            For ij = 0 To 4
                If ij < 4 Then
                    FlNeigDeg = 90.0F
                Else
                    FlNeigDeg = 0.0F
                End If
                FlAziDeg = FlAli(ij) : Call SetPlane(FlNeigDeg, FlAziDeg)
                If SHF Then rdiso = RdZZ_numint() : rriso = 1.0F - rdiso
                If Formattyp = 24 Then
                    If latitude > -35.0F And latitude < 35.0F Then
                        If ij < 4 Then Fix_Albedo = 0.25F Else Fix_Albedo = 0.2F
                    Else
                        Select Case ij
                            Case 0 : Fix_Albedo = 0.175F
                            Case 1 : If latitude > 0.0F Then Fix_Albedo = 0.25F Else Fix_Albedo = 0.1F
                            Case 2 : Fix_Albedo = 0.175F
                            Case 3 : If latitude > 0.0F Then Fix_Albedo = 0.1F Else Fix_Albedo = 0.25F
                            Case 4 : Fix_Albedo = 0.2F
                        End Select
                    End If
                End If

                Call HeliosTiltHour()
                i = ij + 1 : If i = 5 Then i = 0
                For dofy = 0 To 365
                    For hi = 0 To 23
                        If Gkh(dofy, hi) >= 0.0F Then GkHel(i, dofy, hi) = Gkh(dofy, hi) Else GkHel(i, dofy, hi) = 0.0F
                        If ij = 4 Then
                            DkHel(dofy, hi) = Dkh(dofy, hi)
                            BnHel(dofy, hi) = BMh(dofy, hi)
                        End If
                    Next
                Next
            Next
        End If
    End Sub

End Module
