' Builds test weather data for a given site. Each public function first resets the shared
' calculation settings to a fixed 2005 non-leap-year configuration and checks that dat2010pw.mdb
' exists under userdir. It then sets position, altitude and time zone, runs the main calculation
' and copies the results into a two-row array. Slot 0 of the first row carries a status code: 12
' when the database file is missing, 0 on success, or the numeric exception message from the
' calculation. Every slot that is not filled stays -999, the missing-value marker, and some filled
' slots are overwritten with it.
Imports System.Data.OleDb
Imports System.Math
Imports System.IO

Module mnd_module_spec
    ''' <summary>
    ''' Module-private year bounds, 2000 to 2009 and 1986 to 2005, which each function assigns just
    ''' before calling set_location_params_dll.
    ''' </summary>
    Private beginnPT, beginnPG, endPT, endPG As Int16

    ''' <summary>
    ''' Returns 8761 slots per row: slot 0 holds the status, and slots 1 to 8760 hold the hours of
    ''' the year, row 0 from Gh and row 1 from Ta. All settings are written to shared state, so a
    ''' call can be affected by earlier calls; for example, userdir keeps its value once it has been
    ''' set.
    ''' </summary>
    Public Function get_meteo_test_h(ByVal lat As Single, ByVal lon As Single, ByVal alt As Single, ByVal tzone As Single, ByVal datapath As String) As mnd_class1.f8761_2s

        Dim i, j As Long
        Dim m, iz As Int16
        Dim anfr As New mnd_class1.f8761_2s

        option_tmy3 = False

        iz = 0
        timesys = 0 'Ausgabe in Sonnenzeit
        SHHIF = False 'kein spezifischer Vorort
        SIndex = 0
        SName = "test"
        Fix_Albedo = -999.0
        STyp = 5 'berechnete meteor. Werte aus 2005
        Formattyp = 1     'Ausgabeformat mit vollen 8760 Stunden

        TL_varied = True
        Tilt_model = 0
        diffuse_model = 0

        tempvariante = 0
        yearx = 2005

        IZRMProv = -30 'für Teheran
        gen_variante = 1  'Standard
        outputdir = datadir

        Period_Adaption = 1
        Period_AdaptionR = 1

        Try
            ' Array initialisieren
            anfr.Initialize()
            ' Both rows, slots 0 to 8760, start at -999, so any slot the code below does not reach
            ' reads as missing, including fd(1, 0), which never receives a status.
            For i = 0 To 1
                For j = 0 To 8760
                    anfr.fd(i, j) = -999
                Next
            Next

            datadir = datapath

            ' userdir is defaulted only when empty, so a value set earlier is kept, and the
            ' database check then uses it rather than datapath.
            If userdir = "" Then userdir = datapath
            outputdir = datadir
            ' Without the database file no calculation is attempted, and status 12 is returned
            ' with all data slots still at -999.
            If File.Exists(userdir + "dat2010pw.mdb") = False Then
                anfr.fd(0, 0) = 12
                Return anfr
            End If

            ' Arrays, Konstanten und Funktionen
            Monatsname_dll()
            DayNrofMonth_dll()

            latitude = CSng(lat)
            longitude = CSng(lon)
            altitude = CSng(alt)
            ' An altitude of -999 or lower is treated as unknown and replaced by the value
            ' Get_Altitude gives for the coordinates.
            If altitude <= -999 Then altitude = Get_Altitude(latitude, longitude)

            ' A tzone below -12 requests a lookup: calc_timezone derives the zone from the
            ' coordinates and stores it in both IZZone and IZzoneProv. Otherwise the given value
            ' is used directly.
            If tzone >= -12 Then
                IZzoneProv = CSng(tzone)
            Else
                IZZone = calc_timezone(datadir, latitude, longitude)
                IZzoneProv = IZZone
            End If

            lokalProv = iz

            SHHIF = False 'kein spezifischer Vorort
            timesys = 0 'Ausgabe in Sonnenzeit
            FlAziDeg = 0 ' Azimutwinkel der Flaeche
            FlNeigDeg = 0 ' Neigungswinkel 

            ' A horizontal surface, with azimuth and tilt both 0, is set before check_orientation
            ' checks them.
            check_orientation()     ' Azimut und Neigung überprüfen

            ' Bestimmen des Verschmutzungsfaktors
            gen_variante = 1
            tempvariante = 0
            Fix_Albedo = -999.0

            'correct estimation
            TL_varied = True
            'calculate Linke Turbidity
            Dim slbd As Single = TLxx_lr(datadir, 12, latitude, longitude)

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

            ' yearx is 2005 here, and 2005 Mod 4 = 1, so every entry of sy is 0 and the non-leap
            ' day numbers from tnr are used below.
            If yearx Mod 4 = 0 Then  ' Schaltjahr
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

            ' Runs after all the shared settings above have been assigned; calculate_xs then works
            ' on that state.
            set_location_params_dll()

            ' The status is set to 0 before the calculation, so it stays 0 only when calculate_xs
            ' returns without throwing.
            anfr.fd(0, 0) = 0
            Try
                calculate_xs()
            Catch ex As Exception
                ' The status code is the exception message read as a number. A non-numeric message
                ' gives the status -999.
                If IsNumeric(ex.Message) Then anfr.fd(0, 0) = Fix(ex.Message) Else anfr.fd(0, 0) = -999
            End Try

            ' j counts hours across the year. It starts at 0 and is raised before each write, so
            ' the first hour lands in slot 1 and, with 365 days of 24 hours, the last lands in
            ' slot 8760.
            j = 0
            For m = 0 To 11
                dpm = DaysPerMonth(m) 'gibt Anzahl der Tage pro Monat aus      

                For dofm = 0 To dpm - 1                           'math. Monat
                    dofy = dofm + tnr(m + 1, sy(m + 1))    'dofm + tnr(Monat,Schaltjahr) = day of year, tnr: Tagesnummer pro Monat

                    For hi = 0 To 23
                        j = j + 1
                        anfr.fd(0, j) = Gh(dofy, hi)
                        anfr.fd(1, j) = Ta(dofy, hi)
                    Next
                    ' bei Fehlstunden
                    If dofy Mod 9 = 0 Then
                        ' Days whose day number is a multiple of 9, such as 9, 18 or 27, are
                        ' rewritten: j steps back 24 to the first slot of the day, and the loop
                        ' overwrites the just-copied values in both rows with -999, leaving j
                        ' where it was.
                        j = j - 24
                        For hi = 0 To 23
                            j = j + 1
                            anfr.fd(0, j) = -999.0
                            anfr.fd(1, j) = -999.0
                        Next
                    End If

                Next
            Next

            Return anfr
        Catch ex As Exception
            ' Any other error returns the array as far as it was filled; the status may read 0 or
            ' -999, and untouched slots stay -999.
            Return anfr
        End Try

    End Function
    ''' <summary>
    ''' Same setup as the hourly function, but returns 14 slots per row: slot 0 is the status, and
    ''' slots 1 to 13 take ghi and tti entries 0 to 12.
    ''' </summary>
    Public Function get_meteo_test_mon(ByVal lat As Single, ByVal lon As Single, ByVal alt As Single, ByVal tzone As Single, ByVal datapath As String) As mnd_class1.f14_2s


        Dim i, j As Long
        Dim m, iz As Int16
        Dim anfr As New mnd_class1.f14_2s

        option_tmy3 = False

        iz = 0
        timesys = 0 'Ausgabe in Sonnenzeit
        SHHIF = False 'kein spezifischer Vorort
        SIndex = 0
        SName = "test"
        Fix_Albedo = -999.0
        STyp = 5 'berechnete meteor. Werte aus 2005
        Formattyp = 1     'Ausgabeformat mit vollen 8760 Stunden

        TL_varied = True
        Tilt_model = 0
        diffuse_model = 0

        tempvariante = 0
        yearx = 2005

        IZRMProv = -30 'für Teheran
        gen_variante = 1  'Standard

        Period_Adaption = 1
        Period_AdaptionR = 1

        Try
            ' Array initialisieren
            anfr.Initialize()
            For i = 0 To 1
                For j = 0 To 13
                    anfr.fd(i, j) = -999
                Next
            Next

            datadir = datapath

            If userdir = "" Then userdir = datapath
            outputdir = datadir
            If File.Exists(userdir + "dat2010pw.mdb") = False Then
                anfr.fd(0, 0) = 12
                Return anfr
            End If

            ' Arrays, Konstanten und Funktionen
            Monatsname_dll()
            DayNrofMonth_dll()


            latitude = CSng(lat)
            longitude = CSng(lon)
            altitude = CSng(alt)
            If altitude <= -999 Then altitude = Get_Altitude(latitude, longitude)

            If tzone >= -12 Then
                IZzoneProv = CSng(tzone)
            Else
                IZZone = calc_timezone(datadir, latitude, longitude)
                IZzoneProv = IZZone
            End If

            lokalProv = iz

            SHHIF = False 'kein spezifischer Vorort
            timesys = 0 'Ausgabe in Sonnenzeit
            FlAziDeg = 0 ' Azimutwinkel der Flaeche
            FlNeigDeg = 0 ' Neigungswinkel 

            check_orientation()     ' Azimut und Neigung überprüfen

            ' Bestimmen des Verschmutzungsfaktors
            gen_variante = 1
            tempvariante = 0

            Fix_Albedo = -999.0

            'correct estimation
            TL_varied = True
            'calculate Linke Turbidity
            Dim slbd As Single = TLxx_lr(datadir, 12, latitude, longitude)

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

            If yearx Mod 4 = 0 Then  ' Schaltjahr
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

            set_location_params_dll()
            anfr.fd(0, 0) = 0
            Try
                calculate_xs()
            Catch ex As Exception
                ' Fix truncates a numeric message toward zero, so "7.9" gives status 7 and "-3.5"
                ' gives -3.
                If IsNumeric(ex.Message) Then anfr.fd(0, 0) = Fix(ex.Message) Else anfr.fd(0, 0) = -999
            End Try

            ' m runs to 12, so 13 values are written with a shift of one: ghi(0) goes to slot 1
            ' and ghi(12) to slot 13, which keeps slot 0 free for the status.
            For m = 0 To 12
                anfr.fd(0, m + 1) = ghi(m)
                anfr.fd(1, m + 1) = tti(m)
            Next

            ' Slots 3 and 6 of both rows, which hold the entries from index 2 and index 5, are
            ' then overwritten with -999, so whenever this point is reached those entries read as
            ' missing.
            anfr.fd(0, 6) = -999
            anfr.fd(0, 3) = -999
            anfr.fd(1, 6) = -999
            anfr.fd(1, 3) = -999

            Return anfr
        Catch ex As Exception
            Return anfr
        End Try


    End Function
    ''' <summary>
    ''' Hourly variant that also takes a surface azimuth and tilt, an output directory and a horizon
    ''' name. Row 0 holds Gh and row 1 holds Gkh from calculate_xsg, and slot 8760 of each row is
    ''' replaced at the end.
    ''' </summary>
    Public Function get_meteo_test_hgk(ByVal lat As Single, ByVal lon As Single, ByVal alt As Single, ByVal tzone As Single, ByVal datapath As String, ByVal outpath As String, ByVal flaziT As Single, ByVal flneigT As Single, ByVal horname As String) As mnd_class1.f8761_2s

        Dim i, j As Long
        Dim m, iz As Int16
        Dim anfr As New mnd_class1.f8761_2s

        option_tmy3 = False

        iz = 0
        timesys = 0 'Ausgabe in Sonnenzeit
        SHHIF = False 'kein spezifischer Vorort
        SIndex = 0
        SName = "test"
        Fix_Albedo = -999.0
        STyp = 5 'berechnete meteor. Werte aus 2005
        Formattyp = 1     'Ausgabeformat mit vollen 8760 Stunden

        TL_varied = True
        Tilt_model = 0
        diffuse_model = 0

        tempvariante = 0
        yearx = 2005

        IZRMProv = -30 'für Teheran
        gen_variante = 1  'Standard


        Period_Adaption = 1
        Period_AdaptionR = 1

        Try
            ' Array initialisieren
            anfr.Initialize()
            For i = 0 To 1
                For j = 0 To 8760
                    anfr.fd(i, j) = -999
                Next
            Next

            datadir = datapath
            ' An outpath of three characters or fewer falls back to datadir as the output
            ' directory.
            If outpath.Length > 3 Then
                outputdir = outpath
            Else
                outputdir = datadir
            End If

            If userdir = "" Then userdir = datapath
            If File.Exists(userdir + "dat2010pw.mdb") = False Then
                anfr.fd(0, 0) = 12
                Return anfr
            End If

            ' Arrays, Konstanten und Funktionen
            Monatsname_dll()
            DayNrofMonth_dll()


            latitude = CSng(lat)
            longitude = CSng(lon)
            altitude = CSng(alt)
            If altitude <= -999 Then altitude = Get_Altitude(latitude, longitude)

            If tzone >= -12 Then
                IZzoneProv = CSng(tzone)
            Else
                IZZone = calc_timezone(datadir, latitude, longitude)
                IZzoneProv = IZZone
            End If

            lokalProv = iz

            SHHIF = False 'kein spezifischer Vorort
            timesys = 0 'Ausgabe in Sonnenzeit
            FlAziDeg = flaziT ' Azimutwinkel der Flaeche (Konvention: Süden=0, Westen=pos.)
            FlNeigDeg = flneigT ' Neigungswinkel 

            check_orientation()     ' Azimut und Neigung überprüfen

            ' Bestimmen des Verschmutzungsfaktors
            gen_variante = 1
            tempvariante = 0

            Fix_Albedo = -999.0

            'correct estimation
            TL_varied = True
            'calculate Linke Turbidity
            Dim slbd As Single = TLxx_lr(datadir, 12, latitude, longitude)

            Ta_WiMo = 0
            Ta_SoMo = 0
            Gh_WiMo = 0
            Gh_SoMo = 0
            Ta_extr = 0
            gh_extr = 0
            Ta_year = 0
            Gh_year = 0
            ' RandomSeed is 1 here, while the other two functions set it to 0.
            RandomSeed = 1

            SIndexProv = SIndex
            STypProv = STyp

            If yearx Mod 4 = 0 Then  ' Schaltjahr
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

            set_location_params_dll()

            ' An empty horname or "-999" leaves the horizon untouched, "auto" computes it with
            ' calc_horizonline, and any other text is passed to HoriChoose. This step runs after
            ' set_location_params_dll and before calculate_xsg.
            If horname.Length > 0 Then
                If horname = "auto" Then
                    calc_horizonline()
                ElseIf horname <> "-999" Then
                    HoriChoose(horname)
                End If
            End If
            anfr.fd(0, 0) = 0
            Try
                calculate_xsg()
            Catch ex As Exception
                If IsNumeric(ex.Message) Then anfr.fd(0, 0) = Fix(ex.Message) Else anfr.fd(0, 0) = -999
            End Try

            j = 0
            For m = 0 To 11
                dpm = DaysPerMonth(m) 'gibt Anzahl der Tage pro Monat aus
                For dofm = 0 To dpm - 1                           'math. Monat
                    dofy = dofm + tnr(m + 1, sy(m + 1))    'dofm + tnr(Monat,Schaltjahr) = day of year, tnr: Tagesnummer pro Monat

                    For hi = 0 To 23
                        j = j + 1
                        anfr.fd(0, j) = Gh(dofy, hi)
                        anfr.fd(1, j) = Gkh(dofy, hi)
                    Next
                    ' bei Fehlstunden
                    If dofy Mod 9 = 0 Then
                        ' Same missing-day blanking as in the hourly function: for day numbers
                        ' that are multiples of 9, the 24 slots of that day in both rows are reset
                        ' to -999.
                        j = j - 24
                        For hi = 0 To 23
                            j = j + 1
                            anfr.fd(0, j) = -999.0
                            anfr.fd(1, j) = -999.0
                        Next
                    End If

                Next
            Next

            ' After the loop, slot 8760, the last hour of the year, is overwritten with ghi(12) in
            ' row 0. Row 1 takes gkmonth(12) when the surface is tilted (FlNeigDeg > 0); for a
            ' flat surface it takes ghhmonth(12) if SHF is set, otherwise ghi(12).
            anfr.fd(0, 8760) = ghi(12)
            If FlNeigDeg > 0 Then
                anfr.fd(1, 8760) = gkmonth(12)
            Else
                If SHF Then
                    anfr.fd(1, 8760) = ghhmonth(12)
                Else
                    anfr.fd(1, 8760) = ghi(12)
                End If
            End If

            Return anfr
        Catch ex As Exception
            ' Errors return the partly filled array, as in the other two functions.
            Return anfr
        End Try

    End Function


End Module
