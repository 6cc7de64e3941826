' Turns a number into printable text. NPFormat first applies the VB Format pattern. Bracketed tags
' in that pattern then pick a post-step: strip the decimal point, write money in Chinese capitals
' through GetChineseMoney, write Chinese numerals or bill year, month and day forms through
' GetChineseNumber, add ￥, or add a label. Both converters share one integer-place scheme: a
' digit's unit character comes from its distance to the ones place, cycling every eight places. A
' pending-zero flag and a group-all-zero flag decide where the zero character and the 万/亿 group
' units appear.
Option Strict Off
Option Explicit On
Module mdlPrintFun

	''' <summary>
	''' Only the first matching tag among the conversion tags is applied, in the order tested. The ￥
	''' tag and the label prefix are then applied on top.
	''' </summary>
	Public Function NPFormat(ByVal dfValue As Double, ByVal szFormat As String) As String
		Dim szTmp As String
		Dim szDefault As String
		Dim bOnlyNum As Boolean

		'先根据给定的格式化符进行处理，如果不能处理，再根据特定的标识
		'符进行。这样就能比较灵活
		szTmp = Format(dfValue, szFormat)
		' If the pattern yields nothing for a nonzero value, the value falls back to two decimals,
		' so the converters below still get a number to read through Val.
		If szTmp = "" And dfValue <> 0 Then
			szTmp = Format(dfValue, "#.00")
		End If

		' A pattern with no "[" cannot hold a tag, so the plain Format result is returned as is.
		If InStr(1, szFormat, "[", CompareMethod.Binary) = 0 Then
			NPFormat = szTmp
			Exit Function
		End If

		' [仅数字] switches the money and number conversions to their simple mode, which writes the
		' digits without unit characters.
		bOnlyNum = InStr(1, szFormat, "[仅数字]", CompareMethod.Binary) > 0

		szDefault = "[去小数点]"
		szDefault = Replace(szDefault, "(", "[", 1, -1, CompareMethod.Binary)
		szDefault = Replace(szDefault, ")", "]", 1, -1, CompareMethod.Binary)

		' The decimal point is removed from the text, so 12.50 prints as 1250.
		If InStr(1, szFormat, szDefault, CompareMethod.Binary) > 0 Then
			szTmp = Replace(szTmp, ".", "", 1, -1, CompareMethod.Binary)
		ElseIf InStr(1, szFormat, "[大写金额]", CompareMethod.Binary) > 0 Then
			If bOnlyNum Then
				szTmp = GetChineseMoney(Val(szTmp), cnMoneyType.cnMoneySimple)
			Else
				szTmp = GetChineseMoney(Val(szTmp))
			End If
		ElseIf InStr(1, szFormat, "[大写数字]", CompareMethod.Binary) Then
			If bOnlyNum Then
				szTmp = GetChineseNumber(Val(szTmp), cnNumberType.cnNumberSimple)
			Else
				szTmp = GetChineseNumber(Val(szTmp))
			End If
		ElseIf InStr(1, szFormat, "[票据年]", CompareMethod.Binary) Then
			' The bill year is spelled digit by digit in simple mode with capital digits, so 2024
			' gives 贰零贰肆.
			szTmp = GetChineseNumber(Val(szTmp), cnNumberType.cnNumberSimple, 0, "零壹贰叁肆伍陆柒捌玖负", "亿仟佰拾万仟佰拾")
		ElseIf InStr(1, szFormat, "[票据月]", CompareMethod.Binary) Then
			Dim Val1 As Double
			Val1 = Val(szTmp)
			szTmp = GetChineseNumber(Val1, cnNumberType.cnNumberNormal, 0, "零壹贰叁肆伍陆柒捌玖负", "亿仟佰拾万仟佰拾")
			' For 10 to 12, GetChineseNumber drops the leading one, so 11 comes back as 拾壹. The 壹
			' is put back here to give 壹拾壹.
			If Val1 >= 10 Then
				szTmp = "壹" & szTmp
			End If
			' Months 1, 2 and 10 get a leading 零, so 10 traces to 壹拾 and then to 零壹拾.
			If Val1 = 1 Or Val1 = 2 Or Val1 = 10 Then
				szTmp = "零" & szTmp
			End If
		ElseIf InStr(1, szFormat, "[票据日]", CompareMethod.Binary) Then
			Dim Val1 As Double
			Val1 = Val(szTmp)
			szTmp = GetChineseNumber(Val1, cnNumberType.cnNumberNormal, 0, "零壹贰叁肆伍陆柒捌玖负", "亿仟佰拾万仟佰拾")
			' Days 10 to 19 lost their leading one in GetChineseNumber, so 15 (拾伍) becomes 壹拾伍.
			If Val1 >= 10 And Val1 < 20 Then
				szTmp = "壹" & szTmp
			End If
			' Days 1 to 10, 20 and 30 are prefixed with 零. For example, 20 gives 贰拾 and then 零贰拾.
			If (Val1 >= 1 And Val1 <= 10) Or Val1 = 20 Or Val1 = 30 Then
				szTmp = "零" & szTmp
			End If
		End If

		If InStr(1, szFormat, "[￥]", CompareMethod.Binary) > 0 Then
			szTmp = "￥" & szTmp
		End If

		If InStr(1, szFormat, "[", CompareMethod.Binary) > 0 And InStr(1, szFormat, "]", CompareMethod.Binary) > 0 Then
			' The slice runs from just after the first "[" to one character past the first "]". If
			' it holds ":", its last character is dropped and the rest is put in front of any
			' non-empty result.
			szDefault = Left(szFormat, (InStr(1, szFormat, "]", CompareMethod.Binary) + 1))
			szDefault = Mid(szDefault, InStr(1, szFormat, "[", CompareMethod.Binary) + 1)
			If InStr(1, szDefault, ":", CompareMethod.Binary) > 0 Then
				szDefault = Mid(szDefault, 1, Len(szDefault) - 1)
				If szTmp <> "" Then
					szTmp = szDefault & szTmp
				End If
			End If
		End If

		' A result that still contains the strip-decimal tag text is blanked rather than printed.
		If InStr(szTmp, "[去小数点]", CompareMethod.Binary) > 0 Then
			szTmp = ""
		End If
		NPFormat = szTmp

	End Function

	Public Function GetChineseMoney(ByVal n As Double, Optional ByVal nMode As cnMoneyType = cnMoneyType.cnMoneyNormal, Optional ByVal sDigitSign As String = "", Optional ByVal sPosSign As String = "") As String
		'功能：把小写数字转换成中文大写数字。
		'类型：Double --被转换的数字。
		'      [Optional] CnMoneyType --转换模式,缺省为 0，中文大
		'               写数字转换模式 0：消化了单位的转换模式
		'               1：普通模式 2：完整模式
		'      [Optional] String --大写数字基本字符,按"零壹贰叁肆伍
		'               陆柒捌玖负"缺省,其中第 11 个字符为负号的
		'               大写数字.
		'      [Optional] String --大写数字符定位字符,按"亿仟佰拾
		'               万仟佰拾元角分整"缺省,因不能有重复字符,
		'               所以成了亿仟佰拾万仟佰拾元角分整.
		'说明：1、字符串长度有缺省限制的必须恰好 12 位
		'      2、如果 SDigitSign 的长度大于等于 10，认为其第
		'         11 个字符是负号的大写数字
		Dim bZero As Boolean
		Dim bNotYet As Boolean
		Dim bAllZero As Boolean
		Dim NumberZero, sNumber As String
		Dim sDigit As String
		Dim sPosition As String
		Dim sTempRes As String

		Dim NumPart As Integer
		Dim NumDigit As Integer
		Dim PosPart As Integer

		' A custom unit string must be exactly 12 characters, otherwise the default is used. Its
		' first eight are integer place units, followed by the 元, 角, 分 and 整 slots.
		If Len(sPosSign) = 12 Then
			sPosition = sPosSign
		Else
			sPosition = "亿仟佰拾万仟佰拾元角分整"
		End If

		' The 11th digit character, when present, becomes the minus sign.
		If Len(sDigitSign) >= 10 Then
			sDigit = sDigitSign
		Else
			sDigit = "零壹贰叁肆伍陆柒捌玖负"
		End If

		Dim NumberAll As String
		Dim Number As String
		Dim NumberJiao As String
		Dim NumberString As String
		Dim NumberPosition As String
		NumberPosition = ""

		NumberZero = Left(sDigit, 1)
		sNumber = "负"
		If Len(sDigit) > 10 Then
			sNumber = Mid(sDigit, 11, 1)
		End If
		Dim NumberLen As Integer
		' Eight integer place units; position 9 is 元, 10 is 角, 11 is 分 and the last is 整.
		NumberLen = Len(sPosition) - 4
		' All three sections are the same, so the absolute value is formatted and the sign is
		' added at the end. The last two characters are the fractional digits.
		NumberString = Format(n, "0.00;0.00;0.00")
		NumberAll = Left(NumberString, (Len(NumberString) - 3))
		NumberJiao = Right(NumberString, 2)

		NumPart = Len(NumberAll)
		bAllZero = False
		Dim iForIndex As Integer
		For iForIndex = 1 To NumPart
			Number = Mid(NumberAll, iForIndex, 1)
			' The ones digit lands on 9 (元), tens on 8, the 万 place on 5 and the 亿 place on 1.
			' Places beyond nine digits wrap around every eight.
			PosPart = NumberLen - (NumPart - iForIndex) Mod (NumberLen)
			If iForIndex <> NumPart Then
				PosPart = PosPart Mod NumberLen + 1
			Else
				PosPart = PosPart + 1
			End If
			If nMode = cnMoneyType.cnMoneyNormal Then
				' Positions 1, 5 and 9 close a four-digit group.
				bNotYet = ((PosPart Mod 4) = 1)
				If Number = "0" Then
					' A zero still writes 亿 or 元, and writes 万 if the group since 亿 had a nonzero
					' digit.
					If ((PosPart Mod NumberLen = 1) Or (bNotYet And (Not bAllZero))) Then
						NumberPosition = NumberPosition & Mid(sPosition, PosPart, 1)
					End If
					' A zero inside a group leaves a pending 零 for the next nonzero digit. For
					' example, 1005 gives 壹仟零伍元.
					bZero = IIf(bAllZero, True, Not bNotYet)
				Else
					If bZero Then
						NumberPosition = NumberPosition & NumberZero
					End If
					NumberPosition = NumberPosition & Mid(sDigit, (Val(Number) + 1), 1) & Mid(sPosition, PosPart, 1)
					bZero = False
					bAllZero = False
				End If
				' After the 亿 place, the 万 group starts as all zeros, so 万 is skipped unless a
				' nonzero digit follows.
				If PosPart = 1 Then
					bAllZero = True
				End If
			Else
				' Outside normal mode every digit is written, zeros included; only the complex
				' mode adds the unit characters.
				NumberPosition = NumberPosition & Mid(sDigit, (Val(Number) + 1), 1)
				If nMode = cnMoneyType.cnMoneyComplex Then
					NumberPosition = NumberPosition & Mid(sPosition, PosPart, 1)
				End If
			End If
		Next

		' With no integer part, 0.00 gives 零元 plus 整, while 0.05 drops the 元 and gives just 伍分.
		If nMode = cnMoneyType.cnMoneyNormal And NumberAll = "0" Then
			NumberPosition = IIf(NumberJiao = "00", NumberZero & NumberPosition, "")
		End If

		' Fraction digits use position 10 (角) and then 11 (分).
		PosPart = NumberLen + 2
		NumDigit = Len(NumberJiao)
		bZero = False
		For iForIndex = 1 To NumDigit
			Number = Mid(NumberJiao, iForIndex, 1)
			If nMode = cnMoneyType.cnMoneyNormal Then
				If Number = "0" Then
					' A zero in the last place writes 整, so 12.30 gives 壹拾贰元叁角整, while 12.05 gives
					' 壹拾贰元零伍分.
					If (iForIndex = NumDigit) Then
						NumberPosition = NumberPosition & Right(sPosition, 1)
					End If
				Else
					If (bZero And (NumberPosition <> "")) Then
						NumberPosition = NumberPosition & NumberZero
					End If
					NumberPosition = NumberPosition & Mid(sDigit, (Val(Number) + 1), 1) & Mid(sPosition, PosPart, 1)
				End If
				bZero = (Number = "0")
			Else
				NumberPosition = NumberPosition & Mid(sDigit, (Val(Number) + 1), 1)
				If nMode = cnMoneyType.cnMoneyComplex Then
					NumberPosition = NumberPosition & Mid(sPosition, PosPart, 1)
				End If
			End If
			PosPart = PosPart + 1
		Next
		If n < 0 Then
			NumberPosition = sNumber & NumberPosition
		End If
		sTempRes = NumberPosition
		GetChineseMoney = sTempRes
	End Function

	''' <summary>
	''' Same place logic as GetChineseMoney but with eight units and no 元 slot. The ones place reads
	''' past the end of the unit string and so adds nothing.
	''' </summary>
	Public Function GetChineseNumber(ByVal n As Double, Optional ByVal nMode As cnNumberType = cnNumberType.cnNumberNormal, Optional ByVal NumDigitsAfterDecimal As Integer = -1, Optional ByVal sDigitSign As String = "", Optional ByVal sPosSign As String = "") As String
		'功能：把小写数字转换成中文数字。
		'类型：Double --被转换的数字。
		'      [Optional] CnNumberType --转换模式,缺省为 0，
		'               1：普通模式 2：完整模式
		'      [Optional] String --数字基本字符,按"零一二三
		'               四五六七八九点负"缺省,其中第 11 个字符
		'               为分隔符,第 12 个字符为负号.
		'      [Optional] String --数字符定位字符,按"
		'               亿千百十万千百十"缺省.
		'说明：1、字符串长度有缺省限制的必须恰好 8 位
		'      2、如果 SDigitSign 的长度大于等于 10，认为其第
		'         11 个字符是分隔符，第 12 个字符是负号
		Dim bZero As Boolean
		Dim bNotYet As Boolean
		Dim bAllZero As Boolean
		Dim NumberZero, sNumber, sDecimal As String
		Dim sDigit, sPosition, sTempRes As String

		Dim NumPart As Integer
		Dim NumDigit As Integer
		Dim PosPart As Integer

		If Len(sPosSign) = 8 Then
			sPosition = sPosSign
		Else
			sPosition = "亿千百十万千百十"
		End If

		If Len(sDigitSign) >= 10 Then
			sDigit = sDigitSign
		Else
			sDigit = "零一二三四五六七八九点负"
		End If

		Dim NumberAll As String
		Dim Number As String
		Dim NumberJiao As String
		Dim NumberString As String
		Dim NumberPosition As String
		NumberString = ""
		NumberPosition = ""

		NumberZero = Left(sDigit, 1)
		sDecimal = "点"
		sNumber = "负"
		' A custom digit string gives its 11th character as the decimal separator and its 12th as
		' the minus sign.
		If Len(sDigit) > 10 Then
			sDecimal = Mid(sDigit, 11, 1)
		End If
		If Len(sDigit) > 11 Then
			sNumber = Mid(sDigit, 12, 1)
		End If
		Dim NumberLen As Integer
		NumberLen = Len(sPosition)
		' A negative digit count keeps the value's own fraction; if the text comes out in E
		' notation, it is reformatted without a fraction.
		If NumDigitsAfterDecimal < 0 Then
			NumberString = Format(System.Math.Abs(n), "")
			If InStr(NumberString, "E", CompareMethod.Binary) Then
				'如果是科学计数法格式
				NumberString = Format(System.Math.Abs(n), "0")
			End If
		Else
			' "#" places drop trailing zeros, so 2 places turn 3.10 into 3.1.
			NumberString = Format(System.Math.Abs(n), "0." & New String("#"c, NumDigitsAfterDecimal))
		End If
		Dim DotPos As Integer
		DotPos = InStr(NumberString, ".", CompareMethod.Binary)
		If DotPos = 0 Then
			NumberAll = NumberString
		Else
			NumberAll = Left(NumberString, DotPos - 1)
		End If
		NumberJiao = IIf(DotPos = 0, "", Mid(NumberString, DotPos + 1))

		NumPart = Len(NumberAll)
		bAllZero = False
		Dim iForIndex As Integer
		' Zero integer part writes just the zero character, then any fraction follows, as in 零点五.
		If NumberAll = "0" Then
			NumberPosition = NumberPosition & NumberZero
		Else
			For iForIndex = 1 To NumPart
				Number = Mid(NumberAll, iForIndex, 1)
				PosPart = NumberLen - (NumPart - iForIndex) Mod (NumberLen)
				If iForIndex <> NumPart Then
					PosPart = PosPart Mod NumberLen + 1
				Else
					PosPart = PosPart + 1
				End If
				If nMode = cnNumberType.cnNumberNormal Then
					bNotYet = ((PosPart Mod 4) = 1)
					If Number = "0" Then
						' A zero writes 亿 at its place, or a group unit when the group so far had
						' a nonzero digit. For example, 105 gives 一百零五.
						If ((PosPart = 1) Or (bNotYet And (Not bAllZero))) Then
							NumberPosition = NumberPosition & Mid(sPosition, PosPart, 1)
						End If
						bZero = IIf(bAllZero, True, Not bNotYet)
					Else
						If bZero Then
							NumberPosition = NumberPosition & NumberZero
						End If
						NumberPosition = NumberPosition & Mid(sDigit, (Val(Number) + 1), 1) & Mid(sPosition, PosPart, 1)
						bZero = False
						bAllZero = False
					End If
					If PosPart = 1 Then
						bAllZero = True
					End If
				Else
					' This branch runs only outside normal mode, so each integer digit is written
					' alone without a unit.
					NumberPosition = NumberPosition & Mid(sDigit, (Val(Number) + 1), 1)
					If nMode = cnNumberType.cnNumberNormal Then
						NumberPosition = NumberPosition & Mid(sPosition, PosPart, 1)
					End If
				End If
			Next
		End If
		' Outside simple mode, two-digit numbers starting with 1 drop their leading digit, so 15
		' gives 十五. 115 is not shortened.
		If NumPart = 2 And Left(NumberAll, 1) = "1" And nMode <> cnNumberType.cnNumberSimple Then
			NumberPosition = Mid(NumberPosition, 2)
		End If
		' Fraction digits are spelled one by one after the separator, with no place units.
		If NumberJiao <> "" Then
			NumberPosition = NumberPosition & sDecimal
		End If
		NumDigit = Len(NumberJiao)
		For iForIndex = 1 To NumDigit
			Number = Mid(NumberJiao, iForIndex, 1)
			NumberPosition = NumberPosition & Mid(sDigit, (Val(Number) + 1), 1)
		Next
		' The sign is added last, since the number was formatted as its absolute value.
		If n < 0 Then
			NumberPosition = sNumber & NumberPosition
		End If
		sTempRes = NumberPosition
		GetChineseNumber = sTempRes
	End Function

End Module
