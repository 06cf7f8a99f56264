Namespace Serial.Devices.Control
    Partial Class controlSessionDownload

#Region " Controls Declarations "
        Friend WithEvents IL As System.Windows.Forms.ImageList
        Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
        Friend WithEvents btnDownload As System.Windows.Forms.Button
        Friend WithEvents LEDBlue As System.Windows.Forms.PictureBox
        Friend WithEvents LEDGreen As System.Windows.Forms.PictureBox
        Friend WithEvents LEDNone As System.Windows.Forms.PictureBox
        Friend WithEvents LEDRed As System.Windows.Forms.PictureBox
        Friend WithEvents LEDYellow As System.Windows.Forms.PictureBox
        Friend WithEvents LV As System.Windows.Forms.ListView
        Friend WithEvents tbxStatus As System.Windows.Forms.TextBox
        Friend WithEvents btnStart As System.Windows.Forms.Button
        Friend WithEvents LEDStatus As System.Windows.Forms.PictureBox
        Friend WithEvents lblStatus As System.Windows.Forms.Label
        Friend WithEvents btnStop As System.Windows.Forms.Button
        Friend WithEvents cboPlugins As System.Windows.Forms.ComboBox
        Friend WithEvents lblSessionDevice As System.Windows.Forms.Label
        Friend WithEvents btnDelete As System.Windows.Forms.Button
        Friend WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu
        Friend WithEvents cmnuViewCapturedData As System.Windows.Forms.MenuItem
        Friend WithEvents cmnuSupportedDataLoggers As System.Windows.Forms.MenuItem
#End Region

        Protected components As System.ComponentModel.IContainer = Nothing

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            Try
                If Not IsNothing(m_fView) Then
                    m_fView.Close()
                End If
                If Not IsNothing(m_session) Then
                    If m_session.isConnected Then
                        m_session.disConnect()
                    End If
                    m_session = Nothing
                End If
                If Not IsNothing(m_indicators) Then
                    m_indicators.Dispose(True)
                    m_indicators = Nothing
                End If

            Catch
                ' fuhgeddaboudit!!
            End Try
            MyBase.Dispose(disposing)
        End Sub

#Region " Control definition "
        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.LV = New System.Windows.Forms.ListView
            Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
            Me.ContextMenu1 = New System.Windows.Forms.ContextMenu
            Me.cmnuViewCapturedData = New System.Windows.Forms.MenuItem
            Me.cmnuSupportedDataLoggers = New System.Windows.Forms.MenuItem
            Me.btnStart = New System.Windows.Forms.Button
            Me.btnDownload = New System.Windows.Forms.Button
            Me.tbxStatus = New System.Windows.Forms.TextBox
            Me.LEDBlue = New System.Windows.Forms.PictureBox
            Me.LEDGreen = New System.Windows.Forms.PictureBox
            Me.LEDNone = New System.Windows.Forms.PictureBox
            Me.LEDRed = New System.Windows.Forms.PictureBox
            Me.LEDYellow = New System.Windows.Forms.PictureBox
            Me.LEDStatus = New System.Windows.Forms.PictureBox
            Me.lblStatus = New System.Windows.Forms.Label
            Me.btnStop = New System.Windows.Forms.Button
            Me.cboPlugins = New System.Windows.Forms.ComboBox
            Me.lblSessionDevice = New System.Windows.Forms.Label
            Me.btnDelete = New System.Windows.Forms.Button
            CType(Me.LEDBlue, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.LEDGreen, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.LEDNone, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.LEDRed, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.LEDYellow, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.LEDStatus, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.SuspendLayout()
            '
            'LV
            '
            Me.LV.CheckBoxes = True
            Me.LV.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1})
            Me.LV.ContextMenu = Me.ContextMenu1
            Me.LV.FullRowSelect = True
            Me.LV.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
            Me.LV.Location = New System.Drawing.Point(8, 56)
            Me.LV.Name = "LV"
            Me.LV.Size = New System.Drawing.Size(184, 97)
            Me.LV.TabIndex = 3
            Me.LV.UseCompatibleStateImageBehavior = False
            Me.LV.View = System.Windows.Forms.View.Details
            '
            'ColumnHeader1
            '
            Me.ColumnHeader1.Text = "Data Files:"
            Me.ColumnHeader1.Width = 150
            '
            'ContextMenu1
            '
            Me.ContextMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.cmnuViewCapturedData, Me.cmnuSupportedDataLoggers})
            '
            'cmnuViewCapturedData
            '
            Me.cmnuViewCapturedData.Index = 0
            Me.cmnuViewCapturedData.Shortcut = System.Windows.Forms.Shortcut.F1
            Me.cmnuViewCapturedData.Text = "View Captured Data..."
            '
            'cmnuSupportedDataLoggers
            '
            Me.cmnuSupportedDataLoggers.Index = 1
            Me.cmnuSupportedDataLoggers.Shortcut = System.Windows.Forms.Shortcut.F2
            Me.cmnuSupportedDataLoggers.Text = "Supported Data Loggers..."
            '
            'btnStart
            '
            Me.btnStart.Location = New System.Drawing.Point(122, 0)
            Me.btnStart.Name = "btnStart"
            Me.btnStart.Size = New System.Drawing.Size(111, 23)
            Me.btnStart.TabIndex = 6
            Me.btnStart.Text = "Start Device"
            '
            'btnDownload
            '
            Me.btnDownload.Location = New System.Drawing.Point(8, 160)
            Me.btnDownload.Name = "btnDownload"
            Me.btnDownload.Size = New System.Drawing.Size(75, 23)
            Me.btnDownload.TabIndex = 4
            Me.btnDownload.Text = "Download Selected Sessions"
            '
            'tbxStatus
            '
            Me.tbxStatus.AcceptsReturn = True
            Me.tbxStatus.AcceptsTab = True
            Me.tbxStatus.Location = New System.Drawing.Point(4, 188)
            Me.tbxStatus.Name = "tbxStatus"
            Me.tbxStatus.Size = New System.Drawing.Size(100, 22)
            Me.tbxStatus.TabIndex = 13
            '
            'LEDBlue
            '
            Me.LEDBlue.Location = New System.Drawing.Point(76, 92)
            Me.LEDBlue.Name = "LEDBlue"
            Me.LEDBlue.Size = New System.Drawing.Size(100, 50)
            Me.LEDBlue.TabIndex = 15
            Me.LEDBlue.TabStop = False
            Me.LEDBlue.Visible = False
            '
            'LEDGreen
            '
            Me.LEDGreen.Location = New System.Drawing.Point(92, 104)
            Me.LEDGreen.Name = "LEDGreen"
            Me.LEDGreen.Size = New System.Drawing.Size(100, 50)
            Me.LEDGreen.TabIndex = 12
            Me.LEDGreen.TabStop = False
            Me.LEDGreen.Visible = False
            '
            'LEDNone
            '
            Me.LEDNone.Location = New System.Drawing.Point(108, 100)
            Me.LEDNone.Name = "LEDNone"
            Me.LEDNone.Size = New System.Drawing.Size(100, 50)
            Me.LEDNone.TabIndex = 11
            Me.LEDNone.TabStop = False
            Me.LEDNone.Visible = False
            '
            'LEDRed
            '
            Me.LEDRed.Location = New System.Drawing.Point(100, 80)
            Me.LEDRed.Name = "LEDRed"
            Me.LEDRed.Size = New System.Drawing.Size(100, 50)
            Me.LEDRed.TabIndex = 10
            Me.LEDRed.TabStop = False
            Me.LEDRed.Visible = False
            '
            'LEDYellow
            '
            Me.LEDYellow.Location = New System.Drawing.Point(20, 96)
            Me.LEDYellow.Name = "LEDYellow"
            Me.LEDYellow.Size = New System.Drawing.Size(100, 50)
            Me.LEDYellow.TabIndex = 9
            Me.LEDYellow.TabStop = False
            Me.LEDYellow.Visible = False
            '
            'LEDStatus
            '
            Me.LEDStatus.BackColor = System.Drawing.Color.Transparent
            Me.LEDStatus.Location = New System.Drawing.Point(4, 4)
            Me.LEDStatus.Name = "LEDStatus"
            Me.LEDStatus.Size = New System.Drawing.Size(28, 20)
            Me.LEDStatus.TabIndex = 8
            Me.LEDStatus.TabStop = False
            '
            'lblStatus
            '
            Me.lblStatus.Location = New System.Drawing.Point(20, 4)
            Me.lblStatus.Name = "lblStatus"
            Me.lblStatus.Size = New System.Drawing.Size(100, 23)
            Me.lblStatus.TabIndex = 7
            Me.lblStatus.Text = "Not connected..."
            '
            'btnStop
            '
            Me.btnStop.Location = New System.Drawing.Point(136, 0)
            Me.btnStop.Name = "btnStop"
            Me.btnStop.Size = New System.Drawing.Size(75, 23)
            Me.btnStop.TabIndex = 14
            Me.btnStop.Text = "Stop"
            '
            'cboPlugins
            '
            Me.cboPlugins.Location = New System.Drawing.Point(84, 32)
            Me.cboPlugins.Name = "cboPlugins"
            Me.cboPlugins.Size = New System.Drawing.Size(121, 24)
            Me.cboPlugins.TabIndex = 1
            '
            'lblSessionDevice
            '
            Me.lblSessionDevice.Location = New System.Drawing.Point(-9, 32)
            Me.lblSessionDevice.Name = "lblSessionDevice"
            Me.lblSessionDevice.Size = New System.Drawing.Size(113, 21)
            Me.lblSessionDevice.TabIndex = 2
            Me.lblSessionDevice.Text = "Data Logger:"
            Me.lblSessionDevice.TextAlign = System.Drawing.ContentAlignment.MiddleRight
            '
            'btnDelete
            '
            Me.btnDelete.Location = New System.Drawing.Point(92, 160)
            Me.btnDelete.Name = "btnDelete"
            Me.btnDelete.Size = New System.Drawing.Size(75, 23)
            Me.btnDelete.TabIndex = 0
            Me.btnDelete.Text = "Delete Selected Sessions"
            '
            'controlSessionDownload
            '
            Me.ContextMenu = Me.ContextMenu1
            Me.Controls.Add(Me.lblSessionDevice)
            Me.Controls.Add(Me.lblStatus)
            Me.Controls.Add(Me.btnDelete)
            Me.Controls.Add(Me.cboPlugins)
            Me.Controls.Add(Me.LV)
            Me.Controls.Add(Me.btnDownload)
            Me.Controls.Add(Me.btnStart)
            Me.Controls.Add(Me.LEDStatus)
            Me.Controls.Add(Me.LEDYellow)
            Me.Controls.Add(Me.LEDRed)
            Me.Controls.Add(Me.LEDNone)
            Me.Controls.Add(Me.LEDGreen)
            Me.Controls.Add(Me.tbxStatus)
            Me.Controls.Add(Me.btnStop)
            Me.Controls.Add(Me.LEDBlue)
            Me.Name = "controlSessionDownload"
            Me.Size = New System.Drawing.Size(333, 224)
            CType(Me.LEDBlue, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.LEDGreen, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.LEDNone, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.LEDRed, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.LEDYellow, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.LEDStatus, System.ComponentModel.ISupportInitialize).EndInit()
            Me.ResumeLayout(False)
            Me.PerformLayout()

        End Sub
#End Region

    End Class
End Namespace
