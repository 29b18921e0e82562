Imports System.Text


Friend Class MainForm

    Dim defrm As Long
    Dim strVisaErr As New System.Text.StringBuilder(100)
    Dim strMatch As New System.Text.StringBuilder
    Dim CmdStr As String

    'Flags and Variables used in Command Driver Routine
    Public udlink As Long
    Public NewLine
    Public Sendlock
    Public MsgSentFlg
    Public Device
    Public term As Integer
    Public IDNTestFlg
    Public CmdLoopFlag
    Public LpCount
    Public ResType As String
    Public HSType As String
    Public status As Long
    Public Flags As Long
    Dim Revdate As String = "07-17-2014"
    Public Errstr As String


    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Every later VISA call goes through this resource manager session. If it cannot be
        ' opened, setup is skipped and only the error is shown.
        Me.status = visa32.viOpenDefaultRM(defrm)
        If status < 0 Then


        Else
            'Set up User Defined Variables
            txtRev.Text = "Revised S10 " & Revdate
            cmdLinki.Enabled = True              'Enables Link Button
            cmdSend.Enabled = False              'Disables Send Commands
            cmdRead.Enabled = False              'Disables Read Commands
            cmdIDNtst.Enabled = False
            cmdIDNtstoff.Enabled = False
            cmdCMDtst.Enabled = False
            cmdCMDtstoff.Enabled = False
            cmdSDC.Enabled = False               'Enabled After a Link has been Created
            cmdSpoll.Enabled = False
            cmdLock.Enabled = False
            cmdUnLock.Enabled = False
            cmdDT.Enabled = False
            cmdExit.Enabled = True               'Enables Exit Button
            ckAutoLock.Enabled = False           'Disables Autolock checkbox
            ckCR.Enabled = False
            ckLF.Enabled = False
            ckAutoQuery.Checked = True           'Checks the Auto Read Checkbox
            ckByteCnt.Checked = False            'Unchecks the Byte Count Checkbox
            ckDispAll.Checked = False            'Unchecks the Display ALL Checkbox
            optRes1.Enabled = True
            optRes2.Enabled = True
            optRes3.Enabled = True
            lbliLock.Visible = False
            lblKeepAliveMsg.Visible = False
            NewLine = vbCrLf              'Builds the line break used for the Byte Count display
            txtError.Text = ""            'Clears the Error Field
            txtResults.Text = ""          'Clears the Device Response Field
            combCmd.Text = ""             'Clears the Device Command Field
            Device = ""                   'Selected USB Device Field: Set to Null String
            IDNTestFlg = 0
            CmdLoopFlag = 0
            lblCount.Visible = False
            txtCount.Visible = False
            LpCount = 0
            Timer1.Interval = 200
            txtResults.Enabled = True
            txtError.Enabled = False
            IDNTestFlg = 0
            'Add useful commands to Command field.
            combCmd.Items.Insert(0, "*esr?")
            combCmd.Items.Insert(1, "*idn?")
            combCmd.Items.Insert(2, "*stb?")
            'Expand size of error string.
            strVisaErr.Capacity = 100
            Exit Sub
        End If
        ' Reached only when viOpenDefaultRM fails.
        visa32.viStatusDesc(defrm, status, strVisaErr)
        Errstr = strVisaErr.ToString()
        Me.txtError.Text = "*** Error: " & Errstr & "VISA Error Message"
        txtError.Visible = True
        Beep()
    End Sub

    ''' <summary>
    ''' Each click fills the list anew.
    ''' </summary>
    Private Sub optRes1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles optRes1.Click
        'TCPIP

        Me.optRes2.Checked = False   'turn off GPIB button choice'
        Me.optRes3.Checked = False   'turn off VISA button choice'

        ResType = "TCPIP"             'Communicate using TCPIP'
        txtIPAddr.Text = "192.168.0.254"          'Default instrument IP address'
        combInst.Items.Clear()
        combInst.Items.Insert(0, "inst0")
        combInst.Items.Insert(1, "inst1")
        combInst.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Each click fills combDev anew with the 30 addresses.
    ''' </summary>
    Private Sub optRes2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles optRes2.Click
        'GPIB

        Me.optRes1.Checked = False   'turn off TCPIP button choice'
        Me.optRes3.Checked = False   'turn off VISA button choice'
        ResType = "GPIB"             'Communicate using the NI GPIB-USB-HS'
        Dim counter As Integer
        ' Lists GPIB primary addresses 1 to 30, where address n sits at index n - 1.
        combDev.Items.Clear()
        For counter = 1 To 30
            combDev.Items.Insert(counter - 1, counter)
        Next
        combDev.SelectedIndex = 3
        txtIPAddr.Text = ""          'Clear the IP address field'
        combInst.Items.Clear()
        combInst.Items.Insert(0, "")
        combInst.SelectedIndex = 0
    End Sub

    Private Sub optRes3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles optRes3.Click
        'ASRL*::INSTR: via USB-to-RS232 adapter

        Me.optRes1.Checked = False         'turn off TCPIP button choice'
        Me.optRes2.Checked = False         'turn off GPIB button choice'
        ResType = "VISA"             'Communicate using a VISA resource'
        Dim SearchStr As String         ' Search string to pass to the viFindRsrc funtion'
        Dim findlist As Long
        Dim retval As String
        Dim NUM As Integer
        Dim NxtCode As Integer
        SearchStr = "?*INSTR"        'find all recognized instruments.
        combVRsrc.Items.Clear()

        ' The blank StringBuilder gives viFindRsrc a buffer of 256 characters, VISA's longest
        ' resource name, to write the name into. The name ends at the first null character, which
        ' is cut off below.
        strMatch = New StringBuilder("                                                 ", 256)
        Me.status = visa32.viFindRsrc(defrm, SearchStr, findlist, NUM, strMatch)
        If status < 0 Then
            '  If the viFindRsrc() or the Connect USB Device command failed then we get an error statement.
        Else
            ' NUM is the total number of matches. The first match comes back from viFindRsrc
            ' itself, and the remaining NUM - 1 are fetched with viFindNext.
            If NUM = 0 Then                     '0 = no devices found
                combVRsrc.Text = "None Found"
            Else
                retval = strMatch.ToString           'Fill return string with device recieved by the viFindRsrc Command
                If InStr(retval, vbNullChar) <> 0 Then                   'Remove any character after the NullChar
                    retval = Microsoft.VisualBasic.Left(retval, InStr(retval, vbNullChar) - 1)
                End If
                combVRsrc.Items.Add(retval)
                For NxtCode = 1 To NUM - 1                          'Look for additional instruments if found.
                    strMatch = New StringBuilder("                                                 ", 256)
                    status = visa32.viFindNext(findlist, strMatch)  'Find more Devices that match the search criteria
                    If status < 0 Then
                        visa32.viClose(findlist)
                        GoTo ErrHandler                                 'If viFindNext() failed then we report the error.
                    End If
                    retval = strMatch.ToString                  'If there is a device found, then fill the return string
                    If InStr(retval, vbNullChar) <> 0 Then
                        retval = Microsoft.VisualBasic.Left(retval, InStr(retval, vbNullChar) - 1)
                    End If
                    combVRsrc.Items.Add(retval)         ' We add the device found to the combo box.
                Next
            End If
            ' The find list is a VISA session of its own and is closed once all matches are
            ' listed.
            visa32.viClose(findlist)               'Finally, we close the  Find List to end the search.
            If NUM > 0 Then combVRsrc.SelectedIndex = 0
            Exit Sub
        End If
ErrHandler:
        visa32.viStatusDesc(defrm, status, strVisaErr)
        Errstr = strVisaErr.ToString()
        Me.txtError.Text = "*** Error: " & Errstr & "VISA Error Message"
        txtError.Visible = True
        Beep()
    End Sub

    ''' <summary>
    ''' Only one instrument session is kept, in udlink, where 0 means no link. Every button that
    ''' talks to the device is disabled first and enabled again only after viOpen succeeds.
    ''' </summary>
    Private Sub cmdLinki_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLinki.Click

        Dim instrHandle As Integer
        Dim byte_count As Integer
        Dim ret As Integer
        Dim IPAddr As String
        Dim DevLen As Integer
        Dim SecAddr As String
        Dim enc As System.Text.UTF8Encoding = New System.Text.UTF8Encoding()

        'Clear Results and Error Fields'
        txtError.Visible = False
        cmdSend.Enabled = False          'Set Sending Commands Disabled'
        cmdRead.Enabled = False
        cmdIDNtst.Enabled = False
        cmdIDNtstoff.Enabled = False
        cmdCMDtst.Enabled = False
        cmdCMDtstoff.Enabled = False
        cmdLock.Enabled = False
        cmdUnLock.Enabled = False
        cmdSDC.Enabled = False
        cmdDT.Enabled = False
        cmdSpoll.Enabled = False
        ckCR.Enabled = False
        ckLF.Enabled = False
        ckAutoLock.Enabled = False
        ckAutoQuery.Enabled = False
        ckByteCnt.Enabled = False
        combCmd.Text = ""

        'Confirm if instrument is on-line
        If udlink <> 0 Then
            ' An open link is closed before a new one is opened, so switching instruments never
            ' leaves two sessions open.
            visa32.viClose(udlink)                       'Close the link if it is already open
            lbliLock.Visible = False
            udlink = 0
            ' and reset the lock to false
        End If

        'Set string to send open command'
        If ResType = "TCPIP" Then                   'For TCPIP Access 
            Device = Me.combInst.Text
            IPAddr = txtIPAddr.Text
            CmdStr = "TCPIP::" + IPAddr & "::" + Device + "::INSTR"           'TCPIP String
        ElseIf ResType = "GPIB" Then                'For GPIB Access 
            ' Text of one or two characters is taken as the primary address alone. Longer text is
            ' split so that its last two characters become the secondary address. For example, "5"
            ' gives "GPIB0::5::INSTR" and "512" gives "GPIB0::5::12::INSTR".
            DevLen = Len(combDev.Text)
            If DevLen <= 2 Then                               'Get Device ID
                Device = Me.combDev.Text
                CmdStr = "GPIB0::" + Device + "::INSTR"                           'GPIB-USB String
            Else                                          'Construct Token String     
                Device = Mid(combDev.Text, 1, DevLen - 2)
                SecAddr = Mid(combDev.Text, DevLen - 1, 2)
                CmdStr = "GPIB0::" + Device + "::" + SecAddr + "::INSTR"
            End If
        ElseIf ResType = "VISA" Then                'For VISA Access
            'Then VISA or ASRL Access              'Already have string for open command 
            CmdStr = combVRsrc.Text
            Device = combVRsrc.Text

        End If

        ' Any negative status is an error. The empty branch falls through to ErrHandler, which
        ' leaves udlink at 0 and the device buttons disabled.
        ret = visa32.viOpen(defrm, CmdStr, 0, 0, instrHandle)
        If ret < 0 Then

        Else
            ' All later VISA calls on the device use udlink, so it must hold the session that was
            ' just opened.
            udlink = instrHandle                  'udlink should be the same as instrHandle
            'Added 7-17-2014: the VISA driver makes the default baud rate a fixed 9600, this fixes that problem.
            If ResType = "VISA" And InStr(combVRsrc.Text, "ASRL") <> 0 Then
                If MessageBox.Show("Change default baud rate from 9600 to 115,200?", "Check Baud Rate", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                    ret = visa32.viSetAttribute(instrHandle, VI_ATTR_ASRL_BAUD, 115200)
                    If ret < 0 Then
                        GoTo ErrHandler
                    End If
                    txtResults.Text = "Link created to instrument at " & Device & "using 115,200 baud"
                Else
                    ret = visa32.viSetAttribute(instrHandle, VI_ATTR_ASRL_BAUD, 9600)
                    If ret < 0 Then
                        GoTo ErrHandler
                    End If
                    txtResults.Text = "Link created to instrument at " & Device & "using 9600 baud"
                End If
                Dim str As String = Chr(6) 'set pace code to 6 as this is what the board is set to (CR, LF)
                Dim byt() As Byte = enc.GetBytes(str)
                Dim strLen As Integer = Len(str)
                ret = visa32.viWrite(udlink, byt, strLen, byte_count)
                If ret < 0 Then GoTo ErrHandler
            Else
                txtResults.Text = "Link created to instrument at " & Device
            End If

            cmdSend.Enabled = True
            cmdRead.Enabled = True
            cmdIDNtst.Enabled = True
            cmdIDNtstoff.Enabled = False
            cmdCMDtst.Enabled = True
            cmdCMDtstoff.Enabled = False
            cmdLock.Enabled = True      'Set Lock & Unlock Commands Enabled
            cmdUnLock.Enabled = True
            cmdDT.Enabled = True          'Enable DT & SDC Commands after a link is established
            cmdSDC.Enabled = True
            cmdSpoll.Enabled = True       'Enable Serial Poll Button
            ckCR.Enabled = True
            ckLF.Enabled = True
            ckAutoLock.Enabled = True     'Enable Autolock Checkbox
            ckCR.CheckState = CheckState.Unchecked        'Set CR terminator option
            ckLF.CheckState = CheckState.Checked          'Set LF terminator option
            ckAutoLock.CheckState = CheckState.Unchecked  'Set Auto-loc to off
            ckAutoQuery.Enabled = True
            ckByteCnt.Enabled = True

            MsgSentFlg = 1

            Exit Sub
        End If
' Reached when viOpen fails or when a serial setup call fails. ret carries the failing status.
ErrHandler:
        '  If the viOpen() or a setup command failed then we get an error statement.
        visa32.viStatusDesc(defrm, ret, strVisaErr)
        Errstr = strVisaErr.ToString()
        Me.txtError.Text = "*** Error: " & Errstr & "VISA Error Message"
        txtError.Visible = True
        Beep()
        Exit Sub
    End Sub

    Private Sub cmdSend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSend.Click
        Dim strSend As String

        Dim encoding As System.Text.UTF8Encoding = New System.Text.UTF8Encoding()

        'Clear Results and Error Fields
        txtError.Visible = False

        'Lock the instrument
        If ckAutoLock.CheckState = CheckState.Checked Then
            Call Me.cmdLock_Click(cmdLock, New System.EventArgs())
        End If
        ' Sendlock is set even when auto-lock is off. ckAutoLock_Click then refuses to turn
        ' auto-lock on until an unlock or a failed loop clears it.
        Sendlock = 1

        'Set string to send command
        strSend = combCmd.Text          'Put command in combo string

        If strSend = "" Then
            Me.txtResults.Text = "Device command box empty, nothing sent to the device"
            Beep()
        Else
            ' CR is appended before LF, so with both boxes checked the command ends in CR LF.
            If ckCR.CheckState = CheckState.Checked Then
                strSend = strSend & vbCr
            End If
            If ckLF.CheckState = CheckState.Checked Then
                strSend = strSend & vbLf
            End If
            Dim byt() As Byte = encoding.GetBytes(strSend)
            Dim strLen As Integer, byt_cnt As Integer
            ' The length is counted in characters, so it equals the byte count of the UTF-8 array
            ' only for ASCII commands.
            strLen = Len(strSend)
            status = visa32.viWrite(udlink, byt, strLen, byt_cnt)
            If status < 0 Then
            Else
                MsgSentFlg = 1
                ' Any "?" anywhere in the command counts as a query. A query's reply is read at
                ' once, and the read routine does the unlocking.
                If ckAutoQuery.CheckState = CheckState.Checked And InStr(strSend, "?") <> 0 Then
                    Call cmdRead_Click(Me.cmdRead, New System.EventArgs())
                Else
                    txtResults.Text = "Send String => " & strSend
                    ' Only non-queries unlock here, because for queries cmdRead_Click has already
                    ' unlocked after reading.
                    If ckAutoLock.CheckState = CheckState.Checked And InStr(strSend, "?") = 0 Then
                        Call cmdUnLock_Click(Me.cmdUnLock, New System.EventArgs())          'Unlock the Instrument
                        Sendlock = 0
                    End If
                End If
                Exit Sub
            End If
            visa32.viStatusDesc(defrm, status, strVisaErr)
            Errstr = strVisaErr.ToString()
            Me.txtError.Text = "*** Error: " & Errstr & "VISA Error Message"
            txtError.Visible = True
            Beep()
        End If
    End Sub

    Private Sub cmdRead_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRead.Click
        Dim enc_utf8 As System.Text.UTF8Encoding = New System.Text.UTF8Encoding()
        Dim enc_ascii As System.Text.ASCIIEncoding = New System.Text.ASCIIEncoding()
        Dim byt() As Byte
        Dim strRead As String
        Dim TermPos As Short
        Dim num_read As Integer

        'Clear Results and Error Fields
        txtError.Visible = False

        'Lock the instrument
        If (ckAutoLock.CheckState = CheckState.Checked) And (Sendlock = 0) Then
            Call Me.cmdLock_Click(cmdLock, New System.EventArgs())
        End If
        Sendlock = 1

        Flags = 0

        byt = enc_utf8.GetBytes(Space(100))
        Dim byt_cnt As Integer = 100
        ' During loops the waiting message is skipped, so the result box is not overwritten on
        ' every tick.
        If CmdLoopFlag = 0 And IDNTestFlg = 0 Then
            txtResults.Text = "Device Read: Waiting for device response"
            txtResults.Refresh()
        End If
        ' On entry byt_cnt is the buffer size, 100, so at most 100 bytes are read per call.
        ' num_read receives the number actually read. The buffer was filled with spaces first, so
        ' the unread tail stays as spaces, and RTrim removes it below.
        status = visa32.viRead(udlink, byt, byt_cnt, num_read)
        If status < 0 Then
        Else
            MsgSentFlg = 1
            If ckAutoLock.CheckState = CheckState.Checked Then          'Unlock the instrument
                Call cmdUnLock_Click(Me.cmdUnLock, New System.EventArgs())
                Sendlock = 0
            End If
            strRead = enc_ascii.GetString(byt)
            ' Without Display All, the reply is cut at the first CR, or at the first LF if there
            ' is no CR. For example, "ABC" & vbCrLf followed by padding becomes "ABC".
            If ckDispAll.CheckState = CheckState.Unchecked Then
                '  We only want to display the string before the terminator  
                '  while sending queries to the scope.
                TermPos = InStr(strRead, vbCr)
                If TermPos <> 0 Then          'Check for CR
                    strRead = Microsoft.VisualBasic.Left(strRead, TermPos - 1)
                Else
                    TermPos = InStr(strRead, vbLf) 'Check for LF
                    If TermPos <> 0 Then
                        strRead = Microsoft.VisualBasic.Left(strRead, TermPos - 1)
                    End If
                End If
            Else
                ' With Display All, every CR and LF is replaced by a visible "<cr>" or "<lf>"
                ' marker. All CRs are handled before any LF.
                While InStr(strRead, vbCr) <> 0       'check for CR
                    TermPos = InStr(strRead, vbCr)
                    If TermPos = 1 Then
                        strRead = "<cr>" & Mid(strRead, 2)
                    Else
                        strRead = Mid(strRead, 1, TermPos - 1) & "<cr>" & Mid(strRead, TermPos + 1)
                    End If
                End While
                While InStr(strRead, vbLf) <> 0       'check for LF
                    TermPos = InStr(strRead, vbLf)
                    If TermPos = 1 Then
                        strRead = "<lf>" & Mid(strRead, 2)
                    Else
                        strRead = Mid(strRead, 1, TermPos - 1) & "<lf>" & Mid(strRead, TermPos + 1)
                    End If
                End While
            End If
            txtError.Visible = False
            txtResults.Text = RTrim(strRead)
            If ckByteCnt.CheckState = CheckState.Checked Then
                ' The count shown is the one returned by viRead, before any trimming or marker
                ' replacement.
                txtResults.Text = txtResults.Text + NewLine + "Byte count= " + Str(num_read)
            End If
            Exit Sub
        End If
        If ckAutoLock.CheckState = CheckState.Checked Then          'A failed read unlocks too
            visa32.viUnlock(udlink)
            lbliLock.Visible = False
            Sendlock = 0
        End If
        visa32.viStatusDesc(defrm, status, strVisaErr)
        Errstr = strVisaErr.ToString()
        Me.txtError.Text = "*** Error: " & Errstr & "VISA Error Message"
        txtError.Visible = True
        Beep()
    End Sub

    ''' <summary>
    ''' Takes an exclusive lock on the open session. The call waits up to LockTimeout, 30000 ms
    ''' (30 s), for another holder to release it.
    ''' </summary>
    Private Sub cmdLock_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLock.Click
        Dim LockType As Integer, LockTimeout As Integer
        Dim ACCESSKEY As String
        Dim acckey As System.Text.StringBuilder
        LockType = 1
        LockTimeout = 30000

        ACCESSKEY = "0"

        acckey = New StringBuilder(ACCESSKEY)
        status = visa32.viLock(udlink, LockType, LockTimeout, ACCESSKEY, acckey)
        If status < 0 Then
        Else
            txtError.Visible = False
            txtResults.Text = "Device " & Device & " locked"
            lbliLock.Visible = True           'Display Locked Instrument Button
            lbliLock.Refresh()
            ' Sendlock marks the session as locked, which keeps cmdRead_Click from locking it a
            ' second time.
            Sendlock = 1
            MsgSentFlg = 1

            Exit Sub
        End If
        visa32.viStatusDesc(defrm, status, strVisaErr)
        Errstr = strVisaErr.ToString()
        Me.txtError.Text = "*** Error: " & Errstr & "VISA Error Message"
        txtError.Visible = True
        Beep()
    End Sub

    Private Sub cmdUnLock_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdUnLock.Click

        status = visa32.viUnlock(udlink)
        If status < 0 Then
        Else
            txtError.Visible = False
            txtResults.Text = "Device " & Device & " unlocked"
            lbliLock.Visible = False
            Sendlock = 0
            MsgSentFlg = 1
            Exit Sub
        End If
        visa32.viStatusDesc(defrm, status, strVisaErr)
        Errstr = strVisaErr.ToString()
        Me.txtError.Text = "*** Error: " & Errstr & "VISA Error Message"
        txtError.Visible = True
        Beep()
    End Sub

    Private Sub cmdSDC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSDC.Click

        'Clear Results and Error Fields
        txtError.Visible = False
        combCmd.Text = ""
        txtResults.Text = ""

        ' A VISA device clear on the open session. The command and result boxes are cleared first.
        status = visa32.viClear(udlink)

        If status < 0 Then
        Else
            txtError.Visible = False
            txtResults.Text = "Device Clear sent to device " & Device
            MsgSentFlg = 1
            Exit Sub
        End If
        visa32.viStatusDesc(defrm, status, strVisaErr)
        Errstr = strVisaErr.ToString()
        Me.txtError.Text = "*** Error: " & Errstr & "VISA Error Message"
        txtError.Visible = True
        Beep()
    End Sub

    Private Sub cmdDT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDT.Click

        'Clear Results and Error Fields
        txtError.Visible = False
        combCmd.Text = ""
        txtResults.Text = ""

        ' Asserts a trigger using the default protocol for the interface.
        status = visa32.viAssertTrigger(udlink, VI_TRIG_PROT_DEFAULT)

        If status < 0 Then
        Else
            txtError.Visible = False
            txtResults.Text = "Device Trigger sent to device " & Device
            MsgSentFlg = 1
            Exit Sub
        End If
        visa32.viStatusDesc(defrm, status, strVisaErr)
        Errstr = strVisaErr.ToString()
        Me.txtError.Text = "*** Error: " & Errstr & "VISA Error Message"
        txtError.Visible = True
        Beep()
    End Sub

    Private Sub cmdSpoll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSpoll.Click
        Dim stb As Short

        'Clear Results and Error Fields
        txtError.Visible = False
        txtResults.Text = ""

        ' Reads the status byte, which is shown as a signed Short value.
        status = visa32.viReadSTB(udlink, stb)

        If status < 0 Then
        Else
            txtResults.Text = "Serial poll response => " & Str(stb)
            MsgSentFlg = 1
            Exit Sub
        End If
        visa32.viStatusDesc(defrm, status, strVisaErr)
        Errstr = strVisaErr.ToString()
        Me.txtError.Text = "*** Error: " & Errstr & "VISA Error Message"
        txtError.Visible = True
        Beep()
    End Sub

    ''' <summary>
    ''' combCmd only shows "*idn?". Each tick sends its own fixed "*IDN?" rather than the box text.
    ''' </summary>
    Private Sub cmdIDNtst_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdIDNtst.Click

        combCmd.Text = "*idn?"
        Timer1.Interval = 250
        Timer1.Enabled = True
        IDNTestFlg = 1
        cmdIDNtst.Enabled = False
        cmdIDNtstoff.Enabled = True
    End Sub

    Private Sub cmdIDNtstoff_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdIDNtstoff.Click

        IDNTestFlg = 0
        cmdIDNtst.Enabled = True
        cmdIDNtstoff.Enabled = False
        ' The timer stops and the counter resets only when neither loop is still running.
        If (CmdLoopFlag = 0 And IDNTestFlg = 0) Then
            txtCount.Visible = False
            lblCount.Visible = False
            LpCount = 0
            Timer1.Enabled = False
        End If

    End Sub

    Private Sub cmdCMDtst_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCMDtst.Click

        If Me.combCmd.Text = "" Then
            Beep()
            Me.txtResults.Text = "No command specified.  Enter a command before starting the Command Loop"
        Else
            ' The loop sends whatever is in combCmd at each tick, so editing the box while the
            ' loop runs changes the command sent.
            CmdLoopFlag = 1
            Timer1.Interval = 250
            Timer1.Enabled = True
            cmdCMDtst.Enabled = False
            cmdCMDtstoff.Enabled = True
        End If
    End Sub

    Private Sub cmdCMDtstoff_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCMDtstoff.Click

        CmdLoopFlag = 0
        cmdCMDtst.Enabled = True
        cmdCMDtstoff.Enabled = False
        ' Same rule as for the identity loop: the shared timer stops only when both flags are 0.
        If (CmdLoopFlag = 0 And IDNTestFlg = 0) Then
            txtCount.Visible = False
            lblCount.Visible = False
            LpCount = 0
            Timer1.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' The instrument session is closed before the resource manager that owns it. End stops the
    ''' process immediately, without the usual form closing events.
    ''' </summary>
    Private Sub cmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdExit.Click
        If udlink <> 0 Then
            visa32.viClose(udlink)          'Close any link that is open
            lbliLock.Visible = False          'Set the Lock indicator to off line
            udlink = 0
        End If
        visa32.viClose(defrm)                'Close the default resource manager
        End                                 'End the driver
    End Sub

    ''' <summary>
    ''' Unchecking leaves term at its last value. term changes only when a box is checked.
    ''' </summary>
    Private Sub ckCR_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ckCR.CheckedChanged
        If ckCR.CheckState = CheckState.Checked Then
            term = 13
        End If
    End Sub

    Private Sub ckLF_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ckLF.CheckedChanged
        If ckLF.CheckState = CheckState.Checked Then
            term = 10
        End If
    End Sub

    ''' <summary>
    ''' Runs only on user clicks, not when code sets CheckState. Auto-lock cannot be switched on
    ''' while Sendlock is 1. While auto-lock is on, the manual Lock and Unlock buttons are disabled.
    ''' </summary>
    Private Sub ckAutoLock_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ckAutoLock.Click
        If ckAutoLock.CheckState = CheckState.Checked Then
            If Sendlock = 1 Then
                ckAutoLock.CheckState = CheckState.Unchecked
            Else
                cmdLock.Enabled = False
                cmdUnLock.Enabled = False
            End If
        Else
            cmdLock.Enabled = True
            cmdUnLock.Enabled = True
        End If
    End Sub

    'Non-interupting timer routine to check instrument
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Dim enc_utf8 As System.Text.UTF8Encoding = New System.Text.UTF8Encoding()

        Dim num_write As Long
        Dim numbyte As Long
        Dim str As String
        Dim byt() As Byte

        ' The timer is stopped only when both loops are turned off. The error path below clears
        ' both flags but leaves the timer running, so later ticks leave here.
        If CmdLoopFlag = 0 And IDNTestFlg = 0 Then Exit Sub

        If IDNTestFlg = 1 Then
            '****Lock the instrument
            If ckAutoLock.CheckState = CheckState.Checked Then
                Call cmdLock_Click(cmdLock, New System.EventArgs())
                Sendlock = 1
            End If
            str = "*IDN?"

            If ckCR.CheckState = CheckState.Checked Then
                str = str & vbCr
            End If
            If ckLF.CheckState = CheckState.Checked Then
                str = str & vbLf
            End If
            byt = enc_utf8.GetBytes(str)
            numbyte = Len(str)
            status = visa32.viWrite(udlink, byt, numbyte, num_write)
            If status < 0 Then
                GoTo ErrHandler
            End If
            If CmdLoopFlag = 0 And IDNTestFlg = 0 Then
                txtResults.Text = "Device Read: Waiting for device response"
                txtResults.Refresh()
            End If
            txtError.Visible = False
            MsgSentFlg = 1
            ' "*IDN?" always contains "?", so this loop reads a reply on every tick whenever Auto
            ' Read is checked.
            If ckAutoQuery.CheckState = CheckState.Checked And InStr(str, "?") <> 0 Then
                Call cmdRead_Click(Me.cmdRead, New System.EventArgs())
            End If

        End If

        '*****ask the instrument to send the data...
        If CmdLoopFlag = 1 Then

            ' The box can be emptied while the loop runs. Each such tick beeps and sends nothing,
            ' but the counter still increments.
            If combCmd.Text = "" Then
                Beep()
                txtError.Text = "Command box empty"
                txtError.Visible = True
            Else
                If ckAutoLock.CheckState = CheckState.Checked Then
                    Call cmdLock_Click(cmdLock, New System.EventArgs())
                    Sendlock = 1
                End If
                txtError.Visible = False
                str = combCmd.Text

                If ckCR.CheckState = CheckState.Checked Then
                    str = str & vbCr
                End If
                If ckLF.CheckState = CheckState.Checked Then
                    str = str & vbLf
                End If
                byt = enc_utf8.GetBytes(str)
                numbyte = Len(str)
                Me.status = visa32.viWrite(udlink, byt, numbyte, num_write)
                If status < 0 Then
                    GoTo ErrHandler
                End If
                MsgSentFlg = 1
                If ckAutoQuery.CheckState = CheckState.Checked And InStr(str, "?") <> 0 Then
                    Call cmdRead_Click(Me.cmdRead, New System.EventArgs())
                End If
            End If
        End If
        'increment the counter
        txtCount.Visible = True
        lblCount.Visible = True
        ' The counter increments on every tick that passes the check above, including ticks where
        ' the command box was empty.
        LpCount = LpCount + 1
        txtCount.Text = LpCount
        Exit Sub

        '****If we are here then there was an error.
ErrHandler:
        visa32.viStatusDesc(defrm, status, strVisaErr)
        Errstr = strVisaErr.ToString()
        Me.txtError.Text = "*** Error: " & Errstr & "VISA Error Message"
        txtError.Visible = True
        Beep()
        If ckAutoLock.CheckState = CheckState.Checked Then
            Call cmdUnLock_Click(cmdUnLock, New System.EventArgs())
        End If
        Sendlock = 0
        IDNTestFlg = 0
        CmdLoopFlag = 0

    End Sub

    ''' <summary>
    ''' The help file is looked up in the current directory, which may differ from the program's
    ''' folder.
    ''' </summary>
    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        Dim strdir As String = CurDir()
        Dim strpath As String = "file://" & strdir & "\VISAkybd_Help.chm"
        Help.ShowHelp(Me, strpath)
    End Sub

    Private Sub ToolTip1_Popup(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PopupEventArgs) Handles ToolTip1.Popup

    End Sub

End Class
