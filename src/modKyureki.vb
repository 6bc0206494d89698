'旧暦 (天保暦の定気法による現行の旧暦) の計算。
'日は日本標準時 (UTC+9) で数え、日番号 jd は 1900/01/01 を 2415020 とする (Julian Day の 0 時基準)。
'新月は Meeus『Astronomical Algorithms』49章、太陽の視黄経は同書の VSOP87 地球 L 系列 (主要項) と
'章動・光行差、ΔT は Espenak・Meeus の多項式による。
Module modKyureki

    'VSOP87 地球日心黄経 L0〜L2 (A, B, C の組、単位 1e-8 ラジアン)
    Private ReadOnly VSOP()() As Double = {
        New Double() {175347046, 0, 0, 3341656, 4.6692568, 6283.07585, 34894, 4.6261, 12566.1517,
            3497, 2.7441, 5753.3849, 3418, 2.8289, 3.5231, 3136, 3.6277, 77713.7715, 2676, 4.4181, 7860.4194,
            2343, 6.1352, 3930.2097, 1324, 0.7425, 11506.7698, 1273, 2.0371, 529.691, 1199, 1.1096, 1577.3435,
            990, 5.233, 5884.927, 902, 2.045, 26.298, 857, 3.508, 398.149, 780, 1.179, 5223.694,
            753, 2.533, 5507.553, 505, 4.583, 18849.228, 492, 4.205, 775.523, 357, 2.92, 0.067,
            317, 5.849, 11790.629, 284, 1.899, 796.298, 271, 0.315, 10977.079, 243, 0.345, 5486.778,
            206, 4.806, 2544.314, 205, 1.869, 5573.143, 202, 2.458, 6069.777, 156, 0.833, 213.299,
            132, 3.411, 2942.463, 126, 1.083, 20.775, 115, 0.645, 0.98, 103, 0.636, 4694.003,
            102, 0.976, 15720.839, 102, 4.267, 7.114, 99, 6.21, 2146.17, 98, 0.68, 155.42,
            86, 5.98, 161000.69, 85, 1.3, 6275.96, 85, 3.67, 71430.7, 80, 1.81, 17260.15,
            79, 3.04, 12036.46, 75, 1.76, 5088.63, 74, 3.5, 3154.69, 74, 4.68, 801.82,
            70, 0.83, 9437.76, 62, 3.98, 8827.39, 61, 1.82, 7084.9, 57, 2.78, 6286.6,
            56, 4.39, 14143.5, 56, 3.47, 6279.55, 52, 0.19, 12139.55, 52, 1.33, 1748.02, 51, 0.28, 5856.48},
        New Double() {628331966747.0, 0, 0, 206059, 2.678235, 6283.07585, 4303, 2.6351, 12566.1517},
        New Double() {52919, 0, 0, 8720, 1.0721, 6283.0758}}

    '西暦 "y/m/d" を旧暦 "yyyy/MM/dd" にする。閏月なら "(閏)" を付ける。
    Public Function Kyureki(ByVal strDate As String, ByRef strOut As String) As Boolean

        ' Any runtime error jumps to L1 and resumes at L0, so the function returns False. CDate
        ' rejecting the text or a date outside the Date range both end this way.
        On Error GoTo L1

        Dim dt As Date
        Dim jd As Long
        Dim k As Long
        Dim lngYear As Long
        Dim lngK11 As Long
        Dim lngUru As Long
        Dim i As Long

        Kyureki = False

        dt = CDate(strDate)
        ' ToOADate counts days from 1899/12/30, so 1900/01/01 gives 2, and 2 + 2415018 = 2415020,
        ' the module's day number. Int drops any time of day.
        jd = CLng(Int(dt.ToOADate())) + 2415018
        ' GetSakuK returns the last new moon on or before jd, so k is the new moon that begins the
        ' lunar month holding the date.
        k = GetSakuK(jd)

        '朔の番号を、その前の冬至を含む月 (11月) から数える
        lngYear = dt.Year
        ' GetCycle gives the new moon of the month holding this year's winter solstice. When that
        ' month starts after k, the date belongs to the previous year's cycle: for 2024/1/1 the
        ' solstice month begins in December 2024, so the 2023 cycle is used.
        GetCycle(lngYear, lngK11, lngUru)
        If lngK11 > k Then
            lngYear = lngYear - 1
            GetCycle(lngYear, lngK11, lngUru)
        End If
        ' i counts months after the 11th month: 0 is month 11, 1 is month 12 and 2 is month 1.
        i = k - lngK11
        ' The leap month and every month after it fall back by one, so the leap month takes the
        ' number of the month before it. In 2033, lngUru = 1 and k - lngK11 = 1 give i = 0, a
        ' second month 11.
        If lngUru > 0 And i >= lngUru Then
            i = i - 1
        End If

        '11月と12月 (閏月を含む) はその年、1月以降は翌年
        If i >= 2 Then
            ' For example, 2024/1/1 lies in month 11 of the 2023 cycle, so it prints as
            ' 2023/11/20.
            lngYear = lngYear + 1
        End If
        ' (i + 10) Mod 12 + 1 maps i = 0, 1, 2 … 11 to months 11, 12, 1 … 10. The day of the new
        ' moon itself is day 1.
        strOut = FormatYMD(lngYear, (i + 10) Mod 12 + 1, jd - GetSakuJD(k) + 1)
        ' This compares the raw offset, not the shifted i, so only the leap month gets the mark
        ' and not the month whose number it shares.
        If lngUru > 0 And k - lngK11 = lngUru Then
            strOut = strOut & "(閏)"
        End If

        Kyureki = True

L0:
        Exit Function
L1:
        Resume L0

    End Function

    '旧暦 "y/m/d" (閏月は末尾に "(閏)") を西暦 "yyyy/MM/dd" にする。旧暦にない日付は False。
    Public Function Seireki(ByVal strIn As String, ByRef strOut As String) As Boolean

        ' Bad text lands in L1 and returns False. This covers a missing day part, which makes
        ' strYMD(2) fail, and a non-numeric field, which makes CLng fail.
        On Error GoTo L1

        Dim strYMD() As String
        Dim blnUru As Boolean
        Dim lngMonth As Long
        Dim lngDay As Long
        Dim lngK11 As Long
        Dim lngUru As Long
        Dim i As Long
        Dim lngYMDT(5) As Long

        Seireki = False

        If strIn.EndsWith("(閏)") Then
            blnUru = True
            ' The mark is three characters long, so this strips exactly the mark before splitting.
            strIn = Left(strIn, Len(strIn) - 3)
        End If
        strYMD = Split(strIn, "/")
        lngMonth = CLng(strYMD(1))
        lngDay = CLng(strYMD(2))
        ' Only the lower bound of the day is checked here. The upper bound depends on the month's
        ' length and is tested against the new moons below.
        If lngMonth < 1 Or lngMonth > 12 Or lngDay < 1 Then
            GoTo L0
        End If

        '1月〜10月は前年の冬至、11月と12月はその年の冬至を含む月から数える
        i = (lngMonth + 1) Mod 12
        ' The i above reverses Kyureki's numbering: month 11 gives 0, 12 gives 1, 1 gives 2 and 10
        ' gives 11.
        If lngMonth <= 10 Then
            GetCycle(CLng(strYMD(0)) - 1, lngK11, lngUru)
        Else
            GetCycle(CLng(strYMD(0)), lngK11, lngUru)
        End If
        ' A leap mark is accepted only when the cycle's leap month directly follows month i. With
        ' no leap month, lngUru is 0 and i + 1 is at least 1, so any marked date is refused.
        If blnUru And i + 1 <> lngUru Then
            GoTo L0
        End If
        ' This turns the month number back into a new-moon offset, where the leap month and every
        ' month from the leap position onward sit one place later. In the 2022 cycle, lngUru = 4:
        ' month 3 has i = 4 and moves to 5, leap month 2 has i = 3 and moves to 4, and plain month
        ' 2 stays at 3.
        If blnUru Or (lngUru > 0 And i >= lngUru) Then
            i = i + 1
        End If
        ' A lunar month runs from one new-moon day to the day before the next, giving 29 or 30
        ' days. A day past that, such as 2023/1/30, is refused.
        If lngDay > GetSakuJD(lngK11 + i + 1) - GetSakuJD(lngK11 + i) Then
            GoTo L0
        End If

        ' Day 1 is the new-moon day, so the Gregorian day number is that day plus lngDay - 1.
        GetJD2YMDT(GetSakuJD(lngK11 + i) + lngDay - 1, lngYMDT)
        strOut = FormatYMD(lngYMDT(0), lngYMDT(1), lngYMDT(2))

        Seireki = True

L0:
        Exit Function
L1:
        Resume L0

    End Function

    '日番号を年、月、日、時、分、秒 (ymdt の 0〜5) に分ける
    Public Function GetJD2YMDT(ByVal jd As Double, ByRef ymdt() As Long) As Boolean

        ' A day number outside the Date range makes FromOADate fail, which returns False and
        ' leaves ymdt unchanged.
        On Error GoTo L1

        Dim dt As Date

        GetJD2YMDT = False

        ' Subtracting 2415018 gives an OLE Automation date, so the fraction of jd becomes the time
        ' of day: 2415020.75 becomes 1900/01/01 18:00:00.
        dt = Date.FromOADate(jd - 2415018)
        ymdt(0) = dt.Year
        ymdt(1) = dt.Month
        ymdt(2) = dt.Day
        ymdt(3) = dt.Hour
        ymdt(4) = dt.Minute
        ymdt(5) = dt.Second

        GetJD2YMDT = True

L0:
        Exit Function
L1:
        Resume L0

    End Function

    ''' <summary>
    ''' Pads the year to four digits and the month and day to two, so 2033, 11, 1 becomes
    ''' 2033/11/01.
    ''' </summary>
    Private Function FormatYMD(ByVal lngYear As Long, ByVal lngMonth As Long, ByVal lngDay As Long) As String
        FormatYMD = Format(lngYear, "0000") & "/" & Format(lngMonth, "00") & "/" & Format(lngDay, "00")
    End Function

    'lngYear 年の冬至を含む月 (11月) の朔番号と、翌年の11月までに13か月あればその閏月の位置 (11月の次を1、なければ0)
    Private Sub GetCycle(ByVal lngYear As Long, ByRef lngK11 As Long, ByRef lngUru As Long)

        Dim i As Long
        Dim lngChuki As Long
        Dim lngNext As Long

        ' The new moon on or before the solstice day starts the month that holds the solstice,
        ' which counts as month 11.
        lngK11 = GetSakuK(GetToujiJD(lngYear))
        lngUru = 0
        ' Thirteen new moons between consecutive solstice months mean the cycle has a leap month.
        ' Otherwise there are twelve, and lngUru stays 0.
        If GetSakuK(GetToujiJD(lngYear + 1)) - lngK11 = 13 Then
            '中気 (太陽黄経が30°の倍数になる時) を含まない最初の月が閏月
            lngChuki = Int(GetSunLongitude(GetSakuJD(lngK11 + 1)) / 30)
            ' The loop compares floor(longitude / 30) at the start days of months lngK11 + i and
            ' lngK11 + i + 1. If they are equal, month lngK11 + i crossed no 30-degree mark and is
            ' the leap month. Only the first such month counts, and month 11 itself is never
            ' tested.
            For i = 1 To 12
                lngNext = Int(GetSunLongitude(GetSakuJD(lngK11 + i + 1)) / 30)
                If lngNext = lngChuki Then
                    lngUru = i
                    Exit For
                End If
                lngChuki = lngNext
            Next
        End If

    End Sub

    'lngYear 年の冬至 (太陽黄経270°) の日
    Private Function GetToujiJD(ByVal lngYear As Long) As Long

        Dim t As Double
        Dim i As Long

        ' The guess starts at December 21 and is moved by the longitude gap.
        t = DateSerial(lngYear, 12, 21).ToOADate() + 2415018
        For i = 1 To 4
            ' The gap 270 - L is wrapped into -180 to 180 degrees and turned into days at 365.2422
            ' days per 360 degrees. A longitude of 269.5 moves the guess about 0.51 days later.
            ' The dividend stays positive, so Mod yields 0 to 360.
            t = t + ((270 - GetSunLongitude(t) + 540) Mod 360 - 180) * 365.2422 / 360
        Next
        ' GetSunLongitude reads t as JST, so Int keeps the JST day on which the solstice falls.
        GetToujiJD = Int(t)

    End Function

    '日 jd かそれ以前で最後の朔の番号 (2000年1月6日の朔が0)
    Private Function GetSakuK(ByVal jd As Long) As Long

        ' This estimates k from the mean synodic month counted from day 2451550, then steps
        ' forward or back until GetSakuJD(k) <= jd < GetSakuJD(k + 1). Int rounds down, so dates
        ' before 2000 give negative k.
        GetSakuK = Int((jd - 2451550) / 29.530588861)
        Do While GetSakuJD(GetSakuK + 1) <= jd
            GetSakuK = GetSakuK + 1
        Loop
        Do While GetSakuJD(GetSakuK) > jd
            GetSakuK = GetSakuK - 1
        Loop

    End Function

    '朔番号 k の朔の日 (Meeus 49章)
    Private Function GetSakuJD(ByVal k As Long) As Long

        ' t is k in Julian centuries of 1236.85 lunations each. e scales the terms that involve
        ' the sun's mean anomaly m. mm, f and o are the moon's mean anomaly, argument of latitude
        ' and node longitude, all converted to radians.
        Dim t As Double = k / 1236.85
        Dim e As Double = 1 - 0.002516 * t - 0.0000074 * t ^ 2
        Dim m As Double = Rad(2.5534 + 29.1053567 * k - 0.0000014 * t ^ 2 - 0.00000011 * t ^ 3)
        Dim mm As Double = Rad(201.5643 + 385.81693528 * k + 0.0107582 * t ^ 2 + 0.00001238 * t ^ 3 - 0.000000058 * t ^ 4)
        Dim f As Double = Rad(160.7108 + 390.67050284 * k - 0.0016118 * t ^ 2 - 0.00000227 * t ^ 3 + 0.000000011 * t ^ 4)
        Dim o As Double = Rad(124.7746 - 1.56375588 * k + 0.0020672 * t ^ 2 + 0.00000215 * t ^ 3)
        Dim jde As Double
        Dim i As Long

        '惑星による補正 (引数 A1〜A14 の定数、k の係数、振幅)
        Dim a() As Double = {299.77, 0.107408, 325, 251.88, 0.016321, 165, 251.83, 26.651886, 164, 349.42, 36.412478, 126,
            84.66, 18.206239, 110, 141.74, 53.303771, 62, 207.14, 2.453732, 60, 154.84, 7.30686, 56,
            34.52, 27.261239, 47, 207.19, 0.121824, 42, 291.34, 1.844379, 40, 161.72, 24.198154, 37,
            239.56, 25.513099, 35, 331.55, 3.592518, 23}

        ' The mean new moon in dynamical time as a Julian Ephemeris Day, followed by the periodic
        ' terms for a new moon.
        jde = 2451550.09766 + 29.530588861 * k + 0.00015437 * t ^ 2 - 0.00000015 * t ^ 3 + 0.00000000073 * t ^ 4
        jde = jde - 0.4072 * Math.Sin(mm) + 0.17241 * e * Math.Sin(m) + 0.01608 * Math.Sin(2 * mm) _
            + 0.01039 * Math.Sin(2 * f) + 0.00739 * e * Math.Sin(mm - m) - 0.00514 * e * Math.Sin(mm + m) _
            + 0.00208 * e * e * Math.Sin(2 * m) - 0.00111 * Math.Sin(mm - 2 * f) - 0.00057 * Math.Sin(mm + 2 * f) _
            + 0.00056 * e * Math.Sin(2 * mm + m) - 0.00042 * Math.Sin(3 * mm) + 0.00042 * e * Math.Sin(m + 2 * f) _
            + 0.00038 * e * Math.Sin(m - 2 * f) - 0.00024 * e * Math.Sin(2 * mm - m) - 0.00017 * Math.Sin(o) _
            - 0.00007 * Math.Sin(mm + 2 * m) + 0.00004 * Math.Sin(2 * mm - 2 * f) + 0.00004 * Math.Sin(3 * m) _
            + 0.00003 * Math.Sin(mm + m - 2 * f) + 0.00003 * Math.Sin(2 * mm + 2 * f) - 0.00003 * Math.Sin(mm + m + 2 * f) _
            + 0.00003 * Math.Sin(mm - m + 2 * f) - 0.00002 * Math.Sin(mm - m - 2 * f) - 0.00002 * Math.Sin(3 * mm + m) _
            + 0.00002 * Math.Sin(4 * mm)
        ' The first planetary argument also falls by 0.009173 t².
        a(0) = a(0) - 0.009173 * t ^ 2
        ' Each triple adds amplitude / 1,000,000 days times sin(constant + coefficient × k). After
        ' the loop, ΔT converts the result to UT. Subtracting 0.125 days moves Julian Day's
        ' integer boundary from 12:00 UT to 15:00 UT, which is 0:00 JST, so Int yields the JST day
        ' number.
        For i = 0 To UBound(a) Step 3
            jde = jde + a(i + 2) / 1000000.0 * Math.Sin(Rad(a(i) + a(i + 1) * k))
        Next

        '力学時から世界時、日本時の日へ
        GetSakuJD = Int(jde - GetDeltaT(jde) / 86400 - 0.125)

    End Function

    '日本時の時刻 t (日番号) における太陽の視黄経 (度)
    Private Function GetSunLongitude(ByVal t As Double) As Double

        ' Adding 0.125 days turns this module's JST number into a UT Julian Day, and ΔT turns that
        ' into dynamical time. tau counts Julian millennia from 2451545.
        Dim tau As Double = (t + 0.125 + GetDeltaT(t) / 86400 - 2451545) / 365250
        Dim l As Double = 0
        Dim s As Double
        Dim n As Long
        Dim i As Long

        ' Horner's rule from L2 down gives L0 + L1·tau + L2·tau², where each series sums A·cos(B +
        ' C·tau).
        For n = UBound(VSOP) To 0 Step -1
            s = 0
            For i = 0 To UBound(VSOP(n)) Step 3
                s = s + VSOP(n)(i) * Math.Cos(VSOP(n)(i + 1) + VSOP(n)(i + 2) * tau)
            Next
            l = l * tau + s
        Next

        '地心黄経に FK5 への補正 -0.09033"、光行差 -20.4898" (距離は1天文単位とする) と章動を加える
        Dim o As Double = Rad(125.04452 - 19341.36261 * tau)
        ' The heliocentric longitude in 1e-8 radians becomes degrees, and adding 180 makes it
        ' geocentric. The 20.58013 arcseconds are 0.09033 + 20.4898. The four sine terms are the
        ' nutation in longitude in arcseconds, with their rates given per millennium to match tau.
        GetSunLongitude = l / 100000000.0 * 180 / Math.PI + 180 - 20.58013 / 3600 _
            + (-17.2 * Math.Sin(o) - 1.32 * Math.Sin(Rad(2 * (280.4665 + 360007.698 * tau))) _
               - 0.23 * Math.Sin(Rad(2 * (218.3165 + 4812678.813 * tau))) + 0.21 * Math.Sin(2 * o)) / 3600
        ' VB's Mod keeps the dividend's sign, so -10 Mod 360 is -10. Adding 360 and taking Mod
        ' again gives 350, and 370 gives 10.
        GetSunLongitude = ((GetSunLongitude Mod 360) + 360) Mod 360

    End Function

    'ΔT (力学時 − 世界時、秒)
    Private Function GetDeltaT(ByVal jd As Double) As Double

        ' This is the decimal year from days since 2451545. Each range uses its own polynomial in
        ' seconds.
        Dim y As Double = 2000 + (jd - 2451545) / 365.25

        If y < 1920 Then
            GetDeltaT = Poly(y - 1900, -2.79, 1.494119, -0.0598939, 0.0061966, -0.000197)
        ElseIf y < 1941 Then
            GetDeltaT = Poly(y - 1920, 21.2, 0.84493, -0.0761, 0.0020936)
        ElseIf y < 1961 Then
            GetDeltaT = Poly(y - 1950, 29.07, 0.407, -1 / 233, 1 / 2547)
        ElseIf y < 1986 Then
            GetDeltaT = Poly(y - 1975, 45.45, 1.067, -1 / 260, -1 / 718)
        ElseIf y < 2005 Then
            GetDeltaT = Poly(y - 2000, 63.86, 0.3345, -0.060374, 0.0017275, 0.000651814, 0.00002373599)
        ElseIf y < 2050 Then
            GetDeltaT = Poly(y - 2000, 62.92, 0.32217, 0.005589)
        Else
            ' From 2050 on, a parabola in centuries since 1820 is used, minus a linear term that
            ' reaches zero at 2150 and stays zero after that.
            GetDeltaT = -20 + 32 * ((y - 1820) / 100) ^ 2 - 0.5628 * Math.Max(2150 - y, 0)
        End If

    End Function

    ''' <summary>
    ''' Evaluates c(0) + c(1)·x + c(2)·x² … by Horner's rule from the highest coefficient down.
    ''' Poly(2, 1, 3) gives 1 + 3×2 = 7, and no coefficients give 0.
    ''' </summary>
    Private Function Poly(ByVal x As Double, ByVal ParamArray c() As Double) As Double
        Dim i As Long
        Poly = 0
        For i = UBound(c) To 0 Step -1
            Poly = Poly * x + c(i)
        Next
    End Function

    ''' <summary>
    ''' Converts degrees to radians for Math.Sin and Math.Cos.
    ''' </summary>
    Private Function Rad(ByVal deg As Double) As Double
        Rad = deg * Math.PI / 180
    End Function

End Module
