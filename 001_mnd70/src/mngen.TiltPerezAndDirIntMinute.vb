' Turns horizontal irradiance into irradiance on a tilted surface, and estimates direct normal
' irradiance from global irradiance. TiltPerez takes global, diffuse and beam values in W/m2 and
' sorts the sky into one of eight clearness bins. It splits diffuse light into isotropic,
' circumsolar, horizon and ground-reflected parts, then writes its results into module fields and
' the (dofy, hi) slots of Gkh, Dkh, BMh and, with horizon shading, ghhori. It reads sun position,
' surface orientation and other factors from module fields, so these must already hold the current
' day and step. DirInt_min returns a direct normal value from a step's global value and its two
' neighbours, scaling a clearness-based estimate by a factor read from the four-index table CM.
Imports System.Math

Partial Module mngen

    ''' <summary>
    ''' Beam is passed ByVal, so the reductions made to it below change only the local copy and the
    ''' value stored in BMh.
    ''' </summary>
    Sub TiltPerez(ByVal Gh, ByVal DH, ByVal beam, ByVal MitHori, ByVal rhox)
        'Einstrahlung auf die geneigte Fl&auml;che in W/m2
        'Input ist: Horizontale Einstrahlung in W/m2, beam in W/m2, rhox und Indizes der stunde und des Tages

        'Eingabe der Daten
        '------------------
        Dim Tk As Single
        ' Tcarray holds the lower bounds of the clearness bins; for each bin, k1 and k2 hold a
        ' constant, a coefficient on k and a coefficient on Zs.
        Dim Tcarray(0 To 7) As Single, k1(0 To 2, 0 To 7) As Single, k2(0 To 2, 0 To 7) As Single

        Tcarray(0) = 1.065
        Tcarray(1) = 1.23
        Tcarray(2) = 1.5
        Tcarray(3) = 1.95
        Tcarray(4) = 2.8
        Tcarray(5) = 4.5
        Tcarray(6) = 6.2
        Tcarray(7) = 10


        k1(0, 0) = -0.008
        k1(0, 1) = 0.13
        k1(0, 2) = 0.33
        k1(0, 3) = 0.568
        k1(0, 4) = 0.873
        k1(0, 5) = 1.132
        k1(0, 6) = 1.06
        k1(0, 7) = 0.678

        k1(1, 0) = 0.588
        k1(1, 1) = 0.683
        k1(1, 2) = 0.487
        k1(1, 3) = 0.187
        k1(1, 4) = -0.392
        k1(1, 5) = -1.237
        k1(1, 6) = -1.6
        k1(1, 7) = -0.327

        k1(2, 0) = -0.062
        k1(2, 1) = -0.151
        k1(2, 2) = -0.221
        k1(2, 3) = -0.295
        k1(2, 4) = -0.362
        k1(2, 5) = -0.412
        k1(2, 6) = -0.359
        k1(2, 7) = -0.25

        k2(0, 0) = -0.06
        k2(0, 1) = -0.019
        k2(0, 2) = 0.055
        k2(0, 3) = 0.109
        k2(0, 4) = 0.226
        k2(0, 5) = 0.288
        k2(0, 6) = 0.264
        k2(0, 7) = 0.156

        k2(1, 0) = 0.072
        k2(1, 1) = 0.066
        k2(1, 2) = -0.064
        k2(1, 3) = -0.152
        k2(1, 4) = -0.462
        k2(1, 5) = -0.823
        k2(1, 6) = -1.127
        k2(1, 7) = -1.377

        k2(2, 0) = -0.022
        k2(2, 1) = -0.029
        k2(2, 2) = -0.026
        k2(2, 3) = -0.014
        k2(2, 4) = 0.001
        k2(2, 5) = 0.056
        k2(2, 6) = 0.131
        k2(2, 7) = 0.251

        '-------------------------------------------------------------------

        If (Gh <= 0.0 Or DH <= 0.0) Then
            ' Without positive global and diffuse input nothing is computed. Exiting here also
            ' keeps the later divisions by DH away from zero.
            dirk = 0
            difk = 0
            gk = 0
            BMh(dofy, hi) = 0
            Gkh(dofy, hi) = 0
            Dkh(dofy, hi) = 0
            Exit Sub
        End If


        If sinhs <= 0 Then
            ' With the sun at or below the horizon no beam enters the clearness ratio or the
            ' direct terms.
            beam = 0.0
        End If

        Dim az As Single, aj As Single, ah As Single, ag As Single, ai As Single, k As Single
        Dim Ak As Single

        'Sonnenhoehe im Bogenmass
        aj = sinhs

        'Vorbereitung des Winkelmodifizierungsfaktors
        '--------------------------------------------
        az = ktp * Zs ^ 3

        ' Ak grows with the beam-to-diffuse ratio, and az adds a weight in Zs cubed. A beam of 0
        ' gives Ak = 1, the lowest bin.
        Ak = (1 + beam / DH + az) / (1 + az)

        ' k is the diffuse value scaled by am and by the day's extraterrestrial value, and acts as
        ' a brightness input to the bin coefficients.
        k = DH * am / I0(dofy)

        ' ai stops at the first bound above Ak or at 7, so Tcarray(7) is never compared. Example:
        ' Ak = 2.0 passes 1.065, 1.23, 1.5 and 1.95, stops at 2.8, and gives ai = 4.
        ai = 0
        While ai < 7 And Ak >= Tcarray(ai)
            ai = ai + 1
        End While


        ' ah weights the terms proportional to af/aj (Tk, ar) and is removed from the isotropic
        ' share as 1 - ah. ag scales the term in the sine of the tilt.
        ah = k1(0, ai) + k1(1, ai) * k + k1(2, ai) * Zs
        ag = k2(0, ai) + k2(1, ai) * k + k2(2, ai) * Zs

        'Strahlungswinkel
        'Berechnung des Sonneneinfallwinkels (CosTheta) ueber horizontale Sonnenhoehe (sinhs) und die Orientierung der flaeche ( flazi)
        '(Theta ist Winkel zwischen Flaechennormale und Strahlung)

        CosTheta = sinhs * cosflneig + cosHs * sinflneig * Cos(Azs - flazi)

        Dim SunFak As Single
        Dim Rtheta As Single
        Rtheta = RDTODG * Acos(CosTheta)

        ' Clamping keeps af within 0..1. A negative cosine means the sun is behind the surface,
        ' which gives no direct or circumsolar gain.
        If CosTheta > 1 Then CosTheta = 1
        If CosTheta < 0 Then CosTheta = 0
        'Strahlungs-Modifizierungsfaktor
        Dim af As Single
        af = CosTheta


        'Untergrenze fuer Sonnenhoehe
        If (aj < 0.087) Then
            ' The floor caps af/aj at about 11.5, so the circumsolar term stays bounded near
            ' sunrise and sunset.
            aj = 0.087        '5 Grad
        End If

        Dim ap As Single, ar As Single, aq As Single, as1 As Single
        ' With horizon shading, SunFak from horizont.SunShine scales the direct and circumsolar
        ' terms. Beam itself is reduced before it is stored in BMh.
        If (MitHori) Then

            'Beam und DH sind waagerecht gemessene Strahlung
            SunFak = horizont.SunShine(ts, dofy)
            Tk = DH * ah * SunFak * af / aj

            dirk = beam * af * SunFak
            beam = beam * SunFak

            ' ap is the sine of the sun height clamped to 0..1 and projects the shaded beam onto
            ' the horizontal.
            ap = sinhs
            If (ap > 1) Then ap = 1
            If (ap < 0) Then ap = 0

            ' The horizontal total is rebuilt from the shaded beam, isotropic and circumsolar
            ' parts and divided by 1 - rhox*RrIso0. It then replaces Gh as as1 in the reflected
            ' term below.
            ar = DH * ah * SunFak * ap / aj
            aq = beam * ap
            'Gesamtstrahlung
            as1 = (aq + rdiso0 * (1 - ah) * DH + ar) / (1 - rhox * RrIso0)
            ' ghhori keeps this shaded horizontal total for the current day and step.
            ghhori(dofy, hi) = as1
        Else
            'sobald die Sonnenhoehe gleich Null wird
            If (sinhs <= 0) Then
                ' Without shading, as1 is the measured Gh. With the sun below the horizon the
                ' direct and circumsolar parts are zero, so only the diffuse terms remain.
                Tk = 0
                dirk = 0
                as1 = Gh
            Else
                Tk = DH * ah * (af / aj)
                dirk = beam * af
                as1 = Gh
            End If
        End If


        'Diffusstrahlung auf der geneigten Flaeche
        difk = (rdiso * (1 - ah) + ag * sinflneig) * DH + rhox * rriso * as1 + Tk
        'Gesamtstrahlung
        gk = dirk + difk

        ' BMh receives the beam after any shading and the horizon check, not the input value.
        Gkh(dofy, hi) = gk
        Dkh(dofy, hi) = difk
        BMh(dofy, hi) = beam

    End Sub

    '-----------------------------------------------------------------------------------------------------------

    Public Function DirInt_min(ByVal G3a As Single, ByVal G3b As Single, ByVal G3c As Single, ByVal Z3a As Single, ByVal Z3b As Single, ByVal Z3c As Single, ByVal TD As Single, ByVal INull As Single) As Single
        'Funktion zur Berechnung der Direktstrahlung aus der Globalstrahlung
        'Input sind die Globalstrahlungen G3 a b c und die Zenitwinkel Z3 a b c (im Bogenmass)
        'fuer den vorigen, aktuellen und naechsten Zeitschritt, der Taupunkt TD und die extraterrestrische Strahlung INull
        '----------------------------------------------------------------------------

        Dim st1 As Single
        Dim Ka As Single, Wh As Single, Fw As Single, Fz As Single, AmM As Single
        Dim Kb As Single, Wl As Single, Fw1 As Single, Fz1 As Single, DKn As Single, Kc As Single
        Dim Cw0 As Single, Cz1w0 As Single, Cz0w0 As Single, Cz1w1 As Single, Cz0w1 As Single, Cw1 As Single
        Dim PresKorr As Single, Cf As Single
        Dim DirInt As Single, eps As Single
        Dim Ikt As Short, Iz As Short, Idkt As Short
        Dim Knc As Single, Knc1 As Single
        Dim Kta As Short
        Dim Dw As Single, Dz As Single, KtM As Single

        ' Packing previous, current and next step into arrays lets the loop below index them. A
        ' value below -990 marks a neighbour as missing.
        Dim G3(0 To 2) As Single
        G3(0) = G3a
        G3(1) = G3b
        G3(2) = G3c
        Dim Z3(0 To 2) As Single
        Z3(0) = Z3a
        Z3(1) = Z3b
        Z3(2) = Z3c

        'Klassengrenzen
        '--------------
        Static KtBin(5) As Single
        ' KtBin, ZBin, DktBin and WBin hold upper bin bounds for the clearness index, the zenith
        ' in degrees, its change over time and water. Each search below stops at index 5 (3 for
        ' water), so the last bound is never tested.
        KtBin(0) = 0.24
        KtBin(1) = 0.4
        KtBin(2) = 0.56
        KtBin(3) = 0.7
        KtBin(4) = 0.8
        KtBin(5) = 1

        Static ZBin(5) As Object
        ZBin(0) = 25.0
        ZBin(1) = 40.0
        ZBin(2) = 55.0
        ZBin(3) = 70.0
        ZBin(4) = 80.0
        ZBin(5) = 90.0

        Static DktBin(5) As Object
        DktBin(0) = 0.015
        DktBin(1) = 0.035
        DktBin(2) = 0.07
        DktBin(3) = 0.15
        DktBin(4) = 0.3
        DktBin(5) = 1.0

        Static WBin(3) As Object
        WBin(0) = 1.0
        WBin(1) = 2.0
        WBin(2) = 3.0
        WBin(3) = 1.0E+33

        'Klassenmitten
        '-------------
        Static ZMid(5) As Object
        ' ZMid and WMid are bin midpoints used to interpolate between neighbouring bins.
        ZMid(0) = 19.0
        ZMid(1) = 32.5
        ZMid(2) = 47.5
        ZMid(3) = 62.5
        ZMid(4) = 75.0
        ZMid(5) = 82.5

        Static WMid(3) As Object
        WMid(0) = 0.75
        WMid(1) = 1.5
        WMid(2) = 2.5
        WMid(3) = 3.5

        'Main code
        '---------
        Dim Coszenit(0 To 2) As Single
        Dim Kt(0 To 2) As Single
        Dim Luftm(0 To 2) As Single
        Dim Za(0 To 2) As Single
        Dim Zenit(0 To 2) As Single 'im Gradmass

        ' The result is 0 when the current global value is below 1 or the sun is below the
        ' horizon.
        If G3(1) < 1 Or Z3(1) > PI / 2 Then
            DirInt = 0
        Else
            'Druckkorrektur ueber die Hoehe
            PresKorr = Exp(-0.1184 * (altitude / 1000))
            ' Iz and Idkt first serve as the loop range, dropping a missing neighbour and setting
            ' its Za to -999 as the marker. PresKorr shortens the air mass with site altitude.
            Iz = 0
            Idkt = 2

            If G3(0) < -990 Or Z3(0) < -990 Then
                Iz = 1
                Za(0) = -999
            End If

            If G3(2) < -990 Or Z3(2) < -990 Then
                Idkt = 1
                Za(2) = -999
            End If

            For Ikt = Iz To Idkt
                '     Cosinus des Zenitswinkels
                Coszenit(Ikt) = Cos(Z3(Ikt))
                ' A neighbour with the sun below the horizon is marked missing, like an absent
                ' one.
                If Coszenit(Ikt) < 0 Then
                    Za(Ikt) = -999
                Else
                    Zenit(Ikt) = Z3(Ikt) * RDTODG
                    ' Kt is global over extraterrestrial irradiance on the horizontal, with a
                    ' cosine floor that limits the division near the horizon. Air mass is capped
                    ' at 15.25.
                    Kt(Ikt) = G3(Ikt) / (INull * Max(0.0521791, Coszenit(Ikt)))
                    'Optische Luftmasse
                    Luftm(Ikt) = Min(15.25, 1 / (Coszenit(Ikt) + 0.15 * (93.885 - Zenit(Ikt)) ^ (-1.253)))
                    ' Za corrects Kt by an air-mass term built from the pressure-corrected air
                    ' mass. It is capped at 0.82, the top of the blend used further down.
                    Za(Ikt) = Kt(Ikt) / (1.031 * Exp(-1.4 / (0.9 + 9.4 / (Luftm(Ikt) * PresKorr))) + 0.1)
                    If (Za(Ikt) > 0.82) Then
                        Za(Ikt) = 0.82
                    End If
                End If
            Next

            AmM = Luftm(1)
            KtM = Kt(1)
            ' Ka, Kb and Kc are polynomials in the current clearness index that switch form at
            ' 0.6, and Knc is a polynomial in air mass. DKn, their difference, is scaled by INull
            ' and Cf to give the result.
            If KtM <= 0.6 Then
                Ka = 0.512 + KtM * (-1.56 + KtM * (2.286 - KtM * 2.22))
                Kb = 0.37 + 0.962 * KtM
                Kc = -0.28 + KtM * (0.932 - KtM * 2.048)
            Else
                Ka = -5.743 + KtM * (21.77 + KtM * (-27.49 + KtM * 11.56))
                Kb = 41.4 + KtM * (-118.5 + KtM * (66.05 + KtM * 31.9))
                Kc = -47.01 + KtM * (184.2 + KtM * (-222 + KtM * 73.81))
            End If
            Knc1 = 0.0121 + AmM * (-0.000653 + AmM * 0.000014)
            Knc = 0.866 + AmM * (-0.122 + AmM * Knc1)

            ' Large Kc*AmM would blow up the exponential, so such cases give 0, as does a negative
            ' DKn.
            If Kc * AmM > 500 Then
                DirInt = 0
            Else
                DKn = Knc - (Ka + Kb * Exp(Kc * AmM))
                If DKn < 0 Then
                    DirInt = 0
                Else
                    ' With both neighbours missing, Idkt takes the extra class 6. Otherwise eps is
                    ' the change in Za to the usable neighbours, ignoring one at zenith 85 degrees
                    ' or more, and the mean when both count.
                    If (Za(0) < -990 And Za(2) < -990) Then
                        Idkt = 6
                    Else
                        If Za(0) < -990 Or Zenit(0) >= 85 Then
                            eps = Abs(Za(2) - Za(1))
                        ElseIf Za(2) < -990 Or Zenit(2) >= 85 Then
                            eps = Abs(Za(1) - Za(0))
                        Else
                            eps = (Abs(Za(1) - Za(0)) + Abs(Za(2) - Za(1))) / 2
                        End If
                        Idkt = 0
                        eps = eps * 1
                        ' Example: eps = 0.05 passes 0.015 and 0.035, stops at 0.07, and gives
                        ' Idkt = 2.
                        While Idkt < 5 And eps >= DktBin(Idkt)
                            Idkt = Idkt + 1
                        End While
                    End If

                    Ikt = 0
                    ' Ikt and Iz are the bins of the current Za and zenith, each 0..5.
                    While Ikt < 5 And Za(1) >= KtBin(Ikt)
                        Ikt = Ikt + 1
                    End While

                    Iz = 0
                    While Iz < 5 And Zenit(1) >= ZBin(Iz)
                        Iz = Iz + 1
                    End While

                    ' Kta is the water class 0..3, or 4 when the dew point is missing. Example: TD
                    ' = 10 gives st1 of about 1.87, which is above 1 and below 2, so Kta = 1.
                    If TD < -990 Then
                        Kta = 4
                    Else
                        'Niederschlagbares Wasser aus dem Taupunkt
                        st1 = Exp(-0.075 + 0.07 * TD)
                        Kta = 0
                        While Kta < 3 And st1 >= WBin(Kta)
                            Kta = Kta + 1
                        End While
                    End If

                    ' For the two highest clearness bins the table is interpolated instead of
                    ' being read once.
                    If Ikt >= 4 Then
                        If Za(1) >= 0.75 Then
                            ' Wh blends CM rows 5 and 4 linearly from Za 0.75 to 0.82; Za = 0.785
                            ' gives Wh = 0.5.
                            Wh = Min(1, (Za(1) - 0.75) / 0.07)
                        Else
                            Wh = 0
                        End If
                        Wl = 1 - Wh

                        ' Fz weights zenith bin Iz against Iz + 1 between their midpoints, and a
                        ' zenith below the midpoint shifts to the lower pair. Example: zenith 50
                        ' gives Iz = 2, Dz = 2.5 and Fz = 12.5/15, about 0.83. End bins take Fz =
                        ' 1.
                        Dz = Zenit(1) - ZMid(Iz)
                        If Dz >= 0 Then
                            If Iz = 5 Then
                                Fz = 1
                            Else
                                Fz = (ZMid(Iz + 1) - Zenit(1)) / (ZMid(Iz + 1) - ZMid(Iz))
                            End If
                        ElseIf Iz = 0 Then
                            Fz = 1
                        Else
                            Iz = Iz - 1
                            Fz = (ZMid(Iz + 1) - Zenit(1)) / (ZMid(Iz + 1) - ZMid(Iz))
                        End If
                        Fz1 = 1 - Fz

                        ' Fw interpolates the water classes the same way. A missing dew point or
                        ' an end class gives Fw = 1.
                        If Kta = 4 Then
                            Fw = 1
                        Else
                            Dw = st1 - WMid(Kta)
                            If Dw >= 0 Then
                                If Kta = 3 Then
                                    Fw = 1
                                Else
                                    Fw = (WMid(Kta + 1) - st1) / (WMid(Kta + 1) - WMid(Kta))
                                End If
                            ElseIf Kta = 0 Then
                                Fw = 1
                            Else
                                Kta = Kta - 1
                                Fw = (WMid(Kta + 1) - st1) / (WMid(Kta + 1) - WMid(Kta))
                            End If
                        End If
                        Fw1 = 1 - Fw

                        ' Min keeps the upper indices inside the table; wherever it clamps, the
                        ' weight Fz1 or Fw1 on that term is 0.
                        Cz1w0 = Wh * CM(5, Min(5, Iz + 1), Idkt, Kta) + Wl * CM(4, Min(5, Iz + 1), Idkt, Kta)
                        Cz0w0 = Wh * CM(5, Iz, Idkt, Kta) + Wl * CM(4, Iz, Idkt, Kta)
                        Cz1w1 = Wh * CM(5, Min(5, Iz + 1), Idkt, Min(4, Kta + 1)) + Wl * CM(4, Min(5, Iz + 1), Idkt, Min(4, Kta + 1))
                        Cz0w1 = Wh * CM(5, Iz, Idkt, Min(4, Kta + 1)) + Wl * CM(4, Iz, Idkt, Min(4, Kta + 1))
                        Cw0 = Fz * Cz0w0 + Fz1 * Cz1w0
                        Cw1 = Fz * Cz0w1 + Fz1 * Cz1w1
                        ' Cf blends the Za-weighted table values bilinearly over zenith and water.
                        Cf = Fw * Cw0 + Fw1 * Cw1
                    Else
                        ' Lower clearness bins read CM directly with all four class indices.
                        Cf = CM(Ikt, Iz, Idkt, Kta)
                    End If
                    ' All paths that set 0 above skip this line, so DirInt keeps 0 for them.
                    DirInt = INull * DKn * Cf
                End If
            End If
        End If

        Return DirInt
    End Function

End Module
