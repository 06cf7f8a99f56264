' A Windows Forms user control that finds attached devices and the plugins able to manage their
' stored sessions, lists the sessions a chosen plugin reports, and downloads or deletes the
' sessions the user checks. Start runs loadDevices, which builds a new plugin controller, starts
' or reuses polling on the lazily created indicators object and fills the plugin combo box.
' Choosing a combo entry launches that plugin as m_session, decides whether it is connected and
' has LV_fill rebuild the list view together with m_sessionList. Download and delete walk the list
' view items and m_sessionList by the same index, so the two must stay the same length and order.
' Downloaded records collect in the indicators' session dataset, which dataCaptured hands to
' listeners; m_noRecurse is a re-entry guard shared by list filling, check handling and layout.
Option Explicit On 
Option Strict On
Imports System.IO
Imports dalritix.IO.Serial.Devices.Interfaces

Namespace Serial.Devices.Control
    Public Class controlSessionDownload
        Inherits System.Windows.Forms.UserControl
        Implements dalritix.IO.Serial.Devices.Interfaces.IMessage

        ''' <summary>
        ''' Raised after every download pass with the dataset that holds all records downloaded so
        ''' far; any exception a handler throws is swallowed at the raise site.
        ''' </summary>
        Public Event dataCaptured(ByVal dsScanSession As dalritix.dsSession)

        ''' <summary>
        ''' Replaced by each loadDevices call and created by the supported-devices menu if still
        ''' Nothing; getPluginList and canManageSessionData use it without a null check, so both
        ''' throw before either of those has run.
        ''' </summary>
        Private m_PluginController As PlugInController = Nothing
        ''' <summary>
        ''' The session interface of the plugin chosen in the combo box; replaced by every
        ''' LaunchPlugIn call, including the probe launches in loadDevices.
        ''' </summary>
        Private m_session As dalritix.IO.Serial.Devices.Interfaces.ISession = Nothing
        ''' <summary>
        ''' Points at the indicators dataset; it is reread before use because Stop disposes
        ''' indicators and the next access builds a new dataset.
        ''' </summary>
        Private dsSess As dsSession = Nothing
        ''' <summary>
        ''' Port of the device type behind the chosen plugin; Nothing for file sources and before
        ''' any selection.
        ''' </summary>
        Private m_session_device_commport As commport = Nothing
        ''' <summary>
        ''' Backing field of the indicators property; Stop disposes it and sets it to Nothing so the
        ''' next access starts over.
        ''' </summary>
        Private m_indicators As indicators = Nothing
        Private m_regex As String = ""
        ''' <summary>
        ''' Entry i describes list view item i; LV_fill rebuilds both together, and the download,
        ''' delete and button logic rely on that pairing.
        ''' </summary>
        Private m_sessionList As ArrayList = Nothing
        Private m_session_ids As ArrayList = Nothing
        ''' <summary>
        ''' Number of sessions marked downloaded, recounted by enableDownloadAndDeleteButtons and
        ''' shown by showStatus.
        ''' </summary>
        Private m_nDownloaded As Integer = 0
        ''' <summary>
        ''' Gates LV_fill and getSession and chooses between the online and offline look in
        ''' showStatus.
        ''' </summary>
        Private m_isConnected As Boolean = False
        Private m_res As Integer = 0
        ''' <summary>
        ''' Declared WithEvents so its Closed handler can drop the reference, letting fView build a
        ''' new window next time.
        ''' </summary>
        Private WithEvents m_fView As dalritix.IO.Forms.frmTextBox = Nothing
        Private m_top As Integer = 0
        Private m_height As Integer = 0
        Private m_width As Integer = 0
        ''' <summary>
        ''' Set while LV_fill adds items, so LV_ItemCheck ignores those changes, and while
        ''' position_controls runs, so a nested layout call returns at once.
        ''' </summary>
        Private m_noRecurse As Boolean = False


        ''' <summary>
        ''' InitializeComponent must run before init, because init works on the controls it creates.
        ''' </summary>
        Public Sub New()

            MyBase.New()
            InitializeComponent()
            init()

        End Sub

        ''' <summary>
        ''' Leaves the control offline: LEDs loaded, first layout done, and the combo box, list and
        ''' action buttons disabled until Start finds something.
        ''' </summary>
        Private Sub init()

            loadImages()
            position_controls()
            cboPlugins.Enabled = False
            cboPlugins.SelectedIndex = -1
            btnDownload.Enabled = False
            btnDelete.Enabled = False
            lblStatus.Text = "Offline"
            LV.Enabled = False

        End Sub

        ''' <summary>
        ''' Nothing before a plugin is chosen and for file plugins.
        ''' </summary>
        Public Function getSessionDevice() As commport
            Return m_session_device_commport
        End Function

        ''' <summary>
        ''' Plugins report through IMessage, so their messages go to both the log window and the
        ''' status box via emit.
        ''' </summary>
        Public Sub StatusMessage(ByVal msg As String) Implements IMessage.Message
            emit(msg)
        End Sub

        Public Function getPluginList() As Hashtable
            Return m_PluginController.pluginList
        End Function

        ''' <summary>
        ''' Exposed through IMessage so a plugin can reach the control's buttons.
        ''' </summary>
        Public ReadOnly Property buttonDelete() As Button Implements dalritix.IO.Serial.Devices.Interfaces.IMessage.buttonDelete
            Get
                Return btnDelete
            End Get
        End Property

        Public ReadOnly Property buttonDownload() As Button Implements dalritix.IO.Serial.Devices.Interfaces.IMessage.buttonDownload
            Get
                Return btnDownload
            End Get
        End Property

        Public ReadOnly Property NoWeight() As Single Implements dalritix.IO.Serial.Devices.Interfaces.IMessage.NoWeight
            Get
                Return NULL_WEIGHT
            End Get
        End Property

        ''' <summary>
        ''' Built on first use with emit as its message callback and flash as its LED-blink
        ''' callback; after Stop the next access makes a new instance with a new dataset.
        ''' </summary>
        Private ReadOnly Property indicators() As indicators
            Get
                If m_indicators Is Nothing Then
                    m_indicators = New indicators(Nothing, AddressOf emit, AddressOf flash)
                End If
                Return m_indicators
            End Get
        End Property

        ''' <summary>
        ''' Keeps the status LED's background matching the control so the icon sits on the same
        ''' color.
        ''' </summary>
        Public Overrides Property BackColor() As System.Drawing.Color
            Get
                Return MyBase.BackColor
            End Get
            Set(ByVal Value As System.Drawing.Color)
                MyBase.BackColor = Value
                LEDStatus.BackColor = Value
            End Set
        End Property


        ''' <summary>
        ''' Reading this creates the indicators object if it does not exist yet.
        ''' </summary>
        Public ReadOnly Property dsSession() As dalritix.dsSession
            Get
                Return indicators.dsScanSession
            End Get
        End Property

        Public ReadOnly Property sessionDataTable() As dalritix.dsSession.SessionRecordDataTable
            Get
                Return indicators.scanTable()
            End Get
        End Property

#Region " Interface Methods "

        ''' <summary>
        ''' Start stays disabled while loadDevices runs so a second click cannot begin another scan.
        ''' </summary>
        Private Sub btnStart_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnStart.Click
            btnStart.Enabled = False
            loadDevices()
            btnStart.Enabled = True
        End Sub

        ''' <summary>
        ''' Returns the control to its offline state, disconnects any open session and disposes
        ''' indicators, which throws away the collected dataset; the plugin controller and
        ''' m_sessionList are kept.
        ''' </summary>
        Private Sub btnStop_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnStop.Click
            btnStart.Visible = True
            btnStop.Visible = False
            LV.Items.Clear()
            cboPlugins.Items.Clear()
            cboPlugins.Text = ""
            tbxStatus.Text = ""
            LEDStatus.Image = LEDRed.Image
            lblStatus.Text = "Offline"
            lblStatus.Refresh()
            cboPlugins.Enabled = False
            LV.Enabled = False
            btnDownload.Enabled = False
            btnDelete.Enabled = False
            Refresh()
            ' m_session is Nothing when no plugin launched or the last launch failed.
            If Not IsNothing(m_session) Then
                If m_session.isConnected Then
                    m_session.disConnect()
                End If
            End If
            If Not IsNothing(m_indicators) Then
                m_indicators.Dispose(True)
                m_indicators = Nothing
            End If
        End Sub

        ''' <summary>
        ''' For each checked session that is neither downloaded nor deleted, the plugin that listed
        ''' it adds its records to the shared dataset; all action buttons are disabled during the
        ''' loop and showStatus decides afterwards which ones come back.
        ''' </summary>
        Private Sub btnDownload_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDownload.Click

            btnStop.Enabled = False
            btnDelete.Enabled = False
            btnDownload.Enabled = False
            Dim _cur As Cursor
            Dim i As Integer
            Dim session As sessionItem
            Dim lvItem As ListViewItem
            Dim sess_id As String = ""
            Dim nRecs As Integer = 0

            _cur = System.Windows.Forms.Cursor.Current
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            System.Windows.Forms.Cursor.Show()
            ' Index i addresses both LV.Items and m_sessionList; if their lengths differed the
            ' Item call would throw or act on the wrong session.
            For i = 0 To LV.Items.Count - 1
                lvItem = LV.Items.Item(i)
                session = CType(m_sessionList.Item(i), sessionItem)
                ' Sessions already downloaded or deleted are skipped, so a second click fetches
                ' only new ones: with items 0 and 1 checked and item 0 downloaded earlier, only
                ' item 1 is fetched.
                If ((lvItem.Checked) And (Not (session.isDeleted OrElse session.isDownloaded))) Then
                    sess_id = session.sessObj.id
                    ' Every session is added to the same dataset, which therefore holds all
                    ' sessions downloaded since the last Start.
                    dsSess = indicators.dsScanSession
                    nRecs = session.pI.getSessionRecords(sess_id, dsSess)
                    session.isDownloaded = True
                    ' nRecs is the count the plugin returns; the item is relabeled and greyed but
                    ' stays in the list so indices stay aligned.
                    lvItem.Text = lvItem.Text & " [" & nRecs.ToString & " recs downloaded]"
                    lvItem.BackColor = System.Drawing.Color.Gainsboro
                    LV.Refresh()
                End If
            Next
            ' Recounts downloaded sessions and re-enables Download and Delete only if checked
            ' items still qualify.
            showStatus()
            Try
                ' Raised even when this pass downloaded nothing.
                RaiseEvent dataCaptured(indicators.dsScanSession)
            Catch
                ' fuhgeddaboudit!
            End Try
            btnStop.Enabled = True
            Cursor.Current = _cur
        End Sub

        ''' <summary>
        ''' ItemCheck fires before the checkbox changes, so the pending state from e.NewValue is
        ''' passed with the item index instead of being read from the item.
        ''' </summary>
        Private Sub LV_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles LV.ItemCheck
            If (m_noRecurse) Then
                Exit Sub
            End If
            enableDownloadAndDeleteButtons(e.Index, e.NewValue = System.Windows.Forms.CheckState.Checked)
        End Sub


        ''' <summary>
        ''' Disconnects the old session, maps the plugin's device type to a port of the indicators
        ''' object, launches the plugin, decides whether it is connected, then refills the list;
        ''' SelectedIndex is -1 while loadDevices clears the combo box.
        ''' </summary>
        Private Sub cboPlugins_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboPlugins.SelectedIndexChanged
            If cboPlugins.SelectedIndex = -1 Then
                Exit Sub
            End If
            Dim s As String = CType(cboPlugins.SelectedItem, String)
            Dim pInfo As PlugInInfo
            If Not IsNothing(m_session) Then
                If m_session.isConnected Then
                    m_session.disConnect()
                End If
            End If
            m_isConnected = False
            m_session = Nothing
            m_session_device_commport = Nothing
            ' An empty name leaves the control disconnected without launching anything or touching
            ' the list.
            If (s.Length > 0) Then
                pInfo = Me.canManageSessionData(s)
                If Not (IsNothing(pInfo)) Then
                    ' An unknown type stops after the message, leaving m_session Nothing and the
                    ' list as it was.
                    Select Case pInfo.type
                        Case IDevice.eDev.reader
                            m_session_device_commport = indicators.reader
                        Case IDevice.eDev.scales
                            m_session_device_commport = indicators.scales
                        Case IDevice.eDev.dataLogger
                            m_session_device_commport = indicators.datalogger
                        Case IDevice.eDev.file
                            m_session_device_commport = Nothing
                        Case IDevice.eDev.unknown
                            MsgBox("Unknown device type!", MsgBoxStyle.Critical)
                            Exit Sub
                    End Select
                    ' The control passes itself so the plugin can report through IMessage.
                    m_session = m_PluginController.LaunchPlugIn(pInfo.name, Me)
                    ' Plugins that manage their own connection are connected here. Otherwise file
                    ' sources always count as connected, and device sources only if their port is
                    ' available. A plugin that fails to launch leaves the source offline.
                    If IsNothing(m_session) Then
                        m_isConnected = False
                    ElseIf (pInfo.manageConnection) Then
                        m_isConnected = True
                        m_session.connect()
                        m_isConnected = m_session.isConnected()
                    Else
                        If (pInfo.type = IDevice.eDev.file) Then
                            m_isConnected = True
                        Else
                            m_isConnected = m_session_device_commport.available()
                        End If
                    End If


                    ' Lists sessions only if the checks above left m_isConnected True, else
                    ' empties the list.
                    LV_fill()
                    ' Also recounts checked items, so Download and Delete match the new list.
                    showStatus()
                End If
            End If
        End Sub

        ''' <summary>
        ''' Calls clearSession for each checked session not yet deleted; downloaded sessions can be
        ''' deleted too, and deleted items stay in the list, relabeled, so indices stay aligned.
        ''' </summary>
        Private Sub btnDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDelete.Click
            Dim _cur As Cursor
            Dim i As Integer
            Dim session As sessionItem
            Dim lvItem As ListViewItem
            Dim sess_id As String = ""

            _cur = System.Windows.Forms.Cursor.Current
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            System.Windows.Forms.Cursor.Show()
            btnStop.Enabled = False
            btnDownload.Enabled = False
            btnDelete.Enabled = False

            For i = 0 To LV.Items.Count - 1
                lvItem = LV.Items.Item(i)
                session = CType(m_sessionList.Item(i), sessionItem)
                ' The loop itself does not call canClearSession; that check only decides whether
                ' the Delete button is enabled.
                If (lvItem.Checked And Not session.isDeleted) Then
                    sess_id = session.sessObj.id
                    session.pI.clearSession(sess_id)
                    session.isDeleted = True
                    lvItem.Text = lvItem.Text & " [deleted]"
                    lvItem.BackColor = System.Drawing.Color.Gainsboro
                End If
            Next
            showStatus()
            btnStop.Enabled = True
            Cursor.Current = _cur
        End Sub


        ''' <summary>
        ''' Shows the log window that emit has been writing to, creating it first if needed.
        ''' </summary>
        Private Sub cmnuViewCapturedData_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmnuViewCapturedData.Click
            fView.Show()
        End Sub

        ''' <summary>
        ''' Writes a numbered list, starting at 1, of each plugin's name and model; the controller
        ''' is created here if missing so this works before Start.
        ''' </summary>
        Private Sub cmnuSupportedDataLoggers_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmnuSupportedDataLoggers.Click
            fView.clear()
            Dim index As Integer = 1
            fView.Show()
            fView.writeln("")
            fView.writeln("---------------------------------------------")
            fView.writeln("     Supported Devices:")
            fView.writeln("")
            Dim pIn As dalritix.IO.Serial.Devices.Interfaces.PlugInInfo
            If IsNothing(m_PluginController) Then
                m_PluginController = New PlugInController()
            End If
            ' getPluginList can return Nothing, which is handled the same as an empty list.
            If (Not IsNothing(getPluginList()) AndAlso (getPluginList.Values.Count > 0)) Then
                fView.writeln("Batch data retrieval supported")
                fView.writeln("  for the following data loggers:")
                fView.writeln("")
                For Each o As Object In getPluginList.Values
                    pIn = CType(o, PlugInInfo)
                    fView.writeln(" " & index.ToString() & ") " & pIn.name & ": " & pIn.model)
                    index += 1
                Next
            Else
                fView.writeln("No data logger session handlers found!")
            End If
            fView.writeln("")
            fView.writeln("---------------------------------------------")
            fView.writeln("")
            fView.writeln("")
        End Sub

        ''' <summary>
        ''' On resize only horizontal positions, widths and heights are recomputed; the top-row
        ''' positions set at init are kept.
        ''' </summary>
        Private Sub controlSessionDownload_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
            position_controls(True)
        End Sub

#End Region

#Region " Private Methods "
        ''' <summary>
        ''' Runs one discovery pass: resets the UI and dataset, reloads plugins, starts or reuses
        ''' device polling, then fills the combo box in order with device plugins for the reader,
        ''' scales and data logger, connectable service plugins and file plugins, and selects the
        ''' first entry.
        ''' </summary>
        Private Sub loadDevices()
            Dim _cur As Cursor
            _cur = System.Windows.Forms.Cursor.Current
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            System.Windows.Forms.Cursor.Show()
            lblStatus.Text = "Initialising..."
            StatusMessage("Setting controls...")
            lblStatus.Refresh()
            LEDStatus.Image = LEDYellow.Image
            LEDStatus.Refresh()
            btnStart.Enabled = False
            btnStart.Refresh()
            cboPlugins.SelectedIndex = -1
            cboPlugins.Items.Clear()
            cboPlugins.Text = ""
            LV.Items.Clear()

            ' initialise the session dataset
            StatusMessage("Initialising dataset...")
            ' Clearing the rows makes a new scan start empty when the same indicators instance is
            ' reused.
            dsSess = indicators.dsScanSession
            dsSess.SessionRecord.Rows.Clear()

            StatusMessage("Looking for session managers ...")
            ' The controller is rebuilt on each Start so the plugin list is read again.
            m_PluginController = Nothing
            m_PluginController = New PlugInController()
            ' On this exit the LED and label stay in the initialising state; btnStart_Click
            ' re-enables Start afterwards.
            If (IsNothing(getPluginList()) OrElse getPluginList().Keys.Count = 0) Then
                StatusMessage("No session managers found!")
                MsgBox("Unable to handle session data: no session handlers present" & vbNewLine & "Please contract BRINEVIK Dalritix Support.", MsgBoxStyle.Information)
                Cursor.Current = _cur
                Exit Sub
            Else
                StatusMessage("Found " & getPluginList().Keys.Count.ToString() & " session managers.")
            End If
            Dim indi As indicators
            indi = indicators
            ' If polling is already running from an earlier Start without Stop, it is reused
            ' instead of started again.
            If (indi.isPolling) Then
                lblStatus.Text = "Connected"
            Else
                StatusMessage("Discovering connected data loggers...")
                lblStatus.Text = "Connecting..."
                indi.startPolling(True)
            End If
            m_isConnected = False
            ' Device plugins are added only when haveDevices is above zero and polling is running;
            ' polling is suspended before they are added.
            If indi.haveDevices > 0 Then
                ' we have something connected
                m_isConnected = True
                Dim pluginName As String = ""
                If (indi.isPolling) Then
                    indi.suspend()
                    If Not IsNothing(indi.reader) Then
                        ' the list is fixed in indicators.getDevices() so our order here is based on that order
                        pluginName = indi.reader.driver.name.Split(" "c)(0)
                        If Not IsNothing(canManageSessionData(pluginName)) Then
                            cboPlugins.Items.Add(pluginName)
                        Else
                            StatusMessage("manager not installed for " & pluginName)
                            MsgBox("There is no session data manager installed for " & pluginName & vbNewLine & "Contact Dalritix to check if there is one available.", MsgBoxStyle.OkOnly)
                        End If
                    End If
                    If Not (IsNothing(indi.scales)) Then
                        pluginName = indi.scales.driver.name.Split(" "c)(0)
                        ' The name is compared in lower case; for this scales type the device is
                        ' dropped from indicators and no entry is added, with a different message
                        ' depending on Framework.Full.
                        If pluginName.ToLower = "ruddweigh" Then
                            ' fix for pocketPC - Ruddweigh manager doesn't work there
                            If Framework.Full Then
                                MsgBox("Ruddweigh scales detected but scale port is set to 'ruddweigh' mode. Please set the port on the scales to 'computer' mode and try again.", MsgBoxStyle.Information)
                            Else
                                MsgBox("Ruddweigh scales detected. Ruddweigh session data downloading is not available for the Pocket PC platform.", MsgBoxStyle.Information)
                            End If
                            indi.scales = Nothing
                            pluginName = ""
                        Else
                            If Not IsNothing(canManageSessionData(pluginName)) Then
                                cboPlugins.Items.Add(pluginName)
                            Else
                                MsgBox("There is no session data manager installed for " & pluginName & vbNewLine & "Contact Dalritix to check if there is one available.", MsgBoxStyle.OkOnly)
                            End If
                        End If
                    End If
                    If Not (IsNothing(indi.datalogger)) Then
                        pluginName = indi.datalogger.driver.name.Split(" "c)(0)
                        If Not IsNothing(canManageSessionData(pluginName)) Then
                            cboPlugins.Items.Add(pluginName)
                        Else
                            MsgBox("There is no session data manager installed for " & pluginName & vbNewLine & "Contact Dalritix to check if there is one available.", MsgBoxStyle.OkOnly)
                        End If
                    End If
                End If
            Else
                LV.Enabled = False
                btnDownload.Enabled = False
                btnDelete.Enabled = False
            End If

            ' find a suitable plugin
            Dim i As Integer = 0
            ' With no devices every connectable service plugin is added; with one device the loop
            ' stops after the first one that connects, because haveDevices + 1 = 2; with two or
            ' more devices none are probed.
            If ((indi.haveDevices < 2) And (getPluginList.Keys.Count > 0)) Then
                For Each oKey As Object In getPluginList.Keys
                    Dim pI As PlugInInfo = CType(getPluginList.Item(oKey), PlugInInfo)
                    ' Only plugins that manage their own connection and whose type is neither file
                    ' nor unknown get past this test and are probed.
                    If Not (pI.manageConnection) OrElse (pI.type = IDevice.eDev.file) OrElse (pI.type = IDevice.eDev.unknown) Then
                        ' we don't consider connections that manage their own IO as devices
                    Else
                        ' this guy is a service and there's no physical device required
                        m_session = m_PluginController.LaunchPlugIn(pI.name, Me)
                        ' m_session is replaced on every launch. The entry chosen in cboPlugins is
                        ' relaunched there, so this instance only proves the plugin connects and
                        ' is disconnected again.
                        If Not IsNothing(m_session) Then
                            m_session.connect()
                            If m_session.isConnected Then
                                m_session.disConnect()
                                cboPlugins.Items.Add(pI.name)
                                m_isConnected = True
                                LV.Enabled = True
                                i += 1
                                If (indi.haveDevices + 1 = 2) Then
                                    Exit For
                                End If
                            End If
                        Else
                            MsgBox("Error launching session " & pI.name & " manager.", MsgBoxStyle.Information)
                        End If
                    End If
                Next
            End If
            ' File plugins are added whenever they launch, whatever devices were found, so the
            ' combo box can have entries with no hardware attached.
            For Each okey As Object In getPluginList.Keys
                Dim pI As PlugInInfo = CType(getPluginList.Item(okey), PlugInInfo)
                If (pI.type = IDevice.eDev.file) Then
                    ' we add the known file devices
                    m_session = m_PluginController.LaunchPlugIn(pI.name, Me)
                    If Not IsNothing(m_session) Then
                        cboPlugins.Items.Add(pI.name)
                        m_isConnected = True
                        LV.Enabled = True
                        i += 1
                    Else
                        MsgBox("Error launching file " & pI.name & " manager.", MsgBoxStyle.Information)
                    End If
                End If
            Next

            ' got something?
            indi = Nothing
            ' Setting SelectedIndex to 0 raises cboPlugins_SelectedIndexChanged, which relaunches
            ' that plugin and fills the session list.
            If (cboPlugins.Items.Count > 0) Then
                cboPlugins.Enabled = True
                cboPlugins.SelectedIndex = 0
                btnStart.Visible = False
                btnStop.Visible = True
            Else
                cboPlugins.Enabled = False
                emit("Didn't recognize any known devices!")
            End If
            btnStart.Enabled = True
            LV.Refresh()
            showStatus()
            Cursor.Current = _cur

        End Sub

        ''' <summary>
        ''' Loads five embedded LED icons at 16x16 into the LEDNone, LEDGreen, LEDYellow, LEDRed and
        ''' LEDBlue picture boxes, which serve as an image store; LEDStatus copies its image from
        ''' them. Image indices follow the Add order.
        ''' </summary>
        Private Sub loadImages()
            Dim strm As Stream = System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("dalritix.LedNone.ico")
            Dim iconNone As System.Drawing.Icon = New System.Drawing.Icon(strm, 16, 16)
            strm = System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("dalritix.LedGreen.ico")
            Dim iconGreen As System.Drawing.Icon = New System.Drawing.Icon(strm, 16, 16)
            strm = System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("dalritix.LedYellow.ico")
            Dim iconYellow As System.Drawing.Icon = New System.Drawing.Icon(strm, 16, 16)
            strm = System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("dalritix.LedRed.ico")
            Dim iconRed As System.Drawing.Icon = New System.Drawing.Icon(strm, 16, 16)
            strm = System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("dalritix.LedBlue.ico")
            Dim iconBlue As System.Drawing.Icon = New System.Drawing.Icon(strm, 16, 16)
            Dim IL As New ImageList
            IL.Images.Add(iconNone)
            IL.Images.Add(iconGreen)
            IL.Images.Add(iconYellow)
            IL.Images.Add(iconRed)
            IL.Images.Add(iconBlue)
            LEDNone.Image = IL.Images(0)
            LEDGreen.Image = IL.Images(1)
            LEDYellow.Image = IL.Images(2)
            LEDRed.Image = IL.Images(3)
            LEDBlue.Image = IL.Images(4)
            LEDStatus.Image = IL.Images(0)
            LEDStatus.BackColor = Me.BackColor
            IL = Nothing

        End Sub


#Region " Session management code "

        ''' <summary>
        ''' Asks m_session for its sessions and builds list view items and sessionItem entries in
        ''' the same order; when not connected it only empties the list, leaving m_sessionList as it
        ''' was.
        ''' </summary>
        Private Sub LV_fill()
            If Not m_isConnected Then
                LV.Items.Clear()
                Exit Sub
            End If
            Dim oldCur As Cursor
            Dim s As struct_SessionObj()
            Dim nSessions As Integer = 0
            Dim i As Integer
            Dim lvItem As ListViewItem
            Dim sessItem As sessionItem
            oldCur = Cursor.Current
            Cursor.Current = Cursors.WaitCursor
            Cursor.Show()
            ' listSessions returns the array and sets the count by reference; the loop trusts
            ' nSessions, not the array length.
            s = m_session.listSessions(nSessions)
            LV.Items.Clear()
            LV.CheckBoxes = True
            m_noRecurse = True ' see our LV_ItemCheck() event handler
            If IsNothing(m_sessionList) Then
                m_sessionList = New ArrayList()
            Else
                m_sessionList.Clear()
            End If
            For i = 0 To nSessions - 1
                sessItem = New sessionItem(i, s(i), m_session)
                m_sessionList.Add(sessItem)
                lvItem = New ListViewItem()
                lvItem.Text = s(i).name
                lvItem.Checked = False
                lvItem.EnsureVisible()
                LV.Items.Add(lvItem)
            Next
            ' With no sessions the checkboxes are removed and the list disabled, so nothing can be
            ' checked for download or delete.
            If (nSessions = 0) Then
                LV.CheckBoxes = False
                LV.Enabled = False
            Else
                LV.Enabled = True
            End If
            m_noRecurse = False
            s = Nothing

            Cursor.Current = oldCur
        End Sub

        ''' <summary>
        ''' Downloads one session into dsSess through m_session after setting indicators.session_ID;
        ''' a result of zero records marks the source disconnected, and both branches set the LED to
        ''' red.
        ''' </summary>
        Private Sub getSession(ByRef session As struct_SessionObj)
            Dim nRecs As Integer
            Dim strDate As String


            If Not m_isConnected Then
                ' can't do a single session (yet)
                Exit Sub
            End If
            strDate = Format(session.date, "dddd dd mmm yyyy hh:mm:ss")
            indicators.session_ID = session.id
            emit("Downloading session: " & strDate & ", '" & session.name & "' data.")
            lblStatus.Text = "Downloading..."
            nRecs = m_session.getSessionRecords(session.id, dsSess)
            If (nRecs > 0) Then
                emit("Downloaded " & dsSess.SessionRecord.Count().ToString() & " records for '" & session.name & "' session.")
                LEDStatus.Image = LEDRed.Image
            Else
                LEDStatus.Image = LEDRed.Image
                m_isConnected = False
            End If
            LEDStatus.Refresh()
        End Sub

#End Region

        ''' <summary>
        ''' Creates the log window on first use without showing it; after it is closed
        ''' m_fView_Closed clears the field and the next access makes a new one.
        ''' </summary>
        Private ReadOnly Property fView() As dalritix.IO.Forms.frmTextBox
            Get
                If (m_fView Is Nothing) Then
                    m_fView = New dalritix.IO.Forms.frmTextBox()
                End If
                Return m_fView
            End Get
        End Property

        Private Sub m_fView_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_fView.Closed
            sender = Nothing
            m_fView = Nothing
        End Sub

        ''' <summary>
        ''' Writes to both the log window and the status box; any exception is swallowed, so logging
        ''' never interrupts the caller.
        ''' </summary>
        Private Sub emit(ByVal str As String)
            Try
                fView.writeln(str)
                tbxStatus.Text = str
                tbxStatus.Refresh()
            Catch
                ' fuhgeddabouit!
            End Try
        End Sub

        ''' <summary>
        ''' Each call switches LEDStatus between blank and yellow; the static inFlash flag makes a
        ''' call that arrives while another is running do nothing, and Finally flips the state even
        ''' if setting the image throws.
        ''' </summary>
        Private Sub flash(ByVal doevents As Boolean)
            Static inFlash As Boolean = False
            Static showimage As Boolean = False
            If Not inFlash Then
                inFlash = True
                Try
                    If Not showimage Then
                        LEDStatus.Image = LEDNone.Image
                    Else
                        LEDStatus.Image = LEDYellow.Image
                    End If
                Catch ex As Exception
                Finally
                    showimage = Not showimage
                    inFlash = False
                End Try
            End If
        End Sub


        ''' <summary>
        ''' Callers treat a Nothing result as no installed manager for that name.
        ''' </summary>
        Private Function canManageSessionData(ByVal name As String) As PlugInInfo
            Return m_PluginController.FindPlugin(name)
        End Function

        ''' <summary>
        ''' Counts checked sessions that can be downloaded or deleted and enables each button if its
        ''' count is above zero; idx and chkstate give the pending state of the item being checked,
        ''' and the default -1 means every item is read from its checkbox.
        ''' </summary>
        Private Sub enableDownloadAndDeleteButtons(Optional ByVal idx As Integer = -1, Optional ByVal chkstate As Boolean = False)

            Dim s As sessionItem
            Dim n As Integer
            Dim nCanDelete As Integer
            Dim nCanDownload As Integer
            Dim i As Integer

            ' A single item whose text starts with "Empty" is treated as a placeholder, not a
            ' session.
            If ((LV.Items.Count = 1) AndAlso (LV.Items.Item(0).Text.StartsWith("Empty"))) Then
                btnDownload.Enabled = False
                btnDelete.Enabled = False
                Exit Sub
            End If

            Try
                ' Before the first LV_fill m_sessionList is Nothing, and the resulting
                ' NullReferenceException is caught below, disabling both buttons.
                n = m_sessionList.Count
                nCanDelete = 0
                nCanDownload = 0
                m_nDownloaded = 0
                If (n > 0) Then
                    For i = 0 To LV.Items.Count - 1
                        s = CType(m_sessionList.Item(i), sessionItem)
                        If (i <> idx) Then
                            ' the current item check state is handled by the index value of the LV_ItemCheck() event
                            ' honour the item's session state
                            If (LV.Items.Item(i).Checked AndAlso Not s.isDeleted) Then
                                ' Example: A checked, downloaded and clearable; B checked, not
                                ' downloaded, not clearable; C unchecked. Then nCanDelete is 1
                                ' from A and nCanDownload is 1 from B, so both buttons are
                                ' enabled.
                                If (m_session.canClearSession(s.sessObj.id)) Then
                                    nCanDelete += 1
                                End If
                            End If
                            If ((LV.Items.Item(i).Checked) AndAlso (Not s.isDownloaded And Not s.isDeleted)) Then
                                nCanDownload += 1
                            End If
                        Else
                            ' the current item to be checked in the LV_ItemCheck() event handler doesn't have it's state set yet
                            ' so base the current ButtonDelete.Enabled value on whether the item's checkstate will be checked
                            If (chkstate AndAlso Not s.isDeleted) Then
                                If (m_session.canClearSession(s.sessObj.id)) Then
                                    nCanDelete += 1
                                End If
                            End If
                            If (chkstate AndAlso (Not s.isDownloaded And Not s.isDeleted)) Then
                                nCanDownload += 1
                            End If
                        End If
                        ' Counts every downloaded session, checked or not, for the status text.
                        If (s.isDownloaded) Then
                            m_nDownloaded += 1
                        End If
                    Next
                End If
                btnDownload.Enabled = (nCanDownload > 0)
                btnDelete.Enabled = (nCanDelete > 0)
            Catch ex As NullReferenceException
                ' when being setup by design, the m_session object is always empty
                ' -need to put it in here to protect the designer
                btnDownload.Enabled = False
                btnDelete.Enabled = False
            End Try
        End Sub

        ''' <summary>
        ''' Refreshes button enablement, then shows either the session count and green LED or the
        ''' offline look with the Start button.
        ''' </summary>
        Private Sub showStatus()
            enableDownloadAndDeleteButtons()
            If m_isConnected Then
                If (LV.Items.Count > 0) Then
                    ' A lone "Empty" placeholder is reported as no sessions instead of "Downloaded
                    ' 0 of 1".
                    If LV.Items.Count = 1 Then
                        If LV.Items.Item(0).Text.StartsWith("Empty") Then
                            tbxStatus.Text = "No sessions available"
                        Else
                            tbxStatus.Text = "Downloaded " & m_nDownloaded.ToString() & " of " & LV.Items.Count.ToString() & " sessions"
                        End If
                    Else
                        tbxStatus.Text = "Downloaded " & m_nDownloaded.ToString() & " of " & LV.Items.Count.ToString() & " sessions"
                    End If
                Else
                    tbxStatus.Text = "No sessions available"
                End If
                lblStatus.Text = "Online"
                LEDStatus.Image = LEDGreen.Image
                btnStart.Visible = False
                btnStop.Visible = True
            Else
                lblStatus.Text = "Offline"
                LEDStatus.Image = LEDNone.Image
                btnStart.Visible = True
                btnStop.Visible = False
            End If
            ' DoEvents lets pending paints run so the new status shows during long operations, but
            ' it can also dispatch queued user input.
            System.Windows.Forms.Application.DoEvents()

        End Sub

        ' re-arranges the controls
        Private Sub position_controls(Optional ByVal resize As Boolean = False)

            ' Example for the list height: Me.Height 300, cboPlugins top 30 and height 21,
            ' btnDownload height 23 and tbxStatus height 20 give 300 - 55 - 27 - 24 - 4 = 190.
            If m_noRecurse Then
                Exit Sub
            End If
            m_noRecurse = True

            ' Vertical positions of the top row are set only on the first layout; resize keeps
            ' them.
            If Not resize Then
                LEDStatus.Left = 1
                LEDStatus.Top = 1
                lblStatus.Top = LEDStatus.Top + 4
                With btnStart
                    .Top = 1
                    btnStop.Top = .Top
                    btnStop.Width = .Width
                    btnStop.Height = .Height
                End With
                cboPlugins.Top = btnStart.Top + btnStart.Height + 4
            End If
            btnStart.Left = Me.Width - btnStart.Width - 2
            cboPlugins.Left = Me.Width - cboPlugins.Width - 2
            btnDownload.Top = Me.Height - (btnDownload.Height + tbxStatus.Height + 8)
            LV.Height = Me.Height - (cboPlugins.Top + cboPlugins.Height + 4) - (btnDownload.Height + 4) - (tbxStatus.Height + 4) - 4
            LV.Width = Me.Width - 4
            btnStop.Left = btnStart.Left
            lblSessionDevice.Top = cboPlugins.Top + 3
            lblSessionDevice.Left = cboPlugins.Left - lblSessionDevice.Width - 1
            With LV
                .Left = 2
                .Top = cboPlugins.Top + cboPlugins.Height + 4
                .Columns.Item(0).Width = .Width - 4
                btnDownload.Left = .Left
                ' Download and Delete each take half the list width less 2: with a list width of
                ' 296 each is 146 wide, Download at left 2 and Delete at 2 + 296 - 146 = 152.
                btnDownload.Width = (.Width \ 2) - 2
                btnDelete.Top = btnDownload.Top
                btnDelete.Width = btnDownload.Width
                btnDelete.Height = btnDownload.Height
                btnDelete.Left = .Left + .Width - btnDelete.Width
                tbxStatus.Top = btnDownload.Top + btnDownload.Height + 4
                tbxStatus.Left = .Left
                tbxStatus.Width = .Width
                ' Every layout pass, resizes included, clears the status text.
                tbxStatus.Text = ""
                tbxStatus.BackColor = Me.BackColor
            End With
            If Not (IsNothing(Me.ParentForm)) Then
                ' Through the BackColor override this also recolors the status LED's background.
                Me.BackColor = Me.ParentForm.BackColor
            End If
            btnStart.Focus()
            m_noRecurse = False
        End Sub

#End Region

        ''' <summary>
        ''' Per-session state behind one list view item: a copy of the session record, the ISession
        ''' that listed it, and flags for deleted and downloaded; index is -1 when built without
        ''' one.
        ''' </summary>
        Protected Class sessionItem
            Public Sub New(ByVal index As Integer, ByRef so As struct_SessionObj, ByRef iSess As ISession)
                Me.New(so, iSess)
                Me.index = index
            End Sub

            Public Sub New(ByVal so As struct_SessionObj, ByRef iSess As ISession)

                ' The record's fields are copied one by one into sessObj.
                sessObj.date = so.date
                sessObj.id = so.id
                sessObj.name = so.name
                sessObj.nrecs = so.nrecs
                sessObj.num = so.num
                pI = iSess
                isDeleted = False
                isDownloaded = False
                index = -1
            End Sub

            Public sessObj As struct_SessionObj
            Public pI As ISession
            Public isDeleted As Boolean
            Public isDownloaded As Boolean
            Public index As Integer

        End Class

    End Class
End Namespace
