Option Strict Off
Option Explicit On

Imports System.Math
Imports System.IO

Partial Public Module mnd_module1



    ''' <summary>DLL-Export der Funktionen</summary>
    ''' <param name="lat">Breite</param>
    ''' <param name="lon">Laenge</param>
    ''' <param name="alt">H&#246;he</param>
    ''' <param name="tzone">Zeitzone</param>
    ''' <param name="lage">Lage des Ortes (1 = westlich, 0 = &#246;stlich der Zeitzone)</param>
    ''' <param name="datapath">Pfad der Housingdatei</param>
    ''' <param name="outpath">Pfad der Datei, die die ausgew&#228;hlte Horizontlinie enth&#228;lt,sonst leer</param>
    ''' <param name="horname">leer, 'auto' oder  'Stadtname'</param>
    ''' <param name="period_TTX">0 = 1961-1990, 1 = 2000-2009</param>
    ''' <param name="period_GHX">0 = 1981-1990, 1 = 1986-2005</param>
    ''' <param name="Ta_WiMoX">Offset f&#252;r Ta Wintermonate</param>
    ''' <param name="Ta_SoMoX">Offset f&#252;r Ta Sommermonate</param>
    ''' <param name="Gh_WiMoX">Offset f&#252;r Gh Wintermonate</param>
    ''' <param name="Gh_SoMoX">Offset f&#252;r Gh Sommermonate</param>
    ''' <param name="Ta_extrX">Offset f&#252;r Ta Temperaturextrema (negativ => weniger extreme, positiv => extremere Verh&#228;ltnisse)</param>
    ''' <param name="gh_extrX">Offset f&#252;r Ta Temperaturextrema (negativ => weniger extreme, positiv => extremere Verh&#228;ltnisse)</param>
    ''' <param name="Ta_yearX">Offset f&#252;r Ta</param>
    ''' <param name="Gh_yearX">Offset f&#252;r Gh</param>
    ''' <param name="randomseedX">Start-Parameter f&#252;r das Zufallsgenerator-Array (MonteCarloSimulation)</param>
    ''' <returns>stuendliche Klimadatenreihe</returns>
    ''' <remarks>liefert Datenreihe als Array</remarks>
    Private Function get_meteo_etu(ByVal lat As Single, ByVal lon As Single, ByVal alt As Single, ByVal tzone As Single, ByVal lage As Short, ByVal datapath As String, ByVal outpath As String,
                           ByVal horname As String, ByVal period_TTX As Short, ByVal period_GHX As Short, ByVal Ta_WiMoX As Short, ByVal Ta_SoMoX As Short, ByVal Gh_WiMoX As Short, ByVal Gh_SoMoX As Short, ByVal Ta_extrX As Short, ByVal gh_extrX As Short,
                           ByVal Ta_yearX As Short, ByVal Gh_yearX As Short, ByVal randomseedX As Short) As mnd_class1.f8762_15s

        'everything here has to be done once per location/parametrisation

        Dim f8762_nw As New mnd_class1.f8762_15s 'returned array of hourly results
        Dim k, p As Long
        Dim monthacc As Short
        Dim tl As Single


        'set defined parameters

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

        Try
            'most importantly initialize, so nothing from former run remains
            f8762_nw.Initialize()
            ' Every cell starts at -999, the marker for no value. Cells never written later keep
            ' it, such as hourly column 4 and column 13 of row 8761.
            For k = 0 To 14
                For p = 0 To 8761
                    f8762_nw.fd(k, p) = -999
                Next
            Next

            datadir = datapath
            outputdir = outpath

            'locate and read HOUSING Database

            If userdir = "" Then userdir = datapath
            ' userdir keeps its value from an earlier call and is only filled when empty. The file
            ' name is appended without a separator, so the directory needs a trailing one:
            ' "C:\data\" gives "C:\data\dat2010pw.mdb", but "C:\data" gives
            ' "C:\datadat2010pw.mdb". When the file is missing, status 12 is returned and every
            ' hourly cell keeps -999.
            If Not File.Exists(userdir & "dat2010pw.mdb") Then
                f8762_nw.fd(0, 8761) = 12
                Return f8762_nw
            End If

            latitude = lat
            longitude = lon
            altitude = alt
            ' An altitude of -999 or below means unknown, and it is then looked up from the
            ' coordinates.
            If altitude <= -999.0F Then
                altitude = Get_Altitude(latitude, longitude)
            End If
            ' A zone of -12 or above is taken as given. A smaller value such as -99 makes the zone
            ' be computed from the coordinates.
            If tzone >= -12 Then
                IZzoneProv = tzone
            Else
                IZZone = calc_timezone(datadir, latitude, longitude)
                IZzoneProv = IZZone
            End If
            lokalProv = lage
            SIndexProv = SIndex
            STypProv = STyp
            RandomSeed = randomseedX
            'defaults 

            Monatsname_dll()
            DayNrofMonth_dll()

            FlAziDeg = 0
            FlNeigDeg = 0
            check_orientation()

            tl = TLxx_lr(datadir, 12, latitude, longitude)

            scenX = 0

            ' Selectors outside 0..1 fall back to 1, the later reference period in each case.
            If (period_GHX >= 0) And (period_GHX <= 1) Then
                Period_AdaptionR = period_GHX
            Else
                Period_AdaptionR = 1 ' default value
            End If
            If (period_TTX >= 0) And (period_TTX <= 1) Then
                Period_Adaption = period_TTX
            Else
                Period_Adaption = 1 ' default value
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

            ' besser in der Parametervorbereitung erledigt ...
            If yearx Mod 4 = 0 Then
                For k = 0 To 13
                    sy(k) = 1
                Next
            Else
                ' With yearx = 2005 as set above, 2005 Mod 4 = 1, so this branch sets every sy
                ' entry to 0. The hour loop must then end at row 8759 (365 × 24 = 8760 hours), so
                ' that rows 8760 and 8761 stay free for the trailer data.
                For k = 0 To 13
                    sy(k) = 0
                Next
            End If

            'set_Location_Params applies the external parameters provided to the station names, hours of sun etc.

            set_location_params_dll()

            ' An empty name or "-999" applies no horizon, and "auto" computes one. Any other text
            ' is treated as a file name and appended to outputdir without a separator.
            If horname.Length > 0 Then
                If horname = "auto" Then
                    calc_horizonline()
                ElseIf horname <> "-999" Then 'use of file selected before by windows open dialogue
                    HoriChoose(outputdir & horname)
                End If
            End If

            f8762_nw.fd(0, 8761) = 0 ' "no error"
            Try
                'an exception raised during calculate_x is turned into an error code visible to the caller
                calculate_x()
            Catch ex As Exception
                ' The exception message is read as a number and truncated toward zero ("12.7"
                ' gives 12, "-3.5" gives -3). It becomes the status in column 0 of row 8761, which
                ' stays 0 only when calculate_x returns normally.
                If IsNumeric(ex.Message) Then
                    f8762_nw.fd(0, 8761) = Fix(ex.Message)
                Else
                    f8762_nw.fd(0, 8761) = -999
                End If
                Exit Try
            End Try


            ' Starting at -1 makes the first increment write row 0.
            k = -1
            For monthacc = 0 To 11
                'Bestimmung der monatlichen Tage
                dpm = DaysPerMonth(monthacc)
                For dofm = 0 To dpm - 1
                    ' dofy adds the day within the month to the month start taken from tnr, in the
                    ' column chosen by sy.
                    dofy = dofm + tnr(monthacc + 1, sy(monthacc + 1))

                    For hi = 0 To 23
                        k = k + 1

                        f8762_nw.fd(0, k) = bew(dofy, hi)
                        f8762_nw.fd(1, k) = dd(dofy, hi)
                        f8762_nw.fd(2, k) = ff(dofy, hi)
                        ' Column 3 is the same wind speed scaled by 0.97, so 5.0 becomes 4.85.
                        f8762_nw.fd(3, k) = ff(dofy, hi) * 0.97
                        f8762_nw.fd(4, k) = -999 '-bedeckung
                        f8762_nw.fd(5, k) = ppt(dofy, hi)
                        f8762_nw.fd(6, k) = prs(dofy, hi)
                        f8762_nw.fd(7, k) = ta(dofy, hi)
                        f8762_nw.fd(8, k) = rh(dofy, hi)

                        f8762_nw.fd(9, k) = bkz(dofy, hi)
                        ' The diffuse series written to column 10 depends on SHF, which is
                        ' reported to the caller in column 14 of row 8761.
                        If SHF = True Then
                            f8762_nw.fd(10, k) = Dkh(dofy, hi)
                        Else
                            f8762_nw.fd(10, k) = dh(dofy, hi)
                        End If

                        f8762_nw.fd(11, k) = ghlum(dofy, hi)
                        f8762_nw.fd(12, k) = iru(dofy, hi)
                        f8762_nw.fd(13, k) = ird(dofy, hi)

                        ' Unlike the other columns, snt is read by the running hour index k, not
                        ' by day and hour.
                        f8762_nw.fd(14, k) = snt(k)
                    Next
                Next
            Next

            'Hours for month 12 are set to yearly mean values as plausible surrogates
            'hours of radiation are applied with respect to the periods they hold for radiation
            'hours of temperature are applied with respect to the periods they hold for temperature

            If Period_Adaption = 0 Then
                ' Row 8760 holds the reference years, with columns 0–1 for temperature and 2–3 for
                ' radiation. Columns 0–1 follow Period_Adaption, columns 2–3 the radiation period.
                f8762_nw.fd(0, 8760) = 1961
                f8762_nw.fd(1, 8760) = 1990
                f8762_nw.fd(2, 8760) = beginnPG
                f8762_nw.fd(3, 8760) = endPG
            Else
                f8762_nw.fd(0, 8760) = 2000
                f8762_nw.fd(1, 8760) = 2009
                f8762_nw.fd(2, 8760) = beginnPG
                f8762_nw.fd(3, 8760) = endPG
            End If

            ' Row 8761 holds the status in column 0 and yearly values from index 12 of the monthly
            ' arrays in columns 1 to 12. Column 13 is never written and keeps -999.
            f8762_nw.fd(1, 8761) = bgi(12)
            f8762_nw.fd(2, 8761) = ddi(12)
            f8762_nw.fd(3, 8761) = ffi(12)
            f8762_nw.fd(4, 8761) = ppi(12)
            f8762_nw.fd(5, 8761) = rri(12)
            f8762_nw.fd(6, 8761) = tti(12)
            f8762_nw.fd(7, 8761) = rhi(12)
            f8762_nw.fd(8, 8761) = bkmonth(12)
            ' This uses the same SHF choice as hourly column 10, so the yearly value belongs to
            ' the same diffuse series.
            If SHF = True Then
                f8762_nw.fd(9, 8761) = dhhmonth(12)
            Else
                f8762_nw.fd(9, 8761) = DhMonth(12)
            End If
            f8762_nw.fd(10, 8761) = ghlumm(12)
            f8762_nw.fd(11, 8761) = irumon(12)
            f8762_nw.fd(12, 8761) = irdmon(12)
            ' The Boolean SHF is stored as a number: True gives -1 and False gives 0. It tells the
            ' caller whether column 10 holds Dkh or dh.
            f8762_nw.fd(14, 8761) = SHF


            get_meteo_etu = f8762_nw

        Catch ex As Exception
            ' Any other exception returns the array as far as it was filled. Unwritten cells keep
            ' -999, and the status can still read 0 if the failure came after it was set.
            get_meteo_etu = f8762_nw
        End Try
    End Function


    ''' <summary>DLL-Export der Funktionen</summary>
    ''' <param name="lat">Breite</param>
    ''' <param name="lon">Laenge</param>
    ''' <param name="alt">H&#246;he</param>
    ''' <param name="tzone">Zeitzone</param>
    ''' <param name="lage">Lage des Ortes (1 = westlich, 0 = &#246;stlich der Zeitzone)</param>
    ''' <param name="datapath">Pfad der Housingdatei</param>
    ''' <param name="outpath">Pfad der Datei, die die ausgew&#228;hlte Horizontlinie enth&#228;lt,sonst leer</param>
    ''' <param name="horname">leer, 'auto' oder  'Stadtname'</param>
    ''' <param name="period_TTX">0 = 1961-1990, 1 = 2000-2009</param>
    ''' <param name="period_GHX">0 = 1981-1990, 1 = 1986-2005</param>
    ''' <param name="Ta_WiMoX">Offset f&#252;r Ta Wintermonate</param>
    ''' <param name="Ta_SoMoX">Offset f&#252;r Ta Sommermonate</param>
    ''' <param name="Gh_WiMoX">Offset f&#252;r Gh Wintermonate</param>
    ''' <param name="Gh_SoMoX">Offset f&#252;r Gh Sommermonate</param>
    ''' <param name="Ta_extrX">Offset f&#252;r Ta Temperaturextrema (negativ => weniger extreme, positiv => extremere Verh&#228;ltnisse)</param>
    ''' <param name="gh_extrX">Offset f&#252;r Ta Temperaturextrema (negativ => weniger extreme, positiv => extremere Verh&#228;ltnisse)</param>
    ''' <param name="Ta_yearX">Offset f&#252;r Ta</param>
    ''' <param name="Gh_yearX">Offset f&#252;r Gh</param>
    ''' <returns>stuendliche Klimadatenreihe</returns>
    ''' <remarks></remarks>
    Private Function get_meteo_etu3(ByVal lat As Single, ByVal lon As Single, ByVal alt As Single, ByVal tzone As Single, ByVal lage As Short, ByVal datapath As String, ByVal outpath As String,
                          ByVal horname As String, ByVal period_TTX As Short, ByVal period_GHX As Short, ByVal Ta_WiMoX As Short, ByVal Ta_SoMoX As Short, ByVal Gh_WiMoX As Short, ByVal Gh_SoMoX As Short, ByVal Ta_extrX As Short, ByVal gh_extrX As Short,
                          ByVal Ta_yearX As Short, ByVal Gh_yearX As Short) As mnd_class1.f26282_15s 'Datenreihe als Array (mit CODE-Spalte)

        'everything here has to be done once per location/parametrisation

        Dim emf_f8762_nw As New mnd_class1.f26282_15s 'returned array of hourly results
        Dim i, j, k, p As Long
        Dim monthacc As Short
        Dim tl As Single
        'set defined parameters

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
        RandomSeed = 0
        yearx = 2005
        IZRMProv = -30
        gen_variante = 8
        option_tmy3 = False


        Try
            'most importantly initialize, so nothing from former run remains
            emf_f8762_nw.Initialize()

            For k = 0 To 14
                For p = 0 To 26281
                    emf_f8762_nw.fd(k, p) = -999
                Next
            Next

            datadir = datapath
            outputdir = outpath

            'locate and read HOUSING Database
            If userdir = "" Then userdir = datapath
            If Not File.Exists(userdir & "dat2010pw.mdb") Then
                emf_f8762_nw.fd(0, 26281) = 12
                Return emf_f8762_nw
            End If

            latitude = lat
            longitude = lon
            altitude = alt
            If altitude <= -999.0F Then
                altitude = Get_Altitude(latitude, longitude)
            End If
            If tzone >= -12 Then
                IZzoneProv = tzone
            Else
                IZZone = calc_timezone(datadir, latitude, longitude)
                IZzoneProv = IZZone
            End If
            lokalProv = lage
            SIndexProv = SIndex
            STypProv = STyp
            'defaults 

            Monatsname_dll()
            DayNrofMonth_dll()

            FlAziDeg = 0
            FlNeigDeg = 0
            check_orientation()

            tl = TLxx_lr(datadir, 12, latitude, longitude)

            scenX = 0

            If (period_GHX >= 0) And (period_GHX <= 1) Then
                Period_AdaptionR = period_GHX
            Else
                Period_AdaptionR = 1 ' default value
            End If
            If (period_TTX >= 0) And (period_TTX <= 1) Then
                Period_Adaption = period_TTX
            Else
                Period_Adaption = 1 ' default value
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

            ' besser in der Parametervorbereitung erledigt ...
            If yearx Mod 4 = 0 Then
                For k = 0 To 13
                    sy(k) = 1
                Next
            Else
                For k = 0 To 13
                    sy(k) = 0
                Next
            End If

            'set_Location_Params applies the external parameters provided to the station names, hours of sun etc.

            set_location_params_dll()

            If horname.Length > 0 Then
                If horname = "auto" Then
                    calc_horizonline()
                ElseIf horname <> "-999" Then 'use of file selected before by windows open dialogue
                    HoriChoose(outputdir & horname)
                End If
            End If

            ' The status is set to 0 before the three runs and stays 0 only if every run finishes.
            emf_f8762_nw.fd(0, 26281) = 0

            Try
                'an exception raised during calculate_x is turned into an error code visible to the caller
                j = -1
                ' Three runs of 8760 hours fill rows 0 to 26279 (3 × 8760 = 26280). Row 26280 is
                ' left for the period years and row 26281 for the status and yearly values.
                For i = 0 To 2

                    ' Seeds 1, 2 and 3 make the three runs differ. This variant takes no seed from
                    ' the caller, and the RandomSeed = 0 set above is overwritten before each
                    ' calculation.
                    RandomSeed = i + 1
                    calculate_x()
                    Dim datensatz As Integer = -1
                    For monthacc = 0 To 11
                        'Bestimmung der monatlichen Tage
                        dpm = DaysPerMonth(monthacc)
                        For dofm = 0 To dpm - 1
                            dofy = dofm + tnr(monthacc + 1, sy(monthacc + 1))

                            For hi = 0 To 23
                                j = j + 1
                                datensatz = datensatz + 1

                                emf_f8762_nw.fd(0, j) = bew(dofy, hi)
                                emf_f8762_nw.fd(1, j) = dd(dofy, hi)
                                emf_f8762_nw.fd(2, j) = ff(dofy, hi)
                                emf_f8762_nw.fd(3, j) = ff(dofy, hi) * 0.97
                                emf_f8762_nw.fd(4, j) = -999 '-bedeckung
                                emf_f8762_nw.fd(5, j) = ppt(dofy, hi)
                                emf_f8762_nw.fd(6, j) = prs(dofy, hi)
                                emf_f8762_nw.fd(7, j) = ta(dofy, hi)
                                emf_f8762_nw.fd(8, j) = rh(dofy, hi)
                                emf_f8762_nw.fd(9, j) = bkz(dofy, hi)
                                If SHF = True Then
                                    emf_f8762_nw.fd(10, j) = Dkh(dofy, hi)
                                Else
                                    emf_f8762_nw.fd(10, j) = dh(dofy, hi)
                                End If


                                emf_f8762_nw.fd(11, j) = ghlum(dofy, hi)
                                emf_f8762_nw.fd(12, j) = iru(dofy, hi)
                                emf_f8762_nw.fd(13, j) = ird(dofy, hi)

                                ' snt is indexed by the hour within the current run, not by j. In
                                ' the second run the first hour has j = 8760 but datensatz = 0.
                                emf_f8762_nw.fd(14, j) = snt(datensatz)
                            Next

                        Next
                    Next
                Next

            Catch ex As Exception
                ' The message becomes the status code here too. The catch leaves the whole run
                ' loop, so runs already copied keep their rows, while the failing run and any
                ' later run stay at -999.
                If IsNumeric(ex.Message) Then
                    emf_f8762_nw.fd(0, 26281) = Fix(ex.Message)
                Else
                    emf_f8762_nw.fd(0, 26281) = -999
                End If
                Exit Try
            End Try

            'Hours for month 12 are set to yearly mean values as plausible surrogates
            'hours of radiation are applied with respect to the periods they hold for radiation
            'hours of temperature are applied with respect to the periods they hold for temperature

            If Period_Adaption = 0 Then
                emf_f8762_nw.fd(0, 26280) = 1961
                emf_f8762_nw.fd(1, 26280) = 1990
                emf_f8762_nw.fd(2, 26280) = beginnPG
                emf_f8762_nw.fd(3, 26280) = endPG
            Else
                emf_f8762_nw.fd(0, 26280) = 2000
                emf_f8762_nw.fd(1, 26280) = 2009
                emf_f8762_nw.fd(2, 26280) = beginnPG
                emf_f8762_nw.fd(3, 26280) = endPG
            End If

            emf_f8762_nw.fd(1, 26281) = bgi(12)
            emf_f8762_nw.fd(2, 26281) = ddi(12)
            emf_f8762_nw.fd(3, 26281) = ffi(12)
            emf_f8762_nw.fd(4, 26281) = ppi(12)
            emf_f8762_nw.fd(5, 26281) = rri(12)
            emf_f8762_nw.fd(6, 26281) = tti(12)
            emf_f8762_nw.fd(7, 26281) = rhi(12)
            emf_f8762_nw.fd(8, 26281) = bkmonth(12)
            If SHF = True Then
                emf_f8762_nw.fd(9, 26281) = dhhmonth(12)
            Else
                emf_f8762_nw.fd(9, 26281) = DhMonth(12)
            End If
            emf_f8762_nw.fd(10, 26281) = ghlumm(12)
            emf_f8762_nw.fd(11, 26281) = irumon(12)
            emf_f8762_nw.fd(12, 26281) = irdmon(12)
            emf_f8762_nw.fd(14, 26281) = SHF

            get_meteo_etu3 = emf_f8762_nw

        Catch ex As Exception
            get_meteo_etu3 = emf_f8762_nw
        End Try
    End Function

    ''' <summary>DLL-Export der Funktionen</summary>
    ''' <param name="lat">Breite</param>
    ''' <param name="lon">Laenge</param>
    ''' <param name="alt">H&#246;he</param>
    ''' <param name="tzone">Zeitzone</param>
    ''' <param name="lage">Lage des Ortes (1 = westlich, 0 = &#246;stlich der Zeitzone)</param>
    ''' <param name="datapath">Pfad der Housingdatei</param>
    ''' <param name="option_tmy3x">true oder false</param>
    ''' <param name="randomseedX">Start-Parameter f&#252;r das Zufallsgenerator-Array (MonteCarloSimulation)</param>
    ''' <returns>stuendliche Klimadatenreihe</returns>
    ''' <remarks>Datenreihe wird &#252;ber Schnittstelle geschrieben (Shared Memory)</remarks>
    Private Function get_meteo_pvd(ByVal lat As Single, ByVal lon As Single, ByVal alt As Single, ByVal tzone As Single, ByVal lage As Short, ByVal datapath As String, ByVal option_tmy3x As Boolean, ByVal randomseedx As Short)

        'everything here has to be done once per location/parametrisation
        'set defined parameters

        timesys = 0
        SHHIF = False
        SIndex = 0
        SName = "hott"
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
        outputdir = datadir
        horiname = ""
        ' Both period selectors are fixed to 1, matching the reference years set further down.
        Period_Adaption = 1
        Period_AdaptionR = 1

        Dim f8762_6prov As New mnd_class1.f8762_6s
        Dim k, p As Long
        Dim monthacc As Short
        Dim tl As Single

        Try

            f8762_6prov.Initialize()
            ' All six columns start at -999, so cells not written later keep the no-value marker.
            For k = 0 To 5
                For p = 0 To 8761
                    f8762_6prov.fd(k, p) = -999
                Next
            Next

            option_tmy3 = option_tmy3x

            datadir = datapath
            If userdir = "" Then userdir = datapath
            RandomSeed = randomseedx

            'locate and read HOUSING Database
            If Not File.Exists(userdir & "dat2010pw.mdb") Then
                f8762_6prov.fd(0, 8761) = 12
                Return f8762_6prov
            End If

            latitude = lat
            longitude = lon
            altitude = alt
            If altitude <= -999.0F Then
                altitude = Get_Altitude(latitude, longitude)
            End If
            If tzone >= -12 Then
                IZzoneProv = tzone
            Else
                IZZone = calc_timezone(datadir, latitude, longitude)
                IZzoneProv = IZZone
            End If
            lokalProv = lage
            SIndexProv = SIndex
            STypProv = STyp
            'defaults 

            Monatsname_dll()
            DayNrofMonth_dll()

            FlAziDeg = 0
            FlNeigDeg = 0
            check_orientation()

            tl = TLxx_lr(datadir, 12, latitude, longitude)

            scenX = 0
            beginnPT = 2000
            endPT = 2009
            beginnPG = 1986
            endPG = 2005
            ' All offsets are reset to 0 here, so values left by an earlier call of another entry
            ' point do not carry over into this variant.
            Ta_WiMo = 0
            Ta_SoMo = 0
            Gh_WiMo = 0
            Gh_SoMo = 0
            Ta_extr = 0
            gh_extr = 0
            Ta_year = 0
            Gh_year = 0

            ' besser in der Parametervorbereitung erledigt ...
            If yearx Mod 4 = 0 Then

                For k = 0 To 13
                    sy(k) = 1
                Next
            Else

                For k = 0 To 13
                    sy(k) = 0
                Next
            End If

            set_location_params_dll()


            ' The hourly copy below runs whether or not calculate_x fails, so callers check this
            ' status before using the rows.
            f8762_6prov.fd(0, 8761) = 0
            Try
                calculate_x()
            Catch ex As Exception
                If IsNumeric(ex.Message) Then
                    f8762_6prov.fd(0, 8761) = Fix(ex.Message)
                Else
                    f8762_6prov.fd(0, 8761) = -999
                End If
                Exit Try
            End Try

            Dim datensatz As Integer = -1
            For monthacc = 0 To 11
                'Bestimmung der monatlichen Tage
                dpm = DaysPerMonth(monthacc)
                For dofm = 0 To dpm - 1
                    dofy = dofm + tnr(monthacc + 1, sy(monthacc + 1))

                    For hi = 0 To 23
                        datensatz = datensatz + 1

                        ' Columns 0 to 5 hold Gh, Bm, dh, ta, ff and albedo for each hour.
                        f8762_6prov.fd(0, datensatz) = Gh(dofy, hi)
                        f8762_6prov.fd(1, datensatz) = Bm(dofy, hi)
                        f8762_6prov.fd(2, datensatz) = dh(dofy, hi)
                        f8762_6prov.fd(3, datensatz) = ta(dofy, hi)
                        f8762_6prov.fd(4, datensatz) = ff(dofy, hi)
                        f8762_6prov.fd(5, datensatz) = albedo(dofy, hi)

                    Next
                Next
            Next

            'Stunden fuer Strahlung werden passend zu Strahlungsperiode gesetzt
            'Stunden fuer Temperatur werden passend zu Temperaturperiode gesetzt

            If Period_Adaption = 0 Then
                f8762_6prov.fd(0, 8760) = 1961  'hist. Periode Temperatur
                f8762_6prov.fd(1, 8760) = 1990  'hist. Periode Temperatur
                f8762_6prov.fd(2, 8760) = 1961  'hist. Periode Temperatur
                f8762_6prov.fd(3, 8760) = 1990  'hist. Periode Temperatur
            Else
                f8762_6prov.fd(0, 8760) = 2000  'aktuelle Periode Temperatur
                f8762_6prov.fd(1, 8760) = 2009  'aktuelle Periode Temperatur
                f8762_6prov.fd(2, 8760) = 1986  'aktuelle Strahlung
                f8762_6prov.fd(3, 8760) = 2005  'aktuelle Strahlung
            End If

            ' Yearly values sit one column to the right of their hourly series, because column 0
            ' of this row holds the status. For example, hourly Gh is in column 0 and yearly ghi
            ' in column 1. Albedo has no yearly value.
            f8762_6prov.fd(1, 8761) = ghi(12)
            f8762_6prov.fd(2, 8761) = BmMonth(12)
            f8762_6prov.fd(3, 8761) = DhMonth(12)
            f8762_6prov.fd(4, 8761) = tti(12)
            f8762_6prov.fd(5, 8761) = ffi(12)

            Return f8762_6prov

        Catch ex As Exception
            get_meteo_pvd = f8762_6prov
        End Try
    End Function


End Module
