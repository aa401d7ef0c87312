' Derives monthly and annual lower and upper bounds (arrays ending in n and x) for the gh and tt
' quantities around their interpolated means, and loads per-region monthly zonal means for four
' more quantities from text files in datadir. ReadStatistics calls the two interpolation routines
' first, since they fill ghiori/ttiori, rdyG/rdyT and the nearest distances. It then takes bounds
' from the nearest statistics when those lie within 1500, or else from a region record in
' Extreme.rdm. Results go to shared module arrays in which element 12 holds the annual value. Each
' zonalmean routine picks rows by MNReg, shifts months by six for southern latitudes and, when
' reading fails, sets the months to -999 and rethrows.
Partial Module InterPolation

    Friend Sub ReadStatistics()
        'first read reference period climate, then interpolate coordinates
        Dim i As Short
        Dim nd As Boolean = True
        Dim k As Short
        Dim nmmin, j As Short, jn As String
        Dim fi(13) As Single
        Dim nmvd As Short, fv As Single
        Dim recnr, recoffs As Short
        Dim hulp As Single
        Dim sdx As Single
        ' Stays -999 unless the near tt branch runs, and is copied unchanged into tt_sdx at the
        ' end.
        sdx = -999.0
        ' Must run before anything below reads nearestdist_gh, ghiori or rdyG.
        Call gh_smm_interpolate()
        If nearestdist_gh <= 1500 Then 'not used for inhomogeneity break points
            gh10x(12) = 0.0 : gh10n(12) = 0.0
            For j = 0 To 11
                If rdyG(j + 6) > 0 Then
                    ' Scales the interpolated monthly mean by the station's ratio of low or high
                    ' value to monthly reference. Example: ghiori(0)=100, rdyG(6)=120, rdyG(54)=96
                    ' gives gh10n(0)=80.
                    gh10n(j) = ghiori(j) * rdyG(j + 54) / rdyG(j + 6)
                    gh10x(j) = ghiori(j) * rdyG(j + 66) / rdyG(j + 6)
                Else
                    ' A non-positive reference would divide by zero, so a fixed band of minus and
                    ' plus 20% is used instead.
                    gh10n(j) = ghiori(j) * 0.8
                    gh10x(j) = ghiori(j) * 1.2
                End If
                gh10x(12) += gh10x(j) : gh10n(12) += gh10n(j)
            Next j
            ' Element 12 is the plain mean of the twelve monthly bounds, not a separate annual
            ' figure.
            gh10x(12) /= 12 : gh10n(12) /= 12
            If rdyG(102) > 0.0 Then
                ghminY = ghiori(12) * rdyG(107) / rdyG(102)
                ghmaxY = ghiori(12) * rdyG(108) / rdyG(102)
            Else
                ghminY = ghiori(12) * 0.9
                ghmaxY = ghiori(12) * 1.1
            End If
            ' Unless Gh_year is 1, every month is rebuilt from the annual ratio pair rdyG(107) and
            ' rdyG(108) over rdyG(102), with a 10% fallback band.
            If Gh_year <> 1 Then
                gh10n(12) = 0.0 : gh10x(12) = 0.0
                For j = 0 To 11
                    If rdyG(102) > 0.0 Then
                        gh10n(j) = ghiori(j) * rdyG(107) / rdyG(102)
                        gh10x(j) = ghiori(j) * rdyG(108) / rdyG(102)
                    Else
                        gh10n(j) = ghiori(j) * 0.9
                        gh10x(j) = ghiori(j) * 1.1
                    End If
                    gh10n(12) += gh10n(j) : gh10x(12) += gh10x(j)
                Next j
                gh10n(12) /= 12 : gh10x(12) /= 12
            End If
            ' Prefers rdyG(118), then rdyG(116); values of -50 or lower count as absent, and the
            ' trend is dropped again when rdyG(120) is below 1995.
            If rdyG(118) > -50.0 Then
                gh_trend = rdyG(118)
            ElseIf rdyG(116) > -50.0 Then
                gh_trend = rdyG(116)
            Else
                gh_trend = -999.0
            End If
            If rdyG(120) < 1995 Then gh_trend = -999.0
            gh_variability = rdyG(104)
            ' Only values strictly between 0 and 20 are kept as quality.
            If rdyG(127) > 0.0 And rdyG(127) < 20 Then
                gh_quality = rdyG(127)
            Else
                gh_quality = -999
            End If
            If rdyG(120) > 1950 Then
                gh_endperiod = CType(rdyG(120), Short)
            Else
                gh_endperiod = -999
            End If
            If rdyG(121) > 2 Then
                gh_duration = CType(rdyG(121), Short)
            Else
                gh_duration = -999
            End If
            ' The enclosing branch keeps this distance at or below 1500, so the conversion to
            ' Short fits.
            gh_dist_nearest_stats = CType(nearestdist_gh, Short) 'not correct if derived from neighbours, if LocalSources <> ""
            jn = "wmo nr = " + nearestwmo_gh
            If Formattyp <> 24 Then
            End If
        Else
            gh_trend = -999 : gh_variability = -999 : gh_quality = -999
        End If
        ' The M copies are taken here, so they hold -999 whenever the gh source lies beyond 1500.
        gh_trendM = gh_trend : gh_variabilityM = gh_variability : gh_qualityM = gh_quality
        Call tt_smm_interpolate()
        If nearestdist_tt <= 1500 Then 'not used as inhomogeneity break points
            ti10x(12) = 0.0 : ti10n(12) = 0.0
            For j = 0 To 11
                ' 1.282 is the standard normal 90% quantile, so mean plus or minus 1.282 times the
                ' monthly spread gives 10% and 90% levels. Example: ttiori=10, spread 2 gives
                ' 7.436 and 12.564.
                ti10n(j) = ttiori(j) - 1.282 * rdyT(j + 12 + 8)
                ti10x(j) = ttiori(j) + 1.282 * rdyT(j + 12 + 8)
                ' Each month's mean is shifted by the station's gap between rdyT(j+8) and
                ' rdyT(j+32) or rdyT(j+44). The lower bound is raised to at least nuttigex and the
                ' upper is lowered to at most nuttigen.
                Dim nuttigex As Single = ttiori(j) - (rdyT(j + 8) - rdyT(j + 24 + 8))
                Dim nuttigen As Single = ttiori(j) - (rdyT(j + 8) - rdyT(j + 36 + 8))
                If ti10n(j) < nuttigex Then ti10n(j) = nuttigex
                If ti10x(j) > nuttigen Then ti10x(j) = nuttigen
                ti10x(12) += ti10x(j) : ti10n(12) += ti10n(j)
            Next j
            ti10x(12) /= 12 : ti10n(12) /= 12

            ' Annual bounds shift ttiori(12) by the gap between rdyT(4) and rdyT(6) for the
            ' minimum, and between rdyT(4) and rdyT(7) for the maximum.
            timinY = ttiori(12) - (rdyT(8 - 4) - rdyT(8 - 2))
            timaxY = ttiori(12) - (rdyT(8 - 4) - rdyT(8 - 1))
            ' Unless Ta_year is 1, every month receives the same annual offsets, so the monthly
            ' spread is lost.
            If Ta_year <> 1 Then
                ti10x(12) = 0.0 : ti10n(12) = 0.0
                For j = 0 To 11
                    ti10n(j) = ttiori(j) - (rdyT(8 - 4) - rdyT(8 - 2))
                    ti10x(j) = ttiori(j) - (rdyT(8 - 4) - rdyT(8 - 1))
                    ti10x(12) += ti10x(j) : ti10n(12) += ti10n(j)
                Next j
                ti10x(12) /= 12 : ti10n(12) /= 12
            End If
            ' Reduces to (rdyT(7) - rdyT(6)) / 2.564, twice 1.282. Example: rdyT(6)=8, rdyT(7)=12
            ' gives 4/2.564 ≈ 1.56.
            sdx = ((rdyT(8 - 4) - rdyT(8 - 2)) - (rdyT(8 - 4) - rdyT(8 - 1))) / 2.564 'delta xx / 2.564 =  spreiding maandwaarde rond de jaarwaarde
            If Formattyp <> 24 Then
            End If
            tt_dist_nearest_stats = CType(nearestdist_tt, Short)
        End If
        ' Extreme.rdm holds fixed 52-byte records, i.e. 13 Singles: fi(0) is a region number and
        ' fi(1..12) are monthly values. The gh rows start at record 1.
        If nearestdist_gh > 1500 Then 'interpolation from secundary
            i = FreeFile()
            FileOpen(i, datadir + "Extreme.rdm", OpenMode.Random, OpenAccess.Read, OpenShare.Default, 52)
            recoffs = 0 : recnr = 1 : nmmin = 0
            ' Regions below 100 use the row for 303.
            If MNReg < 100 Then
                nmvd = 303
            Else
                nmvd = MNReg
            End If
            ' Reads at most 32 records. If none matches, fi keeps the last record read.
            Do While nmmin <> nmvd And recnr <= 32
                FileGet(i, fi, recnr + recoffs)
                nmmin = CType(fi(0), Short) : recnr += 1
            Loop
            FileClose(i)
            gh10x(12) = 0.0 : gh10n(12) = 0.0
            If latitude > 0.0 Then
                For j = 0 To 11
                    ' Here fi values are percentages. Example: ghiori=50, fi=10 gives 56.41 and
                    ' 43.59. The lower bound is floored at 2.
                    gh10x(j) = ghiori(j) * (1 + 1.282 * (fi(j + 1) / 100))
                    gh10n(j) = ghiori(j) * (1 - 1.282 * (fi(j + 1) / 100))
                    If gh10n(j) < 2 Then gh10n(j) = 2
                    gh10x(12) += gh10x(j) : gh10n(12) += gh10n(j)
                Next j
            Else
                For j = 0 To 11
                    ' Southern latitudes take the value six months later. Example: j=8 gives k=2.
                    k = j + 6
                    If k > 11 Then k = j - 6
                    gh10x(j) = ghiori(j) * (1 + 1.282 * (fi(k + 1) / 100))
                    gh10n(j) = ghiori(j) * (1 - 1.282 * (fi(k + 1) / 100))
                    If gh10n(j) < 2 Then gh10n(j) = 2
                    gh10x(12) += gh10x(j) : gh10n(12) += gh10n(j)
                Next j
            End If
            gh10x(12) /= 12 : gh10n(12) /= 12
            If Gh_year <> 1 Then
                hulp = 0.0
                For j = 0 To 11
                    If latitude > 0.0 Then k = j Else k = (j + 6) Mod 12
                    ' Averages the ratio of each seasonally aligned fi value to the monthly mean.
                    ' The resulting fv, scaled by the annual mean, gives the same relative band
                    ' for every month.
                    hulp += (fi(k + 1) / ghiori(j))

                Next j
                hulp /= 12.0
                fv = 0.015 + 0.311 * hulp
                gh10x(12) = 0.0 : gh10n(12) = 0.0
                For j = 0 To 11
                    gh10x(j) = ghiori(j) * (1 + 1.282 * fv * ghiori(12) / 100)
                    gh10n(j) = ghiori(j) * (1 - 1.282 * fv * ghiori(12) / 100)
                    If gh10n(j) < 2 Then gh10n(j) = 2
                    gh10x(12) += gh10x(j) : gh10n(12) += gh10n(j)
                Next j
                gh10x(12) /= 12 : gh10n(12) /= 12
            End If
            gh_dist_nearest_stats = -999
        End If

        If nearestdist_tt > 1500 Then 'interpolation from secundary
            i = FreeFile()
            ' The tt rows start 31 records later, at record 32.
            FileOpen(i, datadir + "Extreme.rdm", OpenMode.Random, OpenAccess.Read, OpenShare.Default, 52)
            recoffs = 31 : recnr = 1 : nmmin = 0
            If MNReg < 100 Then
                nmvd = 303
            Else
                nmvd = MNReg
            End If
            Do While nmmin <> nmvd And recnr <= 32
                FileGet(i, fi, recnr + recoffs) : nmmin = CType(fi(0), Short) : recnr += 1
            Loop
            FileClose(i)
            ti10x(12) = 0.0 : ti10n(12) = 0.0
            If latitude > 0.0 Then
                For j = 0 To 11
                    ' Unlike gh, tt fi values are absolute spreads and are added rather than
                    ' scaled.
                    ti10x(j) = ttiori(j) + 1.282 * fi(j + 1)
                    ti10n(j) = ttiori(j) - 1.282 * fi(j + 1)
                    ti10x(12) += ti10x(j) : ti10n(12) += ti10n(j)
                Next j
            Else
                For j = 0 To 11
                    k = j + 6
                    If k > 11 Then k = j - 6
                    ti10x(j) = ttiori(j) + 1.282 * fi(k + 1)
                    ti10n(j) = ttiori(j) - 1.282 * fi(k + 1)
                    ti10x(12) += ti10x(j) : ti10n(12) += ti10n(j)
                Next j
            End If
            ti10x(12) /= 12 : ti10n(12) /= 12
            If Ta_year <> 1 Then
                hulp = 0.0
                For j = 0 To 11
                    If latitude > 0.0 Then k = j Else k = (j + 6) Mod 12
                    hulp += fi(k + 1)
                Next j
                hulp /= 12.0
                ' The mean aligned spread gives one fixed offset, 1.282 times fv, applied to every
                ' month.
                fv = 0.18 + 0.37 * hulp
                ti10x(12) = 0.0 : ti10n(12) = 0.0
                If latitude > 0.0 Then
                    For j = 0 To 11
                        ti10x(j) = ttiori(j) + 1.282 * fv
                        ti10n(j) = ttiori(j) - 1.282 * fv
                        ti10x(12) += ti10x(j) : ti10n(12) += ti10n(j)
                    Next j
                Else
                    For j = 0 To 11
                        k = j + 6
                        If k > 11 Then k = j - 6
                        ti10x(j) = ttiori(j) + 1.282 * fv
                        ti10n(j) = ttiori(j) - 1.282 * fv
                        ti10x(12) += ti10x(j) : ti10n(12) += ti10n(j)
                    Next j
                End If

                ti10x(12) /= 12 : ti10n(12) /= 12
            End If
            tt_dist_nearest_stats = -999
        End If

        ' Only the annual elements are published. tt_sdx stays -999 when the tt source lies beyond
        ' 1500.
        gh_10ymin = gh10n(12) : gh_10ymax = gh10x(12)
        tt_10ymin = ti10n(12) : tt_10ymax = ti10x(12)
        tt_sdx = sdx
    End Sub
    ''' <summary>
    ''' Expects 12 blocks of 31 rows of three fields. Only rows whose second field equals MNReg fill
    ''' a month, so a region missing from a block leaves that month unchanged.
    ''' </summary>
    Friend Sub zonalmean_ff()
        'only overall average values for Belgium stored in zonalmean_ff.txt
        Dim i, j, k, regnmr As Short, z As Short, v As Single

        i = FreeFile()
        ffi(12) = 0.0
        Try
            FileOpen(i, datadir + "zonalmean_ff.txt", OpenMode.Input)
            For j = 0 To 11
                For k = 0 To 30
                    ' The first field is read and ignored, the second is the region and the third
                    ' is the value.
                    Input(i, z) : Input(i, regnmr) : Input(i, v)
                    If regnmr = MNReg Then
                        If latitude > 0 Then
                            ffi(j) = v : ffi(12) += ffi(j)
                        Else
                            Dim m As Short = j + 6
                            ' Wraps the six-month shift. Example: j=8 gives m=2.
                            If m > 11 Then m -= 12
                            ffi(m) = v : ffi(12) += ffi(m)
                        End If
                    End If
                Next
            Next
            FileClose(i)

            ' A sum of -100 or below counts as missing data and blanks every month. Otherwise
            ' element 12 becomes the monthly mean.
            If ffi(12) > -100 Then
                ffi(12) /= 12.0
            Else
                For j = 0 To 11
                    ffi(j) = -999
                Next
            End If
        Catch ex As Exception
            ' Months become -999 before rethrowing. Only the message survives, in a new plain
            ' Exception, and element 12 keeps its partial sum.
            Dim exs As String = ex.Message
            FileClose(i)
            For j = 0 To 11
                ffi(j) = -999
            Next
            Throw New Exception(exs)
        End Try
    End Sub
    ''' <summary>
    ''' Same layout as zonalmean_ff, but values are rounded to whole numbers by CShort and rri(12)
    ''' stays the twelve-month sum.
    ''' </summary>
    Friend Sub zonalmean_rr()
        'only overall average values for Belgium stored in zonalmean_rr.txt
        Dim i, j, k, regnmr As Short, v As Single

        i = FreeFile()
        rri(12) = 0
        Try
            FileOpen(i, datadir + "zonalmean_rr.txt", OpenMode.Input)
            For j = 0 To 11
                For k = 0 To 30
                    ' The first field is read into regnmr and overwritten at once, so the second
                    ' field decides the match.
                    Input(i, regnmr) : Input(i, regnmr) : Input(i, v)
                    If regnmr = MNReg Then
                        If latitude > 0 Then
                            ' CShort rounds to the nearest integer, halves to even, and throws on
                            ' values outside the Short range.
                            rri(j) = CShort(v) : rri(12) += rri(j)
                        Else
                            Dim m As Short = j + 6
                            If m > 11 Then m -= 12
                            rri(m) = CShort(v) : rri(12) += rri(m)
                        End If
                    End If
                Next
            Next
            FileClose(i)

            ' A sum below -100 blanks every month, while rri(12) keeps the sum.
            If rri(12) < -100 Then
                For j = 0 To 11
                    rri(j) = -999
                Next
            End If
        Catch ex As Exception
            Dim exs As String = ex.Message
            FileClose(i)
            For j = 0 To 11
                rri(j) = -999
            Next
            ' The caller receives a new Exception carrying only the original message.
            Throw New Exception(exs)
        End Try
    End Sub
    ''' <summary>
    ''' Same layout as zonalmean_rr, with values rounded by CShort and rdi(12) left as the sum, but
    ''' region 102 borrows the rows of region 101.
    ''' </summary>
    Friend Sub zonalmean_rd()
        'only overall average values for Belgium stored in zonalmean_rd.txt
        Dim i, j, k, regnmr As Short, z As Short, v As Single

        i = FreeFile()
        rdi(12) = 0
        Try
            FileOpen(i, datadir + "zonalmean_rd.txt", OpenMode.Input)
            For j = 0 To 11
                For k = 0 To 30
                    ' The second field is the region compared below.
                    Input(i, regnmr) : Input(i, z) : Input(i, v)
                    ' For MNReg 102 the rows of region 101 are used. Every other region matches
                    ' its own rows.
                    If MNReg = 102 Then
                        If z = 101 Then
                            If latitude > 0 Then
                                rdi(j) = CShort(v) : rdi(12) += rdi(j)
                            Else
                                Dim m As Short = j + 6
                                If m > 11 Then m -= 12
                                rdi(m) = CShort(v) : rdi(12) += rdi(m)
                            End If
                        End If
                    Else
                        If z = MNReg Then
                            If latitude > 0 Then
                                rdi(j) = CShort(v) : rdi(12) += rdi(j)
                            Else
                                Dim m As Short = j + 6
                                If m > 11 Then m -= 12
                                rdi(m) = CShort(v) : rdi(12) += rdi(m)
                            End If
                        End If
                    End If
                Next
            Next
            FileClose(i)

            ' A sum below -100 blanks every month.
            If rdi(12) < -100 Then
                For j = 0 To 11
                    rdi(j) = -999
                Next
            End If
        Catch ex As Exception
            Dim exs As String = ex.Message
            FileClose(i)
            For j = 0 To 11
                rdi(j) = -999
            Next
            Throw New Exception(exs)
        End Try
    End Sub
    ''' <summary>
    ''' Same layout as zonalmean_rd, with two regions borrowing rows: 102 takes 101 and 104 takes
    ''' 103.
    ''' </summary>
    Friend Sub zonalmean_sd()
        'only overall average values for Belgium stored in zonalmean_sd.txt
        Dim i, j, k, regnmr As Short, z As Short, v As Single

        i = FreeFile()
        sdi(12) = 0
        Try
            FileOpen(i, datadir + "zonalmean_sd.txt", OpenMode.Input)
            For j = 0 To 11
                For k = 0 To 30
                    Input(i, regnmr) : Input(i, z) : Input(i, v)
                    ' Region mapping for the match: 102 uses 101, 104 uses 103, and any other
                    ' region uses itself.
                    If MNReg = 102 Then
                        If z = 101 Then
                            If latitude > 0 Then
                                sdi(j) = CShort(v) : sdi(12) += sdi(j)
                            Else
                                Dim m As Short = j + 6
                                If m > 11 Then m -= 12
                                sdi(m) = CShort(v) : sdi(12) += sdi(m)
                            End If
                        End If
                    ElseIf MNReg = 104 Then
                        If z = 103 Then
                            If latitude > 0 Then
                                sdi(j) = CShort(v) : sdi(12) += sdi(j)
                            Else
                                Dim m As Short = j + 6
                                If m > 11 Then m -= 12
                                sdi(m) = CShort(v) : sdi(12) += sdi(m)
                            End If
                        End If
                    Else
                        If z = MNReg Then
                            If latitude > 0 Then
                                sdi(j) = CShort(v) : sdi(12) += sdi(j)
                            Else
                                Dim m As Short = j + 6
                                If m > 11 Then m -= 12
                                sdi(m) = CShort(v) : sdi(12) += sdi(m)
                            End If
                        End If
                    End If
                Next
            Next
            FileClose(i)

            ' A sum below -100 blanks every month, while sdi(12) keeps the sum.
            If sdi(12) < -100 Then
                For j = 0 To 11
                    sdi(j) = -999
                Next
            End If
        Catch ex As Exception
            Dim exs As String = ex.Message
            FileClose(i)
            For j = 0 To 11
                sdi(j) = -999
            Next
            ' The caller receives a new Exception carrying only the original message.
            Throw New Exception(exs)
        End Try
    End Sub
End Module
