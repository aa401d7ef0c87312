' Builds one year of weather series for a single site. Each function resets a large set of shared
' globaldefinitions settings and stores the caller's location, time zone, seed and plane
' orientation in them. It then runs Chain_algorithms.calculate_x, and for the ten-minute variant
' two more generation steps, and copies the resulting global arrays into a fixed-size record of
' rows. In every record the last row holds a status code in slot 0 and site and yearly figures in
' the following slots, while unfilled data slots keep -999. All state passes through module-level
' globals, so two calls running at once would overwrite each other's settings.
Imports System.IO

Partial Public Module mnd_module1

    ''' <summary>
    ''' Fills an hourly record with rows 0 to 10 of data and row 11 for status and yearly figures.
    ''' Inputs use sentinels: alt of -999 or below, or tzone below -12, trigger a lookup, and a
    ''' negative lage or randomseedx becomes 0. The status in fd(11, 0) is 12 when the database file
    ''' is missing, 0 after a clean run, a number taken from a calculation error message, or -999
    ''' for other failures.
    ''' </summary>
    Private Function get_meteo_hpc2(ByVal lat As Single, ByVal lon As Single, ByVal alt As Single, ByVal tzone As Single, ByVal lage As Short, ByVal randomseedx As Short, ByVal azimuth As Single, ByVal inclination As Single, ByVal datapath As String) As mnd_class1.f8761_12s
        ' These settings are rewritten on every call, so values left in the globals by an earlier
        ' call do not carry into this calculation.
        globaldefinitions.timesys = 0
        globaldefinitions.SHHIF = False
        globaldefinitions.SIndex = 0
        globaldefinitions.SName = "dorrevia"
        globaldefinitions.Fix_Albedo = -999
        globaldefinitions.STyp = 5
        globaldefinitions.Formattyp = 1
        globaldefinitions.TL_varied = True
        globaldefinitions.Tilt_model = 0
        globaldefinitions.diffuse_model = 0
        globaldefinitions.tempvariante = 0
        ' yearx is fixed at 2005, and the leap test below reads it: 2005 Mod 4 is 1, so every sy
        ' flag becomes 0.
        globaldefinitions.yearx = 2005
        globaldefinitions.IZRMProv = -30
        globaldefinitions.gen_variante = 1
        ' outputdir is assigned before datadir is replaced by datapath inside the Try, so it
        ' receives the datadir left by the previous call or the initial value.
        globaldefinitions.outputdir = globaldefinitions.datadir
        globaldefinitions.horiname = ""
        globaldefinitions.Period_Adaption = 1
        globaldefinitions.Period_AdaptionR = 1
        Dim i, j As Long
        Dim k As Short
        Dim meteo As mnd_class1.f8761_12s
        Dim tlValue As Single
        Try
            meteo.Initialize()
            ' Every hourly slot of rows 0 to 10 starts at -999, so any slot the copy loop does not
            ' reach reads as missing; row 11 is not prefilled by this loop.
            For i = 0 To 10
                For j = 0 To 8760
                    meteo.fd(i, j) = -999
                Next
            Next
            globaldefinitions.datadir = datapath
            ' userdir is set only when it is empty, so a directory set by an earlier call takes
            ' precedence over datapath.
            If globaldefinitions.userdir = "" Then
                globaldefinitions.userdir = datapath
            End If
            If randomseedx >= 0 Then
                globaldefinitions.RandomSeed = randomseedx
            Else
                globaldefinitions.RandomSeed = 0
            End If
            ' The path is joined by plain concatenation, so userdir must end with a directory
            ' separator. Without the file, status 12 is returned before any location global
            ' changes.
            If Not File.Exists(globaldefinitions.userdir & "dat2010pw.mdb") Then
                meteo.fd(11, 0) = 12
                Return meteo
            End If
            globaldefinitions.latitude = lat
            globaldefinitions.longitude = lon
            globaldefinitions.altitude = alt
            ' An altitude of -999 or below requests a lookup from latitude and longitude instead
            ' of using the argument.
            If globaldefinitions.altitude <= -999 Then
                globaldefinitions.altitude = Turbidity.Get_Altitude(globaldefinitions.latitude, globaldefinitions.longitude)
            End If
            ' Any zone of -12 or more is used as given. A smaller value, for example -99, makes
            ' calc_timezone derive the zone from the coordinates using datadir.
            If tzone >= -12 Then
                globaldefinitions.IZzoneProv = tzone
            Else
                globaldefinitions.IZZone = InterPolation.calc_timezone(globaldefinitions.datadir, globaldefinitions.latitude, globaldefinitions.longitude)
                globaldefinitions.IZzoneProv = globaldefinitions.IZZone
            End If
            If lage >= 0 Then
                globaldefinitions.lokalProv = lage
            Else
                globaldefinitions.lokalProv = 0
            End If
            globaldefinitions.SIndexProv = globaldefinitions.SIndex
            globaldefinitions.STypProv = globaldefinitions.STyp
            Sonne.Monatsname_dll()
            Sonne.DayNrofMonth_dll()
            ' check_orientation takes no arguments, so the plane angles have to be stored in the
            ' globals before it is called.
            globaldefinitions.FlAziDeg = azimuth
            globaldefinitions.FlNeigDeg = inclination
            Chain_algorithms.check_orientation()
            tlValue = Turbidity.TLxx_lr(globaldefinitions.datadir, 12, globaldefinitions.latitude, globaldefinitions.longitude)
            globaldefinitions.scenX = 0
            beginnPT = 2000
            endPT = 2009
            beginnPG = 1986
            endPG = 2005
            globaldefinitions.Ta_WiMo = 0
            globaldefinitions.Ta_SoMo = 0
            globaldefinitions.Gh_WiMo = 0
            globaldefinitions.Gh_SoMo = 0
            globaldefinitions.Ta_extr = 0
            globaldefinitions.gh_extr = 0
            globaldefinitions.Ta_year = 0
            globaldefinitions.Gh_year = 0
            ' sy holds one flag per index 0 to 13, and the day-of-year step below picks tnr's
            ' column with sy(k+1).
            If globaldefinitions.yearx Mod 4 = 0 Then
                For i = 0 To 13
                    globaldefinitions.sy(i) = 1
                Next
            Else
                For i = 0 To 13
                    globaldefinitions.sy(i) = 0
                Next
            End If
            ' Runs only after all site, orientation and period globals are set, immediately before
            ' the calculation.
            InterPolation.set_location_params_dll()
            ' Status 0 is written just before the calculation. It stays 0 unless calculate_x or a
            ' later step throws.
            meteo.fd(11, 0) = 0
            ' An error inside calculate_x is recorded but not rethrown, so the copy loop still
            ' runs on whatever the global arrays hold. A message that does not convert to a number
            ' makes the conversion throw, and the outer handler then turns the still-zero status
            ' into -999.
            Try
                Chain_algorithms.calculate_x()
            Catch calcEx As Exception
                meteo.fd(11, 0) = CSng(Fix(calcEx.Message))
            End Try
            ' j is the running hour slot across the year and starts at -1 so the first increment
            ' gives 0. For example, month 0 day 0 hour 0 is slot 0 and day 1 hour 0 is slot 24. If
            ' DaysPerMonth sums to 365, j ends at 8759 and slot 8760 keeps -999.
            j = -1
            For k = 0 To 11
                globaldefinitions.dpm = Sonne.DaysPerMonth(k)
                For globaldefinitions.dofm = 0 To globaldefinitions.dpm - 1
                    ' The day of year is the day within the month plus tnr's value for month k+1
                    ' and its leap flag; dofy then indexes all day-by-hour arrays below.
                    globaldefinitions.dofy = globaldefinitions.dofm + globaldefinitions.tnr(k + 1, globaldefinitions.sy(k + 1))
                    ' SetDay and SetHour are called for each slot before Azs and hs are read into
                    ' rows 5 and 6, so those reads follow the current day and hour.
                    Sonne.SetDay(globaldefinitions.dofy)
                    For globaldefinitions.hi = 0 To 23
                        Sonne.SetHour(globaldefinitions.hi, True)
                        j = j + 1
                        meteo.fd(0, j) = globaldefinitions.ta(globaldefinitions.dofy, globaldefinitions.hi)
                        meteo.fd(1, j) = globaldefinitions.Gh(globaldefinitions.dofy, globaldefinitions.hi)
                        meteo.fd(2, j) = globaldefinitions.dh(globaldefinitions.dofy, globaldefinitions.hi)
                        ' Only an inclination above 0 takes the plane values Gkh and Dkh. A flat
                        ' or negative inclination repeats the horizontal Gh and dh in rows 3 and
                        ' 4.
                        If globaldefinitions.FlNeigDeg > 0 Then
                            meteo.fd(3, j) = globaldefinitions.Gkh(globaldefinitions.dofy, globaldefinitions.hi)
                            meteo.fd(4, j) = globaldefinitions.Dkh(globaldefinitions.dofy, globaldefinitions.hi)
                        Else
                            meteo.fd(3, j) = globaldefinitions.Gh(globaldefinitions.dofy, globaldefinitions.hi)
                            meteo.fd(4, j) = globaldefinitions.dh(globaldefinitions.dofy, globaldefinitions.hi)
                        End If
                        ' Azs and hs are in radians. RDTODG is 180/π, so for example 0.5 rad
                        ' becomes 28.6 degrees.
                        meteo.fd(5, j) = CSng(globaldefinitions.Azs * RDTODG)
                        meteo.fd(6, j) = CSng(globaldefinitions.hs * RDTODG)
                        meteo.fd(7, j) = globaldefinitions.td(globaldefinitions.dofy, globaldefinitions.hi)
                        meteo.fd(8, j) = globaldefinitions.ppt(globaldefinitions.dofy, globaldefinitions.hi)
                        meteo.fd(9, j) = globaldefinitions.ff(globaldefinitions.dofy, globaldefinitions.hi)
                        ' snt is indexed by the running slot j, not by day and hour like the other
                        ' arrays.
                        meteo.fd(10, j) = globaldefinitions.snt(j)
                    Next
                Next
            Next
            ' Row 11 slots 1 to 9 take the altitude actually used, which may be the looked-up
            ' value, and the index-12 element of each monthly array. The plane-or-horizontal
            ' choice is the same one used for rows 3 and 4.
            meteo.fd(11, 1) = globaldefinitions.altitude
            meteo.fd(11, 2) = globaldefinitions.tti(12)
            meteo.fd(11, 3) = globaldefinitions.ghi(12)
            meteo.fd(11, 4) = globaldefinitions.DhMonth(12)
            If globaldefinitions.FlNeigDeg > 0 Then
                meteo.fd(11, 5) = globaldefinitions.gkmonth(12)
                meteo.fd(11, 6) = globaldefinitions.DkMonth(12)
            Else
                meteo.fd(11, 5) = globaldefinitions.ghi(12)
                meteo.fd(11, 6) = globaldefinitions.DhMonth(12)
            End If
            meteo.fd(11, 7) = globaldefinitions.tdi(12)
            meteo.fd(11, 8) = globaldefinitions.rri(12)
            meteo.fd(11, 9) = globaldefinitions.ffi(12)
            Return meteo
        Catch ex As Exception
            ' A status still at 0 becomes -999, while a nonzero code set by the inner handler is
            ' kept. The partly filled record is returned in either case.
            If meteo.fd(11, 0) = 0 Then meteo.fd(11, 0) = -999
            Return meteo
        End Try
    End Function

    ''' <summary>
    ''' Uses the same setup, sentinels and status codes as get_meteo_hpc2, but fills 8760 hourly
    ''' slots in rows 0 to 9 and puts status and yearly figures in row 10. The row order is Gh, dh,
    ''' the plane pair, ff, ta, then year, month, day and hour. No sun angles are written, so
    ''' Sonne.SetDay and SetHour are not called.
    ''' </summary>
    Private Function get_meteo_gasc_h(ByVal lat As Single, ByVal lon As Single, ByVal alt As Single, ByVal tzone As Single, ByVal lage As Short, ByVal randomseedx As Short, ByVal azimuth As Single, ByVal inclination As Single, ByVal datapath As String) As mnd_class1.f8760_11s
        globaldefinitions.timesys = 0
        globaldefinitions.SHHIF = False
        globaldefinitions.SIndex = 0
        globaldefinitions.SName = "dorrevia"
        globaldefinitions.Fix_Albedo = -999
        globaldefinitions.STyp = 5
        globaldefinitions.Formattyp = 1
        globaldefinitions.TL_varied = True
        globaldefinitions.Tilt_model = 0
        globaldefinitions.diffuse_model = 0
        globaldefinitions.tempvariante = 0
        globaldefinitions.yearx = 2005
        globaldefinitions.IZRMProv = -30
        globaldefinitions.gen_variante = 1
        globaldefinitions.outputdir = globaldefinitions.datadir
        globaldefinitions.horiname = ""
        globaldefinitions.Period_Adaption = 1
        globaldefinitions.Period_AdaptionR = 1
        Dim i, j As Long
        Dim k As Short
        Dim meteo As mnd_class1.f8760_11s
        Dim tlValue As Single
        Try
            meteo.Initialize()
            ' Here the loop also covers row 10, so the status row starts at -999 and its slots
            ' past 7 stay -999.
            For i = 0 To 10
                For j = 0 To 8759
                    meteo.fd(i, j) = -999
                Next
            Next
            globaldefinitions.datadir = datapath
            If globaldefinitions.userdir = "" Then
                globaldefinitions.userdir = datapath
            End If
            If randomseedx >= 0 Then
                globaldefinitions.RandomSeed = randomseedx
            Else
                globaldefinitions.RandomSeed = 0
            End If
            ' Status 12 goes to row 10, the status row of this record.
            If Not File.Exists(globaldefinitions.userdir & "dat2010pw.mdb") Then
                meteo.fd(10, 0) = 12
                Return meteo
            End If
            globaldefinitions.latitude = lat
            globaldefinitions.longitude = lon
            globaldefinitions.altitude = alt
            If globaldefinitions.altitude <= -999 Then
                globaldefinitions.altitude = Turbidity.Get_Altitude(globaldefinitions.latitude, globaldefinitions.longitude)
            End If
            If tzone >= -12 Then
                globaldefinitions.IZzoneProv = tzone
            Else
                globaldefinitions.IZZone = InterPolation.calc_timezone(globaldefinitions.datadir, globaldefinitions.latitude, globaldefinitions.longitude)
                globaldefinitions.IZzoneProv = globaldefinitions.IZZone
            End If
            If lage >= 0 Then
                globaldefinitions.lokalProv = lage
            Else
                globaldefinitions.lokalProv = 0
            End If
            globaldefinitions.SIndexProv = globaldefinitions.SIndex
            globaldefinitions.STypProv = globaldefinitions.STyp
            Sonne.Monatsname_dll()
            Sonne.DayNrofMonth_dll()
            globaldefinitions.FlAziDeg = azimuth
            globaldefinitions.FlNeigDeg = inclination
            Chain_algorithms.check_orientation()
            tlValue = Turbidity.TLxx_lr(globaldefinitions.datadir, 12, globaldefinitions.latitude, globaldefinitions.longitude)
            globaldefinitions.scenX = 0
            beginnPT = 2000
            endPT = 2009
            beginnPG = 1986
            endPG = 2005
            globaldefinitions.Ta_WiMo = 0
            globaldefinitions.Ta_SoMo = 0
            globaldefinitions.Gh_WiMo = 0
            globaldefinitions.Gh_SoMo = 0
            globaldefinitions.Ta_extr = 0
            globaldefinitions.gh_extr = 0
            globaldefinitions.Ta_year = 0
            globaldefinitions.Gh_year = 0
            If globaldefinitions.yearx Mod 4 = 0 Then
                For i = 0 To 13
                    globaldefinitions.sy(i) = 1
                Next
            Else
                For i = 0 To 13
                    globaldefinitions.sy(i) = 0
                Next
            End If
            InterPolation.set_location_params_dll()
            meteo.fd(10, 0) = 0
            Try
                Chain_algorithms.calculate_x()
            Catch calcEx As Exception
                meteo.fd(10, 0) = CSng(Fix(calcEx.Message))
            End Try
            ' Same running slot as in the hourly variant, reaching 8759 for a 365-day year; this
            ' array has no spare slot after that.
            j = -1
            For k = 0 To 11
                globaldefinitions.dpm = Sonne.DaysPerMonth(k)
                For globaldefinitions.dofm = 0 To globaldefinitions.dpm - 1
                    globaldefinitions.dofy = globaldefinitions.dofm + globaldefinitions.tnr(k + 1, globaldefinitions.sy(k + 1))
                    For globaldefinitions.hi = 0 To 23
                        j = j + 1
                        meteo.fd(0, j) = globaldefinitions.Gh(globaldefinitions.dofy, globaldefinitions.hi)
                        meteo.fd(1, j) = globaldefinitions.dh(globaldefinitions.dofy, globaldefinitions.hi)
                        If globaldefinitions.FlNeigDeg > 0 Then
                            meteo.fd(2, j) = globaldefinitions.Gkh(globaldefinitions.dofy, globaldefinitions.hi)
                            meteo.fd(3, j) = globaldefinitions.Dkh(globaldefinitions.dofy, globaldefinitions.hi)
                        Else
                            meteo.fd(2, j) = globaldefinitions.Gh(globaldefinitions.dofy, globaldefinitions.hi)
                            meteo.fd(3, j) = globaldefinitions.dh(globaldefinitions.dofy, globaldefinitions.hi)
                        End If
                        meteo.fd(4, j) = globaldefinitions.ff(globaldefinitions.dofy, globaldefinitions.hi)
                        meteo.fd(5, j) = globaldefinitions.ta(globaldefinitions.dofy, globaldefinitions.hi)
                        ' Calendar columns are 1-based: slot 0 is written as year 2005, month 1,
                        ' day 1, hour 1, and the last hour of a day as hour 24.
                        meteo.fd(6, j) = globaldefinitions.yearx
                        meteo.fd(7, j) = k + 1
                        meteo.fd(8, j) = globaldefinitions.dofm + 1
                        meteo.fd(9, j) = globaldefinitions.hi + 1
                    Next
                Next
            Next
            meteo.fd(10, 1) = globaldefinitions.altitude
            meteo.fd(10, 2) = globaldefinitions.tti(12)
            meteo.fd(10, 3) = globaldefinitions.ghi(12)
            meteo.fd(10, 4) = globaldefinitions.DhMonth(12)
            If globaldefinitions.FlNeigDeg > 0 Then
                meteo.fd(10, 5) = globaldefinitions.gkmonth(12)
                meteo.fd(10, 6) = globaldefinitions.DkMonth(12)
            Else
                meteo.fd(10, 5) = globaldefinitions.ghi(12)
                meteo.fd(10, 6) = globaldefinitions.DhMonth(12)
            End If
            ' Row 10 ends at slot 7. Unlike get_meteo_hpc2, tdi(12) and rri(12) are not stored.
            meteo.fd(10, 7) = globaldefinitions.ffi(12)
            Return meteo
        Catch ex As Exception
            ' Because row 10 was prefilled with -999, a failure before status 0 is written already
            ' reads -999 here. A status of 0 is changed to -999, and a code from the inner handler
            ' is kept.
            If meteo.fd(10, 0) = 0 Then meteo.fd(10, 0) = -999
            Return meteo
        End Try
    End Function

    ''' <summary>
    ''' Produces 52560 ten-minute slots, which is 365 days × 24 hours × 6. Rows 0 to 3 are
    ''' ten-minute means of the per-minute arrays ghmi, dhmi, gkmi and dkmi. Rows 4 and 5 are wind
    ''' and temperature interpolated from hourly values, and rows 6 to 10 are year, month, day, hour
    ''' and minute, all 1-based. Row 11 holds status and yearly figures, with the same setup and
    ''' status rules as the hourly functions.
    ''' </summary>
    Private Function get_meteo_gasc_min(ByVal lat As Single, ByVal lon As Single, ByVal alt As Single, ByVal tzone As Single, ByVal lage As Short, ByVal randomseedx As Short, ByVal azimuth As Single, ByVal inclination As Single, ByVal datapath As String) As mnd_class1.f52560_12s
        Dim outDay, outMonth As Short
        globaldefinitions.timesys = 0
        globaldefinitions.SHHIF = False
        globaldefinitions.SIndex = 0
        globaldefinitions.SName = "dorrevia"
        globaldefinitions.Fix_Albedo = -999
        globaldefinitions.STyp = 5
        globaldefinitions.Formattyp = 1
        globaldefinitions.TL_varied = True
        globaldefinitions.Tilt_model = 0
        globaldefinitions.diffuse_model = 0
        globaldefinitions.tempvariante = 0
        globaldefinitions.yearx = 2005
        globaldefinitions.IZRMProv = -30
        globaldefinitions.gen_variante = 1
        globaldefinitions.outputdir = globaldefinitions.datadir
        globaldefinitions.horiname = ""
        globaldefinitions.Period_Adaption = 1
        globaldefinitions.Period_AdaptionR = 1
        Dim i, j As Long
        Dim k As Short
        Dim minute As Long
        Dim meteo As mnd_class1.f52560_12s
        Dim tlValue, dhSum, dkSum As Single
        Dim outDayOfYear As Short
        Dim windSpeed, ffNext, ffPrev, ghSum, gkSum As Single
        Dim outHour, outMinute As Short
        Dim temperature, taNext, taPrev As Single
        Try
            meteo.Initialize()
            ' Rows 0 to 11 all start at -999, including the status row.
            For i = 0 To 11
                For j = 0 To 52559
                    meteo.fd(i, j) = -999
                Next
            Next
            globaldefinitions.datadir = datapath
            If globaldefinitions.userdir = "" Then
                globaldefinitions.userdir = datapath
            End If
            If randomseedx >= 0 Then
                globaldefinitions.RandomSeed = randomseedx
            Else
                globaldefinitions.RandomSeed = 0
            End If
            If Not File.Exists(globaldefinitions.userdir & "dat2010pw.mdb") Then
                meteo.fd(11, 0) = 12
                Return meteo
            End If
            globaldefinitions.latitude = lat
            globaldefinitions.longitude = lon
            globaldefinitions.altitude = alt
            If globaldefinitions.altitude <= -999 Then
                globaldefinitions.altitude = Turbidity.Get_Altitude(globaldefinitions.latitude, globaldefinitions.longitude)
            End If
            If tzone >= -12 Then
                globaldefinitions.IZzoneProv = tzone
            Else
                globaldefinitions.IZZone = InterPolation.calc_timezone(globaldefinitions.datadir, globaldefinitions.latitude, globaldefinitions.longitude)
                globaldefinitions.IZzoneProv = globaldefinitions.IZZone
            End If
            If lage >= 0 Then
                globaldefinitions.lokalProv = lage
            Else
                globaldefinitions.lokalProv = 0
            End If
            globaldefinitions.SIndexProv = globaldefinitions.SIndex
            globaldefinitions.STypProv = globaldefinitions.STyp
            Sonne.Monatsname_dll()
            Sonne.DayNrofMonth_dll()
            globaldefinitions.FlAziDeg = azimuth
            globaldefinitions.FlNeigDeg = inclination
            Chain_algorithms.check_orientation()
            tlValue = Turbidity.TLxx_lr(globaldefinitions.datadir, 12, globaldefinitions.latitude, globaldefinitions.longitude)
            globaldefinitions.scenX = 0
            beginnPT = 2000
            endPT = 2009
            beginnPG = 1986
            endPG = 2005
            globaldefinitions.Ta_WiMo = 0
            globaldefinitions.Ta_SoMo = 0
            globaldefinitions.Gh_WiMo = 0
            globaldefinitions.Gh_SoMo = 0
            globaldefinitions.Ta_extr = 0
            globaldefinitions.gh_extr = 0
            globaldefinitions.Ta_year = 0
            globaldefinitions.Gh_year = 0
            If globaldefinitions.yearx Mod 4 = 0 Then
                For i = 0 To 13
                    globaldefinitions.sy(i) = 1
                Next
            Else
                For i = 0 To 13
                    globaldefinitions.sy(i) = 0
                Next
            End If
            InterPolation.set_location_params_dll()
            meteo.fd(11, 0) = 0
            Try
                ' ktmin_gen2 and diffuse_dirint run after calculate_x in the same guarded block.
                ' An error in any of the three therefore sets the status and skips the steps after
                ' it.
                Chain_algorithms.calculate_x()
                mngen.ktmin_gen2()
                mngen.diffuse_dirint()
            Catch calcEx As Exception
                meteo.fd(11, 0) = CSng(Fix(calcEx.Message))
            End Try
            ' The four sums collect ten one-minute values each and are reset after every written
            ' slot, so they must start at 0.
            ghSum = 0
            dhSum = 0
            gkSum = 0
            dkSum = 0
            j = -1
            For k = 0 To 11
                globaldefinitions.dpm = Sonne.DaysPerMonth(k)
                For globaldefinitions.dofm = 0 To globaldefinitions.dpm - 1
                    globaldefinitions.dofy = globaldefinitions.dofm + globaldefinitions.tnr(k + 1, globaldefinitions.sy(k + 1))
                    For globaldefinitions.hi = 0 To 23
                        ' Picks the next hourly value for interpolation: the same day's next hour,
                        ' otherwise hour 0 of the next day. When dofy is 365 or more, the current
                        ' hour stands in, making the slope after it flat.
                        If globaldefinitions.hi < 23 Then
                            taNext = globaldefinitions.ta(globaldefinitions.dofy, globaldefinitions.hi + 1)
                            ffNext = globaldefinitions.ff(globaldefinitions.dofy, globaldefinitions.hi + 1)
                        ElseIf globaldefinitions.dofy < 365 Then
                            taNext = globaldefinitions.ta(globaldefinitions.dofy + 1, 0)
                            ffNext = globaldefinitions.ff(globaldefinitions.dofy + 1, 0)
                        Else
                            taNext = globaldefinitions.ta(globaldefinitions.dofy, globaldefinitions.hi)
                            ffNext = globaldefinitions.ff(globaldefinitions.dofy, globaldefinitions.hi)
                        End If
                        ' The previous value mirrors this: hour 23 of the day before, or the
                        ' current hour itself when dofy is 0.
                        If globaldefinitions.hi > 0 Then
                            taPrev = globaldefinitions.ta(globaldefinitions.dofy, globaldefinitions.hi - 1)
                            ffPrev = globaldefinitions.ff(globaldefinitions.dofy, globaldefinitions.hi - 1)
                        ElseIf globaldefinitions.dofy > 0 Then
                            taPrev = globaldefinitions.ta(globaldefinitions.dofy - 1, 23)
                            ffPrev = globaldefinitions.ff(globaldefinitions.dofy - 1, 23)
                        Else
                            taPrev = globaldefinitions.ta(globaldefinitions.dofy, globaldefinitions.hi)
                            ffPrev = globaldefinitions.ff(globaldefinitions.dofy, globaldefinitions.hi)
                        End If
                        For minute = 0 To 59
                            ' The minute arrays are indexed by minute of day: hour 2 minute 15
                            ' reads index 135.
                            ghSum += globaldefinitions.ghmi(globaldefinitions.dofy, globaldefinitions.hi * 60 + minute)
                            dhSum += globaldefinitions.dhmi(globaldefinitions.dofy, globaldefinitions.hi * 60 + minute)
                            gkSum += globaldefinitions.gkmi(globaldefinitions.dofy, globaldefinitions.hi * 60 + minute)
                            dkSum += globaldefinitions.dkmi(globaldefinitions.dofy, globaldefinitions.hi * 60 + minute)
                            ' At minutes 9, 19, 29, 39, 49 and 59 the sums become block means,
                            ' giving six slots per hour. For example, ten values summing to 4500
                            ' give 450.
                            If (minute + 1) Mod 10 = 0 Then
                                ghSum /= 10
                                dhSum /= 10
                                gkSum /= 10
                                dkSum /= 10
                                ' The last block of an hour is labelled with the next hour and
                                ' minute -1, which is written as minute 0. For example, hour 5
                                ' minute 59 gives outHour 6, written as hour 7 minute 0.
                                If minute = 59 Then
                                    outMinute = -1
                                    outHour = CShort(globaldefinitions.hi + 1)
                                    ' At hour 23 the label moves to hour 0 of the next day, and
                                    ' past the month's last day to day 0 of the next month.
                                    ' outMonth is reassigned only on a month change; otherwise it
                                    ' keeps k from the minute-49 block of the same hour, as outDay
                                    ' does when the hour does not roll over.
                                    If outHour = 24 Then
                                        outDayOfYear = CShort(globaldefinitions.dofy + 1)
                                        outDay = CShort(globaldefinitions.dofm + 1)
                                        outHour = 0
                                        If outDay > globaldefinitions.dpm - 1 Then
                                            outDay = 0
                                            outMonth = CShort(k + 1)
                                            ' The final December block cannot roll into a new
                                            ' year. It keeps its own day and hour with minute 59,
                                            ' written as month 12, hour 24, minute 60 and that
                                            ' month's last day.
                                            If outMonth > 11 Then
                                                outMinute = 59
                                                outMonth = k
                                                outHour = globaldefinitions.hi
                                                outDay = globaldefinitions.dofm
                                                outDayOfYear = globaldefinitions.dofy
                                            End If
                                        End If
                                    End If
                                Else
                                    ' Other blocks are labelled with their last minute: the block
                                    ' of minutes 0 to 9 gets minute 9, written as 10.
                                    outMinute = CShort(minute)
                                    outMonth = k
                                    outHour = globaldefinitions.hi
                                    outDay = globaldefinitions.dofm
                                    outDayOfYear = globaldefinitions.dofy
                                End If
                                ' The hourly value is treated as the value at minute 30. Later
                                ' minutes move linearly toward the next hour and earlier minutes
                                ' come from the previous hour; / yields a fractional factor. For
                                ' example, ta 10 with next 16 at minute 39 gives 9/60 × 6 + 10 =
                                ' 10.9, and with previous 7 at minute 9 it gives -21/60 × 3 + 10 =
                                ' 8.95.
                                If minute >= 30 Then
                                    temperature = CSng((minute - 30) / 60 * (taNext - globaldefinitions.ta(globaldefinitions.dofy, globaldefinitions.hi)) + globaldefinitions.ta(globaldefinitions.dofy, globaldefinitions.hi))
                                    windSpeed = CSng((minute - 30) / 60 * (ffNext - globaldefinitions.ff(globaldefinitions.dofy, globaldefinitions.hi)) + globaldefinitions.ff(globaldefinitions.dofy, globaldefinitions.hi))
                                Else
                                    temperature = CSng((minute - 30) / 60 * (globaldefinitions.ta(globaldefinitions.dofy, globaldefinitions.hi) - taPrev) + globaldefinitions.ta(globaldefinitions.dofy, globaldefinitions.hi))
                                    windSpeed = CSng((minute - 30) / 60 * (globaldefinitions.ff(globaldefinitions.dofy, globaldefinitions.hi) - ffPrev) + globaldefinitions.ff(globaldefinitions.dofy, globaldefinitions.hi))
                                End If
                                ' j counts written blocks: six per hour give 8760 × 6 = 52560
                                ' slots for a 365-day year.
                                j = j + 1
                                meteo.fd(0, j) = ghSum
                                meteo.fd(1, j) = dhSum
                                ' As in the hourly functions, a flat or negative inclination
                                ' repeats the horizontal means in rows 2 and 3.
                                If globaldefinitions.FlNeigDeg > 0 Then
                                    meteo.fd(2, j) = gkSum
                                    meteo.fd(3, j) = dkSum
                                Else
                                    meteo.fd(2, j) = ghSum
                                    meteo.fd(3, j) = dhSum
                                End If
                                meteo.fd(4, j) = windSpeed
                                meteo.fd(5, j) = temperature
                                meteo.fd(6, j) = globaldefinitions.yearx
                                meteo.fd(7, j) = outMonth + 1
                                meteo.fd(8, j) = outDay + 1
                                meteo.fd(9, j) = outHour + 1
                                meteo.fd(10, j) = outMinute + 1
                                ghSum = 0
                                dhSum = 0
                                gkSum = 0
                                dkSum = 0
                            End If
                        Next
                    Next
                Next
            Next
            ' The yearly slots repeat get_meteo_gasc_h's selection and are not recomputed from the
            ' ten-minute means written above.
            meteo.fd(11, 1) = globaldefinitions.altitude
            meteo.fd(11, 2) = globaldefinitions.tti(12)
            meteo.fd(11, 3) = globaldefinitions.ghi(12)
            meteo.fd(11, 4) = globaldefinitions.DhMonth(12)
            If globaldefinitions.FlNeigDeg > 0 Then
                meteo.fd(11, 5) = globaldefinitions.gkmonth(12)
                meteo.fd(11, 6) = globaldefinitions.DkMonth(12)
            Else
                meteo.fd(11, 5) = globaldefinitions.ghi(12)
                meteo.fd(11, 6) = globaldefinitions.DhMonth(12)
            End If
            meteo.fd(11, 7) = globaldefinitions.ffi(12)
            Return meteo
        Catch ex As Exception
            ' Row 11 started at -999, so an early failure already reads -999. A status of 0
            ' becomes -999, and a code from the inner handler is kept.
            If meteo.fd(11, 0) = 0 Then meteo.fd(11, 0) = -999
            Return meteo
        End Try
    End Function

End Module
