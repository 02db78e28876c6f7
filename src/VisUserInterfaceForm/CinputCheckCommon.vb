' Validates user-entered form values against required-value, maximum-length and character-class
' rules, and collects each failure as an error entry. DoCheck is the entry point and makes two
' passes. The first walks the metadata control descriptions and reads each named control's value
' from the form. The second walks a check list supplied by code and tests the values held in
' MetaValues. Every failure goes through CreateErrorList.AddErrorList into one list that DoCheck
' returns, and DoCrossCheck adds callback-produced errors to a list of the same shape.
Imports VisCurrencyTextBox

Namespace VisUserInterfaceForm
''' <summary>
''' Every member is Shared and no fields are kept, so the functions can be called in any order
''' without creating an instance.
''' </summary>
Public Class CinputCheckCommon

	''' <summary>
	''' 길이 체크
	''' </summary>
	''' <param name="value">값</param>
	''' <param name="length">길이 정보</param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Shared Function CheckMaxLength(ByVal value As Object, ByVal length As String) As Boolean
		' The result starts as False, so a length that does not parse, or an unsupported value
		' type, is reported as a failure.
		Dim re_value As Boolean = False
		Dim int_length As Integer = 0

		'길이가 계산이 가능한 숫자라면 진행
		If Integer.TryParse(length, int_length) Then

			' This branch runs only after the limit parses, so a limit such as "abc" makes every
			' value fail.
			If TypeOf (value) Is String Then
				' The limit is inclusive: "abcd" passes with a length of "4", but "abcde" fails.
				If CStr(value).Length > int_length Then
					re_value = False
				Else
					re_value = True
				End If
			ElseIf TypeOf (value) Is Integer OrElse TypeOf (value) Is Double OrElse TypeOf (value) Is Decimal Then
				' The whole text form is counted, so a minus sign or a decimal point counts too. For
				' example, -123 has length 4.
				If value.ToString.Length > int_length Then
					re_value = False
				Else
					re_value = True
				End If
			ElseIf TypeOf (value) Is Date Then
				' Date values pass whatever the limit is, because their length is never measured.
				re_value = True
			ElseIf TypeOf (value) Is DateTime Then
				re_value = True
			Else
				' Any other type, including Nothing, is logged here and left at False, so DoCheck
				' reports it as a length error.
				VisLogger01.Log("CheckMaxLength 함수", "구현안됨")
			End If
		End If

		Return re_value
	End Function

	''' <summary>
	''' REQ 체크 (null 체크)
	''' </summary>
	''' <param name="value"></param>
	''' <param name="myInputMode"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Shared Function CheckReQ(ByVal value As Object, Optional myInputMode As String = "TEXT") As Boolean
		' The result starts as True, so only the branches below that set False can fail the check.
		Dim re_value As Boolean = True

		If IsNothing(value) Then
			re_value = False
		Else
			' A numeric zero still counts as present, because neither numeric branch changes the
			' result.
			If TypeOf (value) Is Integer Then
				If CType(value, Integer) = 0 Then
				Else
				End If
			ElseIf TypeOf (value) Is Double Then
				If CType(value, Double) = 0 Then
				Else
				End If
			ElseIf TypeOf (value) Is String Then
				' Trim makes text made only of spaces, such as "   ", count as missing.
				If CType(value, String).Trim.Length = 0 Then
					re_value = False
				End If
			ElseIf TypeOf (value) Is Boolean Then
				' A Boolean counts as present only when it is True.
				re_value = CType(value, Boolean)
			ElseIf TypeOf (value) Is Date Then
				re_value = True
			ElseIf TypeOf (value) Is DateTime Then
				re_value = True
			Else
				' An unrecognised type is logged but keeps the True result, so it passes the
				' required check.
				VisLogger01.Log("CheckReQ 함수", "구현안됨")
			End If
		End If

		Return re_value
	End Function

	''' <summary>
	''' MODE 체크
	''' </summary>
	''' <param name="value"></param>
	''' <param name="Mode"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Shared Function CheckMode(ByVal value As String, Optional ByVal Mode As CInputType.InputMode = CInputType.InputMode.Free) As Boolean
		' Only three character classes are tested: Hangul syllables, ASCII digits and ASCII
		' letters. Spaces, punctuation and other characters are never rejected, and text with no
		' characters returns True.
		Dim re_value As Boolean = True

        For Each c As Char In value
            Dim charCode As Integer = AscW(c)
            ' 44032 to 55203 is the Unicode Hangul Syllables block, U+AC00 to U+D7A3.
            If charCode >= 44032 And charCode <= 55203 Then
                '한글은 영문, 숫자 만 입력 할 경우에는 무시
                If Mode = CInputType.InputMode.Free Or Mode = CInputType.InputMode.KoreanOnly Or Mode = CInputType.InputMode.KoreanEnglish Or Mode = CInputType.InputMode.KoreanNumber Then
                Else
                    Return False
                End If
            End If
            ' The first disallowed character ends the scan. For example, "abc1" in EnglishOnly
            ' mode passes a, b and c, then returns False at '1', because EnglishOnly is not among
            ' the digit modes.
            If c >= "0" And c <= "9" Then
                '숫자
                If Mode = CInputType.InputMode.Free Or Mode = CInputType.InputMode.NumberOnly Or Mode = CInputType.InputMode.KoreanNumber Or Mode = CInputType.InputMode.EnglishNumber Or Mode = CInputType.InputMode.Phone Or Mode = CInputType.InputMode.LongDate Or Mode = CInputType.InputMode.ShortDate Or Mode = CInputType.InputMode.Email Or Mode = CInputType.InputMode.SerialNumber Or Mode = CInputType.InputMode.NSerialNumber Then
                Else
                    Return False
                End If
            ElseIf (c >= "a" And c <= "z") Or (c >= "A" And c <= "Z") Then
                '영문
                If Mode = CInputType.InputMode.Free Or Mode = CInputType.InputMode.EnglishOnly Or Mode = CInputType.InputMode.EnglishNumber Or Mode = CInputType.InputMode.KoreanEnglish Or Mode = CInputType.InputMode.Email Or Mode = CInputType.InputMode.SerialNumber Then
                Else
                    Return False
                End If
            End If
        Next


		Return re_value
	End Function

	''' <summary>
	''' Checklist로 체크 한다.
	''' </summary>
	''' <param name="CheckList">Item/ <입력구분 영문>, <길이>, <requred> <내용명> </param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Shared Function DoCheck(ByVal CheckList As Hashtable, ByVal MetaValues As List(Of PairCollection(Of String, String)), ByVal MetaControls As List(Of PairCollection(Of String, String)), ByVal FormControl As UserControl) As List(Of PairCollection(Of String, String))
		' Both passes add to this one list, so a single control can collect both a required error
		' and a length error.
		Dim returnValue As New List(Of PairCollection(Of String, String))
		Try
			'XML파일에 선언된 컨트롤만 대상이므로 먼저 XML파일 필요
            For Each item As PairCollection(Of String, String) In MetaControls
                ' The first NAME match is taken without checking the count, so every metadata
                ' entry must carry a NAME attribute.
                Dim name As String = item.FindByKey(System.Enum.GetName(GetType(XmlMetaCotrolFileAttrName), XmlMetaCotrolFileAttrName.NAME))(0).Value
                Dim kor As List(Of KeyValuePair(Of String, String)) = item.FindByKey(System.Enum.GetName(GetType(XmlMetaCotrolFileAttrName), XmlMetaCotrolFileAttrName.KORNAME))
                Dim control As List(Of KeyValuePair(Of String, String)) = item.FindByKey(System.Enum.GetName(GetType(XmlMetaCotrolFileAttrName), XmlMetaCotrolFileAttrName.CONTROL))

                Dim ControlName As String = Nothing
                ' Entries without a CONTROL attribute are skipped completely, because there is no
                ' form control to read.
                If control.Count > 0 Then


					ControlName = control(0).Value

					'//필수 속성 체크
					Dim required As List(Of KeyValuePair(Of String, String)) = item.FindByKey(System.Enum.GetName(GetType(XmlMetaCotrolFileAttrName), XmlMetaCotrolFileAttrName.REQUIRED))
					' ToUpper makes "y" count as well as "Y".
					If required.Count > 0 AndAlso required(0).Value.ToUpper = "Y" Then
						' The value to check is read from FormControl by the control name each
						' time DoCheck runs.
						If Not CheckReQ(CXmlLoadProcessor01.GetControlValues(FormControl, ControlName), "TEXT") Then
							Dim korvalue As String = Nothing
							' When there is no KORNAME, the message begins with the particle alone
							' and korvalue stays Nothing.
							Dim message As String = " 는(은) 필수 입력 항목 입니다."
							If kor.Count > 0 Then
								korvalue = kor(0).Value
								message = String.Format("{0}는(은) 필수 입력 항목 입니다.", korvalue)
							End If
							CreateErrorList.AddErrorList(returnValue, name, message, ControlName, korvalue, "N")
						End If
					End If

					'//길이 체크 (-1 은 무시)
					Dim max As List(Of KeyValuePair(Of String, String)) = item.FindByKey(System.Enum.GetName(GetType(XmlMetaCotrolFileAttrName), XmlMetaCotrolFileAttrName.MAX_LENGTH))
					' The limit is compared as text, so only exactly "-1" turns the check off; any
					' other text that is not a number makes CheckMaxLength fail.
					If max.Count > 0 AndAlso max(0).Value <> "-1" Then
						' The length check reads the control through GetControlForMaxLengthCheck,
						' a different read from the one used for the required check.
						If Not CheckMaxLength(CXmlLoadProcessor01.GetControlForMaxLengthCheck(FormControl, ControlName), max(0).Value) Then
							Dim korvalue As String = Nothing
							' The message shows the value found in MetaValues under NAME, not the
							' control's text. .Value is read without a check, so MetaValues must
							' contain that name.
							Dim metaData As CMetaNameValueType = CMetaNameValueType.FindMetaData(MetaValues, name)


							Dim message As String = String.Format("'{0}' 은(는) 최대 길이 {1} 자를 초과 하였습니다. <값 : {2} >", ControlName, max(0).Value, metaData.Value)
							If kor.Count > 0 Then
								korvalue = kor(0).Value
								message = String.Format("'{0}' 은(는) 최대 길이 {1} 자를 초과 하였습니다. <값 : {2} >", korvalue, max(0).Value, metaData.Value)
							End If
							CreateErrorList.AddErrorList(returnValue, name, message, ControlName, korvalue, "N")
						End If
					End If
				End If
			Next

            '//코드에서 체크 하는 값 체크
            For Each entry As DictionaryEntry In CheckList
                ' Each Hashtable value is treated as a PairCollection whose key matches a
                ' MetaValues name. Hashtable enumeration order is unspecified, so errors from this
                ' pass may not follow insertion order.
                Dim item As PairCollection(Of String, String) = entry.Value
                '//메타 속성
                Dim myInputMode As String = item.FindByKey(System.Enum.GetName(GetType(CInputType.CheckItemAttrName), CInputType.CheckItemAttrName.MODE))(0).Value
                Dim myLength As String = item.FindByKey(System.Enum.GetName(GetType(CInputType.CheckItemAttrName), CInputType.CheckItemAttrName.MAX_LENGTH))(0).Value

                '//그 외
                Dim mykey As String = entry.Key
                ' This pass checks the values already held in MetaValues, not live control values.
                ' metaValue is used without a check, so the key must exist there.
                Dim metaValue As CMetaNameValueType = CMetaNameValueType.FindMetaData(MetaValues, mykey)

                '//requred
                Dim myRequred As List(Of KeyValuePair(Of String, String)) = item.FindByKey(System.Enum.GetName(GetType(CInputType.CheckItemAttrName), CInputType.CheckItemAttrName.REQUIRED))
                If myRequred.Count > 0 Then
                    If myRequred(0).Value.ToUpper = "Y" Then
                        If Not CheckReQ(metaValue.Value) Then
                            '//필수 체크 에러 발생
                            Dim ControlName As String = CXmlLoadProcessor01.FindMetaControlName(MetaControls, mykey)
                            Dim KorName As String = CXmlLoadProcessor01.FindMetaKorName(MetaControls, mykey)
                            Dim message As String = String.Format("{0}는(은) 필수 입력 항목 입니다.", KorName)

                            CreateErrorList.AddErrorList(returnValue, mykey, message, ControlName, KorName, "N")
                        End If
                    End If
                End If


                '//길이
                Dim maxLengthList As List(Of KeyValuePair(Of String, String)) = item.FindByKey(System.Enum.GetName(GetType(CInputType.CheckItemAttrName), CInputType.CheckItemAttrName.MAX_LENGTH))
                If maxLengthList.Count > 0 Then
                    ' In this pass only a zero-length limit skips the check; the "-1" exemption of
                    ' the first pass does not apply here.
                    If maxLengthList(0).Value.Length > 0 Then
                        If Not CheckMaxLength(metaValue.Value, maxLengthList(0).Value) Then
                            '//길이 에러
                            Dim ControlName As String = CXmlLoadProcessor01.FindMetaControlName(MetaControls, mykey)
                            Dim KorName As String = CXmlLoadProcessor01.FindMetaKorName(MetaControls, mykey)
                            Dim message As String = String.Format("{0}는 MAX LENGTH 허용치 [{1}] 보다 큰 길이입니다.", KorName, maxLengthList(0).Value)

                            CreateErrorList.AddErrorList(returnValue, mykey, message, ControlName, KorName, "N")
                        End If
                    End If
                End If

                '//모드
                If Not IsNothing(entry.Value) And TypeOf (entry.Value) Is PairCollection(Of String, String) Then
                    ' Every key/value pair in the check item, including its MODE and MAX_LENGTH
                    ' entries, is passed to CheckModeCse along with the item's mode text.
                    For Each child As KeyValuePair(Of String, String) In CType(entry.Value, PairCollection(Of String, String))
                        CheckModeCse(myInputMode, child)
                    Next
                End If

            Next

        Catch ex As Exception
			Throw ex
		End Try

		' An empty list means every check in both passes succeeded.
		Return returnValue
	End Function

	''' <summary>
	''' 입력구분에 따라 체크
	''' </summary>
	''' <param name="myInputMode"></param>
	''' <param name="myitem"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Shared Function CheckModeCse(ByVal myInputMode As String, ByVal myitem As KeyValuePair(Of String, String)) As Boolean
		' The mode text is matched as a string against InputModeAttrName member names, so callers
		' pass names of the kind Enum.GetName produces, such as the NUMBER member's name.
		Dim returnValue As Boolean = False
		Select Case myInputMode
			Case System.Enum.GetName(GetType(CInputType.InputModeAttrName), CInputType.InputModeAttrName.CURRENCY)
			Case System.Enum.GetName(GetType(CInputType.InputModeAttrName), CInputType.InputModeAttrName.NUMBER)
			Case System.Enum.GetName(GetType(CInputType.InputModeAttrName), CInputType.InputModeAttrName.TEXT)
			Case System.Enum.GetName(GetType(CInputType.InputModeAttrName), CInputType.InputModeAttrName.DATE)
			Case System.Enum.GetName(GetType(CInputType.InputModeAttrName), CInputType.InputModeAttrName.MEMO)
			Case Else

		End Select

		Select Case myInputMode
			Case System.Enum.GetName(GetType(CInputType.InputModeAttrName), CInputType.InputModeAttrName.NUMBER)
			Case System.Enum.GetName(GetType(CInputType.InputModeAttrName), CInputType.InputModeAttrName.TEXT)
			Case System.Enum.GetName(GetType(CInputType.InputModeAttrName), CInputType.InputModeAttrName.DATE)
			Case System.Enum.GetName(GetType(CInputType.InputModeAttrName), CInputType.InputModeAttrName.MEMO)
			Case System.Enum.GetName(GetType(CInputType.InputModeAttrName), CInputType.InputModeAttrName.CURRENCY)
			Case System.Enum.GetName(GetType(CInputType.InputModeAttrName), CInputType.InputModeAttrName.EMAIL)
			Case Else

		End Select

		Return returnValue
	End Function

	''' <summary>
	''' 텍스트 첫글자 체크
	''' </summary>
	''' <param name="s_text">대상 텍스트</param>
	''' <param name="e_text">결과 텍스트</param>
	''' <param name="mode">체크 모드</param>
	''' <returns>첫글자는 체크 모드에 허용된 문자만 허용 </returns>
	''' <remarks></remarks>
	Public Shared Function CheckFirstChar(ByVal s_text As String, ByRef e_text As String, Optional ByVal mode As CInputType.CheckFirstCharMode = CInputType.CheckFirstCharMode.Free) As Boolean
		' Only the first character is tested. e_text gets either the whole text with True, or the
		' text minus its first character with False. Only one character is removed per call: in
		' Num mode "ab1" gives "b1", which still starts with a letter. When s_text has no
		' characters, e_text is left unassigned and the result is False.
		Dim re_val As Boolean = False
		If s_text.Length > 0 Then
			Dim tmp As Char = s_text.Chars(0)
			Dim tmpCode As Integer = AscW(tmp)
			Select Case mode
				Case CInputType.CheckFirstCharMode.EngNum                                               '<영문, 숫자만 첫글자 체크
					' In the modes that exclude Korean, Hangul is tested first so that a leading
					' syllable is always stripped.
					If tmpCode >= 44032 And tmpCode <= 55203 Then                                       '<한글  범위 체크
						e_text = s_text.Remove(0, 1)                                                    '<첫글자 체크
					ElseIf (tmp >= "0"c And tmp <= "9"c) Or (tmp >= "A"c And tmp <= "Z"c) Or (tmp >= "a"c And tmp <= "z"c) Then
						re_val = True
						e_text = s_text
					Else
						e_text = s_text.Remove(0, 1)                                                    '<첫글자 체크
					End If
				Case CInputType.CheckFirstCharMode.Eng                                                  '<영문만 첫글자 체크
					If tmpCode >= 44032 And tmpCode <= 55203 Then                                       '<한글  범위 체크
						e_text = s_text.Remove(0, 1)                                                    '<첫글자 체크
					ElseIf (tmp >= "A"c And tmp <= "Z"c) Or (tmp >= "a"c And tmp <= "z"c) Then
						re_val = True                                                                   '<영문 첫글자 체크 리턴값
						e_text = s_text
					Else
						e_text = s_text.Remove(0, 1)                                                    '<첫글자 체크
					End If
				Case CInputType.CheckFirstCharMode.Num                                                  '<숫자만 첫글자 체크
					If tmpCode >= 44032 And tmpCode <= 55203 Then                                       '<한글  범위 체크
						e_text = s_text.Remove(0, 1)                                                    '<첫글자 체크
					ElseIf tmp >= "0"c And tmp <= "9"c Then                                             '<숫자 범위 체크
						re_val = True
						e_text = s_text
					Else
						e_text = s_text.Remove(0, 1)                                                    '<첫글자 체크
					End If
				Case CInputType.CheckFirstCharMode.HANEngNum                                            '<한글, 영문, 숫자 첫글자 체크
					' In the Korean-accepting modes, a leading Hangul syllable keeps the text
					' unchanged and returns True.
					If tmpCode >= 44032 And tmpCode <= 55203 Then                                       '<한글  범위 체크
						e_text = s_text
						re_val = True
					ElseIf (tmp >= "0"c And tmp <= "9"c) Or (tmp >= "A"c And tmp <= "Z"c) Or (tmp >= "a"c And tmp <= "z"c) Then
						re_val = True
						e_text = s_text
					Else
						e_text = s_text.Remove(0, 1)                                                    '<첫글자 체크
					End If
				Case CInputType.CheckFirstCharMode.HANEng                                               '<한글, 영문 첫글자 체크
					If tmpCode >= 44032 And tmpCode <= 55203 Then                                       '<한글  범위 체크
						e_text = s_text
						re_val = True
					ElseIf (tmp >= "A"c And tmp <= "Z"c) Or (tmp >= "a"c And tmp <= "z"c) Then
						re_val = True
						e_text = s_text
					Else
						e_text = s_text.Remove(0, 1)                                                    '<첫글자 체크
					End If
				Case CInputType.CheckFirstCharMode.HANNum                                               '<한글, 숫자 첫글자 체크
					If tmpCode >= 44032 And tmpCode <= 55203 Then                                       '<한글  범위 체크
						e_text = s_text
						re_val = True
					ElseIf tmp >= "0"c And tmp <= "9"c Then                                             '<숫자 범위 체크
						re_val = True
						e_text = s_text
					Else
						e_text = s_text.Remove(0, 1)                                                    '<첫글자 체크
					End If
				Case CInputType.CheckFirstCharMode.HAN                                                  '<한글만 첫글자 체크
					If tmpCode >= 44032 And tmpCode <= 55203 Then                                       '<한글  범위 체크
						e_text = s_text
						re_val = True
					Else
						e_text = s_text.Remove(0, 1)                                                    '<첫글자 체크
					End If
				' Free and any unlisted mode only log here. e_text is not assigned, so the
				' caller's variable keeps its earlier value, and the result is False.
				Case Else
					VisLogger01.Log("CheckFirstChar 함수", "구현안됨")
			End Select
		End If
		Return re_val
	End Function


	''' <summary>
	''' Each callback gets a fresh list, so it can only add entries. Non-empty results are appended
	''' to returnValue in callback order, any exception from a callback propagates, and the function
	''' returns True whenever it completes.
	''' </summary>
	Shared Function DoCrossCheck(ByRef CallBackList As List(Of IUIFormStandard.MyCrossCheckCallBack), ByRef returnValue As List(Of PairCollection(Of String, String))) As Boolean
		For Each item As IUIFormStandard.MyCrossCheckCallBack In CallBackList
			Dim returnValueChild As New List(Of PairCollection(Of String, String))
			' The callback fills returnValueChild in place with its own error entries.
			item.Invoke(returnValueChild)

			' Appending only non-empty lists leaves returnValue untouched by callbacks that report
			' nothing.
			If returnValueChild.Count > 0 Then
				returnValue.AddRange(returnValueChild)
			End If
            returnValueChild = Nothing
        Next

		Return True
	End Function
End Class
End Namespace
