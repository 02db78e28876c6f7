Imports System.Text.RegularExpressions

Namespace VisUserInterfaceForm
''' <summary>
''' Date, e-mail and Korean registration number checks; the numbers may carry dashes and must end
''' in their check digit.
''' </summary>
Public Class VisValidationCheck

    Public Function CheckDate(ByVal year As String, ByVal month As String, ByVal day As String) As Boolean
        Dim y, m, d As Integer
        If Not (Integer.TryParse(year, y) And Integer.TryParse(month, m) And Integer.TryParse(day, d)) Then Return False
        If y < 1 Or y > 9999 Or m < 1 Or m > 12 Or d < 1 Then Return False
        Return d <= Date.DaysInMonth(y, m)
    End Function

    Public Function isEmailAddress(ByVal address As String) As Boolean
        Return Regex.IsMatch(address, "^[A-Za-z0-9._%+-]+@[A-Za-z0-9-]+(\.[A-Za-z0-9-]+)*\.[A-Za-z]{2,}$")
    End Function

    ''' <summary>
    ''' Business registration number: 10 digits, weights 1 3 7 1 3 7 1 3 5 plus the tens of the
    ''' ninth digit times 5.
    ''' </summary>
    Public Function EnterpriseNumber(ByVal number As String) As Boolean
        Dim n() As Integer = GetDigits(number, 10)
        If n Is Nothing Then Return False
        Dim weights() As Integer = {1, 3, 7, 1, 3, 7, 1, 3, 5}
        Dim sum As Integer = (n(8) * 5) \ 10
        For i As Integer = 0 To 8
            sum += n(i) * weights(i)
        Next
        Return (10 - sum Mod 10) Mod 10 = n(9)
    End Function

    ''' <summary>
    ''' Corporate registration number: 13 digits, weights 1 2 1 2 ..., check is 10 - sum mod 10.
    ''' </summary>
    Public Function CorporateNumber(ByVal number As String) As Boolean
        Dim n() As Integer = GetDigits(number, 13)
        If n Is Nothing Then Return False
        Dim sum As Integer = 0
        For i As Integer = 0 To 11
            sum += n(i) * (1 + i Mod 2)
        Next
        Return (10 - sum Mod 10) Mod 10 = n(12)
    End Function

    ''' <summary>
    ''' Resident registration number: 13 digits, a valid birth date, weights 2 to 9 then 2 to 5,
    ''' check is 11 - sum mod 11.
    ''' </summary>
    Public Function ResidentNumber(ByVal number As String) As Boolean
        Dim n() As Integer = GetDigits(number, 13)
        If n Is Nothing OrElse Not CheckBirth(n) Then Return False
        Return (11 - WeightedSum(n) Mod 11) Mod 10 = n(12)
    End Function

    ''' <summary>
    ''' Foreigner registration number: like the resident number with a seventh digit of 5 to 8 and
    ''' check 13 - sum mod 11.
    ''' </summary>
    Public Function ForeignerNumber(ByVal number As String) As Boolean
        Dim n() As Integer = GetDigits(number, 13)
        If n Is Nothing OrElse n(6) < 5 OrElse n(6) > 8 OrElse Not CheckBirth(n) Then Return False
        Return (13 - WeightedSum(n) Mod 11) Mod 10 = n(12)
    End Function

    Private Function GetDigits(ByVal number As String, ByVal count As Integer) As Integer()
        Dim text As String = number.Replace("-", "")
        If text.Length <> count OrElse Not Regex.IsMatch(text, "^[0-9]+$") Then Return Nothing
        Dim n(count - 1) As Integer
        For i As Integer = 0 To count - 1
            n(i) = AscW(text(i)) - 48
        Next
        Return n
    End Function

    Private Function WeightedSum(ByVal n() As Integer) As Integer
        Dim sum As Integer = 0
        For i As Integer = 0 To 11
            sum += n(i) * (2 + i Mod 8)
        Next
        Return sum
    End Function

    ''' <summary>
    ''' The seventh digit gives the century: 1, 2, 5, 6 for the 1900s, 3, 4, 7, 8 for the 2000s,
    ''' 9 and 0 for the 1800s.
    ''' </summary>
    Private Function CheckBirth(ByVal n() As Integer) As Boolean
        Dim century() As Integer = {1800, 1900, 1900, 2000, 2000, 1900, 1900, 2000, 2000, 1800}
        Return CheckDate(CStr(century(n(6)) + n(0) * 10 + n(1)), CStr(n(2) * 10 + n(3)), CStr(n(4) * 10 + n(5)))
    End Function
End Class
End Namespace
