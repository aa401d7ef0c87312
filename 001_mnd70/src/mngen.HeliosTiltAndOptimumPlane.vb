' Computes hourly irradiance on a tilted plane with its monthly and yearly means, then searches a
' grid of plane tilts (and optionally azimuths) for the plane with the highest yearly mean.
' HeliosTiltHour walks every day and hour of the year. It takes or derives beam and diffuse
' horizontal values depending on STyp, passes them to the chosen tilt model, and sums the results
' into shared month arrays whose index 12 holds the year. get_stopt sets one plane, runs the
' horizontal or tilted calculation, and copies its 13 means into a row of gkm. StOpHourdata fills
' gkm, picks the best row, and recomputes that plane so the shared arrays end up holding its
' results.
Partial Module mngen

    ''' <summary>
    ''' For each hour, SetDay and SetHour are called before sinhs and Zs are read, so those values
    ''' belong to the hour being processed. Results land in the shared hourly arrays (dh, Bm) and
    ''' the month arrays, not in a return value.
    ''' </summary>
    Sub HeliosTiltHour()
        Dim nsums(12), i As Short
        Dim bmm As Single
        Dim Gh_now As Single
        Dim Gh_next As Single
        Dim Gh_before As Single
        Dim time_now As Double
        Dim time_next As Double
        Dim time_before As Double
        ' The -999 values make the first hour of the year reach the diffuse-split models with no
        ' valid previous hour.
        Gh_next = -999
        Gh_now = -999
        Gh_before = -999
        time_next = -999
        time_now = -999
        time_before = -999
        Taup = -999

        ' Index 12 of each month array is the yearly accumulator and is zeroed here.
        ghmonth(12) = 0.0
        DhMonth(12) = 0.0
        BmMonth(12) = 0.0
        gkmonth(12) = 0.0
        DkMonth(12) = 0.0
        BmhMonth(12) = 0.0
        nsums(12) = 0

        ghmonth(12) = 0
        DhMonth(12) = 0
        BmMonth(12) = 0
        gkmonth(12) = 0
        DkMonth(12) = 0
        BmhMonth(12) = 0
        nsums(12) = 0
        Call SetAlbedoN()
        'Tilt- Daten für "Sonnenberechnung" bereitstellen
        For i = 0 To 11
            ghmonth(i) = 0
            DhMonth(i) = 0
            BmMonth(i) = 0
            gkmonth(i) = 0
            DkMonth(i) = 0
            nsums(i) = 0
            dpm = DaysPerMonth(i)
            For dofm = 0 To (dpm - 1)
                ' tnr(month, sy(month)) gives the day-of-year offset of the month's first day, so
                ' dofy runs across the whole year.
                dofy = dofm + tnr(i + 1, sy(i + 1))
                SetDay(dofy)

                For hi = 0 To 23
                    ' Diffuse is present and STyp is not 1, 11 or 12, so beam comes from the
                    ' horizontal split: Gh 500, dh 200, sinhs 0.5 gives bmm 600.
                    If (((dh(dofy, hi) > -900)) And ((STyp <> 1) And (STyp <> 11) And (STyp <> 12))) Then
                        SetHour(hi, True)
                        If ((Gh(dofy, hi) > 0) And (sinhs > 0)) Then
                            bmm = ((Gh(dofy, hi) - dh(dofy, hi)) / sinhs)
                        Else
                            bmm = 0
                        End If
                        Dim bm_1 As Single = Beam_max(sinhs)
                        ' When beam exceeds Beam_max, dh is recomputed so that Gh = dh + bmm *
                        ' sinhs still holds.
                        If bmm > bm_1 Then
                            bmm = bm_1
                            dh(dofy, hi) = Gh(dofy, hi) - bmm * sinhs
                        End If
                        Bm(dofy, hi) = bmm

                        ' Tilt_model 0 to 3 picks the tilt routine; any other value calls none for
                        ' this hour.
                        Select Case Tilt_model
                            Case 0
                                Call TiltPerez(Gh(dofy, hi), dh(dofy, hi), bmm, SHF, rhody(dofy))
                            Case 1
                                Call tilthay(Gh(dofy, hi), dh(dofy, hi), bmm, SHF, rhody(dofy))
                            Case 2
                                Call tiltgueymard(Gh(dofy, hi), dh(dofy, hi), bmm, SHF, rhody(dofy))
                            Case 3
                                Call tiltskart(Gh(dofy, hi), dh(dofy, hi), bmm, SHF, rhody(dofy))
                        End Select

                    ElseIf STyp = 1 Then
                        SetHour(hi, True)
                        ' With STyp 1 the stored beam is used as is, with no Beam_max clipping.
                        bmm = Bm(dofy, hi)
                        Select Case Tilt_model
                            Case 0
                                Call TiltPerez(Gh(dofy, hi), dh(dofy, hi), bmm, SHF, rhody(dofy))
                            Case 1
                                Call tilthay(Gh(dofy, hi), dh(dofy, hi), bmm, SHF, rhody(dofy))
                            Case 2
                                Call tiltgueymard(Gh(dofy, hi), dh(dofy, hi), bmm, SHF, rhody(dofy))
                            Case 3
                                Call tiltskart(Gh(dofy, hi), dh(dofy, hi), bmm, SHF, rhody(dofy))
                        End Select
                    Else
                        ' This branch covers a missing diffuse value or STyp 11 or 12. Beam is
                        ' then estimated from the previous, current and next global values and
                        ' their Zs times.
                        Select Case hi
                            Case 0 To 22
                                SetHour(hi + 1, True)
                                Gh_next = Gh(dofy, (hi + 1))
                                time_next = Zs
                            Case 23
                                ' For hour 23, the next hour is hour 0 of the following day.
                                ' SetDay moves forward and is restored below, and the last day
                                ' reuses its own hour 0.
                                SetDay(dofy + 1)
                                SetHour(0, True)
                                If dofy < 365 Then
                                    Gh_next = Gh(dofy + 1, 0)
                                Else
                                    Gh_next = Gh(dofy, 0)
                                End If
                                time_next = Zs
                                SetDay(dofy)
                        End Select
                        ' Restores the current hour's sun state after it was moved to the next
                        ' hour.
                        SetHour(hi, True)
                        Gh_now = Gh(dofy, hi)
                        time_now = Zs
                        If (td(dofy, hi) < -900) Then
                            Taup = -999
                        Else
                            Taup = td(dofy, hi)
                        End If

                        'Berechnung Strahlung- diffuser Clrindex Var.: From Horizontal
                        Select Case diffuse_model
                            Case 0
                                ' diffuse_model 0 to 2 picks the split model; any other value
                                ' leaves bmm as it was for the previous hour.
                                bmm = DirInt2(Gh_before, Gh_now, Gh_next, time_before, time_now, time_next, Taup, I0(dofy))
                            Case 1
                                bmm = Dir_aus(Gh_before, Gh_now, Gh_next, time_before, time_now, time_next, Taup, I0(dofy))
                            Case 2
                                bmm = dirskart(Gh_before, Gh_now, Gh_next, time_before, time_now, time_next, I0(dofy))
                        End Select

                        Dim bm_2 As Single = Beam_max(sinhs)
                        If bmm > bm_2 Then bmm = bm_2
                        ' Diffuse is taken as the remainder of global after the clipped beam.
                        dh(dofy, hi) = Gh_now - bmm * sinhs
                        Select Case Tilt_model
                            Case 0
                                Call TiltPerez(Gh(dofy, hi), dh(dofy, hi), bmm, SHF, rhody(dofy))
                            Case 1
                                Call tilthay(Gh(dofy, hi), dh(dofy, hi), bmm, SHF, rhody(dofy))
                            Case 2
                                Call tiltgueymard(Gh(dofy, hi), dh(dofy, hi), bmm, SHF, rhody(dofy))
                            Case 3
                                Call tiltskart(Gh(dofy, hi), dh(dofy, hi), bmm, SHF, rhody(dofy))
                        End Select

                    End If
                    'Werte in Monatsmittel einbringen
                    If Gh(dofy, hi) > -5 Then
                        ' Only hours with Gh above -5 count. In every branch, bmm here is this
                        ' hour's beam.
                        ghmonth(i) = ghmonth(i) + Gh(dofy, hi)
                        DhMonth(i) = DhMonth(i) + dh(dofy, hi)
                        BmMonth(i) = BmMonth(i) + bmm
                        gkmonth(i) = gkmonth(i) + Gkh(dofy, hi)
                        DkMonth(i) = DkMonth(i) + Dkh(dofy, hi)
                        BmhMonth(i) = BmhMonth(i) + BMh(dofy, hi)
                        nsums(i) = nsums(i) + 1
                        nsums(12) = nsums(12) + 1
                    End If
                    ' The previous-hour values are never reset, so they carry across day and month
                    ' boundaries.
                    Gh_before = Gh(dofy, hi) 'Global before calculation step
                    time_before = Zs
                Next hi
            Next dofm
            'impact diffuse clarity by comparison measured / calculated values for Data of Ausburg
            If STyp = 7 And dhimp = True Then
                'impact the diffuse clarity by comparison measured / calculated values for Data of Ausburg
                If Math.Abs(Math.Round(dhi(i) - (DhMonth(i) / nsums(i)), 0)) > 0.5 Then
                    ' Runs when the rounded gap between dhi(i) and the computed monthly diffuse
                    ' mean is 1 or more.
                    Dim divv
                    ' Ratio of the given to the computed mean: with dhi 60 and mean 50, every
                    ' hour's diffuse is scaled by 1.2.
                    divv = dhi(i) / (DhMonth(i) / nsums(i))
                    'redefine diffuse and beam irradiation on tilted plane
                    DhMonth(i) = 0
                    ' ghmonth(i) and nsums(i) keep their first-pass values; only diffuse, beam and
                    ' tilted sums are rebuilt.
                    BmMonth(i) = 0
                    bkmonth(i) = 0
                    gkmonth(i) = 0
                    BmhMonth(i) = 0
                    DkMonth(i) = 0
                    dpm = DaysPerMonth(i)
                    For dofm = 0 To (dpm - 1)
                        dofy = dofm + tnr(i + 1, sy(i + 1))
                        SetDay(dofy)
                        For hi = 0 To 23
                            ' Hours with Gh below -9 are skipped. Hours between -9 and -5 are
                            ' rescaled but not summed.
                            If Gh(dofy, hi) < -9 Then Continue For
                            SetHour(hi, True)
                            dh(dofy, hi) = dh(dofy, hi) * divv
                            'Now the beam irradiation must be recalculated
                            If Gh(dofy, hi) > 0 And sinhs > 0 Then Bm(dofy, hi) = (Gh(dofy, hi) - dh(dofy, hi)) / sinhs Else Bm(dofy, hi) = 0
                            Dim bm_3 As Single = Beam_max(sinhs)
                            If Bm(dofy, hi) > bm_3 Then
                                Bm(dofy, hi) = bm_3
                                ' Same clipping as the first pass, keeping global equal to diffuse
                                ' plus projected beam.
                                dh(dofy, hi) = Gh(dofy, hi) - Bm(dofy, hi) * sinhs
                            End If
                            If Gh(dofy, hi) > -5 Then
                                DhMonth(i) = DhMonth(i) + dh(dofy, hi)
                                BmMonth(i) = BmMonth(i) + Bm(dofy, hi)
                            End If
                            'Now the diffuse irradation on tilted plane must be recalculated
                            Select Case Tilt_model
                                Case 0
                                    Call TiltPerez(Gh(dofy, hi), dh(dofy, hi), Bm(dofy, hi), SHF, rhody(dofy))
                                Case 1
                                    Call tilthay(Gh(dofy, hi), dh(dofy, hi), Bm(dofy, hi), SHF, rhody(dofy))
                                Case 2
                                    Call tiltgueymard(Gh(dofy, hi), dh(dofy, hi), Bm(dofy, hi), SHF, rhody(dofy))
                                Case 3
                                    Call tiltskart(Gh(dofy, hi), dh(dofy, hi), Bm(dofy, hi), SHF, rhody(dofy))
                            End Select
                            If Gh(dofy, hi) > -5 Then
                                gkmonth(i) = gkmonth(i) + Gkh(dofy, hi)
                                DkMonth(i) = DkMonth(i) + Dkh(dofy, hi)
                                BmhMonth(i) = BmhMonth(i) + BMh(dofy, hi)
                            End If
                        Next hi
                    Next dofm
                End If
            End If
            'Calculation der Monatsmittel
            ghmonth(12) = ghmonth(12) + ghmonth(i)
            DhMonth(12) = DhMonth(12) + DhMonth(i)
            BmMonth(12) = BmMonth(12) + BmMonth(i)
            gkmonth(12) = gkmonth(12) + gkmonth(i)
            DkMonth(12) = DkMonth(12) + DkMonth(i)
            BmhMonth(12) = BmhMonth(12) + BmhMonth(i)

            ' A month needs on average more than 18 valid hours per day, e.g. over 558 for 31
            ' days; otherwise its means become -999.
            If nsums(i) > (DaysPerMonth(i) * 18) Then
                ghmonth(i) = ghmonth(i) / nsums(i)
                DhMonth(i) = DhMonth(i) / nsums(i)
                BmMonth(i) = BmMonth(i) / nsums(i)
                gkmonth(i) = gkmonth(i) / nsums(i)
                DkMonth(i) = DkMonth(i) / nsums(i)
                BmhMonth(i) = BmhMonth(i) / nsums(i)
            Else
                ghmonth(i) = -999
                DhMonth(i) = -999
                BmMonth(i) = -999
                gkmonth(i) = -999
                DkMonth(i) = -999
                BmhMonth(i) = -999
            End If
        Next i

        ' 7884 is 90 percent of 8760 hours. Only these six yearly values are turned into means.
        If nsums(12) > 7884 Then
            ghmonth(12) = ghmonth(12) / nsums(12)
            DhMonth(12) = DhMonth(12) / nsums(12)
            BmMonth(12) = BmMonth(12) / nsums(12)
            gkmonth(12) = gkmonth(12) / nsums(12)
            DkMonth(12) = DkMonth(12) / nsums(12)
            BmhMonth(12) = BmhMonth(12) / nsums(12)
        Else
            ghmonth(12) = -999
            DhMonth(12) = -999
            BmMonth(12) = -999
            gkmonth(12) = -999
        End If
    End Sub
    Public Sub get_stopt(ByVal incl_nr As Short)
        ' SetPlane takes the tilt and azimuth set by the caller. With SHF, rdiso comes from
        ' RdZZ_numint and rriso is its complement to one.
        SetPlane(FlNeigDeg, FlAziDeg)
        If SHF = True Then
            rdiso = RdZZ_numint()
            rriso = 1 - rdiso
        End If
        ' A tilt of 0 or less runs the horizontal routine DiffuseBeam2 instead of TiltHourData.
        If FlNeigDeg <= 0 Then
            'Radiation horizontal
            DiffuseBeam2()
        Else
            TiltHourData()
        End If
        Dim daz_s As Short
        ' Only an exact tilt of 0 copies horizontal means; any other tilt copies gkmonth,
        ' including the yearly entry at index 12.
        If FlNeigDeg = 0.0 Then
            If SHF = True Then
                For daz_s = 0 To 12
                    gkm(incl_nr, daz_s) = ghhmonth(daz_s)
                Next daz_s
            Else
                For daz_s = 0 To 12
                    gkm(incl_nr, daz_s) = ghmonth(daz_s)
                Next daz_s
            End If
        Else
            For daz_s = 0 To 12
                gkm(incl_nr, daz_s) = gkmonth(daz_s)
            Next daz_s
        End If
    End Sub

    Public Sub StOpHourdata()
        Dim dl, daz As Single
        Dim rand_nr As Short
        ' The highest tilt tried is the rounded absolute latitude plus 30, capped at 90. Latitude
        ' 48.1 gives 78, so rand_nr = CInt(15.6) = 16, tilts 5 to 80.
        daz = Math.Abs(Math.Round(latitude, 0)) + 30
        If daz > 90 Then daz = 90
        rand_nr = CInt(daz / 5)
        ' The base azimuth is 180 for southern latitudes and 0 otherwise.
        If (latitude < 0) Then
            dl = 180
        Else
            dl = 0
        End If
        FlAziDeg = dl
        Dim in_nr, ia_nr As Short
        ' Clears all 127 rows. Row 0 holds the horizontal means, and rows never computed keep 0.
        For in_nr = 0 To 126
            For ia_nr = 0 To 12
                gkm(in_nr, ia_nr) = 0
            Next ia_nr
        Next in_nr
        If SHF = True Then
            For ia_nr = 0 To 12
                gkm(0, ia_nr) = ghhmonth(ia_nr)
            Next ia_nr
        Else
            For ia_nr = 0 To 12
                gkm(0, ia_nr) = ghi(ia_nr)
            Next ia_nr
        End If
        If SHFGT5 = True Then
            ' Seven azimuths from dl-45 to dl+45 in 15-degree steps. Each azimuth owns a block of
            ' 18 rows, so tilt 20 (in_nr 4) at dl+15 (ia_nr 4) goes to row 76, and the highest row
            ' is 18 + 6*18 = 126.
            For in_nr = 1 To rand_nr
                For ia_nr = 0 To 6
                    FlNeigDeg = in_nr * 5
                    If FlNeigDeg > 90 Then FlNeigDeg = 90
                    FlAziDeg = dl + ia_nr * 15 - 45
                    get_stopt(in_nr + ia_nr * 18)
                Next ia_nr
            Next in_nr
        Else
            For in_nr = 1 To rand_nr
                FlNeigDeg = in_nr * 5
                get_stopt(in_nr)
            Next in_nr
        End If
        Dim i As Short
        Dim optsort() As Single, sort(), ssort As Short
        ReDim optsort(126)
        ReDim sort(126)
        For i = 0 To 126
            optsort(i) = gkm(i, 12)
            sort(i) = i
        Next i
        ' Sorts the yearly column ascending and carries the row numbers along, so sort(126) is the
        ' row with the highest yearly mean.
        Array.Sort(optsort, sort)
        ssort = sort(126)
        ' Turns the row back into a plane: row 76 gives (75 Mod 18)+1 = 4, so 20 degrees, and
        ' 75\18 = 4, so dl+15. Row 0 gives -1 Mod 18 + 1 = 0, a horizontal plane.
        FlNeigDeg = ((sort(126) - 1) Mod 18 + 1) * 5
        If SHFGT5 = True Then
            FlAziDeg = dl + ((sort(126) - 1) \ 18) * 15 - 45
        Else
            FlAziDeg = dl
        End If
        ' Recomputes the winning plane so the shared hourly and monthly arrays hold its values.
        get_stopt(ssort)

        ' The winning row goes into the horizontal or tilted month array to match the plane; the
        ' loop below copies it into gkmonth in every case.
        If FlNeigDeg > 0 Then
            For i = 0 To 12
                gkmonth(i) = gkm(sort(126), i)
            Next i
        ElseIf SHF = True Then
            For i = 0 To 12
                ghhmonth(i) = gkm(sort(126), i)
            Next i
        Else
            For i = 0 To 12
                ghmonth(i) = gkm(sort(126), i)
            Next i
        End If
        For i = 0 To 12
            gkmonth(i) = gkm(sort(126), i)
        Next i

        If SHF = True Then
            ' rdiso and rriso are recomputed for the final plane left by get_stopt.
            rdiso = RdZZ_numint()
            rriso = 1 - rdiso
        End If

    End Sub
End Module
