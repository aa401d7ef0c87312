Option Strict Off
Option Explicit On

Imports System.Math

Partial Module InterPolation

	''' <summary>
	''' Reads the globals latitude, longitude, latrad, lonrad and altitude. Writes rdi(0..12) and
	''' NStatRDFlag, which is the station count (1..6), 99 for a single very near station, or 0 when
	''' zonal means are used.
	''' </summary>
	Friend Sub RDInterPolGeo()
		'INTERPOLATES RAINDAY VALUES BETWEEN DATABASE STATIONS
		'INPUT: longitude, latitude (degrees and radians), altitude (in meters)
		'OUTPUT: rdi(0..11) interpolated monthly values, rdi(12) their sum
		Dim distance, rdValue As Single 'distance of a station to observation location & its rd-value
		Dim stLatRad, stLonRad As Single
		Dim sinStLon, cosStLon, sinLon, cosLon As Single
		Dim sinStLat, cosStLat, sinLat, cosLat As Single
		Dim chord, angle As Single
		Dim latFactor As Single
		Dim lonSpan As Single 'longitude search span
		Dim searchLimit As Single 'search distance limit
		Dim latLow, latHigh, lonLow, lonHigh As Short 'search area bounds
		Dim stationCount As Short 'number of stations used
		Dim rowIndex As Integer
		Dim st As Short 'station counter
		Dim monthIndex As Short 'month counter
		Dim foundIndex As Short
		Dim relDist As Single 'relative distance
		Dim weightSum, weightedSum As Single 'factors for weighed means computations
		Dim rows, stationRows As DataRow()
		Dim nearWmo(120) As String, nearDist(6) As Single, nearLat(6) As Single
		Dim nearAlt(120) As Short, nearLon(6) As Single
		Dim foundWmo(120) As String, foundDist(120) As Single, foundLat(120) As Single
		Dim foundAlt(120) As Short, foundLon(120) As Single
		Dim monthValues(5) As Single 'stations rd monthly values
		Dim sortedDist() As Single, sortedWmo() As String
		Dim dbPath As String
		Dim connString As String ' Database connection string
		Dim sql As String 'SQL command string
		Dim criteria As String 'selection criteria
		Dim sortOrder As String 'sort criteria
		Dim connection As OleDb.OleDbConnection
		Dim adapter As OleDb.OleDbDataAdapter
		Dim data_table, stations_table As DataTable

		dbPath = userdir & "dat2010pw.mdb"
		connString = "Provider=Microsoft.Jet.OleDb.4.0;" & "Data Source=" & dbPath & ";Jet OLEDB:Database Password=<DB_PASSWORD>;"

		Try
			connection = New OleDb.OleDbConnection(connString)
			connection.Open()
			' Get Rainy Days data from DB
			sql = "SELECT * FROM rainydays"
			adapter = New OleDb.OleDbDataAdapter(sql, connection)
			data_table = New DataTable("data")
			adapter.Fill(data_table)

			sql = "SELECT * FROM mn70_stations"
			adapter = New OleDb.OleDbDataAdapter(sql, connection)
			stations_table = New DataTable("stations")
			adapter.Fill(stations_table)
			connection.Close()

			' rdi(12) is accumulated from the monthly results, so it must start at 0.
			rdi(12) = 0
			' The matching station can be between 200 and 3000 km
			searchLimit = 200

			' distance degree + or - on latitude
			latLow = Fix(System.Math.Round((latitude - 2), 0))
			latHigh = Fix(System.Math.Round((latitude + 2), 0))

			' Longitude distance depend on cosines function
			If System.Math.Cos(latrad) > 0.01 Then
				' Longitude degrees shrink with cos(lat), so the span is widened to cover similar
				' ground. At 60 degrees, 2 / 0.5 gives 4. Near the poles the span is capped at
				' 179.
				lonSpan = System.Math.Round(2 / System.Math.Cos(latrad), 0)
				If lonSpan > 179 Then lonSpan = 179
			Else
				lonSpan = 179
			End If

			lonLow = Fix(Round((longitude - lonSpan), 0))
			lonHigh = Fix(Round((longitude + lonSpan), 0))
			If lonHigh > 180 Then lonHigh = lonHigh - 360
			If lonLow < -180 Then lonLow = lonLow + 360

			' After wrapping, lonLow > lonHigh means the box crosses the antimeridian, so OR joins
			' the two sides. For longitude 179 with span 2 the filter is lon > 177 or lon < -179.
			If lonLow > lonHigh Then
				criteria = "lat > " & latLow & " and lat < " & latHigh & _
				 " and (lon > " & lonLow & " or lon < " & lonHigh & ")"
			Else
				criteria = "lat > " & latLow & " and lat < " & latHigh & _
				  " and lon > " & lonLow & " and lon < " & lonHigh
			End If
			sortOrder = "wmonr DESC"

			' get first cluster of stations
			rows = data_table.Select(criteria, sortOrder)
			' if only one or no stations present
			If rows.Length <= 1 Then GoTo Search500
			If rows.Length > 10 Then GoTo EvaluateStations

Search300:
			searchLimit = 300
			latLow = Fix(System.Math.Round((latitude - 3), 0))
			latHigh = Fix(System.Math.Round((latitude + 3), 0))
			If System.Math.Cos(latrad) > 0.01 Then
				lonSpan = System.Math.Round(3 / System.Math.Cos(latrad), 0)
				If lonSpan > 179 Then lonSpan = 179
			Else
				lonSpan = 179
			End If
			' get large cluster of stations
			lonLow = Fix(Round((longitude - lonSpan), 0))
			lonHigh = Fix(Round((longitude + lonSpan), 0))
			If lonHigh > 180 Then lonHigh = lonHigh - 360
			If lonLow < -180 Then lonLow = lonLow + 360
			If lonLow > lonHigh Then
				criteria = "lat > " & latLow & " and lat < " & latHigh & _
					" and (lon > " & lonLow & " or lon < " & lonHigh & ")"
			Else
				criteria = "lat > " & latLow & " and lat < " & latHigh & _
				 " and lon > " & lonLow & " and lon < " & lonHigh
			End If
			sortOrder = "wmonr DESC"

			rows = data_table.Select(criteria, sortOrder)
			If rows.Length > 10 Then GoTo EvaluateStations

Search500:
			searchLimit = 500
			latLow = Fix(System.Math.Round((latitude - 5), 0))
			latHigh = Fix(System.Math.Round((latitude + 5), 0))
			If System.Math.Cos(latrad) > 0.01 Then
				lonSpan = System.Math.Round(5 / System.Math.Cos(latrad), 0)
				If lonSpan > 179 Then lonSpan = 179
			Else
				lonSpan = 179
			End If
			' get large cluster of stations
			lonLow = Fix(Round((longitude - lonSpan), 0))
			lonHigh = Fix(Round((longitude + lonSpan), 0))
			If lonHigh > 180 Then lonHigh = lonHigh - 360
			If lonLow < -180 Then lonLow = lonLow + 360
			If lonLow > lonHigh Then
				criteria = "lat > " & latLow & " and lat < " & latHigh & _
					" and (lon > " & lonLow & " or lon < " & lonHigh & ")"
			Else
				criteria = "lat > " & latLow & " and lat < " & latHigh & _
				 " and lon > " & lonLow & " and lon < " & lonHigh
			End If
			sortOrder = "wmonr DESC"

			rows = data_table.Select(criteria, sortOrder)
			If rows.Length > 10 Then GoTo EvaluateStations

Search1000:
			searchLimit = 1000
			latLow = Fix(System.Math.Round((latitude - 10), 0))
			latHigh = Fix(System.Math.Round((latitude + 10), 0))
			If System.Math.Cos(latrad) > 0.01 Then
				lonSpan = System.Math.Round(10 / System.Math.Cos(latrad), 0)
				If lonSpan > 179 Then lonSpan = 179
			Else
				lonSpan = 179
			End If
			' get large cluster of stations
			lonLow = Fix(Round((longitude - lonSpan), 0))
			lonHigh = Fix(Round((longitude + lonSpan), 0))
			If lonHigh > 180 Then lonHigh = lonHigh - 360
			If lonLow < -180 Then lonLow = lonLow + 360
			If lonLow > lonHigh Then
				criteria = "lat > " & latLow & " and lat < " & latHigh & _
					" and (lon > " & lonLow & " or lon < " & lonHigh & ")"
			Else
				criteria = "lat > " & latLow & " and lat < " & latHigh & _
				 " and lon > " & lonLow & " and lon < " & lonHigh
			End If
			sortOrder = "wmonr DESC"

			rows = data_table.Select(criteria, sortOrder)
			If rows.Length > 10 Then GoTo EvaluateStations

Search2000:
			searchLimit = 2000
			latLow = Fix(System.Math.Round((latitude - 20), 0))
			latHigh = Fix(System.Math.Round((latitude + 20), 0))
			If System.Math.Cos(latrad) > 0.01 Then
				lonSpan = System.Math.Round(20 / System.Math.Cos(latrad), 0)
				If lonSpan > 179 Then lonSpan = 179
			Else
				lonSpan = 179
			End If
			' get large cluster of stations
			lonLow = Fix(Round((longitude - lonSpan), 0))
			lonHigh = Fix(Round((longitude + lonSpan), 0))
			If lonHigh > 180 Then lonHigh = lonHigh - 360
			If lonLow < -180 Then lonLow = lonLow + 360
			If lonLow > lonHigh Then
				criteria = "lat > " & latLow & " and lat < " & latHigh & _
					" and (lon > " & lonLow & " or lon < " & lonHigh & ")"
			Else
				criteria = "lat > " & latLow & " and lat < " & latHigh & _
				 " and lon > " & lonLow & " and lon < " & lonHigh
			End If
			sortOrder = "wmonr DESC"

			rows = data_table.Select(criteria, sortOrder)
			If rows.Length > 10 Then GoTo EvaluateStations

Search3000:
			searchLimit = 3000
			latLow = Fix(System.Math.Round((latitude - 30), 0))
			latHigh = Fix(System.Math.Round((latitude + 30), 0))
			If System.Math.Cos(latrad) > 0.01 Then
				lonSpan = System.Math.Round(30 / System.Math.Cos(latrad), 0)
				If lonSpan > 179 Then lonSpan = 179
			Else
				lonSpan = 179
			End If
			' get large cluster of stations
			lonLow = Fix(Round((longitude - lonSpan), 0))
			lonHigh = Fix(Round((longitude + lonSpan), 0))
			If lonHigh > 180 Then lonHigh = lonHigh - 360
			If lonLow < -180 Then lonLow = lonLow + 360
			If lonLow > lonHigh Then
				criteria = "lat > " & latLow & " and lat < " & latHigh & _
					" and (lon > " & lonLow & " or lon < " & lonHigh & ")"
			Else
				criteria = "lat > " & latLow & " and lat < " & latHigh & _
				 " and lon > " & lonLow & " and lon < " & lonHigh
			End If
			sortOrder = "wmonr DESC"

			rows = data_table.Select(criteria, sortOrder)

EvaluateStations:
			' found "rows.Length" stations
			' loop through them
			stationCount = 0
			If rows.Length > 0 Then
				rowIndex = -1
				If rows.Length > foundWmo.Length Then
					ReDim foundWmo(rows.Length - 1), foundDist(rows.Length - 1), foundLat(rows.Length - 1), foundAlt(rows.Length - 1), foundLon(rows.Length - 1), nearAlt(rows.Length - 1)
				End If
				While rowIndex <> rows.Length - 1
					rowIndex = rowIndex + 1
					' no precip data in database, skipping
					If IsDBNull(rows(rowIndex)(4)) Then Continue While
					' convert to radians, then calculate distance between
					' station and current observation location
					stLatRad = DGTORD * CSng(rows(rowIndex)("lat"))
					stLonRad = DGTORD * CSng(rows(rowIndex)("lon"))
					sinStLon = System.Math.Sin(stLonRad)
					cosStLon = System.Math.Cos(stLonRad)
					sinLon = System.Math.Sin(lonrad)
					cosLon = System.Math.Cos(lonrad)
					sinStLat = System.Math.Sin(stLatRad)
					cosStLat = System.Math.Cos(stLatRad)
					sinLat = System.Math.Sin(latrad)
					cosLat = System.Math.Cos(latrad)
					' get distance from observation location to current station
					chord = System.Math.Sqrt((cosStLat * sinStLon - cosLat * sinLon) ^ 2 + (cosStLat * cosStLon - cosLat * cosLon) ^ 2 + (sinStLat - sinLat) ^ 2)
					' get angle in radians
					angle = 2 * System.Math.Asin(chord / 2)
					If angle < 0 Then angle = -angle
					If angle > System.Math.PI / 2 Then angle = angle - System.Math.PI / 2
					' correction factor for the latitude difference
					latFactor = 1 + 0.3 * Math.Abs(latrad - stLatRad) * RDTODG * (1 + (sinStLat + sinLat) / 2)
					' Altitude difference counts 0.3 per meter in quadrature. For 100 horizontal
					' and 1000 m height difference: sqrt(100^2 + 300^2) ≈ 316.
					distance = latFactor * System.Math.Sqrt((angle * 6378) ^ 2 + (0.3 * (rows(rowIndex)("alt") - altitude)) ^ 2)
					' if current station is closer than limitation, set rd-value
					If distance < searchLimit Then rdValue = rows(rowIndex)("rd3")

					' Take the precipitation data for current station
					If distance <= 1 And rdValue > -990 Then
						' if there is a station, very near: equal the rd-value
						nearWmo(0) = rows(rowIndex)("wmonr")
						nearDist(0) = distance
						nearLat(0) = rows(rowIndex)("lat")
						nearAlt(0) = rows(rowIndex)("alt")
						nearLon(0) = rows(rowIndex)("lon")
						stationCount = 1
						' The first station within 1 km wins, and all 12 months are copied from it
						' unweighted.
						GoTo SingleStation
					End If
					If distance < searchLimit And rdValue > -990 Then
						' else put in array
						stationCount = stationCount + 1
						foundWmo(stationCount - 1) = rows(rowIndex)("wmonr")
						foundDist(stationCount - 1) = distance
						foundLat(stationCount - 1) = rows(rowIndex)("lat")
						foundAlt(stationCount - 1) = rows(rowIndex)("alt")
						foundLon(stationCount - 1) = rows(rowIndex)("lon")
					End If
				End While
			End If

			' no station: try again with larger limits
			If stationCount = 0 Then
				' With no usable station, 200 and 300 both restart at 500, and the chain ends at
				' NoStation after 3000.
				Select Case searchLimit
					Case 200 To 300
						GoTo Search500
					Case 500
						GoTo Search1000
					Case 1000
						GoTo Search2000
					Case 2000
						GoTo Search3000
					Case 3000
						GoTo NoStation
				End Select
			End If

			' less than 3 stations
			' try again with larger limits
			If stationCount < 3 Then
				' Fewer than 3 stations only triggers a wider search at 200 and 300. From 500 on,
				' 1 or 2 stations are used as they are.
				Select Case searchLimit
					Case 200
						GoTo Search300
					Case 300
						GoTo Search500
				End Select
			End If

			' Only lists of 6 or more stations are ordered by distance. Array.Sort moves sortedWmo
			' along with its keys. Shorter lists keep the wmonr DESC row order.
			If stationCount > 5 Then
				ReDim sortedDist(stationCount - 1)
				ReDim sortedWmo(stationCount - 1)
				'... copy array's
				Array.Copy(foundDist, sortedDist, stationCount)
				Array.Copy(foundWmo, sortedWmo, stationCount)
				'...sort
				Array.Sort(sortedDist, sortedWmo)

				'restore altitude array
				For st = 0 To stationCount - 1
					' nearAlt takes the altitude of the first foundWmo entry with the same wmonr.
					foundIndex = Array.IndexOf(foundWmo, sortedWmo(st))
					nearAlt(st) = foundAlt(foundIndex)
				Next

				'keep the closest 6 stations
				If stationCount > 6 Then stationCount = 6
				Array.Copy(sortedDist, nearDist, stationCount)
				Array.Copy(sortedWmo, nearWmo, stationCount)
			ElseIf stationCount > 0 Then
				Array.Copy(foundDist, nearDist, stationCount)
				Array.Copy(foundWmo, nearWmo, stationCount)
				Array.Copy(foundAlt, nearAlt, stationCount)
			End If

			' application of IDW algorithm for 12 month, using stations computed before:
			For monthIndex = 0 To 11
				weightSum = 0
				' loop through all found stations
				' There may be between 0 and 6 stations.  If no station: return missing value
				For st = 0 To stationCount - 1
					monthValues(st) = -999
					' select rd-values
					criteria = "wmonr = " & nearWmo(st)
					sortOrder = "wmonr DESC"
					stationRows = data_table.Select(criteria, sortOrder)
					If stationRows.Length > 0 Then
						' The month column is built from its index, so monthIndex 0 reads rd1 and
						' monthIndex 11 reads rd12.
						monthValues(st) = stationRows(0)("rd" & (monthIndex + 1))
					Else
						monthValues(st) = -999
					End If

					' relative distance
					relDist = nearDist(st) / searchLimit

					If monthValues(st) > -100 And relDist > 0 Then
						' Weight the station based on relative distance. Sum the Weights
						' the weight decreases as the distance increases
						weightSum = weightSum + ((1 - relDist) ^ 2) / relDist ^ 2
					End If
				Next

				' IDW
				weightedSum = 0
				For st = 0 To stationCount - 1
					relDist = nearDist(st) / searchLimit
					' only take the weighted station if its rd-value is other than missing
					' add the weighted rd-value to the sum
					If monthValues(st) > -100 And relDist > 0 Then
						weightedSum = weightedSum + monthValues(st) * (((1 - relDist) ^ 2) / relDist ^ 2)
					End If
				Next
				' give back the nearest station's value if it is closer than 1 km
				' otherwise, return weighed mean or missing value
				If nearDist(0) < 1 And monthValues(0) > -80 Then
					rdValue = monthValues(0)
				ElseIf weightSum > 0 Then
					rdValue = weightedSum / weightSum
				Else
					rdValue = -999
				End If
				' return result for month
				rdi(monthIndex) = Round(rdValue, 1)

				' just for statistics
				rdi(12) = rdi(12) + rdi(monthIndex)
			Next
			NStatRDFlag = stationCount
			Exit Sub

			' all 12 months the same station
SingleStation:
			For monthIndex = 0 To 11
				' selecting this station for month "monthIndex"
				criteria = "wmonr = " & nearWmo(0)
				sortOrder = "wmonr DESC"
				stationRows = data_table.Select(criteria, sortOrder)
				If stationRows.Length > 0 Then
					rdValue = stationRows(0)("rd" & (monthIndex + 1))
				Else
					rdValue = -999
				End If

				' assign the rd-values; increment "statistics" variable
				rdi(monthIndex) = Round(rdValue, 1)
				rdi(12) = rdi(12) + rdi(monthIndex)
			Next
			' 99 marks that one station was copied directly instead of interpolated.
			NStatRDFlag = 99
		Catch
			' set rain data to missing
			For monthIndex = 0 To 12
				rdi(monthIndex) = -999
			Next

			NStatRDFlag = 0
			zonalmean_rd()
		End Try
		Exit Sub

		' case none => every month -999mm
NoStation:
		' Reached only when the 3000 search still yields no usable station.
		For monthIndex = 0 To 12
			rdi(monthIndex) = -999
		Next

		NStatRDFlag = 0
		zonalmean_rd()

	End Sub

End Module
