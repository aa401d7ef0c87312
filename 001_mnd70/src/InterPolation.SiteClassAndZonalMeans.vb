Partial Module InterPolation
#Region "Function"
    ''' <summary>
    ''' The parameters are untyped. A Lokalt outside 0..13 matches no case and returns 0.
    ''' </summary>
    Public Function GetLage(ByVal Lokalt, ByVal alti) As Integer
        Select Case Lokalt
            Case 0 'Alpine north
                GetLage = 0
            Case 1 'Alpine south
                ' Altitude exactly 1000 falls into the lower class here, 0.
                If (alti > 1000) Then
                    GetLage = 3
                Else
                    GetLage = 0
                End If
            Case 2 'Plateau
                If (alti > 1000) Then
                    GetLage = 10
                Else
                    GetLage = 3
                End If
            Case 3 'Jura
                GetLage = 4
            Case 4 'Alpine northern foothill
                GetLage = 5
            Case 5
                ' Here the module-level longitude and latitude are used, not the parameters. Only
                ' sites near and inside the area tested by InOutCH, south of 46.5 and east of 8.5,
                ' get class 6.
                If NearCH(longitude, latitude) Then
                    If InOutCH(LaKoX, LaKoY, datadir) Then
                        If latitude < 46.5 And longitude > 8.5 Then
                            GetLage = 6
                        Else
                            GetLage = 1
                        End If
                    Else
                        GetLage = 1
                    End If
                Else
                    GetLage = 1
                End If
            Case 6
                ' This uses the same area test as case 5. Sites inside the area get 9 and all
                ' others get 8.
                If NearCH(longitude, latitude) Then
                    If InOutCH(LaKoX, LaKoY, datadir) Then
                        If latitude < 46.5 And longitude > 8.5 Then
                            GetLage = 9
                        Else
                            GetLage = 8
                        End If
                    Else
                        GetLage = 8
                    End If
                Else
                    GetLage = 8
                End If
            Case 7
                ' Altitude exactly 1000 already counts as high here and gives 0.
                If (alti < 1000) Then
                    GetLage = 2
                Else
                    GetLage = 0
                End If
            Case 8
                GetLage = 0
            Case 9
                ' This uses the same area test as case 5. Sites inside the area get 7 and all
                ' others get 2.
                If NearCH(longitude, latitude) Then
                    If InOutCH(LaKoX, LaKoY, datadir) Then
                        If latitude < 46.5 And longitude > 8.5 Then
                            GetLage = 7
                        Else
                            GetLage = 2
                        End If
                    Else
                        GetLage = 2
                    End If
                Else
                    GetLage = 2
                End If
            Case 10
                If (alti < 1000) Then
                    GetLage = 2
                Else
                    GetLage = 0
                End If
            Case 11
                If NearCH(longitude, latitude) Then
                    If InOutCH(LaKoX, LaKoY, datadir) Then
                        If latitude < 46.5 And longitude > 8.5 Then
                            GetLage = 6
                        Else
                            GetLage = 1
                        End If
                    Else
                        GetLage = 1
                    End If
                Else
                    GetLage = 1
                End If
            Case 12
                If NearCH(longitude, latitude) Then
                    If InOutCH(LaKoX, LaKoY, datadir) Then
                        If latitude < 46.5 And longitude > 8.5 Then
                            GetLage = 9
                        Else
                            GetLage = 8
                        End If
                    Else
                        GetLage = 8
                    End If
                Else
                    GetLage = 8
                End If
            Case 13 '0 0 northern hemisphere
                GetLage = 0
        End Select
    End Function
    ''' <summary>
    ''' A Lokalt outside 0..13 returns 0.
    ''' </summary>
    Public Function GetLageF(ByVal Lokalt, ByVal alti) As Integer
        Select Case Lokalt
            Case 0 'Alpine north
                GetLageF = 1
            Case 1 'Alpine south
                GetLageF = 0
            Case 2 'Plateau
                GetLageF = 1
            Case 3 'Jura
                GetLageF = 2
            Case 4 'Alpine northern foothill
                GetLageF = 0
            Case 5
                GetLageF = 1
            Case 6
                GetLageF = 1
            Case 7
                GetLageF = 1
            Case 8
                GetLageF = 1
            Case 9
                GetLageF = 1
            Case 10
                GetLageF = 1
            Case 11
                GetLageF = 1
            Case 12
                GetLageF = 1
            Case 13 '0 0 northern hemisphere
                GetLageF = 2
                ' Up to 2000 m the result stays 2. Only above 2000 m does it become 3.
                If (alti > 2000) Then
                    GetLageF = 3
                ElseIf (alti > 1000) Then
                    GetLageF = 2
                End If
        End Select
    End Function
#End Region
#Region "Subroutine"
    Public Function MNRegion(ByVal datadirX As String, ByVal lat As Single, ByVal lon As Single) As Short
        Dim FileNo
        Dim c5(9) As Short
        If lat < 70 And lat > -70 Then
            Dim i2, i3, i4, ix
            ' Rows are one-degree latitude bands counted down from 70 N. For example, lat 47.3
            ' gives -Fix(-22.7) + 1 = 23, and the result is clamped to rows 1..140.
            i2 = -Fix((lat - 70)) + 1
            If i2 < 1 Then i2 = 1
            If i2 > 140 Then i2 = 140
            i3 = Fix((lon + 180) / 10) + 1
            ' Each latitude row holds 36 records of ten degrees of longitude each. For example,
            ' lon 8.5 gives i3 = 19 and i4 = 22 * 36 + 19 = 811, counted from 1.
            i4 = (i2 - 1) * 36 + i3
            ' This is the one-degree cell inside the ten-degree record. For example, Fix(188.5)
            ' Mod 10 = 8, which selects c5(8).
            ix = Fix(lon + 180) Mod 10
            FileNo = FreeFile()
            Try
                ' A record length of 20 bytes matches the ten Shorts in c5, so one FileGet fills
                ' the whole array.
                FileOpen(FileNo, datadirX & "KliZo.rdm", OpenMode.Random, OpenAccess.Read, , 20)
                FileGet(FileNo, c5, i4)
                FileClose(FileNo)
            Catch ex As Exception
                ' The file is closed before the rethrow so the handle is released. Only the
                ' message is carried on.
                Dim s As String = ex.Message
                FileClose(FileNo)
                Throw New Exception(s)
            End Try
            MNReg = c5(ix)
        Else
            ' Sites outside 70 S..70 N never read the file and always get region 102.
            MNReg = 102
        End If
        MNRegion = MNReg
    End Function
    '*****************************************************************************************************
    '*    Bestimmung des Zonenmittels von Temperatur bzw. Geopotential
    '*
    '*      Funktion Nummer    : 3.095
    '*      Version            : 2 (16.11.99)
    '*      Datei              : ZM_T.VB und ZM_Z.VB
    '*
    '*****************************************************************************************************
    Friend Sub ZonalMean_TT()
        'Berechnung der Zonenmittel der TT Schicht
        'die Zonenmittel sind enthalten in den Textdateien "zonalmean_low_tt.txt" 
        'und "zonalmean_high_tt.txt". Zuerst wird die entsprechende Zone ausgewaeht

        'Zonenmittel sind in Dateien gespeichert. Diese Dateien werden nun geoeffnet.
        'Aus dieser Datei wird nur gerade der Wert der Zone welche interpoliert werden will
        'herausgelesen. Die Dezimalstelle muss abgerundet werden um zu sehen, welche Zeile
        'gelesen werden muss. Die erste Zeile hat die Nummer 0
        Dim FileNo As Short = FreeFile()
        Dim r As Single
        Dim k, j, ni As Short

        'Zuerst wird die Spalte in der ti() Matrix die das Zonenmittel darstellt auf 0 gesetzt. 
        'Die entsprechenden Werte aus der Datei werden dann dazuaddiert
        tti(12) = 0 'Mittelwert 12 Monate
        ' There are 36 five-degree zones starting at 90 S. For example, latitude 47.3 gives
        ' Floor(137.3 / 5) = 27. Latitude 90 would give 36, which is out of range.
        ni = Math.Floor((latitude + 90) / 5) 'Auswahl der Zone
        If ni = 36 Then ni = 35 'Je nach Hoehe muss die richtige Datei geoeffnet werden 
        Try
            If (altitude < 50) Then
                FileOpen(FileNo, datadir & "zonalmean_low_tt.txt", OpenMode.Input)
                For k = 0 To 11
                    ' All 36 values of a month are read, not only zone ni, so the next month
                    ' starts at the right place in the file.
                    For j = 0 To 35
                        Input(FileNo, r)
                        If j = ni Then tti(k) = r
                    Next j
                    tti(12) = tti(12) + tti(k) 'Mittelwert wird berechnet
                Next k
                FileClose(FileNo)
            Else
                FileOpen(FileNo, datadir & "zonalmean_high_tt.txt", OpenMode.Input)
                ni = Math.Floor((latitude + 90) / 5)
                If ni = 36 Then ni = 35
                For k = 0 To 11
                    For j = 0 To 35
                        Input(FileNo, r)
                        If j = ni Then tti(k) = r
                    Next j
                    'Die Zonenmittel sind fuer 200 m Abschitte in der Horizontalen berechnet worden, deshalb muss 
                    'die Temperatur angepasst werden, wenn die Hoehe groesser  ist
                    '(-0.4 K pro 100 m)
                    If (altitude > 200) Then tti(k) = CSng(tti(k) - ((altitude - 200) * 0.004))
                    tti(12) = tti(12) + tti(k) 'Mittelwert wird berechnet
                Next k
                FileClose(FileNo)
            End If
            ' The annual mean is taken over the twelve values after the altitude correction.
            tti(12) = tti(12) / 12 'Mittelwert
            NotPossFlag = 0 'Zonenmittel ist verfuegbar; Interpolation ist moeglich
        Catch ex As Exception
            Dim s As String = ex.Message
            FileClose(FileNo)
            For k = 0 To 11
                ' The months are marked -999 before the rethrow. NotPossFlag is left unchanged
                ' here.
                tti(k) = -999
            Next k
            'kein Zonenmittel vorhanden
            Throw New Exception(s)
        End Try
    End Sub
    '*****************************************************************************************************
    '*    Bestimmung des Zonenmittels von Temperatur bzw. Geopotential
    '*
    '*      Funktion Nummer    : 3.095
    '*      Version            : 2 (16.11.99)
    '*      Datei              : ZM_T.VB and ZM_Z.VB
    '*
    '*****************************************************************************************************
    Friend Sub ZonalMean_GH()
        'Berechnung der Zonenmittel des Geopotentials
        'die Zonenmittel sind enthalten in den Textdateien "zonalmean_low_gh.txt" 
        'und "zonalmean_high_gh.txt". Zuerst wird die entsprechende Zone ausgewaehlt

        'Zonenmittel sind in Dateien gespeichert. Diese Dateien werden nun geoeffnet.
        'Aus dieser Datei wird nur gerade der Wert der Zone welche interpoliert werden will
        'herausgelesen. Die Dezimalstelle muss abgerundet werden um zu sehen, welche Zeile
        'gelesen werden muss. Die erste Zeile hat die Nummer 0
        Dim FileNo As Short = FreeFile()
        Dim h As Single
        Dim k, j, ni As Short

        'Zuerst wird die Spalte in der ti() Matrix die das Zonenmittel darstellt auf 0 gesetzt. 
        'Die entsprechenden Werte aus der Datei werden dann dazuaddiert
        ghi(12) = 0 'Mittelwert 12 Monate
        'Sicherheitsabfrage 
        ni = Math.Floor((latitude + 90) / 5) 'Auswahl der Zone
        If ni = 36 Then ni = 35 'Je nach Hoehe muss die richtige Datei geoeffnet werden 
        Try
            If (altitude < 50) Then
                'Niedere Berggipfel
                FileOpen(FileNo, datadir & "zonalmean_low_gh.txt", OpenMode.Input)
                For k = 0 To 11
                    For j = 0 To 35
                        Input(FileNo, h)
                        If j = ni Then ghi(k) = h
                    Next j
                    ' Any month at or below -100 marks the mean as -999. After that the condition
                    ' stays false, so later months cannot restore a sum.
                    If ghi(k) > -100 And ghi(12) > -100 Then
                        ghi(12) = ghi(12) + ghi(k) 'Mittelwert wird berechnet
                    Else
                        ghi(12) = -999
                    End If
                Next k
                FileClose(FileNo)
            Else
                'Hoehere Berge
                FileOpen(FileNo, datadir & "zonalmean_high_gh.txt", OpenMode.Input)
                For k = 0 To 11
                    For j = 0 To 35
                        Input(FileNo, h)
                        If j = ni Then ghi(k) = h
                    Next j
                    If ghi(k) > -100 And ghi(12) > -100 Then
                        ghi(12) = ghi(12) + ghi(k) 'Mittelwert wird berechnet
                    Else
                        ghi(12) = -999
                    End If
                Next k
                FileClose(FileNo)
            End If
            ' If the annual mean is missing, all twelve months are also set to -999 and
            ' interpolation is flagged as impossible with -1.
            If ghi(12) > -100 Then
                ghi(12) = ghi(12) / 12 'Mittelwert
                NotPossFlag = 0 'Zonenmittel ist verfuegbar; Interpolation ist moeglich
            Else
                'kein Zonenmittel vorhanden 
                For k = 0 To 11
                    ghi(k) = -999
                Next k
                NotPossFlag = -1
            End If
        Catch ex As Exception
            Dim s As String = ex.Message
            FileClose(FileNo)
            For k = 0 To 11
                ghi(k) = -999
            Next k
            'kein Zonenmittel vorhanden
            Throw New Exception(s)
        End Try
    End Sub
#End Region
End Module
