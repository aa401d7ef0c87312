' Turns a site, a set of option codes and optional monthly or hourly imports into generated
' meteorological series. Each get_meteo_* entry point writes its inputs into module-wide globals,
' runs one shared calculation routine, and then copies the results into a fixed-size array or
' returns only a status. The full entry points share one setup order. They resolve the folders and
' stop with status 12 when dat2010pw.mdb is absent. They clamp orientation, albedo and variant
' codes, apply monthly import overrides through check_importmon_variables, and load a database
' station with read_wmonr when the ID is above 100. They then fix the temperature and radiation
' period years, load horizon and hourly imports, and finally calculate. A calculation failure
' becomes a status of the numeric exception message or -999, and the array versions still copy
' whatever the shared arrays hold afterwards. All settings and the four period years outlive a
' call, so each call starts from the state the previous one left.
Imports mnd_70.mnd_class1

Module mnd_module2
    ''' <summary>
    ''' Start year of the temperature period. Together with beginnPG, endPT and endPG it is set in
    ''' one of three ways: by read_wmonr from the station record, by the fixed-period rule in an
    ''' entry point, or to yearx when a scenario is given. It is then copied into the period cells
    ''' of the result. As a module field it keeps its value between calls, so a run that sets none
    ''' of the four reports the previous run's years, or 0 before any run.
    ''' </summary>
    Private beginnPT As Short
    Private beginnPG As Short
    Private endPT As Short
    Private endPG As Short
    ''' <summary>
    ''' Minimum number of valid months a monthly import row needs before check_importmon_variables
    ''' accepts it. A value counts as valid when it is above -999. With 3, a row with only months 1,
    ''' 5 and 9 filled is used, and its nine other months become -999; a row with two valid months
    ''' is dropped entirely.
    ''' </summary>
    Private imp_min As Object = 3

    ''' <summary>
    ''' Runs the full setup for one site, calls calculate_x, then sweeps 165 plane orientations
    ''' through diffuse_dirint and addup_solarschmiede. It returns hist_schmiede together with
    ''' monthly, daily and station summaries in one array of 168 rows by 1232 columns. Row 0, column
    ''' 1231 is the status: 12 when dat2010pw.mdb is missing, 0 after a clean run, and the numeric
    ''' exception message or -999 after a calculation failure. Column 1230 takes the period years,
    ''' the rest of column 1231 the monthly blocks, and row 167 the daily series and station
    ''' details.
    ''' </summary>
    Public Function get_meteo_pvscout(ByVal ID As String, ByVal name As String, ByVal lat As Single, ByVal lon As Single, ByVal alt As Single, ByVal tzone As Single, ByVal lage As Short, ByVal Impdata As impdata, ByVal datapath As String, ByVal outpath As String, ByVal tisys As Short, ByVal Horshave As Boolean, ByVal inclin As Short, ByVal azim As Short, ByVal albedoF As Single, ByVal stypt As Short, ByVal format As Short, ByVal tlvar As Boolean, ByVal tlmo() As Single, ByVal horname As String, ByVal scenario As Short, ByVal period_TTX As Short, ByVal period_GHX As Short, ByVal tilt_modelX As Short, ByVal diffuse_modelX As Short, ByVal gen_varianteX As Short, ByVal temp_varianteX As Short, ByVal Ta_WiMoX As Short, ByVal Ta_SoMoX As Short, ByVal Gh_WiMoX As Short, ByVal Gh_SoMoX As Short, ByVal Ta_extrX As Short, ByVal gh_extrX As Short, ByVal Ta_yearX As Short, ByVal Gh_yearX As Short, ByVal randomseedX As Short, ByVal imphname As String, ByVal yearxX As Short, ByVal izrmX As Single) As f1232_168s
        Dim datai As New f1232_168s
        Dim i As Long
        Dim j As Long
        Dim tigkt As Short

        option_tmy3 = False
        Try

            ' Every cell starts at -999, so anything the later steps do not write reads as
            ' missing. This also leaves the status cell at -999 until the setup has finished
            ' without an exception.
            datai.Initialize()
            For i = 0 To 167
                For j = 0 To 1231
                    datai.fd(i, j) = -999
                Next
            Next i

            datadir = datapath
            ' An outpath of three characters or fewer, such as "" or "C:\", counts as absent, and
            ' output then goes to the data folder.
            If outpath.Length > 3 Then
                outputdir = outpath
            Else
                outputdir = datadir
            End If
            ' userdir is only defaulted when it is empty, so a userdir set by an earlier call
            ' stays in force. That folder is where both dat2010pw.mdb here and stn2010.mdb in
            ' read_wmonr are looked up.
            If userdir = "" Then userdir = datapath
            ' Folder and file name are joined by plain concatenation, so datapath must end with a
            ' path separator. When the file is missing the status cell gets 12 and every other
            ' cell keeps -999.
            If IO.File.Exists(userdir & "dat2010pw.mdb") = False Then
                datai.fd(0, 1231) = 12
                Return datai
            End If


            '#################################################################
            '# SETTING PARAMETERS USED IN MND ##
            '#################################################################

            '## Parameters for meteorological normal data ##

            '# stypt:STypProv 
            '#        1 - ext. Reference year
            '# (11 - Repr.doubleest year - northern reg ) not used any more
            '# (12 - Repr.doubleest year - central reg -)not used any more
            '# (13 - Repr.doubleest year - middle reg  -)not used any more
            '# (14 - Repr.doubleest year - southern reg -)not used any more
            '# (15 - Reg.doubleest year - NW-reg-)not used any more
            '#        3 - regionalized normal data 
            '#        4 - site specific normal data 
            '#        8 - tmy3 Key Data
            '# format
            '#        1 - tdd
            '        2 - tdu  european 
            '        3 - epw (EnergyPlus) + Bifacial!!
            '#        4 - tmy3
            '#        5 - tmm
            '#        6 - standard report H
            '# tlvar
            '#        0 - TL does not change 
            '#        1 - TL changes
            '# tlmo[0...11]
            '#        0 - nested
            '#        x - month specific TL
            '# other
            '#        0 - none
            '        5 - gh/Dh spectral
            '        6 - 22Horizonter
            '#        7 - 37Horizonter
            '        8 - UV-Specktrum

            If stypt > 0 And stypt < 200 Then
                ' Codes 1 to 199 replace STyp, and 2 is folded into 3 so both follow the code-3
                ' paths below. A code of 0 or less, or of 200 and above, leaves the STyp of the
                ' previous call, which the station branch may still reset.
                STyp = stypt
                If STyp = 2 Then STyp = 3
            End If
            ' Format codes outside 1 to 199 leave Formattyp as the previous call set it.
            If format > 0 And format < 200 Then
                Formattyp = format
            End If

            Call Monatsname_dll() 'Ende
            Call DayNrofMonth_dll() '-----------------------!!!

            ' SIndex is later compared with 100 as a number, so ID must be numeric text. A
            ' non-numeric ID throws either here or at that comparison, and the outer handler then
            ' returns the -999 fill.
            SIndex = ID
            SName = name
            latitude = lat
            longitude = lon
            altitude = alt
            ' An altitude of -999 or less marks it as unknown, and it is then looked up from the
            ' coordinates.
            If altitude <= -999 Then altitude = Get_Altitude(latitude, longitude)

            ' Offsets from -12 upward are taken as given and set only IZzoneProv. Anything below
            ' -12, such as -999, has the zone computed from the coordinates and stored in both
            ' IZZone and IZzoneProv, so IZZone keeps its previous value whenever a zone is
            ' supplied.
            If Not tzone < -12 Then
                IZzoneProv = tzone
            Else
                IZZone = calc_timezone(datadir, latitude, longitude)
                IZzoneProv = IZZone
            End If

            lokalProv = lage
            IZRMProv = izrmX  '-# very important variable when using continuous parameters #-
            SHHIF = Horshave
            timesys = tisys
            ' An azimuth outside -180 to 180 or an inclination outside 0 to 90 falls back to 0
            ' instead of failing, so check_orientation always receives an in-range pair.
            If azim >= -180 And azim <= 180 Then
                FlAziDeg = azim
            Else
                FlAziDeg = 0
            End If
            If inclin >= 0 And inclin <= 90 Then
                FlNeigDeg = inclin
            Else
                FlNeigDeg = 0
            End If
            Call check_orientation() 'ending 27.11.2013
            ' Out-of-range variant codes fall back to defaults: gen_variante becomes 1 outside 0
            ' to 7, and tempvariante becomes 0 outside 0 to 5.
            If gen_varianteX >= 0 And gen_varianteX <= 7 Then
                gen_variante = gen_varianteX
            Else
                gen_variante = 1
            End If
            If temp_varianteX >= 0 And temp_varianteX <= 5 Then
                tempvariante = temp_varianteX
            Else
                tempvariante = 0
            End If
            ' An albedo inside 0 to 1 is clamped to 0.05 to 0.9: 0.02 gives 0.05, 0.95 gives 0.9
            ' and 0.3 stays 0.3. Anything outside 0 to 1, such as -1 or 1.5, sets the -999 marker
            ' instead.
            If albedoF >= 0 And albedoF <= 1.0 Then
                Fix_Albedo = albedoF
                If Fix_Albedo < 0.05 Then Fix_Albedo = 0.05
                If Fix_Albedo > 0.9 Then Fix_Albedo = 0.9
            Else
                Fix_Albedo = -999
            End If

            TL_varied = tlvar
            ' tlmo needs at least 13 elements because index 12 is read; a shorter array throws,
            ' and the outer handler returns the -999 fill. When index 12 is 0.5 or less, the
            ' caller's monthly values are not used and TLxx_lr is run for the site. Above 0.5, tli
            ' takes the caller's array.
            If tlmo(12) <= 0.5 Then
                Dim help As Single
                help = TLxx_lr(datadir, 12, latitude, longitude)
            Else
                tli = tlmo
            End If

            ' These eight control values and the random seed are copied without any range check,
            ' unlike the codes above.
            Ta_WiMo = Ta_WiMoX
            Ta_SoMo = Ta_SoMoX
            Gh_WiMo = Gh_WiMoX
            Gh_SoMo = Gh_SoMoX
            Ta_extr = Ta_extrX
            gh_extr = gh_extrX
            Ta_year = Ta_yearX
            Gh_year = Gh_yearX
            RandomSeed = randomseedX

            ' This runs before the station branch. When all twelve dh import values are present it
            ' sets STyp to 7, unless STyp is already 6. With stypt of 0 or less and an ID above
            ' 100, that 7 is replaced by 3 just below. With a positive stypt it stays 7, and
            ' read_wmonr has no lookup for code 7.
            Call check_importmon_variables(Impdata)

            ' IDs above 100 are database stations. STyp defaults to 3 when the caller gave no
            ' code, and read_wmonr overwrites the name, coordinates, altitude, zone and period
            ' years from the station record. IDs of 100 or less keep the caller's site and only
            ' turn a STyp of 0 into 5. A failure in read_wmonr throws "101", which reaches the
            ' outer handler, so this method returns with its status cell still -999.
            If SIndex > 100 Then ' database
                If stypt <= 0 Then STyp = 3
                ' read_wmonr picks the station's period bounds by these flags, so they are set first.
                If period_GHX >= 0 And period_GHX <= 1 Then Period_AdaptionR = period_GHX Else Period_AdaptionR = 1
                If period_TTX >= 0 And period_TTX <= 1 Then Period_Adaption = period_TTX Else Period_Adaption = 1
                Call read_wmonr()
            Else
                If STyp = 0 Then STyp = 5 ' nested 
            End If

            ' The Prov copies are taken after the station lookup, so they hold the STyp and index
            ' that are actually used.
            SIndexProv = SIndex
            STypProv = STyp
            yearx = yearxX
            ' A year divisible by 4 sets all 14 leap flags in sy to 1; 2024 gives 1 and 2023 gives
            ' 0, and 2100 also gives 1. The copy loops in the other entry points pick each month's
            ' start offset from tnr by month number and this flag.
            If yearx Mod 4 = 0 Then
                For i = 0 To 13
                    sy(i) = 1
                Next
            Else
                For i = 0 To 13
                    sy(i) = 0
                Next
            End If
            ' Without a scenario, the period flags come from the arguments: 0 or 1 is taken as
            ' given, and any other value gives 1. With a scenario, both flags become 0 and all
            ' four period years become yearx. For yearx 2030 the result then reports 2030 to 2030,
            ' except with STyp 5, whose cells are written from the flags instead.
            If scenario <= 0 Then
                scenX = 0
                If period_GHX >= 0 And period_GHX <= 1 Then
                    Period_AdaptionR = period_GHX
                Else : Period_AdaptionR = 1
                End If
                If period_TTX >= 0 And period_TTX <= 1 Then
                    Period_Adaption = period_TTX
                Else : Period_Adaption = 1
                End If
            Else
                scenX = scenario
                Period_AdaptionR = 0
                Period_Adaption = 0
                beginnPG = yearx
                endPG = yearx
                beginnPT = yearx
                endPT = yearx
            End If
            ' Fixed periods apply only without a scenario and for STyp above 3 other than 10, so
            ' the station years read for 3 and 10 are kept. For temperature, flag 0 gives
            ' 1961-1990 and 1 gives 2000-2009; for radiation, flag 0 gives 1981-1990 and 1 gives
            ' 1986-2005. STyp 8 also passes this test, so the 1991-2005 years read_wmonr set for
            ' it are replaced here.
            If scenario <= 0 And STyp > 3 And STyp <> 10 Then
                If Period_Adaption = 0 Then beginnPT = 1961 : endPT = 1990
                If Not Period_Adaption = 0 Then beginnPT = 2000 : endPT = 2009
                If Period_AdaptionR = 0 Then beginnPG = 1981 : endPG = 1990
                If Not Period_AdaptionR = 0 Then beginnPG = 1986 : endPG = 2005
            End If
            ' Negative model codes keep the diffuse and tilt models left by the previous call.
            If diffuse_modelX >= 0 Then diffuse_model = diffuse_modelX
            If tilt_modelX >= 0 Then Tilt_model = tilt_modelX
            Call set_location_params_dll() ' formerly outside loop
            ' An empty imphname skips the hourly import. A Nothing value for imphname or horname
            ' throws at Length and ends the call through the outer handler.
            If imphname.Length > 0 Then
                Try
                    Import_hourly_values(imphname)
                Catch ex As Exception
                    datai = Fix(ex.Message)
                    Return datai
                End Try
            End If
            ' A horname of "auto" computes the horizon from the site. "-999" and "" leave the
            ' horizon as it is, and any other text is passed to HoriChoose unchanged.
            If horname.Length > 0 Then
                If horname = "auto" Then
                    Call calc_horizonline()
                Else
                    If horname = "-999" Then
                    Else
                        Call HoriChoose(horname)
                    End If
                End If
            End If
            ' Status 0 is written only after the whole setup has passed. An exception before this
            ' point leaves -999, and a missing database leaves 12, so setup failures can be told
            ' apart from calculation failures.
            datai.fd(0, 1231) = 0
            Try
                ' The reset and the orientation sweep depend on calculate_x returning. If it
                ' throws, neither runs, and the copy after the handler takes hist_schmiede as it
                ' already stands.
                Call calculate_x()
                '#################################################################
                '#############  SetDay running through year ######################

                Dim addi As Single
                Dim j1, j2, j3 As Short
                j1 = 0
                ' Clears rows 0 to 165 of hist_schmiede over columns 0 to 1229 before the sweep
                ' fills them, so entries from an earlier call in those rows are removed.
                Do While j1 <= 165
                    For j2 = 0 To 1229
                        hist_schmiede(j1, j2) = 0
                    Next
                    j1 = j1 + 1
                Loop
                ' ktmin_gen2 is used here whatever gen_variante is; get_meteo_min chooses
                ' ktmin_gen3 for variant 7.
                Call ktmin_gen2()
                ' The sweep covers 11 azimuths by 15 tilts. i from 0 to 3 gives azimuths 180, 150,
                ' 120 and 90; i from 4 to 7 gives 75, 60, 45 and 30; i from 8 to 10 gives 20, 10
                ' and 0. j3 from 0 to 12 gives tilts 0 to 60 in steps of 5, and j3 of 13 and 14
                ' give 75 and 90.
                For i = 0 To 10
                    If i >= 0 And i <= 3 Then FlAziDeg = 180 - i * 30
                    If i >= 4 And i <= 7 Then FlAziDeg = 180 - (i * 15 + 45)
                    If i >= 8 And i <= 10 Then FlAziDeg = 180 - (i * 10 + 80)
                    For j3 = 0 To 14
                        If j3 <= 12 Then FlNeigDeg = j3 * 5
                        If j3 >= 13 Then FlNeigDeg = j3 * 15 - 120
                        ' Each plane is set before diffuse_dirint and addup_solarschmiede run, so
                        ' both work on the current pair. When the sweep ends, FlAziDeg is 0 and
                        ' FlNeigDeg is 90 rather than the caller's values, and later code in this
                        ' call sees those.
                        Sonne.SetPlane(FlNeigDeg, FlAziDeg)
                        Call diffuse_dirint()
                        ' j1 = 15 * i + j3 numbers the 165 planes from 0 to 164. For example,
                        ' azimuth 90 is i = 3 and tilt 30 is j3 = 6, which gives slot 51; the last
                        ' plane, azimuth 0 with tilt 90, is 164.
                        j1 = (15 * i) + j3
                        Call addup_solarschmiede(j1)
                        '=======progress
                        addi = 50 + (50 * j1 / 164)
                        '========================
                    Next
                Next i
                '#################################################################
            Catch ex As Exception
                ' A failure inside the calculation lands here, and the cell takes the exception
                ' message as a number. Only numeric messages, such as the "101" thrown by
                ' read_wmonr, give a status code. Any other message sets the status to -999.
                If IsNumeric(ex.Message) Then
                    datai.fd(0, 1231) = Fix(ex.Message)
                Else
                    datai.fd(0, 1231) = -999
                End If
            End Try

            ' Rows 0 to 166 over columns 0 to 1229 take hist_schmiede. Columns 1230 and 1231 and
            ' row 167 are written only below, so the blocks do not overlap. This copy also runs
            ' after a calculation failure.
            For i = 0 To 166
                For j = 0 To 1229
                    datai.fd(i, j) = hist_schmiede(i, j)
                Next
            Next

            ' Column 1230, rows 0 to 3, holds the temperature start and end years followed by the
            ' radiation start and end years. STyp 3 and 10 report the years as read or set above.
            If STyp = 3 Or STyp = 10 Then
                datai.fd(0, 1230) = beginnPT
                datai.fd(1, 1230) = endPT
                datai.fd(2, 1230) = beginnPG
                datai.fd(3, 1230) = endPG
            ElseIf STyp = 5 Then
                ' For STyp 5 the fixed periods apply: temperature follows Period_Adaption and
                ' radiation Period_AdaptionR, whatever beginnPG was set to above.
                If Period_Adaption = 0 Then datai.fd(0, 1230) = 1961 : datai.fd(1, 1230) = 1990
                If Not Period_Adaption = 0 Then datai.fd(0, 1230) = 2000 : datai.fd(1, 1230) = 2009
                If Period_AdaptionR = 0 Then datai.fd(2, 1230) = 1981 : datai.fd(3, 1230) = 1990
                If Not Period_AdaptionR = 0 Then datai.fd(2, 1230) = 1986 : datai.fd(3, 1230) = 2005
            Else : datai.fd(0, 1230) = beginnPT : datai.fd(1, 1230) = endPT : datai.fd(2, 1230) = beginnPG : datai.fd(3, 1230) = endPG
            End If

            ' Column 1231 holds twelve 13-entry blocks starting at rows 1, 14, 27 and so on up to
            ' 144. So ddi(k) is at row 1 + k, and maxti(12) ends at row 156. Row 0 stays the
            ' status cell.
            For tigkt = 0 To 12
                datai.fd(1 + tigkt, 1231) = ddi(tigkt)
                datai.fd(14 + tigkt, 1231) = rdi(tigkt)
                datai.fd(27 + tigkt, 1231) = ghmonth(tigkt)
                datai.fd(40 + tigkt, 1231) = DhMonth(tigkt)
                datai.fd(53 + tigkt, 1231) = rri(tigkt)
                datai.fd(66 + tigkt, 1231) = sdi(tigkt)
                datai.fd(79 + tigkt, 1231) = ffi(tigkt)
                datai.fd(92 + tigkt, 1231) = tti(tigkt)
                datai.fd(105 + tigkt, 1231) = tamindm(tigkt)
                datai.fd(118 + tigkt, 1231) = tamaxdm(tigkt)
                datai.fd(131 + tigkt, 1231) = minti(tigkt)
                datai.fd(144 + tigkt, 1231) = maxti(tigkt)
            Next

            ' Row 167 holds ghdm(0 to 365) in columns 0 to 365 and taday(0 to 365) in columns 370
            ' to 735, so columns 366 to 369 stay -999.
            For i = 0 To 365
                datai.fd(167, i) = ghdm(i)
                datai.fd(167, i + 370) = taday(i)
            Next
            ' Val turns each nearest-station entry into a number. It reads the leading digits and
            ' gives 0 for text that does not start with one. Columns 900 to 905 take the Gh list
            ' and columns 906 to 911 the Ta list.
            For tigkt = 0 To 5
                datai.fd(167, 900 + tigkt) = Val(NearestStationGh(tigkt))
                datai.fd(167, 906 + tigkt) = Val(NearestStationTa(tigkt))
            Next
            ' Columns 912 to 925 of row 167 hold single values in a fixed order that callers index
            ' directly. IZZone here is the module value, which this method only updates when the
            ' zone was computed.
            datai.fd(167, 912) = NStatGhFlag
            datai.fd(167, 913) = NStatTaFlag
            datai.fd(167, 914) = snowdaysMorning
            datai.fd(167, 915) = snmax
            datai.fd(167, 916) = IZRM
            datai.fd(167, 917) = IZZone
            datai.fd(167, 918) = gh_trend
            datai.fd(167, 919) = gh_variability
            datai.fd(167, 920) = gh_quality
            datai.fd(167, 921) = gh_endperiod
            datai.fd(167, 922) = gh_duration
            datai.fd(167, 923) = gh_dist_nearest_stats
            datai.fd(167, 924) = tt_dist_nearest_stats
            datai.fd(167, 925) = SHF

            Return datai

        Catch ex As Exception
            ' Any unhandled failure returns the array as far as it was filled. Cells not yet
            ' written stay -999, including the status cell when the failure happened before
            ' calculation.
            Return datai
        End Try


    End Function


    ''' <summary>
    ''' Same setup as get_meteo_pvscout, but it runs the calculation once for the caller's plane and
    ''' returns one value per minute of the year. The array has 10 rows by 527043 columns: rows 0 to
    ''' 7 and 9 hold the minute series, row 8 the monthly and station summaries, column 527040 the
    ''' period years and row 0 of column 527041 the status.
    ''' </summary>
    Public Function get_meteo_min(ByVal ID As String, ByVal name As String, ByVal lat As Single, ByVal lon As Single, ByVal alt As Single, ByVal tzone As Single, ByVal lage As Short, ByVal Impdata As impdata, ByVal datapath As String, ByVal outpath As String, ByVal tisys As Short, ByVal Horshave As Boolean, ByVal inclin As Short, ByVal azim As Short, ByVal albedoF As Single, ByVal stypt As Short, ByVal format As Short, ByVal tlvar As Boolean, ByVal tlmo() As Single, ByVal horname As String, ByVal scenario As Short, ByVal period_TTX As Short, ByVal period_GHX As Short, ByVal tilt_modelX As Short, ByVal diffuse_modelX As Short, ByVal gen_varianteX As Short, ByVal temp_varianteX As Short, ByVal Ta_WiMoX As Short, ByVal Ta_SoMoX As Short, ByVal Gh_WiMoX As Short, ByVal Gh_SoMoX As Short, ByVal Ta_extrX As Short, ByVal gh_extrX As Short, ByVal Ta_yearX As Short, ByVal Gh_yearX As Short, ByVal randomseedX As Short, ByVal imphname As String, ByVal yearxX As Short, ByVal izrmX As Single) As f527043_10s
        Dim datai As New f527043_10s
        Dim i, j As Long
        Dim tigkt, tigkt2 As Short

        option_tmy3 = False

        Try

            ' 527040 minute columns (366 days times 1440 minutes) plus two metadata columns are
            ' filled with -999 on every call, which is over five million cells.
            datai.Initialize()
            For i = 0 To 9
                For j = 0 To 527042
                    datai.fd(i, j) = -999
                Next
            Next i

            datadir = datapath
            If outpath.Length > 3 Then
                outputdir = outpath
            Else
                outputdir = datadir
            End If
            If userdir = "" Then userdir = datapath
            ' Status 12 goes to row 0, column 527041, which lies past the last minute column, so
            ' the minute loop never overwrites it.
            If IO.File.Exists(userdir & "dat2010pw.mdb") = False Then
                datai.fd(0, 527041) = 12
                Return datai
            End If


            '#################################################################
            '# SETTING PARAMETERS USED IN MND ##
            '#################################################################

            '## Parameters for meteorological normal data ##

            '# stypt:STypProv 
            '#        1 - ext. Reference year
            '# (11 - Repr.doubleest year - northern reg ) not used any more
            '# (12 - Repr.doubleest year - central reg -)not used any more
            '# (13 - Repr.doubleest year - middle reg  -)not used any more
            '# (14 - Repr.doubleest year - southern reg -)not used any more
            '# (15 - Reg.doubleest year - NW-reg-)not used any more
            '#        3 - regionalized normal data 
            '#        4 - site specific normal data 
            '#        8 - tmy3 Key Data
            '# format
            '#        1 - tdd
            '        2 - tdu  european 
            '        3 - epw (EnergyPlus) + Bifacial!!
            '#        4 - tmy3
            '#        5 - tmm
            '#        6 - standard report H
            '# tlvar
            '#        0 - TL does not change 
            '#        1 - TL changes
            '# tlmo[0...11]
            '#        0 - nested
            '#        x - month specific TL
            '# other
            '#        0 - none
            '        5 - gh/Dh spectral
            '        6 - 22Horizonter
            '#        7 - 37Horizonter
            '        8 - UV-Specktrum

            If stypt > 0 And stypt < 200 Then
                STyp = stypt
                If STyp = 2 Then STyp = 3
            End If
            If format > 0 And format < 200 Then
                Formattyp = format
            End If
            Call Monatsname_dll() 'Ende
            Call DayNrofMonth_dll() '-----------------------!!!
            SIndex = ID
            SName = name
            latitude = lat
            longitude = lon
            altitude = alt
            If altitude <= -999 Then altitude = Get_Altitude(latitude, longitude)

            If Not tzone < -12 Then
                IZzoneProv = tzone
            Else
                IZZone = calc_timezone(datadir, latitude, longitude)
                IZzoneProv = IZZone
            End If

            lokalProv = lage
            IZRMProv = izrmX  '-# very important variable when using continuous parameters #-
            SHHIF = Horshave
            timesys = tisys
            If azim >= -180 And azim <= 180 Then
                FlAziDeg = azim
            Else
                FlAziDeg = 0
            End If
            If inclin >= 0 And inclin <= 90 Then
                FlNeigDeg = inclin
            Else
                FlNeigDeg = 0
            End If
            Call check_orientation() 'ending 27.11.2013
            If gen_varianteX >= 0 And gen_varianteX <= 7 Then
                gen_variante = gen_varianteX
            Else
                gen_variante = 1
            End If
            If temp_varianteX >= 0 And temp_varianteX <= 5 Then
                tempvariante = temp_varianteX
            Else
                tempvariante = 0
            End If
            If albedoF >= 0 And albedoF <= 1.0 Then
                Fix_Albedo = albedoF
                If Fix_Albedo < 0.05 Then Fix_Albedo = 0.05
                If Fix_Albedo > 0.9 Then Fix_Albedo = 0.9
            Else
                Fix_Albedo = -999
            End If

            TL_varied = tlvar
            ' As in the other entry points, index 12 of tlmo decides whether the caller's monthly
            ' values are used, so tlmo must have at least 13 elements.
            If tlmo(12) <= 0.5 Then
                Dim help As Single
                help = TLxx_lr(datadir, 12, latitude, longitude)
            Else
                tli = tlmo
            End If

            Ta_WiMo = Ta_WiMoX
            Ta_SoMo = Ta_SoMoX
            Gh_WiMo = Gh_WiMoX
            Gh_SoMo = Gh_SoMoX
            Ta_extr = Ta_extrX
            gh_extr = gh_extrX
            Ta_year = Ta_yearX
            Gh_year = Gh_yearX
            RandomSeed = randomseedX

            Call check_importmon_variables(Impdata)

            ' Station lookup and STyp defaults follow the same rule as in get_meteo_pvscout. A
            ' "101" from read_wmonr lands in the outer handler, so the status cell stays -999.
            If SIndex > 100 Then ' database
                If stypt <= 0 Then STyp = 3
                ' read_wmonr picks the station's period bounds by these flags, so they are set first.
                If period_GHX >= 0 And period_GHX <= 1 Then Period_AdaptionR = period_GHX Else Period_AdaptionR = 1
                If period_TTX >= 0 And period_TTX <= 1 Then Period_Adaption = period_TTX Else Period_Adaption = 1
                Call read_wmonr()
            Else
                If STyp = 0 Then STyp = 5 ' nested 
            End If

            SIndexProv = SIndex
            STypProv = STyp
            yearx = yearxX
            If yearx Mod 4 = 0 Then
                For i = 0 To 13
                    sy(i) = 1
                Next
            Else
                For i = 0 To 13
                    sy(i) = 0
                Next
            End If
            If scenario <= 0 Then
                scenX = 0
                If period_GHX >= 0 And period_GHX <= 1 Then
                    Period_AdaptionR = period_GHX
                Else : Period_AdaptionR = 1
                End If
                If period_TTX >= 0 And period_TTX <= 1 Then
                    Period_Adaption = period_TTX
                Else : Period_Adaption = 1
                End If

            Else
                scenX = scenario
                Period_AdaptionR = 0
                Period_Adaption = 0
                beginnPG = yearx
                endPG = yearx
                beginnPT = yearx
                endPT = yearx
            End If
            If scenario <= 0 And STyp > 3 And STyp <> 10 Then
                If Period_Adaption = 0 Then beginnPT = 1961 : endPT = 1990
                If Not Period_Adaption = 0 Then beginnPT = 2000 : endPT = 2009
                If Period_AdaptionR = 0 Then beginnPG = 1981 : endPG = 1990
                If Not Period_AdaptionR = 0 Then beginnPG = 1986 : endPG = 2005
            End If
            If diffuse_modelX >= 0 Then diffuse_model = diffuse_modelX
            If tilt_modelX >= 0 Then Tilt_model = tilt_modelX
            Call set_location_params_dll() ' formerly outside loop
            If imphname.Length > 0 Then
                Try
                    Import_hourly_values(imphname)
                Catch ex As Exception
                    datai = Fix(ex.Message)
                    Return datai
                End Try
            End If
            If horname.Length > 0 Then
                If horname = "auto" Then
                    Call calc_horizonline()
                Else
                    If horname = "-999" Then
                    Else
                        Call HoriChoose(horname)
                    End If
                End If
            End If
            ' From this point a calculation failure only changes the status cell. The copy below
            ' still runs and takes whatever the minute and hour arrays hold.
            datai.fd(0, 527041) = 0
            Try
                Call calculate_x()
                '#################################################################
                '#############  SetDay running through year ######################
                If gen_variante = 7 Then
                    ktmin_gen3()
                Else
                    ktmin_gen2()
                End If
                Call diffuse_dirint()
            Catch ex As Exception
                If IsNumeric(ex.Message) Then datai.fd(0, 527041) = Fix(ex.Message) Else datai.fd(0, 527041) = -999
            End Try

            '##################### COPY to storage ######################
            j = -1
            ' j starts at -1 and advances before each write, so the first minute of 1 January
            ' lands in column 0 and column j is the minute count since the start of the year. If
            ' the months add up to 365 days, the last 1440 minute columns stay -999.
            For tigkt = 0 To 11
                dpm = DaysPerMonth(tigkt)
                For dofm = 0 To dpm - 1
                    ' tnr is looked up by month number (1 to 12) and that month's leap flag in sy.
                    ' It gives the offset added to the day of the month, so dofy counts days from
                    ' the start of the year.
                    dofy = dofm + tnr(tigkt + 1, sy(tigkt + 1))
                    ' SetDay, SetHour and Sonnenwinkel set the sun position, and hs and sinhs are
                    ' read from it for each minute, so these calls come before the writes.
                    Call SetDay(dofy)
                    For hi = 0 To 23
                        Call SetHour(hi, True)
                        For tigkt2 = 0 To 59
                            ' The sun angle is taken at the start of each minute: hour 13, minute
                            ' 15 gives 13.25. The division is floating-point even though tigkt2 is
                            ' Short.
                            Call Sonnenwinkel(hi + (tigkt2 / 60), False)
                            j += 1
                            ' When sinhs is 0 or below, row 1 gets 0, so negative sun heights
                            ' never reach the output.
                            If sinhs > 0 Then datai.fd(1, j) = hs Else datai.fd(1, j) = 0 'h AFTER CORRECTION
                            ' Minute arrays are indexed by the minute of the day, hi * 60 +
                            ' minute, from 0 to 1439; for example 13:15 is 795. Rows 2, 6, 7 and 9
                            ' come from hourly arrays, so each repeats one value across the 60
                            ' minutes of its hour. Row 8 is not written here.
                            datai.fd(0, j) = ghmi(dofy, (hi * 60) + tigkt2)
                            datai.fd(2, j) = Gh(dofy, hi) ' I03 = esol
                            datai.fd(3, j) = dhmi(dofy, (hi * 60) + tigkt2)
                            datai.fd(4, j) = gkmi(dofy, (hi * 60) + tigkt2)
                            datai.fd(5, j) = dkmi(dofy, (hi * 60) + tigkt2)
                            datai.fd(6, j) = ta(dofy, hi)
                            datai.fd(7, j) = ff(dofy, hi)
                            datai.fd(9, j) = ghmp(dofy, hi)
                        Next
                    Next
                Next
            Next

            ' The period years sit in rows 0 to 3 of column 527040, just past the minute columns,
            ' and follow the same STyp rule as the other entry points.
            If STyp = 3 Or STyp = 10 Then
                datai.fd(0, 527040) = beginnPT
                datai.fd(1, 527040) = endPT
                datai.fd(2, 527040) = beginnPG
                datai.fd(3, 527040) = endPG
            ElseIf STyp = 5 Then
                If Period_Adaption = 0 Then datai.fd(0, 527040) = 1961 : datai.fd(1, 527040) = 1990
                If Not Period_Adaption = 0 Then datai.fd(0, 527040) = 2000 : datai.fd(1, 527040) = 2009
                If Period_AdaptionR = 0 Then datai.fd(2, 527040) = 1981 : datai.fd(3, 527040) = 1990
                If Not Period_AdaptionR = 0 Then datai.fd(2, 527040) = 1986 : datai.fd(3, 527040) = 2005
            Else : datai.fd(0, 527040) = beginnPT : datai.fd(1, 527040) = endPT : datai.fd(2, 527040) = beginnPG : datai.fd(3, 527040) = endPG
            End If

            ' Row 8 carries no minute data and holds the summaries instead. Columns 0 to 12 take
            ' ddi, 13 to 25 rdi, 26 to 38 ghhmonth, 39 to 51 dhhmonth, 52 to 64 rri and 65 to 77
            ' sdi.
            For tigkt = 0 To 12
                datai.fd(8, tigkt) = ddi(tigkt)
                datai.fd(8, tigkt + 13) = rdi(tigkt)
            Next
            For tigkt = 0 To 12
                datai.fd(8, tigkt + 26) = ghhmonth(tigkt)
                datai.fd(8, tigkt + 39) = dhhmonth(tigkt)
            Next
            For tigkt = 0 To 12
                datai.fd(8, tigkt + 52) = rri(tigkt)
                datai.fd(8, tigkt + 65) = sdi(tigkt)
            Next

            ' Nearest-station numbers go to row 8: the Gh list to columns 100 to 105 and the Ta
            ' list to columns 110 to 115.
            For tigkt = 0 To 5
                datai.fd(8, 100 + tigkt) = Val(NearestStationGh(tigkt))
                datai.fd(8, 110 + tigkt) = Val(NearestStationTa(tigkt))
            Next
            datai.fd(8, 200 + tigkt) = NStatGhFlag
            datai.fd(8, 201 + tigkt) = NStatTaFlag
            ' The snow, time-zone and Gh-quality scalars sit at fixed columns 302 to 305 and 400
            ' to 407 of row 8, matching the column numbers used by get_meteo_gk4_ho and
            ' get_meteo_spectral.
            datai.fd(8, 302) = snowdaysMorning
            datai.fd(8, 303) = snmax
            datai.fd(8, 304) = IZRM
            datai.fd(8, 305) = IZZone
            datai.fd(8, 400) = gh_trend
            datai.fd(8, 401) = gh_variability
            datai.fd(8, 402) = gh_quality
            datai.fd(8, 403) = gh_endperiod
            datai.fd(8, 404) = gh_duration
            datai.fd(8, 405) = gh_dist_nearest_stats
            datai.fd(8, 406) = tt_dist_nearest_stats
            datai.fd(8, 407) = SHF

            '#################################################################

            Return datai

        Catch ex As Exception
            ' A failure after the fill returns the array as far as it was written, with -999 in
            ' every cell not yet reached.
            Return datai
        End Try

    End Function


    ''' <summary>
    ''' Runs the same setup and calculate_x as the array-returning versions but copies nothing. The
    ''' results stay in the module's arrays and globals, and only a Short status is returned. The
    ''' status is 0 on success, 12 when dat2010pw.mdb is missing, the number in a numeric exception
    ''' message (such as 101 from read_wmonr), or -999 for any other failure.
    ''' </summary>
    Function get_meteo_gk4_h(ByVal ID As String, ByVal name As String, ByVal lat As Single, ByVal lon As Single, ByVal alt As Single, ByVal tzone As Single, ByVal lage As Short, ByVal Impdata As impdata, ByVal datapath As String, ByVal outpath As String, ByVal tisys As Short, ByVal Horshave As Boolean, ByVal inclin As Short, ByVal azim As Short, ByVal albedoF As Single, ByVal stypt As Short, ByVal format As Short, ByVal tlvar As Boolean, ByVal tlmo() As Single, ByVal horname As String, ByVal scenario As Short, ByVal period_TTX As Short, ByVal period_GHX As Short, ByVal tilt_modelX As Short, ByVal diffuse_modelX As Short, ByVal gen_varianteX As Short, ByVal temp_varianteX As Short, ByVal Ta_WiMoX As Short, ByVal Ta_SoMoX As Short, ByVal Gh_WiMoX As Short, ByVal Gh_SoMoX As Short, ByVal Ta_extrX As Short, ByVal gh_extrX As Short, ByVal Ta_yearX As Short, ByVal Gh_yearX As Short, ByVal randomseedX As Short, ByVal imphname As String, ByVal yearxX As Short, ByVal izrmX As Single) As Short
        Dim i As Long
        Dim tigkt As Short

        Dim help(12) As Single
        option_tmy3 = False

        Try

            datadir = datapath
            If outpath.Length > 3 Then
                outputdir = outpath
            Else
                outputdir = datadir
            End If
            If userdir = "" Then userdir = datapath
            ' Returns 12 directly because there is no status cell to write.
            If IO.File.Exists(userdir & "dat2010pw.mdb") = False Then
                Return 12
            End If


            '#################################################################
            '# SETTING PARAMETERS USED IN MND ##
            '#################################################################

            '## Parameters for meteorological normal data ##

            '# stypt:STypProv 
            '#        1 - ext. Reference year
            '# (11 - Repr.doubleest year - northern reg ) not used any more
            '# (12 - Repr.doubleest year - central reg -)not used any more
            '# (13 - Repr.doubleest year - middle reg  -)not used any more
            '# (14 - Repr.doubleest year - southern reg -)not used any more
            '# (15 - Reg.doubleest year - NW-reg-)not used any more
            '#        3 - regionalized normal data 
            '#        4 - site specific normal data 
            '#        8 - tmy3 Key Data
            '# format
            '#        1 - tdd
            '        2 - tdu  european 
            '        3 - epw (EnergyPlus) + Bifacial!!
            '#        4 - tmy3
            '#        5 - tmm
            '#        6 - standard report H
            '# tlvar
            '#        0 - TL does not change 
            '#        1 - TL changes
            '# tlmo[0...11]
            '#        0 - nested
            '#        x - month specific TL
            '# other
            '#        0 - none
            '        5 - gh/Dh spectral
            '        6 - 22Horizonter
            '#        7 - 37Horizonter
            '        8 - UV-Specktrum

            If stypt > 0 And stypt < 200 Then
                STyp = stypt
                If STyp = 2 Then STyp = 3
            End If
            If format > 0 And format < 200 Then
                Formattyp = format
            End If
            Call Monatsname_dll() 'Ende
            Call DayNrofMonth_dll() '-----------------------!!!
            SIndex = ID
            SName = name
            latitude = lat
            longitude = lon
            altitude = alt
            If altitude <= -999 Then altitude = Get_Altitude(latitude, longitude)

            If Not tzone < -12 Then
                IZzoneProv = tzone
            Else
                IZZone = calc_timezone(datadir, latitude, longitude)
                IZzoneProv = IZZone
            End If

            lokalProv = lage
            IZRMProv = izrmX  '-# very important variable when using continuous parameters #-
            SHHIF = Horshave
            timesys = tisys
            If azim >= -180 And azim <= 180 Then
                FlAziDeg = azim
            Else
                FlAziDeg = 0
            End If
            If inclin >= 0 And inclin <= 90 Then
                FlNeigDeg = inclin
            Else
                FlNeigDeg = 0
            End If
            Call check_orientation() 'ending 27.11.2013
            If gen_varianteX >= 0 And gen_varianteX <= 7 Then
                gen_variante = gen_varianteX
            Else
                gen_variante = 1
            End If
            If temp_varianteX >= 0 And temp_varianteX <= 5 Then
                tempvariante = temp_varianteX
            Else
                tempvariante = 0
            End If
            If albedoF >= 0 And albedoF <= 1.0 Then
                Fix_Albedo = albedoF
                If Fix_Albedo < 0.05 Then Fix_Albedo = 0.05
                If Fix_Albedo > 0.9 Then Fix_Albedo = 0.9
            Else
                Fix_Albedo = -999
            End If

            TL_varied = tlvar
            If tlmo(12) <= 0.5 Then
                help(12) = TLxx_lr(datadir, 12, latitude, longitude)
            Else
                tli = tlmo
            End If

            Ta_WiMo = Ta_WiMoX
            Ta_SoMo = Ta_SoMoX
            Gh_WiMo = Gh_WiMoX
            Gh_SoMo = Gh_SoMoX
            Ta_extr = Ta_extrX
            gh_extr = gh_extrX
            Ta_year = Ta_yearX
            Gh_year = Gh_yearX
            RandomSeed = randomseedX

            Call check_importmon_variables(Impdata)

            If SIndex > 100 Then ' database
                If stypt <= 0 Then STyp = 3
                ' read_wmonr picks the station's period bounds by these flags, so they are set first.
                If period_GHX >= 0 And period_GHX <= 1 Then Period_AdaptionR = period_GHX Else Period_AdaptionR = 1
                If period_TTX >= 0 And period_TTX <= 1 Then Period_Adaption = period_TTX Else Period_Adaption = 1
                ' In this method a "101" thrown by read_wmonr reaches the outer handler and is
                ' returned as status 101.
                Call read_wmonr()
            Else
                If STyp = 0 Then STyp = 5 ' nested 
            End If

            SIndexProv = SIndex
            STypProv = STyp
            yearx = yearxX
            If yearx Mod 4 = 0 Then
                For i = 0 To 13
                    sy(i) = 1
                Next
            Else
                For i = 0 To 13
                    sy(i) = 0
                Next
            End If
            If scenario <= 0 Then
                scenX = 0
                If period_GHX >= 0 And period_GHX <= 1 Then
                    Period_AdaptionR = period_GHX
                Else : Period_AdaptionR = 1
                End If
                If period_TTX >= 0 And period_TTX <= 1 Then
                    Period_Adaption = period_TTX
                Else : Period_Adaption = 1
                End If

            Else
                scenX = scenario
                Period_AdaptionR = 0
                Period_Adaption = 0
                beginnPG = yearx
                endPG = yearx
                beginnPT = yearx
                endPT = yearx
            End If
            If scenario <= 0 And STyp > 3 And STyp <> 10 Then
                If Period_Adaption = 0 Then beginnPT = 1961 : endPT = 1990
                If Not Period_Adaption = 0 Then beginnPT = 2000 : endPT = 2009
                If Period_AdaptionR = 0 Then beginnPG = 1981 : endPG = 1990
                If Not Period_AdaptionR = 0 Then beginnPG = 1986 : endPG = 2005
            End If
            If diffuse_modelX >= 0 Then diffuse_model = diffuse_modelX
            If tilt_modelX >= 0 Then Tilt_model = tilt_modelX
            Call set_location_params_dll() ' formerly outside loop
            If imphname.Length > 0 Then
                Try
                    Import_hourly_values(imphname)
                Catch ex As Exception
                    ' A numeric message becomes the returned status. A non-numeric one makes the
                    ' conversion itself throw, and the outer handler turns that into -999.
                    Dim helpinfo As Short = Fix(ex.Message)
                    Return helpinfo
                End Try
            End If
            If horname.Length > 0 Then
                If horname = "auto" Then
                    Call calc_horizonline()
                Else
                    If horname = "-999" Then
                    Else
                        Call HoriChoose(horname)
                    End If
                End If
            End If
            ' tigkt doubles as the status here: it stays 0 unless calculate_x throws.
            tigkt = 0
            Try
                Call calculate_x()
                '#################################################################
                '#############  SetDay running through year ######################

            Catch ex As Exception
                ' A non-numeric message throws again inside this handler, so the outer handler
                ' returns -999 rather than this line's value.
                tigkt = Fix(ex.Message)
            End Try
            Return tigkt

        Catch ex As Exception
            ' Numeric messages come back as that number and anything else as -999. An exception
            ' raised inside the inner handlers also ends up here.
            If IsNumeric(ex.Message) Then tigkt = Fix(ex.Message) Else tigkt = -999
            Return tigkt
        End Try


    End Function

    ''' <summary>
    ''' Same setup as the other hourly entry points, then one calculate_x run copied into 31 rows by
    ''' 8784 hourly columns (366 times 24). Rows 0 to 28 and 30 hold hourly series. Row 29 is
    ''' reserved for the status in column 0, the period years in columns 1 to 4, and summaries
    ''' further along. astol is accepted but not read by this method.
    ''' </summary>
    Function get_meteo_gk4_ho(ByVal ID As String, ByVal name As String, ByVal lat As Single, ByVal lon As Single, ByVal alt As Single, ByVal tzone As Single, ByVal lage As Short, ByVal Impdata As impdata, ByVal datapath As String, ByVal outpath As String, ByVal tisys As Short, ByVal Horshave As Boolean, ByVal inclin As Short, ByVal azim As Short, ByVal albedoF As Single, ByVal stypt As Short, ByVal format As Short, ByVal tlvar As Boolean, ByVal tlmo() As Single, ByVal horname As String, ByVal scenario As Short, ByVal period_TTX As Short, ByVal period_GHX As Short, ByVal tilt_modelX As Short, ByVal diffuse_modelX As Short, ByVal gen_varianteX As Short, ByVal temp_varianteX As Short, ByVal Ta_WiMoX As Short, ByVal Ta_SoMoX As Short, ByVal Gh_WiMoX As Short, ByVal Gh_SoMoX As Short, ByVal Ta_extrX As Short, ByVal gh_extrX As Short, ByVal Ta_yearX As Short, ByVal Gh_yearX As Short, ByVal randomseedX As Short, ByVal imphname As String, ByVal yearxX As Short, ByVal izrmX As Single, ByVal astol As Boolean) As f8784_31s
        Dim datai As New f8784_31s
        Dim i, j As Long
        Dim tigkt As Short

        Dim help(12) As Single
        option_tmy3 = False

        Try

            datai.Initialize()
            ' Rows 0 to 30 by columns 0 to 8783 start at -999, so unused hours and summary cells
            ' read as missing.
            For i = 0 To 30
                For j = 0 To 8783
                    datai.fd(i, j) = -999
                Next
            Next i

            datadir = datapath
            If outpath.Length > 3 Then
                outputdir = outpath
            Else
                outputdir = datadir
            End If
            If userdir = "" Then userdir = datapath
            If IO.File.Exists(datadir & "dat2010pw.mdb") = False Then
                ' The status for a missing database goes to row 29, column 0; all hourly rows stay
                ' -999.
                datai.fd(29, 0) = 12
                Return datai
            End If


            '#################################################################
            '# SETTING PARAMETERS USED IN MND ##
            '#################################################################

            '## Parameters for meteorological normal data ##

            '# stypt:STypProv 
            '#        1 - ext. Reference year
            '# (11 - Repr.doubleest year - northern reg ) not used any more
            '# (12 - Repr.doubleest year - central reg -)not used any more
            '# (13 - Repr.doubleest year - middle reg  -)not used any more
            '# (14 - Repr.doubleest year - southern reg -)not used any more
            '# (15 - Reg.doubleest year - NW-reg-)not used any more
            '#        3 - regionalized normal data 
            '#        4 - site specific normal data 
            '#        8 - tmy3 Key Data
            '# format
            '#        1 - tdd
            '        2 - tdu  european 
            '        3 - epw (EnergyPlus) + Bifacial!!
            '#        4 - tmy3
            '#        5 - tmm
            '#        6 - standard report H
            '# tlvar
            '#        0 - TL does not change 
            '#        1 - TL changes
            '# tlmo[0...11]
            '#        0 - nested
            '#        x - month specific TL
            '# other
            '#        0 - none
            '        5 - gh/Dh spectral
            '        6 - 22Horizonter
            '#        7 - 37Horizonter
            '        8 - UV-Specktrum

            If stypt > 0 And stypt < 200 Then
                STyp = stypt
                If STyp = 2 Then STyp = 3
            End If
            If format > 0 And format < 200 Then
                Formattyp = format
            End If
            Call Monatsname_dll() 'Ende
            Call DayNrofMonth_dll() '-----------------------!!!
            SIndex = ID
            SName = name
            latitude = lat
            longitude = lon
            altitude = alt
            If altitude <= -999 Then altitude = Get_Altitude(latitude, longitude)

            If Not tzone < -12 Then
                IZzoneProv = tzone
            Else
                IZZone = calc_timezone(datadir, latitude, longitude)
                IZzoneProv = IZZone
            End If

            lokalProv = lage
            IZRMProv = izrmX  '-# very important variable when using continuous parameters #-
            SHHIF = Horshave
            timesys = tisys
            If azim >= -180 And azim <= 180 Then
                FlAziDeg = azim
            Else
                FlAziDeg = 0
            End If
            If inclin >= 0 And inclin <= 90 Then
                FlNeigDeg = inclin
            Else
                FlNeigDeg = 0
            End If
            Call check_orientation() 'ending 27.11.2013
            If gen_varianteX >= 0 And gen_varianteX <= 7 Then
                gen_variante = gen_varianteX
            Else
                gen_variante = 1
            End If
            If temp_varianteX >= 0 And temp_varianteX <= 5 Then
                tempvariante = temp_varianteX
            Else
                tempvariante = 0
            End If
            If albedoF >= 0 And albedoF <= 1.0 Then
                Fix_Albedo = albedoF
                If Fix_Albedo < 0.05 Then Fix_Albedo = 0.05
                If Fix_Albedo > 0.9 Then Fix_Albedo = 0.9
            Else
                Fix_Albedo = -999
            End If

            TL_varied = tlvar
            If tlmo(12) <= 0.5 Then
                help(12) = TLxx_lr(datadir, 12, latitude, longitude)
            Else
                tli = tlmo
            End If

            Ta_WiMo = Ta_WiMoX
            Ta_SoMo = Ta_SoMoX
            Gh_WiMo = Gh_WiMoX
            Gh_SoMo = Gh_SoMoX
            Ta_extr = Ta_extrX
            gh_extr = gh_extrX
            Ta_year = Ta_yearX
            Gh_year = Gh_yearX
            RandomSeed = randomseedX

            Call check_importmon_variables(Impdata)

            If SIndex > 100 Then ' database
                If stypt <= 0 Then STyp = 3
                ' read_wmonr picks the station's period bounds by these flags, so they are set first.
                If period_GHX >= 0 And period_GHX <= 1 Then Period_AdaptionR = period_GHX Else Period_AdaptionR = 1
                If period_TTX >= 0 And period_TTX <= 1 Then Period_Adaption = period_TTX Else Period_Adaption = 1
                Call read_wmonr()
            Else
                If STyp = 0 Then STyp = 5 ' nested 
            End If

            SIndexProv = SIndex
            STypProv = STyp
            yearx = yearxX
            If yearx Mod 4 = 0 Then
                For i = 0 To 13
                    sy(i) = 1
                Next
            Else
                For i = 0 To 13
                    sy(i) = 0
                Next
            End If
            If scenario <= 0 Then
                scenX = 0
                If period_GHX >= 0 And period_GHX <= 1 Then
                    Period_AdaptionR = period_GHX
                Else : Period_AdaptionR = 1
                End If
                If period_TTX >= 0 And period_TTX <= 1 Then
                    Period_Adaption = period_TTX
                Else : Period_Adaption = 1
                End If

            Else
                scenX = scenario
                Period_AdaptionR = 0
                Period_Adaption = 0
                beginnPG = yearx
                endPG = yearx
                beginnPT = yearx
                endPT = yearx
            End If
            If scenario <= 0 And STyp > 3 And STyp <> 10 Then
                If Period_Adaption = 0 Then beginnPT = 1961 : endPT = 1990
                If Not Period_Adaption = 0 Then beginnPT = 2000 : endPT = 2009
                If Period_AdaptionR = 0 Then beginnPG = 1981 : endPG = 1990
                If Not Period_AdaptionR = 0 Then beginnPG = 1986 : endPG = 2005
            End If
            If diffuse_modelX >= 0 Then diffuse_model = diffuse_modelX
            If tilt_modelX >= 0 Then Tilt_model = tilt_modelX
            Call set_location_params_dll() ' formerly outside loop
            If imphname.Length > 0 Then
                Try
                    Import_hourly_values(imphname)
                Catch ex As Exception
                    datai = Fix(ex.Message)
                    Return datai
                End Try
            End If
            If horname.Length > 0 Then
                If horname = "auto" Then
                    Call calc_horizonline()
                Else
                    If horname = "-999" Then
                    Else
                        ' Here the horizon name is taken relative to outputdir, so callers pass a
                        ' file name rather than a full path; outputdir "out\" with "h1.txt" gives
                        ' "out\h1.txt".
                        Dim Horix As String = outputdir & horname
                        Call HoriChoose(Horix)
                    End If
                End If
            End If
            ' Status 0 goes to row 29, column 0 only after the setup has passed; a calculation
            ' failure then replaces it with the message number or -999.
            datai.fd(29, 0) = 0
            Try
                Call calculate_x()
                '#################################################################
                '#############  SetDay running through year ######################

            Catch ex As Exception
                If IsNumeric(ex.Message) Then datai.fd(29, 0) = Fix(ex.Message) Else datai.fd(29, 0) = -999
            End Try



            '##################### COPY to storage ######################
            Dim tigkt2 As Long = -1
            help(12) = 0
            ' tigkt2 starts at -1 and is advanced before each hour's writes, so hour 0 of 1
            ' January is column 0 and the last hour of a 366-day pass is column 8783.
            For tigkt = 0 To 11
                help(tigkt) = 0
                dpm = DaysPerMonth(tigkt)
                help(tigkt) = 0
                For dofm = 0 To dpm - 1
                    dofy = dofm + tnr(tigkt + 1, sy(tigkt + 1))
                    ' SetDay and SetHour run for each day and hour before the copy. rhody is per
                    ' day, so it repeats over the day's 24 columns. GkHel rows 12 to 15 take its
                    ' first index 1 to 4.
                    Call SetDay(dofy)
                    For hi = 0 To 23
                        Call SetHour(hi, True)
                        tigkt2 += 1
                        datai.fd(0, tigkt2) = ta(dofy, hi)
                        datai.fd(1, tigkt2) = prs(dofy, hi)
                        datai.fd(2, tigkt2) = rh(dofy, hi)
                        datai.fd(3, tigkt2) = ppt(dofy, hi)
                        datai.fd(4, tigkt2) = ff(dofy, hi)
                        datai.fd(5, tigkt2) = ffx(dofy, hi)
                        datai.fd(6, tigkt2) = dd(dofy, hi)
                        datai.fd(7, tigkt2) = tsurf(dofy, hi)
                        datai.fd(8, tigkt2) = bew(dofy, hi)
                        datai.fd(9, tigkt2) = Gh(dofy, hi) ' I03 = esol
                        datai.fd(10, tigkt2) = dh(dofy, hi)
                        datai.fd(11, tigkt2) = Bm(dofy, hi)
                        datai.fd(12, tigkt2) = GkHel(1, dofy, hi)
                        datai.fd(13, tigkt2) = GkHel(2, dofy, hi)
                        datai.fd(14, tigkt2) = GkHel(3, dofy, hi)
                        datai.fd(15, tigkt2) = GkHel(4, dofy, hi)
                        datai.fd(16, tigkt2) = rhody(dofy)
                        datai.fd(17, tigkt2) = ird(dofy, hi)
                        datai.fd(18, tigkt2) = irv(dofy, hi)
                        datai.fd(19, tigkt2) = ehx(dofy, hi)
                        datai.fd(20, tigkt2) = td(dofy, hi)
                        datai.fd(21, tigkt2) = epy(dofy, hi)
                        datai.fd(22, tigkt2) = mx(dofy, hi)
                        datai.fd(23, tigkt2) = tatf(dofy, hi)
                        datai.fd(24, tigkt2) = Gkh(dofy, hi)
                        datai.fd(25, tigkt2) = Dkh(dofy, hi)
                        datai.fd(26, tigkt2) = BMh(dofy, hi)
                        datai.fd(27, tigkt2) = sd(dofy, hi)
                        ' snt is indexed by the running hour counter, not by day and hour like the
                        ' other series.
                        datai.fd(28, tigkt2) = snt(tigkt2)
                        ' Row 29 is skipped in the hourly copy because it carries the status and
                        ' summary cells.
                        datai.fd(30, tigkt2) = albedo(dofy, hi)
                    Next
                Next
                help(tigkt) = help(tigkt) / (dpm * 24)
                help(12) = help(tigkt) + help(12)
            Next

            help(12) = help(12) / 12

            ' Period years go to row 29, columns 1 to 4, in the order temperature start,
            ' temperature end, radiation start, radiation end.
            If STyp = 3 Or STyp = 10 Then
                datai.fd(29, 1) = beginnPT
                datai.fd(29, 2) = endPT
                datai.fd(29, 3) = beginnPG
                datai.fd(29, 4) = endPG
            ElseIf STyp = 5 Then
                If Period_Adaption = 0 Then datai.fd(29, 1) = 1961 : datai.fd(29, 2) = 1990
                If Not Period_Adaption = 0 Then datai.fd(29, 1) = 2000 : datai.fd(29, 2) = 2009
                If Period_AdaptionR = 0 Then datai.fd(29, 3) = 1981 : datai.fd(29, 4) = 1990
                If Not Period_AdaptionR = 0 Then datai.fd(29, 3) = 1986 : datai.fd(29, 4) = 2005
            Else : datai.fd(29, 1) = beginnPT : datai.fd(29, 2) = endPT : datai.fd(29, 3) = beginnPG : datai.fd(29, 4) = endPG
            End If

            ' Row 29 summaries: ddi at columns 10 to 22, rdi at 23 to 35, ghhmonth at 114 to 126
            ' and dhhmonth at 127 to 139. The nearest stations follow at 200 to 211, and the flags
            ' and scalars at 300 to 305 and 400 to 407.
            For tigkt = 0 To 12
                datai.fd(29, 10 + tigkt) = ddi(tigkt)
                datai.fd(29, 23 + tigkt) = rdi(tigkt)
            Next
            For tigkt = 0 To 12
                datai.fd(29, 114 + tigkt) = ghhmonth(tigkt)
                datai.fd(29, 127 + tigkt) = dhhmonth(tigkt)
            Next
            For tigkt = 0 To 5
                datai.fd(29, 200 + tigkt) = Val(NearestStationGh(tigkt))
                datai.fd(29, 206 + tigkt) = Val(NearestStationTa(tigkt))
            Next
            datai.fd(29, 300) = NStatGhFlag
            datai.fd(29, 301) = NStatTaFlag
            datai.fd(29, 302) = snowdaysMorning
            datai.fd(29, 303) = snmax
            datai.fd(29, 304) = IZRM
            datai.fd(29, 305) = IZZone
            datai.fd(29, 400) = gh_trend
            datai.fd(29, 401) = gh_variability
            datai.fd(29, 402) = gh_quality
            datai.fd(29, 403) = gh_endperiod
            datai.fd(29, 404) = gh_duration
            datai.fd(29, 405) = gh_dist_nearest_stats
            datai.fd(29, 406) = tt_dist_nearest_stats
            datai.fd(29, 407) = SHF

            '#################################################################

            Return datai

        Catch ex As Exception
            Return datai
        End Try

    End Function


    ''' <summary>
    ''' Same setup as get_meteo_gk4_ho, but it copies the radiation, UV and weather series into 21
    ''' rows by 8784 hourly columns. Row 20 takes the status in column 0, the period years in
    ''' columns 1 to 4, and monthly and station summaries further along. The horizon name is passed
    ''' to HoriChoose unchanged here.
    ''' </summary>
    Function get_meteo_spectral(ByVal ID As String, ByVal name As String, ByVal lat As Single, ByVal lon As Single, ByVal alt As Single, ByVal tzone As Single, ByVal lage As Short, ByVal Impdata As impdata, ByVal datapath As String, ByVal outpath As String, ByVal tisys As Short, ByVal Horshave As Boolean, ByVal inclin As Short, ByVal azim As Short, ByVal albedoF As Single, ByVal stypt As Short, ByVal format As Short, ByVal tlvar As Boolean, ByVal tlmo() As Single, ByVal horname As String, ByVal scenario As Short, ByVal period_TTX As Short, ByVal period_GHX As Short, ByVal tilt_modelX As Short, ByVal diffuse_modelX As Short, ByVal gen_varianteX As Short, ByVal temp_varianteX As Short, ByVal Ta_WiMoX As Short, ByVal Ta_SoMoX As Short, ByVal Gh_WiMoX As Short, ByVal Gh_SoMoX As Short, ByVal Ta_extrX As Short, ByVal gh_extrX As Short, ByVal Ta_yearX As Short, ByVal Gh_yearX As Short, ByVal randomseedX As Short, ByVal imphname As String, ByVal yearxX As Short, ByVal izrmX As Single) As f8784_21s
        Dim datai As New f8784_21s
        Dim i, j As Long
        Dim tigkt As Short

        Dim help(12) As Single
        option_tmy3 = False

        Try

            datai.Initialize()
            ' Rows 0 to 20 start at -999. Rows 6 and 19 are never written by the hourly copy, so
            ' they stay -999.
            For i = 0 To 20
                For j = 0 To 8783
                    datai.fd(i, j) = -999
                Next
            Next i

            datadir = datapath
            If outpath.Length > 3 Then
                outputdir = outpath
            Else
                outputdir = datadir
            End If
            If userdir = "" Then userdir = datapath
            If IO.File.Exists(userdir & "dat2010pw.mdb") = False Then
                ' The status for a missing database goes to row 20, column 0.
                datai.fd(20, 0) = 12
                Return datai
            End If


            '#################################################################
            '# SETTING PARAMETERS USED IN MND ##
            '#################################################################

            '## Parameters for meteorological normal data ##

            '# stypt:STypProv 
            '#        1 - ext. Reference year
            '# (11 - Repr.doubleest year - northern reg ) not used any more
            '# (12 - Repr.doubleest year - central reg -)not used any more
            '# (13 - Repr.doubleest year - middle reg  -)not used any more
            '# (14 - Repr.doubleest year - southern reg -)not used any more
            '# (15 - Reg.doubleest year - NW-reg-)not used any more
            '#        3 - regionalized normal data 
            '#        4 - site specific normal data 
            '#        8 - tmy3 Key Data
            '# format
            '#        1 - tdd
            '        2 - tdu  european 
            '        3 - epw (EnergyPlus) + Bifacial!!
            '#        4 - tmy3
            '#        5 - tmm
            '#        6 - standard report H
            '# tlvar
            '#        0 - TL does not change 
            '#        1 - TL changes
            '# tlmo[0...11]
            '#        0 - nested
            '#        x - month specific TL
            '# other
            '#        0 - none
            '        5 - gh/Dh spectral
            '        6 - 22Horizonter
            '#        7 - 37Horizonter
            '        8 - UV-Specktrum

            If stypt > 0 And stypt < 200 Then
                STyp = stypt
                If STyp = 2 Then STyp = 3
            End If
            If format > 0 And format < 200 Then
                Formattyp = format
            End If
            Call Monatsname_dll() 'Ende
            Call DayNrofMonth_dll() '-----------------------!!!
            SIndex = ID
            SName = name
            latitude = lat
            longitude = lon
            altitude = alt
            If altitude <= -999 Then altitude = Get_Altitude(latitude, longitude)

            If Not tzone < -12 Then
                IZzoneProv = tzone
            Else
                IZZone = calc_timezone(datadir, latitude, longitude)
                IZzoneProv = IZZone
            End If

            lokalProv = lage
            IZRMProv = izrmX  '-# very important variable when using continuous parameters #-
            SHHIF = Horshave
            timesys = tisys
            If azim >= -180 And azim <= 180 Then
                FlAziDeg = azim
            Else
                FlAziDeg = 0
            End If
            If inclin >= 0 And inclin <= 90 Then
                FlNeigDeg = inclin
            Else
                FlNeigDeg = 0
            End If
            Call check_orientation() 'ending 27.11.2013
            If gen_varianteX >= 0 And gen_varianteX <= 7 Then
                gen_variante = gen_varianteX
            Else
                gen_variante = 1
            End If
            If temp_varianteX >= 0 And temp_varianteX <= 5 Then
                tempvariante = temp_varianteX
            Else
                tempvariante = 0
            End If
            If albedoF >= 0 And albedoF <= 1.0 Then
                Fix_Albedo = albedoF
                If Fix_Albedo < 0.05 Then Fix_Albedo = 0.05
                If Fix_Albedo > 0.9 Then Fix_Albedo = 0.9
            Else
                Fix_Albedo = -999
            End If

            TL_varied = tlvar
            If tlmo(12) <= 0.5 Then
                help(12) = TLxx_lr(datadir, 12, latitude, longitude)
            Else
                tli = tlmo
            End If

            Ta_WiMo = Ta_WiMoX
            Ta_SoMo = Ta_SoMoX
            Gh_WiMo = Gh_WiMoX
            Gh_SoMo = Gh_SoMoX
            Ta_extr = Ta_extrX
            gh_extr = gh_extrX
            Ta_year = Ta_yearX
            Gh_year = Gh_yearX
            RandomSeed = randomseedX

            Call check_importmon_variables(Impdata)

            If SIndex > 100 Then ' database
                If stypt <= 0 Then STyp = 3
                ' read_wmonr picks the station's period bounds by these flags, so they are set first.
                If period_GHX >= 0 And period_GHX <= 1 Then Period_AdaptionR = period_GHX Else Period_AdaptionR = 1
                If period_TTX >= 0 And period_TTX <= 1 Then Period_Adaption = period_TTX Else Period_Adaption = 1
                Call read_wmonr()
            Else
                If STyp = 0 Then STyp = 5 ' nested 
            End If

            SIndexProv = SIndex
            STypProv = STyp
            yearx = yearxX
            If yearx Mod 4 = 0 Then
                For i = 0 To 13
                    sy(i) = 1
                Next
            Else
                For i = 0 To 13
                    sy(i) = 0
                Next
            End If
            If scenario <= 0 Then
                scenX = 0
                If period_GHX >= 0 And period_GHX <= 1 Then
                    Period_AdaptionR = period_GHX
                Else : Period_AdaptionR = 1
                End If
                If period_TTX >= 0 And period_TTX <= 1 Then
                    Period_Adaption = period_TTX
                Else : Period_Adaption = 1
                End If

            Else
                scenX = scenario
                Period_AdaptionR = 0
                Period_Adaption = 0
                beginnPG = yearx
                endPG = yearx
                beginnPT = yearx
                endPT = yearx
            End If
            If scenario <= 0 And STyp > 3 And STyp <> 10 Then
                If Period_Adaption = 0 Then beginnPT = 1961 : endPT = 1990
                If Not Period_Adaption = 0 Then beginnPT = 2000 : endPT = 2009
                If Period_AdaptionR = 0 Then beginnPG = 1981 : endPG = 1990
                If Not Period_AdaptionR = 0 Then beginnPG = 1986 : endPG = 2005
            End If
            If diffuse_modelX >= 0 Then diffuse_model = diffuse_modelX
            If tilt_modelX >= 0 Then Tilt_model = tilt_modelX
            Call set_location_params_dll() ' formerly outside loop
            If imphname.Length > 0 Then
                Try
                    Import_hourly_values(imphname)
                Catch ex As Exception
                    datai = Fix(ex.Message)
                    Return datai
                End Try
            End If
            If horname.Length > 0 Then
                If horname = "auto" Then
                    Call calc_horizonline()
                Else
                    If horname = "-999" Then
                    Else
                        Call HoriChoose(horname)
                    End If
                End If
            End If
            datai.fd(20, 0) = 0
            Try
                Call calculate_x()
                '#################################################################
                '#############  SetDay running through year ######################

            Catch ex As Exception
                If IsNumeric(ex.Message) Then datai.fd(20, 0) = Fix(ex.Message) Else datai.fd(20, 0) = -999
            End Try

            '##################### COPY to storage ######################
            Dim tigkt2 As Long = -1
            ' Uses the same running hour column as get_meteo_gk4_ho, starting at -1 and advancing
            ' before the writes. No SetDay or SetHour is called, because only stored day-hour
            ' arrays are copied.
            For tigkt = 0 To 11
                dpm = DaysPerMonth(tigkt)
                For dofm = 0 To dpm - 1
                    dofy = dofm + tnr(tigkt + 1, sy(tigkt + 1))
                    For hi = 0 To 23
                        tigkt2 += 1
                        datai.fd(0, tigkt2) = Gh(dofy, hi) ' I03 = esol
                        datai.fd(1, tigkt2) = Bm(dofy, hi)
                        datai.fd(2, tigkt2) = dh(dofy, hi)
                        datai.fd(3, tigkt2) = ta(dofy, hi)
                        datai.fd(4, tigkt2) = td(dofy, hi)
                        datai.fd(5, tigkt2) = bew(dofy, hi)
                        datai.fd(7, tigkt2) = gcuva(dofy, hi)
                        datai.fd(8, tigkt2) = gcuvb(dofy, hi)
                        datai.fd(9, tigkt2) = gcuve(dofy, hi)
                        datai.fd(10, tigkt2) = guva(dofy, hi)
                        datai.fd(11, tigkt2) = guvb(dofy, hi)
                        datai.fd(12, tigkt2) = guve(dofy, hi)
                        datai.fd(13, tigkt2) = dd(dofy, hi)
                        datai.fd(14, tigkt2) = ff(dofy, hi)
                        datai.fd(15, tigkt2) = ghpar(dofy, hi)
                        datai.fd(16, tigkt2) = duva(dofy, hi)
                        datai.fd(17, tigkt2) = guvi(dofy, hi)
                        datai.fd(18, tigkt2) = Gkh(dofy, hi)


                    Next
                Next
            Next

            ' Period years go to row 20, columns 1 to 4, by the same STyp rule as the other entry
            ' points.
            If STyp = 3 Or STyp = 10 Then
                datai.fd(20, 1) = beginnPT
                datai.fd(20, 2) = endPT
                datai.fd(20, 3) = beginnPG
                datai.fd(20, 4) = endPG
            ElseIf STyp = 5 Then
                If Period_Adaption = 0 Then datai.fd(20, 1) = 1961 : datai.fd(20, 2) = 1990
                If Not Period_Adaption = 0 Then datai.fd(20, 1) = 2000 : datai.fd(20, 2) = 2009
                If Period_AdaptionR = 0 Then datai.fd(20, 3) = 1981 : datai.fd(20, 4) = 1990
                If Not Period_AdaptionR = 0 Then datai.fd(20, 3) = 1986 : datai.fd(20, 4) = 2005
            Else : datai.fd(20, 1) = beginnPT : datai.fd(20, 2) = endPT : datai.fd(20, 3) = beginnPG : datai.fd(20, 4) = endPG
            End If

            ' Row 20 holds ten 13-entry blocks from column 10 to column 139: ddi at 10, rdi at 23,
            ' ghmonth at 36, DhMonth at 49, rri at 62, sdi at 75, ffi at 88, Guvemm at 101,
            ' ghhmonth at 114 and dhhmonth at 127.
            For tigkt = 0 To 12
                datai.fd(20, 10 + tigkt) = ddi(tigkt)
                datai.fd(20, 23 + tigkt) = rdi(tigkt)
                datai.fd(20, 36 + tigkt) = ghmonth(tigkt)
                datai.fd(20, 49 + tigkt) = DhMonth(tigkt)
                datai.fd(20, 62 + tigkt) = rri(tigkt)
                datai.fd(20, 75 + tigkt) = sdi(tigkt)
                datai.fd(20, 88 + tigkt) = ffi(tigkt)
                datai.fd(20, 101 + tigkt) = Guvemm(tigkt)
                datai.fd(20, 114 + tigkt) = ghhmonth(tigkt)
                datai.fd(20, 127 + tigkt) = dhhmonth(tigkt)
            Next

            ' Nearest-station numbers and the scalars use the same column numbers as row 29 in
            ' get_meteo_gk4_ho.
            For tigkt = 0 To 5
                datai.fd(20, 200 + tigkt) = Val(NearestStationGh(tigkt))
                datai.fd(20, 206 + tigkt) = Val(NearestStationTa(tigkt))
            Next
            datai.fd(20, 300) = NStatGhFlag
            datai.fd(20, 301) = NStatTaFlag
            datai.fd(20, 302) = snowdaysMorning
            datai.fd(20, 303) = snmax
            datai.fd(20, 304) = IZRM
            datai.fd(20, 305) = IZZone
            datai.fd(20, 400) = gh_trend
            datai.fd(20, 401) = gh_variability
            datai.fd(20, 402) = gh_quality
            datai.fd(20, 403) = gh_endperiod
            datai.fd(20, 404) = gh_duration
            datai.fd(20, 405) = gh_dist_nearest_stats
            datai.fd(20, 406) = tt_dist_nearest_stats
            datai.fd(20, 407) = SHF
            '#################################################################

            Return datai

        Catch ex As Exception
            Return datai
        End Try

    End Function

    ''' <summary>
    ''' Same setup, then one calculate_x run with Formattyp forced to 5, returning only gn1 and gn2
    ''' in 2 rows by 8784 hourly columns. Row 1, column 0 serves as both the status and the first
    ''' gn2 hour. No period years or summaries are written.
    ''' </summary>
    Function get_meteo_tiltmove(ByVal ID As String, ByVal name As String, ByVal lat As Single, ByVal lon As Single, ByVal alt As Single, ByVal tzone As Single, ByVal lage As Short, ByVal Impdata As impdata, ByVal datapath As String, ByVal outpath As String, ByVal tisys As Short, ByVal Horshave As Boolean, ByVal inclin As Short, ByVal azim As Short, ByVal albedoF As Single, ByVal stypt As Short, ByVal format As Short, ByVal tlvar As Boolean, ByVal tlmo() As Single, ByVal horname As String, ByVal scenario As Short, ByVal period_TTX As Short, ByVal period_GHX As Short, ByVal tilt_modelX As Short, ByVal diffuse_modelX As Short, ByVal gen_varianteX As Short, ByVal temp_varianteX As Short, ByVal Ta_WiMoX As Short, ByVal Ta_SoMoX As Short, ByVal Gh_WiMoX As Short, ByVal Gh_SoMoX As Short, ByVal Ta_extrX As Short, ByVal gh_extrX As Short, ByVal Ta_yearX As Short, ByVal Gh_yearX As Short, ByVal randomseedX As Short, ByVal imphname As String, ByVal yearxX As Short, ByVal izrmX As Single) As f8784_2s
        Dim datai As New f8784_2s
        Dim i, j As Long
        Dim tigkt As Short

        Dim help As Single
        option_tmy3 = False

        Try

            datai.Initialize()
            For i = 0 To 1
                For j = 0 To 8783
                    datai.fd(i, j) = -999
                Next
            Next i

            datadir = datapath
            If outpath.Length > 3 Then
                outputdir = outpath
            Else
                outputdir = datadir
            End If
            If userdir = "" Then userdir = datapath
            If IO.File.Exists(userdir & "dat2010pw.mdb") = False Then
                ' The status for a missing database goes to row 1, column 0; everything else stays
                ' -999.
                datai.fd(1, 0) = 12
                Return datai
            End If

            '#################################################################
            '# SETTING PARAMETERS USED IN MND ##
            '#################################################################

            '## Parameters for meteorological normal data ##

            '# stypt:STypProv 
            '#        1 - ext. Reference year
            '# (11 - Repr.doubleest year - northern reg ) not used any more
            '# (12 - Repr.doubleest year - central reg -)not used any more
            '# (13 - Repr.doubleest year - middle reg  -)not used any more
            '# (14 - Repr.doubleest year - southern reg -)not used any more
            '# (15 - Reg.doubleest year - NW-reg-)not used any more
            '#        3 - regionalized normal data 
            '#        4 - site specific normal data 
            '#        8 - tmy3 Key Data
            '# format
            '#        1 - tdd
            '        2 - tdu  european 
            '        3 - epw (EnergyPlus) + Bifacial!!
            '#        4 - tmy3
            '#        5 - tmm
            '#        6 - standard report H
            '# tlvar
            '#        0 - TL does not change 
            '#        1 - TL changes
            '# tlmo[0...11]
            '#        0 - nested
            '#        x - month specific TL
            '# other
            '#        0 - none
            '        5 - gh/Dh spectral
            '        6 - 22Horizonter
            '#        7 - 37Horizonter
            '        8 - UV-Specktrum

            If stypt > 0 And stypt < 200 Then
                STyp = stypt
                If STyp = 2 Then STyp = 3
            End If
            If format > 0 And format < 200 Then
                Formattyp = format
            End If
            Call Monatsname_dll() 'Ende
            Call DayNrofMonth_dll() '-----------------------!!!
            SIndex = ID
            SName = name
            latitude = lat
            longitude = lon
            altitude = alt
            If altitude <= -999 Then altitude = Get_Altitude(latitude, longitude)

            If Not tzone < -12 Then
                IZzoneProv = tzone
            Else
                IZZone = calc_timezone(datadir, latitude, longitude)
                IZzoneProv = IZZone
            End If

            lokalProv = lage
            IZRMProv = izrmX  '-# very important variable when using continuous parameters #-
            SHHIF = Horshave
            timesys = tisys
            If azim >= -180 And azim <= 180 Then
                FlAziDeg = azim
            Else
                FlAziDeg = 0
            End If
            If inclin >= 0 And inclin <= 90 Then
                FlNeigDeg = inclin
            Else
                FlNeigDeg = 0
            End If
            Call check_orientation() 'ending 27.11.2013
            If gen_varianteX >= 0 And gen_varianteX <= 7 Then
                gen_variante = gen_varianteX
            Else
                gen_variante = 1
            End If
            If temp_varianteX >= 0 And temp_varianteX <= 5 Then
                tempvariante = temp_varianteX
            Else
                tempvariante = 0
            End If
            If albedoF >= 0 And albedoF <= 1.0 Then
                Fix_Albedo = albedoF
                If Fix_Albedo < 0.05 Then Fix_Albedo = 0.05
                If Fix_Albedo > 0.9 Then Fix_Albedo = 0.9
            Else
                Fix_Albedo = -999
            End If

            TL_varied = tlvar
            If tlmo(12) <= 0.5 Then
                help = TLxx_lr(datadir, 12, latitude, longitude)
            Else
                tli = tlmo
            End If

            Ta_WiMo = Ta_WiMoX
            Ta_SoMo = Ta_SoMoX
            Gh_WiMo = Gh_WiMoX
            Gh_SoMo = Gh_SoMoX
            Ta_extr = Ta_extrX
            gh_extr = gh_extrX
            Ta_year = Ta_yearX
            Gh_year = Gh_yearX
            RandomSeed = randomseedX
            Call check_importmon_variables(Impdata)

            If SIndex > 100 Then ' database
                If stypt <= 0 Then STyp = 3
                ' read_wmonr picks the station's period bounds by these flags, so they are set first.
                If period_GHX >= 0 And period_GHX <= 1 Then Period_AdaptionR = period_GHX Else Period_AdaptionR = 1
                If period_TTX >= 0 And period_TTX <= 1 Then Period_Adaption = period_TTX Else Period_Adaption = 1
                Call read_wmonr()
            Else
                If STyp = 0 Then STyp = 5 ' nested 
            End If

            SIndexProv = SIndex
            STypProv = STyp
            yearx = yearxX
            If yearx Mod 4 = 0 Then
                For i = 0 To 13
                    sy(i) = 1
                Next
            Else
                For i = 0 To 13
                    sy(i) = 0
                Next
            End If
            If scenario <= 0 Then
                scenX = 0
                If period_GHX >= 0 And period_GHX <= 1 Then
                    Period_AdaptionR = period_GHX
                Else : Period_AdaptionR = 1
                End If
                If period_TTX >= 0 And period_TTX <= 1 Then
                    Period_Adaption = period_TTX
                Else : Period_Adaption = 1
                End If

            Else
                scenX = scenario
                Period_AdaptionR = 0
                Period_Adaption = 0
                beginnPG = yearx
                endPG = yearx
                beginnPT = yearx
                endPT = yearx
            End If
            If scenario <= 0 And STyp > 3 And STyp <> 10 Then
                If Period_Adaption = 0 Then beginnPT = 1961 : endPT = 1990
                If Not Period_Adaption = 0 Then beginnPT = 2000 : endPT = 2009
                If Period_AdaptionR = 0 Then beginnPG = 1981 : endPG = 1990
                If Not Period_AdaptionR = 0 Then beginnPG = 1986 : endPG = 2005
            End If
            If diffuse_modelX >= 0 Then diffuse_model = diffuse_modelX
            If tilt_modelX >= 0 Then Tilt_model = tilt_modelX
            Call set_location_params_dll() ' formerly outside loop
            If imphname.Length > 0 Then
                Try
                    Import_hourly_values(imphname)
                Catch ex As Exception
                    datai = Fix(ex.Message)
                    Return datai
                End Try
            End If
            If horname.Length > 0 Then
                If horname = "auto" Then
                    Call calc_horizonline()
                Else
                    If horname = "-999" Then
                    Else
                        Call HoriChoose(horname)
                    End If
                End If
            End If
            datai.fd(1, 0) = 0
            Try
                ' Formattyp is forced to 5 whatever format was passed, and it stays 5 in the
                ' shared state after this call.
                Formattyp = 5
                Call calculate_x()
            Catch ex As Exception
                If IsNumeric(ex.Message) Then datai.fd(1, 0) = Fix(ex.Message) Else datai.fd(1, 0) = -999
            End Try

            '##################### COPY to storage ######################
            Dim calcstatus As Double = datai.fd(1, 0)
            ' Unlike the other hourly copies, this counter starts at 0 and advances after the
            ' write; the first hour still lands in column 0.
            Dim tigkt2 As Long = 0
            For tigkt = 0 To 11
                dpm = DaysPerMonth(tigkt)
                For dofm = 0 To dpm - 1
                    dofy = dofm + tnr(tigkt + 1, sy(tigkt + 1))
                    For hi = 0 To 23
                        datai.fd(0, tigkt2) = gn1(dofy, hi)
                        ' Row 1, column 0 is both the status cell and hour 0 of gn2, so the first
                        ' pass of this loop replaces the status.
                        datai.fd(1, tigkt2) = gn2(dofy, hi)
                        tigkt2 += 1
                    Next
                Next
            Next
            ' A nonzero status, such as 101 or -999, is written back over the first-hour value. On
            ' success the cell keeps the gn2 value for hour 0 instead of 0.
            If calcstatus <> 0 Then datai.fd(1, 0) = calcstatus
            Return datai

        Catch ex As Exception
            Return datai
        End Try

    End Function


    ''' <summary>
    ''' Status-only counterpart of get_meteo_ho: the same setup and calculate_x run, with results
    ''' left in the module state and a Short status returned. It returns 0 on success, 12 without
    ''' dat2010pw.mdb, a numeric exception message, or -999. Unlike most entry points, it accepts
    ''' tempvariante values up to 6.
    ''' </summary>
    Function get_meteo_h(ByVal ID As String, ByVal name As String, ByVal lat As Single, ByVal lon As Single, ByVal alt As Single, ByVal tzone As Single, ByVal lage As Short, ByVal impdata As impdata, ByVal datapath As String, ByVal outpath As String, ByVal tisys As Short, ByVal Horshave As Boolean, ByVal inclin As Short, ByVal azim As Short, ByVal albedoF As Single, ByVal stypt As Short, ByVal format As Short, ByVal tlvar As Boolean, ByVal tlmo() As Single, ByVal horname As String, ByVal scenario As Short, ByVal period_TTX As Short, ByVal period_GHX As Short, ByVal tilt_modelX As Short, ByVal diffuse_modelX As Short, ByVal gen_varianteX As Short, ByVal temp_varianteX As Short, ByVal Ta_WiMoX As Short, ByVal Ta_SoMoX As Short, ByVal Gh_WiMoX As Short, ByVal Gh_SoMoX As Short, ByVal Ta_extrX As Short, ByVal gh_extrX As Short, ByVal Ta_yearX As Short, ByVal Gh_yearX As Short, ByVal randomseedX As Short, ByVal imphname As String, ByVal yearxX As Short, ByVal izrmX As Single) As Short
        Dim i As Long
        Dim tigkt As Short

        Dim help(12) As Single
        option_tmy3 = False

        Try

            datadir = datapath
            If outpath.Length > 3 Then
                outputdir = outpath
            Else
                outputdir = datadir
            End If
            If userdir = "" Then userdir = datapath
            If IO.File.Exists(userdir & "dat2010pw.mdb") = False Then
                Return 12
            End If


            '#################################################################
            '# SETTING PARAMETERS USED IN MND ##
            '#################################################################

            '## Parameters for meteorological normal data ##

            '# stypt:STypProv 
            '#        1 - ext. Reference year
            '# (11 - Repr.doubleest year - northern reg ) not used any more
            '# (12 - Repr.doubleest year - central reg -)not used any more
            '# (13 - Repr.doubleest year - middle reg  -)not used any more
            '# (14 - Repr.doubleest year - southern reg -)not used any more
            '# (15 - Reg.doubleest year - NW-reg-)not used any more
            '#        3 - regionalized normal data 
            '#        4 - site specific normal data 
            '#        8 - tmy3 Key Data
            '# format
            '#        1 - tdd
            '        2 - tdu  european 
            '        3 - epw (EnergyPlus) + Bifacial!!
            '#        4 - tmy3
            '#        5 - tmm
            '#        6 - standard report H
            '# tlvar
            '#        0 - TL does not change 
            '#        1 - TL changes
            '# tlmo[0...11]
            '#        0 - nested
            '#        x - month specific TL
            '# other
            '#        0 - none
            '        5 - gh/Dh spectral
            '        6 - 22Horizonter
            '#        7 - 37Horizonter
            '        8 - UV-Specktrum

            If stypt > 0 And stypt < 200 Then
                STyp = stypt
                If STyp = 2 Then STyp = 3
            End If
            If format > 0 And format < 200 Then
                Formattyp = format
            End If
            Call Monatsname_dll() 'Ende
            Call DayNrofMonth_dll() '-----------------------!!!
            SIndex = ID
            SName = name
            latitude = lat
            longitude = lon
            altitude = alt
            If altitude <= -999 Then altitude = Get_Altitude(latitude, longitude)

            If Not tzone < -12 Then
                IZzoneProv = tzone
            Else
                IZZone = calc_timezone(datadir, latitude, longitude)
                IZzoneProv = IZZone
            End If

            lokalProv = lage
            IZRMProv = izrmX  '-# very important variable when using continuous parameters #-
            SHHIF = Horshave
            timesys = tisys
            If azim >= -180 And azim <= 180 Then
                FlAziDeg = azim
            Else
                FlAziDeg = 0
            End If
            If inclin >= 0 And inclin <= 90 Then
                FlNeigDeg = inclin
            Else
                FlNeigDeg = 0
            End If
            Call check_orientation() 'ending 27.11.2013
            If gen_varianteX >= 0 And gen_varianteX <= 7 Then
                gen_variante = gen_varianteX
            Else
                gen_variante = 1
            End If
            ' Here tempvariante 6 is accepted; get_meteo_ho is the only array-returning version
            ' that also accepts it.
            If temp_varianteX >= 0 And temp_varianteX <= 6 Then
                tempvariante = temp_varianteX
            Else
                tempvariante = 0
            End If
            If albedoF >= 0 And albedoF <= 1.0 Then
                Fix_Albedo = albedoF
                If Fix_Albedo < 0.05 Then Fix_Albedo = 0.05
                If Fix_Albedo > 0.9 Then Fix_Albedo = 0.9
            Else
                Fix_Albedo = -999
            End If

            TL_varied = tlvar
            If tlmo(12) <= 0.5 Then
                help(12) = TLxx_lr(datadir, 12, latitude, longitude)
            Else
                tli = tlmo
            End If

            Ta_WiMo = Ta_WiMoX
            Ta_SoMo = Ta_SoMoX
            Gh_WiMo = Gh_WiMoX
            Gh_SoMo = Gh_SoMoX
            Ta_extr = Ta_extrX
            gh_extr = gh_extrX
            Ta_year = Ta_yearX
            Gh_year = Gh_yearX
            RandomSeed = randomseedX
            Call check_importmon_variables(impdata)

            If SIndex > 100 Then ' database
                If stypt <= 0 Then STyp = 3
                ' read_wmonr picks the station's period bounds by these flags, so they are set first.
                If period_GHX >= 0 And period_GHX <= 1 Then Period_AdaptionR = period_GHX Else Period_AdaptionR = 1
                If period_TTX >= 0 And period_TTX <= 1 Then Period_Adaption = period_TTX Else Period_Adaption = 1
                Call read_wmonr()
            Else
                If STyp = 0 Then STyp = 5 ' nested 
            End If

            SIndexProv = SIndex
            STypProv = STyp
            yearx = yearxX
            If yearx Mod 4 = 0 Then
                For i = 0 To 13
                    sy(i) = 1
                Next
            Else
                For i = 0 To 13
                    sy(i) = 0
                Next
            End If
            If scenario <= 0 Then
                scenX = 0
                If period_GHX >= 0 And period_GHX <= 1 Then
                    Period_AdaptionR = period_GHX
                Else : Period_AdaptionR = 1
                End If
                If period_TTX >= 0 And period_TTX <= 1 Then
                    Period_Adaption = period_TTX
                Else : Period_Adaption = 1
                End If

            Else
                scenX = scenario
                Period_AdaptionR = 0
                Period_Adaption = 0
                beginnPG = yearx
                endPG = yearx
                beginnPT = yearx
                endPT = yearx
            End If
            If scenario <= 0 And STyp > 3 And STyp <> 10 Then
                If Period_Adaption = 0 Then beginnPT = 1961 : endPT = 1990
                If Not Period_Adaption = 0 Then beginnPT = 2000 : endPT = 2009
                If Period_AdaptionR = 0 Then beginnPG = 1981 : endPG = 1990
                If Not Period_AdaptionR = 0 Then beginnPG = 1986 : endPG = 2005
            End If
            If diffuse_modelX >= 0 Then diffuse_model = diffuse_modelX
            If tilt_modelX >= 0 Then Tilt_model = tilt_modelX
            Call set_location_params_dll() ' formerly outside loop
            If imphname.Length > 0 Then
                Try
                    Import_hourly_values(imphname)
                Catch ex As Exception
                    ' A non-numeric import failure makes this conversion throw, and the outer
                    ' handler then returns -999.
                    Dim helpinfo As Short = Fix(ex.Message)
                    Return helpinfo
                End Try
            End If
            If horname.Length > 0 Then
                If horname = "auto" Then
                    Call calc_horizonline()
                Else
                    If horname = "-999" Then
                    Else
                        Call HoriChoose(horname)
                    End If
                End If
            End If
            ' tigkt is the returned status: 0 unless calculate_x throws, and a non-numeric message
            ' throws again and ends in the outer handler.
            tigkt = 0
            Try
                Call calculate_x()

            Catch ex As Exception
                tigkt = Fix(ex.Message)
            End Try
            Return tigkt

        Catch ex As Exception
            ' Numeric messages such as "101" from read_wmonr are returned as numbers, and any
            ' other message gives -999.
            If IsNumeric(ex.Message) Then tigkt = Fix(ex.Message) Else tigkt = -999
            Return tigkt
        End Try

    End Function

    ''' <summary>
    ''' Same setup as get_meteo_gk4_ho, with a broader hourly copy into 37 rows by 8784 columns. Row
    ''' 32 is reserved for the status, the period years and the summaries. When astol is True and an
    ''' hourly import with STyp 6 and positive yearly ghi and BmMonth is present, three calculation
    ''' passes are run. Their results are kept and adjusted by adapt_stol_d before the copy.
    ''' </summary>
    Function get_meteo_ho(ByVal ID As String, ByVal name As String, ByVal lat As Single, ByVal lon As Single, ByVal alt As Single, ByVal tzone As Single, ByVal lage As Short, ByVal Impdata As impdata, ByVal datapath As String, ByVal outpath As String, ByVal tisys As Short, ByVal Horshave As Boolean, ByVal inclin As Short, ByVal azim As Short, ByVal albedoF As Single, ByVal stypt As Short, ByVal format As Short, ByVal tlvar As Boolean, ByVal tlmo() As Single, ByVal horname As String, ByVal scenario As Short, ByVal period_TTX As Short, ByVal period_GHX As Short, ByVal tilt_modelX As Short, ByVal diffuse_modelX As Short, ByVal gen_varianteX As Short, ByVal temp_varianteX As Short, ByVal Ta_WiMoX As Short, ByVal Ta_SoMoX As Short, ByVal Gh_WiMoX As Short, ByVal Gh_SoMoX As Short, ByVal Ta_extrX As Short, ByVal gh_extrX As Short, ByVal Ta_yearX As Short, ByVal Gh_yearX As Short, ByVal randomseedX As Short, ByVal imphname As String, ByVal yearxX As Short, ByVal izrmX As Single, ByVal astol As Boolean) As f8784_37s
        Dim datai As New f8784_37s
        Dim i, j As Long
        Dim tigkt As Short

        Dim help(12) As Single
        option_tmy3 = False

        Try

            datai.Initialize()
            ' Rows 0 to 36 start at -999 for all 8784 hours.
            For i = 0 To 36
                For j = 0 To 8783
                    datai.fd(i, j) = -999
                Next
            Next i

            datadir = datapath
            If outpath.Length > 3 Then
                outputdir = outpath
            Else
                outputdir = datadir
            End If
            If userdir = "" Then userdir = datapath
            If IO.File.Exists(datadir & "dat2010pw.mdb") = False Then
                ' The status for a missing database goes to row 32, column 0.
                datai.fd(32, 0) = 12
                Return datai
            End If


            '#################################################################
            '# SETTING PARAMETERS USED IN MND ##
            '#################################################################

            '## Parameters for meteorological normal data ##

            '# stypt:STypProv 
            '#        1 - ext. Reference year
            '# (11 - Repr.doubleest year - northern reg ) not used any more
            '# (12 - Repr.doubleest year - central reg -)not used any more
            '# (13 - Repr.doubleest year - middle reg  -)not used any more
            '# (14 - Repr.doubleest year - southern reg -)not used any more
            '# (15 - Reg.doubleest year - NW-reg-)not used any more
            '#        3 - regionalized normal data 
            '#        4 - site specific normal data 
            '#        8 - tmy3 Key Data
            '# format
            '#        1 - tdd
            '        2 - tdu  european 
            '        3 - epw (EnergyPlus) + Bifacial!!
            '#        4 - tmy3
            '#        5 - tmm
            '#        6 - standard report H
            '# tlvar
            '#        0 - TL does not change 
            '#        1 - TL changes
            '# tlmo[0...11]
            '#        0 - nested
            '#        x - month specific TL
            '# other
            '#        0 - none
            '        5 - gh/Dh spectral
            '        6 - 22Horizonter
            '#        7 - 37Horizonter
            '        8 - UV-Specktrum

            If stypt > 0 And stypt < 200 Then
                STyp = stypt
                If STyp = 2 Then STyp = 3
            End If
            If format > 0 And format < 200 Then
                Formattyp = format
            End If
            Call Monatsname_dll() 'Ende
            Call DayNrofMonth_dll() '-----------------------!!!
            SIndex = ID
            SName = name
            latitude = lat
            longitude = lon
            altitude = alt
            If altitude <= -999 Then altitude = Get_Altitude(latitude, longitude)

            If Not tzone < -12 Then
                IZzoneProv = tzone
            Else
                IZZone = calc_timezone(datadir, latitude, longitude)
                IZzoneProv = IZZone
            End If

            lokalProv = lage
            IZRMProv = izrmX  '-# very important variable when using continuous parameters #-
            SHHIF = Horshave
            timesys = tisys
            If azim >= -180 And azim <= 180 Then
                FlAziDeg = azim
            Else
                FlAziDeg = 0
            End If
            If inclin >= 0 And inclin <= 90 Then
                FlNeigDeg = inclin
            Else
                FlNeigDeg = 0
            End If
            Call check_orientation() 'ending 27.11.2013
            If gen_varianteX >= 0 And gen_varianteX <= 7 Then
                gen_variante = gen_varianteX
            Else
                gen_variante = 1
            End If
            If temp_varianteX >= 0 And temp_varianteX <= 6 Then
                tempvariante = temp_varianteX
            Else
                tempvariante = 0
            End If
            If albedoF >= 0 And albedoF <= 1.0 Then
                Fix_Albedo = albedoF
                If Fix_Albedo < 0.05 Then Fix_Albedo = 0.05
                If Fix_Albedo > 0.9 Then Fix_Albedo = 0.9
            Else
                Fix_Albedo = -999
            End If

            TL_varied = tlvar
            If tlmo(12) <= 0.5 Then
                help(12) = TLxx_lr(datadir, 12, latitude, longitude)
            Else
                tli = tlmo
            End If

            Ta_WiMo = Ta_WiMoX
            Ta_SoMo = Ta_SoMoX
            Gh_WiMo = Gh_WiMoX
            Gh_SoMo = Gh_SoMoX
            Ta_extr = Ta_extrX
            gh_extr = gh_extrX
            Ta_year = Ta_yearX
            Gh_year = Gh_yearX
            RandomSeed = randomseedX

            Call check_importmon_variables(Impdata)

            If SIndex > 100 Then ' database
                If stypt <= 0 Then STyp = 3
                ' read_wmonr picks the station's period bounds by these flags, so they are set first.
                If period_GHX >= 0 And period_GHX <= 1 Then Period_AdaptionR = period_GHX Else Period_AdaptionR = 1
                If period_TTX >= 0 And period_TTX <= 1 Then Period_Adaption = period_TTX Else Period_Adaption = 1
                Call read_wmonr()
            Else
                If STyp = 0 Then STyp = 5 ' nested 
            End If

            SIndexProv = SIndex
            STypProv = STyp
            yearx = yearxX
            If yearx Mod 4 = 0 Then
                For i = 0 To 13
                    sy(i) = 1
                Next
            Else
                For i = 0 To 13
                    sy(i) = 0
                Next
            End If
            If scenario <= 0 Then
                scenX = 0
                If period_GHX >= 0 And period_GHX <= 1 Then
                    Period_AdaptionR = period_GHX
                Else : Period_AdaptionR = 1
                End If
                If period_TTX >= 0 And period_TTX <= 1 Then
                    Period_Adaption = period_TTX
                Else : Period_Adaption = 1
                End If

            Else
                scenX = scenario
                Period_AdaptionR = 0
                Period_Adaption = 0
                beginnPG = yearx
                endPG = yearx
                beginnPT = yearx
                endPT = yearx
            End If
            If scenario <= 0 And STyp > 3 And STyp <> 10 Then
                If Period_Adaption = 0 Then beginnPT = 1961 : endPT = 1990
                If Not Period_Adaption = 0 Then beginnPT = 2000 : endPT = 2009
                If Period_AdaptionR = 0 Then beginnPG = 1981 : endPG = 1990
                If Not Period_AdaptionR = 0 Then beginnPG = 1986 : endPG = 2005
            End If
            If diffuse_modelX >= 0 Then diffuse_model = diffuse_modelX
            If tilt_modelX >= 0 Then Tilt_model = tilt_modelX
            Call set_location_params_dll() ' formerly outside loop
            If imphname.Length > 0 Then
                Try
                    Import_hourly_values(imphname)
                Catch ex As Exception
                    datai = Fix(ex.Message)
                    Return datai
                End Try
            End If
            If horname.Length > 0 Then
                If horname = "auto" Then
                    Call calc_horizonline()
                Else
                    If horname = "-999" Then
                    Else
                        ' As in get_meteo_gk4_ho, the horizon file name is taken relative to
                        ' outputdir.
                        Dim Horix As String = outputdir & horname
                        Call HoriChoose(Horix)
                    End If
                End If
            End If
            ' The combined path needs all five conditions. And evaluates every operand, so ghi(12)
            ' and BmMonth(12) are read even when imphname is empty. Any other case runs a single
            ' calculate_x.
            If imphname.Length > 0 And STyp = 6 And ghi(12) > 0 And BmMonth(12) > 0 And astol = True Then
                datai.fd(32, 0) = 0
                Try
                    ' Three passes run with STyp 7, 5 and 6, and each starts with SIF set to 0.
                    ' Each pass keeps its hourly Gh and Bm before the next pass recalculates them.
                    STyp = 7
                    SIF = 0
                    Call calculate_x()
                    ' The flat arrays are indexed by dofy * 24 + hi, so day 10, hour 5 is 245.
                    ' Only days 0 to 364 are kept, which gives 8760 entries.
                    For dofy = 0 To 364
                        For hi = 0 To 23
                            gh2(dofy * 24 + hi) = Gh(dofy, hi)
                            bm2(dofy * 24 + hi) = Bm(dofy, hi)
                        Next
                    Next
                    STyp = 5
                    SIF = 0
                    Call calculate_x()
                    For dofy = 0 To 364
                        For hi = 0 To 23
                            gh3(dofy * 24 + hi) = Gh(dofy, hi)
                            bm3(dofy * 24 + hi) = Bm(dofy, hi)
                        Next
                    Next
                    ' The hourly import is loaded again just before the STyp 6 pass. Because that
                    ' pass is last, STyp is 6 afterwards and the period cells below take the else
                    ' branch.
                    Import_hourly_values(imphname)
                    STyp = 6
                    SIF = 0
                    Call calculate_x()
                    For dofy = 0 To 364
                        For hi = 0 To 23
                            gh1(dofy * 24 + hi) = Gh(dofy, hi)
                            bm1(dofy * 24 + hi) = Bm(dofy, hi)
                        Next
                    Next
                Catch ex As Exception
                    ' A failure in any pass skips the passes after it, but adapt_stol_d below is
                    ' still called.
                    If IsNumeric(ex.Message) Then datai.fd(32, 0) = Fix(ex.Message) Else datai.fd(32, 0) = -999
                End Try
                ' adapt_stol_d runs outside the inner Try, so an exception from it goes to the
                ' outer handler, which returns the array with only its fill and status cell
                ' written.
                Call adapt_stol_d()
            Else
                ' Without the combined path this is the same single calculation as in the other
                ' hourly entry points.
                datai.fd(32, 0) = 0
                Try
                    Call calculate_x()
                Catch ex As Exception
                    If IsNumeric(ex.Message) Then datai.fd(32, 0) = Fix(ex.Message) Else datai.fd(32, 0) = -999
                End Try
            End If

            '##################### COPY to storage ######################
            Dim help2(12) As Single
            Dim tigkt2 As Long = -1
            help2(12) = 0
            For tigkt = 0 To 11
                help2(tigkt) = 0
                dpm = DaysPerMonth(tigkt)
                help2(tigkt) = 0
                For dofm = 0 To dpm - 1
                    dofy = dofm + tnr(tigkt + 1, sy(tigkt + 1))
                    Call SetDay(dofy)
                    For hi = 0 To 23
                        Call SetHour(hi, True)
                        tigkt2 += 1
                        ' With the sun up, row 0 is I0 times sinhs times sunpart and row 1 is I0;
                        ' I0 1360, sinhs 0.5 and sunpart 1 give 680. Both are 0 when sinhs is 0 or
                        ' below.
                        If sinhs > 0 Then
                            datai.fd(0, tigkt2) = I0(dofy) * sinhs * sunpart
                            datai.fd(1, tigkt2) = I0(dofy)
                        Else
                            datai.fd(0, tigkt2) = 0
                            datai.fd(1, tigkt2) = 0
                        End If
                        datai.fd(2, tigkt2) = Gh(dofy, hi) ' I03 = esol
                        datai.fd(3, tigkt2) = Bm(dofy, hi)
                        datai.fd(4, tigkt2) = dh(dofy, hi)
                        datai.fd(5, tigkt2) = ghlum(dofy, hi)

                        ' Row 6 is the difference of ghlum and dhlum divided by sinhs, so 40000
                        ' and 10000 at sinhs 0.5 give 60000. It is 0 when the sun is down, which
                        ' also avoids dividing by zero.
                        If sinhs > 0 Then datai.fd(6, tigkt2) = (ghlum(dofy, hi) - dhlum(dofy, hi)) / sinhs Else datai.fd(6, tigkt2) = 0
                        help2(tigkt) = help2(tigkt) + datai.fd(7, tigkt2)
                        datai.fd(7, tigkt2) = dhlum(dofy, hi)
                        datai.fd(8, tigkt2) = bew(dofy, hi)
                        datai.fd(9, tigkt2) = nnop(dofy, hi)
                        datai.fd(10, tigkt2) = ta(dofy, hi)
                        datai.fd(11, tigkt2) = td(dofy, hi)
                        datai.fd(12, tigkt2) = rh(dofy, hi)
                        datai.fd(13, tigkt2) = prs(dofy, hi)
                        datai.fd(14, tigkt2) = dd(dofy, hi)
                        datai.fd(15, tigkt2) = ff(dofy, hi)
                        datai.fd(16, tigkt2) = Gkh(dofy, hi)
                        datai.fd(17, tigkt2) = Dkh(dofy, hi)
                        datai.fd(18, tigkt2) = ppt(dofy, hi)
                        datai.fd(19, tigkt2) = mx(dofy, hi)
                        datai.fd(20, tigkt2) = tatf(dofy, hi)
                        datai.fd(21, tigkt2) = rbil(dofy, hi)
                        datai.fd(22, tigkt2) = iru(dofy, hi)
                        datai.fd(23, tigkt2) = ird(dofy, hi)
                        datai.fd(24, tigkt2) = irv(dofy, hi)
                        datai.fd(25, tigkt2) = sd(dofy, hi)
                        datai.fd(26, tigkt2) = BMh(dofy, hi)
                        datai.fd(27, tigkt2) = tsurf(dofy, hi)
                        datai.fd(28, tigkt2) = ghmp(dofy, hi)
                        datai.fd(29, tigkt2) = ghpar(dofy, hi)
                        datai.fd(30, tigkt2) = drr(dofy, hi)
                        ' snt is indexed by the running hour, and row 32 is skipped because it
                        ' carries the status and summaries.
                        datai.fd(31, tigkt2) = snt(tigkt2)
                        ' tl_daily is per day, so it repeats across the day's 24 columns.
                        datai.fd(33, tigkt2) = tl_daily(dofy)
                        datai.fd(34, tigkt2) = Gcs(dofy, hi)
                        datai.fd(35, tigkt2) = gdif(dofy, hi)
                        datai.fd(36, tigkt2) = albedo(dofy, hi)
                    Next
                Next
                help2(tigkt) = help2(tigkt) / (dpm * 24)
                help2(12) = help2(tigkt) + help2(12)
            Next

            help2(12) = help2(12) / 12

            ' Period years go to row 32, columns 1 to 4. After the combined path STyp is 6, so the
            ' stored years are reported.
            If STyp = 3 Or STyp = 10 Then
                datai.fd(32, 1) = beginnPT
                datai.fd(32, 2) = endPT
                datai.fd(32, 3) = beginnPG
                datai.fd(32, 4) = endPG
            ElseIf STyp = 5 Then
                If Period_Adaption = 0 Then datai.fd(32, 1) = 1961 : datai.fd(32, 2) = 1990
                If Not Period_Adaption = 0 Then datai.fd(32, 1) = 2000 : datai.fd(32, 2) = 2009
                If Period_AdaptionR = 0 Then datai.fd(32, 3) = 1981 : datai.fd(32, 4) = 1990
                If Not Period_AdaptionR = 0 Then datai.fd(32, 3) = 1986 : datai.fd(32, 4) = 2005
            Else : datai.fd(32, 1) = beginnPT : datai.fd(32, 2) = endPT : datai.fd(32, 3) = beginnPG : datai.fd(32, 4) = endPG
            End If

            ' Row 32 summaries use the same columns as row 29 in get_meteo_gk4_ho: 10 to 35, 114
            ' to 139, 200 to 211, 300 to 305 and 400 to 407.
            For tigkt = 0 To 12
                datai.fd(32, 10 + tigkt) = ddi(tigkt)
                datai.fd(32, 23 + tigkt) = rdi(tigkt)
            Next
            For tigkt = 0 To 12
                datai.fd(32, 114 + tigkt) = ghhmonth(tigkt)
                datai.fd(32, 127 + tigkt) = dhhmonth(tigkt)
            Next
            For tigkt = 0 To 5
                datai.fd(32, 200 + tigkt) = Val(NearestStationGh(tigkt))
                datai.fd(32, 206 + tigkt) = Val(NearestStationTa(tigkt))
            Next
            datai.fd(32, 300) = NStatGhFlag
            datai.fd(32, 301) = NStatTaFlag
            datai.fd(32, 302) = snowdaysMorning
            datai.fd(32, 303) = snmax
            datai.fd(32, 304) = IZRM
            datai.fd(32, 305) = IZZone
            ' Only format 14 adds the plane tilt and azimuth at columns 310 and 311. These are the
            ' values in effect after the calculation; otherwise both cells stay -999.
            If Formattyp = 14 Then
                datai.fd(32, 310) = FlNeigDeg
                datai.fd(32, 311) = FlAziDeg
            End If
            datai.fd(32, 400) = gh_trend
            datai.fd(32, 401) = gh_variability
            datai.fd(32, 402) = gh_quality
            datai.fd(32, 403) = gh_endperiod
            datai.fd(32, 404) = gh_duration
            datai.fd(32, 405) = gh_dist_nearest_stats
            datai.fd(32, 406) = tt_dist_nearest_stats
            datai.fd(32, 407) = SHF
            '#################################################################

            Return datai

        Catch ex As Exception
            Return datai
        End Try

    End Function

    ''' <summary>
    ''' Light entry point that runs calculate_xs and copies only Gh, dh and ta into rows 0 to 2 of a
    ''' 4-row hourly array. Row 3, column 0 is the status. The monthly import check and the station
    ''' lookup are left out.
    ''' </summary>
    Public Function get_meteo_short(ByVal ID As String, ByVal name As String, ByVal lat As Single, ByVal lon As Single, ByVal alt As Single, ByVal tzone As Single, ByVal lage As Short, ByVal Impdata As impdata, ByVal datapath As String, ByVal outpath As String, ByVal tisys As Short, ByVal Horshave As Boolean, ByVal inclin As Short, ByVal azim As Short, ByVal albedoF As Single, ByVal stypt As Short, ByVal format As Short, ByVal tlvar As Boolean, ByVal tlmo() As Single, ByVal horname As String, ByVal scenario As Short, ByVal period_TTX As Short, ByVal period_GHX As Short, ByVal tilt_modelX As Short, ByVal diffuse_modelX As Short, ByVal gen_varianteX As Short, ByVal temp_varianteX As Short, ByVal Ta_WiMoX As Short, ByVal Ta_SoMoX As Short, ByVal Gh_WiMoX As Short, ByVal Gh_SoMoX As Short, ByVal Ta_extrX As Short, ByVal gh_extrX As Short, ByVal Ta_yearX As Short, ByVal Gh_yearX As Short, ByVal randomseedX As Short, ByVal imphname As String, ByVal yearxX As Short, ByVal izrmX As Single) As f8764_4s
        Dim datai As New f8764_4s
        Dim i, j As Long
        Dim tigkt As Short

        option_tmy3 = False

        Try

            datai.Initialize()
            For i = 0 To 3
                For j = 0 To 8783
                    datai.fd(i, j) = -999
                Next
            Next i

            datadir = datapath
            If outpath.Length > 3 Then
                outputdir = outpath
            Else
                outputdir = datadir
            End If
            If userdir = "" Then userdir = datapath
            If IO.File.Exists(userdir & "dat2010pw.mdb") = False Then
                ' The status for a missing database goes to row 3, column 0.
                datai.fd(3, 0) = 12
                Return datai
            End If


            '#################################################################
            '# SETTING PARAMETERS USED IN MND ##
            '#################################################################

            '## Parameters for meteorological normal data ##

            '# stypt:STypProv 
            '#        1 - ext. Reference year
            '# (11 - Repr.doubleest year - northern reg ) not used any more
            '# (12 - Repr.doubleest year - central reg -)not used any more
            '# (13 - Repr.doubleest year - middle reg  -)not used any more
            '# (14 - Repr.doubleest year - southern reg -)not used any more
            '# (15 - Reg.doubleest year - NW-reg-)not used any more
            '#        3 - regionalized normal data 
            '#        4 - site specific normal data 
            '#        8 - tmy3 Key Data
            '# format
            '#        1 - tdd
            '        2 - tdu  european 
            '        3 - epw (EnergyPlus) + Bifacial!!
            '#        4 - tmy3
            '#        5 - tmm
            '#        6 - standard report H
            '# tlvar
            '#        0 - TL does not change 
            '#        1 - TL changes
            '# tlmo[0...11]
            '#        0 - nested
            '#        x - month specific TL
            '# other
            '#        0 - none
            '        5 - gh/Dh spectral
            '        6 - 22Horizonter
            '#        7 - 37Horizonter
            '        8 - UV-Specktrum

            If stypt > 0 And stypt < 200 Then
                STyp = stypt
                If STyp = 2 Then STyp = 3
            End If
            If format > 0 And format < 200 Then
                Formattyp = format
            End If
            Call Monatsname_dll() 'Ende
            Call DayNrofMonth_dll() '-----------------------!!!
            SIndex = ID
            SName = name
            latitude = lat
            longitude = lon
            altitude = alt
            If altitude <= -999 Then altitude = Get_Altitude(latitude, longitude)

            If Not tzone < -12 Then
                IZzoneProv = tzone
            Else
                IZZone = calc_timezone(datadir, latitude, longitude)
                IZzoneProv = IZZone
            End If

            lokalProv = lage
            IZRMProv = izrmX  '-# very important variable when using continuous parameters #-
            SHHIF = Horshave
            timesys = tisys
            If azim >= -180 And azim <= 180 Then
                FlAziDeg = azim
            Else
                FlAziDeg = 0
            End If
            If inclin >= 0 And inclin <= 90 Then
                FlNeigDeg = inclin
            Else
                FlNeigDeg = 0
            End If
            Call check_orientation() 'ending 27.11.2013
            If gen_varianteX >= 0 And gen_varianteX <= 7 Then
                gen_variante = gen_varianteX
            Else
                gen_variante = 1
            End If
            If temp_varianteX >= 0 And temp_varianteX <= 5 Then
                tempvariante = temp_varianteX
            Else
                tempvariante = 0
            End If
            If albedoF >= 0 And albedoF <= 1.0 Then
                Fix_Albedo = albedoF
                If Fix_Albedo < 0.05 Then Fix_Albedo = 0.05
                If Fix_Albedo > 0.9 Then Fix_Albedo = 0.9
            Else
                Fix_Albedo = -999
            End If

            TL_varied = tlvar
            If tlmo(12) <= 0.5 Then
                Dim help As Single
                help = TLxx_lr(datadir, 12, latitude, longitude)
            Else
                tli = tlmo
            End If

            Ta_WiMo = Ta_WiMoX
            Ta_SoMo = Ta_SoMoX
            Gh_WiMo = Gh_WiMoX
            Gh_SoMo = Gh_SoMoX
            Ta_extr = Ta_extrX
            gh_extr = gh_extrX
            Ta_year = Ta_yearX
            Gh_year = Gh_yearX
            RandomSeed = randomseedX

            ' Because no import check or station lookup runs here and STyp 0 is not turned into 5,
            ' STypProv takes whatever STyp the caller or an earlier call left. Monthly import
            ' values from an earlier call also stay in effect.
            SIndexProv = SIndex
            STypProv = STyp
            yearx = yearxX
            If yearx Mod 4 = 0 Then
                For i = 0 To 13
                    sy(i) = 1
                Next
            Else
                For i = 0 To 13
                    sy(i) = 0
                Next
            End If
            If scenario <= 0 Then
                scenX = 0
                If period_GHX >= 0 And period_GHX <= 1 Then
                    Period_AdaptionR = period_GHX
                Else : Period_AdaptionR = 1
                End If
                If period_TTX >= 0 And period_TTX <= 1 Then
                    Period_Adaption = period_TTX
                Else : Period_Adaption = 1
                End If

            Else
                scenX = scenario
                Period_AdaptionR = 0
                Period_Adaption = 0
                beginnPG = yearx
                endPG = yearx
                beginnPT = yearx
                endPT = yearx
            End If
            If scenario <= 0 And STyp > 3 And STyp <> 10 Then
                If Period_Adaption = 0 Then beginnPT = 1961 : endPT = 1990
                If Not Period_Adaption = 0 Then beginnPT = 2000 : endPT = 2009
                If Period_AdaptionR = 0 Then beginnPG = 1981 : endPG = 1990
                If Not Period_AdaptionR = 0 Then beginnPG = 1986 : endPG = 2005
            End If
            If diffuse_modelX >= 0 Then diffuse_model = diffuse_modelX
            If tilt_modelX >= 0 Then Tilt_model = tilt_modelX
            Call set_location_params_dll() ' formerly outside loop
            If imphname.Length > 0 Then
                Try
                    Import_hourly_values(imphname)
                Catch ex As Exception
                    datai = Fix(ex.Message)
                    Return datai
                End Try
            End If
            If horname.Length > 0 Then
                If horname = "auto" Then
                    Call calc_horizonline()
                Else
                    If horname = "-999" Then
                    Else
                        Call HoriChoose(horname)
                    End If
                End If
            End If
            '#################################################################

            datai.fd(3, 0) = 0
            Try
                ' calculate_xs replaces the calculate_x used by the other entry points; its
                ' failure only sets the status cell, and the copy still runs.
                Call calculate_xs()
            Catch ex As Exception
                If IsNumeric(ex.Message) Then datai.fd(3, 0) = Fix(ex.Message) Else datai.fd(3, 0) = -999
            End Try

            '##################### COPY to storage ######################

            Dim tigkt2 As Long
            tigkt2 = -1
            For tigkt = 0 To 11
                dpm = DaysPerMonth(tigkt)
                For dofm = 0 To dpm - 1
                    dofy = dofm + tnr(tigkt + 1, sy(tigkt + 1))
                    ' SetDay runs for each day, but only three day-hour arrays are copied, with
                    ' the same running hour column as the other hourly copies. Row 3 keeps -999
                    ' apart from its status cell.
                    Call SetDay(dofy)
                    For hi = 0 To 23
                        tigkt2 += 1
                        datai.fd(0, tigkt2) = Gh(dofy, hi)
                        datai.fd(1, tigkt2) = dh(dofy, hi)
                        datai.fd(2, tigkt2) = ta(dofy, hi)
                    Next
                Next
            Next

            '#################################################################

            Return datai

        Catch ex As Exception
            Return datai
        End Try

    End Function

    ''' <summary>
    ''' Loads the station record for SIndex from stn2010.mdb and overwrites the site globals with
    ''' it: name, coordinates, altitude, zone, period years and the Param flags. It is called from
    ''' the entry points when the ID is above 100. The table it reads depends on STyp: 3 and 10 use
    ''' mn70_stations, 1 uses DRY_Stations and 8 uses mn70_tmy3. Any database failure surfaces as an
    ''' exception with the message "101".
    ''' </summary>
    Friend Sub read_wmonr()
        Dim dbconn As String
        Dim dbfile As String
        Dim Command As System.Data.OleDb.OleDbCommand
        Dim dbCon As System.Data.OleDb.OleDbConnection
        Dim SQL As String
        ' Falls back to datadir when userdir is still empty, which matches the default the entry
        ' points apply.
        If userdir = "" Then userdir = datadir
        dbfile = userdir & "stn2010.mdb"
        ' Uses the Jet 4.0 OLE DB provider, which is available only to 32-bit processes.
        dbconn = "Provider=Microsoft.Jet.OleDb.4.0;Data Source=" & dbfile
        dbCon = New OleDb.OleDbConnection(dbconn)
        SQL = ""

        Try
            ' Only STyp 3, 10, 1 and 8 have a lookup. Any other STyp, including the 7 that
            ' check_importmon_variables can set, leaves the site values untouched.
            If STyp = 3 Or STyp = 10 Then
                ' With OLE DB the ? placeholder is positional, so the @wmonr name is ignored and
                ' only the order of the AddWithValue calls matters.
                SQL = "SELECT * FROM mn70_stations WHERE [wmonr] = ? and ([STypdb] = 3 or [STypdb] = 10)"
                dbCon.Open()
                Command = New OleDb.OleDbCommand(SQL, dbCon)
                Command.Parameters.AddWithValue("@wmonr", SIndex)
                Dim dbRead As OleDb.OleDbDataReader = Command.ExecuteReader
                ' Each row read overwrites the same globals, so when several rows match the last
                ' one wins. When none match, the caller's site and period years stay as they were.
                While dbRead.Read()
                    SName = dbRead.Item("snamedb")
                    latitude = CSng(dbRead.Item("lat"))
                    longitude = CSng(dbRead.Item("lon"))
                    altitude = CSng(dbRead.Item("alt"))
                    lokalProv = CShort(dbRead.Item("lokaldb"))
                    ' The stored zone is negated for this table, so a stored -1 gives IZzoneProv
                    ' 1. The DRY and tmy3 tables are used without negation.
                    IZzoneProv = CSng(-dbRead.Item("izzonedb"))
                    ' Period_Adaption and Period_AdaptionR are read here. The get_meteo_* callers
                    ' set both flags from their arguments before they call read_wmonr.
                    If Period_Adaption = 0 Then
                        beginnPT = CShort(dbRead.Item("tyearbeg"))
                        endPT = CShort(dbRead.Item("tyearend"))
                    Else
                        beginnPT = 2000
                        endPT = 2009
                    End If
                    If Period_AdaptionR = 0 Then
                        beginnPG = CShort(dbRead.Item("g1yearbeg"))
                        endPG = CShort(dbRead.Item("g1yearend"))
                    Else
                        beginnPG = CShort(dbRead.Item("g2yearbeg"))
                        endPG = CShort(dbRead.Item("g2yearend"))
                    End If
                    ' STyp takes the station's own STypdb, which is 3 or 10 by the query, so a
                    ' request for code 3 may continue as 10.
                    STyp = CShort(dbRead.Item("STypdb"))
                    ' Param(0) to Param(12) take the station's yn_ flags, one per stored series,
                    ' in this fixed order.
                    Param(0) = CShort(dbRead.Item("yn_ta1"))
                    Param(1) = CShort(dbRead.Item("yn_gh1"))
                    Param(2) = CShort(dbRead.Item("yn_ff1"))
                    Param(3) = CShort(dbRead.Item("yn_dd"))
                    Param(4) = CShort(dbRead.Item("yn_rr1"))
                    Param(5) = CShort(dbRead.Item("yn_sd"))
                    Param(6) = CShort(dbRead.Item("yn_td1"))
                    Param(7) = CShort(dbRead.Item("yn_rd"))
                    Param(8) = CShort(dbRead.Item("yn_ta2"))
                    Param(9) = CShort(dbRead.Item("yn_gh2"))
                    Param(10) = CShort(dbRead.Item("yn_ff2"))
                    Param(11) = CShort(dbRead.Item("yn_rr2"))
                    Param(12) = CShort(dbRead.Item("yn_td2"))
                End While
                dbCon.Close()
            ElseIf STyp = 1 Then
                ' DRY stations are matched on SIndexdb instead of wmonr, and take their period
                ' years and Param flags from the base period rather than from separate columns.
                SQL = "SELECT * FROM DRY_Stations WHERE [SIndexdb] = ?"
                dbCon.Open()
                Command = New OleDb.OleDbCommand(SQL, dbCon)
                Command.Parameters.AddWithValue("@SIndexdb", SIndex)
                Dim dbRead As OleDb.OleDbDataReader = Command.ExecuteReader
                While dbRead.Read()
                    SName = dbRead.Item("snamedb")
                    latitude = CSng(dbRead.Item("lat"))
                    longitude = CSng(dbRead.Item("lon"))
                    altitude = CSng(dbRead.Item("alt"))
                    lokalProv = CShort(dbRead.Item("lokaldb"))
                    IZzoneProv = CSng(dbRead.Item("izzonedb"))
                    SKuerzel = CStr(dbRead.Item("Skuerzeldb"))
                    ' MetBasdb holds the base period as text, and its first four and last four
                    ' characters become the start and end years. For example, "1961-1990" gives
                    ' 1961 and 1990, and the temperature and radiation periods share them.
                    beginnPT = Left(dbRead.Item("MetBasdb"), 4)
                    endPT = Right(dbRead.Item("MetBasdb"), 4)
                    beginnPG = Left(dbRead.Item("MetBasdb"), 4)
                    endPG = Right(dbRead.Item("MetBasdb"), 4)
                    ' An end year before 1995 selects the first Param set, and 1995 or later
                    ' selects the second. Param 3, 5 and 7 are set the same in both cases.
                    If endPT < 1995 Then
                        '       old DWD
                        'M01=en TMP day:       Tage tmp=18.3°C
                        'M02=en TMP night:     Tage tmn=10.0°C
                        'M03=en FF6:           mittlere Sturmtage ff12≥10.8m/s
                        'M04=en FF11:          mittlere Sturmtage ff11≥10.8m/s
                        'M05=en RR:            Tage Niederschlaghöhe ≥ 0.3mm
                        'M06=en SD:            Tage Sonnenscheindauer ≥ 0.1Std.
                        'M07=en TD:            Tage Dunst u. Nebel
                        'M08=en TS:            Tage Trübung/Station
                        'M09=en HS / first HS
                        Param(0) = 1
                        Param(1) = 1
                        Param(2) = 1
                        Param(4) = 0
                        Param(6) = 1
                        Param(8) = 0
                        Param(9) = 0
                        Param(10) = 0
                        Param(11) = 0
                        Param(12) = 0

                    Else
                        '       new DWD
                        'X1=ta:                 Lufttemperatur °C
                        'X2=gh:                 Globaldruck W/m²
                        'X3=rh:                 Relative Feuchte %
                        'X4=ppt:                Niederschlaghöhe mm
                        'X5=ff:                 Windgeschwindigkeit Mittelw. m/s
                        'X6=ffx:                Windgeschwindigkeit Extremw. m/s
                        'X7=dd:                 Windrichtung °
                        'X8=tsurf:              Oberflächentemperatur °C
                        'X9=bew:                Bedeckungsgrad Achtel
                        'X10=ghdm:              Globalstrahlung Tageswert Jm²/d
                        'X11=mo:                Monat
                        'X12=da:                day
                        'X13=no:                 nummer of day

                        Param(0) = 0
                        Param(1) = 0
                        Param(2) = 0
                        Param(4) = 0
                        Param(6) = 0
                        Param(8) = 1
                        Param(9) = 1
                        Param(10) = 1
                        Param(11) = 0
                        Param(12) = 1
                    End If
                    Param(3) = 1
                    Param(5) = 0
                    Param(7) = 0
                End While
                dbCon.Close()
            ElseIf STyp = 8 Then
                ' tmy3 stations are matched on wmonr and get fixed years and flags rather than
                ' values from the record.
                SQL = "SELECT * FROM mn70_tmy3 WHERE [wmonr] = ?"
                dbCon.Open()
                Command = New OleDb.OleDbCommand(SQL, dbCon)
                Command.Parameters.AddWithValue("@wmonr", SIndex)
                Dim dbRead As OleDb.OleDbDataReader = Command.ExecuteReader
                While dbRead.Read()
                    SName = dbRead.Item("snamedb")
                    latitude = CSng(dbRead.Item("lat"))
                    longitude = CSng(dbRead.Item("lon"))
                    altitude = CSng(dbRead.Item("alt"))
                    ' tmy3 stations get lokalProv 0 and the years 1991-2005 for both periods.
                    ' Their Param values match those of a DRY station whose period ends in 1995 or
                    ' later.
                    lokalProv = 0
                    IZzoneProv = CSng(dbRead.Item("izzonedb"))
                    beginnPT = 1991
                    endPT = 2005
                    beginnPG = 1991
                    endPG = 2005
                    Param(0) = 0
                    Param(1) = 0
                    Param(2) = 0
                    Param(3) = 1
                    Param(4) = 0
                    Param(5) = 0
                    Param(6) = 0
                    Param(7) = 0
                    Param(8) = 1
                    Param(9) = 1
                    Param(10) = 1
                    Param(11) = 0
                    Param(12) = 1
                End While
                dbCon.Close()
            End If
        Catch ex As Exception
            ' The caught message is not passed on; "101" is thrown for any failure, whether a
            ' missing file, a missing column or a value that does not convert.
            Dim help1 As String = ex.Message
            ' Close on a connection that never opened does not throw, so this also covers failures
            ' at Open.
            dbCon.Close()
            Throw New System.Exception("101")
        End Try
    End Sub

    ''' <summary>
    ''' Fills a 2-row hourly table with the solar azimuth Azs in row 0 and the height hs in row 1
    ''' for the given site, zone, time reference and year, without any meteorological calculation.
    ''' The parameters are untyped, so they are converted late when assigned to the globals. Cells
    ''' beyond the hours of the year keep the values Initialize gave them.
    ''' </summary>
    Function get_solar_position(ByVal lat, ByVal lon, ByVal alt, ByVal tzone, ByVal IZRMX, ByVal yearXX) As get_sp_data
        Dim tigkt As Short
        Dim tigkt2 As Short
        Dim dataix As New get_sp_data
        dataix.Initialize()

        latitude = lat
        longitude = lon
        altitude = alt
        If altitude <= -999 Then altitude = Get_Altitude(latitude, longitude)

        dataix.Initialize()
        ' Zones of -12 and above set IZZone directly. Smaller values compute it with calc_timezone
        ' from datadir, which is whatever an earlier entry point set. IZzoneProv is not touched
        ' here.
        If tzone >= -12 Then
            IZZone = tzone
        Else
            IZZone = calc_timezone(datadir, latitude, longitude)
        End If
        yearx = yearXX
        If yearx Mod 4 = 0 Then
            For tigkt = 0 To 13
                sy(tigkt) = 1
            Next
        Else
            For tigkt = 0 To 13
                sy(tigkt) = 0
            Next
        End If
        ' IZRS is IZRM converted to hours, so -30 gives -0.5.
        IZRM = IZRMX
        IZRS = IZRM / 60
        ' Degrees to radians, with DGTORD close to pi / 180. For example 48 degrees gives
        ' 0.8378.
        latrad = latitude * DGTORD
        lonrad = longitude * DGTORD
        Call DayNrofMonth_dll() '-----------------------!!!
        ' SetYear, SetLocation and SetMeteo run once, before the day loop, after the year, leap
        ' flags, time reference and radian coordinates are in place.
        Call SetYear(yearx)
        Call SetLocation()
        Call SetMeteo()
        ' tigkt2 counts hours from 0 and advances after each write. As a Short it holds at most
        ' 32767, which covers the 8784 hours of a leap year.
        tigkt2 = 0
        For tigkt = 0 To 11
            dpm = DaysPerMonth(tigkt)
            For dofm = 0 To dpm - 1
                dofy = dofm + tnr(tigkt + 1, sy(tigkt + 1))
                Call SetDay(dofy)
                For hi = 0 To 23
                    ' SetHour is called with False here, where the copy loops in the entry points
                    ' pass True.
                    Call SetHour(hi, False)
                    dataix.fd(0, tigkt2) = Azs
                    dataix.fd(1, tigkt2) = hs
                    tigkt2 = tigkt2 + 1
                Next hi
            Next dofm
        Next tigkt
        Return dataix

    End Function

    ''' <summary>
    ''' Turns the caller's monthly import table into the module's import arrays and flags. Rows 0 to
    ''' 5 feed ghi_imp, tti_imp, ffi_imp, tdi_imp, rri_imp and rdi_imp and use the imp_min
    ''' threshold. Row 6 feeds dhi only when all twelve months are present. Rows 7 to 10 feed the
    ''' four daily and hourly temperature-range arrays only when all 48 values are present. A value
    ''' of -999 or below counts as missing.
    ''' </summary>
    Sub check_importmon_variables(ByVal impdataX As impdata)
        Dim i As Short

        '------------------
        imp_gh = 0
        ' The first six rows each follow the same rule. With at least imp_min valid months the
        ' flag becomes 1, the valid months are copied and the missing ones set to -999. With
        ' fewer, the flag stays 0 and all twelve become -999, so a row with two valid months
        ' counts as empty.
        Dim anzy As Short = 0
        For i = 0 To 11
            If Not impdataX.fd(0, i) <= -999 Then anzy += 1
        Next
        ' anzy is Short and imp_min is an Object holding 3, so this comparison is resolved at run
        ' time.
        If anzy >= imp_min Then
            imp_gh = 1
            For i = 0 To 11
                If Not impdataX.fd(0, i) <= -999 Then
                    ghi_imp(i) = impdataX.fd(0, i)
                Else
                    ghi_imp(i) = -999
                End If
            Next
        Else
            For i = 0 To 11
                ghi_imp(i) = -999
            Next
        End If
        '------------------
        imp_ta = 0
        ' The same count-and-copy rule repeats for rows 1 to 5, each with its own counter and
        ' flag.
        Dim anz2 As Short = 0
        For i = 0 To 11
            If Not impdataX.fd(1, i) <= -999 Then anz2 += 1
        Next
        If anz2 >= imp_min Then
            imp_ta = 1
            For i = 0 To 11
                If Not impdataX.fd(1, i) <= -999 Then
                    tti_imp(i) = impdataX.fd(1, i)
                Else
                    tti_imp(i) = -999
                End If
            Next
        Else
            For i = 0 To 11
                tti_imp(i) = -999
            Next
        End If
        '------------------
        imp_ff = 0
        Dim anz3 As Short = 0
        For i = 0 To 11
            If Not impdataX.fd(2, i) <= -999 Then anz3 += 1
        Next
        If anz3 >= imp_min Then
            imp_ff = 1
            For i = 0 To 11
                If Not impdataX.fd(2, i) <= -999 Then
                    ffi_imp(i) = impdataX.fd(2, i)
                Else
                    ffi_imp(i) = -999
                End If
            Next
        Else
            For i = 0 To 11
                ffi_imp(i) = -999
            Next
        End If
        '------------------
        imp_td = 0
        Dim anz4 As Short = 0
        For i = 0 To 11
            If Not impdataX.fd(3, i) <= -999 Then anz4 += 1
        Next
        If anz4 >= imp_min Then
            imp_td = 1
            For i = 0 To 11
                If Not impdataX.fd(3, i) <= -999 Then
                    tdi_imp(i) = impdataX.fd(3, i)
                Else
                    tdi_imp(i) = -999
                End If
            Next
        Else
            For i = 0 To 11
                tdi_imp(i) = -999
            Next
        End If
        '------------------
        imp_rr = 0
        Dim anz5 As Short = 0
        For i = 0 To 11
            If Not impdataX.fd(4, i) <= -999 Then anz5 += 1
        Next
        If anz5 >= imp_min Then
            imp_rr = 1
            For i = 0 To 11
                If Not impdataX.fd(4, i) <= -999 Then
                    rri_imp(i) = impdataX.fd(4, i)
                Else
                    rri_imp(i) = -999
                End If
            Next
        Else
            For i = 0 To 11
                rri_imp(i) = -999
            Next
        End If
        '------------------
        imp_rd = 0
        Dim anz6 As Short = 0
        For i = 0 To 11
            If Not impdataX.fd(5, i) <= -999 Then anz6 += 1
        Next
        If anz6 >= imp_min Then
            imp_rd = 1
            For i = 0 To 11
                If Not impdataX.fd(5, i) <= -999 Then
                    rdi_imp(i) = impdataX.fd(5, i)
                Else
                    rdi_imp(i) = -999
                End If
            Next
        Else
            For i = 0 To 11
                rdi_imp(i) = -999
            Next
        End If
        '------------------
        imp_dh = 0
        Dim anz7 As Short = 0
        For i = 0 To 11
            If Not impdataX.fd(6, i) <= -999 Then anz7 += 1
        Next
        ' Row 6 needs all twelve months. dhi then gets them, and dhi(12) their mean (twelve values
        ' summing to 600 give 50), and STyp becomes 7 unless it is already 6. With eleven or fewer
        ' valid months, dhi and STyp keep their earlier values.
        If anz7 = 12 Then
            dhi(12) = 0
            For i = 0 To 11
                dhi(i) = impdataX.fd(6, i)
                dhi(12) += dhi(i)
            Next
            dhi(12) /= 12
            If Not STyp = 6 Then STyp = 7
        End If
        dhimp = imp_dh
        '------------------
        imp_tdist = 0
        Dim anz8 As Short = 0
        For i = 0 To 11
            ' Rows 7 to 10 are counted together, and all 48 values must be valid. A single missing
            ' month in any of them leaves imp_tdist at 0 and all four arrays with their earlier
            ' values.
            If Not impdataX.fd(7, i) <= -999 Then anz8 += 1
            If Not impdataX.fd(8, i) <= -999 Then anz8 += 1
            If Not impdataX.fd(9, i) <= -999 Then anz8 += 1
            If Not impdataX.fd(10, i) <= -999 Then anz8 += 1
        Next
        If anz8 = 48 Then
            imp_tdist = 1
            ' Index 12 of each of the four arrays becomes the mean of its twelve months.
            tddmin(12) = 0
            tddmax(12) = 0
            thmini(12) = 0
            thmaxi(12) = 0
            For i = 0 To 11
                tddmin(i) = impdataX.fd(7, i)
                tddmin(12) += tddmin(i)
                tddmax(i) = impdataX.fd(8, i)
                tddmax(12) += tddmax(i)
                thmini(i) = impdataX.fd(9, i)
                thmini(12) += thmini(i)
                thmaxi(i) = impdataX.fd(10, i)
                thmaxi(12) += thmaxi(i)
            Next
            tddmin(12) /= 12
            tddmax(12) /= 12
            thmini(12) /= 12
            thmaxi(12) /= 12
        End If
    End Sub


    ''' <summary>
    ''' Returns monthly ghi and rri for any coordinates, using fixed options and calculate_xsgr_mon.
    ''' The result has 2 rows by 14 columns: row 0, column 0 is the status, and columns 1 to 13 hold
    ''' indices 0 to 12 of the two arrays.
    ''' </summary>
    Public Function get_meteo_ghrr_mon(ByVal lat As Single, ByVal lon As Single, ByVal alt As Single, ByVal tzone As Single, ByVal datapath As String) As f14_2s
        Dim datai As New f14_2s
        Dim i, j As Long
        Dim tigkt As Short

        option_tmy3 = False

        ' Every option is fixed here: STyp 5, Formattyp 1, gen_variante 1, tempvariante 0, year
        ' 2005 (so all leap flags are 0), time reference -30, and both period flags 1, which gives
        ' 2000-2009 and 1986-2005 below.
        tigkt = 0
        timesys = 0
        SHHIF = 0
        SIndex = 0
        SName = "test"
        Fix_Albedo = -999
        STyp = 5 'gen2/gen1
        Formattyp = 1
        TL_varied = 1
        Tilt_model = 0
        diffuse_model = 0
        tempvariante = 0
        yearx = 2005
        IZRMProv = -30
        gen_variante = 1
        Period_Adaption = 1
        Period_AdaptionR = 1


        Try

            ' Both rows start at -999 across all 14 columns.
            datai.Initialize()
            For i = 0 To 1
                For j = 0 To 13
                    datai.fd(i, j) = -999
                Next
            Next i
            datadir = datapath
            If userdir = "" Then userdir = datapath
            outputdir = datadir
            ' There is no outpath parameter, so output always goes to the data folder. A missing
            ' database sets status 12 in row 0, column 0.
            If IO.File.Exists(userdir & "dat2010pw.mdb") = False Then
                datai.fd(0, 0) = 12
                Return datai
            End If


            Call Monatsname_dll() 'Ende
            Call DayNrofMonth_dll() '-----------------------!!!

            latitude = lat
            longitude = lon
            altitude = alt
            If altitude <= -999 Then altitude = Get_Altitude(latitude, longitude)

            If Not tzone < -12 Then
                IZzoneProv = tzone
            Else
                IZZone = calc_timezone(datadir, latitude, longitude)
                IZzoneProv = IZZone
            End If

            ' tigkt is still 0 at this point, so lokalProv is 0.
            lokalProv = tigkt
            SHHIF = 0
            timesys = 0
            FlAziDeg = 0
            FlNeigDeg = 0
            Call check_orientation() 'ending 27.11.2013
            gen_variante = 1
            tempvariante = 0
            Fix_Albedo = -999
            TL_varied = 1
            Dim help As Single
            ' TLxx_lr runs on every call because this method has no monthly turbidity input.
            help = TLxx_lr(datadir, 12, latitude, longitude)

            Ta_WiMo = 0
            Ta_SoMo = 0
            Gh_WiMo = 0
            Gh_SoMo = 0
            Ta_extr = 0
            gh_extr = 0
            Ta_year = 0
            Gh_year = 0
            RandomSeed = 0

            ' SIndex 0 keeps this method off the station path. No monthly import check runs, so
            ' import values left by an earlier call stay in effect.
            SIndexProv = SIndex
            STypProv = STyp
            If yearx Mod 4 = 0 Then
                For i = 0 To 13
                    sy(i) = 1
                Next
            Else
                For i = 0 To 13
                    sy(i) = 0
                Next
            End If
            ' The period years are set directly rather than by the STyp rule, and match what flags
            ' of 1 would give elsewhere.
            Period_AdaptionR = 1
            Period_Adaption = 1
            beginnPT = 2000
            endPT = 2009
            beginnPG = 1986
            endPG = 2005
            Call set_location_params_dll() ' formerly outside loop

            datai.fd(0, 0) = 0
            Try
                ' A failure here only sets the status, and the copy below still takes ghi and rri
                ' as they stand.
                Call calculate_xsgr_mon()
            Catch ex As Exception
                If IsNumeric(ex.Message) Then datai.fd(0, 0) = Fix(ex.Message) Else datai.fd(0, 0) = -999
            End Try

            ' Row 0 column 0 keeps the status and columns 1 to 13 take ghi(0 to 12). Row 1 columns
            ' 1 to 13 take rri(0 to 12), and its column 0 stays -999.
            For tigkt = 0 To 12
                datai.fd(0, tigkt + 1) = ghi(tigkt)
                datai.fd(1, tigkt + 1) = rri(tigkt)
            Next

            Return datai

        Catch ex As Exception
            Return datai
        End Try

    End Function

    ''' <summary>
    ''' Temperature counterpart of get_meteo_ghrr_mon: the same fixed options and 2-by-14 layout,
    ''' but it runs calculate_xstr_mon and returns tti in row 0 and rri in row 1.
    ''' </summary>
    Public Function get_meteo_ttrr_mon(ByVal lat As Single, ByVal lon As Single, ByVal alt As Single, ByVal tzone As Single, ByVal datapath As String) As f14_2s
        Dim datai As New f14_2s
        Dim i, j As Long
        Dim tigkt As Short

        option_tmy3 = False

        ' The fixed settings match get_meteo_ghrr_mon, so both methods leave the shared state the
        ' same apart from what their calculation routines change.
        tigkt = 0
        timesys = 0
        SHHIF = 0
        SIndex = 0
        SName = "test"
        Fix_Albedo = -999
        STyp = 5 'gen2/gen1
        Formattyp = 1
        TL_varied = 1
        Tilt_model = 0
        diffuse_model = 0
        tempvariante = 0
        yearx = 2005
        IZRMProv = -30
        gen_variante = 1
        Period_Adaption = 1
        Period_AdaptionR = 1

        Try

            datai.Initialize()
            For i = 0 To 1
                For j = 0 To 13
                    datai.fd(i, j) = -999
                Next
            Next i

            datadir = datapath
            If userdir = "" Then userdir = datapath
            outputdir = datadir
            If IO.File.Exists(userdir & "dat2010pw.mdb") = False Then
                datai.fd(0, 0) = 12
                Return datai
            End If


            Call Monatsname_dll() 'Ende
            Call DayNrofMonth_dll() '-----------------------!!!

            latitude = lat
            longitude = lon
            altitude = alt
            If altitude <= -999 Then altitude = Get_Altitude(latitude, longitude)

            If Not tzone < -12 Then
                IZzoneProv = tzone
            Else
                IZZone = calc_timezone(datadir, latitude, longitude)
                IZzoneProv = IZZone
            End If

            lokalProv = tigkt
            SHHIF = 0
            timesys = 0
            FlAziDeg = 0
            FlNeigDeg = 0
            Call check_orientation() 'ending 27.11.2013
            gen_variante = 1
            tempvariante = 0
            Fix_Albedo = -999
            TL_varied = 1
            Dim help As Single
            help = TLxx_lr(datadir, 12, latitude, longitude)

            Ta_WiMo = 0
            Ta_SoMo = 0
            Gh_WiMo = 0
            Gh_SoMo = 0
            Ta_extr = 0
            gh_extr = 0
            Ta_year = 0
            Gh_year = 0
            RandomSeed = 0

            ' As in get_meteo_ghrr_mon, there is no station lookup or import check, so import
            ' values from an earlier call remain in effect.
            SIndexProv = SIndex
            STypProv = STyp
            If yearx Mod 4 = 0 Then
                For i = 0 To 13
                    sy(i) = 1
                Next
            Else
                For i = 0 To 13
                    sy(i) = 0
                Next
            End If
            Period_AdaptionR = 1
            Period_Adaption = 1
            beginnPT = 2000
            endPT = 2009
            beginnPG = 1986
            endPG = 2005
            Call set_location_params_dll() ' formerly outside loop

            datai.fd(0, 0) = 0
            Try
                ' A failure only sets row 0, column 0; the copy below still runs.
                Call calculate_xstr_mon()
            Catch ex As Exception
                If IsNumeric(ex.Message) Then datai.fd(0, 0) = Fix(ex.Message) Else datai.fd(0, 0) = -999
            End Try

            ' Row 0 columns 1 to 13 take tti(0 to 12) and row 1 columns 1 to 13 take rri(0 to 12),
            ' leaving row 1, column 0 at -999.
            For tigkt = 0 To 12
                datai.fd(0, tigkt + 1) = tti(tigkt)
                datai.fd(1, tigkt + 1) = rri(tigkt)
            Next
            Return datai

        Catch ex As Exception
            Return datai
        End Try

    End Function

End Module
