' Loads a year of hourly weather data from a fixed-length binary file into the module's shared
' day-by-hour arrays, then builds daily and monthly statistics from them. ReadDry3 reads 1460
' records of 162 Short values, four records per day, with each record holding six hours of 27
' scaled-integer fields. It decodes these fields, fills several missing values (those at or below
' -990) from other fields where it can, and accumulates daily and monthly sums in the same pass.
' After the file is closed it turns those sums into daily means, monthly hourly means, annual
' values in slot 12 and mean wind directions, and then calls winddir_proportion. Any failure
' during reading closes the file and surfaces as an exception whose message is "104".
Imports System.Math
Imports System.IO
Partial Module InterPolation

#Region "GlobTemp"


    Friend Sub ReadDry3(ByVal Filenamein As String)
        Dim s1 As Short  'general loop counter
        Dim file As Short, doy As Short, month As Short, hour As Short, Day As Short
        Dim OnDay As Short, totalprec As Single
        ' Counts hours whose derived beam value had to be capped by Beam_max2.
        Dim nr As Long
        Dim BmMaximo As Single

        ' The 162 Shorts are 324 bytes, which matches the record length passed to FileOpen, so one
        ' FileGet fills the whole buffer. Static keeps the buffer alive between calls.
        Static KlimM(161) As Short
        ' Both arrays are local per-month counters. q1 counts hours with valid precipitation and
        ' later decides whether a monthly rain total is kept.
        Dim q1(13) As Short, i2(13) As Short
        nr = 0
        ' Slot 12 of each monthly array holds the annual value, which is built only after the
        ' twelve months are averaged.
        ffei(12) = 0
        ffni(12) = 0
        tti(12) = 0
        rhi(12) = 0
        ppi(12) = 0
        ghi(12) = 0
        ffi(12) = 0
        tdi(12) = 0
        tpsi(12) = 0
        bgi(12) = 0
        rri(12) = 0
        sdi(12) = 0
        q1(12) = 0

        'opens datafile Dry3
        file = FreeFile()

        Try
            FileOpen(file, Filenamein, OpenMode.Random, OpenAccess.Read, OpenShare.Default, 324)
            For month = 0 To 12 'resets monthly wind sums
                rdi(month) = 0
                ' The sentinels lie outside any plausible temperature, so the first real daily
                ' minimum or maximum replaces them.
                minti(month) = 50
                maxti(month) = -80
                tamindm(month) = 0
                tamaxdm(month) = 0
                ffei(month) = 0
                ffni(month) = 0
                tti(month) = 0
                rhi(month) = 0
                ppi(month) = 0
                ghi(month) = 0
                ffi(month) = 0
                tdi(month) = 0
                tpsi(month) = 0
                bgi(month) = 0
                rri(month) = 0
                sdi(month) = 0
                q1(month) = 0
                mxmon(month) = 0
                i2(month) = 0
            Next

            For Day = 0 To 365
                rhody(Day) = 0
            Next

            OnDay = 0
            ' Starting at -1 makes the first new-day branch produce doy 0.
            doy = -1

            ' OnDay is really the 1-based record number: 365 days times four records of six hours
            ' gives 1460 records and 24 hours per day.
            While OnDay < (365 * 4)
                OnDay = OnDay + 1
                ' Records 1, 5, 9, … start a new day. Daily counters are reset here, before the
                ' first six hours of that day are decoded.
                If OnDay Mod 4 = 1 Then
                    doy = doy + 1
                    Call SetDay(doy)
                    hour = 0
                    taday(doy) = 0
                    ghdm(doy) = 0
                    month = 0

                    ' The thresholds are cumulative day counts of a non-leap year. For example,
                    ' doy 59 gives 60, which exceeds 59 but not 90, so month becomes 2.
                    Select Case doy + 1
                        Case Is <= 31
                            month = 0
                        Case Is <= 59
                            month = 1
                        Case Is <= 90
                            month = 2
                        Case Is <= 120
                            month = 3
                        Case Is <= 151
                            month = 4
                        Case Is <= 181
                            month = 5
                        Case Is <= 212
                            month = 6
                        Case Is <= 243
                            month = 7
                        Case Is <= 273
                            month = 8
                        Case Is <= 304
                            month = 9
                        Case Is <= 334
                            month = 10
                        Case Is <= 366
                            month = 11
                    End Select


                    ' These running monthly min, max and sum values are reset and rebuilt from
                    ' taminday and tamaxday after the file is read, so only the rdi count made
                    ' here carries through.
                    If doy > 0 Then
                        If totalprec > 10 Then
                            rdi(month) = rdi(month) + 1
                        End If


                        If taminday(doy) < minti(month) Then
                            minti(month) = taminday(doy)
                        End If


                        If tamaxday(doy) > maxti(month) Then
                            maxti(month) = tamaxday(doy)
                        End If


                        tamindm(month) = tamindm(month) + taminday(doy)
                        tamaxdm(month) = tamaxdm(month) + tamaxday(doy)


                    End If



                    ' The previous day's precipitation has just been tested above, so it can now
                    ' be cleared for the new day.
                    totalprec = 0
                    taminday(doy) = 60
                    tamaxday(doy) = -80

                End If

                '***
                FileGet(file, KlimM, OnDay)

                ' Field k of hour block s1 sits at index s1*27 + k - 1. For example, temperature
                ' (field 3) of the third block (s1 = 2) is at index 56. Most fields are stored in
                ' tenths.
                For s1 = 0 To 5
                    Call SetHour(hour, True)
                    FFE(doy, hour) = KlimM((1 + s1 * 27) - 1) / 10
                    FFN(doy, hour) = KlimM((2 + s1 * 27) - 1) / 10
                    ta(doy, hour) = KlimM((3 + s1 * 27) - 1) / 10
                    rh(doy, hour) = KlimM((4 + s1 * 27) - 1) / 10
                    prs(doy, hour) = KlimM((5 + s1 * 27) - 1) / 10
                    ' Values at or below -990 mark a missing reading and are stored as -999
                    ' instead of being scaled.
                    If KlimM((6 + s1 * 27) - 1) > -990 Then ppt(doy, hour) = KlimM((6 + s1 * 27) - 1) / 10 _
                    Else ppt(doy, hour) = -999
                    Gh(doy, hour) = KlimM((7 + s1 * 27) - 1)

                    ' Negative global radiation, including missing codes, is clamped to 0, so Gh
                    ' never carries -999 from here on.
                    If Gh(doy, hour) < 0 Then Gh(doy, hour) = 0

                    ird(doy, hour) = KlimM((8 + s1 * 27) - 1)
                    sd(doy, hour) = -999
                    ff(doy, hour) = KlimM((9 + s1 * 27) - 1) / 10
                    td(doy, hour) = KlimM((10 + s1 * 27) - 1) / 10
                    irv(doy, hour) = KlimM((11 + s1 * 27) - 1)
                    hi = hour


                    bew(doy, hour) = KlimM((12 + s1 * 27) - 1)
                    GkHel(0, doy, hour) = KlimM((7 + s1 * 27) - 1)
                    GkHel(1, doy, hour) = KlimM((13 + s1 * 27) - 1)
                    GkHel(2, doy, hour) = KlimM((14 + s1 * 27) - 1)
                    GkHel(3, doy, hour) = KlimM((15 + s1 * 27) - 1)
                    GkHel(4, doy, hour) = KlimM((16 + s1 * 27) - 1)
                    dh(doy, hour) = KlimM((17 + s1 * 27) - 1)
                    ' When the file has no beam value, beam is derived from global minus diffuse
                    ' divided by sinhs. For example, Gh 500, dh 100 and sinhs 0.5 give 800. If
                    ' Beam_max2 returns 700, beam becomes 700 and dh is rewritten to 500 - 350 =
                    ' 150, so that Gh = dh + Bm*sinhs still holds.
                    If KlimM((18 + s1 * 27) - 1) > -990 Then
                        Bm(doy, hour) = KlimM((18 + s1 * 27) - 1)
                    Else
                        If dh(doy, hour) > -990 And Gh(doy, hour) > -990 Then
                            If sinhs > 0.001 And (Gh(doy, hour) - dh(doy, hour)) >= 1 Then 'see function solang for the determination of sinhs
                                Bm(doy, hour) = (Gh(doy, hour) - dh(doy, hour)) / sinhs
                                BmMaximo = Beam_max2(Gh(doy, hour), sinhs, Gcs(doy, hour), gdif(doy, hour))
                                If Bm(doy, hour) > BmMaximo Then
                                    Bm(doy, hour) = BmMaximo
                                    dh(doy, hour) = Gh(doy, hour) - BmMaximo * sinhs
                                    nr = nr + 1
                                End If
                            Else
                                Bm(doy, hour) = 0
                            End If
                        Else
                            Bm(doy, hour) = -999
                        End If
                    End If
                    DkHel(doy, hour) = dh(doy, hour)
                    BnHel(doy, hour) = Bm(doy, hour)
                    ' For this field any negative value counts as missing, not only values at or
                    ' below -990.
                    If KlimM((19 + s1 * 27) - 1) >= 0 Then ffx(doy, hour) = KlimM((19 + s1 * 27) - 1) / 10 _
                        Else ffx(doy, hour) = -999
                    If KlimM((20 + s1 * 27) - 1) > -990 Then tgrd(doy, hour) = KlimM((20 + s1 * 27) - 1) / 10 _
                        Else tgrd(doy, hour) = -999

                    ' Values above 1 are taken as percent and scaled to a fraction. Values of 1 or
                    ' less, including missing codes, are stored unchanged.
                    If KlimM((21 + s1 * 27) - 1) > 1 Then albedo(doy, hi) = KlimM((21 + s1 * 27) - 1) / 100 _
                        Else albedo(doy, hi) = KlimM((21 + s1 * 27) - 1)
                    If KlimM((22 + s1 * 27) - 1) > -990 Then ehx(doy, hour) = KlimM((22 + s1 * 27) - 1) / 100 _
                        Else ehx(doy, hour) = -999
                    If KlimM((23 + s1 * 27) - 1) > -990 Then epy(doy, hour) = KlimM((23 + s1 * 27) - 1) / 10 _
                        Else epy(doy, hour) = -999

                    mx(doy, hour) = KlimM((24 + s1 * 27) - 1) / 100

                    ' A negative stored mixing ratio is rebuilt from dew point and pressure using
                    ' 622·e/(p − e), with e taken from ep at the dew point.
                    If td(doy, hour) > -990 And mx(doy, hour) < 0 And prs(doy, hour) > -990 Then
                        mx(doy, hi) = 622 * ep(td(doy, hi)) / (prs(doy, hi) - ep(td(doy, hi)))
                    End If

                    If KlimM((25 + s1 * 27) - 1) > -990 Then tatf(doy, hour) = KlimM((25 + s1 * 27) - 1) / 10 Else _
                        tatf(doy, hour) = Tpsychro(ta(doy, hour), td(doy, hour), prs(doy, hour))

                    ' Missing epy is computed from temperature and mixing ratio as aaa·ta +
                    ' (mx/1000)·(2500.5 + bbb·ta). The temperature polynomials aaa and bbb are
                    ' used exactly as written.
                    If epy(doy, hour) < -990 Then
                        If ta(doy, hi) > -900 And mx(doy, hi) > -900 Then
                            Dim aaa As Single, bbb As Single
                            aaa = 5.240699000000001E-13 * ta(doy, hi) ^ 4 - 2.979734E-10 * ta(doy, hi) ^ 3 + 1.7296299999999999E-07 * ta(doy, hi) ^ 2 + 1.0105100000000001E-05 * ta(doy, hi) + 1.066156
                            bbb = 8.402695100000001E-08 * ta(doy, hi) ^ 2 + 0.00022325979000000003 * ta(doy, hi) + 1.8369061
                            epy(doy, hour) = aaa * ta(doy, hi) + mx(doy, hi) / 1000 * (2500.5 + bbb * ta(doy, hi))
                        End If
                    End If 'dampfdruck

                    'ydry Y-day of dry hour interpolation
                    If hour = 12 And (doy - tnr(month + 1, sy(month + 1))) = 1 Then ydry(month) = KlimM((26 + s1 * 27) - 1)
                    dd(doy, hi) = KlimM((27 + s1 * 27) - 1)

                    taday(doy) = taday(doy) + ta(doy, hour)


                    ghdm(doy) = ghdm(doy) + Gh(doy, hour)
                    If ta(doy, hour) < taminday(doy) Then taminday(doy) = ta(doy, hour)
                    If ta(doy, hour) > tamaxday(doy) Then tamaxday(doy) = ta(doy, hour)
                    rhody(doy) = rhody(doy) + albedo(doy, hi)

                    ' Every hourly ppt is added here, whereas the monthly rri sum below takes only
                    ' non-negative hours.
                    totalprec = totalprec + ppt(doy, hour)

                    ffei(month) = ffei(month) + FFE(doy, hour)
                    ffni(month) = ffni(month) + FFN(doy, hour)
                    tti(month) = tti(month) + ta(doy, hour)
                    rhi(month) = rhi(month) + rh(doy, hour)
                    ppi(month) = ppi(month) + prs(doy, hour)
                    ghi(month) = ghi(month) + Gh(doy, hour)
                    ffi(month) = ffi(month) + ff(doy, hour)
                    tdi(month) = tdi(month) + td(doy, hour)
                    tpsi(month) = tpsi(month) + tatf(doy, hour)
                    bgi(month) = bgi(month) + bew(doy, hour)
                    mxmon(month) = mxmon(month) + mx(doy, hour)
                    irdmon(month) = irdmon(month) + ird(doy, hour)
                    irvmon(month) = irvmon(month) + irv(doy, hour)
                    ' Only hours with valid precipitation enter the monthly total, and q1 counts
                    ' them for the coverage test after the file is read.
                    If ppt(doy, hour) >= 0 Then
                        rri(month) = rri(month) + ppt(doy, hour)
                        q1(month) = q1(month) + 1
                    End If

                    sdi(month) = -999

                    i2(month) = i2(month) + 1
                    hour = hour + 1
                Next

            End While
            ' The new-day branch only tests the previous day when the next day begins, so the last
            ' day of the year is tested here instead.
            If totalprec > 10 Then
                rdi(month) = rdi(month) + 1
            End If

            Dim ifile() As Integer
            ReDim ifile(0)
            ifile(0) = file
            FileClose(ifile)
            ' All-zero radiation and temperature sums for February, July and October are treated
            ' as an empty dataset. The resulting exception is caught just below and replaced by
            ' "104".
            If ghi(1) = 0 And ghi(6) = 0 And ghi(9) = 0 And tti(1) = 0 And tti(6) = 0 And tti(9) = 0 Then
                Throw New Exception("No TMY3 dataset found. Please download file from www.meteonorm.com; filename: " & SKuerzel + "dry3.rdm")
            End If
        Catch ex As Exception
            ' Every failure, including the dataset check above, closes the file handle and is
            ' rethrown with the fixed message "104", so the original text is not passed on.
            Dim any As String
            any = ex.Message
            Dim ifile() As Integer
            ReDim ifile(0)
            ifile(0) = file
            FileClose(ifile)
            Throw New Exception("104")

        End Try

        'calculate monthly averages*****

        For month = 0 To 11
            ' Monthly min, max and mean daily extremes are rebuilt from the daily arrays, using
            ' tnr for the first day of each month and DaysPerMonth for its length.
            tamindm(month) = 0
            tamaxdm(month) = 0
            minti(month) = 50
            maxti(month) = -50
            For dofm = 0 To (DaysPerMonth(month) - 1)
                Day = dofm + tnr(month + 1, sy(month + 1))

                If taminday(Day) < minti(month) Then minti(month) = taminday(Day)
                If tamaxday(Day) > maxti(month) Then maxti(month) = tamaxday(Day)
                tamindm(month) = tamindm(month) + taminday(Day)
                tamaxdm(month) = tamaxdm(month) + tamaxday(Day)
            Next dofm


            ' Dividing by the day count turns the sums into means of the daily minima and maxima.
            tamindm(month) = tamindm(month) / DaysPerMonth(month)
            tamaxdm(month) = tamaxdm(month) / DaysPerMonth(month)
        Next month


        ' The loop also covers index 365, so the arrays must have 366 entries.
        For Day = 0 To 365

            ' Each day has exactly 24 decoded hours, so the daily sums become hourly means.
            taday(Day) = taday(Day) / 24
            ghdm(Day) = ghdm(Day) / 24
            ' ktdy is the ratio of mean global radiation to GHmaxDy. It is set to 0 when GHmaxDy
            ' is not positive, which avoids a division by zero.
            If GHmaxDy(Day) > 0 Then ktdy(Day) = ghdm(Day) / GHmaxDy(Day) Else ktdy(Day) = 0
            If rhody(Day) > 0 Then rhody(Day) = rhody(Day) / 24 Else rhody(Day) = -999
        Next Day

        rdi(12) = 0
        For month = 0 To 11
            rdi(12) = rdi(12) + rdi(month)

            ' Each month's sum is divided by its number of hours. For example, January gives 31·24
            ' = 744.
            ffei(month) = ffei(month) / (DaysPerMonth(month) * 24)
            ffni(month) = ffni(month) / (DaysPerMonth(month) * 24)
            tti(month) = tti(month) / (DaysPerMonth(month) * 24)
            rhi(month) = rhi(month) / (DaysPerMonth(month) * 24)
            ppi(month) = ppi(month) / (DaysPerMonth(month) * 24)
            ghi(month) = ghi(month) / (DaysPerMonth(month) * 24)
            ffi(month) = ffi(month) / (DaysPerMonth(month) * 24)
            tdi(month) = tdi(month) / (DaysPerMonth(month) * 24)
            tpsi(month) = tpsi(month) / (DaysPerMonth(month) * 24)
            mxmon(month) = mxmon(month) / (DaysPerMonth(month) * 24)
            irdmon(month) = irdmon(month) / (DaysPerMonth(month) * 24)
            irvmon(month) = irvmon(month) / (DaysPerMonth(month) * 24)

            ' The rain sum is kept as a monthly total, not a mean, and only when more than 300
            ' hours had valid precipitation. Otherwise it is marked -999.
            If q1(month) > 300 Then
                rri(month) = rri(month)
            Else
                rri(month) = -999
            End If

            If bgi(month) < 0 Then
                bgi(month) = -999
            Else
                bgi(month) = bgi(month) / (DaysPerMonth(month) * 24)
            End If
            sdi(month) = -999

            ' Annual slot 12 collects the monthly means and divides by 12 after the loop, so every
            ' month has equal weight whatever its length.
            ffei(12) = ffei(12) + ffei(month)
            ffni(12) = ffni(12) + ffni(month)
            tti(12) = tti(12) + tti(month)
            rhi(12) = rhi(12) + rhi(month)
            ppi(12) = ppi(12) + ppi(month)
            ghi(12) = ghi(12) + ghi(month)
            ffi(12) = ffi(12) + ffi(month)
            tdi(12) = tdi(12) + tdi(month)
            tpsi(12) = tpsi(12) + tpsi(month)
            mxmon(12) = mxmon(12) + mxmon(month)
            irdmon(12) = irdmon(12) + irdmon(month)
            irvmon(12) = irvmon(12) + irvmon(month)

            bgi(12) = -999
            ' rri(12) becomes the annual sum of the monthly totals rather than a mean.
            rri(12) = rri(12) + rri(month)
            sdi(12) = -999


            ' Mean wind direction comes from the mean east and north components. For example, E =
            ' -1 and N = 1 gives atan(-1) = -45°, so 270 + 45 = 315. If both components are 0, ddi
            ' is left unchanged.
            If ffei(month) > 0 Then
                ddi(month) = 90 - RDTODG * System.Math.Atan(ffni(month) / ffei(month))
            ElseIf ffei(month) < 0 Then
                ddi(month) = 270 - RDTODG * System.Math.Atan(ffni(month) / ffei(month))
            ElseIf ffni(month) > 0 Then
                ddi(month) = 360
            ElseIf ffni(month) < 0 Then
                ddi(month) = 180
            End If


        Next
        ffei(12) = ffei(12) / 12
        ffni(12) = ffni(12) / 12
        tti(12) = tti(12) / 12
        rhi(12) = rhi(12) / 12
        ppi(12) = ppi(12) / 12
        ghi(12) = ghi(12) / 12
        ffi(12) = ffi(12) / 12
        tdi(12) = tdi(12) / 12
        tpsi(12) = tpsi(12) / 12
        mxmon(12) = mxmon(12) / 12
        irdmon(12) = irdmon(12) / 12
        irvmon(12) = irvmon(12) / 12

        bgi(12) = -999
        sdi(12) = -999

        ' The annual direction uses the same quadrant rule as the monthly directions whenever the
        ' annual mean speed is positive.
        If ffi(12) <= 0 Then
            ddi(12) = (ddi(12) = (ddi(12) / 12))
        ElseIf ffei(12) > 0 Then
            ddi(12) = 90 - RDTODG * System.Math.Atan(ffni(12) / ffei(12))
        ElseIf ffei(12) < 0 Then
            ddi(12) = 270 - RDTODG * System.Math.Atan(ffni(12) / ffei(12))
        ElseIf ffni(12) > 0 Then
            ddi(12) = 360
        ElseIf ffni(12) < 0 Then
            ddi(12) = 180
        End If

        ' Runs only after all monthly and annual means and directions have been computed.
        winddir_proportion()
        SIF = -1
        SGF = True
    End Sub
#End Region


End Module
