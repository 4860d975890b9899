''' <summary>
''' Builds and verifies framed packets for the serial link: data, then a checksum, then an optional
''' end mark. Every checksum routine accepts hex digits or, in char mode, text that it converts to
''' hex first, and always returns its result as hex digits, so char-mode packets also carry a hex
''' check. GetEntirePackage adds the checksum and then the end mark. CheckEntirePackage and
''' PickPurePackage undo them in reverse order, stripping the end mark before checking or removing
''' the checksum. CheckParity dispatches to the per-algorithm checks and applies the same minimum
''' lengths they do.
''' </summary>
Module ParityProcess
    ''' <summary>
    ''' XORs every byte together. For bytes 01 02 07, 01 xor 02 = 03 and 03 xor 07 = 04, returned as
    ''' two hex digits. Input that cannot be turned into bytes gives an empty string.
    ''' </summary>
    Public Function xorStrValue(ByVal strData As String, Optional ByVal nDisplayMode As CommonParity.DisplayMode = CommonParity.DisplayMode.HexMode) As String

        Dim xorData As Byte = &H0
        Dim strCmpData As String
        If nDisplayMode = CommonParity.DisplayMode.HexMode Then
            strCmpData = NormalizeHexChars(strData)
        Else
            strCmpData = StringToHexChars(strData)
        End If

        Dim byBuffer() As Byte = HexCharsToBytes(strCmpData)
        If byBuffer Is Nothing Then
            Return ""
        End If

        Dim i As Integer
        For i = 0 To byBuffer.Length - 1
            xorData = xorData Xor byBuffer(i)
        Next
        Return ByteToTwoHexChars(xorData, False)

    End Function

    ''' <summary>
    ''' Appending the XOR of some bytes makes the XOR of the whole run zero, so a packet passes when
    ''' xorStrValue over data plus check byte returns "00"; 01 02 03 passes. Hex mode needs four
    ''' digits (a data byte and a check byte). Char mode needs one text character plus two check
    ''' digits.
    ''' </summary>
    Public Function CheckXorStrValue(ByVal strData As String, Optional ByVal nDisplayMode As CommonParity.DisplayMode = CommonParity.DisplayMode.HexMode) As Boolean

        Dim strCmpData, strXor As String

        If nDisplayMode = CommonParity.DisplayMode.HexMode Then
            strCmpData = NormalizeHexChars(strData)
            If strCmpData.Length < 4 Then
                Return False
            End If
        Else
            If strData.Length < 3 Then
                Return False
            End If
            Dim s1 As String = strData.Substring(0, strData.Length - 2)
            strXor = strData.Substring(strData.Length - 2)
            ' Only the text part is converted to hex; the last two characters are appended as they
            ' are, because the sender wrote the check as hex text.
            strCmpData = StringToHexChars(s1) & strXor
        End If

        If xorStrValue(strCmpData, CommonParity.DisplayMode.HexMode) = "00" Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Sums the bytes modulo 256, reducing after each byte so the total stays below 0x100: FF then
    ''' 02 gives 0x101, which is kept as 01.
    ''' </summary>
    Public Function addStrValue(ByVal strData As String, Optional ByVal nDisplayMode As CommonParity.DisplayMode = CommonParity.DisplayMode.HexMode) As String

        Dim sum As Integer = &H0
        Dim strCmpData As String
        If nDisplayMode = CommonParity.DisplayMode.HexMode Then
            strCmpData = NormalizeHexChars(strData)
        Else
            strCmpData = StringToHexChars(strData)
        End If

        Dim byBuffer() As Byte = HexCharsToBytes(strCmpData)
        If byBuffer Is Nothing Then
            Return ""
        End If

        Dim i As Integer
        For i = 0 To byBuffer.Length - 1
            sum = (sum + byBuffer(i)) Mod &H100
        Next
        Return ByteToTwoHexChars(sum, False)

    End Function

    ''' <summary>
    ''' A sum has no zero-residue property, so this recomputes the sum over everything except the
    ''' last two hex digits and compares the result as text with those digits. They must match
    ''' addStrValue's output character for character. The length minimums and the char-mode split
    ''' follow CheckXorStrValue.
    ''' </summary>
    Public Function CheckAddStrValue(ByVal strData As String, Optional ByVal nDisplayMode As CommonParity.DisplayMode = CommonParity.DisplayMode.HexMode) As Boolean

        Dim strCmpData, strSum As String
        If nDisplayMode = CommonParity.DisplayMode.HexMode Then
            strCmpData = NormalizeHexChars(strData)
            If strCmpData.Length < 4 Then
                Return False
            End If
            strSum = strCmpData.Substring(strCmpData.Length - 2)
        Else
            If strData.Length < 3 Then
                Return False
            End If
            Dim s1 As String = strData.Substring(0, strData.Length - 2)
            strSum = strData.Substring(strData.Length - 2)
            strCmpData = StringToHexChars(s1) & strSum
        End If

        ' The length minimums above guarantee at least one data byte remains after the trailing
        ' sum is cut off.
        If strSum = addStrValue(strCmpData.Substring(0, strCmpData.Length - 2), CommonParity.DisplayMode.HexMode) Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' A reflected CRC-16 with initial value 0xFFFF and polynomial 0xA001. Each byte is XORed into
    ''' the low bits, then eight right shifts follow, and the polynomial is XORed in whenever the
    ''' bit shifted out was 1. On this unsigned value, \ 2 is that right shift.
    ''' </summary>
    Public Function crcStrValue(ByVal strData As String, Optional ByVal nDisplayMode As CommonParity.DisplayMode = CommonParity.DisplayMode.HexMode) As String

        Dim i As Integer

        Dim crc As UInt16 = &HFFFF
        Dim polyCrc As UInt16 = &HA001
        Dim j As Integer

        Dim strCmpData As String
        If nDisplayMode = CommonParity.DisplayMode.HexMode Then
            strCmpData = NormalizeHexChars(strData)
        Else
            strCmpData = StringToHexChars(strData)
        End If

        Dim byBuffer() As Byte = HexCharsToBytes(strCmpData)
        If byBuffer Is Nothing Then
            Return ""
        End If

        For i = 0 To byBuffer.Length - 1
            crc = crc Xor byBuffer(i)
            For j = 0 To 7
                If (crc Mod 2) <> 0 Then
                    crc = crc \ 2
                    crc = crc Xor polyCrc
                Else
                    crc = crc \ 2
                End If
            Next
        Next

        Return WordToHexChars(crc, False)

    End Function

    ''' <summary>
    ''' Accepts the packet when the CRC over the data and its appended CRC together comes out
    ''' "0000", the same zero-residue test the XOR check uses. Hex mode needs six digits: one data
    ''' byte plus two CRC bytes. Char mode needs one text character plus four CRC digits, which are
    ''' split off before the text is converted.
    ''' </summary>
    Public Function CheckCrcStrValue(ByVal strData As String, _
                                     Optional ByVal CRC_Seed As String = "FFFF", _
                                     Optional ByVal nDisplayMode As CommonParity.DisplayMode = CommonParity.DisplayMode.HexMode) As Boolean

        Dim strCmpData, strCrc As String

        If nDisplayMode = CommonParity.DisplayMode.HexMode Then

            strCmpData = NormalizeHexChars(strData)
            If strCmpData.Length < 6 Then
                Return False
            End If

        Else

            If strData.Length < 5 Then
                Return False
            End If
            Dim s1 As String = strData.Substring(0, strData.Length - 4)
            strCrc = strData.Substring(strData.Length - 4)
            strCmpData = StringToHexChars(s1) & strCrc

        End If

        If crcStrValue(strCmpData, CommonParity.DisplayMode.HexMode) = "0000" Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' A 16-bit ones'-complement sum over little-endian words, so bytes 34 12 form the word 0x1234.
    ''' The input, including converted char-mode text, must be whole words, or the result is an
    ''' empty string. Summing in 32 bits leaves room for carries until they are folded back.
    ''' </summary>
    Public Function addStrBCSValue(ByVal strData As String, Optional ByVal nDisplayMode As CommonParity.DisplayMode = CommonParity.DisplayMode.HexMode) As String

        Dim sum As UInt32 = &H0
        Dim strCmpData As String

        If nDisplayMode = CommonParity.DisplayMode.HexMode Then
            strCmpData = NormalizeHexChars(strData)
        Else
            strCmpData = StringToHexChars(strData)
        End If

        If strCmpData.Length Mod 4 <> 0 Then
            '长度没凑够2 byte,检验不了
            Return ""
        End If

        Dim byBuffer() As Byte = HexCharsToBytes(strCmpData)
        If byBuffer Is Nothing Then
            Return ""
        End If

        Dim i, j As Integer
        ' The Mod 4 test above makes the byte count even, so halving is exact.
        j = byBuffer.Length / 2
        For i = 0 To j - 1
            sum = sum + (byBuffer(i * 2 + 1) * 256 + byBuffer(i * 2))
        Next

        ' Carries above 16 bits are added back until none is left, since a fold can carry again,
        ' and then the result is inverted. Example: 0xFFFF + 0x0002 = 0x10001, which folds to
        ' 0x0002 and inverts to 0xFFFD.
        Do While sum > &HFFFF
            sum = (sum And &HFFFF) + (sum \ 256 \ 256)
        Loop
        Return WordToHexChars(Not sum And &HFFFF, False)

    End Function

    ''' <summary>
    ''' Adding a ones'-complement checksum to the words it covers gives 0xFFFF, which inverts to
    ''' zero, so the packet passes when addStrBCSValue over data plus checksum returns "0000". Hex
    ''' mode needs eight digits: one data word and the check word. Char mode needs two text
    ''' characters plus four check digits.
    ''' </summary>
    Public Function CheckAddStrBCSValue(ByVal strData As String, Optional ByVal nDisplayMode As CommonParity.DisplayMode = CommonParity.DisplayMode.HexMode) As Boolean

        Dim strCmpData, strBcs As String

        If nDisplayMode = CommonParity.DisplayMode.HexMode Then

            strCmpData = NormalizeHexChars(strData)
            If strCmpData.Length < 8 Then
                Return False
            End If

        Else

            If strData.Length < 6 Then
                Return False
            End If
            Dim s1 As String = strData.Substring(0, strData.Length - 4)
            strBcs = strData.Substring(strData.Length - 4)
            strCmpData = StringToHexChars(s1) & strBcs

        End If

        If addStrBCSValue(strCmpData, CommonParity.DisplayMode.HexMode) = "0000" Then
            Return True
        Else
            Return False
        End If

    End Function


    ''' <summary>
    ''' In hex mode the mark is appended as digits, "0D" or "0D0A"; in char mode it is appended as
    ''' the control characters. Any other mark value returns the data unchanged, though still
    ''' normalized in hex mode.
    ''' </summary>
    Public Function AddEndMark(ByVal strData As String, _
                               ByVal nEndMark As CommonParity.EndMark, _
                               Optional ByVal nDisplayMode As CommonParity.DisplayMode = CommonParity.DisplayMode.HexMode) As String

        Dim strCmpData As String = strData
        If nDisplayMode = CommonParity.DisplayMode.HexMode Then
            strCmpData = NormalizeHexChars(strData)
        End If

        Select Case nEndMark
            Case CommonParity.EndMark.Add_CR
                If nDisplayMode = CommonParity.DisplayMode.HexMode Then
                    Return strCmpData & "0D"
                Else
                    Return strCmpData & vbCr
                End If
            Case CommonParity.EndMark.Add_CRLF
                If nDisplayMode = CommonParity.DisplayMode.HexMode Then
                    Return strCmpData & "0D0A"
                Else
                    Return strCmpData & vbCrLf
                End If
            Case Else
                Return strCmpData
        End Select

    End Function

    ''' <summary>
    ''' Each length test guards the Substring that reads the tail, which would throw on a shorter
    ''' string. A mark value other than CR or CRLF means no mark is expected, so every input passes.
    ''' </summary>
    Public Function CheckEndMark(ByVal strData As String, ByVal nEndMark As CommonParity.EndMark, Optional ByVal nDisplayMode As CommonParity.DisplayMode = CommonParity.DisplayMode.HexMode) As Boolean

        Dim strCmpData As String = strData
        If nDisplayMode = CommonParity.DisplayMode.HexMode Then
            strCmpData = NormalizeHexChars(strData)
        End If

        Dim j As Integer = strCmpData.Length

        Select Case nEndMark
            Case CommonParity.EndMark.Add_CR
                If nDisplayMode = CommonParity.DisplayMode.HexMode Then
                    If j < 2 Then
                        Return False
                    Else
                        If strCmpData.Substring(j - 2, 2) = "0D" Then
                            Return True
                        Else
                            Return False
                        End If
                    End If
                Else
                    If j < 1 Then
                        Return False
                    Else
                        If strCmpData.Substring(j - 1, 1) = vbCr Then
                            Return True
                        Else
                            Return False
                        End If
                    End If
                End If
            Case CommonParity.EndMark.Add_CRLF
                If nDisplayMode = CommonParity.DisplayMode.HexMode Then
                    If j < 4 Then
                        Return False
                    Else
                        If strCmpData.Substring(j - 4, 4) = "0D0A" Then
                            Return True
                        Else
                            Return False
                        End If
                    End If
                Else
                    If j < 2 Then
                        Return False
                    Else
                        If strCmpData.Substring(j - 2, 2) = vbCrLf Then
                            Return True
                        Else
                            Return False
                        End If
                    End If
                End If
            Case Else
                Return True
        End Select

    End Function

    ''' <summary>
    ''' 校验
    ''' </summary>
    Public Function CheckParity(ByVal strData As String, ByVal nCheckMode As CommonParity.CheckMode, Optional ByVal nDisplayMode As CommonParity.DisplayMode = CommonParity.DisplayMode.HexMode) As Boolean

        ' Short input is rejected here, before dispatch, using the same minimums as each check
        ' function. Chk_None, or any unlisted mode, accepts every input.
        Dim strCmpData As String = strData
        If nDisplayMode = CommonParity.DisplayMode.HexMode Then
            strCmpData = NormalizeHexChars(strData)
        End If

        Dim j As Integer = strCmpData.Length

        Select Case nCheckMode
            Case CommonParity.CheckMode.Chk_Xor
                If nDisplayMode = CommonParity.DisplayMode.HexMode Then
                    If j < 4 Then
                        Return False
                    Else
                        Return CheckXorStrValue(strCmpData, CommonParity.DisplayMode.HexMode)
                    End If
                Else
                    If j < 3 Then
                        Return False
                    Else
                        Return CheckXorStrValue(strCmpData, CommonParity.DisplayMode.CharMode)
                    End If
                End If
            Case CommonParity.CheckMode.Chk_Add
                If nDisplayMode = CommonParity.DisplayMode.HexMode Then
                    If j < 4 Then
                        Return False
                    Else
                        Return CheckAddStrValue(strCmpData, CommonParity.DisplayMode.HexMode)
                    End If
                Else
                    If j < 3 Then
                        Return False
                    Else
                        Return CheckAddStrValue(strCmpData, CommonParity.DisplayMode.CharMode)
                    End If
                End If

            Case CommonParity.CheckMode.Chk_CRC
                If nDisplayMode = CommonParity.DisplayMode.HexMode Then
                    If j < 6 Then
                        Return False
                    Else
                        Return CheckCrcStrValue(strCmpData, "FFFF", CommonParity.DisplayMode.HexMode)
                    End If
                Else
                    If j < 5 Then
                        Return False
                    Else
                        Return CheckCrcStrValue(strCmpData, "FFFF", CommonParity.DisplayMode.CharMode)
                    End If
                End If
            Case CommonParity.CheckMode.Chk_BCS
                If nDisplayMode = CommonParity.DisplayMode.HexMode Then
                    If j < 8 Then
                        Return False
                    Else
                        Return CheckAddStrBCSValue(strCmpData, CommonParity.DisplayMode.HexMode)
                    End If
                Else
                    If j < 6 Then
                        Return False
                    Else
                        Return CheckAddStrBCSValue(strCmpData, CommonParity.DisplayMode.CharMode)
                    End If
                End If
            Case Else
                Return True
        End Select

    End Function

    ''' <summary>
    ''' Order matters here. The checksum covers only the data and the end mark follows it, so the
    ''' mark is verified and cut off before the checksum is checked. The cuts below need no length
    ''' guard, because CheckEndMark already confirmed the string is long enough.
    ''' </summary>
    Public Function CheckEntirePackage(ByVal strData As String, _
                                       ByVal nCheckMode As CommonParity.CheckMode, _
                                       ByVal nEndMark As CommonParity.EndMark, _
                                       Optional ByVal nDisplayMode As CommonParity.DisplayMode = CommonParity.DisplayMode.HexMode) As Boolean

        Dim strCmpData As String = strData
        If nDisplayMode = CommonParity.DisplayMode.HexMode Then
            strCmpData = NormalizeHexChars(strData)
        End If

        If CheckEndMark(strCmpData, nEndMark, nDisplayMode) = False Then
            Return False
        End If

        ' An unlisted end mark leaves nothing to strip.
        Select Case nEndMark
            Case CommonParity.EndMark.Add_CR
                If nDisplayMode = CommonParity.DisplayMode.HexMode Then
                    strCmpData = strCmpData.Substring(0, strCmpData.Length - 2)
                Else
                    strCmpData = strCmpData.Substring(0, strCmpData.Length - 1)
                End If
            Case CommonParity.EndMark.Add_CRLF
                If nDisplayMode = CommonParity.DisplayMode.HexMode Then
                    strCmpData = strCmpData.Substring(0, strCmpData.Length - 4)
                Else
                    strCmpData = strCmpData.Substring(0, strCmpData.Length - 2)
                End If
        End Select

        Return CheckParity(strCmpData, nCheckMode, nDisplayMode)

    End Function

    ''' <summary>
    ''' Builds data, checksum and end mark in that order. In hex mode, "0102" with Chk_Xor and
    ''' Add_CR becomes "010203" and then "0102030D". If a checksum function returns an empty string,
    ''' for example BCS over data that is not whole words, the package goes out without a checksum.
    ''' </summary>
    Public Function GetEntirePackage(ByVal strData As String, _
                                     ByVal nCheckMode As CommonParity.CheckMode, _
                                     ByVal nEndMark As CommonParity.EndMark, _
                                     Optional ByVal nDisplayMode As CommonParity.DisplayMode = CommonParity.DisplayMode.HexMode) As String

        Dim strCmpData As String = strData
        If nDisplayMode = CommonParity.DisplayMode.HexMode Then
            strCmpData = NormalizeHexChars(strData)
        End If

        Dim strPutaway As String = ""
        ' Each checksum call receives the display mode, so char-mode text is converted to hex
        ' before it is summed.
        Select Case nCheckMode
            Case CommonParity.CheckMode.Chk_None
                strPutaway = strCmpData
            Case CommonParity.CheckMode.Chk_Xor
                strPutaway = strCmpData & xorStrValue(strCmpData, nDisplayMode)
            Case CommonParity.CheckMode.Chk_Add
                strPutaway = strCmpData & addStrValue(strCmpData, nDisplayMode)
            Case CommonParity.CheckMode.Chk_CRC
                strPutaway = strCmpData & crcStrValue(strCmpData, nDisplayMode)
            Case CommonParity.CheckMode.Chk_BCS
                strPutaway = strCmpData & addStrBCSValue(strCmpData, nDisplayMode)
        End Select

        Return AddEndMark(strPutaway, nEndMark, nDisplayMode)

    End Function

    ''' <summary>
    ''' Returns the bare data, or an empty string when CheckEntirePackage rejects the packet.
    ''' Continuing the example, "0102030D" loses "0D" and then the check pair "03", leaving "0102".
    ''' Two or four characters are cut even in char mode, because the checksum is always hex text.
    ''' </summary>
    Public Function PickPurePackage(ByVal strData As String, _
                                    ByVal nCheckMode As CommonParity.CheckMode, _
                                    ByVal nEndMark As CommonParity.EndMark, _
                                    Optional ByVal nDisplayMode As CommonParity.DisplayMode = CommonParity.DisplayMode.HexMode) As String

        Dim strCmpData As String = strData
        If nDisplayMode = CommonParity.DisplayMode.HexMode Then
            strCmpData = NormalizeHexChars(strData)
        End If

        If CheckEntirePackage(strCmpData, nCheckMode, nEndMark, nDisplayMode) = False Then
            Return ""
        End If

        Select Case nEndMark
            Case CommonParity.EndMark.Add_CR
                If nDisplayMode = CommonParity.DisplayMode.HexMode Then
                    strCmpData = strCmpData.Substring(0, strCmpData.Length - 2)
                Else
                    strCmpData = strCmpData.Substring(0, strCmpData.Length - 1)
                End If
            Case CommonParity.EndMark.Add_CRLF
                If nDisplayMode = CommonParity.DisplayMode.HexMode Then
                    strCmpData = strCmpData.Substring(0, strCmpData.Length - 4)
                Else
                    strCmpData = strCmpData.Substring(0, strCmpData.Length - 2)
                End If
        End Select

        Select Case nCheckMode
            Case CommonParity.CheckMode.Chk_Xor, CommonParity.CheckMode.Chk_Add
                strCmpData = strCmpData.Substring(0, strCmpData.Length - 2)
            Case CommonParity.CheckMode.Chk_CRC, CommonParity.CheckMode.Chk_BCS
                strCmpData = strCmpData.Substring(0, strCmpData.Length - 4)
            Case Else
        End Select

        Return strCmpData

    End Function

End Module
