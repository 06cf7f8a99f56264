Imports System.Globalization
Imports dalritix.IO.Serial.Devices.Interfaces

Namespace Serial.Devices.Control

    ''' <summary>
    ''' Finds the reader, scales and data logger on the serial ports and polls the reader and
    ''' scales on a timer, reporting each tag read with the last weight.
    ''' </summary>
    Public Class indicators

#Region " Delegates "
        ''' <summary>
        ''' Called once for each tag read. nscans counts the tags read since this object was built;
        ''' neither startPolling nor stopPolling resets it.
        ''' </summary>
        Public Delegate Sub capturedHandler(ByVal nscans As Integer, ByVal ETagId As String, ByVal weight As Single, ByVal weightUnits As String)
        Public Delegate Sub messageHandler(ByVal s As String)
        ''' <summary>
        ''' Called with False at the end of every timer tick.
        ''' </summary>
        Public Delegate Sub flashHandler(ByVal doEvents As Boolean)
#End Region

#Region " Private vars "
        Private m_captured As capturedHandler
        Private m_message As messageHandler
        Private m_flash As flashHandler
        ''' <summary>
        ''' A Windows Forms timer raises Tick on the UI thread, so ticks never overlap. Each
        ''' writeRead blocks that thread while it waits for an answer.
        ''' </summary>
        Private WithEvents m_timer As New System.Windows.Forms.Timer
        Private m_reader As commport = Nothing
        Private m_scales As commport = Nothing
        Private m_datalogger As commport = Nothing
        Private m_isPolling As Boolean = False
        Private m_isStopping As Boolean = False
        ''' <summary>
        ''' Tags read before any WT answer has parsed are recorded with this weight and empty units.
        ''' </summary>
        Private m_lastWeight As Single = CSng(NULL_WEIGHT)
        Private m_lastUnits As String = ""
        Private m_lastEIDTag As String = ""
        Private m_nscans As Integer = 0
        ''' <summary>
        ''' Gets one row per tag read. Nothing here clears it, so rows accumulate for the life of
        ''' this object.
        ''' </summary>
        Private m_dsScanSession As New dalritix.dsSession
        Private m_session_ID As String = ""
#End Region

        Public Sub New(ByVal captured As capturedHandler, ByVal message As messageHandler, ByVal flash As flashHandler)
            m_captured = captured
            m_message = message
            m_flash = flash
            ' The interval is in milliseconds.
            m_timer.Interval = globals.POLL_INTERVAL
        End Sub

#Region " Properties "
        Public ReadOnly Property reader() As commport
            Get
                Return m_reader
            End Get
        End Property

        ''' <summary>
        ''' getDevices only fills slots that are still Nothing. If scales are set here before
        ''' startPolling(True), that port is kept and any scales found on the ports are closed.
        ''' </summary>
        Public Property scales() As commport
            Get
                Return m_scales
            End Get
            Set(ByVal Value As commport)
                m_scales = Value
            End Set
        End Property

        Public ReadOnly Property datalogger() As commport
            Get
                Return m_datalogger
            End Get
        End Property

        ''' <summary>
        ''' How many of reader, scales and data logger were found.
        ''' </summary>
        Public ReadOnly Property haveDevices() As Integer
            Get
                ' For example, if only a reader and scales were found, the result is 2. Ports
                ' closed by stopPolling still count, because their references are kept.
                Dim n As Integer = 0
                For Each c As commport In devices()
                    If Not IsNothing(c) Then n += 1
                Next
                Return n
            End Get
        End Property

        Public Property poll_interval() As Integer
            Get
                Return m_timer.Interval
            End Get
            Set(ByVal Value As Integer)
                m_timer.Interval = Value
            End Set
        End Property

        Public ReadOnly Property isPolling() As Boolean
            Get
                Return m_isPolling
            End Get
        End Property

        Public ReadOnly Property isStopping() As Boolean
            Get
                Return m_isStopping
            End Get
        End Property

        Public ReadOnly Property lastWeight() As Single
            Get
                Return m_lastWeight
            End Get
        End Property

        Public ReadOnly Property lastEIDTag() As String
            Get
                Return m_lastEIDTag
            End Get
        End Property

        Public ReadOnly Property dsScanSession() As dalritix.dsSession
            Get
                Return m_dsScanSession
            End Get
        End Property

        Public Function scanTable() As dalritix.dsSession.SessionRecordDataTable
            Return m_dsScanSession.SessionRecord
        End Function

        ''' <summary>
        ''' The session_id given to the rows of tags read from now on.
        ''' </summary>
        Public Property session_ID() As String
            Get
                Return m_session_ID
            End Get
            Set(ByVal Value As String)
                m_session_ID = Value
            End Set
        End Property
#End Region

#Region " Methods "
        ''' <summary>
        ''' Discovery runs before the timer starts, so the first tick already sees the ports found.
        ''' </summary>
        Public Sub startPolling(ByVal discover As Boolean)
            m_isStopping = False
            If discover Then getDevices()
            m_isPolling = True
            m_timer.Start()
        End Sub

        ''' <summary>
        ''' m_isPolling stays True here, so resume can restart the timer. After stopPolling, resume
        ''' does nothing.
        ''' </summary>
        Public Sub suspend()
            m_timer.Stop()
        End Sub

        Public Sub [resume]()
            If m_isPolling Then m_timer.Start()
        End Sub

        ''' <summary>
        ''' The ports are closed but the fields keep their references.
        ''' </summary>
        Public Sub stopPolling()
            m_isStopping = True
            m_isPolling = False
            m_timer.Stop()
            For Each c As commport In devices()
                If Not IsNothing(c) Then c.close()
            Next
        End Sub

        ''' <summary>
        ''' Polling always stops here. The timer is disposed only when disposing is True.
        ''' </summary>
        Public Sub Dispose(ByVal disposing As Boolean)
            stopPolling()
            If disposing Then m_timer.Dispose()
        End Sub

        ''' <summary>
        ''' Tries COM1 .. COM&lt;MAX_PORTS&gt; in order: the first reader, scales and data logger
        ''' that answer are kept, every other port is closed again.
        ''' </summary>
        Private Sub getDevices()
            ' The commport constructor throws when the port can't be opened, or when the ID
            ' exchange fails. That port is then skipped.
            For i As Integer = 1 To MAX_PORTS
                Dim c As commport
                Try
                    c = New commport("COM" & i.ToString())
                Catch
                    Continue For
                End Try
                Dim kept As Boolean = True
                ' The first port of each kind wins. For example, with readers on COM2 and COM5,
                ' COM2 is kept and COM5 is closed. Ports whose answer names no known kind (unknown
                ' or file) are closed as well.
                Select Case c.driver.type
                    Case IDevice.eDev.reader
                        If IsNothing(m_reader) Then m_reader = c Else kept = False
                    Case IDevice.eDev.scales
                        If IsNothing(m_scales) Then m_scales = c Else kept = False
                    Case IDevice.eDev.dataLogger
                        If IsNothing(m_datalogger) Then m_datalogger = c Else kept = False
                    Case Else
                        kept = False
                End Select
                If kept Then
                    message("COM" & i.ToString() & ": " & c.driver.name)
                Else
                    c.close()
                End If
            Next
        End Sub

        ''' <summary>
        ''' The order is fixed as reader, scales, data logger, and any entry may be Nothing.
        ''' </summary>
        Private Function devices() As commport()
            Return New commport() {m_reader, m_scales, m_datalogger}
        End Function

        Private Sub message(ByVal s As String)
            If Not IsNothing(m_message) Then m_message(s)
        End Sub

        ''' <summary>
        ''' Weight is read before the tag, so a tag read on this tick is paired with the weight read
        ''' on the same tick. A port whose state is configuring is skipped.
        ''' </summary>
        Private Sub m_timer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_timer.Tick
            If Not IsNothing(m_scales) AndAlso m_scales.driver.state <> IDevice.eState.configuring Then readWeight()
            If Not IsNothing(m_reader) AndAlso m_reader.driver.state <> IDevice.eState.configuring Then readTag()
            If Not IsNothing(m_flash) Then m_flash(False)
        End Sub

        ''' <summary>
        ''' WT answers "&lt;weight&gt; &lt;units&gt;".
        ''' </summary>
        Private Sub readWeight()
            Try
                ' For example, "12.5 kg" splits into "12.5" and "kg", giving 12.5 and "kg". An
                ' unparsable first word, such as from an empty answer, leaves the last weight and
                ' units unchanged. Two spaces in a row would leave the units empty.
                Dim parts() As String = m_scales.writeRead("WT").Split(" "c)
                Dim w As Single
                If Single.TryParse(parts(0), NumberStyles.Float, CultureInfo.InvariantCulture, w) Then
                    m_lastWeight = w
                    m_lastUnits = If(parts.Length > 1, parts(1), "")
                End If
                ' This is set to connected even when the answer did not parse.
                m_scales.driver.state = IDevice.eState.connected
            Catch ex As Exception
                ' The next tick tries again, since only the configuring state stops polling.
                m_scales.driver.state = IDevice.eState.busy_error
                message("scales: " & ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' TAG answers the oldest tag not yet reported, or nothing.
        ''' </summary>
        Private Sub readTag()
            Try
                ' An answer of only whitespace counts as no tag.
                Dim tag As String = m_reader.writeRead("TAG").Trim()
                If tag.Length = 0 Then
                    m_reader.driver.state = IDevice.eState.connected
                    Exit Sub
                End If
                m_lastEIDTag = tag
                m_nscans += 1
                ' Values are added by position, so they must follow the column order of
                ' SessionRecordDataTable. The session_ID in effect at read time is stored.
                m_dsScanSession.SessionRecord.Rows.Add(m_session_ID, tag, m_lastWeight, m_lastUnits)
                ' The captured state lasts until the next empty answer or error.
                m_reader.driver.state = IDevice.eState.captured
                ' The handler runs after the row is added, so scanTable already holds this tag.
                If Not IsNothing(m_captured) Then m_captured(m_nscans, tag, m_lastWeight, m_lastUnits)
            Catch ex As Exception
                m_reader.driver.state = IDevice.eState.busy_error
                message("reader: " & ex.Message)
            End Try
        End Sub
#End Region

    End Class

End Namespace
