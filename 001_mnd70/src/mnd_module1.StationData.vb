' Looks up one weather station in the station database file and copies its name, position,
' altitude, local/regional flag, zone, reference-period years and a 13-element Param flag array
' into module-level variables that later subroutines read. STyp picks the table and query: 3 or 10
' use mn70_stations, 1 uses DRY_Stations, and 8 uses mn70_tmy3. Any other STyp runs no query and
' leaves every variable unchanged. Any exception closes the connection and is replaced by an
' exception whose message is "101".
Imports System.Data.OleDb
Imports System.Math

Partial Public Module mnd_module1
    '***************************************************************************************
    '****** Parameters are read from data bases
    '***************************************************************************************   
    '
    '                    subroutine  read_wmonr_module1
    '
    '*** This subroutine reads the data of the selected station from the MS-ACCESS station data base (stn2010.mdb) and gives then
    ' the information to the next subroutines
    'Uses query SELECT * FROM mn70_stations WHERE [wmonr]=SIndex 

    ' it is for the GUI application 
    Friend Sub read_wmonr_module1()
        Dim quelle, snamse, breglong As String
        Dim cmnd As OleDbCommand
        Dim dbconeflex As OleDbConnection
        Dim dbpath As String
        Dim strconne As String
        '
        If userdir = "" Then
            ' The fallback is written into the shared userdir, so later calls also see datadir.
            userdir = datadir
        End If
        ' No separator is added here, so userdir must end with one; for example "C:\data\" gives
        ' "C:\data\stn2010.mdb".
        dbpath = userdir & "stn2010.mdb"
        strconne = "Provider=Microsoft.Jet.OleDb.4.0;Data Source=" & dbpath
        dbconeflex = New OleDbConnection(strconne)
        quelle = ""                                                                      ' DWD stations
        Try
            ' SIndex goes into the SQL unquoted, so it must be numeric. The STypdb filter stops a
            ' row of another type that shares the same wmonr from being picked.
            If STyp = 3 Or STyp = 10 Then
                quelle = "SELECT * FROM mn70_stations WHERE [wmonr] = " & SIndex & " and ([STypdb] = 3 or [STypdb] = 10)"
                dbconeflex.Open()
                cmnd = New OleDbCommand(quelle, dbconeflex)
                Dim dboocom As OleDbDataReader = cmnd.ExecuteReader()
                ' Every matching row is read in turn, so with duplicates the last row's values
                ' win. With no match, the previous values stay in place.
                Do While dboocom.Read
                    SName = dboocom("snamedb")                                           ' Stationsname
                    latitude = dboocom("lat")                                            ' geografische Breite
                    longitude = dboocom("lon")                                           ' geografische Laenge 
                    altitude = dboocom("alt")                                            ' Stationshoehe  
                    lokalProv = dboocom("lokaldb")                                       ' lokal/regional             
                    ' Only this table has its stored zone negated; the other two branches copy
                    ' izzonedb as stored.
                    IZzoneProv = -dboocom("izzonedb")                                     ' IZzone
                    ' A nonzero Period_Adaption ignores the stored years and forces the fixed
                    ' 2000–2009 period.
                    If Period_Adaption = 0 Then
                        'Basis stations by DWD
                        beginnPT = dboocom("tyearbeg")                                   ' beginnPT= beginning year   - dwd year 
                        endPT = dboocom("tyearend")                                       ' endPT=end year             - dwd Jahr
                    Else
                        ' new period by DWD
                        beginnPT = 2000
                        endPT = 2009
                    End If
                    ' Period_AdaptionR chooses between the two stored year ranges g1 and g2 for
                    ' beginnPG/endPG.
                    If Period_AdaptionR = 0 Then
                        beginnPG = dboocom("g1yearbeg")                                   ' beginnPG= beginning year
                        endPG = dboocom("g1yearend")
                    Else
                        beginnPG = dboocom("g2yearbeg")                                   ' beginnPG= beginning year
                        endPG = dboocom("g2yearend")
                    End If
                    ' Because of the query filter, STyp can only come back as 3 or 10.
                    STyp = dboocom("STypdb")
                    ' Each Param slot is a flag read from a yn_ column. Slots 8 to 12 take the
                    ' second columns of ta, gh, ff, rr and td, and slots 0 to 7 take the first
                    ' ones.
                    Param(0) = dboocom("yn_ta1")                                       ' ta = daily mean temperature
                    Param(1) = dboocom("yn_gh1")
                    Param(2) = dboocom("yn_ff1")                                       ' ff = daily mean wind speed
                    Param(3) = dboocom("yn_dd")                                          ' dd = daily mean wind direction
                    Param(4) = dboocom("yn_rr1")                                       ' rr = daily precipitation total
                    Param(5) = dboocom("yn_sd")                                          ' sd = daily total hours of sunshine
                    Param(6) = dboocom("yn_td1")                                       ' td = daily mean dew/frost point
                    Param(7) = dboocom("yn_rd")
                    Param(8) = dboocom("yn_ta2")
                    Param(9) = dboocom("yn_gh2")
                    Param(10) = dboocom("yn_ff2")
                    Param(11) = dboocom("yn_rr2")
                    Param(12) = dboocom("yn_td2")
                Loop
                dbconeflex.Close()
            Else
                If STyp = 1 Then                                                             'evaporation stations
                    ' This table is keyed by SIndexdb instead of wmonr, and the query has no type
                    ' filter.
                    quelle = "SELECT * FROM DRY_Stations WHERE [SIndexdb] = " & SIndex
                    dbconeflex.Open()
                    cmnd = New OleDbCommand(quelle, dbconeflex)
                    Dim dboocom As OleDbDataReader = cmnd.ExecuteReader()
                    Do While dboocom.Read
                        SName = dboocom("snamedb")
                        latitude = dboocom("lat")
                        longitude = dboocom("lon")
                        altitude = dboocom("alt")
                        lokalProv = dboocom("lokaldb")
                        IZzoneProv = dboocom("izzonedb")
                        SKuerzel = dboocom("Skuerzeldb")
                        ' The first and last four characters of MetBasdb become the start and end
                        ' years, converted implicitly to numbers. For example, "1961-1990" gives
                        ' 1961 and 1990. The T and G periods get the same range.
                        beginnPT = Left(dboocom("MetBasdb"), 4)
                        endPT = Right(dboocom("MetBasdb"), 4)
                        beginnPG = Left(dboocom("MetBasdb"), 4)
                        endPG = Right(dboocom("MetBasdb"), 4)
                        ' The end year picks one of two flag sets. An end year of 1990 sets slots
                        ' 0, 1, 2 and 6 to 1 and slots 8 to 12 to 0. An end year of 2005 clears 0,
                        ' 1, 2 and 6 and sets 8, 9, 10 and 12.
                        If endPT < 1995 Then
                            Param(0) = 1
                            Param(1) = 1                                               'old period, i.e grh computed , (ta repaired)
                            Param(2) = 1
                            Param(4) = 0
                            Param(6) = 1                                               'OLD PERIOD
                            Param(8) = 0
                            Param(9) = 0
                            Param(10) = 0
                            Param(11) = 0
                            Param(12) = 0
                        Else
                            Param(0) = 0                                               ' new period, i.e grh not computed, (ta not repaired)
                            Param(1) = 0
                            Param(2) = 0
                            Param(4) = 0
                            Param(6) = 0                                               'NEW PERIOD
                            Param(8) = 1
                            Param(9) = 1
                            Param(10) = 1
                            Param(11) = 0
                            Param(12) = 1
                        End If
                        ' Slots 3, 5 and 7 do not depend on the end year.
                        Param(3) = 1                                                    'dd & ff are computed or interpoled
                        Param(5) = 0
                        Param(7) = 0
                    Loop
                    dbconeflex.Close()
                Else
                    ' TMY3 rows supply only name, position, altitude and zone. The period is fixed
                    ' at 1991–2005, lokalProv is 0, and the flags match the new-period set of the
                    ' evaporation branch except for slot 3.
                    If STyp = 8 Then                                                ' TMY3 stations
                        ' Appending "" adds nothing to the query text.
                        quelle = "SELECT * FROM mn70_tmy3 WHERE [wmonr] = " & SIndex & ""
                        dbconeflex.Open()
                        cmnd = New OleDbCommand(quelle, dbconeflex)
                        Dim dboocom As OleDbDataReader = cmnd.ExecuteReader()
                        Do While dboocom.Read
                            SName = dboocom("snamedb")                                  ' Stationsname
                            latitude = dboocom("lat")                                   ' geografische Breite
                            longitude = dboocom("lon")                                  ' geografische Laenge 
                            altitude = dboocom("alt")                                   ' Stationshoehe 
                            lokalProv = 0                                               ' lokal/regional             
                            IZzoneProv = dboocom("izzonedb")                            ' IZzone
                            beginnPT = 1991                                             ' beginnPT= beginning year
                            endPT = 2005                                                ' endPT=end year
                            beginnPG = 1991
                            endPG = 2005
                            Param(0) = 0
                            Param(1) = 0
                            Param(2) = 0
                            Param(3) = 1
                            Param(4) = 0
                            Param(5) = 0
                            Param(6) = 0
                            Param(7) = 0
                            Param(8) = 1
                            Param(9) = 1
                            Param(10) = 1
                            Param(11) = 0
                            Param(12) = 1
                        Loop
                        dbconeflex.Close()
                    End If
                End If
            End If
        Catch ex As Exception
            ' The original message is kept only in the local snamse, so callers see just "101".
            snamse = ex.Message
            ' Close is called even when the failure happened before Open; closing an
            ' OleDbConnection that is not open does not throw.
            dbconeflex.Close()
            Throw New Exception("101")
        End Try
    End Sub
    '
End Module
