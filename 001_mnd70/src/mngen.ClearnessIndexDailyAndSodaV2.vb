' Generates a synthetic year of daily values from twelve monthly means, then spreads each day over
' 24 hours. KTdGenCs seeds Rnd from randomseed and reads rows from the random-access table
' KTDlup_csc.rdm. For each month it draws day after day from a row chosen by the month's ratio
' class and the previous day's bin. It repeats the whole month until the mean of the drawn days is
' close enough to ghi, writes ktdy and ghdm, and reports failure through NotPossFlag.
' KThGenSODA_mp_v2 depends on the ghdm values that KTdGenCs fills and turns them into hourly ghmp
' and g0h, with hourly means in ghmpi.
Partial Module mngen


    ''' <summary>
    ''' Fills ktdy and ghdm for every day of the year. It sets NotPossFlag to -1 and returns early
    ''' if a month cannot be matched within the attempt limit; any exception closes the table file
    ''' and is rethrown with only its message.
    ''' </summary>
    Public Sub KTdGenCs()
        Dim xmean As Single
        Dim sdev As Single
        Dim jtag As Single
        Dim runc As Single
        Dim hi As Int16
        Dim klass As Int16
        Dim randm As Int16
        Dim klanz As Int16
        ' One table row: MAXREP bin probabilities for the next day, read by FileGet as a single
        ' record.
        Dim sumh(MAXREP - 1) As Single
        ' Drawn daily values of the current month, indexed by day of month; 32 entries cover the
        ' longest month.
        Dim Km(31) As Single
        Dim ksum_mon(12) As Single
        Dim summe As Single
        Dim limit4 As Single
        Dim runcs As Single
        Dim lnr As Int16
        Dim dummy As Single
        Dim randg As Single
        Dim hvert As Single
        Dim lowl As Single
        Dim low As Int16
        Dim up As Int16
        Dim mitte As Int16
        Dim oben As Int16
        Dim ki As Int16
        Dim anteil As Single

        lnr = FreeFile()
        ChDrive(datadir)
        ChDir(datadir)
        Try
            FileOpen(lnr, datadir & "\KTDlup_csc.rdm", OpenMode.Random, OpenAccess.Read, , 40)
            randg = Rnd(-0.153)
            ' A negative argument makes Rnd reseed from that number, so each randomseed gives a
            ' repeatable sequence; values outside 0 to 10 keep the seed set just above.
            Select Case randomseed
                Case 0, 1 : randg = Rnd(-0.153)
                Case 2 : randg = Rnd(-0.253)
                Case 3 : randg = Rnd(-0.353)
                Case 4 : randg = Rnd(-0.453)
                Case 5 : randg = Rnd(-0.553)
                Case 6 : randg = Rnd(-0.653)
                Case 7 : randg = Rnd(-0.753)
                Case 8 : randg = Rnd(-0.853)
                Case 9 : randg = Rnd(-0.953)
                Case 10 : randg = Rnd(-0.053)
            End Select
            NotPossFlag = 0
            ' The first pass derives two monthly ratios, ksum_mon against gcsi and ktm against
            ' ghex, each 0 when its divisor is not positive.
            For hi = 0 To 11
                If gcsi(hi) > 0 Then
                    ksum_mon(hi) = ghi(hi) / gcsi(hi)
                Else
                    ksum_mon(hi) = 0
                End If
                If ghex(hi) > 0 Then
                    ktm(hi) = ghi(hi) / ghex(hi)
                Else
                    ktm(hi) = 0
                End If
            Next
            For hi = 0 To 11
                klanz = Sonne.DaysPerMonth(hi)
                ' Months split three ways: this stochastic branch for ghi above 2 with ratio under
                ' 0.98, all-zero days when ghi is 2 or less, and days copied from ghmaxdy when the
                ' ratio is 0.98 or more.
                If ghi(hi) > 2 And ksum_mon(hi) < 0.98 Then
                    ' Very low ratios are raised to 0.02 and ghi is rewritten to match; when ghex
                    ' exceeds 400 the floor becomes 0.1, so gcsi 300 gives ghi 30.
                    If ksum_mon(hi) < 0.02 Then
                        ksum_mon(hi) = 0.02 : ghi(hi) = 0.02 * gcsi(hi)
                        If ghex(hi) > 400 And ksum_mon(hi) < 0.1 Then ksum_mon(hi) = 0.1 : ghi(hi) = 0.1 * gcsi(hi)
                        ktm(hi) = ghi(hi) / ghex(hi)
                    End If
                    If ksum_mon(hi) > 1.1 Then
                        ksum_mon(hi) = 1.1 : ghi(hi) = 1.1 * gcsi(hi)
                        If ghex(hi) < 100 And ksum_mon(hi) > 0.9 Then ksum_mon(hi) = 0.9 : ghi(hi) = 0.9 * gcsi(hi)
                        ktm(hi) = ghi(hi) / ghex(hi)
                    End If
                    ' Table class from the monthly ratio: ksum_mon 0.47 gives Int(4.7)+1 = 5; the
                    ' next two lines pin the ends to 1 and MAXREP.
                    klass = Int(10 * ksum_mon(hi)) + 1
                    If ksum_mon(hi) <= 0 Then klass = 1
                    If ksum_mon(hi) >= 1 Then klass = MAXREP
                    jtag = 0.1
                    lowl = 0
                    ' January starts from December's ratio clamped to 0.05..1.1; later months
                    ' start from runc, the last day drawn in the most recent month that took this
                    ' branch.
                    If hi = 0 Then
                        xmean = ksum_mon(11)
                        If xmean < 0.05 Then xmean = 0.05
                        If xmean > 1.1 Then xmean = 1.1
                    Else
                        xmean = runc
                    End If
                    ' randm counts attempts; sdev is the absolute tolerance on the month mean and
                    ' dummy the relative one, and both widen as attempts grow.
                    randm = 0
                    hvert = 0
                    sdev = 1
                    dummy = 0.01
                    ' Redraws the whole month until the mean hvert/klanz lies within sdev of ghi
                    ' or within dummy relative to it; ghi 150 with mean 151.2 passes at the first
                    ' tolerance because the relative error is 0.8%.
                    Do While Not ((Math.Abs(hvert / klanz - ghi(hi)) <= sdev) Or (Math.Abs(1 - hvert / klanz / ghi(hi)) <= dummy))
                        runcs = 0
                        hvert = 0
                        For dofm = 0 To klanz - 1
                            ' dofy is the day of year: day of month plus the month's start offset
                            ' from tnr.
                            dofy = dofm + tnr(hi + 1, sy(hi + 1))
                            ktdmax(dofy) = 1.02
                            If dofm > 0 Then
                                If Km(dofm - 1) > ktdmax(dofy) Then Km(dofm - 1) = ktdmax(dofy)
                                If Km(dofm - 1) < lowl Then Km(dofm - 1) = lowl
                                ' 1-based bin of the previous day's value after clamping to
                                ' lowl..ktdmax: with lowl 0 and jtag 0.1, 0.37 gives Int(4.7) = 4.
                                low = Int(1 + (Km(dofm - 1) - lowl) / jtag)
                            Else
                                If xmean > ktdmax(dofy) Then xmean = ktdmax(dofy)
                                If xmean < lowl Then xmean = lowl
                                low = Int(1 + (xmean - lowl) / jtag)
                            End If
                            If low > MAXREP Then low = MAXREP
                            ' The record number combines class and previous bin, so each class
                            ' owns MAXREP consecutive records.
                            FileGet(lnr, sumh, (klass - 1) * MAXREP + low)
                            If klass < 3 Or klass = MAXREP Then 'Verhinderung zu vieler Nullen und zu weniger Eins' bei beiden Extremen
                                limit4 = 0
                                For ki = 0 To MAXREP - 1
                                    limit4 = sumh(ki) + limit4
                                Next ki
                                ' In an extreme class whose row totals under 0.98, three bins
                                ' ending at the previous day's bin get 0.333 each, shifted to stay
                                ' within 0..9; low 1 gives bins 0, 1 and 2.
                                If limit4 < 0.98 Then
                                    up = low - 2 : mitte = low - 1 : oben = low
                                    If up < 0 Then up = 0 : mitte = 1 : oben = 2
                                    If oben > 9 Then up = 7 : mitte = 8 : oben = 9
                                    sumh(up) = 0.333
                                    sumh(mitte) = 0.333
                                    sumh(oben) = 0.333
                                End If
                            End If

                            randg = Rnd()
                            ki = -1
                            limit4 = 0
                            ' Inverse-CDF draw: walks the cumulative sum until it reaches randg,
                            ' stopping at the last bin if the row sums to less.
                            Do While Not (limit4 >= randg Or ki >= MAXREP - 1)
                                ki = ki + 1
                                limit4 = sumh(ki) + limit4
                            Loop

                            If sumh(ki) > 0 Then
                                ' anteil is how far the cumulative sum overshoots randg as a
                                ' fraction of the bin, and the next assignment steps back by it
                                ' inside the bin: ki 3, sumh(3) 0.2, cumulative 0.6 and randg 0.55
                                ' give anteil 0.25 and Km 0.1*(4-0.25) = 0.375.
                                anteil = (limit4 - randg) / sumh(ki)
                            Else
                                anteil = 0
                            End If
                            Km(dofm) = lowl + jtag * (ki + 1 - anteil)
                            ' The draw is capped at ktdmax and floored at 0.05, also when its
                            ' product with ghmaxdy is under 2; hvert sums those products for the
                            ' month test.
                            If Km(dofm) > ktdmax(dofy) Then Km(dofm) = ktdmax(dofy)
                            If Km(dofm) < 0.05 Or Km(dofm) * ghmaxdy(dofy) < 2 Then Km(dofm) = 0.05
                            runcs = runcs + Km(dofm)
                            hvert = hvert + Km(dofm) * ghmaxdy(dofy)
                        Next dofm
                        ' After the For loop dofm equals klanz, so this keeps the month's last
                        ' drawn day as the start value for the next month.
                        runc = Km(dofm - 1)
                        ' Gives up once the attempt counter passes 1250: flag -1, table closed,
                        ' and this and later months get no ktdy or ghdm.
                        If randm > 1250 Then NotPossFlag = -1 : FileClose(lnr) : Exit Sub
                        'Anpassung Eingangsparameter an Iterationserfordernisse
                        If randm = 250 Then sdev = 3 : dummy = 0.03
                        ' At attempt 500 the class also moves one step, down if the mean is more
                        ' than 5 above ghi and otherwise up, clamped to 1..MAXREP.
                        If randm = 500 Then
                            If hvert / klanz - ghi(hi) > 5 Then
                                klass = klass - 1 : If klass < 1 Then klass = 1
                            Else
                                klass = klass + 1 : If klass > MAXREP Then klass = MAXREP
                            End If
                            sdev = 6 : dummy = 0.06
                        End If
                        If randm = 750 Then sdev = 12 : dummy = 0.1
                        If randm = 1000 Then sdev = 18 : dummy = 0.15
                        randm = randm + 1

                    Loop
                    ' Once the tolerance has widened beyond 5 (attempt 500 onward), ghi takes the
                    ' achieved mean so that later code sees the value actually produced.
                    If sdev > 5 Then ghi(hi) = hvert / klanz
                    For dofm = 0 To klanz - 1
                        dofy = tnr(hi + 1, sy(hi + 1)) + dofm
                        If ghexdy(dofy) > 0 Then
                            ' Km is relative to ghmaxdy; this re-expresses it relative to ghexdy,
                            ' so ghdm equals Km times ghmaxdy whenever ghexdy is positive.
                            ktdy(dofy) = Km(dofm) * ghmaxdy(dofy) / ghexdy(dofy)
                            ghdm(dofy) = ktdy(dofy) * ghexdy(dofy)
                        Else
                            ktdy(dofy) = 0
                            ghdm(dofy) = 0
                        End If
                    Next dofm
                ElseIf ghi(hi) <= 2 Then
                    For dofm = 0 To klanz - 1
                        dofy = tnr(hi + 1, sy(hi + 1)) + dofm
                        ktdy(dofy) = 0
                        ghdm(dofy) = 0
                    Next dofm
                Else
                    ' High-ratio days come straight from ghmaxdy. If the month mean misses ghi by
                    ' more than 1 and by more than 1%, each day is scaled by ghi over the mean,
                    ' capped at 1.1 times its unscaled ratio, and ghi is reset to the new mean.
                    hvert = 0
                    For dofm = 0 To klanz - 1
                        dofy = tnr(hi + 1, sy(hi + 1)) + dofm
                        If ghexdy(dofy) > 0 Then
                            ktdy(dofy) = ghmaxdy(dofy) / ghexdy(dofy)
                        Else 'diese Zeile soll nichts ändern sondern einen Absturz verhindern
                            ktdy(dofy) = 0
                        End If
                        ghdm(dofy) = ktdy(dofy) * ghexdy(dofy)
                        hvert = hvert + ghdm(dofy)
                    Next dofm
                    If Math.Abs(hvert / klanz - ghi(hi)) > 1 And Math.Abs(1 - hvert / klanz / ghi(hi)) > 0.01 Then
                        summe = 0
                        For dofm = 0 To klanz - 1
                            dofy = tnr(hi + 1, sy(hi + 1)) + dofm
                            ktdy(dofy) = ktdy(dofy) / (hvert / klanz / ghi(hi))
                            If ktdy(dofy) > (ghmaxdy(dofy) / ghexdy(dofy)) * 1.1 Then ktdy(dofy) = (ghmaxdy(dofy) / ghexdy(dofy)) * 1.1
                            ghdm(dofy) = ktdy(dofy) * ghexdy(dofy)
                            summe = summe + ghdm(dofy)
                        Next dofm
                        ghi(hi) = summe / klanz
                    End If
                End If
            Next hi
            FileClose(lnr)
            NotPossFlag = 0
        Catch ex As Exception
            Dim meld As String
            meld = ex.Message
            ' Closes the table before rethrowing, so the file number is released even on failure.
            FileClose(lnr)

            Throw New Exception(meld)
        End Try

    End Sub

    ''' <summary>
    ''' Breaks each day's ghdm into 24 hourly ghmp values shaped like gcs, stores I0 times sinhs
    ''' times sunpart in g0h, and leaves in ghmpi each month's mean over all hours and in ghmpi(12)
    ''' the plain average of the twelve.
    ''' </summary>
    Public Sub KThGenSODA_mp_v2()

        Dim sumkh As Single
        Dim DaysPerMonth As Int16
        Dim phixv As Single
        Dim phixn As Single
        Dim nostatv As Int16
        Dim nostatn As Int16
        Dim mnr As Int16
        Dim M As Single
        Dim S As Single
        Dim sumgzv As Single

        nostatn = 0 : nostatv = 0
        For mnr = 0 To 11
            DaysPerMonth = Sonne.DaysPerMonth(mnr)
            If ghi(mnr) > 0 Then
                For dofm = 0 To DaysPerMonth - 1
                    dofy = dofm + tnr(mnr + 1, sy(mnr + 1))
                    M = Sonne.I0(dofy)
                    If ghdm(dofy) > 0 Then
                        ' Sonne.Declination runs once per day before the hourly Sonne.Sonnenwinkel
                        ' calls; hs, sinhs and sunpart are read after each such call.
                        Sonne.Declination(dofy)
                        ' S is what hour 11 gets from the plain scaling, so S over gcs(dofy,11)
                        ' reduces to ghdm over ghmaxdy and serves as the day ratio in the formulas
                        ' below.
                        sumkh = 0 : S = ghdm(dofy) * (gcs(dofy, 11) / ghmaxdy(dofy))
                        For hi = 0 To 23
                            Sonne.Sonnenwinkel(hi, True)
                            If hs > 0.01 Then
                                If ghmaxdy(dofy) > 0 Then
                                    ' The default hourly value scales the gcs profile by the day's
                                    ' ghdm over ghmaxdy.
                                    ghmp(dofy, hi) = ghdm(dofy) * (gcs(dofy, hi) / ghmaxdy(dofy))
                                Else
                                    ghmp(dofy, hi) = 0
                                End If
                                'Reparatur der Clear-Sky-Tage
                                If Math.Abs(IZZone - Fix(longitude / 15 + 0.5)) <= 3 Then
                                    'Februar
                                    If dofy Mod MAXREP < 5 And ghdm(dofy) > 200 _
                                    And ghdm(dofy) / ghmaxdy(dofy) > 0.60 And ghdm(dofy) / ghmaxdy(dofy) < 0.75 Then
                                        ' Applies only when IZZone is within 3 of
                                        ' Fix(longitude/15+0.5) (longitude 8.5 gives 1), for days
                                        ' with dofy Mod MAXREP under 5, ghdm above 200 and ratio
                                        ' 0.60 to 0.75: earlier hours take full gcs, later hours
                                        ' 1.1 times the day ratio times the default.
                                        If hi < 11 Then                      'metinfo zwischen 6 und 15 Uhr
                                            phixv = gcs(dofy, hi)
                                        Else                               'mehr Energie morgens
                                            phixv = 1.1 * (S / gcs(dofy, 11)) * ghdm(dofy) * (gcs(dofy, hi) / ghmaxdy(dofy))
                                        End If
                                        ghmp(dofy, hi) = phixv
                                        If hi = 14 Then nostatv = nostatv + 1
                                    End If
                                    'November
                                    If dofy Mod MAXREP > 4 And ghdm(dofy) < 80 And ghdm(dofy) / ghmaxdy(dofy) > 0.3 And ghdm(dofy) / ghmaxdy(dofy) < 0.45 _
                                        Then
                                        ' Mirror case for dofy Mod MAXREP above 4, ghdm under 80
                                        ' and ratio 0.3 to 0.45, with the hour split reversed and
                                        ' gcs at hour 12 in the ratio.
                                        If hi > 12 Then                      'metinfo zwischen 11 und 17 Uhr
                                            phixn = gcs(dofy, hi) * 0.9             '90% der Clear-Sky-Bestrahlung
                                        Else                               'mehr Energie abends
                                            phixn = 1.1 * (S / gcs(dofy, 12)) * ghdm(dofy) * (gcs(dofy, hi) / ghmaxdy(dofy))
                                        End If
                                        ghmp(dofy, hi) = phixn
                                        If hi = 14 Then nostatn = nostatn + 1
                                    End If
                                End If
                                ' Bounds run in order, so a later one wins: floors at 2% of
                                ' M*sinhs*sunpart and 8% of gcs, a cap at 1.04 times gcs, and for
                                ' small hs a cap at 80% of M*sinhs*sunpart.
                                If ghmp(dofy, hi) < 0.02 * M * sinhs * sunpart Then ghmp(dofy, hi) = 0.02 * M * sinhs * sunpart
                                If ghmp(dofy, hi) < 0.08 * gcs(dofy, hi) Then ghmp(dofy, hi) = 0.08 * gcs(dofy, hi)
                                If ghmp(dofy, hi) > gcs(dofy, hi) * 1.04 Then
                                    ghmp(dofy, hi) = gcs(dofy, hi) * 1.04
                                End If
                                If ghmp(dofy, hi) > M * sinhs * sunpart * 0.80 And hs < 0.1745 _
                                      Then ghmp(dofy, hi) = M * sinhs * sunpart * 0.8
                                g0h(dofy, hi) = Sonne.I0(dofy) * sinhs * sunpart
                            Else
                                ghmp(dofy, hi) = 0
                                g0h(dofy, hi) = 0
                            End If
                            ' Night hours add zero, so sumkh over 24 is the day mean comparable
                            ' with ghdm.
                            ghmpi(mnr) = ghmpi(mnr) + ghmp(dofy, hi) : sumkh = sumkh + ghmp(dofy, hi)
                        Next hi
                        sumkh = sumkh / 24
                        'Reparatur der Kh-Werte, immer wenn Kh um 2 Prozent von GHdm abweicht
                        If Math.Abs((sumkh - ghdm(dofy)) / ghdm(dofy)) > 0.02 Then
                            sumgzv = 0
                            For hi = 0 To 23
                                ghmpi(mnr) = ghmpi(mnr) - ghmp(dofy, hi) 'entferne Monatsmittel aus ghmpi(mnr)
                                ' Sonnenwinkel is called again so the bounds use this hour's
                                ' values; they are reapplied in a different order, so the 8% floor
                                ' of gcs has the last word.
                                Sonne.Sonnenwinkel(hi, True)
                                ghmp(dofy, hi) = ghmp(dofy, hi) * (ghdm(dofy) / sumkh)
                                If ghmp(dofy, hi) < 0.02 * M * sinhs * sunpart Then ghmp(dofy, hi) = 0.02 * M * sinhs * sunpart
                                If ghmp(dofy, hi) > gcs(dofy, hi) * 1.04 Then ghmp(dofy, hi) = gcs(dofy, hi) * 1.04
                                If ghmp(dofy, hi) < 0.08 * gcs(dofy, hi) Then ghmp(dofy, hi) = 0.08 * gcs(dofy, hi)
                                ghmpi(mnr) = ghmpi(mnr) + ghmp(dofy, hi)        'verbesserte Monatsmittel in ghmpi(mnr)
                                sumgzv = sumgzv + ghmp(dofy, hi)
                            Next hi
                            sumgzv = sumgzv / 24
                            ' Clamping can keep the scaled hours from matching ghdm exactly, so
                            ' ghdm takes their mean and daily and hourly data stay consistent.
                            ghdm(dofy) = sumgzv 'Einwegkorrektur: zulasten von Clear-Sky-Tagen zur Verbesserung der Strahlbewölkter Tage
                        End If
                    Else
                        For hi = 0 To 23
                            ghmp(dofy, hi) = 0
                        Next
                    End If
                Next dofm
            Else
                For dofm = 0 To DaysPerMonth - 1
                    dofy = dofm + tnr(mnr + 1, sy(mnr + 1))
                    For hi = 0 To 23
                        ghmp(dofy, hi) = 0
                    Next
                Next
                ghmpi(mnr) = 0
            End If

            ' Mean hourly value over the month, night hours included; ghmpi(12) then becomes the
            ' unweighted mean of the twelve months.
            ghmpi(mnr) = ghmpi(mnr) / (DaysPerMonth * 24)
            ghmpi(12) += ghmpi(mnr)
        Next mnr
        ghmpi(12) = ghmpi(12) / 12
    End Sub

End Module
