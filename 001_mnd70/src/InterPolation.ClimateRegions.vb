' Turns map coordinates into region numbers read from the raster file SRegRast.rdm, and builds a
' radiation-zone label. SRegion and GRegion convert an x/y coordinate into a record (row) and
' column of that file, then read one row of 72 Short values. GRegion returns the raw cell value.
' SRegion falls back to a nearby cell when the value is zero and then groups the result into 11
' regions. Both also store their result in the shared globals of globaldefinitions.
Imports System.Data.OleDb
Imports System.Math


Partial Module InterPolation


#Region "Interpolationen"

    Public Function SRegion(ByVal datadirX As String, ByVal lakox1 As Single, ByVal lakoy1 As Single) As Short
        Static r() As Short = New Short(71) {}
        globaldefinitions.MNReg = 1
        Dim datei1, jnr, inr
        '----Kleine Region-----
        jnr = 45 - Int((lakoy1 - 75) / 5)
        inr = Int((lakox1 - 480) / 5)
        datei1 = FreeFile()
        ' A record length of 144 bytes holds exactly the 72 two-byte Short values of one row, so
        ' reading record jnr fills r.
        FileOpen(datei1, datadirX & "SRegRast.rdm", OpenMode.Random, OpenAccess.Read, , 144)
        FileGet(datei1, r, jnr)
        FileClose(datei1)
        globaldefinitions.MNReg = r(inr)
        '-------Isola 11.08.2005-------
        If (globaldefinitions.MNReg = 0) AndAlso ((inr >= 0) And (inr <= 71)) Then
            If r(inr) >= 0 Then
                globaldefinitions.MNReg = r(inr)
                If globaldefinitions.MNReg = 0 Then
                    ' A zero cell borrows the value two columns to the left; when that column is
                    ' outside 0..71 the region becomes 1.
                    If (inr - 2 >= 0) And (inr - 2 <= 71) Then
                        If (r((inr - 2)) > 0) Then
                            globaldefinitions.MNReg = r(inr - 2)
                            If globaldefinitions.MNReg = 0 Then
                                globaldefinitions.MNReg = 1
                            End If
                        End If
                    Else
                        globaldefinitions.MNReg = 1
                    End If
                End If
            Else
                globaldefinitions.MNReg = 1
            End If
        End If
        '------------------------------

        'Zuordnung zu 15 Regionen (77.05.2003)
        Dim ir
        ir = 1
        ' Raw values 1 to 16 are grouped into 11 regions; any other value, including 0, stays 1
        ' through the default ir = 1.
        Select Case globaldefinitions.MNReg
            Case 1 : ir = 1 'Anpoldern in A1 notwendig
            Case 2 : ir = 1 'Anpoldern in A1 notwendig
            Case 3 : ir = 2
            Case 4 : ir = 3
            Case 5 : ir = 4
            Case 6 : ir = 5
            Case 7 : ir = 4 'Anpoldern in A2 notwendig
            Case 8 : ir = 6
            Case 9 : ir = 6
            Case 10 : ir = 7
            Case 11 : ir = 8
            Case 12 : ir = 8
            Case 13 : ir = 9
            Case 14 : ir = 9
            Case 15 : ir = 10
            Case 16 : ir = 11
        End Select
        globaldefinitions.MNReg = CShort(ir)
        '-----------------------------------------        
        SRegion = globaldefinitions.MNReg
    End Function

    Public Function GRegion(ByVal datadirX As String, ByVal lakox1 As Single, ByVal lakoy1 As Single) As Short
        Static r() As Short = New Short(71) {}
        globaldefinitions.Grossregion = 1
        Dim datei1, jnr, inr
        '----Kleine Region-----
        jnr = 45 - Int((lakoy1 - 75) / 5)
        inr = Int((lakox1 - 480) / 5)
        datei1 = FreeFile()
        FileOpen(datei1, datadirX & "SRegRast.rdm", OpenMode.Random, OpenAccess.Read, , 144)
        FileGet(datei1, r, jnr)
        FileClose(datei1)
        ' Unlike SRegion, the raw cell value is returned without the zero fallback or regrouping.
        globaldefinitions.Grossregion = r(inr)
        GRegion = globaldefinitions.Grossregion
    End Function

    Public Function SetClimZone(ByVal Region) As String
        ' The hundreds digit picks the Roman numeral and the remainder is appended, e.g. Region
        ' 312 gives "III, 12"; values below 100 give the fixed "III, 3".
        Dim inr = Int(Region / 100)
        If (inr = 0) Then
            globaldefinitions.Prn_Strahlungsregion = "III, 3"
        ElseIf (inr = 1) Then
            globaldefinitions.Prn_Strahlungsregion = "I, "
        ElseIf (inr = 2) Then
            globaldefinitions.Prn_Strahlungsregion = "II, "
        ElseIf (inr = 3) Then
            globaldefinitions.Prn_Strahlungsregion = "III, "
        ElseIf (inr = 4) Then
            globaldefinitions.Prn_Strahlungsregion = "IV, "
        ElseIf (inr = 5) Then
            globaldefinitions.Prn_Strahlungsregion = "V, "
        End If

        If (Region > 99) Then
            globaldefinitions.Prn_Strahlungsregion += CStr(Region - 100 * Int(Region / 100))
        End If

        SetClimZone = globaldefinitions.Prn_Strahlungsregion
    End Function

#End Region

End Module
