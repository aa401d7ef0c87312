' Runs the per-variable geographic interpolations in a fixed order, and loads a year of hourly
' data from a fixed-record binary file into the module's shared arrays. Rest_InterpolGeo uses the
' tmy3 variants of the FF and Td steps when option_tmy3 is set. It runs the Td step only when both
' tdi(0) and tdi(6) are below −100, and shows a message when any NStat flag is under 4. ReadDry
' fills the hourly arrays day by day and derives wind direction from the two wind components. It
' then builds monthly temperature, ratio and rain-day figures, turns daily sums into means, calls
' winddir_proportion and finally sets SGF.
Option Strict Off
Option Explicit On
Partial Module InterPolation

    Friend Sub Rest_InterpolGeo()

        If option_tmy3 Then
            FFInterPolGeo_tmy3usa()
        Else
            FFInterPolGeo()
        End If
        DDInterPolGeo()
        RRInterPolGeo()
        SdInterPolGeo()
        ' Td is interpolated only when both tdi(0) and tdi(6) are below −100; otherwise this step
        ' is skipped entirely.
        If tdi(0) < -100 And tdi(6) < -100 Then
            If option_tmy3 Then
                TdInterPolGeo_tmy3usa()
            Else
                TdInterPolGeo()
            End If
        End If
        RDInterPolGeo()
        ' Any single flag below 4 is enough to show the message, and it is shown at most once per
        ' call.
        If NStatTaFlag < 4 Or NStatGhFlag < 4 Or NStatFFFlag < 4 Or NStatTdFlag < 4 _
            Or NStatRRFlag < 4 Or NStatSDFlag < 4 Or NStatRDFlag < 4 Then
            Message_FewStat()
        End If

    End Sub 'InterpolGeo

    ''' <summary>
    ''' Expects 1460 records of 216 bytes, four per day for 365 days, each holding six hours of 18
    ''' Short values; 216 matches HourlyUp's 108 elements times 2 bytes.
    ''' </summary>
    Friend Sub ReadDry(ByVal Filenamein As String)
        'filename FFDDTaRRSd
        Static HourlyUp(107) As Short
        Dim filnr As Short
        Dim Rainday As Single
        Dim di As Short
        Dim j As Short
        Dim monat As Short
        Dim tempcount As Short
        Dim tag As Short

        'Random Access Read
        filnr = FreeFile()

        Try

            FileOpen(filnr, Filenamein, OpenMode.Random, OpenAccess.Read, , 216)
            ' The reset includes index 12, so rdi(12) and mxmon(12), which are summed later, start
            ' from zero; minti and maxti start at 50 and −80 so real values replace them.
            For monat = 0 To 12
                rdi(monat) = 0
                minti(monat) = 50
                maxti(monat) = -80
                tamindm(monat) = 0
                tamaxdm(monat) = 0
                mxmon(monat) = 0
            Next monat

            j = 0
            tag = -1
            ' j runs 1..1460, and each record with j Mod 4 = 1 opens a new day, so tag = (j−1)\4
            ' and tempcount counts 0..23 across the day's four records. For example, j=6 is day
            ' 1's second record, hours 6 to 11.
            Do While j < 1460
                j = j + 1 'dm
                If j Mod 4 = 1 Then
                    tag = tag + 1 'dm 0=1.Jan
                    tempcount = 0
                    taday(tag) = 0
                    ghdm(tag) = 0
                    monat = 0
                    ' Maps the 0-based day index to a month: tag 59 gives monat 1, and tag 60
                    ' gives monat 2.
                    Select Case tag
                        Case 0 To 31
                            monat = 0
                        Case 32 To 59
                            monat = 1
                        Case 60 To 90
                            monat = 2
                        Case 91 To 120
                            monat = 3
                        Case 121 To 151
                            monat = 4
                        Case 152 To 181
                            monat = 5
                        Case 182 To 212
                            monat = 6
                        Case 213 To 243
                            monat = 7
                        Case 244 To 273
                            monat = 8
                        Case 274 To 304
                            monat = 9
                        Case 305 To 334
                            monat = 10
                        Case 335 To 366
                            monat = 11
                    End Select

                    ' Runs when a new day starts, so Rainday still holds the previous day's total;
                    ' a day with more than 10 counts as a rain day.
                    If tag > 0 Then
                        If Rainday > 10 Then
                            rdi(monat) = rdi(monat) + 1
                        End If
                        If taminday(tag) < minti(monat) Then minti(monat) = taminday(tag)
                        If tamaxday(tag) > maxti(monat) Then maxti(monat) = tamaxday(tag)
                        tamindm(monat) = tamindm(monat) + taminday(tag)
                        tamaxdm(monat) = tamaxdm(monat) + tamaxday(tag)
                    End If
                    ' taminday and tamaxday start at 60 and −80 so the first hour's ta replaces
                    ' them.
                    Rainday = 0
                    taminday(tag) = 60
                    tamaxday(tag) = -80
                End If
                ' Record number j is 1-based, as FileGet expects for random-access files.
                FileGet(filnr, HourlyUp, j, False, False)
                For di = 0 To 5
                    ' Field k of hour di sits at HourlyUp(k + di*18); for example, hour 2's ta is
                    ' HourlyUp(38). Fields stored in tenths are divided by 10.
                    FFE(tag, tempcount) = CSng(HourlyUp(0 + di * 18) / 10)
                    FFN(tag, tempcount) = CSng(HourlyUp(1 + di * 18) / 10)
                    ta(tag, tempcount) = CSng(HourlyUp(2 + di * 18) / 10)
                    rh(tag, tempcount) = CSng(HourlyUp(3 + di * 18) / 10)
                    prs(tag, tempcount) = CSng(HourlyUp(4 + di * 18) / 10)
                    ppt(tag, tempcount) = HourlyUp(5 + di * 18)
                    Gh(tag, tempcount) = HourlyUp(6 + di * 18)
                    ' Only Gh is clamped at zero; GkHel(0) below takes the raw value, which may
                    ' stay negative.
                    If Gh(tag, tempcount) < 0 Then Gh(tag, tempcount) = 0
                    sd(tag, tempcount) = HourlyUp(7 + di * 18)
                    ff(tag, tempcount) = CSng(HourlyUp(8 + di * 18) / 10)
                    td(tag, tempcount) = CSng(HourlyUp(9 + di * 18) / 10)
                    tatf(tag, tempcount) = CSng(HourlyUp(10 + di * 18) / 10)
                    Bew(tag, tempcount) = HourlyUp(11 + di * 18)

                    GkHel(0, tag, tempcount) = HourlyUp(6 + di * 18)  'global_gk
                    GkHel(1, tag, tempcount) = HourlyUp(12 + di * 18)  'global_gk
                    GkHel(2, tag, tempcount) = HourlyUp(13 + di * 18)  'global_gk
                    GkHel(3, tag, tempcount) = HourlyUp(14 + di * 18)  'global_gk
                    GkHel(4, tag, tempcount) = HourlyUp(15 + di * 18)  'global_gk

                    dh(tag, tempcount) = HourlyUp(16 + di * 18)  'global_gk
                    Bm(tag, tempcount) = HourlyUp(17 + di * 18)  'global_gk


                    ' DkHel and BnHel copy dh and Bm unchanged.
                    DkHel(tag, tempcount) = dh(tag, tempcount)
                    BnHel(tag, tempcount) = Bm(tag, tempcount)

                    'Sgf
                    taday(tag) = taday(tag) + ta(tag, tempcount)
                    ghdm(tag) = ghdm(tag) + Gh(tag, tempcount)
                    If ta(tag, tempcount) < taminday(tag) Then taminday(tag) = ta(tag, tempcount)
                    If ta(tag, tempcount) > tamaxday(tag) Then tamaxday(tag) = ta(tag, tempcount)
                    Rainday = Rainday + ppt(tag, tempcount)
                    'winddirektion
                    If FFE(tag, tempcount) > 0 Then
                        ' RDTODG is 180/π. Example: FFE=1, FFN=1 gives 90−45 = 45; FFE=−1,
                        ' FFN=1 gives 270+45 = 315.
                        dd(tag, tempcount) = CSng(90 - RDTODG * Math.Atan(FFN(tag, tempcount) / FFE(tag, tempcount)))
                    ElseIf FFE(tag, tempcount) < 0 Then
                        dd(tag, tempcount) = CSng(270 - RDTODG * Math.Atan(FFN(tag, tempcount) / FFE(tag, tempcount)))
                    Else
                        ' With FFE zero, the direction is 360 for positive FFN and 180 for
                        ' negative FFN. If both components are zero, dd becomes 0 only when ff is
                        ' 0; otherwise it keeps whatever the array already held.
                        If FFN(tag, tempcount) > 0 Then
                            dd(tag, tempcount) = 360
                        ElseIf FFN(tag, tempcount) < 0 Then
                            dd(tag, tempcount) = 180
                        Else
                            If ff(tag, tempcount) = 0 Then
                                dd(tag, tempcount) = 0
                            End If
                        End If
                    End If
                    tempcount = tempcount + 1
                Next di

            Loop

            ' Counts the last day's rain, which no later day start would check.
            If Rainday > 10 Then
                rdi(monat) = rdi(monat) + 1
            End If
            FileClose(filnr)
        Catch exc As Exception
            Dim Message As String
            Message = exc.Message

            FileClose(filnr)
            ' Wrapping the error in a new Exception keeps the message but drops the original type
            ' and stack trace.
            Throw New Exception(exc.Message)
        End Try

        'Rdi
        For monat = 0 To 11
            ' Monthly minimum, maximum and mean temperatures are recomputed here from the finished
            ' daily values, replacing those gathered during reading.
            tamindm(monat) = 0
            tamaxdm(monat) = 0
            minti(monat) = 50
            maxti(monat) = -50

            For dofm = 0 To DaysPerMonth(monat) - 1
                ' The month's first day index comes from tnr, indexed by monat+1 and sy(monat+1).
                tempcount = dofm + tnr(monat + 1, sy(monat + 1)) '(2,1) mnd_70!
                If taminday(tempcount) < minti(monat) Then minti(monat) = taminday(tempcount)
                If tamaxday(tempcount) > maxti(monat) Then maxti(monat) = tamaxday(tempcount)

                tamindm(monat) = tamindm(monat) + taminday(tempcount)
                tamaxdm(monat) = tamaxdm(monat) + tamaxday(tempcount)
                For Hi = 0 To 23
                    mx(tempcount, Hi) = 622 * ep(td(tempcount, Hi)) / (prs(tempcount, Hi) - ep(td(tempcount, Hi)))
                    mxmon(monat) = mxmon(monat) + mx(tempcount, Hi)
                Next Hi
            Next dofm
            tamindm(monat) = tamindm(monat) / DaysPerMonth(monat)
            tamaxdm(monat) = tamaxdm(monat) / DaysPerMonth(monat)
            ' Averages over every hour of the month; for example, 28 days gives a divisor of 672.
            ' mxmon(12) then becomes the plain average of the twelve monthly means, not weighted
            ' by days.
            mxmon(monat) = mxmon(monat) / (24 * DaysPerMonth(monat))
            mxmon(12) = mxmon(12) + mxmon(monat)
        Next monat
        mxmon(12) = mxmon(12) / 12

        'monatstageszahl
        For tag = 0 To 365
            ' Turns the 24-hour sums into daily means.
            taday(tag) = taday(tag) / 24
            ghdm(tag) = ghdm(tag) / 24
        Next tag

        ' The yearly rain-day count is the sum of the twelve monthly counts.
        rdi(12) = 0
        For monat = 0 To 11
            rdi(12) = rdi(12) + rdi(monat)
        Next monat

        ' Runs after dd is filled for every hour; SGF is set only when reading and all the
        ' summaries have finished without an exception.
        winddir_proportion()
        SGF = True

    End Sub

End Module
