' Loads one weather station's monthly climate values from an Access database into shared module
' arrays, writing them to the column chosen by the caller. The second argument picks one quantity,
' or all eight main ones at once; the station key comes from the module-level SIndex. Each
' quantity is read with a one-parameter query into rows 0–11 (January–December), and row 12 gets
' an annual value. For temperature, wind speed, dew point and radiation that value is a mean; for
' precipitation, sunshine, rainy days and diffuse data it is a sum. Wind direction gets a
' speed-weighted vector mean. A station without rows gets -999 in all 13 slots, and SIF is reset
' to -1 once loading finishes.
Imports System.Data.OleDb
Imports System.Math

Partial Module InterPolation

    ''' <summary>
    ''' iii is the column written in every target array, and st selects what to load. Case 0 loads
    ''' radiation, temperature, wind speed, wind direction, precipitation, sunshine, dew point and
    ''' rainy days in that order. Cases 1 and 3–10 each load a single quantity. Any other st value
    ''' opens nothing and goes straight to the Finally block and the SIF reset.
    ''' </summary>
    Friend Sub ReadSta(ByVal iii As Short, ByVal st As Short)

        Dim cx As Short, i, j As Single
        Static ghX(12) As Single
        Dim ghA(12), ty(12), ttA(12), ffA(12) As Single
        Dim rdA(11) As Single
        Dim sachtext As String, Sql As String
        Dim accDB_Data As String, Cxn As String
        Dim myConnection As OleDbConnection
        Dim myCmd As OleDbCommand
        Dim myReader As OleDbDataReader
        Dim temper_period As String

        ' The database file is expected directly under userdir, so userdir must already end with a
        ' path separator.
        accDB_Data = userdir + "dat2010pw.mdb"
        ' Jet 4.0 OLE DB provider for an .mdb file; the connection is created here but only opened
        ' inside the chosen case.
        Cxn = "Provider=Microsoft.Jet.OleDb.4.0;Data Source=" + accDB_Data + ";Jet OLEDB:Database Password=YOUR_DB_PASSWORD;"
        myConnection = New OleDbConnection(Cxn)
        temper_period = ""
        ' Picks the table-name suffix for temperature, wind speed, precipitation and dew point;
        ' any value other than 0 or 1 leaves the suffix empty, so the unsuffixed table names are
        ' queried.
        Select Case Period_Adaption
            Case 0
                temper_period = "_6190"
            Case 1
                temper_period = "_0009"
        End Select
        ' The Try has no Catch, so database errors still reach the caller; the Finally only
        ' guarantees the connection is closed.
        Try
        Select Case st
            Case 0
                myConnection.Open()
                ' STyp = 8 switches radiation, temperature, wind speed, wind direction and dew
                ' point to their _tmy3 tables; precipitation, sunshine and rainy days have no such
                ' variant.
                If STyp = 8 Then
                    Sql = "SELECT * FROM radiation_tmy3 WHERE [wmonr] = ?"
                ElseIf Period_AdaptionR = 0 Then
                    Sql = "SELECT * FROM radiation WHERE [wmonr] = ? AND [y2] < 1997 "
                Else
                    Sql = "SELECT * FROM radiation WHERE [wmonr] = ? AND [y2] > 1996 "
                End If

                myCmd = New OleDbCommand(Sql, myConnection)
                ' OLE DB binds ? markers by position, so the parameter name is not matched; SIndex
                ' supplies the station key for the single marker.
                myCmd.Parameters.AddWithValue("@wmonr", SIndex)
                myReader = myCmd.ExecuteReader()
                ' A station with no matching row is marked missing in all 13 slots instead of
                ' keeping values from an earlier station.
                If myReader.HasRows Then
                    Do While myReader.Read()
                        ' Row 12 is reset inside the read loop, so if a query returns several
                        ' rows, each row overwrites all months and the annual value, and the last
                        ' row read wins.
                        gHi2(12, iii) = 0
                        For cx = 0 To 11
                            ' Assigning the Short to a String gives "1" to "12", so the columns
                            ' read are gh1 to gh12.
                            sachtext = cx + 1
                            gHi2(cx, iii) = myReader("gh" & sachtext)
                            ' Visual Basic names are case-insensitive, so gHi2 and GHi2 (and
                            ' likewise tDi2/TDi2, dhi2/DHi2) are the same array.
                            GHi2(12, iii) += GHi2(cx, iii)
                        Next cx
                        ' Dividing the 12-month sum gives the annual mean, e.g. monthly values
                        ' summing to 1200 give 100 in row 12.
                        GHi2(12, iii) /= 12 ' Mittelwerte
                    Loop
                Else
                    For cx = 0 To 12
                        ' -999 is the missing-value marker; later checks test it exactly or as
                        ' anything at or below -900.
                        gHi2(cx, iii) = -999.0!
                    Next cx
                End If
                ' Temperature, like wind speed, precipitation and dew point below, gets its period
                ' suffix only when not using the _tmy3 tables.
                If STyp = 8 Then Sql = "SELECT * FROM temperature_tmy3 WHERE [wmonr] = ?" Else Sql = "SELECT * FROM temperature" & temper_period & " WHERE [wmonr] = ?"

                myCmd = New OleDbCommand(Sql, myConnection)
                myCmd.Parameters.AddWithValue("@wmonr", SIndex)
                myReader = myCmd.ExecuteReader()
                If myReader.HasRows Then
                    Do While myReader.Read()
                        TTi2(12, iii) = 0
                        For cx = 0 To 11
                            sachtext = cx + 1
                            TTi2(cx, iii) = myReader("tt" & sachtext)
                            TTi2(12, iii) += TTi2(cx, iii)
                        Next cx
                        TTi2(12, iii) /= 12 ' Mittelwerte
                    Loop
                Else
                    For cx = 0 To 12
                        TTi2(cx, iii) = -999.0!
                    Next cx
                End If
                If STyp = 8 Then Sql = "SELECT * FROM windspeed_tmy3 WHERE [wmonr] = ?" Else Sql = "SELECT * FROM windspeed" & temper_period & " WHERE [wmonr] = ?"

                myCmd = New OleDbCommand(Sql, myConnection)
                myCmd.Parameters.AddWithValue("@wmonr", SIndex)
                myReader = myCmd.ExecuteReader()
                If myReader.HasRows Then
                    Do While myReader.Read()
                        FFi2(12, iii) = 0
                        For cx = 0 To 11
                            sachtext = cx + 1
                            FFi2(cx, iii) = myReader("ff" & sachtext)
                            FFi2(12, iii) += FFi2(cx, iii)
                        Next cx
                        FFi2(12, iii) /= 12 ' Mittelwerte
                    Loop
                Else
                    For cx = 0 To 12
                        FFi2(cx, iii) = -999.0!
                    Next cx
                End If
                ' The standard wind-direction table takes no period suffix, unlike wind speed.
                If STyp = 8 Then Sql = "SELECT * FROM winddirection_tmy3 WHERE [wmonr] = ?" Else Sql = "SELECT * FROM winddirection WHERE [wmonr] = ?"

                myCmd = New OleDbCommand(Sql, myConnection)
                myCmd.Parameters.AddWithValue("@wmonr", SIndex)
                myReader = myCmd.ExecuteReader()
                If myReader.HasRows Then
                    Do While myReader.Read()
                        ' j and i accumulate the north and east components of the speed-weighted
                        ' wind vector, while row 12 first collects a plain sum that only serves as
                        ' a validity flag.
                        dDi2(12, iii) = 0 : i = 0.0! : j = 0.0!
                        For cx = 0 To 11
                            sachtext = cx + 1
                            dDi2(cx, iii) = myReader("dd" & sachtext)
                            ' Once row 12 has been set to -999 it stops accumulating, so a single
                            ' bad month keeps the annual direction missing for the rest of the
                            ' loop.
                            If dDi2(12, iii) <> -999.0! Then dDi2(12, iii) += dDi2(cx, iii)
                            ' This check reads FFi2 for the same month, which is why case 0 loads
                            ' wind speed before direction; a direction or speed at or below -900
                            ' makes the annual direction missing.
                            If (dDi2(cx, iii) > -900.0! And FFi2(cx, iii) > -900.0! And dDi2(12, iii) <> -999.0!) = True Then
                                ' DGTORD is pi/180 and converts degrees to radians.
                                j += FFi2(cx, iii) * Cos(dDi2(cx, iii) * DGTORD)
                                i += FFi2(cx, iii) * Sin(dDi2(cx, iii) * DGTORD)
                            Else
                                dDi2(12, iii) = -999.0!
                            End If
                        Next cx
                        ' Turns the summed vector into a compass bearing measured clockwise from
                        ' north.
                        If dDi2(12, iii) <> -999.0! Then
                            ' A non-positive annual mean speed leaves no meaningful direction, so
                            ' the value is marked missing.
                            If FFi2(12, iii) <= 0.0 Then
                                dDi2(12, iii) = -999.0!
                            ElseIf i > 0.0 Then
                                ' East half: e.g. every month 45° at speed 1 gives j = i, atan(1)
                                ' = 45°, so 90 − 45 = 45; every month 90° gives j ≈ 0, so 90.
                                dDi2(12, iii) = 90.0 - RDTODG * Math.Atan(j / i)
                            ElseIf i < 0.0 Then
                                ' West half: e.g. every month 225° at speed 1 gives j = i < 0,
                                ' atan(1) = 45°, so 270 − 45 = 225.
                                dDi2(12, iii) = 270.0 - RDTODG * Math.Atan(j / i)
                            ElseIf j > 0.0 Then
                                dDi2(12, iii) = 360.0!
                            ElseIf j < 0.0 Then
                                dDi2(12, iii) = 180.0!
                            End If
                        End If
                    Loop
                Else
                    For cx = 0 To 12
                        dDi2(cx, iii) = -999.0!
                    Next cx
                End If

                ' Precipitation uses the period suffix in every mode, including when STyp is 8.
                Sql = "SELECT * FROM precipitation" & temper_period & " WHERE [wmonr] = ?"

                myCmd = New OleDbCommand(Sql, myConnection)
                myCmd.Parameters.AddWithValue("@wmonr", SIndex)
                myReader = myCmd.ExecuteReader()
                If myReader.HasRows Then
                    Do While myReader.Read()
                        ' Row 12 is not divided afterwards, so for precipitation it holds the
                        ' annual total.
                        rRi2(12, iii) = 0
                        For cx = 0 To 11
                            sachtext = cx + 1
                            rRi2(cx, iii) = myReader("rr" & sachtext)
                            rRi2(12, iii) += rRi2(cx, iii)
                        Next cx
                    Loop
                Else
                    For cx = 0 To 12
                        rRi2(cx, iii) = -999.0!
                    Next cx
                End If

                ' Sunshine is always read from the one unsuffixed table, and row 12 keeps the
                ' 12-month sum.
                Sql = "SELECT * FROM sunshine WHERE [wmonr] = ?"

                myCmd = New OleDbCommand(Sql, myConnection)
                myCmd.Parameters.AddWithValue("@wmonr", SIndex)
                myReader = myCmd.ExecuteReader()
                If myReader.HasRows Then
                    Do While myReader.Read()
                        sdi2(12, iii) = 0
                        For cx = 0 To 11
                            sachtext = cx + 1
                            sdi2(cx, iii) = myReader("sd" & sachtext)
                            sdi2(12, iii) += sdi2(cx, iii)
                        Next cx
                    Loop
                Else
                    For cx = 0 To 12
                        sdi2(cx, iii) = -999.0!
                    Next cx
                End If
                ' Dew point follows the same table selection as temperature, and row 12 becomes
                ' the annual mean.
                If STyp = 8 Then Sql = "SELECT * FROM dewpoint_tmy3 WHERE [wmonr] = ?" Else Sql = "SELECT * FROM dewpoint" & temper_period & " WHERE [wmonr] = ?"

                myCmd = New OleDbCommand(Sql, myConnection)
                myCmd.Parameters.AddWithValue("@wmonr", SIndex)
                myReader = myCmd.ExecuteReader()
                If myReader.HasRows Then
                    Do While myReader.Read()
                        tDi2(12, iii) = 0
                        For cx = 0 To 11
                            sachtext = cx + 1
                            tDi2(cx, iii) = myReader("td" & sachtext)
                            TDi2(12, iii) += tDi2(cx, iii)
                        Next cx
                        TDi2(12, iii) /= 12 ' Mittelwerte
                    Loop
                Else
                    For cx = 0 To 12
                        tDi2(cx, iii) = -999.0!
                    Next cx
                End If

                ' Rainy days always come from one table, and row 12 holds the yearly count as a
                ' sum.
                Sql = "SELECT * FROM rainydays WHERE [wmonr] = ?"

                myCmd = New OleDbCommand(Sql, myConnection)
                myCmd.Parameters.AddWithValue("@wmonr", SIndex)
                myReader = myCmd.ExecuteReader()
                If myReader.HasRows Then
                    Do While myReader.Read()
                        rDi2(12, iii) = 0
                        For cx = 0 To 11
                            sachtext = cx + 1
                            rDi2(cx, iii) = myReader("rd" & sachtext)
                            rDi2(12, iii) += rDi2(cx, iii)
                        Next cx
                    Loop
                Else
                    For cx = 0 To 12
                        rDi2(cx, iii) = -999.0!
                    Next cx
                End If
                ' Closes after the eight queries; the Finally block closes again, which an
                ' OleDbConnection allows without error.
                myConnection.Close()

            ' Radiation alone, with the same STyp and Period_AdaptionR table and row choices as in
            ' case 0.
            Case 1 ' RADIAL  se2
                myConnection.Open()
                If STyp = 8 Then
                    Sql = "SELECT * FROM radiation_tmy3 WHERE [wmonr] = ?"
                ElseIf Period_AdaptionR = 0 Then
                    Sql = "SELECT * FROM radiation WHERE [wmonr] = ? AND [y2] < 1997 "
                Else
                    Sql = "SELECT * FROM radiation WHERE [wmonr] = ? AND [y2] > 1996 "
                End If
                myCmd = New OleDbCommand(Sql, myConnection)
                myCmd.Parameters.AddWithValue("@wmonr", SIndex)
                myReader = myCmd.ExecuteReader()
                If myReader.HasRows Then
                    Do While myReader.Read()
                        gHi2(12, iii) = 0
                        For cx = 0 To 11
                            sachtext = cx + 1
                            gHi2(cx, iii) = myReader("gh" & sachtext)
                            gHi2(12, iii) += gHi2(cx, iii)
                        Next cx
                        GHi2(12, iii) /= 12 ' Mittelwerte
                    Loop
                Else
                    For cx = 0 To 12
                        gHi2(cx, iii) = -999.0!
                    Next cx
                End If
                myConnection.Close()
            ' Case numbers skip 2, so st = 2 loads nothing.
            Case 3 ' TEMPERATUR  TE3
                myConnection.Open()
                If STyp = 8 Then Sql = "SELECT * FROM temperature_tmy3 WHERE [wmonr] = ?" Else Sql = "SELECT * FROM temperature" & temper_period & " WHERE [wmonr] = ?"

                myCmd = New OleDbCommand(Sql, myConnection)
                myCmd.Parameters.AddWithValue("@wmonr", SIndex)
                myReader = myCmd.ExecuteReader()
                If myReader.HasRows Then
                    Do While myReader.Read()
                        TTi2(12, iii) = 0
                        For cx = 0 To 11
                            sachtext = cx + 1
                            TTi2(cx, iii) = myReader("tt" & sachtext)
                            TTi2(12, iii) += TTi2(cx, iii)
                        Next cx
                        TTi2(12, iii) /= 12 ' Mittelwerte
                    Loop
                Else
                    For cx = 0 To 12
                        TTi2(cx, iii) = -999.0!
                    Next cx
                End If
                myConnection.Close()
            Case 4 ' WINDGESCHWINDIGKEIT  wg3
                myConnection.Open()
                If STyp = 8 Then Sql = "SELECT * FROM windspeed_tmy3 WHERE [wmonr] = ?" Else Sql = "SELECT * FROM windspeed" & temper_period & " WHERE [wmonr] = ?"

                myCmd = New OleDbCommand(Sql, myConnection)
                myCmd.Parameters.AddWithValue("@wmonr", SIndex)
                myReader = myCmd.ExecuteReader()
                If myReader.HasRows Then
                    Do While myReader.Read()
                        FFi2(12, iii) = 0
                        For cx = 0 To 11
                            sachtext = cx + 1
                            FFi2(cx, iii) = myReader("ff" & sachtext)
                            FFi2(12, iii) += FFi2(cx, iii)
                        Next cx
                        FFi2(12, iii) /= 12 ' Mittelwerte
                    Loop
                Else
                    For cx = 0 To 12
                        FFi2(cx, iii) = -999.0!
                    Next cx
                End If
                myConnection.Close()
            ' Unlike case 0, this case does not load wind speed first, so the validity test and
            ' vector weights use whatever FFi2 already holds in column iii, for instance from an
            ' earlier call with st = 4.
            Case 5 ' WINDRICHTUNG  wr3
                myConnection.Open()
                If STyp = 8 Then Sql = "SELECT * FROM winddirection_tmy3 WHERE [wmonr] = ?" Else Sql = "SELECT * FROM winddirection WHERE [wmonr] = ?"

                myCmd = New OleDbCommand(Sql, myConnection)
                myCmd.Parameters.AddWithValue("@wmonr", SIndex)
                myReader = myCmd.ExecuteReader()
                If myReader.HasRows Then
                    Do While myReader.Read()
                        ' As in case 0, index 12 is cleared here before the monthly
                        ' directions are added to it.
                        dDi2(12, iii) = 0 : i = 0.0! : j = 0.0!
                        For cx = 0 To 11
                            sachtext = cx + 1
                            dDi2(cx, iii) = myReader("dd" & sachtext)
                            If dDi2(12, iii) <> -999.0! Then dDi2(12, iii) += dDi2(cx, iii)
                            ' Same rule as in case 0: a month with direction or speed at or below
                            ' -900 forces the annual direction to -999.
                            If (dDi2(cx, iii) > -900.0! And FFi2(cx, iii) > -900.0! And dDi2(12, iii) <> -999.0!) = True Then
                                j += FFi2(cx, iii) * Cos(dDi2(cx, iii) * DGTORD)
                                i += FFi2(cx, iii) * Sin(dDi2(cx, iii) * DGTORD)
                            Else
                                dDi2(12, iii) = -999.0!
                            End If
                        Next cx
                        ' Converts the vector sum to a bearing by the same quadrant rules as case
                        ' 0.
                        If dDi2(12, iii) <> -999.0! Then
                            If FFi2(12, iii) <= 0.0 Then
                                dDi2(12, iii) = -999.0!
                            ElseIf i > 0.0 Then
                                dDi2(12, iii) = 90.0 - RDTODG * Math.Atan(j / i)
                            ElseIf i < 0.0 Then
                                dDi2(12, iii) = 270.0 - RDTODG * Math.Atan(j / i)
                            ElseIf j > 0.0 Then
                                dDi2(12, iii) = 360.0!
                            ElseIf j < 0.0 Then
                                dDi2(12, iii) = 180.0!
                            End If
                        End If
                    Loop
                Else
                    For cx = 0 To 12
                        dDi2(cx, iii) = -999.0!
                    Next cx
                End If
                myConnection.Close()
            ' Precipitation alone; row 12 again becomes the annual total, not a mean.
            Case 6 ' NIEDERSCHLAG re3
                myConnection.Open()
                Sql = "SELECT * FROM precipitation" & temper_period & " WHERE [wmonr] = ?"

                myCmd = New OleDbCommand(Sql, myConnection)
                myCmd.Parameters.AddWithValue("@wmonr", SIndex)
                myReader = myCmd.ExecuteReader()
                If myReader.HasRows Then
                    Do While myReader.Read()
                        rRi2(12, iii) = 0
                        For cx = 0 To 11
                            sachtext = cx + 1
                            rRi2(cx, iii) = myReader("rr" & sachtext)
                            rRi2(12, iii) += rRi2(cx, iii)
                        Next cx
                    Loop
                Else
                    For cx = 0 To 12
                        rRi2(cx, iii) = -999.0!
                    Next cx
                End If
                myConnection.Close()
            Case 7 ' SONNENSCHEIN  se3
                myConnection.Open()
                Sql = "SELECT * FROM sunshine WHERE [wmonr] = ?"

                myCmd = New OleDbCommand(Sql, myConnection)
                myCmd.Parameters.AddWithValue("@wmonr", SIndex)
                myReader = myCmd.ExecuteReader()
                If myReader.HasRows Then
                    Do While myReader.Read()
                        sdi2(12, iii) = 0
                        For cx = 0 To 11
                            sachtext = cx + 1
                            sdi2(cx, iii) = myReader("sd" & sachtext)
                            sdi2(12, iii) += sdi2(cx, iii)
                        Next cx
                    Loop
                Else
                    For cx = 0 To 12
                        sdi2(cx, iii) = -999.0!
                    Next cx
                End If
                myConnection.Close()
            Case 8 ' LUFTFEUCHTE  lf3
                myConnection.Open()
                If STyp = 8 Then Sql = "SELECT * FROM dewpoint_tmy3 WHERE [wmonr] = ?" Else Sql = "SELECT * FROM dewpoint" & temper_period & " WHERE [wmonr] = ?"

                myCmd = New OleDbCommand(Sql, myConnection)
                myCmd.Parameters.AddWithValue("@wmonr", SIndex)
                myReader = myCmd.ExecuteReader()
                If myReader.HasRows Then
                    Do While myReader.Read()
                        tDi2(12, iii) = 0
                        For cx = 0 To 11
                            sachtext = cx + 1
                            tDi2(cx, iii) = myReader("td" & sachtext)
                            tDi2(12, iii) += tDi2(cx, iii)
                        Next cx
                        tDi2(12, iii) /= 12 ' Mittelwerte
                    Loop
                Else
                    For cx = 0 To 12
                        tDi2(cx, iii) = -999.0!
                    Next cx
                End If
                myConnection.Close()
            ' Rainy days alone, summed into row 12.
            Case 9 ' Regentage  rt2
                myConnection.Open()
                Sql = "SELECT * FROM rainydays WHERE [wmonr] = ?"

                myCmd = New OleDbCommand(Sql, myConnection)
                myCmd.Parameters.AddWithValue("@wmonr", SIndex)
                myReader = myCmd.ExecuteReader()
                If myReader.HasRows Then
                    Do While myReader.Read()
                        rDi2(12, iii) = 0
                        For cx = 0 To 11
                            sachtext = cx + 1
                            rDi2(cx, iii) = myReader("rd" & sachtext)
                            rDi2(12, iii) += rDi2(cx, iii)
                        Next cx
                    Loop
                Else
                    For cx = 0 To 12
                        rDi2(cx, iii) = -999.0!
                    Next cx
                End If
                myConnection.Close()
            ' Diffuse radiation is read only from the _tmy3 table whatever STyp is, and only
            ' through this case, never through case 0.
            Case 10 ' diffuse data
                myConnection.Open()
                Sql = "SELECT * FROM diffuse_tmy3 WHERE [wmonr] = ?"
                myCmd = New OleDbCommand(Sql, myConnection)
                myCmd.Parameters.AddWithValue("@wmonr", SIndex)
                myReader = myCmd.ExecuteReader()
                If myReader.HasRows Then
                    Do While myReader.Read()
                        dhi2(12, iii) = 0
                        For cx = 0 To 11
                            sachtext = cx + 1
                            dhi2(cx, iii) = myReader("dh" & sachtext)
                            ' The sum is not divided, so row 12 holds the 12-month total.
                            DHi2(12, iii) += dHi2(cx, iii)
                        Next cx
                    Loop
                Else
                    For cx = 0 To 12
                        dhi2(cx, iii) = -999.0!
                    Next cx
                End If
                myConnection.Close()
        End Select
        Finally
            ' Runs even when Open or a query throws, and also for st values that never opened the
            ' connection, since Close on an unopened connection does nothing.
            myConnection.Close()
        End Try
        ' Reached only when loading did not throw, because an exception leaves the method straight
        ' after the Finally block.
        SIF = -1
    End Sub

End Module
