Option Strict Off
Option Explicit On
Imports System.Math

''' <summary>
''' Tilt models selected by Tilt_model (0 Perez, 1 Hay, 2 Gueymard, 3 Skartveit).
''' </summary>
Friend Enum Model As Short
    Perez = 0
    Hay = 1
    Gueymard = 2
    Skartveit = 3
End Enum

''' <summary>
''' Beam/diffuse split models selected by diffuse_model (0 DirInt2, 1 Dir_aus, 2 dirskart).
''' </summary>
Friend Enum Diffuse As Short
    Engerer = 0
    Erbs = 1
    Skartveit = 2
End Enum

''' <summary>
''' Sun: calendar, solar geometry and clear-sky irradiance for the generator.
''' Times are local standard time in hours (time zone IZZone, east positive); angles are radians
''' unless a name says degrees. The azimuth Azs counts from south, west positive, as the plane
''' azimuth flazi. SetDay (or Declination) fixes the day, Sonnenwinkel/SetHour the hour; both
''' write the shared values of globaldefinitions (sinhs, hs, cosHs, Zs, Azs, ws, am, sunpart, ts).
''' Clear sky follows the ESRA model with the Linke turbidity of the day (tl_daily).
''' </summary>
Module Sonne

    Private ReadOnly MonthDays() As Short = {31, 28, 31, 30, 31, 30, 31, 31, 30, 31, 30, 31}
    Private Year As Short = 2005
    Private DayNr As Short
    Private SinDecDay, CosDecDay As Double
    Private EoTHours As Double

    '------------------------------------------------------------------ calendar

    ''' <summary>
    ''' Days of month m (0 = January); February has 29 days when sy marks a leap year. m = 12
    ''' gives the days of the year.
    ''' </summary>
    Public Function DaysPerMonth(ByVal m As Integer) As Short
        If m >= 12 Then Return CShort(365 + sy(2))
        If m = 1 Then Return MonthDays(1) + sy(2)
        Return MonthDays(m)
    End Function

    ''' <summary>
    ''' Fills tnr(month 1..13, leap 0/1) with the day of the year (0-based) on which each month
    ''' starts; tnr(13, x) is the length of the year.
    ''' </summary>
    Public Sub DayNrofMonth_dll()
        For leap As Short = 0 To 1
            tnr(1, leap) = 0
            For m As Short = 1 To 12
                tnr(m + 1, leap) = CShort(tnr(m, leap) + MonthDays(m - 1) + IIf(m = 2, leap, 0))
            Next m
        Next leap
    End Sub

    ''' <summary>
    ''' Month names: monname (0-11, 12 the year, 13 the header column), monname1 (0-11, 12 the
    ''' year), monname2 the two-digit month numbers used in the names of the monthly data files.
    ''' </summary>
    Public Sub Monatsname_dll()
        For m As Short = 0 To 11
            monname(m) = Globalization.CultureInfo.InvariantCulture.DateTimeFormat.AbbreviatedMonthNames(m)
            monname1(m) = Globalization.CultureInfo.InvariantCulture.DateTimeFormat.MonthNames(m)
            monname2(m) = Format(m + 1, "00")
        Next m
        monname(12) = "Year"
        monname1(12) = "Year"
        monname2(12) = "13"
        monname(13) = "Month"
    End Sub

    Public Sub SetYear(ByVal yearNr As Short)
        Year = yearNr
    End Sub

    ''' <summary>
    ''' Takes the site (latitude, longitude) into latrad, lonrad, sinphi, cosphi and tanphi.
    ''' </summary>
    Public Sub SetLocation()
        latrad = latitude * DGTORD
        lonrad = longitude * DGTORD
        sinphi = Sin(latrad)
        cosphi = Cos(latrad)
        tanphi = Tan(latrad)
    End Sub

    '------------------------------------------------------------------ day

    ''' <summary>
    ''' Extraterrestrial normal irradiance (W/m2) on day dofy (0-based), from the solar constant SK
    ''' and the Earth's orbit.
    ''' </summary>
    Public Function I0(ByVal dofy As Integer) As Single
        Return CSng(SK * (1 + 0.0334 * Cos(RDPERDAY * (dofy + 1) - 0.048869)))
    End Function

    ''' <summary>
    ''' Declination and equation of time (Spencer) of day dofy; sets sindec, cosdec, CosPhiSinDec
    ''' and sinPhicosDec for the following Sonnenwinkel calls.
    ''' </summary>
    Public Sub Declination(ByVal dofy As Integer)
        Dim g As Double = TWOPI * dofy / 365.0
        Dim dec As Double = 0.006918 - 0.399912 * Cos(g) + 0.070257 * Sin(g) - 0.006758 * Cos(2 * g) _
            + 0.000907 * Sin(2 * g) - 0.002697 * Cos(3 * g) + 0.00148 * Sin(3 * g)
        EoTHours = 229.18 * (0.000075 + 0.001868 * Cos(g) - 0.032077 * Sin(g) - 0.014615 * Cos(2 * g) _
            - 0.040849 * Sin(2 * g)) / 60.0
        DayNr = CShort(Max(0, Min(365, dofy)))
        If cosphi = 0 And sinphi = 0 Then SetLocation()
        SinDecDay = Sin(dec)
        CosDecDay = Cos(dec)
        sindec = CSng(SinDecDay)
        cosdec = CSng(CosDecDay)
        CosPhiSinDec = CSng(cosphi * SinDecDay)
        sinPhicosDec = CSng(sinphi * CosDecDay)
    End Sub

    Public Sub SetDay(ByVal dofy As Integer)
        Declination(dofy)
    End Sub

    ''' <summary>
    ''' Sunset hour angle of the current day (0 in polar night, pi in polar day).
    ''' </summary>
    Public Function Wss() As Single
        Dim c As Double = -tanphi * SinDecDay / CosDecDay
        If c >= 1 Then Return 0
        If c <= -1 Then Return CSng(PI)
        Return CSng(Acos(c))
    End Function

    ''' <summary>
    ''' Solar time in hours of a standard time.
    ''' </summary>
    Private Function SolarTime(ByVal stdHour As Double) As Double
        Return stdHour + longitude / 15.0 - IZZone + EoTHours
    End Function

    '------------------------------------------------------------------ hour

    ''' <summary>
    ''' Sun position. With hourMean False at the instant Stunde; with hourMean True for hour Stunde
    ''' of the day, the interval centred on Stunde + 1 + IZRS: sunpart is the part of it with the
    ''' sun above the horizon, and the position is taken at the middle of that part. ts is the
    ''' centre of the interval.
    ''' </summary>
    Public Sub Sonnenwinkel(ByVal Stunde As Single, ByVal hourMean As Boolean)
        Dim t As Double = Stunde
        If hourMean Then
            Dim mid As Double = Stunde + 1 + IZRS
            ts = CSng(mid)
            Dim wsH As Double = Wss() * 12 / PI
            Dim noon As Double = mid - (SolarTime(mid) - 12)
            Dim a As Double = Max(mid - 0.5, noon - wsH)
            Dim b As Double = Min(mid + 0.5, noon + wsH)
            If b > a Then
                sunpart = CSng(b - a)
                t = (a + b) / 2
            Else
                sunpart = 0
                t = mid
            End If
        Else
            ts = Stunde
        End If
        ws = CSng((SolarTime(t) - 12) * PI / 12)
        Dim sh As Double = sinphi * SinDecDay + cosphi * CosDecDay * Cos(ws)
        sh = Max(-1, Min(1, sh))
        sinhs = CSng(sh)
        hs = CSng(Asin(sh))
        cosHs = CSng(Cos(hs))
        Zs = CSng(PI / 2 - hs)
        If Not hourMean Then sunpart = IIf(sh > 0, 1, 0)
        Dim ca As Double = -1
        If cosHs > 0 Then ca = (sinPhicosDec * Cos(ws) - CosPhiSinDec) / cosHs
        Azs = CSng(Sign(ws) * Acos(Max(-1, Min(1, ca))))
        am = AirMass(sh)
    End Sub

    Public Sub SetHour(ByVal Stunde As Single, ByVal hourMean As Boolean)
        Sonnenwinkel(Stunde, hourMean)
    End Sub

    ''' <summary>
    ''' Relative optical air mass (Kasten and Young) at the site's altitude; the sun at or below the
    ''' horizon counts as at the horizon.
    ''' </summary>
    Private Function AirMass(ByVal sinh As Double) As Single
        Dim hDeg As Double = Max(0, Asin(Max(-1, Min(1, sinh))) * RDTODG)
        Dim sh As Double = Sin(hDeg * DGTORD)
        Return CSng(Exp(-Max(0, altitude) / 8434.5) / (sh + 0.50572 * (hDeg + 6.07995) ^ -1.6364))
    End Function

    '------------------------------------------------------------------ plane

    ''' <summary>
    ''' Orientation of the receiving plane in degrees (tilt from horizontal, azimuth from south,
    ''' west positive) with its isotropic sky and ground view factors rdiso and rriso.
    ''' </summary>
    Public Sub SetPlane(ByVal tiltDeg As Single, ByVal aziDeg As Single)
        flazi = aziDeg * DGTORD
        sinflneig = CSng(Sin(tiltDeg * DGTORD))
        cosflneig = CSng(Cos(tiltDeg * DGTORD))
        rdiso = (1 + cosflneig) / 2
        rriso = (1 - cosflneig) / 2
    End Sub

    Public Sub InitTilt()
        SetPlane(FlNeigDeg, FlAziDeg)
    End Sub

    ''' <summary>
    ''' Ground albedo per day: Fix_Albedo when given, else 0.2, or 0.6 on days with snow cover.
    ''' </summary>
    Public Sub SetAlbedoN()
        Dim n As Integer
        For m As Short = 0 To 11
            For dm As Short = 0 To DaysPerMonth(m) - 1
                Dim dy As Integer = dm + tnr(m + 1, sy(m + 1))
                If Fix_Albedo >= 0 Then
                    rhody(dy) = Fix_Albedo
                ElseIf snt(Min(n + 12, 8784)) > 0 Then
                    rhody(dy) = 0.6
                Else
                    rhody(dy) = 0.2
                End If
                n += 24
            Next dm
        Next m
    End Sub

    '------------------------------------------------------------------ clear sky

    ''' <summary>
    ''' Clear-sky (ESRA) beam normal irradiance for the sun height sinh on the current day, with a
    ''' turbidity lowered by a fifth: the largest beam to be expected.
    ''' </summary>
    Public Function Beam_max(ByVal sinh As Single) As Single
        If sinh <= 0 Then Return 0
        Return EsraBeam(sinh, 0.8 * DayTurbidity())
    End Function

    ''' <summary>
    ''' Largest beam normal irradiance for an hour with global gh, sun height sinh and the clear-sky
    ''' global gcs and diffuse gdf of that hour: 1.3 times the clear-sky beam, at most all of gh.
    ''' </summary>
    Public Function Beam_max2(ByVal gh As Single, ByVal sinh As Single, ByVal gcs As Single, ByVal gdf As Single) As Single
        If sinh <= 0 Then Return 0
        Return CSng(Max(0, Min(gh, 1.3 * (gcs - gdf))) / sinh)
    End Function

    Private Function DayTurbidity() As Double
        If tl_daily(DayNr) > 0 Then Return tl_daily(DayNr)
        If tli(12) > 0 Then Return tli(12)
        Return 3
    End Function

    Private Function EsraBeam(ByVal sinh As Double, ByVal tl As Double) As Single
        Dim m As Double = AirMass(sinh)
        Dim dr As Double
        If m <= 20 Then
            dr = 1 / (6.6296 + 1.7513 * m - 0.1202 * m ^ 2 + 0.0065 * m ^ 3 - 0.00013 * m ^ 4)
        Else
            dr = 1 / (10.4 + 0.718 * m)
        End If
        Return CSng(I0(DayNr) * Exp(-0.8662 * tl * m * dr))
    End Function

    Private Function EsraDiffuse(ByVal sinh As Double, ByVal tl As Double) As Single
        Dim trd As Double = -0.015843 + 0.030543 * tl + 0.0003797 * tl ^ 2
        Dim a0 As Double = 0.26463 - 0.061581 * tl + 0.0031408 * tl ^ 2
        If a0 * trd < 0.002 Then a0 = 0.002 / trd
        Dim a1 As Double = 2.0402 + 0.018945 * tl - 0.011161 * tl ^ 2
        Dim a2 As Double = -1.3025 + 0.039231 * tl + 0.0085079 * tl ^ 2
        Return CSng(Max(0, I0(DayNr) * trd * (a0 + a1 * sinh + a2 * sinh ^ 2)))
    End Function

    ''' <summary>
    ''' Daily values for the clear-sky models: tl_daily from the monthly turbidities tli (linear
    ''' between mid-months) and ghexdy, the daily mean extraterrestrial horizontal irradiance.
    ''' </summary>
    Public Sub SetMeteo()
        For dy As Integer = 0 To 365
            Dim pos As Double = (dy + 0.5) / 365.0 * 12 - 0.5
            Dim m0 As Integer = CInt(Floor(pos))
            Dim f As Double = pos - m0
            Dim t0 As Single = tli((m0 + 12) Mod 12)
            Dim t1 As Single = tli((m0 + 13) Mod 12)
            If t0 <= 0 Then t0 = 3
            If t1 <= 0 Then t1 = 3
            tl_daily(dy) = CSng(t0 + (t1 - t0) * f)
            ghexdy(dy) = DailyExtraterrestrial(dy, latitude)
        Next dy
    End Sub

    ''' <summary>
    ''' Daily mean extraterrestrial irradiance on the horizontal (W/m2) at latitude latDeg.
    ''' </summary>
    Private Function DailyExtraterrestrial(ByVal dofy As Integer, ByVal latDeg As Single) As Single
        Dim g As Double = TWOPI * dofy / 365.0
        Dim dec As Double = 0.006918 - 0.399912 * Cos(g) + 0.070257 * Sin(g) - 0.006758 * Cos(2 * g) _
            + 0.000907 * Sin(2 * g) - 0.002697 * Cos(3 * g) + 0.00148 * Sin(3 * g)
        Dim phi As Double = latDeg * DGTORD
        Dim c As Double = -Tan(phi) * Tan(dec)
        Dim w As Double = IIf(c >= 1, 0, IIf(c <= -1, PI, Acos(Max(-1, Min(1, c)))))
        Return CSng(I0(dofy) / PI * (Cos(phi) * Cos(dec) * Sin(w) + w * Sin(phi) * Sin(dec)))
    End Function

    ''' <summary>
    ''' Mean extraterrestrial horizontal irradiance (W/m2) of month mon (0 = January) at latDeg.
    ''' </summary>
    Public Function GetGhex(ByVal mon As Integer, ByVal latDeg As Single, ByVal lonDeg As Single) As Single
        Dim first As Integer = tnr(mon + 1, 0)
        Dim sum As Double
        For dm As Integer = 0 To MonthDays(mon) - 1
            sum += DailyExtraterrestrial(first + dm, latDeg)
        Next dm
        Return CSng(sum / MonthDays(mon))
    End Function

    ''' <summary>
    ''' Clear-sky hourly global Gcs and diffuse gdif for every day, with GHmaxDy their daily mean.
    ''' With withHorizon the beam counts only while the sun stands above the horizon profile.
    ''' </summary>
    Private Sub ClearSky(ByVal tlFactor As Double, ByVal withHorizon As Boolean)
        If tl_daily(0) <= 0 Then SetMeteo()
        For dy As Integer = 0 To 365
            SetDay(dy)
            Dim tl As Double = tlFactor * tl_daily(dy)
            Dim sum As Double = 0
            For h As Short = 0 To 23
                Sonnenwinkel(h, True)
                If sinhs > 0 And sunpart > 0 Then
                    Dim beamPart As Double = sunpart
                    If withHorizon And HorPt > 0 Then beamPart = horizont.SunShine(ts, dy)
                    Dim dif As Double = EsraDiffuse(sinhs, tl) * sunpart
                    gdif(dy, h) = CSng(dif)
                    Gcs(dy, h) = CSng(EsraBeam(sinhs, tl) * sinhs * beamPart + dif)
                Else
                    gdif(dy, h) = 0
                    Gcs(dy, h) = 0
                End If
                sum += Gcs(dy, h)
            Next h
            GHmaxDy(dy) = CSng(sum / 24)
        Next dy
    End Sub

    ''' <summary>
    ''' Clear sky of each day with the horizon profile (when one is loaded).
    ''' </summary>
    Public Sub GHmaxHideEsra()
        ClearSky(1.0, SHF)
    End Sub

    ''' <summary>
    ''' Largest clear sky of each day: turbidity lowered by a fifth, horizon profile included.
    ''' </summary>
    Public Sub GHmaxMaxEsra2()
        ClearSky(0.8, SHF)
    End Sub

    ''' <summary>
    ''' Clear sky of each day on the free horizon.
    ''' </summary>
    Public Sub GHmaxMain()
        ClearSky(1.0, False)
    End Sub

    ''' <summary>
    ''' Sunrise and sunset over the horizon profile: for each day the standard times at which the
    ''' sun crosses the profile (SAU, ascending, first a rise) and their count AnzSAu.
    ''' </summary>
    Public Sub TaSaSu()
        Const steps As Integer = 24 * 30
        For dy As Integer = 0 To 365
            SetDay(dy)
            Dim n As Integer = 0
            Dim above As Boolean = False
            For k As Integer = 0 To steps
                Dim t As Single = CSng(k * 24.0 / steps)
                Sonnenwinkel(t, False)
                Dim nowAbove As Boolean = hs > horizont.Hor_To_Azi(Azs)
                If nowAbove <> above And n < 30 Then
                    SAU(n, dy) = IIf(k = 0, 0, t - 12.0F / steps)
                    n += 1
                    above = nowAbove
                End If
            Next k
            AnzSAu(dy) = n
        Next dy
    End Sub

    '------------------------------------------------------------------ UV

    ''' <summary>
    ''' Clear-sky UVA (315-400 nm): global 5.5 % of the clear-sky global, diffuse from the
    ''' clear-sky diffuse share raised for the short wavelengths; daily means in gcuvad/dcuvad.
    ''' </summary>
    Public Sub UVA_c()
        ClearSkyUV(0.055, 1.0, gcuva, dcuva, gcuvad, dcuvad)
    End Sub

    ''' <summary>
    ''' Clear-sky UVB (280-315 nm) and erythemal UV: their share of the clear-sky global grows with
    ''' the sun height (shorter ozone path); daily means in gcuvbd/dcuvbd and gcuved/dcuved.
    ''' </summary>
    Public Sub UVB_c()
        ClearSkyUV(0.0025, 2.0, gcuvb, dcuvb, gcuvbd, dcuvbd)
        ClearSkyUV(0.00025, 2.0, gcuve, dcuve, gcuved, dcuved)
    End Sub

    Private Sub ClearSkyUV(ByVal share As Double, ByVal heightExp As Double, ByVal g(,) As Single, ByVal dif(,) As Single, ByVal gd() As Single, ByVal dd() As Single)
        For dy As Integer = 0 To 365
            SetDay(dy)
            Dim sg, sd As Double
            For h As Short = 0 To 23
                Sonnenwinkel(h, True)
                If Gcs(dy, h) > 0 And sinhs > 0 Then
                    g(dy, h) = CSng(share * Gcs(dy, h) * sinhs ^ (heightExp - 1))
                    dif(dy, h) = CSng(g(dy, h) * Min(1, 0.4 + 1.5 * gdif(dy, h) / Gcs(dy, h)))
                Else
                    g(dy, h) = 0
                    dif(dy, h) = 0
                End If
                sg += g(dy, h)
                sd += dif(dy, h)
            Next h
            gd(dy) = CSng(sg / 24)
            dd(dy) = CSng(sd / 24)
        Next dy
    End Sub

    ''' <summary>
    ''' All-sky UV: the clear-sky values times the hour's cloud modification Gh/Gcs (diffuse parts
    ''' less damped than the beam); guvi is the UV index (erythemal W/m2 times 40).
    ''' </summary>
    Public Sub UV_allsky()
        For dy As Integer = 0 To 365
            Dim sa, sb, se, si As Double
            For h As Short = 0 To 23
                Dim cmf As Double = 0
                If Gcs(dy, h) > 0 Then cmf = Max(0, Min(1.2, Gh(dy, h) / Gcs(dy, h)))
                Dim cmfd As Double = Sqrt(cmf)
                guva(dy, h) = CSng(cmf * (gcuva(dy, h) - dcuva(dy, h)) + cmfd * dcuva(dy, h))
                duva(dy, h) = CSng(cmfd * dcuva(dy, h))
                guvb(dy, h) = CSng(cmf * (gcuvb(dy, h) - dcuvb(dy, h)) + cmfd * dcuvb(dy, h))
                duvb(dy, h) = CSng(cmfd * dcuvb(dy, h))
                guve(dy, h) = CSng(cmf * (gcuve(dy, h) - dcuve(dy, h)) + cmfd * dcuve(dy, h))
                duve(dy, h) = CSng(cmfd * dcuve(dy, h))
                guvi(dy, h) = guve(dy, h) * 40
                duvi(dy, h) = duve(dy, h) * 40
                sa += guva(dy, h) : sb += guvb(dy, h) : se += guve(dy, h) : si += guvi(dy, h)
            Next h
            guvad(dy) = CSng(sa / 24) : guvbd(dy) = CSng(sb / 24) : guved(dy) = CSng(se / 24) : Guvid(dy) = CSng(si / 24)
        Next dy
    End Sub

    ''' <summary>
    ''' All-sky UV onto the plane of InitTilt (isotropic sky, ground albedo rhouva or rhody).
    ''' </summary>
    Public Sub Tilt_UVallsky()
        For dy As Integer = 0 To 365
            SetDay(dy)
            Dim rho As Single = IIf(rhouva(dy) > 0, rhouva(dy), rhody(dy))
            For h As Short = 0 To 23
                Sonnenwinkel(h, True)
                Dim rb As Double = 0
                If sinhs > 0.05 Then rb = Max(0, sinhs * cosflneig + cosHs * sinflneig * Cos(Azs - flazi)) / sinhs
                guva(dy, h) = TiltUV(guva(dy, h), duva(dy, h), rb, rho)
                guvb(dy, h) = TiltUV(guvb(dy, h), duvb(dy, h), rb, rho)
                guve(dy, h) = TiltUV(guve(dy, h), duve(dy, h), rb, rho)
                guvi(dy, h) = guve(dy, h) * 40
            Next h
        Next dy
    End Sub

    Private Function TiltUV(ByVal g As Single, ByVal dif As Single, ByVal rb As Double, ByVal rho As Single) As Single
        Return CSng((g - dif) * rb + dif * rdiso + g * rho * rriso)
    End Function

End Module
