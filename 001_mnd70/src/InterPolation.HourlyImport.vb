' Reads an hourly weather file into the shared day-by-hour arrays, corrects the values, and builds
' monthly, annual and daily statistics from them. The main arrays are first marked missing with
' -999. The header then selects one of three text layouts, and each data row is parsed into Gh,
' dh, Bm, ta, td, rh, ppt, ff, dd, prs and ird, indexed by day of year and hour. Radiation far
' above the clear-sky values in Gcs is counted to detect a clock offset, which
' check_timedifference and correct_summertime then handle. Monthly means go in slots 0 to 11 and
' the annual value in slot 12, followed by daily temperature extremes and the calls CM_read,
' DiffuseBeam2 and CloudFactor. Failures raise exceptions whose message is "105" for reading and
' "106" for processing, each after Chain_algorithms.reset_params_import_hour has run.
Imports System.Math

Partial Module InterPolation

    ''' <summary>
    ''' Takes the path of the hourly file. Gcs, gdif, ghexdy, I0, altitude and latitude are read in
    ''' this method but never written, so they must already hold values for the site and year before
    ''' the call. The imp_ flags are cleared at the start and set from the detected columns only
    ''' when the whole method completes. An unrecognised file therefore returns with all of them
    ''' False.
    ''' </summary>
    Friend Sub Import_hourly_values(ByVal importhourname As String)
        Dim pstd As Single
        ' One row per month (0 to 11) counts the valid hours of each quantity, by column: 0
        ' global, 1 diffuse, 2 beam, 3 dew point, 4 air temperature, 5 rain, 6 wind speed, 7 wind
        ' direction, 8 pressure, 9 longwave.
        Dim dayhours(12, 9) As Short
        Dim calcbeammax As Single
        ' Each flag holds 0 or -1 rather than a Boolean. Because -1 has every bit set, the bitwise
        ' And and Or used later (for example has_bn And has_gh And has_dh) behave like logical
        ' operators.
        Dim has_gh, has_bn, has_dh, has_ta, has_td, has_rh, has_rr, has_ff, has_dd, has_pp, has_ld As Short
        Dim actrowcnt As Short
        Dim TimeDiff As Single
        Dim monthdays As Short
        Dim hoursum As Short
        Dim ghsum, hr As Single
        Dim timestep24, m_indi, col, m As Short
        Dim tmax, tdmax, tamaxacc, taminmin, tmin, tdmin, tm2 As Single
        Dim headeraktcolumn(8) As String
        Dim columncount As Short
        Dim importvalues(14) As String
        Dim csvlines(8800) As String
        ' Index of the first data row in csvlines. It is 2 for the mnd layout, 12 for the
        ' tab-separated station layout and 8 for the comma-separated one.
        Dim timestepstart As Short = 2
        Dim rainsum As Single
        Dim SeparatorPosition As Short
        Dim header1 As String
        Dim hi_cloudmorning, hi_cloudafternoon As Short
        Dim Filereader As String
        ' Altitude factor applied to every imported pressure value. At altitude 0 it is 1. At 1000
        ' it is (1 - 6.5/303.15)^5.264, about 0.892, so a reading of 1000 is stored as roughly
        ' 892.
        pstd = (1 - 6.5 * (altitude / 1000) / 303.15) ^ 5.264
        imp_gh = False
        imp_dh = False
        imp_ta = False
        imp_ff = False
        imp_rr = False
        imp_rd = False
        imp_dh = False
        imp_td = False
        imp_dd = False
        imp_ld = False
        imp_pp = False
        has_gh = 0
        has_td = 0
        has_bn = 0
        has_dh = 0
        has_ta = 0
        has_ff = 0
        has_rr = 0
        has_dd = 0
        has_ld = 0
        has_pp = 0
        has_rh = 0

        'mark all values as missing
        For m = 0 To 11
            ' Only Gh, dh, Bm, ta, td, ppt and ff are reset to -999 here. prs, rh, dd and ird keep
            ' whatever they held before unless a data row writes them.
            monthdays = DaysPerMonth(m)
            For dofm = 0 To monthdays - 1
                ' The value tnr returns for the month is added to the zero-based day of the month,
                ' giving the zero-based day-of-year index used by every array.
                dofy = dofm + tnr(m + 1, sy(m + 1))
                For hi = 0 To 23
                    Gh(dofy, hi) = -999
                    dh(dofy, hi) = -999
                    Bm(dofy, hi) = -999
                    ta(dofy, hi) = -999
                    td(dofy, hi) = -999
                    ppt(dofy, hi) = -999
                    ff(dofy, hi) = -999
                Next
            Next
        Next

        Try
            Filereader = My.Computer.FileSystem.ReadAllText(importhourname, System.Text.Encoding.UTF8)
            m_indi = 0
            ' Lines are split on LF only, so files with CR LF endings leave a CR at the end of
            ' each line. Val reads only the leading number, so a value such as "12.5" followed by
            ' CR still yields 12.5.
            csvlines = Filereader.Split(vbLf)
            'check format
            header1 = csvlines(0)
            ' The three format checks run in sequence, and each one tests header1 as the previous
            ' check left it. If more than one matches, the last match decides m_indi and
            ' timestepstart.
            SeparatorPosition = InStr(header1, "mn7", CompareMethod.Binary)
            If SeparatorPosition > 0 Then 'mnd-format
                m_indi = 1
                timestepstart = 2
                header1 = csvlines(1)
                headeraktcolumn = header1.Split(ChrW(9))
                columncount = headeraktcolumn.Length
                For col = 0 To columncount - 1
                    ' Columns are classified by the first two characters, lowercased, so a header
                    ' such as "GH_meas" counts as gh. Names not listed here are ignored.
                    Select Case LCase(Left(headeraktcolumn(col), 2))
                        Case "gh"
                            has_gh = -1
                        Case "ta"
                            has_ta = -1
                        Case "bn"
                            has_bn = -1
                        Case "td"
                            has_td = -1
                        Case "dh"
                            has_dh = -1
                        Case "ff"
                            has_ff = -1
                        Case "rr"
                            has_rr = -1
                        Case "rh"
                            has_rh = -1
                        Case "pp"
                            has_pp = -1
                    End Select
                Next
                ' Wind direction is not recognised in this layout, and the row parser below has no
                ' case that reads it.
                has_dd = 0
            End If
            ' After an mnd match, header1 now holds the second line, so this check and the
            ' LOCATION check look at that line rather than the first.
            SeparatorPosition = InStr(header1, "weather station format", CompareMethod.Binary)
            If SeparatorPosition > 0 Then ' Muri weather station format
                m_indi = 2
                header1 = csvlines(11)
                timestepstart = 12
                headeraktcolumn = header1.Split(ChrW(9))
                columncount = headeraktcolumn.Length
                For col = 0 To columncount - 1
                    Select Case LCase(Left(headeraktcolumn(col), 2))
                        Case "gh"
                            has_gh = -1
                        Case "ta"
                            has_ta = -1
                        Case "rh"
                            ' In this layout the rh column raises has_td, not has_rh. The values
                            ' are stored in rh, and td is derived from them later through TdfRH in
                            ' the branch where has_rh is 0.
                            has_td = -1
                        Case "rn"
                            has_rr = -1
                        Case "ps"
                            has_pp = -1
                        Case "wd"
                            has_dd = -1
                        Case "ws"
                            has_ff = -1
                        Case "il"
                            has_ld = -1
                    End Select
                Next
                has_bn = 0
                has_dh = 0
            End If
            SeparatorPosition = InStr(header1, "LOCATION", CompareMethod.Binary)
            ' The comma-separated layout is parsed by fixed field positions below. Its flags are
            ' therefore set wholesale instead of being read from a header line.
            If SeparatorPosition > 0 Then ' weather station format (comma separated)
                '4 FIELDS, M, DY, H, TA, RH, RS, PS, WD, WS, CP, AG
                m_indi = 3
                timestepstart = 8
                columncount = 35
                has_gh = -1
                has_bn = -1
                has_dh = -1
                has_ta = -1
                has_td = -1
                has_rh = -1
                has_rr = 0
                has_pp = -1
                has_dd = -1
                has_ff = -1
                has_ld = 0
            End If

            ' With no recognised layout the method returns quietly: the arrays keep their -999
            ' marks and no exception is raised.
            If m_indi = 0 Then 'no usable format
                Exit Sub
            End If

            ' Counts hours whose global radiation exceeds 1.3 times Gcs by more than 100, split
            ' before and after hour 12. A large count signals a time shift in the data.
            hi_cloudmorning = 0
            hi_cloudafternoon = 0
            ' Default of 1 means file hours run from 1 to 24. It changes only when the first data
            ' row of the mnd or station layout supplies an h value.
            timestep24 = 1

            For actrowcnt = timestepstart To csvlines.Length - 1
                header1 = csvlines(actrowcnt)

                ' Blank lines are skipped, including the empty element that Split produces after a
                ' final line feed.
                If String.IsNullOrWhiteSpace(header1) Then
                    Continue For
                End If

                If m_indi = 1 Then
                    importvalues = header1.Split(ChrW(9))

                    ' Values are matched to header names, so columns may appear in any order,
                    ' except that "m" must come before "dm" because dm uses m. Only a header of
                    ' exactly "m" or "h" reaches those cases, since Left of "month" gives "mo".
                    For col = 0 To columncount - 1
                        Select Case LCase(Left(headeraktcolumn(col), 2))
                            Case "m"
                                m = CShort(Val(importvalues(col))) - 1
                            Case "dy"
                                dofy = CShort(Val(importvalues(col))) - 1
                            Case "dm"
                                dofm = CShort(Val(importvalues(col))) - 1
                                dofy = dofm + tnr(m + 1, sy(m + 1))
                            Case "h"
                                ' The hour value in the first data row fixes the convention for
                                ' the whole file. For example, a first value of 1 makes every
                                ' row's hour h stored as h - 1, while 0 keeps hours as they are.
                                If actrowcnt = timestepstart Then
                                    timestep24 = Val(importvalues(col))
                                End If
                                If timestep24 = 0 Then
                                    hi = Val(importvalues(col))
                                Else
                                    hi = CShort(Val(importvalues(col))) - 1
                                End If
                            Case "gh"
                                ' Values land only for day indices 0 to 365 and hours 0 to 23;
                                ' rows outside that range are dropped for this column.
                                If dofy >= 0 And dofy <= 365 And hi >= 0 And hi <= 23 Then
                                    Gh(dofy, hi) = Val(importvalues(col))
                                    ' Small negative readings, such as -3, are set to 0. Values at
                                    ' or below -10, including the -999 missing mark, pass through
                                    ' unchanged.
                                    If Gh(dofy, hi) < 0 And Gh(dofy, hi) > -10 Then
                                        Gh(dofy, hi) = 0
                                    End If
                                End If
                            Case "ta"
                                If dofy >= 0 And dofy <= 365 And hi >= 0 And hi <= 23 Then
                                    ta(dofy, hi) = Val(importvalues(col))
                                End If
                            Case "dh"
                                If dofy >= 0 And dofy <= 365 And hi >= 0 And hi <= 23 Then
                                    dh(dofy, hi) = Val(importvalues(col))
                                    If dh(dofy, hi) < 0 And dh(dofy, hi) > -10 Then
                                        dh(dofy, hi) = 0
                                    End If
                                End If
                            Case "bn"
                                If dofy >= 0 And dofy <= 365 And hi >= 0 And hi <= 23 Then
                                    Bm(dofy, hi) = Val(importvalues(col))
                                    If Bm(dofy, hi) < 0 And Bm(dofy, hi) > -10 Then
                                        Bm(dofy, hi) = 0
                                    End If
                                End If
                            Case "td"
                                If dofy >= 0 And dofy <= 365 And hi >= 0 And hi <= 23 Then
                                    td(dofy, hi) = Val(importvalues(col))
                                End If
                            Case "rr"
                                If dofy >= 0 And dofy <= 365 And hi >= 0 And hi <= 23 Then
                                    ppt(dofy, hi) = Val(importvalues(col))
                                End If
                            Case "ff"
                                If dofy >= 0 And dofy <= 365 And hi >= 0 And hi <= 23 Then
                                    ff(dofy, hi) = Val(importvalues(col))
                                End If
                            Case "pp"
                                If dofy >= 0 And dofy <= 365 And hi >= 0 And hi <= 23 Then
                                    ' The imported pressure is multiplied by the altitude factor
                                    ' pstd computed at the start.
                                    prs(dofy, hi) = CSng(Val(importvalues(col))) * pstd
                                End If
                        End Select
                    Next
                ElseIf m_indi = 2 Then 'THH/MUR-files
                    importvalues = header1.Split(ChrW(9))
                    'm    dy      h      gh      rh      ta      dd      ff      pp      rn      r6      r1      sd      al
                    '1    1       1      0       15.0    0.00    0       0       0.1     0       0       0       0       0
                    For col = 0 To columncount - 1
                        Select Case LCase(Left(headeraktcolumn(col), 2))
                            Case "m"
                                m = CShort(Val(importvalues(col))) - 1
                            Case "dy"
                                dofy = CShort(Val(importvalues(col))) - 1
                            Case "dm"
                                dofm = CShort(Val(importvalues(col))) - 1
                                dofy = dofm + tnr(m + 1, sy(m + 1))
                            Case "h"
                                If actrowcnt = timestepstart Then
                                    timestep24 = Val(importvalues(col))
                                End If
                                If timestep24 = 0 Then
                                    hi = Val(importvalues(col))
                                Else
                                    hi = CShort(Val(importvalues(col))) - 1
                                End If
                            Case "gh" 'global radiation [W/m2]
                                Gh(dofy, hi) = Val(importvalues(col))
                                If Gh(dofy, hi) < 0 And Gh(dofy, hi) > -10 Then
                                    Gh(dofy, hi) = 0
                                End If
                            Case "ta" 'air temperature [°C]
                                ta(dofy, hi) = Val(importvalues(col))
                            Case "rh" 'relative humidity [%]
                                rh(dofy, hi) = Val(importvalues(col))
                            Case "rn" 'precipitation in the last hour [mm]
                                ppt(dofy, hi) = Val(importvalues(col))
                            Case "ps" 'air pressure [mBar]
                                prs(dofy, hi) = CSng(Val(importvalues(col))) * pstd
                            Case "wd" 'wind direction [deg]
                                dd(dofy, hi) = Val(importvalues(col))
                            Case "ws" 'wind speed [m/s]
                                ff(dofy, hi) = Val(importvalues(col))
                            Case "il" 'longwave incoming radiation [W/m2]
                                ird(dofy, hi) = Val(importvalues(col))
                        End Select
                    Next
                ElseIf m_indi = 3 Then 'comma separated station format
                    importvalues = header1.Split(",")
                    ' Month, day and hour are read from fields 1 to 3 and converted to zero-based
                    ' indices. The measurements come from fixed field numbers, so every row needs
                    ' at least 22 comma-separated fields.
                    m = CShort(Val(importvalues(1))) - 1
                    dofm = CShort(Val(importvalues(2))) - 1
                    hi = CShort(Val(importvalues(3))) - 1
                    dofy = dofm + tnr(m + 1, sy(m + 1))
                    '4 FIELDS, M, DY, H, TA, RH, RS, PS, WD, WS, CP, AG
                    '4 4, 18, 09, 10.5, 63, 492, 989, 45, 2.4, 100, -69
                    ta(dofy, hi) = Val(importvalues(6)) 'air temperature 2m [°C]
                    rh(dofy, hi) = Val(importvalues(8)) 'air humidity [%]
                    Gh(dofy, hi) = Val(importvalues(13)) 'global radiation [W/m2]
                    Bm(dofy, hi) = Val(importvalues(14)) 'direct radiation [W/m2]
                    dh(dofy, hi) = Val(importvalues(15)) 'diffuse radiation [W/m2]
                    ' This layout's pressure gets an extra factor of 0.01 on top of pstd. For
                    ' example, 98900 with pstd 1 is stored as 989.
                    prs(dofy, hi) = CSng(Val(importvalues(9))) * pstd * 0.01 'Pressure [mb]
                    dd(dofy, hi) = Val(importvalues(20)) 'wind direction [deg]
                    ff(dofy, hi) = Val(importvalues(21)) 'wind speed [m/s]
                    If Gh(dofy, hi) < 0 And Gh(dofy, hi) > -10 Then
                        Gh(dofy, hi) = 0
                    End If
                    If dh(dofy, hi) < 0 And dh(dofy, hi) > -10 Then
                        dh(dofy, hi) = 0
                    End If
                    If Bm(dofy, hi) < 0 And Bm(dofy, hi) > -10 Then
                        Bm(dofy, hi) = 0
                    End If
                End If

                ' The shift check uses only in-range hours with a measured Gh. The morning and
                ' afternoon counts are kept apart, but only their sum is tested below.
                If dofy >= 0 And dofy <= 365 And hi >= 0 And hi <= 23 Then
                    If Gh(dofy, hi) <> -999 Then
                        If Gh(dofy, hi) > Gcs(dofy, hi) * 1.3 And Gh(dofy, hi) - Gcs(dofy, hi) > 100 And hi < 12 Then
                            hi_cloudmorning += 1
                        End If
                        If Gh(dofy, hi) > Gcs(dofy, hi) * 1.3 And Gh(dofy, hi) - Gcs(dofy, hi) > 100 And hi >= 12 Then
                            hi_cloudafternoon += 1
                        End If
                    End If
                End If

            Next

        Catch ex As Exception
            ' Any failure while reading or parsing, including a missing file, resets the import
            ' parameters and is reported only as "105"; the original exception is not passed on.
            Chain_algorithms.reset_params_import_hour()
            Throw New Exception("105")
        End Try

        Try
            ' Daylight-saving limits are set before the offset checks, because correct_summertime
            ' runs only in this block.
            set_summertime_begin_end()

            ' More than 50 hours well above clear sky triggers the clock check. If
            ' check_timedifference leaves import_time_diff above -999, that value is applied as a
            ' single offset.
            If hi_cloudmorning + hi_cloudafternoon > 50 Then
                check_timedifference()
                If import_time_diff > -999 Then
                    ' The offset is rounded to quarter hours and subtracted from IZRM in minutes.
                    ' For example, 0.6 h gives Round(2.4) = 2, so TimeDiff is 0.5 and IZRM drops
                    ' by 30. Round in System.Math rounds halves to even, so 0.125 gives Round(0.5)
                    ' = 0.
                    TimeDiff = 0.25 * Round(import_time_diff * 4, 0)
                    IZRM += -TimeDiff * 60
                    IZRS = IZRM / 60
                Else
                    ' A summer offset exceeding the winter offset by 0.6 to 1.4 hours is treated
                    ' as daylight saving in the data. On the southern hemisphere (latitude 0 or
                    ' below) the comparison is reversed.
                    If latitude > 0 Then
                        If import_time_diff_summer - import_time_diff_winter > 0.6 And
                            import_time_diff_summer - import_time_diff_winter < 1.4 Then
                            correct_summertime(has_gh <> 0, has_dh <> 0, has_ta <> 0, has_td <> 0,
                                has_ff <> 0, has_rr <> 0, has_pp <> 0, has_ld <> 0)
                            check_timedifference()
                            ' After the summer correction the offset is measured again. The winter
                            ' offset is applied only when it is larger than 0.1 h; for example,
                            ' 0.3 h rounds to 0.25 h and moves IZRM by 15 minutes.
                            If Abs(import_time_diff_winter) > 0.1 Then
                                TimeDiff = 0.25 * Round(import_time_diff_winter * 4, 0)
                                IZRM += -TimeDiff * 60
                                IZRS = IZRM / 60
                            End If
                        End If
                    Else
                        If import_time_diff_winter - import_time_diff_summer > 0.6 And
                            import_time_diff_winter - import_time_diff_summer < 1.4 Then
                            correct_summertime(has_gh <> 0, has_dh <> 0, has_ta <> 0, has_td <> 0,
                                has_ff <> 0, has_rr <> 0, has_pp <> 0, has_ld <> 0)
                            check_timedifference()
                            If Abs(import_time_diff_winter) > 0.1 Then
                                TimeDiff = 0.25 * Round(import_time_diff_winter * 4, 0)
                                IZRM += -TimeDiff * 60
                                IZRS = IZRM / 60
                            End If
                        End If
                    End If
                End If
                ' SetMeteo and GHmaxHideEsra run only when the shift check above was entered.
                SetMeteo()
                GHmaxHideEsra()
            End If
            ' Slot 12 of each monthly array accumulates the sum of monthly means. It becomes -999
            ' as soon as one month is missing, and is divided by 12 after the month loop.
            ghi(12) = 0
            dhi(12) = 0
            bni(12) = 0
            tdi(12) = 0
            tti(12) = 0
            ' The counters restart so that the correction pass recounts excessive hours on the
            ' data as they stand after any time correction. The result is tested against 60 after
            ' the month loop.
            hi_cloudmorning = 0
            hi_cloudafternoon = 0
            ffi(12) = 0
            rri(12) = 0
            rdi(12) = 0
            ddi(12) = 0
            ffei(12) = 0
            ffni(12) = 0
            irdmon(12) = 0
            ppi(12) = 0

            For m = 0 To 11
                monthdays = DaysPerMonth(m)
                'ghi days
                dayhours(m, 0) = 0
                ghi(m) = 0
                For dofm = 0 To monthdays - 1
                    dofy = dofm + tnr(m + 1, sy(m + 1))
                    hoursum = 0
                    ghsum = 0
                    ' Declination must run for each day, and Sonnenwinkel for each hour, before
                    ' sinhs and hs are read in the corrections below.
                    Declination(dofy)
                    For hi = 0 To 23
                        Sonnenwinkel(hi, True)
                        'calculations------------------------------------------------------------------------------
                        If has_bn And has_gh And has_dh Then 'if all rad.components available then calculate direct component (must be before the correction!)
                            If Gh(dofy, hi) > 0 And Bm(dofy, hi) > 0 And dh(dofy, hi) > 0 Then
                                calcbeammax = Beam_max2(Gh(dofy, hi), sinhs, Gcs(dofy, hi), gdif(dofy, hi))
                                If Bm(dofy, hi) > calcbeammax Then
                                    Bm(dofy, hi) = calcbeammax
                                End If
                                dh(dofy, hi) = Gh(dofy, hi) - Bm(dofy, hi) * sinhs
                            End If
                        End If
                        'correcting
                        If Gh(dofy, hi) > Gcs(dofy, hi) * 1.3 Then
                            If Gh(dofy, hi) > Gcs(dofy, hi) * 1.3 And Gh(dofy, hi) - Gcs(dofy, hi) > 100 And hi < 12 Then
                                hi_cloudmorning += 1
                            End If
                            If Gh(dofy, hi) > Gcs(dofy, hi) * 1.3 And Gh(dofy, hi) - Gcs(dofy, hi) > 100 And hi >= 12 Then
                                hi_cloudafternoon += 1
                            End If
                            Gh(dofy, hi) = Gcs(dofy, hi) * 1.3
                            If Gh(dofy, hi) > 0 And sinhs > 0 And Gh(dofy, hi) > I0(dofy) * sinhs * 0.9 Then
                                Gh(dofy, hi) = I0(dofy) * sinhs * 0.9
                            End If
                        End If
                        ' Missing values with hs below -0.0873 are set to 0, so night hours count
                        ' as valid zeros in the means.
                        If hs < -0.0873 And Gh(dofy, hi) = -999 Then 'no measurement at night
                            Gh(dofy, hi) = 0
                        End If
                        ' Missing hours with hs between 0 and 0.0873 are filled from a neighbour's
                        ' ratio to clear sky. The three rules run in order and a later match
                        ' overwrites an earlier one, so a positive previous hour decides. For
                        ' example, Gcs 50 with a previous hour of 120 against a Gcs of 150 gives
                        ' 40.
                        If hs > 0 And hs < 0.0873 And Gh(dofy, hi) = -999 Then
                            If hi > 0 And hi < 23 Then
                                If Gh(dofy, hi + 1) > 0 And Gh(dofy, hi - 1) > 0 And
                                   Gcs(dofy, hi + 1) > 0 And Gcs(dofy, hi - 1) > 0 Then
                                    Gh(dofy, hi) = Gcs(dofy, hi) * 0.5 * ((Gh(dofy, hi - 1) / Gcs(dofy, hi - 1)) +
                                        (Gh(dofy, hi + 1) / Gcs(dofy, hi + 1)))
                                End If
                                If Gh(dofy, hi + 1) > 0 And Gcs(dofy, hi + 1) Then
                                    Gh(dofy, hi) = Gcs(dofy, hi) * Gh(dofy, hi + 1) / Gcs(dofy, hi + 1)
                                End If
                                If Gh(dofy, hi - 1) > 0 And Gcs(dofy, hi - 1) > 0 Then
                                    Gh(dofy, hi) = Gcs(dofy, hi) * Gh(dofy, hi - 1) / Gcs(dofy, hi - 1)
                                End If
                            End If
                        End If
                        'ghi days
                        If Gh(dofy, hi) > -5 Then
                            ghi(m) = ghi(m) + Gh(dofy, hi)
                            dayhours(m, 0) += 1
                            'daily GHi
                            ghsum += Gh(dofy, hi)
                            hoursum = hoursum + 1
                        End If
                    Next
                    'ghi days
                    If hoursum > 18 Then
                        ghdm(dofy) = ghsum / hoursum
                    Else
                        ghdm(dofy) = -999
                    End If
                    ' ktdy is the daily mean divided by ghexdy. Days with 13 to 18 valid hours
                    ' still get a ratio from their partial mean; for example, 3000 over 15 hours
                    ' against a ghexdy of 400 gives 0.5. With ghexdy at 0 or below it is 0, and
                    ' otherwise ktdy keeps its previous value.
                    If ghexdy(dofy) > 0 Then
                        If ghdm(dofy) > 0 Then
                            ktdy(dofy) = ghdm(dofy) / ghexdy(dofy)
                        ElseIf hoursum > 12 Then
                            ktdy(dofy) = ghsum / hoursum / ghexdy(dofy)
                        End If
                    Else
                        ktdy(dofy) = 0
                    End If
                    'end ghi days
                Next

                'ghi month
                If dayhours(m, 0) > monthdays * 16 Then
                    ghi(m) = ghi(m) / dayhours(m, 0)
                    If ghi(12) <> -999 Then
                        ghi(12) = ghi(12) + ghi(m)
                    End If
                Else
                    ghi(m) = -999
                    ghi(12) = -999
                End If

                'dhi
                If has_dh Then
                    dayhours(m, 1) = 0
                    dhi(m) = 0
                    For dofm = 0 To monthdays - 1
                        dofy = dofm + tnr(m + 1, sy(m + 1))
                        Declination(dofy)
                        For hi = 0 To 23
                            Sonnenwinkel(hi, True)
                            'correcting
                            If hs < -0.0873 And dh(dofy, hi) = -999 Then 'no measurement at night
                                dh(dofy, hi) = 0
                            End If
                            If dh(dofy, hi) > Gcs(dofy, hi) * 1.2 Then
                                dh(dofy, hi) = Gcs(dofy, hi) * 1.2
                            End If
                            If dh(dofy, hi) > -5 Then
                                dhi(m) = dhi(m) + dh(dofy, hi)
                                dayhours(m, 1) = dayhours(m, 1) + 1
                            End If
                            ' Without a beam column, beam is derived from global minus diffuse
                            ' divided by sinhs while the sun is up, and set to 0 otherwise.
                            If Not has_bn Then
                                If hs > 0 Then
                                    Bm(dofy, hi) = (Gh(dofy, hi) - dh(dofy, hi)) / sinhs
                                Else
                                    Bm(dofy, hi) = 0
                                End If
                            End If
                        Next
                    Next
                    If dayhours(m, 1) > monthdays * 16 Then
                        dhi(m) = dhi(m) / dayhours(m, 1)
                        If dhi(12) <> -999 Then
                            dhi(12) = dhi(12) + dhi(m)
                        End If
                        DhMonth(m) = dhi(m)
                    Else
                        dhi(m) = -999
                        dhi(12) = -999
                        DhMonth(m) = -999
                        DhMonth(12) = -999
                    End If
                End If
                'bni
                If has_bn Then
                    dayhours(m, 2) = 0
                    bni(m) = 0
                    For dofm = 0 To monthdays - 1
                        dofy = dofm + tnr(m + 1, sy(m + 1))
                        Declination(dofy)
                        For hi = 0 To 23
                            Sonnenwinkel(hi, True)
                            'correcting
                            If hs < -0.0873 And Bm(dofy, hi) = -999 Then 'no measurement at night
                                Bm(dofy, hi) = 0
                            End If
                            If sinhs > 0 Then
                                ' With the sun up, beam is capped at 1.3 times (Gcs - gdif) /
                                ' sinhs. With the sun down, any positive beam becomes 0.
                                If Bm(dofy, hi) > (Gcs(dofy, hi) - gdif(dofy, hi)) / sinhs * 1.3 Then
                                    Bm(dofy, hi) = (Gcs(dofy, hi) - gdif(dofy, hi)) / sinhs * 1.3
                                End If
                            Else
                                If Bm(dofy, hi) > 0 Then
                                    Bm(dofy, hi) = 0
                                End If
                            End If
                            If Bm(dofy, hi) > -5 Then
                                bni(m) = bni(m) + Bm(dofy, hi)
                                dayhours(m, 2) = dayhours(m, 2) + 1
                            End If
                        Next
                    Next
                    If dayhours(m, 2) > monthdays * 16 Then
                        bni(m) = bni(m) / dayhours(m, 2)
                        If bni(12) <> -999 Then
                            bni(12) = bni(12) + bni(m)
                        End If
                    Else
                        bni(m) = -999
                        bni(12) = -999
                    End If
                Else
                    ' Without a beam column the monthly beam means stay -999, even though Bm was
                    ' derived hour by hour in the diffuse pass.
                    bni(m) = -999
                    bni(12) = -999
                End If

                ' All accumulators for the remaining quantities are reset together, even if only
                ' one of the listed flags is set.
                If has_td Or has_ta Or has_rr Or has_ff Or has_dd Or has_rh Then
                    dayhours(m, 3) = 0
                    tdi(m) = 0
                    dayhours(m, 4) = 0
                    tti(m) = 0
                    dayhours(m, 5) = 0
                    rri(m) = 0
                    rdi(m) = 0
                    dayhours(m, 6) = 0
                    ffi(m) = 0
                    dayhours(m, 7) = 0
                    ddi(m) = 0
                    ffei(m) = 0
                    ffni(m) = 0
                    dayhours(m, 8) = 0
                    ppi(m) = 0
                    dayhours(m, 9) = 0
                    irdmon(m) = 0

                    For dofm = 0 To monthdays - 1
                        dofy = dofm + tnr(m + 1, sy(m + 1))
                        rainsum = 0
                        For hi = 0 To 23

                            ' Given relative humidity, td is derived from ta and rh, and has_td is
                            ' raised so the dew point is averaged and reported as imported.
                            If has_rh Then
                                td(dofy, hi) = TdfRH(ta(dofy, hi), rh(dofy, hi))
                                If td(dofy, hi) > -100 Then
                                    tdi(m) += td(dofy, hi)
                                    dayhours(m, 3) += 1
                                End If
                                has_td = -1
                            Else
                                If has_td Then
                                    If m_indi = 1 Then
                                        ' mnd files carry dew point, so rh is derived from td. The
                                        ' other layouts carry rh, so td is derived from it.
                                        rh(dofy, hi) = rhcalc(td(dofy, hi), ta(dofy, hi))
                                    Else
                                        td(dofy, hi) = TdfRH(ta(dofy, hi), rh(dofy, hi))
                                    End If
                                    If td(dofy, hi) > -100 Then
                                        tdi(m) += td(dofy, hi)
                                        dayhours(m, 3) += 1
                                    End If
                                End If
                            End If

                            If has_ta Then
                                ' The -100 threshold separates real temperatures, wind and
                                ' pressure from the -999 missing mark.
                                If ta(dofy, hi) > -100 Then
                                    tti(m) += ta(dofy, hi)
                                    dayhours(m, 4) += 1
                                End If
                            End If

                            If has_rr Then
                                If ppt(dofy, hi) > -100 Then
                                    rri(m) += ppt(dofy, hi)
                                    dayhours(m, 5) += 1
                                    ' rainsum collects the day's valid hourly rain for the
                                    ' rain-day count below.
                                    rainsum += ppt(dofy, hi)
                                End If
                            End If
                            If has_ff Then
                                If ff(dofy, hi) > -100 Then
                                    ffi(m) += ff(dofy, hi)
                                    dayhours(m, 6) += 1
                                End If
                            End If
                            If has_dd Then
                                ' Wind is split into east and north components (DGTORD is
                                ' pi/180). Averaging components keeps 350 and 10 degrees from
                                ' averaging to 180. Example: ff 2 at 90 degrees gives E 2, N 0.
                                FFE(dofy, hi) = ff(dofy, hi) * Sin(dd(dofy, hi) * DGTORD)
                                FFN(dofy, hi) = ff(dofy, hi) * Cos(dd(dofy, hi) * DGTORD)
                                If ff(dofy, hi) > -100 And dd(dofy, hi) > -100 Then
                                    ffei(m) += FFE(dofy, hi)
                                    ffni(m) += FFN(dofy, hi)
                                    dayhours(m, 7) += 1
                                End If
                            End If
                            If has_pp Then
                                If prs(dofy, hi) > -100 Then
                                    ppi(m) += prs(dofy, hi)
                                    dayhours(m, 8) += 1
                                End If
                            End If
                            If has_ld Then
                                If ird(dofy, hi) > -100 Then
                                    irdmon(m) += ird(dofy, hi)
                                    dayhours(m, 9) += 1
                                End If
                            End If
                        Next
                        ' A day counts as a rain day when its summed rain reaches 1. For example,
                        ' 0.4 + 0.7 gives 1.1 and counts.
                        If has_rr Then
                            If rainsum >= 1 Then
                                rdi(m) += 1
                            End If
                        End If
                    Next
                End If
                If has_td Then
                    ' Each quantity below follows the same rule: the mean is taken over its valid
                    ' hours when there are more than monthdays * 16 of them; otherwise both the
                    ' month and the annual slot become -999.
                    If dayhours(m, 3) > monthdays * 16 Then
                        tdi(m) = tdi(m) / dayhours(m, 3)
                        If tdi(12) <> -999 Then
                            tdi(12) = tdi(12) + tdi(m)
                        End If
                    Else
                        tdi(m) = -999
                        tdi(12) = -999
                    End If
                Else
                    tdi(m) = -999
                    tdi(12) = -999
                End If

                If has_ta Then
                    If dayhours(m, 4) > monthdays * 16 Then
                        tti(m) = tti(m) / dayhours(m, 4)
                        If tti(12) <> -999 Then
                            tti(12) = tti(12) + tti(m)
                        End If
                    Else
                        tti(m) = -999
                        tti(12) = -999
                    End If
                Else
                    tti(m) = -999
                    tti(12) = -999
                End If

                If has_rr Then
                    If dayhours(m, 5) > monthdays * 16 Then
                        ' Rain and rain days stay monthly totals, since they are divided by 1. The
                        ' annual slots therefore hold yearly sums, which the /12 step after the
                        ' loop does not touch.
                        rri(m) = rri(m) / 1
                        rdi(m) = rdi(m) / 1
                        If Not rri(12) = -999 Then
                            rri(12) += rri(m)
                        End If
                        If Not rdi(12) = -999 Then
                            rdi(12) += rdi(m)
                        End If
                    Else
                        rri(m) = -999
                        rri(12) = -999
                        rdi(m) = -999
                        rdi(12) = -999
                    End If
                Else
                    rri(m) = -999
                    rri(12) = -999
                    rdi(m) = -999
                    rdi(12) = -999
                End If

                If has_ff Then
                    If dayhours(m, 6) > monthdays * 16 Then
                        ffi(m) = ffi(m) / dayhours(m, 6)
                        If ffi(12) <> -999 Then
                            ffi(12) += ffi(m)
                        End If
                    Else
                        ffi(m) = -999
                        ffi(12) = -999
                    End If
                Else
                    ffi(m) = -999
                    ffi(12) = -999
                End If

                If has_dd Then
                    If dayhours(m, 7) > monthdays * 16 Then
                        ffei(m) = ffei(m) / dayhours(m, 7)
                        If ffei(12) <> -999 Then
                            ffei(12) += ffei(m)
                        End If
                        ffni(m) = ffni(m) / dayhours(m, 7)
                        If ffni(12) <> -999 Then
                            ffni(12) += ffni(m)
                        End If
                        ' The direction comes from the mean east and north components. For
                        ' example, E 1 and N 1 give 90 - 45 = 45 degrees, and E -1 and N 1 give
                        ' 270 + 45 = 315. When both are 0 no branch runs and ddi(m) keeps the 0
                        ' set above.
                        If ffei(m) > 0 Then
                            ddi(m) = 90 - RDTODG * Atan(ffni(m) / ffei(m))
                        ElseIf ffei(m) < 0 Then
                            ddi(m) = 270 - RDTODG * Atan(ffni(m) / ffei(m))
                        ElseIf ffni(m) > 0 Then
                            ddi(m) = 360
                        ElseIf ffni(m) < 0 Then
                            ddi(m) = 180
                        End If
                    Else
                        ' With too few valid wind hours the components are marked -999, but ddi(m)
                        ' is not.
                        ffei(m) = -999
                        ffei(12) = -999
                        ffni(m) = -999
                        ffni(12) = -999
                    End If
                End If
                If has_pp Then
                    If dayhours(m, 8) > monthdays * 16 Then
                        ppi(m) = ppi(m) / dayhours(m, 8)
                        If ppi(12) <> -999 Then
                            ppi(12) += ppi(m)
                        End If
                    Else
                        ppi(m) = -999
                        ppi(12) = -999
                    End If
                Else
                    ppi(m) = -999
                    ppi(12) = -999
                End If
                If has_ld Then
                    If dayhours(m, 9) > monthdays * 16 Then
                        irdmon(m) = irdmon(m) / dayhours(m, 9)
                        If irdmon(12) <> -999 Then
                            irdmon(12) += irdmon(m)
                        End If
                    Else
                        irdmon(m) = -999
                        irdmon(12) = -999
                    End If
                Else
                    irdmon(m) = -999
                    irdmon(12) = -999
                End If
            Next

            ' Annual values are the mean of the twelve monthly means, not an hourly mean over the
            ' year.
            If ghi(12) <> -999 Then
                ghi(12) = ghi(12) / 12
            Else
                ghi(12) = -999
            End If
            If dhi(12) <> -999 Then
                dhi(12) = dhi(12) / 12
            Else
                dhi(12) = -999
            End If
            If bni(12) <> -999 Then
                bni(12) = bni(12) / 12
            Else
                bni(12) = -999
            End If
            If tdi(12) <> -999 Then
                tdi(12) = tdi(12) / 12
            Else
                tdi(12) = -999
            End If
            If tti(12) <> -999 Then
                tti(12) = tti(12) / 12
            Else
                tti(12) = -999
            End If
            If ffi(12) <> -999 Then
                ffi(12) = ffi(12) / 12
            Else
                ffi(12) = -999
            End If
            If ffei(12) <> -999 Then
                ffei(12) = ffei(12) / 12
                ffni(12) = ffni(12) / 12
                ' After the month loop m equals 12, so ffni(m) and ffei(m) read the annual slots
                ' here, matching the monthly formula.
                If ffei(12) > 0 Then
                    ddi(12) = 90 - RDTODG * Atan(ffni(m) / ffei(12))
                ElseIf ffei(m) < 0 Then
                    ddi(12) = 270 - RDTODG * Atan(ffni(m) / ffei(12))
                ElseIf ffni(12) > 0 Then
                    ddi(12) = 360
                ElseIf ffni(12) < 0 Then
                    ddi(12) = 180
                End If
            Else
                ddi(12) = -999
            End If
            If ppi(12) <> -999 Then
                ppi(12) = ppi(12) / 12
            Else
                ppi(12) = -999
            End If
            If irdmon(12) <> -999 Then
                irdmon(12) = irdmon(12) / 12
            Else
                irdmon(12) = -999
            End If

            ' Sixty or more excessive hours remaining after correction reject the file. The Catch
            ' at the end catches this "106", resets the parameters again and throws a new "106".
            If hi_cloudmorning + hi_cloudafternoon >= 60 Then
                check_timedifference()
                Chain_algorithms.reset_params_import_hour()
                Throw New Exception("106")
            End If

            'calculation of daily ta from hourly data
            If has_ta Then
                For m = 0 To 11
                    monthdays = DaysPerMonth(m)
                    ' Daily temperature statistics are built only for months that passed the
                    ' valid-hours test. Otherwise every hourly ta of the month is wiped to -999.
                    If dayhours(m, 4) > monthdays * 16 Then
                        dofy = dofm + tnr(m + 1, sy(m + 1))
                        ' tmax and tmin track the month's hourly extremes, while tdmin and tdmax
                        ' track each day's. Starting values of -50 and 40 are replaced only by
                        ' readings beyond them.
                        tmax = -50
                        tmin = 40
                        tm2 = 0
                        tamaxacc = 0
                        For dofm = 0 To monthdays - 1
                            dofy = tnr(m + 1, sy(m + 1)) + dofm
                            tdmin = 60
                            tdmax = -80
                            taminmin = 5
                            taday(dofy) = 0
                            hoursum = 0
                            For hr = 0 To 23
                                If ta(dofy, hr) > -100 Then
                                    If ta(dofy, hr) > tmax Then
                                        tmax = ta(dofy, hr)
                                    End If
                                    If ta(dofy, hr) < tmin Then
                                        tmin = ta(dofy, hr)
                                    End If

                                    If ta(dofy, hr) > tdmax Then
                                        tdmax = ta(dofy, hr)
                                    End If
                                    If ta(dofy, hr) < tdmin Then
                                        tdmin = ta(dofy, hr)
                                        If hr < 12 Then
                                            taminmin = hr
                                        End If
                                    End If
                                    taday(dofy) += ta(dofy, hr)
                                    hoursum += 1
                                End If
                            Next
                            ' A day with no valid hours keeps tdmin 60 and tdmax -80, and these
                            ' values enter the monthly sums at tm2 and tamaxacc.
                            taminday(dofy) = tdmin
                            ' The daily mean is taken over the valid hours.
                            If hoursum > 0 Then
                                taday(dofy) /= hoursum
                            Else
                                taday(dofy) = -999
                            End If
                            ' tat holds an hour index, with a floor of 4. taminmin starts at 5 and
                            ' takes the hour only when a new daily minimum falls before noon.
                            tat(dofy) = taminmin
                            If tat(dofy) < 4 Then
                                tat(dofy) = 4
                            End If
                            tamaxday(dofy) = tdmax
                            tm2 = tdmin + tm2
                            tamaxacc = tdmax + tamaxacc
                        Next
                        ' The monthly means of the daily minima and maxima divide by all days of
                        ' the month, not only by days with data.
                        tamindm(m) = tm2 / monthdays
                        tamaxdm(m) = tamaxacc / monthdays
                        minti(m) = tmin
                        maxti(m) = tmax
                    Else
                        For dofm = 0 To monthdays - 1
                            dofy = dofm + tnr(m + 1, sy(m + 1))
                            taday(dofy) = -999
                            taminday(dofy) = -999
                            tamaxday(dofy) = -999
                            For hi = 0 To 23
                                ta(dofy, hi) = -999
                            Next
                        Next
                    End If
                Next
                ' CM_read, DiffuseBeam2 and CloudFactor run after the daily temperatures are set,
                ' and before rh is recomputed below.
                CM_read() 'reads climate-description
                DiffuseBeam2()
                CloudFactor()
                If has_td Then
                    For m = 0 To 11
                        monthdays = DaysPerMonth(m)
                        dofy = dofm + tnr(m + 1, sy(m + 1))
                        For dofm = 0 To monthdays - 1
                            dofy = tnr(m + 1, sy(m + 1)) + dofm
                            For hr = 0 To 23
                                ' With dew point present, rh is recomputed for every hour as ep of
                                ' td over ep of ta, times 100, replacing any imported or derived
                                ' rh.
                                rh(dofy, hr) = ep(td(dofy, hr)) / ep(ta(dofy, hr)) * 100
                            Next
                        Next
                    Next
                Else
                    For m = 0 To 11
                        monthdays = DaysPerMonth(m)
                        dofy = dofm + tnr(m + 1, sy(m + 1))
                        For dofm = 0 To monthdays - 1
                            dofy = tnr(m + 1, sy(m + 1)) + dofm
                            For hr = 0 To 23
                                rh(dofy, hr) = -999
                            Next
                        Next
                    Next
                End If
                ' The flag tells later code whether temperatures must be generated because the
                ' file had none.
                generate_temperature_for_hourlyimportdata = False
            Else
                ' Without temperature the same routines still run, but all daily and monthly
                ' temperature statistics and every rh value are set to -999.
                CM_read()
                For dofy = 0 To 365
                    taday(dofy) = -999
                Next
                DiffuseBeam2()
                CloudFactor()
                For m = 0 To 11
                    minti(m) = -999
                    maxti(m) = -999
                    tamindm(m) = -999
                    tamaxdm(m) = -999
                    monthdays = DaysPerMonth(m)
                    dofy = dofm + tnr(m + 1, sy(m + 1))
                    For dofm = 0 To monthdays - 1
                        dofy = tnr(m + 1, sy(m + 1)) + dofm
                        taday(dofy) = -999
                        taminday(dofy) = -999
                        tamaxday(dofy) = -999
                    Next
                Next
                generate_temperature_for_hourlyimportdata = True
                For m = 0 To 11
                    monthdays = DaysPerMonth(m)
                    dofy = dofm + tnr(m + 1, sy(m + 1))
                    For dofm = 0 To monthdays - 1
                        dofy = tnr(m + 1, sy(m + 1)) + dofm
                        For hr = 0 To 23
                            rh(dofy, hr) = -999
                        Next
                    Next
                Next
            End If
            ' The imp_ flags are published only here, after both processing stages succeed, so a
            ' thrown error leaves them False from the start of the call.
            imp_gh = has_gh <> 0
            imp_dh = has_dh <> 0
            imp_ta = has_ta <> 0
            imp_td = has_td <> 0
            imp_ff = has_ff <> 0
            imp_dd = has_dd <> 0
            imp_pp = has_pp <> 0
            imp_ld = has_ld <> 0
            imp_rr = has_rr <> 0
            imp_rd = has_rr <> 0

        Catch ex As Exception
            ' Any processing failure, including the "106" thrown above, resets the import
            ' parameters and is reported as "106".
            Chain_algorithms.reset_params_import_hour()
            Throw New Exception("106")
        End Try
    End Sub

End Module
