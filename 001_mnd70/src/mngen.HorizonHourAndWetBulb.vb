' Two independent routines share this module's state. Horizonhour reads module fields set
' elsewhere (sinhs, Zs, dofy, hi, ts and others) and writes the hour's global, diffuse and beam
' results into Gkh, Dkh and BMh at (dofy, hi), also leaving them in dirk and gk. Tpsychro searches
' down from air temperature toward dew point for a psychrometer balance.
Imports System.Math

Partial Module mngen


    Public Sub Horizonhour(ByVal Gh, ByVal DH, ByVal beam, ByVal rhox)

        Dim I4 As Single, sinh2 As Single, Tn2 As Single
        Dim Tb As Single
        Dim a, b As Single, j As Single, k As Single
        Dim hoe(7) As Single
        Dim at(2, 7) As Single, bt(2, 7) As Single


        hoe(0) = 1.065 : hoe(1) = 1.23 : hoe(2) = 1.5 : hoe(3) = 1.95
        hoe(4) = 2.8 : hoe(5) = 4.5 : hoe(6) = 6.2 : hoe(7) = 10.0

        at(0, 0) = -0.008 : at(0, 1) = 0.13 : at(0, 2) = 0.33 : at(0, 3) = 0.568
        at(0, 4) = 0.873 : at(0, 5) = 1.132 : at(0, 6) = 1.06 : at(0, 7) = 0.678
        at(1, 0) = 0.588 : at(1, 1) = 0.683 : at(1, 2) = 0.487 : at(1, 3) = 0.187
        at(1, 4) = -0.392 : at(1, 5) = -1.237 : at(1, 6) = -1.6 : at(1, 7) = -0.327
        at(2, 0) = -0.062 : at(2, 1) = -0.151 : at(2, 2) = -0.221 : at(2, 3) = -0.295
        at(2, 4) = -0.362 : at(2, 5) = -0.412 : at(2, 6) = -0.359 : at(2, 7) = -0.25
        bt(0, 0) = -0.06 : bt(0, 1) = -0.019 : bt(0, 2) = 0.055 : bt(0, 3) = 0.109
        bt(0, 4) = 0.226 : bt(0, 5) = 0.288 : bt(0, 6) = 0.264 : bt(0, 7) = 0.156
        bt(1, 0) = 0.072 : bt(1, 1) = 0.066 : bt(1, 2) = -0.064 : bt(1, 3) = -0.152
        bt(1, 4) = -0.462 : bt(1, 5) = -0.823 : bt(1, 6) = -1.127 : bt(1, 7) = -1.377
        bt(2, 0) = -0.022 : bt(2, 1) = -0.029 : bt(2, 2) = -0.026 : bt(2, 3) = -0.014
        bt(2, 4) = 0.001 : bt(2, 5) = 0.056 : bt(2, 6) = 0.131 : bt(2, 7) = 0.251


        ' A non-positive global or diffuse input zeroes every output for the hour, so the division
        ' by DH below is never reached with DH at zero.
        If (Gh <= 0.0 Or DH <= 0.0) Then


            dirk = 0.0 : difk = 0.0 : gk = 0.0
            BMh(dofy, hi) = 0.0 : Gkh(dofy, hi) = 0.0 : Dkh(dofy, hi) = 0.0
        Else

            If (sinhs <= 0.0) Then beam = 0.0

            sinh2 = sinhs
            a = CSng(ktp * (Zs ^ 3))
            b = CSng((1.0 + beam / DH + a) / (1.0 + a))
            k = DH * am / I0(dofy)
            j = 0
            ' Picks the first bin whose bound exceeds b, capped at 7. For example, b = 1.3 passes
            ' 1.065 and 1.23 and stops at 1.5, giving j = 2.
            While (j < 7) And (b >= hoe(j))
                j = j + 1
            End While

            Tn2 = at(0, j) + at(1, j) * k + at(2, j) * Zs
            Tb = bt(0, j) + bt(1, j) * k + bt(2, j) * Zs
            CosTheta = sinhs
            If (CosTheta > 1.0) Then CosTheta = 1.0
            If (CosTheta < 0.0) Then CosTheta = 0.0
            I4 = CosTheta
            ' The 0.087 floor keeps the next division bounded when sinhs is near zero.
            If (sinh2 < 0.087) Then sinh2 = 0.087
            Dim dater As Single
            dater = SunShine(ts, dofy)
            k = DH * Tn2 * dater * I4 / sinh2
            dirk = beam * I4 * dater
            beam = beam * dater
            ' Sums direct, the rdiso share of diffuse not covered by Tn2, and the Tn2 term, then
            ' divides by (1 - rhox*rriso). Diffuse is stored as the remainder after dirk.
            gk = (dirk + rdiso * (1.0 - Tn2) * DH + k) / (1 - rhox * rriso)

            Gkh(dofy, hi) = gk
            Dkh(dofy, hi) = gk - dirk
            BMh(dofy, hi) = beam
        End If

    End Sub

    Public Function Tpsychro(ByVal tax As Single, ByVal tdx As Single, ByVal prsx As Single) As Single


        Dim a As Single, b As Single, c As Single, d As Single, i As Single, j As Single, k As Single, x As Single, xs As Single

        ' If dew point is not below air temperature, tax is returned unchanged.
        If (tdx < tax) Then

            b = CSng(0.125 * (tax - tdx))
            i = CSng(tax - 9.8 * b)
            c = CSng(0.622 * ep(tax) / (prsx - ep(tax)))
            a = CSng(9.8 * (1.0 + 8711.0 * c / (tax + 273.15)) / (1.0 + 13500000.0 * c / ((tax + 273.15) ^ 2.0)))
            d = ep(tdx)
            ' Steps j down in 0.1 increments from tax and stops at the first j whose balance x
            ' falls below d.
            For j = tax To tdx Step -0.1
                xs = ep(j)
                x = xs - prsx * (tax - j) * 0.00066 * (1.0 + 0.00115 * j)
                If (x < d) Then Exit For
            Next
            ' Keeps whichever of j or j + 0.1 has the smaller residual against d, then clamps k
            ' into tdx..tax.
            If (Abs(x - d) < Abs(ep(j + 0.1) - prsx * (tax - j - 0.1) * 0.00066 * (1.0 + 0.00115 * (j + 0.1)) - d)) Then
                k = j
            Else
                k = j + 0.1
            End If
            If (k < tdx) Then k = tdx
            If (k > tax) Then k = tax

        Else
            k = tax
        End If
        Tpsychro = k

    End Function


End Module
