Module Chain_algorithms
    ''' <summary>
    ''' Seasonal coefficients, one per season 0 to 3, filled by ttsd_interpolate and
    ''' ghsd_interpolate. actm is the monthly temperature autocorrelation.
    ''' </summary>
    Dim offMm(3), facMm(3), sdRMm(3), sdTMm(3) As Single
    Dim offGMm(3), facGMm(3), sdGMm(3) As Single
    Dim actm As Single

    ''' <summary>
    ''' Clears the hourly arrays for every day of the 12 months to -999 (missing) or 0. For type 6,
    ''' imported temperature, dew point, radiation and wind are kept.
    ''' </summary>
    Sub reset_params()
        Dim n As Short = 0
        Dim m As Short
        Dim dpm As Short
        Dim smi As Short

        For dpm = 0 To 11
            globaldefinitions.dpm = DaysPerMonth(dpm)
            For dofm = 0 To globaldefinitions.dpm - 1
                dofy = dofm + tnr(dpm + 1, sy(dpm + 1))
                For hi = 0 To 23
                    If Not (STyp = 6 And imp_ta) Then ta(dofy, hi) = -999
                    If Not (STyp = 6 And imp_td) Then td(dofy, hi) = -999 : rh(dofy, hi) = -999
                    If Not (STyp = 6 And imp_dh) Then dh(dofy, hi) = -999
                    If Not (STyp = 6 And imp_gh) Then Gh(dofy, hi) = -999
                    wet(dofy, hi) = 0
                    epy(dofy, hi) = -999

                    If Not (STyp = 6 And imp_ff) Then
                        ff(dofy, hi) = -999
                        ffx(dofy, hi) = -999
                    End If
                    tgrd(dofy, hi) = -999
                    Gkh(dofy, hi) = -999
                    For m = 0 To 4 : GkHel(m, dofy, hi) = -999 : Next m
                    ' Minute arrays (60 per hour) are only cleared for the DMN conversion format.
                    If Formattyp = 98 Then ' conversion to ASCII DMN
                        For smi = 0 To 59
                            ghmi(dofy, hi * 60 + smi) = 0
                            dhmi(dofy, hi * 60 + smi) = 0
                            gkmi(dofy, hi * 60 + smi) = 0
                        Next smi
                    End If
                    ' n counts hours in month order across the year, so snt uses the hour-of-year
                    ' index.
                    snt(n) = 0
                    snta(dofy, hi) = 0
                    dsls(dofy, hi) = 0
                    n = n + 1
                Next hi
            Next dofm
            ydry(dpm) = yearx
        Next dpm
        SGF = False
    End Sub

    ''' <summary>
    ''' Clears all 366 days, leap day included, and the 13 monthly slots (index 12 is the annual
    ''' value). SIF = 0 forces the next interpolation to run.
    ''' </summary>
    Sub reset_params_import_hour()
        Dim n As Short = 0
        Dim dpm As Short
        For dofy = 0 To 365
            For hi = 0 To 23
                Gh(dofy, hi) = -999
                dh(dofy, hi) = -999
                ta(dofy, hi) = -999
                td(dofy, hi) = -999
                Bm(dofy, hi) = -999
                ff(dofy, hi) = -999
                ppt(dofy, hi) = -999
                snt(n) = 0
                n = n + 1
            Next hi
        Next dofy
        For dpm = 0 To 12
            ghi(dpm) = -999
            dhi(dpm) = -999
            bni(dpm) = -999
            tdi(dpm) = -999
            tti(dpm) = -999
            ffi(dpm) = -999
            rri(dpm) = -999
        Next dpm

        SIF = 0
        SGF = False
    End Sub

    Sub check_orientation()
        SetPlane(FlNeigDeg, FlAziDeg)
        If SHF Then
            rdiso = RdZZ_numint()
            rriso = 1 - rdiso
        End If
        ' Positive noon values on days 1 and 180 show that tilted values already exist. They are
        ' cleared so none from a previous plane remain.
        If Gkh(1, 12) > 0 And Gkh(180, 12) > 0 Then
            For hi = 0 To 23
                Gkh(0, hi) = 0
            Next hi
            For dofy = 0 To 365
                For hi = 0 To 23
                    Gkh(dofy, hi) = 0
                    Dkh(dofy, hi) = 0
                Next hi
            Next dofy
        End If
    End Sub

    Sub Message_FewStat()
        'normaly nothing - none of the stations have periods less than 5 years
    End Sub

    ''' <summary>
    ''' Per-minute histogram of gkmi while the sun is up. Column spalte counts hits per bin, and
    ''' columns 165 and 166 accumulate a summed value and a count across all calls.
    ''' </summary>
    Sub addup_solarschmiede(ByVal spalte As Short)
        Dim keys As Short
        Dim monat As Short
        Dim minute As Short
        Try
            For monat = 0 To 11
                globaldefinitions.dpm = DaysPerMonth(monat)
                For dofm = 0 To globaldefinitions.dpm - 1 'd im Monat
                    dofy = dofm + tnr(monat + 1, sy(monat + 1))
                    Declination(dofy)
                    For hi = 0 To 23 ' Stunde am Tag
                        For minute = 0 To 59
                            Sonnenwinkel(hi + minute / 60, False)
                            If hs > 0 Then
                                ' The bin is gkmi - 1, held between 0 and 1229. Example: gkmi 800
                                ' goes to bin 799 and adds ta + 24 to column 165.
                                keys = gkmi(dofy, hi * 60 + minute) - 1
                                If keys < 0 Then keys = 0
                                If keys > 1229 Then keys = 1229
                                hist_schmiede(spalte, keys) += 1
                                hist_schmiede(165, keys) += ta(dofy, hi) + 30 * gkmi(dofy, hi * 60 + minute) / 1000
                                hist_schmiede(166, keys) += 1
                            End If
                        Next minute
                    Next hi
                Next dofm
            Next monat

        Catch ex As Exception
            Dim msg As String = ex.Message
            Throw New Exception()
        End Try
    End Sub

    ''' <summary>
    ''' Builds the monthly means (index 0 to 11, annual at 12) of all elements from station data,
    ''' geographic interpolation or imports, in that order of precedence.
    ''' </summary>
    Sub chain_interpolation7()
        Dim n As Boolean
        Dim dpm As Short
        If STyp = 1 Then
            If globaldefinitions.DRYNr < 23 Then
                DRYm()
                ReadDry(globaldefinitions.datadir + globaldefinitions.SKuerzel + "ry2.rdm")
            Else
                ReadDry3(globaldefinitions.datadir + globaldefinitions.SKuerzel + "dry3.rdm")
                SdInterPolGeo()
                If globaldefinitions.rri(12) < 0 Then
                    RRInterPolGeo()
                    RDInterPolGeo()
                End If

            End If
        ElseIf SIF <> True Then

            If STyp = 2 Or STyp = 3 Or STyp = 8 Or STyp = 10 Then
                ' Radiation is read from the station with its own period flag, Period_AdaptionR.
                ' Param(1) applies to the current period and Param(9) to the adapted one. The
                ' station is skipped when SHHIF is set.
                If ((Param(1) = 1 And Period_AdaptionR = 0) Or (Param(9) = 1 And Period_AdaptionR = 1)) And SHHIF = False Then
                    ReadSta(1, 1)
                    n = False
                    For dpm = 0 To 12
                        ghi(dpm) = GHi2(dpm, 1)
                        ' A single missing month, marked below -998, makes the whole radiation set
                        ' fall back to interpolation.
                        If ghi(dpm) < -998 Then n = True
                    Next dpm
                    If n Then
                        If option_tmy3 Then
                            GhInterPolGeo_tmy3usa()
                        Else
                            GhInterPolGeo()
                        End If
                    End If
                Else
                    If option_tmy3 Then
                        GhInterPolGeo_tmy3usa()
                    Else
                        GhInterPolGeo()
                    End If
                End If

                ' Param(0) to Param(7) select station values for the current period, and Param(8)
                ' to Param(12) for the adapted period chosen by Period_Adaption.
                If (Param(0) = 1 And Period_Adaption = 0) Or (Param(8) = 1 And Period_Adaption = 1) Then
                    ReadSta(1, 3)
                    For dpm = 0 To 12
                        tti(dpm) = TTi2(dpm, 1)
                    Next dpm
                Else
                    If option_tmy3 Then
                        TaInterPolGeo_tmy3usa()
                    Else
                        Call TaInterPolGeo()
                    End If
                End If
                If (Param(2) = 1 And Period_Adaption = 0) Or (Param(10) = 1 And Period_Adaption = 1) Then
                    ReadSta(1, 4)
                    For dpm = 0 To 12
                        ffi(dpm) = FFi2(dpm, 1)
                    Next dpm
                Else
                    If option_tmy3 Then
                        FFInterPolGeo_tmy3usa()
                    Else
                        Call FFInterPolGeo()
                    End If
                End If

                If Param(3) = 1 Then
                    ReadSta(1, 5)
                    For dpm = 0 To 12
                        ddi(dpm) = DDi2(dpm, 1)
                    Next dpm
                Else
                    Call DDInterPolGeo()
                End If

                If (Param(4) = 1 And Period_Adaption = 0) Or (Param(11) = 1 And Period_Adaption = 1) Then
                    ReadSta(1, 6)
                    For dpm = 0 To 12
                        rri(dpm) = RRi2(dpm, 1)
                    Next dpm
                Else
                    Call RRInterPolGeo()
                End If
                If Param(5) = 1 And SHHIF = False Then
                    ReadSta(1, 7)
                    For dpm = 0 To 12
                        sdi(dpm) = Sdi2(dpm, 1)
                    Next dpm
                Else
                    Call SdInterPolGeo()
                End If

                ' Temperature is filled above before this step because relative humidity is
                ' derived from dew point and tti.
                If (Param(6) = 1 And Period_Adaption = 0) Or (Param(12) = 1 And Period_Adaption = 1) Then
                    ReadSta(1, 8)
                    For dpm = 0 To 12
                        tdi(dpm) = Tdi2(dpm, 1)
                        rhi(dpm) = rhcalc(tdi(dpm), tti(dpm))
                    Next dpm
                Else
                    If option_tmy3 Then
                        TdInterPolGeo_tmy3usa()
                    Else
                        Call TdInterPolGeo()
                    End If
                End If

                If imp_rd = False Then
                    If Param(7) = 1 Then
                        ReadSta(1, 9)
                        For dpm = 0 To 12
                            rdi(dpm) = Rdi2(dpm, 1)
                        Next dpm
                    Else
                        Call RDInterPolGeo()
                    End If
                End If

                ' Type 8 also takes diffuse radiation from the station. dhiori keeps an unmodified
                ' copy.
                If STyp = 8 Then
                    ReadSta(1, 10)
                    For dpm = 0 To 12
                        dhi(dpm) = Dhi2(dpm, 1)
                        dhiori(dpm) = dhi(dpm)
                    Next dpm
                End If

                ' For type 10, radiation is always interpolated unless imported, replacing the
                ' station value read above.
                If STyp = 10 And imp_gh = False Then
                    If option_tmy3 Then
                        GhInterPolGeo_tmy3usa()
                    Else
                        GhInterPolGeo()
                    End If
                End If
                ' Final fallback: any element whose annual entry (index 12) is still unset is
                ' interpolated.
                If ghi(12) < 0 Then
                    If option_tmy3 Then
                        GhInterPolGeo_tmy3usa()
                    Else
                        GhInterPolGeo()
                    End If
                End If

                ' Temperature may be negative, so only values below -990 count as unset here.
                If tti(12) < -990 Then
                    If option_tmy3 Then
                        TaInterPolGeo_tmy3usa()
                    Else
                        TaInterPolGeo()
                    End If
                End If
                If ffi(12) < 0 Then
                    If option_tmy3 Then
                        FFInterPolGeo_tmy3usa()
                    Else
                        FFInterPolGeo()
                    End If
                End If
                If rhi(12) < 0 Then
                    If option_tmy3 Then
                        TdInterPolGeo_tmy3usa()
                    Else
                        TdInterPolGeo()
                    End If
                End If
                If rri(12) < 0 Then RRInterPolGeo()
                If sdi(12) < 0 Then SdInterPolGeo()
                If rdi(12) < 0 Then RDInterPolGeo()
                If ddi(12) < 0 Then DDInterPolGeo()
            Else
                If (STyp = 6 And imp_gh = True) = False Then
                    If option_tmy3 Then
                        GhInterPolGeo_tmy3usa()
                    Else
                        GhInterPolGeo()
                    End If
                    GHmaxMaxEsra2()
                End If
                If (STyp = 6 And imp_ta = True) = False Then
                    If option_tmy3 Then
                        TaInterPolGeo_tmy3usa()
                    Else
                        TaInterPolGeo()
                    End If
                End If
                If (STyp = 6 And imp_td = True) = False Then
                    If option_tmy3 Then
                        If imp_td = False Then TdInterPolGeo_tmy3usa()
                    Else
                        If imp_td = False Then TdInterPolGeo()
                    End If
                End If
                If (STyp = 6 And imp_ff = True) = False Then
                    If option_tmy3 Then
                        FFInterPolGeo_tmy3usa()
                    Else
                        FFInterPolGeo()
                    End If
                End If
                If (STyp = 6 And imp_dd = True) = False Then DDInterPolGeo()
                If (STyp = 6 And imp_rr = True) = False Then
                    If imp_rr = False Then RRInterPolGeo()
                End If
                If (STyp = 6 And imp_rd = True) = False Then If imp_rd = False Then RDInterPolGeo()
                SdInterPolGeo()
            End If
        End If

        ' Imported monthly values replace the interpolated ones month by month where present. The
        ' annual entry is recomputed as the mean of the 12 months.
        If imp_gh = True Then
            ghi(12) = 0
            For dpm = 0 To 11
                If ghi_imp(dpm) > -999 Then ghi(dpm) = ghi_imp(dpm)
                ghi(12) += ghi(dpm)
            Next dpm
            ghi(12) /= 12
        End If
        If imp_ta = True Then
            tti(12) = 0
            For dpm = 0 To 11
                If tti_imp(dpm) > -999 Then tti(dpm) = tti_imp(dpm)
                tti(12) += tti(dpm)
            Next dpm
            tti(12) /= 12
        End If
        If imp_ff = True Then
            ffi(12) = 0
            For dpm = 0 To 11
                If ffi_imp(dpm) > -999 Then ffi(dpm) = ffi_imp(dpm)
                ffi(12) += ffi(dpm)
            Next dpm
            ffi(12) /= 12
        End If
        If imp_td = True Then
            tdi(12) = 0
            For dpm = 0 To 11
                If tdi_imp(dpm) > -999 Then tdi(dpm) = tdi_imp(dpm)
                tdi(12) += tdi(dpm)
            Next dpm
            tdi(12) /= 12
        End If
        ' For rain and rain days the annual entry is a sum of the months, not a mean.
        If imp_rr = True Then
            rri(12) = 0
            For dpm = 0 To 11
                If rri_imp(dpm) > -999 Then rri(dpm) = rri_imp(dpm)
                rri(12) += rri(dpm)
            Next dpm
        End If
        If imp_rd = True Then
            rdi(12) = 0
            For dpm = 0 To 11
                If rdi_imp(dpm) > -999 Then rdi(dpm) = rdi_imp(dpm)
                rdi(12) += rdi(dpm)
            Next dpm
        End If
        ' SIF marks the monthly means as built, and later calls skip the interpolation while it is
        ' set.
        SIF = True
        ' The scenario change is applied after imports, so imported months are changed too.
        If scenX > 0 Then calc_cchange2()

        If gh_extr > 0 Or Ta_extr > 0 Then
            handle_extremes()
            If gh_extr > 0 Then GHmaxMaxEsra2()
        Else
            ' The 13 entries, months plus annual, are saved as the unchanged reference before
            ' statistics are read.
            Array.Copy(tti, ttiori, 13)
            Array.Copy(ghi, ghiori, 13)
            ReadStatistics()
        End If
    End Sub

    Sub chain_interpolation7xsg()
        Dim dpm As Short
        If STyp = 1 Then
            If globaldefinitions.DRYNr < 23 Then
                DRYm()
                ReadDry(globaldefinitions.datadir + globaldefinitions.SKuerzel + "ry2.rdm")
            Else
                ReadDry3(globaldefinitions.datadir + globaldefinitions.SKuerzel + "dry3.rdm")
            End If
        ElseIf SIF <> True Then

            If STyp = 2 Or STyp = 3 Or STyp = 8 Or STyp = 10 Then
                If ((Param(1) = 1 And Period_AdaptionR = 0) Or (Param(9) = 1 And Period_AdaptionR = 1)) And SHHIF = False Then
                    ReadSta(1, 1)
                    Dim jail As Boolean = False
                    For dpm = 0 To 12
                        ghi(dpm) = GHi2(dpm, 1)
                        If ghi(dpm) < -998 Then jail = True
                    Next dpm
                    If jail Then
                        If option_tmy3 Then
                            GhInterPolGeo_tmy3usa()
                        Else
                            GhInterPolGeo()
                        End If
                    End If
                Else
                    If option_tmy3 Then
                        GhInterPolGeo_tmy3usa()
                    Else
                        GhInterPolGeo()
                    End If
                End If

            Else
                If (STyp = 6 And imp_gh = True) = False Then
                    If option_tmy3 Then
                        GhInterPolGeo_tmy3usa()
                    Else
                        GhInterPolGeo()
                    End If
                    GHmaxMaxEsra2()
                End If

            End If
        End If

        SIF = True
        If scenX > 0 Then calc_cchange2()

        If gh_extr > 0 Or Ta_extr > 0 Then
            handle_extremes()
            If gh_extr > 0 Then GHmaxMaxEsra2()
        Else
            Array.Copy(tti, ttiori, 13)
            Array.Copy(ghi, ghiori, 13)
            ReadStatistics()
        End If
    End Sub

    Sub chain_interpolation7xsgr()
        Dim dpm As Short
        If STyp = 1 Then
            If globaldefinitions.DRYNr < 23 Then
                DRYm()
                ReadDry(globaldefinitions.datadir + globaldefinitions.SKuerzel + "ry2.rdm")
            Else
                ReadDry3(globaldefinitions.datadir + globaldefinitions.SKuerzel + "dry3.rdm")
            End If
        ElseIf SIF <> True Then

            If STyp = 2 Or STyp = 3 Or STyp = 8 Or STyp = 10 Then
                If ((Param(1) = 1 And Period_AdaptionR = 0) Or (Param(9) = 1 And Period_AdaptionR = 1)) And SHHIF = False Then
                    ReadSta(1, 1)
                    Dim jail As Boolean = False
                    For dpm = 0 To 12
                        ghi(dpm) = GHi2(dpm, 1)
                        If ghi(dpm) < -998 Then jail = True
                    Next dpm
                    If jail Then
                        If option_tmy3 Then
                            GhInterPolGeo_tmy3usa()
                        Else
                            GhInterPolGeo()
                        End If
                    End If
                Else
                    If option_tmy3 Then
                        GhInterPolGeo_tmy3usa()
                    Else
                        GhInterPolGeo()
                    End If
                End If

                If (Param(4) = 1 And Period_Adaption = 0) Or (Param(11) = 1 And Period_Adaption = 1) Then
                    ReadSta(1, 6)
                    For dpm = 0 To 12
                        rri(dpm) = RRi2(dpm, 1)
                    Next dpm
                Else
                    Call RRInterPolGeo()
                End If

            Else
                If (STyp = 6 And imp_gh = True) = False Then
                    If option_tmy3 Then
                        GhInterPolGeo_tmy3usa()
                    Else
                        GhInterPolGeo()
                    End If
                    GHmaxMaxEsra2()
                End If
                If (STyp = 6 And imp_rr = True) = False Then
                    If imp_rr = False Then RRInterPolGeo()
                End If
            End If
        End If

        SIF = True
        If scenX > 0 Then calc_cchange2()

        If gh_extr > 0 Or Ta_extr > 0 Then
            handle_extremes()
            If gh_extr > 0 Then GHmaxMaxEsra2()
        Else
            Array.Copy(tti, ttiori, 13)
            Array.Copy(ghi, ghiori, 13)
            ReadStatistics()
        End If
    End Sub

    Sub chain_interpolation7xstr()
        Dim dpm As Short
        If STyp = 1 Then
            If globaldefinitions.DRYNr < 23 Then
                DRYm()
                ReadDry(globaldefinitions.datadir + globaldefinitions.SKuerzel + "ry2.rdm")
            Else
                ReadDry3(globaldefinitions.datadir + globaldefinitions.SKuerzel + "dry3.rdm")
            End If
        ElseIf SIF <> True Then

            If STyp = 2 Or STyp = 3 Or STyp = 8 Or STyp = 10 Then
                If (Param(0) = 1 And Period_Adaption = 0) Or (Param(8) = 1 And Period_Adaption = 1) Then
                    ReadSta(1, 3)
                    For dpm = 0 To 12
                        tti(dpm) = TTi2(dpm, 1)
                    Next dpm
                Else
                    If option_tmy3 Then
                        TaInterPolGeo_tmy3usa()
                    Else
                        Call TaInterPolGeo()
                    End If
                End If


                If (Param(4) = 1 And Period_Adaption = 0) Or (Param(11) = 1 And Period_Adaption = 1) Then
                    ReadSta(1, 6)
                    For dpm = 0 To 12
                        rri(dpm) = RRi2(dpm, 1)
                    Next dpm
                Else
                    Call RRInterPolGeo()
                End If

            Else
                If (STyp = 6 And imp_ta = True) = False Then
                    If option_tmy3 Then
                        TaInterPolGeo_tmy3usa()
                    Else
                        TaInterPolGeo()
                    End If
                End If
                If (STyp = 6 And imp_rr = True) = False Then
                    If imp_rr = False Then RRInterPolGeo()
                End If
            End If
        End If

        SIF = True
        If scenX > 0 Then calc_cchange2()

        If gh_extr > 0 Or Ta_extr > 0 Then
            handle_extremes()
            If gh_extr > 0 Then GHmaxMaxEsra2()
        Else
            Array.Copy(tti, ttiori, 13)
            Array.Copy(ghi, ghiori, 13)
            ReadStatistics()
        End If
    End Sub

    Sub calculate7_ip()
        Dim dpm As Short
        chain_interpolation7()
        Dim jail As Boolean = True
        For dpm = 0 To 11
            If ghi(dpm) > 0 Then jail = False
        Next dpm
        ' Fails with code 1 if no month has positive global radiation.
        If NotPossFlag Or jail Then Throw New Exception("1")
    End Sub

    Sub calculate7_ipxsg()
        Dim dpm As Short
        chain_interpolation7xsg()
        Dim jail As Boolean = True
        For dpm = 0 To 11
            If ghi(dpm) > 0 Then jail = False
        Next dpm
        If NotPossFlag Or jail Then Throw New Exception("1")
    End Sub

    Sub calculate7_ipxsgr()
        Dim dpm As Short
        chain_interpolation7xsgr()
        Dim jail As Boolean = True
        For dpm = 0 To 11
            If ghi(dpm) > 0 Then jail = False
        Next dpm
        If NotPossFlag Or jail Then Throw New Exception("1")
    End Sub


    Sub calculate7_ipxstr()
        Dim dpm As Short
        chain_interpolation7xstr()
        Dim jail As Boolean = True
        For dpm = 0 To 11
            ' The temperature-only chain checks temperature instead, treating values below -100 as
            ' missing.
            If tti(dpm) > -100 Then jail = False
        Next dpm
        If NotPossFlag Or jail Then Throw New Exception("1")
    End Sub


    Public Sub Calculate7() 'GHmax keine Begrenzung
        Dim n As Short
        Try
            CMTabName = datadir + "cmtable.rdm"
            CM_read()
            calc_snow_flag = False
            'Spezielle Daten aufbereiten
            If gen_variante = 3 Then
                GHmaxMain()
                CloudFactor()
                If (STyp = 6 And imp_dh = True) = False Then DiffuseBeam2()
                If NotPossFlag = True Then Throw New Exception("5") '5Fehler bei Diffusberechnung
                CloudFactor()
                TaGenDayCs()
                TaGenHourCs()
            Else
                GhMaxF = False
                ' Variant 6 with filled hourly probes skips cloud generation. Type 6 only runs it
                ' when radiation is not imported.
                If (STyp <> 6 And STyp <> 1 And (gen_variante <> 6 Or ta(182, 12) < -50 Or Gh(90, 12) <= 0 Or ff(182, 12) < 0)) Or (STyp = 6 And imp_gh = False) Then 'Berechnung als Funktion von Wolke aus Station
                    KTdGenCs()
                    If NotPossFlag <> False Then Throw New Exception("2") '2Fehler bei Wolkenberechnung
                End If
            End If

            'Tagesgang
            If gen_variante = 0 Then
                KThGenSODA_mp()
            Else
                If gen_variante <> 6 Or ta(182, 12) < -50 Or Gh(90, 12) <= 0 Or ff(182, 12) < 0 Then KThGenSODA_mp_v2()
            End If

            If STyp <> 1 And gen_variante <> 3 Then
                If (STyp = 6 And imp_gh = True) = False Then
                    If gen_variante <> 6 Or ta(182, 12) < -50 Or Gh(90, 12) <= 0 Or ff(182, 12) < 0 Then KThGenSODA_hv_v2()
                    If NotPossFlag = True Then Throw New Exception("3") '3Fehler bei Tagesgangberechnung
                End If
                If (STyp = 6 And imp_dh = True) = False Then DiffuseBeam2()
                If NotPossFlag = True Then Throw New Exception("5") '5Fehler bei Diffusberechnung
                'Bewölkung
                CloudFactor()
            End If

            If STyp <> 1 Then
                'Temperatur
                If (STyp = 6 And imp_ta = True) = False And gen_variante <> 3 Then
                    If gen_variante <> 6 Or ta(182, 12) < -50 Or Gh(90, 12) <= 0 Then
                        If tempvariante = 0 Then
                            TaGenDay2()
                        Else
                            TaGenDay3()
                        End If
                    End If
                    If gen_variante <> 6 Or ta(182, 12) < -50 Or Gh(90, 12) <= 0 Then TaGenHour2()
                End If
                If NotPossFlag = True Then Throw New Exception("6") '6Fehler bei Temperaturberechnungam Tagesrand

                ' Wind
                If ((STyp = 6 And imp_ff = True) = False) AndAlso (gen_variante <> 6 Or ta(182, 12) < -50 Or (ff(182, 12) <= 0 And ff(90, 12) <= 0 And ff(270, 12) <= 0)) Then WindGen()
                If ((STyp = 6 And imp_dd = True) = False) AndAlso (gen_variante <> 6 Or ta(182, 12) < -50 Or (dd(182, 12) <= 0 And dd(90, 12) <= 0 And dd(270, 12) <= 0)) Then WindDir()

                If NotPossFlag = True Then Throw New Exception("Generation of hourly wind values failed")

                ' Rain, wet/dry and humidity run only when temperature exists on four probe days,
                ' because they are derived from it.
                If ta(0, 12) > -80 And ta(100, 12) > -80 And ta(200, 12) > -80 And ta(300, 12) > -80 Then
                    ' Niederschlag mit Tstd
                    If Not (STyp = 6 And imp_rr = True) Then rainmaker()

                    'RelFeuchte
                    wetdry()
                    If NotPossFlag = True Then Throw New Exception("8")    '8 Error during generating wet/dry 

                    HumidGen()
                    If NotPossFlag = True Then Throw New Exception("Generation of hourly humidity values failed") '10Fehler bei Relative Feuchteberechnung
                End If


            Else 'STyp = 1
                If SHF = True Then
                    DiffuseBeam2()
                Else
                    calc_diffuse_monmean()
                End If
                ' DRY sites outside longitude -50 to 100 always get cloud and rain generation.
                ' Inside that range this happens only for DRY numbers from 23 up.
                If longitude < -50 Or longitude > 100 Then
                    CloudFactor()
                    rainmaker()
                ElseIf DRYNr >= 23 Then
                    CloudFactor()
                    If nation_europe(latitude, longitude, datadir) = 49 Then rainmaker()
                End If
            End If
            'schnee
            calc_snow_flag = False
            ' Snow is generated only for annual rain above 200 and annual mean temperature above
            ' -8. Otherwise all 8784 hourly snow values (366 x 24) are marked -999.
            If rri(12) > 200 And tti(12) > -8 Then
                calc_snow()
            Else
                n = 0
                For n = 0 To 8783
                    snt(n) = -999
                Next n
            End If
            If FlNeigDeg > 0 Then 'Umrechnung Neigungswinkel
                TiltHourData()
            ElseIf SHF = True Then
                DiffuseBeam2()
            End If

            If STyp = 1 And irdmon(3) > 0 And bgi(3) >= 0 Then
                LWaveGenDRY()
            Else
                LWaveGen()
            End If

            SkyLuminance()

            If STyp > 1 Or (STyp = 1 And DRYNr > 23) Or SHFGT5 = True Then
                sunshine_Gen()
            End If

            sd_astronom_gen()
            If NotPossFlag = True Then Throw New Exception("11") '11Fehler bei der Berechnung der Sonnenscheindauer

            Select Case Formattyp
                Case 2
                    HeliosHourData()
                Case 5 '"DWD"
                    If ParamX(32) > 0 Or ParamX(38) > 0 Then TiltMove()
                    If ParamX(34) > 0 Then ' UV-B
                        UVA_c()
                        UVB_c()
                        UV_allsky()
                    End If

                Case 10
                    HeliosHourData()
                Case 11
                    HeliosHourData()
                Case 14
                    StOpHourdata()
                Case 17
                    UVA_c()
                    UVB_c()
                    UV_allsky()
                    If FlNeigDeg > 0 Then
                        InitTilt()
                        Tilt_UVallsky()
                    End If
                Case 24
                    HeliosHourData()
                Case 29
                    HeliosHourData()
                Case 98 'Conversion to DMN-File Format
            End Select

            ' Clearing SIF makes the next run rebuild the monthly means instead of skipping the
            ' interpolation.
            If gh_extr > 0 Or Ta_extr > 0 Then SIF = False
        Catch ex As Exception
            ' NotPossFlag is cleared so the next run starts clean. The numbered message is passed
            ' on to the caller.
            NotPossFlag = False
            Throw New Exception(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Reduced generation: radiation and temperature only, with no wind, rain, humidity or snow.
    ''' </summary>
    Public Sub Calculate7s() 'GHmax keine Begrenzung
        Try
            CMTabName = datadir + "cmtable.rdm"
            CM_read()
            calc_snow_flag = False
            'Spezielle Daten aufbereiten
            If gen_variante = 3 Then
                GHmaxMain()
                CloudFactor()
                TaGenDayCs()
                TaGenHourCs()
            Else
                GhMaxF = False
                If STyp <> 6 And STyp <> 1 Then 'Berechnung als Funktion von Wolke aus Station
                    KTdGenCs()
                    If NotPossFlag <> False Then Throw New Exception("2") '2Fehler bei Wolkenberechnung
                End If

            End If

            'Tagesgang
            If gen_variante = 0 Then
                KThGenSODA_mp()
            Else
                KThGenSODA_mp_v2()
            End If

            If STyp <> 1 And gen_variante <> 3 Then
                If (STyp = 6 And imp_gh = True) = False Then
                    KThGenSODA_hv_v2()
                    If NotPossFlag = True Then Throw New Exception("3") '3Fehler bei Tagesgangberechnung
                End If
                If (STyp = 6 And imp_dh = True) = False Then DiffuseBeam2()
                If NotPossFlag = True Then Throw New Exception("5") '5Fehler bei Diffusberechnung

                'Bewölkung
                CloudFactor()
            End If

            If STyp <> 1 Then
                'Temperatur
                If (STyp = 6 And imp_ta = True) = False Then
                    If tempvariante = 0 Then
                        TaGenDay2()
                    Else
                        TaGenDay3()
                    End If
                    TaGenHour2()
                End If
                If NotPossFlag = True Then Throw New Exception("6") '6Fehler bei Temperaturberechnungam Tagesrand


            Else 'STyp = 1
                If SHF = True Then
                    DiffuseBeam2()
                Else
                    calc_diffuse_monmean()
                End If
            End If

            If gh_extr > 0 Or Ta_extr > 0 Then SIF = False
        Catch ex As Exception
            NotPossFlag = False
            Throw New Exception(ex.Message)
        End Try
    End Sub

    Sub Calculate7xsg()
        '  version of Calculate7 selecting only exact data from global radiation
        Try
            CMTabName = datadir + "cmtable.rdm"
            CM_read()

            calc_snow_flag = False

            KTdGenCs()
            If NotPossFlag <> False Then Throw New Exception("2") '2Fehler bei Wolkenberechnung

            KThGenSODA_mp_v2()

            KThGenSODA_hv_v2()
            If NotPossFlag = True Then Throw New Exception("3") '3Fehler bei Tagesgangberechnung


            DiffuseBeam2()
            If NotPossFlag = True Then Throw New Exception("5") '5Fehler bei Diffusberechnung

            If FlNeigDeg > 0 Then 'Umrechnung Neigungswinkel
                TiltHourData()
            End If


            If gh_extr > 0 Or Ta_extr > 0 Then SIF = False
        Catch ex As Exception
            NotPossFlag = False
            Throw New Exception(ex.Message)
        End Try

    End Sub

    Sub calculate7_v()
        ' monthly means varied from year to year around the long-term means
        Dim rfile As Short
        Dim ghi_o(12), tti_o(12), rri_o(12), rdi_o(12) As Single
        Dim trend As Single
        Dim n, season As Short
        Dim rnd_v As Single
        Dim reg_part, rnd_part As Single
        Dim gh_dev, rr_dev As Single
        Dim ta_dev, ta_last, rnd_n, rnd_u, ta_sd As Single

        ' The trend narrows the winter temperature spread for later years, with a floor of 0.8.
        ' Example: yearx 2021 gives 0.86, and 2031 gives 0.79, which is raised to 0.8. Years
        ' before 2001 give a factor above 1.
        trend = 1 - 0.007 * (yearx - 2001)
        If trend < 0.8 Then trend = 0.8
        ' Rnd with a negative argument reseeds the generator from that argument, so each
        ' RandomSeed gives a repeatable sequence of draws. Values outside 0 to 10 keep this first
        ' seed.
        rnd_v = Rnd(-0.153)
        Select Case RandomSeed
            Case 0, 1
                rnd_v = Rnd(-0.153)
            Case 2
                rnd_v = Rnd(-0.253)
            Case 3
                rnd_v = Rnd(-0.353)
            Case 4
                rnd_v = Rnd(-0.453)
            Case 5
                rnd_v = Rnd(-0.553)
            Case 6
                rnd_v = Rnd(-0.653)
            Case 7
                rnd_v = Rnd(-0.753)
            Case 8
                rnd_v = Rnd(-0.853)
            Case 9
                rnd_v = Rnd(-0.953)
            Case 10
                rnd_v = Rnd(-0.053)
        End Select

        ' The long-term monthly values are kept so each varied month is built from the long-term
        ' value, not from an already varied one.
        For n = 0 To 12
            tti_o(n) = tti(n)
            rri_o(n) = rri(n)
            rdi_o(n) = rdi(n)
            ghi_o(n) = ghi(n)
        Next n

        ttsd_interpolate()
        ghsd_interpolate()

        tti(12) = 0
        rri(12) = 0
        ghi(12) = 0
        tdi(12) = 0
        rdi(12) = 0

        ' temperature deviation of the previous month (autocorrelation)
        If RandomSeed = 1 Then
            ' Seed 1 starts a new series without a carried-over anomaly.
            ta_last = 0
        Else
            ' The last temperature anomaly is carried from one generated year to the next through
            ' rlast.tmp. If the file cannot be read, ta_last stays 0.
            Try
                rfile = FreeFile()
                FileOpen(rfile, outputdir + "rlast.tmp", OpenMode.Input)
                Input(rfile, ta_last)
                FileClose(rfile)
            Catch ex As Exception
            End Try
        End If

        ' Months are grouped into seasons: 0 = Dec to Feb, 1 = Mar to May, 2 = Jun to Aug, 3 = Sep
        ' to Nov. The season index selects the coefficients from ttsd_interpolate and
        ' ghsd_interpolate.
        For n = 0 To 11
            Select Case n
                Case 0, 1, 11
                    season = 0
                Case 2, 3, 4
                    season = 1
                Case 5, 6, 7
                    season = 2
                Case 8, 9, 10
                    season = 3
            End Select
            Select Case season
                Case 0
                    ta_sd = sdTMm(season) * trend
                Case 1
                    ta_sd = sdTMm(season)
                Case 2
                    ta_sd = sdTMm(season) * (1 + (tti(n) - tti_o(n)) * 0.05)
                Case 3
                    ta_sd = sdTMm(season) * (1 + (tti(n) - tti_o(n)) * 0.05)
            End Select

            ' temperature
            rnd_u = Rnd()
            ' Inverse normal approximation: maps a uniform draw to a standard normal deviate.
            ' Example: u = 0.5 gives 0, and u = 0.975 gives about 1.97.
            rnd_n = (rnd_u ^ 0.135 - (1 - rnd_u) ^ 0.135) / 0.1975
            ' First-order autoregression: the sqrt(1 - actm^2) factor keeps the spread of ta_dev
            ' at ta_sd while actm carries part of last month's anomaly forward. Example: sd 1.5,
            ' actm 0.3, deviate 1 and last anomaly 1 give 1.5 * 0.954 + 0.3 = 1.73.
            ta_dev = ta_sd * System.Math.Sqrt(1 - actm ^ 2) * rnd_n + actm * ta_last
            ta_last = ta_dev
            tti(n) = tti_o(n) + ta_dev
            tti(12) += tti(n)

            ' precipitation
            rnd_u = Rnd()
            rnd_n = (rnd_u ^ 0.135 - (1 - rnd_u) ^ 0.135) / 0.1975
            ' The rain anomaly is a seasonal regression on the temperature anomaly plus a random
            ' part.
            rr_dev = offMm(season) + facMm(season) * ta_dev + sdRMm(season) * rnd_n
            rri(n) = rri_o(n) + rr_dev
            ' Monthly rain is held between 10% and 400% of the long-term value. Example: long-term
            ' 60 with anomaly -70 gives -10, which is raised to 6.
            If rri(n) < 0.1 * rri_o(n) Then rri(n) = 0.1 * rri_o(n)
            If rri(n) > 4 * rri_o(n) Then rri(n) = 4 * rri_o(n)
            rri(12) += rri(n)

            ' global radiation
            reg_part = ghi(n) * (offGMm(season) + facGMm(season) * (rri(n) - rri_o(n)))
            ' reg_part uses ghi(n), which still equals the long-term value here because ghi(n) is
            ' overwritten only below. It ties the radiation anomaly to this month's rain anomaly.
            rnd_u = Rnd()
            rnd_n = (rnd_u ^ 0.135 - (1 - rnd_u) ^ 0.135) / 0.1975
            rnd_part = ghi(n) * sdGMm(season) * rnd_n
            gh_dev = reg_part + rnd_part
            ghi(n) = ghi_o(n) + gh_dev
            ' The monthly mean is held between 20% and 90% of the clear-sky monthly mean gcsi.
            ' Example: gcsi 200 gives the range 40 to 180.
            If ghi(n) < gcsi(n) * 0.2 Then ghi(n) = gcsi(n) * 0.2
            If ghi(n) > gcsi(n) * 0.9 Then ghi(n) = gcsi(n) * 0.9
            ghi(12) += ghi(n)

            ' dew point
            tdi(n) = TdfRH(tti(n), rhi(n))
            ' The dew point comes from the varied temperature and the unchanged relative humidity,
            ' so humidity keeps its long-term monthly value.
            tdi(12) += tdi(n)

            ' days with precipitation
            reg_part = rdi(n) + 0.04 * (rri(n) - rri_o(n))
            rnd_u = Rnd()
            rnd_n = (rnd_u ^ 0.135 - (1 - rnd_u) ^ 0.135) / 0.1975
            rnd_part = rdi(n) * 0.2 * rnd_n
            ' Rain days change by 0.04 per unit of rain anomaly plus a random part with a spread
            ' of 20%, and are then rounded to whole days.
            rdi(n) = CInt(System.Math.Round(reg_part + rnd_part))
            ' Limits on rain days: at least 10% of the long-term count and 1% of the monthly rain.
            ' At most the rain amount itself if rain is above 10, otherwise three times the rain.
            ' Never more than the days of the month. Example: rain 5 allows up to 15 days.
            If rdi(n) < 0.1 * rdi_o(n) Then rdi(n) = 0.1 * rdi_o(n)
            If rdi(n) < 0.01 * rri(n) Then rdi(n) = 0.01 * rri(n)
            If rri(n) > 10 Then
                If rdi(n) > 1 * rri(n) Then rdi(n) = 1 * rri(n)
            ElseIf rdi(n) > 3 * rri(n) Then
                rdi(n) = 3 * rri(n)
            End If
            If rdi(n) > DaysPerMonth(n) Then rdi(n) = DaysPerMonth(n)
            rdi(12) += rdi(n)
        Next n
        ' Temperature, dew point and radiation get annual means, while rain and rain days keep
        ' annual sums in index 12.
        tti(12) /= 12
        tdi(12) /= 12
        ghi(12) /= 12

        ' The final anomaly is stored for the next year's call. A write failure is ignored.
        Try
            rfile = FreeFile()
            FileOpen(rfile, outputdir + "rlast.tmp", OpenMode.Output)
            PrintLine(rfile, ta_last)
            FileClose(rfile)
        Catch ex As Exception
        End Try
    End Sub

    Public Sub calculate_x()
        Dim jiz As Short
        Dim n As Short
        Dim seedz As Short
        Dim msm(4) As Single
        Dim DL As Single = 500
        Dim msm_mean As Single
        Dim ta_winter As Single

        Try
            ' calculation of climate from interpolation
            If gen_variante <> 6 Or ta(182, 12) < -50 Or Gh(90, 12) <= 0 Or ff(182, 12) < 0 Then
                ' This runs unless variant 6 finds hourly series already filled. reset_params
                ' marks ta, Gh and ff with -999, so the noon probes on days 182 and 90 pass only
                ' when data are present.
                reset_params()
                calculate7_ip()
            End If

            If gen_variante = 4 Or gen_variante = 5 Or gen_variante = 8 Then
                calculate7_v()
            End If

            ' test, if flag for snowdays generation can be set
            If latitude > 0 Then
                ' The winter mean uses Dec to Mar in the northern hemisphere and Jun to Sep in the
                ' southern one. It gates the snow-seed search below.
                ta_winter = (tti(0) + tti(1) + tti(2) + tti(11)) / 4
            Else
                ta_winter = (tti(6) + tti(7) + tti(8) + tti(5)) / 4
            End If

            ' generate yearly data
            If RandomSeed = 0 And Formattyp <> 24 And Not (STyp = 6) And rri(12) > 100 And ta_winter < 8 And STyp > 1 And STyp <> 8 And gen_variante <> 4 And gen_variante <> 5 And gen_variante <> 6 And gen_variante <> 8 Then

                ' Seeds 1 to 5 are each run fully, and the one whose morning snow-day count is
                ' closest to the mean of the runs is kept. reset_params is skipped after seed 5,
                ' so that run's hourly data stay in place.
                n = 0
                For seedz = 1 To 5
                    ' determine which seed produces the typical number of snowdays
                    RandomSeed = seedz
                    Calculate7()
                    msm(seedz - 1) = snowdaysMorning
                    msm_mean += msm(seedz - 1)
                    n = n + 1
                    If seedz < 5 Then reset_params()
                    ' After three seeds with at most 6 snow days each, the search stops. n then
                    ' counts only the seeds actually run.
                    If seedz = 3 AndAlso (msm(seedz - 3) <= 6 And msm(seedz - 2) <= 6 And msm(seedz - 1) <= 6) Then Exit For
                Next seedz
                msm_mean /= n
                For seedz = 1 To n
                    ' DL starts at 500 as the largest accepted deviation. A strict comparison
                    ' means the earliest seed wins a tie, and jiz stays 0, which is seed 1, if no
                    ' deviation is below 500.
                    If System.Math.Abs((msm(seedz - 1) - msm_mean)) < DL Then
                        DL = System.Math.Abs(msm(seedz - 1) - msm_mean)
                        jiz = seedz - 1
                    End If
                Next seedz
                RandomSeed = jiz + 1
                ' Seed 5 is not rerun because its results are still present when the loop ran to
                ' the end. Any other choice has been reset and must be regenerated.
                If RandomSeed < 5 Then
                    reset_params()
                    Calculate7()
                End If
                ' RandomSeed is restored to 0 so the next call enters the seed search again.
                RandomSeed = 0
            Else
                Calculate7()
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Monthly means, optional variability, then the reduced hourly generation.
    ''' </summary>
    Public Sub calculate_xs()
        ' select data from hourly measurements
        Dim msm(4) As Single
        Dim DL As Single = 500

        Try
            ' calculation of climate from interpolation
            reset_params()
            calculate7_ip()

            If gen_variante = 4 Or gen_variante = 5 Or gen_variante = 8 Then
                calculate7_v()
            End If

            Calculate7s()
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Sub

    Public Sub calculate_xsg()
        ' selecting only exact data from global radiation
        Dim msm(4) As Single
        Dim DL As Single = 500

        Try
            ' calculation of climate from interpolation
            reset_params()
            calculate7_ipxsg()

            Calculate7xsg()
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Builds monthly radiation means only; no hourly data are generated.
    ''' </summary>
    Public Sub calculate_xsg_mon()
        ' selecting only exact data from global radiation
        Dim msm(4) As Single
        Dim DL As Single = 500

        Try
            ' calculation of climate from interpolation
            reset_params()
            calculate7_ipxsg()


        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Builds monthly radiation and rain means only.
    ''' </summary>
    Public Sub calculate_xsgr_mon()
        ' selecting only exact data from global radiation
        Dim msm(4) As Single
        Dim DL As Single = 500

        Try
            ' calculation of climate from interpolation
            reset_params()
            calculate7_ipxsgr()


        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Builds monthly temperature and rain means only.
    ''' </summary>
    Public Sub calculate_xstr_mon()
        ' selecting only exact data for air temperature
        Dim msm(4) As Single
        Dim DL As Single = 500

        Try
            ' calculation of climate from interpolation
            reset_params()
            calculate7_ipxstr()


        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Sub

    Sub ttsd_interpolate()
        Dim n, k As Short
        Dim m_c As Single  'radial weighting coefficient for direct distance
        Dim m_b As Single  'weight of the single station
        Dim SE As String
        Dim stations As System.Data.DataTable  'data table for extracting information from the database
        Dim mynewrows() As System.Data.DataRow  'data rows successively extracted from the information database
        Dim chosen_stations As Short  'number of stations chosen for interpolation
        Dim latit As Single  'radiant measure of the geographical latitude/longitude
        Dim longit As Single
        Dim latit_sin, latit_cos, longit_sin, longit_cos As Single 'trigonometrical function values of latitude/longitude
        Dim dz As Single  'spatial difference between selected and actual site
        Dim dz_sin, dz_cos, llat_sin, llat_cos As Single
        Dim lat_i, lat_f, lon_i, lon_f As Short
        Dim dl_l, dl_p As Single
        Dim factor_bb As Single 'multiplier for amplification weighting
        Dim adh As Single 'spatial distance potential interpolation partners
        Dim stp(6) As String
        Dim prio_op(6) As Single
        Dim ttac_m(6) As Single
        Dim Greg_m(6, 4), Ereg_m(6, 4), Gradm_m(6, 4), temp_b(6, 4) As Single
        Dim temp_d, rain_g, m_temp_e, m_temp_offset, dr, dij As Single
        Dim nami(999) As String
        Dim pri_op(999) As Single
        Dim drnr As Single
        Dim difstatus As Boolean
        Dim Server As String
        Dim datenbank As String
        Server = userdir + "distributions.mdb"
        datenbank = "Provider=Microsoft.Jet.OleDb.4.0;Data Source=" + Server
        difstatus = False : m_c = 0 : dij = 0
        Dim myAccessConnection As System.Data.OleDb.OleDbConnection = Nothing
        Try ' contains interpolation of long-term means and long-term variability
            myAccessConnection = New System.Data.OleDb.OleDbConnection(datenbank)
            myAccessConnection.Open()
            SE = "SELECT * FROM ttsdac_0009"
            Dim myDataAdapter As New System.Data.OleDb.OleDbDataAdapter(SE, myAccessConnection)
            stations = New System.Data.DataTable("stations")
            myDataAdapter.Fill(stations)
            myAccessConnection.Close()

            ' First pass: a box of +/-10 degrees latitude and a longitude span widened by
            ' 1/cos(latitude), capped at 179. Only stations with a weighted distance below 1000
            ' are used.
            drnr = 1000
            lat_i = Fix(System.Math.Round(latitude - 10, 0))
            lat_f = Fix(System.Math.Round(latitude + 10, 0))
            If System.Math.Cos(latrad) > 0.01 Then
                dl_l = System.Math.Round(10 / System.Math.Cos(latrad), 0)
                If dl_l > 179 Then dl_l = 179
            Else
                dl_l = 179
            End If
            Do
                lon_i = Fix(System.Math.Round(longitude - dl_l, 0))
                lon_f = Fix(System.Math.Round(longitude + dl_l, 0))
                ' A span past 180 degrees is wrapped to the western side, and the filter then
                ' switches to OR so that stations on both sides of the date line match.
                If lon_f > 180 Then lon_f = lon_f - 360
                If lon_i < -180 Then lon_i = lon_i + 360
                If lon_i > lon_f Then
                    SE = "lat > " & lat_i & " and lat < " & lat_f & " and (lon > " & lon_i & " or lon < " & lon_f & ")"
                Else
                    SE = "lat > " & lat_i & " and lat < " & lat_f & " and lon > " & lon_i & " and lon < " & lon_f
                End If
                mynewrows = stations.Select(SE, "wmonr DESC")
                chosen_stations = 0
                If mynewrows.Length > 0 Then
                    For n = 0 To mynewrows.Length - 1
                        If Not IsDBNull(mynewrows(n).Item(4)) Then
                            latit = DGTORD * CSng((mynewrows(n).Item("lat")))
                            longit = DGTORD * CSng((mynewrows(n).Item("lon")))
                            longit_sin = System.Math.Sin(longit) : longit_cos = System.Math.Cos(longit)
                            llat_sin = System.Math.Sin(lonrad) : llat_cos = System.Math.Cos(lonrad)
                            latit_sin = System.Math.Sin(latit) : latit_cos = System.Math.Cos(latit)
                            dz_sin = System.Math.Sin(latrad)
                            dz_cos = System.Math.Cos(latrad)
                            ' Chord length between site and station on the unit sphere. 2 *
                            ' Asin(chord / 2) turns it into the central angle in radians.
                            dz = System.Math.Sqrt((latit_cos * longit_sin - dz_cos * llat_sin) ^ 2 + (latit_cos * longit_cos - dz_cos * llat_cos) ^ 2 + (latit_sin - dz_sin) ^ 2)
                            dl_p = 2 * System.Math.Asin(dz / 2)

                            If dl_p < 0 Then dl_p = -dl_p
                            If dl_p > System.Math.PI / 2 Then dl_p = dl_p - System.Math.PI / 2

                            ' Latitude differences are penalised. Example: 5 degrees apart near 45
                            ' degrees latitude gives 1 + 0.1 * 5 * 1.71 = 1.85.
                            factor_bb = 1 + 0.1 * System.Math.Abs(latrad - latit) * RDTODG * (1 + (latit_sin + dz_sin) / 2)

                            ' Great-circle km on a 6378 km radius. The altitude difference counts
                            ' one tenth, so 1000 in altitude weighs like 100 km. Example: 1 degree
                            ' apart (111 km) with 500 altitude difference gives about 122 before
                            ' factor_bb.
                            adh = factor_bb * System.Math.Sqrt((dl_p * 6378) ^ 2 + (0.1 * (mynewrows(n).Item("alt") - altitude)) ^ 2)
                        Else
                            Continue For
                        End If
                        ' A station within 5 of the site is taken as the site itself. Its values
                        ' are used unweighted and the routine ends here. This also keeps every
                        ' later dr above 0.
                        If adh <= 5 Then
                            stp(0) = mynewrows(n).Item("wmonr")
                            prio_op(0) = adh
                            actm = mynewrows(n).Item("ttac")
                            sdTMm(0) = CSng(mynewrows(n).Item("ttsds1"))
                            sdTMm(1) = CSng(mynewrows(n).Item("ttsds2"))
                            sdTMm(2) = CSng(mynewrows(n).Item("ttsds3"))
                            sdTMm(3) = CSng(mynewrows(n).Item("ttsds4"))
                            sdRMm(0) = CSng(mynewrows(n).Item("rrsdsc1"))
                            sdRMm(1) = CSng(mynewrows(n).Item("rrsdsc2"))
                            sdRMm(2) = CSng(mynewrows(n).Item("rrsdsc3"))
                            sdRMm(3) = CSng(mynewrows(n).Item("rrsdsc4"))
                            offMm(0) = CSng(mynewrows(n).Item("regras1"))
                            offMm(1) = CSng(mynewrows(n).Item("regras2"))
                            offMm(2) = CSng(mynewrows(n).Item("regras3"))
                            offMm(3) = CSng(mynewrows(n).Item("regras4"))
                            facMm(0) = CSng(mynewrows(n).Item("regrbs1"))
                            facMm(1) = CSng(mynewrows(n).Item("regrbs2"))
                            facMm(2) = CSng(mynewrows(n).Item("regrbs3"))
                            facMm(3) = CSng(mynewrows(n).Item("regrbs4"))

                            chosen_stations = 1
                            Exit Sub
                        Else
                            ' Candidates must lie inside drnr, so every dr below is between 0 and
                            ' 1 and every weight is positive.
                            If adh < drnr And chosen_stations < 1000 Then
                                chosen_stations += 1
                                nami(chosen_stations - 1) = mynewrows(n).Item("wmonr")
                                pri_op(chosen_stations - 1) = adh
                            End If
                        End If
                    Next n
                End If
                ' With more than five candidates, they are sorted by distance and only the nearest
                ' six are kept. With one to five, all are used in the order found.
                If chosen_stations > 5 Then
                    Dim pi(chosen_stations - 1) As Single
                    Dim mrns(chosen_stations - 1) As String
                    Array.Copy(pri_op, pi, chosen_stations)
                    Array.Copy(nami, mrns, chosen_stations)
                    Array.Sort(pi, mrns)
                    If chosen_stations > 6 Then chosen_stations = 6
                    Array.Copy(pi, prio_op, chosen_stations)
                    Array.Copy(mrns, stp, chosen_stations)
                    Exit Do
                End If
                If chosen_stations > 0 Then
                    Array.Copy(pri_op, prio_op, chosen_stations)
                    Array.Copy(nami, stp, chosen_stations)
                    Exit Do
                End If
                ' If nothing is found, the search widens once to +/-30 degrees and drnr 4000. A
                ' second empty pass throws 102, which the handler below turns into the fixed
                ' defaults.
                If drnr < 4000 Then
                    ' no stations were found.
                    drnr = 4000
                    lat_i = Fix(System.Math.Round(latitude - 30, 0))
                    lat_f = Fix(System.Math.Round(latitude + 30, 0))
                    If System.Math.Cos(latrad) > 0.01 Then
                        dl_l = System.Math.Round(30 / System.Math.Cos(latrad), 0)
                        If dl_l > 179 Then dl_l = 179
                    Else
                        dl_l = 179
                    End If
                Else
                    Throw New Exception("102")
                End If
            Loop
            ' Columns map to the same targets as in the single-station branch: ttsds to sdTMm,
            ' rrsdsc to sdRMm, regras to offMm and regrbs to facMm.
            For n = 0 To chosen_stations - 1
                SE = "wmonr = " & stp(n)
                mynewrows = stations.Select(SE, "wmonr DESC")
                If mynewrows.Length > 0 Then
                    ttac_m(n) = CSng((mynewrows(0).Item("ttac")))
                    Ereg_m(n, 0) = (mynewrows(0).Item("ttsds1"))
                    Ereg_m(n, 1) = (mynewrows(0).Item("ttsds2"))
                    Ereg_m(n, 2) = (mynewrows(0).Item("ttsds3"))
                    Ereg_m(n, 3) = (mynewrows(0).Item("ttsds4"))
                    Gradm_m(n, 0) = (mynewrows(0).Item("rrsdsc1"))
                    Gradm_m(n, 1) = (mynewrows(0).Item("rrsdsc2"))
                    Gradm_m(n, 2) = (mynewrows(0).Item("rrsdsc3"))
                    Gradm_m(n, 3) = (mynewrows(0).Item("rrsdsc4"))
                    Greg_m(n, 0) = (mynewrows(0).Item("regras1"))
                    Greg_m(n, 1) = (mynewrows(0).Item("regras2"))
                    Greg_m(n, 2) = (mynewrows(0).Item("regras3"))
                    Greg_m(n, 3) = (mynewrows(0).Item("regras4"))
                    temp_b(n, 0) = (mynewrows(0).Item("regrbs1"))
                    temp_b(n, 1) = (mynewrows(0).Item("regrbs2"))
                    temp_b(n, 2) = (mynewrows(0).Item("regrbs3"))
                    temp_b(n, 3) = (mynewrows(0).Item("regrbs4"))
                End If
            Next n
            ' Weights are ((1 - dr) / dr)^2, normalised by m_c. Example with drnr 1000: 100 km
            ' gives 81, 300 km gives 5.4, and 500 km gives 1, so the nearest stations dominate.
            For n = 0 To chosen_stations - 1
                dr = prio_op(n) / drnr
                m_c = m_c + ((1 - dr) ^ 2 / dr ^ 2)
            Next n

            For n = 0 To 3
                temp_d = 0 : rain_g = 0 : m_temp_e = 0 : m_temp_offset = 0
                For k = 0 To chosen_stations - 1
                    dr = prio_op(k) / drnr
                    m_b = ((1 - dr) ^ 2 / dr ^ 2 / m_c)
                    temp_d = temp_d + Ereg_m(k, n) * m_b
                    rain_g = rain_g + Gradm_m(k, n) * m_b
                    m_temp_e = m_temp_e + Greg_m(k, n) * m_b
                    m_temp_offset = m_temp_offset + temp_b(k, n) * m_b
                Next k
                sdTMm(n) = temp_d
                sdRMm(n) = rain_g
                offMm(n) = m_temp_e
                facMm(n) = m_temp_offset
            Next n
            ' autocorrelation of the monthly temperature deviations
            For k = 0 To chosen_stations - 1
                dr = prio_op(k) / drnr
                m_b = ((1 - dr) ^ 2 / dr ^ 2 / m_c)
                dij = dij + ttac_m(k) * m_b
            Next k
            ' actm is the weighted autocorrelation of monthly temperature anomalies used in
            ' calculate7_v.
            actm = dij
        Catch ex As Exception
            Dim msg As String = ex.Message
            If myAccessConnection IsNot Nothing Then myAccessConnection.Close()
            ' The defaults are used when the database cannot be read or no station is found. actm
            ' is not set here and keeps its previous value, or 0 on the first call.
            sdTMm(0) = 1.766 : sdRMm(0) = 29.671 : offMm(0) = 0 : facMm(0) = -0.002
            sdTMm(1) = 1.31 : sdRMm(1) = 31.447 : offMm(1) = 0 : facMm(1) = -2.77
            sdTMm(2) = 1.124 : sdRMm(2) = 37.214 : offMm(2) = 0 : facMm(2) = -6.391
            sdTMm(3) = 1.288 : sdRMm(3) = 34.987 : offMm(3) = 0 : facMm(3) = -2.143
        End Try
    End Sub

    Sub ghsd_interpolate()
        Dim n, k As Short
        Dim m_c As Single  'radial weighting coefficient for direct distance
        Dim m_b As Single  'weight of the single station
        Dim SE As String
        Dim stations As System.Data.DataTable  'data table for extracting information from the database
        Dim mynewrows() As System.Data.DataRow  'data rows successively extracted from the information database
        Dim chosen_stations As Short  'number of stations chosen for interpolation
        Dim latit As Single  'radiant measure of the geographical latitude/longitude
        Dim longit As Single
        Dim latit_sin, latit_cos, longit_sin, longit_cos As Single 'trigonometrical function values of latitude/longitude
        Dim dz As Single  'spatial difference between selected and actual site
        Dim dz_sin, dz_cos, llat_sin, llat_cos As Single
        Dim lat_i, lat_f, lon_i, lon_f As Short
        Dim dl_l, dl_p As Single
        Dim factor_bb As Single 'multiplier for amplification weighting
        Dim adh As Single 'spatial distance potential interpolation partners
        Dim stp(6) As String
        Dim prio_op(6) As Single
        Dim dr, m_temp_d, m_temp_e, m_temp_offset As Single

        Dim datenbank As String
        Dim Server As String
        Server = userdir + "distributions.mdb"
        datenbank = "Provider=Microsoft.Jet.OleDb.4.0;Data Source=" + Server
        Dim difstatus As Boolean
        Dim drnr As Single
        difstatus = False : m_c = 0
        Dim Gregl(6, 4), Gradl(6, 4), enerl(6, 4) As Single
        Dim nami(999) As String
        Dim pri_op(999) As Single
        Dim myAccessConnection As System.Data.OleDb.OleDbConnection = Nothing
        Try       ' contains interpolation of long-term means and long-term variability of driving density function for solar radiation
            myAccessConnection = New System.Data.OleDb.OleDbConnection(datenbank)
            myAccessConnection.Open()
            SE = "SELECT * FROM ghsdac_9605"
            Dim myDataAdapter As New System.Data.OleDb.OleDbDataAdapter(SE, myAccessConnection)
            stations = New System.Data.DataTable("stations")
            myDataAdapter.Fill(stations)
            myAccessConnection.Close()

            ' Radiation coefficients use a wider first pass: +/-20 degrees and drnr 2000. The
            ' second pass uses +/-50 degrees and drnr 4000, and if that also finds nothing the
            ' routine throws 103 and falls back to the defaults below.
            drnr = 2000
            lat_i = Fix(System.Math.Round(latitude - 20, 0))
            lat_f = Fix(System.Math.Round(latitude + 20, 0))
            If System.Math.Cos(latrad) > 0.01 Then
                dl_l = System.Math.Round(20 / System.Math.Cos(latrad), 0)
                If dl_l > 179 Then dl_l = 179
            Else
                dl_l = 179
            End If
            Do
                lon_i = Fix(System.Math.Round(longitude - dl_l, 0))
                lon_f = Fix(System.Math.Round(longitude + dl_l, 0))
                If lon_f > 180 Then lon_f = lon_f - 360
                If lon_i < -180 Then lon_i = lon_i + 360
                If lon_i > lon_f Then
                    SE = "lat > " & lat_i & " and lat < " & lat_f & " and (lon > " & lon_i & " or lon < " & lon_f & ")"
                Else
                    SE = "lat > " & lat_i & " and lat < " & lat_f & " and lon > " & lon_i & " and lon < " & lon_f
                End If
                mynewrows = stations.Select(SE, "wmonr DESC")
                chosen_stations = 0
                If mynewrows.Length > 0 Then
                    For n = 0 To mynewrows.Length - 1
                        If Not IsDBNull(mynewrows(n).Item(4)) Then
                            latit = DGTORD * CSng((mynewrows(n).Item("lat")))
                            longit = DGTORD * CSng((mynewrows(n).Item("lon")))
                            longit_sin = System.Math.Sin(longit) : longit_cos = System.Math.Cos(longit)
                            llat_sin = System.Math.Sin(lonrad) : llat_cos = System.Math.Cos(lonrad)
                            latit_sin = System.Math.Sin(latit) : latit_cos = System.Math.Cos(latit)
                            dz_sin = System.Math.Sin(latrad)
                            dz_cos = System.Math.Cos(latrad)
                            dz = System.Math.Sqrt((latit_cos * longit_sin - dz_cos * llat_sin) ^ 2 + (latit_cos * longit_cos - dz_cos * llat_cos) ^ 2 + (latit_sin - dz_sin) ^ 2)
                            dl_p = 2 * System.Math.Asin(dz / 2)

                            If dl_p < 0 Then
                                dl_p = -dl_p
                            End If
                            If dl_p > System.Math.PI / 2 Then
                                dl_p = dl_p - System.Math.PI / 2
                            End If
                            factor_bb = 1 + 0.1 * System.Math.Abs(latrad - latit) * RDTODG * (1 + (latit_sin + dz_sin) / 2)
                            adh = factor_bb * System.Math.Sqrt((dl_p * 6378) ^ 2 + (0.1 * (mynewrows(n).Item("alt") - altitude)) ^ 2)
                        Else
                            Continue For
                        End If
                        If adh <= 5 Then
                            stp(0) = mynewrows(n).Item("wmonr")
                            prio_op(0) = adh
                            sdGMm(0) = CSng(mynewrows(n).Item("sdGMm1"))
                            sdGMm(1) = CSng(mynewrows(n).Item("sdGMm2"))
                            sdGMm(2) = CSng(mynewrows(n).Item("sdGMm3"))
                            sdGMm(3) = CSng(mynewrows(n).Item("sdGMm4"))
                            offGMm(0) = CSng(mynewrows(n).Item("offGMm1"))
                            offGMm(1) = CSng(mynewrows(n).Item("offGMm2"))
                            offGMm(2) = CSng(mynewrows(n).Item("offGMm3"))
                            offGMm(3) = CSng(mynewrows(n).Item("offGMm4"))
                            facGMm(0) = CSng(mynewrows(n).Item("facGMm1"))
                            facGMm(1) = CSng(mynewrows(n).Item("facGMm2"))
                            facGMm(2) = CSng(mynewrows(n).Item("facGMm3"))
                            facGMm(3) = CSng(mynewrows(n).Item("facGMm4"))

                            chosen_stations = 1
                            Exit Sub
                        Else
                            If adh < drnr And chosen_stations < 1000 Then
                                chosen_stations += 1
                                nami(chosen_stations - 1) = mynewrows(n).Item("wmonr")
                                pri_op(chosen_stations - 1) = adh
                            End If
                        End If
                    Next n
                End If
                If chosen_stations > 5 Then
                    Dim pi(chosen_stations - 1) As Single
                    Dim mrns(chosen_stations - 1) As String
                    Array.Copy(pri_op, pi, chosen_stations)
                    Array.Copy(nami, mrns, chosen_stations)
                    Array.Sort(pi, mrns)
                    If chosen_stations > 6 Then
                        chosen_stations = 6
                    End If
                    Array.Copy(pi, prio_op, chosen_stations)
                    Array.Copy(mrns, stp, chosen_stations)
                    Exit Do
                End If
                If chosen_stations > 0 Then
                    Array.Copy(pri_op, prio_op, chosen_stations)
                    Array.Copy(nami, stp, chosen_stations)
                    Exit Do
                End If
                If drnr < 4000 Then
                    drnr = 4000
                    lat_i = Fix(System.Math.Round(latitude - 50, 0))
                    lat_f = Fix(System.Math.Round(latitude + 50, 0))
                    If System.Math.Cos(latrad) > 0.01 Then
                        dl_l = System.Math.Round(50 / System.Math.Cos(latrad), 0)
                        If dl_l > 179 Then dl_l = 179
                    Else
                        dl_l = 179
                    End If
                Else
                    ' no stations adequate
                    Throw New Exception("103")
                End If
            Loop

            ' Columns map as follows: sdGMm to Gradl, offGMm to Gregl and facGMm to enerl. They
            ' are combined with the same distance weights as in ttsd_interpolate.
            For n = 0 To chosen_stations - 1
                SE = "wmonr = " & stp(n)
                mynewrows = stations.Select(SE, "wmonr DESC")
                If mynewrows.Length > 0 Then
                    Gradl(n, 0) = (mynewrows(0).Item("sdGMm1"))
                    Gradl(n, 1) = (mynewrows(0).Item("sdGMm2"))
                    Gradl(n, 2) = (mynewrows(0).Item("sdGMm3"))
                    Gradl(n, 3) = (mynewrows(0).Item("sdGMm4"))
                    Gregl(n, 0) = (mynewrows(0).Item("offGMm1"))
                    Gregl(n, 1) = (mynewrows(0).Item("offGMm2"))
                    Gregl(n, 2) = (mynewrows(0).Item("offGMm3"))
                    Gregl(n, 3) = (mynewrows(0).Item("offGMm4"))
                    enerl(n, 0) = (mynewrows(0).Item("facGMm1"))
                    enerl(n, 1) = (mynewrows(0).Item("facGMm2"))
                    enerl(n, 2) = (mynewrows(0).Item("facGMm3"))
                    enerl(n, 3) = (mynewrows(0).Item("facGMm4"))

                End If
            Next n
            For k = 0 To chosen_stations - 1
                dr = prio_op(k) / drnr
                m_c = m_c + ((1 - dr) ^ 2 / dr ^ 2)
            Next k
            For n = 0 To 3
                m_temp_d = 0
                m_temp_e = 0 : m_temp_offset = 0
                For k = 0 To chosen_stations - 1
                    dr = prio_op(k) / drnr
                    m_b = ((1 - dr) ^ 2 / dr ^ 2 / m_c)
                    m_temp_d = m_temp_d + Gradl(k, n) * m_b
                    m_temp_e = m_temp_e + Gregl(k, n) * m_b
                    m_temp_offset = m_temp_offset + enerl(k, n) * m_b
                Next k
                sdGMm(n) = m_temp_d
                offGMm(n) = m_temp_e
                facGMm(n) = m_temp_offset
            Next n
        Catch ex As Exception
            Dim msg As String = ex.Message
            If myAccessConnection IsNot Nothing Then myAccessConnection.Close()
            ' Default seasonal radiation coefficients, used when the database or the station
            ' search fails.
            sdGMm(0) = 0.0905 : offGMm(0) = 0 : facGMm(0) = -0.00185
            sdGMm(1) = 0.0795 : offGMm(1) = 0 : facGMm(1) = -0.001115
            sdGMm(2) = 0.067 : offGMm(2) = 0 : facGMm(2) = -0.00099
            sdGMm(3) = 0.083 : offGMm(3) = 0 : facGMm(3) = -0.001005
        End Try

    End Sub

#Region "Variability adaption"
    Sub adapt_stol_hx()
        ' adaption of hourly values by class means of clearness index, variability and zenith angle
        Dim gh1_sum(12), gh2_sum(12), gh3_sum(12) As Single
        Dim bm1_sum(12), bm2_sum(12), bm3_sum(12) As Single
        Dim gh_sum(12), bm_sum(12) As Single
        Dim gh_cl(2, 4, 4, 4), n_gh_cl(2, 4, 4, 4) As Single
        Dim bm_cl(2, 4, 4, 4), n_bm_cl(2, 4, 4, 4) As Single
        Dim gh_dif(2, 4, 4, 4), bm_dif(2, 4, 4, 4) As Single
        Dim ktcl(2, 8783), vcl(2, 8783) As Single
        Dim ghv(2, 2) As Single
        Dim gcsv(2), zsv(2) As Single
        Dim varx, zcl As Single
        Dim z, mon, j, kt, vc, zc As Short
        Dim n_cl As Long
        Dim ofile As Short
        Dim BmaX As Single
        Dim gh_sum_m, bm_sum_m As Single

        ' monthly means of the three data sets
        z = 0
        gh1_sum(12) = 0 : gh2_sum(12) = 0 : gh3_sum(12) = 0
        bm1_sum(12) = 0 : bm2_sum(12) = 0 : bm3_sum(12) = 0
        For mon = 0 To 11
            gh1_sum(mon) = 0 : gh2_sum(mon) = 0 : gh3_sum(mon) = 0
            bm1_sum(mon) = 0 : bm2_sum(mon) = 0 : bm3_sum(mon) = 0
            dpm = DaysPerMonth(mon)
            For dofm = 0 To dpm - 1
                dofy = dofm + tnr(mon + 1, sy(mon + 1))
                For hi = 0 To 23
                    gh1_sum(mon) += gh1(z)
                    gh2_sum(mon) += gh2(z)
                    gh3_sum(mon) += gh3(z)
                    bm1_sum(mon) += bm1(z)
                    bm2_sum(mon) += bm2(z)
                    bm3_sum(mon) += bm3(z)
                    z += 1
                Next hi
            Next dofm
            gh1_sum(mon) /= dpm * 24
            gh2_sum(mon) /= dpm * 24
            gh3_sum(mon) /= dpm * 24
            bm1_sum(mon) /= dpm * 24
            bm2_sum(mon) /= dpm * 24
            bm3_sum(mon) /= dpm * 24
            gh1_sum(12) += gh1_sum(mon)
            gh2_sum(12) += gh2_sum(mon)
            gh3_sum(12) += gh3_sum(mon)
            bm1_sum(12) += bm1_sum(mon)
            bm2_sum(12) += bm2_sum(mon)
            bm3_sum(12) += bm3_sum(mon)
        Next mon
        gh1_sum(12) /= 12
        gh2_sum(12) /= 12
        gh3_sum(12) /= 12
        bm1_sum(12) /= 12
        bm2_sum(12) /= 12
        bm3_sum(12) /= 12

        ' classification of every hour
        z = 0
        For mon = 0 To 11
            dpm = DaysPerMonth(mon)
            For dofm = 0 To dpm - 1
                dofy = dofm + tnr(mon + 1, sy(mon + 1))
                SetDay(dofy)
                For hi = 0 To 23
                    SetHour(hi, True)
                    ' Variability needs the previous, current and next hour. Index 0 holds the
                    ' previous hour and index 2 the next hour. For hour 23 the next value is taken
                    ' from hour 0 of the following day, and SetDay is switched back afterwards so
                    ' that Zs and sinhs belong to the current day again.
                    Select Case hi
                        Case 0 To 22
                            SetHour(hi + 1, True)
                            ghv(0, 2) = gh1(z + 1)
                            ghv(1, 2) = gh2(z + 1)
                            ghv(2, 2) = gh3(z + 1)
                            gcsv(2) = Gcs(dofy, hi + 1)
                            zsv(2) = Zs
                        Case 23
                            SetDay(dofy + 1)
                            SetHour(0, True)
                            ' On the last day there is no following hour, so the current hour is
                            ' used as its own successor to stay inside the arrays.
                            If dofy < 365 Then
                                ghv(0, 2) = gh1(z + 1)
                                ghv(1, 2) = gh2(z + 1)
                                ghv(2, 2) = gh3(z + 1)
                                gcsv(2) = Gcs(dofy + 1, 0)
                            Else
                                ghv(0, 2) = gh1(z)
                                ghv(1, 2) = gh2(z)
                                ghv(2, 2) = gh3(z)
                                gcsv(2) = Gcs(dofy, hi)
                            End If
                            zsv(2) = Zs
                            SetDay(dofy)
                    End Select
                    SetHour(hi, True)
                    ghv(0, 1) = gh1(z)
                    ghv(1, 1) = gh2(z)
                    ghv(2, 1) = gh3(z)
                    gcsv(1) = Gcs(dofy, hi)
                    zsv(1) = Zs
                    ' 0.5235987 rad is 30 degrees, and CInt rounds to the nearest whole number.
                    ' Class 0 covers zenith angles below 15 degrees, 1 covers 15 to 45, 2 covers
                    ' 45 to 75, and 3 everything above. Example: 50 degrees gives 1.67, which is
                    ' class 2.
                    zcl = CInt(zsv(1) / 0.5235987)
                    If zcl < 0 Then zcl = 0
                    If zcl > 3 Then zcl = 3
                    If hs > 0 Then
                        For j = 0 To 2
                            varx = variability(ghv(j, 0), ghv(j, 1), ghv(j, 2), zsv(0), zsv(1), zsv(2), gcsv(0), gcsv(1), gcsv(2))
                            ' Variability and clearness index are binned in steps of 0.25 and held
                            ' in classes 0 to 4. Example: gh/Gcs = 0.4 gives 1.6, which is class
                            ' 2. Hours with Gcs 0 fall into class 0.
                            vcl(j, z) = CInt(varx / 0.25)
                            If Gcs(dofy, hi) > 0 Then
                                ktcl(j, z) = CInt(ghv(j, 1) / Gcs(dofy, hi) / 0.25)
                            Else
                                ktcl(j, z) = 0
                            End If
                            If ktcl(j, z) < 0 Then ktcl(j, z) = 0
                            If ktcl(j, z) > 4 Then ktcl(j, z) = 4
                            If vcl(j, z) < 0 Then vcl(j, z) = 0
                            If vcl(j, z) > 4 Then vcl(j, z) = 4
                            gh_cl(j, ktcl(j, z), vcl(j, z), zcl) += ghv(j, 1)
                            n_gh_cl(j, ktcl(j, z), vcl(j, z), zcl) += 1
                        Next j
                        bm_cl(0, ktcl(0, z), vcl(0, z), zcl) += bm1(z)
                        n_bm_cl(0, ktcl(0, z), vcl(0, z), zcl) += 1
                        bm_cl(1, ktcl(1, z), vcl(1, z), zcl) += bm2(z)
                        n_bm_cl(1, ktcl(1, z), vcl(1, z), zcl) += 1
                        bm_cl(2, ktcl(2, z), vcl(2, z), zcl) += bm3(z)
                        n_bm_cl(2, ktcl(2, z), vcl(2, z), zcl) += 1
                    End If
                    ghv(0, 0) = ghv(0, 1)
                    ghv(1, 0) = ghv(1, 1)
                    ghv(2, 0) = ghv(2, 1)
                    gcsv(0) = gcsv(1)
                    zsv(0) = zsv(1)
                    z += 1
                Next hi
            Next dofm
        Next mon

        ' class means and differences between the data sets
        Dim dgh_m(2), dbm_m(2) As Single
        For kt = 0 To 4
            For vc = 0 To 4
                For zc = 0 To 3
                    For j = 0 To 2
                        If n_gh_cl(j, kt, vc, zc) > 0 Then
                            gh_cl(j, kt, vc, zc) /= n_gh_cl(j, kt, vc, zc)
                        Else
                            gh_cl(j, kt, vc, zc) = 0
                        End If
                        If n_bm_cl(j, kt, vc, zc) > 0 Then
                            bm_cl(j, kt, vc, zc) /= n_bm_cl(j, kt, vc, zc)
                        Else
                            bm_cl(j, kt, vc, zc) = 0
                        End If
                    Next j
                    ' gh_dif(2) and bm_dif(2) are the class-mean differences of set 3 minus set 2.
                    ' Empty classes have a mean of 0, so their difference is 0 as well.
                    gh_dif(0, kt, vc, zc) = gh_cl(1, kt, vc, zc) - gh_cl(0, kt, vc, zc)
                    gh_dif(1, kt, vc, zc) = gh_cl(2, kt, vc, zc) - gh_cl(0, kt, vc, zc)
                    gh_dif(2, kt, vc, zc) = gh_cl(2, kt, vc, zc) - gh_cl(1, kt, vc, zc)
                    bm_dif(0, kt, vc, zc) = bm_cl(1, kt, vc, zc) - bm_cl(0, kt, vc, zc)
                    bm_dif(1, kt, vc, zc) = bm_cl(2, kt, vc, zc) - bm_cl(0, kt, vc, zc)
                    bm_dif(2, kt, vc, zc) = bm_cl(2, kt, vc, zc) - bm_cl(1, kt, vc, zc)
                    For j = 0 To 2
                        dgh_m(j) += gh_dif(j, kt, vc, zc)
                        dbm_m(j) += bm_dif(j, kt, vc, zc)
                    Next j
                    ' n_cl counts all 100 classes (5 x 5 x 4), empty ones included, so the mean
                    ' differences below are unweighted by class size.
                    n_cl += 1
                Next zc
            Next vc
        Next kt
        For j = 0 To 2
            dgh_m(j) /= n_cl
            dbm_m(j) /= n_cl
        Next j

        ' adaption of the hourly values
        z = 0
        gh_sum(12) = 0 : bm_sum(12) = 0
        For mon = 0 To 11
            gh_sum(mon) = 0 : bm_sum(mon) = 0
            dpm = DaysPerMonth(mon)
            For dofm = 0 To dpm - 1
                dofy = dofm + tnr(mon + 1, sy(mon + 1))
                SetDay(dofy)
                For hi = 0 To 23
                    SetHour(hi, True)
                    zcl = CInt(Zs / 0.5235987)
                    If zcl < 0 Then zcl = 0
                    If zcl > 3 Then zcl = 3
                    If Gh(dofy, hi) > 0 Then
                        ' Only hours with positive Gh are shifted. They are shifted by the set-3
                        ' minus set-2 difference of the class that set 1 falls into for that hour.
                        Gh(dofy, hi) = gh1(z) + gh_dif(2, ktcl(0, z), vcl(0, z), zcl)
                        Bm(dofy, hi) = bm1(z) + bm_dif(2, ktcl(0, z), vcl(0, z), zcl)
                    End If
                    If Gh(dofy, hi) < Gcs(dofy, hi) * 0.08 Then Gh(dofy, hi) = Gcs(dofy, hi) * 0.08
                    If Gh(dofy, hi) > Gcs(dofy, hi) * 1.15 Then Gh(dofy, hi) = Gcs(dofy, hi) * 1.15

                    If Bm(dofy, hi) < 0 Then
                        Bm(dofy, hi) = 0
                    Else
                        BmaX = Beam_max(sinhs)
                        If Bm(dofy, hi) > BmaX Then Bm(dofy, hi) = BmaX
                    End If
                    If sinhs > 0 Then
                        dh(dofy, hi) = Gh(dofy, hi) - Bm(dofy, hi) * sinhs
                    Else
                        dh(dofy, hi) = 0
                    End If
                    gh_sum(mon) += Gh(dofy, hi)
                    bm_sum(mon) += Bm(dofy, hi)
                    gh_sum_m += Gh(dofy, hi) - gh1(z)
                    bm_sum_m += Bm(dofy, hi) - bm1(z)
                    z += 1
                Next hi
            Next dofm
            gh_sum(mon) /= dpm * 24
            bm_sum(mon) /= dpm * 24
            gh_sum(12) += gh_sum(mon)
            bm_sum(12) += bm_sum(mon)
        Next mon
        gh_sum(12) /= 12
        bm_sum(12) /= 12
        gh_sum_m /= 8760
        bm_sum_m /= 8760
    End Sub

    Sub adapt_stol_h()
        Dim gh1_sum(12), gh2_sum(12), gh3_sum(12) As Single
        Dim bm1_sum(12), bm2_sum(12), bm3_sum(12) As Single
        Dim gcs_sum(12), bm_sum(12) As Single
        Dim z, mon As Short
        Dim indim(8783), ind(8783) As Short
        Dim ghw1(8783), bmw1(8783) As Single
        Dim fak1, fak2 As Single
        Dim BmaX As Single

        ' Calculate the monthly sums of the normal measured data
        z = 0
        gh1_sum(12) = 0 : gh2_sum(12) = 0 : gh3_sum(12) = 0
        bm1_sum(12) = 0 : bm2_sum(12) = 0 : bm3_sum(12) = 0
        For mon = 0 To 11
            gh1_sum(mon) = 0 : gh2_sum(mon) = 0 : gh3_sum(mon) = 0
            bm1_sum(mon) = 0 : bm2_sum(mon) = 0 : bm3_sum(mon) = 0
            dpm = DaysPerMonth(mon)
            For dofm = 0 To dpm - 1
                dofy = dofm + tnr(mon + 1, sy(mon + 1))
                For hi = 0 To 23
                    gh1_sum(mon) += gh1(z)
                    gh2_sum(mon) += gh2(z)
                    gh3_sum(mon) += gh3(z)
                    bm1_sum(mon) += bm1(z)
                    bm2_sum(mon) += bm2(z)
                    bm3_sum(mon) += bm3(z)
                    z += 1
                Next hi
            Next dofm
            gh1_sum(mon) /= dpm * 24
            gh2_sum(mon) /= dpm * 24
            gh3_sum(mon) /= dpm * 24
            bm1_sum(mon) /= dpm * 24
            bm2_sum(mon) /= dpm * 24
            bm3_sum(mon) /= dpm * 24
            gh1_sum(12) += gh1_sum(mon)
            gh2_sum(12) += gh2_sum(mon)
            gh3_sum(12) += gh3_sum(mon)
            bm1_sum(12) += bm1_sum(mon)
            bm2_sum(12) += bm2_sum(mon)
            bm3_sum(12) += bm3_sum(mon)
        Next mon
        gh1_sum(12) /= 12
        gh2_sum(12) /= 12
        gh3_sum(12) /= 12
        bm1_sum(12) /= 12
        bm2_sum(12) /= 12
        bm3_sum(12) /= 12

        For z = 0 To 8783
            indim(z) = z : ind(z) = z
        Next

        ' Sorting below is done in place. After this routine gh1, bm1, gh2, bm2, gh3 and bm3 stay
        ' in ascending rank order, not in time order. Only ghw1 and bmw1 keep time-ordered copies
        ' of set 1. indim and ind record the original hour index of each ranked gh1 and bm1 value,
        ' so gh1 and bm1 must not hold more than the 8784 elements of those index arrays.
        ghw1 = gh1.Clone()
        bmw1 = bm1.Clone()

        ' sort by rank in climatic sample
        Array.Sort(gh1, indim)
        Array.Sort(bm1, ind)

        Array.Sort(gh2)
        Array.Sort(bm2)
        Array.Sort(gh3)
        Array.Sort(bm3)

        ' Quantile mapping: at each rank z, the ratio of the ranked set-3 value to the ranked
        ' set-2 value scales the set-1 value of the same rank. Example: gh2 400, gh3 420 and gh1
        ' 500 give 500 * 1.05 = 525. The lowest 4000 ranks are not touched, so gh4 and bm4 keep
        ' whatever they already held there.
        For z = 4000 To 8783
            If gh2(z) > 0 Then
                fak1 = gh3(z) / gh2(z)
                gh4(z) = gh1(z) * fak1
            End If
            If bm2(z) > 0 Then
                fak2 = bm3(z) / bm2(z)
                bm4(z) = bm1(z) * fak2
            End If
        Next z

        ' invert rank by sorting again
        Array.Sort(indim, gh4)
        ' Sorting by the saved original index, here and in the gh4 sort above, returns gh4 and bm4
        ' to hour-of-year order, so index z below is the hour counter again.
        Array.Sort(ind, bm4)

        ' combine into a modern time series
        z = 0
        gcs_sum(12) = 0 : bm_sum(12) = 0
        For mon = 0 To 11
            gcs_sum(mon) = 0 : bm_sum(mon) = 0
            dpm = DaysPerMonth(mon)
            For dofm = 0 To dpm - 1
                dofy = dofm + tnr(mon + 1, sy(mon + 1))
                SetDay(dofy)
                For hi = 0 To 23
                    SetHour(hi, True)

                    ' Every adapted hour is held between 8% and 115% of the clear-sky value Gcs.
                    ' Hours where Gcs is 0 therefore end up at 0.
                    Gh(dofy, hi) = gh4(z)
                    If Gh(dofy, hi) < Gcs(dofy, hi) * 0.08 Then Gh(dofy, hi) = Gcs(dofy, hi) * 0.08
                    If Gh(dofy, hi) > Gcs(dofy, hi) * 1.15 Then Gh(dofy, hi) = Gcs(dofy, hi) * 1.15
                    Bm(dofy, hi) = bm4(z)

                    If Bm(dofy, hi) < 0 Then
                        Bm(dofy, hi) = 0
                    Else
                        BmaX = (Beam_max(sinhs))
                        If Bm(dofy, hi) > BmaX Then Bm(dofy, hi) = BmaX
                    End If
                    ' Diffuse is the remainder of global minus beam on the horizontal. Beam is
                    ' first held between 0 and Beam_max, so diffuse cannot exceed global.
                    If sinhs > 0 Then
                        dh(dofy, hi) = Gh(dofy, hi) - Bm(dofy, hi) * sinhs
                    Else
                        dh(dofy, hi) = 0
                    End If

                    z += 1

                    gcs_sum(mon) += Gh(dofy, hi)
                    bm_sum(mon) += Bm(dofy, hi)
                Next hi
            Next dofm
            gcs_sum(mon) /= dpm * 24
            bm_sum(mon) /= dpm * 24
            gcs_sum(12) += gcs_sum(mon)
            bm_sum(12) += bm_sum(mon)
        Next mon
        gcs_sum(12) /= 12
        bm_sum(12) /= 12
    End Sub

    Sub adapt_stol_d()
        Dim gh1_sum_mon(12), gh2_sum_mon(12), gh3_sum_mon(12) As Single
        Dim bm1_sum_mon(12), bm2_sum_mon(12), bm3_sum_mon(12) As Single
        Dim gh_sum(12), bm_sum(12) As Single
        Dim gh1_sum_d(365), gh2_sum_d(365), gh3_sum_d(365) As Single
        Dim bm1_sum_d(365), bm2_sum_d(365), bm3_sum_d(365) As Single
        Dim gh4_sum_d(365), bm4_sum_d(365) As Single
        Dim z, hcount, mon As Short
        Dim indim(365), ind(365) As Short
        Dim ghw1(365), bmw1(365) As Single
        Dim fij(365), ij(365) As Single
        Dim BmaX As Single

        ' Calculate the daily and monthly means of the measured data
        z = 0
        gh1_sum_mon(12) = 0 : gh2_sum_mon(12) = 0 : gh3_sum_mon(12) = 0
        bm1_sum_mon(12) = 0 : bm2_sum_mon(12) = 0 : bm3_sum_mon(12) = 0
        For mon = 0 To 11
            gh1_sum_mon(mon) = 0 : gh2_sum_mon(mon) = 0 : gh3_sum_mon(mon) = 0
            bm1_sum_mon(mon) = 0 : bm2_sum_mon(mon) = 0 : bm3_sum_mon(mon) = 0
            dpm = DaysPerMonth(mon)
            For dofm = 0 To dpm - 1
                dofy = dofm + tnr(mon + 1, sy(mon + 1))
                gh1_sum_d(dofy) = 0
                gh2_sum_d(dofy) = 0
                gh3_sum_d(dofy) = 0
                bm1_sum_d(dofy) = 0
                bm2_sum_d(dofy) = 0
                bm3_sum_d(dofy) = 0
                For hi = 0 To 23
                    gh1_sum_d(dofy) += gh1(z)
                    gh2_sum_d(dofy) += gh2(z)
                    gh3_sum_d(dofy) += gh3(z)
                    bm1_sum_d(dofy) += bm1(z)
                    bm2_sum_d(dofy) += bm2(z)
                    bm3_sum_d(dofy) += bm3(z)
                    z += 1
                Next hi
                gh1_sum_d(dofy) /= 24
                gh2_sum_d(dofy) /= 24
                gh3_sum_d(dofy) /= 24
                bm1_sum_d(dofy) /= 24
                bm2_sum_d(dofy) /= 24
                bm3_sum_d(dofy) /= 24
                gh1_sum_mon(mon) += gh1_sum_d(dofy)
                gh2_sum_mon(mon) += gh2_sum_d(dofy)
                gh3_sum_mon(mon) += gh3_sum_d(dofy)
                bm1_sum_mon(mon) += bm1_sum_d(dofy)
                bm2_sum_mon(mon) += bm2_sum_d(dofy)
                bm3_sum_mon(mon) += bm3_sum_d(dofy)
            Next dofm
            gh1_sum_mon(mon) /= dpm
            gh2_sum_mon(mon) /= dpm
            gh3_sum_mon(mon) /= dpm
            bm1_sum_mon(mon) /= dpm
            bm2_sum_mon(mon) /= dpm
            bm3_sum_mon(mon) /= dpm
            gh1_sum_mon(12) += gh1_sum_mon(mon)
            gh2_sum_mon(12) += gh2_sum_mon(mon)
            gh3_sum_mon(12) += gh3_sum_mon(mon)
            bm1_sum_mon(12) += bm1_sum_mon(mon)
            bm2_sum_mon(12) += bm2_sum_mon(mon)
            bm3_sum_mon(12) += bm3_sum_mon(mon)
        Next mon
        gh1_sum_mon(12) /= 12
        gh2_sum_mon(12) /= 12
        gh3_sum_mon(12) /= 12
        bm1_sum_mon(12) /= 12
        bm2_sum_mon(12) /= 12
        bm3_sum_mon(12) /= 12

        For z = 0 To 365
            indim(z) = z : ind(z) = z
        Next z

        ' These clones keep the time-ordered daily means of set 1 as the divisor for the hourly
        ' rescaling, because gh1_sum_d and bm1_sum_d are sorted in place below.
        ghw1 = gh1_sum_d.Clone()
        bmw1 = bm1_sum_d.Clone()

        ' sort by rank in climatic sample
        Array.Sort(gh1_sum_d, indim)
        Array.Sort(bm1_sum_d, ind)
        Array.Sort(gh2_sum_d)
        Array.Sort(bm2_sum_d)
        Array.Sort(gh3_sum_d)
        Array.Sort(bm3_sum_d)
        ' The same rank-wise mapping as for hours, applied to 366 daily means. If the ranked set-2
        ' day mean is not positive, gh4_sum_d stays 0 for that rank. That day's hours then drop to
        ' 0 and are lifted to the 8% clear-sky floor.
        For z = 0 To 365
            If gh2_sum_d(z) > 0 Then
                fij(z) = gh3_sum_d(z) / gh2_sum_d(z)
                gh4_sum_d(z) = gh1_sum_d(z) * fij(z)
            End If
            If bm2_sum_d(z) > 0 Then
                ij(z) = bm3_sum_d(z) / bm2_sum_d(z)
                bm4_sum_d(z) = bm1_sum_d(z) * ij(z)
            End If
        Next z

        ' invert rank by sorting again
        Array.Sort(indim, gh4_sum_d)
        Array.Sort(ind, bm4_sum_d)

        ' combine into a modern time series
        gh_sum(12) = 0 : bm_sum(12) = 0
        z = 0
        hcount = 0
        For mon = 0 To 11
            gh_sum(mon) = 0 : bm_sum(mon) = 0
            dpm = DaysPerMonth(mon)
            For dofm = 0 To dpm - 1
                dofy = dofm + tnr(mon + 1, sy(mon + 1))
                SetDay(dofy)
                For hi = 0 To 23
                    SetHour(hi, True)
                    If ghw1(z) > 0 Then
                        ' Scaling by the ratio of adapted to original daily mean keeps the hourly
                        ' shape of the day and moves only its level. Example: a day mean of 200
                        ' adapted to 220 multiplies every hour by 1.1.
                        Gh(dofy, hi) = gh4_sum_d(dofy) / ghw1(dofy) * Gh(dofy, hi)
                    Else
                        Gh(dofy, hi) = 0
                    End If
                    If Gh(dofy, hi) < Gcs(dofy, hi) * 0.08 Then Gh(dofy, hi) = 0.08 * Gcs(dofy, hi)
                    If Gh(dofy, hi) > Gcs(dofy, hi) * 1.15 Then Gh(dofy, hi) = 1.15 * Gcs(dofy, hi)
                    If bmw1(z) > 0 Then
                        Bm(dofy, hi) = bm4_sum_d(z) / bmw1(z) * Bm(dofy, hi)
                    Else
                        Bm(dofy, hi) = 0
                    End If

                    If Bm(dofy, hi) < 0 Then
                        Bm(dofy, hi) = 0
                    Else
                        BmaX = Beam_max(sinhs)
                        If Bm(dofy, hi) > BmaX Then Bm(dofy, hi) = BmaX
                    End If
                    If sinhs > 0 Then
                        dh(dofy, hi) = Gh(dofy, hi) - Bm(dofy, hi) * sinhs
                    Else
                        dh(dofy, hi) = 0
                    End If
                    hcount += 1
                    gh_sum(mon) += Gh(dofy, hi)
                    bm_sum(mon) += Bm(dofy, hi)
                Next hi
                ' In this routine z counts days, not hours; it advances once per day after the
                ' hour loop.
                z += 1
            Next dofm
            gh_sum(mon) /= dpm * 24
            bm_sum(mon) /= dpm * 24
            gh_sum(12) += gh_sum(mon)
            bm_sum(12) += bm_sum(mon)
        Next mon
        gh_sum(12) /= 12
        bm_sum(12) /= 12
    End Sub

    Sub adapt_stol_dx()
        Dim gh1_sum_mon(12), gh2_sum_mon(12), gh3_sum_mon(12) As Single
        Dim bm1_sum_mon(12), bm2_sum_mon(12), bm3_sum_mon(12) As Single
        Dim gh_sum(12), bm_sum(12) As Single
        Dim gh1_sum_d(365), gh2_sum_d(365), gh3_sum_d(365) As Single
        Dim bm1_sum_d(365), bm2_sum_d(365), bm3_sum_d(365) As Single
        Dim kt1_d(365), kt2_d(365), kt3_d(365) As Single
        Dim ghw1(365), ktw1(365) As Single
        Dim gh4_sum_d(365) As Single
        Dim indim(365), ind(365) As Short
        Dim z, mon As Short
        Dim gh_sum_m, bm_sum_m As Single
        Dim fak1 As Single
        Dim BmaX As Single
        Dim ofile As Short

        ' Calculate the daily and monthly means of the measured data
        z = 0
        gh1_sum_mon(12) = 0 : gh2_sum_mon(12) = 0 : gh3_sum_mon(12) = 0
        bm1_sum_mon(12) = 0 : bm2_sum_mon(12) = 0 : bm3_sum_mon(12) = 0
        For mon = 0 To 11
            gh1_sum_mon(mon) = 0 : gh2_sum_mon(mon) = 0 : gh3_sum_mon(mon) = 0
            bm1_sum_mon(mon) = 0 : bm2_sum_mon(mon) = 0 : bm3_sum_mon(mon) = 0
            dpm = DaysPerMonth(mon)
            For dofm = 0 To dpm - 1
                dofy = dofm + tnr(mon + 1, sy(mon + 1))
                gh1_sum_d(dofy) = 0
                gh2_sum_d(dofy) = 0
                gh3_sum_d(dofy) = 0
                bm1_sum_d(dofy) = 0
                bm2_sum_d(dofy) = 0
                bm3_sum_d(dofy) = 0
                For hi = 0 To 23
                    gh1_sum_d(dofy) += gh1(z)
                    gh2_sum_d(dofy) += gh2(z)
                    gh3_sum_d(dofy) += gh3(z)
                    bm1_sum_d(dofy) += bm1(z)
                    bm2_sum_d(dofy) += bm2(z)
                    bm3_sum_d(dofy) += bm3(z)
                    z += 1
                Next hi
                gh1_sum_d(dofy) /= 24
                gh2_sum_d(dofy) /= 24
                gh3_sum_d(dofy) /= 24
                bm1_sum_d(dofy) /= 24
                bm2_sum_d(dofy) /= 24
                bm3_sum_d(dofy) /= 24
                gh1_sum_mon(mon) += gh1_sum_d(dofy)
                gh2_sum_mon(mon) += gh2_sum_d(dofy)
                gh3_sum_mon(mon) += gh3_sum_d(dofy)
                bm1_sum_mon(mon) += bm1_sum_d(dofy)
                bm2_sum_mon(mon) += bm2_sum_d(dofy)
                bm3_sum_mon(mon) += bm3_sum_d(dofy)
            Next dofm
            gh1_sum_mon(mon) /= dpm
            gh2_sum_mon(mon) /= dpm
            gh3_sum_mon(mon) /= dpm
            bm1_sum_mon(mon) /= dpm
            bm2_sum_mon(mon) /= dpm
            bm3_sum_mon(mon) /= dpm
            gh1_sum_mon(12) += gh1_sum_mon(mon)
            gh2_sum_mon(12) += gh2_sum_mon(mon)
            gh3_sum_mon(12) += gh3_sum_mon(mon)
            bm1_sum_mon(12) += bm1_sum_mon(mon)
            bm2_sum_mon(12) += bm2_sum_mon(mon)
            bm3_sum_mon(12) += bm3_sum_mon(mon)
        Next mon
        gh1_sum_mon(12) /= 12
        gh2_sum_mon(12) /= 12
        gh3_sum_mon(12) /= 12
        bm1_sum_mon(12) /= 12
        bm2_sum_mon(12) /= 12
        bm3_sum_mon(12) /= 12

        ' daily clearness index relative to the maximum daily global radiation
        For mon = 0 To 11
            dpm = DaysPerMonth(mon)
            For dofm = 0 To dpm - 1
                dofy = dofm + tnr(mon + 1, sy(mon + 1))
                ' The daily clearness index is the daily mean relative to GHmaxDy. Days with
                ' GHmaxDy 0 get index 0, which avoids a division by zero.
                If GHmaxDy(dofy) <> 0 Then
                    kt1_d(dofy) = gh1_sum_d(dofy) / GHmaxDy(dofy)
                    kt2_d(dofy) = gh2_sum_d(dofy) / GHmaxDy(dofy)
                    kt3_d(dofy) = gh3_sum_d(dofy) / GHmaxDy(dofy)
                Else
                    kt1_d(dofy) = 0
                    kt2_d(dofy) = 0
                    kt3_d(dofy) = 0
                End If
            Next dofm
        Next mon

        For z = 0 To 365
            indim(z) = z : ind(z) = z
        Next z

        ghw1 = gh1_sum_d.Clone()
        ktw1 = kt1_d.Clone()

        ' sort by rank in climatic sample
        Array.Sort(kt1_d, indim)
        Array.Sort(kt2_d)
        Array.Sort(kt3_d)

        ' The ranked set-1 index is scaled by the set-3/set-2 ratio of the same rank. Ranks with a
        ' set-2 index that is not positive leave gh4_sum_d at 0.
        For z = 0 To 365
            If kt2_d(z) > 0 Then
                fak1 = kt3_d(z) / kt2_d(z)
                gh4_sum_d(z) = GHmaxDy(indim(z)) * kt1_d(z) * fak1
            End If
        Next z

        ' invert rank by sorting again
        Array.Sort(indim, gh4_sum_d)

        ' combine into a modern time series
        z = 0
        gh_sum(12) = 0 : bm_sum(12) = 0
        For mon = 0 To 11
            gh_sum(mon) = 0 : bm_sum(mon) = 0
            dpm = DaysPerMonth(mon)
            For dofm = 0 To dpm - 1
                dofy = dofm + tnr(mon + 1, sy(mon + 1))
                SetDay(dofy)

                For hi = 0 To 23
                    SetHour(hi, True)
                    If Gh(dofy, hi) > 0 Then
                        ' Global and beam get the same daily factor, which keeps the beam share of
                        ' each hour unchanged before the limits below.
                        Gh(dofy, hi) = gh4_sum_d(dofy) / ghw1(dofy) * Gh(dofy, hi)
                        Bm(dofy, hi) = gh4_sum_d(dofy) / ghw1(dofy) * bm1(z) + 0
                    End If
                    If Gh(dofy, hi) < Gcs(dofy, hi) * 0.08 Then Gh(dofy, hi) = Gcs(dofy, hi) * 0.08
                    If Gh(dofy, hi) > Gcs(dofy, hi) * 1.15 Then Gh(dofy, hi) = Gcs(dofy, hi) * 1.15

                    If Bm(dofy, hi) < 0 Then
                        Bm(dofy, hi) = 0
                    Else
                        BmaX = Beam_max(sinhs)
                        If Bm(dofy, hi) > BmaX Then Bm(dofy, hi) = BmaX
                    End If
                    If sinhs > 0 Then
                        dh(dofy, hi) = Gh(dofy, hi) - Bm(dofy, hi) * sinhs
                    Else
                        dh(dofy, hi) = 0
                    End If
                    gh_sum(mon) += Gh(dofy, hi)
                    bm_sum(mon) += Bm(dofy, hi)
                    gh_sum_m += Gh(dofy, hi) - gh1(z)
                    bm_sum_m += Bm(dofy, hi) - bm1(z)
                    z = z + 1
                Next hi
            Next dofm
            gh_sum(mon) /= dpm * 24
            bm_sum(mon) /= dpm * 24

            gh_sum(12) += gh_sum(mon)
            bm_sum(12) += bm_sum(mon)
        Next mon
        gh_sum(12) /= 12
        bm_sum(12) /= 12
        gh_sum_m /= 8760
        bm_sum_m /= 8760

    End Sub

    Sub adapt_stol_m()
        Dim gh1_sum_d(365), gh2_sum_d(365), gh3_sum_d(365) As Single
        Dim bm1_sum_d(365), bm2_sum_d(365), bm3_sum_d(365) As Single
        Dim gh1_sum_mon(12), gh2_sum_mon(12), gh3_sum_mon(12) As Single ' monthly means
        Dim bm1_sum_mon(12), bm2_sum_mon(12), bm3_sum_mon(12) As Single
        Dim gh1_sum_mon_m(12), gh2_sum_mon_m(12), gh3_sum_mon_m(12) As Single
        Dim bm1_sum_mon_m(12), bm2_sum_mon_m(12), bm3_sum_mon_m(12) As Single
        Dim gh1_ref(12), bm1_ref(12) As Single
        Dim gh4_sum_mon_m(12), bm4_sum_mon_m(12) As Single
        Dim gh_sum(12), bm_sum(12) As Single
        Dim indim_d(12), ind_d(12) As Short
        Dim z, hcount, mon As Short
        Dim fijm, ijm As Single
        Dim BmaX As Single

        ' Calculate the daily and monthly means of the measured data
        ' dim1 = global radiation, station average
        ' dim2 = global radiation, actual time period
        ' dim3 = global radiation, reference time period
        z = 0
        gh1_sum_mon(12) = 0 : gh2_sum_mon(12) = 0 : gh3_sum_mon(12) = 0
        bm1_sum_mon(12) = 0 : bm2_sum_mon(12) = 0 : bm3_sum_mon(12) = 0
        For mon = 0 To 11
            gh1_sum_mon(mon) = 0 : gh2_sum_mon(mon) = 0 : gh3_sum_mon(mon) = 0
            bm1_sum_mon(mon) = 0 : bm2_sum_mon(mon) = 0 : bm3_sum_mon(mon) = 0
            dpm = DaysPerMonth(mon)
            For dofm = 0 To dpm - 1
                dofy = dofm + tnr(mon + 1, sy(mon + 1))
                gh1_sum_d(dofy) = 0 : gh2_sum_d(dofy) = 0 : gh3_sum_d(dofy) = 0
                bm1_sum_d(dofy) = 0 : bm2_sum_d(dofy) = 0 : bm3_sum_d(dofy) = 0
                For hi = 0 To 23
                    gh1_sum_d(dofy) += gh1(z)
                    gh2_sum_d(dofy) += gh2(z)
                    gh3_sum_d(dofy) += gh3(z)
                    bm1_sum_d(dofy) += bm1(z)
                    bm2_sum_d(dofy) += bm2(z)
                    bm3_sum_d(dofy) += bm3(z)
                    z += 1
                Next hi
                gh1_sum_d(dofy) /= 24 : gh2_sum_d(dofy) /= 24 : gh3_sum_d(dofy) /= 24
                bm1_sum_d(dofy) /= 24 : bm2_sum_d(dofy) /= 24 : bm3_sum_d(dofy) /= 24
                gh1_sum_mon(mon) += gh1_sum_d(dofy) : gh2_sum_mon(mon) += gh2_sum_d(dofy)
                gh3_sum_mon(mon) += gh3_sum_d(dofy)
                bm1_sum_mon(mon) += bm1_sum_d(dofy) : bm2_sum_mon(mon) += bm2_sum_d(dofy)
                bm3_sum_mon(mon) += bm3_sum_d(dofy)
            Next dofm
            gh1_sum_mon(mon) /= dpm : gh2_sum_mon(mon) /= dpm : gh3_sum_mon(mon) /= dpm
            bm1_sum_mon(mon) /= dpm : bm2_sum_mon(mon) /= dpm : bm3_sum_mon(mon) /= dpm
            gh1_sum_mon(12) += gh1_sum_mon(mon) : gh2_sum_mon(12) += gh2_sum_mon(mon)
            gh3_sum_mon(12) += gh3_sum_mon(mon)
            bm1_sum_mon(12) += bm1_sum_mon(mon) : bm2_sum_mon(12) += bm2_sum_mon(mon)
            bm3_sum_mon(12) += bm3_sum_mon(mon)
        Next mon
        gh1_sum_mon(12) /= 12 : gh2_sum_mon(12) /= 12 : gh3_sum_mon(12) /= 12
        bm1_sum_mon(12) /= 12 : bm2_sum_mon(12) /= 12 : bm3_sum_mon(12) /= 12
        For z = 0 To 12
            indim_d(z) = z : ind_d(z) = z
        Next z
        ' These clones keep the time-ordered monthly means as reference divisors. The *_m copies
        ' are the ones sorted by rank.
        gh1_ref = gh1_sum_mon.Clone()
        bm1_ref = bm1_sum_mon.Clone()
        gh1_sum_mon_m = gh1_sum_mon.Clone()
        bm1_sum_mon_m = bm1_sum_mon.Clone()
        gh2_sum_mon_m = gh2_sum_mon.Clone()
        bm2_sum_mon_m = bm2_sum_mon.Clone()
        gh3_sum_mon_m = gh3_sum_mon.Clone()
        bm3_sum_mon_m = bm3_sum_mon.Clone()
        ' sort by rank in climatic sample
        Array.Sort(gh1_sum_mon_m, indim_d, 0, 12)
        Array.Sort(bm1_sum_mon_m, ind_d, 0, 12)

        Array.Sort(gh2_sum_mon_m, 0, 12)
        Array.Sort(bm2_sum_mon_m, 0, 12)
        Array.Sort(gh3_sum_mon_m, 0, 12)
        Array.Sort(bm3_sum_mon_m, 0, 12)
        ' Monthly quantile mapping: the ranked set-1 monthly mean is scaled by the set-3/set-2
        ' ratio at the same rank. Per the comments above, the sets are station average, actual
        ' period and reference period.
        For z = 0 To 12
            If gh2_sum_mon_m(z) > 0 Then
                fijm = gh3_sum_mon_m(z) / gh2_sum_mon_m(z)
                gh4_sum_mon_m(z) = gh1_sum_mon_m(z) * fijm
            End If
            If bm2_sum_mon_m(z) > 0 Then
                ijm = bm3_sum_mon_m(z) / bm2_sum_mon_m(z)
                bm4_sum_mon_m(z) = bm1_sum_mon_m(z) * ijm
            End If
        Next z
        ' invert rank by sorting again
        Array.Sort(indim_d, gh4_sum_mon_m)
        Array.Sort(ind_d, bm4_sum_mon_m)

        ' combine into a modern time series
        gh_sum(12) = 0 : bm_sum(12) = 0
        z = 0
        hcount = 0
        For mon = 0 To 11
            gh_sum(mon) = 0 : bm_sum(mon) = 0
            dpm = DaysPerMonth(mon)
            For dofm = 0 To dpm - 1
                dofy = dofm + tnr(mon + 1, sy(mon + 1))
                SetDay(dofy)
                For hi = 0 To 23
                    SetHour(hi, True)
                    ' Each hour of a month is scaled by the adapted-to-original monthly mean.
                    ' Example: 150 adapted to 165 multiplies every hour of that month by 1.1. A
                    ' reference mean that is not positive sets the hour to 0 before the clear-sky
                    ' floor.
                    If gh1_ref(mon) > 0 Then
                        Gh(dofy, hi) = gh4_sum_mon_m(mon) / gh1_ref(mon) * Gh(dofy, hi)
                    Else
                        Gh(dofy, hi) = 0
                    End If
                    If Gh(dofy, hi) < Gcs(dofy, hi) * 0.08 Then Gh(dofy, hi) = 0.08 * Gcs(dofy, hi)
                    If Gh(dofy, hi) > Gcs(dofy, hi) * 1.15 Then Gh(dofy, hi) = 1.15 * Gcs(dofy, hi)
                    If bm1_ref(mon) > 0 Then
                        Bm(dofy, hi) = bm4_sum_mon_m(mon) / bm1_ref(mon) * Bm(dofy, hi)
                    Else
                        Bm(dofy, hi) = 0
                    End If

                    If Bm(dofy, hi) < 0 Then
                        Bm(dofy, hi) = 0
                    Else
                        BmaX = Beam_max(sinhs)
                        If Bm(dofy, hi) > BmaX Then Bm(dofy, hi) = BmaX
                    End If
                    If sinhs > 0 Then
                        dh(dofy, hi) = Gh(dofy, hi) - Bm(dofy, hi) * sinhs
                    Else
                        dh(dofy, hi) = 0
                    End If
                    hcount += 1
                    gh_sum(mon) += Gh(dofy, hi)
                    bm_sum(mon) += Bm(dofy, hi)
                Next hi
                z += 1
            Next dofm
            gh_sum(mon) /= dpm * 24
            bm_sum(mon) /= dpm * 24
            gh_sum(12) += gh_sum(mon)
            bm_sum(12) += bm_sum(mon)
        Next mon
        gh_sum(12) /= 12
        bm_sum(12) /= 12
    End Sub

#End Region
End Module
