' A Windows Forms control that starts and stops polling of a scales device and a reader through an
' indicators object, shows each device's state as a coloured image on its own button, and
' re-raises every capture as dataCaptured. startPolling creates the indicators with three
' callbacks (Captured, writeline, flash) and stores its reader and scales ports in the button
' Tags. stopPolling clears those Tags. A non-Nothing Tag is how flash, updateButtonState and the
' click handlers tell that a device is configured. Log text goes to a frmTextBox that is created
' on demand and dropped when it closes.
#Region " Imports "

Imports System
Imports System.Drawing
Imports System.ComponentModel
Imports System.Windows.Forms

Imports dalritix.IO.Forms
Imports dalritix.IO.Serial.Devices
Imports dalritix.IO.Serial.Devices.Control
Imports Infragistics.Win.Misc
Imports Infragistics.Win.UltraWinToolbars


#End Region



Namespace Serial.Devices.Control

    Public Class ctrlSerialDevMgr

#Region " Event Delegate declarations "


#End Region

#Region " Private vars "

        ''' <summary>
        ''' Created on demand by fView and set back to Nothing in the Closing handler, so the next
        ''' write after a close opens a fresh form.
        ''' </summary>
        Private WithEvents m_fView As frmTextBox
        ''' <summary>
        ''' Nothing until startPolling first runs; each startPolling call replaces it with a new
        ''' instance.
        ''' </summary>
        Private WithEvents m_indicators As indicators

#End Region

#Region " Properties "
        ''' <summary>
        ''' Returns the same sentinel that lastWeight gives when polling was never started, so
        ''' callers can compare against it.
        ''' </summary>
        Public ReadOnly Property NoWeight() As Single
            Get
                Return NULL_WEIGHT
            End Get
        End Property
        Public ReadOnly Property lastWeight() As Single
            Get
                ' Before startPolling this reports no weight instead of throwing.
                If Not IsNothing(m_indicators) Then
                    Return (m_indicators.lastWeight)
                Else
                    Return NULL_WEIGHT
                End If
            End Get
        End Property
        Public ReadOnly Property lastEIDTag() As String
            Get
                If Not IsNothing(m_indicators) Then
                    Return (m_indicators.lastEIDTag)
                Else
                    Return ""
                End If
            End Get
        End Property

#End Region

#Region " Constructors etc "

        Public Sub New()
            MyBase.New()

            'This call is required by the Windows Form Designer.
            InitializeComponent()
            ' Both device buttons start enabled; updateButtonState disables any button whose Tag
            ' is empty.
            ubtnScales.Enabled = True
            ubtnReader.Enabled = True
            'Add any initialization after the InitializeComponent() call

        End Sub

#End Region

#Region " Methods "
        ''' <summary>
        ''' Exceptions from the log form are swallowed, so logging never interrupts the caller.
        ''' </summary>
        Public Sub writeln(ByVal s As String)
            Try
                fView.writeln(s)
            Catch ex As Exception
            End Try
        End Sub
        Public Sub suspendPolling()
            If Not IsNothing(m_indicators) Then m_indicators.suspend()
        End Sub
        Public Sub resumePolling()
            If Not IsNothing(m_indicators) Then m_indicators.resume()
        End Sub
        ''' <summary>
        ''' Ignored before startPolling; because startPolling builds a new indicators each time, a
        ''' value set here is not applied to the object made by a later start.
        ''' </summary>
        Public Sub pollingInterval(ByVal milliseconds As Integer)
            If Not IsNothing(m_indicators) Then
                m_indicators.poll_interval = milliseconds
            End If
        End Sub
        Public Sub startPolling()
            ' Captured forwards data to dataCaptured, writeline logs to the view, and flash
            ' refreshes the button images.
            m_indicators = New indicators(AddressOf Captured, AddressOf writeline, AddressOf flash)
            m_indicators.startPolling(True)
            ' The Tags hold the commport objects, and their presence is what the rest of the
            ' control reads as "configured".
            ubtnReader.Tag = m_indicators.reader
            ubtnScales.Tag = m_indicators.scales
            toolbarMgr.Tools("Stop").SharedProps.Visible = True
            toolbarMgr.Tools("Start").SharedProps.Visible = False
            btnStop.Visible = True
            btnStart.Visible = False
            ' The timer calls flash on every tick; stopPolling leaves it enabled.
            tmrFlash.Enabled = True
        End Sub
        Public Sub stopPolling()
            If Not IsNothing(m_indicators) Then
                m_indicators.stopPolling()
            End If
            toolbarMgr.Tools("Stop").SharedProps.Visible = False
            toolbarMgr.Tools("Start").SharedProps.Visible = True
            toolbarMgr.Tools("Restart").SharedProps.Visible = False
            btnStop.Visible = False
            btnStart.Visible = True
            ' After stopping, a device that exists shows red and a missing one shows no image.
            If Not IsNothing(m_indicators) AndAlso Not IsNothing(m_indicators.reader) Then
                ubtnReader.Appearance.Image = eColour.red
            Else
                ubtnReader.Appearance.Image = eColour.none
            End If
            If Not IsNothing(m_indicators) AndAlso Not IsNothing(m_indicators.scales) Then
                ubtnScales.Appearance.Image = eColour.red
            Else
                ubtnScales.Appearance.Image = eColour.none
            End If
            ubtnScales.Refresh()
            ubtnReader.Refresh()
            ' The Tags are cleared only after the images are set, so the red/none result above is
            ' computed from the live indicators.
            ubtnReader.Tag = Nothing
            ubtnScales.Tag = Nothing
        End Sub

#End Region

#Region " Events "
        ''' <summary>
        ''' Carries the tag id, weight and units of a capture; the scan count that Captured receives
        ''' is not passed on.
        ''' </summary>
        Public Delegate Sub dataCapturedEventHandler(ByVal ETagId As String, ByVal weight As Single, ByVal weightUnits As String)
        Public Event dataCaptured As dataCapturedEventHandler

#End Region

#Region " Enums "
        Private Enum eColour
            none = 0
            yellow = 1
            red = 2
            blue = 3
            green = 4
        End Enum

#End Region

#Region " Event Handlers "
        Private ReadOnly Property fView() As frmTextBox
            Get
                If m_fView Is Nothing Then m_fView = New frmTextBox
                Return m_fView
            End Get
        End Property
        ''' <summary>
        ''' Clearing the field makes the next fView access build a new form instead of reusing the
        ''' closing one.
        ''' </summary>
        Private Sub m_fView_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles m_fView.Closing
            sender = Nothing
            m_fView = Nothing
        End Sub

        ''' <summary>
        ''' The logging callback given to indicators; like writeln, it ignores any failure of the
        ''' log form.
        ''' </summary>
        Private Sub writeline(ByVal s As String)
            Try
                fView.writeln(s)
            Catch
            End Try
        End Sub
        Private Sub ToBeImplemented(ByVal f As String)
            MsgBox(f & ": function stub" & vbCrLf & vbTab & "Yet to be implemented...", MsgBoxStyle.Information, Me.Name)
        End Sub
        ''' <summary>
        ''' Capture callback from indicators; nscans is dropped and the other three values are
        ''' raised unchanged.
        ''' </summary>
        Private Sub Captured(ByVal nscans As Integer, _
            ByVal ETagId As String, ByVal weight As Single, _
            ByVal weightUnits As String)

            RaiseEvent dataCaptured(ETagId, weight, weightUnits)

        End Sub
        ''' <summary>
        ''' Parameterless overload handed to indicators as its callback; it always pumps the message
        ''' queue.
        ''' </summary>
        Private Sub flash()
            Me.flash(True)
        End Sub
        Private Sub flash(ByVal doEvents As Boolean)
            Try
                ' If polling was never started, m_indicators is Nothing, this line throws, and the
                ' empty Catch skips the update.
                If m_indicators.isStopping Then Exit Sub  'Don't update on exit
                ' While either Tag is set, every call takes this flashing branch, so the
                ' per-device colours from updateButtonState appear here only when both Tags are
                ' empty.
                If Not IsNothing(Me.ubtnReader.Tag) OrElse _
                 Not IsNothing(Me.ubtnScales.Tag) Then
                    'Something has been configured, so flash
                    Dim c As eColour
                    ' Static keeps b between calls, so successive calls alternate: b False gives
                    ' yellow and sets b True, the next call gives none, and so on. Both buttons
                    ' show the same colour.
                    Static b As Boolean
                    If b Then
                        c = eColour.none
                    Else
                        c = eColour.yellow
                    End If
                    b = Not b
                    ubtnReader.Appearance.Image = c
                    ubtnScales.Appearance.Image = c
                    ubtnReader.Refresh()
                    ubtnScales.Refresh()
                    ' DoEvents lets the repaint and other queued messages run when flash is called
                    ' from the polling callback.
                    If doEvents Then System.Windows.Forms.Application.DoEvents()
                    Exit Sub
                End If
                updateButtonState(ubtnReader)
                updateButtonState(ubtnScales)
                If doEvents Then System.Windows.Forms.Application.DoEvents()
            Catch
            End Try
        End Sub


        Private Sub tmrFlash_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrFlash.Tick
            flash(True)
        End Sub

        ''' <summary>
        ''' Tool keys are compared as exact strings; "Restart" is matched but does nothing.
        ''' </summary>
        Private Sub toolbarMgr_ToolClick(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles toolbarMgr.ToolClick
            Dim s As String = e.Tool.Key
            If s = "ViewCapturedData" Then fView.Show()
            If s = "Start" Then Me.startPolling()
            If s = "Stop" Then Me.stopPolling()
            If s = "Restart" Then
            End If
        End Sub

        Private Sub btnStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStart.Click
            Me.startPolling()
        End Sub
        Private Sub btnStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStop.Click
            Me.stopPolling()
        End Sub
        ''' <summary>
        ''' Maps driver state to colour: configuring to yellow, connected and connecting to green,
        ''' captured to blue, busy_error to red, idle to none. Any other state leaves the image as
        ''' it was. It exits without change while indicators is stopping.
        ''' </summary>
        Private Sub updateButtonState(ByVal btn As UltraButton)
            If Not IsNothing(m_indicators) Then
                If m_indicators.isStopping Then Exit Sub
            End If
            ' A button with no device gets no image and is disabled; a configured one is
            ' re-enabled.
            If btn.Tag Is Nothing Then
                btn.Appearance.Image = eColour.none
                btn.Refresh()
                If btn.Enabled Then btn.Enabled = False
                Exit Sub
            Else
                If Not btn.Enabled Then btn.Enabled = True
            End If
            Try
                ' CType throws if the Tag is not a commport; the message goes to the log and the
                ' button is still refreshed below.
                Dim c As commport = CType(btn.Tag, commport)
                Select Case c.driver.state
                    Case dalritix.IO.Serial.Devices.Interfaces.IDevice.eState.configuring
                        btn.Appearance.Image = eColour.yellow
                    Case dalritix.IO.Serial.Devices.Interfaces.IDevice.eState.connected
                        btn.Appearance.Image = eColour.green
                    Case dalritix.IO.Serial.Devices.Interfaces.IDevice.eState.connecting
                        btn.Appearance.Image = eColour.green
                    Case dalritix.IO.Serial.Devices.Interfaces.IDevice.eState.captured
                        btn.Appearance.Image = eColour.blue
                    Case dalritix.IO.Serial.Devices.Interfaces.IDevice.eState.busy_error
                        btn.Appearance.Image = eColour.red
                    Case dalritix.IO.Serial.Devices.Interfaces.IDevice.eState.idle
                        btn.Appearance.Image = eColour.none
                End Select
            Catch ex As Exception
                fView.writeln("updatebuttonState(): " & ex.Message)
            End Try
            btn.Refresh()
        End Sub
        ''' <summary>
        ''' For a configured scales device, a click toggles the driver between configuring and
        ''' busy_error. Other states are left alone, and nothing happens when the Tag is empty.
        ''' </summary>
        Private Sub ubtnScales_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ubtnScales.Click
            If ubtnScales.Tag Is Nothing Then
            Else
                Dim c As commport = m_indicators.scales
                If Not IsNothing(c) Then
                    Select Case c.driver.state
                        Case dalritix.IO.Serial.Devices.Interfaces.IDevice.eState.configuring
                            c.driver.state = dalritix.IO.Serial.Devices.Interfaces.IDevice.eState.busy_error
                        Case dalritix.IO.Serial.Devices.Interfaces.IDevice.eState.busy_error
                            c.driver.state = dalritix.IO.Serial.Devices.Interfaces.IDevice.eState.configuring
                    End Select
                End If
                updateButtonState(ubtnScales)
            End If
        End Sub

        ''' <summary>
        ''' Same toggle as the scales button, applied to the reader's driver.
        ''' </summary>
        Private Sub ubtnReader_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ubtnReader.Click
            If ubtnReader.Tag Is Nothing Then
            Else
                Dim c As commport = m_indicators.reader
                If Not IsNothing(c) Then
                    Select Case c.driver.state
                        Case dalritix.IO.Serial.Devices.Interfaces.IDevice.eState.configuring
                            c.driver.state = dalritix.IO.Serial.Devices.Interfaces.IDevice.eState.busy_error
                        Case dalritix.IO.Serial.Devices.Interfaces.IDevice.eState.busy_error
                            c.driver.state = dalritix.IO.Serial.Devices.Interfaces.IDevice.eState.configuring
                    End Select
                End If
                updateButtonState(ubtnReader)
            End If
        End Sub

#End Region


    End Class

End Namespace
