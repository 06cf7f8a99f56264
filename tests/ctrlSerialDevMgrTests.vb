Imports dalritix.IO.Serial.Devices.Control
Imports dalritix.IO.Serial.Devices.Interfaces
Imports Infragistics.Win.Misc
Imports System.Reflection

''' <summary>
''' ctrlSerialDevMgr on a form, in the folder of the reader (COM1) and scales (COM2) stand-ins.
''' </summary>
Public Class ctrlSerialDevMgrTests
    Implements IDisposable

    ''' <summary>
    ''' The handler formats each capture as "tag weight units" with the invariant culture, e.g.
    ''' "982000000012345 412.5 kg".
    ''' </summary>
    Private m_ctl As New ctrlSerialDevMgr
    Private m_form As Form
    Private m_captured As New List(Of String)

    Public Sub New()
        useFolder("serial")
        AddHandler m_ctl.dataCaptured, Sub(tag, weight, units) m_captured.Add(tag & " " & weight.ToString(Globalization.CultureInfo.InvariantCulture) & " " & units)
        m_form = host(m_ctl)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_form.Dispose()
    End Sub

    Private Function control(Of T As Control)(ByVal name As String) As T
        Return find(Of T)(m_ctl, name)
    End Function

    Private Function optionsMenu() As String()
        ' Only ToolStripMenuItem captions are read, so separators and other item types are
        ' skipped; the menu is shown before reading and closed after.
        Dim menu As ContextMenuStrip = control(Of Panel)("panelSerialDevices").ContextMenuStrip
        menu.Show(m_ctl, Point.Empty)
        Dim captions() As String = menu.Items.OfType(Of ToolStripMenuItem)().Select(Function(i) i.Text).ToArray()
        menu.Close()
        Return captions
    End Function

    Private Sub chooseOption(ByVal caption As String)
        Dim menu As ContextMenuStrip = control(Of Panel)("panelSerialDevices").ContextMenuStrip
        menu.Show(m_ctl, Point.Empty)
        ' First throws if no caption matches exactly, ampersand included.
        menu.Items.OfType(Of ToolStripMenuItem)().First(Function(i) i.Text = caption).PerformClick()
        menu.Close()
    End Sub

    <Fact>
    Public Sub aTagReadIsCapturedWithTheScalesWeight()
        control(Of Button)("btnStart").PerformClick()
        Dim reader As UltraButton = control(Of UltraButton)("ubtnReader")
        ' After Start, each button's Tag holds the commport of the device found on it; Stop
        ' replaces Start.
        Assert.NotNull(reader.Tag)
        Assert.NotNull(control(Of UltraButton)("ubtnScales").Tag)
        Assert.True(control(Of Button)("btnStop").Visible)

        ' The weight is fed first so that 412.5 is lastWeight when the tag arrives; waitFor pumps
        ' messages because reading goes through the message loop.
        feed("COM2", "412.5 kg")
        Assert.True(waitFor(Function() m_ctl.lastWeight = 412.5F))
        feed("COM1", "982000000012345")
        Assert.True(waitFor(Function() m_captured.Count > 0))
        Assert.Equal("982000000012345 412.5 kg", m_captured(0))
        Assert.Equal("982000000012345", m_ctl.lastEIDTag)

        control(Of Button)("btnStop").PerformClick()
        ' Stop clears the reader's Tag and shows image 2, the same index a busy_error state shows.
        Assert.Null(reader.Tag)
        Assert.Equal(2, reader.ImageIndex)
        Assert.True(control(Of Button)("btnStart").Visible)
    End Sub

    <Fact>
    Public Sub suspendedPollingReadsNoTagUntilResumed()
        m_ctl.startPolling()
        m_ctl.suspendPolling()
        feed("COM1", "982000000054321")
        ' The condition never holds, so this only pumps messages for two seconds; no tag may be
        ' captured while polling is suspended.
        waitFor(Function() False, 2)
        Assert.Empty(m_captured)

        ' On resume, the tag fed while suspended is read and captured.
        m_ctl.resumePolling()
        Assert.True(waitFor(Function() m_captured.Count > 0))
        Assert.Equal("982000000054321", m_ctl.lastEIDTag)
    End Sub

    <Fact>
    Public Sub aClickOnTheReaderTogglesConfiguringAndBusyError()
        m_ctl.startPolling()
        Dim reader As UltraButton = control(Of UltraButton)("ubtnReader")
        Dim device As IDevice = CType(reader.Tag, commport).driver
        device.state = IDevice.eState.configuring
        ' Each click swaps the state between configuring (image 1) and busy_error (image 2).
        reader.PerformClick()
        Assert.Equal(IDevice.eState.busy_error, device.state)
        Assert.Equal(2, reader.ImageIndex)
        reader.PerformClick()
        Assert.Equal(IDevice.eState.configuring, device.state)
        Assert.Equal(1, reader.ImageIndex)
    End Sub

    <Fact>
    Public Sub disposingTheHostFormStopsPollingAndClosesTheLogWindow()
        m_ctl.startPolling()
        chooseOption("&View Captured Data...")
        Dim window As Form = logWindow()
        Dim port As commport = CType(control(Of UltraButton)("ubtnReader").Tag, commport)
        ' Reflection reads the private flash timer, which must be stopped once the host form is
        ' disposed.
        Dim flashTimer As Timer = CType(GetType(ctrlSerialDevMgr).GetField("_tmrFlash", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(m_ctl), Timer)
        m_form.Dispose()
        Assert.True(window.IsDisposed)
        Assert.False(port.available())
        Assert.False(flashTimer.Enabled)
    End Sub

    <Fact>
    Public Sub startWithNoDeviceOnAnyPortFindsNone()
        ' The control was hosted in "serial"; switching to "nodevice" before Start leaves both
        ' buttons without a port and lastWeight at NoWeight.
        useFolder("nodevice")
        control(Of Button)("btnStart").PerformClick()
        Assert.Null(control(Of UltraButton)("ubtnReader").Tag)
        Assert.Null(control(Of UltraButton)("ubtnScales").Tag)
        Assert.Equal(m_ctl.NoWeight, m_ctl.lastWeight)
    End Sub

    <Fact>
    Public Sub theOptionsMenuShowsTheLogWindowAndOffersStopAfterStart()
        ' Before Start the first option is Start; after choosing it, it reads Stop.
        Assert.Equal(New String() {"Start", "&View Captured Data..."}, optionsMenu())
        chooseOption("&View Captured Data...")
        Assert.True(logWindow().Visible)

        chooseOption("Start")
        Assert.Equal(New String() {"Stop", "&View Captured Data..."}, optionsMenu())
    End Sub

End Class
