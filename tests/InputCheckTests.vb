''' <summary>
''' Checks the static validators in CinputCheckCommon one rule at a time. It then tests DoCheck,
''' which joins per-field meta rows, values and a check list against a live screen into error rows,
''' and DoCrossCheck, which gathers rows from callbacks. The Meta helper builds the meta rows that
''' DoCheck reads by key. The last test pins down the lookup rules of PairCollection and
''' CMetaNameValueType, through which all these rows are read.
''' </summary>
Public Class InputCheckTests

    <Fact>
    Public Sub CheckMaxLengthCountsTextAndNumbersAndPassesDates()
        ' The limit arrives as text, and a non-numeric limit fails. Text and numbers are measured
        ' by their printed length: "-123" has four characters and fails at 3, "1234.5" has six and
        ' fails at 5, while "1.5" fits 3. Dates pass even with limit 0.
        Assert.True(CinputCheckCommon.CheckMaxLength("abc", "3"))
        Assert.False(CinputCheckCommon.CheckMaxLength("abcd", "3"))
        Assert.False(CinputCheckCommon.CheckMaxLength(-123, "3"))
        Assert.True(CinputCheckCommon.CheckMaxLength(Date.Today, "0"))
        Assert.True(CinputCheckCommon.CheckMaxLength(1.5, "3"))
        Assert.False(CinputCheckCommon.CheckMaxLength(1234.5D, "5"))
        Assert.False(CinputCheckCommon.CheckMaxLength("abc", "x"))
    End Sub

    <Fact>
    Public Sub CheckReQTreatsBlankTextFalseAndNothingAsMissing()
        ' Nothing, whitespace-only text and False count as missing; 0, True and a date count as
        ' present.
        Assert.False(CinputCheckCommon.CheckReQ(Nothing))
        Assert.False(CinputCheckCommon.CheckReQ("  "))
        Assert.True(CinputCheckCommon.CheckReQ("a"))
        Assert.True(CinputCheckCommon.CheckReQ(0))
        Assert.False(CinputCheckCommon.CheckReQ(False))
        Assert.True(CinputCheckCommon.CheckReQ(True))
        Assert.True(CinputCheckCommon.CheckReQ(Date.Today))
    End Sub

    <Fact>
    Public Sub CheckModeRefusesDigitsLettersAndHangulOutsideTheirModes()
        ' EnglishOnly refuses digits but lets '-' and '.' through. KoreanNumber accepts Hangul
        ' with digits yet refuses Latin letters, and Free accepts all three.
        Assert.True(CinputCheckCommon.CheckMode("123", CInputType.InputMode.NumberOnly))
        Assert.False(CinputCheckCommon.CheckMode("12A", CInputType.InputMode.NumberOnly))
        Assert.False(CinputCheckCommon.CheckMode("A1", CInputType.InputMode.EnglishOnly))
        Assert.True(CinputCheckCommon.CheckMode("a-b.c", CInputType.InputMode.EnglishOnly))
        Assert.False(CinputCheckCommon.CheckMode("가", CInputType.InputMode.EnglishNumber))
        Assert.True(CinputCheckCommon.CheckMode("가1", CInputType.InputMode.KoreanNumber))
        Assert.False(CinputCheckCommon.CheckMode("가a", CInputType.InputMode.KoreanNumber))
        Assert.True(CinputCheckCommon.CheckMode("가a1", CInputType.InputMode.Free))
    End Sub

    <Fact>
    Public Sub CheckFirstCharDropsAFirstCharacterTheModeRefuses()
        ' Each case is {mode, input, expected result text, expected return}. A refused first
        ' character is cut off, the rest is written to result, and False is returned. Only that
        ' one character goes, so "가가1" becomes "가1". An accepted input is copied whole with True.
        ' Free mode with "-A" and an empty input both return False and leave result untouched.
        Dim cases As Object()() = {
            New Object() {CInputType.CheckFirstCharMode.EngNum, "가12", "12", False},
            New Object() {CInputType.CheckFirstCharMode.EngNum, "-12", "12", False},
            New Object() {CInputType.CheckFirstCharMode.EngNum, "a12", "a12", True},
            New Object() {CInputType.CheckFirstCharMode.Eng, "1AB", "AB", False},
            New Object() {CInputType.CheckFirstCharMode.Num, "12", "12", True},
            New Object() {CInputType.CheckFirstCharMode.Num, "가가1", "가1", False},
            New Object() {CInputType.CheckFirstCharMode.HANEngNum, "가A", "가A", True},
            New Object() {CInputType.CheckFirstCharMode.HANEng, "1가", "가", False},
            New Object() {CInputType.CheckFirstCharMode.HANNum, "A1", "1", False},
            New Object() {CInputType.CheckFirstCharMode.HAN, "가", "가", True},
            New Object() {CInputType.CheckFirstCharMode.HAN, "A가", "가", False},
            New Object() {CInputType.CheckFirstCharMode.Free, "-A", "unchanged", False},
            New Object() {CInputType.CheckFirstCharMode.Num, "", "unchanged", False}}
        For Each c As Object() In cases
            Dim result As String = "unchanged"
            Assert.Equal(CBool(c(3)), CinputCheckCommon.CheckFirstChar(CStr(c(1)), result, CType(c(0), CInputType.CheckFirstCharMode)))
            Assert.Equal(CStr(c(2)), result)
        Next
    End Sub

    ''' <summary>
    ''' KORNAME is the name plus "명", which is why the expected messages below start with "TEXT명"
    ''' and "APPLICANT명".
    ''' </summary>
    Private Shared Function Meta(ByVal name As String, ByVal control As String, ByVal required As String, ByVal maxLength As String) As PairCollection(Of String, String)
        Dim item As New PairCollection(Of String, String)
        item.AddItem("NAME", name)
        item.AddItem("CONTROL", control)
        item.AddItem("KORNAME", name & "명")
        item.AddItem("REQUIRED", required)
        item.AddItem("MAX_LENGTH", maxLength)
        Return item
    End Function

    <Fact>
    Public Sub DoCheckAppliesTheMetaRulesThenTheCheckList()
        Dim screen As New ucExternalPayGuaranteeIssue
        Dim applicant As Control = ScreenTests.Field(Of CInputTextBox)(screen, "txtApplicant")
        applicant.Text = "ABCDEF"
        ' TEXT is required through a lower-case "y" and still counts as required. AMOUNT is empty
        ' but not required, so its limit of 3 produces no row.
        Dim metas As New List(Of PairCollection(Of String, String)) From {
            Meta("APPLICANT", "txtApplicant", "n", "-1"),
            Meta("TEXT", "txtGuaranteeText", "y", "5"),
            Meta("AMOUNT", "txtAmount", "N", "3")}
        Dim values As New List(Of PairCollection(Of String, String)) From {
            CXml_META_VALUE.MakeMetaValue("APPLICANT", "ABCDEF", "STRING"),
            CXml_META_VALUE.MakeMetaValue("TEXT", "", "STRING"),
            CXml_META_VALUE.MakeMetaValue("AMOUNT", "", "STRING")}
        ' This check-list entry overrides the meta for APPLICANT. The meta limit of -1 is not
        ' applied, but the limit 4 here is, so the six-character "ABCDEF" fails. The value is
        ' present, so REQUIRED Y adds no row.
        Dim checkItem As New PairCollection(Of String, String)
        checkItem.AddItem("MODE", "TEXT")
        checkItem.AddItem("MAX_LENGTH", "4")
        checkItem.AddItem("REQUIRED", "Y")
        Dim checkList As New Hashtable From {{"APPLICANT", checkItem}}

        Dim errors As List(Of PairCollection(Of String, String)) = CinputCheckCommon.DoCheck(checkList, values, metas, screen)
        Dim texts As New List(Of String)
        For Each row As PairCollection(Of String, String) In errors
            texts.Add(row.FindByKey("ERROR_TEXT")(0).Value)
        Next
        ' The meta-rule error comes first and the check-list error after it.
        Assert.Equal(New String() {"TEXT명는(은) 필수 입력 항목 입니다.", "APPLICANT명는 MAX LENGTH 허용치 [4] 보다 큰 길이입니다."}, texts)
        Assert.Equal("txtApplicant", errors(1).FindByKey("CONTROL_NAME")(0).Value)
    End Sub

    <Fact>
    Public Sub DoCrossCheckAppendsEachCallbacksRows()
        Dim first As IUIFormStandard.MyCrossCheckCallBack = Function(ByRef rows As List(Of PairCollection(Of String, String)))
                                                               CreateErrorList.AddErrorList(rows, "A", "a", "", Nothing, "N")
                                                               Return True
                                                           End Function
        ' The second callback sees an empty list, so each callback fills a list of its own.
        ' DoCrossCheck then appends those rows after the rows already in errors, in callback
        ' order.
        Dim second As IUIFormStandard.MyCrossCheckCallBack = Function(ByRef rows As List(Of PairCollection(Of String, String)))
                                                                Assert.Empty(rows)
                                                                CreateErrorList.AddErrorList(rows, "B", "b", "", Nothing, "N")
                                                                Return True
                                                            End Function
        Dim errors As New List(Of PairCollection(Of String, String))
        CreateErrorList.AddErrorList(errors, "EARLIER", "x", "", Nothing, "N")
        Assert.True(CinputCheckCommon.DoCrossCheck(New List(Of IUIFormStandard.MyCrossCheckCallBack) From {first, second}, errors))
        Assert.Equal(New String() {"EARLIER", "A", "B"}, errors.Select(Function(row) row.FindByKey("META_NAME")(0).Value).ToArray())
    End Sub

    <Fact>
    Public Sub PairsAndMetaDataAreFoundByKeyAndName()
        ' Add and AddItem both append, so keys may repeat. FindByKey returns every match in
        ' insertion order and an empty result for an absent key, while Value returns one pair and
        ' throws ArgumentOutOfRangeException when the key is absent.
        Dim pairs As New PairCollection(Of String, String)
        pairs.Add("K", "1")
        pairs.AddItem("L", "2")
        pairs.Add("K", "3")
        Assert.Equal(New String() {"1", "3"}, pairs.FindByKey("K").Select(Function(pair) pair.Value).ToArray())
        Assert.Empty(pairs.FindByKey("M"))
        Assert.Equal("2", pairs.Value("L").Value)
        Assert.Throws(Of ArgumentOutOfRangeException)(Function() pairs.Value("M"))

        Dim values As New List(Of PairCollection(Of String, String)) From {
            CXml_META_VALUE.MakeMetaValue("A", "first", "STRING"),
            CXml_META_VALUE.MakeMetaValue("A", "second", "STRING")}
        ' With two values named A, FindMetaData returns the first one. Type carries the third
        ' MakeMetaValue argument, and an absent name gives Nothing.
        Dim found As CMetaNameValueType = CMetaNameValueType.FindMetaData(values, "A")
        Assert.Equal("first", found.Value)
        Assert.Equal("STRING", found.Type)
        Assert.Null(CMetaNameValueType.FindMetaData(values, "B"))
    End Sub
End Class
