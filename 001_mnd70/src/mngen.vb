' Splits hourly global irradiance into beam and diffuse parts, transposes them onto the tilted
' plane, and averages every component per month and per year. TiltHourData walks each month's days
' and each of their 24 hours. It uses measured diffuse where available and otherwise estimates
' beam from the previous, current and next hour's global value and zenith angle. Module arrays
' such as Gh, dh, Bm, Gkh, Dkh and BMh are both read and overwritten in place. The module arrays
' ending in Month hold the averages, with index 12 holding the annual value, and -999 throughout
' marks a missing value.
Imports System.Math
Partial Module mngen
    ''' <summary>
    ''' Set per hour only when diffuse must be estimated: it holds td(dofy, hi), or -999 when that
    ''' value is below -200, and is passed to DirInt2 and Dir_aus.
    ''' </summary>
    Dim Taup As Single
    Dim dirk, difk, gk As Single
    Dim x1 As Single
    Dim CosTheta As Single
    Private Const ktp As Double = 1.041
    Dim dtti As Single
    Private Const MAXREP As Integer = 10
    Dim ktm(12) As Single
    Dim ktdmax(365) As Single
    Dim tddmin(11) As Single
    Dim tddmax(11) As Single
    Dim tdm(6, 11) As Single
    Dim ktx(365, 23) As Single
    Dim kty(365, 23) As Single
    Dim gkm(126, 12) As Single
    Dim rdt(319) As Single

    Public Sub TiltHourData()
        Dim x As Single
        Dim Beam, Dif, glob As Single
        Dim DaysPerMonth(12) As Short
        ' Slots 0, 1 and 2 hold the global value and zenith angle of the previous, current and
        ' next hour, which the diffuse-split routines take together.
        Dim Ta(2), Zsy(2) As Double
        Dim m As Short
        Dim tecco As String

        Try
            Ta(0) = -999
            Ta(1) = -999
            Ta(2) = -999
            Zsy(0) = -999
            Zsy(1) = -999
            Zsy(2) = -999
            Taup = -999

            ' Index 12 collects the annual sums and must start at zero before any month adds into
            ' it.
            ghmonth(12) = 0
            DhMonth(12) = 0
            BmMonth(12) = 0
            gkmonth(12) = 0
            DkMonth(12) = 0
            BmhMonth(12) = 0
            bkmonth(12) = 0
            DaysPerMonth(12) = 0

            SetAlbedoN()

            For m = 0 To 11
                ghmonth(m) = 0
                DhMonth(m) = 0
                BmMonth(m) = 0
                gkmonth(m) = 0
                DkMonth(m) = 0
                BmhMonth(m) = 0
                bkmonth(m) = 0
                DaysPerMonth(m) = 0

                ' Each month covers the day indices from its own tnr value up to one below the
                ' next month's, so consecutive months never share a day.
                For dofy = tnr(m + 1, sy(m + 1)) + 1 - 1 To tnr(m + 2, sy(m + 2)) - 1
                    SetDay(dofy)
                    For hi = 0 To 23

                        ' A diffuse value above -5 counts as measured, so beam can be derived
                        ' directly from global minus diffuse.
                        If dh(dofy, hi) > -5 Then
                            ' SetHour updates sinhs and Zs, which the following lines read, so it
                            ' must run before them.
                            SetHour(hi, True)
                            Ta(1) = Gh(dofy, hi)
                            Zsy(1) = Zs
                            Beam = Beam_max(sinhs)
                            If ((Gh(dofy, hi) > 0) And (sinhs > 0)) Then
                                x = ((Gh(dofy, hi) - dh(dofy, hi)) / sinhs)
                            Else : x = 0
                            End If
                            ' Beam is capped at Beam_max, and diffuse is recomputed so that
                            ' diffuse plus beam times sinhs still equals global. With Gh 500, dh
                            ' 100 and sinhs 0.5, x is 800; if the cap is 700, then x becomes 700
                            ' and dh becomes 150.
                            If (x > Beam) Then
                                x = Beam
                                dh(dofy, hi) = Gh(dofy, hi) - x * sinhs
                            End If
                            Bm(dofy, hi) = x

                            ' A positive tilt angle hands the three horizontal components to the
                            ' selected transposition routine, which fills the tilted arrays. A
                            ' flat plane just copies the horizontal values.
                            If (FlNeigDeg > 0) Then
                                Select Case Tilt_model
                                    Case Model.Perez : Call TiltPerez(Gh(dofy, hi), dh(dofy, hi), x, SHF, rhody(dofy))
                                    Case Model.Hay : Call tilthay(Gh(dofy, hi), dh(dofy, hi), x, SHF, rhody(dofy))
                                    Case Model.Gueymard : Call tiltgueymard(Gh(dofy, hi), dh(dofy, hi), x, SHF, rhody(dofy))
                                    Case Model.Skartveit : Call tiltskart(Gh(dofy, hi), dh(dofy, hi), x, SHF, rhody(dofy))
                                End Select
                            Else
                                Gkh(dofy, hi) = Gh(dofy, hi)
                                Dkh(dofy, hi) = dh(dofy, hi)
                                BMh(dofy, hi) = x
                            End If
                        ElseIf Gh(dofy, hi) < -9 Then
                            Gh(dofy, hi) = -999
                            dh(dofy, hi) = -999
                            Bm(dofy, hi) = -999
                            BMh(dofy, hi) = -999
                            Gkh(dofy, hi) = -999
                            Dkh(dofy, hi) = -999
                            x = -999
                            glob = -999
                            Dif = -999
                            Beam = -999
                        ElseIf Gh(dofy, hi) > 0 Then
                            Select Case hi
                                Case 0 To 22
                                    SetHour(hi + 1, True)
                                    Ta(2) = Gh(dofy, hi + 1)
                                    Zsy(2) = Zs
                                ' Hour 23 needs the next day's hour 0. SetDay switches day for
                                ' that zenith lookup and is switched back afterwards. On day 365
                                ' and beyond, this day's own hour 0 global value is used instead.
                                Case 23
                                    SetDay(dofy + 1)
                                    SetHour(0, True)
                                    If (dofy < 365) Then
                                        Ta(2) = Gh(dofy + 1, 0)
                                    Else : Ta(2) = Gh(dofy, 0)
                                    End If
                                    Zsy(2) = Zs
                                    SetDay(dofy)
                            End Select
                            ' The current hour is set again after the lookahead, because the
                            ' lookahead left sinhs and Zs pointing at the next hour.
                            SetHour(hi, True)
                            Ta(1) = Gh(dofy, hi)
                            Zsy(1) = Zs
                            If td(dofy, hi) < -200 Then
                                Taup = -999.0
                            Else
                                Taup = td(dofy, hi)
                            End If
                            Select Case diffuse_model
                                Case Diffuse.Engerer : x = DirInt2(Ta(0), Ta(1), Ta(2), Zsy(0), Zsy(1), Zsy(2), Taup, I0(dofy))
                                Case Diffuse.Erbs : x = Dir_aus(Ta(0), Ta(1), Ta(2), Zsy(0), Zsy(1), Zsy(2), Taup, I0(dofy))
                                Case Diffuse.Skartveit : x = dirskart(Ta(0), Ta(1), Ta(2), Zsy(0), Zsy(1), Zsy(2), I0(dofy))
                            End Select
                            Beam = Beam_max(sinhs)
                            If x > Beam Then x = Beam
                            Bm(dofy, hi) = x
                            ' Diffuse is derived from the capped beam so that global, diffuse and
                            ' beam stay consistent.
                            dh(dofy, hi) = (Ta(1) - x * sinhs)

                            If (FlNeigDeg > 0) Then
                                Select Case Tilt_model
                                    Case Model.Perez : Call TiltPerez(Gh(dofy, hi), dh(dofy, hi), x, SHF, rhody(dofy))
                                    Case Model.Hay : Call tilthay(Gh(dofy, hi), dh(dofy, hi), x, SHF, rhody(dofy))
                                    Case Model.Gueymard : Call tiltgueymard(Gh(dofy, hi), dh(dofy, hi), x, SHF, rhody(dofy))
                                    Case Model.Skartveit : Call tiltskart(Gh(dofy, hi), dh(dofy, hi), x, SHF, rhody(dofy))
                                End Select
                            Else
                                dh(dofy, hi) = dh(dofy, hi)
                                Bm(dofy, hi) = x
                                Gkh(dofy, hi) = Gh(dofy, hi)
                                Dkh(dofy, hi) = dh(dofy, hi)
                                BMh(dofy, hi) = Bm(dofy, hi)
                            End If
                        Else
                            dh(dofy, hi) = 0
                            Bm(dofy, hi) = 0
                            Gkh(dofy, hi) = 0
                            Dkh(dofy, hi) = 0
                            BMh(dofy, hi) = 0
                        End If

                        ' Only hours with global above -5 enter the sums, so hours marked -999 do
                        ' not dilute the averages.
                        If Gh(dofy, hi) > -5 Then
                            ghmonth(m) = ghmonth(m) + Gh(dofy, hi)
                            DhMonth(m) = DhMonth(m) + dh(dofy, hi)
                            BmMonth(m) = BmMonth(m) + Bm(dofy, hi)
                            gkmonth(m) = gkmonth(m) + Gkh(dofy, hi)
                            DkMonth(m) = DkMonth(m) + Dkh(dofy, hi)
                            BmhMonth(m) = BmhMonth(m) + BMh(dofy, hi)
                            ' This counter counts valid hours, not days, and index 12 counts them
                            ' over the whole year.
                            DaysPerMonth(m) = DaysPerMonth(m) + 1
                            DaysPerMonth(12) = DaysPerMonth(12) + 1
                            bkz(dofy, hi) = BMh(dofy, hi) * sinhs
                            bkmonth(m) = bkmonth(m) + bkz(dofy, hi)
                        End If
                        ' The current hour becomes the previous hour for the next iteration,
                        ' including across day and month boundaries. Branches that do not set
                        ' Ta(1) carry forward whatever it last held.
                        Ta(0) = Ta(1)
                        Zsy(0) = Zsy(1)
                    Next hi
                Next dofy


                ' Raw sums are added to the annual totals before the month is averaged, so the
                ' annual value is total over total valid hours.
                ghmonth(12) = ghmonth(12) + ghmonth(m)
                DhMonth(12) = DhMonth(12) + DhMonth(m)
                BmMonth(12) = BmMonth(12) + BmMonth(m)
                gkmonth(12) = gkmonth(12) + gkmonth(m)
                DkMonth(12) = DkMonth(12) + DkMonth(m)
                BmhMonth(12) = BmhMonth(12) + BmhMonth(m)
                bkmonth(12) = bkmonth(12) + bkmonth(m)
                ' A month is averaged only if it has more than 18 valid hours per calendar day. A
                ' 31-day month therefore needs more than 558 of its 744 hours; otherwise all its
                ' averages become -999.
                If DaysPerMonth(m) > Sonne.DaysPerMonth(m) * 18 Then
                    ghmonth(m) = ghmonth(m) / DaysPerMonth(m)
                    DhMonth(m) = DhMonth(m) / DaysPerMonth(m)
                    BmMonth(m) = BmMonth(m) / DaysPerMonth(m)
                    gkmonth(m) = gkmonth(m) / DaysPerMonth(m)
                    DkMonth(m) = DkMonth(m) / DaysPerMonth(m)
                    BmhMonth(m) = (BmhMonth(m) / DaysPerMonth(m))
                    bkmonth(m) = (bkmonth(m) / DaysPerMonth(m))
                Else
                    ghmonth(m) = -999
                    DhMonth(m) = -999
                    BmMonth(m) = -999
                    gkmonth(m) = -999
                    DkMonth(m) = -999
                    BmhMonth(m) = -999
                    bkmonth(m) = -999
                End If
            Next m

            ' The year needs more than 7884 valid hours, which is 90% of 8760.
            If DaysPerMonth(12) > 7884 Then
                ghmonth(12) = ghmonth(12) / DaysPerMonth(12)
                DhMonth(12) = DhMonth(12) / DaysPerMonth(12)
                BmMonth(12) = BmMonth(12) / DaysPerMonth(12)
                gkmonth(12) = gkmonth(12) / DaysPerMonth(12)
                DkMonth(12) = DkMonth(12) / DaysPerMonth(12)
                BmhMonth(12) = BmhMonth(12) / DaysPerMonth(12)
                bkmonth(12) = bkmonth(12) / DaysPerMonth(12)
            Else : ghmonth(12) = -999 : DhMonth(12) = -999 : BmMonth(12) = -999 : gkmonth(12) = -999 : DkMonth(12) = -999 : BmhMonth(12) = -999 : bkmonth(12) = -999
            End If
        Catch ex As Exception
            ' The message is rethrown in a plain Exception, so callers see only the text, not the
            ' original exception type.
            tecco = ex.Message
            Throw New System.Exception(tecco)
        End Try


    End Sub

End Module
