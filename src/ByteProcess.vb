Imports System.Text
Imports System.Text.RegularExpressions

''' <summary>
''' Shared conversions for the simulator. "HexChars" here means hex text with no separators, two
''' characters per byte, e.g. "AABB00".
''' </summary>
Module ByteProcess
    '=======================================================================================
    ' 通用 - 插入/删除字符
    '=======================================================================================

    '----------------------------------------------
    ' 功    能：每个字符之间插入分隔符
    ' 输入参数: 目标字符串，分隔符
    ' 返 回 值：合成后的新字符串
    ' 备    注：
    '----------------------------------------------
    Public Function InsertCharToString(ByVal strData As String, Optional ByVal chSeg As Char = " ") As String
        Dim strResult As String = ""
        ' Puts chSeg between characters but not after the last: "ABC" gives "A B C". An empty
        ' string gives "".
        For I As Integer = 0 To strData.Length - 1
            strResult &= strData(I)
            If I < strData.Length - 1 Then
                strResult &= chSeg
            End If
        Next
        Return strResult
    End Function

    '----------------------------------------------
    ' 功    能：删除所有分隔符
    ' 输入参数: 待处理的字符串,被删除的分隔符字符串（可多个分隔符）,新分割字符串
    ' 返 回 值：处理后的新字符串
    ' 备    注：
    '----------------------------------------------
    Public Function TrimAllChar(ByVal strVal As String, ByVal chSegs As String, Optional ByVal strSegsNew As String = "") As String
        ' Guard needed: String.Split with an empty separator array splits on whitespace instead of
        ' returning the text unchanged.
        If chSegs.Length = 0 Then
            Return strVal
        End If
        Dim cArray() As Char = chSegs.ToCharArray()
        ' RemoveEmptyEntries collapses runs of separators and drops leading and trailing ones: "AA
        ' BB " with " " gives "AABB".
        Dim asCol() As String = strVal.Split(cArray, StringSplitOptions.RemoveEmptyEntries)
        Return String.Join(strSegsNew, asCol)
    End Function

    '=======================================================================================
    ' ByteArray - HexChars - Byte - Integer - Word  -  互转
    ' HexChars: 代表连续的二进制数据的十六进制字符串，不包含空格等分隔符，例如16进制数组：AA BB CC 00 11 22
    '=======================================================================================

    '----------------------------------------------
    ' 功    能：标准化HexChars
    ' 输入参数: Hex字符
    ' 返 回 值：Hex字符
    ' 备    注：统一转换为大写，删除所有分隔符
    '----------------------------------------------
    Public Function NormalizeHexChars(ByVal strHexChars As String) As String
        ' Only spaces are removed; tabs, dashes or other separators stay. Upper case lets
        ' CheckTwoHexChars match lowercase input.
        Return TrimAllChar(strHexChars, " ").ToUpper
    End Function

    '----------------------------------------------
    ' 功    能：添加分隔符到HexChars (格式: AA BB CC 00 11 22)
    ' 输入参数: Hex字符
    ' 返 回 值：Hex字符
    ' 备    注：
    '----------------------------------------------
    Public Function InsertSpaceToHexChars(ByVal strHexChars As String) As String
        Dim strRetn As String = ""
        strHexChars = NormalizeHexChars(strHexChars)
        ' An odd trailing character is dropped: "AABBC" gives "AA BB". Empty input gives nMax = -1
        ' and returns "".
        Dim nMax As Integer = (strHexChars.Length \ 2) - 1
        For I As Integer = 0 To nMax
            strRetn &= strHexChars.Substring(I * 2, 2)
            If I = nMax Then
                Exit For
            Else
                strRetn &= " "
            End If
        Next
        Return strRetn
    End Function

    '----------------------------------------------
    ' 功    能：从HexChars移除分隔符(格式: AABBCC001122)
    ' 输入参数: strHexChars Hex字符
    ' 返 回 值：Hex字符
    ' 备    注：
    '----------------------------------------------
    Public Function DeleteSpaceFromHexChars(ByVal strHexChars As String) As String
        Return NormalizeHexChars(strHexChars)
    End Function

    '----------------------------------------------
    ' 功    能：ByteToHexChars
    ' 输入参数: val 待处理的整数
    ' 返 回 值：对应的 HexChars
    ' 备    注：If bNot = True then Set new value of Bit-Compare
    '----------------------------------------------
    Public Function ByteToTwoHexChars(ByVal iVal As Integer, Optional ByVal bNot As Boolean = False) As String
        ' Not flips all 32 bits, so the mask below is needed to keep one byte: &H1F gives "E0".
        If bNot Then iVal = Not iVal
        ' Only the low byte is kept: &H1234 gives "34", -1 gives "FF".
        iVal = iVal And 255
        Return iVal.ToString("X2")
    End Function

    '----------------------------------------------
    ' 功    能：BytesArray to HexChars.....
    ' 输入参数: to be processed Bytes Array
    ' 返 回 值：HexChars
    ' 备    注：
    '----------------------------------------------
    Public Function BytesToHexChars(ByRef byteArray() As Byte) As String
        Dim strResult As String = ""
        Dim I As Integer
        If byteArray Is Nothing Then Return ""
        ' Two upper-case characters per byte, no separators: {&HAA, &H0B} gives "AA0B".
        For I = 0 To byteArray.Length - 1
            strResult &= ByteToTwoHexChars(byteArray(I))
        Next
        Return strResult
    End Function

    '----------------------------------------------
    ' 功    能：Word to HexChars
    ' 输入参数: wVal 待处理的整数,   bigEndian in the big-endian?
    ' 返 回 值：对应的 HexChars
    ' 备    注：
    '----------------------------------------------
    Public Function WordToHexChars(ByVal wVal As Long, Optional ByVal bigEndian As Boolean = True) As String
        ' Only the low 16 bits are kept. &H1234 gives "1234" big-endian and "3412" little-endian.
        wVal = wVal And 65535
        Dim strTemp As String = wVal.ToString("X4")
        If bigEndian Then
            Return strTemp
        Else
            Return strTemp.Substring(2) & strTemp.Substring(0, 2)
        End If
    End Function

    '----------------------------------------------
    ' 功    能：检查输入的待转换的HexChars是否符合要求
    ' 输入参数: to be processed HexChars ex. "1F"
    ' 返 回 值：True / False
    ' 备    注：
    '----------------------------------------------
    Public Function CheckTwoHexChars(ByVal strHexChars As String) As Boolean
        Dim strPattern As String
        ' Exactly two hex digits. The input is upper-cased first, so "1f" passes.
        strPattern = "^([0-9A-F]){2}$"
        Dim rx As Regex = New Regex(strPattern)
        Return rx.IsMatch(strHexChars.ToUpper)
    End Function

    '----------------------------------------------
    ' 功    能：HexChars字串转成整数16(如"1F"、"0A")
    ' 输入参数: strHexChars 待转换的字串,   bNot 需要进行取反否?
    ' 返 回 值：转换后的整数
    ' 备    注：转不了的话就返回0
    '----------------------------------------------
    Public Function TwoHexCharsToByte(ByVal strHexChars As String, Optional ByVal bNot As Boolean = False) As Byte
        Dim strText As String = NormalizeHexChars(strHexChars)
        ' Check the string
        If Not CheckTwoHexChars(strText) Then Return 0
        Dim bRet As Byte = Byte.Parse(strText, Globalization.NumberStyles.AllowHexSpecifier)
        ' Not on a Byte stays within 8 bits: "1F" gives &HE0.
        If bNot Then bRet = CByte(Not bRet)
        Return bRet
    End Function

    Public Function FourHexCharsToInteger(ByVal strHexChars As String) As Integer
        Dim strText As String = NormalizeHexChars(strHexChars)
        ' Any length other than 4 after normalizing, or a character that is not a hex digit, returns
        ' 0. The result is unsigned, 0 to 65535: "FFFF" gives 65535.
        If strText.Length <> 4 Then Return 0
        Dim iRet As Integer
        If Not Integer.TryParse(strText, Globalization.NumberStyles.AllowHexSpecifier, Nothing, iRet) Then Return 0
        Return iRet
    End Function

    '----------------------------------------------
    ' 功    能：HexChars String to ByteArray
    ' 输入参数: to be processed HexChars String
    ' 返 回 值：如果无法转换或者有错误则返回 Nothing
    ' 备    注：输入要求最好不含空格，可以大小写自由
    '----------------------------------------------
    Function HexCharsToBytes(ByVal strHexChars As String) As Byte()
        Dim I As Integer
        strHexChars = NormalizeHexChars(strHexChars)
        ' An odd trailing character is ignored. A pair that is not hex becomes 0 instead of
        ' failing.
        Dim nLen As Integer = strHexChars.Length \ 2
        ' Fewer than two characters returns Nothing, so callers must check for it.
        If nLen < 1 Then Return Nothing
        Dim bData(nLen - 1) As Byte
        For I = 0 To nLen - 1
            bData(I) = TwoHexCharsToByte(strHexChars.Substring(I * 2, 2))
        Next
        Return bData
    End Function

    Public Function BytesToString(ByRef bData() As Byte) As String
        Dim encode = New ASCIIEncoding()
        Dim retn As String
        ' Nothing gives "". ASCII decoding turns bytes above &H7F into "?".
        If IsNothing(bData) Then
            retn = ""
        Else
            retn = encode.GetString(bData)
        End If
        Return retn
    End Function

    Public Function StringToBytes(ByVal strVal As String) As Byte()
        Dim encode = New ASCIIEncoding()
        ' Characters outside ASCII become byte 63 ("?").
        Return encode.GetBytes(strVal)
    End Function

    Public Function HexCharsToString(ByVal strHexChars As String) As String
        ' A Nothing result here comes back as "" through BytesToString.
        Return BytesToString(HexCharsToBytes(strHexChars))
    End Function

    Public Function StringToHexChars(ByVal strVal As String) As String
        Dim encode = New ASCIIEncoding()
        Dim bytes As Byte() = encode.GetBytes(strVal)
        ' One byte per character: "AB" gives "4142".
        Return BytesToHexChars(bytes)
    End Function

    '----------------------------------------------
    ' 功    能：二二交换(4个字符)
    ' 输入参数: AABB  (任何四个字符)
    ' 返 回 值：BBAA  (二二对调后的4个字符)
    ' 备    注：
    '----------------------------------------------
    Public Function SwapTwoTwo(ByVal strSource As String) As String
        ' Any length other than 4 returns "". "AABB" gives "BBAA".
        If strSource.Length <> 4 Then Return ""
        Return strSource.Substring(2, 2) & strSource.Substring(0, 2)
    End Function

    '----------------------------------------------
    ' 功    能：全部数据中的4个字符二二对调
    ' 输入参数: 任何一串16进制RAM区数据
    ' 返 回 值：二二对调后的HEX编码数字字符串
    ' 备    注：被测源字符串长度必须是4的整数倍
    '----------------------------------------------
    Public Function SwapTwoTwoAll(ByVal strSource As String) As String
        ' Characters after the last full group of four are dropped. Fewer than four characters
        ' returns "". "11223344" gives "22114433".
        Dim nTwoTwoCount As Integer = strSource.Length \ 4
        If nTwoTwoCount < 1 Then Return ""
        Dim strResult As String = ""
        For I As Integer = 0 To nTwoTwoCount - 1
            strResult &= SwapTwoTwo(strSource.Substring(I * 4, 4))
        Next
        Return strResult
    End Function

    '=======================================================================================
    ' 统一编码解码函数
    '=======================================================================================
    Public Function ContainChinese(ByVal strVal As String) As Boolean
        For Each c As Char In strVal
            If AscW(c) > 127 Then '非ASCII字符（如中文或全角字符）
                Return True
            End If
        Next
        Return False
    End Function

    Public Function StringToUnicodeHexChars(ByVal strVal As String, Optional ByVal bigEndian As Boolean = True) As String
        ' GetBytes writes no byte-order mark, so each UTF-16 unit becomes four hex characters: "A"
        ' gives "0041" big-endian and "4100" little-endian.
        Dim encode As New UnicodeEncoding(bigEndian, True)
        If strVal.Length = 0 Then Return ""
        Dim bytes As Byte() = encode.GetBytes(strVal)
        Return BytesToHexChars(bytes)
    End Function

    Public Function UnicodeHexCharsToString(ByVal strHexChars As String, Optional ByVal bigEndian As Boolean = True) As String
        Dim encode As New UnicodeEncoding(bigEndian, True)
        strHexChars = NormalizeHexChars(strHexChars)
        ' Fewer than four hex characters, which is less than one UTF-16 unit, returns "".
        If strHexChars.Length \ 4 = 0 Then Return ""
        Dim bytes As Byte() = HexCharsToBytes(strHexChars)
        ' bigEndian must match the order used when the hex text was produced.
        Return encode.GetString(bytes)
    End Function

    '    Encode unicode with unicode key 'Encode with Hex Key, bigEndian indicate with key bigEndian or littleEndian
    Function Encode_Unicode(ByVal strSource As String, ByVal strKey As String, Optional ByVal bigEndian As Boolean = True) As String
        If strSource = "" OrElse strKey = "" Then Return ""
        Dim encode As New UnicodeEncoding(bigEndian, True)
        Dim bSource As Byte() = encode.GetBytes(strSource)
        ' The key is encoded in the same byte order as the source, so a key gives the same bytes
        ' here and in Decode_Unicode.
        Dim bKey As Byte() = encode.GetBytes(strKey)
        Dim nKeyIndex As Integer = 0
        For I As Integer = 0 To bSource.Length - 1
            ' XOR with the key repeated in a cycle. A 6-byte source with a 2-byte key uses key
            ' bytes 0,1,0,1,0,1. Applying XOR twice restores the data, so Decode_Unicode with the
            ' same key and bigEndian reverses this.
            bSource(I) = bSource(I) Xor bKey(nKeyIndex)
            nKeyIndex += 1
            If nKeyIndex = bKey.Length Then nKeyIndex = 0
        Next
        Return BytesToHexChars(bSource)
    End Function

    'Decode unicode with unicode key 'Encoded with Hex Key, bigEndian indicate with key bigEndian or littleEndian
    Function Decode_Unicode(ByVal strEncodedHex As String, ByVal strKey As String, Optional ByVal bigEndian As Boolean = True) As String
        If strEncodedHex = "" OrElse strKey = "" Then Return ""
        Dim encode As New UnicodeEncoding(bigEndian, True)
        Dim bEncoded As Byte() = HexCharsToBytes(strEncodedHex)
        If bEncoded Is Nothing Then Return ""
        Dim bKey As Byte() = encode.GetBytes(strKey)
        Dim nKeyIndex As Integer = 0
        For I As Integer = 0 To bEncoded.Length - 1
            bEncoded(I) = bEncoded(I) Xor bKey(nKeyIndex)
            nKeyIndex += 1
            If nKeyIndex = bKey.Length Then nKeyIndex = 0
        Next
        ' Decodes with the given bigEndian, which must equal the one used by Encode_Unicode.
        Return encode.GetString(bEncoded)
    End Function

    Public Function GetRandomByte(Optional ByVal nFrom As Byte = 0, Optional ByVal nTo As Byte = 255) As Byte
        Dim retn As Byte
        If nFrom > nTo OrElse nFrom < 0 OrElse nTo > 255 Then Return 0
        Dim rnd = New Random()
        ' Redraws until the value lies in nFrom..nTo, both ends inclusive. Next() is non-negative,
        ' so Mod 256 gives 0..255.
        Do
            retn = rnd.Next() Mod 256
        Loop While retn < nFrom OrElse retn > nTo
        Return retn
    End Function

    Public Function GetRandomBytes(ByVal nCount As Integer) As Byte()
        Dim rnd = New Random()
        ' A count below 1 still returns one byte.
        If nCount < 1 Then nCount = 1
        Dim bytes(nCount - 1) As Byte
        rnd.NextBytes(bytes)
        Return bytes
    End Function

	Public Function CheckByteBit(ByVal bData As Byte, ByVal nBit As Integer) As Boolean
		If nBit > 7 OrElse nBit < 0 Then Return False
		' Bit 0 is the least significant. 2 ^ nBit is a Double that CByte turns into the mask:
		' nBit 3 gives 8.
		Dim bChk As Byte = CByte(2 ^ nBit)
		If bData And bChk Then
			Return True
		Else
			Return False
		End If
	End Function

	Public Function SetByteBit(ByVal bData As Byte, ByVal nBit As Integer) As Byte
		' A bit number outside 0..7 returns bData unchanged. Setting bit 7 on &H01 gives &H81.
		If nBit > 7 OrElse nBit < 0 Then Return bData
		Dim bChk As Byte = CByte(2 ^ nBit)
		Return bData Or bChk
	End Function

	Public Function ResetByteBit(ByVal bData As Byte, ByVal nBit As Integer) As Byte
		If nBit > 7 OrElse nBit < 0 Then Return bData
		' Inverted mask: nBit 2 gives 4 Xor 255 = &HFB, so &H0F becomes &H0B.
		Dim bChk As Byte = CByte(2 ^ nBit Xor &HFF)
		Return bData And bChk
	End Function
End Module
