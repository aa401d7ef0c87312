' Converts hourly and per-minute module arrays into one array of minute rows covering a whole
' year. get_meteo_etu_min first stores its arguments and fixed defaults in module-level settings,
' limits the period choices and derives the base-period years. It then runs the calculation chain
' inside its own error handler. Next it walks every month, day, hour and minute, interpolating
' each hourly value linearly between neighbouring hours and taking per-minute values from bemi,
' ghmi and dhmi where they apply. It finishes by writing the base-period years and the annual
' figures, and a status code ends up in row 0 of the last column.
Imports System.Math
Imports System.Data.OleDb
Imports System.IO

Partial Public Module mnd_module1

    ''' <summary>
    ''' Builds one year of minute weather for the site as a 15 x 525602 array: columns 0 to 525599
    ''' hold the 525600 minutes of a 365-day year, column 525600 holds base-period years and column
    ''' 525601 holds annual figures, with the status code in row 0. Any exception not caught inside
    ''' returns the array as filled so far, with status -999 unless an error code is already set.
    ''' </summary>
    Private Function get_meteo_etu_min(ByVal lat As Single, ByVal lon As Single, ByVal alt As Single, ByVal tzone As Single, ByVal lage As Int16, _
                                       ByVal datapath As String, ByVal outpath As String, ByVal horname As String, ByVal period_TTX As Int16, ByVal period_GHX As Int16, _
                                       ByVal Ta_WiMoX As Int16, ByVal Ta_SoMoX As Int16, ByVal Gh_WiMoX As Int16, ByVal Gh_SoMoX As Int16, _
                                       ByVal Ta_extrX As Int16, ByVal gh_extrX As Int16, ByVal Ta_yearX As Int16, ByVal Gh_yearX As Int16, _
                                       ByVal randomseedX As Int16) As mnd_class1.f525602_15s
        ' These are fixed module-wide settings that the later calculation calls read; callers
        ' cannot change them through the arguments.
        timesys = 0 : SHHIF = False : SIndex = 0 : SName = "hott" : Fix_Albedo = -999
        STyp = 5 : Formattyp = 13 : TL_varied = True
        Tilt_model = 0 : diffuse_model = 0 : tempvariante = 0
        ' The year is fixed at 2005, so yearx Mod 4 = 1 and every sy entry is set to 0 below.
        yearx = 2005
        IZRMProv = -30 '-30 for auto choose or value (degree) if used measured winds turn to north
        gen_variante = 1 : option_tmy3 = False
        Dim f525602_15 As mnd_class1.f525602_15s
        Try
            ' Every cell is preset to -999, so any row, column or minute left unfilled after an
            ' early exit or a failure reads as missing.
            f525602_15.Initialize()
            For i As Long = 0 To 14
                For k As Long = 0 To 525601
                    f525602_15.fd(i, k) = -999
                Next k
            Next i
            datadir = datapath
            outputdir = outpath
            ' userdir is only filled from datapath when it is still empty, so a value set earlier
            ' in the module takes precedence when looking for the database file.
            If userdir = "" Then userdir = datapath
            If Not File.Exists(userdir & "dat2010pw.mdb") Then
                f525602_15.fd(0, 525601) = 12 ' no dat2010pw.mdb?
                ' Status 12 skips all calculation and returns the array as prefilled, with -999
                ' everywhere except that status cell.
                GoTo outp1
            End If
            latitude = lat : longitude = lon : altitude = alt
            ' An altitude of -999 or less means no altitude was given, so one is looked up from
            ' the coordinates instead.
            If altitude <= -999 Then altitude = Turbidity.Get_Altitude(latitude, longitude)
            ' Any zone of -12 or above is used as given; a smaller value, such as -99, makes the
            ' zone be computed from the coordinates.
            If tzone >= -12 Then
                IZzoneProv = tzone
            Else
                IZZone = InterPolation.calc_timezone(datadir, latitude, longitude)
                IZzoneProv = IZZone
            End If
            lokalProv = lage : SIndexProv = SIndex : STypProv = STyp : RandomSeed = randomseedX
            Sonne.Monatsname_dll()
            Sonne.DayNrofMonth_dll()
            FlAziDeg = 0 : FlNeigDeg = 0 : Chain_algorithms.check_orientation()
            Dim lw_corr As Single = Turbidity.TLxx_lr(datadir, 12, latitude, longitude)
            scenX = 0
            ' Only 0 and 1 are accepted; any other period selector, for example 5 or -1, falls
            ' back to 1.
            If period_GHX >= 0 And period_GHX <= 1 Then
                Period_AdaptionR = period_GHX
            Else
                Period_AdaptionR = 1
            End If
            If period_TTX >= 0 And period_TTX <= 1 Then
                Period_Adaption = period_TTX
            Else
                Period_Adaption = 1
            End If
            ' These base-period years are written again into column 525600 after the minute loop,
            ' so both places must change together.
            If Period_Adaption = 0 Then
                beginnPT = 1961 : endPT = 1990
            Else
                beginnPT = 2000 : endPT = 2009
            End If
            If Period_AdaptionR = 0 Then
                beginnPG = 1981 : endPG = 1990
            Else
                beginnPG = 1986 : endPG = 2005
            End If
            Ta_WiMo = Ta_WiMoX : Ta_SoMo = Ta_SoMoX : Gh_WiMo = Gh_WiMoX : Gh_SoMo = Gh_SoMoX
            Ta_extr = Ta_extrX : gh_extr = gh_extrX
            Ta_year = Ta_yearX : Gh_year = Gh_yearX
            If yearx Mod 4 = 0 Then
                For i As Long = 0 To 13
                    sy(i) = 1
                Next i
            Else
                For i As Long = 0 To 13
                    sy(i) = 0
                Next i
            End If
            InterPolation.set_location_params_dll()
            ' An empty name or "-999" leaves the horizon untouched, "auto" computes one, and any
            ' other name is read as a file under outputdir.
            If horname.Length > 0 Then
                If horname = "auto" Then
                    horizont.calc_horizonline()
                ElseIf horname = "-999" Then
                Else
                    horizont.HoriChoose(outputdir & horname)
                End If
            End If
            ' Status is set to 0 before the chain runs, so a non-zero code afterwards comes only
            ' from the handler below.
            f525602_15.fd(0, 525601) = 0
            ' A failure here is recorded but does not stop the minute loop; the loop still runs on
            ' whatever the module arrays hold at that point.
            Try
                Chain_algorithms.calculate_x()
                mngen.ktmin_gen2()
                mngen.diffuse_dirint()
            Catch ex As Exception
                ' A numeric exception message is taken as the status code, truncated by Fix, so a
                ' message of "7" stores 7.
                If IsNumeric(ex.Message) Then
                    f525602_15.fd(0, 525601) = Fix(ex.Message)
                Else
                    f525602_15.fd(0, 525601) = -999
                End If
            End Try
            ' jj is the minute of the year; it starts at -1 because it is incremented once at the
            ' start of each hour and once more for each minute after minute 0, so minute 0 of hour
            ' h gets jj = 60h and jj \ 60 gives the hour of the year.
            Dim jj As Long = -1
            Dim ta1, ff1, td1, IR1, IR2, pp1, PrecP, MEnext, RR, GH1, DH1 As Single
            Dim ta2, ff2, td2, IR3, IR4, pp2, PrecP1, ME1, RR1, GH2, DH2 As Single
            Dim taman, ffman, tdman, IR, CR, prsman, pptman, MEman, GH, RR2, DHman As Single
            ' If the twelve month lengths sum to 365, the loop writes 365 × 24 × 60 = 525600
            ' minutes, so jj ends at 525599.
            For imo As Int16 = 0 To 11
                dpm = Sonne.DaysPerMonth(imo)
                For dofm = 0 To dpm - 1
                    dofy = dofm + tnr(imo + 1, sy(imo + 1))
                    For hi = 0 To 23
                        jj += 1
                        ' The value for the following hour normally comes from the same day; at
                        ' hour 23 it comes from hour 0 of the next day, and on the last day the
                        ' current hour is reused, so the second half of that final hour stays
                        ' flat.
                        If hi < 23 Then
                            ta1 = ta(dofy, hi + 1) : ff1 = ff(dofy, hi + 1) : td1 = td(dofy, hi + 1) : IR1 = iru(dofy, hi + 1) : IR2 = ird(dofy, hi + 1) : pp1 = prs(dofy, hi + 1) : PrecP = ppt(dofy, hi + 1)
                            MEnext = bew(dofy, hi + 1) : RR = dd(dofy, hi + 1) : GH1 = ghlum(dofy, hi + 1) : DH1 = snt(jj \ 60 + 1)
                        ElseIf sy(1) = -1 Then
                            If dofy < 365 Then
                                ta1 = ta(dofy + 1, 0) : ff1 = ff(dofy + 1, 0) : td1 = td(dofy + 1, 0) : IR1 = iru(dofy + 1, 0) : IR2 = ird(dofy + 1, 0) : pp1 = prs(dofy + 1, 0) : PrecP = ppt(dofy + 1, 0)
                                MEnext = bew(dofy + 1, 0) : RR = dd(dofy + 1, 0) : GH1 = ghlum(dofy + 1, 0) : DH1 = snt(jj \ 60 + 1)
                            Else
                                ta1 = ta(dofy, hi) : ff1 = ff(dofy, hi) : td1 = td(dofy, hi) : IR1 = iru(dofy, hi) : IR2 = ird(dofy, hi) : pp1 = prs(dofy, hi) : PrecP = ppt(dofy, hi)
                                MEnext = bew(dofy, hi) : RR = dd(dofy, hi) : GH1 = ghlum(dofy, hi) : DH1 = snt(jj \ 60)
                            End If
                        Else
                            If dofy < 364 Then
                                ta1 = ta(dofy + 1, 0) : ff1 = ff(dofy + 1, 0) : td1 = td(dofy + 1, 0) : IR1 = iru(dofy + 1, 0) : IR2 = ird(dofy + 1, 0) : pp1 = prs(dofy + 1, 0) : PrecP = ppt(dofy + 1, 0)
                                MEnext = bew(dofy + 1, 0) : RR = dd(dofy + 1, 0) : GH1 = ghlum(dofy + 1, 0) : DH1 = snt(jj \ 60 + 1)
                            Else
                                ta1 = ta(dofy, hi) : ff1 = ff(dofy, hi) : td1 = td(dofy, hi) : IR1 = iru(dofy, hi) : IR2 = ird(dofy, hi) : pp1 = prs(dofy, hi) : PrecP = ppt(dofy, hi)
                                MEnext = bew(dofy, hi) : RR = dd(dofy, hi) : GH1 = ghlum(dofy, hi) : DH1 = snt(jj \ 60)
                            End If
                        End If
                        ' The value for the preceding hour comes from hour 23 of the previous day
                        ' at hour 0; on the first day the current hour is reused, so the first
                        ' half-hour of the year stays flat.
                        If hi > 0 Then
                            ta2 = ta(dofy, hi - 1) : ff2 = ff(dofy, hi - 1) : td2 = td(dofy, hi - 1) : IR3 = iru(dofy, hi - 1) : IR4 = ird(dofy, hi - 1) : pp2 = prs(dofy, hi - 1) : PrecP1 = ppt(dofy, hi - 1)
                            ME1 = bew(dofy, hi - 1) : RR1 = dd(dofy, hi - 1) : GH2 = ghlum(dofy, hi - 1) : DH2 = snt(jj \ 60 - 1)
                        ElseIf dofy > 0 Then
                            ta2 = ta(dofy - 1, 23) : ff2 = ff(dofy - 1, 23) : td2 = td(dofy - 1, 23) : IR3 = iru(dofy - 1, 23) : IR4 = ird(dofy - 1, 23) : pp2 = prs(dofy - 1, 23) : PrecP1 = ppt(dofy - 1, 23)
                            ME1 = bew(dofy - 1, 23) : RR1 = dd(dofy - 1, 23) : GH2 = ghlum(dofy - 1, 23) : DH2 = snt(jj \ 60 - 1)
                        Else
                            ta2 = ta(dofy, hi) : ff2 = ff(dofy, hi) : td2 = td(dofy, hi) : IR3 = iru(dofy, hi) : IR4 = ird(dofy, hi) : pp2 = prs(dofy, hi) : PrecP1 = ppt(dofy, hi)
                            ME1 = bew(dofy, hi) : RR1 = dd(dofy, hi) : GH2 = ghlum(dofy, hi) : DH2 = snt(jj \ 60)
                        End If
                        For minOfHour As Int16 = 0 To 59
                            If minOfHour > 0 Then jj = jj + 1
                            ' Each hourly value is treated as sitting at minute 30. For example,
                            ' at minute 45 the factor (45 - 30) / 60 = 0.25 moves the value a
                            ' quarter of the way toward the next hour, while at minute 0 the
                            ' factor -0.5 gives the midpoint between the previous and current
                            ' hours.
                            If minOfHour >= 30 Then
                                taman = (minOfHour - 30) / 60 * (ta1 - ta(dofy, hi)) + ta(dofy, hi)
                                ffman = (minOfHour - 30) / 60 * (ff1 - ff(dofy, hi)) + ff(dofy, hi)
                                tdman = (minOfHour - 30) / 60 * (td1 - td(dofy, hi)) + td(dofy, hi)
                                IR = (minOfHour - 30) / 60 * (IR1 - iru(dofy, hi)) + iru(dofy, hi)
                                CR = (minOfHour - 30) / 60 * (IR2 - ird(dofy, hi)) + ird(dofy, hi)
                                prsman = (minOfHour - 30) / 60 * (pp1 - prs(dofy, hi)) + prs(dofy, hi)
                                pptman = (minOfHour - 30) / 60 * (PrecP - ppt(dofy, hi)) + ppt(dofy, hi)
                                MEman = (minOfHour - 30) / 60 * (MEnext - bew(dofy, hi)) + bew(dofy, hi)
                                GH = (minOfHour - 30) / 60 * (GH1 - ghlum(dofy, hi)) + ghlum(dofy, hi)
                                ' The value read from dd is not interpolated: the next hour's
                                ' value is used from minute 30 onward, and the previous hour's
                                ' value before that.
                                RR2 = RR
                                DHman = (minOfHour - 30) / 60 * (DH1 - snt(jj \ 60)) + snt(jj \ 60)
                            Else
                                taman = (minOfHour - 30) / 60 * (ta(dofy, hi) - ta2) + ta(dofy, hi)
                                ffman = (minOfHour - 30) / 60 * (ff(dofy, hi) - ff2) + ff(dofy, hi)
                                tdman = (minOfHour - 30) / 60 * (td(dofy, hi) - td2) + td(dofy, hi)
                                IR = (minOfHour - 30) / 60 * (iru(dofy, hi) - IR3) + iru(dofy, hi)
                                CR = (minOfHour - 30) / 60 * (ird(dofy, hi) - IR4) + ird(dofy, hi)
                                prsman = (minOfHour - 30) / 60 * (prs(dofy, hi) - pp2) + prs(dofy, hi)
                                pptman = (minOfHour - 30) / 60 * (ppt(dofy, hi) - PrecP1) + ppt(dofy, hi)
                                MEman = (minOfHour - 30) / 60 * (bew(dofy, hi) - ME1) + bew(dofy, hi)
                                GH = (minOfHour - 30) / 60 * (ghlum(dofy, hi) - GH2) + ghlum(dofy, hi)
                                RR2 = RR1
                                DHman = (minOfHour - 30) / 60 * (snt(jj \ 60) - DH2) + snt(jj \ 60)
                            End If
                            ' A per-minute value from bemi is used only when it is not missing and
                            ' ghmi is positive for that minute; otherwise the interpolated hourly
                            ' value fills row 0.
                            If bemi(dofy, hi * 60 + minOfHour) > -999 And ghmi(dofy, hi * 60 + minOfHour) > 0 Then
                                f525602_15.fd(0, jj) = bemi(dofy, hi * 60 + minOfHour)
                            Else
                                f525602_15.fd(0, jj) = MEman
                            End If
                            f525602_15.fd(1, jj) = RR2
                            f525602_15.fd(2, jj) = ffman
                            f525602_15.fd(3, jj) = ffman * 0.97
                            ' Row 4 is never computed and keeps the missing marker.
                            f525602_15.fd(4, jj) = -999
                            f525602_15.fd(5, jj) = pptman
                            f525602_15.fd(6, jj) = prsman
                            f525602_15.fd(7, jj) = taman
                            f525602_15.fd(8, jj) = mnd_math.rhcalc(tdman, taman)
                            ' Row 9 is the difference ghmi minus dhmi for the same minute, while
                            ' row 10 holds dhmi itself.
                            f525602_15.fd(9, jj) = ghmi(dofy, hi * 60 + minOfHour) - dhmi(dofy, hi * 60 + minOfHour)
                            f525602_15.fd(10, jj) = dhmi(dofy, hi * 60 + minOfHour)
                            f525602_15.fd(11, jj) = GH
                            f525602_15.fd(12, jj) = IR
                            f525602_15.fd(13, jj) = CR
                            f525602_15.fd(14, jj) = DHman
                        Next minOfHour
                    Next hi
                Next dofm
            Next imo
            If Period_Adaption = 0 Then
                f525602_15.fd(0, 525600) = 1961 : f525602_15.fd(1, 525600) = 1990
            Else
                f525602_15.fd(0, 525600) = 2000 : f525602_15.fd(1, 525600) = 2009
            End If
            If Period_AdaptionR = 0 Then
                f525602_15.fd(2, 525600) = 1981 : f525602_15.fd(3, 525600) = 1990
            Else
                f525602_15.fd(2, 525600) = 1986 : f525602_15.fd(3, 525600) = 2005
            End If
            ' Index 12 of these arrays is read as the annual figure, after the month entries 0 to
            ' 11; row 13 of this column is not written and stays -999.
            f525602_15.fd(1, 525601) = bgi(12) : f525602_15.fd(2, 525601) = ddi(12) : f525602_15.fd(3, 525601) = ffi(12) : f525602_15.fd(4, 525601) = ppi(12) : f525602_15.fd(5, 525601) = rri(12)
            f525602_15.fd(6, 525601) = tti(12) : f525602_15.fd(7, 525601) = rhi(12) : f525602_15.fd(8, 525601) = bkmonth(12)
            If SHF Then f525602_15.fd(9, 525601) = dhhmonth(12) Else f525602_15.fd(9, 525601) = DhMonth(12)
            f525602_15.fd(10, 525601) = ghlumm(12)
            f525602_15.fd(11, 525601) = irumon(12) : f525602_15.fd(12, 525601) = irdmon(12)
            ' CInt of a Boolean in Visual Basic gives -1 for True and 0 for False, so row 14 holds
            ' -1 or 0.
            f525602_15.fd(14, 525601) = CInt(SHF)
        Catch ex As Exception
            ' Any status already set to a non-zero value, such as one from the inner handler, is
            ' kept; only a clean 0 is replaced by -999.
            If f525602_15.fd(0, 525601) = 0 Then f525602_15.fd(0, 525601) = -999
        End Try
' Both the missing-file exit and normal completion return through this label with whatever the
' array holds at that point.
outp1:
        Return f525602_15
    End Function

End Module
