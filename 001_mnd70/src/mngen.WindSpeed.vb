' Generates hourly wind speeds for each month of the year from the monthly means in ffi and writes
' them to ff. For each month it derives a shape value wsc and a scale mw, runs a first-order
' autoregressive series whose state x1 carries over between months, and counts its values into
' bins 0.2 wide. It then maps each bin, by its mid-rank, to the Weibull quantile with shape wsc
' and scale mw, so the hour-to-hour ordering is kept while the spread takes the Weibull form. On
' qualifying hours an hour-of-day offset from one row of the dir table is added before binning.
' Both day loops must visit the same days in the same order, because the second replays the bins
' the first stored by position.
Partial Module mngen
    Public Sub WindGen()
        Dim wsc As Single, jjj As Integer, i As Integer
        ' Histogram of bin counts for the current month; bins run from 0 to 220 after clamping.
        Dim wind() As Integer = New Integer(220) {}
        Dim x2 As Single
        Dim n As Integer
        ' Bin index of each hour of the month, in loop order; 744 slots hold 31 days of 24 hours.
        Dim direction() As Integer = New Integer(743) {}
        Dim g() As Single
        ReDim g(230)
        Dim model As Integer
        Dim uz As Single
        Dim az As Single
        Dim jk As Integer
        Dim m1 As Single
        Dim x As Single
        Dim x0 As Integer
        Dim dt As Integer
        Dim displ As Single
        Dim mw As Single
        Dim gk As Single
        Dim iz As Integer
        Dim u1 As Single
        Dim mwd As Single
        ' Hourly offsets, one row per model and one column per hour. VB names are
        ' case-insensitive, so Dir below is this same local array.
        Dim dir(,) As Single = New Single(6, 23) {}
        Dir(0, 0) = -0.4 : Dir(0, 1) = -0.5 : Dir(0, 2) = -0.5 : Dir(0, 3) = -0.6
        Dir(0, 4) = -0.6 : Dir(0, 5) = -0.6 : Dir(0, 6) = -0.6 : Dir(0, 7) = -0.5
        Dir(0, 8) = -0.2 : Dir(0, 9) = 0.0 : Dir(0, MAXREP) = 0.3 : Dir(0, 11) = 0.5
        Dir(0, 12) = 0.6 : Dir(0, 13) = 0.7 : Dir(0, 14) = 0.8 : Dir(0, 15) = 0.8
        Dir(0, 16) = 0.7 : Dir(0, 17) = 0.6 : Dir(0, 18) = 0.3 : Dir(0, 19) = 0.0
        Dir(0, 20) = -0.1 : Dir(0, 21) = -0.2 : Dir(0, 22) = -0.3 : Dir(0, 23) = -0.3
        Dir(1, 0) = -0.1 : Dir(1, 1) = -0.2 : Dir(1, 2) = -0.2 : Dir(1, 3) = -0.2
        Dir(1, 4) = -0.1 : Dir(1, 5) = -0.3 : Dir(1, 6) = -0.4 : Dir(1, 7) = -0.4
        Dir(1, 8) = -0.3 : Dir(1, 9) = -0.1 : Dir(1, MAXREP) = 0.1 : Dir(1, 11) = 0.2
        Dir(1, 12) = 0.2 : Dir(1, 13) = 0.2 : Dir(1, 14) = 0.3 : Dir(1, 15) = 0.2
        Dir(1, 16) = 0.1 : Dir(1, 17) = 0.1 : Dir(1, 18) = 0.1 : Dir(1, 19) = 0.3
        Dir(1, 20) = 0.3 : Dir(1, 21) = 0.2 : Dir(1, 22) = 0.1 : Dir(1, 23) = 0.1
        Dir(2, 0) = -0.8 : Dir(2, 1) = -0.8 : Dir(2, 2) = -0.9 : Dir(2, 3) = -0.9
        Dir(2, 4) = -0.9 : Dir(2, 5) = -1.0 : Dir(2, 6) = -0.9 : Dir(2, 7) = -0.9
        Dir(2, 8) = -0.7 : Dir(2, 9) = -0.3 : Dir(2, MAXREP) = 0.1 : Dir(2, 11) = 0.7
        Dir(2, 12) = 1.1 : Dir(2, 13) = 1.6 : Dir(2, 14) = 1.8 : Dir(2, 15) = 1.9
        Dir(2, 16) = 1.6 : Dir(2, 17) = 1.2 : Dir(2, 18) = 0.6 : Dir(2, 19) = 0.0
        Dir(2, 20) = -0.4 : Dir(2, 21) = -0.6 : Dir(2, 22) = -0.7 : Dir(2, 23) = -0.8
        Dir(3, 0) = 0.5 : Dir(3, 1) = 0.3 : Dir(3, 2) = 0.2 : Dir(3, 3) = 0.2
        Dir(3, 4) = 0.1 : Dir(3, 5) = 0.1 : Dir(3, 6) = 0.0 : Dir(3, 7) = -0.2
        Dir(3, 8) = -0.3 : Dir(3, 9) = -0.5 : Dir(3, MAXREP) = -0.5 : Dir(3, 11) = -0.5
        Dir(3, 12) = -0.5 : Dir(3, 13) = -0.5 : Dir(3, 14) = -0.4 : Dir(3, 15) = -0.4
        Dir(3, 16) = -0.3 : Dir(3, 17) = -0.1 : Dir(3, 18) = 0.1 : Dir(3, 19) = 0.4
        Dir(3, 20) = 0.6 : Dir(3, 21) = 0.7 : Dir(3, 22) = 0.6 : Dir(3, 23) = 0.6
        Dir(4, 0) = -0.3 : Dir(4, 1) = -0.4 : Dir(4, 2) = -0.4 : Dir(4, 3) = -0.5
        Dir(4, 4) = -0.6 : Dir(4, 5) = -0.6 : Dir(4, 6) = -0.6 : Dir(4, 7) = -0.5
        Dir(4, 8) = -0.3 : Dir(4, 9) = -0.1 : Dir(4, MAXREP) = 0.0 : Dir(4, 11) = 0.2
        Dir(4, 12) = 0.4 : Dir(4, 13) = 0.5 : Dir(4, 14) = 0.7 : Dir(4, 15) = 0.8
        Dir(4, 16) = 0.8 : Dir(4, 17) = 0.8 : Dir(4, 18) = 0.6 : Dir(4, 19) = 0.3
        Dir(4, 20) = 0.0 : Dir(4, 21) = -0.1 : Dir(4, 22) = -0.2 : Dir(4, 23) = -0.3
        Dir(5, 0) = -1.1 : Dir(5, 1) = -1.2 : Dir(5, 2) = -1.4 : Dir(5, 3) = -1.5
        Dir(5, 4) = -1.5 : Dir(5, 5) = -1.5 : Dir(5, 6) = -1.5 : Dir(5, 7) = -1.4
        Dir(5, 8) = -1.0 : Dir(5, 9) = -0.4 : Dir(5, MAXREP) = 0.3 : Dir(5, 11) = 0.9
        Dir(5, 12) = 1.4 : Dir(5, 13) = 1.8 : Dir(5, 14) = 2.1 : Dir(5, 15) = 2.2
        Dir(5, 16) = 2.1 : Dir(5, 17) = 1.8 : Dir(5, 18) = 1.3 : Dir(5, 19) = 0.7
        Dir(5, 20) = 0.2 : Dir(5, 21) = -0.5 : Dir(5, 22) = -0.8 : Dir(5, 23) = -1.0
        Dir(6, 0) = -0.7 : Dir(6, 1) = -0.7 : Dir(6, 2) = -0.8 : Dir(6, 3) = -0.9
        Dir(6, 4) = -0.9 : Dir(6, 5) = -0.9 : Dir(6, 6) = -0.9 : Dir(6, 7) = -0.7
        Dir(6, 8) = -0.4 : Dir(6, 9) = 0.1 : Dir(6, MAXREP) = 0.5 : Dir(6, 11) = 0.8
        Dir(6, 12) = 1.0 : Dir(6, 13) = 1.1 : Dir(6, 14) = 1.2 : Dir(6, 15) = 1.2
        Dir(6, 16) = 1.2 : Dir(6, 17) = 1.0 : Dir(6, 18) = 0.6 : Dir(6, 19) = 0.2
        Dir(6, 20) = -0.3 : Dir(6, 21) = -0.5 : Dir(6, 22) = -0.6 : Dir(6, 23) = -0.6
        ' Row 4 is cleared, so model 5 adds no offset.
        For x0 = 0 To 23
            Dir(4, x0) = 0
        Next
        For iz = 0 To 11 'monthes
            n = 0
            ' Shape wsc comes from the monthly mean by region; e.g. in the last branch ffi = 4
            ' gives 1.48 + 0.353*ln(1.93) ≈ 1.71.
            If (MNReg > 300) And (MNReg < 400) Then
                If ffi(iz) > 2.07 Then
                    wsc = 1.48 + 0.353 * System.Math.Log(ffi(iz) - 2.07)
                Else
                    wsc = 1
                End If
            ElseIf MNReg = 401 Then
                If (System.Math.Abs(latitude) > 15) And (System.Math.Abs(latitude) < 32) Then
                    wsc = 1.093 + 0.206 * ffi(iz)
                ElseIf ffi(iz) > 1.585 Then
                    wsc = 1.212 + 0.289 * System.Math.Log(ffi(iz) - 1.585)
                Else
                    wsc = 1
                End If
            ElseIf ((MNReg > 401) And ((System.Math.Abs(latitude) > 15) And (System.Math.Abs(latitude) < 35))) Then
                wsc = 1.093 + 0.206 * ffi(iz)
            ElseIf ffi(iz) > 2.07 Then
                wsc = 1.48 + 0.353 * System.Math.Log(ffi(iz) - 2.07)
            Else
                wsc = 1
            End If
            ' The clamp keeps the shape within 1 to 3.8 whatever branch produced it.
            If wsc < 1 Then wsc = 1
            If wsc > 3.8 Then wsc = 3.8
            gk = Gamma_k(wsc)
            mw = ffi(iz) * gk
            ' When the bracket is not positive, the fallback of 3 avoids taking the root of a
            ' negative.
            If (1 / Gamma_k(wsc / 2) - (1 / gk) ^ 2) > 0 Then
                mwd = System.Math.Sqrt(mw ^ 2 * (1 / Gamma_k(wsc / 2) - (1 / gk) ^ 2))
            Else
                mwd = 3
            End If
            'standard deviation of wind speed

            'Estimate mean and dev of autocorrelation
            If ffi(iz) > 0 Then
                ' ffi = 2 gives 1 - 1/5.1 ≈ 0.80 and ffi = 3 gives ≈ 0.92; for small means the
                ' divisor is negative or tiny, so the clamps decide (ffi = 1 gives 1.5, clamped to
                ' 0.99).
                u1 = 1 - 1 / (-9.1 + 7.1 * ffi(iz))
                If u1 > 0.99 Then u1 = 0.99  'restrict the met. station influence ...
                If u1 < 0.75 Then u1 = 0.75  '... for reproductibility tests
            Else
                u1 = 0.8
            End If
            ' With x = u1*x + uz, the fixed point is uz/(1-u1) = ffi, so the series settles around
            ' the monthly mean.
            uz = (1 - u1) * ffi(iz)
            ' Scaling the noise by sqrt(1-u1²) keeps the spread of the series tied to mwd whatever
            ' the autocorrelation.
            az = System.Math.Sqrt((1 - u1 ^ 2)) * mwd
            'Estimate model number
            model = 1

            If (MNReg = 303) Or (MNReg < 16) Then
                model = 1
            ElseIf MNReg <= 302 Or (MNReg = 308 Or MNReg = 407) And altitude < 8 Then
                model = 5
            ElseIf MNReg >= 401 And altitude < 8 Then
                model = 6
            ElseIf MNReg >= 304 Then
                model = 7
            End If
            ' Converts the one-based model number into a row index of dir.
            model -= 1

            For x0 = 0 To 220
                wind(x0) = 0
            Next
            ' Start values for the smallest and largest bins seen; the lower bound starts at 30,
            ' so the mapping loop never begins above bin 30.
            jjj = 30
            jk = -10
            'generate the wind series
            If iz = 0 Then
                ' The series is seeded once in January and then continues across month boundaries.
                x1 = ffi(0)
                ' Rnd with a negative argument resets VB's generator to a fixed state; m1 is not
                ' used afterwards.
                m1 = Rnd(-4.153)
            End If
            i = Sonne.DaysPerMonth(iz)
            x0 = -1
            For dofm = 0 To i - 1
                dofy = dofm + tnr(iz + 1, sy(iz + 1))
                For hi = 0 To 23
                    'ws displacement & strtch
                    If (ktdy(dofy) > 0.45) And (ghdm(dofy) > 100) Then
                        displ = dir(model, hi)
                    Else
                        displ = 0
                    End If
                    x0 = x0 + 1
                    x2 = uz + az * Gauss()
                    x = u1 * x1 + x2
                    x1 = x
                    ' Bins are 0.2 wide and shifted by 21; e.g. 3.05 gives Int(15.25 + 1) + 20 =
                    ' 36.
                    dt = CInt(Int((x + displ) / 0.2 + 1) + 20)
                    If dt < 0 Then dt = 0
                    If dt > 220 Then dt = 220
                    direction(x0) = dt
                    wind(dt) = wind(dt) + 1
                    ' Tracks the range of occupied bins, so the mapping loop skips empty tails.
                    If dt < jjj Then jjj = dt
                    If dt > jk Then jk = dt

                Next hi
            Next dofm

            For dt = jjj To jk
                n = wind(dt) + n
                ' Mid-rank probability, e.g. 720 hours with n = 360 after a bin of 72 gives
                ' (360-36)/720 = 0.45; with wsc = 2 that becomes mw*sqrt(-ln 0.55) ≈ 0.77*mw.
                If (1 - (n - wind(dt) / 2) / (x0 + 1)) > 0 Then
                    g(dt) = mw * ((-(System.Math.Log(1 - (n - wind(dt) / 2) / (x0 + 1)))) ^ (1 / wsc))
                ElseIf dt > 0 Then
                    g(dt) = g(dt - 1)
                Else
                    g(dt) = g(dt)
                End If

            Next
            ' Replays the same day and hour order as the first pass, so x0 again indexes
            ' direction.
            x0 = -1
            For dofm = 0 To i - 1
                dofy = dofm + tnr(iz + 1, sy(iz + 1))
                For hi = 0 To 23
                    x0 = x0 + 1
                    ff(dofy, hi) = System.Math.Round(g(direction(x0)), 1)
                    ' A negative scale from a negative monthly mean could give negative values;
                    ' they are floored at 0.
                    If ff(dofy, hi) < 0 Then ff(dofy, hi) = 0
                Next
            Next

        Next iz

    End Sub
End Module
