''' <summary>
''' Writes the computed hourly and monthly radiation and weather values to text files in several
''' layouts, and rates how accurate the interpolated values are. The hourly writers (TMY3Output,
''' TMY2Output, Standardoutput and output_test) loop over month, day of month and hour, build the
''' year-day index from tnr and sy, and read shared arrays indexed by day and hour. TMY3Output and
''' TMY2Output call SetDay and SetHour before each value is formatted, while output_test calls
''' Declination and Sonnenwinkel instead. The monthly writers read 13-entry tables: indices 0 to 11
''' are printed as months, and index 12 is printed after a blank line as a closing row.
''' dist_wmo_site looks up a station in an .mdb database and returns a distance in kilometres, or
''' -999 on any error, and Interpolation_quality_mnd turns that distance into uncertainty figures
''' for radiation, temperature, direct and tilted radiation.
''' </summary>
Module OutPut
    ''' <summary>
    ''' Prefix placed in front of radiation column labels. StandardMonSave sets it to "H_".
    ''' TMY2MonSave and output_test_monsave use whatever value it holds when they run, so their
    ''' header text depends on which procedure ran first.
    ''' </summary>
    Private ms As String
    Private hor, hor1, hor2, hor3 As String ' Endung im Kopf_Text für Strahlungsdaten
    Private days_phpps(14) As Short
    Private days_phppc(14) As Short
    Private days_phpphot(14) As Short
    Private phpp_array(9, 14) As Single
    Private HY As Short
    Private HeadLine(2) As String
    Private UnitLine(2) As String
    Private LegLine(12) As String
    Private MonZeile(12) As String
    Private SaveTemp As Boolean
    Private taminsia, tax05, tam05s, tam05c As Single
    Private tamin_phpp_sunny As Single
    Private tamin_phpp_cloudy As Single
    Private tamax_phpp As Single
    Private hours_phppstarts As Single
    Private hours_phppstartc As Single
    Private hours_phppstarthot As Single
    Private dofyMin, dofyTMin, dofyMax As Short
    ''' <summary>
    ''' Writes a station line, a heading line, and then one semicolon-separated row for every hour
    ''' of every day. Each row has the 68 fields named in the heading. The FileStream is created
    ''' before the Try, so a failure to open savename reaches the caller directly. Once writing has
    ''' started, any error closes the writer and is rethrown unchanged by Throw. FileMode.Create
    ''' replaces any existing file.
    ''' </summary>
    Sub TMY3Output(ByVal savename As String)
        ' Protokolldatei schreiben
        Dim s_info1, s_info2, s_info3, s_info4 As String
        Dim s_info5, s_info6, s_info7, s_info8 As String
        Dim s_info9, s_info10, s_info11, s_info12 As String
        Dim s_datahead1 As String
        Dim s_time, s_ghi_0, s_bn_0, s_dh_0 As String
        ' The "3" is written as the source field of every radiation and illuminance column. The
        ' "E" on the next line is written as the source field of every meteorological column.
        Dim s_quell_bn As String = "3"
        Dim s_quell_va As String = "E"
        Dim s_ghi, s_bn, s_ktot, s_ghi_quali, s_bn_quali As String
        Dim s_ta, s_td, s_rh, s_pp, s_dd, s_ff As String
        Dim s_aot, s_pwat As String
        Dim fs As System.IO.FileStream
        Dim lightoutput As System.IO.StreamWriter
        Dim s_data As String
        Dim Standard As String = ";"
        ' The "8" is written as the uncertainty code next to every field whose source is
        ' s_quell_va. Missing fields get "0" instead.
        Dim s_stat_quali As String = "8"
        Dim monat As Short
        Dim s_sn2 As String
        ' Station identifier for the first header field. For STyp 1, 4, 5, 6 or 7 it is "999",
        ' except that STyp 1 with SIndex above 270 takes the first six characters of SKuerzel. For
        ' every other STyp it takes the first eight characters of SIndex.
        If STyp = 1 Or STyp = 4 Or STyp = 5 Or STyp = 6 Or STyp = 7 Then
            If STyp = 1 And SIndex > 270 Then
                s_sn2 = Left(SKuerzel, 6)
            Else
                s_sn2 = "999"
            End If
        Else
            s_sn2 = Left(SIndex, 8)
        End If
        fs = New System.IO.FileStream(savename, System.IO.FileMode.Create, System.IO.FileAccess.Write, System.IO.FileShare.Write)
        lightoutput = New System.IO.StreamWriter(fs)
        Try
            ' A name whose last three characters start with a space is split. For example, "Sample
            ' Town AB" gives s_info2 = "AB" and s_info1 = "Sample Town". Any other name is kept
            ' whole, with an empty suffix.
            s_info2 = Right(SName, 3)
            If Left(s_info2, 1) = " " Then
                s_info2 = Right(s_info2, 2)
                s_info1 = Left(SName, Len(SName) - 3)
            Else
                s_info1 = SName
                s_info2 = ""
            End If
            s_info1 = clear_specialsigns(s_info1)
            ' clear_specialsigns runs first, and the result is then cut to at most 21 characters,
            ' so long names lose their tail.
            If Len(s_info1) > 21 Then s_info1 = Left(s_info1, 21)
            ' Fix drops the fraction toward zero, so an altitude of 412.9 becomes 412 and -3.7
            ' becomes -3, before LnTrm is applied.
            s_info9 = Fix(altitude)
            s_info9 = LnTrm(s_info9, 4) 'fuehrende Leerstellen
            s_info12 = Format(IZZone, "0")
            ' Station line field order: identifier, name, suffix, IZZone as a whole number,
            ' latitude and longitude through KoTrm with 3, then altitude.
            s_datahead1 = s_sn2 & Standard & s_info1 & Standard _
                 & s_info2 & Standard & s_info12 & Standard & KoTrm(latitude, 3) & Standard _
                 & KoTrm(longitude, 3) & Standard & s_info9
            lightoutput.WriteLine(s_datahead1)
            ' The row built at the end of the hour loop must keep exactly this column order.
            ' Adding, removing or moving a heading without changing that concatenation shifts
            ' every later value under the wrong heading.
            s_datahead1 = "Date (MM/DD/YYYY);Time (HH:MM);ETR (W/m^2);ETRN (W/m^2);GHI (W/m^2);GHI source;GHI uncert (%);DNI (W/m^2);DNI source;DNI uncert (%);" _
                 & "DHI (W/m^2);DHI source;DHI uncert (%);GH illum (lx);GH illum source;Global illum uncert (%);DN illum (lx);DN illum source;DN illum uncert (%);" _
                 & "DH illum (lx);DH illum source;DH illum uncert (%);Zenith lum (cd/m^2);Zenith lum source;Zenith lum uncert (%);TotCld (tenths);TotCld source;" _
                 & "TotCld uncert (code);OpqCld (tenths);OpqCld source;OpqCld uncert (code);Dry-bulb (C);Dry-bulb source;Dry-bulb uncert (code);Dew-point (C);" _
                 & "Dew-point source;Dew-point uncert (code);RHum (%);RHum source;RHum uncert (code);Pressure (mbar);Pressure source;Pressure uncert (code);" _
                 & "Wdir (degrees);Wdir source;Wdir uncert (code);Wspd (m/s);Wspd source;Wspd uncert (code);Hvis (m);Hvis source;Hvis uncert (code);" _
                 & "CeilHgt (m);CeilHgt source;CeilHgt uncert (code);Pwat (cm);Pwat source;Pwat uncert (code);AOD (unitless);AOD source;AOD uncert (code);" _
                 & "Alb (unitless);Alb source;Alb uncert (code);Lprecip depth (mm);Lprecip quantity (hr);Lprecip source;Lprecip uncert (code)"
            lightoutput.WriteLine(s_datahead1)
            ' dofm, dofy and hi are not declared in this procedure, so the loops write into
            ' variables that outlive the call. The day count per month comes from
            ' DaysPerMonth(monat), and dofy is the offset that tnr gives for the month, plus the
            ' day of the month.
            For monat = 0 To 11
                For dofm = 0 To DaysPerMonth(monat) - 1
                    dofy = dofm + tnr(monat + 1, sy(monat + 1))
                    ' SetDay runs once per day and SetHour once per hour, both before hs, sinhs
                    ' and sunpart are read for that hour. Moving any formatting above these calls
                    ' would read the previous hour's state.
                    SetDay(dofy)
                    ' Hauptaufteilung nach 24 Stunden des Tages
                    For hi = 0 To 23
                        SetHour(hi, True)
                        ' Hours are written as hi + 1, so a day runs from hour 01 to hour 24. The
                        ' last hour of a day is labelled 24:00 on that same date, not 00:00 of the
                        ' next date.
                        s_time = LnTrm0(CStr(monat + 1), 2) & "/" _
                                    & LnTrm0(CStr(dofm + 1), 2) & "/" & Format(yearx, "0") _
                                    & Standard & LnTrm0(CStr(hi + 1), 2) & ":00" & Standard
                        ' When hs is positive, the two fields written are I0(dofy)·sinhs·sunpart
                        ' and I0(dofy)·sunpart. For example, 1300, 0.5 and 1 give "650;1300;".
                        ' Uncertainty codes become "10" for GHI and DHI and "20" for DNI.
                        ' Otherwise both fields are 0 and the codes are "0".
                        If hs > 0 Then
                            s_bn_quali = "20"
                            s_ghi_quali = "10"
                            s_ghi = Format(I0(dofy) * sinhs * sunpart, "0") & Standard _
                                & Format(I0(dofy) * sunpart, "0") _
                               & Standard
                            ' The direct illuminance is (ghlum − dhlum) / sinhs. For example,
                            ' 50000, 20000 and 0.5 give 60000. When ghlum does not exceed dhlum, 0
                            ' is written instead of a negative value. This division is reached
                            ' only while hs is positive.
                            If ghlum(dofy, hi) > dhlum(dofy, hi) Then
                                s_bn = Format((ghlum(dofy, hi) - dhlum(dofy, hi)) / sinhs, "0") _
                                & Standard & s_quell_bn & Standard & s_bn_quali & Standard
                            Else
                                s_bn = "0" & Standard & s_quell_bn & Standard & s_bn_quali & Standard
                            End If
                        Else
                            s_bn_quali = "0"
                            s_ghi_quali = "0"
                            s_ghi = "0" & Standard & "0" & Standard
                            s_bn = "0" & Standard & s_quell_bn & Standard & s_bn_quali & Standard
                        End If
                        ' SHF chooses which three arrays fill the GHI, DNI and DHI fields: Gkh,
                        ' BMh and Dkh when set, or Gh, Bm and dh otherwise. Each value is rounded
                        ' by Format "0".
                        If SHF Then
                            s_ghi_0 = Format(Gkh(dofy, hi), "0")
                            s_bn_0 = Format(BMh(dofy, hi), "0")
                            s_dh_0 = Format(Dkh(dofy, hi), "0")
                        Else
                            s_ghi_0 = Format(Gh(dofy, hi), "0")
                            s_bn_0 = Format(Bm(dofy, hi), "0")
                            s_dh_0 = Format(dh(dofy, hi), "0")
                        End If
                        ' Each radiation value gets a source and an uncertainty field. DNI takes
                        ' s_bn_quali, while GHI and DHI take s_ghi_quali, so the night branch
                        ' makes all three "0".
                        s_ghi_0 = s_ghi_0 & Standard & s_quell_bn & Standard & s_ghi_quali & Standard
                        s_bn_0 = s_bn_0 & Standard & s_quell_bn & Standard & s_bn_quali & Standard
                        s_dh_0 = s_dh_0 & Standard & s_quell_bn & Standard & s_ghi_quali & Standard
                        s_info3 = s_ghi_0 & s_bn_0 & s_dh_0

                        s_info4 = Format(ghlum(dofy, hi), "0") & Standard & s_quell_bn & Standard & s_ghi_quali & Standard
                        s_info5 = Format(dhlum(dofy, hi), "0") & Standard & s_quell_bn & Standard & s_ghi_quali & Standard
                        ' Zenith luminance is always written as -9990 with code 0 and uncertainty
                        ' 0. It sits after the DH illuminance triple, as the heading expects.
                        s_info10 = "-9990" & Standard & "0" & Standard & "0" & Standard & ""
                        s_info11 = s_info4 & s_bn & s_info5 & s_info10
                        ' A bew value below -990 is treated as missing, and both cloud triples are
                        ' written as -9990. Otherwise both cloud values are multiplied by 1.25 and
                        ' rounded. For example, bew 4 gives 5, and nnop 6 gives 7.5, which formats
                        ' as "8".
                        If bew(dofy, hi) < -990 Then
                            s_ktot = "-9990" & Standard & "0" & Standard & "0" & Standard
                            s_info8 = "-9990" & Standard & "0" & Standard & "0" & Standard
                        Else
                            s_ktot = Format(bew(dofy, hi) * 1.25, "0") & Standard & s_quell_va & Standard & s_stat_quali & Standard
                            s_info8 = Format(nnop(dofy, hi) * 1.25, "0") & Standard & s_quell_va & Standard & s_stat_quali & Standard
                        End If
                        s_info7 = s_ktot & s_info8
                        ' Temperatur einsetzen - Quellennummer
                        s_ta = KoTrm(ta(dofy, hi), 1) & Standard & s_quell_va & Standard & s_stat_quali & Standard
                        s_td = KoTrm(td(dofy, hi), 1) & Standard & s_quell_va & Standard & s_stat_quali & Standard
                        s_rh = Format(rh(dofy, hi), "0") & Standard & s_quell_va & Standard & s_stat_quali & Standard
                        s_info6 = s_ta & s_td & s_rh
                        ' Luftdruck einsetzen - Quellennummer
                        s_pp = Format(prs(dofy, hi), "0") & Standard & s_quell_va & Standard & s_stat_quali & Standard
                        s_dd = Format(dd(dofy, hi), "0") & Standard & s_quell_va & Standard & s_stat_quali & Standard
                        s_ff = KoTrm(ff(dofy, hi), 1) & Standard & s_quell_va & Standard & s_stat_quali & Standard
                        s_info9 = s_pp & s_dd & s_ff
                        ' Horizontal visibility and ceiling height are constant -9990 placeholders
                        ' with 0 and 0.
                        s_aot = "-9990" & Standard & "0" & Standard & "0" & Standard _
                              & "-9990" & Standard & "0" & Standard & "0" & Standard
                        ' Precipitable water is derived from td alone as Exp(−0.075 + 0.07·td).
                        ' For example, td = 10 gives Exp(0.625) ≈ 1.868, and td = 0 gives about
                        ' 0.928. The value is passed to KoTrm with 3.
                        s_pwat = KoTrm(CSng(Math.Exp(-0.075 + 0.07 * td(dofy, hi))), 3)
                        s_aot = s_aot & s_pwat & Standard & s_quell_va & Standard & s_stat_quali & Standard
                        ' The AOD field comes from aot_daily(dofy), so every hour of a day carries
                        ' the same value. Albedo comes from the hourly albedo array.
                        s_aot = s_aot & KoTrm(aot_daily(dofy), 3) & Standard & s_quell_va & Standard & s_stat_quali & Standard
                        s_aot = s_aot & KoTrm(albedo(dofy, hi), 2) & Standard & s_quell_va & Standard & s_stat_quali & Standard
                        ' The four precipitation fields close the row. The last one has no
                        ' trailing separator, so the row ends without an empty 69th field.
                        s_aot = s_aot & "-9990" & Standard & "-9990" & Standard & "0" & Standard & "0"

                        ' Row order: date and time, the two fields above, GHI/DNI/DHI, the four
                        ' illuminance and luminance triples, the cloud triples, temperature, dew
                        ' point and humidity, pressure and wind, and finally the visibility
                        ' through precipitation block.
                        s_data = s_time & s_ghi & s_info3 & s_info11 _
                                 & s_info7 & s_info6 & s_info9 & _
                                 s_aot
                        lightoutput.WriteLine(s_data)
                    Next
                Next
            Next
            ' Closing the StreamWriter also closes the FileStream beneath it.
            lightoutput.Flush()
            lightoutput.Close()
        Catch e As Exception
            lightoutput.Close()
            Throw
        End Try
    End Sub


    ''' <summary>
    ''' Writes a fixed-width file: a header line and then one line per hour, with fields joined back
    ''' to back. Column positions come only from each field's width, so any change in width moves
    ''' every following field. Several locals are reused for unrelated values within one hour, so
    ''' the order of assignments matters. Opening failures before the Try reach the caller directly;
    ''' later errors close the writer and are rethrown.
    ''' </summary>
    Sub TMY2Output(ByVal savename As String)
        ' Protokolldatei schreiben
        Dim s_info1, s_info2, s_info3, s_info4 As String
        Dim s_info5, s_info6, s_info7, s_info8 As String
        Dim s_info9, s_info10, s_info12 As String
        Dim s_datahead1 As String
        Dim s_time, s_ghi_etr, s_ghi_0 As String
        Dim s_datahead2 As String
        Dim s_bn, s_dh, s_ktot, s_qual_kt, s_bn_quali As String
        Dim s_quell_ghi As String
        Dim latmin, longmin, latsign, longsign As String
        Dim latdeg As String
        Dim fs As System.IO.FileStream
        Dim lightoutput As System.IO.StreamWriter
        Dim s_data As String
        Const Standard As String = ""
        Dim monat As Short
        Dim s_state_nr As String
        ' The header starts with " 999" for STyp 1, 4, 5, 6 and 7. Otherwise it starts with a
        ' space and the first seven characters of SIndex, which can total eight characters and is
        ' cut back to seven below.
        If STyp = 1 Or STyp = 4 Or STyp = 5 Or STyp = 6 Or STyp = 7 Then
            s_state_nr = " " & "999"
        Else
            s_state_nr = " " & Left(SIndex, 7)
        End If
        fs = New System.IO.FileStream(savename, System.IO.FileMode.Create, System.IO.FileAccess.Write, System.IO.FileShare.Write)
        lightoutput = New System.IO.StreamWriter(fs)
        Try
            ' The name is split as in TMY3Output. The 21-character limit keeps Space(23 − length)
            ' from going negative when the header is padded.
            s_info2 = Right(SName, 3)
            If Left(s_info2, 1) = " " Then
                s_info2 = Right(s_info2, 2)
                s_info1 = Left(SName, Len(SName) - 3)
            Else
                s_info1 = SName
                s_info2 = ""
            End If
            s_info1 = clear_specialsigns(s_info1)
            If Len(s_info1) > 21 Then s_info1 = Left(s_info1, 21)
            ' The comparisons are strict, so a latitude of exactly 0 is labelled S and a longitude
            ' of exactly 0 is labelled W.
            If latitude > 0 Then latsign = "N" Else latsign = "S"
            If longitude > 0 Then longsign = "E" Else longsign = "W"
            ' Whole degrees come from Fix of the absolute value. The minutes come from the
            ' fraction times 100 times 0.6, which is the fraction times 60, rounded. For example,
            ' longitude 8.55 gives degrees 8 and minutes Round(55·0.6) = 33.
            s_info9 = Fix(Math.Abs(longitude))
            s_info9 = LnTrm(s_info9, 3) 'fuehrende Leerstellen
            longmin = Fix(Math.Round(100 * (Math.Abs(longitude) - Fix(Math.Abs(longitude))) * 0.6))
            If longmin.Length = 1 Then longmin = " " & longmin
            latdeg = Fix(Math.Abs(latitude))
            latdeg = LnTrm(latdeg, 2)
            ' For example, latitude 47.05 gives a fraction of 0.05 and minutes Round(5·0.6) = 3,
            ' which the next line pads to " 3" so both minute fields keep two characters.
            latmin = Fix(Math.Round(100 * (Math.Abs(latitude) - Fix(Math.Abs(latitude))) * 0.6))
            If latmin.Length = 1 Then latmin = " " & latmin ' Position 11 muss " " sein
            s_info10 = Fix(altitude)
            s_info10 = LnTrm(s_info10, 4) 'fuehrende Leerstellen
            ' Location block: hemisphere letter, degrees, minutes, the second hemisphere letter,
            ' degrees, minutes, then two spaces and the padded altitude.
            s_info5 = latsign & " " & latdeg & " " & latmin & " " & longsign & " " _
                 & s_info9 & " " & longmin & "  " & s_info10
            ' Trimming first removes the leading space that was added above. Only if seven
            ' characters are still exceeded is the string cut, so Space(7 − length) never gets a
            ' negative count.
            If s_state_nr.Length > 7 Then
                s_state_nr = s_state_nr.Trim
                If s_state_nr.Length > 7 Then s_state_nr = s_state_nr.Substring(0, 7)
            End If
            s_info12 = Format(IZZone, "0")
            ' A three-character zone string such as "-10" pads the suffix to 3 and adds one space.
            ' Any other zone pads the suffix to 4 and the zone to 3. Both branches therefore start
            ' the location block 7 characters after the suffix. RTrim removes trailing blanks from
            ' the whole line.
            If s_info12.Length = 3 Then
                s_datahead1 = RTrim(s_state_nr & Space(7 - s_state_nr.Length) & s_info1 _
                    & Space(23 - s_info1.Length) & s_info2 & Space(3 - s_info2.Length) _
                    & s_info12 & Space(1) & s_info5)
            Else
                s_datahead1 = RTrim(s_state_nr & Space(7 - s_state_nr.Length) & s_info1 _
                    & Space(23 - s_info1.Length) & s_info2 & Space(4 - s_info2.Length) _
                    & s_info12 & Space(3 - s_info12.Length) & s_info5)
            End If

            lightoutput.WriteLine(s_datahead1)
            ' Fixed two-character strings appended after values: "E7" follows the meteorological
            ' fields, and "?4" follows the radiation fields and the missing cloud fields.
            s_datahead2 = "E7"
            s_quell_ghi = "?4"
            For monat = 0 To 11
                For dofm = 0 To DaysPerMonth(monat) - 1
                    dofy = dofm + tnr(monat + 1, sy(monat + 1))
                    SetDay(dofy)
                    For hi = 0 To 23
                        SetHour(hi, True)
                        ' The names no longer match the contents here. s_time holds 10·ta (12.3
                        ' gives 123), s_ghi_0 holds rh, s_ktot holds 10·td, s_ghi_etr holds dd,
                        ' and s_qual_kt holds prs. s_ghi_0 must go into s_dh before it is
                        ' overwritten with the two solar fields further down.
                        s_time = LnTrm0(Format(10 * ta(dofy, hi), "0"), 4)
                        s_ghi_0 = LnTrm0(Format(rh(dofy, hi), "0"), 3)
                        s_ktot = LnTrm0(Format(10 * td(dofy, hi), "0"), 4)
                        s_ghi_etr = Format(dd(dofy, hi), "0")
                        s_qual_kt = LnTrm0(Format(prs(dofy, hi), "0"), 4)
                        ' When bew is below -990, both cloud fields are "-9" followed by "?4".
                        ' Otherwise they are the values multiplied by 1.25 and rounded (bew 4
                        ' gives "5"), passed to LnTrm0 with 2, and followed by "E7". The
                        ' temperature, dew point, humidity and pressure fields follow in both
                        ' cases.
                        If bew(dofy, hi) < -990 Then
                            s_info5 = "-9"
                            s_info6 = "-9"
                            s_dh = s_info5 & s_quell_ghi & s_info6 & s_quell_ghi & s_time & s_datahead2 & s_ktot & s_datahead2 _
                                  & s_ghi_0 & s_datahead2 & s_qual_kt & s_datahead2
                        Else
                            s_info5 = LnTrm0(Format(bew(dofy, hi) * 1.25, "0"), 2)
                            s_info6 = LnTrm0(Format(nnop(dofy, hi) * 1.25, "0"), 2)
                            s_dh = s_info5 & s_datahead2 & s_info6 & s_datahead2 & s_time & s_datahead2 & s_ktot & s_datahead2 _
                              & s_ghi_0 & s_datahead2 & s_qual_kt & s_datahead2
                        End If
                        ' Precipitable water is computed as in TMY3Output but multiplied by 10 and
                        ' rounded. For example, td = 10 gives 18.68, which becomes "19".
                        s_bn = LnTrm0(Format(10 * Math.Exp(-0.075 + 0.07 * td(dofy, hi)), "0"), 3)
                        s_ghi_etr = LnTrm0(s_ghi_etr, 3)
                        s_bn_quali = LnTrm0(Format(10 * ff(dofy, hi), "0"), 3)
                        ' s_info5 is reused here. Its cloud value has already been consumed into
                        ' s_dh. It now collects wind direction, 10·ff, fixed literal fill,
                        ' precipitable water and more fill.
                        s_info5 = s_ghi_etr & s_datahead2 & s_bn_quali & s_datahead2 & "9999?099999?09999999999" _
                            & s_bn & s_datahead2 _
                            & "999F0999?099?0"
                        ' Month, day and hour are zero-padded to two digits, and the year keeps
                        ' its last two digits. For example, yearx 2005, month 3, day 7 and hi 0
                        ' give " 05030701". s_datahead1 is reused after the header was written.
                        s_info8 = CStr(monat + 1)
                        If Len(Trim(s_info8)) < 2 Then s_info8 = "0" & s_info8
                        s_info9 = CStr(dofm + 1)
                        If Len(Trim(s_info9)) < 2 Then s_info9 = "0" & s_info9
                        s_info12 = CStr(hi + 1)
                        If Len(Trim(s_info12)) < 2 Then s_info12 = "0" & s_info12
                        s_datahead1 = " " & Right(CStr(yearx), 2) & s_info8 & s_info9 & s_info12
                        ' The same SHF choice as in TMY3Output decides the global, direct and
                        ' diffuse values. Each is then passed to LnTrm0 with 4.
                        If SHF Then
                            s_info7 = Format(Gkh(dofy, hi), "0")
                            s_info2 = Format(BMh(dofy, hi), "0")
                            s_info4 = Format(Dkh(dofy, hi), "0")
                        Else
                            s_info7 = Format(Gh(dofy, hi), "0")
                            s_info2 = Format(Bm(dofy, hi), "0")
                            s_info4 = Format(dh(dofy, hi), "0")
                        End If
                        s_info7 = LnTrm0(s_info7, 4)
                        s_info2 = LnTrm0(s_info2, 4)
                        s_info4 = LnTrm0(s_info4, 4)
                        ' This branch overwrites s_ghi_0 with I0(dofy)·sinhs and I0(dofy), each
                        ' passed to LnTrm0 with 4. When hs is not positive, eight zeros fill both
                        ' fields.
                        If hs > 0 Then
                            s_ghi_0 = LnTrm0(Format(I0(dofy) * sinhs, "0"), 4) ' I0 = Solarkonstante
                            s_ghi_0 = s_ghi_0 + LnTrm0(Format(I0(dofy), "0"), 4)
                            If ghlum(dofy, hi) > dhlum(dofy, hi) Then
                                ' Direct illuminance is written in hundreds: (ghlum − dhlum) /
                                ' (sinhs·100). For example, 50000, 20000 and 0.5 give 600. A
                                ' difference that is not positive gives "0000".
                                s_info6 = LnTrm0(Format((ghlum(dofy, hi) - dhlum(dofy, hi)) / (sinhs * 100), "0"), 4)
                            Else
                                s_info6 = "0000"
                            End If
                        Else
                            s_ghi_0 = "00000000"
                            s_info6 = "0000"
                        End If
                        s_info3 = s_info7 & s_quell_ghi & _
                            s_info2 & s_quell_ghi & s_info4 & s_quell_ghi

                        ' Global and diffuse illuminance are also divided by 100 (50000 gives
                        ' 500). The three illuminance values are separated by "I4", and fixed fill
                        ' closes the block.
                        s_info4 = LnTrm0(Format(ghlum(dofy, hi) / 100, "0"), 4) & _
                                  "I4" & s_info6 & "I4" & LnTrm0(Format(dhlum(dofy, hi) / 100, "0"), 4) & "I49999?0"

                        ' Line order: date prefix, the two solar fields, the three radiation
                        ' values, the illuminance block, clouds with the temperature block, then
                        ' wind and the closing fill.
                        s_data = s_datahead1 + Standard + s_ghi_0 + Standard + _
                            s_info3 + Standard + _
                                s_info4 + Standard + s_dh + Standard + s_info5

                        lightoutput.WriteLine(s_data)
                    Next
                Next
            Next
            lightoutput.Flush()
            lightoutput.Close()
        Catch e As Exception
            lightoutput.Close()
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Writes monthly values as two tab-separated tables, radiation first and meteorology second.
    ''' Each table has a label row from monname(13) and the columns, then rows 0 to 12 of the
    ''' monthly arrays. Row 12 is preceded by an empty line. Any error closes file number pl and is
    ''' rethrown as a new System.Exception carrying only the message, so callers lose the original
    ''' exception type.
    ''' </summary>
    Sub TMY2MonSave(ByVal savename As String)

        '	Monatssummen speichern
        Dim error_saving As String
        Dim standardtrenner As String = Chr(9)
        Dim s_data As String
        Dim pl As Short
        Dim mon As Short
        Try
            pl = FreeFile()
            ' Uses numbered Visual Basic file I/O: FreeFile returns an unused file number, and
            ' OpenMode.Output replaces any existing file.
            FileOpen(pl, savename, OpenMode.Output)
            PrintLine(pl, " ")
            ' The radiation labels are built from ms, hor and hor3 as they stand at call time, so
            ' running StandardMonSave first changes this header.
            s_data = monname(13) & standardtrenner & ms & "Gh" & hor & standardtrenner _
                     & ms & "Bn" & hor & standardtrenner _
                     & ms & "Dh" & hor3 & standardtrenner _
                     & "Lg" & standardtrenner & "Ld" & standardtrenner & "N"

            PrintLine(pl, s_data)
            PrintLine(pl, " ")
            For mon = 0 To 12
                If mon = 12 Then PrintLine(pl, "")
                ' SHF picks ghhmonth, BmhMonth and dhhmonth, or else ghi, BmMonth and DhMonth.
                ' Both branches take the last two columns from ghlumm and dhlumm, and the column
                ' headed N from bgi.
                If SHF Then
                    s_data = monname(mon) & standardtrenner & Format(ghhmonth(mon), "0") & standardtrenner _
                     & Format(BmhMonth(mon), "0") & standardtrenner _
                     & Format(dhhmonth(mon), "0") & standardtrenner _
                     & Format(ghlumm(mon), "0") & standardtrenner _
                     & Format(dhlumm(mon), "0") & standardtrenner _
                     & Format(bgi(mon), "0")
                    PrintLine(pl, s_data)
                Else
                    s_data = monname(mon) & standardtrenner & Format(ghi(mon), "0") & standardtrenner _
                     & Format(BmMonth(mon), "0") & standardtrenner _
                     & Format(DhMonth(mon), "0") & standardtrenner _
                     & Format(ghlumm(mon), "0") & standardtrenner _
                     & Format(dhlumm(mon), "0") & standardtrenner _
                     & Format(bgi(mon), "0")
                    PrintLine(pl, s_data)
                End If
            Next
            PrintLine(pl, "")
            PrintLine(pl, "-------------------------------------------------------------------------------")
            PrintLine(pl, "")
            s_data = monname(13) & standardtrenner & "Ta" & standardtrenner & "Td" & standardtrenner _
                     & "RH" & standardtrenner & "p" & standardtrenner & "DD" & standardtrenner & "FF"

            PrintLine(pl, s_data)
            PrintLine(pl, "")
            For mon = 0 To 12
                If mon = 12 Then PrintLine(pl, "")
                ' Temperatures and wind speed go through KoTrm with 1. Humidity, pressure and wind
                ' direction are rounded to whole numbers.
                s_data = monname(mon) & standardtrenner & KoTrm(tti(mon), 1) & standardtrenner _
             & KoTrm(tdi(mon), 1) & standardtrenner _
             & Format(rhi(mon), "0") & standardtrenner _
             & Format(ppi(mon), "0") & standardtrenner _
             & Format(ddi(mon), "0") & standardtrenner _
             & KoTrm(ffi(mon), 1)
                PrintLine(pl, s_data)
            Next
            PrintLine(pl, "")
            PrintLine(pl, "================================================================================")
            PrintLine(pl, "")
            FileClose(pl)
        Catch e As Exception
            error_saving = e.Message
            FileClose(pl)
            Throw New System.Exception(error_saving)
        End Try
    End Sub
    ''' <summary>
    ''' Writes one tab-separated line per hour: month, day, hour 1–24, the running hour count, four
    ''' radiation columns, the direct value and KoTrm of ta. Unlike the TMY writers, it opens the
    ''' file inside the Try, so opening errors also go through the Catch and come back as a new
    ''' System.Exception carrying only the message.
    ''' </summary>
    Public Sub Standardoutput(ByVal savename As String)
        ' Save hourly output in text file
        Dim s_info1 As String
        Dim monat, count_hours As Short
        Dim s_data As String
        Dim fs As System.IO.FileStream
        Dim lightoutput As System.IO.StreamWriter
        Dim error_saving As String
        Try
            fs = New System.IO.FileStream(savename, System.IO.FileMode.Create, System.IO.FileAccess.Write, System.IO.FileShare.Write)
            lightoutput = New System.IO.StreamWriter(fs)
            ' count_hours counts hours from 1 across the whole year, without resetting per month.
            ' A Short holds this easily, since even 366 days give 8784.
            count_hours = 0 ' Start counting hours per year
            Dim standardtrenner As String = Chr(9)

            For monat = 0 To 11
                For dofm = 0 To DaysPerMonth(monat) - 1
                    dofy = dofm + tnr(monat + 1, sy(monat + 1))
                    ' In Visual Basic, & binds more loosely than +, so monat + 1 and dofm + 1 are
                    ' added as numbers before being joined as text. For example, monat 0 and dofm
                    ' 4 give "1<tab>5<tab>". This prefix is built once per day.
                    s_info1 = monat + 1 & standardtrenner & dofm + 1 & standardtrenner
                    For hi = 0 To 23
                        count_hours = count_hours + 1
                        ' The condition is true whenever SHF is set or FlNeigDeg is positive. When
                        ' it is false, columns 7 and 8 repeat Gh and dh in place of Gkh and Dkh,
                        ' and the direct column takes Bm instead of BMh.
                        If SHF Or (SHF = False And FlNeigDeg > 0) Then
                            s_data = s_info1 & hi + 1 & standardtrenner _
                                     & count_hours & standardtrenner _
                                     & Format(Gh(dofy, hi), "0") & standardtrenner _
                                     & Format(dh(dofy, hi), "0") & standardtrenner _
                                     & Format(Gkh(dofy, hi), "0") & standardtrenner _
                                     & Format(Dkh(dofy, hi), "0") & standardtrenner _
                                     & Format(BMh(dofy, hi), "0") & standardtrenner _
                                     & KoTrm(ta(dofy, hi), 1)
                        Else
                            s_data = s_info1 & hi + 1 & standardtrenner _
                                     & count_hours & standardtrenner _
                                     & Format(Gh(dofy, hi), "0") & standardtrenner _
                                     & Format(dh(dofy, hi), "0") & standardtrenner _
                                     & Format(Gh(dofy, hi), "0") & standardtrenner _
                                     & Format(dh(dofy, hi), "0") & standardtrenner _
                                     & Format(Bm(dofy, hi), "0") & standardtrenner _
                                     & KoTrm(ta(dofy, hi), 1)
                        End If
                        lightoutput.WriteLine(s_data)
                    Next
                Next
            Next
            lightoutput.Flush()
            lightoutput.Close()
        Catch e As Exception
            error_saving = e.Message
            If lightoutput IsNot Nothing Then
                lightoutput.Close()
            ElseIf fs IsNot Nothing Then
                fs.Close()
            End If
            Throw New System.Exception(error_saving)
        End Try
    End Sub
    ''' <summary>
    ''' Writes a monthly table whose columns depend on FlNeigDeg and SHF, followed by a legend and
    ''' unit lines. Values are passed through UniGX and UniTX. The header layout, the twelve month
    ''' rows and the closing row 12 each repeat the same three-way branching, so a column change
    ''' must be made in all three places to keep headings aligned.
    ''' </summary>
    Sub StandardMonSave(ByVal monsavename As String)
        Dim error_saving As String
        Dim s_data As String
        Dim trenner As String = Chr(9)
        Dim pl As Short
        Dim mon As Short = 0
        Dim s_legend1_6, s_legend7, s_legend8, s_legend9 As String
        Dim s_legend10, s_legend11, s_legend12, s_legend_bn As String
        Dim s_legend_day As String
        Try
            pl = FreeFile()
            FileOpen(pl, monsavename, OpenMode.Output)
            ' ms and hor1 are module fields, so the values set here stay in place after this call.
            ' TMY2MonSave and output_test_monsave later read ms, and output_test_monsave also
            ' reads hor1.
            ms = "H_"
            If SHF Then
                hor1 = "hor"
            Else
                hor1 = ""
            End If
            ' StraMonIndex is 4 for every UniGX call made while this table is written. It is reset
            ' to 1 on both the normal path and the error path, so callers find it at 1 afterwards.
            StraMonIndex = 4
            ' Three header variants are used. For a non-positive FlNeigDeg with SHF set, there are
            ' six columns with two horizontal pairs. For a non-positive FlNeigDeg without SHF,
            ' there are four. For a positive FlNeigDeg, there are six columns with the Gk and Dk
            ' pair.
            If FlNeigDeg <= 0 Then
                If SHF Then
                    PrintLine(pl, monname(13) & trenner & ms & "Gh" & hor1 & trenner _
                          & ms & "Dh" & hor2 & trenner _
                          & ms & "Gh" & hor & trenner _
                          & ms & "Dh" & hor3 & trenner _
                          & ms & "Bn" & hor & trenner _
                          & "Ta")
                Else
                    PrintLine(pl, monname(13) & trenner & ms & "Gh" & hor1 & trenner _
                          & ms & "Dh" & hor2 & trenner _
                          & ms & "Bn" & hor1 & trenner _
                          & "Ta")
                End If
            Else
                PrintLine(pl, monname(13) & trenner & ms & "Gh" & hor1 & trenner _
                          & ms & "Dh" & hor2 & trenner _
                          & ms & "Gk" & hor & trenner _
                          & ms & "Dk" & hor3 & trenner _
                          & ms & "Bn" & hor & trenner _
                          & "Ta")
            End If
            PrintLine(pl, "")
            ' Each month row uses the same branch as the header. The last argument to UniGX is
            ' that month's day count from DaysPerMonth.
            For mon = 0 To 11
                If FlNeigDeg <= 0 Then
                    If SHF Then
                        s_data = monname(mon) & trenner & UniGX(ghi(mon), mon, StraMonIndex, DaysPerMonth(mon)) & trenner _
                        & UniGX(DhMonth(mon), mon, StraMonIndex, DaysPerMonth(mon)) & trenner _
                          & UniGX(ghhmonth(mon), mon, StraMonIndex, DaysPerMonth(mon)) & trenner _
                          & UniGX(dhhmonth(mon), mon, StraMonIndex, DaysPerMonth(mon)) & trenner _
                          & UniGX(BmhMonth(mon), mon, StraMonIndex, DaysPerMonth(mon)) & trenner _
                          & UniTX(tti(mon), TempIndex)
                        PrintLine(pl, s_data)
                    Else
                        s_data = monname(mon) & trenner & UniGX(ghi(mon), mon, StraMonIndex, DaysPerMonth(mon)) & trenner _
                        & UniGX(DhMonth(mon), mon, StraMonIndex, DaysPerMonth(mon)) & trenner _
                          & UniGX(BmMonth(mon), mon, StraMonIndex, DaysPerMonth(mon)) & trenner _
                          & UniTX(tti(mon), TempIndex)
                        PrintLine(pl, s_data)
                    End If
                Else
                    If SHF Then
                        s_data = monname(mon) & trenner & UniGX(ghi(mon), mon, StraMonIndex, DaysPerMonth(mon)) & trenner _
                          & UniGX(DhMonth(mon), mon, StraMonIndex, DaysPerMonth(mon)) & trenner _
                          & UniGX(gkmonth(mon), mon, StraMonIndex, DaysPerMonth(mon)) & trenner _
                          & UniGX(DkMonth(mon), mon, StraMonIndex, DaysPerMonth(mon)) & trenner _
                          & UniGX(BmhMonth(mon), mon, StraMonIndex, DaysPerMonth(mon)) & trenner _
                          & UniTX(tti(mon), TempIndex)
                        PrintLine(pl, s_data)
                    Else
                        s_data = monname(mon) & trenner & UniGX(ghi(mon), mon, StraMonIndex, DaysPerMonth(mon)) & trenner _
                          & UniGX(DhMonth(mon), mon, StraMonIndex, DaysPerMonth(mon)) & trenner _
                          & UniGX(gkmonth(mon), mon, StraMonIndex, DaysPerMonth(mon)) & trenner _
                          & UniGX(DkMonth(mon), mon, StraMonIndex, DaysPerMonth(mon)) & trenner _
                          & UniGX(BmMonth(mon), mon, StraMonIndex, DaysPerMonth(mon)) & trenner _
                          & UniTX(tti(mon), TempIndex)
                        PrintLine(pl, s_data)
                    End If
                End If
            Next mon
            PrintLine(pl, "")
            ' Row 12 is written outside the loop with the same branches as the months. This also
            ' requires DaysPerMonth(12) to exist, because it is passed to UniGX.
            mon = 12
            'Mittelwerte in der Zeile danach
            If FlNeigDeg <= 0 Then
                If SHF Then
                    s_data = monname(mon) & trenner & UniGX(ghi(mon), mon, StraMonIndex, DaysPerMonth(mon)) & trenner _
                      & UniGX(DhMonth(mon), mon, StraMonIndex, DaysPerMonth(mon)) & trenner _
                      & UniGX(ghhmonth(mon), mon, StraMonIndex, DaysPerMonth(mon)) & trenner _
                      & UniGX(dhhmonth(mon), mon, StraMonIndex, DaysPerMonth(mon)) & trenner _
                      & UniGX(BmhMonth(mon), mon, StraMonIndex, DaysPerMonth(mon)) & trenner _
                      & UniTX(tti(mon), TempIndex)
                    PrintLine(pl, s_data)
                Else
                    s_data = monname(mon) & trenner & UniGX(ghi(mon), mon, StraMonIndex, DaysPerMonth(mon)) & trenner _
                       & UniGX(DhMonth(mon), mon, StraMonIndex, DaysPerMonth(mon)) & trenner _
                       & UniGX(BmMonth(mon), mon, StraMonIndex, DaysPerMonth(mon)) & trenner _
                       & UniTX(tti(mon), TempIndex)
                    PrintLine(pl, s_data)
                End If
            Else
                If SHF Then
                    s_data = monname(mon) & trenner & UniGX(ghi(mon), mon, StraMonIndex, DaysPerMonth(mon)) & trenner _
                      & UniGX(DhMonth(mon), mon, StraMonIndex, DaysPerMonth(mon)) & trenner _
                      & UniGX(gkmonth(mon), mon, StraMonIndex, DaysPerMonth(mon)) & trenner _
                      & UniGX(DkMonth(mon), mon, StraMonIndex, DaysPerMonth(mon)) & trenner _
                      & UniGX(BmhMonth(mon), mon, StraMonIndex, DaysPerMonth(mon)) & trenner _
                      & UniTX(tti(mon), TempIndex)
                    PrintLine(pl, s_data)
                Else
                    s_data = monname(mon) & trenner & UniGX(ghi(mon), mon, StraMonIndex, DaysPerMonth(mon)) & trenner _
                      & UniGX(DhMonth(mon), mon, StraMonIndex, DaysPerMonth(mon)) & trenner _
                      & UniGX(gkmonth(mon), mon, StraMonIndex, DaysPerMonth(mon)) & trenner _
                      & UniGX(DkMonth(mon), mon, StraMonIndex, DaysPerMonth(mon)) & trenner _
                      & UniGX(BmMonth(mon), mon, StraMonIndex, DaysPerMonth(mon)) & trenner _
                      & UniTX(tti(mon), TempIndex)
                    PrintLine(pl, s_data)
                End If
            End If
            PrintLine(pl, "")
            ' Legende
            s_legend_day = "Leg_Legende"
            PrintLine(pl, s_legend_day)
            PrintLine(pl, "")
            PrintLine(pl, TAB(0), ms & "Gh" & hor1 & ":", TAB(10), "Globalstrahlung horizontal")
            PrintLine(pl, TAB(0), ms & "Dh" & hor2 & ":", TAB(10), "Diffusstrahlung horizontal")
            If FlNeigDeg <= 0 Then
                If SHF Then
                    PrintLine(pl, TAB(0), ms & "Gh" & hor & ":", TAB(10), s_legend1_6) 'Globalstrahlung
                    PrintLine(pl, TAB(0), ms & "Dh" & hor3 & ":", TAB(10), s_legend7) 'Diffusstrahlung
                    PrintLine(pl, TAB(0), ms & "Bn" & hor & ":", TAB(10), s_legend8) 'Direktstrahlung
                Else
                    PrintLine(pl, TAB(0), ms & "Bn" & hor1 & ":", TAB(10), s_legend_bn)
                End If
            Else
                If SHF Then
                    PrintLine(pl, TAB(0), ms & "Gk" & hor & ":", TAB(10), s_legend9)
                    PrintLine(pl, TAB(0), ms & "Dk" & hor & ":", TAB(10), s_legend10)
                    PrintLine(pl, TAB(0), ms & "Bn" & hor & ":", TAB(10), s_legend8)
                Else
                    PrintLine(pl, TAB(0), ms & "Gk" & hor & ":", TAB(10), s_legend11)
                    PrintLine(pl, TAB(0), ms & "Dk" & hor & ":", TAB(10), s_legend12)
                    PrintLine(pl, TAB(0), ms & "Bn" & hor & ":", TAB(10), s_legend_bn)
                End If
            End If

            PrintLine(pl, TAB(0), "Ta:", TAB(10), "Lufttemperatur")

            PrintLine(pl, "")
            ' These two unit lines are printed for every layout and do not depend on StraMonIndex
            ' or TempIndex.
            PrintLine(pl, "Radiation in  [kWh/m²]")
            PrintLine(pl, "Temperature in  [°C]")

            FileClose(pl)
            StraMonIndex = 1
        Catch e As Exception
            error_saving = e.Message
            FileClose(pl)
            StraMonIndex = 1
            Throw New System.Exception(error_saving)
        End Try
    End Sub


    ''' <summary>
    ''' Writes a tab-separated diagnostic row for every hour, with many intermediate arrays. Unlike
    ''' the TMY writers, it calls Declination once per day and Sonnenwinkel once per hour to set up
    ''' the solar state, then reads sinhs, sunpart and hso. If the file cannot be created, the
    ''' exception is rethrown without closing anything.
    ''' </summary>
    Public Sub output_test(ByVal savename As String)

        Dim Strahlung As Short
        Dim AVGI0 As Single
        Dim mon As Short
        Dim s_data As String

        Dim fs As System.IO.FileStream
        Dim lightoutput As System.IO.StreamWriter
        Try
            fs = New System.IO.FileStream(savename, System.IO.FileMode.Create, System.IO.FileAccess.Write, System.IO.FileShare.Write)
            lightoutput = New System.IO.StreamWriter(fs)
            For mon = 0 To 11
                dpm = DaysPerMonth(mon)
                For dofm = 0 To dpm - 1
                    dofy = dofm + tnr(mon + 1, sy(mon + 1))
                    Declination(dofy)
                    AVGI0 = I0(dofy)
                    For hi = 0 To 23
                        Sonnenwinkel(hi, True)
                        ' Writing this file also changes data: every hour where NotPossFlag is
                        ' nonzero after Sonnenwinkel gets ta(dofy, hi) = -999, and that value
                        ' stays in ta after the call returns.
                        If NotPossFlag <> 0 Then ta(dofy, hi) = -999
                        ' Assigning the product to the Short Strahlung rounds it with banker's
                        ' rounding. For example, AVGI0 1301, sinhs 0.5 and sunpart 1 give 650.5,
                        ' which is stored as 650. When sinhs is zero or negative, the result is 0.
                        If sinhs > 0 Then
                            Strahlung = AVGI0 * sinhs * sunpart
                        Else
                            Strahlung = 0
                        End If
                        ' SHF chooses Gkh, Dkh, sdhor and BMh, or else Gh, dh, sd and Bm. The
                        ' other columns are the same in both branches, including dofy + 1 as a
                        ' day-of-year number.
                        If SHF Then
                            s_data = Format(mon + 1, "0") & Chr(9) & Format(dofm + 1, "0") & Chr(9) _
                              & Format(dofy + 1, "0") & Chr(9) & Format(hi + 1, "0") & Chr(9) _
                              & KoTrm(ta(dofy, hi), 1) & Chr(9) & Format(Gkh(dofy, hi), "0") _
                              & Chr(9) & KoTrm(td(dofy, hi), 1) _
                              & Chr(9) & KoTrm(rh(dofy, hi), 1) & Chr(9) & Format(Dkh(dofy, hi), "0") _
                              & Chr(9) & KoTrm(ff(dofy, hi), 1) & Chr(9) & Format(dd(dofy, hi), "0") _
                              & Chr(9) & Format(ird(dofy, hi), "0") _
                              & Chr(9) & KoTrm(ppt(dofy, hi), 1) & Chr(9) & KoTrm(sdhor(dofy, hi), 1) & Chr(9) _
                              & KoTrm(bew(dofy, hi), 1) & Chr(9) & KoTrm(hso, 2) & Chr(9) _
                              & KoTrm(tl_daily(dofy), 2) & Chr(9) & Format(BMh(dofy, hi), "0") & Chr(9) & Format(Gcs(dofy, hi), "0") _
                              & Chr(9) & Format(gdif(dofy, hi), "0") & Chr(9) & KoTrm(Strahlung, 1) & Chr(9) & KoTrm(ghmp(dofy, hi), 1) _
                              & Chr(9) & Format(ghpar(dofy, hi), "0")

                        Else
                            s_data = Format(mon + 1, "0") & Chr(9) & Format(dofm + 1, "0") & Chr(9) _
                             & Format(dofy + 1, "0") & Chr(9) & Format(hi + 1, "0") & Chr(9) _
                             & KoTrm(ta(dofy, hi), 1) & Chr(9) & Format(Gh(dofy, hi), "0") _
                             & Chr(9) & KoTrm(td(dofy, hi), 1) _
                             & Chr(9) & KoTrm(rh(dofy, hi), 1) & Chr(9) & Format(dh(dofy, hi), "0") _
                             & Chr(9) & KoTrm(ff(dofy, hi), 1) & Chr(9) & Format(dd(dofy, hi), "0") _
                             & Chr(9) & Format(ird(dofy, hi), "0") _
                              & Chr(9) & KoTrm(ppt(dofy, hi), 1) & Chr(9) & KoTrm(sd(dofy, hi), 1) & Chr(9) _
                              & KoTrm(bew(dofy, hi), 1) & Chr(9) & KoTrm(hso, 2) & Chr(9) _
                              & KoTrm(tl_daily(dofy), 2) & Chr(9) & Format(Bm(dofy, hi), "0") & Chr(9) & Format(Gcs(dofy, hi), "0") _
                              & Chr(9) & Format(gdif(dofy, hi), "0") & Chr(9) & KoTrm(Strahlung, 1) & Chr(9) & KoTrm(ghmp(dofy, hi), 1) _
                              & Chr(9) & Format(ghpar(dofy, hi), "0")
                        End If
                        lightoutput.WriteLine(s_data)
                    Next
                Next
            Next
            lightoutput.Flush()
            lightoutput.Close()
        Catch e As Exception
            If lightoutput IsNot Nothing Then lightoutput.Close()
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Writes two monthly tab-separated tables, with rows 0 to 12 in each. The first holds
    ''' temperature, radiation and other meteorological values, where SHF chooses between
    ''' ghhmonth/dhhmonth and ghi/DhMonth. The second holds sunshine, bgi, tli, direct radiation and
    ''' further monthly values. Header suffixes come from the module fields hor, hor1 and ms, so
    ''' they depend on earlier calls. Errors are rethrown as a new System.Exception with only the
    ''' message.
    ''' </summary>
    Sub output_test_monsave(ByVal monsavename As String)
        Dim error_saving As String
        Dim trenner As String = Chr(9)
        Dim pl As Short
        Dim mon As Short = 0
        Dim average As Single
        Dim days_in_month As Short
        Try
            pl = FreeFile()
            FileOpen(pl, monsavename, OpenMode.Output)
            If SHF Then
                PrintLine(pl, monname(13) & trenner & "Ta" & trenner _
                          & ms & "Gh" & hor & trenner _
                          & "Td" & trenner & "RH" & trenner _
                          & ms & "Dh" & hor & trenner & "FF" & trenner _
                          & "DD" & trenner & "IRD" & trenner & "PP")
            Else
                PrintLine(pl, monname(13) & trenner & "Ta" & trenner _
                          & ms & "Gh" & hor1 & trenner _
                          & "Td" & trenner & "RH" & trenner _
                          & ms & "Dh" & hor1 & trenner & "FF" & trenner _
                          & "DD" & trenner & "IRD" & trenner & "PP")
            End If
            PrintLine(pl, "")
            ' As in the other monthly writers, an empty line is printed just before row 12, which
            ' separates the closing row from the months.
            For mon = 0 To 12
                If mon = 12 Then PrintLine(pl, "")
                If SHF Then
                    PrintLine(pl, monname(mon) & trenner & KoTrm(tti(mon), 1) _
                          & trenner & KoTrm(ghhmonth(mon), 1) _
                          & trenner & KoTrm(tdi(mon), 1) _
                          & trenner & KoTrm(rhi(mon), 1) _
                          & trenner & KoTrm(dhhmonth(mon), 1) _
                          & trenner & KoTrm(ffi(mon), 1) _
                          & trenner & Format(ddi(mon), "0") _
                          & trenner & Format(irdmon(mon), "0") _
                          & trenner & Format(ppi(mon), "0"))
                Else
                    PrintLine(pl, monname(mon) & trenner & KoTrm(tti(mon), 1) _
                          & trenner & KoTrm(ghi(mon), 1) _
                          & trenner & KoTrm(tdi(mon), 1) _
                          & trenner & KoTrm(rhi(mon), 1) _
                          & trenner & KoTrm(DhMonth(mon), 1) _
                          & trenner & KoTrm(ffi(mon), 1) _
                          & trenner & Format(ddi(mon), "0") _
                          & trenner & Format(irdmon(mon), "0") _
                          & trenner & Format(ppi(mon), "0"))
                End If
            Next
            PrintLine(pl, "")
            PrintLine(pl, "")
            If SHF Then
                PrintLine(pl, monname(13) & trenner & "Sd" & hor & trenner _
                            & "N" & trenner _
                            & "TL" & trenner _
                            & "Bn" & hor & trenner _
                            & "Ghmax" & trenner _
                            & ms & "Gex" & trenner _
                            & "PAR" & hor)
            Else
                PrintLine(pl, monname(13) & trenner & "Sd" & hor1 & trenner _
                            & "N" & trenner _
                            & "TL" & trenner _
                            & "Bn" & hor1 & trenner _
                            & "Ghmax" & trenner _
                            & ms & "Gex" & trenner _
                            & "PAR" & hor1)
            End If
            PrintLine(pl, "")
            average = 0
            ' The sunshine column source is checked in order: sdich when SHFGT5 is set, sdi when
            ' STyp is 1 and DRYNr is below 23, and sdic otherwise. The direct column is BmhMonth
            ' only in the first case and BmMonth in the others.
            For mon = 0 To 12
                days_in_month = DaysPerMonth(mon)
                If SHFGT5 Then
                    PrintLine(pl, monname(mon) & trenner & Format(sdich(mon), "0") & trenner _
                              & Format(bgi(mon), "0") _
                              & trenner & KoTrm(tli(mon), 1) _
                              & trenner & KoTrm(BmhMonth(mon), 1) _
                              & trenner & Format(gcsi(mon), "0") _
                              & trenner & Format(ghex(mon), "0") _
                              & trenner & KoTrm(ghparm(mon), 1))
                ElseIf STyp = 1 And DRYNr < 23 Then
                    PrintLine(pl, monname(mon) & trenner & Format(sdi(mon), "0") _
                          & trenner & Format(bgi(mon), "0") _
                          & trenner & KoTrm(tli(mon), 1) _
                          & trenner & KoTrm(BmMonth(mon), 1) _
                          & trenner & Format(gcsi(mon), "0") _
                          & trenner & Format(ghex(mon), "0") _
                          & trenner & KoTrm(ghparm(mon), 1))
                Else
                    PrintLine(pl, monname(mon) & trenner & Format(sdic(mon), "0") _
                          & trenner & Format(bgi(mon), "0") _
                          & trenner & KoTrm(tli(mon), 1) _
                          & trenner & KoTrm(BmMonth(mon), 1) _
                          & trenner & Format(gcsi(mon), "0") _
                          & trenner & Format(ghex(mon), "0") _
                          & trenner & KoTrm(ghparm(mon), 1))
                End If
            Next mon
            PrintLine(pl, "")
            FileClose(pl)
        Catch e As Exception
            error_saving = e.Message
            FileClose(pl)
            Throw New System.Exception(error_saving)
        End Try
    End Sub
    ''' <summary>
    ''' Looks up NearestStation in the mn70_stations table of stn2010.mdb in userdir, then returns
    ''' its distance in kilometres from the site position held in latrad and lonrad. Any exception,
    ''' including a NearestStation that does not parse as a number or a database that cannot be
    ''' opened, closes the open connections and returns -999.
    ''' </summary>
    Public Function dist_wmo_site(ByVal NearestStation As String) As Single
        Dim stat_db As String = userdir & "stn2010.mdb"
        Dim ConString As String = "Provider=Microsoft.Jet.OleDb.4.0;Data Source=" & stat_db
        Dim strSQL As String
        Dim lon2, lat2 As Single
        Dim x1, y1, z1, x2, y2, z2 As Single
        Dim deltaalphaRad As Single
        Dim i, k As Single
        Dim l, m As Single
        Dim namen As String = ""
        Dim conn As System.Data.OleDb.OleDbConnection = Nothing
        Dim connRead As System.Data.OleDb.OleDbConnection = Nothing
        Try
            conn = New System.Data.OleDb.OleDbConnection(ConString)
            conn.Open()
            connRead = New System.Data.OleDb.OleDbConnection(ConString)
            connRead.Open()
            ' The station number is passed as a parameter, parsed as a Double with the invariant
            ' culture. "12345" parses, but text with letters throws and ends in the -999 path.
            strSQL = "SELECT * FROM mn70_stations WHERE [wmonr] = ?"
            Dim cmdRead As New System.Data.OleDb.OleDbCommand(strSQL, connRead)
            cmdRead.Parameters.AddWithValue("@wmonr", Double.Parse(NearestStation, System.Globalization.CultureInfo.InvariantCulture))
            Dim myReader As System.Data.OleDb.OleDbDataReader = cmdRead.ExecuteReader()
            ' If several rows match, each one overwrites the previous one, so the last row read
            ' decides lat2 and lon2.
            While myReader.Read
                namen = myReader("snamedb")
                lat2 = myReader("lat")

                lon2 = myReader("lon")
            End While
            ' DGTORD converts degrees to radians.
            x1 = Math.Sin(lon2 * DGTORD)
            ' The station is placed on a unit sphere as (z2·x1, z2·y1, y2) = (cos lat·sin lon, cos
            ' lat·cos lon, sin lat), and the site as (k·z1, k·x2, i) in the same form. Station
            ' degrees are converted with DGTORD, while lonrad and latrad are used as radians
            ' directly.
            y1 = Math.Cos(lon2 * DGTORD)
            z1 = Math.Sin(lonrad)
            x2 = Math.Cos(lonrad)

            y2 = Math.Sin(lat2 * DGTORD)
            z2 = Math.Cos(lat2 * DGTORD)
            i = Math.Sin(latrad)
            k = Math.Cos(latrad)

            ' l is the straight-line chord between the two unit vectors, and 2·Asin(l/2) turns it
            ' back into the angle between them. For example, two equator points 1° apart give l ≈
            ' 0.017453 and an angle of about 0.017453 rad, which becomes about 111.3 km below.
            l = Math.Sqrt((z2 * x1 - k * z1) ^ 2 + (z2 * y1 - k * x2) ^ 2 + (y2 - i) ^ 2)
            deltaalphaRad = 2 * Math.Asin(l / 2)
            If deltaalphaRad < 0 Then
                deltaalphaRad = deltaalphaRad * (-1)
            End If
            If deltaalphaRad > (Math.PI / 2) Then
                deltaalphaRad = deltaalphaRad - (Math.PI / 2)
            End If
            ' The square root of a square is the absolute value. Multiplying the angle by 6378
            ' gives the kilometre distance that the bands in Interpolation_quality_mnd compare
            ' against.
            m = Math.Sqrt((deltaalphaRad * 6378) ^ 2)
            dist_wmo_site = m
            connRead.Close()
            conn.Close()
        Catch ex As Exception
            Dim error_connection As String = ex.Message
            If connRead IsNot Nothing Then connRead.Close()
            If conn IsNot Nothing Then conn.Close()
            dist_wmo_site = -999
        End Try
    End Function


    ''' <summary>
    ''' Computes uncertainty figures in order, and the later ones depend on the earlier ones. First
    ''' gh_quality_Ip is set from the distance to NearestStationGh(0). Below 62° latitude it may be
    ''' blended with a reflectivity-based value read from albedo_world.txt. It is then combined with
    ''' gh_qualityM. tt_quality_Ip is built from the distance to NearestStationTa(0). Finally
    ''' bn_quality and gk_quality are derived from gh_quality_Ip and FlNeigDeg.
    ''' </summary>
    Sub Interpolation_quality_mnd()
        ' Interpolationsgenauigkeit
        Dim refl_array(1079, 371) As Single
        ' ACHTUNG Zeile 1 ist Nummer 0 in den arrays, daher niemals Zeile angeben
        Dim earthreflrel As Single
        Dim data_quality_knmi As Single
        Dim land_albedo As Single
        Dim reflec_data_quality As Single
        Dim i As Short
        Dim r_dist As Single
        ' STyp 3 or less counts as 0 km. A -999 from dist_wmo_site is rated like a station 800 km
        ' or more away.
        If STyp > 3 Then r_dist = dist_wmo_site(NearestStationGh(0)) Else r_dist = 0.0
        If r_dist < 0 Then r_dist = 800
        ' The bands are half-open, with the lower bound included. For example, 20 km gives 5.4,
        ' 115 km gives 6.9, and 800 km or more gives 8.0.
        If r_dist < 2.0 Then gh_quality_Ip = 1.0
        If r_dist >= 2 And r_dist < 20 Then gh_quality_Ip = 3.2
        If r_dist >= 20 And r_dist < 60 Then gh_quality_Ip = 5.4
        If r_dist >= 60 And r_dist < 100 Then gh_quality_Ip = 6.4
        If r_dist >= 100 And r_dist < 200 Then gh_quality_Ip = 6.9
        If r_dist >= 200 And r_dist < 400 Then gh_quality_Ip = 7.5
        If r_dist >= 400 And r_dist < 800 Then gh_quality_Ip = 7.8
        If r_dist >= 800 Then gh_quality_Ip = 8.0
        ' At 62° latitude or more, north or south, the band value from above is kept unchanged and
        ' neither the file nor the blend is used.
        If Math.Abs(latitude) < 62 Then
            If r_dist <= 30 Then data_quality_knmi = 1.0
            ' The band weight falls linearly from 1 at 30 km to 0 at 200 km. For example, 115 km
            ' gives 1 − 85/170 = 0.5, and the blend below then gives the reflectivity term and the
            ' band value equal weight.
            If r_dist > 30 And r_dist < 200 Then data_quality_knmi = 1 - (r_dist - 30) / 170
            If r_dist >= 200 Then data_quality_knmi = 0.0
            ' The file is read only when the weight is below 1, that is, when the distance exceeds
            ' 30 km.
            If (data_quality_knmi < 1) Then
                Try
                    Dim j As Short
                    Dim k As Short
                    ' The file is read as 372 rows of 1080 values, with the latitude index in the
                    ' outer loop. Any read error is caught silently, so cells not yet read keep
                    ' the zero the new array starts with.
                    i = FreeFile()
                    FileOpen(i, datadir & "albedo_world.txt", OpenMode.Input, OpenAccess.Read)
                    For k = 0 To 371
                        For j = 0 To 1079
                            Input(i, refl_array(j, k))
                        Next
                    Next
                    FileClose(i)
                Catch e As Exception
                End Try
                Dim r_lon_ind As Short                ' longindex to get reflectivity from table for lon, lat
                Dim r_lat_ind As Short                ' latindex to get reflectivity from table for lon, lat
                ' The grid has three cells per degree, and adding 0.5 before Fix rounds to the
                ' nearest cell. For example, longitude 10.0 gives Fix(570.5) = 570, and latitude
                ' 48 gives Fix(330.5) = 330.
                r_lon_ind = CShort(Fix((longitude + 180.0) * 3.0 + 0.5))
                r_lat_ind = CShort(Fix((latitude + 62) * 3.0 + 0.5))
                ' Longitude indices outside 0 to 1079 are wrapped by 1079, and latitude indices
                ' are clamped to the first or last row. Latitude 61.9 gives 371.2 and stays in
                ' range, while a higher value would be clamped to 371.
                If r_lon_ind < 0 Then r_lon_ind = r_lon_ind + 1079
                If r_lon_ind > 1079 Then r_lon_ind = r_lon_ind - 1079
                If r_lat_ind < 0 Then r_lat_ind = 0
                If r_lat_ind > 371 Then r_lat_ind = 371
                earthreflrel = refl_array(r_lon_ind, r_lat_ind)
                ' land_albedo is 0.04 within 30° of the equator and rises by 0.0009375 per degree
                ' beyond that. For example, latitude 62 gives 0.04 + 32·0.0009375 = 0.07.
                If (Math.Abs(latitude) <= 30) Then land_albedo = 0.04
                If (latitude < -30) Then land_albedo = (-(30.0 + latitude) * 0.0009375 + 0.04)
                If (latitude > 30) Then land_albedo = ((latitude - 30.0) * 0.0009375 + 0.04)
                ' Between longitudes −40 and 40, the same shape starts from 0.03, so latitude 50
                ' there gives 0.03 + 20·0.0009375 = 0.04875.
                If (latitude > -62 And latitude < 62 And longitude > -40 And longitude < 40) Then
                    If (Math.Abs(latitude) <= 30) Then land_albedo = 0.03
                    If (latitude < -30) Then land_albedo = (-(30.0 + latitude) * 0.0009375 + 0.03)
                    If (latitude > 30) Then land_albedo = ((latitude - 30.0) * 0.0009375 + 0.03)
                End If
                ' Inside latitudes 27–62 and longitudes −19 to 30, the slope is smaller. This
                ' overrides the two cases above, so latitude 48 gives 0.03 + 18·0.000625 =
                ' 0.04125.
                If (latitude > 27 And latitude < 62 And longitude > -19 And longitude < 30) Then
                    If (Math.Abs(latitude) <= 30) Then land_albedo = 0.03
                    If (latitude > 30) Then land_albedo = ((latitude - 30.0) * 0.000625 + 0.03)
                End If
                ' Reflectivity maps to 0 below 0.2, rises linearly to 0.14 at 0.8, and stays at
                ' 0.14 above that. For example, 0.5 gives 0.3·0.2333 = 0.07.
                If (earthreflrel < 0.2) Then reflec_data_quality = 0.0
                If (earthreflrel >= 0.2 And earthreflrel <= 0.8) Then reflec_data_quality = (earthreflrel - 0.2) * 0.23333333333333336
                If (earthreflrel > 0.8) Then reflec_data_quality = 0.14
                ' Inside the same box as the smaller slope, the reflectivity term is halved. For
                ' example, 0.07 becomes 0.035.
                If (latitude > 27 And latitude < 62 And longitude > -19 And longitude < 30) Then  'Reduktion im Sonderfall
                    reflec_data_quality = reflec_data_quality * 0.5
                End If
                ' Between latitudes 23 and 27 in that longitude range, the factor tapers from 1 to
                ' 0.5. For example, latitude 25 gives 1 − 0.5·0.5 = 0.75.
                If (latitude > 23 And latitude <= 27 And longitude > -19 And longitude < 30) Then  'Reduktion im Grenzgebiet des Sonderfalls
                    reflec_data_quality = reflec_data_quality * (1.0 - 0.5 * ((latitude - 23.0) / 4.0))
                End If
                ' Blend weighted by distance. For example, reflectivity 0.035, land 0.04125,
                ' weight 0.5 and band 6.9 give 0.07625·100·0.5 + 6.9·0.5 ≈ 3.81 + 3.45 = 7.26.
                gh_quality_Ip = ((reflec_data_quality + land_albedo) * 100 * (1 - data_quality_knmi)) + (gh_quality_Ip * data_quality_knmi)
            End If
        End If
        ' A negative gh_qualityM is replaced by 3.0 before it enters the combination below.
        If gh_qualityM < 0 Then gh_qualityM = 3.0

        ' After a cap at 15, half of gh_qualityM is added in quadrature, and the result is never
        ' allowed below gh_qualityM. For example, 7.26 with gh_qualityM 3 gives √(2.25 + 52.7) ≈
        ' 7.41.
        If gh_quality_Ip > 15.0 Then gh_quality_Ip = 15.0
        gh_quality_Ip = Math.Sqrt(Math.Pow(gh_qualityM * 0.5, 2) + Math.Pow(gh_quality_Ip, 2))
        If gh_quality_Ip < gh_qualityM Then gh_quality_Ip = gh_qualityM
        ' Qualitätsparameter Lufttemperatur
        If STyp > 3 And STyp <> 10 Then r_dist = dist_wmo_site(NearestStationTa(0)) Else r_dist = 0.0
        If r_dist < 0 Then r_dist = 800
        If r_dist < 2.0 Then tt_quality_Ip = 0.2
        If r_dist >= 2 And r_dist < 20 Then tt_quality_Ip = 0.5
        If r_dist >= 20 And r_dist < 60 Then tt_quality_Ip = 0.8
        If r_dist >= 60 And r_dist < 100 Then tt_quality_Ip = 1.1
        If r_dist >= 100 And r_dist < 200 Then tt_quality_Ip = 1.5
        If r_dist >= 200 And r_dist < 400 Then tt_quality_Ip = 2.3
        If r_dist >= 400 And r_dist < 800 Then tt_quality_Ip = 2.4
        If r_dist >= 800 Then tt_quality_Ip = 2.4
        ' The band value is combined in quadrature with 0.2. For example, a distance under 2 km
        ' gives √(0.04 + 0.04) ≈ 0.28, and 115 km gives √(0.04 + 2.25) ≈ 1.51.
        tt_quality_Ip = Math.Sqrt(Math.Pow(0.2, 2) + Math.Pow(tt_quality_Ip, 2))
        ' Below 2, bn_quality stays at 3.5 and gk_quality adds sin of the tilt. From 2 upward,
        ' bn_quality grows by 2 per unit. For example, 7.41 with FlNeigDeg 30 gives bn_quality 3.5
        ' + 10.82 = 14.32 and gk_quality 7.41 + 6.41·0.6·0.5 ≈ 9.33.
        If gh_quality_Ip < 2.0 Then
            bn_quality = 3.5
            gk_quality = gh_quality_Ip + Math.Sin(FlNeigDeg * DGTORD)
        Else
            bn_quality = 3.5 + (gh_quality_Ip - 2.0) * 2.0
            gk_quality = gh_quality_Ip + (gh_quality_Ip - 1.0) * 0.6 * Math.Sin(FlNeigDeg * DGTORD)
        End If
        ' The caps of 25 and 20 apply after both branches, so a very large gh_quality_Ip still
        ' gives bn_quality 25 and gk_quality 20.
        If (bn_quality > 25) Then bn_quality = 25.0
        If (gk_quality > 20) Then gk_quality = 20.0
    End Sub
End Module
