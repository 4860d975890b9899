' Wraps SerialPort for the rest of the program: listing, configuring and opening ports, probing
' for a modem, describing settings, sending packets and reading replies. Sending goes through
' SendData, which frames the data with ParityProcess's GetEntirePackage and writes it either as
' raw bytes or as text. Reading either takes what is already buffered or, in the Delay variants,
' keeps polling until the line has been quiet for a given number of milliseconds, pumping UI
' messages meanwhile. Many functions report failure as -1 or an empty string instead of throwing.
Imports System.Threading

''' <summary>
''' 公用端口处理模块
''' </summary>
Module PortsProcess

#Region "端口基本函数"
    ''' <summary>
    ''' 获得可用端口数组
    ''' </summary>
    ''' <returns>返回端口数组String()</returns>
    Public Function GetPortsArray() As String()

        ' When the machine has no serial ports this returns Nothing, not an empty array, so
        ' callers must test for it.
        Dim nLen As Integer

        nLen = My.Computer.Ports.SerialPortNames.Count
        If 0 = nLen Then
            Return Nothing
        End If

        Dim i As Integer
        Dim Ports(nLen - 1) As String

        For i = 0 To nLen - 1
            Ports(i) = My.Computer.Ports.SerialPortNames.Item(i)
        Next

        Return Ports

    End Function

    ''' <summary>
    ''' 添加可用端口
    ''' </summary>
    ''' <param name="cmb">comboBox控件</param>
    Public Sub AddPortNameToComboBox(ByRef cmb As ComboBox)
        '控件清空,然后升序添加
        Dim i As Integer
        Dim PortNames As String() = GetPortsArray()

        If PortNames IsNot Nothing Then
            ' A plain string sort puts "COM10" before "COM2", so the two passes below add
            ' four-character names first and five-character names after: COM1, COM10, COM3 is
            ' listed as COM1, COM3, COM10. Names of any other length are left out. When no ports
            ' exist, the list keeps its old items.
            Array.Sort(PortNames)
            cmb.Items.Clear()
            ' Turning Sorted off keeps the combo box from re-sorting the items into string order.
            cmb.Sorted = False
            '先添加低位端口
            For i = 0 To PortNames.Length - 1
                If Not IsNothing(PortNames(i)) AndAlso PortNames(i).Length = 4 Then
                    cmb.Items.Add(PortNames(i))
                End If
            Next
            '再添加高位端口
            For i = 0 To PortNames.Length - 1
                If Not IsNothing(PortNames(i)) AndAlso PortNames(i).Length = 5 Then
                    cmb.Items.Add(PortNames(i))
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Sets 9600 baud, 8 data bits, no parity and one stop bit on a closed port whose name is
    ''' currently present, then returns 0. It returns -1 when the object is Nothing, the port is
    ''' already open, or the name is not found.
    ''' </summary>
    Public Function SetPort_Default(ByRef comPort As IO.Ports.SerialPort, ByVal strPortName As String) As Integer

        If comPort Is Nothing Then
            Return -1
        End If

        If comPort.IsOpen Then
            Return -1
        End If

        Dim bExist As Boolean = False
        For Each s As String In My.Computer.Ports.SerialPortNames
            If s = strPortName Then
                bExist = True
                Exit For
            End If
        Next

        If Not bExist Then
            Return -1
        End If

        With comPort
            .PortName = strPortName
            .BaudRate = 9600
            .Parity = Ports.Parity.None
            .DataBits = 8
            .StopBits = Ports.StopBits.One
        End With

        Return 0

    End Function

#Region "延时"
    Public Function GetPortDelayMS(ByVal nLen As Integer, ByVal nRate As Integer) As Integer
        ' Allows 10 bit times per byte at nRate, plus 5 ms. For 12 bytes at 9600 baud, 120000 /
        ' 9600 = 12.5, plus 5 is 17.5, which becomes 18 because the Double result is rounded to
        ' the even Integer. nRate must not be zero.
        Return nLen * 10 * 1000 / nRate + 5
    End Function

    ''' <summary>
    ''' Blocks the calling thread, so on the UI thread the window stops responding for that time.
    ''' </summary>
    Public Sub DelayMS(ByVal nDelay As Integer)
        Thread.Sleep(nDelay)
    End Sub
#End Region

    ''' <summary>
    ''' comPort must not be Nothing. A port that is already open returns 0 with no delay. A fresh
    ''' open waits nDelay ms before returning, and any exception from Open becomes -1.
    ''' </summary>
    Public Function OpenPort(ByRef comPort As IO.Ports.SerialPort, Optional ByVal nDelay As Integer = 50) As Integer

        If comPort.IsOpen = False Then
            Try
                comPort.Open()
                DelayMS(nDelay)
            Catch ex As Exception
                Return -1
            End Try
        End If

        Return 0

    End Function

    ''' <summary>
    ''' An error on close is shown in a message box rather than propagated, so callers carry on as
    ''' if the port closed.
    ''' </summary>
    Public Sub ClosePort(ByRef comPort As IO.Ports.SerialPort)
        If comPort Is Nothing OrElse comPort.IsOpen = False Then
            Exit Sub
        End If

        Try
            comPort.Close()
        Catch ex As Exception
            MessageBox.Show(ex.ToString, "ClosePort")
        End Try

    End Sub
#End Region

#Region "端口检测"
#Region "搜索端口"
    ''' <summary>
    ''' Tries each port at 115200 baud with a single SerialPort object, sending "ATS0?" and a
    ''' carriage return. The first port that replies with any text within the idle wait is returned;
    ''' if none replies, the result is an empty string. Renaming the object on each pass works
    ''' because ClosePort has closed it. A port that fails to open is skipped.
    ''' </summary>
    Public Function SearchModem() As String
        Dim nCntr As Integer
        Dim i As Integer

        Dim bFind As Boolean = False

        nCntr = My.Computer.Ports.SerialPortNames.Count
        If nCntr = 0 Then Return ""
        Dim comm As New IO.Ports.SerialPort

        For i = 0 To nCntr - 1
            comm.PortName = My.Computer.Ports.SerialPortNames(i)
            comm.BaudRate = 115200
            '打开端口
            If OpenPort(comm) = -1 Then
                Continue For
            End If
            Dim sTemp As String = ""
            ' There is no Catch here, so a Write exception ends the whole search after Finally
            ' closes the port.
            Try
                '发送信息:ATS0?<回车>
                comm.Write("ATS0?" & vbCr)
                '等待信息
                sTemp = ReadTextDelay(comm, 200)
            Finally
                '关闭端口
                ClosePort(comm)
            End Try

            If sTemp IsNot Nothing AndAlso sTemp.Length > 0 Then
                bFind = True
                Exit For
            End If
        Next

        ' comm still holds the name of the port that answered, because the loop exits right after
        ' it, and keeps it after Dispose.
        comm.Dispose()
        If bFind Then Return comm.PortName
        Return ""

    End Function
#End Region

    ''' <summary>
    ''' Produces a line such as "COM1; 9600,None,8,One; DTR=Disable; RTS=Disable; Close". When the
    ''' handshake mode drives RTS itself, the handshake name is shown instead of the RtsEnable flag.
    ''' </summary>
    Public Function GetComStatus(ByRef comPort As System.IO.Ports.SerialPort) As String
        Dim strTemp As String

        With comPort
            strTemp = .PortName & "; "
            strTemp &= .BaudRate.ToString & "," & .Parity.ToString & "," & _
                        .DataBits.ToString & "," & .StopBits.ToString & "; "
            If .DtrEnable Then
                strTemp &= "DTR=Enable; "
            Else
                strTemp &= "DTR=Disable; "
            End If

            If .Handshake = IO.Ports.Handshake.RequestToSend OrElse _
                .Handshake = IO.Ports.Handshake.RequestToSendXOnXOff Then
                strTemp &= .Handshake.ToString
            Else
                If .RtsEnable Then
                    strTemp &= "RTS=Enable"
                Else
                    strTemp &= "RTS=Disable"
                End If
            End If

            strTemp &= "; "

            If .IsOpen Then
                strTemp &= "Open"
            Else
                strTemp &= "Close"
            End If

        End With

        Return strTemp

    End Function


    ''' <summary>
    ''' 以字节(16进制vb字符串List)方式发送
    ''' </summary>
    ''' <param name="comPort">端口</param>
    ''' <param name="strHexData">要发送的16进制vb字符串,内容类似"XXXX XX XXXX XX"</param>
    ''' <param name="nCheckMode">校验模式</param>
    ''' <param name="nEndMark">报尾类型,添加该字符串;将用'[NO]', '[CR]'和'[CR][LF]'中的一个添加到输出字符串的尾部</param>
    ''' <returns>完整数据包字符串vb.发送未成功返回空串</returns>
    Public Function SendBytes(ByRef comPort As IO.Ports.SerialPort, _
                            strHexData As String, _
                            ByVal nCheckMode As CommonParity.CheckMode, _
                            ByVal nEndMark As CommonParity.EndMark) As String

        ' The package is built in hex mode and then converted to raw bytes, so strHexData must be
        ' hex digits. The bytes written include the checksum and end mark.
        With comPort
            If .IsOpen = False Then Return ""

            Dim strWrite_Hex As String
            strWrite_Hex = GetEntirePackage(strHexData, nCheckMode, nEndMark, CommonParity.DisplayMode.HexMode)
            Dim byData() As Byte = HexCharsToBytes(strWrite_Hex)

            Try
                .Write(byData, 0, byData.Length)
            Catch ex As Exception
                Return ""
            End Try

            Return strWrite_Hex
        End With

    End Function

    ''' <summary>
    ''' 以纯文本(有校验,可有报尾)方式发送
    ''' </summary>
    ''' <param name="comPort">端口</param>
    ''' <param name="strData">要发送的字符串</param>
    ''' <param name="nCheckMode">校验模式</param>
    ''' <param name="nEndMark">报尾类型,添加该字符串;将用'[NO]', '[CR]'和'[CR][LF]'中的一个添加到输出字符串的尾部</param>
    ''' <returns>完整数据包字符串vb.发送未成功返回空串</returns>
    Public Function SendText(ByRef comPort As IO.Ports.SerialPort, _
                           strData As String, _
                           ByVal nCheckMode As CommonParity.CheckMode, _
                           ByVal nEndMark As CommonParity.EndMark) As String

        With comPort
            If .IsOpen = False Then Return ""

            Dim strWrite_Txt As String
            ' Char-mode packaging appends the checksum as hex text and the end mark as control
            ' characters. Write then encodes the whole string with the port's Encoding.
            strWrite_Txt = GetEntirePackage(strData, nCheckMode, nEndMark, CommonParity.DisplayMode.CharMode)
            Try
                .Write(strWrite_Txt)
            Catch ex As Exception
                Return ""
            End Try

            Return strWrite_Txt
        End With

    End Function

    ''' <summary>
    ''' 统一发送接口
    ''' </summary>
    ''' <param name="strData">要发送的数据包,包含校验和报尾.</param>
    ''' <param name="nDisplayMode">发送方式(字节(16进制vb字符串List),纯文本(有校验,可有报尾))</param>
    Public Function SendData(ByRef comPort As IO.Ports.SerialPort, _
                             strData As String, _
                             ByVal nCheckMode As CommonParity.CheckMode, _
                             ByVal nEndMark As CommonParity.EndMark, _
                             Optional ByVal nDisplayMode As CommonParity.DisplayMode = CommonParity.DisplayMode.HexMode) As String

        Dim strResult As String

        If nDisplayMode = CommonParity.DisplayMode.HexMode Then
            strResult = SendBytes(comPort, strData, nCheckMode, nEndMark)
        Else
            strResult = SendText(comPort, strData, nCheckMode, nEndMark)
        End If

        Return strResult

    End Function

    ''' <summary>
    ''' 字节读取,检验或不,有些非纯文本的文件可选择
    ''' </summary>
    Public Function ReadHexChars(ByRef comPort As IO.Ports.SerialPort) As String

        ' Reads only what is already buffered, without waiting, so a reply still arriving comes
        ' back in pieces over several calls. An error or an empty buffer yields an empty string.
        Dim nCount As Integer
        With comPort
            Try
                nCount = .BytesToRead
            Catch ex As Exception
                Return ""
            End Try

            If nCount < 1 Then Return ""

            Dim byTemp(nCount - 1) As Byte

            Try
                nCount = .Read(byTemp, 0, nCount)
            Catch ex As Exception
                Return ""
            End Try
            ' Read may return fewer bytes than BytesToRead counted; only those are data.
            ReDim Preserve byTemp(nCount - 1)

            '不检验,则读到后直接显示
            Return BytesToHexChars(byTemp)
        End With

    End Function

    Public Function ReadHexCharsDelay(ByRef comPort As IO.Ports.SerialPort, Optional ByVal nDelay As Integer = 20) As String
        Dim strTemp As String = ""
        Dim nLastReadTime As Integer = Environment.TickCount
        Dim s As String

        ' nDelay is an idle timeout, not a total time. Each chunk received restarts the clock, so
        ' with the default 20 ms, chunks at 0, 15 and 30 ms keep the loop reading until 50 ms.
        ' DoEvents keeps the window responsive during this busy wait.
        Do While (Environment.TickCount - nLastReadTime) < nDelay
            s = ReadHexChars(comPort)
            If s IsNot Nothing AndAlso s.Length > 1 Then
                strTemp &= s
                nLastReadTime = Environment.TickCount
            End If
            My.Application.DoEvents()
        Loop

        Return strTemp

    End Function

    ''' <summary>
    ''' 纯文本读取(非完整一帧),支持汉字
    ''' </summary>
    ''' <param name="comPort">端口</param>
    Public Function ReadText(ByRef comPort As IO.Ports.SerialPort) As String

        ' Returns only what is buffered right now, decoded with the port's Encoding; a reply still
        ' arriving is split across calls.
        With comPort
            If .BytesToRead < 1 Then
                Return ""
            Else
                '不检验,则读到后直接显示
                Try
                    Return .ReadExisting
                Catch ex As Exception
                    Return ""
                End Try
            End If
        End With

    End Function

    Public Function ReadTextDelay(ByRef comPort As IO.Ports.SerialPort, Optional ByVal nDelay As Integer = 20) As String
        ' Collects bytes as hex with the same idle timeout, then turns the hex back into text.
        Return HexCharsToString(ReadHexCharsDelay(comPort, nDelay))
    End Function

    Public Function ReadTextDelayWithEnd(ByRef comPort As IO.Ports.SerialPort, ByVal nDelay As Integer, Optional ByVal bCR As Boolean = True) As String
        Dim strTemp As String = ""
        Dim nLastReadTime As Integer = Environment.TickCount
        Dim s As String

        ' Uses the same idle-timeout loop as ReadHexCharsDelay. It also stops as soon as the
        ' collected hex ends in "0D", or in "0A" when bCR is False, so a terminated reply returns
        ' without waiting out nDelay.
        Do While (Environment.TickCount - nLastReadTime) < nDelay
            s = ReadHexChars(comPort)
            If s IsNot Nothing AndAlso s.Length > 1 Then
                strTemp &= s
                If bCR Then
                    If strTemp.EndsWith("0D") Then Exit Do
                Else
                    If strTemp.EndsWith("0A") Then Exit Do
                End If
                nLastReadTime = Environment.TickCount
            End If
            My.Application.DoEvents()
        Loop

        Return HexCharsToString(strTemp)

    End Function
#End Region

    Public Enum ComEvents As Integer
        Data = 0
        Others = 1
    End Enum

End Module
