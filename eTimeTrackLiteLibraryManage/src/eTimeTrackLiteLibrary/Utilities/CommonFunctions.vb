Imports System.Globalization

Namespace Global.eTimeTrackLiteLibrary.Utilities
    ''' <summary>
    ''' Checks and conversions shared by the management classes.
    ''' </summary>
    Public Class CommonFunctions

#Region "Validation"
        ''' <summary>
        ''' True when Value is a number: an optional sign, digits and at most one decimal point
        ''' ("12", "-3", "2.50"), with blanks around it allowed. Empty text is not a number.
        ''' </summary>
        Public Shared Function ValidateNumeric(ByVal Value As String) As Boolean
            Dim Result As Decimal
            Return Decimal.TryParse(Value, NumberStyles.AllowLeadingWhite Or NumberStyles.AllowTrailingWhite Or _
                                    NumberStyles.AllowLeadingSign Or NumberStyles.AllowDecimalPoint, _
                                    CultureInfo.InvariantCulture, Result)
        End Function

        ''' <summary>
        ''' True when Value is a whole number that fits an Integer, with an optional sign and
        ''' blanks around it allowed.
        ''' </summary>
        Public Shared Function ValidateInteger(ByVal Value As String) As Boolean
            Dim Result As Integer
            Return Integer.TryParse(Value, NumberStyles.Integer, CultureInfo.InvariantCulture, Result)
        End Function

        ''' <summary>
        ''' True when Value contains one of the characters a login name may not hold:
        ''' [ ] ' ! @ % #
        ''' </summary>
        Public Shared Function CheckSpecialCharacters(ByVal Value As String) As Boolean
            If Value Is Nothing Then Return False
            Return Value.IndexOfAny("[]'!@%#".ToCharArray()) >= 0
        End Function
#End Region

#Region "Dates"
        ''' <summary>
        ''' Which occurrence of its weekday in the month AttendanceDate is: 1 for days 1-7, 2 for
        ''' days 8-14, up to 5. For a Saturday this is the number that a category's WhichSaturday
        ''' list ("2,4," for the second and fourth Saturday) holds.
        ''' </summary>
        Public Shared Function CalculateWeekNumberForAtt(ByVal AttendanceDate As Date) As Integer
            Return (AttendanceDate.Day - 1) \ 7 + 1
        End Function

        ''' <summary>
        ''' The last day of AnyDate's month, at midnight.
        ''' </summary>
        Public Shared Function LastDayOfMonth(ByVal AnyDate As Date) As Date
            Return New Date(AnyDate.Year, AnyDate.Month, Date.DaysInMonth(AnyDate.Year, AnyDate.Month))
        End Function
#End Region

#Region "Employee Code"
        ''' <summary>
        ''' Splits an employee code into the sort keys stored with the employee: StringCode gets
        ''' every character that is not a digit and NumericCode every digit, both in their order
        ''' ("EMP-012" gives "EMP-" and "012"). NumericCode goes into a numeric column, so a code
        ''' without digits gives "0".
        ''' </summary>
        Public Shared Sub BreakStringIntoStringandNumber(ByVal Code As String, ByRef StringCode As String, ByRef NumericCode As String)
            Dim sbString As New System.Text.StringBuilder
            Dim sbNumber As New System.Text.StringBuilder
            For Each c As Char In If(Code, "")
                If c >= "0"c AndAlso c <= "9"c Then
                    sbNumber.Append(c)
                Else
                    sbString.Append(c)
                End If
            Next
            StringCode = sbString.ToString()
            NumericCode = If(sbNumber.Length = 0, "0", sbNumber.ToString())
        End Sub
#End Region
    End Class
End Namespace
