Namespace GarnoTor
Partial Class SchedulerMainForm
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim SuperToolTip1 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem1 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem1 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SchedulerMainForm))
        Me.sch1Time = New DevExpress.XtraEditors.TimeEdit()
        Me.LayoutControl1 = New DevExpress.XtraLayout.LayoutControl()
        Me.btnTestEmail = New DevExpress.XtraEditors.SimpleButton()
        Me.btnTestSMS = New DevExpress.XtraEditors.SimpleButton()
        Me.chkEnableSyncOnlineAppts = New DevExpress.XtraEditors.CheckEdit()
        Me.chkEnablePractScheduleUpdate = New DevExpress.XtraEditors.CheckEdit()
        Me.txtOnlineAppointmentSyncPeriod = New DevExpress.XtraEditors.SpinEdit()
        Me.txtOnlinePractitionerSchedule = New DevExpress.XtraEditors.SpinEdit()
        Me.txtOnlineBookingPassword = New DevExpress.XtraEditors.TextEdit()
        Me.txtOnlineBookingUsername = New DevExpress.XtraEditors.TextEdit()
        Me.txtOnlineBookingDatabase = New DevExpress.XtraEditors.TextEdit()
        Me.txtOnlineBookingServer = New DevExpress.XtraEditors.TextEdit()
        Me.btnSyncAppointments = New DevExpress.XtraEditors.SimpleButton()
        Me.btnUpdatePractitionerSchedules = New DevExpress.XtraEditors.SimpleButton()
        Me.txtEmailThrottle = New DevExpress.XtraEditors.SpinEdit()
        Me.txtSMSProvider = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.rgrpSMSGlobalReplies = New DevExpress.XtraEditors.RadioGroup()
        Me.schTaskLists = New DevExpress.XtraEditors.TimeEdit()
        Me.chkSendTasksList = New DevExpress.XtraEditors.CheckEdit()
        Me.txtCheckForRepliesRunEvery = New DevExpress.XtraEditors.SpinEdit()
        Me.chkSMSRepliesEnabled = New DevExpress.XtraEditors.CheckEdit()
        Me.txtNotificationEmailAddress = New DevExpress.XtraEditors.TextEdit()
        Me.txtSMSPassword = New DevExpress.XtraEditors.TextEdit()
        Me.txtSMSLogin = New DevExpress.XtraEditors.TextEdit()
        Me.txtSMSFrom = New DevExpress.XtraEditors.TextEdit()
        Me.chkSch2Enabled = New DevExpress.XtraEditors.CheckEdit()
        Me.chkSch1Enabled = New DevExpress.XtraEditors.CheckEdit()
        Me.btnUpdateSchedule = New DevExpress.XtraEditors.SimpleButton()
        Me.sch2Time = New DevExpress.XtraEditors.TimeEdit()
        Me.Wednesday = New DevExpress.XtraEditors.SpinEdit()
        Me.Saturday = New DevExpress.XtraEditors.SpinEdit()
        Me.Sunday = New DevExpress.XtraEditors.SpinEdit()
        Me.Friday = New DevExpress.XtraEditors.SpinEdit()
        Me.Thursday = New DevExpress.XtraEditors.SpinEdit()
        Me.Tuesday = New DevExpress.XtraEditors.SpinEdit()
        Me.Monday = New DevExpress.XtraEditors.SpinEdit()
        Me.btnCancel = New DevExpress.XtraEditors.SimpleButton()
        Me.btnLoadFromRegistry = New DevExpress.XtraEditors.SimpleButton()
        Me.btnSendRemindersNow = New DevExpress.XtraEditors.SimpleButton()
        Me.btnOK = New DevExpress.XtraEditors.SimpleButton()
        Me.txtDBName = New DevExpress.XtraEditors.TextEdit()
        Me.txtTimeout = New DevExpress.XtraEditors.SpinEdit()
        Me.txtPort = New DevExpress.XtraEditors.SpinEdit()
        Me.chkUseSSL = New DevExpress.XtraEditors.CheckEdit()
        Me.txtSMTPPass = New DevExpress.XtraEditors.TextEdit()
        Me.txtSQLServer = New DevExpress.XtraEditors.TextEdit()
        Me.txtEmailFrom = New DevExpress.XtraEditors.TextEdit()
        Me.txtSMTPUser = New DevExpress.XtraEditors.TextEdit()
        Me.txtSMTPServer = New DevExpress.XtraEditors.TextEdit()
        Me.LayoutControlGroup7 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.LayoutControlItem29 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem30 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem37 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem38 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem39 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem41 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem42 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem43 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem44 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem45 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.EmptySpaceItem2 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.EmptySpaceItem1 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.EmptySpaceItem5 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.EmptySpaceItem6 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.EmptySpaceItem7 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.LayoutControlGroup1 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.LayoutControlItem13 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.TabbedControlGroup1 = New DevExpress.XtraLayout.TabbedControlGroup()
        Me.LayoutControlGroup2 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.LayoutControlItem4 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem9 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem1 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem2 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem5 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem6 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem7 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem3 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem8 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.EmptySpaceItem3 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.LayoutControlItem28 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem31 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem32 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem33 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem36 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem46 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.EmptySpaceItem8 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.LayoutControlItem47 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem12 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem15 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem14 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem48 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem49 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlGroup3 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.LayoutControlItem16 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem17 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem19 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem18 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem22 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem21 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem20 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.SimpleLabelItem1 = New DevExpress.XtraLayout.SimpleLabelItem()
        Me.SimpleLabelItem2 = New DevExpress.XtraLayout.SimpleLabelItem()
        Me.SimpleLabelItem3 = New DevExpress.XtraLayout.SimpleLabelItem()
        Me.EmptySpaceItem4 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.LayoutControlGroup4 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.LayoutControlItem27 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem26 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem23 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem24 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlGroup5 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.LayoutControlItem34 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem35 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlGroup6 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.LayoutControlItem11 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem10 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem25 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.EmptySpaceItem9 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.LayoutControlItem40 = New DevExpress.XtraLayout.LayoutControlItem()
        CType(Me.sch1Time.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LayoutControl1.SuspendLayout()
        CType(Me.chkEnableSyncOnlineAppts.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkEnablePractScheduleUpdate.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtOnlineAppointmentSyncPeriod.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtOnlinePractitionerSchedule.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtOnlineBookingPassword.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtOnlineBookingUsername.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtOnlineBookingDatabase.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtOnlineBookingServer.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtEmailThrottle.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtSMSProvider.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.rgrpSMSGlobalReplies.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.schTaskLists.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkSendTasksList.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtCheckForRepliesRunEvery.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkSMSRepliesEnabled.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtNotificationEmailAddress.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtSMSPassword.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtSMSLogin.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtSMSFrom.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkSch2Enabled.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkSch1Enabled.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sch2Time.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Wednesday.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Saturday.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Sunday.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Friday.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Thursday.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Tuesday.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Monday.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtDBName.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtTimeout.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtPort.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkUseSSL.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtSMTPPass.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtSQLServer.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtEmailFrom.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtSMTPUser.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtSMTPServer.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlGroup7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem29, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem30, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem37, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem38, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem39, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem41, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem42, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem43, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem44, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem45, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem13, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TabbedControlGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlGroup2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem9, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem8, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem28, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem31, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem32, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem33, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem36, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem46, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem8, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem47, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem12, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem15, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem14, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem48, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem49, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlGroup3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem16, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem17, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem19, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem18, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem22, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem21, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem20, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SimpleLabelItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SimpleLabelItem2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SimpleLabelItem3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlGroup4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem27, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem26, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem23, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem24, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlGroup5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem34, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem35, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlGroup6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem11, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem10, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem25, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem9, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem40, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'sch1Time
        '
        Me.sch1Time.EditValue = New Date(2012, 8, 29, 1, 0, 0, 0)
        Me.sch1Time.Location = New System.Drawing.Point(474, 81)
        Me.sch1Time.Name = "sch1Time"
        Me.sch1Time.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.sch1Time.Properties.Mask.EditMask = "t"
        Me.sch1Time.Size = New System.Drawing.Size(91, 20)
        Me.sch1Time.StyleController = Me.LayoutControl1
        Me.sch1Time.TabIndex = 18
        '
        'LayoutControl1
        '
        Me.LayoutControl1.AllowCustomization = False
        Me.LayoutControl1.Controls.Add(Me.btnTestEmail)
        Me.LayoutControl1.Controls.Add(Me.btnTestSMS)
        Me.LayoutControl1.Controls.Add(Me.chkEnableSyncOnlineAppts)
        Me.LayoutControl1.Controls.Add(Me.chkEnablePractScheduleUpdate)
        Me.LayoutControl1.Controls.Add(Me.txtOnlineAppointmentSyncPeriod)
        Me.LayoutControl1.Controls.Add(Me.txtOnlinePractitionerSchedule)
        Me.LayoutControl1.Controls.Add(Me.txtOnlineBookingPassword)
        Me.LayoutControl1.Controls.Add(Me.txtOnlineBookingUsername)
        Me.LayoutControl1.Controls.Add(Me.txtOnlineBookingDatabase)
        Me.LayoutControl1.Controls.Add(Me.txtOnlineBookingServer)
        Me.LayoutControl1.Controls.Add(Me.btnSyncAppointments)
        Me.LayoutControl1.Controls.Add(Me.btnUpdatePractitionerSchedules)
        Me.LayoutControl1.Controls.Add(Me.txtEmailThrottle)
        Me.LayoutControl1.Controls.Add(Me.txtSMSProvider)
        Me.LayoutControl1.Controls.Add(Me.rgrpSMSGlobalReplies)
        Me.LayoutControl1.Controls.Add(Me.schTaskLists)
        Me.LayoutControl1.Controls.Add(Me.chkSendTasksList)
        Me.LayoutControl1.Controls.Add(Me.txtCheckForRepliesRunEvery)
        Me.LayoutControl1.Controls.Add(Me.chkSMSRepliesEnabled)
        Me.LayoutControl1.Controls.Add(Me.txtNotificationEmailAddress)
        Me.LayoutControl1.Controls.Add(Me.txtSMSPassword)
        Me.LayoutControl1.Controls.Add(Me.txtSMSLogin)
        Me.LayoutControl1.Controls.Add(Me.txtSMSFrom)
        Me.LayoutControl1.Controls.Add(Me.chkSch2Enabled)
        Me.LayoutControl1.Controls.Add(Me.chkSch1Enabled)
        Me.LayoutControl1.Controls.Add(Me.btnUpdateSchedule)
        Me.LayoutControl1.Controls.Add(Me.sch2Time)
        Me.LayoutControl1.Controls.Add(Me.sch1Time)
        Me.LayoutControl1.Controls.Add(Me.Wednesday)
        Me.LayoutControl1.Controls.Add(Me.Saturday)
        Me.LayoutControl1.Controls.Add(Me.Sunday)
        Me.LayoutControl1.Controls.Add(Me.Friday)
        Me.LayoutControl1.Controls.Add(Me.Thursday)
        Me.LayoutControl1.Controls.Add(Me.Tuesday)
        Me.LayoutControl1.Controls.Add(Me.Monday)
        Me.LayoutControl1.Controls.Add(Me.btnCancel)
        Me.LayoutControl1.Controls.Add(Me.btnLoadFromRegistry)
        Me.LayoutControl1.Controls.Add(Me.btnSendRemindersNow)
        Me.LayoutControl1.Controls.Add(Me.btnOK)
        Me.LayoutControl1.Controls.Add(Me.txtDBName)
        Me.LayoutControl1.Controls.Add(Me.txtTimeout)
        Me.LayoutControl1.Controls.Add(Me.txtPort)
        Me.LayoutControl1.Controls.Add(Me.chkUseSSL)
        Me.LayoutControl1.Controls.Add(Me.txtSMTPPass)
        Me.LayoutControl1.Controls.Add(Me.txtSQLServer)
        Me.LayoutControl1.Controls.Add(Me.txtEmailFrom)
        Me.LayoutControl1.Controls.Add(Me.txtSMTPUser)
        Me.LayoutControl1.Controls.Add(Me.txtSMTPServer)
        Me.LayoutControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LayoutControl1.HiddenItems.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LayoutControlGroup7})
        Me.LayoutControl1.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControl1.Name = "LayoutControl1"
        Me.LayoutControl1.OptionsCustomizationForm.DesignTimeCustomizationFormPositionAndSize = New System.Drawing.Rectangle(1335, 305, 250, 350)
        Me.LayoutControl1.Root = Me.LayoutControlGroup1
        Me.LayoutControl1.Size = New System.Drawing.Size(679, 637)
        Me.LayoutControl1.TabIndex = 0
        Me.LayoutControl1.Text = "LayoutControl1"
        '
        'btnTestEmail
        '
        Me.btnTestEmail.Location = New System.Drawing.Point(341, 474)
        Me.btnTestEmail.Name = "btnTestEmail"
        Me.btnTestEmail.Size = New System.Drawing.Size(314, 22)
        Me.btnTestEmail.StyleController = Me.LayoutControl1
        Me.btnTestEmail.TabIndex = 46
        Me.btnTestEmail.Text = "Send Test Email"
        '
        'btnTestSMS
        '
        Me.btnTestSMS.Location = New System.Drawing.Point(24, 474)
        Me.btnTestSMS.Name = "btnTestSMS"
        Me.btnTestSMS.Size = New System.Drawing.Size(313, 22)
        Me.btnTestSMS.StyleController = Me.LayoutControl1
        Me.btnTestSMS.TabIndex = 45
        Me.btnTestSMS.Text = "Send Test SMS"
        '
        'chkEnableSyncOnlineAppts
        '
        Me.chkEnableSyncOnlineAppts.Location = New System.Drawing.Point(480, 170)
        Me.chkEnableSyncOnlineAppts.Name = "chkEnableSyncOnlineAppts"
        Me.chkEnableSyncOnlineAppts.Properties.Caption = "Enabled"
        Me.chkEnableSyncOnlineAppts.Size = New System.Drawing.Size(453, 19)
        Me.chkEnableSyncOnlineAppts.StyleController = Me.LayoutControl1
        Me.chkEnableSyncOnlineAppts.TabIndex = 42
        '
        'chkEnablePractScheduleUpdate
        '
        Me.chkEnablePractScheduleUpdate.Location = New System.Drawing.Point(480, 146)
        Me.chkEnablePractScheduleUpdate.Name = "chkEnablePractScheduleUpdate"
        Me.chkEnablePractScheduleUpdate.Properties.Caption = "Enabled"
        Me.chkEnablePractScheduleUpdate.Size = New System.Drawing.Size(453, 19)
        Me.chkEnablePractScheduleUpdate.StyleController = Me.LayoutControl1
        Me.chkEnablePractScheduleUpdate.TabIndex = 41
        '
        'txtOnlineAppointmentSyncPeriod
        '
        Me.txtOnlineAppointmentSyncPeriod.EditValue = New Decimal(New System.Int32() {5, 0, 0, 0})
        Me.txtOnlineAppointmentSyncPeriod.Location = New System.Drawing.Point(242, 170)
        Me.txtOnlineAppointmentSyncPeriod.Name = "txtOnlineAppointmentSyncPeriod"
        Me.txtOnlineAppointmentSyncPeriod.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.txtOnlineAppointmentSyncPeriod.Properties.IsFloatValue = False
        Me.txtOnlineAppointmentSyncPeriod.Properties.Mask.EditMask = "n0"
        Me.txtOnlineAppointmentSyncPeriod.Properties.MaxValue = New Decimal(New System.Int32() {60, 0, 0, 0})
        Me.txtOnlineAppointmentSyncPeriod.Properties.MinValue = New Decimal(New System.Int32() {5, 0, 0, 0})
        Me.txtOnlineAppointmentSyncPeriod.Size = New System.Drawing.Size(234, 20)
        Me.txtOnlineAppointmentSyncPeriod.StyleController = Me.LayoutControl1
        Me.txtOnlineAppointmentSyncPeriod.TabIndex = 40
        '
        'txtOnlinePractitionerSchedule
        '
        Me.txtOnlinePractitionerSchedule.EditValue = New Decimal(New System.Int32() {6, 0, 0, 0})
        Me.txtOnlinePractitionerSchedule.Location = New System.Drawing.Point(242, 146)
        Me.txtOnlinePractitionerSchedule.Name = "txtOnlinePractitionerSchedule"
        Me.txtOnlinePractitionerSchedule.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.txtOnlinePractitionerSchedule.Properties.IsFloatValue = False
        Me.txtOnlinePractitionerSchedule.Properties.Mask.EditMask = "n0"
        Me.txtOnlinePractitionerSchedule.Properties.MaxValue = New Decimal(New System.Int32() {24, 0, 0, 0})
        Me.txtOnlinePractitionerSchedule.Properties.MinValue = New Decimal(New System.Int32() {1, 0, 0, 0})
        Me.txtOnlinePractitionerSchedule.Size = New System.Drawing.Size(234, 20)
        Me.txtOnlinePractitionerSchedule.StyleController = Me.LayoutControl1
        Me.txtOnlinePractitionerSchedule.TabIndex = 39
        '
        'txtOnlineBookingPassword
        '
        Me.txtOnlineBookingPassword.Location = New System.Drawing.Point(242, 122)
        Me.txtOnlineBookingPassword.Name = "txtOnlineBookingPassword"
        Me.txtOnlineBookingPassword.Properties.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtOnlineBookingPassword.Size = New System.Drawing.Size(234, 20)
        Me.txtOnlineBookingPassword.StyleController = Me.LayoutControl1
        Me.txtOnlineBookingPassword.TabIndex = 38
        '
        'txtOnlineBookingUsername
        '
        Me.txtOnlineBookingUsername.Location = New System.Drawing.Point(242, 98)
        Me.txtOnlineBookingUsername.Name = "txtOnlineBookingUsername"
        Me.txtOnlineBookingUsername.Size = New System.Drawing.Size(234, 20)
        Me.txtOnlineBookingUsername.StyleController = Me.LayoutControl1
        Me.txtOnlineBookingUsername.TabIndex = 37
        '
        'txtOnlineBookingDatabase
        '
        Me.txtOnlineBookingDatabase.Location = New System.Drawing.Point(242, 74)
        Me.txtOnlineBookingDatabase.Name = "txtOnlineBookingDatabase"
        Me.txtOnlineBookingDatabase.Size = New System.Drawing.Size(234, 20)
        Me.txtOnlineBookingDatabase.StyleController = Me.LayoutControl1
        Me.txtOnlineBookingDatabase.TabIndex = 36
        '
        'txtOnlineBookingServer
        '
        Me.txtOnlineBookingServer.Location = New System.Drawing.Point(242, 50)
        Me.txtOnlineBookingServer.Name = "txtOnlineBookingServer"
        Me.txtOnlineBookingServer.Size = New System.Drawing.Size(234, 20)
        Me.txtOnlineBookingServer.StyleController = Me.LayoutControl1
        Me.txtOnlineBookingServer.TabIndex = 35
        '
        'btnSyncAppointments
        '
        Me.btnSyncAppointments.Location = New System.Drawing.Point(24, 220)
        Me.btnSyncAppointments.Name = "btnSyncAppointments"
        Me.btnSyncAppointments.Size = New System.Drawing.Size(909, 22)
        Me.btnSyncAppointments.StyleController = Me.LayoutControl1
        Me.btnSyncAppointments.TabIndex = 34
        Me.btnSyncAppointments.Text = "SyncAppointments"
        '
        'btnUpdatePractitionerSchedules
        '
        Me.btnUpdatePractitionerSchedules.Location = New System.Drawing.Point(24, 194)
        Me.btnUpdatePractitionerSchedules.Name = "btnUpdatePractitionerSchedules"
        Me.btnUpdatePractitionerSchedules.Size = New System.Drawing.Size(909, 22)
        Me.btnUpdatePractitionerSchedules.StyleController = Me.LayoutControl1
        Me.btnUpdatePractitionerSchedules.TabIndex = 33
        Me.btnUpdatePractitionerSchedules.Text = "UpdatePractitionerSchedules"
        '
        'txtEmailThrottle
        '
        Me.txtEmailThrottle.EditValue = New Decimal(New System.Int32() {0, 0, 0, 0})
        Me.txtEmailThrottle.Location = New System.Drawing.Point(535, 170)
        Me.txtEmailThrottle.Name = "txtEmailThrottle"
        Me.txtEmailThrottle.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.txtEmailThrottle.Properties.IsFloatValue = False
        Me.txtEmailThrottle.Properties.Mask.EditMask = "n0"
        Me.txtEmailThrottle.Properties.MaxValue = New Decimal(New System.Int32() {600, 0, 0, 0})
        Me.txtEmailThrottle.Size = New System.Drawing.Size(120, 20)
        Me.txtEmailThrottle.StyleController = Me.LayoutControl1
        Me.txtEmailThrottle.TabIndex = 44
        '
        'txtSMSProvider
        '
        Me.txtSMSProvider.Location = New System.Drawing.Point(218, 266)
        Me.txtSMSProvider.Name = "txtSMSProvider"
        Me.txtSMSProvider.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.txtSMSProvider.Properties.Items.AddRange(New Object() {"Datafix", "Message Media (Legacy MPS)", "Message Media Restful API (MPOA)"})
        Me.txtSMSProvider.Size = New System.Drawing.Size(119, 20)
        Me.txtSMSProvider.StyleController = Me.LayoutControl1
        Me.txtSMSProvider.TabIndex = 43
        '
        'rgrpSMSGlobalReplies
        '
        Me.rgrpSMSGlobalReplies.Location = New System.Drawing.Point(24, 306)
        Me.rgrpSMSGlobalReplies.Name = "rgrpSMSGlobalReplies"
        Me.rgrpSMSGlobalReplies.Properties.Items.AddRange(New DevExpress.XtraEditors.Controls.RadioGroupItem() {New DevExpress.XtraEditors.Controls.RadioGroupItem(0, "Do nothing with replies (ie, allow custom handling of replies, not default behaviour)"), New DevExpress.XtraEditors.Controls.RadioGroupItem(1, "Allow replies to run as normal (Cancel appointment if "), New DevExpress.XtraEditors.Controls.RadioGroupItem(2, "Allow replies to run as normal (Cancel appointment if " & _
                        """yes"" reply is received and reverse the cancellation if ""no"" reply is received)"), New DevExpress.XtraEditors.Controls.RadioGroupItem(3, "Update appointments with the original SMS response received (no default act" & _
                        "ion taken)")})
        Me.rgrpSMSGlobalReplies.Size = New System.Drawing.Size(631, 116)
        Me.rgrpSMSGlobalReplies.StyleController = Me.LayoutControl1
        Me.rgrpSMSGlobalReplies.TabIndex = 20
        '
        'schTaskLists
        '
        Me.schTaskLists.EditValue = New Date(2012, 11, 22, 3, 0, 0, 0)
        Me.schTaskLists.Location = New System.Drawing.Point(552, 285)
        Me.schTaskLists.Name = "schTaskLists"
        Me.schTaskLists.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.schTaskLists.Properties.Mask.EditMask = "t"
        Me.schTaskLists.Size = New System.Drawing.Size(91, 20)
        Me.schTaskLists.StyleController = Me.LayoutControl1
        Me.schTaskLists.TabIndex = 32
        '
        'chkSendTasksList
        '
        Me.chkSendTasksList.Location = New System.Drawing.Point(358, 262)
        Me.chkSendTasksList.Name = "chkSendTasksList"
        Me.chkSendTasksList.Properties.Caption = "Send Tasks List at specified time (next run time below)"
        Me.chkSendTasksList.Size = New System.Drawing.Size(285, 19)
        Me.chkSendTasksList.StyleController = Me.LayoutControl1
        Me.chkSendTasksList.TabIndex = 31
        '
        'txtCheckForRepliesRunEvery
        '
        Me.txtCheckForRepliesRunEvery.EditValue = New Decimal(New System.Int32() {0, 0, 0, 0})
        Me.txtCheckForRepliesRunEvery.Location = New System.Drawing.Point(552, 195)
        Me.txtCheckForRepliesRunEvery.Name = "txtCheckForRepliesRunEvery"
        Me.txtCheckForRepliesRunEvery.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.txtCheckForRepliesRunEvery.Properties.IsFloatValue = False
        Me.txtCheckForRepliesRunEvery.Properties.Mask.EditMask = "n0"
        Me.txtCheckForRepliesRunEvery.Properties.MaxValue = New Decimal(New System.Int32() {180, 0, 0, 0})
        Me.txtCheckForRepliesRunEvery.Size = New System.Drawing.Size(91, 20)
        Me.txtCheckForRepliesRunEvery.StyleController = Me.LayoutControl1
        Me.txtCheckForRepliesRunEvery.TabIndex = 30
        '
        'chkSMSRepliesEnabled
        '
        Me.chkSMSRepliesEnabled.Location = New System.Drawing.Point(358, 172)
        Me.chkSMSRepliesEnabled.Name = "chkSMSRepliesEnabled"
        Me.chkSMSRepliesEnabled.Properties.Caption = "Check For Replies Every (mins)"
        Me.chkSMSRepliesEnabled.Size = New System.Drawing.Size(285, 19)
        Me.chkSMSRepliesEnabled.StyleController = Me.LayoutControl1
        Me.chkSMSRepliesEnabled.TabIndex = 29
        '
        'txtNotificationEmailAddress
        '
        Me.txtNotificationEmailAddress.Location = New System.Drawing.Point(218, 450)
        Me.txtNotificationEmailAddress.Name = "txtNotificationEmailAddress"
        Me.txtNotificationEmailAddress.Size = New System.Drawing.Size(437, 20)
        Me.txtNotificationEmailAddress.StyleController = Me.LayoutControl1
        ToolTipTitleItem1.Text = "Global Email Notification Subscribers:"
        ToolTipItem1.LeftIndent = 6
        ToolTipItem1.Text = "A comma delimited list of recipients that notifications will be sent to when inbo" & _
            "und replies are cancelled, dataset is not found etc."
        SuperToolTip1.Items.Add(ToolTipTitleItem1)
        SuperToolTip1.Items.Add(ToolTipItem1)
        Me.txtNotificationEmailAddress.SuperTip = SuperToolTip1
        Me.txtNotificationEmailAddress.TabIndex = 28
        '
        'txtSMSPassword
        '
        Me.txtSMSPassword.Location = New System.Drawing.Point(535, 426)
        Me.txtSMSPassword.Name = "txtSMSPassword"
        Me.txtSMSPassword.Properties.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtSMSPassword.Size = New System.Drawing.Size(120, 20)
        Me.txtSMSPassword.StyleController = Me.LayoutControl1
        Me.txtSMSPassword.TabIndex = 27
        '
        'txtSMSLogin
        '
        Me.txtSMSLogin.Location = New System.Drawing.Point(218, 426)
        Me.txtSMSLogin.Name = "txtSMSLogin"
        Me.txtSMSLogin.Size = New System.Drawing.Size(119, 20)
        Me.txtSMSLogin.StyleController = Me.LayoutControl1
        Me.txtSMSLogin.TabIndex = 26
        '
        'txtSMSFrom
        '
        Me.txtSMSFrom.Location = New System.Drawing.Point(429, 242)
        Me.txtSMSFrom.Name = "txtSMSFrom"
        Me.txtSMSFrom.Properties.MaxLength = 13
        Me.txtSMSFrom.Size = New System.Drawing.Size(226, 20)
        Me.txtSMSFrom.StyleController = Me.LayoutControl1
        Me.txtSMSFrom.TabIndex = 23
        '
        'chkSch2Enabled
        '
        Me.chkSch2Enabled.Location = New System.Drawing.Point(569, 105)
        Me.chkSch2Enabled.Name = "chkSch2Enabled"
        Me.chkSch2Enabled.Properties.Caption = "Enabled"
        Me.chkSch2Enabled.Size = New System.Drawing.Size(74, 19)
        Me.chkSch2Enabled.StyleController = Me.LayoutControl1
        Me.chkSch2Enabled.TabIndex = 22
        '
        'chkSch1Enabled
        '
        Me.chkSch1Enabled.Location = New System.Drawing.Point(569, 81)
        Me.chkSch1Enabled.Name = "chkSch1Enabled"
        Me.chkSch1Enabled.Properties.Caption = "Enabled"
        Me.chkSch1Enabled.Size = New System.Drawing.Size(74, 19)
        Me.chkSch1Enabled.StyleController = Me.LayoutControl1
        Me.chkSch1Enabled.TabIndex = 21
        '
        'btnUpdateSchedule
        '
        Me.btnUpdateSchedule.Image = Global.My.Resources.Resources.ok_16
        Me.btnUpdateSchedule.Location = New System.Drawing.Point(24, 565)
        Me.btnUpdateSchedule.Name = "btnUpdateSchedule"
        Me.btnUpdateSchedule.Size = New System.Drawing.Size(631, 22)
        Me.btnUpdateSchedule.StyleController = Me.LayoutControl1
        Me.btnUpdateSchedule.TabIndex = 20
        Me.btnUpdateSchedule.Text = "Save Schedule"
        '
        'sch2Time
        '
        Me.sch2Time.EditValue = New Date(2012, 8, 29, 2, 0, 0, 0)
        Me.sch2Time.Location = New System.Drawing.Point(474, 105)
        Me.sch2Time.Name = "sch2Time"
        Me.sch2Time.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.sch2Time.Properties.Mask.EditMask = "t"
        Me.sch2Time.Size = New System.Drawing.Size(91, 20)
        Me.sch2Time.StyleController = Me.LayoutControl1
        Me.sch2Time.TabIndex = 19
        '
        'Wednesday
        '
        Me.Wednesday.EditValue = New Decimal(New System.Int32() {0, 0, 0, 0})
        Me.Wednesday.Location = New System.Drawing.Point(89, 122)
        Me.Wednesday.Name = "Wednesday"
        Me.Wednesday.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.Wednesday.Properties.IsFloatValue = False
        Me.Wednesday.Properties.Mask.EditMask = "n0"
        Me.Wednesday.Properties.MaxLength = 1
        Me.Wednesday.Properties.MaxValue = New Decimal(New System.Int32() {7, 0, 0, 0})
        Me.Wednesday.Size = New System.Drawing.Size(253, 20)
        Me.Wednesday.StyleController = Me.LayoutControl1
        Me.Wednesday.TabIndex = 17
        '
        'Saturday
        '
        Me.Saturday.EditValue = New Decimal(New System.Int32() {0, 0, 0, 0})
        Me.Saturday.Location = New System.Drawing.Point(89, 194)
        Me.Saturday.Name = "Saturday"
        Me.Saturday.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.Saturday.Properties.IsFloatValue = False
        Me.Saturday.Properties.Mask.EditMask = "n0"
        Me.Saturday.Properties.MaxLength = 1
        Me.Saturday.Properties.MaxValue = New Decimal(New System.Int32() {7, 0, 0, 0})
        Me.Saturday.Size = New System.Drawing.Size(253, 20)
        Me.Saturday.StyleController = Me.LayoutControl1
        Me.Saturday.TabIndex = 17
        '
        'Sunday
        '
        Me.Sunday.EditValue = New Decimal(New System.Int32() {0, 0, 0, 0})
        Me.Sunday.Location = New System.Drawing.Point(89, 218)
        Me.Sunday.Name = "Sunday"
        Me.Sunday.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.Sunday.Properties.IsFloatValue = False
        Me.Sunday.Properties.Mask.EditMask = "n0"
        Me.Sunday.Properties.MaxLength = 1
        Me.Sunday.Properties.MaxValue = New Decimal(New System.Int32() {7, 0, 0, 0})
        Me.Sunday.Size = New System.Drawing.Size(253, 20)
        Me.Sunday.StyleController = Me.LayoutControl1
        Me.Sunday.TabIndex = 17
        '
        'Friday
        '
        Me.Friday.EditValue = New Decimal(New System.Int32() {0, 0, 0, 0})
        Me.Friday.Location = New System.Drawing.Point(89, 170)
        Me.Friday.Name = "Friday"
        Me.Friday.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.Friday.Properties.IsFloatValue = False
        Me.Friday.Properties.Mask.EditMask = "n0"
        Me.Friday.Properties.MaxLength = 1
        Me.Friday.Properties.MaxValue = New Decimal(New System.Int32() {7, 0, 0, 0})
        Me.Friday.Size = New System.Drawing.Size(253, 20)
        Me.Friday.StyleController = Me.LayoutControl1
        Me.Friday.TabIndex = 17
        '
        'Thursday
        '
        Me.Thursday.EditValue = New Decimal(New System.Int32() {0, 0, 0, 0})
        Me.Thursday.Location = New System.Drawing.Point(89, 146)
        Me.Thursday.Name = "Thursday"
        Me.Thursday.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.Thursday.Properties.IsFloatValue = False
        Me.Thursday.Properties.Mask.EditMask = "n0"
        Me.Thursday.Properties.MaxLength = 1
        Me.Thursday.Properties.MaxValue = New Decimal(New System.Int32() {7, 0, 0, 0})
        Me.Thursday.Size = New System.Drawing.Size(253, 20)
        Me.Thursday.StyleController = Me.LayoutControl1
        Me.Thursday.TabIndex = 17
        '
        'Tuesday
        '
        Me.Tuesday.EditValue = New Decimal(New System.Int32() {0, 0, 0, 0})
        Me.Tuesday.Location = New System.Drawing.Point(89, 98)
        Me.Tuesday.Name = "Tuesday"
        Me.Tuesday.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.Tuesday.Properties.IsFloatValue = False
        Me.Tuesday.Properties.Mask.EditMask = "n0"
        Me.Tuesday.Properties.MaxLength = 1
        Me.Tuesday.Properties.MaxValue = New Decimal(New System.Int32() {7, 0, 0, 0})
        Me.Tuesday.Size = New System.Drawing.Size(253, 20)
        Me.Tuesday.StyleController = Me.LayoutControl1
        Me.Tuesday.TabIndex = 17
        '
        'Monday
        '
        Me.Monday.EditValue = New Decimal(New System.Int32() {0, 0, 0, 0})
        Me.Monday.Location = New System.Drawing.Point(89, 74)
        Me.Monday.Name = "Monday"
        Me.Monday.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.Monday.Properties.IsFloatValue = False
        Me.Monday.Properties.Mask.EditMask = "n0"
        Me.Monday.Properties.MaxLength = 1
        Me.Monday.Properties.MaxValue = New Decimal(New System.Int32() {7, 0, 0, 0})
        Me.Monday.Size = New System.Drawing.Size(253, 20)
        Me.Monday.StyleController = Me.LayoutControl1
        Me.Monday.TabIndex = 17
        '
        'btnCancel
        '
        Me.btnCancel.Image = Global.My.Resources.Resources.cancel_16
        Me.btnCancel.Location = New System.Drawing.Point(341, 603)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(326, 22)
        Me.btnCancel.StyleController = Me.LayoutControl1
        Me.btnCancel.TabIndex = 16
        Me.btnCancel.Text = "Close Window"
        '
        'btnLoadFromRegistry
        '
        Me.btnLoadFromRegistry.Image = Global.My.Resources.Resources.copy_16
        Me.btnLoadFromRegistry.Location = New System.Drawing.Point(341, 565)
        Me.btnLoadFromRegistry.Name = "btnLoadFromRegistry"
        Me.btnLoadFromRegistry.Size = New System.Drawing.Size(314, 22)
        Me.btnLoadFromRegistry.StyleController = Me.LayoutControl1
        Me.btnLoadFromRegistry.TabIndex = 15
        Me.btnLoadFromRegistry.Text = "Load from Registry (legacy settings)"
        '
        'btnSendRemindersNow
        '
        Me.btnSendRemindersNow.Image = Global.My.Resources.Resources.calendar_refresh_16
        Me.btnSendRemindersNow.Location = New System.Drawing.Point(24, 565)
        Me.btnSendRemindersNow.Name = "btnSendRemindersNow"
        Me.btnSendRemindersNow.Size = New System.Drawing.Size(313, 22)
        Me.btnSendRemindersNow.StyleController = Me.LayoutControl1
        Me.btnSendRemindersNow.TabIndex = 15
        Me.btnSendRemindersNow.Text = "Retrieve Scheduler Statistics ..."
        '
        'btnOK
        '
        Me.btnOK.Image = Global.My.Resources.Resources.ok_16
        Me.btnOK.Location = New System.Drawing.Point(24, 539)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(631, 22)
        Me.btnOK.StyleController = Me.LayoutControl1
        Me.btnOK.TabIndex = 15
        Me.btnOK.Text = "Save and Run Manually Now"
        '
        'txtDBName
        '
        Me.txtDBName.Location = New System.Drawing.Point(429, 74)
        Me.txtDBName.Name = "txtDBName"
        Me.txtDBName.Size = New System.Drawing.Size(226, 20)
        Me.txtDBName.StyleController = Me.LayoutControl1
        Me.txtDBName.TabIndex = 12
        '
        'txtTimeout
        '
        Me.txtTimeout.EditValue = New Decimal(New System.Int32() {30, 0, 0, 0})
        Me.txtTimeout.Location = New System.Drawing.Point(546, 194)
        Me.txtTimeout.Name = "txtTimeout"
        Me.txtTimeout.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.txtTimeout.Properties.IsFloatValue = False
        Me.txtTimeout.Properties.Mask.EditMask = "n0"
        Me.txtTimeout.Properties.MaxValue = New Decimal(New System.Int32() {10000, 0, 0, 0})
        Me.txtTimeout.Size = New System.Drawing.Size(109, 20)
        Me.txtTimeout.StyleController = Me.LayoutControl1
        Me.txtTimeout.TabIndex = 11
        '
        'txtPort
        '
        Me.txtPort.EditValue = New Decimal(New System.Int32() {25, 0, 0, 0})
        Me.txtPort.Location = New System.Drawing.Point(229, 194)
        Me.txtPort.Name = "txtPort"
        Me.txtPort.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.txtPort.Properties.IsFloatValue = False
        Me.txtPort.Properties.Mask.EditMask = "n0"
        Me.txtPort.Properties.MaxValue = New Decimal(New System.Int32() {1024, 0, 0, 0})
        Me.txtPort.Size = New System.Drawing.Size(108, 20)
        Me.txtPort.StyleController = Me.LayoutControl1
        Me.txtPort.TabIndex = 10
        '
        'chkUseSSL
        '
        Me.chkUseSSL.Location = New System.Drawing.Point(24, 170)
        Me.chkUseSSL.Name = "chkUseSSL"
        Me.chkUseSSL.Properties.Caption = "Use encrypted connection when communicating with the server"
        Me.chkUseSSL.Size = New System.Drawing.Size(313, 19)
        Me.chkUseSSL.StyleController = Me.LayoutControl1
        Me.chkUseSSL.TabIndex = 9
        '
        'txtSMTPPass
        '
        Me.txtSMTPPass.Location = New System.Drawing.Point(429, 146)
        Me.txtSMTPPass.Name = "txtSMTPPass"
        Me.txtSMTPPass.Properties.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtSMTPPass.Size = New System.Drawing.Size(226, 20)
        Me.txtSMTPPass.StyleController = Me.LayoutControl1
        Me.txtSMTPPass.TabIndex = 8
        '
        'txtSQLServer
        '
        Me.txtSQLServer.Location = New System.Drawing.Point(429, 50)
        Me.txtSQLServer.Name = "txtSQLServer"
        Me.txtSQLServer.Size = New System.Drawing.Size(226, 20)
        Me.txtSQLServer.StyleController = Me.LayoutControl1
        Me.txtSQLServer.TabIndex = 7
        '
        'txtEmailFrom
        '
        Me.txtEmailFrom.Location = New System.Drawing.Point(429, 218)
        Me.txtEmailFrom.Name = "txtEmailFrom"
        Me.txtEmailFrom.Size = New System.Drawing.Size(226, 20)
        Me.txtEmailFrom.StyleController = Me.LayoutControl1
        Me.txtEmailFrom.TabIndex = 6
        '
        'txtSMTPUser
        '
        Me.txtSMTPUser.Location = New System.Drawing.Point(429, 122)
        Me.txtSMTPUser.Name = "txtSMTPUser"
        Me.txtSMTPUser.Size = New System.Drawing.Size(226, 20)
        Me.txtSMTPUser.StyleController = Me.LayoutControl1
        Me.txtSMTPUser.TabIndex = 5
        '
        'txtSMTPServer
        '
        Me.txtSMTPServer.Location = New System.Drawing.Point(429, 98)
        Me.txtSMTPServer.Name = "txtSMTPServer"
        Me.txtSMTPServer.Size = New System.Drawing.Size(226, 20)
        Me.txtSMTPServer.StyleController = Me.LayoutControl1
        Me.txtSMTPServer.TabIndex = 4
        '
        'LayoutControlGroup7
        '
        Me.LayoutControlGroup7.CustomizationFormText = "LayoutControlGroup7"
        Me.LayoutControlGroup7.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LayoutControlItem29, Me.LayoutControlItem30, Me.LayoutControlItem37, Me.LayoutControlItem38, Me.LayoutControlItem39, Me.LayoutControlItem41, Me.LayoutControlItem42, Me.LayoutControlItem43, Me.LayoutControlItem44, Me.LayoutControlItem45, Me.EmptySpaceItem2, Me.EmptySpaceItem1, Me.EmptySpaceItem5, Me.EmptySpaceItem6, Me.EmptySpaceItem7})
        Me.LayoutControlGroup7.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlGroup7.Name = "LayoutControlGroup7"
        Me.LayoutControlGroup7.Size = New System.Drawing.Size(913, 499)
        Me.LayoutControlGroup7.Text = "LayoutControlGroup7"
        '
        'LayoutControlItem29
        '
        Me.LayoutControlItem29.Control = Me.btnUpdatePractitionerSchedules
        Me.LayoutControlItem29.CustomizationFormText = "LayoutControlItem29"
        Me.LayoutControlItem29.Location = New System.Drawing.Point(0, 144)
        Me.LayoutControlItem29.Name = "LayoutControlItem29"
        Me.LayoutControlItem29.Size = New System.Drawing.Size(913, 26)
        Me.LayoutControlItem29.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem29.TextVisible = False
        '
        'LayoutControlItem30
        '
        Me.LayoutControlItem30.Control = Me.btnSyncAppointments
        Me.LayoutControlItem30.CustomizationFormText = "LayoutControlItem30"
        Me.LayoutControlItem30.Location = New System.Drawing.Point(0, 170)
        Me.LayoutControlItem30.Name = "LayoutControlItem30"
        Me.LayoutControlItem30.Size = New System.Drawing.Size(913, 26)
        Me.LayoutControlItem30.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem30.TextVisible = False
        '
        'LayoutControlItem37
        '
        Me.LayoutControlItem37.Control = Me.txtOnlineBookingServer
        Me.LayoutControlItem37.CustomizationFormText = "Server (or blank for SQLExpress on App Server)"
        Me.LayoutControlItem37.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlItem37.Name = "LayoutControlItem37"
        Me.LayoutControlItem37.Size = New System.Drawing.Size(456, 24)
        Me.LayoutControlItem37.Text = "Server (or blank for SQLExpress on App Server)"
        Me.LayoutControlItem37.TextSize = New System.Drawing.Size(215, 13)
        '
        'LayoutControlItem38
        '
        Me.LayoutControlItem38.Control = Me.txtOnlineBookingDatabase
        Me.LayoutControlItem38.CustomizationFormText = "Database"
        Me.LayoutControlItem38.Location = New System.Drawing.Point(0, 24)
        Me.LayoutControlItem38.Name = "LayoutControlItem38"
        Me.LayoutControlItem38.Size = New System.Drawing.Size(456, 24)
        Me.LayoutControlItem38.Text = "Database"
        Me.LayoutControlItem38.TextSize = New System.Drawing.Size(215, 13)
        '
        'LayoutControlItem39
        '
        Me.LayoutControlItem39.Control = Me.txtOnlineBookingUsername
        Me.LayoutControlItem39.CustomizationFormText = "LayoutControlItem39"
        Me.LayoutControlItem39.Location = New System.Drawing.Point(0, 48)
        Me.LayoutControlItem39.Name = "LayoutControlItem39"
        Me.LayoutControlItem39.Size = New System.Drawing.Size(456, 24)
        Me.LayoutControlItem39.Text = "Username (or blank to log on using Windows Integrated Authentication)"
        Me.LayoutControlItem39.TextSize = New System.Drawing.Size(215, 13)
        '
        'LayoutControlItem41
        '
        Me.LayoutControlItem41.Control = Me.txtOnlineBookingPassword
        Me.LayoutControlItem41.CustomizationFormText = "Password"
        Me.LayoutControlItem41.Location = New System.Drawing.Point(0, 72)
        Me.LayoutControlItem41.Name = "LayoutControlItem41"
        Me.LayoutControlItem41.Size = New System.Drawing.Size(456, 24)
        Me.LayoutControlItem41.Text = "Password"
        Me.LayoutControlItem41.TextSize = New System.Drawing.Size(215, 13)
        '
        'LayoutControlItem42
        '
        Me.LayoutControlItem42.Control = Me.txtOnlinePractitionerSchedule
        Me.LayoutControlItem42.CustomizationFormText = "Practitioner Schedule Update (hours)"
        Me.LayoutControlItem42.Location = New System.Drawing.Point(0, 96)
        Me.LayoutControlItem42.Name = "LayoutControlItem42"
        Me.LayoutControlItem42.Size = New System.Drawing.Size(456, 24)
        Me.LayoutControlItem42.Text = "Practitioner Schedule Update (hours)"
        Me.LayoutControlItem42.TextSize = New System.Drawing.Size(215, 13)
        '
        'LayoutControlItem43
        '
        Me.LayoutControlItem43.Control = Me.txtOnlineAppointmentSyncPeriod
        Me.LayoutControlItem43.CustomizationFormText = "Appointment Sync  Period (mins)"
        Me.LayoutControlItem43.Location = New System.Drawing.Point(0, 120)
        Me.LayoutControlItem43.Name = "LayoutControlItem43"
        Me.LayoutControlItem43.Size = New System.Drawing.Size(456, 24)
        Me.LayoutControlItem43.Text = "Appointment Sync  Period (mins)"
        Me.LayoutControlItem43.TextSize = New System.Drawing.Size(215, 13)
        '
        'LayoutControlItem44
        '
        Me.LayoutControlItem44.Control = Me.chkEnablePractScheduleUpdate
        Me.LayoutControlItem44.CustomizationFormText = "LayoutControlItem44"
        Me.LayoutControlItem44.Location = New System.Drawing.Point(456, 96)
        Me.LayoutControlItem44.Name = "LayoutControlItem44"
        Me.LayoutControlItem44.Size = New System.Drawing.Size(457, 24)
        Me.LayoutControlItem44.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem44.TextVisible = False
        '
        'LayoutControlItem45
        '
        Me.LayoutControlItem45.Control = Me.chkEnableSyncOnlineAppts
        Me.LayoutControlItem45.CustomizationFormText = "LayoutControlItem45"
        Me.LayoutControlItem45.Location = New System.Drawing.Point(456, 120)
        Me.LayoutControlItem45.Name = "LayoutControlItem45"
        Me.LayoutControlItem45.Size = New System.Drawing.Size(457, 24)
        Me.LayoutControlItem45.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem45.TextVisible = False
        '
        'EmptySpaceItem2
        '
        Me.EmptySpaceItem2.AllowHotTrack = False
        Me.EmptySpaceItem2.CustomizationFormText = "EmptySpaceItem2"
        Me.EmptySpaceItem2.Location = New System.Drawing.Point(0, 196)
        Me.EmptySpaceItem2.Name = "EmptySpaceItem2"
        Me.EmptySpaceItem2.Size = New System.Drawing.Size(913, 303)
        Me.EmptySpaceItem2.TextSize = New System.Drawing.Size(0, 0)
        '
        'EmptySpaceItem1
        '
        Me.EmptySpaceItem1.AllowHotTrack = False
        Me.EmptySpaceItem1.CustomizationFormText = "EmptySpaceItem1"
        Me.EmptySpaceItem1.Location = New System.Drawing.Point(456, 0)
        Me.EmptySpaceItem1.Name = "EmptySpaceItem1"
        Me.EmptySpaceItem1.Size = New System.Drawing.Size(457, 24)
        Me.EmptySpaceItem1.TextSize = New System.Drawing.Size(0, 0)
        '
        'EmptySpaceItem5
        '
        Me.EmptySpaceItem5.AllowHotTrack = False
        Me.EmptySpaceItem5.CustomizationFormText = "EmptySpaceItem5"
        Me.EmptySpaceItem5.Location = New System.Drawing.Point(456, 24)
        Me.EmptySpaceItem5.Name = "EmptySpaceItem5"
        Me.EmptySpaceItem5.Size = New System.Drawing.Size(457, 24)
        Me.EmptySpaceItem5.TextSize = New System.Drawing.Size(0, 0)
        '
        'EmptySpaceItem6
        '
        Me.EmptySpaceItem6.AllowHotTrack = False
        Me.EmptySpaceItem6.CustomizationFormText = "EmptySpaceItem6"
        Me.EmptySpaceItem6.Location = New System.Drawing.Point(456, 48)
        Me.EmptySpaceItem6.Name = "EmptySpaceItem6"
        Me.EmptySpaceItem6.Size = New System.Drawing.Size(457, 24)
        Me.EmptySpaceItem6.TextSize = New System.Drawing.Size(0, 0)
        '
        'EmptySpaceItem7
        '
        Me.EmptySpaceItem7.AllowHotTrack = False
        Me.EmptySpaceItem7.CustomizationFormText = "EmptySpaceItem7"
        Me.EmptySpaceItem7.Location = New System.Drawing.Point(456, 72)
        Me.EmptySpaceItem7.Name = "EmptySpaceItem7"
        Me.EmptySpaceItem7.Size = New System.Drawing.Size(457, 24)
        Me.EmptySpaceItem7.TextSize = New System.Drawing.Size(0, 0)
        '
        'LayoutControlGroup1
        '
        Me.LayoutControlGroup1.CustomizationFormText = "Root"
        Me.LayoutControlGroup1.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.LayoutControlGroup1.GroupBordersVisible = False
        Me.LayoutControlGroup1.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LayoutControlItem13, Me.TabbedControlGroup1, Me.EmptySpaceItem9})
        Me.LayoutControlGroup1.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlGroup1.Name = "Root"
        Me.LayoutControlGroup1.Size = New System.Drawing.Size(679, 637)
        Me.LayoutControlGroup1.TextVisible = False
        '
        'LayoutControlItem13
        '
        Me.LayoutControlItem13.Control = Me.btnCancel
        Me.LayoutControlItem13.CustomizationFormText = "LayoutControlItem13"
        Me.LayoutControlItem13.Location = New System.Drawing.Point(329, 591)
        Me.LayoutControlItem13.Name = "LayoutControlItem13"
        Me.LayoutControlItem13.Size = New System.Drawing.Size(330, 26)
        Me.LayoutControlItem13.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem13.TextVisible = False
        '
        'TabbedControlGroup1
        '
        Me.TabbedControlGroup1.AppearanceTabPage.Header.Options.UseTextOptions = True
        Me.TabbedControlGroup1.AppearanceTabPage.Header.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TabbedControlGroup1.AppearanceTabPage.HeaderActive.Options.UseTextOptions = True
        Me.TabbedControlGroup1.AppearanceTabPage.HeaderActive.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TabbedControlGroup1.AppearanceTabPage.HeaderHotTracked.Options.UseTextOptions = True
        Me.TabbedControlGroup1.AppearanceTabPage.HeaderHotTracked.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TabbedControlGroup1.AppearanceTabPage.PageClient.Options.UseTextOptions = True
        Me.TabbedControlGroup1.AppearanceTabPage.PageClient.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TabbedControlGroup1.CustomizationFormText = "TabbedControlGroup1"
        Me.TabbedControlGroup1.HeaderAutoFill = DevExpress.Utils.DefaultBoolean.[True]
        Me.TabbedControlGroup1.Location = New System.Drawing.Point(0, 0)
        Me.TabbedControlGroup1.Name = "TabbedControlGroup1"
        Me.TabbedControlGroup1.SelectedTabPage = Me.LayoutControlGroup2
        Me.TabbedControlGroup1.SelectedTabPageIndex = 0
        Me.TabbedControlGroup1.Size = New System.Drawing.Size(659, 591)
        Me.TabbedControlGroup1.TabPages.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LayoutControlGroup2, Me.LayoutControlGroup3})
        '
        'LayoutControlGroup2
        '
        Me.LayoutControlGroup2.CaptionImage = Global.My.Resources.Resources.gear_16
        Me.LayoutControlGroup2.CustomizationFormText = "General & Email Settings"
        Me.LayoutControlGroup2.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LayoutControlItem4, Me.LayoutControlItem9, Me.LayoutControlItem1, Me.LayoutControlItem2, Me.LayoutControlItem5, Me.LayoutControlItem6, Me.LayoutControlItem7, Me.LayoutControlItem3, Me.LayoutControlItem8, Me.EmptySpaceItem3, Me.LayoutControlItem28, Me.LayoutControlItem31, Me.LayoutControlItem32, Me.LayoutControlItem33, Me.LayoutControlItem36, Me.LayoutControlItem46, Me.EmptySpaceItem8, Me.LayoutControlItem47, Me.LayoutControlItem12, Me.LayoutControlItem15, Me.LayoutControlItem14, Me.LayoutControlItem48, Me.LayoutControlItem49})
        Me.LayoutControlGroup2.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlGroup2.Name = "LayoutControlGroup2"
        Me.LayoutControlGroup2.Size = New System.Drawing.Size(635, 541)
        Me.LayoutControlGroup2.Text = "General & Email Settings"
        '
        'LayoutControlItem4
        '
        Me.LayoutControlItem4.Control = Me.txtSQLServer
        Me.LayoutControlItem4.CustomizationFormText = "SQL Server IP/HostName:"
        Me.LayoutControlItem4.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlItem4.Name = "LayoutControlItem4"
        Me.LayoutControlItem4.Size = New System.Drawing.Size(635, 24)
        Me.LayoutControlItem4.Text = "SQL Server IP/HostName:"
        Me.LayoutControlItem4.TextAlignMode = DevExpress.XtraLayout.TextAlignModeItem.CustomSize
        Me.LayoutControlItem4.TextSize = New System.Drawing.Size(400, 13)
        Me.LayoutControlItem4.TextToControlDistance = 5
        '
        'LayoutControlItem9
        '
        Me.LayoutControlItem9.Control = Me.txtDBName
        Me.LayoutControlItem9.CustomizationFormText = "Database Name:"
        Me.LayoutControlItem9.Location = New System.Drawing.Point(0, 24)
        Me.LayoutControlItem9.Name = "LayoutControlItem9"
        Me.LayoutControlItem9.Size = New System.Drawing.Size(635, 24)
        Me.LayoutControlItem9.Text = "Database Name:"
        Me.LayoutControlItem9.TextAlignMode = DevExpress.XtraLayout.TextAlignModeItem.CustomSize
        Me.LayoutControlItem9.TextSize = New System.Drawing.Size(400, 13)
        Me.LayoutControlItem9.TextToControlDistance = 5
        '
        'LayoutControlItem1
        '
        Me.LayoutControlItem1.Control = Me.txtSMTPServer
        Me.LayoutControlItem1.CustomizationFormText = "SMTP Mail Server:"
        Me.LayoutControlItem1.Location = New System.Drawing.Point(0, 48)
        Me.LayoutControlItem1.Name = "LayoutControlItem1"
        Me.LayoutControlItem1.Size = New System.Drawing.Size(635, 24)
        Me.LayoutControlItem1.Text = "SMTP Mail Server:"
        Me.LayoutControlItem1.TextAlignMode = DevExpress.XtraLayout.TextAlignModeItem.CustomSize
        Me.LayoutControlItem1.TextSize = New System.Drawing.Size(400, 13)
        Me.LayoutControlItem1.TextToControlDistance = 5
        '
        'LayoutControlItem2
        '
        Me.LayoutControlItem2.Control = Me.txtSMTPUser
        Me.LayoutControlItem2.CustomizationFormText = "SMTP User Name:"
        Me.LayoutControlItem2.Location = New System.Drawing.Point(0, 72)
        Me.LayoutControlItem2.Name = "LayoutControlItem2"
        Me.LayoutControlItem2.Size = New System.Drawing.Size(635, 24)
        Me.LayoutControlItem2.Text = "SMTP User Name:"
        Me.LayoutControlItem2.TextAlignMode = DevExpress.XtraLayout.TextAlignModeItem.CustomSize
        Me.LayoutControlItem2.TextSize = New System.Drawing.Size(400, 13)
        Me.LayoutControlItem2.TextToControlDistance = 5
        '
        'LayoutControlItem5
        '
        Me.LayoutControlItem5.Control = Me.txtSMTPPass
        Me.LayoutControlItem5.CustomizationFormText = "SMTP User Password:"
        Me.LayoutControlItem5.Location = New System.Drawing.Point(0, 96)
        Me.LayoutControlItem5.Name = "LayoutControlItem5"
        Me.LayoutControlItem5.Size = New System.Drawing.Size(635, 24)
        Me.LayoutControlItem5.Text = "SMTP User Password:"
        Me.LayoutControlItem5.TextAlignMode = DevExpress.XtraLayout.TextAlignModeItem.CustomSize
        Me.LayoutControlItem5.TextSize = New System.Drawing.Size(400, 13)
        Me.LayoutControlItem5.TextToControlDistance = 5
        '
        'LayoutControlItem6
        '
        Me.LayoutControlItem6.Control = Me.chkUseSSL
        Me.LayoutControlItem6.CustomizationFormText = "LayoutControlItem6"
        Me.LayoutControlItem6.Location = New System.Drawing.Point(0, 120)
        Me.LayoutControlItem6.Name = "LayoutControlItem6"
        Me.LayoutControlItem6.Size = New System.Drawing.Size(317, 24)
        Me.LayoutControlItem6.TextAlignMode = DevExpress.XtraLayout.TextAlignModeItem.CustomSize
        Me.LayoutControlItem6.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem6.TextToControlDistance = 0
        Me.LayoutControlItem6.TextVisible = False
        '
        'LayoutControlItem7
        '
        Me.LayoutControlItem7.Control = Me.txtPort
        Me.LayoutControlItem7.CustomizationFormText = "SMTP Server Port:"
        Me.LayoutControlItem7.Location = New System.Drawing.Point(0, 144)
        Me.LayoutControlItem7.Name = "LayoutControlItem7"
        Me.LayoutControlItem7.Size = New System.Drawing.Size(317, 24)
        Me.LayoutControlItem7.Text = "SMTP Server Port:"
        Me.LayoutControlItem7.TextAlignMode = DevExpress.XtraLayout.TextAlignModeItem.CustomSize
        Me.LayoutControlItem7.TextSize = New System.Drawing.Size(200, 13)
        Me.LayoutControlItem7.TextToControlDistance = 5
        '
        'LayoutControlItem3
        '
        Me.LayoutControlItem3.Control = Me.txtEmailFrom
        Me.LayoutControlItem3.CustomizationFormText = "Auto Reply Email Sender:"
        Me.LayoutControlItem3.Location = New System.Drawing.Point(0, 168)
        Me.LayoutControlItem3.Name = "LayoutControlItem3"
        Me.LayoutControlItem3.Size = New System.Drawing.Size(635, 24)
        Me.LayoutControlItem3.Text = "Auto Reply Email Sender:"
        Me.LayoutControlItem3.TextAlignMode = DevExpress.XtraLayout.TextAlignModeItem.CustomSize
        Me.LayoutControlItem3.TextSize = New System.Drawing.Size(400, 13)
        Me.LayoutControlItem3.TextToControlDistance = 5
        '
        'LayoutControlItem8
        '
        Me.LayoutControlItem8.Control = Me.txtTimeout
        Me.LayoutControlItem8.CustomizationFormText = "Timeout:"
        Me.LayoutControlItem8.Location = New System.Drawing.Point(317, 144)
        Me.LayoutControlItem8.MinSize = New System.Drawing.Size(259, 24)
        Me.LayoutControlItem8.Name = "LayoutControlItem8"
        Me.LayoutControlItem8.Size = New System.Drawing.Size(318, 24)
        Me.LayoutControlItem8.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom
        Me.LayoutControlItem8.Text = "Timeout"
        Me.LayoutControlItem8.TextAlignMode = DevExpress.XtraLayout.TextAlignModeItem.CustomSize
        Me.LayoutControlItem8.TextSize = New System.Drawing.Size(200, 13)
        Me.LayoutControlItem8.TextToControlDistance = 5
        '
        'EmptySpaceItem3
        '
        Me.EmptySpaceItem3.AllowHotTrack = False
        Me.EmptySpaceItem3.CustomizationFormText = "EmptySpaceItem3"
        Me.EmptySpaceItem3.Location = New System.Drawing.Point(0, 450)
        Me.EmptySpaceItem3.Name = "EmptySpaceItem3"
        Me.EmptySpaceItem3.Size = New System.Drawing.Size(635, 39)
        Me.EmptySpaceItem3.TextAlignMode = DevExpress.XtraLayout.TextAlignModeItem.CustomSize
        Me.EmptySpaceItem3.TextSize = New System.Drawing.Size(0, 0)
        '
        'LayoutControlItem28
        '
        Me.LayoutControlItem28.Control = Me.txtSMSFrom
        Me.LayoutControlItem28.CustomizationFormText = "SMS From:"
        Me.LayoutControlItem28.Location = New System.Drawing.Point(0, 192)
        Me.LayoutControlItem28.Name = "LayoutControlItem28"
        Me.LayoutControlItem28.Size = New System.Drawing.Size(635, 24)
        Me.LayoutControlItem28.Text = "SMS From (no number displayed if left blank):"
        Me.LayoutControlItem28.TextAlignMode = DevExpress.XtraLayout.TextAlignModeItem.CustomSize
        Me.LayoutControlItem28.TextSize = New System.Drawing.Size(400, 20)
        Me.LayoutControlItem28.TextToControlDistance = 5
        '
        'LayoutControlItem31
        '
        Me.LayoutControlItem31.Control = Me.txtSMSLogin
        Me.LayoutControlItem31.CustomizationFormText = "Username:"
        Me.LayoutControlItem31.Location = New System.Drawing.Point(0, 376)
        Me.LayoutControlItem31.Name = "LayoutControlItem31"
        Me.LayoutControlItem31.Size = New System.Drawing.Size(317, 24)
        Me.LayoutControlItem31.Text = "Global Email Notification Subscribers:"
        Me.LayoutControlItem31.TextSize = New System.Drawing.Size(191, 13)
        '
        'LayoutControlItem32
        '
        Me.LayoutControlItem32.Control = Me.txtSMSPassword
        Me.LayoutControlItem32.CustomizationFormText = "Password:"
        Me.LayoutControlItem32.Location = New System.Drawing.Point(317, 376)
        Me.LayoutControlItem32.Name = "LayoutControlItem32"
        Me.LayoutControlItem32.Size = New System.Drawing.Size(318, 24)
        Me.LayoutControlItem32.Text = "Password:"
        Me.LayoutControlItem32.TextSize = New System.Drawing.Size(191, 13)
        '
        'LayoutControlItem33
        '
        Me.LayoutControlItem33.Control = Me.txtNotificationEmailAddress
        Me.LayoutControlItem33.CustomizationFormText = "Global Email Notification Subscribers:"
        Me.LayoutControlItem33.Location = New System.Drawing.Point(0, 400)
        Me.LayoutControlItem33.Name = "LayoutControlItem33"
        Me.LayoutControlItem33.Size = New System.Drawing.Size(635, 24)
        Me.LayoutControlItem33.Text = "Global Email Notification Subscribers:"
        Me.LayoutControlItem33.TextSize = New System.Drawing.Size(191, 13)
        '
        'LayoutControlItem36
        '
        Me.LayoutControlItem36.Control = Me.rgrpSMSGlobalReplies
        Me.LayoutControlItem36.CustomizationFormText = "Reply Mark and Sweep handling"
        Me.LayoutControlItem36.Location = New System.Drawing.Point(0, 240)
        Me.LayoutControlItem36.Name = "LayoutControlItem36"
        Me.LayoutControlItem36.Size = New System.Drawing.Size(635, 136)
        Me.LayoutControlItem36.Text = "Reply Mark and Sweep handling"
        Me.LayoutControlItem36.TextLocation = DevExpress.Utils.Locations.Top
        Me.LayoutControlItem36.TextSize = New System.Drawing.Size(191, 13)
        '
        'LayoutControlItem46
        '
        Me.LayoutControlItem46.Control = Me.txtSMSProvider
        Me.LayoutControlItem46.CustomizationFormText = "SMS Provider"
        Me.LayoutControlItem46.Location = New System.Drawing.Point(0, 216)
        Me.LayoutControlItem46.Name = "LayoutControlItem46"
        Me.LayoutControlItem46.Size = New System.Drawing.Size(317, 24)
        Me.LayoutControlItem46.Text = "SMS Provider"
        Me.LayoutControlItem46.TextSize = New System.Drawing.Size(191, 13)
        '
        'EmptySpaceItem8
        '
        Me.EmptySpaceItem8.AllowHotTrack = False
        Me.EmptySpaceItem8.CustomizationFormText = "EmptySpaceItem8"
        Me.EmptySpaceItem8.Location = New System.Drawing.Point(317, 216)
        Me.EmptySpaceItem8.Name = "EmptySpaceItem8"
        Me.EmptySpaceItem8.Size = New System.Drawing.Size(318, 24)
        Me.EmptySpaceItem8.TextSize = New System.Drawing.Size(0, 0)
        '
        'LayoutControlItem47
        '
        Me.LayoutControlItem47.Control = Me.txtEmailThrottle
        Me.LayoutControlItem47.Image = CType(resources.GetObject("LayoutControlItem47.Image"), System.Drawing.Image)
        Me.LayoutControlItem47.Location = New System.Drawing.Point(317, 120)
        Me.LayoutControlItem47.Name = "LayoutControlItem47"
        Me.LayoutControlItem47.OptionsToolTip.IconAllowHtmlString = DevExpress.Utils.DefaultBoolean.[True]
        Me.LayoutControlItem47.OptionsToolTip.IconImmediateToolTip = True
        Me.LayoutControlItem47.OptionsToolTip.IconToolTip = "Daily comma delimited list of email addresses report shall be sent to regarding" & _
            " email throttle and license counts.<br><br>Email addresses should be separated with" & _
            " a comma."
        Me.LayoutControlItem47.OptionsToolTip.IconToolTipIconType = DevExpress.Utils.ToolTipIconType.Hand
        Me.LayoutControlItem47.OptionsToolTip.IconToolTipTitle = "Report Subscribers"
        Me.LayoutControlItem47.OptionsToolTip.ImmediateToolTip = True
        Me.LayoutControlItem47.Size = New System.Drawing.Size(318, 24)
        Me.LayoutControlItem47.Text = "Daily Email Throttle Notification:"
        Me.LayoutControlItem47.TextSize = New System.Drawing.Size(191, 16)
        '
        'LayoutControlItem12
        '
        Me.LayoutControlItem12.Control = Me.btnOK
        Me.LayoutControlItem12.CustomizationFormText = "LayoutControlItem12"
        Me.LayoutControlItem12.Location = New System.Drawing.Point(0, 489)
        Me.LayoutControlItem12.Name = "LayoutControlItem12"
        Me.LayoutControlItem12.Size = New System.Drawing.Size(635, 26)
        Me.LayoutControlItem12.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem12.TextVisible = False
        '
        'LayoutControlItem15
        '
        Me.LayoutControlItem15.Control = Me.btnSendRemindersNow
        Me.LayoutControlItem15.CustomizationFormText = "LayoutControlItem15"
        Me.LayoutControlItem15.Location = New System.Drawing.Point(0, 515)
        Me.LayoutControlItem15.Name = "LayoutControlItem15"
        Me.LayoutControlItem15.Size = New System.Drawing.Size(317, 26)
        Me.LayoutControlItem15.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem15.TextVisible = False
        '
        'LayoutControlItem14
        '
        Me.LayoutControlItem14.Control = Me.btnLoadFromRegistry
        Me.LayoutControlItem14.CustomizationFormText = "LayoutControlItem14"
        Me.LayoutControlItem14.Location = New System.Drawing.Point(317, 515)
        Me.LayoutControlItem14.Name = "LayoutControlItem14"
        Me.LayoutControlItem14.Size = New System.Drawing.Size(318, 26)
        Me.LayoutControlItem14.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem14.TextVisible = False
        '
        'LayoutControlItem48
        '
        Me.LayoutControlItem48.Control = Me.btnTestSMS
        Me.LayoutControlItem48.Location = New System.Drawing.Point(0, 424)
        Me.LayoutControlItem48.Name = "LayoutControlItem48"
        Me.LayoutControlItem48.Size = New System.Drawing.Size(317, 26)
        Me.LayoutControlItem48.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem48.TextVisible = False
        '
        'LayoutControlItem49
        '
        Me.LayoutControlItem49.Control = Me.btnTestEmail
        Me.LayoutControlItem49.Location = New System.Drawing.Point(317, 424)
        Me.LayoutControlItem49.Name = "LayoutControlItem49"
        Me.LayoutControlItem49.Size = New System.Drawing.Size(318, 26)
        Me.LayoutControlItem49.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem49.TextVisible = False
        '
        'LayoutControlGroup3
        '
        Me.LayoutControlGroup3.CaptionImage = Global.My.Resources.Resources.calendar_clock_16
        Me.LayoutControlGroup3.CustomizationFormText = "Daily Schedule"
        Me.LayoutControlGroup3.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LayoutControlItem16, Me.LayoutControlItem17, Me.LayoutControlItem19, Me.LayoutControlItem18, Me.LayoutControlItem22, Me.LayoutControlItem21, Me.LayoutControlItem20, Me.SimpleLabelItem1, Me.SimpleLabelItem2, Me.SimpleLabelItem3, Me.EmptySpaceItem4, Me.LayoutControlGroup4, Me.LayoutControlGroup5, Me.LayoutControlGroup6, Me.LayoutControlItem25})
        Me.LayoutControlGroup3.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlGroup3.Name = "LayoutControlGroup3"
        Me.LayoutControlGroup3.Size = New System.Drawing.Size(635, 541)
        Me.LayoutControlGroup3.Text = "Daily Schedule"
        '
        'LayoutControlItem16
        '
        Me.LayoutControlItem16.Control = Me.Monday
        Me.LayoutControlItem16.CustomizationFormText = "Monday"
        Me.LayoutControlItem16.Location = New System.Drawing.Point(0, 24)
        Me.LayoutControlItem16.Name = "LayoutControlItem16"
        Me.LayoutControlItem16.Size = New System.Drawing.Size(322, 24)
        Me.LayoutControlItem16.Text = "Monday"
        Me.LayoutControlItem16.TextAlignMode = DevExpress.XtraLayout.TextAlignModeItem.CustomSize
        Me.LayoutControlItem16.TextSize = New System.Drawing.Size(60, 13)
        Me.LayoutControlItem16.TextToControlDistance = 5
        '
        'LayoutControlItem17
        '
        Me.LayoutControlItem17.Control = Me.Tuesday
        Me.LayoutControlItem17.CustomizationFormText = "Tuesday"
        Me.LayoutControlItem17.Location = New System.Drawing.Point(0, 48)
        Me.LayoutControlItem17.Name = "LayoutControlItem17"
        Me.LayoutControlItem17.Size = New System.Drawing.Size(322, 24)
        Me.LayoutControlItem17.Text = "Tuesday"
        Me.LayoutControlItem17.TextAlignMode = DevExpress.XtraLayout.TextAlignModeItem.CustomSize
        Me.LayoutControlItem17.TextSize = New System.Drawing.Size(60, 13)
        Me.LayoutControlItem17.TextToControlDistance = 5
        '
        'LayoutControlItem19
        '
        Me.LayoutControlItem19.Control = Me.Wednesday
        Me.LayoutControlItem19.CustomizationFormText = "Wednesday"
        Me.LayoutControlItem19.Location = New System.Drawing.Point(0, 72)
        Me.LayoutControlItem19.Name = "LayoutControlItem19"
        Me.LayoutControlItem19.Size = New System.Drawing.Size(322, 24)
        Me.LayoutControlItem19.Text = "Wednesday"
        Me.LayoutControlItem19.TextAlignMode = DevExpress.XtraLayout.TextAlignModeItem.CustomSize
        Me.LayoutControlItem19.TextSize = New System.Drawing.Size(60, 13)
        Me.LayoutControlItem19.TextToControlDistance = 5
        '
        'LayoutControlItem18
        '
        Me.LayoutControlItem18.Control = Me.Thursday
        Me.LayoutControlItem18.CustomizationFormText = "Thursday"
        Me.LayoutControlItem18.Location = New System.Drawing.Point(0, 96)
        Me.LayoutControlItem18.Name = "LayoutControlItem18"
        Me.LayoutControlItem18.Size = New System.Drawing.Size(322, 24)
        Me.LayoutControlItem18.Text = "Thursday"
        Me.LayoutControlItem18.TextAlignMode = DevExpress.XtraLayout.TextAlignModeItem.CustomSize
        Me.LayoutControlItem18.TextSize = New System.Drawing.Size(60, 13)
        Me.LayoutControlItem18.TextToControlDistance = 5
        '
        'LayoutControlItem22
        '
        Me.LayoutControlItem22.Control = Me.Friday
        Me.LayoutControlItem22.CustomizationFormText = "Friday"
        Me.LayoutControlItem22.Location = New System.Drawing.Point(0, 120)
        Me.LayoutControlItem22.Name = "LayoutControlItem22"
        Me.LayoutControlItem22.Size = New System.Drawing.Size(322, 24)
        Me.LayoutControlItem22.Text = "Friday"
        Me.LayoutControlItem22.TextAlignMode = DevExpress.XtraLayout.TextAlignModeItem.CustomSize
        Me.LayoutControlItem22.TextSize = New System.Drawing.Size(60, 13)
        Me.LayoutControlItem22.TextToControlDistance = 5
        '
        'LayoutControlItem21
        '
        Me.LayoutControlItem21.Control = Me.Saturday
        Me.LayoutControlItem21.CustomizationFormText = "Saturday"
        Me.LayoutControlItem21.Location = New System.Drawing.Point(0, 144)
        Me.LayoutControlItem21.Name = "LayoutControlItem21"
        Me.LayoutControlItem21.Size = New System.Drawing.Size(322, 24)
        Me.LayoutControlItem21.Text = "Saturday"
        Me.LayoutControlItem21.TextAlignMode = DevExpress.XtraLayout.TextAlignModeItem.CustomSize
        Me.LayoutControlItem21.TextSize = New System.Drawing.Size(60, 13)
        Me.LayoutControlItem21.TextToControlDistance = 5
        '
        'LayoutControlItem20
        '
        Me.LayoutControlItem20.Control = Me.Sunday
        Me.LayoutControlItem20.CustomizationFormText = "Sunday"
        Me.LayoutControlItem20.Location = New System.Drawing.Point(0, 168)
        Me.LayoutControlItem20.Name = "LayoutControlItem20"
        Me.LayoutControlItem20.Size = New System.Drawing.Size(322, 113)
        Me.LayoutControlItem20.Text = "Sunday"
        Me.LayoutControlItem20.TextAlignMode = DevExpress.XtraLayout.TextAlignModeItem.CustomSize
        Me.LayoutControlItem20.TextSize = New System.Drawing.Size(60, 13)
        Me.LayoutControlItem20.TextToControlDistance = 5
        '
        'SimpleLabelItem1
        '
        Me.SimpleLabelItem1.AllowHotTrack = False
        Me.SimpleLabelItem1.CustomizationFormText = "SimpleLabelItem1"
        Me.SimpleLabelItem1.Location = New System.Drawing.Point(0, 0)
        Me.SimpleLabelItem1.MaxSize = New System.Drawing.Size(322, 24)
        Me.SimpleLabelItem1.MinSize = New System.Drawing.Size(322, 24)
        Me.SimpleLabelItem1.Name = "SimpleLabelItem1"
        Me.SimpleLabelItem1.Size = New System.Drawing.Size(322, 24)
        Me.SimpleLabelItem1.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom
        Me.SimpleLabelItem1.Text = "SimpleLabelItem1"
        Me.SimpleLabelItem1.TextAlignMode = DevExpress.XtraLayout.TextAlignModeItem.AutoSize
        Me.SimpleLabelItem1.TextSize = New System.Drawing.Size(174, 13)
        '
        'SimpleLabelItem2
        '
        Me.SimpleLabelItem2.AllowHotTrack = False
        Me.SimpleLabelItem2.AppearanceItemCaption.Options.UseTextOptions = True
        Me.SimpleLabelItem2.AppearanceItemCaption.TextOptions.WordWrap = DevExpress.Utils.WordWrap.NoWrap
        Me.SimpleLabelItem2.CustomizationFormText = resources.GetString("SimpleLabelItem2.CustomizationFormText")
        Me.SimpleLabelItem2.Location = New System.Drawing.Point(0, 281)
        Me.SimpleLabelItem2.MinSize = New System.Drawing.Size(54, 24)
        Me.SimpleLabelItem2.Name = "SimpleLabelItem2"
        Me.SimpleLabelItem2.Size = New System.Drawing.Size(635, 117)
        Me.SimpleLabelItem2.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom
        Me.SimpleLabelItem2.Text = resources.GetString("SimpleLabelItem2.Text")
        Me.SimpleLabelItem2.TextAlignMode = DevExpress.XtraLayout.TextAlignModeItem.CustomSize
        Me.SimpleLabelItem2.TextSize = New System.Drawing.Size(50, 20)
        '
        'SimpleLabelItem3
        '
        Me.SimpleLabelItem3.AllowHotTrack = False
        Me.SimpleLabelItem3.AppearanceItemCaption.Options.UseTextOptions = True
        Me.SimpleLabelItem3.AppearanceItemCaption.TextOptions.WordWrap = DevExpress.Utils.WordWrap.NoWrap
        Me.SimpleLabelItem3.CustomizationFormText = "Note: Logs are available for review at the bottom of the Scheduler Service Monito" & _
            "ring window.<br><br>Use this window to configure settings for the SMS Reminder Sc" & _
            "heduler service."
        Me.SimpleLabelItem3.Location = New System.Drawing.Point(0, 398)
        Me.SimpleLabelItem3.MinSize = New System.Drawing.Size(178, 17)
        Me.SimpleLabelItem3.Name = "SimpleLabelItem3"
        Me.SimpleLabelItem3.Size = New System.Drawing.Size(635, 117)
        Me.SimpleLabelItem3.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom
        Me.SimpleLabelItem3.Text = resources.GetString("SimpleLabelItem3.Text")
        Me.SimpleLabelItem3.TextAlignMode = DevExpress.XtraLayout.TextAlignModeItem.AutoSize
        Me.SimpleLabelItem3.TextSize = New System.Drawing.Size(1058, 13)
        '
        'EmptySpaceItem4
        '
        Me.EmptySpaceItem4.AllowHotTrack = False
        Me.EmptySpaceItem4.CustomizationFormText = "EmptySpaceItem4"
        Me.EmptySpaceItem4.Location = New System.Drawing.Point(322, 271)
        Me.EmptySpaceItem4.Name = "EmptySpaceItem4"
        Me.EmptySpaceItem4.Size = New System.Drawing.Size(313, 10)
        Me.EmptySpaceItem4.TextSize = New System.Drawing.Size(0, 0)
        '
        'LayoutControlGroup4
        '
        Me.LayoutControlGroup4.CustomizationFormText = "LayoutControlGroup4"
        Me.LayoutControlGroup4.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LayoutControlItem27, Me.LayoutControlItem26, Me.LayoutControlItem23, Me.LayoutControlItem24})
        Me.LayoutControlGroup4.Location = New System.Drawing.Point(322, 0)
        Me.LayoutControlGroup4.Name = "LayoutControlGroup4"
        Me.LayoutControlGroup4.Size = New System.Drawing.Size(313, 91)
        Me.LayoutControlGroup4.Text = "LayoutControlGroup4"
        '
        'LayoutControlItem27
        '
        Me.LayoutControlItem27.Control = Me.chkSch2Enabled
        Me.LayoutControlItem27.CustomizationFormText = "LayoutControlItem27"
        Me.LayoutControlItem27.Location = New System.Drawing.Point(211, 24)
        Me.LayoutControlItem27.Name = "LayoutControlItem27"
        Me.LayoutControlItem27.Size = New System.Drawing.Size(78, 24)
        Me.LayoutControlItem27.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem27.TextVisible = False
        '
        'LayoutControlItem26
        '
        Me.LayoutControlItem26.Control = Me.chkSch1Enabled
        Me.LayoutControlItem26.CustomizationFormText = "LayoutControlItem26"
        Me.LayoutControlItem26.Location = New System.Drawing.Point(211, 0)
        Me.LayoutControlItem26.Name = "LayoutControlItem26"
        Me.LayoutControlItem26.Size = New System.Drawing.Size(78, 24)
        Me.LayoutControlItem26.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem26.TextVisible = False
        '
        'LayoutControlItem23
        '
        Me.LayoutControlItem23.Control = Me.sch1Time
        Me.LayoutControlItem23.CustomizationFormText = "#1 Time:"
        Me.LayoutControlItem23.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlItem23.MinSize = New System.Drawing.Size(1, 24)
        Me.LayoutControlItem23.Name = "LayoutControlItem23"
        Me.LayoutControlItem23.Size = New System.Drawing.Size(211, 24)
        Me.LayoutControlItem23.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom
        Me.LayoutControlItem23.Text = "#1 Time:"
        Me.LayoutControlItem23.TextAlignMode = DevExpress.XtraLayout.TextAlignModeItem.AutoSize
        Me.LayoutControlItem23.TextSize = New System.Drawing.Size(111, 13)
        Me.LayoutControlItem23.TextToControlDistance = 5
        '
        'LayoutControlItem24
        '
        Me.LayoutControlItem24.Control = Me.sch2Time
        Me.LayoutControlItem24.CustomizationFormText = "#2 Time:"
        Me.LayoutControlItem24.Location = New System.Drawing.Point(0, 24)
        Me.LayoutControlItem24.Name = "LayoutControlItem24"
        Me.LayoutControlItem24.Size = New System.Drawing.Size(211, 24)
        Me.LayoutControlItem24.Text = "#2 Time:"
        Me.LayoutControlItem24.TextAlignMode = DevExpress.XtraLayout.TextAlignModeItem.AutoSize
        Me.LayoutControlItem24.TextSize = New System.Drawing.Size(111, 13)
        Me.LayoutControlItem24.TextToControlDistance = 5
        '
        'LayoutControlGroup5
        '
        Me.LayoutControlGroup5.CustomizationFormText = "Reply Settings"
        Me.LayoutControlGroup5.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LayoutControlItem34, Me.LayoutControlItem35})
        Me.LayoutControlGroup5.Location = New System.Drawing.Point(322, 91)
        Me.LayoutControlGroup5.Name = "LayoutControlGroup5"
        Me.LayoutControlGroup5.Size = New System.Drawing.Size(313, 90)
        Me.LayoutControlGroup5.Text = "Reply Settings"
        '
        'LayoutControlItem34
        '
        Me.LayoutControlItem34.Control = Me.chkSMSRepliesEnabled
        Me.LayoutControlItem34.CustomizationFormText = "LayoutControlItem34"
        Me.LayoutControlItem34.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlItem34.Name = "LayoutControlItem34"
        Me.LayoutControlItem34.Size = New System.Drawing.Size(289, 23)
        Me.LayoutControlItem34.TextAlignMode = DevExpress.XtraLayout.TextAlignModeItem.CustomSize
        Me.LayoutControlItem34.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem34.TextToControlDistance = 0
        Me.LayoutControlItem34.TextVisible = False
        '
        'LayoutControlItem35
        '
        Me.LayoutControlItem35.Control = Me.txtCheckForRepliesRunEvery
        Me.LayoutControlItem35.CustomizationFormText = "Scan Replies every (mins)"
        Me.LayoutControlItem35.Location = New System.Drawing.Point(0, 23)
        Me.LayoutControlItem35.Name = "LayoutControlItem35"
        Me.LayoutControlItem35.Size = New System.Drawing.Size(289, 24)
        Me.LayoutControlItem35.Text = "Scan Replies every (mins)"
        Me.LayoutControlItem35.TextSize = New System.Drawing.Size(191, 13)
        '
        'LayoutControlGroup6
        '
        Me.LayoutControlGroup6.CustomizationFormText = "Tasks List"
        Me.LayoutControlGroup6.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LayoutControlItem11, Me.LayoutControlItem10})
        Me.LayoutControlGroup6.Location = New System.Drawing.Point(322, 181)
        Me.LayoutControlGroup6.Name = "LayoutControlGroup6"
        Me.LayoutControlGroup6.Size = New System.Drawing.Size(313, 90)
        Me.LayoutControlGroup6.Text = "Tasks List"
        '
        'LayoutControlItem11
        '
        Me.LayoutControlItem11.Control = Me.schTaskLists
        Me.LayoutControlItem11.CustomizationFormText = "Send Tasks List at: "
        Me.LayoutControlItem11.Location = New System.Drawing.Point(0, 23)
        Me.LayoutControlItem11.Name = "LayoutControlItem11"
        Me.LayoutControlItem11.Size = New System.Drawing.Size(289, 24)
        Me.LayoutControlItem11.Text = "Send Tasks List at: "
        Me.LayoutControlItem11.TextSize = New System.Drawing.Size(191, 13)
        '
        'LayoutControlItem10
        '
        Me.LayoutControlItem10.Control = Me.chkSendTasksList
        Me.LayoutControlItem10.CustomizationFormText = "LayoutControlItem10"
        Me.LayoutControlItem10.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlItem10.Name = "LayoutControlItem10"
        Me.LayoutControlItem10.Size = New System.Drawing.Size(289, 23)
        Me.LayoutControlItem10.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem10.TextVisible = False
        '
        'LayoutControlItem25
        '
        Me.LayoutControlItem25.Control = Me.btnUpdateSchedule
        Me.LayoutControlItem25.CustomizationFormText = "LayoutControlItem25"
        Me.LayoutControlItem25.Location = New System.Drawing.Point(0, 515)
        Me.LayoutControlItem25.Name = "LayoutControlItem25"
        Me.LayoutControlItem25.Size = New System.Drawing.Size(635, 26)
        Me.LayoutControlItem25.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem25.TextVisible = False
        '
        'EmptySpaceItem9
        '
        Me.EmptySpaceItem9.AllowHotTrack = False
        Me.EmptySpaceItem9.Location = New System.Drawing.Point(0, 591)
        Me.EmptySpaceItem9.Name = "EmptySpaceItem9"
        Me.EmptySpaceItem9.Size = New System.Drawing.Size(329, 26)
        Me.EmptySpaceItem9.TextSize = New System.Drawing.Size(0, 0)
        '
        'LayoutControlItem40
        '
        Me.LayoutControlItem40.CustomizationFormText = "LayoutControlItem40"
        Me.LayoutControlItem40.Location = New System.Drawing.Point(0, 72)
        Me.LayoutControlItem40.Name = "LayoutControlItem40"
        Me.LayoutControlItem40.Size = New System.Drawing.Size(636, 1)
        Me.LayoutControlItem40.TextSize = New System.Drawing.Size(50, 20)
        '
        'SchedulerMainForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(679, 637)
        Me.Controls.Add(Me.LayoutControl1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "SchedulerMainForm"
        Me.Text = "MP Scheduler Service Settings"
        CType(Me.sch1Time.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LayoutControl1.ResumeLayout(False)
        CType(Me.chkEnableSyncOnlineAppts.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkEnablePractScheduleUpdate.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtOnlineAppointmentSyncPeriod.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtOnlinePractitionerSchedule.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtOnlineBookingPassword.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtOnlineBookingUsername.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtOnlineBookingDatabase.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtOnlineBookingServer.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtEmailThrottle.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtSMSProvider.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.rgrpSMSGlobalReplies.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.schTaskLists.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkSendTasksList.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtCheckForRepliesRunEvery.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkSMSRepliesEnabled.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtNotificationEmailAddress.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtSMSPassword.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtSMSLogin.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtSMSFrom.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkSch2Enabled.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkSch1Enabled.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sch2Time.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Wednesday.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Saturday.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Sunday.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Friday.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Thursday.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Tuesday.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Monday.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtDBName.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtTimeout.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtPort.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkUseSSL.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtSMTPPass.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtSQLServer.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtEmailFrom.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtSMTPUser.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtSMTPServer.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlGroup7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem29, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem30, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem37, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem38, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem39, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem41, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem42, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem43, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem44, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem45, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem13, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TabbedControlGroup1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlGroup2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem9, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem8, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem28, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem31, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem32, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem33, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem36, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem46, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem8, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem47, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem12, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem15, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem14, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem48, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem49, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlGroup3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem16, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem17, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem19, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem18, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem22, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem21, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem20, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SimpleLabelItem1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SimpleLabelItem2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SimpleLabelItem3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlGroup4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem27, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem26, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem23, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem24, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlGroup5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem34, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem35, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlGroup6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem11, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem10, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem25, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem9, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem40, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub


End Class
End Namespace
