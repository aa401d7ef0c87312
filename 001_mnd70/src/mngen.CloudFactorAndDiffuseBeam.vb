' Two procedures derive hourly sky and radiation values from shared hourly arrays indexed by day
' of year and hour of day, with -999 marking missing data. CloudFactor compares the measured
' diffuse fraction of global radiation with a clear-sky diffuse fraction to get an hourly value
' between 0 and 8. It interpolates the hours outside the daylight window, rounds the result, maps
' it through relative humidity to a second value, and forms monthly and annual means. DiffuseBeam2
' splits global horizontal radiation into diffuse and beam parts, either from measured diffuse or
' from one of three decomposition functions, and caps the beam. It can rescale a month's diffuse
' values to a monthly reference before averaging. Both read sun variables such as hs, sinhs and Zs
' right after calling Sonne's day and hour setters, so the order of those calls matters.
Imports System.Math

Partial Module mngen
    ''' <summary>
    ''' Works month by month and fills bew, nnop and the means in bgi and bgo, with slot 12 holding
    ''' the annual value.
    ''' </summary>
    Public Sub CloudFactor()
        ' Rows are the days of the current month. Row dm is one extra row, seeded from the last
        ' day so that the last day's evening has a target to interpolate toward.
        Dim cf(32, 23) As Single
        Dim f, g, md, e As Single
        Dim ratio As Object
        Dim i, dm, month As Short
        Dim nnp As Single
        ' Index dofm+1 holds the first (n1) and last (n2) anchor hour of day dofm. Indexes 0 and
        ' dm+1 are padding for the neighbours of the first and last day.
        Dim n1(32) As Integer, n2(32) As Integer
        bgi(12) = 0 : bgo(12) = 0
        For month = 0 To 11
            dm = Sonne.DaysPerMonth(month)
            bgo(month) = 0
            For dofm = 0 To dm - 1
                ' tnr gives the day-of-year offset of the month's first day.
                dofy = dofm + tnr(month + 1, sy(month + 1))
                i = 0
                If ktdy(dofy) > 0 Then
                    Sonne.Declination(dofy)
                    For hi = 0 To 23
                        Sonne.Sonnenwinkel(hi, True)
                        ' An hour counts as daylight when hs exceeds 0.0873, or 0.01 above
                        ' latitude 60, and Gh is not flagged below -5.
                        If (hs > 0.0873 Or (latitude > 60 And hs > 0.01)) And Gh(dofy, hi) > -5 Then
                            i += 1
                            If Gh(dofy, hi) <> -999 Then
                                If Gcs(dofy, hi) > 0 And Gh(dofy, hi) > 0 Then
                                    ' Example: dh/Gh = 0.5 and gdif/Gcs = 0.2 give 0.5/0.8 =
                                    ' 0.625, which becomes 0.71875 after the 1.15 factor.
                                    ratio = (1 - dh(dofy, hi) / Gh(dofy, hi)) / (1 - gdif(dofy, hi) / Gcs(dofy, hi))
                                    ratio *= 1.15 ' 15% mehr, da Wirkung beim ungleichmaessigen Druck nicht so stark wie beim ringumlaufenden Druck
                                    If ratio < 1 Then
                                        ' Continuing the example: 1 - 0.71875 = 0.28125, divided
                                        ' by 0.825 gives 0.3409, and its square root times 8 gives
                                        ' about 4.67. A ratio of 1 or more means 0.
                                        cf(dofm, hi) = 8 * Sqrt((1 - ratio) / 0.825)
                                    Else
                                        cf(dofm, hi) = 0
                                    End If
                                End If
                                If cf(dofm, hi) < 0 Then cf(dofm, hi) = 0
                                If cf(dofm, hi) > 8 Then cf(dofm, hi) = 8
                            Else
                                cf(dofm, hi) = -999
                            End If
                            ' n1 becomes the second daylight hour and n2 the last one, so the
                            ' anchors skip the first daylight hour.
                            If i = 2 Then n1(dofm + 1) = hi
                            n2(dofm + 1) = hi
                        End If
                    Next hi
                    ' The anchors are narrowed: n1 is at least 2 and n2 moves in by one. If that
                    ' leaves n2 <= n1, both are widened. For example, n1 = 7 and n2 = 8 give n2 =
                    ' 7, which then becomes n2 = 8 and n1 = 6.
                    If n2(dofm + 1) > 23 Then n2(dofm + 1) = 23
                    If n1(dofm + 1) < 2 Then n1(dofm + 1) = 2
                    n2(dofm + 1) -= 1
                    If n2(dofm + 1) <= n1(dofm + 1) Then n2(dofm + 1) += 1 : n1(dofm + 1) -= 1

                Else
                    For hi = 0 To 23
                        cf(dofm, hi) = 4
                    Next hi
                    ' Days with ktdy <= 0 use a flat value of 4 and fixed anchors 6 and 18.
                    n2(dofm + 1) = 18
                    n1(dofm + 1) = 6
                End If
            Next dofm
            n2(0) = n2(1)
            ' The first day has no previous day, so the padding uses day 0's own values.
            cf(0, n2(0)) = cf(0, n1(1))
            n1(dm + 1) = n1(dm)
            ' Seeds row dm at the last day's first anchor hour. The md lookup for the last day
            ' reads this value.
            cf(dm, n1(dm - 1 + 1)) = cf(dm - 1, n1(dm - 1 + 1))
            'Interpolation erster/letzter Tag
            For dofm = 0 To dm - 1
                dofy = dofm + tnr(month + 1, sy(month + 1))
                If ktdy(dofy) > 0 Then
                    ' f and e are today's values at the first and last anchor. g is the previous
                    ' evening's anchor value, or e on the first day. md is the next morning's
                    ' anchor value.
                    f = cf(dofm, n1(dofm + 1))
                    e = cf(dofm, n2(dofm + 1))
                    If dofm > 0 Then g = cf(dofm - 1, n2(dofm - 1 + 1)) Else g = cf(dofm, n2(dofm + 1))
                    md = cf(dofm + 1, n1(dofm + 1 + 1))
                    For hi = 0 To 23
                        If hi < n1(dofm + 1) Then
                            If f = -999 Or g = -999 Then
                                cf(dofm, hi) = -999
                            Else
                                If dofm > 0 Then
                                    ' Hours before n1 run linearly from g to f across the night.
                                    ' Example: previous n2 = 18, n1 = 6 and hi = 0 give 6/12 =
                                    ' 0.5, halfway between g and f.
                                    cf(dofm, hi) = (f - g) * ((24 - n2(dofm - 1 + 1) + hi) / (24 - n2(dofm - 1 + 1) + n1(dofm + 1))) + g
                                Else
                                    cf(dofm, hi) = (f - g) * ((24 - n2(dofm + 1) + hi) / (24 - n2(dofm + 1) + n1(dofm + 1))) + g
                                End If
                            End If
                        End If
                        If hi > n2(dofm + 1) Then
                            If md = -999 Or e = -999 Then
                                cf(dofm, hi) = -999
                            Else
                                ' Hours after n2 run from e toward md. Example: n2 = 18, next n1 =
                                ' 6 and hi = 21 give 3/12 = 0.25 of the way.
                                cf(dofm, hi) = (md - e) * ((hi - n2(dofm + 1)) / (24 - n2(dofm + 1) + n1(dofm + 1 + 1))) + e
                            End If
                        End If
                        ' bgi sums the rounded value of each hour of days with ktdy > 0.
                        bew(dofy, hi) = Round(cf(dofm, hi))
                        bgi(month) += bew(dofy, hi)
                        If rh(dofy, hi) > 80 Then
                            ' The rounded value is mapped linearly, with a different line for
                            ' humidity above 80, above 5, or 5 and below. Negative results are
                            ' clamped to 0 before rounding.
                            nnp = 0.965 * bew(dofy, hi) - 0.187
                        ElseIf rh(dofy, hi) > 5 Then
                            nnp = 0.858 * bew(dofy, hi) + 0.012
                        Else
                            nnp = 0.8995 * bew(dofy, hi) - 0.061
                        End If
                        If nnp < 0 Then nnp = 0
                        nnop(dofy, hi) = Round(nnp)
                        bgo(month) += nnop(dofy, hi)
                    Next hi
                Else
                    ' Days with ktdy <= 0 get fixed values of 4 and 3, which are not added to bgi
                    ' or bgo.
                    For hi = 0 To 23
                        bew(dofy, hi) = 4
                        nnop(dofy, hi) = 3
                    Next hi
                End If
            Next dofm
            ' Monthly means divide by every hour of the month (24*dm). The annual slot is the
            ' plain mean of the twelve monthly means.
            bgi(month) /= 24 * dm
            bgi(12) += bgi(month)
            bgo(month) /= 24 * dm
            bgo(12) += bgo(month)
        Next month
        bgi(12) /= 12
        bgo(12) /= 12
    End Sub

    ''' <summary>
    ''' Processes each month's hours and fills dh, Bm and bkz, then averages monthly and annual sums
    ''' into the Month arrays, where slot 12 is the annual value.
    ''' </summary>
    Public Sub DiffuseBeam2()
        Dim ndm(12) As Short, i As Short, dh1 As Single, Ekr As Single, Bmax, Bh, Ih As Single, month As Short
        Try
            ' Sliding windows over hours: 0 is the previous hour, 1 the current and 2 the next.
            ' They start at -999, so the first hour has no predecessor.
            Dim isgwin(2) As Double, hszw(2) As Double
            isgwin(0) = -999
            isgwin(1) = -999
            isgwin(2) = -999

            hszw(0) = -999
            hszw(1) = -999
            hszw(2) = -999

            Taup = -999

            ghmonth(12) = 0 : DhMonth(12) = 0 : BmMonth(12) = 0 : gkmonth(12) = 0 : DkMonth(12) = 0 : BmhMonth(12) = 0 : bkmonth(12) = 0 : ghhmonth(12) = 0 : DhhMonth(12) = 0
            ndm(12) = 0
            Sonne.SetAlbedoN()

            For month = 0 To 11 'Bearbeitung pro Monat
                ghmonth(month) = 0 : DhMonth(month) = 0 : BmMonth(month) = 0 : gkmonth(month) = 0 : DkMonth(month) = 0 : bkmonth(month) = 0 : ghhmonth(month) = 0 : DhhMonth(month) = 0 : BmhMonth(month) = 0
                ndm(month) = 0
                For dofy = tnr(month + 1, sy(month + 1)) To tnr(month + 2, sy(month + 2)) - 1
                    Sonne.SetDay(dofy)
                    i = 0
                    For hi = 0 To 23
                        ' Diffuse is present. Beam normal comes from (Gh - dh)/sinhs. When it
                        ' exceeds Beam_max it is capped and dh is recomputed, so Gh = dh +
                        ' Bh*sinhs still holds.
                        If dh(dofy, hi) > -5 Then
                            Sonne.SetHour(hi, True)
                            isgwin(1) = Gh(dofy, hi)
                            hszw(1) = Zs

                            Bmax = Sonne.Beam_max(sinhs)

                            If Gh(dofy, hi) > 0 And sinhs > 0 Then
                                Bh = (Gh(dofy, hi) - dh(dofy, hi)) / sinhs
                            Else
                                Bh = 0
                            End If

                            If Bh > Bmax Then
                                Bh = Bmax
                                dh(dofy, hi) = Gh(dofy, hi) - Bh * sinhs
                            End If
                            Bm(dofy, hi) = Bh
                            If SHF Then Horizonhour(Gh(dofy, hi), dh(dofy, hi), Bh, rhody(dofy))

                        ElseIf Gh(dofy, hi) < -9 Then
                            Gh(dofy, hi) = -999
                            dh(dofy, hi) = -999
                            Bm(dofy, hi) = -999
                            Bh = -999
                            Ih = -999
                            Ekr = -999
                            dh1 = -999

                        Else
                            ' Diffuse is missing but Gh is present. The next hour's Gh and Zs are
                            ' gathered first, and doing so moves Sonne's shared state to that
                            ' hour.
                            Select Case hi
                                Case 0 To 22
                                    Sonne.SetHour(hi + 1, True)
                                    isgwin(2) = Gh(dofy, hi + 1)
                                    hszw(2) = Zs
                                Case 23
                                    ' At hour 23 the next value is hour 0 of the following day.
                                    ' Day 365 reuses its own hour 0. SetDay(dofy) must then
                                    ' restore the current day.
                                    Sonne.SetDay(dofy + 1) : Sonne.SetHour(0, True)
                                    If dofy < 365 Then
                                        isgwin(2) = Gh(dofy + 1, 0)
                                    Else
                                        isgwin(2) = Gh(dofy, 0)
                                    End If
                                    hszw(2) = Zs
                                    Sonne.SetDay(dofy)
                            End Select

                            ' Resets Sonne to the current hour, so sinhs and Zs used below belong
                            ' to this hour and not the next.
                            Sonne.SetHour(hi, True)
                            isgwin(1) = Gh(dofy, hi)
                            hszw(1) = Zs

                            ' A dew point below -200 is passed on as -999.
                            If td(dofy, hi) < -200 Then
                                Taup = -999
                            Else
                                Taup = td(dofy, hi)
                            End If

                            ' Any diffuse_model other than 0, 1 or 2 leaves Bh at its previous
                            ' value.
                            Select Case diffuse_model
                                Case 0 'Erbs
                                    Bh = DirInt2(isgwin(0), isgwin(1), isgwin(2), hszw(0), hszw(1), hszw(2), Taup, Sonne.I0(dofy))
                                Case 1 'Ahmad & Tiwari
                                    Bh = Dir_aus(isgwin(0), isgwin(1), isgwin(2), hszw(0), hszw(1), hszw(2), Taup, Sonne.I0(dofy))
                                Case 2 'Skartveit
                                    Bh = dirskart(isgwin(0), isgwin(1), isgwin(2), hszw(0), hszw(1), hszw(2), Sonne.I0(dofy))
                            End Select

                            'Skartveit liefert Wert > bmax
                            Bmax = Sonne.Beam_max(sinhs)

                            If Bh > Bmax Then
                                Bh = Bmax
                            End If

                            ' Diffuse is derived as the remainder of global radiation after the
                            ' capped beam's horizontal part.
                            dh(dofy, hi) = isgwin(1) - Bh * sinhs
                            Bm(dofy, hi) = Bh
                            If SHF Then Horizonhour(Gh(dofy, hi), dh(dofy, hi), Bh, rhody(dofy))
                        End If

                        ' Only hours with Gh above -5 add to the sums and the counts. bkz is the
                        ' horizontal beam, taken from the horizon-adjusted values when SHF is set.
                        If Gh(dofy, hi) > -5 Then
                            ghmonth(month) += Gh(dofy, hi) : DhMonth(month) += dh(dofy, hi) : BmMonth(month) += Bm(dofy, hi)
                            ndm(month) += 1
                            ndm(12) += 1
                            If SHF Then
                                ghhmonth(month) += Gkh(dofy, hi) : DhhMonth(month) += Dkh(dofy, hi) : BmhMonth(month) += BMh(dofy, hi)
                                bkz(dofy, hi) = Gkh(dofy, hi) - Dkh(dofy, hi)
                            Else
                                bkz(dofy, hi) = Gh(dofy, hi) - dh(dofy, hi)
                            End If
                            bkmonth(month) += bkz(dofy, hi)
                            If SHF Then i += 1
                        End If
                        ' Shifts the window so the current hour becomes the previous one for the
                        ' next iteration.
                        isgwin(0) = isgwin(1)
                        hszw(0) = hszw(1)
                    Next hi
                Next dofy
                If dhiori(month) > 0 And DhMonth(month) > 0 And ndm(month) > 18 Then

                    ' Example: reference 60 and mean diffuse 50 give Korr = 1.2. Since |1 - 1.2| =
                    ' 0.2 > 0.05, the month is rescaled.
                    Dim Korr As Single = dhiori(month) / (DhMonth(month) / ndm(month))

                    If Math.Abs(1 - Korr) > 0.05 Then

                        ghmonth(month) = 0 : DhMonth(month) = 0 : BmMonth(month) = 0
                        ' The month's hours are removed from the annual count before the recount
                        ' adds them back.
                        ndm(12) -= ndm(month)
                        ndm(month) = 0

                        For dofy = tnr(month + 1, sy(month + 1)) To tnr(month + 2, sy(month + 2)) - 1
                            Sonne.SetDay(dofy)
                            For hi = 0 To 23
                                Sonne.SetHour(hi, True)
                                ' Only positive diffuse values are scaled. They are capped at Gh,
                                ' and Bm is recomputed only while the sun is up.
                                If dh(dofy, hi) > 0 Then
                                    dh(dofy, hi) = dh(dofy, hi) * Korr
                                    If dh(dofy, hi) > Gh(dofy, hi) Then dh(dofy, hi) = Gh(dofy, hi)
                                    If sinhs > 0 Then Bm(dofy, hi) = (Gh(dofy, hi) - dh(dofy, hi)) / sinhs
                                End If

                                If Gh(dofy, hi) > -5 Then
                                    ghmonth(month) += Gh(dofy, hi) : DhMonth(month) += dh(dofy, hi) : BmMonth(month) += Bm(dofy, hi)
                                    ndm(month) += 1
                                    ndm(12) += 1
                                End If
                            Next hi
                        Next dofy
                    End If
                End If
                ' Annual sums are taken before the monthly division, so the annual mean is
                ' weighted by hours, not by months.
                ghmonth(12) += ghmonth(month) : DhMonth(12) += DhMonth(month) : BmMonth(12) += BmMonth(month) : bkmonth(12) += bkmonth(month)
                ' A monthly mean needs on average more than 18 valid hours per day, for example
                ' more than 558 hours in a 31-day month. Otherwise it is -999.
                If ndm(month) > Sonne.DaysPerMonth(month) * 18 Then
                    ghmonth(month) /= ndm(month) : DhMonth(month) /= ndm(month) : BmMonth(month) /= ndm(month) : bkmonth(month) /= ndm(month)
                Else
                    ghmonth(month) = -999 : DhMonth(month) = -999 : BmMonth(month) = -999 : bkmonth(month) = -999
                End If
                If SHF Then
                    ghhmonth(12) += ghhmonth(month) : DhhMonth(12) += DhhMonth(month) : BmhMonth(12) += BmhMonth(month)
                    If ndm(month) > Sonne.DaysPerMonth(month) * 18 Then
                        ghhmonth(month) /= ndm(month) : DhhMonth(month) /= ndm(month) : BmhMonth(month) /= ndm(month)
                    Else
                        ghhmonth(month) = -999 : DhhMonth(month) = -999 : BmhMonth(month) = -999
                    End If
                End If
            Next month
            ' The annual means need more than 7884 valid hours in total.
            If ndm(12) > 7884 Then
                ghmonth(12) /= ndm(12) : DhMonth(12) /= ndm(12) : BmMonth(12) /= ndm(12) : bkmonth(12) /= ndm(12)
            Else
                ghmonth(12) = -999 : DhMonth(12) = -999 : BmMonth(12) = -999 : bkmonth(12) = -999
            End If
            If SHF Then
                If ndm(12) > 7884 Then
                    ghhmonth(12) /= ndm(12) : DhhMonth(12) /= ndm(12) : BmhMonth(12) /= ndm(12)
                Else
                    ghhmonth(12) = -999 : DhhMonth(12) = -999 : BmhMonth(12) = -999
                End If
            End If

        Catch ex As Exception
            ' Callers receive a plain Exception carrying only the original message, without the
            ' original type or stack trace.
            Dim fehler As String = ex.Message
            Throw New Exception(fehler)
        End Try
    End Sub

End Module
