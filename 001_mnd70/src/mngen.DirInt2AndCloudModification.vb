Imports System.Math

Partial Module mngen

    Public Function DirInt2(ByVal G3a As Single, ByVal G3b As Single, ByVal G3c As Single, ByVal Z3a As Single, ByVal Z3b As Single, ByVal Z3c As Single, ByVal TD As Single, ByVal INull As Single) As Single

        '
        ' + + + Purpose + + +
        ' With input from three consecutive global radiation measurements (before, at and after
        ' the actual time) this function detects the direct part of global radiation.
        ' The result is weighted with the cloud modification indexes CMx.
        ' Calls CM
        '
        ' Interface:    G3a G3b G3c     global radiation-intensites                         [J/(s*m^2)]
        '               Z3a Z3b Z3c     solar zenith angles at time of G3a G3b G3c           [rad]
        '               TD              2 m dewpointtemperature at time of G3b
        '               INull           extraterrestrial radiation
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        Dim tdw As Single
        Dim sdc As Single
        Dim wKt As Single
        Dim wTD As Single
        Dim wZ As Single
        Dim Z3m As Single  'airmass at time of G3b
        Dim sdbagb As Single
        Dim wKt1 As Single
        Dim wTD1 As Single
        Dim wZ1 As Single
        Dim DirInt2b As Single
        Dim sdbaga As Single
        Dim DirInt2_1 As Single
        Dim zeol1 As Single
        Dim zeol2 As Single
        Dim zeol3 As Single
        Dim zeol4 As Single
        Dim DirInt2_2 As Single
        Dim prmm As Single
        Dim DirInt2_3 As Single
        Dim soma2 As Single
        Dim sdd As Single
        Dim sddG As Single
        Dim tdDiff As Single
        Dim zm2 As Single
        Dim rgm As Single

        Dim i As Short 'index
        Dim j As Short 'index
        Dim kn As Short 'index
        Dim ltd As Short 'index

        Dim G3(2) As Single
        'global radiation-intensities [J/(s*m2)]
        Dim Z3(2) As Single
        'solar zenith angle at time of a global radiation measurement [rad]

        G3(0) = G3a
        G3(1) = G3b
        G3(2) = G3c
        '
        Z3(0) = Z3a
        Z3(1) = Z3b
        Z3(2) = Z3c

        ' The tables are refilled on each call. Each holds interval lower bounds that the
        ' index loops count past.
        Static sdb_Table(5) As Single ' start sdb values of given indices
        sdb_Table(0) = 0.24
        sdb_Table(1) = 0.4
        sdb_Table(2) = 0.56
        sdb_Table(3) = 0.7
        sdb_Table(4) = 0.8
        sdb_Table(5) = 1.0
        Static Z3_Table(5) As Object ' start values of solar zenith angle(deg)
        Z3_Table(0) = 25.0
        Z3_Table(1) = 40.0
        Z3_Table(2) = 55.0
        Z3_Table(3) = 70.0
        Z3_Table(4) = 80.0
        Z3_Table(5) = 90.0
        Static dd_Table(5) As Object
        dd_Table(0) = 0.015
        dd_Table(1) = 0.035
        dd_Table(2) = 0.07
        dd_Table(3) = 0.15
        dd_Table(4) = 0.3
        dd_Table(5) = 1.0
        Static TD_Table(3) As Object ' start TD values to weigth the CM(i,j,k,l)
        TD_Table(0) = 1.0
        TD_Table(1) = 2.0
        TD_Table(2) = 3.0
        TD_Table(3) = 1.0E+33
        'Z3(deg), the mean values of the intervals above which weights the CM(i,j,k,l)
        Static Z3ks_Table(5) As Object
        Z3ks_Table(0) = 19.0
        Z3ks_Table(1) = 32.5
        Z3ks_Table(2) = 47.5
        Z3ks_Table(3) = 62.5
        Z3ks_Table(4) = 75.0
        Z3ks_Table(5) = 82.5
        Static TDks_Table(3) As Object 'the mean values of the intervals above which weights the CM(i,j,k,l)
        TDks_Table(0) = 0.75
        TDks_Table(1) = 1.5
        TDks_Table(2) = 2.5
        TDks_Table(3) = 3.5

        Dim arrCosZ3(2) As Single
        Dim arrsd(2) As Single
        Dim arrM(2) As Single
        Dim arrsdb(2) As Single
        Dim arrZ3a(2) As Single

        '
        ' <==== begin ====>
        '
        'Conditions defining the output values of DirInt2
        If G3(1) < 1.0 Or Z3(1) > Math.PI / 2 Then
            'direct global irradiance cannot be calculated
            DirInt2 = 0.0
        Else
            ' Pressure ratio from the site altitude, used to scale the air mass below.
            ' Altitude 1000 gives Exp(-0.1184) = 0.888.
            prmm = Exp(-0.1184 * (Altitude / 1000.0F))
            j = 0
            kn = 2
            ' -999 marks a missing reading. j and kn shrink the loop to the readings present,
            ' and arrsdb is set to -999 so the variability step treats them as absent.
            If G3(0) < -990.0 Or Z3(0) < -990.0 Then
                j = 1
                arrsdb(0) = -999.0
            End If
            If G3(2) < -990.0 Or Z3(2) < -990.0 Then
                kn = 1
                arrsdb(2) = -999.0
            End If

            For i = j To kn
                arrCosZ3(i) = Cos(Z3(i))
                ' A reading with the sun below the horizon is treated as missing.
                If arrCosZ3(i) < 0.0 Then
                    arrsdb(i) = -999.0
                Else
                    arrZ3a(i) = Z3(i) * RDTODG
                    ' The cosine is floored so that low sun angles cannot make this ratio grow
                    ' without bound.
                    arrsd(i) = G3(i) / (INull * Max(0.0521791, arrCosZ3(i)))
                    'air mass, at most 15.25
                    arrM(i) = Min(15.25, 1.0 / (arrCosZ3(i) + 0.15 * Pow(93.885 - arrZ3a(i), -1.253)))
                    ' The clearness index is divided by a term that depends on air mass and
                    ' pressure. Example: M = 1 and prmm = 1 give a divisor of 1.031 * Exp(-1.4
                    ' / 10.3) + 0.1 = 1.0.
                    arrsdb(i) = arrsd(i) / (1.031 * Exp(-1.4 / (0.9 + 9.4 / (arrM(i) * prmm))) + 0.1)
                    ' The cap keeps arrsdb within the range the weights below expect; wKt
                    ' reaches exactly 1 at 0.82.
                    If arrsdb(i) > 0.82 Then
                        arrsdb(i) = 0.82
                    End If
                End If
            Next

            ' Only the centre reading sets air mass and clearness. It passed the opening test,
            ' so its values were computed.
            Z3m = arrM(1)
            rgm = arrsd(1)
            If rgm <= 0.6 Then
                sdc = 0.512 + rgm * (-1.56 + rgm * (2.286 - rgm * 2.22))
                sdbagb = 0.37 + 0.962 * rgm
                sdbaga = -0.28 + rgm * (0.932 - rgm * 2.048)
            Else
                sdc = -5.743 + rgm * (21.77 + rgm * (-27.49 + rgm * 11.56))
                sdbagb = 41.4 + rgm * (-118.5 + rgm * (66.05 + rgm * 31.9))
                sdbaga = -47.01 + rgm * (184.2 + rgm * (-222.0 + rgm * 73.81))
            End If
            sddG = 0.0121 + Z3m * (-0.000653 + Z3m * 0.000014)
            sdd = 0.866 + Z3m * (-0.122 + Z3m * sddG)

            ' Keeps the exponent in the next step bounded; a larger product gives 0.
            If sdbaga * Z3m > 500 Then
                DirInt2 = 0.0
            Else
                DirInt2b = sdd - (sdc + sdbagb * Exp(sdbaga * Z3m))
                If DirInt2b < 0.0 Then
                    DirInt2 = 0.0
                Else
                    'index of the variability of the modified clearness index
                    If (arrsdb(0) < -990.0 Or arrZ3a(0) >= 85.0) And (arrsdb(2) < -990.0 Or arrZ3a(2) >= 85.0) Then
                        kn = 6
                    Else
                        ' arrZ3a of a skipped reading stays 0, so the -999 test, not the angle
                        ' test, catches missing neighbours. A neighbour at 85 deg or more is
                        ' left out of the variability.
                        If arrsdb(0) < -990.0 Or arrZ3a(0) >= 85.0 Then
                            soma2 = Abs(arrsdb(2) - arrsdb(1))
                        ElseIf arrsdb(2) < -990.0 Or arrZ3a(2) >= 85.0 Then
                            soma2 = Abs(arrsdb(1) - arrsdb(0))
                        Else
                            soma2 = (Abs(arrsdb(1) - arrsdb(0)) + Abs(arrsdb(2) - arrsdb(1))) / 2.0
                        End If
                        kn = 0
                        ' kn counts the dd_Table thresholds reached, 0 to 5. Example: soma2 =
                        ' 0.05 passes 0.015 and 0.035, giving kn = 2.
                        Do While kn < 5 And soma2 >= dd_Table(kn)
                            kn = kn + 1
                        Loop
                    End If

                    'index of the modified clearness index
                    i = 0
                    ' i counts the sdb_Table lower bounds reached, 0 to 5.
                    Do While i < 5 And arrsdb(1) >= sdb_Table(i)
                        i = i + 1
                    Loop

                    'index of the solar zenith angle
                    j = 0
                    Do While j < 6 And arrZ3a(1) >= Z3_Table(j)
                        j = j + 1
                    Loop

                    'index of the dewpoint temperature
                    If TD < -990.0 Then
                        ltd = 4
                    Else
                        ' ltd starts at 0 and ends in 0 to 3; 4 marks a missing TD. Example:
                        ' TD = 10 gives tdw = 1.87 and ltd = 1.
                        tdw = Exp(-0.075 + 0.07 * TD)
                        ltd = 0
                        Do While ltd < 3 And tdw >= TD_Table(ltd)
                            ltd = ltd + 1
                        Loop
                    End If

                    ' For arrsdb at or above 0.7 the result is blended between CM rows 4 and
                    ' 5; below that a single table value is used.
                    If i >= 4 Then
                        'interpolation between the neighbouring cloud modification indexes
                        If arrsdb(1) >= 0.75 Then
                            ' wKt rises linearly from 0 at 0.75 to 1 at the 0.82 cap; 0.785
                            ' gives 0.5.
                            wKt = Min(1.0, (arrsdb(1) - 0.75) / 0.07)
                        Else
                            wKt = 0.0
                        End If
                        wKt1 = 1.0 - wKt

                        ' Interpolates between interval midpoints in Z3ks_Table, stepping j
                        ' down when the angle lies below the midpoint of its interval.
                        ' Example: 50 deg gives j = 3, then j = 2 and wZ = (62.5 - 50) / 15 =
                        ' 0.833.
                        zm2 = arrZ3a(1) - Z3ks_Table(j)
                        If zm2 >= 0.0 Then
                            If j = 5 Then
                                wZ = 1.0
                            Else
                                wZ = (Z3ks_Table(j + 1) - arrZ3a(1)) / (Z3ks_Table(j + 1) - Z3ks_Table(j))
                            End If
                        ElseIf j = 0 Then
                            wZ = 1.0
                        Else
                            j = j - 1
                            wZ = (Z3ks_Table(j + 1) - arrZ3a(1)) / (Z3ks_Table(j + 1) - Z3ks_Table(j))
                        End If
                        wZ1 = 1.0 - wZ

                        If ltd = 4 Then
                            wTD = 1.0
                        Else
                            tdDiff = tdw - TDks_Table(ltd)
                            If tdDiff >= 0.0F Then
                                If ltd = 3 Then
                                    wTD = 1.0
                                Else
                                    wTD = (TDks_Table(ltd + 1) - tdw) / (TDks_Table(ltd + 1) - TDks_Table(ltd))
                                End If
                            ElseIf ltd = 0 Then
                                wTD = 1.0
                            Else
                                ltd = ltd - 1
                                wTD = (TDks_Table(ltd + 1) - tdw) / (TDks_Table(ltd + 1) - TDks_Table(ltd))
                            End If
                        End If
                        wTD1 = 1.0 - wTD

                        ' The neighbour indices are clamped at the table edges. At an edge wZ
                        ' or wTD is 1, so the clamped duplicate gets weight 0.
                        zeol1 = wKt * CM(5, CShort(Min(5, j + 1)), kn, ltd) + wKt1 * CM(4, CShort(Min(5, j + 1)), kn, ltd)
                        zeol2 = wKt * CM(5, j, kn, ltd) + wKt1 * CM(4, j, kn, ltd)
                        zeol3 = wKt * CM(5, CShort(Min(5, j + 1)), kn, CShort(Min(4, ltd + 1))) + wKt1 * CM(4, CShort(Min(5, j + 1)), kn, CShort(Min(4, ltd + 1)))
                        zeol4 = wKt * CM(5, j, kn, CShort(Min(4, ltd + 1))) + wKt1 * CM(4, j, kn, CShort(Min(4, ltd + 1)))
                        DirInt2_1 = wZ * zeol2 + wZ1 * zeol1
                        DirInt2_2 = wZ * zeol4 + wZ1 * zeol3
                        ' This is bilinear in zenith angle and dew point. Each term is already
                        ' blended between clearness rows 4 and 5 by wKt.
                        DirInt2_3 = wTD * DirInt2_1 + wTD1 * DirInt2_2
                    Else
                        DirInt2_3 = CM(i, j, kn, ltd)
                    End If

                    DirInt2 = INull * DirInt2b * DirInt2_3
                End If
            End If
        End If

        '
        ' <==== end ====>
        '
    End Function



    Public Function Dir_aus(ByVal G3a As Single, ByVal G3b As Single, ByVal G3c As Single, ByVal Z3a As Single, ByVal Z3b As Single, ByVal Z3c As Single, ByVal TD As Single, ByVal INull As Single) As Single

        Dim h As Single = hi + TimeOffSet - IZRS - 12.0F   'variable time related to solar zenith angle
        Dim f As Single

        ' <==== begin ====>

        ' Conditions defining the output values of Dir_aus
        If G3b < 1.0 Or Z3b > Math.PI / 2 Then
            'direct global irradiance cannot be calculated
            Dir_aus = 0.0
        Else
            Dim x As Single
            'TSi = G3i / (INull * Cos(Z3i))
            Dim TSa As Single = G3a / (INull * Cos(Z3a))
            Dim TSb As Single = G3b / (INull * Cos(Z3b))
            Dim TSc As Single = G3c / (INull * Cos(Z3c))
            ' The neighbour readings enter only through the mean of the clearness values of
            ' those present; with neither present the centre value is used.
            Dim okA As Boolean = G3a > -990.0F AndAlso Z3a > -990.0F AndAlso Cos(Z3a) > 0.0
            Dim okC As Boolean = G3c > -990.0F AndAlso Z3c > -990.0F AndAlso Cos(Z3c) > 0.0
            Dim rgha As Single
            If okA And okC Then
                rgha = (TSc + TSa) / 2.0F
            ElseIf okA Then
                rgha = TSa
            ElseIf okC Then
                rgha = TSc
            Else
                rgha = TSb
            End If

            x = -5.3796 + 6.6316 * TSb + 0.006 * h - 0.0077 * Sin(hs) + 1.75 * ktdy(dofy) + 1.3066 * rgha
            ' f is a logistic weight between 0 and 1. The result is the share 1 - f of Gh,
            ' divided by Cos(Z3b).
            f = 1.0 / (1.0 + Exp(x))

            Dir_aus = (Gh(dofy, hi) - Gh(dofy, hi) * f) / Cos(Z3b)
        End If

        '
        ' <==== end ====>
        '
    End Function


    Public Function CM(ByVal i As Short, ByVal j As Short, ByVal k As Short, ByVal l As Short) As Single

        '
        ' * * * Purpose * * *
        ' Returns the cloud modification index for the indices i, j, k, l from the matrix CMx.
        ' Calls no external subroutines

        Dim temp As Short
        Try
            ' CMx holds 252 records. The flat record number is i * 42 + j * 7 + k, and l picks
            ' one of the five values in that record. Example: CM(4, 2, 3, 1) reads CMx(1,
            ' 185).
            temp = i * 42 + j * 7 + k
            CM = CMx(l, temp)

        Catch ex As Exception
            Dim ex_aus As String
            ex_aus = ex.Message
            ' Any failed lookup ends up here. An index past 251 falls back to the last record,
            ' and any other failure returns 0, the default value of the function.
            If temp > 251 Then
                CM = CMx(l, 251)
            End If
        End Try

        '
        ' <==== end ====>
        '
    End Function


    Public Sub CM_read()

        '
        ' * * * Purpose * * *
        ' Read Cloud Modification (CM) Index Parameters
        ' and put them into the data matrix CMx.
        ' The data file contains 252 records of 5 cloud modification indexes each.
        ' Calls no external subroutine

        ' Variables:
        ' ----------
        Dim j As Short, k As Short
        ' One record is five Singles, one for each value of the index l.
        Dim y(4) As Single        'y(j)
        Dim t As Short            'LUN ("Logical Unit Number"- filenummer)
        '
        ' <==== begin ====>
        '
        t = FreeFile()
        Try
            FileOpen(t, CMTabName, OpenMode.Random, OpenAccess.Read)
            ' 4 * 63 = 252 records, read 1-based from the random-access file and stored
            ' 0-based in CMx.
            For k = 1 To 4 * 63
                FileGet(t, y, k)
                For j = 0 To 4
                    CMx(j, k - 1) = y(j)
                Next
            Next
            FileClose(t)
        Catch
            ' On any open or read failure the file is closed, and CMx keeps whatever it held
            ' for records not yet read.
            FileClose(t)
        End Try

        '
        ' <==== end ====>
        '
    End Sub

End Module
