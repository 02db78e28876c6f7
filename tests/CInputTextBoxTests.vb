''' <summary>
''' Drives the box's key handling through the protected event methods, on a box placed on the real
''' screen inside the real window, which the wrap code needs as its host.
''' </summary>
Public Class CInputTextBoxTests

    ''' <summary>
    ''' The subclass exists to reach the protected OnKeyPress, OnGotFocus and OnLeave methods.
    ''' </summary>
    Private Class KeyBox
        Inherits CInputTextBox

        ''' <summary>
        ''' A key left unhandled is inserted as the TextBox itself would. Returns e.Handled: True
        ''' when the box refused the key or wrote it in by hand.
        ''' </summary>
        Public Function Press(ByVal key As Char) As Boolean
            Dim e As New KeyPressEventArgs(key)
            OnKeyPress(e)
            ' Control characters such as CR (13) are never inserted, so pressing Enter tests only
            ' whether the box handled it.
            If Not e.Handled AndAlso Not Char.IsControl(key) Then SelectedText = key
            Return e.Handled
        End Function

        Public Sub Type(ByVal keys As String)
            For Each key As Char In keys
                ' The result of each press is ignored; only the final Text is asserted.
                Press(key)
            Next
        End Sub

        Public Sub FocusBox()
            ' Raises the event directly, with no real focus change.
            OnGotFocus(EventArgs.Empty)
        End Sub

        Public Sub LeaveBox()
            OnLeave(EventArgs.Empty)
        End Sub
    End Class

    Private Shared Function HostedBox(ByVal window As frmUserInterfaceForm, ByVal mode As CInputType.InputMode) As KeyBox
        Dim box As New KeyBox
        ' Mode is set before the box joins BodyUserControl.
        box.Mode = mode
        window.BodyUserControl.Controls.Add(box)
        Return box
    End Function

    <Fact>
    Public Sub EachModeTakesOnlyItsCharacters()
        Using window As New frmUserInterfaceForm(New ucExternalPayGuaranteeIssue)
            window.Show()
            Dim number As KeyBox = HostedBox(window, CInputType.InputMode.NumberOnly)
            ' In NumberOnly mode the letter and the space are refused, leaving "12".
            number.Type("1A 2")
            Assert.Equal("12", number.Text)

            Dim englishNumber As KeyBox = HostedBox(window, CInputType.InputMode.EnglishNumber)
            englishNumber.Type("A1")
            ' A Hangul key in EnglishNumber mode is refused (Handled is True), so the text stays
            ' "A1".
            Assert.True(englishNumber.Press("가"c))
            Assert.Equal("A1", englishNumber.Text)

            Dim korean As KeyBox = HostedBox(window, CInputType.InputMode.KoreanOnly)
            ' KoreanOnly leaves Hangul unhandled, so Press returns False and the helper inserts
            ' it.
            Assert.False(korean.Press("가"c))
        End Using
    End Sub

    <Fact>
    Public Sub ForbiddenSymbolsAreTranslated()
        Using window As New frmUserInterfaceForm(New ucExternalPayGuaranteeIssue)
            window.Show()
            Dim text As KeyBox = HostedBox(window, CInputType.InputMode.EnglishNumber)
            ' By default & is written in as AND.
            text.Type("A&B")
            Assert.Equal("AANDB", text.Text)

            Dim email As KeyBox = HostedBox(window, CInputType.InputMode.Email)
            ' Email mode keeps @ as typed.
            email.Type("a@b")
            Assert.Equal("a@b", email.Text)

            Dim untranslated As KeyBox = HostedBox(window, CInputType.InputMode.EnglishNumber)
            ' With translation off, & stays but $ still becomes USD.
            untranslated.UseTranslatedString = False
            untranslated.Type("5$&")
            Assert.Equal("5USD&", untranslated.Text)

            Dim lines As KeyBox = HostedBox(window, CInputType.InputMode.EnglishNumber)
            lines.UseTransferInputMode = True
            lines.MaxInputLine = 5
            ' Text is set directly, then the & goes in through SelectedText, which is translated
            ' too; the caret ends after the inserted AND.
            lines.Text = "ABCDEF" & vbCrLf & "D"
            lines.SelectionStart = lines.Text.Length
            lines.SelectedText = "&"
            Assert.Equal("ABCDEF" & vbCrLf & "DAND", lines.Text)
            Assert.Equal(lines.Text.Length, lines.SelectionStart)
        End Using
    End Sub

    <Fact>
    Public Sub TransferModeWrapsLimitsLinesAndAddsThePlus()
        Using window As New frmUserInterfaceForm(New ucExternalPayGuaranteeIssue)
            window.Show()
            Dim box As KeyBox = HostedBox(window, CInputType.InputMode.EnglishNumber)
            box.UseTransferInputMode = True
            ' Two lines of at most 10 characters. "HELLO WORLD" is 11 long; its first 10 end in
            ' "WORL" with the last space at index 5, so it wraps after "HELLO ", as
            ' CreateMultiLine does.
            box.MaxInputLine = 2
            box.MaxInputCharsInLine = 10
            box.Type("HELLO WORLD")
            Assert.Equal("HELLO " & vbCrLf & "WORLD", box.Text)
            box.SelectionStart = box.Text.Length
            ' Enter on the last allowed line is handled and adds no third line.
            Assert.True(box.Press(ChrW(13)))
            Assert.Equal("HELLO " & vbCrLf & "WORLD", box.Text)
            ' FormattedText stands ∬ for each line break; the setter turns it back into CRLF.
            Assert.Equal("HELLO ∬WORLD", box.FormattedText)
            box.FormattedText = "A∬B"
            Assert.Equal("A" & vbCrLf & "B", box.Text)

            Dim plus As KeyBox = HostedBox(window, CInputType.InputMode.EnglishNumber)
            plus.UseTransferInputMode = True
            plus.MaxInputLine = 2
            ' With UseFirstPluseChar on, the first typed character gets a leading +.
            plus.UseFirstPluseChar = True
            plus.Type("A")
            Assert.Equal("+A", plus.Text)
        End Using
    End Sub

    <Fact>
    Public Sub DefaultTextGoesOnFocusAndComesBackOnLeave()
        Using window As New frmUserInterfaceForm(New ucExternalPayGuaranteeIssue)
            window.Show()
            Dim box As KeyBox = HostedBox(window, CInputType.InputMode.EnglishNumber)
            ' The default text shows while the box is empty, goes on focus, and comes back in dark
            ' gray on leave.
            box.TextDefault = "NONE"
            Assert.Equal("NONE", box.Text)
            box.FocusBox()
            Assert.Equal("", box.Text)
            box.LeaveBox()
            Assert.Equal("NONE", box.Text)
            Assert.Equal(Color.DarkGray, box.ForeColor)
        End Using

        ' A plain Form and Panel host this box; leaving it with real text turns it blue.
        Using form As New Form, panel As New Panel, box As New KeyBox
            panel.Controls.Add(box)
            form.Controls.Add(panel)
            box.Text = "A"
            box.LeaveBox()
            Assert.Equal(Color.Blue, box.ForeColor)
        End Using
    End Sub

    <Fact>
    Public Sub CheckFirstCharUseDropsABadFirstCharacter()
        Using window As New frmUserInterfaceForm(New ucExternalPayGuaranteeIssue)
            window.Show()
            Dim box As KeyBox = HostedBox(window, CInputType.InputMode.EnglishNumber)
            ' The Eng first-character check drops a leading digit from assigned text, so "1ABC"
            ' becomes "ABC".
            box.CheckFirstCharUse = True
            box.CheckFirstCharMod = CInputType.CheckFirstCharMode.Eng
            box.Text = "1ABC"
            Assert.Equal("ABC", box.Text)
        End Using
    End Sub
End Class
