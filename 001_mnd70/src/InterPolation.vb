' Copies the provisional location settings (the ...Prov fields) into the active ones and derives
' the state that later steps depend on. It converts the coordinates, picks regions and station
' references, and calls SetYear, SetLocation and SetMeteo in that order. It then resets every
' monthly input that was not imported to the -999 marker and chooses the period adaptation mode
' from the location type. Import flags decide which arrays keep their values.
Partial Module InterPolation
  Dim ti10n(12), ti10x(12), gh10n(12), gh10x(12), rdyT(55), rdyG(127) As Single
  Dim KaTi As Short
  Dim lokal As Short
  Dim ghminY As Single
  Dim ghmaxY As Single
  Dim timinY As Single
  Dim timaxY As Single
  Dim import_time_diff As Single
  Dim import_time_diff_winter As Single
  Dim import_time_diff_summer As Single
  Dim nearestdist_tt As Single
  Dim nearestdist_gh As Single
  Dim nearestwmo_tt As String
  Dim nearestwmo_gh As String
  Dim ts1 As Short
  Dim ts2 As Short

  Friend Sub set_location_params_dll()
    'Aktuellen Standort einlesen 

    If STyp <> 17 Then STyp = STypProv

    SIndex = SIndexProv

    latrad = latitude * DGTORD
    lonrad = longitude * DGTORD
    If STyp <> 1 Then SKuerzel = Microsoft.VisualBasic.Left(SName, 4)

    ' LaKoX/LaKoY are only computed when NearCH holds and are zero otherwise, so every InOutCH
    ' call below is guarded by NearCH.
    If NearCH(longitude, latitude) Then
      GeoKoord2()
    Else
      LaKoY = 0
      LaKoX = 0
    End If

    ' A type-3 location inside the area becomes type 2 in both the active and the provisional
    ' field, so copying from STypProv again keeps the change.
    If STyp = 3 AndAlso NearCH(longitude, latitude) AndAlso InOutCH(LaKoX, LaKoY, datadir) Then
      STyp = 2
      STypProv = 2
    End If

    For j As Short = 0 To 5
      NearestStationGh(j) = 0
      NearestStationTa(j) = 0
    Next

    Grossregion = GrossregionProv
    lokal = lokalProv
    IZZone = IZzoneProv
    ' The type is copied from STypProv here, keeping the type-17 exemption above.
    If STyp <> 17 Then STyp = STypProv
    dhimp = False
    ' Provisional types 2, 3 and 8 or higher use a fixed -30; types 1 and 4 to 7 keep IZRMProv.
    ' IZRS is IZRM/60, so -30 gives -0.5.
    If (STypProv > 1 And (STypProv < 4 Or STypProv > 7)) Then
      IZRM = -30
    Else
      IZRM = IZRMProv
    End If

    IZRS = IZRM / 60
    SetYear(yearx)
    SetLocation()
    SetMeteo()
    'Max. Globalstrahlung bei hide jeden Tag neu bestimmen
    GHmaxHideEsra()

    ' Type 8 forces imp_dh. Otherwise, imported diffuse values are saved into dhiori, and -999
    ' marks that none exist.
    If imp_dh Or STyp = 8 Then
      If STyp = 8 Then
        imp_dh = True
      Else
        For j As Short = 0 To 11
          dhiori(j) = dhi(j)
        Next
      End If
    Else
      For j As Short = 0 To 11
        dhiori(j) = -999
      Next
    End If
    If NearCH(longitude, latitude) Then
      If InOutCH(LaKoX, LaKoY, datadir) Then
        MNReg = SRegion(datadir, LaKoX, LaKoY)
        Grossregion = GRegion(datadir, LaKoX, LaKoY)
      Else
        MNReg = MNRegion(datadir, latitude, longitude)
      End If
    Else
      MNReg = MNRegion(datadir, latitude, longitude)
    End If
    Prn_Strahlungsregion = SetClimZone(MNReg)
    SHHF = False 'nur temporaer waehrend dry und sma einlesens
    If STyp = 1 Then DRYNummer()
    If STyp = 2 Then SMANummer()

    '***** Temperaturregion und Hoehenstoerung
    KaTi = GetLage(lokal, altitude)
    'Tagesgaenge loeschen, wenn nicht importiert
    For k As Short = 0 To 11
      ' The daily courses are cleared with the -999 marker unless they were imported.
      If Not imp_tdist Then
        tddmin(k) = -999
        tddmax(k) = -999
        thmini(k) = -999
        thmaxi(k) = -999
      End If
    Next
    'SIF und SGF definieren
    SIF = 0
    SGF = False 'Schalter fuer Schnee gefallen und Neuschnee auftragen

    SHF = False
    azmin1 = 90 'prozessinterner gruenlandtemperaturschwellenwert
    azmin2 = 90 'prozessinterner gruenlandtemperaturschwellenwert
    phpp_type = 1
    NStatGhFlag = 99
    NStatTaFlag = 99
    NStatTdFlag = 99
    NStatFFFlag = 99
    NStatRRFlag = 99
    NStatSDFlag = 99
    NStatRDFlag = 99


    ' The loop covers indices 0 to 12. Each array keeps its values only when its import flag is
    ' set, while sdi is always cleared.
    For j As Short = 0 To 12
      If Not imp_gh Then ghi(j) = -999
      If Not imp_ta Then tti(j) = -999
      If Not imp_dh Then dhi(j) = -999
      If Not imp_ff Then ffi(j) = -999
      If Not imp_dd Then ddi(j) = -999
      If Not imp_rr Then rri(j) = -999
      If Not imp_td Then tdi(j) = -999 : rhi(j) = -999
      If Not imp_rd Then rdi(j) = -999
      sdi(j) = -999
    Next
    For j As Short = 0 To 365
      rhody(j) = 0
    Next
    ' Types 6, 7 and 17 use mode 2. Types 2 and 3 already set to mode 2 drop to 0 (R=1), and type
    ' 10 drops to 1. DRY numbers below 23 use 0/0, and type 8 uses 1/1.
    If STyp = 6 Or STyp = 7 Or STyp = 17 Then
      If STyp <> 6 Then
      End If
      Period_Adaption = 2
    ElseIf (STyp = 2 Or STyp = 3 Or STyp = 10) And Period_Adaption = 2 Then
      If STyp = 2 Or STyp = 3 Then Period_Adaption = 0 : Period_AdaptionR = 1 Else Period_Adaption = 1 : Period_AdaptionR = 1
    End If
    If STyp = 1 Then
      If DRYNr < 23 Then
        Period_Adaption = 0
        Period_AdaptionR = 0
      Else
        Period_Adaption = 1
        Period_AdaptionR = 1
      End If
    End If
    If STyp = 8 Then
      Period_Adaption = 1
      Period_AdaptionR = 1
    End If
  End Sub
End Module
