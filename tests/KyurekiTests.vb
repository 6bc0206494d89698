Imports Xunit

'The calendar module's rules, with the strings that Form1 builds.
Public Class KyurekiTests

    ''' <summary>
    ''' The cases cover a mid-month date and New Year's Day falling in month 11 of the previous
    ''' lunar year. They also cover leap month 2 of 2023, leap month 11 of 2033 directly after month
    ''' 11, and the month 12 after it, still labelled 2033.
    ''' </summary>
    <Theory>
    <InlineData("2024/9/17", "2024/08/15")>
    <InlineData("2024/1/1", "2023/11/20")>
    <InlineData("2023/3/22", "2023/02/01(閏)")>
    <InlineData("2033/12/22", "2033/11/01(閏)")>
    <InlineData("2034/1/20", "2033/12/01")>
    Sub Kyureki_NumbersMonthsLeapMonthsAndYears(seirekiDate As String, expected As String)
        Dim strOut As String = Nothing
        Assert.True(Kyureki(seirekiDate, strOut))
        Assert.Equal(expected, strOut)
    End Sub

    <Fact>
    Sub Kyureki_RefusesUnreadableDate()
        ' February 30 makes CDate fail, which the module reports as False.
        Assert.False(Kyureki("2023/2/30", Nothing))
    End Sub

    ''' <summary>
    ''' The cases cover month 2 before the 2023 leap month and month 3 after it. They also cover the
    ''' 2033 leap month 11 and the month 12 that follows it.
    ''' </summary>
    <Theory>
    <InlineData("2023/2/1", "2023/02/20")>
    <InlineData("2023/3/1", "2023/04/20")>
    <InlineData("2033/11/1(閏)", "2033/12/22")>
    <InlineData("2033/12/1", "2034/01/20")>
    Sub Seireki_CountsAroundLeapMonthsAndYearEnd(kyurekiDate As String, expected As String)
        Dim strOut As String = Nothing
        Assert.True(Seireki(kyurekiDate, strOut))
        Assert.Equal(expected, strOut)
    End Sub

    ''' <summary>
    ''' The cases are a leap mark in a year without a leap month, day 30 of a 29-day month, month
    ''' 13, and a date with no day part.
    ''' </summary>
    <Theory>
    <InlineData("2024/2/1(閏)")>
    <InlineData("2023/1/30")>
    <InlineData("2023/13/1")>
    <InlineData("2023/2")>
    Sub Seireki_RefusesDatesTheCalendarLacks(kyurekiDate As String)
        Assert.False(Seireki(kyurekiDate, Nothing))
    End Sub

    <Fact>
    Sub GetJD2YMDT_SplitsDayAndTime()
        Dim ymdt(5) As Long
        ' A fraction of 0.75 of a day is 18:00.
        Assert.True(GetJD2YMDT(2415020.75, ymdt))
        Assert.Equal(New Long() {1900, 1, 1, 18, 0, 0}, ymdt)
    End Sub

    'As Form1.Test does it, over 2033-2034 (a leap month 11).
    <Fact>
    Sub RoundTrip_GivesTheDateBack()
        Dim ymdt(5) As Long
        Dim strDate As String
        Dim strKyureki As String = Nothing
        Dim strSeireki As String = Nothing
        ' Day numbers 2463598 to 2464327 are 2033/01/01 through 2034/12/31, 730 days. Each day is
        ' converted to lunisolar and back.
        For i = 2463598 To 2464327
            Assert.True(GetJD2YMDT(i, ymdt))
            strDate = Format(ymdt(0), "0000") & "/" & Format(ymdt(1), "00") & "/" & Format(ymdt(2), "00")
            Assert.True(Kyureki(strDate, strKyureki))
            Assert.True(Seireki(strKyureki, strSeireki))
            Assert.Equal(strDate, strSeireki)
        Next
    End Sub

End Class
