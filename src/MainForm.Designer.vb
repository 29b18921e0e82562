<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MainForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainForm))
        Me.txtError = New System.Windows.Forms.TextBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.combVRsrc = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.combDev = New System.Windows.Forms.ComboBox()
        Me.cmdLinki = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.combInst = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtIPAddr = New System.Windows.Forms.TextBox()
        Me.optRes3 = New System.Windows.Forms.RadioButton()
        Me.optRes2 = New System.Windows.Forms.RadioButton()
        Me.optRes1 = New System.Windows.Forms.RadioButton()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.cmdSend = New System.Windows.Forms.Button()
        Me.combCmd = New System.Windows.Forms.ComboBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.cmdRead = New System.Windows.Forms.Button()
        Me.txtResults = New System.Windows.Forms.TextBox()
        Me.ckDispAll = New System.Windows.Forms.CheckBox()
        Me.ckByteCnt = New System.Windows.Forms.CheckBox()
        Me.ckAutoQuery = New System.Windows.Forms.CheckBox()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.ckLF = New System.Windows.Forms.CheckBox()
        Me.ckCR = New System.Windows.Forms.CheckBox()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.cmdSpoll = New System.Windows.Forms.Button()
        Me.cmdDT = New System.Windows.Forms.Button()
        Me.cmdSDC = New System.Windows.Forms.Button()
        Me.cmdUnLock = New System.Windows.Forms.Button()
        Me.cmdLock = New System.Windows.Forms.Button()
        Me.ckAutoLock = New System.Windows.Forms.CheckBox()
        Me.cmdExit = New System.Windows.Forms.Button()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.cmdIDNtstoff = New System.Windows.Forms.Button()
        Me.cmdIDNtst = New System.Windows.Forms.Button()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.cmdCMDtstoff = New System.Windows.Forms.Button()
        Me.cmdCMDtst = New System.Windows.Forms.Button()
        Me.txtCount = New System.Windows.Forms.TextBox()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.lblCount = New System.Windows.Forms.Label()
        Me.lbliLock = New System.Windows.Forms.Label()
        Me.lblKeepAliveMsg = New System.Windows.Forms.Label()
        Me.txtRev = New System.Windows.Forms.TextBox()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.SerialPort1 = New System.IO.Ports.SerialPort(Me.components)
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'txtError
        '
        resources.ApplyResources(Me.txtError, "txtError")
        Me.txtError.Name = "txtError"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.combVRsrc)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.combDev)
        Me.GroupBox1.Controls.Add(Me.cmdLinki)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.combInst)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.txtIPAddr)
        Me.GroupBox1.Controls.Add(Me.optRes3)
        Me.GroupBox1.Controls.Add(Me.optRes2)
        Me.GroupBox1.Controls.Add(Me.optRes1)
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'combVRsrc
        '
        Me.combVRsrc.FormattingEnabled = True
        resources.ApplyResources(Me.combVRsrc, "combVRsrc")
        Me.combVRsrc.Name = "combVRsrc"
        Me.ToolTip1.SetToolTip(Me.combVRsrc, resources.GetString("combVRsrc.ToolTip"))
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'combDev
        '
        Me.combDev.FormattingEnabled = True
        resources.ApplyResources(Me.combDev, "combDev")
        Me.combDev.Name = "combDev"
        '
        'cmdLinki
        '
        resources.ApplyResources(Me.cmdLinki, "cmdLinki")
        Me.cmdLinki.Name = "cmdLinki"
        Me.ToolTip1.SetToolTip(Me.cmdLinki, resources.GetString("cmdLinki.ToolTip"))
        Me.cmdLinki.UseVisualStyleBackColor = True
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'combInst
        '
        Me.combInst.FormattingEnabled = True
        resources.ApplyResources(Me.combInst, "combInst")
        Me.combInst.Name = "combInst"
        Me.ToolTip1.SetToolTip(Me.combInst, resources.GetString("combInst.ToolTip"))
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'txtIPAddr
        '
        resources.ApplyResources(Me.txtIPAddr, "txtIPAddr")
        Me.txtIPAddr.Name = "txtIPAddr"
        '
        'optRes3
        '
        resources.ApplyResources(Me.optRes3, "optRes3")
        Me.optRes3.Name = "optRes3"
        Me.optRes3.TabStop = True
        Me.optRes3.UseVisualStyleBackColor = True
        '
        'optRes2
        '
        resources.ApplyResources(Me.optRes2, "optRes2")
        Me.optRes2.Name = "optRes2"
        Me.optRes2.TabStop = True
        Me.optRes2.UseVisualStyleBackColor = True
        '
        'optRes1
        '
        resources.ApplyResources(Me.optRes1, "optRes1")
        Me.optRes1.Name = "optRes1"
        Me.optRes1.TabStop = True
        Me.optRes1.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.cmdSend)
        Me.GroupBox2.Controls.Add(Me.combCmd)
        resources.ApplyResources(Me.GroupBox2, "GroupBox2")
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.TabStop = False
        '
        'cmdSend
        '
        resources.ApplyResources(Me.cmdSend, "cmdSend")
        Me.cmdSend.Name = "cmdSend"
        Me.ToolTip1.SetToolTip(Me.cmdSend, resources.GetString("cmdSend.ToolTip"))
        Me.cmdSend.UseVisualStyleBackColor = True
        '
        'combCmd
        '
        Me.combCmd.FormattingEnabled = True
        resources.ApplyResources(Me.combCmd, "combCmd")
        Me.combCmd.Name = "combCmd"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.cmdRead)
        Me.GroupBox3.Controls.Add(Me.txtResults)
        Me.GroupBox3.Controls.Add(Me.ckDispAll)
        Me.GroupBox3.Controls.Add(Me.ckByteCnt)
        Me.GroupBox3.Controls.Add(Me.ckAutoQuery)
        resources.ApplyResources(Me.GroupBox3, "GroupBox3")
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.TabStop = False
        '
        'cmdRead
        '
        resources.ApplyResources(Me.cmdRead, "cmdRead")
        Me.cmdRead.Name = "cmdRead"
        Me.ToolTip1.SetToolTip(Me.cmdRead, resources.GetString("cmdRead.ToolTip"))
        Me.cmdRead.UseVisualStyleBackColor = True
        '
        'txtResults
        '
        Me.txtResults.AcceptsReturn = True
        Me.txtResults.BackColor = System.Drawing.SystemColors.Window
        Me.txtResults.Cursor = System.Windows.Forms.Cursors.IBeam
        resources.ApplyResources(Me.txtResults, "txtResults")
        Me.txtResults.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtResults.Name = "txtResults"
        '
        'ckDispAll
        '
        resources.ApplyResources(Me.ckDispAll, "ckDispAll")
        Me.ckDispAll.Name = "ckDispAll"
        Me.ToolTip1.SetToolTip(Me.ckDispAll, resources.GetString("ckDispAll.ToolTip"))
        Me.ckDispAll.UseVisualStyleBackColor = True
        '
        'ckByteCnt
        '
        resources.ApplyResources(Me.ckByteCnt, "ckByteCnt")
        Me.ckByteCnt.Name = "ckByteCnt"
        Me.ToolTip1.SetToolTip(Me.ckByteCnt, resources.GetString("ckByteCnt.ToolTip"))
        Me.ckByteCnt.UseVisualStyleBackColor = True
        '
        'ckAutoQuery
        '
        resources.ApplyResources(Me.ckAutoQuery, "ckAutoQuery")
        Me.ckAutoQuery.Name = "ckAutoQuery"
        Me.ckAutoQuery.UseVisualStyleBackColor = True
        '
        'cmdHelp
        '
        resources.ApplyResources(Me.cmdHelp, "cmdHelp")
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.ckLF)
        Me.GroupBox4.Controls.Add(Me.ckCR)
        resources.ApplyResources(Me.GroupBox4, "GroupBox4")
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.TabStop = False
        '
        'ckLF
        '
        resources.ApplyResources(Me.ckLF, "ckLF")
        Me.ckLF.Name = "ckLF"
        Me.ckLF.UseVisualStyleBackColor = True
        '
        'ckCR
        '
        resources.ApplyResources(Me.ckCR, "ckCR")
        Me.ckCR.Name = "ckCR"
        Me.ckCR.UseVisualStyleBackColor = True
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.cmdSpoll)
        Me.GroupBox5.Controls.Add(Me.cmdDT)
        Me.GroupBox5.Controls.Add(Me.cmdSDC)
        Me.GroupBox5.Controls.Add(Me.cmdUnLock)
        Me.GroupBox5.Controls.Add(Me.cmdLock)
        Me.GroupBox5.Controls.Add(Me.ckAutoLock)
        resources.ApplyResources(Me.GroupBox5, "GroupBox5")
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.TabStop = False
        '
        'cmdSpoll
        '
        resources.ApplyResources(Me.cmdSpoll, "cmdSpoll")
        Me.cmdSpoll.Name = "cmdSpoll"
        Me.ToolTip1.SetToolTip(Me.cmdSpoll, resources.GetString("cmdSpoll.ToolTip"))
        Me.cmdSpoll.UseVisualStyleBackColor = True
        '
        'cmdDT
        '
        resources.ApplyResources(Me.cmdDT, "cmdDT")
        Me.cmdDT.Name = "cmdDT"
        Me.ToolTip1.SetToolTip(Me.cmdDT, resources.GetString("cmdDT.ToolTip"))
        Me.cmdDT.UseVisualStyleBackColor = True
        '
        'cmdSDC
        '
        resources.ApplyResources(Me.cmdSDC, "cmdSDC")
        Me.cmdSDC.Name = "cmdSDC"
        Me.ToolTip1.SetToolTip(Me.cmdSDC, resources.GetString("cmdSDC.ToolTip"))
        Me.cmdSDC.UseVisualStyleBackColor = True
        '
        'cmdUnLock
        '
        resources.ApplyResources(Me.cmdUnLock, "cmdUnLock")
        Me.cmdUnLock.Name = "cmdUnLock"
        Me.ToolTip1.SetToolTip(Me.cmdUnLock, resources.GetString("cmdUnLock.ToolTip"))
        Me.cmdUnLock.UseVisualStyleBackColor = True
        '
        'cmdLock
        '
        resources.ApplyResources(Me.cmdLock, "cmdLock")
        Me.cmdLock.Name = "cmdLock"
        Me.ToolTip1.SetToolTip(Me.cmdLock, resources.GetString("cmdLock.ToolTip"))
        Me.cmdLock.UseVisualStyleBackColor = True
        '
        'ckAutoLock
        '
        resources.ApplyResources(Me.ckAutoLock, "ckAutoLock")
        Me.ckAutoLock.Name = "ckAutoLock"
        Me.ckAutoLock.UseVisualStyleBackColor = True
        '
        'cmdExit
        '
        resources.ApplyResources(Me.cmdExit, "cmdExit")
        Me.cmdExit.Name = "cmdExit"
        Me.ToolTip1.SetToolTip(Me.cmdExit, resources.GetString("cmdExit.ToolTip"))
        Me.cmdExit.UseVisualStyleBackColor = True
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.cmdIDNtstoff)
        Me.GroupBox6.Controls.Add(Me.cmdIDNtst)
        resources.ApplyResources(Me.GroupBox6, "GroupBox6")
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.TabStop = False
        '
        'cmdIDNtstoff
        '
        resources.ApplyResources(Me.cmdIDNtstoff, "cmdIDNtstoff")
        Me.cmdIDNtstoff.Name = "cmdIDNtstoff"
        Me.cmdIDNtstoff.UseVisualStyleBackColor = True
        '
        'cmdIDNtst
        '
        resources.ApplyResources(Me.cmdIDNtst, "cmdIDNtst")
        Me.cmdIDNtst.Name = "cmdIDNtst"
        Me.ToolTip1.SetToolTip(Me.cmdIDNtst, resources.GetString("cmdIDNtst.ToolTip"))
        Me.cmdIDNtst.UseVisualStyleBackColor = True
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.cmdCMDtstoff)
        Me.GroupBox7.Controls.Add(Me.cmdCMDtst)
        resources.ApplyResources(Me.GroupBox7, "GroupBox7")
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.TabStop = False
        '
        'cmdCMDtstoff
        '
        resources.ApplyResources(Me.cmdCMDtstoff, "cmdCMDtstoff")
        Me.cmdCMDtstoff.Name = "cmdCMDtstoff"
        Me.cmdCMDtstoff.UseVisualStyleBackColor = True
        '
        'cmdCMDtst
        '
        resources.ApplyResources(Me.cmdCMDtst, "cmdCMDtst")
        Me.cmdCMDtst.Name = "cmdCMDtst"
        Me.ToolTip1.SetToolTip(Me.cmdCMDtst, resources.GetString("cmdCMDtst.ToolTip"))
        Me.cmdCMDtst.UseVisualStyleBackColor = True
        '
        'txtCount
        '
        resources.ApplyResources(Me.txtCount, "txtCount")
        Me.txtCount.Name = "txtCount"
        '
        'PictureBox1
        '
        resources.ApplyResources(Me.PictureBox1, "PictureBox1")
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.TabStop = False
        '
        'lblTitle
        '
        resources.ApplyResources(Me.lblTitle, "lblTitle")
        Me.lblTitle.Name = "lblTitle"
        '
        'lblCount
        '
        resources.ApplyResources(Me.lblCount, "lblCount")
        Me.lblCount.Name = "lblCount"
        '
        'lbliLock
        '
        Me.lbliLock.BackColor = System.Drawing.Color.Red
        resources.ApplyResources(Me.lbliLock, "lbliLock")
        Me.lbliLock.Name = "lbliLock"
        '
        'lblKeepAliveMsg
        '
        Me.lblKeepAliveMsg.BackColor = System.Drawing.SystemColors.Desktop
        resources.ApplyResources(Me.lblKeepAliveMsg, "lblKeepAliveMsg")
        Me.lblKeepAliveMsg.Name = "lblKeepAliveMsg"
        '
        'txtRev
        '
        Me.txtRev.BackColor = System.Drawing.SystemColors.Menu
        Me.txtRev.BorderStyle = System.Windows.Forms.BorderStyle.None
        resources.ApplyResources(Me.txtRev, "txtRev")
        Me.txtRev.Name = "txtRev"
        '
        'MainForm
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.txtRev)
        Me.Controls.Add(Me.lblKeepAliveMsg)
        Me.Controls.Add(Me.lbliLock)
        Me.Controls.Add(Me.lblCount)
        Me.Controls.Add(Me.lblTitle)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.txtCount)
        Me.Controls.Add(Me.GroupBox7)
        Me.Controls.Add(Me.GroupBox6)
        Me.Controls.Add(Me.cmdExit)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.txtError)
        Me.Name = "MainForm"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox7.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtError As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents combInst As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtIPAddr As System.Windows.Forms.TextBox
    Friend WithEvents optRes3 As System.Windows.Forms.RadioButton
    Friend WithEvents optRes2 As System.Windows.Forms.RadioButton
    Friend WithEvents optRes1 As System.Windows.Forms.RadioButton
    Friend WithEvents cmdLinki As System.Windows.Forms.Button
    Friend WithEvents combVRsrc As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents combDev As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents combCmd As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents ckDispAll As System.Windows.Forms.CheckBox
    Friend WithEvents ckByteCnt As System.Windows.Forms.CheckBox
    Friend WithEvents ckAutoQuery As System.Windows.Forms.CheckBox
    Friend WithEvents cmdRead As System.Windows.Forms.Button
    Friend WithEvents txtResults As System.Windows.Forms.TextBox
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents ckLF As System.Windows.Forms.CheckBox
    Friend WithEvents ckCR As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdUnLock As System.Windows.Forms.Button
    Friend WithEvents cmdLock As System.Windows.Forms.Button
    Friend WithEvents ckAutoLock As System.Windows.Forms.CheckBox
    Friend WithEvents cmdSpoll As System.Windows.Forms.Button
    Friend WithEvents cmdDT As System.Windows.Forms.Button
    Friend WithEvents cmdSDC As System.Windows.Forms.Button
    Friend WithEvents cmdExit As System.Windows.Forms.Button
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdIDNtst As System.Windows.Forms.Button
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdCMDtstoff As System.Windows.Forms.Button
    Friend WithEvents cmdCMDtst As System.Windows.Forms.Button
    Friend WithEvents txtCount As System.Windows.Forms.TextBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents lblCount As System.Windows.Forms.Label
    Friend WithEvents lbliLock As System.Windows.Forms.Label
    Friend WithEvents lblKeepAliveMsg As System.Windows.Forms.Label
    Friend WithEvents txtRev As System.Windows.Forms.TextBox
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents cmdSend As System.Windows.Forms.Button
    Friend WithEvents cmdIDNtstoff As System.Windows.Forms.Button
    Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents SerialPort1 As System.IO.Ports.SerialPort
End Class
