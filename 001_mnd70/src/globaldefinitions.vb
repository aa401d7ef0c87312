' Holds the program-wide state shared by the other modules: constants for angle and day
' conversion, location, sun-geometry and option scalars, and fixed-size arrays for minute, hourly,
' daily and monthly series plus several per-station tables. A VB Module's members are implicitly
' Shared, so there is exactly one copy of each per process, and any code in the program can read
' or overwrite it. Nothing here computes, resets or validates a value, so the order in which
' arrays are filled and read is up to the calling code. Array bounds are fixed literals, and each
' array is allocated once when the module is first used, so resizing means editing the
' declaration. With Option Strict Off, narrowing conversions between these Single, Short, Integer
' and Long fields and late-bound use of Object fields compile without explicit casts.
Option Strict Off
Option Explicit On
Imports System.Threading.Timer
Imports System.Data.OleDb

''' <summary>
''' Being a Module, its members need no qualifier and no instance; every value persists for the
''' lifetime of the process unless code overwrites it.
''' </summary>
Module globaldefinitions

    ' Name: globaldefinitions.vb - Common resources for PHPP-Meteonorm-Interface
    Public Const mdbpw As String = "YOUR_DB_PASSWORD"
    ''' <summary>
    ''' ParamX and ParamS are declared with the literal upper bound 39, which matches this constant
    ''' but is not tied to it, so changing nPar does not resize them.
    ''' </summary>
    Public Const nPar As Short = 39
    Public datadir As String = ""
    ' dateien
    Public outputdir As String ' Ausgabeverzeichnis
    Public horiname As String ' horiz. Profil
    Public CMTabName As String ' Kontrollmeasurements-File
    Public Const printFilename As String = "montemp.prn" ' template file
    Public userdir As String ' userdir
    Public tempdir As String
    Public userformatfile As String   'file for the user defined format

    Public errorcode As Short
    Public LoginSucceeded As Boolean
    Public password As String

    ''' <summary>
    ''' In VB.NET a trailing As clause applies to every name in the list, so all five fields are
    ''' Single; the same holds for every multi-name declaration below.
    ''' </summary>
    Public latitude, latrad, longitude, lonrad, altitude As Single
    Public LaKoX, LaKoY As Single
    Public Const SK As Integer = 1366
    ''' <summary>
    ''' Equals pi/180 to seven significant digits; for example 45 degrees times 0.01745329 gives
    ''' about 0.785398 radians.
    ''' </summary>
    Public Const DGTORD As Double = 0.01745329
    ''' <summary>
    ''' Equals 180/pi, the inverse of DGTORD; the product of the two constants is about 0.99999999,
    ''' so a round trip between degrees and radians loses only a tiny amount.
    ''' </summary>
    Public Const RDTODG As Double = 57.29577951
    ''' <summary>
    ''' Equals TWOPI divided by 365.25 (6.283185307 / 365.25 ≈ 0.0172024), the angle in radians that
    ''' one day advances through a full annual cycle.
    ''' </summary>
    Public Const RDPERDAY As Double = 0.017202424
    Public Const TWOPI As Double = 6.283185307179586
    ''' <summary>
    ''' Twelve Single scalars held at module level, so one routine's value stays visible to, and can
    ''' be overwritten by, any other routine until it is recomputed.
    ''' </summary>
    Public Equinox, sinhs, d, ws, am, CosPhiSinDec, sinPhicosDec, cosHs, Azs, Zs, sunpart, TL_reduction_factor As Single
    Public STyp As Short
    Public STypProv As Short
    Public WorldPart As Short
    Public MapFlag, Language, Formattyp As Short
    Public azmin1 As Single
    Public azmin2 As Single
    Public SHFGT5 As Boolean  ' for ellimination of SHF
    Public SHF As Boolean
    Public shfgt15 As Boolean
    Public NotPossFlag As Short
    Public SIF As Short
    Public SGF As Boolean
    Public SHHF As Boolean  ' Selection of heating hours series
    Public SHHIF As Boolean
    Public Period_Adaption, Period_AdaptionR As Short
    Public GhMaxF As Boolean
    Public Fix_Albedo As Single
    ''' <summary>
    ''' Upper bound 13 gives fourteen slots (0 to 13), one more than monname1 and monname2, which
    ''' hold thirteen (0 to 12).
    ''' </summary>
    Public monname(13) As String
    Public monname1(12) As String
    Public monname2(12) As String
    Public Param(12) As Short
    ''' <summary>
    ''' Both arrays span indices 0 to 39, forty entries; Param above uses Short and only 0 to 12.
    ''' </summary>
    Public ParamX(39) As Integer
    Public ParamS(39) As String
    Public year_simport As Short
    Public generate_temperature_for_hourlyimportdata As Boolean
    '--------------tt-import years
    Public man_tab_index As Short
    Public Gh_WiMo, Gh_SoMo As Short
    Public Gh_year, Ta_WiMo, Ta_SoMo, Ta_year As Short
    Public gen_variante As Short
    Public TL_varied As Boolean
    Public Tilt_model As Short
    Public diffuse_model As Short
    Public nearestGh As Single
    Public nearestTa As Single
    Public prev_count As Short


    '---------------------------------------------------------------------------




    Public KatI As Short ' Katalogindex
    Public MNReg, Grossregion, GrossregionProv As Short
    Public tempvariante As Short
    Public groundtype As String
    ''' <summary>
    ''' Long, unlike the Short index fields around it.
    ''' </summary>
    Public SIndex, SIndexProv As Long
    Public lokal, lokalProv As Short
    Public SName, SKuerzel As String
    Public SMANr, DRYNr As Short
    Public plane_incl, plane_azim As Single
    Public RandomSeed As Short
    Public StraMonIndex As Short
    Public StrahlIndex As Short
    Public WindIndex As Short
    Public chkKopfzeilen As Short
    Public StraInvIndex As Short
    Public TempInvIndex As Short
    Public TempIndex As Short
    Public TrennIndex As Short
    Public DruckIndex As Short
    Public StrahlEinh As String
    Public StraMonEinh As String
    Public Trennz As String
    Public DruckEinh As String
    Public WindEinh As String
    Public TempEinh As String
    Public HorPt As Short

    Public SnameProvMap, SlatProvMap As String

    Public yearx, timesys As Short
    Public TimeOffSet, Timeshift As Single


    Public IZZone As Single
    Public IZzoneProv As Single
    Public IZRS As Single
    Public IZRM, IZRMProv As Short
    Public gkmin As Short
    Public dkmin As Short
    Public tij10, tij12, tij14, tij18, tijh12, tijh24 As Single
    Public FlAziDeg, FlNeigDeg, maxelmax As Single

    ' Variables for hourly calculations
    Public dpm As Short ' days per month
    Public dofm As Short  ' day of month
    Public dofy As Short  ' day of year
    Public hi As Short  'HourIndex
    ''' <summary>
    ''' Field shared by the hourly routines; the indices dofm, dofy, hi and month are module state,
    ''' so a nested loop that also writes them changes them for the caller.
    ''' </summary>
    Public month As Short  'monthIndex

    ' Variables for Solar Input calculations into PHPP
    Public sindec, cosdec, hs, sinphi, cosphi, tanphi, airmass, hso, cosflneig, sinflneig, flazi As Single
    Public rdiso, rriso, rdiso0, ts, RrIso0 As Single

    Public Prn_Strahlungsregion As String


    'Variables for Installation File
    Public InstallTime As Single 'Installation time in epoch time
    Public TimeCode As Long 'Timecode of the installation file
    Public daysleft As Short 'remaining days of init. file
    Public endtime As Long
    Public firstdatum As Single
    Public securitynumber As Long
    Public MiniTime As Long
    Public LastTime As Single
    Public cdnr2 As Single
    Public dummyfill As Single
    Public InstCode As Long
    Public cdnr As Long
    Public xnr As Long

    Public useranz As Short 'Number of PHPP users (local_mmdd.mdb)
    Public phpp_type As Short   '1=student, 2=BASIC, 3=PROFESSIONAL
    Public phpp_runs As Short   '0=unlimited runs (e.g. express, student), either finite
    Public snowmon(12), snowlast As Single
    Public enthmon(12) As Single

    'Settings for export-file coding
    Public lastoutputpath As String ' Directory last_used
    Public ghimp As Boolean
    Public taimp As Boolean
    Public dhimp As Boolean
    Public ffimp As Boolean
    Public tdimp As Boolean
    Public rrimp As Boolean
    Public rdimp As Boolean
    Public tdnimp As Boolean
    Public tdximp As Boolean
    Public thnimp As Boolean
    Public thximp As Boolean
    Public scenX As Short
    Public ra, re, rc As Single

    Public imp_gh As Boolean
    Public imp_ta As Boolean
    Public imp_td As Boolean
    Public imp_ff As Boolean
    Public imp_rr As Boolean
    Public imp_rd As Boolean
    Public imp_dh As Boolean
    Public imp_dd As Boolean
    Public imp_ld As Boolean
    Public imp_pp As Boolean
    Public imp_tdist As Boolean

    Public calc_snow_flag As Boolean
    Public gh_trend, gh_variability, gh_quality As Single
    Public gh_endperiod As Short 'endperiod
    Public gh_duration As Short 'datasetlength
    Public gh_dist_nearest_stats As Short
    Public tt_dist_nearest_stats As Short

    'Variables for TMY-Format
    Public option_tmy3 As Boolean 'False: TMY-2, True: TMY-3
    Public importfilename As String ' File for ASCII-Import into Meteonorm
    Public gh_trendM, gh_variabilityM, gh_qualityM As Single
    Public gh_endperiodM, gh_durationM As Short
    Public gh_dist_nearest_statsM, tt_dist_nearest_statsM As Single


    Public gh_quality_Ip, tt_quality_Ip, ff_quality_Ip, rr_quality_Ip, td_quality_Ip, bn_quality As Single
    Public gk_quality As Single


    ' Phpp_Parameters
    Public nr_hot_days, nr_cold_days As Single
    Public phpp_means_hot, phpp_means_cold, TL_nearest As Boolean
    Public t12min As Single
    Public taminsia As Single
    Public nightcoolposs, nightcoolNotposs, nightcoolNotposs2 As Short
    Public CCMIndex As Long

    'Variables for nearest station matching
    Public gh_10ymin As Single
    Public gh_10ymax As Single
    Public tt_10ymin As Single
    Public tt_10ymax As Single
    Public tt_sdx As Single

    ''' <summary>
    ''' Each flag starts at 99 when the module is first used, not at the Short default of 0; nothing
    ''' in this module sets them back, so a value written during one run persists into the next
    ''' within the same process.
    ''' </summary>
    Public NStatGhFlag As Short = 99
    Public NStatTaFlag As Short = 99
    Public NStatTdFlag As Short = 99
    Public NStatFFFlag As Short = 99
    Public NStatRRFlag As Short = 99
    Public NStatSDFlag As Short = 99
    Public NStatRDFlag As Short = 99

    ' **************************************************   Meteo_Mod

    Public NearestStationTa(5) As String
    Public NearestStationGh(5) As String

    ' **************************************************   Hori_Mod

    Public AzHor(360) As Single
    Public HHor(360) As Single

    ' **************************************************   Intp_Mod

    ' Vorgaben, welche Parameter gewaehlt sind
    ' als Uebergabe zwischen Readmete und Intp

    Public tnr(13, 1) As Short
    Public sy(13) As Short

    ' Variablen, die hier global gefuehrt sind, weil zwischen den Modul intensiver
    ' ausgetauscht wird

    ' Parameter der Originaldaten, interpoliert, um Werte ohne Monatsbezug abzulesen
    Public SAU(30, 365) As Single
    Public AnzSAu(365) As Integer
    Public hh7(8) As Single

    ''' <summary>
    ''' Second bound 1439 gives 1440 slots, one per minute of a 24-hour day; each of these five
    ''' Short arrays is 366 × 1440 × 2 bytes, about 1.05 MB, so together they take about 5.3 MB.
    ''' </summary>
    Public ghmi(365, 1439) As Short
    Public dhmi(365, 1439) As Short
    Public gkmi(365, 1439) As Short
    Public dkmi(365, 1439) As Short
    Public bemi(365, 1439) As Short

    ' Ausgabeparameter, interpoliert, Standard

    Public Gh(365, 23) As Single
    Public dh(365, 23) As Single
    Public Bm(365, 23) As Single
    Public BMh(365, 23) As Single
    Public Gkh(365, 23) As Single
    Public Dkh(365, 23) As Single
    Public Gcs(365, 23) As Single
    Public bkz(365, 23) As Single

    Public ta(365, 23) As Single
    Public ghmp(365, 23) As Single
    Public gdif(365, 23) As Single
    Public td(365, 23) As Single
    Public bew(365, 23) As Single
    Public ghhori(365, 23) As Single
    Public ff(365, 23) As Single
    Public mx(365, 23) As Single
    Public rh(365, 23) As Single
    Public prs(365, 23) As Single
    Public tatf(365, 23) As Single
    Public drr(365, 23) As Single
    Public ppt(365, 23) As Single
    Public dd(365, 23) As Single
    Public tsurf(365, 23) As Single
    Public rbil(365, 23) As Single
    Public iru(365, 23) As Single
    Public ird(365, 23) As Single
    Public irv(365, 23) As Single
    Public sd(365, 23) As Single
    Public ghlum(365, 23) As Single
    Public dhlum(365, 23) As Single
    Public ehx(365, 23) As Single
    Public evx(365, 23) As Single
    ''' <summary>
    ''' Declared Short, unlike the Single hourly tables beside it.
    ''' </summary>
    Public wet(365, 23) As Short
    Public FFN(365, 23) As Single
    Public FFE(365, 23) As Single
    Public FFaWh(365, 23) As Single
    Public FFaNh(365, 23) As Single
    Public FFaEh(365, 23) As Single
    Public FFaSh(365, 23) As Single
    Public gn1(365, 23) As Single
    Public gn2(365, 23) As Single
    ' Variable to integrate UV data in meteonorm
    Public Guva(365, 23) As Single
    Public gcuva(365, 23) As Single
    Public dcuva(365, 23) As Single
    Public gcuvb(365, 23) As Single
    Public dcuvb(365, 23) As Single
    Public gcuve(365, 23) As Single
    Public dcuve(365, 23) As Single
    Public guvi(365, 23) As Single
    Public duvi(365, 23) As Single
    Public guvb(365, 23) As Single
    Public guve(365, 23) As Single
    Public duva(365, 23) As Single
    Public duvb(365, 23) As Single
    Public duve(365, 23) As Single


    Public sdhor(365, 23) As Single
    Public ghpar(365, 23) As Single
    Public nnop(365, 23) As Single

    ''' <summary>
    ''' Adds a leading dimension 0 to 4 to the day-by-hour shape, giving five 366 × 24 layers;
    ''' gkheld and MonGkHel use the same 0 to 4 first dimension.
    ''' </summary>
    Public GkHel(4, 365, 23) As Single
    Public DkHel(365, 23) As Single
    Public BnHel(365, 23) As Single

    ' messwerte, day_value
    Public gkheld(4, 365) As Object
    Public ghdm(365) As Single
    Public gkday(365) As Single
    Public taday(365) As Single

    Public GHmaxDy(365) As Single
    Public ghexdy(365) As Single
    Public tat(365) As Single
    Public dhday(365) As Single
    Public bmday(365) As Single
    Public tamaxday(365) As Single
    Public taminday(365) As Single
    Public ktdy(365) As Single
    Public beamdy(365) As Single
    Public irudy(365) As Single
    Public irddy(365) As Single
    Public irvdy(365) As Single
    Public rbildy(365) As Single
    Public tl_daily(365) As Single
    Public rr_dy(365) As Single
    Public rhody(365) As Single
    Public rhouva(365) As Single
    Public aot_daily(365) As Single
    Public gcuvad(365) As Single
    Public dcuvad(365) As Single
    Public gcuvbd(365) As Single
    Public dcuvbd(365) As Single
    Public gcuved(365) As Single
    Public dcuved(365) As Single

    Public guvad(365) As Single
    Public duvad(365) As Single
    Public guvbd(365) As Single
    Public duvbd(365) As Single
    Public guved(365) As Single
    Public duved(365) As Single

    Public Guvid(365) As Single
    Public Duvid(365) As Single

    ' Daten fuer Importexport

    Public sdaday(365) As Single


    ' Monatswerte Monatswerte ueber alle Landschaften oder Stationnamen

    Public ghmonth(12) As Single
    Public DhMonth(12) As Single
    Public DkMonth(12) As Single
    Public BmMonth(12) As Single
    Public dhiori(12) As Single 'diffuse HORIZONT

    Public BmhMonth(12) As Single
    Public gcsi(12) As Single
    Public beammo(12) As Single
    Public gkmonth(12) As Single
    Public ghhmonth(12) As Single
    Public dhhmonth(12) As Single
    Public tli(12) As Single
    Public o3dbi(12) As Single
    Public wvdbi(12) As Single
    Public wvi(12) As Single
    Public o3i(12) As Single
    Public aoti(12) As Single
    Public tti(12) As Single
    Public ghi(12) As Single
    Public tamindm(12) As Single
    Public tamaxdm(12) As Single
    Public ttiori(12) As Single
    Public ghiori(12) As Single

    Public ghi_imp(12) As Single
    Public tti_imp(12) As Single
    Public ffi_imp(12) As Single
    Public tdi_imp(12) As Single
    Public rri_imp(12) As Single
    Public rdi_imp(12) As Single

    Public ghex(12) As Single
    Public ghmme(12) As Single
    Public bkmonth(12) As Single
    Public dhi(12) As Single
    Public bni(12) As Single
    Public ghmpi(12) As Single
    Public bgi(12) As Single
    Public tddmax(12) As Single
    Public tddmin(12) As Single
    Public thmini(12) As Single
    Public thmaxi(12) As Single
    Public minti(12) As Single
    Public maxti(12) As Single
    Public tdi(12) As Single
    Public rhi(12) As Single
    Public tsi(12) As Single
    Public mxmon(12) As Single
    Public tpsi(12) As Single
    Public ppi(12) As Single
    ''' <summary>
    ''' This block mixes Short arrays (nti through drrmon) with Single arrays, so values stored here
    ''' are rounded to whole numbers when assigned.
    ''' </summary>
    Public nti(12) As Short
    Public yym(12) As Short
    Public ddi(12) As Short
    Public rdi(12) As Short
    Public sdi(12) As Short
    Public sda(12) As Short
    Public rri(12) As Short
    Public drrmon(12) As Short
    Public ffi(12) As Single
    Public rbilmon(12) As Single
    Public irdmon(12) As Single
    Public irvmon(12) As Single
    Public irumon(12) As Single
    Public ghlumm(12) As Single
    Public dhlumm(12) As Single
    Public ffei(12) As Single
    Public ffni(12) As Single
    Public sdic(12) As Single
    Public sdich(12) As Single
    Public tldbi(12) As Single
    Public FFAS(12) As Single
    Public FFAW(12) As Single
    Public FFAN(12) As Single
    Public FFAE(12) As Single
    Public Gn1Month(12) As Single
    Public Gn2Month(12) As Single
    ' Variable to integrate UV data in meteonorm
    Public Guvam(12) As Single
    Public gcuvam(12) As Single
    Public dcuvam(12) As Single
    Public gcuvbm(12) As Single
    Public dcuvbm(12) As Single
    Public gcuvem(12) As Single
    Public dcuvem(12) As Single
    Public duvam(12) As Single

    Public guvbm(12) As Single
    Public duvbm(12) As Single
    Public guvem(12) As Single
    Public duvem(12) As Single

    Public Guvim(12) As Single
    Public Duvim(12) As Single

    Public Guvemm(12) As Single

    Public tt90(12) As Single
    Public gh90(12) As Single
    Public tt06(12) As Single
    Public tt2100(12) As Single
    Public gh06(12) As Single
    Public rr06(12) As Single
    Public rr90(12) As Single
    Public rr2100(12) As Single
    Public rd06(12) As Single
    Public rd90(12) As Single


    ''' <summary>
    ''' Five Single tables of 13 × 6 (0 to 12 by 0 to 5); the next line declares five more of the
    ''' same shape.
    ''' </summary>
    Public GHi2(12, 5), TTi2(12, 5), Tdi2(12, 5), RHi2(12, 5), FFi2(12, 5) As Single
    Public DDi2(12, 5), RRi2(12, 5), Sdi2(12, 5), Rdi2(12, 5), Dhi2(12, 5) As Single
    Public ghparm(12) As Single
    Public aotdbi(12) As Single
    Public rho(12) As Single
    Public bgo(12) As Single
    Public GkvJ10(4), GkvJ12(4), GkvJ14(4), GkvJ18(4), GkvJ24(4) As Single

    ''' <summary>
    ''' Integer arrays, while the next line's DJh12 to JCh24 group is Long and the dpm* group is
    ''' Single.
    ''' </summary>
    Public DJ10(12), JC10(12), DJ12(12), JC12(12), DJ14(12), JC14(12) As Integer
    Public DJ18h(12), JC18h(12), DJ18c(12), JC18c(12) As Integer
    Public DJh12(12), JCh12(12), DJh24(12), JCh24(12) As Long
    Public dpmm(12), dpmx(12), dpmi(12), dpmmx(12), dpmmi(12) As Single

    'DS 1.CMTABLE for derived Irradiation 
    Public CMx(4, 251) As Single
    ''' <summary>
    ''' hdhcrit_low, hdhcrit_up and cdhcrit are ordinary fields with initial values 12, 20 and 24,
    ''' not constants, so any code can change them before use.
    ''' </summary>
    Public hdhcrit_low As Short = 12  'für DS1
    Public hdhcrit_up As Short = 20  'für DS1
    Public cdhcrit As Short = 24  'für DS1
    ''' <summary>
    ''' 167 × 1230 Single elements, 205,410 in all, about 821,640 bytes.
    ''' </summary>
    Public hist_schmiede(166, 1229) As Single


    'Global Table for Swing DS2
    Public ydry(12) As Short
    Public epy(365, 23) As Single
    Public tgrd(365, 23) As Single
    Public ffx(365, 23) As Single


    Public gh_extr, Ta_extr As Short

    Public albedo(365, 23) As Single

    ''' <summary>
    ''' Four rows (0 to 3) by thirteen monthly slots (0 to 12); rr_fut and gh_fut share this shape.
    ''' </summary>
    Public tt_fut(3, 12) As Single
    Public rr_fut(3, 12) As Single
    Public gh_fut(3, 12) As Single


    'Snowconditions
    Public snowdaysMorning As Short
    Public snmax As Single  'maximum value of snow coverage
    ''' <summary>
    ''' Upper bound 8784 gives 8785 slots, one more than the gh1 to bm4 series below.
    ''' </summary>
    Public snt(8784) As Single  'range of snowcoverage
    Public snta(365, 23) As Single 'distribution of snow and icecoverage
    Public dsls(365, 23) As Single  'Designtemperature
    ''' <summary>
    ''' Friend limits the eight series gh1 to bm4 to this assembly; each has 8784 slots (0 to 8783),
    ''' which is 366 × 24, enough for every hour of a leap year.
    ''' </summary>
    Friend gh1(8783) As Single ' hourly global irradiance for the specific station1
    Friend gh2(8783) As Single ' hourly global irradiance for the specific station2
    Friend gh3(8783) As Single ' hourly global irradiance for the specific station3
    Friend gh4(8783) As Single ' hourly global irradiance for the specific station4
    Friend bm1(8783) As Single ' hourly direct irradiance for the specific station1
    Friend bm2(8783) As Single ' hourly direct irradiance for the specific station2
    Friend bm3(8783) As Single ' hourly direct irradiance for the specific station3
    Friend bm4(8783) As Single ' hourly direct irradiance for the specific station4

    ''' <summary>
    ''' Declared without New, so it keeps the default value of its type until code elsewhere assigns
    ''' it.
    ''' </summary>
    Public imp2 As mnd_class1.impdata
    Public g0h(365, 23) As Single 'list of daiyl apparent solar time (sunrise for the entire month)
    'Monthly sunpath parameter
    Public bm_dirx(12), bm_diry(12), bm_dirz(12) As Single
    ''' <summary>
    ''' MonGkHel mirrors GkHel's 0 to 4 first dimension but at monthly resolution (0 to 12).
    ''' </summary>
    Public MonGkHel(4, 12), MonDkHel(12), MonBeam(12), moneh(12) As Single

    ''' <summary>
    ''' Like the two fields after it, a writable Short with an initial value, so other modules can
    ''' change it at run time.
    ''' </summary>
    Public Timeperiod_coldest As Short = 12 ' Timeperiod for selecting the coldest hours of the year, the hottest hours are shifted correspondingly
    Public nighttimecooling_tempmax As Short = 21  'max hour for nightime cooling potential at 21:00
    Public nighttimecooling_humidmax As Short = 14 'max hour for nightime cooling potential with lower temps because of high humidity (23% above 51%) at 14:00

End Module
