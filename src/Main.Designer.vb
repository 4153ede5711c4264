<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Main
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Main))
        Me.mainTabs = New System.Windows.Forms.TabControl()
        Me.settingsTab = New System.Windows.Forms.TabPage()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtWeblinkPortNumber = New System.Windows.Forms.TextBox()
        Me.chkSendEmails = New System.Windows.Forms.CheckBox()
        Me.useSSL = New System.Windows.Forms.CheckBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.scanInterval = New System.Windows.Forms.NumericUpDown()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtPortNumber = New System.Windows.Forms.TextBox()
        Me.DeliveryTime = New System.Windows.Forms.DateTimePicker()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.lblVersion = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtSMTPserver = New System.Windows.Forms.TextBox()
        Me.saveButton = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtReturnAddress = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtPassword = New System.Windows.Forms.TextBox()
        Me.lblSender = New System.Windows.Forms.Label()
        Me.txtSenderEmail = New System.Windows.Forms.TextBox()
        Me.debugTab = New System.Windows.Forms.TabPage()
        Me.SaveDebug = New System.Windows.Forms.Button()
        Me.chkLineDetails = New System.Windows.Forms.CheckBox()
        Me.chkMilestones = New System.Windows.Forms.CheckBox()
        Me.chkDataAccess = New System.Windows.Forms.CheckBox()
        Me.chkTimer = New System.Windows.Forms.CheckBox()
        Me.mainTabs.SuspendLayout()
        Me.settingsTab.SuspendLayout()
        CType(Me.scanInterval, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.debugTab.SuspendLayout()
        Me.SuspendLayout()
        '
        'mainTabs
        '
        Me.mainTabs.Controls.Add(Me.settingsTab)
        Me.mainTabs.Controls.Add(Me.debugTab)
        Me.mainTabs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.mainTabs.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mainTabs.Location = New System.Drawing.Point(0, 0)
        Me.mainTabs.Margin = New System.Windows.Forms.Padding(4)
        Me.mainTabs.Name = "mainTabs"
        Me.mainTabs.SelectedIndex = 0
        Me.mainTabs.Size = New System.Drawing.Size(686, 299)
        Me.mainTabs.TabIndex = 0
        '
        'settingsTab
        '
        Me.settingsTab.Controls.Add(Me.Label6)
        Me.settingsTab.Controls.Add(Me.txtWeblinkPortNumber)
        Me.settingsTab.Controls.Add(Me.chkSendEmails)
        Me.settingsTab.Controls.Add(Me.useSSL)
        Me.settingsTab.Controls.Add(Me.Label9)
        Me.settingsTab.Controls.Add(Me.Label8)
        Me.settingsTab.Controls.Add(Me.scanInterval)
        Me.settingsTab.Controls.Add(Me.Label7)
        Me.settingsTab.Controls.Add(Me.Label4)
        Me.settingsTab.Controls.Add(Me.txtPortNumber)
        Me.settingsTab.Controls.Add(Me.DeliveryTime)
        Me.settingsTab.Controls.Add(Me.Label5)
        Me.settingsTab.Controls.Add(Me.lblVersion)
        Me.settingsTab.Controls.Add(Me.Label3)
        Me.settingsTab.Controls.Add(Me.txtSMTPserver)
        Me.settingsTab.Controls.Add(Me.saveButton)
        Me.settingsTab.Controls.Add(Me.Label2)
        Me.settingsTab.Controls.Add(Me.txtReturnAddress)
        Me.settingsTab.Controls.Add(Me.Label1)
        Me.settingsTab.Controls.Add(Me.txtPassword)
        Me.settingsTab.Controls.Add(Me.lblSender)
        Me.settingsTab.Controls.Add(Me.txtSenderEmail)
        Me.settingsTab.Location = New System.Drawing.Point(4, 29)
        Me.settingsTab.Margin = New System.Windows.Forms.Padding(4)
        Me.settingsTab.Name = "settingsTab"
        Me.settingsTab.Padding = New System.Windows.Forms.Padding(4)
        Me.settingsTab.Size = New System.Drawing.Size(678, 266)
        Me.settingsTab.TabIndex = 1
        Me.settingsTab.Text = " Settings "
        Me.settingsTab.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(438, 175)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(102, 20)
        Me.Label6.TabIndex = 26
        Me.Label6.Text = "Weblink Port:"
        '
        'txtWeblinkPortNumber
        '
        Me.txtWeblinkPortNumber.Location = New System.Drawing.Point(559, 174)
        Me.txtWeblinkPortNumber.Name = "txtWeblinkPortNumber"
        Me.txtWeblinkPortNumber.Size = New System.Drawing.Size(49, 25)
        Me.txtWeblinkPortNumber.TabIndex = 25
        Me.txtWeblinkPortNumber.Text = "80"
        '
        'chkSendEmails
        '
        Me.chkSendEmails.AutoSize = True
        Me.chkSendEmails.Checked = True
        Me.chkSendEmails.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkSendEmails.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSendEmails.ForeColor = System.Drawing.Color.Green
        Me.chkSendEmails.Location = New System.Drawing.Point(43, 11)
        Me.chkSendEmails.Name = "chkSendEmails"
        Me.chkSendEmails.Size = New System.Drawing.Size(305, 26)
        Me.chkSendEmails.TabIndex = 24
        Me.chkSendEmails.Text = "Send reports as email attachments"
        Me.chkSendEmails.UseVisualStyleBackColor = True
        '
        'useSSL
        '
        Me.useSSL.AutoSize = True
        Me.useSSL.Location = New System.Drawing.Point(134, 178)
        Me.useSSL.Name = "useSSL"
        Me.useSSL.Size = New System.Drawing.Size(15, 14)
        Me.useSSL.TabIndex = 23
        Me.useSSL.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(48, 176)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(81, 20)
        Me.Label9.TabIndex = 21
        Me.Label9.Text = "Use SSL: "
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(190, 231)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(65, 20)
        Me.Label8.TabIndex = 20
        Me.Label8.Text = "minutes"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'scanInterval
        '
        Me.scanInterval.Location = New System.Drawing.Point(134, 226)
        Me.scanInterval.Maximum = New Decimal(New Integer() {60, 0, 0, 0})
        Me.scanInterval.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.scanInterval.Name = "scanInterval"
        Me.scanInterval.Size = New System.Drawing.Size(50, 25)
        Me.scanInterval.TabIndex = 19
        Me.scanInterval.Value = New Decimal(New Integer() {30, 0, 0, 0})
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(17, 231)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(108, 20)
        Me.Label7.TabIndex = 18
        Me.Label7.Text = "Scan interval: "
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(449, 146)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(93, 20)
        Me.Label4.TabIndex = 17
        Me.Label4.Text = "SMTP Port: "
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtPortNumber
        '
        Me.txtPortNumber.Location = New System.Drawing.Point(559, 143)
        Me.txtPortNumber.Name = "txtPortNumber"
        Me.txtPortNumber.Size = New System.Drawing.Size(48, 25)
        Me.txtPortNumber.TabIndex = 16
        Me.txtPortNumber.Text = "25"
        '
        'DeliveryTime
        '
        Me.DeliveryTime.CustomFormat = "hh:mm"
        Me.DeliveryTime.Format = System.Windows.Forms.DateTimePickerFormat.Time
        Me.DeliveryTime.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.DeliveryTime.Location = New System.Drawing.Point(369, 226)
        Me.DeliveryTime.Name = "DeliveryTime"
        Me.DeliveryTime.ShowUpDown = True
        Me.DeliveryTime.Size = New System.Drawing.Size(117, 25)
        Me.DeliveryTime.TabIndex = 15
        Me.DeliveryTime.Value = New Date(2010, 11, 30, 0, 1, 0, 0)
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(263, 231)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(106, 20)
        Me.Label5.TabIndex = 14
        Me.Label5.Text = "Delivery time: "
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblVersion
        '
        Me.lblVersion.AutoSize = True
        Me.lblVersion.Location = New System.Drawing.Point(502, 228)
        Me.lblVersion.Name = "lblVersion"
        Me.lblVersion.Size = New System.Drawing.Size(38, 20)
        Me.lblVersion.TabIndex = 11
        Me.lblVersion.Text = "v1.0"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(17, 149)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(110, 20)
        Me.Label3.TabIndex = 8
        Me.Label3.Text = "SMTP Server: "
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtSMTPserver
        '
        Me.txtSMTPserver.Location = New System.Drawing.Point(134, 143)
        Me.txtSMTPserver.Name = "txtSMTPserver"
        Me.txtSMTPserver.Size = New System.Drawing.Size(309, 25)
        Me.txtSMTPserver.TabIndex = 5
        '
        'saveButton
        '
        Me.saveButton.Location = New System.Drawing.Point(577, 222)
        Me.saveButton.Name = "saveButton"
        Me.saveButton.Size = New System.Drawing.Size(75, 36)
        Me.saveButton.TabIndex = 7
        Me.saveButton.Text = "Save"
        Me.saveButton.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(16, 116)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(109, 20)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Return Email: "
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtReturnAddress
        '
        Me.txtReturnAddress.Location = New System.Drawing.Point(134, 113)
        Me.txtReturnAddress.Name = "txtReturnAddress"
        Me.txtReturnAddress.Size = New System.Drawing.Size(527, 25)
        Me.txtReturnAddress.TabIndex = 4
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(39, 89)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(86, 20)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Password: "
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtPassword
        '
        Me.txtPassword.Location = New System.Drawing.Point(134, 83)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword.Size = New System.Drawing.Size(527, 25)
        Me.txtPassword.TabIndex = 2
        Me.txtPassword.UseSystemPasswordChar = True
        '
        'lblSender
        '
        Me.lblSender.AutoSize = True
        Me.lblSender.Location = New System.Drawing.Point(11, 59)
        Me.lblSender.Name = "lblSender"
        Me.lblSender.Size = New System.Drawing.Size(119, 20)
        Me.lblSender.TabIndex = 1
        Me.lblSender.Text = "Email Account: "
        Me.lblSender.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtSenderEmail
        '
        Me.txtSenderEmail.Location = New System.Drawing.Point(134, 53)
        Me.txtSenderEmail.Name = "txtSenderEmail"
        Me.txtSenderEmail.Size = New System.Drawing.Size(527, 25)
        Me.txtSenderEmail.TabIndex = 0
        '
        'debugTab
        '
        Me.debugTab.Controls.Add(Me.SaveDebug)
        Me.debugTab.Controls.Add(Me.chkLineDetails)
        Me.debugTab.Controls.Add(Me.chkMilestones)
        Me.debugTab.Controls.Add(Me.chkDataAccess)
        Me.debugTab.Controls.Add(Me.chkTimer)
        Me.debugTab.Location = New System.Drawing.Point(4, 29)
        Me.debugTab.Name = "debugTab"
        Me.debugTab.Size = New System.Drawing.Size(678, 266)
        Me.debugTab.TabIndex = 2
        Me.debugTab.Text = "Logging"
        Me.debugTab.UseVisualStyleBackColor = True
        '
        'SaveDebug
        '
        Me.SaveDebug.Location = New System.Drawing.Point(595, 222)
        Me.SaveDebug.Name = "SaveDebug"
        Me.SaveDebug.Size = New System.Drawing.Size(75, 36)
        Me.SaveDebug.TabIndex = 29
        Me.SaveDebug.Text = "Save"
        Me.SaveDebug.UseVisualStyleBackColor = True
        '
        'chkLineDetails
        '
        Me.chkLineDetails.AutoSize = True
        Me.chkLineDetails.Location = New System.Drawing.Point(299, 79)
        Me.chkLineDetails.Name = "chkLineDetails"
        Me.chkLineDetails.Size = New System.Drawing.Size(111, 24)
        Me.chkLineDetails.TabIndex = 28
        Me.chkLineDetails.Text = "Line Details"
        Me.chkLineDetails.UseVisualStyleBackColor = True
        '
        'chkMilestones
        '
        Me.chkMilestones.AutoSize = True
        Me.chkMilestones.Location = New System.Drawing.Point(66, 79)
        Me.chkMilestones.Name = "chkMilestones"
        Me.chkMilestones.Size = New System.Drawing.Size(104, 24)
        Me.chkMilestones.TabIndex = 27
        Me.chkMilestones.Text = "Milestones"
        Me.chkMilestones.UseVisualStyleBackColor = True
        '
        'chkDataAccess
        '
        Me.chkDataAccess.AutoSize = True
        Me.chkDataAccess.Location = New System.Drawing.Point(66, 37)
        Me.chkDataAccess.Name = "chkDataAccess"
        Me.chkDataAccess.Size = New System.Drawing.Size(170, 24)
        Me.chkDataAccess.TabIndex = 26
        Me.chkDataAccess.Text = "Data Access events"
        Me.chkDataAccess.UseVisualStyleBackColor = True
        '
        'chkTimer
        '
        Me.chkTimer.AutoSize = True
        Me.chkTimer.Location = New System.Drawing.Point(299, 37)
        Me.chkTimer.Name = "chkTimer"
        Me.chkTimer.Size = New System.Drawing.Size(144, 24)
        Me.chkTimer.TabIndex = 25
        Me.chkTimer.Text = "Timer fire events"
        Me.chkTimer.UseVisualStyleBackColor = True
        '
        'Main
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(686, 299)
        Me.Controls.Add(Me.mainTabs)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "Main"
        Me.Text = "WebLink Scheduled Reports Archiving and Subscriptions Tool"
        Me.mainTabs.ResumeLayout(False)
        Me.settingsTab.ResumeLayout(False)
        Me.settingsTab.PerformLayout()
        CType(Me.scanInterval, System.ComponentModel.ISupportInitialize).EndInit()
        Me.debugTab.ResumeLayout(False)
        Me.debugTab.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents mainTabs As System.Windows.Forms.TabControl
    Friend WithEvents settingsTab As System.Windows.Forms.TabPage
    Friend WithEvents saveButton As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtReturnAddress As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents lblSender As System.Windows.Forms.Label
    Friend WithEvents txtSenderEmail As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtSMTPserver As System.Windows.Forms.TextBox
    Friend WithEvents lblVersion As System.Windows.Forms.Label
    Friend WithEvents DeliveryTime As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtPortNumber As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents scanInterval As System.Windows.Forms.NumericUpDown
    Friend WithEvents useSSL As System.Windows.Forms.CheckBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents chkSendEmails As System.Windows.Forms.CheckBox
    Friend WithEvents debugTab As System.Windows.Forms.TabPage
    Friend WithEvents SaveDebug As System.Windows.Forms.Button
    Friend WithEvents chkLineDetails As System.Windows.Forms.CheckBox
    Friend WithEvents chkMilestones As System.Windows.Forms.CheckBox
    Friend WithEvents chkDataAccess As System.Windows.Forms.CheckBox
    Friend WithEvents chkTimer As System.Windows.Forms.CheckBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtWeblinkPortNumber As System.Windows.Forms.TextBox

End Class
