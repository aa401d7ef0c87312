' Estimates a direct-beam irradiance for the middle one of three global-irradiance samples, using
' its two neighbours only to judge how much the clearness varies. Two functions run the same
' steps. First, each sample's global value and zenith angle become a clearness value, an air mass
' and a modified clearness. Next, an exponential-polynomial fit in air mass is applied to the
' middle sample. Last, that fit is scaled by INull and by a factor taken from CM, indexed by the
' classes of modified clearness, zenith angle, neighbour variability and dewpoint moisture.
' DirIndex repeats this with a few different constants and clamps, and also reads
' globaldefinitions.Gcs for the current dofy and hi.
Option Explicit On


Partial Module mngen

    ''' <summary>
    ''' Index 1 of the three G and Z arguments is the sample evaluated; indexes 0 and 2 only feed
    ''' the variability class. A neighbour is treated as missing when either of its values is below
    ''' -990. Z values are radians, since they are compared with pi/2 and passed to Math.Cos. INull
    ''' both divides each global value and scales the result, so a zero INull gives no finite
    ''' answer.
    ''' </summary>
    Function DirInt(ByVal G3a As Single, ByVal G3b As Single, ByVal G3c As Single, ByVal Z3a As Single, ByVal Z3b As Single, ByVal Z3c As Single, ByVal TD As Single, ByVal INull As Single) As Single

        '******************************************************************************
        '*    ----------------------------- DIRINT -------------------------------
        '*    Diese Funktion berechnet den Direktanteil einer Globalstrahlung.
        '*
        '* see also:
        '*   Erbs, Klein, Duffie (1982): Estimation of the diffuse radiation fraction
        '*             for hourly, daily and monthly average global radiation
        '*             Solar Energy, 28 (4), 293-302
        '******************************************************************************
        Dim KTArr(3) As Single
        Dim ZArr(3) As Single
        Dim KTA As Single, LKTM As Single
        Dim DIFRATO As Single, DIFRAT As Single, DIFRATZ As Single
        Dim Ai As Short, Aimin As Short, Aimax As Short, PAO As Single
        Dim Ti As Short
        Dim FD As Single, dummy As Single, W As Single
        Dim KTAirMass As Single

        ' Every call rewrites these Static tables with the same literals, so they behave as
        ' constants. KTAIRL holds the class limits for the middle sample's modified clearness.
        Static KTAIRL(5) As Single
        KTAIRL(0) = 0.24
        KTAIRL(1) = 0.4
        KTAIRL(2) = 0.56
        KTAIRL(3) = 0.7
        KTAIRL(4) = 0.8
        KTAIRL(5) = 1
        ' Zenith-angle class limits in degrees, compared with ZSD(1).
        Static KTAirLimit(5)
        KTAirLimit(0) = 25.0#
        KTAirLimit(1) = 40.0#
        KTAirLimit(2) = 55.0#
        KTAirLimit(3) = 70.0#
        KTAirLimit(4) = 80.0#
        KTAirLimit(5) = 90.0#
        ' Class limits for the neighbour variability PAO.
        Static KTBArr(5)
        KTBArr(0) = 0.015
        KTBArr(1) = 0.035
        KTBArr(2) = 0.07
        KTBArr(3) = 0.15
        KTBArr(4) = 0.3
        KTBArr(5) = 1.0#
        ' Class limits for the dewpoint moisture value WS. The search loop stops at index 3, so
        ' entry 3 is never compared.
        Static WArr(3)
        WArr(0) = 1.0#
        WArr(1) = 2.0#
        WArr(2) = 3.0#
        WArr(3) = 1.0E+33
        ' Zenith interpolation nodes in degrees, used only in the high-clearness branch.
        Static PAARR(5)
        PAARR(0) = 19.0#
        PAARR(1) = 32.5
        PAARR(2) = 47.5
        PAARR(3) = 62.5
        PAARR(4) = 75.0#
        PAARR(5) = 82.5
        ' Moisture interpolation nodes for WS, used like PAARR.
        Static WArrL(3)
        WArrL(0) = 0.75
        WArrL(1) = 1.5
        WArrL(2) = 2.5
        WArrL(3) = 3.5

        Dim COS_ZS As Single() = New Single(2) {}
        Dim KTD As Single() = New Single(2) {}
        Dim ZAird As Single() = New Single(2) {}
        Dim COSZSArr As Single() = New Single(2) {}
        Dim ZSD As Single() = New Single(2) {}


        ' define rbase and zbase arrays
        KTArr(0) = G3a
        KTArr(1) = G3b
        KTArr(2) = G3c
        ZArr(0) = Z3a
        ZArr(1) = Z3b
        ZArr(2) = Z3c


        ' The middle sample must have a global value of at least 1 and the sun at or above the
        ' horizon (zenith up to pi/2). Otherwise the result is zero and nothing else runs.
        If ((KTArr(1) < 1.0#) Or (ZArr(1) > 1.5707963267948966)) Then
            DirInt = 0.0#
        Else

            'optical airmass
            KTAirMass = Math.Exp(-0.1184 * (globaldefinitions.altitude / 1000))

            ' loop to find the airmass boundaries
            Aimin = 0
            ' KTAirMass shrinks exponentially with globaldefinitions.altitude/1000: 1000 gives
            ' exp(-0.1184), about 0.888. It multiplies the air mass in the modified-clearness
            ' denominator, so a higher site raises that denominator.
            Aimax = 2
            ' A missing neighbour is skipped by the loop, and its slot gets the -999 sentinel that
            ' the variability step tests for.
            If ((KTArr(0) < -990) Or (ZArr(0) < -990)) Then
                Aimin = 1
                COSZSArr(0) = -999
            End If
            If ((KTArr(2) < -990) Or (ZArr(2) < -990)) Then
                Aimax = 1
                COSZSArr(2) = -999
            End If
            For Ai = Aimin To Aimax

                ' optical airmass for direct radiation
                COS_ZS(Ai) = Math.Cos(ZArr(Ai))
                ' A neighbour below the horizon also gets the sentinel. Its ZSD, KTD and ZAird
                ' entries stay 0.
                If (COS_ZS(Ai) < 0.0#) Then
                    COSZSArr(Ai) = -999
                Else

                    ' airmass (winkelfunktion)
                    ZSD(Ai) = ZArr(Ai) * RDTODG
                    ' Clearness is the global value divided by INull times the cosine, with the
                    ' cosine floored at 0.065 so a low sun cannot blow it up. Example: G=400,
                    ' INull=1367, zenith 60° gives 400/683.5 = 0.585.
                    KTD(Ai) = KTArr(Ai) / (INull * Math.Max(0.065, COS_ZS(Ai)))
                    ' Air mass comes from the zenith in degrees and is capped at 15.25 near the
                    ' horizon; 60° gives about 1.993. The modified clearness in COSZSArr is then
                    ' the clearness over 1.031·exp(-1.4/(0.9+9.4/(airmass·KTAirMass)))+0.1. At sea
                    ' level that denominator is about 0.904, so 0.585 becomes 0.648.
                    ZAird(Ai) = Math.Min(15.25, 1.0# / (COS_ZS(Ai) + 0.15 * (93.9 - ZSD(Ai)) ^ (-1.253)))

                    'pathlength
                    COSZSArr(Ai) = KTD(Ai) / (1.031 * Math.Exp(-1.4 / (0.9 + 9.4 / (ZAird(Ai) * KTAirMass))) + 0.1)

                End If
            Next Ai

            ' airmass-Array
            LKTM = ZAird(1)

            ' kt-Array
            KTA = KTD(1)

            ' Three coefficients are cubic polynomials in the middle clearness KTA, with a
            ' separate set above 0.6. They feed the fit a + b·exp(c·airmass) that is subtracted
            ' from FD.
            If (KTA <= 0.6) Then
                DIFRATZ = 0.512 + KTA * (-1.56 + KTA * (2.286 - KTA * 2.22))
                DIFRAT = 0.37 + 0.962 * KTA
                DIFRATO = -0.28 + KTA * (0.932 - KTA * 2.048)
            Else
                DIFRATZ = -5.743 + KTA * (21.77 + KTA * (-27.49 + KTA * 11.56))
                DIFRAT = 41.4 + KTA * (-118.5 + KTA * (66.05 + KTA * 31.9))
                DIFRATO = -47.01 + KTA * (184.2 + KTA * (-222 + KTA * 73.81))
            End If

            ' W and FD together are the Horner form of 0.866 − 0.122m + 0.0121m² − 0.000653m³ +
            ' 0.000014m⁴ in the air mass m. For m=2 this gives 0.6654.
            W = 0.0121 + LKTM * (-0.000653 + LKTM * 0.000014)
            FD = 0.866 + LKTM * (-0.122 + LKTM * W)
            ' When the exponent product exceeds 500, the result is zero and the exponential is
            ' never evaluated.
            If (DIFRATO * LKTM > 500.0#) Then
                DirInt = 0.0#
            Else
                dummy = FD - (DIFRATZ + DIFRAT * Math.Exp(DIFRATO * LKTM))
                ' dummy is FD minus the fitted term. A negative fit gives a zero result rather
                ' than a negative beam.
                If dummy < 0.0# Then
                    DirInt = 0.0#
                Else

                    ' max. coszs-differenz
                    If (COSZSArr(0) < -990) And (COSZSArr(2) < -990) Then
                        Aimax = 6
                    Else
                        ' A neighbour is also ignored once its zenith reaches 85°. PAO is then the
                        ' change to the other neighbour alone; otherwise it is the mean of both
                        ' absolute changes. Example: 0.60, 0.648, 0.70 give (0.048+0.052)/2 =
                        ' 0.05.
                        If (COSZSArr(0) < -990.0#) Or (ZSD(0) >= 85.0#) Then
                            PAO = Math.Abs(COSZSArr(2) - COSZSArr(1))
                        Else
                            If (COSZSArr(2) < -990) Or (ZSD(2) >= 85) Then
                                PAO = Math.Abs(COSZSArr(1) - COSZSArr(0))
                            Else
                                PAO = (Math.Abs(COSZSArr(1) - COSZSArr(0)) + Math.Abs(COSZSArr(2) - COSZSArr(1))) / 2.0
                            End If
                        End If

                        'optisches airmasspotenzial
                        Aimax = 0
                        ' Counts how many KTBArr limits PAO reaches, giving a class 0..5. PAO 0.05
                        ' passes 0.015 and 0.035 but not 0.07, so the class is 2.
                        Do While (Aimax < 5) And (PAO >= KTBArr(Aimax))
                            Aimax = Aimax + 1
                        Loop
                    End If

                    ' kt-klassen
                    Ai = 0
                    ' Modified-clearness class 0..5. For 0.648, the limits 0.24, 0.4 and 0.56 are
                    ' passed and 0.7 is not, so Ai=3.
                    Do While (Ai < 5) And (COSZSArr(1) >= KTAIRL(Ai))
                        Ai = Ai + 1
                    Loop

                    ' airmass-klassen
                    Aimin = 0
                    ' Zenith class 0..6 by degrees. For 60°, the limits 25, 40 and 55 are passed,
                    ' so Aimin=3.
                    Do While (Aimin < 6) And (ZSD(1) >= KTAirLimit(Aimin))
                        Aimin = Aimin + 1
                    Loop

                    Dim FF As Single
                    Dim AirS As Single
                    Dim WS As Single

                    'hintergrundstrahlung
                    If TD < -990 Then     'if no dewpoint data are available change to cminday
                        ' Class 4 is a separate moisture class with no WS value. The interpolation
                        ' branch below gives it full weight, without blending.
                        Ti = 4
                    Else
                        ' Moisture value from dewpoint. Ti starts at 0, so it ends in 0..3: WS
                        ' below 1 gives 0, 1 to 2 gives 1, 2 to 3 gives 2, and 3 or more gives 3.
                        ' Example: TD=10 gives WS 1.868 and class 1.
                        WS = Math.Exp(-0.075 + 0.07 * TD)
                        Ti = 0
                        Do While (Ti < 3) And (WS >= WArr(Ti))
                            Ti = Ti + 1
                        Loop
                    End If

                    ' A modified clearness of 0.7 or more (class 4 or 5) uses a blended factor
                    ' over neighbouring CM entries. Lower values use one CM entry at the raw
                    ' classes.
                    If (Ai >= 4) Then
                        Dim KT1P As Single
                        Dim W1 As Single, Wa1 As Single, Wb1 As Single, Wd1 As Single, We1 As Single
                        Dim W1s As Single, W1sa As Single, W1sb As Single, W1sc As Single, W1sd As Single
                        Dim W0a As Single, W0b As Single

                        ' KT interpolation
                        If (COSZSArr(1) >= 0.75) Then
                            KT1P = Math.Min(1.0#, (COSZSArr(1) - 0.75) / 0.07)
                        Else
                            KT1P = 0.0#
                        End If

                        ' Hey-Funktion vorbereiten (air-mass)
                        AirS = 1.0# - KT1P
                        ' Wa1 weights node Aimin and Wb1 weights node Aimin+1. If ZSD lies below
                        ' its class's node, Aimin steps down one so the pair brackets it. Example:
                        ' 60° in class 3 is below 62.5, so Aimin becomes 2, Wa1 = 2.5/15 = 0.167
                        ' and Wb1 = 0.833.
                        W1 = ZSD(1) - PAARR(Aimin)
                        If (W1 >= 0.0#) Then
                            ' Beyond the first or last node, the end node takes full weight, so
                            ' the Math.Min-capped upper corner below gets weight zero.
                            If (Aimin = 5) Then
                                Wa1 = 1.0#
                            Else
                                Wa1 = (PAARR(Aimin + 1) - ZSD(1)) / (PAARR(Aimin + 1) - PAARR(Aimin))
                            End If
                        Else
                            If (Aimin = 0) Then
                                Wa1 = 1.0#
                            Else
                                Aimin = Aimin - 1
                                Wa1 = (PAARR(Aimin + 1) - ZSD(1)) / (PAARR(Aimin + 1) - PAARR(Aimin))
                            End If
                        End If
                        Wb1 = 1.0# - Wa1

                        'Hey-Funktion vorbereiten 'Taubad (WS)
                        If Ti = 4 Then
                            Wd1 = 1.0#
                        Else
                            W1s = WS - WArrL(Ti)
                            If (W1s >= 0.0#) Then
                                If (Ti = 3) Then
                                    Wd1 = 1.0#
                                Else
                                    Wd1 = (WArrL(Ti + 1) - WS) / (WArrL(Ti + 1) - WArrL(Ti))
                                End If
                            Else
                                If (Ti = 0) Then
                                    Wd1 = 1.0#
                                Else
                                    Ti = Ti - 1
                                    Wd1 = (WArrL(Ti + 1) - WS) / (WArrL(Ti + 1) - WArrL(Ti))
                                End If
                            End If
                        End If
                        We1 = 1.0# - Wd1

                        'Interpolation
                        W1sa = KT1P * CM(5, Math.Min(5, Aimin + 1), Aimax, Ti) + AirS * CM(4, Math.Min(5, Aimin + 1), Aimax, Ti)
                        W1sb = KT1P * CM(5, Aimin, Aimax, Ti) + AirS * CM(4, Aimin, Aimax, Ti)
                        W1sc = KT1P * CM(5, Math.Min(5, Aimin + 1), Aimax, Math.Min(4, Ti + 1)) + AirS * CM(4, Math.Min(5, Aimin + 1), Aimax, Math.Min(4, Ti + 1))
                        W1sd = KT1P * CM(5, Aimin, Aimax, Math.Min(4, Ti + 1)) + AirS * CM(4, Aimin, Aimax, Math.Min(4, Ti + 1))

                        ' Zenith weights combine within each moisture row first, then the two rows
                        ' are combined with Wd1 and We1.
                        W0a = Wa1 * W1sb + Wb1 * W1sa
                        W0b = Wa1 * W1sd + Wb1 * W1sc
                        FF = Wd1 * W0a + We1 * W0b

                    Else
                        FF = CM(Ai, Aimin, Aimax, Ti)

                    End If
                    ' The result is INull times the fitted value times the CM factor, so it is
                    ' zero whenever the fit is zero.
                    DirInt = INull * dummy * FF

                End If
            End If
        End If

    End Function

    ''' <summary>
    ''' Takes DirInt's arguments plus TL and follows the same steps, writing the modified clearness
    ''' into ZSGD. Zenith classes go into LAimin.
    ''' </summary>
    Function DirIndex(ByVal G3a As Single, ByVal G3b As Single, ByVal G3c As Single, ByVal Z3a As Single, ByVal Z3b As Single, ByVal Z3c As Single, ByVal TD As Single, ByVal INull As Single, ByVal TL As Single) As Single

        '******************************************************************************
        '*    ----------------------------- DIRIND -------------------------------
        '*    Diese Funktion berechnet den Direktanteil einer Globalstrahlung.
        '*    Weiterhin wird der Direktanteil auf die Horizontale reduziert um
        '*    spaeter die direct-index zu errechnen.
        '* see also:
        '*   Erbs, Klein, Duffie (1982): Estimation of the diffuse radiation fraction
        '*             for hourly, daily and monthly average global radiation
        '*             Solar Energy, 28 (4), 293-302
        '******************************************************************************
        Dim KTArr(2) As Single
        Dim ZArr(2) As Single
        Dim KT1 As Single, KT1O As Single, KTA As Single, LKTM As Single, KDs_IND As Single
        Dim DIFRATO As Single, DIFRAT As Single, DIFRATZ As Single
        Dim i As Short, Aimin As Short, Aimax As Short, PAO As Single
        Dim LAimin As Short, LAimax As Short
        Dim Ti As Short
        Dim FD As Single, dummy As Single, W As Single
        Dim gd3 As Single
        Dim KTAirMass As Single
        Dim DirHor As Single
        Dim LF As Single

        ' The same constant tables as in DirInt, rewritten on every call.
        Static KTAIRL(5) As Single
        KTAIRL(0) = 0.24
        KTAIRL(1) = 0.4
        KTAIRL(2) = 0.56
        KTAIRL(3) = 0.7
        KTAIRL(4) = 0.8
        KTAIRL(5) = 1
        Static KTAirLimit(5)
        KTAirLimit(0) = 25.0#
        KTAirLimit(1) = 40.0#
        KTAirLimit(2) = 55.0#
        KTAirLimit(3) = 70.0#
        KTAirLimit(4) = 80.0#
        KTAirLimit(5) = 90.0#
        Static KTBArr(5)
        KTBArr(0) = 0.015
        KTBArr(1) = 0.035
        KTBArr(2) = 0.07
        KTBArr(3) = 0.15
        KTBArr(4) = 0.3
        KTBArr(5) = 1.0#
        Static WArr(3)
        WArr(0) = 1.0#
        WArr(1) = 2.0#
        WArr(2) = 3.0#
        WArr(3) = 1.0E+33
        Static PAARR(5)
        PAARR(0) = 19.0#
        PAARR(1) = 32.5
        PAARR(2) = 47.5
        PAARR(3) = 62.5
        PAARR(4) = 75.0#
        PAARR(5) = 82.5
        Static WArrL(3)
        WArrL(0) = 0.75
        WArrL(1) = 1.5
        WArrL(2) = 2.5
        WArrL(3) = 3.5

        Dim COS_ZS As Single() = New Single(2) {}
        Dim KTD As Single() = New Single(2) {}
        Dim ZAird As Single() = New Single(2) {}
        Dim ZSGD As Single() = New Single(2) {}
        Dim ZSD As Single() = New Single(2) {}

        Dim RGLS As Single

        ' define rbase and zbase arrays
        KTArr(0) = G3a
        KTArr(1) = G3b
        KTArr(2) = G3c
        ZArr(0) = Z3a
        ZArr(1) = Z3b
        ZArr(2) = Z3c


        ' The same early exit as DirInt: the middle value must be at least 1 with zenith at most
        ' pi/2.
        If (KTArr(1) < 1.0#) Or (ZArr(1) > Math.PI / 2) Then
            DirIndex = 0.0#
        Else

            'optical airmass
            KTAirMass = Math.Exp(-0.1184 * (globaldefinitions.altitude / 1000))

            ' loop to find the airmass boundaries
            LAimin = 0
            Aimax = 2
            ' Missing neighbours get the -999 sentinel in ZSGD, which the variability step tests.
            If ((KTArr(0) < -990) Or (ZArr(0) < -990)) Then
                LAimin = 1
                ZSGD(0) = -999
            End If
            If ((KTArr(2) < -990) Or (ZArr(2) < -990)) Then
                Aimax = 1
                ZSGD(2) = -999
            End If
            For i = LAimin To Aimax

                ' optical airmass for direct radiation
                cos_zs(i) = Math.Cos(ZArr(i))
                If (cos_zs(i) < 0.0#) Then
                    ZSGD(i) = -999
                Else

                    ' airmass (winkelfunktion)
                    ZSD(i) = ZArr(i) * RDTODG
                    ' This clearness floors the cosine at 0.0521791, not 0.065, and the air mass
                    ' uses 93.885 in place of 93.9.
                    KTD(i) = KTArr(i) / (INull * Math.Max(0.0521791, cos_zs(i)))
                    ZAird(i) = Math.Min(15.25, 1.0# / (cos_zs(i) + 0.15 * (93.885 - ZSD(i)) ^ (-1.253)))

                    'pathlength
                    ZSGD(i) = KTD(i) / (1.031 * Math.Exp(-1.4 / (0.9 + 9.4 / (ZAird(i) * KTAirMass))) + 0.1)
                    ' Capping the modified clearness at 0.82 makes KT1P reach exactly 1 at the
                    ' cap. The value can still fall in class 5 because 0.82 passes the 0.8 limit.
                    If ZSGD(i) > 0.82 Then ZSGD(i) = 0.82
                End If
            Next i

            LKTM = ZAird(1)
            KTA = KTD(1)

            ' gd3 is taken from globaldefinitions.Gcs at the current dofy and hi, then raised to
            ' at least the middle global value G3b.
            gd3 = globaldefinitions.Gcs(globaldefinitions.dofy, globaldefinitions.hi)
            If (gd3 < G3b) Then gd3 = G3b

            If (KTA <= 0.6) Then
                DIFRATZ = 0.512 + KTA * (-1.56 + KTA * (2.286 - KTA * 2.22))
                DIFRAT = 0.37 + 0.962 * KTA
                DIFRATO = -0.28 + KTA * (0.932 - KTA * 2.048)
            Else
                DIFRATZ = -5.743 + KTA * (21.77 + KTA * (-27.49 + KTA * 11.56))
                DIFRAT = 41.4 + KTA * (-118.5 + KTA * (66.05 + KTA * 31.9))
                DIFRATO = -47.01 + KTA * (184.2 + KTA * (-222 + KTA * 73.81))
            End If

            ' KT1 is the clearness of gd3 with the same cosine floor. It drives a second run of
            ' the air-mass fit.
            KT1 = gd3 / (INull * Math.Max(0.0521791, cos_zs(1)))
            KDs_IND = KT1 * ZSGD(1) / KTD(1)

            W = 0.0121 + LKTM * (-0.000653 + LKTM * 0.000014)
            FD = 0.866 + LKTM * (-0.122 + LKTM * W)
            If (DIFRATO * LKTM > 500.0#) Then
                DirIndex = 0.0#
            Else
                dummy = FD - (DIFRATZ + DIFRAT * Math.Exp(DIFRATO * LKTM))
                If dummy < 0.0# Then
                    DirIndex = 0.0#
                Else

                    ' calculation of kt1one for hour-index calculation
                    If KT1 <= 0.6 Then
                        DIFRATZ = 0.512 + KT1 * (-1.56 + KT1 * (2.286 - KT1 * 2.222))
                        DIFRAT = 0.37 + 0.962 * KT1
                        DIFRATO = -0.28 + KT1 * (0.932 - KT1 * 2.048)
                    Else
                        DIFRATZ = -5.743 + KT1 * (21.77 + KT1 * (-27.49 + KT1 * 11.56))
                        DIFRAT = 41.4 + KT1 * (-118.5 + KT1 * (66.05 + KT1 * 31.9))
                        DIFRATO = -47.01 + KT1 * (184.2 + KT1 * (-222 + KT1 * 73.81))
                    End If

                    KT1O = FD - (DIFRATZ + DIFRAT * Math.Exp(DIFRATO * LKTM))

                    ' max. coszs-differenz
                    If (ZSGD(0) < -990) And (ZSGD(2) < -990) Then
                        Aimax = 6
                        LAimax = 6
                    Else
                        If (ZSGD(0) < -990.0#) Or (ZSD(0) >= 85.0#) Then
                            PAO = Math.Abs(ZSGD(2) - ZSGD(1))
                        Else
                            If (ZSGD(2) < -990) Or (ZSD(2) >= 85) Then
                                PAO = Math.Abs(ZSGD(1) - ZSGD(0))
                            Else
                                PAO = (Math.Abs(ZSGD(1) - ZSGD(0)) + Math.Abs(ZSGD(2) - ZSGD(1))) / 2.0
                            End If
                        End If

                        'optisches airmasspotenzial
                        Aimax = 0
                        Do While (Aimax < 5) And (PAO >= KTBArr(Aimax))
                            Aimax = Aimax + 1
                        Loop
                        LAimax = 0
                    End If

                    ' kt-klassen
                    i = 0
                    Do While (i < 5) And (ZSGD(1) >= KTAIRL(i))
                        i = i + 1
                    Loop

                    ' airmass-klassen
                    Aimin = 5
                    LAimin = 0
                    ' The zenith class search goes into LAimin, and the interpolation and CM
                    ' lookups below use LAimin.
                    Do While (LAimin < 6) And (ZSD(1) >= KTAirLimit(LAimin))
                        LAimin = LAimin + 1
                    Loop


                    Dim FF As Single
                    Dim AirS As Single
                    Dim WS As Single

                    'hintergrundstrahlung
                    If TD < -990 Then     'if no dewpoint data are available change to cminday
                        Ti = 4
                    Else
                        WS = Math.Exp(-0.075 + 0.07 * TD)
                        Ti = 0
                        Do While (Ti < 3) And (WS >= WArr(Ti))
                            Ti = Ti + 1
                        Loop
                    End If

                    ' At class 4 or 5 the factor FF is interpolated exactly as in DirInt, using
                    ' LAimin as the zenith class.
                    If (i >= 4) Then
                        Dim KT1P As Single
                        Dim W1 As Single, Wa1 As Single, Wb1 As Single, Wd1 As Single, We1 As Single
                        Dim W1s As Single, W1sa As Single, W1sb As Single, W1sc As Single, W1sd As Single
                        Dim W0a As Single, W0b As Single

                        ' KT interpolation
                        If (ZSGD(1) >= 0.75) Then
                            KT1P = Math.Min(1.0#, (ZSGD(1) - 0.75) / 0.07)
                        Else
                            KT1P = 0.0#
                        End If

                        ' Hey-Funktion vorbereiten (air-mass)
                        AirS = 1.0# - KT1P
                        W1 = ZSD(1) - PAARR(LAimin)
                        If (W1 >= 0.0#) Then
                            If (LAimin = 5) Then
                                Wa1 = 1.0#
                            Else
                                Wa1 = (PAARR(LAimin + 1) - ZSD(1)) / (PAARR(LAimin + 1) - PAARR(LAimin))
                            End If
                        Else
                            If (LAimin = 0) Then
                                Wa1 = 1.0#
                            Else
                                LAimin = LAimin - 1
                                Wa1 = (PAARR(LAimin + 1) - ZSD(1)) / (PAARR(LAimin + 1) - PAARR(LAimin))
                            End If
                        End If
                        Wb1 = 1.0# - Wa1

                        'Hey-Funktion vorbereiten 'Taubad (WS)
                        If Ti = 4 Then
                            Wd1 = 1.0#
                        Else
                            W1s = WS - WArrL(Ti)
                            If (W1s >= 0.0#) Then
                                If (Ti = 3) Then
                                    Wd1 = 1.0#
                                Else
                                    Wd1 = (WArrL(Ti + 1) - WS) / (WArrL(Ti + 1) - WArrL(Ti))
                                End If
                            Else
                                If (Ti = 0) Then
                                    Wd1 = 1.0#
                                Else
                                    Ti = Ti - 1
                                    Wd1 = (WArrL(Ti + 1) - WS) / (WArrL(Ti + 1) - WArrL(Ti))
                                End If
                            End If
                        End If
                        We1 = 1.0# - Wd1


                        'Interpolation
                        W1sa = KT1P * CM(5, Math.Min(5, LAimin + 1), Aimax, Ti) + AirS * CM(4, Math.Min(5, LAimin + 1), Aimax, Ti)
                        W1sb = KT1P * CM(5, LAimin, Aimax, Ti) + AirS * CM(4, LAimin, Aimax, Ti)
                        W1sc = KT1P * CM(5, Math.Min(5, LAimin + 1), Aimax, Math.Min(4, Ti + 1)) + AirS * CM(4, Math.Min(5, LAimin + 1), Aimax, Math.Min(4, Ti + 1))
                        W1sd = KT1P * CM(5, LAimin, Aimax, Math.Min(4, Ti + 1)) + AirS * CM(4, LAimin, Aimax, Math.Min(4, Ti + 1))

                        W0a = Wa1 * W1sb + Wb1 * W1sa
                        W0b = Wa1 * W1sd + Wb1 * W1sc
                        FF = Wd1 * W0a + We1 * W0b

                    Else
                        ' Below class 4, FF reads CM at the raw classes. LF reads CM clearness
                        ' index 5 with the variability class LAimax.
                        FF = CM(i, LAimin, Aimax, Ti)
                        LF = CM(5, LAimin, LAimax, Ti)

                    End If


                    ' DirHor has DirInt's form, INull times fit times factor, and is the value the
                    ' function ends up returning.
                    DirHor = INull * dummy * FF
                    LF = INull * KT1O * LF
                    DirIndex = DirHor / LF
                    If DirIndex > 1 Then DirIndex = 1

                    RGLS = (globaldefinitions.Gcs(globaldefinitions.dofy, globaldefinitions.hi) - globaldefinitions.gdif(globaldefinitions.dofy, globaldefinitions.hi)) / globaldefinitions.sinhs
                    DirIndex = DirHor

                End If
            End If
        End If

    End Function


End Module
