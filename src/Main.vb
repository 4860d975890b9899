''' <summary>
''' Holds program-wide serial-link settings and two lookup helpers. InitValidRect sets rectangles
''' that CheckValidRect hit-tests, returning the index of the first rectangle that contains a point.
''' Baud rates map to two-digit codes through strCodeArray, whose even-aligned pairs line up with
''' the entries of nBaudRateCode. Both conversion functions refill that array before use, so they
''' need no setup call.
''' </summary>
Module Main
    Public strID As String

#Region "通讯值"
    Public strPortName As String
    Public nBaudRate As Integer
    Public Const nReceiveDelay As Integer = 500
    Public nCheckMode As CommonParity.CheckMode = CommonParity.CheckMode.Chk_None
#End Region

#Region "按键检测"
    Public pHit As New Drawing.Point
    ''' <summary>
    ''' Five slots are allocated, but InitValidRect fills only indexes 0 to 3, and CheckValidRect
    ''' reads only those four.
    ''' </summary>
    Public rect() As Drawing.Rectangle = New Drawing.Rectangle(4) {}
    Public Sub InitValidRect()
        rect(0) = New Drawing.Rectangle(19, 33, 15, 27)
        rect(1) = New Drawing.Rectangle(110, 441, 12, 15)
        rect(2) = New Drawing.Rectangle(88, 441, 12, 15)
        rect(3) = New Drawing.Rectangle(66, 441, 12, 15)
    End Sub

    ''' <summary>
    ''' InitValidRect must run first. The comparisons are strict, so edges miss: with rect(1), the
    ''' point (110, 441) misses and (111, 442) hits. Passing bSwitch False skips rect(0); where
    ''' rectangles overlap, the lower index wins.
    ''' </summary>
    Public Function CheckValidRect(ByVal pt As Drawing.Point, Optional ByVal bSwitch As Boolean = True) As Integer
        If bSwitch AndAlso pt.X > rect(0).X AndAlso pt.X < rect(0).X + rect(0).Width AndAlso pt.Y > rect(0).Y AndAlso pt.Y < rect(0).Y + rect(0).Height Then
            Return 0
        ElseIf pt.X > rect(1).X AndAlso pt.X < rect(1).X + rect(1).Width AndAlso pt.Y > rect(1).Y AndAlso pt.Y < rect(1).Y + rect(1).Height Then
            Return 1
        ElseIf pt.X > rect(2).X AndAlso pt.X < rect(2).X + rect(2).Width AndAlso pt.Y > rect(2).Y AndAlso pt.Y < rect(2).Y + rect(2).Height Then
            Return 2
        ElseIf pt.X > rect(3).X AndAlso pt.X < rect(3).X + rect(3).Width AndAlso pt.Y > rect(3).Y AndAlso pt.Y < rect(3).Y + rect(3).Height Then
            Return 3
        Else
            Return -1
        End If
    End Function
#End Region

    Public Function GetID(address As Byte) As String

        If address >= 0 And address <= 255 Then
            Return ByteToTwoHexChars(address, False)
        Else
            Return ""
        End If

    End Function

    Public strCodeArray As String = "030405060708090A"
    Public nBaudRateCode(7) As Integer

    Public Sub InitBaudRateArray()
        nBaudRateCode(0) = 1200
        nBaudRateCode(1) = 2400
        nBaudRateCode(2) = 4800
        nBaudRateCode(3) = 9600
        nBaudRateCode(4) = 19200
        nBaudRateCode(5) = 38400
        nBaudRateCode(6) = 57600
        nBaudRateCode(7) = 115200
    End Sub

    Public Function GetBaudRateFromCode(ByVal strCode As String) As Integer
        InitBaudRateArray()
        If strCode.Length <> 2 Then
            Return 0
        End If

        ' A match must start at an even index to be a whole pair. "05" is found at 4, giving index
        ' 2 and 4800. "30" is found at 1, straddling two codes, and yields 0.
        Dim k As Integer = strCodeArray.IndexOf(strCode)
        If k < 0 OrElse k Mod 2 <> 0 Then Return 0

        k = k / 2
        Return nBaudRateCode(k)

    End Function

    Public Function GetCodeFromBaudRate(ByVal nBaud As Integer) As String
        InitBaudRateArray()

        Dim k As Integer
        For k = 0 To nBaudRateCode.Length - 1
            If nBaud = nBaudRateCode(k) Then Exit For
        Next
        ' The loop only runs to the end when nothing matched, which leaves k at 8. For 9600 the
        ' loop stops at k = 3, and the code is Substring(6, 2), "06".
        If k = nBaudRateCode.Length Then Return ""

        Return strCodeArray.Substring(k * 2, 2)

    End Function

End Module
