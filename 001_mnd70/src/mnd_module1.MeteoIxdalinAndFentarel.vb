Imports System.IO

Imports System.Data.OleDb


Partial Module mnd_module1


    '''<summary>
    '''Service for hourly global and direct irradiance and surface temperature
    ''' </summary>
    '''
    '''<param name="lat">    [Deg]        Latitude   [degree]</param>
    '''<param name="lon">    [Deg]        Longitude  [degree]</param>
    '''<param name="alt">    [m]          Altitude above sea level [m] (Optional Parameter: float -999 = determined by DEM )</param>
    '''<param name="tzone">  [hour]       Time zone (offset to UTC) in hours (sample: 1 = Europe, 2 = east Europe; -5 = NY, -7 = Denver, -8 = LA)</param>
    '''<param name="lage">   [-]          Position on the earth (0 = on land, 1 = On the coast; 2 = On the sea )</param>
    '''<param name="datapath">[string]    Path of the data(-directory)</param>
    Private Function get_meteo_ixdalin_h(ByVal lat As Single, ByVal lon As Single,
                                       ByVal alt As Single, ByVal tzone As Single, ByVal lage As Int16, ByVal datapath As String) As mnd_class1.f8760_14s

        'meteonorm-Version 7.0 , MND-dll
        '-------------------------------
        'hourly global and direct irradiance and surface temperature

        timesys = 0
        SHHIF = False
        'Wahl der Strahlungsverf&uuml;gbarkeit: 0=DB-extern, -1=DB-intern berechnen, -2=JG03-amtlich 30Jahre,-3=JG03-48Stationen, -4=JG09-oder Fast, -5=MAgic 4
        SIndex = 0
        SName = "democlient"

        Fix_Albedo = -999
        'Type of meteonorm (used for albedo choice: 1 = desert, 2 = dark soil, 3 = normal soil, 4 = meadow, 5 = fields, 6 = park, 7 = forest, 8 = 50% Wiese, 50% Wald, 9 = 75% meadow, 25% forest
        STyp = 5
        Formattyp = 1
        'Variable turbidity: Turbidity varies with time windows. If false TL is fix during a month
        TL_varied = True
        'cum 370 Tilt-models   (int = -1 nach Hay-Davies, = -2 nach BirdHulstorm, = 0 kein Diffusstrahlmodell, = 1 nach perez1987, = 2 nach Perez1990, = 3 nach Skartveit, = 4 nach muneer
        Tilt_model = 0
        'cum 371 diffuse Modelle berechnen: 1=Skartveit
        diffuse_model = 0
        tempvariante = 0
        yearx = 2005
        '4'25:   Abweichung des Erdäquators von der Erdbahn (default = -30 -> Klimawandel-Zusatz = IZRMProv=-23.5deg)
        IZRMProv = -30
        'neues Merkmal kann im user automatisch auf gen1 gesetzt werden
        gen_variante = 1
        outputdir = datadir
        'Name des Horizontes (Ortsname1 wird hier nicht berücksichtigt)
        horiname = ""
        Period_Adaption = 1
        Period_AdaptionR = 1
        RandomSeed = 0
        'Azimut - Abweichung der Fassade von Sueden
        FlAziDeg = 0
        'Neigung der Fassade gegen die Horizontale
        FlNeigDeg = 0


        check_orientation()

        Dim ret As New mnd_class1.f8760_14s


        Dim m As Int64
        Dim j As Int64
        Dim k As Int16

        Try

            ret.Initialize()

            For m = 0 To 13

                For j = 0 To 8759

                    ' Every cell starts at -999, so anything a failed or partial run does not
                    ' write stays marked missing.
                    ret.fd(m, j) = -999

                Next

            Next

            datadir = datapath
            If (userdir = "") Then
                userdir = datapath
            End If

            ' userdir and the file name are joined without a separator, so the path must end with
            ' one. userdir is module state and is only set when empty, so a value from an earlier
            ' call is kept.
            If Not File.Exists(userdir & "dat2010pw.mdb") Then
                ' Row 13, column 0 is the status: 12 means the database was not found, 0 means the
                ' run completed.
                ret.fd(13, 0) = 12 'Path: Dataset "dat2010pw.mdb" not found.
                Return ret
            End If


            latitude = lat
            longitude = lon
            altitude = alt

            ' Any altitude at or below -999 makes the height come from the elevation model.
            If (altitude <= -999) Then
                'nur wenn nicht definiert wird hier aus dem DEM (Digital Elevation Model) die Höhe eingelesen
                altitude = Get_Altitude(latitude, longitude)
            End If

            'timezone
            If (tzone >= -12) Then
                ' A tzone at or above -12 is used as given. Anything lower makes the time zone be
                ' derived from the coordinates.
                IZzoneProv = tzone
            Else
                IZZone = calc_timezone(datadir, latitude, longitude)
                IZzoneProv = IZZone
            End If

            'Lage des Ortes auf der Erde (0 = Warengeschäfte[Stadtleben],1=Küste,2=offene See)
            If (lage >= 0) Then
                ' A negative lage falls back to 0, on land.
                lokalProv = lage
            Else
                'Werte: 0 = Land, 0 = Urban, 1=coastal location, 2=offshore, 3=District heating
                lokalProv = 0
            End If

            SIndexProv = SIndex
            STypProv = STyp

            Monatsname_dll()
            DayNrofMonth_dll()


            Dim tlk As Single = TLxx_lr(datadir, 12, latitude, longitude)

            'Stromzähler (1/10) ein-ausschalten
            scenX = 0 'Stromzaehler(0) 'Lastprofil-(1), sonst auf 0 setzen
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
            ' With yearx = 2005, 2005 Mod 4 = 1, so every sy is 0 and the non-leap column of tnr
            ' is used.
            If yearx Mod 4 = 0 Then
                For m = 0 To 13
                    sy(m) = 1
                Next m
            Else
                For m = 0 To 13
                    sy(m) = 0
                Next m
            End If


            'Datentransfer: Standortparameterberechnung
            set_location_params_dll()

            ' Set before the calculation, so a run without an exception leaves 0.
            ret.fd(13, 0) = 0

            Try
                calculate_x()

            Catch exx As Exception
                ' The calculation reports errors through a numeric exception message, which
                ' becomes the status. Any other message gives the status -999.
                If IsNumeric(exx.Message) Then
                    ret.fd(13, 0) = Fix(exx.Message)
                Else
                    ret.fd(13, 0) = -999
                End If
            End Try


            ' Starts at -1 so the first hour lands in column 0. The month, day and hour loops must
            ' yield at most 8760 steps (365 × 24).
            j = -1
            For k = 0 To 11

                'Kopieren der Daten in ret
                dpm = DaysPerMonth(k)
                For dofm = 0 To dpm - 1

                    ' Day of year is the day of month plus the month's entry from tnr, taken from
                    ' the column chosen by sy.
                    dofy = dofm + tnr(k + 1, sy(k + 1))
                    SetDay(dofy)
                    For hi = 0 To 23

                        j = j + 1
                        SetHour(hi, True)

                        ret.fd(0, j) = Gh(dofy, hi) 'Wh/sqm
                        ret.fd(1, j) = Dh(dofy, hi) 'Wh/sqm
                        ret.fd(2, j) = ta(dofy, hi) 'degC
                        ' RDTODG is 180/π and turns radians into degrees.
                        ret.fd(3, j) = Azs * RDTODG 'deg
                        ret.fd(4, j) = hs * RDTODG 'deg
                        ret.fd(5, j) = ff(dofy, hi) 'm/s
                        ret.fd(6, j) = bew(dofy, hi) 'percent
                        ret.fd(7, j) = snta(dofy, hi) 'hour
                        ret.fd(8, j) = tsurf(dofy, hi) 'degC tsurf for Energy-Program
                        ret.fd(9, j) = albedo(dofy, hi) 'blanco
                        ' Month, day and hour are stored 1-based.
                        ret.fd(10, j) = k + 1
                        ret.fd(11, j) = dofm + 1
                        ret.fd(12, j) = hi + 1

                    Next

                Next

            Next

            'write sums
            ret.fd(13, 1) = altitude
            ' Index 12 follows the twelve monthly entries 0 to 11 and is written as the yearly
            ' figure.
            ret.fd(13, 2) = ghi(12)
            ret.fd(13, 3) = DhMonth(12)
            ret.fd(13, 4) = ffi(12)
            ret.fd(13, 5) = tti(12)
            ' The quality figures below are read only after this call.
            Interpolation_quality_mnd()
            ret.fd(13, 6) = gh_variability
            ret.fd(13, 7) = gh_quality_Ip
            ret.fd(13, 8) = gh_10ymin
            ret.fd(13, 9) = gh_10ymax
            ret.fd(13, 10) = tt_sdx
            ret.fd(13, 11) = tt_quality_Ip
            ret.fd(13, 12) = tt_10ymin
            ret.fd(13, 13) = tt_10ymax
            Return ret

        Catch ex2 As Exception
            ' Returns whatever was filled so far. Unwritten cells stay -999 and the status keeps
            ' its last value.
            Return ret

        End Try

    End Function
    '''<summary>
    '''Service for 10 min data of global and direct irradiance, air temperature and wind speed
    ''' </summary>
    '''
    '''<param name="lat">    [Deg]        Latitude   [degree]</param>
    '''<param name="lon">    [Deg]        Longitude  [degree]</param>
    '''<param name="alt">    [m]          Altitude above sea level [m] (Optional parameter: float -999 = determined by DEM )</param>
    '''<param name="tzone">  [hour]       Time zone (offset to UTC) in hours (sample: 1 = Europe, 2 = east Europe)</param>
    '''<param name="lage">   [-]          Position on the earth (0 = on land, 1 = On the coast; 2 = On the sea )</param>
    '''<param name="datapath">[string]    Path of the data(-directory)</param>
    Private Function get_meteo_ixdalin_min(ByVal lat As Single, ByVal lon As Single,
                                        ByVal alt As Single, ByVal tzone As Single,
                                        ByVal lage As Int16, ByVal datapath As String) As mnd_class1.f525600_15s

        'meteonorm-Version 7.0 , MND-dll
        '-------------------------------
        'minutebasewise global and direct solar irradiance and surface temperature as function of latitude, longitude, altitude, time zone, lage

        timesys = 0
        SHHIF = False
        'Wahl der Strahlungsverf&uuml;gbarkeit: 0=DB-extern, -1=DB-intern berechnen, -2=JG03-amtlich 30Jahre,-3=JG03-48Stationen, -4=JG09-oder Fast, -5=MAgic 4
        SIndex = 0
        SName = "democlient"

        Fix_Albedo = -999
        'Type of meteonorm (used for albedo choice: 1 = desert, 2 = dark soil, 3 = normal soil, 4 = meadow, 5 = fields, 6 = park, 7 = forest, 8 = 50% Wiese, 50% Wald, 9 = 75% meadow, 25% forest
        STyp = 5
        Formattyp = 1
        'Variable turbidity: Turbidity varies with time windows. If false TL is fix during a month
        TL_varied = True
        'cum 370 Tilt-models   (int = -1 nach Hay-Davies, = -2 nach BirdHulstorm, = 0 kein Diffusstrahlmodell, = 1 nach perez1987, = 2 nach Perez1990, = 3 nach Skartveit, = 4 nach muneer
        Tilt_model = 0
        'cum 371 diffuse Modelle berechnen: 1=Skartveit
        diffuse_model = 0
        tempvariante = 0
        yearx = 2005
        '4'25:   Abweichung des Erdäquators von der Erdbahn (default = -30 -> Klimawandel-Zusatz = IZRMProv=-23.5deg)
        IZRMProv = -30
        'neues Merkmal kann im user automatisch auf gen1 gesetzt werden
        gen_variante = 1
        outputdir = datadir
        'Name des Horizontes (Ortsname1 wird hier nicht berücksichtigt)
        horiname = ""
        Period_Adaption = 1
        Period_AdaptionR = 1
        RandomSeed = 0
        'Azimut - Abweichung der Fassade von Sueden
        FlAziDeg = 0
        'Neigung der Fassade gegen die Horizontale
        FlNeigDeg = 0

        check_orientation()

        Dim ret As New mnd_class1.f525600_15s

        Dim i, j As Int64
        Dim m As Int64
        Dim k As Int16

        Try

            ret.Initialize()
            For i = 0 To 14

                For j = 0 To 52559

                    ' 365 days × 24 hours × 6 ten-minute blocks = 52560 columns. Row 14 is the
                    ' status and summary row.
                    ret.fd(i, j) = -999

                Next

            Next

            datadir = datapath
            If (userdir = "") Then
                userdir = datapath
            End If

            If Not File.Exists(userdir & "dat2010pw.mdb") Then
                ret.fd(14, 0) = 12 'Path: Dataset "dat2010pw.mdb" not found.
                Return ret
            End If


            latitude = lat
            longitude = lon
            altitude = alt

            If (altitude <= -999) Then
                'nur wenn nicht definiert wird hier aus dem DEM (Digital Elevation Model) die Höhe eingelesen
                altitude = Get_Altitude(latitude, longitude)
            End If

            'timezone
            If (tzone >= -12) Then
                IZzoneProv = tzone
            Else
                IZZone = calc_timezone(datadir, latitude, longitude)
                IZzoneProv = IZZone
            End If

            'Lage des Ortes auf der Erde (0 = Warengeschäfte[Stadtleben],1=Küste,2=offene See)
            If (lage >= 0) Then
                lokalProv = lage
            Else
                'Werte: 0 = Land, 0 = Urban, 1=coastal location, 2=offshore, 3=District heating
                lokalProv = 0
            End If

            SIndexProv = SIndex
            STypProv = STyp

            Monatsname_dll()
            DayNrofMonth_dll()

            Dim tlk As Single = TLxx_lr(datadir, 12, latitude, longitude)


            'Stromzähler (1/10) ein-ausschalten
            scenX = 0 'Stromzaehler(0) 'Lastprofil-(1), sonst auf 0 setzen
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
            If yearx Mod 4 = 0 Then
                For m = 0 To 13
                    sy(m) = 1
                Next m
            Else
                For m = 0 To 13
                    sy(m) = 0
                Next m
            End If


            'Datentransfer: Standortparameterberechnung
            set_location_params_dll()

            ret.fd(14, 0) = 0

            Try
                'dll-calculation
                calculate_x()
                'disaggregation
                ktmin_gen2()
                ' The disaggregation steps run after calculate_x and in this order. If one throws,
                ' the rest are skipped and the message becomes the status.
                diffuse_dirint()

            Catch exx As Exception
                If IsNumeric(exx.Message) Then
                    ret.fd(14, 0) = Fix(exx.Message)
                Else
                    ret.fd(14, 0) = -999
                End If
            End Try

            ' Declared outside the loops so the sums run across the ten minutes of a block. They
            ' are reset after each write.
            Dim ghmixx As Single = 0.0
            Dim dhmixx As Single = 0.0
            Dim gksmixx As Single = 0.0
            Dim dksmixx As Single = 0.0

            j = -1
            For k = 0 To 11

                'Kopieren der Daten in ret
                dpm = DaysPerMonth(k)
                For dofm = 0 To dpm - 1

                    dofy = dofm + tnr(k + 1, sy(k + 1))
                    SetDay(dofy)

                    For hi = 0 To 23

                        'Vorhersagen berechnen f&uuml;r  Temperatur
                        Dim to_tp1 As Single
                        Dim ff_tp1 As Single
                        Dim ta_tm1 As Single
                        Dim ff_tm1 As Single
                        ' Neighbour for the interpolation: the next hour, or at hour 23 the first
                        ' hour of the next day. Only at dofy 365 or later does the hour's own
                        ' value stand in.
                        If hi < 23 Then
                            'current day
                            to_tp1 = ta(dofy, hi + 1)
                            ff_tp1 = ff(dofy, hi + 1)
                        Else
                            'naechster Tag
                            If (dofy < 365) Then
                                to_tp1 = ta(dofy + 1, 0)
                                ff_tp1 = ff(dofy + 1, 0)
                            Else
                                to_tp1 = ta(dofy, hi)
                                ff_tp1 = ff(dofy, hi)
                            End If
                        End If
                        ' Previous hour, or at hour 0 the last hour of the previous day. On dofy 0
                        ' the hour's own value stands in.
                        If hi > 0 Then
                            'current day
                            ta_tm1 = ta(dofy, hi - 1)
                            ff_tm1 = ff(dofy, hi - 1)
                        Else
                            'vortags
                            If (dofy > 0) Then
                                ta_tm1 = ta(dofy - 1, 23)
                                ff_tm1 = ff(dofy - 1, 23)
                            Else
                                ta_tm1 = ta(dofy, hi)
                                ff_tm1 = ff(dofy, hi)
                            End If
                        End If

                        For i = 0 To 59

                            ' i / 60 is floating division, so i = 30 gives hour hi + 0.5.
                            SetHour(hi + i / 60, False)

                            ' hi * 60 + i is the minute of the day, 0 to 1439.
                            ghmixx += ghmi(dofy, hi * 60 + i)
                            dhmixx += dhmi(dofy, hi * 60 + i)
                            gksmixx += gkmi(dofy, hi * 60 + i)
                            dksmixx += dkmi(dofy, hi * 60 + i)


                            ' True at i = 9, 19, ..., 59, so each hour gives six averages of ten
                            ' one-minute values.
                            If (i + 1) Mod 10 = 0 Then
                                ' Azs and hs written below come from the last SetHour call, which
                                ' is the final minute of the block, not its middle.
                                ghmixx = ghmixx / 10
                                dhmixx = dhmixx / 10
                                gksmixx = gksmixx / 10
                                dksmixx = dksmixx / 10

                                Dim zx As Int16
                                Dim zh As Int16
                                Dim zd As Int16
                                Dim zm As Int16
                                ' zd, zm and zy are not reset on each pass. A Dim without an
                                ' initializer inside a loop keeps its value from the previous
                                ' iteration, so where the block below leaves them unassigned they
                                ' still hold k, dofm and dofy from the i = 49 block.
                                Dim zy As Int16


                                ' The block ending at minute 59 is stamped with the start of the
                                ' next hour, minute 0, rolling over into the next day and month.
                                ' Example: the last day of January at hi = 23 gives month 2, day
                                ' 1, hour 1, minute 0. Only the final block of the year keeps its
                                ' own hour and is stamped minute 60.
                                If i = 59 Then

                                    zx = -1
                                    zh = hi + 1
                                    If zh = 24 Then
                                        zy = dofy + 1
                                        zm = dofm + 1
                                        zh = 0
                                        If zm > dpm - 1 Then
                                            zm = 0
                                            zd = k + 1
                                            If zd > 11 Then
                                                zx = 59
                                                zd = k
                                                zh = hi
                                                zm = dofm
                                                zy = dofy
                                            End If
                                        End If
                                    End If

                                Else
                                    ' Other blocks are stamped with their last minute, so the
                                    ' block ending at i = 9 is written as minute 10.
                                    zx = i
                                    zd = k
                                    zh = hi
                                    zm = dofm
                                    zy = dofy
                                End If

                                Dim to_t, ff_t As Single
                                ' Hourly values are treated as valid at minute 30. From minute 30
                                ' on they are interpolated linearly toward the next hour, before
                                ' minute 30 toward the previous one. Example: ta = 10, next hour
                                ' 12, i = 49 gives 10 + 19/60 * 2 = 10.63.
                                If i >= 30 Then
                                    to_t = CSng(((i - 30) / 60) * (to_tp1 - ta(dofy, hi)) + ta(dofy, hi))
                                    ff_t = CSng(((i - 30) / 60) * (ff_tp1 - ff(dofy, hi)) + ff(dofy, hi))
                                Else
                                    to_t = CSng(((i - 30) / 60) * (ta(dofy, hi) - ta_tm1) + ta(dofy, hi))
                                    ff_t = ((i - 30) / 60) * (ff(dofy, hi) - ff_tm1) + ff(dofy, hi)
                                End If

                                ' After the last block of the year j is 52559.
                                j = j + 1
                                ret.fd(0, j) = ghmixx 'W/sqm
                                ret.fd(1, j) = dhmixx 'W/sqm
                                ret.fd(2, j) = to_t 'degC
                                ret.fd(3, j) = Azs * RDTODG 'deg
                                ret.fd(4, j) = hs * RDTODG 'deg
                                ret.fd(5, j) = ff_t 'm/s
                                ' bew, snta, tsurf and albedo are hourly values repeated for all
                                ' six blocks of the hour.
                                ret.fd(6, j) = bew(dofy, hi) 'percent
                                ret.fd(7, j) = snta(dofy, hi) 'hour
                                ret.fd(8, j) = tsurf(dofy, hi) 'degC tsurf for Energy-Program
                                ret.fd(9, j) = albedo(dofy, hi) 'blanco
                                ret.fd(10, j) = zd + 1
                                ret.fd(11, j) = zm + 1
                                ret.fd(12, j) = zh + 1
                                ret.fd(13, j) = zx + 1


                                ghmixx = 0
                                dhmixx = 0
                                gksmixx = 0
                                dksmixx = 0
                            End If

                        Next

                    Next

                Next

            Next

            'write sums
            ret.fd(14, 1) = altitude
            ret.fd(14, 2) = ghi(12)
            ret.fd(14, 3) = DhMonth(12)
            ret.fd(14, 4) = ffi(12)
            ret.fd(14, 5) = tti(12)
            Interpolation_quality_mnd()
            ret.fd(14, 6) = gh_variability
            ret.fd(14, 7) = gh_quality_Ip
            ret.fd(14, 8) = gh_10ymin
            ret.fd(14, 9) = gh_10ymax
            ret.fd(14, 10) = tt_sdx
            ret.fd(14, 11) = tt_quality_Ip
            ret.fd(14, 12) = tt_10ymin
            ret.fd(14, 13) = tt_10ymax
            Return ret

        Catch ex2 As Exception
            Return ret

        End Try

    End Function

    '''<summary>
    '''Optional Fentarel service for 1/min data of direct normal irradiance and air temperature.
    ''' </summary>
    '''
    '''<param name="lat">    [Deg]        Latitude   [degree]</param>
    '''<param name="lon">    [Deg]        Longitude  [degree]</param>
    '''<param name="alt">    [m]          Altitude above sea level [m] (Optional parameter: float -999 = determined by DEM )</param>
    '''<param name="tzone">  [hour]       Time zone (offset to UTC) in hours (sample: 1 = Europe, 2 = east Europe)</param>
    '''<param name="lage">   [-]          Position on the earth (0 = on land, 1 = On the coast; 2 = On the sea )</param>
    '''<param name="datapath">[string]    Path of the data(-directory)</param>
    Private Function get_meteo_fentarel(ByVal lat As Single, ByVal lon As Single,
                                        ByVal alt As Single, ByVal tzone As Single,
                                        ByVal lage As Int16, ByVal datapath As String) As mnd_class1.f525601_2s

        'meteonorm-Version 7.0 , MND-dll
        '-------------------------------
        'minutebasewise global and direct solar irradiance and surface temperature as function of latitude, longitude, altitude, time zone, lage

        timesys = 0
        SHHIF = False
        'Wahl der Strahlungsverf&uuml;gbarkeit: 0=DB-extern, -1=DB-intern berechnen, -2=JG03-amtlich 30Jahre,-3=JG03-48Stationen, -4=JG09-oder Fast, -5=MAgic 4
        SIndex = 0
        SName = "democlient"

        Fix_Albedo = -999
        'Type of meteonorm (used for albedo choice: 1 = desert, 2 = dark soil, 3 = normal soil, 4 = meadow, 5 = fields, 6 = park, 7 = forest, 8 = 50% Wiese, 50% Wald, 9 = 75% meadow, 25% forest
        STyp = 5
        Formattyp = 1
        'Variable turbidity: Turbidity varies with time windows. If false TL is fix during a month
        TL_varied = True
        'cum 370 Tilt-models   (int = -1 nach Hay-Davies, = -2 nach BirdHulstorm, = 0 kein Diffusstrahlmodell, = 1 nach perez1987, = 2 nach Perez1990, = 3 nach Skartveit, = 4 nach muneer
        Tilt_model = 0
        'cum 371 diffuse Modelle berechnen: 1=Skartveit
        diffuse_model = 0
        tempvariante = 0
        yearx = 2005
        '4'25:   Abweichung des Erdäquators von der Erdbahn (default = -30 -> Klimawandel-Zusatz = IZRMProv=-23.5deg)
        IZRMProv = -30
        'neues Merkmal kann im user automatisch auf gen1 gesetzt werden
        gen_variante = 7
        outputdir = datadir
        'Name des Horizontes (Ortsname1 wird hier nicht berücksichtigt)
        horiname = ""
        Period_Adaption = 1
        Period_AdaptionR = 1
        RandomSeed = 0
        'Azimut - Abweichung der Fassade von Sueden
        FlAziDeg = 0
        'Neigung der Fassade gegen die Horizontale
        FlNeigDeg = 0

        check_orientation()

        Dim ret As New mnd_class1.f525601_2s

        Dim i, j As Int64
        Dim m As Int64
        Dim k As Int16

        Try

            ret.Initialize()
            For i = 0 To 1

                ' 525601 columns. Minutes 0 to 525599 hold data (365 × 24 × 60 = 525600). The last
                ' column holds the status in row 0 and ghi(12) in row 1.
                For j = 0 To 525600

                    ret.fd(i, j) = -999

                Next

            Next

            datadir = datapath
            If (userdir = "") Then
                userdir = datapath
            End If

            If Not File.Exists(userdir & "dat2010pw.mdb") Then
                ret.fd(0, 525600) = 12 'Path: Dataset "dat2010pw.mdb" not found.
                Return ret
            End If


            latitude = lat
            longitude = lon
            altitude = alt

            If (altitude <= -999) Then
                'nur wenn nicht definiert wird hier aus dem DEM (Digital Elevation Model) die Höhe eingelesen
                altitude = Get_Altitude(latitude, longitude)
            End If

            'timezone
            If (tzone >= -12) Then
                IZzoneProv = tzone
            Else
                IZZone = calc_timezone(datadir, latitude, longitude)
                IZzoneProv = IZZone
            End If

            'Lage des Ortes auf der Erde (0 = Warengeschäfte[Stadtleben],1=Küste,2=offene See)
            If (lage >= 0) Then
                lokalProv = lage
            Else
                'Werte: 0 = Land, 0 = Urban, 1=coastal location, 2=offshore, 3=District heating
                lokalProv = 0
            End If

            SIndexProv = SIndex
            STypProv = STyp

            Monatsname_dll()
            DayNrofMonth_dll()

            Dim tlk As Single = TLxx_lr(datadir, 12, latitude, longitude)


            'Stromzähler (1/10) ein-ausschalten
            scenX = 0 'Stromzaehler(0) 'Lastprofil-(1), sonst auf 0 setzen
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
            If yearx Mod 4 = 0 Then
                For m = 0 To 13
                    sy(m) = 1
                Next m
            Else
                For m = 0 To 13
                    sy(m) = 0
                Next m
            End If


            'Datentransfer: Standortparameterberechnung
            set_location_params_dll()

            ret.fd(0, 525600) = 0

            Try
                'dll-calculation
                calculate_x()
                'disaggregation
                ktmin_gen3()
                diffuse_dirint()

            Catch exx As Exception
                If IsNumeric(exx.Message) Then
                    ret.fd(0, 525600) = Fix(exx.Message)
                Else
                    ret.fd(0, 525600) = -999
                End If
            End Try

            Dim dhmixx As Single

            j = -1
            For k = 0 To 11

                'Kopieren der Daten in ret
                dpm = DaysPerMonth(k)
                For dofm = 0 To dpm - 1

                    dofy = dofm + tnr(k + 1, sy(k + 1))
                    SetDay(dofy)

                    For hi = 0 To 23

                        'Vorhersagen berechnen f&uuml;r  Temperatur
                        Dim to_tp1 As Single
                        Dim ta_tm1 As Single
                        ' Same neighbour rules as in the 10-minute service, for temperature only.
                        If hi < 23 Then
                            'current day
                            to_tp1 = ta(dofy, hi + 1)
                        Else
                            'naechster Tag
                            If (dofy < 365) Then
                                to_tp1 = ta(dofy + 1, 0)
                            Else
                                to_tp1 = ta(dofy, hi)
                            End If
                        End If
                        If hi > 0 Then
                            'current day
                            ta_tm1 = ta(dofy, hi - 1)
                        Else
                            'vortags
                            If (dofy > 0) Then
                                ta_tm1 = ta(dofy - 1, 23)
                            Else
                                ta_tm1 = ta(dofy, hi)
                            End If
                        End If

                        For i = 0 To 59

                            SetHour(hi + i / 60, False)

                            ' Only with the sun above the horizon, which also keeps the division
                            ' away from zero and negative sines.
                            If sinhs > 0 Then
                                ' Global minus diffuse, divided by the sine of the solar
                                ' elevation. Example: 600 - 100 = 500 over sinhs 0.5 gives 1000
                                ' W/sqm. The difference is rounded to a whole Int16 first. A value
                                ' outside the Int16 range throws, and the outer Catch then returns
                                ' the partly filled result.
                                dhmixx = (ghmi(dofy, hi * 60 + i) - dhmi(dofy, hi * 60 + i)) / sinhs

                            Else

                                dhmixx = 0
                            End If

                            Dim to_t As Single
                            If i >= 30 Then
                                to_t = CSng(((i - 30) / 60) * (to_tp1 - ta(dofy, hi)) + ta(dofy, hi))
                            Else
                                to_t = CSng(((i - 30) / 60) * (ta(dofy, hi) - ta_tm1) + ta(dofy, hi))
                            End If


                            ' j ends at 525599, so the loop never writes column 525600.
                            j = j + 1
                            ret.fd(0, j) = dhmixx 'W/sqm
                            ret.fd(1, j) = to_t 'degC

                        Next

                    Next

                Next

            Next

            ' Written into the spare last column, next to the status in row 0.
            ret.fd(1, 525600) = ghi(12)
            Return ret

        Catch ex2 As Exception
            Return ret

        End Try


    End Function


End Module
