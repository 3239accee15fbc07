Imports eTimeTrackLiteLibrary.Utilities

''' <summary>
''' Each case calls one shared helper of CommonFunctions and compares the result with the expected
''' value written beside the input.
''' </summary>
Public Class CommonFunctionsTests

    ''' <summary>
    ''' Spaces around the number are accepted, as " 7 " shows, but a second decimal point or a
    ''' letter is not; empty and Nothing both give False.
    ''' </summary>
    <Theory>
    <InlineData("-3", True), InlineData("2.50", True), InlineData(" 7 ", True)>
    <InlineData("", False), InlineData(Nothing, False), InlineData("12a", False), InlineData("1.2.3", False)>
    Public Sub ValidateNumeric_AcceptsSignedDecimalsOnly(ByVal Value As String, ByVal Expected As Boolean)
        Assert.Equal(Expected, CommonFunctions.ValidateNumeric(Value))
    End Sub

    ''' <summary>
    ''' 99999999999 is made only of digits but is rejected because it is above 2147483647, the
    ''' largest Integer.
    ''' </summary>
    <Theory>
    <InlineData("-15", True)>
    <InlineData("1.5", False), InlineData("12a", False), InlineData("99999999999", False)>
    Public Sub ValidateInteger_AcceptsWholeNumbersThatFitAnInteger(ByVal Value As String, ByVal Expected As Boolean)
        Assert.Equal(Expected, CommonFunctions.ValidateInteger(Value))
    End Sub

    ''' <summary>
    ''' True means a forbidden character was found: '[' and the apostrophe count, while letters,
    ''' digits, underscore, dot and hyphen do not; Nothing gives False.
    ''' </summary>
    <Theory>
    <InlineData("a[b", True), InlineData("o'neil", True)>
    <InlineData("admin_1.x-y", False), InlineData(Nothing, False)>
    Public Sub CheckSpecialCharacters_FindsTheCharactersLoginsMayNotHold(ByVal Login As String, ByVal Expected As Boolean)
        Assert.Equal(Expected, CommonFunctions.CheckSpecialCharacters(Login))
    End Sub

    ''' <summary>
    ''' The expected values fit (Day - 1) \ 7 + 1: day 8 gives 7 \ 7 + 1 = 2 and day 29 gives 28 \ 7
    ''' + 1 = 5.
    ''' </summary>
    <Theory>
    <InlineData(7, 1), InlineData(8, 2), InlineData(29, 5)>
    Public Sub CalculateWeekNumberForAtt_CountsTheWeekdaysOccurrenceInTheMonth(ByVal Day As Integer, ByVal Expected As Integer)
        Assert.Equal(Expected, CommonFunctions.CalculateWeekNumberForAtt(New Date(2024, 3, Day)))
    End Sub

    <Fact>
    Public Sub CalculateWeekNumberForAtt_MatchesWhichSaturdayAsTheCalculationDoes()
        ' 9 and 23 March 2024 are the 2nd and 4th Saturdays, 16 March the 3rd.
        Dim SaturdayRecords As String = "2,4,"
        ' The trailing comma is appended so only a whole entry of the list matches; the 16th gives
        ' 3, and "3," is not in "2,4,".
        Assert.True(SaturdayRecords.Contains(CommonFunctions.CalculateWeekNumberForAtt(#3/9/2024#) & ","))
        Assert.True(SaturdayRecords.Contains(CommonFunctions.CalculateWeekNumberForAtt(#3/23/2024#) & ","))
        Assert.False(SaturdayRecords.Contains(CommonFunctions.CalculateWeekNumberForAtt(#3/16/2024#) & ","))
    End Sub

    ''' <summary>
    ''' 1900 is not a leap year because it divides by 100 but not 400, while 2000 is one; the 13:45
    ''' input shows the time is dropped.
    ''' </summary>
    <Theory>
    <InlineData("2024-02-10 13:45", "2024-02-29"), InlineData("2023-02-01", "2023-02-28")>
    <InlineData("1900-02-05", "1900-02-28"), InlineData("2000-02-05", "2000-02-29"), InlineData("2024-12-01", "2024-12-31")>
    Public Sub LastDayOfMonth_GivesTheMonthsLastDayAtMidnight(ByVal AnyDate As String, ByVal Expected As String)
        Assert.Equal(Date.Parse(Expected), CommonFunctions.LastDayOfMonth(Date.Parse(AnyDate)))
    End Sub

    ''' <summary>
    ''' Letters and digits are collected separately whatever their order, so A1B2 gives AB and 12;
    ''' with no digits the number part is "0", and Nothing gives "" and "0".
    ''' </summary>
    <Theory>
    <InlineData("EMP012", "EMP", "012"), InlineData("123", "", "123"), InlineData("ABC", "ABC", "0"), InlineData("A1B2", "AB", "12"), InlineData(Nothing, "", "0")>
    Public Sub BreakStringIntoStringandNumber_SplitsLettersFromDigits(ByVal Code As String, ByVal StringCode As String, ByVal NumericCode As String)
        Dim OutString As String = Nothing, OutNumber As String = Nothing
        CommonFunctions.BreakStringIntoStringandNumber(Code, OutString, OutNumber)
        Assert.Equal(StringCode, OutString)
        Assert.Equal(NumericCode, OutNumber)
    End Sub
End Class
