' Builds a year of daily weather values for one site. It first sets module-wide state from the
' arguments and fixed defaults, then runs calculate_x to fill the hourly arrays. It then collapses
' each day's 24 hours into one column of a 15-by-367 Single table. Row 0 of column 366 carries the
' status code; column 365 carries the year ranges of the reference periods. The assignments come
' before set_location_params_dll and calculate_x, which are called without arguments, so their
' input reaches them only through this shared state.
Imports System.Math
Imports System.IO

Partial Module mnd_module1
    Private Function get_meteo_etu_d(ByVal lat As Single,
                        ByVal lon As Single,
                        ByVal alt As Single,
                        ByVal tzone As Single,
                        ByVal lage As Int16,
                        ByVal datapath As String,
                        ByVal outpath As String,
                        ByVal horname As String,
                        ByVal period_TTX As Int16,
                        ByVal period_GHX As Int16,
                        ByVal Ta_WiMoX As Int16,
                        ByVal Ta_SoMoX As Int16,
                        ByVal Gh_WiMoX As Int16,
                        ByVal Gh_SoMoX As Int16,
                        ByVal Ta_extrX As Int16,
                        ByVal gh_extrX As Int16,
                        ByVal Ta_yearX As Int16,
                        ByVal Gh_yearX As Int16,
                        ByVal randomseedx As Int16) As mnd_class1.f367_15s 'struct_fd_f

        ' Fixed defaults for module-wide settings; none of the arguments can change them.
        timesys = 0
        SHHIF = False
        SIndex = 0
        SName = "hott"
        Fix_Albedo = -999
        STyp = 5
        Formattyp = 13
        TL_varied = True
        Tilt_model = 0
        diffuse_model = 0
        tempvariante = 0
        yearx = 2005
        IZRMProv = -30
        gen_variante = 1
        option_tmy3 = False

        Dim i As Long
        Dim j As Long
        Dim k As Long
        Dim iy As Int16
        Dim myRet_d As mnd_class1.f367_15s
        myRet_d = New mnd_class1.f367_15s
        Dim TLxx As Single
        Dim dirsin As Single
        Dim dircos As Single
        Dim s2 As Int16
        Dim sumstd As Single

        Try
            myRet_d.Initialize()
            ' Every cell starts at -999 so any cell not written later, such as row 13 of column
            ' 366, reads as missing.
            For i = 0 To 14
                For j = 0 To 366
                    myRet_d.fd(i, j) = -999
                Next j
            Next i
            datadir = datapath
            outputdir = outpath
            ' An empty userdir falls back to the data path. The file name is appended by plain
            ' concatenation, so the directory string needs a trailing separator.
            If userdir = "" Then
                userdir = datapath
            End If
            ' Status 12 is returned with every other cell still -999.
            If Not (File.Exists(userdir & "dat2010pw.mdb")) Then
                myRet_d.fd(0, 366) = 12 'no Data
                Return myRet_d
            End If
            latitude = lat
            longitude = lon
            altitude = alt
            ' An altitude of -999 or lower is treated as absent and replaced by a lookup from the
            ' coordinates.
            If altitude <= -999 Then altitude = Get_Altitude(latitude, longitude)

            ' Any tzone below -12 makes the zone come from the coordinates; IZZone is set only on
            ' this branch.
            If (tzone < -12) Then
                IZZone = calc_timezone(datadir, latitude, longitude)
                IZzoneProv = IZZone
            Else
                IZzoneProv = tzone
            End If
            lokalProv = lage
            SIndexProv = SIndex
            STypProv = STyp

            RandomSeed = randomseedx
            Monatsname_dll()
            DayNrofMonth_dll()

            FlAziDeg = 0
            FlNeigDeg = 0
            Call check_orientation()
            ' Aproximation der mittleren T_L am Standort
            TLxx = TLxx_lr(datadir, 12, latitude, longitude)

            scenX = 0

            ' Only 0 and 1 are accepted; any other value, e.g. -1 or 5, selects period 1.
            If period_GHX >= 0 And period_GHX <= 1 Then
                Period_AdaptionR = period_GHX 'für die Adaption Strwerte
            Else
                Period_AdaptionR = 1
            End If
            If period_TTX >= 0 And period_TTX <= 1 Then
                Period_Adaption = period_TTX 'für die Adaption der Temperatur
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


            ' With yearx fixed at 2005 above, 2005 Mod 4 = 1, so sy is all zero and tnr is always
            ' read with leap flag 0 below.
            If (yearx Mod 4 = 0) Then
                For i = 0 To 13
                    sy(i) = 1
                Next i
            Else
                For i = 0 To 13
                    sy(i) = 0
                Next i
            End If

            Call set_location_params_dll()
            ' An empty name or "-999" leaves the horizon as it is, "auto" computes it, and any
            ' other name is opened as a file under outputdir.
            If (horname.Length > 0) Then
                If (horname = "auto") Then
                    Call calc_horizonline()
                ElseIf (horname = "-999") Then
                Else
                    Dim db As String = outputdir & horname
                    Call HoriChoose(db)
                End If
            End If

            ' Status is set to 0 before the calculation so that a numeric exception message can
            ' replace it. The daily aggregation still runs after a failure, on whatever the hourly
            ' arrays hold.
            myRet_d.fd(0, 366) = 0 'ok

            Try
                Call calculate_x()
            Catch ex As Exception
                ' The exception message is taken as the numeric status code; any other message
                ' gives -999.
                If IsNumeric(ex.Message) Then
                    myRet_d.fd(0, 366) = Fix(ex.Message)
                Else
                    myRet_d.fd(0, 366) = -999
                End If
            End Try

            ' j counts day columns from 0 across the year. s2 counts hours across the whole year,
            ' because snt is indexed by one running hour number while the other hourly arrays take
            ' day-of-year and hour.
            j = -1
            s2 = -1
            For iy = 0 To 11
                dpm = DaysPerMonth(iy)
                '&& Zaehler Aktuelle Tage
                For dofm = 0 To dpm - 1
                    ' tnr for the month and its leap flag is added to the day of month to form
                    ' dofy, the first index into the hourly arrays.
                    dofy = dofm + tnr(iy + 1, sy(iy + 1))
                    sumstd = 0
                    dirsin = 0
                    dircos = 0
                    j = j + 1
                    ' Clears all 15 rows of the day column, replacing the -999 start values before
                    ' the sums below.
                    For hi = 0 To 23
                        For k = 0 To 14
                            myRet_d.fd(k, j) = 0
                        Next k
                    Next hi
                    For hi = 0 To 23
                        s2 = s2 + 1
                        myRet_d.fd(0, j) += bew(dofy, hi)
                        ' Direction is averaged as a speed-weighted vector. DGTORD converts
                        ' degrees to radians.
                        dirsin = dirsin + ff(dofy, hi) * Sin(dd(dofy, hi) * DGTORD)
                        dircos = dircos + ff(dofy, hi) * Cos(dd(dofy, hi) * DGTORD)
                        myRet_d.fd(2, j) += ff(dofy, hi)
                        myRet_d.fd(3, j) += ff(dofy, hi) * 0.97
                        myRet_d.fd(5, j) += ppt(dofy, hi)
                        myRet_d.fd(6, j) += prs(dofy, hi)
                        myRet_d.fd(7, j) += ta(dofy, hi)
                        sumstd = sumstd + td(dofy, hi)
                        myRet_d.fd(9, j) += bkz(dofy, hi)
                        If (SHF = True) Then
                            myRet_d.fd(10, j) += Dkh(dofy, hi)
                        Else
                            myRet_d.fd(10, j) += dh(dofy, hi)
                        End If
                        myRet_d.fd(11, j) += ghlum(dofy, hi)
                        myRet_d.fd(12, j) += iru(dofy, hi)
                        myRet_d.fd(13, j) += ird(dofy, hi)
                        myRet_d.fd(14, j) += snt(s2)
                    Next hi

                    myRet_d.fd(0, j) /= 24
                    myRet_d.fd(2, j) /= 24
                    ' Turns the summed vector back into a bearing. Example: 24 hours from 90
                    ' degrees at speed 2 give dirsin = 48 and dircos ≈ 0, so 90 − atan(0) = 90.
                    ' The same hours from 270 degrees give dirsin = −48, so the result is 270 − 0
                    ' = 270.
                    If (dirsin > 0) Then
                        myRet_d.fd(1, j) = (90 - RDTODG * Math.Atan(dircos / dirsin))
                    ElseIf (dirsin < 0) Then
                        myRet_d.fd(1, j) = (270 - RDTODG * Math.Atan(dircos / dirsin))
                    Else
                        ' With dirsin zero, a northward vector gives 360 rather than 0, which
                        ' keeps 0 for calm. If both components are zero the row keeps the 0 it was
                        ' cleared to.
                        If (dircos > 0) Then
                            myRet_d.fd(1, j) = 360
                        ElseIf (dircos < 0) Then
                            myRet_d.fd(1, j) = 180
                        ElseIf (myRet_d.fd(2, j) = 0) Then
                            myRet_d.fd(1, j) = 0
                        End If
                    End If

                    myRet_d.fd(3, j) /= 24
                    myRet_d.fd(4, j) = -999
                    ' Row 5 is divided by 1, so it stays a 24-hour sum while the other rows become
                    ' means. Row 3 is the mean of speed times 0.97, and row 4 is left missing.
                    myRet_d.fd(5, j) /= 1
                    myRet_d.fd(6, j) /= 24
                    myRet_d.fd(7, j) /= 24

                    sumstd = sumstd / 24
                    ' Relative humidity comes from rhcalc on the daily mean of td and the daily
                    ' mean temperature in row 7, not from averaging hourly values.
                    myRet_d.fd(8, j) = rhcalc(sumstd, myRet_d.fd(7, j))
                    myRet_d.fd(9, j) /= 24
                    myRet_d.fd(10, j) /= 24
                    myRet_d.fd(11, j) /= 24
                    myRet_d.fd(12, j) /= 24
                    myRet_d.fd(13, j) /= 24
                    myRet_d.fd(14, j) /= 24
                Next dofm
            Next iy

            ' Rows 2 and 3 hold the radiation period beginnPG to endPG.
            If (Period_Adaption = 0) Then
                ' Rows 0 and 1 repeat as literals the same temperature years that were set into
                ' beginnPT and endPT earlier.
                myRet_d.fd(0, 365) = 1961 'begin_per_akt_g
                myRet_d.fd(1, 365) = 1990 'end_per_akt_g
                myRet_d.fd(2, 365) = beginnPG 'begin_per_akt_r
                myRet_d.fd(3, 365) = endPG 'end_per_akt_r
            Else
                myRet_d.fd(0, 365) = 2000 'begin_per_akt_g
                myRet_d.fd(1, 365) = 2009 'end_per_akt_g
                myRet_d.fd(2, 365) = beginnPG 'begin_per_akt_r
                myRet_d.fd(3, 365) = endPG 'end_per_akt_r
            End If

            ' Index 12 of each monthly array fills rows 1 to 12. Row 9 picks dhhmonth or DhMonth
            ' by the same SHF test used for daily row 10.
            myRet_d.fd(1, 366) = bgi(12)
            myRet_d.fd(2, 366) = ddi(12)
            myRet_d.fd(3, 366) = ffi(12)
            myRet_d.fd(4, 366) = ppi(12)
            myRet_d.fd(5, 366) = rri(12)
            myRet_d.fd(6, 366) = tti(12)
            myRet_d.fd(7, 366) = rhi(12)
            myRet_d.fd(8, 366) = bkmonth(12)
            If (SHF = True) Then
                myRet_d.fd(9, 366) = dhhmonth(12)
            Else
                myRet_d.fd(9, 366) = DhMonth(12)
            End If
            myRet_d.fd(10, 366) = ghlumm(12)
            myRet_d.fd(11, 366) = irumon(12)
            myRet_d.fd(12, 366) = irdmon(12)
            ' Stored in a Single, SHF becomes -1 for True and 0 for False under Visual Basic
            ' conversion.
            myRet_d.fd(14, 366) = SHF

            Return myRet_d
        Catch gm As Exception
            ' A failure here keeps any nonzero status already set, such as one from calculate_x,
            ' and otherwise marks the result -999. Cells already filled are returned as they are.
            If myRet_d.fd(0, 366) = 0 Then myRet_d.fd(0, 366) = -999
            Return myRet_d
        End Try

    End Function


End Module
