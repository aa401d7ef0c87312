Option Strict Off
Option Explicit On
Imports System.Math

''' <summary>
''' Snow cover from the generated hourly temperature and precipitation.
''' </summary>
Module Schnee

    ''' <summary>
    ''' Hourly snow cover in snt (cm, by hour of the year): precipitation at temperatures up to
    ''' 1 °C adds to the snow water (1 mm water gives 1 cm of fresh snow settling to a third), and
    ''' every hour above 0 °C melts 0.15 mm of water per kelvin.
    ''' </summary>
    Public Sub calc_snow()
        Dim swe As Double = 0
        Dim n As Integer = 0
        For m As Short = 0 To 11
            For dm As Short = 0 To DaysPerMonth(m) - 1
                Dim dy As Integer = dm + tnr(m + 1, sy(m + 1))
                For h As Short = 0 To 23
                    Dim t As Single = ta(dy, h)
                    If ppt(dy, h) > 0 And t <= 1 Then swe += ppt(dy, h)
                    If t > 0 Then swe -= Min(swe, 0.15 * t)
                    snt(n) = CSng(Round(swe / 3, 1))
                    n += 1
                Next h
            Next dm
        Next m
        For k As Integer = n To 8783
            snt(k) = snt(Max(0, n - 1))
        Next k
    End Sub

End Module
