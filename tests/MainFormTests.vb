' Each test starts the real MainForm against the VISA stand-in's instruments and clicks it as a
' user would.
Public Class MainFormTests
    Implements IDisposable

    ''' <summary>
    ''' The link tests build three of these names from the form's fields: GPIB address 5, address 5
    ''' with secondary 12, and the loopback TCPIP instrument inst0.
    ''' </summary>
    Private Const Instruments As String = "GPIB0::5::INSTR;GPIB0::5::12::INSTR;TCPIP::127.0.0.1::inst0::INSTR;" & LongUsb
    ' A USB instrument with a long serial number: 58 characters, so its *IDN? reply fills the
    ' 100-byte read buffer exactly.
    Private Const LongUsb As String = "USB0::0x0957::0x1796::MY521601180123456789012345678::INSTR"
    ''' <summary>
    ''' Kept in a field so that Dispose can close the form that Start built. xUnit makes a new
    ''' instance of this class for each test and disposes it afterwards.
    ''' </summary>
    Private form As MainForm

    Private Function Start(ByVal resources As String) As MainForm
        Environment.SetEnvironmentVariable("VISA_RESOURCES", resources)
        form = New MainForm()
        form.Show()
        Return form
    End Function

    ' Starts the form and links to GPIB address 5.
    Private Function Linked() As MainForm
        Start(Instruments)
        ' optRes2 is the GPIB choice, so address 5 opens GPIB0::5::INSTR, the name that the query
        ' tests look for in *IDN? replies.
        form.optRes2.PerformClick()
        form.combDev.Text = "5"
        form.cmdLinki.PerformClick()
        Return form
    End Function

    Private Sub Send(ByVal command As String)
        form.combCmd.Text = command
        form.cmdSend.PerformClick()
    End Sub

    Private Function DeviceButtons() As Button()
        ' These are the nine buttons that act on a linked instrument: all disabled before a link
        ' or after a failed one, and all enabled once linked.
        Return {form.cmdSend, form.cmdRead, form.cmdIDNtst, form.cmdCMDtst, form.cmdLock, form.cmdUnLock, form.cmdSDC, form.cmdDT, form.cmdSpoll}
    End Function

    ''' <summary>
    ''' Timer1 ticks run only while messages are pumped. The 10-second cap keeps a stalled loop from
    ''' hanging the run, so the caller's assertion fails instead.
    ''' </summary>
    Private Sub PumpUntil(ByVal done As Func(Of Boolean))
        Dim watch As Stopwatch = Stopwatch.StartNew()
        While Not done() AndAlso watch.ElapsedMilliseconds < 10000
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        End While
    End Sub

    ' The error line is shown and names the VISA status.
    Private Sub AssertErrorLine(ByVal status As String)
        Assert.True(form.txtError.Visible)
        Assert.StartsWith("*** Error: " & status, form.txtError.Text)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        form.Dispose()
    End Sub

    <Fact>
    Public Sub StartShowsRevisionCommandsAndOnlyLinkEnabled()
        Start(Instruments)
        Assert.Equal("Revised S10 07-17-2014", form.txtRev.Text)
        Assert.Equal({"*esr?", "*idn?", "*stb?"}, form.combCmd.Items.Cast(Of String)())
        Assert.True(form.cmdLinki.Enabled)
        Assert.All(DeviceButtons(), Sub(b) Assert.False(b.Enabled, b.Name))
    End Sub

    <Fact>
    Public Sub TcpipChoiceFillsAddressAndInstrumentNames()
        Start(Instruments)
        form.optRes1.PerformClick()
        Assert.Equal("192.168.0.254", form.txtIPAddr.Text)
        Assert.Equal({"inst0", "inst1"}, form.combInst.Items.Cast(Of String)())
    End Sub

    <Fact>
    Public Sub GpibChoiceListsAddressesOneToThirty()
        Start(Instruments)
        form.optRes2.PerformClick()
        Assert.Equal(Enumerable.Range(1, 30), form.combDev.Items.Cast(Of Integer)())
    End Sub

    <Fact>
    Public Sub VisaSearchListsEveryInstrument()
        Start("GPIB0::7::INSTR;ASRL1::INSTR;" & LongUsb)
        form.optRes3.PerformClick()
        Assert.Equal({"GPIB0::7::INSTR", "ASRL1::INSTR", LongUsb}, form.combVRsrc.Items.Cast(Of String)())
    End Sub

    <Fact>
    Public Sub VisaSearchWithNoMatchShowsError()
        Start("")
        form.optRes3.PerformClick()
        Assert.Empty(form.combVRsrc.Items)
        AssertErrorLine("VI_ERROR_RSRC_NFOUND")
    End Sub

    <Fact>
    Public Sub LinkOpensGpibPrimarySecondaryAndTcpip()
        Linked()
        Assert.Equal("Link created to instrument at 5", form.txtResults.Text)
        ' 512 must open primary 5 with secondary 12. The *IDN? reply carries the opened resource
        ' name, which shows this.
        form.combDev.Text = "512"
        form.cmdLinki.PerformClick()
        Send("*idn?")
        Assert.Contains("GPIB0::5::12::INSTR", form.txtResults.Text)
        form.optRes1.PerformClick()
        form.txtIPAddr.Text = "127.0.0.1"
        form.combInst.Text = "inst0"
        form.cmdLinki.PerformClick()
        Assert.Equal("Link created to instrument at inst0", form.txtResults.Text)
        Assert.NotEqual(0L, form.udlink)
        Assert.All(DeviceButtons(), Sub(b) Assert.True(b.Enabled, b.Name))
    End Sub

    <Fact>
    Public Sub FailedLinkShowsErrorAndDisablesDeviceButtons()
        Linked()
        ' Address 7 is not in the list, so viOpen fails. The link that was open before must not
        ' survive, so udlink returns to 0 and the buttons are disabled.
        form.combDev.Text = "7"
        form.cmdLinki.PerformClick()
        AssertErrorLine("VI_ERROR_RSRC_NFOUND")
        Assert.Equal(0L, form.udlink)
        Assert.All(DeviceButtons(), Sub(b) Assert.False(b.Enabled, b.Name))
    End Sub

    <Fact>
    Public Sub SendQueryReadsIdentityCommandEchoesAndEmptyBoxRefused()
        Linked()
        Send("*idn?")
        Assert.Equal("VISA stand-in,Simulated instrument GPIB0::5::INSTR,0,1.0", form.txtResults.Text)
        Send("*RST")
        Assert.Equal("Send String => *RST" & vbLf, form.txtResults.Text)
        Send("")
        Assert.Equal("Device command box empty, nothing sent to the device", form.txtResults.Text)
    End Sub

    <Fact>
    Public Sub ReadCutsAtTerminatorOrShowsAllWithByteCount()
        Linked()
        form.ckAutoQuery.CheckState = CheckState.Unchecked
        Send("*esr?")
        form.cmdRead.PerformClick()
        Assert.Equal("0", form.txtResults.Text)
        form.ckDispAll.CheckState = CheckState.Checked
        form.ckByteCnt.CheckState = CheckState.Checked
        Send("*esr?")
        form.cmdRead.PerformClick()
        ' The ESR reply is two bytes, "0" and LF. Showing everything marks the LF as <lf> and adds
        ' the count.
        Assert.Equal("0<lf>" & vbCrLf & "Byte count=  2", form.txtResults.Text)
        form.cmdRead.PerformClick()
        AssertErrorLine("VI_ERROR_TMO")
        ' A reply whose line end is the buffer's last byte.
        form.optRes3.PerformClick()
        form.combVRsrc.Text = LongUsb
        form.cmdLinki.PerformClick()
        Send("*idn?")
        form.cmdRead.PerformClick()
        Assert.Equal("VISA stand-in,Simulated instrument " & LongUsb & ",0,1.0<lf>" & vbCrLf & "Byte count=  100", form.txtResults.Text)
    End Sub

    <Fact>
    Public Sub LockShowsIndicatorAndUnlockHidesIt()
        Linked()
        form.cmdLock.PerformClick()
        Assert.True(form.lbliLock.Visible)
        form.cmdUnLock.PerformClick()
        Assert.False(form.lbliLock.Visible)
        Assert.Equal("Device 5 unlocked", form.txtResults.Text)
    End Sub

    <Fact>
    Public Sub AutoLockLocksAndUnlocksAroundSendAndRead()
        Linked()
        ' Each send now locks and unlocks around its I/O. No error line and a hidden indicator
        ' afterwards mean every lock was matched by an unlock.
        form.ckAutoLock.CheckState = CheckState.Checked
        Send("*idn?")
        Assert.False(form.txtError.Visible)
        Assert.False(form.lbliLock.Visible)
        Assert.Contains("GPIB0::5::INSTR", form.txtResults.Text)
        Send("*CLS")
        Assert.False(form.txtError.Visible)
        Assert.Equal("Device 5 unlocked", form.txtResults.Text)
    End Sub

    <Fact>
    Public Sub UnlockWithoutLockShowsError()
        Linked()
        form.cmdUnLock.PerformClick()
        AssertErrorLine("VI_ERROR_SESN_NLOCKED")
    End Sub

    <Fact>
    Public Sub DeviceClearDropsWaitingReply()
        Linked()
        form.ckAutoQuery.CheckState = CheckState.Unchecked
        Send("*idn?")
        form.cmdSDC.PerformClick()
        Assert.Equal("Device Clear sent to device 5", form.txtResults.Text)
        form.cmdRead.PerformClick()
        AssertErrorLine("VI_ERROR_TMO")
    End Sub

    <Fact>
    Public Sub TriggerReportsItWasSent()
        Linked()
        form.cmdDT.PerformClick()
        Assert.Equal("Device Trigger sent to device 5", form.txtResults.Text)
    End Sub

    <Fact>
    Public Sub SerialPollShowsMavOnlyWhileReplyWaits()
        Linked()
        form.ckAutoQuery.CheckState = CheckState.Unchecked
        Send("*idn?")
        ' The unread reply sets MAV, worth 16. After the read the queue is empty and the event
        ' status is still 0, so the poll gives 0.
        form.cmdSpoll.PerformClick()
        Assert.Equal("Serial poll response =>  16", form.txtResults.Text)
        form.cmdRead.PerformClick()
        form.cmdSpoll.PerformClick()
        Assert.Equal("Serial poll response =>  0", form.txtResults.Text)
    End Sub

    <Fact>
    Public Sub IdnLoopCountsUntilStopped()
        Linked()
        form.cmdIDNtst.PerformClick()
        ' LpCount counts the passes that Timer1 drives. Stopping the loop must disable the timer
        ' and reset the count to 0.
        PumpUntil(Function() form.LpCount >= 3)
        Assert.True(form.LpCount >= 3)
        Assert.Contains("GPIB0::5::INSTR", form.txtResults.Text)
        form.cmdIDNtstoff.PerformClick()
        Assert.False(form.Timer1.Enabled)
        Assert.Equal(0, form.LpCount)
    End Sub

    <Fact>
    Public Sub CommandLoopRefusesEmptyBoxThenCountsUntilStopped()
        Linked()
        form.cmdCMDtst.PerformClick()
        Assert.Equal("No command specified.  Enter a command before starting the Command Loop", form.txtResults.Text)
        Assert.False(form.Timer1.Enabled)
        form.combCmd.Text = "*stb?"
        form.cmdCMDtst.PerformClick()
        PumpUntil(Function() form.LpCount >= 3)
        Assert.True(form.LpCount >= 3)
        Assert.Equal("0", form.txtResults.Text)
        form.cmdCMDtstoff.PerformClick()
        Assert.False(form.Timer1.Enabled)
        Assert.Equal(0, form.LpCount)
    End Sub

End Class
