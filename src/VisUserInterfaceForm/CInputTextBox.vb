' A WinForms TextBox subclass that filters, rewrites and reflows what the user types or pastes,
' according to an input mode, length limits and optional line-wrapping rules. KeyPress is the main
' gate. It consumes control keys and rejects characters the current Mode does not allow. It
' inserts translated replacements itself and, in UseTransferInputMode, re-wraps every line to
' MaxInputCharsInLine and MaxInputLine before placing the caret. TextChanged then normalizes
' whatever reached Text by any route: it strips characters IsKoreanChar accepts in non-Korean
' modes, replaces special characters and wraps again. KeyPress, InsertString and TextChanged
' detach CInputTextBox_TextChanged around their own Text assignments so that normalization does
' not re-enter mid-edit, while the focus, Leave, Enabled and KeyUp handlers keep the
' required-field colors and placeholder text in step.
Imports System.Collections.Generic
Imports System.Text.RegularExpressions
Imports System.ComponentModel
Imports VisXmlHndlr
Namespace VisUserInterfaceForm
Public Class CInputTextBox
    Inherits TextBox

    ''' <summary>
    ''' COLOR_F_* values are applied by GotFocus, KeyUp and TextChanged, and COLOR_NF_* values by
    ''' LostFocus and EnabledChanged. The ISREQUIRED pair separates an empty required box from a
    ''' filled one. As set here both pairs hold the same LightGreen, so the two states look alike.
    ''' </summary>
    Private ReadOnly COLOR_F_ISREQUIRED As Color = Color.LightGreen
    Private ReadOnly COLOR_F_ISREQUIRED_FULL As Color = Color.LightGreen
    Private ReadOnly COLOR_F_BACKCOLOR As Color = Color.LightYellow
    Private ReadOnly COLOR_NF_ISREQUIRED As Color = Color.LightGreen
    Private ReadOnly COLOR_NF_ISREQUIRED_FULL As Color = Color.LightGreen
    Private ReadOnly COLOR_NF_BACKCOLOR As Color = Color.White
    Private ReadOnly COLOR_DISABLE_BACKCOLOR As Color = Color.Gainsboro
    ''' <summary>
    ''' Built by the Mask setter and rebuilt from Mask on every TextChanged while MaskUse is on.
    ''' TextChanged uses it only to verify the trimmed text.
    ''' </summary>
    Private myMaskedTextProvider As MaskedTextProvider = Nothing
    ''' <summary>
    ''' Current input mode, EnglishNumber until Mode is set. The Mode setter is its only writer and
    ''' also adjusts ImeMode, Mask and KeyinFillterUse. Some checks read _Mode and others read Mode;
    ''' both give the same value.
    ''' </summary>
    Private _Mode As CInputType.InputMode = CInputType.InputMode.EnglishNumber
    ''' <summary>
    ''' Set by KeyDown when the key code lies in the ranges IsKoreanKeyCode accepts and the key is
    ''' not an is_NotallowedChar character. While it is True, TextChanged skips all normalization in
    ''' the Korean and Free modes.
    ''' </summary>
    Private g_IsLastKeyKorean As Boolean = False
    Private _TextBoxDataList As New List(Of KeyValuePair(Of String, String))
    ''' <summary>
    ''' Turns on the multi-line wrapping behavior. Enter inserts CRLF by hand, KeyPress and
    ''' TextChanged reflow lines to MaxInputCharsInLine and keep at most MaxInputLine lines, and
    ''' MaxInputTotalChars is counted without the CRLFs.
    ''' </summary>
    Private bUseTransferInputMode As Boolean = False     'Line Feed
    ''' <summary>
    ''' Number of lines allowed. The setter also switches Multiline on for values above 1.
    ''' </summary>
    Private iMaxInputLine As Integer = 1                 '총줄수(Enter Counter)
    ''' <summary>
    ''' Line width used by both wrap passes. The default of 35 applies until the property is set.
    ''' </summary>
    Private iMaxInputCharsInLine As Integer = 35         '한줄에 허용되는 글자 숫자 
    ''' <summary>
    ''' Character limit in transfer mode, not counting CRLFs. It stays 0 until it is set directly or
    ''' derived by the MaxInputLine or MaxInputCharsInLine setter while transfer mode is on.
    ''' </summary>
    Private iMaxInputTotalChars As Integer               '입력허용 글자수 전체
    ''' <summary>
    ''' When on, the rebuild loops of KeyPress and TextChanged put a '+' in front of the first line
    ''' that does not already start with one.
    ''' </summary>
    Private bUseFirstPluseChar As Boolean = False
    ''' <summary>
    ''' When on, every typed character other than the exempt control keys must match
    ''' ReqularExpressionText, or the key is dropped.
    ''' </summary>
    Private bUseExpressionKeyInCkeck As Boolean = False
    Private _IsRequired As Boolean = False
    Private _checkFirstCharUse As Boolean = False
    ''' <summary>
    ''' Passed to CinputCheckCommon.CheckFirstChar in TextChanged while CheckFirstCharUse is on.
    ''' </summary>
    Private _CheckFirstCharMode As CInputType.CheckFirstCharMode = CInputType.CheckFirstCharMode.Free
    Private _ReqularExpressionText As String = ""
    Private _ReqularExpressionUse As Boolean = False
    ''' <summary>
    ''' When on, KeyPress inserts each ordinary typed character itself through GetTranslatedString
    ''' instead of letting the TextBox insert it.
    ''' </summary>
    Private _KeyinFillterUse As Boolean = True
    Private _MaskUse As Boolean = False
    Private _Mask As String = ""
    ''' <summary>
    ''' Placeholder text. Leave writes it into a blank box in DarkGray, and GotFocus clears it
    ''' again.
    ''' </summary>
    Private _TextDefault As String = ""
    Private _SerialType As CInputType.SerialType
    ''' <summary>
    ''' True by default, so special characters are rewritten into words unless the property is
    ''' turned off.
    ''' </summary>
    Private _UseTranslatedString As Boolean = True
    REM ========================================================Property
    Public Property UseTransferInputMode() As Boolean
        Get
            Return bUseTransferInputMode
        End Get
        Set(ByVal value As Boolean)
            ' Turning transfer mode on with more than one line reserves two characters of
            ' MaxLength for each line break. For example, 3 lines and 105 total characters give (3
            ' - 1) * 2 + 105 = 109. The current MaxInputTotalChars is used as it stands, so it
            ' must already be set, or the line properties must be set after this one, or the limit
            ' is built from 0.
            bUseTransferInputMode = value
            If UseTransferInputMode Then
                If MaxInputLine > 1 Then
                    MaxLength = ((MaxInputLine - 1) * 2) + MaxInputTotalChars
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Setting the line count also decides Multiline: 1 or less gives a single-line box. In
    ''' transfer mode with more than one line, it recomputes MaxInputTotalChars as lines times
    ''' MaxInputCharsInLine and MaxLength as that plus two per CRLF, so 3 lines at 35 give 105 and
    ''' 109. Outside transfer mode neither limit is touched, which makes the order of property
    ''' assignments matter.
    ''' </summary>
    Public Property MaxInputLine() As Integer
        Get
            Return iMaxInputLine
        End Get
        Set(ByVal value As Integer)
            iMaxInputLine = value
            If (value > 1) Then
                Multiline = True
            Else
                Multiline = False
            End If
            If UseTransferInputMode Then
                If MaxInputLine > 1 Then
                    MaxInputTotalChars = (MaxInputLine * MaxInputCharsInLine)
                    MaxLength = MaxInputTotalChars + ((MaxInputLine - 1) * 2)
                    Me.MaxLength = MaxInputTotalChars + ((MaxInputLine - 1) * 2)
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Changing the width recomputes the same two limits as MaxInputLine, again only in transfer
    ''' mode with more than one line. For example, 4 lines at 20 give 80 characters and a MaxLength
    ''' of 86.
    ''' </summary>
    Public Property MaxInputCharsInLine() As Integer
        Get
            Return iMaxInputCharsInLine
        End Get
        Set(ByVal value As Integer)
            iMaxInputCharsInLine = value
            If UseTransferInputMode Then
                If MaxInputLine > 1 Then
                    MaxInputTotalChars = (MaxInputLine * MaxInputCharsInLine)
                    MaxLength = MaxInputTotalChars + ((MaxInputLine - 1) * 2)
                    Me.MaxLength = MaxInputTotalChars + ((MaxInputLine - 1) * 2)
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Plain store. Unlike the line properties it does not update MaxLength, and the two line
    ''' setters overwrite it in transfer mode.
    ''' </summary>
    Public Property MaxInputTotalChars() As Integer
        Get
            Return iMaxInputTotalChars
        End Get
        Set(ByVal value As Integer)
            iMaxInputTotalChars = value
        End Set
    End Property
    Public Property UseFirstPluseChar() As Boolean
        Get
            Return bUseFirstPluseChar
        End Get
        Set(ByVal value As Boolean)
            bUseFirstPluseChar = value
        End Set
    End Property
    Public Property UseExpressionKeyInCkeck() As Boolean
        Get
            Return bUseExpressionKeyInCkeck
        End Get
        Set(ByVal value As Boolean)
            bUseExpressionKeyInCkeck = value
        End Set
    End Property
    ''' <summary>
    ''' Setting the flag paints the box at once, in COLOR_F_ISREQUIRED or COLOR_NF_BACKCOLOR. Later
    ''' color changes come from the focus, key and text events.
    ''' </summary>
    Public Property IsRequired() As Boolean
        Get
            Return _IsRequired
        End Get
        Set(ByVal value As Boolean)
            If value Then
                Me.BackColor = COLOR_F_ISREQUIRED
            Else
                Me.BackColor = COLOR_NF_BACKCOLOR
            End If
            _IsRequired = value
        End Set
    End Property
    Public Property CheckFirstCharUse() As Boolean
        Get
            Return _checkFirstCharUse
        End Get
        Set(ByVal value As Boolean)
            _checkFirstCharUse = value
        End Set
    End Property
    Public Property CheckFirstCharMod() As CInputType.CheckFirstCharMode
        Get
            Return _CheckFirstCharMode
        End Get
        Set(ByVal value As CInputType.CheckFirstCharMode)
            _CheckFirstCharMode = value
        End Set
    End Property
    ''' <summary>
    ''' Used per keystroke when UseExpressionKeyInCkeck is on and on Leave when ReqularExpressionUse
    ''' is on. A new Regex is built from it each time, so an invalid pattern throws
    ''' ArgumentException at that point rather than here.
    ''' </summary>
    Public Property ReqularExpressionText() As String
        Get
            Return _ReqularExpressionText
        End Get
        Set(ByVal value As String)
            _ReqularExpressionText = value
        End Set
    End Property
    Public Property ReqularExpressionUse() As Boolean
        Get
            Return _ReqularExpressionUse
        End Get
        Set(ByVal value As Boolean)
            _ReqularExpressionUse = value
        End Set
    End Property

    ''' <summary>
    ''' Defaults to True. The Mode setter turns it on again for ShortDate, LongDate and Email.
    ''' </summary>
    Public Property KeyinFillterUse() As Boolean
        Get
            Return _KeyinFillterUse
        End Get
        Set(ByVal value As Boolean)
            _KeyinFillterUse = value
        End Set
    End Property
    ''' <summary>
    ''' Only enables the mask check in TextChanged. Setting Mode to a date mode sets Mask but leaves
    ''' this flag as it was.
    ''' </summary>
    Public Property MaskUse() As Boolean
        Get
            Return _MaskUse
        End Get
        Set(ByVal value As Boolean)
            _MaskUse = value
        End Set
    End Property
    ''' <summary>
    ''' Setting the mode first picks the IME state: Disable for the English, number, phone, serial,
    ''' date and email modes, Hangul for the three Korean modes and Alpha for Free. Any other value
    ''' also gets Disable. The mode-specific defaults are applied before the value is stored, so
    ''' while they run _Mode still holds the previous mode.
    ''' </summary>
    Public Property Mode() As CInputType.InputMode
        Get
            Return _Mode
        End Get
        Set(ByVal value As CInputType.InputMode)
            If value = CInputType.InputMode.EnglishOnly Or value = CInputType.InputMode.NumberOnly Or value = CInputType.InputMode.EnglishNumber Or value = CInputType.InputMode.Phone Or value = CInputType.InputMode.SerialNumber Or value = CInputType.InputMode.LongDate Or value = CInputType.InputMode.ShortDate Or value = CInputType.InputMode.Email Or value = CInputType.InputMode.NSerialNumber Then
                Me.ImeMode = System.Windows.Forms.ImeMode.Disable
            ElseIf value = CInputType.InputMode.KoreanEnglish Or value = CInputType.InputMode.KoreanNumber Or value = CInputType.InputMode.KoreanOnly Then
                Me.ImeMode = System.Windows.Forms.ImeMode.Hangul
            ElseIf value = CInputType.InputMode.Free Then
                Me.ImeMode = System.Windows.Forms.ImeMode.Alpha
            Else
                Me.ImeMode = System.Windows.Forms.ImeMode.Disable
            End If

            ' The date modes install a digit mask, '##-##-##' for ShortDate and '####-##-##' for
            ' LongDate. Email clears the mask and resets CharacterCasing to Normal. NSerialNumber
            ' and every other mode leave Mask, KeyinFillterUse and casing unchanged.
            Select Case value
                Case CInputType.InputMode.ShortDate
                    REM 숫자만 포맷으로 설정일땐 mask로 숫자만 허용되므로
                    REM keyinFillter로 숫자만 허용하지 않고 입력을 받아야함.
                    Mask = "##-##-##"
                    KeyinFillterUse = True
                Case CInputType.InputMode.LongDate
                    REM 숫자만 포맷으로 설정일땐 mask로 숫자만 허용되므로
                    REM keyinFillter로 숫자만 허용하지 않고 입력을 받아야함.
                    Mask = "####-##-##"
                    KeyinFillterUse = True
                Case CInputType.InputMode.Email
                    Mask = ""
                    KeyinFillterUse = True
                    CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
                Case CInputType.InputMode.NSerialNumber
            End Select
            _Mode = value
        End Set
    End Property
    Public Property Mask() As String
        Get
            Return _Mask
        End Get
        Set(ByVal value As String)
            ' The stored value is the trimmed text, and a provider is built only when that is
            ' non-empty, from the untrimmed argument. A mask that MaskedTextProvider rejects
            ' raises an exception that is shown in a message box. In that case _Mask keeps the
            ' rejected text and myMaskedTextProvider keeps its previous object.
            Try
                _Mask = ""
                _Mask = Trim(value)
                If _Mask Is Nothing Or Not _Mask.Equals("") Then
                    myMaskedTextProvider = New MaskedTextProvider(value)
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message, "확인", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Set
    End Property
    ''' <summary>
    ''' Swaps CRLF line breaks for GlobalConst.C_SEPARATE_DOUBLEINTEGRAL, giving a single-line form
    ''' of multi-line text, and the setter swaps them back. An empty Text reads as an empty string.
    ''' The setter reads value.Length first, so it needs a non-Nothing string.
    ''' </summary>
    Public Property FormattedText() As String
        Get
            If Me.Text.Length > 0 Then
                Return MyBase.Text.Replace(vbCrLf, GlobalConst.C_SEPARATE_DOUBLEINTEGRAL)
            Else
                Return ""
            End If

        End Get
        Set(ByVal value As String)
            If value.Length > 0 Then
                MyBase.Text = value.Replace(GlobalConst.C_SEPARATE_DOUBLEINTEGRAL, vbCrLf)
            Else
                MyBase.Text = ""
            End If
        End Set
    End Property
    ''' <summary>
    ''' Nothing clears the placeholder without touching Text. Any other value is trimmed, stored and
    ''' shown at once as Text, which passes through TextChanged like typed input.
    ''' </summary>
    Public Property TextDefault() As String
        Get
            Return _TextDefault
        End Get
        Set(ByVal value As String)
            If value Is Nothing Then
                _TextDefault = ""
            Else
                _TextDefault = value.Trim
                Me.Text = _TextDefault

            End If
        End Set
    End Property
    ''' <summary>
    ''' Chooses which VisValidationCheck routine Leave calls in NSerialNumber mode.
    ''' </summary>
    Public Property SerialType() As CInputType.SerialType
        Get
            Return _SerialType
        End Get
        Set(ByVal value As CInputType.SerialType)
            _SerialType = value
        End Set
    End Property
    ''' <summary>
    ''' Switches many of the replacements made by GetTranslatedString and TextChanged. '$', '\',
    ''' '[', ']' and '~' are replaced whichever way it is set. When False, a '_' typed outside Email
    ''' mode passes KeyPress, and OnMyPaste filters the clipboard through
    ''' GlobalModule.FilterStringEnterKey.
    ''' </summary>
    <Description("금칙어의 사용 여부 선택합니다."), Browsable(True)> _
    Public Property UseTranslatedString() As Boolean
        Get
            Return _UseTranslatedString
        End Get
        Set(ByVal value As Boolean)
            _UseTranslatedString = value
        End Set
    End Property
    REM ========================================================Property End

    Private _AfterPosition As Integer = 0
    ''' <summary>
    ''' Caret index recorded by the last successful InsertString, which is the position plus the
    ''' inserted length. TextChanged resets it to 0 whenever Text becomes empty.
    ''' </summary>
    Public ReadOnly Property AfterPosition() As Integer
        Get
            Return _AfterPosition
        End Get
    End Property
    ''' <summary>
    ''' Inserts text from code with CInputTextBox_TextChanged detached, so mode filtering,
    ''' translation and wrapping are skipped for it. The handler is reattached even when the
    ''' insertion fails. For example, Text 'ABCD' with position 2 and data 'xy' gives 'ABxyCD' and
    ''' AfterPosition 4, while position 10 appends to give 'ABCDxy' and records 12. A negative
    ''' position or Nothing data throws inside the Try and returns False, leaving AfterPosition as
    ''' it was.
    ''' </summary>
    Public Function InsertString(ByVal position As Integer, ByVal data As String) As Boolean
        Dim ret As Boolean = False
        RemoveHandler Me.TextChanged, AddressOf CInputTextBox_TextChanged
        Try
            ' Position is a character index into Text. At or beyond its length the data is
            ' appended instead of inserted.
            If Me.Text.Length > position Then
                REM 지정된 위치에 문자열을 삽입시킴.
                Me.Text = Me.Text.Insert(position, data)
            Else
                Me.Text = Me.Text & data
            End If
            _AfterPosition = position + data.Length
            ret = True
        Catch ex As Exception
            ret = False
        End Try
        AddHandler Me.TextChanged, AddressOf CInputTextBox_TextChanged
        Return ret
    End Function
#Region "키입력 제어"
    ''' <summary>
    ''' Handles every character key. Control characters are consumed first, each with its own
    ''' action, and Ctrl+V runs a complete filtered paste. Ordinary characters then pass, in order,
    ''' through the per-key regex, the byte-length limit, the mode screens, manual insertion through
    ''' GetTranslatedString and, in transfer mode, a reflow of all lines with caret repositioning.
    ''' Any step that rejects the key sets e.Handled and exits, so each later step may assume the
    ''' earlier ones passed.
    ''' </summary>
    Private Sub CInputTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        Dim tmpTargetString As String = ""
        Dim tmpChar As String = ""
        ' UTF-16 code of the key. Values 1 to 26 are the Ctrl+letter codes: 1 is Ctrl+A, 3 Ctrl+C,
        ' 22 Ctrl+V, 24 Ctrl+X and 26 Ctrl+Z, while 8 and 13 are Backspace and Enter.
        Dim iKeyData As Integer = AscW(e.KeyChar)
        ' _StartingPoint may be reassigned later. _BasicSection keeps the caret as it was when the
        ' key arrived and anchors the final caret for translated special characters.
        Dim _StartingPoint As Integer = Me.SelectionStart           '시작위치 
        Dim _BasicSection As Integer = Me.SelectionStart
        ' _2ndmovingpos collects how far the transfer-mode wrap pass pushes the caret forward.
        ' _CursorPosAfterTransLOption is the caret target computed by the transfer-mode paste.
        Dim _2ndmovingpos As Integer = 0
        Dim _CursorPosAfterTransLOption As Integer = 0

        REM 금지문자 키입력 취소
        If (iKeyData > 0 And iKeyData < 27) And (iKeyData <> 8 And iKeyData <> 13 And iKeyData <> 1 And iKeyData <> 26 And iKeyData <> 3 And iKeyData <> 22 And iKeyData <> 24) Then
            ' Control codes without a branch of their own, for example 2 or 10, are swallowed with
            ' no effect.
            e.Handled = True
            Exit Sub
        ElseIf iKeyData = 1 Then        '^[a]
            ' Ctrl+A selects the whole text and is consumed, so no character is inserted.
            Me.SelectAll()
            e.Handled = True
            Exit Sub
        ElseIf iKeyData = 13 Then       'Enter Key(^[m])
            ' In transfer mode Enter inserts CRLF by hand. When the whole non-empty text is
            ' selected, Enter instead moves focus forward and leaves the text intact.
            If UseTransferInputMode Then
                If Me.SelectionLength = Me.Text.Length Then
                    If Me.SelectionLength > 0 Then
                        Me.FindForm().SelectNextControl(Me, True, True, True, True)
                        e.Handled = True
                        Exit Sub
                    End If
                    REM === 추가된 부분(행 카운트)
                    If Me.Text.Split(CChar(vbCrLf)).Length = MaxInputLine Then
                        ' Splitting on CChar(vbCrLf) uses only the CR, so the count is the number
                        ' of lines. Once MaxInputLine lines exist, Enter is ignored.
                        e.Handled = True
                        Exit Sub
                    End If
                    RemoveHandler Me.TextChanged, AddressOf CInputTextBox_TextChanged
                    Me.Text = Me.Text.Insert(_StartingPoint, vbCrLf)
                    ' The caret moves past both inserted characters, hence the +2.
                    Me.SelectionStart = _BasicSection + 2
                    Me.SelectionLength = 0
                    Me.ScrollToCaret()
                    AddHandler Me.TextChanged, AddressOf CInputTextBox_TextChanged
                    e.Handled = True
                Else
                    ' With a partial selection, the selection is deleted first, and a line break
                    ' is added only if the line count then differs from MaxInputLine. The key is
                    ' consumed either way.
                    If Me.SelectionLength > 0 Then
                        RemoveHandler Me.TextChanged, AddressOf CInputTextBox_TextChanged
                        Me.Text = Me.Text.Remove(Me.SelectionStart, Me.SelectionLength)
                        REM === 추가된 부분(행 카운트)
                        If Me.Text.Split(CChar(vbCrLf)).Length <> MaxInputLine Then
                            Me.Text = Me.Text.Insert(_StartingPoint, vbCrLf)
                            Me.SelectionStart = _BasicSection + 2
                            Me.SelectionLength = 0
                            Me.ScrollToCaret()
                        End If
                        AddHandler Me.TextChanged, AddressOf CInputTextBox_TextChanged
                        e.Handled = True
                    Else
                        REM === 추가된 부분(행 카운트)
                        If Me.Text.Split(CChar(vbCrLf)).Length = MaxInputLine Then
                            e.Handled = True
                            Exit Sub
                        End If
                        RemoveHandler Me.TextChanged, AddressOf CInputTextBox_TextChanged
                        Me.Text = Me.Text.Insert(_StartingPoint, vbCrLf)
                        Me.SelectionStart = _BasicSection + 2
                        Me.SelectionLength = 0
                        Me.ScrollToCaret()
                        e.Handled = True
                        AddHandler Me.TextChanged, AddressOf CInputTextBox_TextChanged
                    End If
                End If
            Else
                ' Outside UseTransferInputMode, Enter never inserts a line break. In single-line
                ' boxes KeyUp moves focus to the next control, as Tab does.
                e.Handled = True
            End If
            Exit Sub
        ElseIf iKeyData = 8 Then        'Backspace
            ' Backspace over a selection deletes it by hand with the handler detached and keeps
            ' the caret at the selection start. A plain Backspace is left to the TextBox, and the
            ' resulting TextChanged normalizes the text.
            If Me.SelectionLength > 0 Then
                RemoveHandler Me.TextChanged, AddressOf CInputTextBox_TextChanged
                Me.Text = Me.Text.Remove(Me.SelectionStart, Me.SelectionLength)
                Me.SelectionStart = _StartingPoint
                Me.ScrollToCaret()
                AddHandler Me.TextChanged, AddressOf CInputTextBox_TextChanged
                e.Handled = True
            Else
                Me.ScrollToCaret()
                e.Handled = False
            End If
            Exit Sub
        ElseIf iKeyData = 32 Then       'SpaceBar
            ' Space is refused only in NumberOnly. Elsewhere the TextBox inserts it directly,
            ' ahead of the checks further down, and it is never translated.
            If Me.Mode = CInputType.InputMode.NumberOnly Then
                e.Handled = True
            Else
                Me.ScrollToCaret()
                e.Handled = False
            End If
            Exit Sub
        ElseIf iKeyData = 47 Then       'divice
            ' '/' is refused in Email, Phone, ShortDate and NumberOnly. In every other mode it is
            ' handed to the TextBox at once, before the regex, length and mode checks further
            ' down.
            If (Me.Mode = CInputType.InputMode.Email) Or (Me.Mode = CInputType.InputMode.Phone) Or (Me.Mode = CInputType.InputMode.ShortDate) Or (Me.Mode = CInputType.InputMode.NumberOnly) Then
                e.Handled = True        'divice
                Exit Sub
            End If
            e.Handled = False
            Exit Sub
        ElseIf iKeyData = 3 Then        '^[c]    Copy
            ' Ctrl+C copies by hand and consumes the key. With nothing selected the clipboard is
            ' left as it was.
            If Me.SelectedText.Length > 0 Then
                Clipboard.SetText(Me.SelectedText)
            End If
            e.Handled = True
            Exit Sub
        ElseIf iKeyData = 27 Then       'shift -tab , ^[
            ' Escape (27) moves focus to the previous control, as Shift+Tab does.
            Me.FindForm().SelectNextControl(Me, False, True, True, True)
            e.Handled = True
            Exit Sub
        ElseIf iKeyData = 24 Then       '^[x]
            ' Ctrl+X uses the TextBox's own Cut, and the resulting TextChanged normalizes what
            ' remains.
            Me.Cut()
            e.Handled = True
            Exit Sub
        ElseIf iKeyData = 26 Then       'undo '^[z]
            ' Ctrl+Z is consumed, so the TextBox's own undo never runs from the keyboard.
            e.Handled = True
            Exit Sub
        ElseIf iKeyData = 22 Then       '^[v    Paste    
            ' Ctrl+V is pasted here rather than by the TextBox. Lengths are first checked in
            ' code-page-949 bytes against MaxLength, with the selected text subtracted because the
            ' paste replaces it. For example, MaxLength 20, a Text of 15 bytes with 5 selected and
            ' 9 bytes on the clipboard give 24 - 5 = 19, which is accepted.
            Dim _PasteMovingPos As Integer = 0
            _StartingPoint = Me.SelectionStart
            _BasicSection = Me.SelectionStart
            Dim iFilteredLength As Integer = 0
            If Me.SelectionLength > 0 Then
                iFilteredLength = GetStringByteLength(Me.Text.Substring(Me.SelectionStart, Me.SelectionLength))
            End If
            If Me.MaxLength < GetStringByteLength(Me.Text & Clipboard.GetText) - iFilteredLength Then
                MessageBox.Show("지정된 문자수(" & Me.MaxLength.ToString & "byte)를 넘어가는 내용은 붙여넣기가 불가능합니다.", "확인", MessageBoxButtons.OK, MessageBoxIcon.Information)
                e.Handled = True
                Exit Sub
            End If
            ' Transfer mode adds line and character limits measured on the raw clipboard. More
            ' CR-separated lines than MaxInputLine, or more characters than MaxInputTotalChars
            ' once CRLFs are removed, rejects the whole paste with a message.
            If UseTransferInputMode Then
                REM 복사된 내용이 정해진줄수를 넘어서면 종료
                If Clipboard.GetText.Split(CChar(vbCrLf)).Length > MaxInputLine Then
                    MessageBox.Show("지정된 라인(" & MaxInputLine.ToString & "행)을 넘어가는 내용은 복사가 불가능합니다.", "확인", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    e.Handled = True
                    Exit Sub
                End If
                REM 복사된 내용이 정해진글자수 넘어서면 종료
                If Clipboard.GetText.Replace(vbCrLf, "").Length > MaxInputTotalChars Then    'CHR count 로 체크
                    MessageBox.Show("지정된 문자수(" & MaxInputTotalChars.ToString & "byte)를 넘어가는 내용은 복사가 불가능합니다.", "확인", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    e.Handled = True
                    Exit Sub
                End If

                Dim myPasteBuffer As String = Clipboard.GetText

                If myPasteBuffer.Length > 0 Then
                    ' Each pasted character is screened the way KeyPress screens typed ones.
                    ' Digits and ASCII letters pass only in modes that take them, space, CR and LF
                    ' always pass, a few punctuation marks pass by mode, and any other character
                    ' passes only if is_NotallowedChar lists it or it is Korean. Continue For
                    ' drops one character and keeps the rest. For example, in EnglishOnly 'ab1-c'
                    ' becomes 'abc', because digits and '-' are refused there.
                    For Each k As Char In myPasteBuffer
                        If _Mode = CInputType.InputMode.Free Then
                            'do nothing
                        Else
                            If k >= "0" And k <= "9" Then
                                If _Mode = CInputType.InputMode.Free Or _Mode = CInputType.InputMode.NumberOnly Or _Mode = CInputType.InputMode.KoreanNumber Or (Mode = CInputType.InputMode.EnglishNumber) Or (_Mode = CInputType.InputMode.Phone) Or (_Mode = CInputType.InputMode.LongDate) Or (_Mode = CInputType.InputMode.ShortDate) Or (_Mode = CInputType.InputMode.Email) Or (_Mode = CInputType.InputMode.SerialNumber) Or (_Mode = CInputType.InputMode.NSerialNumber) Or (_Mode = CInputType.InputMode.Email) Then
                                Else
                                    Continue For
                                End If
                            ElseIf k >= "a" And k <= "z" Or k >= "A" And k <= "Z" Then
                                If _Mode = CInputType.InputMode.Free Or _Mode = CInputType.InputMode.EnglishOnly Or (Mode = CInputType.InputMode.EnglishNumber) Or (Mode = CInputType.InputMode.KoreanEnglish) Or (_Mode = CInputType.InputMode.Email) Or (_Mode = CInputType.InputMode.SerialNumber) Then
                                Else
                                    Continue For
                                End If
                            Else
                                REM 공백문자 가능모드 =>개행문자 
                                If k = " " Or k = vbCr Or k = vbLf Then
                                    'do nothing
                                ElseIf k = "_" Then
                                    ' '_' survives only in Email mode. tmpChar is overwritten by
                                    ' the translation further down in any case.
                                    If _Mode = CInputType.InputMode.Email Then
                                        tmpChar = k
                                    Else
                                        Continue For
                                    End If
                                ElseIf k = "/" Then
                                    ' '/' passes this screen except in Email, Phone, ShortDate and
                                    ' NumberOnly. The strict screen that follows also drops it in
                                    ' SerialNumber, LongDate, NSerialNumber and EnglishOnly.
                                    If (Mode = CInputType.InputMode.Email) Or (Mode = CInputType.InputMode.Phone) Or (Mode = CInputType.InputMode.ShortDate) Or (Mode = CInputType.InputMode.NumberOnly) Then
                                        Continue For
                                    Else
                                        tmpChar = k
                                    End If
                                ElseIf k = "-" Or k = "~" Then
                                    ' '-' and '~' are refused only in NumberOnly, KoreanOnly and
                                    ' EnglishOnly. A kept '~' becomes '-' in translation.
                                    If (Mode = CInputType.InputMode.NumberOnly) Or (Mode = CInputType.InputMode.KoreanOnly) Or (Mode = CInputType.InputMode.EnglishOnly) Then
                                        Continue For
                                    End If
                                ElseIf k = "+" Or k = "'" Or k = "." Or k = "," Or k = ":" Or k = "(" Or k = ")" Or k = "*" Then
                                    ' These eight marks are refused in the six modes listed. Phone
                                    ' keeps only the parentheses, Email keeps only the dot, and
                                    ' the remaining modes pass all eight on to the strict screen.
                                    If (Mode = CInputType.InputMode.KoreanOnly) Or (Mode = CInputType.InputMode.LongDate) Or (Mode = CInputType.InputMode.NSerialNumber) Or (Mode = CInputType.InputMode.NumberOnly) Or (Mode = CInputType.InputMode.SerialNumber) Or (Mode = CInputType.InputMode.ShortDate) Then
                                        Continue For
                                    ElseIf (Mode = CInputType.InputMode.Phone) Then
                                        If k = "(" Or k = ")" Then
                                            'do nothing
                                        Else
                                            Continue For
                                        End If
                                    ElseIf (Mode = CInputType.InputMode.Email) Then
                                        If k = "." Then
                                            'do nothing
                                        Else
                                            Continue For
                                        End If
                                    End If
                                Else
                                    If Not (is_NotallowedChar(k) Or IsKoreanChar(k)) Then
                                        Continue For
                                    End If
                                End If
                            End If
                        End If
                        ' A second screen for the strict modes removes the is_NotallowedChar
                        ' characters and + , . / ' : even where the first screen let them through.
                        ' '(' and ')' survive it, so Phone keeps them.
                        If (Me.Mode = CInputType.InputMode.Phone) Or (Me.Mode = CInputType.InputMode.SerialNumber) Or (Me.Mode = CInputType.InputMode.ShortDate) Or (Me.Mode = CInputType.InputMode.LongDate) Or (Me.Mode = CInputType.InputMode.NSerialNumber) Or (Me.Mode = CInputType.InputMode.NumberOnly) Or (Me.Mode = CInputType.InputMode.EnglishOnly) Then
                            If is_NotallowedChar(k) Then
                                Continue For
                            ElseIf (k = "+") Or (k = ",") Or (k = ".") Or (k = "/") Or (k = "'") Or (k = ":") Then
                                Continue For
                            End If
                        End If
                        ' Survivors are translated one at a time, so a single pasted '&'
                        ' contributes 'AND' while UseTranslatedString is on, and the result can be
                        ' longer than the clipboard text.
                        tmpChar = GetTranslatedString(k)
                        tmpTargetString &= tmpChar
                    Next
                    ' Characters IsKoreanChar accepts are kept only in Free and the three Korean
                    ' modes. Elsewhere RemoveKoreanCharInBuff strips them from the translated
                    ' text.
                    If Me.Mode = CInputType.InputMode.Free Or Me.Mode = CInputType.InputMode.KoreanEnglish Or Me.Mode = CInputType.InputMode.KoreanNumber Or Me.Mode = CInputType.InputMode.KoreanOnly Then
                        'do nothing
                    Else
                        tmpTargetString = RemoveKoreanCharInBuff(tmpTargetString)
                    End If
                    ' An empty result, such as a paste made only of refused characters, inserts
                    ' nothing. Otherwise the translated text is checked again against
                    ' MaxInputTotalChars without CRLFs, first alone and then together with the
                    ' existing text minus the selection.
                    If tmpTargetString.Length > 0 Then
                        REM 복사된 내용이 정해진글자수 넘어서면 종료
                        If tmpTargetString.Replace(vbCrLf, "").Length > MaxInputTotalChars Then
                            MessageBox.Show("지정된 문자수(" & MaxInputTotalChars.ToString & "byte)를 넘어가는 내용은 복사가 불가능합니다.", "확인", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            e.Handled = True
                            Exit Sub
                        End If

                        If Me.Text.Replace(vbCrLf, "").Length - Me.SelectionLength + tmpTargetString.Replace(vbCrLf, "").Length > MaxInputTotalChars Then
                            MessageBox.Show("지정된 문자수(" & MaxInputTotalChars.ToString & "byte)를 초과 합니다", "확인", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            e.Handled = True
                            Exit Sub
                        End If
                        REM 추가된 부분(행 카운트)
                        If Me.Text.Split(CChar(vbCrLf)).Length = MaxInputLine Then
                            ' When the text already has MaxInputLine lines, the paste is cut to
                            ' the room left on the last line. For example, width 35, a last line
                            ' of 30 characters and a 12-character paste keep only the first 5
                            ' pasted characters. A last line that is already full leaves the paste
                            ' uncut.
                            If Me.Text.Split(CChar(vbCrLf))(MaxInputLine - 1).Length + tmpTargetString.Length > MaxInputCharsInLine Then
                                If MaxInputCharsInLine - Me.Text.Split(CChar(vbCrLf))(MaxInputLine - 1).Length > 0 Then
                                    tmpTargetString = tmpTargetString.Substring(0, MaxInputCharsInLine - Me.Text.Split(CChar(vbCrLf))(MaxInputLine - 1).Replace(vbLf, "").Length)
                                End If
                            End If
                        End If
                        ' Before inserting, _PasteMovingPos estimates how many CRLFs the wrap pass
                        ' will add before the caret: two for each full line width reached by the
                        ' caret's column plus the pasted length.
                        RemoveHandler Me.TextChanged, AddressOf CInputTextBox_TextChanged
                        If Me.SelectionLength > 0 Then
                            Dim forCompareBuffer As String = Me.Text.Substring(0, Me.SelectionStart)
                            ' iHeadPos is where the caret's line starts, just after the last
                            ' CRLF before it. The tail is the caret's column plus the pasted
                            ' length.
                            Dim iHeadPos As Integer = forCompareBuffer.LastIndexOf(vbCrLf) + 2    '헤드위치
                            Dim iTailPos As Integer = _StartingPoint - iHeadPos + tmpTargetString.Length              '테일위치
                            If iTailPos > MaxInputCharsInLine Then
                                ' Example: caret at column 30, width 35 and 12 pasted characters
                                ' give a tail of 42, and Floor(42 / 35) * 2 = 2. CRLFs already
                                ' inside the pasted text are subtracted, because their breaks are
                                ' already part of its length.
                                _PasteMovingPos += CInt(Math.Floor(iTailPos / MaxInputCharsInLine) * 2)
                                If ((tmpTargetString.Length - tmpTargetString.Replace(vbCrLf, "").Length) > 0) Then
                                    _PasteMovingPos -= (tmpTargetString.Length - tmpTargetString.Replace(vbCrLf, "").Length)
                                End If
                            End If

                            ' The selection is removed only after its position has been used for
                            ' the estimate, and the paste then goes in at the old selection start.
                            Me.Text = Me.Text.Remove(Me.SelectionStart, Me.SelectionLength)
                        Else
                            Dim forCompareBuffer As String = ""
                            Dim iHeadPos As Integer = 0
                            Dim iTailPos As Integer = 0
                            If Me.SelectionStart = 0 Then
                                iTailPos = tmpTargetString.Length
                            Else
                                forCompareBuffer = Me.Text.Substring(0, Me.SelectionStart)
                                iHeadPos = forCompareBuffer.LastIndexOf(vbCrLf) + 2    '헤드위치
                                iTailPos = _StartingPoint - iHeadPos + tmpTargetString.Length              '테일위치
                            End If
                            ' Without a selection the same estimate is made without subtracting
                            ' pasted CRLFs. At the start of the text the tail is just the pasted
                            ' length, so a 40-character paste at width 35 gives 2.
                            _PasteMovingPos = CInt(Math.Floor(iTailPos / MaxInputCharsInLine) * 2)
                        End If
                        Me.Text = Me.Text.Insert(_StartingPoint, tmpTargetString)
                        ' The paste is not finished here: e.Handled stays False and the handler
                        ' falls through to the later checks. There the transfer-mode wrap pass
                        ' reflows the text and places the caret at this target, unless a later
                        ' mode check consumes the key first.
                        _CursorPosAfterTransLOption = _StartingPoint + tmpTargetString.Length + _PasteMovingPos
                        Me.SelectionLength = 0
                        Me.ScrollToCaret()
                        AddHandler Me.TextChanged, AddressOf CInputTextBox_TextChanged
                    End If
                End If
            Else
                ' Outside transfer mode the raw clipboard length, in characters, must fit
                ' MaxLength before any filtering.
                If Clipboard.GetText.Length > Me.MaxLength Then
                    MessageBox.Show("지정된 문자수(" & Me.MaxLength.ToString & "byte)를 넘어가는 내용은 복사가 불가능합니다.", "확인", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    e.Handled = True
                    Exit Sub
                End If
                Dim myPasteBuffer As String = Clipboard.GetText
                If myPasteBuffer.Length > 0 Then
                    ' Same character screen as the transfer-mode paste, except that CR, LF and '/'
                    ' have no branch. They reach the last branch and, in every mode but Free, are
                    ' dropped, because is_NotallowedChar does not list them and they are not
                    ' Korean.
                    For Each k As Char In myPasteBuffer
                        If _Mode = CInputType.InputMode.Free Then
                            'do nothing
                        Else
                            If k >= "0" And k <= "9" Then
                                If _Mode = CInputType.InputMode.Free Or _Mode = CInputType.InputMode.NumberOnly Or _Mode = CInputType.InputMode.KoreanNumber Or (Mode = CInputType.InputMode.EnglishNumber) Or (_Mode = CInputType.InputMode.Phone) Or (_Mode = CInputType.InputMode.LongDate) Or (_Mode = CInputType.InputMode.ShortDate) Or (_Mode = CInputType.InputMode.Email) Or (_Mode = CInputType.InputMode.SerialNumber) Or (_Mode = CInputType.InputMode.NSerialNumber) Or (_Mode = CInputType.InputMode.Email) Then
                                Else
                                    Continue For
                                End If
                            ElseIf k >= "a" And k <= "z" Or k >= "A" And k <= "Z" Then
                                If _Mode = CInputType.InputMode.Free Or _Mode = CInputType.InputMode.EnglishOnly Or (Mode = CInputType.InputMode.EnglishNumber) Or (Mode = CInputType.InputMode.KoreanEnglish) Or (_Mode = CInputType.InputMode.Email) Or (_Mode = CInputType.InputMode.SerialNumber) Then
                                Else
                                    Continue For
                                End If
                            Else
                                REM 공백문자 가능모드 =>개행문자 
                                If k = " " Then
                                    'do nothing
                                ElseIf k = "_" Then
                                    If _Mode = CInputType.InputMode.Email Then
                                        tmpChar = k
                                    Else
                                        Continue For
                                    End If

                                ElseIf k = "-" Or k = "~" Then
                                    If (Mode = CInputType.InputMode.NumberOnly) Or (Mode = CInputType.InputMode.KoreanOnly) Or (Mode = CInputType.InputMode.EnglishOnly) Then
                                        Continue For
                                    End If
                                ElseIf k = "+" Or k = "'" Or k = "." Or k = "," Or k = ":" Or k = "(" Or k = ")" Or k = "*" Then
                                    If (Mode = CInputType.InputMode.KoreanOnly) Or (Mode = CInputType.InputMode.LongDate) Or (Mode = CInputType.InputMode.NSerialNumber) Or (Mode = CInputType.InputMode.NumberOnly) Or (Mode = CInputType.InputMode.SerialNumber) Or (Mode = CInputType.InputMode.ShortDate) Then
                                        Continue For
                                    ElseIf (Mode = CInputType.InputMode.Phone) Then
                                        If k = "(" Or k = ")" Then
                                            'do nothing
                                        Else
                                            Continue For
                                        End If
                                    ElseIf (Mode = CInputType.InputMode.Email) Then
                                        If k = "." Then
                                            'do nothing
                                        Else
                                            Continue For
                                        End If
                                    End If
                                Else
                                    If Not (is_NotallowedChar(k) Or IsKoreanChar(k)) Then
                                        Continue For
                                    End If
                                End If
                            End If
                        End If
                        If (Me.Mode = CInputType.InputMode.Phone) Or (Me.Mode = CInputType.InputMode.SerialNumber) Or (Me.Mode = CInputType.InputMode.ShortDate) Or (Me.Mode = CInputType.InputMode.LongDate) Or (Me.Mode = CInputType.InputMode.NSerialNumber) Or (Me.Mode = CInputType.InputMode.NumberOnly) Or (Me.Mode = CInputType.InputMode.EnglishOnly) Then
                            If is_NotallowedChar(k) Then
                                Continue For
                            ElseIf (k = "+") Or (k = ",") Or (k = ".") Or (k = "/") Or (k = "'") Or (k = ":") Then
                                Continue For
                            End If
                        End If
                        tmpChar = GetTranslatedString(k)
                        tmpTargetString &= tmpChar
                    Next
                    If Me.Mode = CInputType.InputMode.Free Or Me.Mode = CInputType.InputMode.KoreanEnglish Or Me.Mode = CInputType.InputMode.KoreanNumber Or Me.Mode = CInputType.InputMode.KoreanOnly Then
                        'do nothing
                    Else
                        tmpTargetString = RemoveKoreanCharInBuff(tmpTargetString)
                    End If
                    If tmpTargetString.Length > 0 Then
                        ' Here the translated text is measured in characters against MaxLength,
                        ' first alone and then with the current text minus the selection. For
                        ' example, MaxLength 10, Text 'ABCDEFG', nothing selected and a paste that
                        ' translates to 'AND' give 7 + 3 = 10, which fits.
                        If tmpTargetString.Length > Me.MaxLength Then
                            MessageBox.Show("지정된 문자수(" & Me.MaxLength.ToString & "byte)를 넘어가는 내용은 붙여넣기가 불가능합니다.", "확인", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            e.Handled = True
                            Exit Sub
                        End If
                        If Me.Text.Length - Me.SelectionLength + tmpTargetString.Length > Me.MaxLength Then
                            MessageBox.Show("지정된 문자수(" & Me.MaxLength.ToString & "byte)를 초과 합니다.", "확인", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            e.Handled = True
                            Exit Sub
                        End If
                        ' The selection is removed and the paste inserted with the handler
                        ' detached, so TextChanged does not run on text that is already
                        ' translated. The caret ends just after the paste.
                        RemoveHandler Me.TextChanged, AddressOf CInputTextBox_TextChanged
                        If Me.SelectionLength > 0 Then
                            Me.Text = Me.Text.Remove(_StartingPoint, Me.SelectionLength)
                        End If
                        Me.Text = Me.Text.Insert(_StartingPoint, tmpTargetString)
                        Me.SelectionStart = _StartingPoint + tmpTargetString.Length
                        Me.SelectionLength = 0
                        AddHandler Me.TextChanged, AddressOf CInputTextBox_TextChanged
                    End If
                End If
                e.Handled = True
                Exit Sub
            End If
        End If
        REM === 금지문자오픈기능
        If UseExpressionKeyInCkeck Then
            ' Control characters are exempt from the per-key regex, and every other key must match
            ' ReqularExpressionText. The Regex is rebuilt on each key press, so a change to the
            ' pattern takes effect at the next key. For example, the pattern '[0-9]' refuses 'a'
            ' and accepts '7'.
            If Not ((e.KeyChar = Chr(Keys.None)) Or (e.KeyChar = Chr(Keys.Back)) Or (e.KeyChar = Chr(Keys.Tab)) Or (e.KeyChar = Chr(Keys.Enter)) Or (e.KeyChar = Chr(10))) Then
                Dim newregex As Regex
                newregex = New Regex(ReqularExpressionText)
                If Not newregex.IsMatch(CStr(e.KeyChar)) Then
                    e.Handled = True
                    Exit Sub
                End If
            End If
        End If
        REM === 금지문자오픈기능 End

        REM Enter Key 입력 취소
        If ((Not Me.Multiline) And iKeyData = 13) Then
            Exit Sub
        End If
        ' Byte-length gate for ordinary keys. The text without CR and LF, minus the selected
        ' bytes, plus the key's bytes in code page 949 must not exceed MaxLength. For example,
        ' with MaxLength 10 and nine ASCII characters there is room for one more ASCII key but not
        ' for a character that encodes to two bytes. The key is measured before translation, so
        ' '&' counts as one byte although it may become 'AND'.
        If Not (
    (iKeyData = 22) Or
    (iKeyData = 32) Or
    (e.KeyChar = Chr(Keys.None)) Or
    (e.KeyChar = Chr(Keys.Back)) Or
    (e.KeyChar = Chr(Keys.Tab)) Or
    (e.KeyChar = Chr(Keys.Enter)) Or
    (e.KeyChar = Chr(10))) Then
            Dim tmpTest As String = Me.Text.Replace(vbCr, "").Replace(vbLf, "").Replace(vbCrLf, "")
            Dim iFilteredLength As Integer = 0
            If Me.SelectionLength > 0 Then
                iFilteredLength = GetStringByteLength(Me.Text.Substring(Me.SelectionStart, Me.SelectionLength).Replace(vbCr, "").Replace(vbLf, "").Replace(vbCrLf, ""))
            End If
            Dim TmpStringBuffer As String = e.KeyChar.ToString
            Dim iTextLen As Integer = 0
            Dim iSelectLen As Integer = 0
            iTextLen = GetStringByteLength(tmpTest)
            iSelectLen = GetStringByteLength(TmpStringBuffer)

            If (iTextLen - iFilteredLength + iSelectLen) > Me.MaxLength Then
                MessageBox.Show("지정된 문자수(" & Me.MaxLength.ToString & "byte)를 초과 합니다", "확인", MessageBoxButtons.OK, MessageBoxIcon.Information)
                e.KeyChar = Nothing
                e.Handled = True
                Exit Sub
            End If
        End If
        ' Mode screen for typed characters, with the same rules as the paste screens. A refused
        ' key sets e.Handled and ends the handler. Free mode skips the screen entirely.
        If Mode = CInputType.InputMode.Free Then
            'do nothing
        Else
            If e.KeyChar >= "0" And e.KeyChar <= "9" Then
                If _Mode = CInputType.InputMode.Free Or _Mode = CInputType.InputMode.NumberOnly Or _Mode = CInputType.InputMode.KoreanNumber Or (Mode = CInputType.InputMode.EnglishNumber) Or (_Mode = CInputType.InputMode.Phone) Or (_Mode = CInputType.InputMode.LongDate) Or (_Mode = CInputType.InputMode.ShortDate) Or (_Mode = CInputType.InputMode.Email) Or (_Mode = CInputType.InputMode.SerialNumber) Or (_Mode = CInputType.InputMode.NSerialNumber) Or (_Mode = CInputType.InputMode.Email) Then
                Else
                    e.Handled = True
                    Exit Sub
                End If
            ElseIf e.KeyChar >= "a" And e.KeyChar <= "z" Or e.KeyChar >= "A" And e.KeyChar <= "Z" Then
                If _Mode = CInputType.InputMode.Free Or _Mode = CInputType.InputMode.EnglishOnly Or _Mode = CInputType.InputMode.EnglishNumber Or _Mode = CInputType.InputMode.KoreanEnglish Or _Mode = CInputType.InputMode.Email Or _Mode = CInputType.InputMode.SerialNumber Then
                Else
                    e.Handled = True
                    Exit Sub
                End If
            Else
                REM 공백문자 가능모드 =>개행문자 
                If e.KeyChar = " " Then '32
                    'do nothing
                ElseIf e.KeyChar = "_" Then
                    ' '_' is always accepted in Email mode. In other modes it is refused while
                    ' UseTranslatedString is on and accepted while it is off.
                    If _Mode = CInputType.InputMode.Email Then
                        tmpChar = "_"
                    Else
                        If _UseTranslatedString Then
                            e.Handled = True
                            Exit Sub
                        End If
                    End If
                ElseIf e.KeyChar = "-" Or e.KeyChar = "~" Then
                    If (Mode = CInputType.InputMode.NumberOnly) Or (Mode = CInputType.InputMode.KoreanOnly) Or (Mode = CInputType.InputMode.EnglishOnly) Then
                        e.Handled = True    '-')
                        Exit Sub
                    End If
                ElseIf e.KeyChar = "+" Or e.KeyChar = "'" Or e.KeyChar = "." Or e.KeyChar = "," Or e.KeyChar = ":" Or e.KeyChar = "(" Or e.KeyChar = ")" Or e.KeyChar = "*" Or iKeyData = 22 Then       '+ ' . , : * ( )
                    ' Ctrl+V (22) also enters this branch after a transfer-mode paste. In the
                    ' modes that consume it here, and in Phone and Email, the wrap pass further
                    ' down is skipped for that paste.
                    If (Mode = CInputType.InputMode.KoreanOnly) Or (Mode = CInputType.InputMode.LongDate) Or (Mode = CInputType.InputMode.NSerialNumber) Or (Mode = CInputType.InputMode.NumberOnly) Or (Mode = CInputType.InputMode.SerialNumber) Or (Mode = CInputType.InputMode.ShortDate) Then
                        e.Handled = True
                        Exit Sub
                    ElseIf (Mode = CInputType.InputMode.Phone) Then
                        If (e.KeyChar = "(") Or (e.KeyChar = ")") Then
                        Else
                            e.Handled = True
                            Exit Sub
                        End If
                    ElseIf (Mode = CInputType.InputMode.Email) Then
                        If (e.KeyChar = ".") Then
                        Else
                            e.Handled = True
                            Exit Sub
                        End If
                    End If
                Else
                    '금지문자의 경우 별도 금지문자설정 루틴에서 적용되도록. 
                    If Not (is_NotallowedChar(e.KeyChar.ToString) Or IsKoreanChar(e.KeyChar)) Then
                        ' Any other character passes only if it is one of the is_NotallowedChar
                        ' characters, which are translated later, or if it is Korean.
                        e.Handled = True    '-')
                        Exit Sub
                    End If
                End If
            End If
        End If
        ' Strict modes then drop the is_NotallowedChar characters and + , . / ' : outright, so in
        ' Phone or NumberOnly a typed '&' never reaches translation.
        If (Me.Mode = CInputType.InputMode.Phone) Or (Me.Mode = CInputType.InputMode.SerialNumber) Or (Me.Mode = CInputType.InputMode.ShortDate) Or (Me.Mode = CInputType.InputMode.LongDate) Or (Me.Mode = CInputType.InputMode.NSerialNumber) Or (Me.Mode = CInputType.InputMode.NumberOnly) Or (Me.Mode = CInputType.InputMode.EnglishOnly) Then
            If is_NotallowedChar(e.KeyChar.ToString) Then
                e.Handled = True
                Exit Sub
            ElseIf (e.KeyChar = "+") Or (e.KeyChar = ",") Or (e.KeyChar = ".") Or (e.KeyChar = "/") Or (e.KeyChar = "'") Or (e.KeyChar = ":") Then
                e.Handled = True
                Exit Sub
            End If
        End If
        ' Multiline boxes remove a selection before the key is inserted, because the manual
        ' insertion further down inserts at the caret and does not replace selected text. The
        ' removal is skipped when the result would exceed MaxInputTotalChars, which is counted
        ' here with the CRLFs included.
        If Multiline Then
            If Not (iKeyData = 13) Then '13=Enter key
                REM 선택된 값이 존재 할 경우 
                REM 지정된 문자시에는 제거되지않고 대체되므로
                REM 선택된 값이 존재할시에는 제거해주어야함.
                If Me.SelectionLength > 0 Then
                    RemoveHandler Me.TextChanged, AddressOf CInputTextBox_TextChanged
                    Dim tmpGlobalString As String = GetTranslatedString(Chr(iKeyData))
                    If Me.Text.Length + tmpGlobalString.Length - Me.SelectionLength > MaxInputTotalChars Then
                    Else
                        Me.Text = Me.Text.Remove(Me.SelectionStart, Me.SelectionLength)
                        Me.SelectionStart = _StartingPoint
                    End If
                    AddHandler Me.TextChanged, AddressOf CInputTextBox_TextChanged
                    REM 엔터 삭제 키 처리 추가 20100210
                    If (iKeyData = 8) Then
                        e.Handled = True
                        Exit Sub
                    End If

                End If
            End If
        Else
            If Not (iKeyData = 13) Then '13=Enter key
                ' Single-line boxes repeat the strict-mode screen with KoreanOnly added. They
                ' remove a selection only when the remaining text plus the translated key fits
                ' MaxLength, and the caret is put back at the original selection start either way.
                If (Me.Mode = CInputType.InputMode.Phone) Or (Me.Mode = CInputType.InputMode.SerialNumber) Or (Me.Mode = CInputType.InputMode.ShortDate) Or (Me.Mode = CInputType.InputMode.LongDate) Or (Me.Mode = CInputType.InputMode.NSerialNumber) Or (Me.Mode = CInputType.InputMode.NumberOnly) Or (Me.Mode = CInputType.InputMode.EnglishOnly) Or (Me.Mode = CInputType.InputMode.KoreanOnly) Then
                    If is_NotallowedChar(e.KeyChar.ToString) Then
                        e.Handled = True
                        Exit Sub
                    ElseIf (e.KeyChar = "+") Or (e.KeyChar = ",") Or (e.KeyChar = ".") Or (e.KeyChar = "/") Or (e.KeyChar = "'") Or (e.KeyChar = ":") Then
                        e.Handled = True
                        Exit Sub
                    End If
                End If

                REM 선택된 값이 존재 할 경우 
                REM 지정된 문자시에는 제거되지않고 대체되므로
                REM 선택된 값이 존재할시에는 제거해주어야함.
                If Me.SelectionLength > 0 Then
                    RemoveHandler Me.TextChanged, AddressOf CInputTextBox_TextChanged
                    Dim tmpGlobalString As String = GetTranslatedString(Chr(iKeyData))
                    If (Me.Text.Remove(Me.SelectionStart, Me.SelectionLength).Length + tmpGlobalString.Length) > Me.MaxLength Then
                    Else
                        Me.Text = Me.Text.Remove(Me.SelectionStart, Me.SelectionLength)
                    End If
                    Me.SelectionStart = _StartingPoint
                    AddHandler Me.TextChanged, AddressOf CInputTextBox_TextChanged
                End If
            End If
        End If
        If _KeyinFillterUse Then
            ' Korean characters pass in Free mode or when _Mode's enumeration value is at least
            ' that of KoreanNumber, KoreanEnglish or KoreanOnly. Which other modes admit them
            ' therefore depends on the declared order of CInputType.InputMode.
            If IsKoreanChar(e.KeyChar) Then
                If _Mode = CInputType.InputMode.Free Or
                   _Mode >= CInputType.InputMode.KoreanNumber Or
                   _Mode >= CInputType.InputMode.KoreanEnglish Or
                   _Mode >= CInputType.InputMode.KoreanOnly Then
                Else
                    e.Handled = True
                    Exit Sub
                End If
            Else
                If (e.KeyChar = Chr(Keys.None)) Or (e.KeyChar = Chr(Keys.Back)) Or (e.KeyChar = Chr(Keys.Tab)) Or (e.KeyChar = Chr(Keys.Enter)) Or (e.KeyChar = Chr(10)) Then
                    REM do nothing
                ElseIf iKeyData = 32 Then
                    REM do nothing
                ElseIf iKeyData = 22 Then
                    REM do nothing
                Else
                    ' Ordinary characters are inserted here in translated form, unless a paste
                    ' already filled tmpTargetString. For example, typing '%' with
                    ' UseTranslatedString on inserts 'PCT' at the caret and moves the caret three
                    ' places. The limit is MaxInputTotalChars without CRLFs in transfer mode and
                    ' MaxLength otherwise, and a failing check reattaches the handler before
                    ' showing its message.
                    If tmpTargetString.Length = 0 Then
                        tmpChar = GetTranslatedString(Chr(iKeyData))
                        RemoveHandler Me.TextChanged, AddressOf CInputTextBox_TextChanged
                        Dim _tmpstartingpoint As Integer = Me.SelectionStart
                        If UseTransferInputMode Then
                            If Me.Text.Replace(vbCrLf, "").Length + tmpChar.Length <= MaxInputTotalChars Then
                                Me.Text = Me.Text.Insert(Me.SelectionStart, tmpChar)
                            Else
                                AddHandler Me.TextChanged, AddressOf CInputTextBox_TextChanged
                                MessageBox.Show("지정된 문자수(" & MaxInputTotalChars.ToString & "byte)를 초과 합니다", "확인", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                e.Handled = True
                                Exit Sub
                            End If
                        Else
                            If Me.Text.Length + tmpChar.Length <= Me.MaxLength Then
                                Me.Text = Me.Text.Insert(Me.SelectionStart, tmpChar)
                                If Me.Text = "" Then
                                    Me.Text = Me.Text.Insert(Me.SelectionStart, tmpChar)
                                End If
                            Else
                                AddHandler Me.TextChanged, AddressOf CInputTextBox_TextChanged
                                MessageBox.Show("지정된 문자수(" & Me.MaxLength.ToString & "byte)를 초과 합니다", "확인", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                e.Handled = True
                                Exit Sub
                            End If
                        End If
                        If tmpChar.Length > 0 Then
                            Me.SelectionStart = _tmpstartingpoint + tmpChar.Length
                            Me.SelectionLength = 0
                        End If

                        AddHandler Me.TextChanged, AddressOf CInputTextBox_TextChanged
                        ' Consuming the key stops the TextBox from inserting the raw character a
                        ' second time.
                        e.Handled = True
                    End If
                End If
            End If
        End If
        ' Transfer-mode reflow after an accepted key. Text longer than MaxInputTotalChars plus two
        ' per line break is refused, except for the Ctrl+V fall-through, whose own checks have
        ' already run.
        If Me.UseTransferInputMode Then
            If Me.Text.Length > MaxInputTotalChars + ((MaxInputLine - 1) * 2) And iKeyData <> 22 Then
                MessageBox.Show("이 항목은 " & MaxInputTotalChars.ToString & "자 까지 입력할 수 있습니다.", "확인", MessageBoxButtons.OK, MessageBoxIcon.Information)
                e.Handled = True
                Exit Sub
            End If
            ' Lines are split by replacing each CRLF with GlobalConst.C_SEPARATE_DOUBLEINTEGRAL
            ' and splitting on its first character.
            Dim tmpLineBuffer() As String = Me.Text.Replace(vbCrLf, GlobalConst.C_SEPARATE_DOUBLEINTEGRAL).Split(CChar(GlobalConst.C_SEPARATE_DOUBLEINTEGRAL))
            '===============================
            REM 여기서 만약  라인카운트가 지정된 라인갯수라면
            REM 해당 행에서 '엔터'가 들어오면 해당행의 마지막 Space 에서 짤라서 다음행으로 이동
            REM 해당행의 next line 이 존재하면 next line 의 앞으로 insert 
            REM next line 이 존재하지 않을경우 next line 을 생성하고 insert
            REM 사이즈 제한 => 내부의 사이즈를 벗어나면 next line 생성 및 제거
            '===============================
            If iKeyData = 13 And tmpLineBuffer.Length >= MaxInputLine Then
                If MaxInputLine > 1 Then
                    MessageBox.Show("이 항목은 " & MaxInputLine.ToString & "줄까지 입력할 수 있습니다.", "확인", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
                e.Handled = True
                Exit Sub
            End If
            If Not iKeyData = 13 And Not (e.KeyChar = Chr(Keys.Back)) Then
                _StartingPoint = Me.SelectionStart
                ' Each line is right-trimmed for measuring. When it is longer than
                ' MaxInputCharsInLine, it is broken just after its last space or tab inside the
                ' first MaxInputCharsInLine characters, or at the width when there is none past
                ' index 0. The overflow is put in front of the next line, so one long line can
                ' push text down several lines in a single pass.
                If tmpLineBuffer.Length <= MaxInputLine Then
                    REM 입력 글자수 크기만큼 해당라인 자르고 끝에는 vbcrlf 를 삽입
                    Dim MaxLineWidth As Integer = MaxInputCharsInLine
                    Dim iLineCount As Integer = tmpLineBuffer.Length     '원래라인테일포지션
                    REM 원래라인수만큼 스트링작성
                    REM 마지막줄에서 넘치는 내용이나 제한선보다아래라인룰에서 넘치는내용저장해놓을것.
                    REM 해당 internalData 의 앞에 내용 삽입 및 지정된 라인수급 데이터 작성됨.
                    Dim i As Integer = 0
                    While i < iLineCount
                        Dim tmpLine As String = tmpLineBuffer(i)
                        tmpLine = RTrim(tmpLine)
                        If tmpLine.Length > MaxLineWidth Then
                            Dim iLastTabPos As Integer = tmpLine.Substring(0, MaxInputCharsInLine).LastIndexOf(vbTab)
                            Dim iLastSpacePos As Integer = tmpLine.Substring(0, MaxInputCharsInLine).LastIndexOf(" "c)
                            ' Example with width 10: in 'HELLO WORLD AGAIN' the last space inside
                            ' 'HELLO WORL' is at index 5, so the cut is at 6. 'HELLO ' stays, and
                            ' 'WORLD AGAIN' moves to the start of the next line, where the next
                            ' loop step may break it again.
                            Dim iCutPos As Integer = MaxInputCharsInLine
                            If iLastTabPos > 0 Or iLastSpacePos > 0 Then
                                If iLastTabPos > iLastSpacePos Then
                                    iCutPos = iLastTabPos + 1
                                Else
                                    iCutPos = iLastSpacePos + 1
                                End If
                                If iCutPos > MaxInputCharsInLine Then
                                    iCutPos = MaxInputCharsInLine
                                End If
                            End If
                            REM 최종라인에 도달하지 않고 해당라인에 자른후 나머지 문자열이 존재할경우
                            If i < MaxInputLine - 1 Then
                                REM 해당라인에 대한 자투리 문자열이 존재한다면 다음라인으로 이동
                                If iCutPos > 0 And iCutPos <= tmpLineBuffer(i).Length Then
                                    ' Lines before the last permitted one push their overflow
                                    ' down. iBeforeExceedAndTheTextBoxLooks is the index where
                                    ' this line's visible width ends: the earlier lines' lengths,
                                    ' plus two for each earlier CRLF, plus the width. A caret at
                                    ' or beyond that index moves along with the overflow.
                                    If tmpLineBuffer(i).Length - iCutPos > 0 Then

                                        Dim myBelow As String = tmpLineBuffer(i).Substring(iCutPos, tmpLineBuffer(i).Length - iCutPos).Replace(vbCrLf, "").Replace(vbLf, "").Replace(vbCr, "")
                                        tmpLineBuffer(i) = tmpLineBuffer(i).Substring(0, iCutPos)
                                        Dim iBelowStrCounter As Integer = 0
                                        For j As Integer = 0 To i - 1
                                            iBelowStrCounter += tmpLineBuffer(j).Length
                                        Next
                                        Dim iBeforeExceed As Integer = 0
                                        iBeforeExceed = iBelowStrCounter + i * 2
                                        Dim iBeforeExceedAndTheTextBoxLooks As Integer = 0
                                        iBeforeExceedAndTheTextBoxLooks = iBeforeExceed + MaxInputCharsInLine

                                        If tmpLineBuffer.Length > i + 1 Then
                                            Dim tmpfrmPresentForm As frmUserInterfaceForm
                                            ' The hosting form must be a frmUserInterfaceForm,
                                            ' because CType throws InvalidCastException for any
                                            ' other form. For the two body controls named here the
                                            ' next line keeps its trailing spaces; for all others
                                            ' they are trimmed before the overflow is joined to
                                            ' it.
                                            tmpfrmPresentForm = CType(Me.FindForm, frmUserInterfaceForm)
                                            If tmpfrmPresentForm.BodyUserControl.GetType.Name = "ucExternalPayGuaranteeIssue" Or
                                               tmpfrmPresentForm.BodyUserControl.GetType.Name = "ucExternalPayGuaranteeAmend" Then
                                                tmpLineBuffer(i + 1) = myBelow & tmpLineBuffer(i + 1)
                                            Else
                                                tmpLineBuffer(i + 1) = myBelow & RTrim(tmpLineBuffer(i + 1))
                                            End If
                                            If Not (_StartingPoint < iBeforeExceedAndTheTextBoxLooks) Then
                                                ' The caret shift is the new CRLF plus the moved
                                                ' text, less one. For example, an overflow 'WORLD
                                                ' AGAIN' of 11 characters adds 2 + 11 - 1 = 12.
                                                _2ndmovingpos += 2
                                                _2ndmovingpos += RTrim(myBelow).Length - 1
                                            End If
                                        Else
                                            If Not (i + 1 > MaxInputLine) Then
                                                ' There is no next line, so one is appended.
                                                ' iLineCount grows so that the loop also visits the
                                                ' new line and can wrap it again.
                                                ReDim Preserve tmpLineBuffer(i + 1)
                                                iLineCount += 1
                                                tmpLineBuffer(i + 1) = RTrim(myBelow) & RTrim(tmpLineBuffer(i + 1))
                                                If Not (_StartingPoint < iBeforeExceedAndTheTextBoxLooks) Then
                                                    _2ndmovingpos += 2
                                                    _2ndmovingpos += RTrim(myBelow).Length - 1
                                                End If
                                            End If
                                        End If

                                    End If
                                End If
                            ElseIf i = MaxInputLine - 1 Then
                                REM 지정된 최대크기와 같은 라인에 도달하면
                                REM 해당라인을 지정된크기로 자른다.
                                REM Truncate
                                If tmpLineBuffer(i).Length > MaxLineWidth Then
                                    ' The last permitted line is truncated to the width, and its
                                    ' overflow is discarded rather than moved.
                                    tmpLineBuffer(i) = tmpLineBuffer(i).Substring(0, MaxLineWidth)
                                End If
                            End If
                        End If
                        i += 1
                    End While
                End If
                ' The lines are joined back with CRLF. Lines after MaxInputLine are dropped, and
                ' the MaxInputLine-th line is cut to the width once more. With UseFirstPluseChar,
                ' a '+' goes in front of the first line that does not already start with one, and
                ' _2ndmovingpos grows by one.
                Dim tmpBufString As String = ""
                Dim iBufLineCounter As Integer = 0
                Dim canceler As Boolean = True
                Dim _2ndmovingpos_cancelor As Boolean = True
                For Each s As String In tmpLineBuffer

                    If _2ndmovingpos_cancelor And UseFirstPluseChar And Not s.StartsWith("+") Then
                        REM 컨트롤중 사용자 입력 사이드에서 '+' 를 체크하려고하면
                        REM 문자 이동으로 인해서 
                        REM default_start > selection.start 변경 될 수 있음.
                        REM 따라서 빈번히 '+' 문자로 인해 문자열 데이터 변동 필요시 숙지요망
                        s = "+" & s
                        _2ndmovingpos += 1
                        _2ndmovingpos_cancelor = False
                    End If
                    iBufLineCounter += 1
                    If iBufLineCounter = MaxInputLine Then
                        If Not s.Length <= MaxInputCharsInLine Then
                            s = s.Remove(MaxInputCharsInLine, s.Length - MaxInputCharsInLine)
                        End If
                        tmpBufString &= vbCrLf & s
                    ElseIf iBufLineCounter < MaxInputLine Then
                        If canceler Then
                            tmpBufString = s
                            canceler = False
                        Else
                            tmpBufString &= vbCrLf & s
                        End If
                    Else
                        REM 지정된줄수 이상의 줄 사장
                    End If
                Next
                RemoveHandler Me.TextChanged, AddressOf CInputTextBox_TextChanged
                Me.Text = tmpBufString
                ' Caret placement depends on the key. A paste uses the target computed before
                ' insertion. An is_NotallowedChar key uses the original caret plus the length of
                ' its translation, adjusted further down. Any other key uses the caret after
                ' manual insertion plus the wrap shift.
                If tmpTargetString.Length > 0 Then
                    Me.SelectionStart = _CursorPosAfterTransLOption
                Else
                    If (is_NotallowedChar(e.KeyChar.ToString)) Then
                        ' Beyond the whole limit, counted as MaxInputTotalChars plus two per line,
                        ' the caret goes to the last character.
                        If _BasicSection + GetTranslatedString(e.KeyChar).Length > MaxInputTotalChars + (MaxInputLine * 2) Then
                            Me.SelectionStart = Me.Text.Length - 1
                        Else
                            If tmpBufString.Length > 0 Then
                                If Me.Text.Substring(_BasicSection, GetTranslatedString(e.KeyChar).Length).Split(CChar(vbCrLf)).Length = 1 Then
                                    ' When the inserted translation contains no CR and crosses the
                                    ' first line's width, the caret also skips the word that
                                    ' wrapped down: the distance back to the last space plus the
                                    ' CRLF. For example, with caret 33, '&' becoming 'AND' and
                                    ' width 35, 33 + 3 passes 35. The last space before index 33
                                    ' is at 28, giving 33 - 28 + 2 = 7, so the caret ends at 33 +
                                    ' 3 + 7 = 43.
                                    If _BasicSection <= MaxInputCharsInLine And _BasicSection + GetTranslatedString(e.KeyChar).Length > MaxInputCharsInLine Then
                                        Dim _movedWordShift As Integer = 0
                                        _movedWordShift = Me.Text.Substring(0, _BasicSection).LastIndexOf(" ")
                                        If _movedWordShift <> -1 Then
                                            _movedWordShift = _BasicSection - _movedWordShift
                                            _movedWordShift += 2
                                        Else
                                            _movedWordShift = 2
                                        End If
                                        Me.SelectionStart = _BasicSection + GetTranslatedString(e.KeyChar).Length + _movedWordShift
                                    Else
                                        Me.SelectionStart = _BasicSection + GetTranslatedString(e.KeyChar).Length
                                    End If
                                Else
                                    ' If the inserted text spans line breaks after the reflow, two
                                    ' places are added for each extra CR-separated part.
                                    Me.SelectionStart = _BasicSection + GetTranslatedString(e.KeyChar).Length + (Me.Text.Substring(_BasicSection, GetTranslatedString(e.KeyChar).Length).Split(CChar(vbCrLf)).Length - 1) * 2

                                End If
                            Else
                                ' When the rebuilt text is empty, the translation is written as
                                ' the whole text.
                                Me.Text = GetTranslatedString(e.KeyChar)
                            End If
                        End If
                    Else
                        Me.SelectionStart = _StartingPoint + _2ndmovingpos
                    End If
                End If
                Me.SelectionLength = 0
                AddHandler Me.TextChanged, AddressOf CInputTextBox_TextChanged
                e.Handled = True
            End If
        End If

        ' Every key that reaches this point keeps the caret visible, including keys left for the
        ' TextBox to insert.
        Me.ScrollToCaret()
    End Sub
#End Region
#Region "비문자열코드 => 문자열코드 변환"
    ''' <summary>
    ''' Byte count of the text in code page 949, which is the unit of every 'byte' limit compared
    ''' with MaxLength in this class. ASCII characters count one byte each, and characters the
    ''' encoding stores in two bytes count two, so 'AB' plus one such character gives 4.
    ''' </summary>
    Private Function GetStringByteLength(ByVal targetText As String) As Integer
        Dim returnbuffer As Integer
        returnbuffer = System.Text.Encoding.GetEncoding(949).GetBytes(targetText).Length
        Return returnbuffer
    End Function
    Private Function GetWordByte(ByVal str As String, ByVal byteCount As Integer) As String

        Dim arrbyte As Byte() = System.Text.Encoding.GetEncoding(949).GetBytes(str)

        Return System.Text.Encoding.GetEncoding(949).GetString(arrbyte, 0, byteCount)

    End Function
#End Region
    REM "모듈영역"

    Public Function is_NotallowedChar(ByVal Selchar As String) As Boolean
        ' True for the 22 special characters that the mode screens treat as translatable. They
        ' pass the general screens so that GetTranslatedString or TextChanged can rewrite them,
        ' and the strict-mode screens drop them. Any other string, including a longer one, gives
        ' False.
        If Selchar = """" Or
            Selchar = "#" Or
            Selchar = "$" Or
            Selchar = "%" Or
            Selchar = "&" Or
            Selchar = ";" Or
            Selchar = "<" Or
            Selchar = "=" Or
            Selchar = ">" Or
            Selchar = "@" Or
            Selchar = "[" Or
            Selchar = "{" Or
            Selchar = "\" Or
            Selchar = "]" Or
            Selchar = "}" Or
            Selchar = "?" Or
            Selchar = "*" Or
            Selchar = "!" Or
            Selchar = "^" Or
            Selchar = "`" Or
            Selchar = "|" Or
            Selchar = "~" Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Builds a run of num spaces by repeated concatenation. Zero or a negative count returns an
    ''' empty string.
    ''' </summary>
    Public Function MakeBlankString(ByVal num As Integer) As String
        Dim tmpstr As String = ""
        For i As Integer = 0 To num - 1
            tmpstr &= " "
        Next
        Return tmpstr
    End Function

#Region "Events"
    REM ==== LostFocus 시 필수입력부분 색깔처리
    Private Sub CInputTextBox_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LostFocus
        ' On losing focus the box switches to the COLOR_NF_ colors, choosing between the required
        ' pair by whether the trimmed text is empty.
        If IsRequired Then
            If Trim(Me.Text).Length = 0 Then
                Me.BackColor = COLOR_NF_ISREQUIRED
            Else
                Me.BackColor = COLOR_NF_ISREQUIRED_FULL
            End If
        Else
            Me.BackColor = COLOR_NF_BACKCOLOR
        End If

    End Sub
    ''' <summary>
    ''' Normalizes Text after any change made with the handler attached, including text the TextBox
    ''' inserted itself, Backspace, Cut and assignments from outside. It detaches itself first,
    ''' because every step rewrites Text, and reattaches at the end. The steps run in this order:
    ''' mask check, Korean removal or early exit by mode, first-character check, required color,
    ''' special-character translation with caret correction, line limiting or flattening, and the
    ''' transfer-mode wrap pass.
    ''' </summary>
    Private Sub CInputTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.TextChanged
        RemoveHandler Me.TextChanged, AddressOf CInputTextBox_TextChanged
        ' Caret before normalizing. It is shifted later by iCaretShift, the net number of
        ' characters the translation added or removed before the caret.
        Dim _CaretPos As Integer = Me.SelectionStart
        Dim iCaretShift As Integer = 0

        REM ===마스크 숫자체크
        If MaskUse And Trim(Mask).Length > 0 Then
            ' The provider is rebuilt from Mask on every change. When the trimmed text satisfies
            ' the mask, Text loses its surrounding spaces through MyBase.Text; text that does not
            ' satisfy it is left as it is.
            myMaskedTextProvider = New MaskedTextProvider(Trim(Mask))
            If (myMaskedTextProvider.VerifyString(Trim(Me.Text))) Then
                MyBase.Text = Trim(Me.Text)
            End If
        End If
        Dim strTempString As String = Me.Text
        Dim strText As String = ""

        ' In the English, number and fixed-format modes every character IsKoreanChar accepts is
        ' removed, and the caret is restored to the same index. The text is rewritten only when
        ' such a character was found.
        If Mode = CInputType.InputMode.EnglishOnly _
        Or Mode = CInputType.InputMode.NumberOnly _
        Or Mode = CInputType.InputMode.EnglishNumber _
        Or Mode = CInputType.InputMode.Phone _
        Or Mode = CInputType.InputMode.SerialNumber _
        Or Mode = CInputType.InputMode.LongDate _
        Or Mode = CInputType.InputMode.ShortDate _
        Or Mode = CInputType.InputMode.Email _
        Or Mode = CInputType.InputMode.NSerialNumber Then
            REM 해당 text_box 가 영문 상태로 가져가야할 모드일 경우
            REM ime_mode 한글 존재시 제거되도록.
            Dim _bExistKoreanCharInBuff As Boolean = False
            For Each textChar As Char In strTempString.ToCharArray
                If Me.IsKoreanChar(textChar) Then
                    _bExistKoreanCharInBuff = True
                Else
                    strText &= textChar
                End If
            Next
            If _bExistKoreanCharInBuff Then
                Dim _tmpSelectionStart As Integer = Me.SelectionStart
                Me.Text = strText
                Me.SelectionStart = _tmpSelectionStart
                Me.SelectionLength = 0
                Me.ScrollToCaret()
            End If
        ElseIf Mode = CInputType.InputMode.KoreanEnglish _
        Or Mode = CInputType.InputMode.KoreanNumber _
        Or Mode = CInputType.InputMode.KoreanOnly _
        Or Mode = CInputType.InputMode.Free Then
            ' In the Korean and Free modes, a change caused by a key that KeyDown flagged is left
            ' alone. The method reattaches itself and ends here, skipping the first-character
            ' check, coloring, translation and wrapping.
            If Me.g_IsLastKeyKorean Then
                Me.ScrollToCaret()
                AddHandler Me.TextChanged, AddressOf CInputTextBox_TextChanged
                Exit Sub
            End If
        End If
        If CheckFirstCharUse Then
            Dim _inputbuffer As String = Me.Text
            ' CheckFirstChar gets the current text and a working copy, and whatever the copy holds
            ' afterwards becomes Text.
            CinputCheckCommon.CheckFirstChar(Me.Text, _inputbuffer, _CheckFirstCharMode)
            Me.Text = _inputbuffer
        End If

        ' Required boxes get the COLOR_F_ pair while the text changes, as they do in GotFocus and
        ' KeyUp.
        If IsRequired Then
            If Trim(Me.Text).Length = 0 Then
                Me.BackColor = COLOR_F_ISREQUIRED
            Else
                Me.BackColor = COLOR_F_ISREQUIRED_FULL
            End If
        End If
        REM 금지문장 변환처리
        If (Me.Text.Trim).Length > 0 Then

            ' Translation pass, run only when the text has non-blank content. Each character is
            ' rewritten line by line, and the caret moves by the length that each replacement
            ' before it gains or loses. For example, 'A&B' with the caret after 'B' becomes
            ' 'AANDB', and the caret moves from 3 to 5. Unlike GetTranslatedString, '<' and '='
            ' here become ' IS LESS THAN' and ' EQUAL' with a leading space, and Tab is kept.
            Dim myBuffer As String = ""
            Dim tmpCharString As String = ""
            Dim _IsFirstLine As Boolean = True

            Dim MSline() As String = Me.Text.Replace(vbCrLf, GlobalConst.C_SEPARATE_DOUBLEINTEGRAL).Split(CChar(GlobalConst.C_SEPARATE_DOUBLEINTEGRAL))

            Dim _CaretOffset As Integer = 0
            Dim _CaretLine As Integer = 0
            If (Me.SelectionStart > 0) Then
                ' _CaretLine is the caret's 1-based line, counted by splitting on CR.
                ' _CaretOffset is used to decide which characters of that line lie before the
                ' caret.
                Dim arrstrSelection As String() = Me.Text.Substring(0, Me.SelectionStart).Split(CChar(vbCrLf))
                _CaretLine = arrstrSelection.Length
                For iLine As Integer = 0 To arrstrSelection.Length - 2
                    _CaretOffset += arrstrSelection(iLine).Length
                Next
                _CaretOffset += arrstrSelection(arrstrSelection.Length - 1).Length
                _CaretOffset += (_CaretLine - 1) * 2
            End If
            Dim _LineIndex As Integer = 0
            Dim iReturnCounter As Integer = 0
            Dim iReturnCharFLG As Boolean = False
            Dim tmpChar As String = ""

            For Each k As String In MSline
                Dim o As Char
                For Each o In k.ToCharArray

                    ' iReturnCharFLG is True for characters before the caret: every character on
                    ' an earlier line, and on the caret's line those up to _CaretOffset. Only
                    ' those move the caret when translated.
                    If _LineIndex < _CaretLine - 1 Then
                        iReturnCharFLG = True
                    Else
                        If _LineIndex > _CaretLine - 1 Then
                            iReturnCharFLG = False
                        Else
                            ' (_LineIndex * 2) + iReturnCounter is the character's index in the
                            ' CRLF-joined text, because iReturnCounter counts characters across
                            ' all lines and each earlier line adds a two-character CRLF.
                            If ((_LineIndex * 2) + iReturnCounter > _CaretOffset) Then
                                iReturnCharFLG = False
                            Else
                                iReturnCharFLG = True
                            End If
                        End If
                    End If
                    ' tmpCharString starts as the character itself, and only the branches that
                    ' follow replace it.
                    tmpCharString = o
                    If (o = """"c) Then
                        If Me._UseTranslatedString Then tmpCharString = "''"
                        If iReturnCharFLG Then
                            ' The shift uses the replacement's actual length, so a character left
                            ' untranslated because UseTranslatedString is off moves the caret by
                            ' nothing.
                            iCaretShift += (tmpCharString.Length - 1)
                        End If
                    ElseIf (o = "#"c) Then
                        If Me._UseTranslatedString Then tmpCharString = "NO"
                        If iReturnCharFLG Then
                            iCaretShift += (tmpCharString.Length - 1)
                        End If
                    ElseIf (o = "$"c) Then
                        ' '$' is always rewritten, so a '$' before the caret always pushes it two
                        ' places.
                        tmpCharString = "USD"
                        If iReturnCharFLG Then
                            iCaretShift += (tmpCharString.Length - 1)
                        End If
                    ElseIf (o = "%"c) Then
                        If Me._UseTranslatedString Then tmpCharString = "PCT"
                        If iReturnCharFLG Then
                            iCaretShift += (tmpCharString.Length - 1)
                        End If
                    ElseIf (o = "&"c) Then
                        If Me._UseTranslatedString Then tmpCharString = "AND"
                        If iReturnCharFLG Then
                            iCaretShift += (tmpCharString.Length - 1)
                        End If
                    ElseIf (o = ";"c) Then
                        If Me._UseTranslatedString Then tmpCharString = ":"
                    ElseIf (o = "~"c) Then
                        tmpCharString = "-"
                    ElseIf (o = "*"c) Then
                        If Me._UseTranslatedString Then tmpCharString = "X"
                    ElseIf (o = "<"c) Then
                        If Me._UseTranslatedString Then tmpCharString = " IS LESS THAN"
                        If iReturnCharFLG Then
                            iCaretShift += (tmpCharString.Length - 1)
                        End If
                    ElseIf (o = "="c) Then
                        If Me._UseTranslatedString Then tmpCharString = " EQUAL"
                        If iReturnCharFLG Then
                            iCaretShift += (tmpCharString.Length - 1)
                        End If
                    ElseIf (o = ">"c) Then
                        If Me._UseTranslatedString Then tmpCharString = "IS MORE THAN"
                        If iReturnCharFLG Then
                            iCaretShift += (tmpCharString.Length - 1)
                        End If
                    ElseIf (o = "@"c) Then
                        ' In Email mode '@' is kept. Elsewhere it becomes 'AT' while translation
                        ' is on.
                        If _Mode = CInputType.InputMode.Email Then
                            tmpCharString = "@"
                        Else
                            If Me._UseTranslatedString Then tmpCharString = "AT"
                            If iReturnCharFLG Then
                                iCaretShift += (tmpCharString.Length - 1)
                            End If
                        End If
                    ElseIf (o = "["c) Then
                        tmpCharString = "("
                    ElseIf (o = "{"c) Then
                        If Me._UseTranslatedString Then tmpCharString = "("
                    ElseIf (o = "\"c) Then
                        tmpCharString = "KRW"
                        If iReturnCharFLG Then
                            iCaretShift += (tmpCharString.Length - 1)
                        End If
                    ElseIf (o = "]"c) Then
                        tmpCharString = ")"
                    ElseIf (o = "}"c) Then
                        If Me._UseTranslatedString Then tmpCharString = ")"
                    ElseIf (o = "'"c) Then
                        tmpCharString = "'"
                    ElseIf (o = "!"c) Then
                        If Me._UseTranslatedString Then tmpCharString = ""
                    ElseIf (o = "_"c) Then
                        If o = "_" And _Mode = CInputType.InputMode.Email Then
                            tmpCharString = "_"
                        Else
                            If Me._UseTranslatedString Then tmpCharString = ""
                        End If
                    ElseIf (o = "?"c Or o = "^"c Or o = "`"c Or o = "|"c) Then
                        ' '?', '^', '`' and '|' are removed whatever UseTranslatedString says, and
                        ' each one before the caret pulls it back by one.
                        tmpCharString = ""
                        If iReturnCharFLG Then
                            iCaretShift += (tmpCharString.Length - 1)
                        End If
                    Else
                        tmpCharString = o
                    End If

                    myBuffer = myBuffer & tmpCharString
                    iReturnCounter += 1
                Next
                ' Lines are rejoined with CRLF in their original count, so translation alone never
                ' adds or removes a line.
                If _IsFirstLine Then
                    tmpChar = myBuffer
                    _IsFirstLine = False
                Else
                    tmpChar = tmpChar & vbCrLf & myBuffer
                End If
                myBuffer = ""
                _LineIndex += 1
            Next
            Me.Text = tmpChar
            ' The caret goes to its old index plus the net growth before it, so a caret that
            ' followed a '&' now sits after 'AND'.
            Me.SelectionStart = _CaretPos + iCaretShift
            Me.SelectionLength = 0
            Me.ScrollToCaret()
            _CaretPos = Me.SelectionStart
            iCaretShift = 0
            _IsFirstLine = True
            tmpChar = ""
            MSline = Me.Text.Replace(vbCrLf, GlobalConst.C_SEPARATE_DOUBLEINTEGRAL).Split(CChar(GlobalConst.C_SEPARATE_DOUBLEINTEGRAL))
            ' Transfer mode keeps only the first MaxInputLine lines here, and later lines are
            ' discarded before the wrap pass.
            If UseTransferInputMode Then
                Dim iLoopCounter As Integer = 0
                If MSline.Length > MaxInputLine Then
                    iLoopCounter = MaxInputLine
                Else
                    iLoopCounter = MSline.Length
                End If
                For i As Integer = 0 To iLoopCounter - 1
                    tmpCharString = MSline(i)
                    If _IsFirstLine = True Then
                        tmpChar = tmpCharString
                        _IsFirstLine = False
                    Else
                        tmpChar = tmpChar & vbCrLf & tmpCharString
                    End If
                Next
                Me.Text = tmpChar
            Else
                ' Without transfer mode the text is flattened to one line. Each CRLF becomes a
                ' space, stray CR and LF are removed, and the result is cut to MaxLength
                ' characters. For example, 'AB' CRLF 'CD' with MaxLength 4 becomes 'AB CD' and
                ' then 'AB C'.
                If Me.Text.Length > 0 Then
                    Dim tmpString As String
                    tmpString = Me.Text
                    tmpString = Replace(tmpString, vbCrLf, " ")
                    tmpString = Replace(tmpString, vbCr, "")
                    tmpString = Replace(tmpString, vbLf, "")

                    If tmpString.Length > Me.MaxLength Then
                        Me.Text = tmpString.Substring(0, Me.MaxLength)
                    Else
                        Me.Text = tmpString
                    End If

                End If
            End If

        End If

        ' Caret after translation, the base for the second wrap pass. iCaretShift restarts at
        ' 0 and now counts what the wrap and '+' insert ahead of the caret.
        Dim intPosition As Integer = Me.SelectionStart
        REM 입력제한 체크 추가
        If UseTransferInputMode Then
            ' Second wrap pass, using the same algorithm as the end of KeyPress on text that
            ' reached Text by any route. Lines are broken at the last space or tab within the
            ' width, the overflow moves to the next line or to a new one, and the last permitted
            ' line is truncated.
            Dim tmpLineBuffer() As String = Me.Text.Replace(vbCrLf, GlobalConst.C_SEPARATE_DOUBLEINTEGRAL).Split(CChar(GlobalConst.C_SEPARATE_DOUBLEINTEGRAL))
            '===============================
            REM 여기서 만약  라인카운트가 지정된 라인갯수라면
            REM 해당 행에서 '엔터'가 들어오면 해당행의 마지막 Space 에서 짤라서 다음행으로 이동
            REM 해당행의 next line 이 존재하면 next line 의 앞으로 insert 
            REM next line 이 존재하지 않을경우 next line 을 생성하고 insert
            REM 사이즈 제한 => 내부의 사이즈를 벗어나면 next line 생성 및 제거
            '===============================
            Dim MaxLineWidth As Integer = MaxInputCharsInLine
            Dim iLineCount As Integer = tmpLineBuffer.Length     '원래라인테일포지션
            REM 원래라인수만큼 스트링작성
            REM 마지막줄에서 넘치는 내용이나 제한선보다아래라인룰에서 넘치는내용저장해놓을것.
            REM 해당 internalData 의 앞에 내용 삽입 및 지정된 라인수급 데이터 작성됨.
            Dim i As Integer = 0
            While i < iLineCount
                Dim tmpLine As String = tmpLineBuffer(i)
                If tmpLine.Length > MaxLineWidth Then
                    Dim iLastTabPos As Integer = tmpLine.Substring(0, MaxInputCharsInLine).LastIndexOf(vbTab)           'vbTab
                    Dim iLastSpacePos As Integer = tmpLine.Substring(0, MaxInputCharsInLine).LastIndexOf(" "c)
                    Dim iCutPos As Integer = MaxInputCharsInLine
                    If iLastTabPos > 0 Or iLastSpacePos > 0 Then
                        If iLastTabPos > iLastSpacePos Then
                            iCutPos = iLastTabPos + 1
                        Else
                            iCutPos = iLastSpacePos + 1
                        End If
                        If iCutPos > MaxInputCharsInLine Then
                            iCutPos = MaxInputCharsInLine
                        End If
                    End If
                    REM 최종라인에 도달하지 않고 해당라인에 자른후 나머지 문자열이 존재할경우
                    If i < MaxInputLine - 1 Then
                        REM 해당라인에 대한 자투리 문자열이 존재한다면 다음라인으로 이동
                        If iCutPos > 0 And iCutPos <= tmpLineBuffer(i).Length Then
                            If tmpLineBuffer(i).Length - iCutPos > 0 Then
                                Dim myBelow As String = tmpLineBuffer(i).Substring(iCutPos, tmpLineBuffer(i).Length - iCutPos).Replace(vbCrLf, "").Replace(vbLf, "").Replace(vbCr, "")
                                tmpLineBuffer(i) = tmpLineBuffer(i).Substring(0, iCutPos)
                                Dim iBelowStrCounter As Integer = 0
                                For j As Integer = 0 To i - 1
                                    iBelowStrCounter += tmpLineBuffer(j).Length
                                Next
                                Dim iBeforeExceed As Integer = 0
                                iBeforeExceed = iBelowStrCounter + i * 2
                                Dim iBeforeExceedAndTheTextBoxLooks As Integer = 0
                                iBeforeExceedAndTheTextBoxLooks = iBeforeExceed + MaxInputCharsInLine

                                If tmpLineBuffer.Length > i + 1 Then
                                    Dim tmpfrmPresentForm As frmUserInterfaceForm
                                    ' As in KeyPress, the hosting form must be a
                                    ' frmUserInterfaceForm, and for the two named body controls
                                    ' the next line keeps its trailing spaces.
                                    tmpfrmPresentForm = CType(Me.FindForm, frmUserInterfaceForm)
                                    If tmpfrmPresentForm.BodyUserControl.GetType.Name = "ucExternalPayGuaranteeIssue" Or
                                       tmpfrmPresentForm.BodyUserControl.GetType.Name = "ucExternalPayGuaranteeAmend" Then
                                        tmpLineBuffer(i + 1) = myBelow & tmpLineBuffer(i + 1)
                                    Else
                                        tmpLineBuffer(i + 1) = myBelow & RTrim(tmpLineBuffer(i + 1))
                                    End If
                                    If Not (intPosition < iBeforeExceedAndTheTextBoxLooks) Then
                                        ' Here the caret shift for moved text is the CRLF plus the
                                        ' full right-trimmed overflow, so 'WORLD AGAIN' adds 13.
                                        ' The KeyPress pass subtracts one from the same sum.
                                        iCaretShift += 2
                                        iCaretShift += RTrim(myBelow).Length
                                    End If
                                Else
                                    If Not (i + 1 > MaxInputLine) Then
                                        ReDim Preserve tmpLineBuffer(i + 1)
                                        iLineCount += 1
                                        tmpLineBuffer(i + 1) = RTrim(myBelow) & RTrim(tmpLineBuffer(i + 1))
                                        If Not (intPosition < iBeforeExceedAndTheTextBoxLooks) Then
                                            iCaretShift += 2
                                            iCaretShift += RTrim(myBelow).Length
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    ElseIf i = MaxInputLine - 1 Then
                        REM 지정된 최대크기와 같은 라인에 도달하면
                        REM 해당라인을 지정된크기로 자른다.
                        REM Truncate
                        If tmpLineBuffer(i).Length > MaxLineWidth Then
                            tmpLineBuffer(i) = tmpLineBuffer(i).Substring(0, MaxLineWidth)
                        End If
                    ElseIf i > MaxInputLine - 1 Then
                        ' A line beyond MaxInputLine that is still wider than the width is emptied
                        ' here. The rebuild that follows drops lines past MaxInputLine in any
                        ' case.
                        tmpLineBuffer(i) = ""
                    End If
                End If
                i += 1
            End While
            ' Rebuild as in KeyPress. Lines are joined with CRLF, at most MaxInputLine are kept,
            ' and the last one is cut to the width. With UseFirstPluseChar on, a '+' goes before
            ' the first line that lacks one and is counted in iCaretShift.
            Dim tmpBufString As String = ""
            Dim iBufLineCounter As Integer = 0
            Dim canceler As Boolean = True
            Dim _2ndmovingpos_cancelor As Boolean = True
            For Each s As String In tmpLineBuffer
                If _2ndmovingpos_cancelor And UseFirstPluseChar And Not s.StartsWith("+") Then
                    REM 컨트롤중 사용자 입력 사이드에서 '+' 를 체크하려고하면
                    REM 문자 이동으로 인해서 
                    REM default_start > selection.start 변경 될 수 있음.
                    REM 따라서 빈번히 '+' 문자로 인해 문자열 데이터 변동 필요시 숙지요망
                    s = "+" & s
                    iCaretShift += 1
                    _2ndmovingpos_cancelor = False
                End If

                iBufLineCounter += 1
                If iBufLineCounter = MaxInputLine Then
                    If Not s.Length <= MaxInputCharsInLine Then
                        s = s.Remove(MaxInputCharsInLine, s.Length - MaxInputCharsInLine)
                    End If
                    tmpBufString &= vbCrLf & s
                ElseIf iBufLineCounter < MaxInputLine Then
                    If canceler Then
                        tmpBufString = s
                        canceler = False
                    Else
                        tmpBufString &= vbCrLf & s
                    End If
                Else
                    REM 지정된줄수 이상의 줄 사장
                End If
            Next
            Me.Text = tmpBufString
            ' The caret becomes the position after translation plus whatever the wrapping and the
            ' '+' added ahead of it.
            Me.SelectionStart = intPosition + iCaretShift
            Me.SelectionLength = 0
            Me.ScrollToCaret()
        End If

        ' An empty box forgets the last InsertString position.
        If Me.Text.Length = 0 Then _AfterPosition = 0

        AddHandler Me.TextChanged, AddressOf CInputTextBox_TextChanged

    End Sub

    Private Sub CInputTextBox_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.GotFocus
        ' Entering the box removes the placeholder when the trimmed text equals it. A box whose
        ' real content equals TextDefault is cleared in the same way.
        If (Not _TextDefault.Equals("")) And Me.Text.Trim() = _TextDefault Then
            Me.Text = ""
        End If
        CType(sender, CInputTextBox).ForeColor = Color.Blue
        ' Select(Text.Length, 0) puts the caret after the last character with nothing selected, so
        ' focusing never selects the contents.
        Me.Select(Me.Text.Length, 0)

        If IsRequired Then
            If Trim(Me.Text).Length = 0 Then
                Me.BackColor = COLOR_F_ISREQUIRED
            Else
                Me.BackColor = COLOR_F_ISREQUIRED_FULL
            End If
        Else
            Me.BackColor = COLOR_F_BACKCOLOR
        End If

    End Sub

    Private Sub CInputTextBox_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Leave
        ' Not binds tighter than And, so the placeholder is restored only when one is set and the
        ' trimmed text is empty. Any other text is shown in blue.
        If Not _TextDefault.Equals("") And Me.Text.Trim.Equals("") Then
            Me.Text = _TextDefault
            CType(sender, CInputTextBox).ForeColor = Color.DarkGray
        Else
            CType(sender, CInputTextBox).ForeColor = Color.Blue
        End If

        Dim bClosing As Boolean = False
        ' Directly on a Form or GroupBox, or in a container control that is not a UserControl,
        ' the box counts as closing.
        If (TypeOf Me.Parent Is Form) Or (TypeOf Me.Parent Is GroupBox) Then
            bClosing = True
        ElseIf TypeOf Me.GetContainerControl Is UserControl AndAlso TypeOf CType(Me.GetContainerControl, UserControl).ParentForm Is frmUserInterfaceForm Then
            bClosing = CType(CType(Me.GetContainerControl, UserControl).ParentForm, frmUserInterfaceForm).IsClosing
        Else
            bClosing = True
        End If
        REM ==== 체크 추가
        If Not bClosing Then
            If Me.ReqularExpressionUse Then
                Dim newregex As Regex
                newregex = New Regex(Me.ReqularExpressionText)
                If Not newregex.IsMatch(Me.Text()) Then
                End If
            End If
            If IsRequired And Me.Text.Trim.Length = 0 Then
            End If
            If Me.Text.Length > 0 Or IsRequired Then
                Select Case Me.Mode
                    Case CInputType.InputMode.Phone
                        Dim newregex As Regex
                        newregex = New Regex("^(([\p{Ps}])??\d{0,3}([\p{Pe}-])?)??([\p{Ps}])??\d{2,3}([\p{Pe}-])?\d{3,4}(-)?\d{4}$")
                        If Not newregex.IsMatch(Me.Text()) Then
                        End If
                    Case CInputType.InputMode.SerialNumber
                        Dim newregex As Regex
                        newregex = New Regex("^(([\w\d" & "-" & "]))??([\w\d])*$")
                        If Not newregex.IsMatch(Me.Text()) Then
                        End If
                    Case CInputType.InputMode.LongDate
                        Dim tmpVcheck As New VisValidationCheck
                        If Me.Text.Trim.Length < 8 OrElse Not tmpVcheck.CheckDate(Me.Text.Trim.Substring(0, 4), Me.Text.Trim.Substring(4, 2), Me.Text.Trim.Substring(6, 2)) Then
                        End If
                    Case CInputType.InputMode.ShortDate
                        Dim tmpVcheck As New VisValidationCheck
                        Dim shortdate As String = Me.Text.Trim.Replace("-", "")
                        If shortdate.Length < 6 OrElse Not tmpVcheck.CheckDate("19" & shortdate.Substring(0, 2), shortdate.Substring(2, 2), shortdate.Substring(4, 2)) Then
                        End If
                    Case CInputType.InputMode.Email
                        Dim tmpVcheck As New VisValidationCheck
                        If Not tmpVcheck.isEmailAddress(Me.Text) Then
                        End If
                    Case CInputType.InputMode.NSerialNumber
                        Dim tmpVcheck As New VisValidationCheck
                        Select Case SerialType
                            Case CInputType.SerialType.BIZ_REG_NuM
                                If Not tmpVcheck.EnterpriseNumber(Me.Text) Then
                                End If
                            Case CInputType.SerialType.LAW_REG_NuM
                                If Not tmpVcheck.CorporateNumber(Me.Text) Then
                                End If
                            Case CInputType.SerialType.MAN_REG_NuM
                                If Not tmpVcheck.ResidentNumber(Me.Text) Then
                                End If
                            Case CInputType.SerialType.FRG_REG_NuM
                                If Not tmpVcheck.ForeignerNumber(Me.Text) Then
                                End If
                            Case CInputType.SerialType.MAN_BIZ_REG_NuM
                                If Not tmpVcheck.EnterpriseNumber(Me.Text) And Not tmpVcheck.ResidentNumber(Me.Text) Then
                                End If
                            Case CInputType.SerialType.ALLSerial
                        End Select
                End Select
            End If
        End If
    End Sub

    ''' <summary>
    ''' Disabling paints the box gray and clears Text, so a disabled box never keeps its content,
    ''' while re-enabling restores the COLOR_NF_ colors. When the text was not already empty,
    ''' clearing it raises TextChanged, which also resets AfterPosition.
    ''' </summary>
    Private Sub CInputTextBox_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.EnabledChanged
        If Me.Enabled Then
            If IsRequired Then
                If Me.Text.Trim.Length > 0 Then
                    Me.BackColor = COLOR_NF_ISREQUIRED_FULL
                Else
                    Me.BackColor = COLOR_NF_ISREQUIRED
                End If
            Else
                Me.BackColor = COLOR_NF_BACKCOLOR
            End If
        Else
            Me.BackColor = COLOR_DISABLE_BACKCOLOR
            Me.Text = ""
        End If

    End Sub


#End Region


    Private Sub CInputTextBox_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        ' KeyUp refreshes the required-field colors after every key release, so they follow text
        ' that KeyPress changed by hand.
        If IsRequired Then
            If Trim(Me.Text).Length = 0 Then
                Me.BackColor = COLOR_F_ISREQUIRED
            Else
                Me.BackColor = COLOR_F_ISREQUIRED_FULL
            End If
        End If

        REM 한줄 텍스트박스에서 EnterKey 는 다음 컨트롤로 이동.
        If Not Me.Multiline And e.KeyCode = Keys.Enter Then
            ' In a single-line box Enter moves focus to the next control, as Tab does, while
            ' Shift+Enter does nothing.
            If e.Shift Then
                e.Handled = True
            Else
                e.Handled = True
                Me.FindForm().SelectNextControl(Me, True, True, True, True)
            End If
        Else
            If e.KeyCode = (Keys.V Or Keys.Control) Then
                e.Handled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' The default TextBox context menu is replaced by one with only Copy and Paste. Paste goes
    ''' through OnMyPaste, so a mouse paste gets the same mode filtering as Ctrl+V instead of the
    ''' TextBox's raw paste.
    ''' </summary>
    Public Sub New()
        Me.Text = ""
        Dim myContextMenu As New ContextMenu
        Dim mnuCopy As New MenuItem("&Copy (복사)", New EventHandler(AddressOf OnMyCopy), Shortcut.CtrlC)
        Dim mnuPaste As New MenuItem("&Paste(붙여넣기)", New EventHandler(AddressOf OnMyPaste), Shortcut.CtrlV)
        myContextMenu.MenuItems.Clear()
        myContextMenu.MenuItems.Add(mnuCopy)
        myContextMenu.MenuItems.Add(mnuPaste)
        Me.ContextMenu = myContextMenu
    End Sub

    Private Sub OnMyCopy(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.Copy()
    End Sub

    ''' <summary>
    ''' Context-menu paste, parallel to the Ctrl+V branch of KeyPress. Unlike KeyPress it leaves
    ''' CInputTextBox_TextChanged attached, so every Text assignment in it also runs the
    ''' normalization. The transfer path calls the handler once more after placing the caret.
    ''' </summary>
    Private Sub OnMyPaste(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim tmpChar As String = ""
        Dim _StartingPoint As Integer = Me.SelectionStart
        Dim _2ndmovingpos As Integer = 0
        If UseTransferInputMode Then
            Dim myPasteBuffer As String = Clipboard.GetText
            ' With UseTranslatedString off, the clipboard text first passes through
            ' GlobalModule.FilterStringEnterKey, and the result is written back to the system
            ' clipboard, so the user's clipboard changes. An empty or Nothing result cancels the
            ' paste, since a VB string compared with Nothing is also equal when empty.
            If Not _UseTranslatedString Then
                myPasteBuffer = GlobalModule.FilterStringEnterKey(Clipboard.GetText)
                If myPasteBuffer = Nothing Then Exit Sub
                Clipboard.SetText(myPasteBuffer)
            End If
            REM 복사된 내용이 정해진줄수를 넘어서면 종료
            If Clipboard.GetText.Split(CChar(vbCrLf)).Length > MaxInputLine Then
                MessageBox.Show("지정된 라인(" & MaxInputLine.ToString & "행)을 넘어가는 내용은 복사가 불가능합니다.", "확인", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            REM 복사된 내용이 정해진글자수 넘어서면 종료
            If Clipboard.GetText.Replace(vbCrLf, "").Length > MaxInputTotalChars Then
                MessageBox.Show("지정된 문자수(" & MaxInputTotalChars.ToString & "byte)를 넘어가는 내용은 복사가 불가능합니다.", "확인", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            If myPasteBuffer.Length > 0 Then
                Dim tmpTargetString As String = ""
                Dim mystringsection As String
                ' Same character screen as the transfer-mode Ctrl+V paste, followed by translation
                ' through GetTranslatedString and removal of Korean characters outside the Korean
                ' and Free modes.
                For Each k As Char In myPasteBuffer
                    If _Mode = CInputType.InputMode.Free Then
                        'do nothing
                    Else
                        If k >= "0" And k <= "9" Then
                            If _Mode = CInputType.InputMode.Free Or _Mode = CInputType.InputMode.NumberOnly Or _Mode = CInputType.InputMode.KoreanNumber Or (Mode = CInputType.InputMode.EnglishNumber) Or (_Mode = CInputType.InputMode.Phone) Or (_Mode = CInputType.InputMode.LongDate) Or (_Mode = CInputType.InputMode.ShortDate) Or (_Mode = CInputType.InputMode.Email) Or (_Mode = CInputType.InputMode.SerialNumber) Or (_Mode = CInputType.InputMode.NSerialNumber) Or (_Mode = CInputType.InputMode.Email) Then
                            Else
                                Continue For
                            End If
                        ElseIf k >= "a" And k <= "z" Or k >= "A" And k <= "Z" Then
                            If _Mode = CInputType.InputMode.Free Or _Mode = CInputType.InputMode.EnglishOnly Or (Mode = CInputType.InputMode.EnglishNumber) Or (Mode = CInputType.InputMode.KoreanEnglish) Or (_Mode = CInputType.InputMode.Email) Or (_Mode = CInputType.InputMode.SerialNumber) Then
                            Else
                                Continue For
                            End If
                        Else
                            REM 공백문자 가능모드 =>개행문자 
                            If k = " " Or k = vbCr Or k = vbLf Then
                                'do nothing
                            ElseIf k = "_" Then
                                If _Mode = CInputType.InputMode.Email Then
                                    tmpChar = k
                                Else
                                    Continue For
                                End If
                            ElseIf k = "/" Then
                                If (Mode = CInputType.InputMode.Email) Or (Mode = CInputType.InputMode.Phone) Or (Mode = CInputType.InputMode.ShortDate) Or (Mode = CInputType.InputMode.NumberOnly) Then
                                    Continue For
                                Else
                                    tmpChar = k
                                End If
                            ElseIf k = "-" Or k = "~" Then
                                If (Mode = CInputType.InputMode.NumberOnly) Or (Mode = CInputType.InputMode.KoreanOnly) Or (Mode = CInputType.InputMode.EnglishOnly) Then
                                    Continue For
                                End If
                            ElseIf k = "+" Or k = "'" Or k = "." Or k = "," Or k = ":" Or k = "(" Or k = ")" Or k = "*" Then
                                If (Mode = CInputType.InputMode.KoreanOnly) Or (Mode = CInputType.InputMode.LongDate) Or (Mode = CInputType.InputMode.NSerialNumber) Or (Mode = CInputType.InputMode.NumberOnly) Or (Mode = CInputType.InputMode.SerialNumber) Or (Mode = CInputType.InputMode.ShortDate) Then
                                    Continue For
                                ElseIf (Mode = CInputType.InputMode.Phone) Then
                                    If k = "(" Or k = ")" Then
                                        'do nothing
                                    Else
                                        Continue For
                                    End If
                                ElseIf (Mode = CInputType.InputMode.Email) Then
                                    If k = "." Then
                                        'do nothing
                                    Else
                                        Continue For
                                    End If
                                End If
                            Else
                                If Not (is_NotallowedChar(k) Or IsKoreanChar(k)) Then
                                    Continue For
                                End If
                            End If
                        End If
                    End If
                    If (Me.Mode = CInputType.InputMode.Phone) Or (Me.Mode = CInputType.InputMode.SerialNumber) Or (Me.Mode = CInputType.InputMode.ShortDate) Or (Me.Mode = CInputType.InputMode.LongDate) Or (Me.Mode = CInputType.InputMode.NSerialNumber) Or (Me.Mode = CInputType.InputMode.NumberOnly) Or (Me.Mode = CInputType.InputMode.EnglishOnly) Then
                        If is_NotallowedChar(k) Then
                            Continue For
                        ElseIf (k = "+") Or (k = ",") Or (k = ".") Or (k = "/") Or (k = "'") Or (k = ":") Then
                            Continue For
                        End If
                    End If
                    tmpChar = GetTranslatedString(k)
                    tmpTargetString &= tmpChar
                Next
                If Me.Mode = CInputType.InputMode.Free Or Me.Mode = CInputType.InputMode.KoreanEnglish Or Me.Mode = CInputType.InputMode.KoreanNumber Or Me.Mode = CInputType.InputMode.KoreanOnly Then
                    'do nothing
                Else
                    tmpTargetString = RemoveKoreanCharInBuff(tmpTargetString)
                End If
                ' A paste whose characters were all refused or removed changes nothing.
                If tmpTargetString.Length = 0 Then Exit Sub

                REM 복사된 내용이 정해진글자수 넘어서면 종료
                If Clipboard.GetText.Replace(vbCrLf, "").Length > MaxInputTotalChars Then
                    MessageBox.Show("지정된 문자수(" & MaxInputTotalChars.ToString & "byte)를 넘어가는 내용은 복사가 불가능합니다.", "확인", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If

                ' This combined check counts the raw clipboard text, not the translated one,
                ' together with the current text minus the selection, all without CRLFs.
                If Me.Text.Replace(vbCrLf, "").Length - Me.SelectionLength + Clipboard.GetText.Replace(vbCrLf, "").Length > MaxInputTotalChars Then
                    MessageBox.Show("지정된 문자수(" & MaxInputTotalChars.ToString & "byte)를 초과 합니다", "확인", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
                REM 추가된 부분(행 카운트)
                mystringsection = Me.Text.Substring(0, Me.SelectionStart)
                ' When the caret is on line MaxInputLine and the text has exactly that many lines,
                ' the paste is cut to the room left on the last line, and a full line leaves
                ' nothing to insert. For example, with MaxInputLine 1, width 35, 33 characters of
                ' text and 'ABCDE' pasted, only 'AB' is inserted.
                If mystringsection.Split(CChar(vbCrLf)).Length = MaxInputLine Then
                    If Me.Text.Split(CChar(vbCrLf)).Length = MaxInputLine Then
                        If Me.Text.Split(CChar(vbCrLf))(MaxInputLine - 1).Length + tmpTargetString.Length > MaxInputCharsInLine Then
                            If MaxInputCharsInLine - Me.Text.Split(CChar(vbCrLf))(MaxInputLine - 1).Length >= 0 Then
                                tmpTargetString = tmpTargetString.Substring(0, MaxInputCharsInLine - Me.Text.Split(CChar(vbCrLf))(MaxInputLine - 1).Length)
                            End If
                        End If
                    End If
                End If
                ' _2ndmovingpos is the same CRLF estimate as in KeyPress: two for each full width
                ' reached by the caret's column plus the paste, less the CRLFs already in a paste
                ' that replaces a selection.
                If Me.SelectionLength > 0 Then
                    Dim forCompareBuffer As String = Me.Text.Substring(0, Me.SelectionStart)
                    Dim iHeadPos As Integer = forCompareBuffer.LastIndexOf(vbCrLf) + 2    '헤드위치
                    Dim iTailPos As Integer = _StartingPoint - iHeadPos + tmpTargetString.Length              '테일위치
                    If iTailPos > MaxInputCharsInLine Then
                        _2ndmovingpos = CInt(Math.Floor(iTailPos / MaxInputCharsInLine) * 2)
                        If ((tmpTargetString.Length - tmpTargetString.Replace(vbCrLf, "").Length) > 0) Then
                            _2ndmovingpos -= (tmpTargetString.Length - tmpTargetString.Replace(vbCrLf, "").Length)
                        End If
                    End If
                    Me.Text = Me.Text.Remove(Me.SelectionStart, Me.SelectionLength)
                Else
                    Dim forCompareBuffer As String = Me.Text.Substring(0, Me.SelectionStart)
                    Dim iHeadPos As Integer = forCompareBuffer.LastIndexOf(vbCrLf) + 2    '헤드위치
                    Dim iTailPos As Integer = _StartingPoint - iHeadPos + tmpTargetString.Length              '테일위치
                    _2ndmovingpos = CInt(Math.Floor(iTailPos / MaxInputCharsInLine) * 2)
                End If
                ' The earlier assignment to Text already ran TextChanged, so this insertion works
                ' on the normalized text.
                Me.Text = Me.Text.Insert(_StartingPoint, tmpTargetString)
                Me.SelectionStart = _StartingPoint + tmpTargetString.Length + _2ndmovingpos
                Me.SelectionLength = 0
                ' Calling the handler directly reflows the pasted text with the caret already at
                ' its target, so the wrap pass can move it further.
                CInputTextBox_TextChanged(sender, e)
            End If
        Else
            ' Outside transfer mode the raw clipboard must fit MaxLength in characters. The
            ' filtered result is later checked in code-page-949 bytes, first alone and then with
            ' the current text.
            If Clipboard.GetText.Length > Me.MaxLength Then
                MessageBox.Show("지정된 문자수(" & Me.MaxLength.ToString & "byte)를 넘어가는 내용은 복사가 불가능합니다.", "확인", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            Dim myPasteBuffer As String = Clipboard.GetText
            If myPasteBuffer.Length > 0 Then
                Dim tmpTargetString As String = ""
                ' This screen also drops CR, LF and '/' in every mode but Free. Translation is
                ' done inline rather than through GetTranslatedString and ignores
                ' UseTranslatedString: '&' always becomes 'AND', '<' becomes 'IS LESS THAN'
                ' without a leading space, '!' vanishes, and Tab is kept.
                For Each k As Char In myPasteBuffer
                    If _Mode = CInputType.InputMode.Free Then
                        'do nothing
                    Else
                        If k >= "0" And k <= "9" Then
                            If _Mode = CInputType.InputMode.Free Or _Mode = CInputType.InputMode.NumberOnly Or _Mode = CInputType.InputMode.KoreanNumber Or (Mode = CInputType.InputMode.EnglishNumber) Or (_Mode = CInputType.InputMode.Phone) Or (_Mode = CInputType.InputMode.LongDate) Or (_Mode = CInputType.InputMode.ShortDate) Or (_Mode = CInputType.InputMode.Email) Or (_Mode = CInputType.InputMode.SerialNumber) Or (_Mode = CInputType.InputMode.NSerialNumber) Or (_Mode = CInputType.InputMode.Email) Then
                            Else
                                Continue For
                            End If
                        ElseIf k >= "a" And k <= "z" Or k >= "A" And k <= "Z" Then
                            If _Mode = CInputType.InputMode.Free Or _Mode = CInputType.InputMode.EnglishOnly Or (Mode = CInputType.InputMode.EnglishNumber) Or (Mode = CInputType.InputMode.KoreanEnglish) Or (_Mode = CInputType.InputMode.Email) Or (_Mode = CInputType.InputMode.SerialNumber) Then
                            Else
                                Continue For
                            End If
                        ElseIf k = "_" Then
                            If _Mode = CInputType.InputMode.Email Then
                                tmpChar = "_"
                            Else
                                Continue For
                            End If
                        Else
                            If k = " " Then
                                'do nothing
                            ElseIf k = "-" Or k = "~" Then
                                If (Mode = CInputType.InputMode.NumberOnly) Or (Mode = CInputType.InputMode.KoreanOnly) Or (Mode = CInputType.InputMode.EnglishOnly) Then
                                    Continue For
                                End If
                            ElseIf k = "+" Or k = "'" Or k = "." Or k = "," Or k = ":" Or k = "(" Or k = ")" Or k = "*" Then
                                If (Mode = CInputType.InputMode.KoreanOnly) Or (Mode = CInputType.InputMode.LongDate) Or (Mode = CInputType.InputMode.NSerialNumber) Or (Mode = CInputType.InputMode.NumberOnly) Or (Mode = CInputType.InputMode.SerialNumber) Or (Mode = CInputType.InputMode.ShortDate) Then
                                    Continue For
                                ElseIf (Mode = CInputType.InputMode.Phone) Then
                                    If k = "(" Or k = ")" Then
                                        'do nothing
                                    Else
                                        Continue For
                                    End If
                                ElseIf (Mode = CInputType.InputMode.Email) Then
                                    If k = "." Then
                                        'do nothing
                                    Else
                                        Continue For
                                    End If
                                End If
                            Else
                                If Not (is_NotallowedChar(k) Or IsKoreanChar(k)) Then
                                    Continue For
                                End If
                            End If
                        End If
                    End If
                    If (Me.Mode = CInputType.InputMode.Phone) Or (Me.Mode = CInputType.InputMode.SerialNumber) Or (Me.Mode = CInputType.InputMode.ShortDate) Or (Me.Mode = CInputType.InputMode.LongDate) Or (Me.Mode = CInputType.InputMode.NSerialNumber) Or (Me.Mode = CInputType.InputMode.NumberOnly) Or (Me.Mode = CInputType.InputMode.EnglishOnly) Then
                        If is_NotallowedChar(k) Then
                            Continue For
                        ElseIf (k = "+") Or (k = ",") Or (k = ".") Or (k = "/") Or (k = "'") Or (k = ":") Then
                            Continue For
                        End If
                    End If
                    Select Case k
                        Case """"c '34
                            tmpChar = "''"
                        Case "#"c    '35
                            tmpChar = "NO"
                        Case "$"c    '36
                            tmpChar = "USD"
                        Case "%"c    '37
                            tmpChar = "PCT"
                        Case "&"c    '38
                            tmpChar = "AND"
                        Case ";"c    '59
                            tmpChar = ":"
                        Case "<"c    '60
                            tmpChar = "IS LESS THAN"
                        Case "="c    '61
                            tmpChar = "EQUAL"
                        Case ">"c    '62
                            tmpChar = "IS MORE THAN"
                        Case "@"c    '64
                            If _Mode = CInputType.InputMode.Email Then
                                tmpChar = "@"
                            Else
                                tmpChar = "AT"
                            End If
                        Case "~"c    '126
                            tmpChar = "-"
                        Case "*"c
                            tmpChar = "X"
                        Case "["c, "{"c    '91
                            tmpChar = "("
                        Case "\"c   '92
                            tmpChar = "KRW"
                        Case "]"c, "}"c    '93
                            tmpChar = ")"
                        Case "'"c
                            tmpChar = "'"
                        Case "!"c, "?"c, "^"c, "_"c, "`"c, "|"c
                            If k = "_" And _Mode = CInputType.InputMode.Email Then
                                tmpChar = "_"
                            Else
                                tmpChar = ""
                            End If
                        Case Else
                            tmpChar = k
                    End Select
                    tmpTargetString &= tmpChar
                Next
                If Me.Mode = CInputType.InputMode.Free Or Me.Mode = CInputType.InputMode.KoreanEnglish Or Me.Mode = CInputType.InputMode.KoreanNumber Or Me.Mode = CInputType.InputMode.KoreanOnly Then
                    'do nothing
                Else
                    tmpTargetString = RemoveKoreanCharInBuff(tmpTargetString)
                End If
                If tmpTargetString.Length = 0 Then Exit Sub
                If GetStringByteLength(tmpTargetString) > Me.MaxLength Then
                    MessageBox.Show("지정된 문자수(" & Me.MaxLength.ToString & "byte)를 넘어가는 내용은 붙여넣기가 불가능합니다.", "확인", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
                Dim iFilteredLength As Integer = 0
                If Me.SelectionLength > 0 Then
                    iFilteredLength = GetStringByteLength(Me.Text.Substring(Me.SelectionStart, Me.SelectionLength))
                End If
                ' The byte check adds the raw clipboard text, not the translated result, to the
                ' current text and subtracts the selected bytes.
                If Me.MaxLength < GetStringByteLength(Me.Text & Clipboard.GetText) - iFilteredLength Then
                    MessageBox.Show("지정된 문자수(" & Me.MaxLength.ToString & "byte)를 초과 합니다.", "확인", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
                ' With the handler attached, the removal and the insertion each raise TextChanged,
                ' which may translate, flatten or trim the text again before the caret is set
                ' after the paste.
                If Me.SelectionLength > 0 Then
                    Me.Text = Me.Text.Remove(Me.SelectionStart, Me.SelectionLength)
                End If
                Me.Text = Me.Text.Insert(_StartingPoint, tmpTargetString)
                Me.SelectionStart = _StartingPoint + tmpTargetString.Length
                Me.SelectionLength = 0
            End If
        End If
    End Sub

    ''' <summary>
    ''' Maps one character to its replacement text, for KeyPress typing and pasting and for the
    ''' transfer-mode OnMyPaste. Tab becomes a space. '$', '\', '[', ']' and '~' are replaced
    ''' whatever UseTranslatedString says, and '@' and '_' are kept in Email mode. '?', '^', '`' and
    ''' '|' vanish either way, and '!' vanishes only while UseTranslatedString is on, as do the
    ''' remaining table entries. For example, '%' gives 'PCT' when on and '%' when off, and
    ''' characters outside the table come back unchanged.
    ''' </summary>
    Public Function GetTranslatedString(ByVal Selchar As Char) As String
        Dim tmpString As String = Selchar
        Select Case Selchar
            Case ControlChars.Tab
                tmpString = " "
            Case """"c
                If _UseTranslatedString Then tmpString = "''"
            Case "#"c
                If _UseTranslatedString Then tmpString = "NO"
            Case "$"c
                tmpString = "USD"
            Case "%"c
                If _UseTranslatedString Then tmpString = "PCT"
            Case "&"c
                If _UseTranslatedString Then tmpString = "AND"
            Case "~"c
                tmpString = "-"
            Case "*"c
                If _UseTranslatedString Then tmpString = "X"
            Case ";"c
                If _UseTranslatedString Then tmpString = ":"
            Case "<"c
                If _UseTranslatedString Then tmpString = "IS LESS THAN"
            Case "="c
                If _UseTranslatedString Then tmpString = "EQUAL"
            Case ">"c
                If _UseTranslatedString Then tmpString = "IS MORE THAN"
            Case "@"c
                If _Mode = CInputType.InputMode.Email Then
                    tmpString = "@"
                Else
                    If _UseTranslatedString Then tmpString = "AT"
                End If
            Case "["c
                tmpString = "("
            Case "{"c
                If _UseTranslatedString Then tmpString = "("
            Case "\"c
                tmpString = "KRW"
            Case "]"c
                tmpString = ")"
            Case "}"c
                If _UseTranslatedString Then tmpString = ")"
            Case "'"c
                tmpString = "'"
            Case "_"c
                If Selchar = "_" And _Mode = CInputType.InputMode.Email Then
                    tmpString = "_"
                Else
                    If _UseTranslatedString Then tmpString = ""
                End If
            Case "!"c, "?"c, "^"c, "`"c, "|"c
                If _UseTranslatedString Then
                    tmpString = ""
                Else
                    If Not (Selchar = "!"c) Then tmpString = ""
                End If
            Case Else
                tmpString = Selchar
        End Select
        Return tmpString
    End Function

    ''' <summary>
    ''' Returns the text without the characters whose codes fall in the ranges IsKoreanChar tests,
    ''' keeping the rest in order. An empty input gives an empty string.
    ''' </summary>
    Public Function RemoveKoreanCharInBuff(ByVal myBuffer As String) As String
        Dim tmpBuffer As String = ""
        Dim iCharCode As Integer
        For Each ch As Char In myBuffer
            iCharCode = AscW(ch)
            If (iCharCode >= 12593 And iCharCode <= 12622) Or (iCharCode >= 12623 And iCharCode <= 12643) Or (iCharCode >= 12626 And iCharCode <= 12630) Or (iCharCode >= 44032 And iCharCode <= 55203) Then
                'do nothing
            Else
                tmpBuffer &= ch
            End If
        Next
        Return tmpBuffer
    End Function

    ''' <summary>
    ''' Tests the character's UTF-16 code against fixed code ranges. RemoveKoreanCharInBuff uses the
    ''' same ranges, so the two must change together.
    ''' </summary>
    Public Function IsKoreanChar(ByVal mychar As Char) As Boolean
        Dim ret As Boolean = False
        Dim iCharCode As Integer = AscW(mychar)
        If (iCharCode >= 12593 And iCharCode <= 12622) Or (iCharCode >= 12623 And iCharCode <= 12643) Or (iCharCode >= 12626 And iCharCode <= 12630) Or (iCharCode >= 44032 And iCharCode <= 55203) Then
            ret = True
        End If
        Return ret
    End Function

    ''' <summary>
    ''' Compares the integer value of the key code with two fixed ranges. KeyDown uses the result to
    ''' set g_IsLastKeyKorean.
    ''' </summary>
    Public Function IsKoreanKeyCode(ByVal myKeyCode As Keys) As Boolean
        Dim ret As Boolean = False
        If (CInt(myKeyCode) >= 12592 And CInt(myKeyCode) <= 12687) Or (CInt(myKeyCode) >= 229 And CInt(myKeyCode) <= 286) Then
            ret = True
        End If
        Return ret
    End Function

    ''' <summary>
    ''' Runs before KeyPress and TextChanged for each key and records whether TextChanged should
    ''' treat the key as Korean. KeyValue is turned into a character only to exclude keys whose
    ''' value matches an is_NotallowedChar character; those keys and all others clear the flag. The
    ''' key itself is never consumed here.
    ''' </summary>
    Private Sub CInputTextBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Dim tmpKeyChar As Char = CChar(Char.ConvertFromUtf32(e.KeyValue))
        If Not is_NotallowedChar(tmpKeyChar) Then
            If IsKoreanKeyCode(e.KeyCode) Then
                g_IsLastKeyKorean = True
                e.Handled = False
                Exit Sub
            End If
        End If
        g_IsLastKeyKorean = False
        e.Handled = False
    End Sub

    Private Sub CInputTextBox_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDoubleClick
    End Sub

End Class
End Namespace
