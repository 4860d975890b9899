''' <summary>
''' 主窗体: 模拟的 I-7065D 模块, 在串口上应答 DCON 命令.
''' </summary>
Public Class frmMain
    ''' <summary>
    ''' @AA(Data) accepts 00 to 1F, so the module has five relays, bits 0 to 4 of the output byte.
    ''' </summary>
    Private Const nRelayCount As Integer = 5
    ''' <summary>
    ''' Bit i drives relay i and its lamp in picModule_Paint; $AA6 reports the whole byte as the
    ''' first two hex digits of its reply, so "#011201" followed by "$016" gives "!040000".
    ''' </summary>
    Private byOutput As Byte            '继电器输出字节
    ''' <summary>
    ''' Toggled only by clicking hit area 0, and $AA6 reports it as input byte 01 or 00.
    ''' </summary>
    Private bSwitchOn As Boolean        '光电开关, 即数字输入 0

    ''' <summary>
    ''' InitValidRect must run before any click reaches CheckValidRect, and InitBaudRateArray must
    ''' run before nBaudRateCode is walked below; the settings then fill the shared protocol state
    ''' that AnswerFrame and OpenComPort read, for example Address 1 becomes strID "01".
    ''' </summary>
    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        InitValidRect()
        InitBaudRateArray()
        strPortName = My.Settings.PortName
        nBaudRate = My.Settings.BaudRate
        nCheckMode = My.Settings.CheckMode
        strID = GetID(My.Settings.Address)
        ' Mono names ports /dev/ttyS0 and the like, which the list leaves out, so the box stays editable.
        AddPortNameToComboBox(cmbPort)
        ' Text is set rather than SelectedItem, so a saved name that the list lacks still shows.
        cmbPort.Text = strPortName
        ' Zero entries in the code table are skipped, so the box offers only rates that have a
        ' code; under default settings that leaves eight.
        For Each nRate As Integer In nBaudRateCode
            If nRate > 0 Then cmbBaudRate.Items.Add(nRate)
        Next
        cmbBaudRate.SelectedItem = nBaudRate
        ShowStatus()
    End Sub

    ''' <summary>
    ''' The timer stops first so no tick reads the port while it closes.
    ''' </summary>
    Private Sub frmMain_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        tmrReceive.Stop()
        ClosePort(comPort)
    End Sub

#Region "端口"
    ''' <summary>
    ''' One button toggles the port; the status is refreshed in every case, including after a failed
    ''' open.
    ''' </summary>
    Private Sub btnOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpen.Click
        If comPort.IsOpen Then
            tmrReceive.Stop()
            ClosePort(comPort)
        ElseIf Not OpenComPort(cmbPort.Text) Then
            MessageBox.Show("无法打开端口 " & cmbPort.Text, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
        ShowStatus()
    End Sub

    ''' <summary>
    ''' Returns False when SetPort_Default or OpenPort reports -1, which an unknown name such as
    ''' "/dev/ttyNONE" does; the settings are saved and the polling timer is started only once the
    ''' port is actually open.
    ''' </summary>
    Friend Function OpenComPort(ByVal strName As String) As Boolean
        If SetPort_Default(comPort, strName) = -1 Then Return False
        ' The rate comes from the box at open time, not from nBaudRate, so a choice made in the
        ' box overrides the loaded or commanded rate.
        nBaudRate = cmbBaudRate.SelectedItem
        comPort.BaudRate = nBaudRate
        If OpenPort(comPort) = -1 Then Return False
        strPortName = strName
        My.Settings.PortName = strPortName
        My.Settings.BaudRate = nBaudRate
        ' Mono raises no DataReceived, so the port is polled.
        tmrReceive.Start()
        Return True
    End Function

    Private Sub ShowStatus()
        ' With the port closed, address 1 and no checksum, the text ends "Close; 地址 01; 校验关".
        lblStatus.Text = GetComStatus(comPort) & "; 地址 " & strID & "; 校验" & If(nCheckMode = CommonParity.CheckMode.Chk_Add, "开", "关")
        btnOpen.Text = If(comPort.IsOpen, "关闭端口", "打开端口")
        cmbPort.Enabled = Not comPort.IsOpen
        cmbBaudRate.Enabled = Not comPort.IsOpen
    End Sub

    Private Sub tmrReceive_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrReceive.Tick
        ' With nothing buffered the timer keeps running and simply checks again on the next tick.
        If comPort.BytesToRead < 1 Then Exit Sub
        ' ReadTextDelayWithEnd calls DoEvents, so the Timer must not fire again meanwhile.
        tmrReceive.Stop()
        ' The reply goes out under the checksum and baud rate that the command came with.
        Dim nMode As CommonParity.CheckMode = nCheckMode
        ' AnswerFrame may change strID, nBaudRate and nCheckMode when it handles %AA, which is why
        ' the mode was captured on the line before.
        Dim strReply As String = AnswerFrame(ReadTextDelayWithEnd(comPort, nReceiveDelay))
        ' An empty reply means the frame was for another address or failed its check, and then
        ' nothing is sent.
        If strReply <> "" Then SendData(comPort, strReply, nMode, CommonParity.EndMark.Add_CR, CommonParity.DisplayMode.CharMode)
        ' If the port was closed during the read, the timer is left stopped.
        If Not comPort.IsOpen Then Exit Sub
        ' After %AA changed the rate, the reply must leave at the old rate before switching. The
        ' reply length plus up to two checksum characters and the CR sets the wait, so "!02" waits
        ' for six characters.
        If comPort.BaudRate <> nBaudRate Then
            DelayMS(GetPortDelayMS(strReply.Length + 3, comPort.BaudRate))
            comPort.BaudRate = nBaudRate
            ShowStatus()
        End If
        tmrReceive.Start()
    End Sub
#End Region

#Region "DCON 命令"
    ''' <summary>
    ''' Answers one received frame, end mark and checksum included, as the module. Returns the reply
    ''' without checksum and end mark, or "" when the frame gets no reply.
    ''' </summary>
    Friend Function AnswerFrame(ByVal strFrame As String) As String
        ' Strips the CR and checks the checksum under the current nCheckMode. A bad or missing
        ' checksum or end mark yields "", which the length test turns into no reply.
        Dim strCmd As String = PickPurePackage(strFrame, nCheckMode, CommonParity.EndMark.Add_CR, CommonParity.DisplayMode.CharMode)
        ' Characters 1 and 2 hold the address, so "$012" addresses "01". A frame for any other
        ' address gets no reply at all, not "?".
        If strCmd.Length < 3 OrElse strCmd.Substring(1, 2) <> strID Then Return ""

        ' With 115200 and the checksum off, "$012" is answered "!01400A00".
        If _regPollPara.IsMatch(strCmd) Then
            '$AA2 -> !AA40CCFF
            Return "!" & strID & "40" & GetCodeFromBaudRate(nBaudRate) & If(nCheckMode = CommonParity.CheckMode.Chk_Add, "40", "00")
        ElseIf _regSetPara.IsMatch(strCmd) Then
            '%AANN40CCFF -> !NN
            strID = strCmd.Substring(3, 2)
            ' Characters 7-8 hold the baud code and 9-10 the checksum flag. For "%011A400640" the
            ' new ID is "1A", code "06" gives 9600, and "40" turns the checksum on; any other flag
            ' turns it off.
            nBaudRate = GetBaudRateFromCode(strCmd.Substring(7, 2))
            nCheckMode = If(strCmd.Substring(9, 2) = "40", CommonParity.CheckMode.Chk_Add, CommonParity.CheckMode.Chk_None)
            ' The address is stored as a byte, so the next Load's GetID gives back the same two
            ' characters.
            My.Settings.Address = TwoHexCharsToByte(strID)
            My.Settings.BaudRate = nBaudRate
            My.Settings.CheckMode = nCheckMode
            ' The box follows, so the next open uses the new rate; the live port switches in
            ' tmrReceive_Tick only after this reply has gone out.
            cmbBaudRate.SelectedItem = nBaudRate
            ShowStatus()
            ' strID was already replaced, so the reply carries the new address, e.g. "!1A".
            Return "!" & strID
        ElseIf _regOutOne.IsMatch(strCmd) Then
            '#AA1cDD -> >
            Dim nBit As Integer = CInt(strCmd.Substring(4, 1))
            If strCmd.Substring(5, 2) = "01" Then
                SetOutput(SetByteBit(byOutput, nBit))
            Else
                SetOutput(ResetByteBit(byOutput, nBit))
            End If
            Return ">"
        ElseIf _regOutAll.IsMatch(strCmd) Then
            '@AA(Data) -> >
            SetOutput(TwoHexCharsToByte(strCmd.Substring(3, 2)))
            Return ">"
        ElseIf _regPollStatus.IsMatch(strCmd) Then
            '$AA6 -> !(输出)(输入)00
            Return "!" & ByteToTwoHexChars(byOutput) & ByteToTwoHexChars(If(bSwitchOn, 1, 0)) & "00"
        End If

        ' A frame for this address that matches no pattern, such as "$01" or the out-of-range
        ' "@0120", is answered "?AA".
        Return "?" & strID
    End Function

    ''' <summary>
    ''' byNew And Not byOutput keeps only the newly set bits. Going from 04 to 05 leaves 01, so the
    ''' sound plays; clearing relays alone plays nothing.
    ''' </summary>
    Private Sub SetOutput(ByVal byNew As Byte)
        ' 有继电器吸合时播放吸合声
        If (byNew And Not byOutput) <> 0 Then
            My.Computer.Audio.Play(My.Resources.TriggerClose, AudioPlayMode.Background)
        End If
        byOutput = byNew
        picModule.Invalidate()
    End Sub
#End Region

#Region "画面"
    Private Sub picModule_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles picModule.Paint
        With e.Graphics
            ' Each optional part is drawn only while its setting, toggled by picModule_MouseDown,
            ' is on.
            If My.Settings.DisplaySwitch Then
                .DrawImage(My.Resources.PhotoElectric__Switch, 15, 27)
                .DrawImage(If(bSwitchOn, My.Resources.Signal_Red, My.Resources.Signal_Back), 45, 42)
                .DrawImage(My.Resources.Line_Red_Level_Switch, 45, 30)
                .DrawImage(My.Resources.Line_Brown_Vertical_Switch, 18, 67)
                .DrawImage(My.Resources.Line_Blue_Vertical_Switch, 26, 67)
                .DrawImage(My.Resources.Line_Black_Vertical_Switch, 34, 67)
                .DrawImage(My.Resources.Line_Brown_Level_Switch, 18, 127)
                .DrawImage(My.Resources.Line_Blue_Level_Switch, 26, 133)
                .DrawImage(My.Resources.Line_Black_Level_Switch, 34, 139)
            End If
            If My.Settings.DisplayRS485 Then
                .DrawImage(My.Resources.Computer, 220, 40)
                .DrawImage(My.Resources.USB_RS485, 230, 110)
                .DrawImage(My.Resources.Line_Green_Vertical_RS485, 240, 130)
                .DrawImage(My.Resources.Line_Yellow_Vertical_RS485, 250, 130)
                .DrawImage(My.Resources.Line_Green_Level_RS485, 180, 190)
                .DrawImage(My.Resources.Line_Yellow_Level_RS485, 190, 196)
            End If
            If My.Settings.DisplayINIT Then
                .DrawLine(Pens.Black, 160, 300, 160, 380)
            End If
            .DrawImage(My.Resources.Power, 220, 380)
            .DrawImage(My.Resources.Line_Red_Vertical_Power, 238, 320)
            ' 每个继电器一盏灯
            For i As Integer = 0 To nRelayCount - 1
                ' Lamp i sits at y = 100 + 20·i, so relay 2 lights the lamp at y 140 and relay 4
                ' the one at y 180.
                .DrawImage(If(CheckByteBit(byOutput, i), My.Resources.Signal_Red, My.Resources.Signal_Back), 130, 100 + i * 20)
            Next
        End With
    End Sub

    ''' <summary>
    ''' The click is kept in the shared pHit. Area 0 counts only while the switch is shown, because
    ''' CheckValidRect gets DisplaySwitch; a click outside every area returns without repainting.
    ''' </summary>
    Private Sub picModule_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles picModule.MouseDown
        pHit = e.Location
        Select Case CheckValidRect(pHit, My.Settings.DisplaySwitch)
            Case 0
                bSwitchOn = Not bSwitchOn
            Case 1
                My.Settings.DisplaySwitch = Not My.Settings.DisplaySwitch
            Case 2
                My.Settings.DisplayRS485 = Not My.Settings.DisplayRS485
            Case 3
                My.Settings.DisplayINIT = Not My.Settings.DisplayINIT
            Case Else
                Exit Sub
        End Select
        picModule.Invalidate()
    End Sub
#End Region

    Private Sub mnuAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAbout.Click
        frmAbout.ShowDialog(Me)
    End Sub

End Class
