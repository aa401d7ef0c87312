Module Turbidity
'This module replaces the program/module Atmospheric_turbidity

    '********* Functions contained in Atmospheric Turbidity *************************
    '* Public Function TLxx(ByVal month, ByVal Lat, ByVal Lon) As Single   
    '* Public Function O3X(ByVal month, ByVal Lat, ByVal Lon) As Integer
    '* Public Function WvX(ByVal month, ByVal Lat, ByVal Lon) As Integer
    '* Public Function BeX(ByVal tl, ByVal W) As Single
    '* Public Function GET_ALTITUDE(ByVal Lat, ByVal Lon) As Single 'Sea level for locations below sea level

    Public Function TLxx(ByVal month, ByVal Lat, ByVal Lon) As Single
        'Atmosperic turbidity from LinkeTyp data set, TL_reduction factor and factor in monthly data
        Dim z0 As Short
        Dim zl As Short
        Dim elevation As Short
        Dim lat1 As Short
        Dim lon1 As Short
        Dim im As Short
        Dim ellin(0 To 4319) As Short
        Dim faktor As Single
        Dim TLmonth As Single
        Dim tli_avg As Single
        Dim tldirz(0 To 4319) As Short

        im = FreeFile() 'Get the first unused file number

        Try
            FileOpen(im, datadir & "topo_8d.rdm", OpenMode.Random, OpenAccess.Read, , 2160 * 4)
            ' Each record holds one 1/12 degree latitude row of 4320 Shorts (8640 bytes), counted
            ' from the north pole. Longitude counts east from 0°, so negative longitudes wrap. Lat
            ' 52, Lon 8.5 gives row 457, column 103.
            lon1 = Int(Lon * 12) + 1
            lat1 = Int((90 - Lat) * 12) + 1
            If lon1 < 1 Then lon1 = lon1 + 360 * 12
            If lon1 > 360 * 12 Then lon1 = lon1 - 360 * 12
            ' Lat -90 would give row 2161, one past the last.
            If lat1 > 180 * 12 Then lat1 = 180 * 12
            FileGet(im, ellin, lat1) 'End Lat e.g. 52°
            FileClose(im)
        Catch ex As Exception
            Dim se As String = ex.Message
            FileClose(im)
            ' The handle is closed before rethrowing; callers receive a plain Exception carrying
            ' only the message.
            Throw New Exception(se)
        End Try

        elevation = ellin(lon1 - 1)
        ' Cells below sea level count as sea level.
        If elevation < 0 Then elevation = 0
        z0 = CShort(altitude)

        ' Turbidity falls when the site lies above the cell's mean height. A cell at 500 m and a
        ' site at 1500 m give exp(-1000/8435.2) = 0.888.
        faktor = System.Math.Exp((elevation - z0) / 8435.2) 'exponential reduction factor

        zl = FreeFile() 'Get the first unused file number

        Try
            FileOpen(zl, datadir & "tldata3.rdm", OpenMode.Random, OpenAccess.Read, , 2160 * 4)
            ' Unlike topo_8d, this grid starts at 180° W and counts latitude rows from the south
            ' pole. It has 2160 rows per month, so month m (0 to 11) begins at record m*2160 + 1.
            lon1 = Int((Lon + 180) * 12) + 1
            lat1 = Int((90 + Lat) * 12) + 1
            If lon1 < 1 Then lon1 = lon1 + 4320
            If lon1 > 4320 Then lon1 = lon1 - 4320
            If lat1 > 2160 Then lat1 = 2160
            If month = 12 Then
                tli_avg = 0
                ' im no longer names an open file here; its file was closed above, and it now only
                ' counts months.
                For im = 0 To 11        '12 months per year for calculation
                    'Get the monthly data, import each month from the data
                    FileGet(zl, tldirz, lat1 + im * 2160)
                    ' Stored values are hundredths of the Linke factor. A factor of 3.0 gives a
                    ' reduction of 1.133 - 0.0667*3 = 0.933 and a result of 2.80.
                    ' TL_reduction_factor is declared outside this function and keeps the last
                    ' value computed.
                    TLmonth = System.Math.Round(tldirz(lon1 - 1) / 100.0# * faktor, 3)
                    'Multiplication only for the Lovins turbidity to allow for reduced fluctuation
                    '  range for aerosol
                    TL_reduction_factor = CType(1.133 - 0.0667 * TLmonth, Single)
                    tli(im) = CType(TLmonth * TL_reduction_factor, Single)
                    tli_avg = tli_avg + (TLmonth * TL_reduction_factor)
                Next im
                tli_avg = tli_avg / 12
                ' The loop leaves im at 12, so this writes the yearly mean of the reduced monthly
                ' values to tli(12). A month of 12 means the whole year; months 0 to 11 are single
                ' months.
                tli(im) = tli_avg  'assign average value to position 12 of array
            Else        'not yearly calculations
                tli_avg = 0
                FileGet(zl, tldirz, lat1 + month * 2160) 'Get a particular month
                TLmonth = System.Math.Round(tldirz(lon1 - 1) / 100.0# * faktor, 3)
                'Multiplication only for the Lovins turbidity to allow for reduced fluctuation
                '  range for aerosol
                TL_reduction_factor = CType(1.133 - 0.0667 * TLmonth, Single)
                tli_avg = CType(TLmonth * TL_reduction_factor, Single)
            End If
            FileClose(zl)
        Catch ex As Exception
            Dim se As String = ex.Message
            FileClose(zl)
            Throw New Exception(se)
        End Try

        Return tli_avg

    End Function

    Public Function O3X(ByVal month, ByVal Lat, ByVal Lon) As Integer

        'returns average ozone column world average per month 330 matm for Middle Europe, varies between 180 and 500
        Dim im As Short
        Dim lon1 As Short
        Dim lat1 As Short
        Dim i As Short
        Dim o3dirz(0 To 359) As Short, o3avg As Integer

        im = FreeFile() 'Get the first unused file number

        Try
            FileOpen(im, datadir & "o3data.rdm", OpenMode.Random, OpenAccess.Read, , 360 * 2)
            lon1 = Int(Lon + 180) + 1
            lat1 = Int(Lat) + 91
            ' Rows are 1° steps counted from the south pole, 180 rows per month. Int floors, so
            ' Lat -0.5 lands in row 90.
            If lat1 > 180 Then lat1 = 180       'make sure that it stays within array
            If lon1 < 1 Then lon1 = lon1 + 360
            If lon1 > 360 Then lon1 = lon1 - 360    'make sure it stays within index limits
            If month = 12 Then
                o3avg = 0
                For i = 0 To 11
                    'Get the monthly data, import each month from the data
                    FileGet(im, o3dirz, lat1 + i * 180)
                    o3avg = o3avg + System.Math.Round(o3dirz(lon1 - 1), 0)
                    o3dbi(i) = System.Math.Round(o3dirz(lon1 - 1), 0)
                Next
                o3avg = System.Math.Round(o3avg / 12)
                ' The loop leaves i at 12. o3dbi(12) gets the mean before the 170 to 450 limits
                ' below, which apply only to the returned value. Math.Round rounds halves to even,
                ' so a yearly sum of 3966 gives 330.5 and then 330.
                o3dbi(i) = o3avg    'assign average value to position 12 of array
            Else        'not yearly calculations
                o3avg = 0
                FileGet(im, o3dirz, lat1 + month * (180)) 'Get a particular month
                o3avg = System.Math.Round(o3dirz(lon1 - 1), 0)
            End If
            FileClose(im)

            ' Zero or negative readings pass through unchanged; only positive values are held
            ' between 170 and 450.
            If (o3avg < 170) And (o3avg > 0) Then o3avg = 170             'set minimum to 170 atm-cm
            If o3avg > 450 Then o3avg = 450         'set maximum to 450 atm-cm
        Catch ex As Exception
            Dim se As String = ex.Message
            FileClose(im)
            Throw New Exception(se)
        End Try

        O3X = o3avg

    End Function

    Public Function WvX(ByVal month, ByVal Lat, ByVal Lon) As Integer
        'The altitude correction is included here as of cycle 26

        Dim wvdir As Short
        Dim lat1 As Short
        Dim lon1 As Short
        Dim zl2 As Short
        Dim i As Short
        Dim wvdirz(0 To 359) As Short
        Dim altcor As Double
        Dim elev As Short
        Dim z0 As Short
        Dim wvavg As Integer

        'get altitude
        zl2 = FreeFile() 'Get the first unused file number

        Try
            FileOpen(zl2, datadir & "topo_100s5.rdm", OpenMode.Random, OpenAccess.Read, , (360) * 2)
            lon1 = Int(Lon + 180) + 1
            ' Here latitude rows count from the south pole, unlike topo_100 as read in TLxx_lr and
            ' aotxx.
            lat1 = Int(Lat + 90) + 1
            If lon1 < 1 Then lon1 = lon1 + 360
            If lon1 > 360 Then lon1 = lon1 - 360    'make sure it stays within index limits
            FileGet(zl2, wvdirz, lat1)
            elev = wvdirz(lon1 - 1)
            If elev < 0 Then elev = 0
            z0 = CShort(altitude)
            ' A cell at 200 m and a site at 1200 m give exp(-0.25) = 0.779, so water vapour drops
            ' by about a fifth.
            altcor = System.Math.Exp((elev - z0) / 4000)  'altitude, 4000 (max elev roughly 5000m)
            FileClose(zl2)
        Catch ex As Exception
            Dim se As String = ex.Message
            FileClose(zl2)
            Throw New Exception(se)
        End Try

        'main function
        Try
            wvdir = FreeFile() 'Get the first unused file number
            FileOpen(wvdir, datadir & "wvdata.rdm", OpenMode.Random, OpenAccess.Read, , (360) * 2)
            lon1 = Int(Lon + 180) + 1
            lat1 = Int(Lat) + 90 + 1
            If lon1 < 1 Then lon1 = lon1 + 360
            If lon1 > 360 Then lon1 = lon1 - 360    'make sure it stays within index limits
            If month = 12 Then
                wvavg = 0
                For i = 0 To 11        '11th month index
                    FileGet(wvdir, wvdirz, lat1 + i * 180)
                    wvavg = wvavg + System.Math.Round(wvdirz(lon1 - 1) * altcor, 0)  'apply altitude correction
                    wvdbi(i) = CType(System.Math.Round(wvdirz(lon1 - 1) * altcor, 0), Single)
                Next
                wvavg = System.Math.Round(wvavg / 12, 0)
                ' The loop leaves i at 12. The wvdbi entries are not held to the 1 to 1000 limits
                ' below; only the returned value is.
                wvdbi(i) = CType(wvavg, Single)    'assign average value to position 12 of array
            Else        'not yearly calculations
                wvavg = 0
                FileGet(wvdir, wvdirz, lat1 + month * 180) 'Get a particular month
                wvavg = System.Math.Round(wvdirz(lon1 - 1) * altcor, 0)
            End If

            FileGet(wvdir, wvdirz, 100 * 1 + 0)
            FileGet(wvdir, wvdirz, 100 * 2 + 0)
            FileGet(wvdir, wvdirz, 100 * 5 + 0)
            FileClose(wvdir)
            If wvavg < 1 Then wvavg = 1                 'set minimum
            If wvavg > 1000 Then wvavg = 1000           'set maximum
        Catch ex As Exception
            Dim se As String = ex.Message
            FileClose(wvdir)
            Throw New Exception(se)
        End Try

        WvX = wvavg
    End Function

    ''' <summary>
    ''' Returns the turbidity coefficient beta from Linke turbidity tl and water vapour W, using the
    ''' shared altitude. The result is always between 0.005 and 1. When W or tl is not above zero,
    ''' the -999 flag is raised to 0.005 by the lower limit.
    ''' </summary>
    Public Function BeX(ByVal tl, ByVal W) As Single
        'From Gueymard's 1993 paper: see Subroutine LinClear2 (and Gueymard2 and aerosol)
        'The original Linke is the effective optical transmittance in SW from 0.3 - 4.0 microns,
        'independent from the atmospheric water vapor. Variables needed to calculate it:
        '        tl = turbidity factor in the atmosphere owing to aerosols and water vapor (dimensionless)
        '        W = precipitable water vapor (cm of liquid water). (average value for a given location)
        'Gueymard's eqs. 16-19 give the Hausers constant as a function of altitude.
        '       Be(770) = Beta at 770nm;     cp = corresponding exponent.

        'Power2 equations of Gueymard
        Dim Bx As Object
        Dim ax As Object
        Dim b As Object
        Dim a As Object
        Dim RT As Object
        Dim bp As Object
        Dim hzap As Object
        If W > 0 And tl > 0 Then
            ' At sea level hzap is 1, so a = 15.814, b = 2.1435, RT = 0.0312 and bp = 0.1529. With
            ' W = 2 and tl = 3 this gives (3 - 2.383) / 16.16 = 0.038.
            hzap = System.Math.Exp(-altitude / 8435.2)    'exponential factor dependent on altitude
            a = 15.814 * (hzap ^ -0.7174)
            b = 2.1435 * (hzap ^ -0.4077)
            RT = 0.030617 + 0.0006 * hzap
            bp = 0.3523 - (0.1994 * hzap)
            ax = b * (W ^ bp)
            Bx = a * (W ^ RT)
            BeX = CType((tl - (1.8494 + (0.2425 * W) - (0.0203 * W ^ 2))) / (15.427 + (0.3153 * W) - (0.0254 * W ^ 2)), Single)
            BeX = (tl - ax) / Bx
        Else
            BeX = CType(-999, Single)
        End If
        If BeX < 0.005 Then BeX = 0.005
        If BeX > 1 Then BeX = 1
    End Function

    ''' <summary>
    ''' Lower resolution variant that reads from datadirX instead of datadir. Read failures are not
    ''' passed on: a failed height read assumes 200 m, and a failed turbidity read returns 3.
    ''' </summary>
    Public Function TLxx_lr(ByVal datadirX, ByVal month, ByVal Lat, ByVal Lon) As Single
        'Atmosperic turbidity from LinkeTyp data set lower resolution: 1 deg; TL_reduction factor and factor in monthly data
        Dim z30 As Short
        Dim zl3 As Short
        Dim tli3 As Single
        Dim elevation As Short
        Dim lat1 As Short
        Dim lon1 As Short
        Dim im As Short
        Dim ellin(0 To 359) As Short
        Dim TL_lowres(0 To 359) As Single
        Dim TLm As Single
        Dim faktor As Single

        'elevation from 1 deg map
        im = FreeFile() 'Get the first unused file number

        Try
            FileOpen(im, datadirX & "topo_100.rdm", OpenMode.Random, OpenAccess.Read, , 360 * 2)
            lon1 = Int(Lon) + 1
            lat1 = Int(90 - Lat) + 1        '+1 to be exactly as in Fortran
            If lon1 < 1 Then lon1 = lon1 + 360
            If lon1 > 360 Then lon1 = lon1 - 360    'make sure it stays within array
            If lat1 > 180 Then lat1 = 180
            FileGet(im, ellin, lat1) 'End Lat
            FileClose(im)
            elevation = ellin(lon1 - 1)
            If elevation < 0 Then elevation = 0
        Catch ex As Exception
            Dim se As String = ex.Message
            FileClose(im)
            'Default altitude = 200 m
            elevation = 200
        End Try

        'altitude correction
        z30 = CShort(altitude)
        ' This grid uses a scale height of 6000 m; the 1/12 degree grid uses 8435.2.
        faktor = System.Math.Exp((elevation - z30) / 6000)     'exponential reduction factor
        'turbidity from linke_types

        'reading 1 deg pixel values and factor in monthly data

        zl3 = FreeFile() 'Get the first unused file number
        Try
            ' Each record is 360 Singles, hence 720*2 bytes. Values are Linke factors without the
            ' hundredths scaling used in tldata3.
            FileOpen(zl3, datadirX & "tldata7.rdm", OpenMode.Random, OpenAccess.Read, , 720 * 2)
            lon1 = Int(Lon + 180) + 1
            lat1 = Int(90 + Lat) + 1

            If lon1 < 1 Then lon1 = lon1 + 360
            If lon1 > 360 Then lon1 = lon1 - 360    'make sure it stays within index limits
            If lat1 > 180 Then lat1 = 180
            If month = 12 Then
                tli3 = 0
                For im = 0 To 11        'first index = 0 in GW Basic
                    'Get the monthly data, import each month from the data
                    FileGet(zl3, TL_lowres, lat1 + im * 180)
                    TLm = System.Math.Round(TL_lowres(lon1 - 1) * faktor, 3)
                    'Multiplication only for the Lovins turbidity to allow for reduced fluctuation
                    '  range for aerosol
                    TL_reduction_factor = CType(1.133 - 0.0667 * TLm, Single)

                    'turbidity limited between min 0.8  and max 1.05 (cycle 33)
                    TL_reduction_factor = CType(System.Math.Max(TL_reduction_factor, 0.8), Single)
                    ' The limits take effect for factors below about 1.24 (held at 1.05) and above
                    ' about 4.99 (held at 0.8). TL 6 gives 0.733, which is held at 0.8 for a
                    ' result of 4.8.
                    TL_reduction_factor = CType(System.Math.Min(TL_reduction_factor, 1.05), Single)

                    tli(im) = CType(TLm * TL_reduction_factor, Single)
                    tli3 = tli3 + (TLm * TL_reduction_factor)
                Next
                tli3 = tli3 / 12
                ' The loop leaves im at 12, so the yearly mean goes to tli(12).
                tli(im) = tli3      'assign average value to position 12 of array
            Else        'not yearly calculations
                tli3 = 0
                FileGet(zl3, TL_lowres, lat1 + month * 180) 'Get a particular month
                TLm = System.Math.Round(TL_lowres(lon1 - 1) * faktor, 3)
                'Multiplication only for the Lovins turbidity to allow for reduced fluctuation
                '  range for aerosol

                TL_reduction_factor = CType(1.133 - 0.0667 * TLm, Single)

                'turbidity limited between min 0.8  and max 1.05 (cycle 33)
                TL_reduction_factor = CType(System.Math.Max(TL_reduction_factor, 0.8), Single)
                TL_reduction_factor = CType(System.Math.Min(TL_reduction_factor, 1.05), Single)

                tli3 = TLm * TL_reduction_factor
            End If
            FileClose(zl3)
        Catch ex As Exception
            Dim se As String = ex.Message       'if error in reading file - set constant turbidity
            FileClose(zl3)

            If month = 12 Then
                For im = 0 To 12            'TL_Factor is assigned no value!!!
                    tli(im) = 3             'constant turbidity value
                Next
            End If
            tli3 = 3
        End Try

        TLxx_lr = tli3

    End Function

    ''' <summary>
    ''' Same topo_8d lookup as in TLxx, without the altitude correction; read failures are rethrown.
    ''' </summary>
    Public Function Get_Altitude(ByVal Lat, ByVal Lon) As Single
        'Returns the mean location altitude in meters above sea level.

        '----This is a subroutine which takes global variables as inputs
        '----and delivers global variables as output.

        'Determines altitude in meters from latitude and longitude located
        'As mean position of a 1/12 degree cell ( around 6km )

        Dim im As Short
        Dim elevation As Short
        Dim lon1 As Short
        Dim lat1 As Short
        Dim ellin(0 To 4319) As Short

        im = FreeFile() 'Get the first unused file number

        Try
            FileOpen(im, datadir & "topo_8d.rdm", OpenMode.Random, OpenAccess.Read, , 2160 * 4)
            lon1 = Int(Lon * 12) + 1
            lat1 = Int((90 - Lat) * 12) + 1
            If lon1 < 1 Then lon1 = lon1 + 360 * 12
            If lon1 > 360 * 12 Then lon1 = lon1 - 360 * 12
            If lat1 > 180 * 12 Then lat1 = 180 * 12
            FileGet(im, ellin, lat1) 'End Lat
            FileClose(im)
        Catch ex As Exception
            Dim se As String = ex.Message
            FileClose(im)
            Throw New Exception(se)
        End Try

        elevation = ellin(lon1 - 1)
        If elevation < 0 Then elevation = 0
        Get_Altitude = CType(elevation, Single)
    End Function

    Function Get_altitude_srtm(ByVal lat As Object, ByVal lon As Object) As Single
        Get_altitude_srtm = get_xml_online_altitude(lat, lon)
    End Function

    Public Function aotxx(ByVal datadir As String, ByVal month As Short, ByVal Lat As Single, ByVal Lon As Single) As Single


        'Solar Radiation for Switzerland October 24, 2000                                      
        '****************************************************************************
        'Aerosol optical depth: these modifications include the aerosol optical depth
        'From climatological data an average aod550 is set for each 1 degree cell.
        'From that the aot for any wavelength is calculated. A default value of .005
        'is used in situations where the aod550 rounds to zero.
        '****************************************************************************

        Dim aot1 As Single
        Dim altitude_z1 As Short
        Dim zl1 As Short
        Dim elevation As Short
        Dim lat1 As Short
        Dim lon1 As Short
        Dim im As Short
        Dim imonth As Short
        Dim ellin(0 To 359) As Short
        Dim aot_lowres(0 To 359) As Single
        Dim aot4 As Single
        Dim aot5 As Single
        Dim aot2 As Single
        Dim aot3 As Single
        Dim faktorx As Single

        'elevation from 1 degree map                                **********************************
        'This data is for length-wise grids of 1 degree
        zl1 = FreeFile() 'Get the first unused file number

        Try
            FileOpen(zl1, datadir & "topo_100.rdm", OpenMode.Random, OpenAccess.Read, , 360 * 2)
            lon1 = CType(Int(Lon) + 1, Short)
            lat1 = CType(Int(90 - Lat) + 1, Short)  'centered or +1.05
            If lon1 < 1 Then lon1 = lon1 + 360
            If lon1 > 360 Then lon1 = lon1 - 360    'make sure it stays within index limits
            If lat1 > 180 Then lat1 = 180
            FileGet(zl1, ellin, lat1) 'End Lat

            FileClose(zl1)
        Catch ex As Exception
            Dim se As String = ex.Message
            FileClose(zl1)
            Throw New Exception(se)
        End Try

        elevation = ellin(lon1 - 1)
        If elevation < 0 Then elevation = 0
        altitude_z1 = CType(altitude, Short)

        'exponential reduction factor
        If altitude < 2000 Then
            ' The threshold tests the site altitude. A site at 1500 m over a 500 m cell gives
            ' exp(-1000/2700) = 0.690; a site at 2500 m over a 1500 m cell gives exp(-1000/12000)
            ' = 0.920.
            faktorx = CType(System.Math.Exp((elevation - altitude_z1) / 2700), Single)
        Else
            faktorx = CType(System.Math.Exp((elevation - altitude_z1) / 12000), Single)
        End If

        im = FreeFile() 'Get the first unused file number

        Try
            ' Records are 360 Singles per 1° row counted from the south pole, 180 rows per month.
            FileOpen(im, datadir & "aotdata7.rdm", OpenMode.Random, OpenAccess.Read, , 720 * 2)
            lon1 = CType(Int(Lon + 180) + 1, Short)
            lat1 = CType(Int(90 + Lat) + 1, Short)

            If lon1 < 1 Then lon1 = lon1 + 360
            If lon1 > 360 Then lon1 = lon1 - 360    'make sure it stays within index limits
            If lat1 > 180 Then lat1 = 180


            '*******************************************************************************
            'When processing is done by the month, then the program for aot is linked up to
            'the month data called out and aot is calculated for that month only; therefore,
            'for months 1 - 11 The aerosol optical depth and aot(wavelength? l) must be calculated
            'for each month for each 1 degree cell; these values are entered into an array -
            'aoti(l), by the month.
            '*****************************************************************************

            If month = 12 Then
                aot2 = 0
                For imonth = 0 To 11
                    'Get the monthly data, import each month from the data
                    FileGet(im, aot_lowres, lat1 + imonth * 180)

                    'Aerosol optical depth col. aerosol available in monthly data gives values
                    'at lambda = .550 microns.                                **********************

                    aoti(imonth) = CType(System.Math.Round(aot_lowres(lon1 - 1) * faktorx, 3), Single)
                    'I Am setting a lower limit for aod550 in the interior of the Alps
                    If aoti(imonth) = 0 Then                        'interior of Alps Suedtirol e.g., Interior California
                        ' A cell that reads exactly zero takes the mean of three neighbour rows,
                        ' each scaled and rounded first. The same row and the row to the north are
                        ' averaged over three cells, and the row to the south over its two side
                        ' cells. These bounds keep lon1 ± 1 and lat1 ± 1 inside the grid, so cells
                        ' nearer the edge keep zero.
                        If (lon1 > 2 And lon1 < 357 And lat1 > 2 And lat1 < 177) Then
                            aot5 = CType((aot_lowres(lon1 - 1 - 1) + aot_lowres(lon1 - 1) + aot_lowres(lon1 - 1 + 1)) / 3, Single)
                            aot1 = CType(System.Math.Round(aot5 * faktorx, 3), Single)
                            FileGet(im, aot_lowres, lat1 + imonth * 180 - 1)
                            aot5 = CType((aot_lowres(lon1 - 1 - 1) + aot_lowres(lon1 - 1 + 1)) / 2, Single)
                            aot3 = CType(System.Math.Round(aot5 * faktorx, 3), Single)
                            FileGet(im, aot_lowres, lat1 + imonth * 180 + 1)
                            aot5 = CType((aot_lowres(lon1 - 1 - 1) + aot_lowres(lon1 - 1) + aot_lowres(lon1 - 1 + 1)) / 3, Single)
                            aot4 = CType(System.Math.Round(aot5 * faktorx, 3), Single)
                            aoti(imonth) = (aot1 + aot3 + aot4) / 3
                            If aoti(imonth) <= 0.005 Then
                                aoti(imonth) = CType(0.005, Single)
                            End If
                        End If
                    End If

                    aot2 = aot2 + aoti(imonth)
                Next
                aot2 = aot2 / 12
                ' aoti holds months 0 to 11 plus the yearly mean at index 12, and the call returns
                ' that mean.
                aoti(12) = aot2
            Else
                aot1 = 0
                FileGet(im, aot_lowres, lat1 + month * 180) 'Get a particular month
                aot1 = CType(System.Math.Round(aot_lowres(lon1 - 1) * faktorx, 3), Single)
                ' Single months are floored at 0.005.
                If aot1 < 0.005 Then aot1 = CType(0.005, Single)
                aot2 = aot1
            End If
            FileClose(im)
        Catch ex As Exception
            Dim se As String = ex.Message
            FileClose(im)
            Throw New Exception(se)
        End Try

        aotxx = aot2

    End Function

    ''' <summary>
    ''' Queries an online altitude service for the point, with coordinates at three decimals.
    ''' Returns -999 on any failure, on an empty value, or when coverage is "no"; otherwise returns
    ''' the value as a whole number.
    ''' </summary>
    Function get_xml_online_altitude(ByVal lat As Single, ByVal lon As Single)

        Dim value As String
        Dim coverage As String
        Dim latlon As String = KoTrm(lat, 3) + "," + KoTrm(lon, 3)
        Dim xmlFile As String = "http://altitude-service.example/mn_horizon09/mn_horizon09.aspx?code=YOUR_ACCESS_CODE&latlon=" + latlon

        get_xml_online_altitude = -999

        Dim xmlTR As System.Xml.XmlTextReader = Nothing
        Try

            xmlTR = New System.Xml.XmlTextReader(xmlFile)
            ' With no resolver, no DTD or external entity named in the response is fetched.
            xmlTR.XmlResolver = Nothing

            xmlTR.WhitespaceHandling = Xml.WhitespaceHandling.Significant
            ' Reading stops at the coverage element, so a value element is kept only if it comes
            ' before it.
            While xmlTR.Read
                If xmlTR.Name = "value" Then
                    value = xmlTR.ReadString()
                    If value.Length > 0 Then
                        ' Val reads the leading number of the text, so "1234 m" gives 1234; the
                        ' Integer conversion then rounds.
                        get_xml_online_altitude = CType(Val(value), Integer)
                    Else
                        get_xml_online_altitude = -999
                    End If
                End If
                If xmlTR.Name = "coverage" Then
                    coverage = (xmlTR.ReadString())
                    If coverage <> "no" Then
                        Exit While
                    Else
                        get_xml_online_altitude = -999
                        Exit While
                    End If
                End If
            End While

            xmlTR.Close()

        Catch ex As Exception
            If xmlTR IsNot Nothing Then xmlTR.Close()
            get_xml_online_altitude = -999
        End Try

    End Function

    Public Function Get_Altitude_europe_2km(ByVal Lat, ByVal Lon) As Single
        'returns the mean location altitude in meters above sea level.

        'Gets altitude per 1/52 degree from latitude and longitude located
        'as mean position.
        'This database has been developed using 2km resolution data.
        ' (approx 0.0193 deg)

        'Fields  52 * latitude by 52 * longitude

        Dim im As Short
        Dim elevation As Short
        Dim lon1 As Short
        Dim lat1 As Short
        Dim ellin(0 To 2027) As Short

        im = FreeFile() 'Get the first unused file number

        Try
            ' A record length of 52*78 = 4056 bytes holds one row of 2028 Shorts.
            FileOpen(im, datadir & "europe_2km_v2.rdm", OpenMode.Random, OpenAccess.Read, , 52 * 78)

            ' Columns count east from 11° W at 52 per degree and index the 2028-cell row from 0.
            ' Rows count south from about 60.4° N. Lat 47, Lon 8 gives column 988, row 695.
            lon1 = Int(((Lon + 11.0) * 52.0))

            lat1 = 1422 - Int(((Lat - 33.0) * 52.0)) + 1
            ' Points outside roughly 11° W to 28° E and 33° N to 60.3° N return -999 without
            ' reading a row.
            If (lon1 < 1) Or (lon1 > 2026) Or (lat1 < 1) Or (lat1 > 1421) Then
                Get_Altitude_europe_2km = CType(-999, Single)
                FileClose(im)
                Exit Function
            End If
            FileGet(im, ellin, lat1) 'End Lat
            FileClose(im)
        Catch ex As Exception
            Dim se As String = ex.Message
            FileClose(im)

            Get_Altitude_europe_2km = CType(-999, Single)
            Throw New Exception(se)
        End Try

        elevation = ellin(lon1)
        If elevation < 0 Then elevation = 0     'sometimes data is zero because over water, could use Get_altitude(Lat,Lon) in those cases if needed
        Get_Altitude_europe_2km = CType(elevation, Single)

    End Function

End Module
