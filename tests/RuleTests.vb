''' <summary>
''' Covers text rules used outside the screens: VisValidationCheck dates, e-mail shape and
''' registration numbers, CreateMultiLine wrapping, FilterStringEnterKey line breaks, and
''' CurrencyTextBox display and key filtering, reached through the AmountBox subclass.
''' </summary>
Public Class RuleTests

    <Fact>
    Public Sub ValidationAcceptsRealDatesAndCheckDigitsOnly()
        Dim check As New VisValidationCheck
        ' The leap day passes only in a leap year.
        Assert.True(check.CheckDate("2024", "02", "29"))
        Assert.False(check.CheckDate("2023", "02", "29"))
        Assert.True(check.isEmailAddress("trade.desk@bank.co.kr"))
        Assert.False(check.isEmailAddress("trade.desk@bank"))
        ' Each number pair differs only in its last digit, so both a valid and a wrong check digit
        ' are tried.
        Assert.True(check.EnterpriseNumber("220-81-23455"))
        Assert.False(check.EnterpriseNumber("220-81-23456"))
        Assert.True(check.CorporateNumber("110111-2345670"))
        Assert.False(check.CorporateNumber("110111-2345671"))
        Assert.True(check.ResidentNumber("900101-1234568"))
        Assert.False(check.ResidentNumber("900101-1234567"))
        Assert.True(check.ForeignerNumber("900101-5123452"))
        Assert.False(check.ForeignerNumber("900101-1234568"))
    End Sub

    <Fact>
    Public Sub CreateMultiLineWrapsAfterTheLastSpaceAndKeepsMaxLines()
        ' The third argument caps the line count and the fourth caps the width. At width 10, each
        ' break falls after the last space, which stays on its line. With no spaces,
        ' "ABCDEFGHIJKLMNO" is cut every 5 characters and only 2 lines are kept.
        Assert.Equal("HELLO ∬WORLD ∬AGAIN", CreateMultiLineMoudle.CreateMultiLine("HELLO WORLD AGAIN", "∬", 5, 10))
        Assert.Equal("ABCDE∬FGHIJ", CreateMultiLineMoudle.CreateMultiLine("ABCDEFGHIJKLMNO", "∬", 2, 5))
    End Sub

    <Fact>
    Public Sub FilterStringEnterKeyMakesEveryLineBreakCrLf()
        ' Lone CR, lone LF and CRLF all become CRLF. Empty input gives Nothing, not an empty
        ' string.
        Assert.Equal("A" & vbCrLf & "B" & vbCrLf & "C" & vbCrLf & "D", GlobalModule.FilterStringEnterKey("A" & vbCr & "B" & vbLf & "C" & vbCrLf & "D"))
        Assert.Null(GlobalModule.FilterStringEnterKey(""))
    End Sub

    Private Class AmountBox
        Inherits VisCurrencyTextBox.CurrencyTextBox
        ''' <summary>
        ''' Raises the protected OnKeyPress and returns True when the box leaves the key unhandled,
        ''' that is, lets it through.
        ''' </summary>
        Public Function Press(ByVal key As Char) As Boolean
            Dim e As New KeyPressEventArgs(key)
            OnKeyPress(e)
            Return Not e.Handled
        End Function
    End Class

    <Fact>
    Public Sub CurrencyTextBoxShowsSeparatorsAndRefusesDigitsPastAmountLength()
        Dim box As New AmountBox
        box.Text = "1234567.50"
        Assert.Equal("1,234,567.50", box.Text)
        Assert.Equal("1234567.50", box.GetCurrencyData())
        Assert.False(box.Press("A"c))
        Assert.False(box.Press("."c))
        ' Seven integer digits are already typed, so a digit at the start would make eight and is
        ' refused. At the end, the digit falls after the decimal point and is let through.
        box.AmountLength = 7
        box.SelectionStart = 0
        Assert.False(box.Press("9"c))
        box.SelectionStart = box.Text.Length
        Assert.True(box.Press("9"c))
    End Sub
End Class
