' Works out, for every hour of the year, the irradiance on two sun-following surfaces, and
' averages it by month and over the year. Each hour first gets beam normal and diffuse horizontal
' values. These are split from measured global and diffuse where diffuse is valid, or else
' estimated by a chosen decomposition model from a three-hour window of global values. The hour is
' then transposed twice and stored in gn1 and gn2. The first plane faces -90 or +90 degrees
' azimuth and tilts with the sun, limited to 45 degrees. The second plane faces the sun directly.
' The code leans on shared module state: SetDay and SetHour set the sun position (hs, Azs, sinhs,
' Zs) and SetPlane sets the surface. The tilt routines overwrite Gkh, Dkh and BMh, so those are
' saved and restored around every call. A month may be rerun with rescaled diffuse values, and the
' configured plane is put back at the end.
Option Strict Off
Option Explicit On
Partial Module mngen
    Public Sub TiltMove()
        '...... Tilt of irradiation data

        Dim Count(12) As Short
        Dim Fl_azi_allg As Single
        Dim Bmh1, sumh, Bmn, Dl, Dkh1 As Single
        Dim npd As Short
        Dim fl_az As Single
        Dim ssolar As String
        Dim Fl_neig_allg As Single
        Dim fl_neig, Gk1 As Single
        Dim lmin As Single
        Dim Gh2, Y As Double()
        Dim ts1, ts2, Gh3 As String
        Dim max_abw As Single
        ' The configured plane orientation is saved here because SetPlane is called for the
        ' tracking planes every hour; the saved values are written back and the plane re-set after
        ' the loop.
        Fl_azi_allg = FlAziDeg
        Fl_neig_allg = FlNeigDeg
        lmin = 0.3
        ' lmin ends as 1/0.3, about 3.333, and is used only in the low-sun tilt limit below.
        lmin = 1 / lmin

        ' Gh2 and Y are three-slot windows: slot 0 holds the previous hour, slot 1 the current
        ' hour and slot 2 the next hour, with global irradiance in Gh2 and Zs in Y. A value of
        ' -999 in slot 0 means there is no previous hour, which is the case for the first hour of
        ' the year.
        ReDim Gh2(2)
        ReDim Y(2)
        Gh2(0) = -999
        Gh2(1) = -999
        Gh2(2) = -999
        Y(0) = -999
        Y(1) = -999
        Y(2) = -999
        Taup = -999

        If SHF = True Or (SHHF = True And SHHIF = False And GhMaxF = False) Then ts1 = "hor" Else If GhMaxF Then ts1 = "max" Else ts1 = ""
        If SHHF = True And SHHIF = False And GhMaxF = False Then ts2 = "hor" Else If GhMaxF Then ts2 = "max" Else ts2 = ""

        If ts2 = "max" Then Gh3 = "min" Else Gh3 = ts2

        If StraMonIndex = 1 Or StraMonIndex = 4 Then ssolar = "H_" Else ssolar = "G_"

        Dim az_h(7), az_g(2, 7), h_g(2, 7) As Single 'Parameter der horizonte (PHC)

        az_h(0) = 1.065
        az_h(1) = 1.23
        az_h(2) = 1.5
        az_h(3) = 1.95
        az_h(4) = 2.8
        az_h(5) = 4.5
        az_h(6) = 6.2
        az_h(7) = 10

        az_g(0, 0) = -0.008
        az_g(0, 1) = 0.13
        az_g(0, 2) = 0.33
        az_g(0, 3) = 0.568
        az_g(0, 4) = 0.873
        az_g(0, 5) = 1.132
        az_g(0, 6) = 1.06
        az_g(0, 7) = 0.678
        az_g(1, 0) = 0.588
        az_g(1, 1) = 0.683
        az_g(1, 2) = 0.487
        az_g(1, 3) = 0.187
        az_g(1, 4) = -0.392
        az_g(1, 5) = -1.237
        az_g(1, 6) = -1.6
        az_g(1, 7) = -0.327
        az_g(2, 0) = -0.062
        az_g(2, 1) = -0.151
        az_g(2, 2) = -0.221
        az_g(2, 3) = -0.295
        az_g(2, 4) = -0.362
        az_g(2, 5) = -0.412
        az_g(2, 6) = -0.359
        az_g(2, 7) = -0.25

        h_g(0, 0) = -0.06
        h_g(0, 1) = -0.019
        h_g(0, 2) = 0.055
        h_g(0, 3) = 0.109
        h_g(0, 4) = 0.226
        h_g(0, 5) = 0.288
        h_g(0, 6) = 0.264
        h_g(0, 7) = 0.156
        h_g(1, 0) = 0.072
        h_g(1, 1) = 0.066
        h_g(1, 2) = -0.064
        h_g(1, 3) = -0.152
        h_g(1, 4) = -0.462
        h_g(1, 5) = -0.823
        h_g(1, 6) = -1.127
        h_g(1, 7) = -1.377
        h_g(2, 0) = -0.022
        h_g(2, 1) = -0.029
        h_g(2, 2) = -0.026
        h_g(2, 3) = -0.014
        h_g(2, 4) = 0.001
        h_g(2, 5) = 0.056
        h_g(2, 6) = 0.131
        h_g(2, 7) = 0.251

        Try

            ' Slot 12 holds the year totals. It must start at zero because each month's sum is
            ' added into it.
            Gn1Month(12) = 0
            Gn2Month(12) = 0

            Count(12) = 0

            ' SetAlbedoN runs once, before any hour is processed.
            Call SetAlbedoN()

            ' Months are 0-based here (npd), while tnr and sy are indexed with npd+1 and npd+2.
            For npd = 0 To 11

                Count(npd) = 0
                Gn1Month(npd) = 0
                Gn2Month(npd) = 0

                sumh = 0
                ' dofy and hi are not locals; they are module variables shared with SetDay,
                ' SetHour and the tilt routines. The day range runs from the day tnr gives for
                ' this month up to one day before the day it gives for the next month.
                For dofy = tnr(npd + 1, sy(npd + 1)) + 1 - 1 To tnr(npd + 2, sy(npd + 2)) - 1
                    Call SetDay(dofy)

                    For hi = 0 To 23
                        ' The hour is split directly from measured values when diffuse is valid
                        ' (above -5). STyp = 1 forces this path even with an invalid diffuse
                        ' value.
                        If dh(dofy, hi) > -5 Or STyp = 1 Then

                            Call SetHour(hi, True)
                            Gh2(1) = Gh(dofy, hi)
                            Y(1) = Zs

                            ' Dl is the beam ceiling for the current sun height, as returned by
                            ' Beam_max.
                            Dl = Beam_max(sinhs)

                            ' Beam normal is the horizontal beam (global minus diffuse) divided by
                            ' the sine of the sun height. For example, Gh 600, dh 200 and sinhs
                            ' 0.5 give Bmn 800.
                            If Gh(dofy, hi) > 0 And sinhs > 0 Then Bmn = (Gh(dofy, hi) - dh(dofy, hi)) / sinhs Else Bmn = 0

                            ' When the beam is capped, diffuse is raised so that global is still
                            ' conserved. Continuing the example with a ceiling of 700: Bmn becomes
                            ' 700 and dh becomes 600 - 700*0.5 = 250.
                            If Bmn > Dl Then
                                Bmn = Dl
                                dh(dofy, hi) = Gh(dofy, hi) - Bmn * sinhs
                            End If

                            Bm(dofy, hi) = Bmn

                            '....referenzmodul
                            If hs <= 0 Then
                                gn1(dofy, hi) = 0
                                gn2(dofy, hi) = 0
                            Else

                                '....Waermemodul Anfang
                                If Azs < 0 Then fl_az = -90 Else fl_az = +90
                                ' The tilt is atan(tan(zenith) * cos(plane azimuth - sun
                                ' azimuth)), in degrees. For example, hs = 30 degrees and Azs = 60
                                ' degrees give tan 60 = 1.732 and cos 30 = 0.866, so the product
                                ' is 1.5. Its arctangent is 56.3 degrees, which is then limited to
                                ' 45.
                                fl_neig = System.Math.Atan(Math.Tan(System.Math.PI / 2 - hs) * System.Math.Cos(fl_az * DGTORD - Azs)) * RDTODG

                                ' Atan returns values in (-90, 90). A negative result, which
                                ' happens when the sun is more than 90 degrees away from the plane
                                ' azimuth, is moved up by 90 degrees.
                                If fl_neig < 0 Then fl_neig = 90 + fl_neig

                                If fl_neig < 0 Then fl_neig = 0 'Flächenwinkel neigung
                                ' The tilt is limited to 45 degrees.
                                If fl_neig > 45 Then fl_neig = 45

                                If fl_neig > 0 Then
                                    ' This is a sun height threshold in radians. It is
                                    ' atan(sin(tilt)/(lmin - cos(tilt))) in degrees, scaled by
                                    ' sin|Azs| (written as cos(pi/2 - |Azs|)). For a tilt of 45
                                    ' and Azs of 60 degrees: 0.707/(3.333-0.707) = 0.269 gives
                                    ' 15.1 degrees, and 15.1*0.866 = 13.1 degrees, which is about
                                    ' 0.228 rad.
                                    max_abw = Math.Abs(System.Math.Atan(Math.Sin(fl_neig * DGTORD) / (lmin - System.Math.Cos(fl_neig * DGTORD))) * RDTODG) * Math.Cos(1.5707961 - Math.Abs(Azs)) * DGTORD

                                    ' When the sun is lower than the threshold, the plane is laid
                                    ' flat for this hour instead of tilted.
                                    If hs < max_abw Then fl_neig = 0
                                End If

                                Call SetPlane(fl_neig, fl_az)

                                If SHF Then
                                    ' The horizon values rdiso and rriso are re-read after every
                                    ' SetPlane call and before the tilt model call.
                                    rdiso = horizont.RdZZ_numint
                                    rriso = (1 - rdiso)

                                End If

                                ' The tilt routines leave their result in Gkh for this hour and
                                ' also write Dkh and BMh. The values for the configured plane are
                                ' kept here and restored after the call, so only gn1 keeps the
                                ' tracked result.
                                Gk1 = Gkh(dofy, hi) 'Projektionsfaktor
                                Dkh1 = Dkh(dofy, hi)
                                Bmh1 = BMh(dofy, hi)

                                ' Tilt_model picks one transposition: 0 Perez, 1 tilthay, 2
                                ' Gueymard or 3 tiltskart. All of them receive the same global,
                                ' diffuse, beam, horizon flag and day albedo.
                                Select Case Tilt_model
                                    Case 0
                                        Call TiltPerez(Gh(dofy, hi), dh(dofy, hi), Bmn, SHF, rhody(dofy))
                                    Case 1
                                        tilthay(Gh(dofy, hi), dh(dofy, hi), Bmn, SHF, rhody(dofy))
                                    Case 2
                                        Call TiltGueymard(Gh(dofy, hi), dh(dofy, hi), Bmn, SHF, rhody(dofy))
                                    Case 3
                                        tiltskart(Gh(dofy, hi), dh(dofy, hi), Bmn, SHF, rhody(dofy))
                                End Select

                                gn1(dofy, hi) = Gkh(dofy, hi)

                                Gkh(dofy, hi) = Gk1
                                Dkh(dofy, hi) = Dkh1
                                BMh(dofy, hi) = Bmh1

                                ' The second plane has a tilt equal to the solar zenith angle (90
                                ' minus the sun height, in degrees) and an azimuth equal to the
                                ' sun azimuth, so its surface faces the sun.
                                Call SetPlane(90 - RDTODG * hs, RDTODG * Azs)

                                If SHF Then
                                    rdiso = horizont.RdZZ_numint

                                    rriso = (1 - rdiso)
                                End If

                                Gk1 = Gkh(dofy, hi) ' Projektionsfaktor
                                Dkh1 = Dkh(dofy, hi)
                                Bmh1 = BMh(dofy, hi)

                                Select Case Tilt_model
                                    Case 0
                                        Call TiltPerez(Gh(dofy, hi), dh(dofy, hi), Bmn, SHF, rhody(dofy))
                                    Case 1
                                        tilthay(Gh(dofy, hi), dh(dofy, hi), Bmn, SHF, rhody(dofy))
                                    Case 2
                                        Call TiltGueymard(Gh(dofy, hi), dh(dofy, hi), Bmn, SHF, rhody(dofy))
                                    Case 3
                                        tiltskart(Gh(dofy, hi), dh(dofy, hi), Bmn, SHF, rhody(dofy))
                                End Select

                                gn2(dofy, hi) = Gkh(dofy, hi)
                                Gkh(dofy, hi) = Gk1
                                Dkh(dofy, hi) = Dkh1
                                BMh(dofy, hi) = Bmh1
                            End If

                        Else

                            ' Global below -9 marks a missing hour. All outputs for the hour,
                            ' including the module values gk, dirk and difk, are set to -999, and
                            ' so is the current window slot, so the next hour sees no previous
                            ' value.
                            If Gh(dofy, hi) < -9 Then
                                Gh(dofy, hi) = -999
                                dh(dofy, hi) = -999
                                Bm(dofy, hi) = -999
                                Bmn = -999
                                gk = -999
                                dirk = -999
                                difk = -999
                                Gh2(1) = -999
                                Y(1) = -999
                            Else

                                ' Diffuse is invalid but global exists, so the next hour's global
                                ' and Zs are fetched for the decomposition window. SetHour is
                                ' moved temporarily to the next hour and set back below.
                                Select Case hi
                                    Case 0 To 22
                                        Call SetHour(hi + 1, True)

                                        Gh2(2) = Gh(dofy, hi + 1)
                                        Y(2) = Zs

                                    Case 23
                                        ' Hour 23 looks ahead to hour 0 of the next day. At day
                                        ' 365 or later, hour 0 of the same day is used instead.
                                        ' SetDay is set back to dofy before the current hour is
                                        ' restored.
                                        Call SetDay(dofy + 1)
                                        Call SetHour(0, True)

                                        If dofy < 365 Then
                                            Gh2(2) = Gh(dofy + 1, 0)
                                        Else
                                            Gh2(2) = Gh(dofy, 0)
                                        End If

                                        Y(2) = Zs
                                        Call SetDay(dofy)
                                End Select

                                ' The sun position must be reset to the current hour, because the
                                ' look-ahead left it on the next hour.
                                Call SetHour(hi, True)

                                Gh2(1) = Gh(dofy, hi)
                                Y(1) = Zs
                                ' td values below -200 are passed on as -999.
                                If td(dofy, hi) < -200 Then Taup = -999 Else Taup = td(dofy, hi)

                                ' diffuse_model picks the beam estimator: 0 DirInt2, 1 Dir_aus, 2
                                ' Dirskart. Each takes the previous, current and next global and
                                ' Zs values. DirInt2 takes the globals as Single, and Dirskart has
                                ' no td argument.
                                Select Case diffuse_model
                                    Case 0
                                        Bmn = DirInt2(CType(Gh2(0), Single), CType(Gh2(1), Single), CType(Gh2(2), Single), Y(0), Y(1), Y(2), Taup, I0(dofy))
                                    Case 1
                                        Bmn = Dir_aus(Gh2(0), Gh2(1), Gh2(2), Y(0), Y(1), Y(2), Taup, I0(dofy))
                                    Case 2
                                        Bmn = Dirskart(Gh2(0), Gh2(1), Gh2(2), Y(0), Y(1), Y(2), I0(dofy))
                                End Select

                                Dl = Beam_max(sinhs)

                                If Bmn > Dl Then Bmn = Dl

                                ' The diffuse value is derived as global minus the horizontal part
                                ' of the estimated beam, so the three components stay consistent
                                ' after the cap.
                                dh(dofy, hi) = Gh2(1) - Bmn * sinhs
                                Bm(dofy, hi) = Bmn

                                '....referenzmodul
                                If hs <= 0 Then
                                    gn1(dofy, hi) = 0
                                    gn2(dofy, hi) = 0
                                Else

                                    '....Waermemodul Anfang
                                    If Azs < 0 Then fl_az = -90 Else fl_az = +90

                                    fl_neig = System.Math.Atan(Math.Tan(System.Math.PI / 2 - hs) * System.Math.Cos(fl_az * DGTORD - Azs)) * RDTODG

                                    If fl_neig < 0 Then fl_neig = 90 + fl_neig

                                    If fl_neig < 0 Then fl_neig = 0 'Flächenwinkel neigung
                                    If fl_neig > 45 Then fl_neig = 45

                                    If fl_neig > 0 Then
                                        max_abw = Math.Abs(System.Math.Atan(Math.Sin(fl_neig * DGTORD) / (lmin - System.Math.Cos(fl_neig * DGTORD))) * RDTODG) * Math.Cos(1.5707961 - Math.Abs(Azs)) * DGTORD

                                        If hs < max_abw Then fl_neig = 0
                                    End If

                                    Call SetPlane(fl_neig, fl_az)


                                    If SHF Then

                                        rdiso = horizont.RdZZ_numint

                                        rriso = (1 - rdiso)

                                    End If

                                    ' This is the same save, transpose and restore sequence as in
                                    ' the measured-diffuse branch, applied here to the estimated
                                    ' beam.
                                    Gk1 = Gkh(dofy, hi) 'Projektionsfaktor nach Muneer + horizontabschattung
                                    Dkh1 = Dkh(dofy, hi)
                                    Bmh1 = BMh(dofy, hi)


                                    Select Case Tilt_model
                                        Case 0
                                            Call TiltPerez(Gh(dofy, hi), dh(dofy, hi), Bmn, SHF, rhody(dofy))
                                        Case 1
                                            tilthay(Gh(dofy, hi), dh(dofy, hi), Bmn, SHF, rhody(dofy))
                                        Case 2
                                            Call TiltGueymard(Gh(dofy, hi), dh(dofy, hi), Bmn, SHF, rhody(dofy))
                                        Case 3
                                            tiltskart(Gh(dofy, hi), dh(dofy, hi), Bmn, SHF, rhody(dofy))
                                    End Select


                                    gn1(dofy, hi) = Gkh(dofy, hi)

                                    Gkh(dofy, hi) = Gk1
                                    Dkh(dofy, hi) = Dkh1
                                    BMh(dofy, hi) = Bmh1

                                    Call SetPlane(90 - RDTODG * hs, RDTODG * Azs)

                                    If SHF Then

                                        rdiso = horizont.RdZZ_numint

                                        rriso = (1 - rdiso)

                                    End If

                                    Gk1 = Gkh(dofy, hi) ' Projektionsfaktor nach Muneer
                                    Dkh1 = Dkh(dofy, hi)
                                    Bmh1 = BMh(dofy, hi)

                                    Select Case Tilt_model
                                        Case 0
                                            Call TiltPerez(Gh(dofy, hi), dh(dofy, hi), Bmn, SHF, rhody(dofy))
                                        Case 1
                                            tilthay(Gh(dofy, hi), dh(dofy, hi), Bmn, SHF, rhody(dofy))
                                        Case 2
                                            Call TiltGueymard(Gh(dofy, hi), dh(dofy, hi), Bmn, SHF, rhody(dofy))
                                        Case 3
                                            tiltskart(Gh(dofy, hi), dh(dofy, hi), Bmn, SHF, rhody(dofy))
                                    End Select

                                    gn2(dofy, hi) = Gkh(dofy, hi)

                                    Gkh(dofy, hi) = Gk1
                                    Dkh(dofy, hi) = Dkh1
                                    BMh(dofy, hi) = Bmh1
                                End If
                            End If
                        End If

                        ' Only hours with global above -5 enter the monthly sums and the year
                        ' count. Missing hours keep their gn1 and gn2 entries out of the means.
                        If Gh(dofy, hi) > -5 Then
                            Count(npd) = Count(npd) + 1
                            Gn1Month(npd) = Gn1Month(npd) + gn1(dofy, hi)
                            Gn2Month(npd) = Gn2Month(npd) + gn2(dofy, hi)

                            Count(12) = Count(12) + 1

                            sumh = sumh + dh(dofy, hi)
                        End If

                        ' The window slides forward: this hour becomes the previous hour for the
                        ' next one. It is not reset between months, so the last hour of one month
                        ' feeds the first hour of the next.
                        Gh2(0) = Gh2(1)
                        Y(0) = Y(1)
                    Next
                Next

                ' When STyp is 7 and dhimp is set, the month's diffuse values are scaled to the
                ' monthly target dhi(npd), and the whole month is transposed again.
                If STyp = 7 And dhimp = True Then 'Temporaere Anpassung der Diffuswerte

                    ' The rescale runs only when the rounded gap between the target and the mean
                    ' diffuse is nonzero. For example, a target of 60 and a mean of 50 give a gap
                    ' of 10 and fak = 1.2. Because of banker's rounding, a gap of exactly 0.5
                    ' gives 0 and no rescale.
                    If Math.Abs(Math.Round(dhi(npd) - sumh / Count(npd))) > 0.5 Then

                        Dim fak

                        fak = dhi(npd) / (sumh / Count(npd))

                        ' Only the sums are cleared. Count(npd) is kept, because the second pass
                        ' adds the same set of hours: those with global above -5.
                        Gn1Month(npd) = 0
                        Gn2Month(npd) = 0

                        For dofy = tnr(npd + 1, sy(npd + 1)) + 1 - 1 To tnr(npd + 2, sy(npd + 2)) - 1
                            Call SetDay(dofy)
                            For hi = 0 To 23

                                If Gh(dofy, hi) < -9 Then Continue For
                                Call SetHour(hi, True)
                                ' Scaling diffuse changes the beam, which is recomputed from
                                ' global and capped exactly as in the first pass.
                                dh(dofy, hi) = dh(dofy, hi) * fak

                                If Gh(dofy, hi) > 0 And sinhs > 0 Then Bm(dofy, hi) = (Gh(dofy, hi) - dh(dofy, hi)) / sinhs Else Bm(dofy, hi) = 0

                                Dl = Beam_max(sinhs)

                                If Bm(dofy, hi) > Dl Then
                                    Bm(dofy, hi) = Dl
                                    dh(dofy, hi) = Gh(dofy, hi) - Bm(dofy, hi) * sinhs
                                End If
                                Bmn = Bm(dofy, hi)


                                If hs <= 0 Then

                                    gn1(dofy, hi) = 0
                                    gn2(dofy, hi) = 0
                                Else

                                    If Azs < 0 Then fl_az = -90 Else fl_az = +90

                                    fl_neig = System.Math.Atan(Math.Tan(System.Math.PI / 2 - hs) * System.Math.Cos(fl_az * DGTORD - Azs)) * RDTODG

                                    If fl_neig < 0 Then fl_neig = 90 + fl_neig

                                    If fl_neig < 0 Then fl_neig = 0 'Flächenwinkel neigung
                                    If fl_neig > 45 Then fl_neig = 45

                                    If fl_neig > 0 Then
                                        max_abw = Math.Abs(System.Math.Atan(Math.Sin(fl_neig * DGTORD) / (lmin - System.Math.Cos(fl_neig * DGTORD))) * RDTODG) * Math.Cos(1.5707961 - Math.Abs(Azs)) * DGTORD

                                        If hs < max_abw Then fl_neig = 0
                                    End If

                                    Call SetPlane(fl_neig, fl_az)

                                    If SHF Then

                                        rdiso = horizont.RdZZ_numint

                                        rriso = (1 - rdiso)

                                    End If

                                    Gk1 = Gkh(dofy, hi)
                                    Dkh1 = Dkh(dofy, hi)
                                    Bmh1 = BMh(dofy, hi)

                                    Select Case Tilt_model
                                        Case 0
                                            Call TiltPerez(Gh(dofy, hi), dh(dofy, hi), Bmn, SHF, rhody(dofy))
                                        Case 1
                                            tilthay(Gh(dofy, hi), dh(dofy, hi), Bmn, SHF, rhody(dofy))
                                        Case 2
                                            Call TiltGueymard(Gh(dofy, hi), dh(dofy, hi), Bmn, SHF, rhody(dofy))
                                        Case 3
                                            tiltskart(Gh(dofy, hi), dh(dofy, hi), Bmn, SHF, rhody(dofy))
                                    End Select


                                    gn1(dofy, hi) = Gkh(dofy, hi)

                                    Gkh(dofy, hi) = Gk1
                                    Dkh(dofy, hi) = Dkh1
                                    BMh(dofy, hi) = Bmh1

                                    Call SetPlane(90 - RDTODG * hs, RDTODG * Azs)

                                    If SHF Then

                                        rdiso = horizont.RdZZ_numint

                                        rriso = (1 - rdiso)

                                    End If

                                    Gk1 = Gkh(dofy, hi)
                                    Dkh1 = Dkh(dofy, hi)
                                    Bmh1 = BMh(dofy, hi)

                                    Select Case Tilt_model
                                        Case 0
                                            Call TiltPerez(Gh(dofy, hi), dh(dofy, hi), Bmn, SHF, rhody(dofy))
                                        Case 1
                                            tilthay(Gh(dofy, hi), dh(dofy, hi), Bmn, SHF, rhody(dofy))
                                        Case 2
                                            Call TiltGueymard(Gh(dofy, hi), dh(dofy, hi), Bmn, SHF, rhody(dofy))
                                        Case 3
                                            tiltskart(Gh(dofy, hi), dh(dofy, hi), Bmn, SHF, rhody(dofy))
                                    End Select


                                    gn2(dofy, hi) = Gkh(dofy, hi)

                                    Gkh(dofy, hi) = Gk1
                                    Dkh(dofy, hi) = Dkh1
                                    BMh(dofy, hi) = Bmh1

                                End If

                                If Gh(dofy, hi) > -5 Then
                                    Gn1Month(npd) = Gn1Month(npd) + gn1(dofy, hi)
                                    Gn2Month(npd) = Gn2Month(npd) + gn2(dofy, hi)
                                End If

                            Next
                        Next

                    End If

                End If

                ' The year totals take the raw monthly sums before these are turned into means.
                Gn1Month(12) = Gn1Month(12) + Gn1Month(npd)
                Gn2Month(12) = Gn2Month(12) + Gn2Month(npd)

                ' A month mean is kept only if there are more than 18 valid hours per day on
                ' average. A 31-day month needs at least 559 hours; otherwise the month is set to
                ' -999.
                If Count(npd) > CInt(DaysPerMonth(npd)) * 18 Then

                    Gn1Month(npd) = Gn1Month(npd) / Count(npd)
                    Gn2Month(npd) = Gn2Month(npd) / Count(npd)

                Else
                    Gn1Month(npd) = -999
                    Gn2Month(npd) = -999
                End If

            Next

            ' The year mean needs more than 7884 valid hours, which is 90 percent of 365*24 =
            ' 8760; otherwise it is set to -999.
            If Count(12) > 7884 Then
                Gn1Month(12) = Gn1Month(12) / Count(12)
                Gn2Month(12) = Gn2Month(12) / Count(12)
            Else
                Gn1Month(12) = -999
                Gn2Month(12) = -999
            End If

            ' The saved orientation is written back and the plane re-set, together with the
            ' horizon values when SHF is set, so later code sees the configured surface again.
            FlAziDeg = Fl_azi_allg
            FlNeigDeg = Fl_neig_allg
            Call SetPlane(FlNeigDeg, FlAziDeg)

            If SHF = True Then

                rdiso = horizont.RdZZ_numint

                rriso = (1 - rdiso)
            End If

        Catch exc As Exception
            ' Callers receive a plain Exception that carries only the original message.
            Dim myExceptionMessage As String = exc.Message
            Throw New Exception(myExceptionMessage)
        End Try

    End Sub


End Module 'mngen
