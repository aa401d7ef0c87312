' Three entry points each set a shared group of module-level settings for one site, run
' calculate_x, and copy the resulting monthly and annual arrays into fixed-size result grids whose
' unfilled cells hold -999. Each one first resets the run options and checks that dat2010pw.mdb
' exists under userdir, returning status 12 if it does not. It then fills in a missing altitude
' and time zone, prepares the month tables and location parameters, and calculates. If calculate_x
' throws an exception whose message is numeric, that number becomes the status in the grid's
' status cell; any other exception gives -999, and an outer handler returns the partly filled grid
' instead of throwing. Because all settings live in shared module state, each call overwrites what
' the previous one left, and concurrent calls would share the same state.
Imports mnd_70.globaldefinitions
Imports Microsoft.VisualBasic
Imports System
Imports System.IO
Imports mnd_70.mnd_class1
Imports mnd_70.mnd_module1
Partial Public Module mnd_module1
    ''' <summary>
    ''' Year range chosen from period_TTX: 1961 to 1990 for 0, otherwise 2000 to 2009. get_ttx_pvd
    ''' always uses the second range.
    ''' </summary>
    Private beginnPT As Short
    ''' <summary>
    ''' Year range chosen from period_GHX: 1981 to 1990 for 0, otherwise 1986 to 2005. Both etu
    ''' functions copy beginnPG and endPG into the period column of their result.
    ''' </summary>
    Private beginnPG As Short

    Private endPT As Short
    Private endPG As Short


    ''' <summary>
    ''' Runs one calculation with fixed settings and the caller's seed, and returns a pa3. fd(0) is
    ''' the status (0 for success, 12 for a missing database, or an exception code or -999). fd(1)
    ''' is the lowest of the twelve minti values. fd(2) is a high order statistic of the hourly ta
    ''' values in the month with the largest tti. fd(3) stays -999. No return type is declared, so
    ''' callers receive the result as Object.
    ''' </summary>
    Private Function get_ttx_pvd(lat As Single, lon As Single, alt As Single, tzone As Single, lage As Short, datapath As String, option_tmy3x As Boolean, randomseedx As Short)

        Dim help11x As Single
        Dim i As Long
        Dim j As Short
        Dim maxttm As Single
        Dim minttm As Single
        Dim monat As Short
        Dim pvd As pa3
        Dim tadum As Single()


        timesys = 0
        SHHIf = False
        Sindex = 0
        Sname = "hott"
        Fix_Albedo = -999
        Styp = 5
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

        pvd = New pa3
        Try

            pvd.Initialize()

            ' All four slots start at -999, so any slot not reached before an early exit or an
            ' exception still reads as missing.
            For i = 0 To 3
                pvd.fd(i) = -999
            Next
            option_tmy3 = option_tmy3x
            datadir = datapath

            ' userdir is filled only when it is empty, so after the first call it keeps that first
            ' datapath, and later calls check the database under that directory.
            If userdir = "" Then userdir = datapath

            RandomSeed = randomseedx

            ' userdir is joined to the file name with no separator added, so it must end with a
            ' path separator.
            If Not System.IO.File.Exists(userdir & "dat2010pw.mdb") Then
                pvd.fd(0) = 12
                get_ttx_pvd = pvd
                Exit Function
            End If
            latitude = lat
            longitude = lon
            altitude = alt
            ' An altitude of -999 or lower means the caller has none, and it is looked up from the
            ' coordinates instead.
            If altitude <= -999 Then
                altitude = Get_Altitude(latitude, longitude)
            End If


            ' Offsets of -12 and above are used as given; anything lower, for example -99, makes
            ' calc_timezone derive the zone from the coordinates.
            If tzone >= -12 Then
                IZzoneProv = tzone
            Else
                IZZone = calc_timezone(datadir, latitude, longitude)
                IZzoneProv = IZZone

            End If

            lokalProv = lage
            SIndexProv = Sindex
            STypProv = Styp

            Monatsname_dll()
            DayNrofMonth_dll()

            FlAziDeg = 0F
            FlNeigDeg = 0

            check_orientation()

            help11x = TLxx_lr(datadir, 12, latitude, longitude)
            scenX = 0
            beginnPT = 2000
            endPT = 2009
            beginnPG = 1986
            endPG = 2005

            Ta_WiMo = 0
            Ta_SoMo = 0
            Gh_WiMo = 0
            Gh_SoMo = 0
            Ta_extr = 0
            gh_extr = 0
            Ta_year = 0
            Gh_year = 0





            ' yearx is fixed at 2005 above, and 2005 Mod 4 = 1, so every leap flag in sy is
            ' cleared; the leap branch runs only if yearx is changed.
            If yearx Mod 4 = 0 Then
                For i = 0 To 13
                    sy(i) = 1
                Next i
            Else
                For i = 0 To 13
                    sy(i) = 0
                Next i
            End If

            set_location_params_dll()



            ' Status is set to success before the run. The post-processing below still runs if
            ' calculate_x fails, using whatever the arrays then hold.
            pvd.fd(0) = 0

            Try

                calculate_x()
            Catch ex As Exception
                ' Errors arrive through the exception message: numeric text such as "7.9" becomes
                ' status 7, because Fix truncates the fraction.
                If IsNumeric(ex.Message) Then
                    pvd.fd(0) = Fix(ex.Message)
                Else
                    pvd.fd(0) = -999
                End If
            End Try

            ' The start values 100 and -100 are replaced by any month below or above them. On a
            ' tie for the maximum, the earliest month is kept, and if no tti exceeds -100, monat
            ' stays 0.
            minttm = 100
            maxttm = -100

            For j = 0 To 11
                If minti(j) < minttm Then minttm = minti(j)
                If tti(j) > maxttm Then
                    maxttm = tti(j)
                    monat = j
                End If
            Next


            pvd.fd(1) = minttm

            ' Gathers every hourly ta value of the chosen month into one flat array, storing hour
            ' hi of day dofm at index dofm*24+hi. The day of year comes from tnr, looked up by the
            ' 1-based month and that month's leap flag.
            dpm = DaysPerMonth(monat)
            ReDim tadum(dpm * 24 - 1)
            dofm = 0
            While dofm <= dpm - 1

                dofy = dofm + tnr(monat + 1, sy(monat + 1))

                hi = 0
                While hi <= 23
                    tadum(dofm * 24 + hi) = ta(dofy, hi)
                    hi = hi + 1
                End While
                dofm = dofm + 1
            End While

            ' After the ascending sort, the index taken lies 15 or 16 places below the top: 28
            ' days give 672 values and index 657, 29 give 696 and 681, 30 give 720 and 704, and 31
            ' give 744 and 728. In each case this is about the 97.8th percentile.
            Array.Sort(tadum)

            ' This default equals the 28-day case and is kept if dpm falls outside 28 to 31.
            pvd.fd(2) = tadum(657)

            Select Case dpm

                Case 28
                    pvd.fd(2) = tadum(657)
                Case 29
                    pvd.fd(2) = tadum(681)
                Case 30
                    pvd.fd(2) = tadum(704)
                Case 31
                    pvd.fd(2) = tadum(728)

            End Select


            get_ttx_pvd = pvd
        Catch ex As Exception
            get_ttx_pvd = pvd
        End Try

    End Function

    ''' <summary>
    ''' Runs the monthly calculation three times, with seeds 1, 2 and 3, and places the results side
    ''' by side in a 15 by 39 grid. Columns 0 to 11, 12 to 23 and 24 to 35 hold the twelve months of
    ''' each run, and column 36 stays -999. Column 37, rows 0 to 3, holds the two year ranges.
    ''' Column 38 holds the status in row 0, the annual values (index 12) from the most recent
    ''' calculate_x call in rows 1 to 13, and SHF in row 14.
    ''' </summary>
    Private Function get_meteo_etu3_m(lat As Single, lon As Single, alt As Single,
                                      tzone As Single, lage As Short, datapath As String,
                                      outpath As String, horname As String,
                                      period_TTX As Short, period_GHX As Short,
                                      Ta_WiMoX As Short, Ta_SoMoX As Short,
                                      Gh_WiMoX As Short, Gh_SoMoX As Short,
                                      Ta_extrX As Short, gh_extrX As Short,
                                      Ta_yearX As Short, Gh_yearX As Short) As mnd_class1.f39_15s

        Dim help11x As Single
        Dim i As Long
        Dim j As Long
        Dim k As Long
        Dim l As Short
        Dim ts As f39_15s


        timesys = 0
        SHHIf = False
        Sindex = 0
        Sname = "hott"
        Fix_Albedo = -999
        Styp = 5
        Formattyp = 13
        TL_varied = True
        Tilt_model = 0
        diffuse_model = 0
        tempvariante = 0
        yearx = 2005
        IZRMProv = -30
        RandomSeed = 0
        gen_variante = 8
        option_tmy3 = False

        ts = New f39_15s
        Try


            ts.Initialize()

            ' Every cell starts at -999, so unwritten cells, including those of runs that never
            ' finished, read as missing.
            For i = 0 To 14
                For j = 0 To 38
                    ts.fd(i, j) = -999
                Next
            Next


            datadir = datapath
            ' outputdir is later joined to horname in the same way, so outpath also needs a
            ' trailing separator.
            outputdir = outpath

            If userdir = "" Then userdir = datapath

            If Not System.IO.File.Exists(userdir & "dat2010pw.mdb") Then
                ts.fd(0, 38) = 12
                get_meteo_etu3_m = ts
                Exit Function
            End If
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
            SIndexProv = Sindex
            STypProv = Styp


            Monatsname_dll()
            DayNrofMonth_dll()

            FlAziDeg = 0
            FlNeigDeg = 0

            check_orientation()

            help11x = TLxx_lr(datadir, 12, latitude, longitude)
            scenX = 0

            ' Only 0 or 1 is accepted; any other value, for example 5 or -1, falls back to 1.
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

            ' Period 0 selects 1961 to 1990 and 1981 to 1990; period 1 selects 2000 to 2009 and
            ' 1986 to 2005. Output column 37 repeats these years.
            If Period_Adaption = 0 Then
                beginnPT = 1961
                endPT = 1990
            Else
                beginnPT = 2000
                endPT = 2009
            End If

            If Period_AdaptionR = 0 Then
                beginnPG = 1981
                endPG = 1990
            Else
                beginnPG = 1986
                endPG = 2005
            End If




            Ta_WiMo = Ta_WiMoX
            Ta_SoMo = Ta_SoMoX
            Gh_WiMo = Gh_WiMoX
            Gh_SoMo = Gh_SoMoX
            Ta_extr = Ta_extrX
            gh_extr = gh_extrX
            Ta_year = Ta_yearX
            Gh_year = Gh_yearX

            If yearx Mod 4 = 0 Then
                For i = 0 To 13
                    sy(i) = 1
                Next i
            Else
                For i = 0 To 13
                    sy(i) = 0
                Next i
            End If

            set_location_params_dll()

            ' An empty name or "-999" leaves the horizon unchanged, "auto" computes it from the
            ' location, and any other name is read as a file under outputdir.
            If horname.Length > 0 Then
                If horname = "auto" Then
                    calc_horizonline()
                Else
                    If horname <> "-999" Then
                        HoriChoose(outputdir & horname)
                    End If
                End If
            End If



            ts.fd(0, 38) = 0
            Try
                ' j counts output columns across the runs, so run k fills columns 12k to 12k+11;
                ' for example, run k = 2 writes its first month to column 24.
                j = -1
                For k = 0 To 2
                    ' Each pass overwrites the global seed and the monthly arrays, so the results
                    ' are copied before the next calculate_x. The seed is left at 3 afterwards.
                    RandomSeed = k + 1
                    calculate_x()

                    For l = 0 To 11
                        j = j + 1
                        ts.fd(0, j) = bgi(l)
                        ts.fd(1, j) = ddi(l)
                        ts.fd(2, j) = ffi(l)
                        ' Row 3 is row 2 scaled by 0.97, and row 4 is a constant -999 placeholder.
                        ts.fd(3, j) = ffi(l) * 0.97
                        ts.fd(4, j) = -999
                        ts.fd(5, j) = rri(l)
                        ts.fd(6, j) = ppi(l)
                        ts.fd(7, j) = tti(l)
                        ts.fd(8, j) = rhi(l)
                        ts.fd(9, j) = bkmonth(l)
                        ' Row 10 takes dhhmonth when SHF is set and DhMonth otherwise; the annual
                        ' block below makes the same choice.
                        If SHF Then
                            ts.fd(10, j) = dhhmonth(l)
                        Else
                            ts.fd(10, j) = DhMonth(l)
                        End If
                        ts.fd(11, j) = ghlumm(l)
                        ts.fd(12, j) = irumon(l)
                        ts.fd(13, j) = irdmon(l)
                        ts.fd(14, j) = snowmon(l)
                    Next
                Next
            Catch ex As Exception
                ' A failure in any pass ends the loop, leaves the columns of later passes at -999
                ' and records the code in fd(0, 38).
                If IsNumeric(ex.Message) Then
                    ts.fd(0, 38) = Fix(ex.Message)
                Else
                    ts.fd(0, 38) = -999
                End If
            End Try

            ' The year rows are written even when a run has failed.
            If Period_Adaption = 0 Then
                ts.fd(0, 37) = 1961
                ts.fd(1, 37) = 1990
                ts.fd(2, 37) = beginnPG
                ts.fd(3, 37) = endPG
            Else
                ts.fd(0, 37) = 2000
                ts.fd(1, 37) = 2009
                ts.fd(2, 37) = beginnPG
                ts.fd(3, 37) = endPG
            End If
            ' The annual block sits one row higher than the monthly layout and lists ppi before
            ' rri, with no scaled row and no placeholder row.
            ts.fd(1, 38) = bgi(12)
            ts.fd(2, 38) = ddi(12)
            ts.fd(3, 38) = ffi(12)
            ts.fd(4, 38) = ppi(12)
            ts.fd(5, 38) = rri(12)
            ts.fd(6, 38) = tti(12)
            ts.fd(7, 38) = rhi(12)
            ts.fd(8, 38) = bkmonth(12)
            If SHF Then
                ts.fd(9, 38) = dhhmonth(12)
            Else
                ts.fd(9, 38) = DhMonth(12)
            End If
            ts.fd(10, 38) = ghlumm(12)
            ts.fd(11, 38) = irumon(12)
            ts.fd(12, 38) = irdmon(12)
            ts.fd(13, 38) = snowmon(12)

            ' Row 14 holds SHF itself, converted to the grid's element type.
            ts.fd(14, 38) = SHF

            get_meteo_etu3_m = ts
        Catch ex As Exception
            get_meteo_etu3_m = ts
        End Try


    End Function

    ''' <summary>
    ''' Single-run variant that returns a 15 by 15 grid. Columns 0 to 11 are months, and column 12
    ''' holds the annual values (index 12) in the monthly row layout. Column 13, rows 0 to 3, holds
    ''' the year ranges. Column 14 holds the status in row 0 and the annual values again, in the
    ''' shifted layout, in rows 1 to 12. Row 13 of column 14 stays -999, and row 14 holds SHF.
    ''' </summary>
    Private Function get_meteo_etu_m(lat As Single, lon As Single, alt As Single, tzone As Single, lage As Short, datapath As String, outpath As String, horname As String, period_TTX As Short, period_GHX As Short, Ta_WiMoX As Short, Ta_SoMoX As Short, Gh_WiMoX As Short, Gh_SoMoX As Short, Ta_extrX As Short, gh_extrX As Short, Ta_yearX As Short, Gh_yearX As Short, randomseedX As Short) As f15_15s

        Dim help11x As Single
        Dim i As Long
        Dim j As Long
        Dim k As Short
        Dim etu As f15_15s

        timesys = 0
        SHHIf = False
        Sindex = 0
        Sname = "hott"
        Fix_Albedo = -999
        Styp = 5
        Formattyp = 13
        TL_varied = True
        Tilt_model = 0
        diffuse_model = 0
        tempvariante = 0
        yearx = 2005
        IZRMProv = -30
        ' Same settings as the three-run version, except gen_variante is 1 instead of 8 and the
        ' seed comes from the caller.
        gen_variante = 1
        option_tmy3 = False

        etu = New f15_15s()
        Try

            etu.Initialize()


            For i = 0 To 14
                For j = 0 To 14
                    etu.fd(i, j) = -999
                Next
            Next

            datadir = datapath
            outputdir = outpath

            If userdir = "" Then userdir = datapath

            If Not System.IO.File.Exists(userdir & "dat2010pw.mdb") Then
                etu.fd(0, 14) = 12
                get_meteo_etu_m = etu
                Exit Function
            End If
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
            SIndexProv = Sindex
            STypProv = Styp
            RandomSeed = randomseedX


            Monatsname_dll()
            DayNrofMonth_dll()

            FlAziDeg = 0
            FlNeigDeg = 0

            check_orientation()

            help11x = TLxx_lr(datadir, 12, latitude, longitude)
            scenX = 0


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

            If Period_Adaption = 0 Then
                beginnPT = 1961
                endPT = 1990
            Else
                beginnPT = 2000
                endPT = 2009
            End If

            If Period_AdaptionR = 0 Then
                beginnPG = 1981
                endPG = 1990
            Else
                beginnPG = 1986
                endPG = 2005
            End If


            Ta_WiMo = Ta_WiMoX
            Ta_SoMo = Ta_SoMoX
            Gh_WiMo = Gh_WiMoX
            Gh_SoMo = Gh_SoMoX
            Ta_extr = Ta_extrX
            gh_extr = gh_extrX
            Ta_year = Ta_yearX
            Gh_year = Gh_yearX

            If yearx Mod 4 = 0 Then
                For i = 0 To 13
                    sy(i) = 1
                Next i
            Else
                For i = 0 To 13
                    sy(i) = 0
                Next i
            End If

            set_location_params_dll()

            If horname.Length > 0 Then
                If horname = "auto" Then
                    calc_horizonline()
                Else
                    If horname <> "-999" Then
                        HoriChoose(outputdir & horname)
                    End If
                End If
            End If

            etu.fd(0, 14) = 0
            Try


                calculate_x()

            Catch ex As Exception
                If IsNumeric(ex.Message) Then
                    etu.fd(0, 14) = Fix(ex.Message)
                Else
                    etu.fd(0, 14) = -999
                End If
            End Try

            ' Unlike the three-run version, the columns are copied even after calculate_x fails,
            ' so with a nonzero status their contents do not come from a finished run.
            j = -1
            ' k runs to 12, so column 12 receives the annual entry of every array, using the same
            ' rows as the months.
            For k = 0 To 12
                j = j + 1
                etu.fd(0, j) = bgi(k)
                etu.fd(1, j) = ddi(k)
                etu.fd(2, j) = ffi(k)
                etu.fd(3, j) = ffi(k) * 0.97
                etu.fd(4, j) = -999
                etu.fd(5, j) = rri(k)
                etu.fd(6, j) = ppi(k)
                etu.fd(7, j) = tti(k)
                etu.fd(8, j) = rhi(k)
                etu.fd(9, j) = bkmonth(k)
                If SHF Then
                    etu.fd(10, j) = dhhmonth(k)
                Else
                    etu.fd(10, j) = DhMonth(k)
                End If
                etu.fd(11, j) = ghlumm(k)
                etu.fd(12, j) = irumon(k)
                etu.fd(13, j) = irdmon(k)
                etu.fd(14, j) = snowmon(k)
            Next

            If Period_Adaption = 0 Then
                etu.fd(0, 13) = 1961
                etu.fd(1, 13) = 1990
                etu.fd(2, 13) = beginnPG
                etu.fd(3, 13) = endPG
            Else
                etu.fd(0, 13) = 2000
                etu.fd(1, 13) = 2009
                etu.fd(2, 13) = beginnPG
                etu.fd(3, 13) = endPG
            End If
            ' Rows 1 to 12 repeat column 12 with ppi and rri in swapped order. snowmon(12) is not
            ' repeated here, so row 13 stays -999.
            etu.fd(1, 14) = bgi(12)
            etu.fd(2, 14) = ddi(12)
            etu.fd(3, 14) = ffi(12)
            etu.fd(4, 14) = ppi(12)
            etu.fd(5, 14) = rri(12)
            etu.fd(6, 14) = tti(12)
            etu.fd(7, 14) = rhi(12)
            etu.fd(8, 14) = bkmonth(12)
            If SHF Then
                etu.fd(9, 14) = dhhmonth(12)
            Else
                etu.fd(9, 14) = DhMonth(12)
            End If
            etu.fd(10, 14) = ghlumm(12)
            etu.fd(11, 14) = irumon(12)
            etu.fd(12, 14) = irdmon(12)

            etu.fd(14, 14) = SHF

            get_meteo_etu_m = etu

        Catch ex As Exception
            get_meteo_etu_m = etu
        End Try


    End Function

End Module
