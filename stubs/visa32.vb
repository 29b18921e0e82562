' Stand-in for the VISA library (visa32) and the instruments behind it. No VISA driver, bus or
' instrument is needed: each resource manager makes one simulated IEEE 488.2 instrument for each
' resource name in the setting VISA_RESOURCES (names separated by ";"), and every call below does
' the VISA layer's work in memory. Only the members that MainForm calls are here.

Public Module visa32

    Public Const VI_SUCCESS As Integer = 0
    Public Const VI_SUCCESS_MAX_CNT As Integer = &H3FFF0006
    Public Const VI_SUCCESS_NESTED_EXCLUSIVE As Integer = &H3FFF009A
    Public Const VI_ERROR_INV_OBJECT As Integer = &HBFFF000E
    Public Const VI_ERROR_RSRC_NFOUND As Integer = &HBFFF0011
    Public Const VI_ERROR_TMO As Integer = &HBFFF0015
    Public Const VI_ERROR_NSUP_ATTR As Integer = &HBFFF001D
    Public Const VI_ERROR_SESN_NLOCKED As Integer = &HBFFF009C

    Public Const VI_ATTR_ASRL_BAUD As Integer = &H3FFF0021
    Public Const VI_TRIG_PROT_DEFAULT As Short = 0

    ' The event status register's command-error bit, and the status byte's MAV and ESB bits.
    Private Const ESR_COMMAND_ERROR As Integer = 32
    Private Const STB_MAV As Short = 16
    Private Const STB_ESB As Short = 32

    Private Class Instrument
        Public Name As String
        Public Replies As New List(Of Byte())
        Public EventStatus As Integer
    End Class

    ' One open session: a resource manager (Instruments set), a find list (Found set) or an
    ' instrument session (Target set).
    Private Class Session
        Public Instruments As List(Of Instrument)
        Public Found As Queue(Of String)
        Public Target As Instrument
        Public LockCount As Integer
    End Class

    Private ReadOnly Sessions As New Dictionary(Of Integer, Session)
    Private NextHandle As Integer = 1

    Private Function AddSession(ByVal sesn As Session) As Integer
        Dim handle As Integer = NextHandle
        NextHandle += 1
        Sessions(handle) = sesn
        Return handle
    End Function

    ' The instrument session vi, or Nothing when vi is not an open instrument session.
    Private Function InstrumentSession(ByVal vi As Integer) As Session
        Dim sesn As Session = Nothing
        If Sessions.TryGetValue(vi, sesn) AndAlso sesn.Target IsNot Nothing Then Return sesn
        Return Nothing
    End Function

    Private Function ResourceManager(ByVal vi As Integer) As Session
        Dim sesn As Session = Nothing
        If Sessions.TryGetValue(vi, sesn) AndAlso sesn.Instruments IsNot Nothing Then Return sesn
        Return Nothing
    End Function

    ' desc stands for the caller's native buffer, which holds desc.Capacity characters: text past
    ' that is cut off here, where the real library would write beyond the buffer.
    Private Sub SetText(ByVal desc As StringBuilder, ByVal text As String)
        Dim room As Integer = desc.Capacity
        desc.Length = 0
        desc.Append(text, 0, Math.Min(text.Length, room))
    End Sub

    Public Function viOpenDefaultRM(ByRef sesn As Integer) As Integer
        Dim manager As New Session With {.Instruments = New List(Of Instrument)}
        Dim names As String = Environment.GetEnvironmentVariable("VISA_RESOURCES")
        If names IsNot Nothing Then
            For Each name As String In names.Split(";"c)
                If name.Trim() <> "" Then manager.Instruments.Add(New Instrument With {.Name = name.Trim()})
            Next
        End If
        sesn = AddSession(manager)
        Return VI_SUCCESS
    End Function

    ' VISA's expression: "?" is any one character and "*" repeats the character before it.
    Public Function viFindRsrc(ByVal sesn As Integer, ByVal expr As String, ByRef findList As Integer, ByRef retcnt As Integer, ByVal desc As StringBuilder) As Integer
        Dim manager As Session = ResourceManager(sesn)
        If manager Is Nothing Then Return VI_ERROR_INV_OBJECT
        Dim pattern As New StringBuilder("^")
        For Each c As Char In expr
            If c = "?"c Then
                pattern.Append(".")
            ElseIf c = "*"c Then
                pattern.Append("*")
            Else
                ' Every other character is escaped and matched as itself, so VISA's other
                ' operators, such as "+", "[...]", "|" and parentheses, do nothing special here,
                ' while the VISA library treats them as operators.
                pattern.Append(System.Text.RegularExpressions.Regex.Escape(c))
            End If
        Next
        pattern.Append("$")
        Dim found As New Queue(Of String)
        For Each instr As Instrument In manager.Instruments
            If System.Text.RegularExpressions.Regex.IsMatch(instr.Name, pattern.ToString(), System.Text.RegularExpressions.RegexOptions.IgnoreCase) Then found.Enqueue(instr.Name)
        Next
        retcnt = found.Count
        If found.Count = 0 Then Return VI_ERROR_RSRC_NFOUND
        SetText(desc, found.Dequeue())
        findList = AddSession(New Session With {.Found = found})
        Return VI_SUCCESS
    End Function

    Public Function viFindNext(ByVal findList As Integer, ByVal desc As StringBuilder) As Integer
        Dim sesn As Session = Nothing
        If Not Sessions.TryGetValue(findList, sesn) OrElse sesn.Found Is Nothing Then Return VI_ERROR_INV_OBJECT
        If sesn.Found.Count = 0 Then Return VI_ERROR_RSRC_NFOUND
        SetText(desc, sesn.Found.Dequeue())
        Return VI_SUCCESS
    End Function

    Public Function viOpen(ByVal sesn As Integer, ByVal viDesc As String, ByVal mode As Integer, ByVal timeout As Integer, ByRef vi As Integer) As Integer
        Dim manager As Session = ResourceManager(sesn)
        If manager Is Nothing Then Return VI_ERROR_INV_OBJECT
        ' Only a name equal to viDesc, apart from case, opens a session here. The VISA library
        ' also accepts equivalent forms, such as a name without its board number, and it acts on
        ' mode and timeout, which this stub ignores.
        Dim target As Instrument = manager.Instruments.Find(Function(i) String.Equals(i.Name, viDesc, StringComparison.OrdinalIgnoreCase))
        If target Is Nothing Then Return VI_ERROR_RSRC_NFOUND
        vi = AddSession(New Session With {.Target = target})
        Return VI_SUCCESS
    End Function

    Public Function viClose(ByVal vi As Integer) As Integer
        ' Only this handle is removed. Closing a resource manager here leaves the sessions opened
        ' through it open, whereas the VISA library closes them too.
        If Not Sessions.Remove(vi) Then Return VI_ERROR_INV_OBJECT
        Return VI_SUCCESS
    End Function

    Public Function viSetAttribute(ByVal vi As Integer, ByVal attrName As Integer, ByVal attrValue As Integer) As Integer
        Dim sesn As Session = InstrumentSession(vi)
        If sesn Is Nothing Then Return VI_ERROR_INV_OBJECT
        ' The baud rate is accepted but not stored, and every other attribute is refused, while
        ' the VISA library supports many attributes.
        If attrName <> VI_ATTR_ASRL_BAUD OrElse Not sesn.Target.Name.StartsWith("ASRL", StringComparison.OrdinalIgnoreCase) Then Return VI_ERROR_NSUP_ATTR
        Return VI_SUCCESS
    End Function

    Public Function viLock(ByVal vi As Integer, ByVal lockType As Integer, ByVal timeout As Integer, ByVal requestedKey As String, ByVal accessKey As StringBuilder) As Integer
        Dim sesn As Session = InstrumentSession(vi)
        If sesn Is Nothing Then Return VI_ERROR_INV_OBJECT
        ' lockType, timeout and requestedKey are ignored and accessKey is left untouched. So every
        ' lock counts as exclusive and another session's lock never blocks this one, unlike the
        ' VISA library.
        sesn.LockCount += 1
        If sesn.LockCount > 1 Then Return VI_SUCCESS_NESTED_EXCLUSIVE
        Return VI_SUCCESS
    End Function

    Public Function viUnlock(ByVal vi As Integer) As Integer
        Dim sesn As Session = InstrumentSession(vi)
        If sesn Is Nothing Then Return VI_ERROR_INV_OBJECT
        If sesn.LockCount = 0 Then Return VI_ERROR_SESN_NLOCKED
        sesn.LockCount -= 1
        If sesn.LockCount > 0 Then Return VI_SUCCESS_NESTED_EXCLUSIVE
        Return VI_SUCCESS
    End Function

    ' Hands the instrument one message. Its common queries queue a reply ending in LF; any
    ' other message is a command it does not know.
    Public Function viWrite(ByVal vi As Integer, ByVal buf() As Byte, ByVal count As Integer, ByRef retCount As Integer) As Integer
        Dim sesn As Session = InstrumentSession(vi)
        If sesn Is Nothing Then Return VI_ERROR_INV_OBJECT
        Dim instr As Instrument = sesn.Target
        retCount = Math.Min(count, buf.Length)
        Dim message As String = Encoding.ASCII.GetString(buf, 0, retCount).TrimEnd(ChrW(13), ChrW(10))
        If Not message.Any(Function(c) c > " "c AndAlso c < ChrW(127)) Then Return VI_SUCCESS
        Dim reply As String = Nothing
        Select Case message.ToUpperInvariant()
            Case "*IDN?"
                reply = "VISA stand-in,Simulated instrument " & instr.Name & ",0,1.0"
            Case "*ESR?"
                reply = CStr(instr.EventStatus)
                instr.EventStatus = 0
            Case "*STB?"
                reply = CStr(StatusByte(instr))
            Case Else
                instr.EventStatus = instr.EventStatus Or ESR_COMMAND_ERROR
        End Select
        If reply IsNot Nothing Then instr.Replies.Add(Encoding.ASCII.GetBytes(reply & vbLf))
        Return VI_SUCCESS
    End Function

    Public Function viRead(ByVal vi As Integer, ByVal buf() As Byte, ByVal count As Integer, ByRef retCount As Integer) As Integer
        Dim sesn As Session = InstrumentSession(vi)
        If sesn Is Nothing Then Return VI_ERROR_INV_OBJECT
        retCount = 0
        Dim replies As List(Of Byte()) = sesn.Target.Replies
        ' With no reply queued, this returns the timeout at once instead of waiting out the
        ' session's timeout as the VISA library does.
        If replies.Count = 0 Then Return VI_ERROR_TMO
        Dim reply As Byte() = replies(0)
        retCount = Math.Min(Math.Min(count, buf.Length), reply.Length)
        Array.Copy(reply, buf, retCount)
        If retCount < reply.Length Then
            ' The rest of the reply waits for the next read.
            replies(0) = reply.Skip(retCount).ToArray()
            Return VI_SUCCESS_MAX_CNT
        End If
        replies.RemoveAt(0)
        Return VI_SUCCESS
    End Function

    Public Function viClear(ByVal vi As Integer) As Integer
        Dim sesn As Session = InstrumentSession(vi)
        If sesn Is Nothing Then Return VI_ERROR_INV_OBJECT
        sesn.Target.Replies.Clear()
        Return VI_SUCCESS
    End Function

    Public Function viAssertTrigger(ByVal vi As Integer, ByVal protocol As Short) As Integer
        ' The protocol is ignored and nothing reaches the instrument; only the handle is checked.
        If InstrumentSession(vi) Is Nothing Then Return VI_ERROR_INV_OBJECT
        Return VI_SUCCESS
    End Function

    Private Function StatusByte(ByVal instr As Instrument) As Short
        Dim stb As Short = 0
        If instr.Replies.Count > 0 Then stb = stb Or STB_MAV
        If instr.EventStatus <> 0 Then stb = stb Or STB_ESB
        Return stb
    End Function

    Public Function viReadSTB(ByVal vi As Integer, ByRef status As Short) As Integer
        Dim sesn As Session = InstrumentSession(vi)
        If sesn Is Nothing Then Return VI_ERROR_INV_OBJECT
        status = StatusByte(sesn.Target)
        Return VI_SUCCESS
    End Function

    Public Function viStatusDesc(ByVal vi As Integer, ByVal status As Integer, ByVal desc As StringBuilder) As Integer
        If Not Sessions.ContainsKey(vi) Then Return VI_ERROR_INV_OBJECT
        Select Case status
            Case VI_SUCCESS
                SetText(desc, "VI_SUCCESS: Operation completed successfully. ")
            Case VI_SUCCESS_MAX_CNT
                SetText(desc, "VI_SUCCESS_MAX_CNT: The count asked for was read; more data may wait. ")
            Case VI_SUCCESS_NESTED_EXCLUSIVE
                SetText(desc, "VI_SUCCESS_NESTED_EXCLUSIVE: The session holds more than one exclusive lock. ")
            Case VI_ERROR_INV_OBJECT
                SetText(desc, "VI_ERROR_INV_OBJECT: The given session or object reference is invalid. ")
            Case VI_ERROR_RSRC_NFOUND
                SetText(desc, "VI_ERROR_RSRC_NFOUND: The resource is not present in the system. ")
            Case VI_ERROR_TMO
                SetText(desc, "VI_ERROR_TMO: Timeout expired before operation completed. ")
            Case VI_ERROR_NSUP_ATTR
                SetText(desc, "VI_ERROR_NSUP_ATTR: The attribute is not supported by this resource. ")
            Case VI_ERROR_SESN_NLOCKED
                SetText(desc, "VI_ERROR_SESN_NLOCKED: The session does not hold a lock on the resource. ")
            Case Else
                SetText(desc, "Unknown VISA status code " & status & ". ")
        End Select
        Return VI_SUCCESS
    End Function

End Module
