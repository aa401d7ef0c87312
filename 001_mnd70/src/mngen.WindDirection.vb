' Picks the wind-rose record nearest to the site from a random-access file, blends its two
' 8-sector frequency sets into one distribution per month, and may replace or rotate that
' distribution. It then fills the hourly directions in globaldefinitions.dd month by month. Hours
' are ranked by an autocorrelated Gaussian series, and sectors are assigned to them in rank order.
' The globals dofm, dofy and hi are overwritten as a side effect, and winddir_proportion runs only
' after all twelve months are written.
Option Strict Off
Option Explicit On

Partial Module mngen
	
    Public Sub WindDir()

        'Winddirektionen monatsweise verteilen

        Dim afl(22) As Single
        Dim cy(7), cz(7), wrichtung(12, 7), wri2(7) As Single
        Dim spmin, sum, sum2, maxh2 As Single
        Dim ah, anz15 As Short
        Dim f As Short

        'Suche den Datensatz der Windrosendatei, der dem Standort am nächsten liegt:
        Dim dist, i, nr As Short
        Dim lon2, lat2, zo2, winkel, dist3, sehne, spf As Single
        Dim hhmax As Long
        Dim A, B, C As Single
        Dim a1, a2, a3, a4, a5 As Single
        Try
            f = FreeFile()
            ' The record length of 92 bytes holds 23 Singles, which matches afl(0..22).
            FileOpen(f, globaldefinitions.datadir & "windroses.rdm", OpenMode.Random, OpenAccess.Read, , 92)

            nr = 0
            dist3 = 20000 : dist = 0
            spmin = 10000
            ' The scan ends at end of file, or as soon as a record scores 5 or less.
            Do While Not EOF(f) And spmin > 5
                nr = nr + 1
                FileGet(f, afl, nr)
                lon2 = DGTORD * afl(2)
                lat2 = DGTORD * afl(1)
                zo2 = afl(3)
                If System.Math.Abs(lon2 - globaldefinitions.lonrad) * RDTODG < 30 And System.Math.Abs(lat2 - globaldefinitions.latrad) * RDTODG < 30 Then
                    'Distanz der Orte in [km] berechnen:
                    If lon2 <> 0 Or lat2 <> 0 Or zo2 <> 0 Then
                        A = System.Math.Sin(lon2) : B = System.Math.Cos(lon2) : C = System.Math.Sin(globaldefinitions.lonrad) : a1 = System.Math.Cos(globaldefinitions.lonrad)
                        a2 = System.Math.Sin(lat2) : a3 = System.Math.Cos(lat2) : a4 = System.Math.Sin(globaldefinitions.latrad) : a5 = System.Math.Cos(globaldefinitions.latrad)
                        ' This is the chord between the two positions as unit vectors, and
                        ' 2*Asin(chord/2) turns it into the central angle.
                        sehne = System.Math.Sqrt((a3 * A - a5 * C) ^ 2 + (a3 * B - a5 * a1) ^ 2 + (a2 - a4) ^ 2)
                        winkel = (2 * System.Math.Asin(sehne / 2))
                        If winkel < 0 Then winkel = -winkel
                        If winkel > System.Math.PI / 2 Then winkel = winkel - System.Math.PI / 2

                        ' The latitude penalty grows with the latitude difference. For example, a
                        ' 2 degree difference with both sines near 0.8 gives 1 + 0.3*2*1.8 = 2.08.
                        spf = 1 + 0.3 * System.Math.Abs((globaldefinitions.latrad - lat2)) * RDTODG * (1 + (a2 + a4) / 2)
                        ' The score uses an Earth radius of 6378 km, with the height difference
                        ' weighted by 0.2. For example, an angle of 0.01 rad and a height
                        ' difference of 100 give sqrt(63.78² + 20²) ≈ 66.8, which is then
                        ' multiplied by spf.
                        spmin = spf * System.Math.Sqrt((winkel * 6378) ^ 2 + (0.2 * (zo2 - globaldefinitions.altitude)) ^ 2)
                        If spmin < dist3 Then dist3 = spmin : dist = nr

                    End If
                End If
            Loop

            ' If no record qualified, record 1 is used.
            If dist = 0 Then dist = 1
            ' The chosen record is reread because afl still holds the last record the scan read.
            FileGet(f, afl, dist)
            FileClose(f)
        Catch ee As Exception
            Dim NachFeh As String
            NachFeh = ee.Message
            globaldefinitions.NotPossFlag = -1
            FileClose(f)
            ' NotPossFlag is set to -1 and the file is closed before the message is passed on in a
            ' new exception.
            Throw New Exception(NachFeh)
        End Try

        Dim ms As Short
        Dim ni As Short
        Dim d, k, k2, ds As Short
        Dim c1, c2, db, grenze, bl As Single
        Dim varsh(), sh() As Single
        Dim ab() As Integer
        Dim afl0() As Object

        hhmax = afl(0)

        'Windgewichte zusammenstellen
        For i = 0 To 7
            ' cy comes from afl(5..12) and cz from afl(14..21).
            cy(i) = afl(5 + i)
            cz(i) = afl(5 + i + 9)
        Next
        For d = 0 To 11
            ' c1 is 1 for July (d=6) and 0 for January, so January is pure cy and July pure cz.
            ' For example, d=11 gives c2 = 5/6.
            c1 = 1 - System.Math.Abs(d + 1 - 7) / 6
            c2 = System.Math.Abs(d + 1 - 7) / 6
            sum = 0 : maxh2 = 0
            anz15 = 1
            For i = 0 To 7
                wrichtung(d, i) = cy(i) * c2 + cz(i) * c1
                sum = sum + wrichtung(d, i)
                If wrichtung(d, i) > maxh2 Then maxh2 = wrichtung(d, i) : anz15 = i
            Next

            ' Sums more than 2 away from 100 are rescaled to percentages, and the maximum sector
            ' is found again.
            If sum < 98 Or sum > 102 Then
                maxh2 = 0 : anz15 = 1
                For i = 0 To 7
                    wrichtung(d, i) = wrichtung(d, i) * 100 / sum
                    If wrichtung(d, i) > maxh2 Then maxh2 = wrichtung(d, i) : anz15 = i
                Next
            End If
            If globaldefinitions.shfgt15 Then
                sum2 = 0
                For i = 0 To 7
                    If globaldefinitions.hh7(i) > 0 Then
                        ' For example, hh7(8)=4 and hh7(i)=2 give 12.5*2^1.5 ≈ 35.4 before the
                        ' weights are normalised to 100.
                        wrichtung(d, i) = 12.5 * (globaldefinitions.hh7(8) / globaldefinitions.hh7(i)) ^ 1.5
                    Else
                        wrichtung(d, i) = 12.5 * (globaldefinitions.hh7(8) / 2) ^ 1.5
                    End If
                    sum2 = sum2 + wrichtung(d, i)
                Next
                For i = 0 To 7
                    wrichtung(d, i) = wrichtung(d, i) * (100 / sum2)
                Next
            End If

            'Verschiebung der 8 Sektoren
            If ((globaldefinitions.STyp = 1 Or globaldefinitions.STyp = 2 Or globaldefinitions.STyp = 3 Or globaldefinitions.STyp = MAXREP) And dist3 > 10 And globaldefinitions.shfgt15 = False) Then
                ' This is the offset between the centre of the strongest sector and ddi(d),
                ' wrapped into -180..180. For example, anz15=4 and ddi=40 give 127.5, so ms =
                ' Fix(2.83) = 2 and each sector moves two places down.
                sum2 = anz15 * 45 - 12.5 - globaldefinitions.ddi(d)
                If sum2 > 180 Then sum2 = sum2 - 360
                If sum2 < -180 Then sum2 = 360 + sum2
                ms = Fix(sum2 / 45) 'Anzahl Schritte
                For i = 0 To 7
                    wri2(i) = wrichtung(d, i)
                Next
                If System.Math.Abs(ms) > 0 Then
                    For i = 0 To 7
                        ah = i - ms
                        If ah > 7 Then ah = ah - 8
                        If ah > 7 Then ah = ah - 8
                        If ah < 0 Then ah = ah + 8
                        wrichtung(d, ah) = wri2(i)
                    Next
                End If
            End If
        Next

        ' A negative argument reseeds VB's Rnd, so Rnd sequences repeat from run to run.
        bl = Rnd(-4.153)
        For d = 0 To 11
            ds = Sonne.DaysPerMonth(d)
            ReDim varsh(ds * 24), sh(ds * 24), ab(ds * 24), afl0(ds * 24)
            varsh(0) = 0
            For k = 1 To ds * 24 - 1
                ' AR(1) series with a coefficient of 0.914, which gives neighbouring hours similar
                ' values.
                varsh(k) = 0.914 * varsh(k - 1) + mnd_math.Gauss()
            Next
            db = -10 : sh(0) = 10
            ' This is a selection sort. ab(k) becomes the hour holding the k-th largest varsh,
            ' because each pass only accepts values below the previous maximum.
            For k = 0 To ds * 24 - 1
                For k2 = 0 To ds * 24 - 1
                    If k > 0 Then
                        If varsh(k2) > db And varsh(k2) < sh(k - 1) Then db = varsh(k2) : ni = k2
                    Else
                        If varsh(k2) > db Then db = varsh(k2) : ni = k2
                    End If
                Next k2
                sh(k) = db : ab(k) = ni : db = -10
            Next k
            For k = 0 To ds * 24 - 1
                ' The cumulative percentage threshold for rank k. For a 30-day month (N=720) and
                ' k=360, it is 50.0007, so cumulative sums of 10, 25, 45 and 60 select i=3. If the
                ' sums never reach the threshold, i stops at 7.
                grenze = 100 * (k / (ds * 24)) + 0.5 / (ds * 24)
                i = -1 : sum = 0
                Do While sum < grenze And i < 7
                    i = i + 1
                    sum = sum + wrichtung(d, i)
                Loop
                'Markoff-Prozess
                If k > 1 Then
                    ' The noise is indexed by rank and stays 0 for the first two ranks.
                    afl0(k) = 0.914 * afl0(k - 1) + 8 * mnd_math.Gauss()
                Else
                    afl0(k) = 0
                End If
                ' The hour index is split into day of month and hour, and the month offset is
                ' taken from tnr.
                globaldefinitions.dofm = Int(ab(k) / 24)
                globaldefinitions.dofy = globaldefinitions.dofm + globaldefinitions.tnr(d + 1, globaldefinitions.sy(d + 1))
                globaldefinitions.hi = ab(k) - globaldefinitions.dofm * 24
                ' Sector i is placed at i*45-12.5 plus the noise rounded to 0.1. For example, i=0
                ' gives -12.5, which wraps to 347.5.
                globaldefinitions.dd(globaldefinitions.dofy, globaldefinitions.hi) = (i * 45 - 12.5) + System.Math.Round(afl0(k), 1)
                If globaldefinitions.dd(globaldefinitions.dofy, globaldefinitions.hi) < 0 Then globaldefinitions.dd(globaldefinitions.dofy, globaldefinitions.hi) = globaldefinitions.dd(globaldefinitions.dofy, globaldefinitions.hi) + 360
                If globaldefinitions.dd(globaldefinitions.dofy, globaldefinitions.hi) > 360 Then globaldefinitions.dd(globaldefinitions.dofy, globaldefinitions.hi) = globaldefinitions.dd(globaldefinitions.dofy, globaldefinitions.hi) - 360
            Next k
        Next
        mnd_math.winddir_proportion()
    End Sub

End Module
