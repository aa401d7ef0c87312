' Loads one station's monthly climate record into shared per-month arrays, finds the station's
' record numbers for the DRY and SMA climate models, and looks up a time-zone offset from latitude
' and longitude. DRYNummer or SMANummer must run before DRYm, because DRYm reads the record whose
' number DRYNummer puts in DRYNr. All three routines work through module-level state: SIndex and
' STyp come in, and DRYNr, SMANr, SHHF, SKuerzel, IZZone and the monthly arrays go out. When no
' record number is found for the current model, STyp is switched to 5.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports System.Net.Mail
Imports System.IO.MemoryStream

Partial Module InterPolation

    ''' <summary>
    ''' Spreads one 144-value record over 12 quantities with 13 slots each. Slots 0 to 11 hold the
    ''' months and slot 12 holds the annual figure. DRYNr must already hold a valid record number.
    ''' </summary>
    Friend Sub DRYm()
        ' Static keeps the array between calls, but each FileGet overwrites all 144 values.
        Static DRYWerte(143) As Single
        Dim fnr As Short
        Dim i As Short

        fnr = FreeFile()
        ' A record length of 576 bytes matches 144 Singles of 4 bytes, so one record fills
        ' DRYWerte exactly.
        FileOpen(fnr, datadir & "drymm2.rdm", OpenMode.Random, OpenAccess.Read, , 576)
        ' Random-mode record numbers start at 1, and DRYNummer supplies 1 to 22 or SIndex minus
        ' 100.
        FileGet(fnr, DRYWerte, DRYNr)
        ' Slot 12 must be cleared because the loop adds each month into it; otherwise a second
        ' call would add to the previous station's totals.
        ffei(12) = 0
        ffni(12) = 0
        tti(12) = 0
        rhi(12) = 0
        ppi(12) = 0
        ghi(12) = 0
        ffi(12) = 0
        tdi(12) = 0
        tpsi(12) = 0
        bgi(12) = 0
        rri(12) = 0
        sdi(12) = 0
        ' Month i of quantity block k sits at i + 12k. For example, March (i = 2) reads humidity
        ' from index 38 and wind speed from index 98.
        For i = 0 To 11
            ffei(i) = DRYWerte(i)
            ffei(12) = ffei(12) + ffei(i)
            tti(i) = DRYWerte(i + 24)
            tti(12) = tti(12) + tti(i)
            rhi(i) = DRYWerte(i + 36)
            rhi(12) = rhi(12) + rhi(i)
            ppi(i) = DRYWerte(i + 48)
            ppi(12) = ppi(12) + ppi(i)
            rri(i) = DRYWerte(i + 60)
            rri(12) = rri(12) + rri(i)
            ghi(i) = DRYWerte(i + 72)
            ghi(12) = ghi(12) + ghi(i)
            sdi(i) = DRYWerte(i + 84)
            sdi(12) = sdi(12) + sdi(i)
            ffi(i) = DRYWerte(i + 96)
            ffi(12) = ffi(12) + ffi(i)
            tdi(i) = DRYWerte(i + 108)
            tdi(12) = tdi(12) + tdi(i)
            tpsi(i) = DRYWerte(i + 120)
            tpsi(12) = tpsi(12) + tpsi(i)
            bgi(i) = DRYWerte(i + 132)
            bgi(12) = bgi(12) + bgi(i)
            ' ffi holds the total speed and ffei one component. The other component comes from the
            ' block at offset 12 and keeps its sign. For example, ffi 5 and ffei 3 go with 4 or -4.
            ffni(i) = DRYWerte(i + 12)
            ffni(12) = ffni(12) + ffni(i)
            If ffei(i) > 0 Then
                ' RDTODG is 180/π and turns radians into degrees. For example, ffei 3 and
                ' ffni 4 give an atan of 53.13°, so ddi is 36.87.
                ddi(i) = 90 - RDTODG * Math.Atan(ffni(i) / ffei(i))
            ElseIf ffei(i) < 0 Then
                ' With a negative ffei the result falls between 180 and 360. For example, ffei -3
                ' and ffni 4 give an atan of -53.13°, so ddi is 323.13.
                ddi(i) = 270 - RDTODG * Math.Atan(ffni(i) / ffei(i))
            ElseIf ffni(i) > 0 Then
                ' With ffei 0 the ratio is undefined, so the axis directions are set directly.
                ' When both components are 0, no branch runs and ddi(i) keeps its value from the
                ' previous call.
                ddi(i) = 360
            ElseIf ffni(i) < 0 Then
                ddi(i) = 180
            End If
        Next
        ' The file is needed only for the single FileGet, so it can be closed once the loop is
        ' done.
        FileClose(fnr)
        ' The annual direction comes from the averaged components, not from averaged angles. For
        ' example, months at 10° and 350° of equal strength cancel in ffei and leave ffni
        ' positive, giving 360, whereas averaging the angles would give 180.
        ffei(12) = ffei(12) / 12
        ffni(12) = ffni(12) / 12
        ' ffi(12) is still the 12-month sum here, but its sign equals that of the mean. A
        ' nonpositive total speed makes the annual direction 0.
        If ffi(12) <= 0 Then
            ddi(12) = 0
        ElseIf ffei(12) > 0 Then
            ddi(12) = 90 - RDTODG * Math.Atan(ffni(12) / ffei(12))
        ElseIf ffei(12) < 0 Then
            ddi(12) = 270 - RDTODG * Math.Atan(ffni(12) / ffei(12))
        ElseIf ffni(12) > 0 Then
            ddi(12) = 360
        ElseIf ffni(12) < 0 Then
            ddi(12) = 180
        End If
        ' rri(12) and sdi(12) are not divided, so slot 12 keeps the 12-month totals for those two
        ' while the other quantities become means.
        tti(12) = tti(12) / 12
        rhi(12) = rhi(12) / 12
        ppi(12) = ppi(12) / 12
        ghi(12) = ghi(12) / 12
        ffi(12) = ffi(12) / 12
        tdi(12) = tdi(12) / 12
        tpsi(12) = tpsi(12) / 12
        bgi(12) = bgi(12) / 12
        SIF = -1
    End Sub

    ''' <summary>
    ''' Indices 101 to 122 have fixed DRYNr, SMANr, SHHF and SKuerzel values. From 123 upward only
    ''' SHHF is chosen per range, and DRYNr is derived afterwards. Indices below 101 leave both
    ''' numbers at 0.
    ''' </summary>
    Friend Sub DRYNummer()
        '************************************************************************
        '                                                                       *
        '   DRYNummer ermittelt die Stationsnummer für das                      *
        '         Klimamodell DRY (MNT) aus dem Stationsindex                   *
        '                                                                       *
        '************************************************************************
        SHHF = False
        ' The reset leaves DRYNr at 0 for an unmatched index, and that 0 triggers the STyp change
        ' at the end.
        DRYNr = 0
        SMANr = 0

        Select Case SIndex
            ' SKuerzel is assigned only in cases 101 to 122; any other index leaves its earlier
            ' value in place.
            Case 101 ' BERD
                DRYNr = 16
                SMANr = 53
                SHHF = False
                SKuerzel = "BERD"
            Case 102 ' GVED
                DRYNr = 10
                SMANr = 31
                SHHF = False
                SKuerzel = "GVED"
            Case 103
                DRYNr = 15
                SMANr = 48
                SHHF = False
                SKuerzel = "BASD"
            Case 104
                DRYNr = 3
                SMANr = 19
                SHHF = True
                SKuerzel = "CHUD"
            Case 105
                DRYNr = 14
                SMANr = 44
                SHHF = False
                SKuerzel = "SMAD"
            Case 106 ' ALTD
                DRYNr = 2
                SMANr = 14
                SHHF = True
                SKuerzel = "ALTD"
            Case 107 ' DAVD
                DRYNr = 7
                SMANr = 28
                SHHF = True
                SKuerzel = "DAVD"
            Case 108  ' GLAD
                DRYNr = 9
                SMANr = 30
                SHHF = True
                SKuerzel = "GLAD"
            Case 109 ' INTD
                DRYNr = 6
                SMANr = 25
                SHHF = True
                SKuerzel = "INTD"
            Case 110 ' CDFD 38
                DRYNr = 12
                SMANr = 38
                SHHF = False
                SKuerzel = "CDFD"
            Case 111 ' MAGD
                DRYNr = 5
                SMANr = 22
                SHHF = False
                SKuerzel = "MAGD"
            Case 112 ' Luzd
                DRYNr = 13
                SMANr = 41
                SHHF = False
                SKuerzel = "LUZD"
            Case 113  ' SAMD
                DRYNr = 1
                SMANr = 18
                SHHF = True
                SKuerzel = "SAMD"
            Case 114 ' SIOD
                DRYNr = 4
                SMANr = 21
                SHHF = True
                SKuerzel = "SIOD"
            Case 115 ' STGD
                DRYNr = 8
                SMANr = 29
                SHHF = False
                SKuerzel = "STGD"
            Case 116 ' KLOD
                DRYNr = 11
                SMANr = 32
                SHHF = False
                SKuerzel = "KLOD"
            Case 117 ' GUTD
                DRYNr = 17
                SMANr = 54
                SHHF = False
                SKuerzel = "GUTD"
            Case 118 ' LUGD
                DRYNr = 18
                SMANr = 17
                SHHF = False
                SKuerzel = "LUGD"
            Case 119 ' MVED
                DRYNr = 19
                SMANr = 10
                SHHF = False
                SKuerzel = "MVED"
            Case 120 '  PAYD
                DRYNr = 20
                SMANr = 2
                SHHF = False
                SKuerzel = "PAYD"
            Case 121 '  PUYD
                DRYNr = 21
                SMANr = 34
                SHHF = False
                SKuerzel = "PUYD"
            Case 122 ' WYND
                DRYNr = 22
                SMANr = 4
                SHHF = False
                SKuerzel = "WYND"
            ' Index 157 has no case, so it keeps the False set at the top.
            Case 123 To 130
                SHHF = False
            Case 131
                SHHF = True
            Case 132
                SHHF = False
            Case 133 To 134
                SHHF = True
            Case 135 To 141
                SHHF = False
            Case 142 To 144
                SHHF = True
            Case 145
                SHHF = False
            Case 146 To 147
                SHHF = False
            Case 148
                SHHF = False
            Case 149
                SHHF = True
            Case 150 To 151
                SHHF = False
            Case 152
                SHHF = True
            Case 153 To 154
                SHHF = False
            Case 155 To 156
                SHHF = True
            Case 158 To 161
                SHHF = False
            Case 162
                SHHF = True
            Case 163
                SHHF = False
            Case 164 To 166
                SHHF = True
            Case 167
                SHHF = False
            Case 168 To 172
                SHHF = True
            Case 173 To 174
                SHHF = False
            Case 175 To 176
                SHHF = True
            Case 177 To 182
                SHHF = False
            Case 183 To 190
                SHHF = True
            Case 191 To 192
                SHHF = False
            Case 193 To 196
                SHHF = True
            Case 197 To 198
                SHHF = False
            Case 199 To 200
                SHHF = True
            Case 201 To 218
                SHHF = False
            Case 219 To 220
                SHHF = True
            Case 221 To 222
                SHHF = False
            Case 223 To 224
                SHHF = True
            Case 225 To 226
                SHHF = False
            Case 227 To 230
                SHHF = True
            Case 231 To 232
                SHHF = False
            Case 233 To 236
                SHHF = True
            Case 237 To 238
                SHHF = False
            Case 239 To 242
                SHHF = True
            Case 243 To 244
                SHHF = False
            Case 245 To 246
                SHHF = True
            Case 247 To 250
                SHHF = False
            Case Is > 250 ' Deutsche Stationen
                SHHF = False
        End Select

        ' This derives the record number by offset, for example SIndex 140 gives DRYNr 40. It also
        ' covers indices above 250, where 300 gives 200, while SMANr stays 0 for all of them.
        If SIndex >= 123 Then DRYNr = SIndex - 100
        ' SHHIF is a separate flag from SHHF and is cleared on every call.
        SHHIF = False
        ' An unmatched index leaves DRYNr at 0, and a station of STyp 1 is then moved to type 5.
        ' SMANummer does the same for STyp 2.
        If DRYNr = 0 And STyp = 1 Then STyp = 5
    End Sub

    ''' <summary>
    ''' Every If is tested in turn, so an unmatched code leaves SMANr at 0 and SHHF at False.
    ''' </summary>
    Friend Sub SMANummer()
        '************************************************************************
        '                                                                       *
        '   SMANummer ermittelt die Stationsnummer für das                      *
        '         Klimamodell SMA (METEOSCHWEIZ) aus dem Stationsindex          *
        '                                                                       *
        '************************************************************************
        SHHF = False
        SMANr = 0
        ' Option Strict Off lets SIndex be compared with these string literals here, while
        ' DRYNummer compares it with numbers.
        If SIndex = "67020" Then SMANr = 1          ' DAVS
        If SIndex = "66100" Then SMANr = 2          ' GVES
        ' In a single-line If, all the statements after the colon belong to the Then part, so SHHF
        ' becomes True only when the code matches.
        If SIndex = "67300" Then SMANr = 3 : SHHF = True ' HUESH
        If SIndex = "66430" Then SMANr = 4          ' AIGS
        If SIndex = "66800" Then SMANr = 5          ' STGS
        If SIndex = "69900" Then SMANr = 6 : SHHF = True ' BEVEH
        If SIndex = "67120" Then SMANr = 7 : SHHF = True ' TMASH
        If SIndex = "66090" Then SMANr = 8          ' CDFS
        If SIndex = "66160" Then SMANr = 9          ' BERS
        If SIndex = "67240" Then SMANr = 10 : SHHF = True ' MVES
        If SIndex = "67480" Then SMANr = 11 : SHHF = True  ' VADS
        If SIndex = "66050" Then SMANr = 12         ' CHUS
        If SIndex = "66590" Then SMANr = 13         ' MAGS
        If SIndex = "66720" Then SMANr = 14 : SHHF = True  ' HOEGS
        If SIndex = "67450" Then SMANr = 15 : SHHF = True   ' INTS
        If SIndex = "67530" Then SMANr = 16 : SHHF = True   ' JUNgs
        If SIndex = "67700" Then SMANr = 17         ' LUGS
        If SIndex = "67920" Then SMANr = 18 : SHHF = True   ' MERS
        If SIndex = "67860" Then SMANr = 19 : SHHF = True   ' ROBS UNSICHER
        If SIndex = "66390" Then SMANr = 20         ' NEBS
        If SIndex = "67200" Then SMANr = 21 : SHHF = True   ' SIOS
        If SIndex = "67620" Then SMANr = 22         ' SMAS
        If SIndex = "66040" Then SMANr = 23         ' PAYS
        If SIndex = "67710" Then SMANr = 24         ' SAMS
        If SIndex = "67340" Then SMANr = 25 : SHHF = True   ' INTeH
        If SIndex = "67820" Then SMANr = 26 : SHHF = True   ' MERh
        If SIndex = "67880" Then SMANr = 27 : SHHF = True   ' ROBh
        If SIndex = "67840" Then SMANr = 28 : SHHF = True   ' DAVh
        If SIndex = "66810" Then SMANr = 29         ' STGH
        If SIndex = "66850" Then SMANr = 30 : SHHF = True   ' GLAH
        If SIndex = "67000" Then SMANr = 31         ' GVEH
        If SIndex = "66700" Then SMANr = 32         ' KLOH
        If SIndex = "67500" Then SMANr = 33         ' ANTH
        If SIndex = "67110" Then SMANr = 34         ' PUYH
        If SIndex = "67170" Then SMANr = 35 : SHHF = True  ' SISh
        If SIndex = "67350" Then SMANr = 36 : SHHF = True  ' MVEH
        If SIndex = "67270" Then SMANr = 37 : SHHF = True  ' ALTh
        If SIndex = "66120" Then SMANr = 38         ' REHS
        If SIndex = "66450" Then SMANr = 39         ' GENS
        If SIndex = "66330" Then SMANr = 40         ' WFJS
        If SIndex = "66500" Then SMANr = 41         ' LUZS
        If SIndex = "66550" Then SMANr = 42 : SHHF = True  ' LUZh
        If SIndex = "66200" Then SMANr = 43         ' BSLS
        If SIndex = "66600" Then SMANr = 44         ' SMAks
        If SIndex = "67830" Then SMANr = 45 : SHHF = True  ' CHUh
        If SIndex = "67800" Then SMANr = 46         ' CDFh
        If SIndex = "67910" Then SMANr = 47         ' LUGh
        If SIndex = "66010" Then SMANr = 48         ' BASS
        If SIndex = "67940" Then SMANr = 49 : SHHF = True  ' SMAh
        If SIndex = "67980" Then SMANr = 50 : SHHF = True  ' ZERh
        If SIndex = "67050" Then SMANr = 51         ' LSNS
        If SIndex = "66190" Then SMANr = 52         ' BEZS
        If SIndex = "66310" Then SMANr = 53         ' BRES
        If SIndex = "66210" Then SMANr = 54         ' SHAS
        If SIndex = "66730" Then SMANr = 55         ' ENGS
        If SIndex = "66790" Then SMANr = 56         ' DAVS
        If SIndex = "66640" Then SMANr = 57         ' LAEG
        If SIndex = "67600" Then SMANr = 58         ' VADG
        If SIndex = "67590" Then SMANr = 59         ' BEVG
        If SIndex = "67220" Then SMANr = 60 : SHHF = True  ' ROBG
        If SIndex = "67440" Then SMANr = 61 : SHHF = True  ' TAENG
        If SIndex = "67560" Then SMANr = 62 : SHHF = True  ' GRIMG
        If SIndex = "66690" Then SMANr = 63         ' ANEG
        If SIndex = "66280" Then SMANr = 64         ' DISG
        If SMANr = 0 And STyp = 2 Then STyp = 5
    End Sub
    ''' <summary>
    ''' Reads one latitude row of the table, picks the longitude column, and stores the negated
    ''' value in IZZone. It falls back to an offset based on longitude when the table value is more
    ''' than 3 hours from it. On any exception IZZone becomes 0, and the function returns the Single
    ''' default of 0 because the Catch has no Return.
    ''' </summary>
    Public Function calc_timezone(ByVal datadirX As String, ByVal lat As Single, ByVal lon As Single) As Single

        Try
            ' This local ffi holds a file number and hides any outer ffi, such as the array that
            ' DRYm fills.
            Dim ffi As Short
            ffi = FreeFile()
            Dim timezone(360) As Single
            Dim ilon As Short
            Dim ilat As Int16
            ' Each record holds 360 Singles (1440 bytes), one per whole degree of longitude, with
            ' one record per whole degree of latitude.
            FileOpen(ffi, datadirX & "timezone.rdm", OpenMode.Random, OpenAccess.Read, , 4 * 360)
            ' Int rounds down, so lat 47.3 gives 47 + 91 = 138 and lat -0.5 gives 90. Lat 90 would
            ' give 181, which the clamp below turns into 180.
            ilat = Int(lat) + 90 + 1
            ' Lon -180 maps to column 1 and lon 8.5 to 189. Lon 180 gives 361, which wraps to 1,
            ' the same column as -180.
            ilon = Int(lon) + 180 + 1
            If ilon < 1 Then ilon = ilon + 360
            If ilon > 360 Then ilon = ilon - 360
            If ilat > 180 Then ilat = 180
            FileGet(ffi, timezone, ilat)
            FileClose(ffi)
            ' The sign stored in the table is reversed to obtain IZZone.
            IZZone = -timezone(ilon)
            ' The nominal zone is Fix(lon / 15 + 0.5), so lon 8.5 gives 1.067, which becomes 1.
            ' Fix truncates toward zero, so lon -100 gives -6.17, which becomes -6.
            If Math.Abs(IZZone - Fix(lon / 15 + 0.5)) > 3 Then
                IZZone = Fix(lon / 15 + 0.5)
            End If
            Return IZZone
        Catch ex As Exception
            IZZone = 0
        End Try

    End Function
End Module
