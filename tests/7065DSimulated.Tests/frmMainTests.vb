<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The main window as the program runs it: each test shows a new frmMain over default settings.
''' </summary>
Public Class frmMainTests
    Implements IDisposable

    Private frmShown As frmMain

    ''' <summary>
    ''' Made on first use, on the test's own thread, which the window's Timer ticks on.
    ''' </summary>
    Private ReadOnly Property frm As frmMain
        Get
            ' The form is created on first use, so the settings that New writes are already in
            ' place when Load reads them.
            If frmShown Is Nothing Then
                frmShown = New frmMain()
                frmShown.Show()
            End If
            Return frmShown
        End Get
    End Property

    ''' <summary>
    ''' xUnit builds a fresh instance for each test. Settings get known values, and the protocol
    ''' state gets values that Load must overwrite, which proves that Load reads the settings;
    ''' CheckMode 0 comes back as Chk_None.
    ''' </summary>
    Public Sub New()
        With Global._7065D_Simulated.My.MySettings.Default
            .PortName = "COM1"
            .BaudRate = 115200
            .CheckMode = 0
            .Address = 1
            .DisplaySwitch = False
            .DisplayRS485 = False
            .DisplayINIT = False
        End With
        strID = ""
        nBaudRate = 0
        nCheckMode = CommonParity.CheckMode.Chk_Xor
    End Sub

    ''' <summary>
    ''' Closing raises FormClosing, which stops the timer and closes the port before the next test
    ''' builds its own form.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If frmShown Is Nothing Then Exit Sub
        frmShown.Close()
        frmShown.Dispose()
    End Sub

    Private Function Answer(ByVal strFrame As String) As String
        ' The CR is appended as the end mark, so only the checksum, if any, is left to the caller.
        Return frm.AnswerFrame(strFrame & vbCr)
    End Function

    Private Sub Click(ByVal x As Integer, ByVal y As Integer)
        ' OnMouseDown is protected, so reflection raises the same MouseDown event a real click
        ' would.
        GetType(Control).GetMethod("OnMouseDown", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic) _
            .Invoke(frm.picModule, {New MouseEventArgs(MouseButtons.Left, 1, x, y, 0)})
    End Sub

    Private Function LampIsRed(ByVal x As Integer, ByVal y As Integer) As Boolean
        ' The box is rendered to a bitmap, and a lamp counts as lit only if its pixel is exactly
        ' Color.Red.
        Using bmp As New Bitmap(frm.picModule.Width, frm.picModule.Height)
            frm.picModule.DrawToBitmap(bmp, New Rectangle(0, 0, bmp.Width, bmp.Height))
            Return bmp.GetPixel(x, y).ToArgb() = Color.Red.ToArgb()
        End Using
    End Function

    <Fact>
    Public Sub Load_ReadsSettingsIntoTheProtocolAndTheBoxes()
        Assert.Equal("COM1", frm.cmbPort.Text)
        Assert.Equal("01", strID)
        Assert.Equal(115200, nBaudRate)
        Assert.Equal(CommonParity.CheckMode.Chk_None, nCheckMode)
        ' Eight rates have a nonzero code.
        Assert.Equal(8, frm.cmbBaudRate.Items.Count)
        Assert.Equal(115200, frm.cmbBaudRate.SelectedItem)
        Assert.Contains("Close; 地址 01", frm.lblStatus.Text)
    End Sub

    <Fact>
    Public Sub OpenComPort_UnlistedPort_StaysClosed()
        ' The unknown name fails in SetPort_Default, so the timer never starts.
        Assert.False(frm.OpenComPort("/dev/ttyNONE"))
        Assert.False(frm.comPort.IsOpen)
        Assert.False(frm.tmrReceive.Enabled)
    End Sub

    <Fact>
    Public Sub OpenPort_AnswersTheMasterOverTheLine_ThenCloses()
        ' Needs /dev/ttyS10 linked to /dev/ttyS11; the form listens on one end and the test acts
        ' as the master on the other.
        Assert.True(IO.File.Exists("/dev/ttyS10"), "bring the line up with stubs/line.sh")
        frm.cmbPort.Text = "/dev/ttyS10"
        frm.btnOpen.PerformClick()
        Assert.True(frm.comPort.IsOpen)
        Assert.Contains("/dev/ttyS10; 115200", frm.lblStatus.Text)
        Assert.Equal("/dev/ttyS10", Global._7065D_Simulated.My.MySettings.Default.PortName)

        Using master As New IO.Ports.SerialPort("/dev/ttyS11", 115200)
            master.Open()
            master.DiscardInBuffer()
            Dim Ask = Function(strCmd As String) As String
                          master.Write(strCmd & vbCr)
                          Dim strReply As String = ""
                          Dim nStart As Integer = Environment.TickCount
                          ' The form's timer ticks on this thread, so DoEvents lets it read and
                          ' answer; the loop gives up after 3000 ms.
                          Do Until strReply.EndsWith(vbCr) OrElse Environment.TickCount - nStart > 3000
                              Application.DoEvents()
                              ' Under Mono ReadExisting waits while nothing is buffered.
                              If master.BytesToRead > 0 Then strReply &= master.ReadExisting()
                          Loop
                          Return strReply
                      End Function
            ' The reply to %AA goes out under the checksum the command came with.
            Assert.Equal("!02" & vbCr, Ask("%0102400A40"))
            ' After "%0102400A40" the address is 02, the rate is 115200 (code 0A) and the checksum
            ' is on, so the poll needs "B8" and its reply comes back with "BC".
            Assert.Equal("!02400A40BC" & vbCr, Ask("$022B8"))
        End Using

        frm.btnOpen.PerformClick()
        Assert.False(frm.comPort.IsOpen)
        Assert.False(frm.tmrReceive.Enabled)
        ' The address and checksum taken from %AA persist after the port closes.
        Assert.Contains("Close; 地址 02; 校验开", frm.lblStatus.Text)
    End Sub

    <Fact>
    Public Sub ReadConfiguration_ReportsBaudCodeAndChecksum()
        ' The checksum is off by default, so the reply flag is 00.
        Assert.Equal("!01400A00", Answer("$012"))
        nCheckMode = CommonParity.CheckMode.Chk_Add
        Assert.Equal("!01400A40", Answer("$012B7"))
        ' With the checksum on, a wrong checksum or none at all gets no reply.
        Assert.Equal("", Answer("$01200"))
        Assert.Equal("", Answer("$012"))
    End Sub

    <Fact>
    Public Sub SetConfiguration_TakesAddressBaudAndChecksumIntoSettings()
        ' "%011A400640" moves to address 1A at 9600 with the checksum on.
        Assert.Equal("!1A", Answer("%011A400640"))
        Assert.Equal("1A", strID)
        Assert.Equal(9600, nBaudRate)
        Assert.Equal(CommonParity.CheckMode.Chk_Add, nCheckMode)
        With Global._7065D_Simulated.My.MySettings.Default
            Assert.Equal(CByte(&H1A), .Address)
            Assert.Equal(9600, .BaudRate)
            Assert.Equal(2, .CheckMode)
        End With
        Assert.Equal(9600, frm.cmbBaudRate.SelectedItem)
        ' The old address gets no reply any more, and the new one needs checksum "C8".
        Assert.Equal("", Answer("$012"))
        Assert.Equal("!1A400640", Answer("$1A2C8"))

        ' The checksum is still on, so this command needs "3E"; its flag "00" then turns the
        ' checksum off and code "0A" restores 115200.
        Assert.Equal("!1A", Answer("%1A1A400A003E"))
        Assert.Equal(CommonParity.CheckMode.Chk_None, nCheckMode)
        Assert.Equal(115200, nBaudRate)
    End Sub

    <Fact>
    Public Sub Relays_FollowOneAndAllCommands_AndLightTheLamps()
        ' Relay 2 alone gives byte 04 and lights the lamp at y 140, while relay 0 at y 100 stays
        ' dark.
        Assert.Equal(">", Answer("#011201"))
        Assert.Equal("!040000", Answer("$016"))
        Assert.True(LampIsRed(135, 145))
        Assert.False(LampIsRed(135, 105))

        ' &H15 sets relays 0, 2 and 4, and clearing relay 4 leaves 05.
        Assert.Equal(">", Answer("@0115"))
        Assert.Equal("!150000", Answer("$016"))
        Assert.Equal(">", Answer("#011400"))
        Assert.Equal("!050000", Answer("$016"))
        Assert.True(LampIsRed(135, 105))
        Assert.False(LampIsRed(135, 185))
    End Sub

    <Fact>
    Public Sub Frames_ForAnotherAddressGetNoReply_UnknownCommandsGetQuestionMark()
        Assert.Equal("", Answer("$022"))
        ' Without the CR the frame fails its end-mark check, so it gets no reply.
        Assert.Equal("", frm.AnswerFrame("$012"))
        ' Relay 8 and data 20 fall outside the patterns, so these get "?01" and the outputs stay
        ' 00.
        Assert.Equal("?01", Answer("#011801"))
        Assert.Equal("?01", Answer("@0120"))
        Assert.Equal("?01", Answer("$01"))
        Assert.Equal("!000000", Answer("$016"))
    End Sub

    <Fact>
    Public Sub Clicks_ToggleTheDisplaysAndTheSwitchInput()
        ' While the switch is hidden its area ignores clicks, so the input stays 00.
        Click(26, 46)
        Assert.Equal("!000000", Answer("$016"))

        ' Area 1 shows the switch, whose lamp at (50,47) stays dark until the switch is turned on.
        Click(116, 448)
        Assert.True(Global._7065D_Simulated.My.MySettings.Default.DisplaySwitch)
        Assert.False(LampIsRed(50, 47))
        Click(26, 46)
        Assert.Equal("!000100", Answer("$016"))
        Assert.True(LampIsRed(50, 47))

        Click(94, 448)
        Assert.True(Global._7065D_Simulated.My.MySettings.Default.DisplayRS485)
        Click(72, 448)
        Assert.True(Global._7065D_Simulated.My.MySettings.Default.DisplayINIT)
        ' pHit keeps the last click.
        Assert.Equal(New Point(72, 448), pHit)
    End Sub

    <Fact>
    Public Sub About_ShowsTheAssemblyInformation()
        ' The texts come from the assembly information and the dialog's own labels.
        Using about As New frmAbout()
            about.Show()
            Assert.Equal("关于 I-7065D 模拟器", about.Text)
            Assert.Equal("版本 1.0.0.0", about.LabelVersion.Text)
            Assert.Equal("确定", about.OKButton.Text)
            about.Close()
        End Using
    End Sub

End Class
