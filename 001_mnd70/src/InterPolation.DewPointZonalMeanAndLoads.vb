' Fills the shared monthly dew point array from a zonal-mean text table and derives snow and wind
' load values from gridded random-access files. zonalmean_td keeps only rows matching the climate
' region, shifts months by six south of the equator, lowers values with altitude, caps them one
' below the matching tti entry and stores the annual mean in slot 12. The snow functions turn
' coordinates into a grid row and column, read three records four rows apart and take three cells
' from each. They apply a per-class formula to the nine samples and return the largest, also
' leaving it in the shared snowlast. windlast_ch reads a five-cell cross instead; outside the grid
' or on a read failure every function returns -999.
Option Strict Off
Option Explicit On

Partial Module InterPolation

	Sub zonalmean_td()
		
		
		
		
		
		Dim fi As Short
		fi = FreeFile
		
		'reset existing values for safety
		tdi(12) = 0
		
		Dim j, jx, k, l, m As Short
		Dim q As Single
		
		Try
			
			FileOpen(fi, datadir & "zonalmean_td.txt", OpenMode.Input)
			
			' The file must hold 12 months of 31 records, each a triple; m is matched against the
			' region and q is the dew point.
			For j = 0 To 11
				For k = 0 To 30
					Input(fi, l) : Input(fi, m) : Input(fi, q)
					
					'now distribute to arrays, if climate region is met
					If MNReg = 102 Then 
						' Region 102 takes its values from the rows coded 101.
						If m = 101 Then
							If latitude > 0 Then
								tdi(j) = q
								' Lowers by 0.004 per metre above 200, so altitude 700 subtracts
								' 2.0.
								If altitude > 200 Then tdi(j) = tdi(j) - (altitude - 200) * 0.004
								If tdi(j) > tti(j) - 1 Then tdi(j) = tti(j) - 1 'avoid unreasonable extremes for big N-S constrast
								tdi(12) = tdi(12) + tdi(j)
							Else
								' Southern sites get months shifted by half a year, e.g. j = 8
								' gives 14, wrapped to 2.
								jx = j + 6
								If jx > 11 Then jx = jx - 12
								tdi(jx) = q
								If altitude > 200 Then tdi(jx) = tdi(jx) - (altitude - 200) * 0.004
								If tdi(jx) > tti(jx) - 1 Then tdi(jx) = tti(jx) - 1 'avoid unreasonable extremes for big N-S constrast
								tdi(12) = tdi(12) + tdi(jx)
							End If
						End If
					Else
						If m = MNReg Then
							If latitude > 0 Then
								tdi(j) = q
								If altitude > 200 Then tdi(j) = tdi(j) - (altitude - 200) * 0.004
								If tdi(j) > tti(j) - 1 Then tdi(j) = tti(j) - 1 'avoid unreasonable extremes for big N-S constrast
								tdi(12) = tdi(12) + tdi(j)
							Else
								jx = j + 6
								If jx > 11 Then jx = jx - 12
								tdi(jx) = q
								If altitude > 200 Then tdi(jx) = tdi(jx) - (altitude - 200) * 0.004
								If tdi(jx) > tti(jx) - 1 Then tdi(jx) = tti(jx) - 1 'avoid unreasonable extremes for big N-S constrast
								tdi(12) = tdi(12) + tdi(jx)
							End If
						End If
					End If
				Next k
			Next j
			
			FileClose(fi)
			
			'avoid extremes and overshoot
			If tdi(12) > -100 Then
				tdi(12) = tdi(12) / 12 'Annual average
			Else
				For j = 0 To 11
					tdi(j) = -999
				Next j
			End If
			
		Catch excep As Exception
			Dim message As String = excep.Message
			' The file is closed and months flagged before rethrowing, and only the message is
			' kept.
			FileClose(fi)
			For j = 0 To 11
				tdi(j) = -999
			Next j
			Throw New Exception(message)
		End Try
		
	End Sub
	
	Function snowlast_de(ByVal datadirX As String, ByVal lat As Single, ByVal lon As Single, ByVal alt As Single) As Single
		
		
		
		
		
		Dim fi As Short
		Dim snowx1, snowx2, snowx3, snowdays As Single
		Dim snowday(997) As Short
		Dim snowx10(8) As Single
		
		snowdays = 0
		
		Try
			
			fi = FreeFile
			' Each 1994-byte record holds one grid row of class codes read into snowday.
			FileOpen(fi, datadirX & "de_snow.rdm", OpenMode.Random, OpenAccess.Read, , 1994)
			'unit conversions
			Dim ky, kx, i, l As Short
			' Example: lat 51 gives 282.34, Int 282, so ky = 317; lon 10 gives 427.2, so kx = 428.
			ky = CShort(599 - Int(-3534.5 + 74.84 * lat))
			kx = CShort(Int(-333.9 + 76.11 * lon) + 1)
			'climate grid edges
			If kx < 5 Or kx > 992 Or ky < 5 Or ky > 594 Then
				snowlast_de = -999
				snowlast = snowlast_de
				FileClose(fi)
				Exit Function
			End If
			
			For i = 0 To 8
				snowx10(i) = 0
			Next i
			
			' Records ky-4, ky and ky+4 with columns kx-4, kx and kx+4 give a 3x3 sample spaced
			' four cells apart.
			FileGet(fi, snowday, ky - 4)
			snowx10(0) = snowday(kx - 4)
			snowx10(1) = snowday(kx)
			snowx10(2) = snowday(kx + 4)
			FileGet(fi, snowday, ky)
			snowx10(3) = snowday(kx - 4)
			snowx10(4) = snowday(kx)
			snowx10(5) = snowday(kx + 4)
			FileGet(fi, snowday, ky + 4)
			snowx10(6) = snowday(kx - 4)
			snowx10(7) = snowday(kx)
			snowx10(8) = snowday(kx + 4)
			
			FileClose(fi)
			
			' These defaults apply when a code matches no case, and coefficients carry over from
			' the previous sample because they are not reset inside the loop.
			snowx1 = 0.19
			snowx2 = 0.91
			snowx3 = 0.65
			
			For l = 0 To 8
				
				Select Case snowx10(l)
					Case 10, 11
						snowx1 = 0.19
						snowx2 = 0.91
						snowx3 = 0.65
					Case 20, 22
						snowx1 = 0.25
						snowx2 = 1.91
						snowx3 = 0.85
					Case 30
						snowx1 = 0.31
						snowx2 = 2.91
						snowx3 = 1.1
				End Select
				
				'Average latitude of Germany is 51 Deg, this is entered into Pope Formulae
				snowlast = snowx1 + snowx2 * ((alt + 140) / 760) ^ 2
				
				If snowlast < snowx3 Then snowlast = snowx3
				' Codes 11 and 22 raise the load by 25 percent.
				If snowx10(l) = 11 Or snowx10(l) = 22 Then snowlast = snowlast * 1.25
				
				If snowlast > snowdays Then snowdays = snowlast
				
			Next l
			
			' snowdays starts at 0, so the result is the maximum of the nine samples and never
			' negative.
			snowlast_de = snowdays
			
		Catch excep As Exception
			snowlast = -999
			snowlast_de = snowlast
			FileClose(fi)
		End Try
		
	End Function
	
	Function snowlast_at(ByVal datadirX As String, ByVal lat As Single, ByVal lon As Single, ByVal alt As Single) As Single
		
		
		
		
		
		Dim fi As Short
		Dim snowdays As Single
		Dim snowx10(8) As Single
		Dim snow(1289) As Short
		
		Dim j, gx, gy As Short
		Dim ks As Single
		
		snowdays = 0
		Try
			fi = FreeFile
			FileOpen(fi, datadirX & "at_snow.rdm", OpenMode.Random, OpenAccess.Read, , 2580)
			'unit conversions
			gy = CShort(Int(9883 - 201.7 * lat))
			gx = CShort(Int(-1075 + 137 * lon) - 1)
			'climate grid edges
			If gx < 10 Or gx > 1280 Or gy < 10 Or gy > 550 Then
				snowlast_at = -999
				snowlast = snowlast_at
				FileClose(fi)
				Exit Function
			End If
			FileGet(fi, snow, gy - 4)
			snowx10(0) = snow(gx - 4)
			snowx10(1) = snow(gx)
			snowx10(2) = snow(gx + 4)
			FileGet(fi, snow, gy)
			snowx10(3) = snow(gx - 4)
			snowx10(4) = snow(gx)
			snowx10(5) = snow(gx + 4)
			FileGet(fi, snow, gy + 4)
			snowx10(6) = snow(gx - 4)
			snowx10(7) = snow(gx)
			snowx10(8) = snow(gx + 4)
			
			FileClose(fi)
			
			' ks carries over to the next sample when a code matches no case.
			ks = 2
			
			For j = 0 To 8
				
				Select Case snowx10(j)
					Case 21
						ks = 1.6
					Case 20
						ks = 2
					Case 30
						ks = 3
					Case 40
						ks = 4.5
				End Select
				
				'North: 47.5 - East: 13; theoretically 0,60 m snowedge for normalyear
				snowlast = (0.642 * ks + 0.009) * (1 + (alt / 728) ^ 2)
				
				If snowlast > snowdays Then snowdays = snowlast
				
			Next j
			
			snowlast_at = snowdays
			
		Catch excep As Exception
			snowlast = -999
			snowlast_at = snowlast
			FileClose(fi)
		End Try
		
	End Function
	
	Function snowlast_ch(ByVal datadirX As String, ByVal lakoxx As Single, ByVal lakoyx As Single, ByVal alt As Single) As Single
		
		
		
		
		
		Dim fi As Short
		' --------------  READ THE SNOW CORRECTION FILE
		Dim snowdays As Single
		Dim snowx10(8) As Single
		' Array used for the snow data: RADOM 93/94 Layout
		Dim snow(1093) As Short
		
		Dim j, hx, gx, gy As Short
		
		snowdays = 0
		
		Try
			fi = FreeFile
			FileOpen(fi, datadirX & "sia_snow.rdm", OpenMode.Random, OpenAccess.Read, , 2186)
			' unit conversions and Limits
			gy = CShort(689 - Int((lakoyx - 59.9) / 0.352))
			gx = CShort(Int((lakoxx - 479.6) / 0.352))
			' climate grid edges
			If gx < 10 Or gx > 1083 Or gy < 10 Or gy > 680 Then
				snowlast_ch = -999
				snowlast = snowlast_ch
				FileClose(fi)
				Exit Function
			End If
			
			For j = 0 To 8
				snowx10(j) = 0
			Next j
			
			FileGet(fi, snow, gy - 4)
			snowx10(0) = snow(gx - 4)
			snowx10(1) = snow(gx)
			snowx10(2) = snow(gx + 4)
			FileGet(fi, snow, gy)
			snowx10(3) = snow(gx - 4)
			snowx10(4) = snow(gx)
			snowx10(5) = snow(gx + 4)
			FileGet(fi, snow, gy + 4)
			snowx10(6) = snow(gx - 4)
			snowx10(7) = snow(gx)
			snowx10(8) = snow(gx + 4)
			
			FileClose(fi)
			
			' hx starts at 0 and keeps the last matched value when a code matches no case.
			For j = 0 To 8
				
				Select Case snowx10(j)
					Case 1
						hx = 200
					Case 2
						hx = 400
					Case 3
						hx = 500
				End Select
				
				' Example: hx 400, alt 300 gives (1 + 2^2) * 0.4 = 2.0.
				snowlast = (1 + ((hx + alt) / 350) ^ 2) * 0.4
				If snowlast < 0.9 Then snowlast = 0.9
				
				If snowlast > snowdays Then snowdays = snowlast
				
			Next j
			
			snowlast_ch = snowdays
			
		Catch excep As Exception
			snowlast = -999
			snowlast_ch = snowlast
			FileClose(fi)
		End Try
		
	End Function
	
	Function windlast_ch(ByVal datadirX As String, ByVal latitude As Single, ByVal longitude As Single, ByVal altitude As Single) As Single
		
		
		
		
		
		Dim fi As Short
		'------------ Read CH distance to windedge data set
		Dim wind(927) As Short
		Dim ky, kx As Short
		Dim wind2 As Single
		Dim wind9(4) As Short
		Dim l As Short
		
		
		Try
			fi = FreeFile
			FileOpen(fi, datadirX & "sia_wind.rdm", OpenMode.Random, OpenAccess.Read, , 1854)
			ky = CShort(Int(263.6 * (latitude - 45.65)))
			kx = CShort(Int(175.4 * (longitude - 5.79)))
			If kx < 5 Or kx > 922 Or ky < 5 Or ky > 570 Then
				windlast_ch = -999
				wind2 = windlast_ch
				FileClose(fi)
				Exit Function
			End If
			' Samples the centre cell, its left and right neighbours, and the cells one row above
			' and below.
			FileGet(fi, wind, ky)
			wind9(0) = wind(kx)
			wind9(1) = wind(kx + 1)
			wind9(2) = wind(kx - 1)
			FileGet(fi, wind, ky + 1)
			wind9(3) = wind(kx)
			FileGet(fi, wind, ky - 1)
			wind9(4) = wind(kx)
			FileClose(fi)
			
			' Chooose the Maximum Factor of the Grid
			wind2 = 9
			For l = 0 To 4
				
				If wind9(l) > wind2 Then wind2 = wind9(l)
				
			Next l
			
			wind2 = wind2 / 10
			If wind2 < 0.9 Then wind2 = 0.9
			If wind2 > 3.3 Then wind2 = 3.3
			' Below 900 m, values above 2.5 fall back to 0.9, e.g. a grid value of 30 gives 3.0
			' but becomes 0.9 at altitude 500.
			If altitude < 900 And wind2 > 2.5 Then wind2 = 0.9
			windlast_ch = wind2
			
		Catch excep As Exception
			' Unlike zonalmean_td, errors here are not rethrown; -999 is returned.
			wind2 = -999
			windlast_ch = wind2
			FileClose(fi)
		End Try
		
	End Function
End Module
