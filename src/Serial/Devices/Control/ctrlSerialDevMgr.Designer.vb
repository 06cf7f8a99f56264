Namespace Serial.Devices.Control

    Partial Class ctrlSerialDevMgr
        Inherits System.Windows.Forms.UserControl

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            Try
                If Not IsNothing(m_fView) Then m_fView.Close()
                If Not IsNothing(m_indicators) Then
                    With m_indicators
                        .Dispose(True)
                    End With
                    m_indicators = Nothing
                End If


                'NOTE: DO NOT REMOVE THE FOLLOWING LINES. REQUIRED BY WINFORMS DESIGNER
                If disposing Then
                    If Not components Is Nothing Then
                        components.Dispose()
                    End If
                End If
            Catch
            End Try
            MyBase.Dispose(disposing)
        End Sub

        Private components As System.ComponentModel.IContainer

        Friend WithEvents ImageList As System.Windows.Forms.ImageList
        Friend WithEvents _ctrlSerialDevMgr_Toolbars_Dock_Area_Left As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
        Friend WithEvents _ctrlSerialDevMgr_Toolbars_Dock_Area_Right As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
        Friend WithEvents _ctrlSerialDevMgr_Toolbars_Dock_Area_Top As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
        Friend WithEvents _ctrlSerialDevMgr_Toolbars_Dock_Area_Bottom As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
        Friend WithEvents toolbarMgr As Infragistics.Win.UltraWinToolbars.UltraToolbarsManager
        Friend WithEvents tmrFlash As System.Windows.Forms.Timer
        Friend WithEvents panelSerialDevices As System.Windows.Forms.Panel
        Friend WithEvents ubtnScales As Infragistics.Win.Misc.UltraButton
        Friend WithEvents ubtnReader As Infragistics.Win.Misc.UltraButton
        Friend WithEvents UltraDropDownButton1 As Infragistics.Win.Misc.UltraDropDownButton
        Friend WithEvents btnStart As System.Windows.Forms.Button
        Friend WithEvents btnStop As System.Windows.Forms.Button

        'NOTE: The following procedure is required by the Windows Form Designer
        'It can be modified using the Windows Form Designer.  
        'Do not modify it using the code editor.
        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.components = New System.ComponentModel.Container
            Dim UltraToolbar1 As Infragistics.Win.UltraWinToolbars.UltraToolbar = New Infragistics.Win.UltraWinToolbars.UltraToolbar("tbar")
            Dim PopupMenuTool1 As Infragistics.Win.UltraWinToolbars.PopupMenuTool = New Infragistics.Win.UltraWinToolbars.PopupMenuTool("Options")
            Dim PopupMenuTool2 As Infragistics.Win.UltraWinToolbars.PopupMenuTool = New Infragistics.Win.UltraWinToolbars.PopupMenuTool("Options")
            Dim ButtonTool1 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Start")
            Dim ButtonTool2 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Stop")
            Dim ButtonTool3 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Restart")
            Dim ButtonTool4 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("ViewCapturedData")
            Dim ButtonTool5 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("DiscoverDevices")
            Dim ButtonTool6 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("COMProperties")
            Dim ButtonTool7 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("ViewCapturedData")
            Dim ButtonTool8 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Select")
            Dim ButtonTool9 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Start")
            Dim Appearance1 As Infragistics.win.Appearance = New Infragistics.win.Appearance
            Dim ButtonTool10 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Stop")
            Dim Appearance2 As Infragistics.win.Appearance = New Infragistics.win.Appearance
            Dim ButtonTool11 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Restart")
            Dim Appearance3 As Infragistics.win.Appearance = New Infragistics.win.Appearance
            Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ctrlSerialDevMgr))
            Dim ReaderImageApp As Infragistics.win.Appearance = New Infragistics.win.Appearance
            Dim SelectedImageAppReader As Infragistics.win.Appearance = New Infragistics.win.Appearance
            Dim ScalesImageApp As Infragistics.win.Appearance = New Infragistics.win.Appearance
            Dim HotTrackImageAppScales As Infragistics.win.Appearance = New Infragistics.win.Appearance
            Dim SelectedImageAppScales As Infragistics.win.Appearance = New Infragistics.win.Appearance
            Me.toolbarMgr = New Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(Me.components)
            Me.ImageList = New System.Windows.Forms.ImageList(Me.components)
            Me.panelSerialDevices = New System.Windows.Forms.Panel
            Me.ubtnReader = New Infragistics.Win.Misc.UltraButton
            Me.ubtnScales = New Infragistics.Win.Misc.UltraButton
            Me.UltraDropDownButton1 = New Infragistics.Win.Misc.UltraDropDownButton
            Me._ctrlSerialDevMgr_Toolbars_Dock_Area_Left = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
            Me._ctrlSerialDevMgr_Toolbars_Dock_Area_Right = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
            Me._ctrlSerialDevMgr_Toolbars_Dock_Area_Top = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
            Me._ctrlSerialDevMgr_Toolbars_Dock_Area_Bottom = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
            Me.tmrFlash = New System.Windows.Forms.Timer(Me.components)
            Me.btnStart = New System.Windows.Forms.Button
            Me.btnStop = New System.Windows.Forms.Button
            CType(Me.toolbarMgr, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.panelSerialDevices.SuspendLayout()
            Me.SuspendLayout()
            '
            'toolbarMgr
            '
            Me.toolbarMgr.DesignerFlags = 1
            Me.toolbarMgr.DockWithinContainer = Me
            Me.toolbarMgr.ImageListSmall = Me.ImageList
            Me.toolbarMgr.ShowFullMenusDelay = 500
            UltraToolbar1.DockedColumn = 0
            UltraToolbar1.DockedRow = 0
            UltraToolbar1.Text = "tbar"
            UltraToolbar1.Tools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {PopupMenuTool1})
            Me.toolbarMgr.Toolbars.AddRange(New Infragistics.Win.UltraWinToolbars.UltraToolbar() {UltraToolbar1})
            PopupMenuTool2.SharedProps.Caption = "Options"
            ButtonTool4.InstanceProps.IsFirstInGroup = True
            PopupMenuTool2.Tools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {ButtonTool1, ButtonTool2, ButtonTool3, ButtonTool4})
            ButtonTool5.SharedProps.Caption = "&Discover Devices"
            ButtonTool6.SharedProps.Caption = "&COM Properties..."
            ButtonTool7.SharedProps.Caption = "&View Captured Data..."
            ButtonTool7.SharedProps.Shortcut = System.Windows.Forms.Shortcut.F1
            ButtonTool8.SharedProps.Caption = "&Select Device..."
            Appearance1.Image = CType(4, Object)
            ButtonTool9.SharedProps.AppearancesSmall.Appearance = Appearance1
            ButtonTool9.SharedProps.Caption = "Start"
            Appearance2.Image = CType(2, Object)
            ButtonTool10.SharedProps.AppearancesSmall.Appearance = Appearance2
            ButtonTool10.SharedProps.Caption = "Stop"
            ButtonTool10.SharedProps.Visible = False
            Appearance3.Image = CType(1, Object)
            ButtonTool11.SharedProps.AppearancesSmall.Appearance = Appearance3
            ButtonTool11.SharedProps.Caption = "Restart"
            ButtonTool11.SharedProps.Visible = False
            Me.toolbarMgr.Tools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {PopupMenuTool2, ButtonTool5, ButtonTool6, ButtonTool7, ButtonTool8, ButtonTool9, ButtonTool10, ButtonTool11})
            Me.toolbarMgr.Visible = False
            '
            'ImageList
            '
            Me.ImageList.ImageStream = CType(resources.GetObject("ImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
            Me.ImageList.TransparentColor = System.Drawing.Color.Transparent
            Me.ImageList.Images.SetKeyName(0, "")
            Me.ImageList.Images.SetKeyName(1, "")
            Me.ImageList.Images.SetKeyName(2, "")
            Me.ImageList.Images.SetKeyName(3, "")
            Me.ImageList.Images.SetKeyName(4, "")
            '
            'panelSerialDevices
            '
            Me.toolbarMgr.SetContextMenuUltra(Me.panelSerialDevices, "Options")
            Me.panelSerialDevices.Controls.Add(Me.ubtnReader)
            Me.panelSerialDevices.Controls.Add(Me.ubtnScales)
            Me.panelSerialDevices.Location = New System.Drawing.Point(2, 2)
            Me.panelSerialDevices.Name = "panelSerialDevices"
            Me.panelSerialDevices.Size = New System.Drawing.Size(160, 30)
            Me.panelSerialDevices.TabIndex = 1
            '
            'ubtnReader
            '
            ReaderImageApp.Image = CType(0, Object)
            Me.ubtnReader.Appearance = ReaderImageApp
            Me.ubtnReader.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Flat
            Me.ubtnReader.UseFlatMode = Infragistics.Win.DefaultableBoolean.[True]
            Me.ubtnReader.ImageList = Me.ImageList
            Me.ubtnReader.Location = New System.Drawing.Point(5, 5)
            Me.ubtnReader.Name = "ubtnReader"
            SelectedImageAppReader.Image = CType(1, Object)
            Me.ubtnReader.PressedAppearance = SelectedImageAppReader
            Me.ubtnReader.ShowFocusRect = False
            Me.ubtnReader.ShowOutline = False
            Me.ubtnReader.Size = New System.Drawing.Size(74, 20)
            Me.ubtnReader.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
            Me.ubtnReader.TabIndex = 8
            Me.ubtnReader.Text = "Reader"
            '
            'ubtnScales
            '
            ScalesImageApp.Image = CType(0, Object)
            Me.ubtnScales.Appearance = ScalesImageApp
            Me.ubtnScales.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Flat
            Me.ubtnScales.UseFlatMode = Infragistics.Win.DefaultableBoolean.[True]
            HotTrackImageAppScales.Image = CType(2, Object)
            Me.ubtnScales.HotTrackAppearance = HotTrackImageAppScales
            Me.ubtnScales.ImageList = Me.ImageList
            Me.ubtnScales.Location = New System.Drawing.Point(78, 5)
            Me.ubtnScales.Name = "ubtnScales"
            SelectedImageAppScales.Image = CType(1, Object)
            Me.ubtnScales.PressedAppearance = SelectedImageAppScales
            Me.ubtnScales.ShowFocusRect = False
            Me.ubtnScales.ShowOutline = False
            Me.ubtnScales.Size = New System.Drawing.Size(64, 20)
            Me.ubtnScales.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
            Me.ubtnScales.TabIndex = 7
            Me.ubtnScales.TabStop = False
            Me.ubtnScales.Text = "Scales"
            '
            'UltraDropDownButton1
            '
            Me.UltraDropDownButton1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.UltraDropDownButton1.ButtonStyle = Infragistics.Win.UIElementButtonStyle.PopupSoftBorderless
            Me.UltraDropDownButton1.UseFlatMode = Infragistics.Win.DefaultableBoolean.[True]
            Me.UltraDropDownButton1.Location = New System.Drawing.Point(242, 8)
            Me.UltraDropDownButton1.Name = "UltraDropDownButton1"
            Me.UltraDropDownButton1.PopupItemKey = "Options"
            Me.UltraDropDownButton1.PopupItemProvider = Me.toolbarMgr
            Me.UltraDropDownButton1.ShowFocusRect = False
            Me.UltraDropDownButton1.ShowOutline = False
            Me.UltraDropDownButton1.Size = New System.Drawing.Size(16, 20)
            Me.UltraDropDownButton1.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
            Me.UltraDropDownButton1.TabIndex = 9
            '
            '_ctrlSerialDevMgr_Toolbars_Dock_Area_Left
            '
            Me._ctrlSerialDevMgr_Toolbars_Dock_Area_Left.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
            Me._ctrlSerialDevMgr_Toolbars_Dock_Area_Left.BackColor = System.Drawing.SystemColors.Control
            Me._ctrlSerialDevMgr_Toolbars_Dock_Area_Left.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left
            Me._ctrlSerialDevMgr_Toolbars_Dock_Area_Left.ForeColor = System.Drawing.SystemColors.ControlText
            Me._ctrlSerialDevMgr_Toolbars_Dock_Area_Left.Location = New System.Drawing.Point(0, 55)
            Me._ctrlSerialDevMgr_Toolbars_Dock_Area_Left.Name = "_ctrlSerialDevMgr_Toolbars_Dock_Area_Left"
            Me._ctrlSerialDevMgr_Toolbars_Dock_Area_Left.Size = New System.Drawing.Size(0, 0)
            Me._ctrlSerialDevMgr_Toolbars_Dock_Area_Left.ToolbarsManager = Me.toolbarMgr
            '
            '_ctrlSerialDevMgr_Toolbars_Dock_Area_Right
            '
            Me._ctrlSerialDevMgr_Toolbars_Dock_Area_Right.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
            Me._ctrlSerialDevMgr_Toolbars_Dock_Area_Right.BackColor = System.Drawing.SystemColors.Control
            Me._ctrlSerialDevMgr_Toolbars_Dock_Area_Right.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right
            Me._ctrlSerialDevMgr_Toolbars_Dock_Area_Right.ForeColor = System.Drawing.SystemColors.ControlText
            Me._ctrlSerialDevMgr_Toolbars_Dock_Area_Right.Location = New System.Drawing.Point(266, 55)
            Me._ctrlSerialDevMgr_Toolbars_Dock_Area_Right.Name = "_ctrlSerialDevMgr_Toolbars_Dock_Area_Right"
            Me._ctrlSerialDevMgr_Toolbars_Dock_Area_Right.Size = New System.Drawing.Size(0, 0)
            Me._ctrlSerialDevMgr_Toolbars_Dock_Area_Right.ToolbarsManager = Me.toolbarMgr
            '
            '_ctrlSerialDevMgr_Toolbars_Dock_Area_Top
            '
            Me._ctrlSerialDevMgr_Toolbars_Dock_Area_Top.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
            Me._ctrlSerialDevMgr_Toolbars_Dock_Area_Top.BackColor = System.Drawing.SystemColors.Control
            Me._ctrlSerialDevMgr_Toolbars_Dock_Area_Top.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top
            Me._ctrlSerialDevMgr_Toolbars_Dock_Area_Top.ForeColor = System.Drawing.SystemColors.ControlText
            Me._ctrlSerialDevMgr_Toolbars_Dock_Area_Top.Location = New System.Drawing.Point(0, 0)
            Me._ctrlSerialDevMgr_Toolbars_Dock_Area_Top.Name = "_ctrlSerialDevMgr_Toolbars_Dock_Area_Top"
            Me._ctrlSerialDevMgr_Toolbars_Dock_Area_Top.Size = New System.Drawing.Size(266, 55)
            Me._ctrlSerialDevMgr_Toolbars_Dock_Area_Top.ToolbarsManager = Me.toolbarMgr
            '
            '_ctrlSerialDevMgr_Toolbars_Dock_Area_Bottom
            '
            Me._ctrlSerialDevMgr_Toolbars_Dock_Area_Bottom.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
            Me._ctrlSerialDevMgr_Toolbars_Dock_Area_Bottom.BackColor = System.Drawing.SystemColors.Control
            Me._ctrlSerialDevMgr_Toolbars_Dock_Area_Bottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom
            Me._ctrlSerialDevMgr_Toolbars_Dock_Area_Bottom.ForeColor = System.Drawing.SystemColors.ControlText
            Me._ctrlSerialDevMgr_Toolbars_Dock_Area_Bottom.Location = New System.Drawing.Point(0, 35)
            Me._ctrlSerialDevMgr_Toolbars_Dock_Area_Bottom.Name = "_ctrlSerialDevMgr_Toolbars_Dock_Area_Bottom"
            Me._ctrlSerialDevMgr_Toolbars_Dock_Area_Bottom.Size = New System.Drawing.Size(266, 0)
            Me._ctrlSerialDevMgr_Toolbars_Dock_Area_Bottom.ToolbarsManager = Me.toolbarMgr
            '
            'tmrFlash
            '
            Me.tmrFlash.Interval = 200
            '
            'btnStart
            '
            Me.btnStart.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.btnStart.FlatStyle = System.Windows.Forms.FlatStyle.Flat
            Me.btnStart.Location = New System.Drawing.Point(184, 6)
            Me.btnStart.Name = "btnStart"
            Me.btnStart.Size = New System.Drawing.Size(58, 24)
            Me.btnStart.TabIndex = 10
            Me.btnStart.Text = "Start"
            '
            'btnStop
            '
            Me.btnStop.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.btnStop.FlatStyle = System.Windows.Forms.FlatStyle.Flat
            Me.btnStop.Location = New System.Drawing.Point(202, 6)
            Me.btnStop.Name = "btnStop"
            Me.btnStop.Size = New System.Drawing.Size(40, 24)
            Me.btnStop.TabIndex = 11
            Me.btnStop.Text = "Stop"
            Me.btnStop.Visible = False
            '
            'ctrlSerialDevMgr
            '
            Me.AccessibleDescription = "Discovers and manages serial port devices (eg scales, stick readers etc)"
            Me.AccessibleName = "Serial Devices Manager"
            Me.BackColor = System.Drawing.SystemColors.Control
            Me.Controls.Add(Me.btnStart)
            Me.Controls.Add(Me.btnStop)
            Me.Controls.Add(Me.UltraDropDownButton1)
            Me.Controls.Add(Me.panelSerialDevices)
            Me.Controls.Add(Me._ctrlSerialDevMgr_Toolbars_Dock_Area_Left)
            Me.Controls.Add(Me._ctrlSerialDevMgr_Toolbars_Dock_Area_Right)
            Me.Controls.Add(Me._ctrlSerialDevMgr_Toolbars_Dock_Area_Top)
            Me.Controls.Add(Me._ctrlSerialDevMgr_Toolbars_Dock_Area_Bottom)
            Me.Name = "ctrlSerialDevMgr"
            Me.Size = New System.Drawing.Size(266, 35)
            CType(Me.toolbarMgr, System.ComponentModel.ISupportInitialize).EndInit()
            Me.panelSerialDevices.ResumeLayout(False)
            Me.ResumeLayout(False)

        End Sub

    End Class

End Namespace
