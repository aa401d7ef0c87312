' Three functions that set up shared module state for one location, run a climate generator on it,
' and copy the results into fixed-size arrays. Each one resets many module-level settings and
' fills its output with -999. It stops with status 12 when dat2010pw.mdb is missing. Otherwise it
' resolves altitude and time zone when they are given as sentinels, then calls Monatsname_dll,
' DayNrofMonth_dll, TLxx_lr and set_location_params_dll, and then the calculation routine. All
' inputs and results pass through module variables, so each call must finish its setup before it
' calculates, and values it does not reset (userdir, sy, IZZone) carry over from earlier calls.
Partial Public Module mnd_module1
    ''' <summary>
    ''' Returns 14 slots: fd(0) is a status code and fd(1) to fd(13) take ghi(0) to ghi(12). The
    ''' status is 12 when the database is missing, 0 on success, the numeric exception message if
    ''' the calculation throws one, or -999.
    ''' </summary>
    Private Function get_meteo_talnero(ByVal lat As Single, ByVal lon As Single, ByVal alt As Single, ByVal tzone As Single, ByVal datapath As String) As mnd_class1.f14s

        Dim d1 As Single
        Dim ii As Int64
        Dim k1, j, k As Int16
        Dim dat As New mnd_class1.f14s

        ' These settings are assigned again on every call because they live in the module and
        ' would otherwise keep the values from the previous call.
        option_tmy3 = False
        k1 = 0
        timesys = 0
        SHHIF = False
        SIndex = 0
        SName = "test"
        Fix_Albedo = -999
        STyp = 5
        Formattyp = 1
        TL_varied = True
        Tilt_model = 0
        diffuse_model = 0
        tempvariante = 0
        yearx = 2005
        IZRMProv = -30
        gen_variante = 1
        Period_Adaption = 1
        Period_AdaptionR = 1

        Try
            dat.Initialize()
            ' -999 marks every slot that is never filled, for example after the early exit for a
            ' missing database.
            For ii = 0 To 13
                dat.fd(ii) = -999
            Next ii
            datadir = datapath
            ' userdir is only filled when empty, so a value set by an earlier call or elsewhere is
            ' kept.
            If userdir = "" Then
                userdir = datapath
            End If
            outputdir = datadir
            ' The database is looked up under userdir here, which equals datapath only when
            ' userdir was empty.
            If Not (IO.File.Exists(userdir & "dat2010pw.mdb")) Then

                ' Status 12 means the database file was not found; the 13 value slots stay at
                ' -999.
                dat.fd(0) = 12
                get_meteo_talnero = dat
                Exit Function

            End If


            Monatsname_dll()
            DayNrofMonth_dll()
            latitude = lat
            longitude = lon
            altitude = alt
            ' An altitude of -999 or less counts as unknown and is looked up from the coordinates.
            If altitude <= -999 Then
                altitude = Get_Altitude(latitude, longitude)
            End If
            ' A tzone below -12 counts as not supplied. Only the computed branch updates IZZone; a
            ' supplied zone goes to IZzoneProv alone.
            If tzone >= -12 Then
                IZzoneProv = tzone
            Else
                IZZone = calc_timezone(datadir, latitude, longitude)
                IZzoneProv = IZZone
            End If
            lokalProv = k1
            SHHIF = False
            timesys = 0
            FlAziDeg = 0 ' ev variable
            FlNeigDeg = 0
            check_orientation()
            gen_variante = 1
            tempvariante = 0   ' Temperatureinterpolation  Zeitreihe
            Fix_Albedo = -999
            TL_varied = True

            d1 = TLxx_lr(datadir, 12, latitude, longitude)

            Ta_WiMo = 0
            Ta_SoMo = 0
            Gh_WiMo = 0
            Gh_SoMo = 0
            Ta_extr = 0
            gh_extr = 0
            Ta_year = 0
            Gh_year = 0
            RandomSeed = 0
            SIndexProv = SIndex
            STypProv = STyp
            ' yearx is fixed to 2005 above, and 2005 Mod 4 = 1, so this call always sets every sy
            ' entry to 0.
            If yearx Mod 4 = 0 Then
                For j = 0 To 13
                    sy(j) = 1
                Next j
            Else
                For j = 0 To 13
                    sy(j) = 0
                Next j
            End If

            Period_AdaptionR = 1
            Period_Adaption = 1
            beginnPT = 2000
            endPT = 2009   ' Proxydaten
            beginnPG = 1986
            endPG = 2005
            set_location_params_dll()
            ' The status is preset to 0 so that a calculation that does not throw leaves it as
            ' success.
            dat.fd(0) = 0
            Try
                calculate_xsg_mon()

            Catch ex As Exception
                ' A numeric exception message becomes the status code after Fix truncation, e.g.
                ' "7.9" gives 7; any other message gives -999.
                If IsNumeric(ex.Message) Then
                    dat.fd(0) = Fix(ex.Message)
                Else
                    dat.fd(0) = -999
                End If
            End Try

            ' Monthly slots k = 0 to 12 shift up by one, so ghi(12) lands in fd(13).
            For k = 0 To 12
                dat.fd(k + 1) = ghi(k)
            Next k

            get_meteo_talnero = dat

        Catch ex As Exception

            ' fd(0) keeps whatever it held, so a failure after the status was preset to 0 is
            ' returned with status 0 and -999 values.
            get_meteo_talnero = dat
        End Try

    End Function
    ''' <summary>
    ''' Returns a 4 x 8763 array: rows 0 to 3 hold hourly Gh, ta, ff and rh in columns 0 to 8759,
    ''' column 8760 the period years, column 8761 the status (row 0) and the ghi, tti and ffi
    ''' entries at index 12, and column 8762 the time zone and altitude.
    ''' </summary>
    Public Function get_meteo_gardazo_h(ByVal ID As String, ByVal name As String, ByVal lat As Single, ByVal lon As Single, ByVal alt As Single, ByVal tzone As Single, ByVal lage As Int16, ByVal beginnP As Int16, ByVal endP As Int16, ByVal Impdata As mnd_class1.impdata, ByVal datapath As String, ByVal randomseedx As Int16) As mnd_class1.f8763_4s

        Dim dmean As Single
        Dim ii, jj, i24 As Int64
        Dim i As Int16
        Dim dat As New mnd_class1.f8763_4s

        timesys = 0
        SHHIF = False
        Fix_Albedo = -999
        Formattyp = 1
        TL_varied = True
        Tilt_model = 0
        diffuse_model = 0
        tempvariante = 0
        yearx = 2005
        IZRMProv = -30
        gen_variante = 1
        ' outputdir takes whatever datadir held before this call; it is assigned again once
        ' datapath is stored.
        outputdir = datadir
        horiname = ""
        Period_Adaption = 1
        Period_AdaptionR = 1
        FlAziDeg = 0
        FlNeigDeg = 0
        check_orientation()

        Try
            dat.Initialize()
            ' The fill stops at column 8761, so column 8762 keeps the values Initialize gave it.
            For ii = 0 To 3
                For jj = 0 To 8761
                    dat.fd(ii, jj) = -999
                Next jj
            Next ii

            datadir = datapath
            outputdir = datadir
            If userdir = "" Then
                userdir = datapath
            End If

            ' Unlike the monthly function, this check uses datadir, which was just set to
            ' datapath.
            If Not (IO.File.Exists(datadir & "dat2010pw.mdb")) Then

                dat.fd(0, 8761) = 12
                get_meteo_gardazo_h = dat

                Exit Function
            End If
            ' CLng throws for a non-numeric ID; the outer Catch then returns the array with status
            ' still -999 from the fill.
            SIndex = CLng(ID)
            SName = name
            latitude = lat
            longitude = lon
            altitude = alt
            If altitude <= -999 Then
                altitude = Get_Altitude(latitude, longitude)
            End If
            If tzone >= -12 Then
                IZzoneProv = tzone
            Else
                IZZone = calc_timezone(datadir, latitude, longitude)
                IZzoneProv = IZZone
            End If
            lokalProv = lage
            RandomSeed = randomseedx

            check_importmon_variables(Impdata)
            ' beginnP of 1980 or earlier selects period adaption 0, e.g. 1975 gives 0 and 1990
            ' gives 1; this choice also picks the years written to column 8760 for STyp 5 and 10.
            If beginnP <= 1980 Then
                Period_Adaption = 0
                Period_AdaptionR = 0
            Else
                Period_Adaption = 1
                Period_AdaptionR = 1
            End If

            STyp = 5
            ' IDs above 100 switch the station type to 3 and load the station data before the type
            ' is copied to STypProv.
            If SIndex > 100 Then
                STyp = 3
                read_wmonr_module1()
            ElseIf STyp = 0 Then
                STyp = 5
            End If
            SIndexProv = SIndex
            STypProv = STyp
            Monatsname_dll()
            DayNrofMonth_dll()
            dmean = TLxx_lr(datadir, 12, latitude, longitude)
            scenX = 0
            set_location_params_dll()

            ' The status is preset to 0 before the calculation so that success leaves it at 0.
            dat.fd(0, 8761) = 0
            Try
                calculate_x()
            Catch ex As Exception
                If IsNumeric(ex.Message) Then
                    dat.fd(0, 8761) = Fix(ex.Message)
                Else
                    dat.fd(0, 8761) = -999
                End If
            End Try

            ' i24 starts at -1 and is incremented before each write, so the first hour lands in
            ' column 0. dofy is the month offset from tnr (chosen by the sy flag) plus the day of
            ' the month; sy is not assigned in this function.
            i24 = -1
            For i = 0 To 11
                dpm = DaysPerMonth(i)
                For dofm = 0 To dpm - 1
                    dofy = dofm + tnr(i + 1, sy(i + 1))
                    For hi = 0 To 23
                        i24 = i24 + 1
                        dat.fd(0, i24) = Gh(dofy, hi)
                        dat.fd(1, i24) = ta(dofy, hi)
                        dat.fd(2, i24) = ff(dofy, hi)
                        dat.fd(3, i24) = rh(dofy, hi)
                    Next hi
                Next dofm
            Next i
            ' Column 8760 records the source periods: station type 3 uses the module's beginnPT,
            ' endPT, beginnPG and endPG, type 5 uses fixed year pairs chosen by Period_Adaption,
            ' and any unlisted type uses the caller's beginnP and endP.
            If STyp = 3 Then
                dat.fd(0, 8760) = beginnPT
                dat.fd(1, 8760) = endPT
                dat.fd(2, 8760) = beginnPG
                dat.fd(3, 8760) = endPG
            ElseIf STyp = 10 Then
                dat.fd(0, 8760) = beginnPT
                dat.fd(1, 8760) = endPT
                If Period_Adaption = 0 Then
                    dat.fd(2, 8760) = 1981
                    dat.fd(3, 8760) = 1990
                Else
                    dat.fd(2, 8760) = 1986
                    dat.fd(3, 8760) = 2005
                End If
            ElseIf STyp = 5 Then
                If Period_Adaption = 0 Then
                    dat.fd(0, 8760) = 1961
                    dat.fd(1, 8760) = 1990
                    dat.fd(2, 8760) = 1981
                    dat.fd(3, 8760) = 1990
                Else
                    dat.fd(0, 8760) = 2000
                    dat.fd(1, 8760) = 2009
                    dat.fd(2, 8760) = 1986
                    dat.fd(3, 8760) = 2005
                End If
            Else
                dat.fd(0, 8760) = beginnP
                dat.fd(1, 8760) = endP
                dat.fd(2, 8760) = beginnP
                dat.fd(3, 8760) = endP
            End If
            ' Index 12 of the monthly arrays is stored in column 8761 next to the status code.
            dat.fd(1, 8761) = ghi(12)
            dat.fd(2, 8761) = tti(12)
            dat.fd(3, 8761) = ffi(12)
            ' IZZone is reported even when the caller supplied tzone, in which case this call did
            ' not update it.
            dat.fd(1, 8762) = IZZone
            dat.fd(2, 8762) = altitude
            get_meteo_gardazo_h = dat

        Catch ex As Exception
            get_meteo_gardazo_h = dat
        End Try

    End Function
    ''' <summary>
    ''' Same setup and output layout as the hourly version, but at minute resolution. Rows 0 to 3
    ''' hold 525600 minute values of ghmi, temperature, wind and relative humidity, column 525600
    ''' the periods, column 525601 the status and index 12 values, and column 525602 the time zone
    ''' and altitude.
    ''' </summary>
    Public Function get_meteo_gardazo_min(ByVal ID As String, ByVal name As String, ByVal lat As Single, ByVal lon As Single, ByVal alt As Single, ByVal tzone As Single, ByVal lage As Int16, ByVal beginnP As Int16, ByVal endP As Int16, ByVal Impdata As mnd_class1.impdata, ByVal datapath As String, ByVal randomseedx As Int16) As mnd_class1.f525603_4s

        Dim t1, f1, dmean As Single
        Dim ii As Int64
        Dim jj As Int64
        Dim i525600 As Int64
        Dim i As Int16
        Dim m As Int16
        Dim dat As New mnd_class1.f525603_4s
        Dim t0, f0, td0, td1 As Single
        Dim tm, fm, tdm As Single
        timesys = 0
        SHHIF = False
        Fix_Albedo = -999
        Formattyp = 1
        TL_varied = True
        Tilt_model = 0
        diffuse_model = 0
        tempvariante = 0
        yearx = 2005
        IZRMProv = -30
        gen_variante = 1
        outputdir = datadir
        horiname = ""
        Period_Adaption = 1
        Period_AdaptionR = 1
        FlAziDeg = 0
        FlNeigDeg = 0
        check_orientation()

        Try
            dat.Initialize()
            For ii = 0 To 3
                ' The fill stops at column 525601, so column 525602 keeps its initial values.
                For jj = 0 To 525601
                    dat.fd(ii, jj) = -999
                Next jj
            Next ii


            datadir = datapath
            outputdir = datadir

            If userdir = "" Then
                userdir = datapath
            End If

            If Not (IO.File.Exists(datadir & "dat2010pw.mdb")) Then
                dat.fd(0, 525601) = 12
                get_meteo_gardazo_min = dat

                Exit Function
            End If
            SIndex = CLng(ID)
            SName = name
            latitude = lat
            longitude = lon
            altitude = alt
            If altitude <= -999 Then
                altitude = Get_Altitude(latitude, longitude)
            End If
            If tzone >= -12 Then
                IZzoneProv = tzone
            Else
                IZZone = calc_timezone(datadir, latitude, longitude)
                IZzoneProv = IZZone
            End If
            lokalProv = lage
            RandomSeed = randomseedx

            check_importmon_variables(Impdata)
            If beginnP <= 1980 Then
                Period_Adaption = 0
                Period_AdaptionR = 0
            Else
                Period_Adaption = 1
                Period_AdaptionR = 1
            End If

            STyp = 5
            If SIndex > 100 Then
                STyp = 3
                read_wmonr_module1()
            ElseIf STyp = 0 Then
                STyp = 5
            End If
            SIndexProv = SIndex
            STypProv = STyp
            Monatsname_dll()
            DayNrofMonth_dll()
            dmean = TLxx_lr(datadir, 12, latitude, longitude)
            scenX = 0
            set_location_params_dll()
            dat.fd(0, 525601) = 0
            Try
                calculate_x()
            Catch ex As Exception
                If IsNumeric(ex.Message) Then
                    dat.fd(0, 525601) = Fix(ex.Message)
                Else
                    dat.fd(0, 525601) = -999
                End If
            End Try
            ' ktmin_gen2 runs even when calculate_x failed, and its own failure overwrites any
            ' earlier status with 4.
            Try
                ktmin_gen2()
            Catch ex As Exception
                dat.fd(0, 525601) = 4
            End Try
            i525600 = -1
            For i = 0 To 11
                dpm = DaysPerMonth(i)
                For dofm = 0 To dpm - 1
                    dofy = dofm + tnr(i + 1, sy(i + 1))
                    For hi = 0 To 23
                        ' t1, f1 and td1 are the next hour's values. At hour 23 they come from
                        ' hour 0 of the next day, and on the last day (dofy of 365 or more) the
                        ' current hour is repeated.
                        If hi < 23 Then
                            t1 = ta(dofy, hi + 1)
                            f1 = ff(dofy, hi + 1)
                            td1 = td(dofy, hi + 1)
                        Else
                            If dofy < 365 Then
                                t1 = ta(dofy + 1, 0)
                                f1 = ff(dofy + 1, 0)
                                td1 = td(dofy + 1, 0)
                            Else
                                t1 = ta(dofy, hi)
                                f1 = ff(dofy, hi)
                                td1 = td(dofy, hi)
                            End If

                        End If

                        ' t0, f0 and td0 are the previous hour's values. At hour 0 they come from
                        ' hour 23 of the previous day, and on day 0 the current hour is repeated.
                        If hi > 0 Then
                            t0 = ta(dofy, hi - 1)
                            f0 = ff(dofy, hi - 1)
                            td0 = td(dofy, hi - 1)
                        Else
                            If dofy > 0 Then
                                t0 = ta(dofy - 1, 23)
                                f0 = ff(dofy - 1, 23)
                                td0 = td(dofy - 1, 23)
                            Else
                                t0 = ta(dofy, hi)
                                f0 = ff(dofy, hi)
                                td0 = td(dofy, hi)
                            End If
                        End If

                        ' Each hourly value is treated as the value at minute 30 and interpolated
                        ' linearly toward the neighbouring hour; / is floating division, so there
                        ' is no integer truncation. With ta = 10 and t1 = 14, m = 45 gives
                        ' 15/60*4+10 = 11; with t0 = 6, m = 0 gives -30/60*(10-6)+10 = 8.
                        For m = 0 To 59
                            i525600 = i525600 + 1
                            ' Irradiance is taken directly from the minute series, indexed by
                            ' minute of day hi*60+m (0 to 1439), not interpolated.
                            dat.fd(0, i525600) = ghmi(dofy, hi * 60 + m)
                            If m >= 30 Then
                                tm = (m - 30) / 60 * (t1 - ta(dofy, hi)) + ta(dofy, hi)
                                fm = (m - 30) / 60 * (f1 - ff(dofy, hi)) + ff(dofy, hi)
                                tdm = (m - 30) / 60 * (td1 - td(dofy, hi)) + td(dofy, hi)
                            Else
                                tm = (m - 30) / 60 * (ta(dofy, hi) - t0) + ta(dofy, hi)
                                fm = (m - 30) / 60 * (ff(dofy, hi) - f0) + ff(dofy, hi)
                                tdm = (m - 30) / 60 * (td(dofy, hi) - td0) + td(dofy, hi)
                            End If
                            dat.fd(1, i525600) = tm
                            dat.fd(2, i525600) = fm
                            ' Relative humidity is derived from the interpolated dew point and
                            ' temperature, not interpolated itself.
                            dat.fd(3, i525600) = mnd_math.rhcalc(tdm, tm)
                        Next m
                    Next hi
                Next dofm
            Next i
            ' The period years follow the same station-type rules as the hourly version, written
            ' to column 525600.
            If STyp = 3 Then
                dat.fd(0, 525600) = beginnPT
                dat.fd(1, 525600) = endPT
                dat.fd(2, 525600) = beginnPG
                dat.fd(3, 525600) = endPG
            ElseIf STyp = 10 Then
                dat.fd(0, 525600) = beginnPT
                dat.fd(1, 525600) = endPT
                If Period_Adaption = 0 Then
                    dat.fd(2, 525600) = 1981
                    dat.fd(3, 525600) = 1990
                Else
                    dat.fd(2, 525600) = 1986
                    dat.fd(3, 525600) = 2005
                End If
            ElseIf STyp = 5 Then
                If Period_Adaption = 0 Then
                    dat.fd(0, 525600) = 1961
                    dat.fd(1, 525600) = 1990
                    dat.fd(2, 525600) = 1981
                    dat.fd(3, 525600) = 1990
                Else
                    dat.fd(0, 525600) = 2000
                    dat.fd(1, 525600) = 2009
                    dat.fd(2, 525600) = 1986
                    dat.fd(3, 525600) = 2005
                End If
            Else
                dat.fd(0, 525600) = beginnP
                dat.fd(1, 525600) = endP
                dat.fd(2, 525600) = beginnP
                dat.fd(3, 525600) = endP
            End If
            dat.fd(1, 525601) = ghi(12)
            dat.fd(2, 525601) = tti(12)
            dat.fd(3, 525601) = ffi(12)
            dat.fd(1, 525602) = IZZone
            dat.fd(2, 525602) = altitude
            get_meteo_gardazo_min = dat

        Catch ex As Exception
            ' The array is returned as filled so far; the status holds whatever value was last
            ' written.
            get_meteo_gardazo_min = dat
        End Try

    End Function
End Module
