Imports dalritix.IO.Serial.Devices
Imports dalritix.IO.Serial.Devices.Control
Imports dalritix.IO.Serial.Devices.Interfaces
Imports System.Reflection

''' <summary>
''' controlSessionDownload on a form, in the folder of the data logger stand-in (COM3).
''' </summary>
Public Class controlSessionDownloadTests
    Implements IDisposable

    ''' <summary>
    ''' Created as a field, before the constructor runs; the constructor then switches folders,
    ''' subscribes and hosts it, so every test gets a fresh control on a shown form.
    ''' </summary>
    Private m_ctl As New controlSessionDownload
    Private m_form As Form
    Private m_captured As dalritix.dsSession

    Public Sub New()
        ' useFolder empties "sessions" and "logger" and deletes "service", so each test starts
        ' with no sessions and serviceSession.connect finds no folder until a test creates one.
        useFolder("logger")
        ' Keeps the dataset passed with the last dataCaptured event, so a test can check it is the
        ' control's own dsSession.
        AddHandler m_ctl.dataCaptured, Sub(ds) m_captured = ds
        m_form = host(m_ctl)
    End Sub

    ''' <summary>
    ''' Disposing the form also disposes the control on it; one test relies on this to close the
    ''' data logger's port.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        m_form.Dispose()
    End Sub

    Private ReadOnly Property LV() As ListView
        Get
            ' find searches all child controls by name and takes the first match, so a renamed
            ' control fails here with an index error.
            Return find(Of ListView)(m_ctl, "LV")
        End Get
    End Property

    Private Function button(ByVal name As String) As Button
        Return find(Of Button)(m_ctl, name)
    End Function

    ''' <summary>
    ''' Start is clicked first because the tests only see cboPlugins filled after Start; the chosen
    ''' source is then selected by its plug-in name.
    ''' </summary>
    Private Sub start(ByVal source As String)
        button("btnStart").PerformClick()
        find(Of ComboBox)(m_ctl, "cboPlugins").SelectedItem = source
    End Sub

    <Fact>
    Public Sub supportedDataLoggersListsThePlugInsBesideTheProgram()
        ' The second item of the control's context menu writes the plug-in list to the log window;
        ' "[1-3]" accepts each plug-in at any of the three numbered positions.
        m_ctl.ContextMenu.MenuItems(1).PerformClick()
        Dim text As String = logWindow().txtView.Text
        Assert.Matches(" [1-3]\) File: session files", text)
        Assert.Matches(" [1-3]\) Logger: serial data logger", text)
        Assert.Matches(" [1-3]\) Service: session service", text)
        Assert.Null(New PlugInController().FindPlugin("NoSuchLogger"))
    End Sub

    <Fact>
    Public Sub startDownloadsTheCheckedFileSessions()
        ' Two records plus one give 3 rows; fileSession sorts the file names, so paddock1 is row 0
        ' and shows 2 recs.
        writeSession("sessions", "paddock1", "982000000000001,401.5,kg", "982000000000002,388,kg")
        writeSession("sessions", "paddock2", "982000000000003,420,kg")
        start("File")
        LV.Items(0).Checked = True
        LV.Items(1).Checked = True
        button("btnDownload").PerformClick()

        Assert.Equal(3, m_ctl.dsSession.SessionRecord.Count)
        Assert.Same(m_ctl.dsSession, m_captured)
        Assert.Equal("paddock1 [2 recs downloaded]", LV.Items(0).Text)
        ' 2 of 2 means both checked sessions were downloaded out of the two listed.
        Assert.Equal("Downloaded 2 of 2 sessions", find(Of TextBox)(m_ctl, "tbxStatus").Text)
    End Sub

    <Fact>
    Public Sub downloadAndDeleteFollowTheCheckedRows()
        writeSession("sessions", "a", "982000000000001,401.5,kg")
        writeSession("sessions", "b", "982000000000002,388,kg")
        start("File")
        ' With nothing checked, both buttons stay disabled; checking row 1 ("b", after sorting)
        ' enables them.
        Assert.False(button("btnDownload").Enabled)
        Assert.False(button("btnDelete").Enabled)

        LV.Items(1).Checked = True
        Assert.True(button("btnDownload").Enabled)
        Assert.True(button("btnDelete").Enabled)

        ' After download, Download turns off for the row but Delete stays on; Delete then removes
        ' only b.csv and marks the row.
        button("btnDownload").PerformClick()
        Assert.False(button("btnDownload").Enabled)
        Assert.True(button("btnDelete").Enabled)

        button("btnDelete").PerformClick()
        Assert.False(File.Exists(Path.Combine("sessions", "b.csv")))
        Assert.True(File.Exists(Path.Combine("sessions", "a.csv")))
        Assert.Equal("b [1 recs downloaded] [deleted]", LV.Items(1).Text)
        Assert.False(button("btnDelete").Enabled)
    End Sub

    <Fact>
    Public Sub startListsAndDownloadsTheDataLoggerSessions()
        writeSession("logger", "day1", "982000000000007,512,kg", "982000000000008,498.5,kg")
        button("btnStart").PerformClick()
        Dim sources As ComboBox = find(Of ComboBox)(m_ctl, "cboPlugins")
        ' Service is absent because its folder was removed, so its connect leaves it disconnected;
        ' Logger is listed first and selected.
        Assert.Equal(New Object() {"Logger", "File"}, sources.Items.Cast(Of Object)().ToArray())
        Assert.Equal("Logger", sources.SelectedItem)
        Assert.Equal("day1", LV.Items(0).Text)

        LV.Items(0).Checked = True
        button("btnDownload").PerformClick()
        Dim rows As DataRowCollection = m_ctl.dsSession.SessionRecord.Rows
        Assert.Equal(2, rows.Count)
        ' Row 1 is day1's second line; its weight is parsed with the invariant culture, giving
        ' 498.5.
        Assert.Equal("982000000000008", rows(1)("EID"))
        Assert.Equal(498.5F, rows(1)("weight"))

        ' Through the logger, Delete sends CLEAR for day1, and the test expects the logger
        ' folder's file to be gone.
        button("btnDelete").PerformClick()
        Assert.False(File.Exists(Path.Combine("logger", "day1.csv")))

        ' The port is read before disposal; after the form is disposed it must report unavailable.
        Dim port As commport = m_ctl.getSessionDevice()
        m_form.Dispose()
        Assert.False(port.available())
    End Sub

    <Fact>
    Public Sub startListsTheServiceOnlyWhenItConnects()
        ' Creating the folder before Start lets serviceSession.connect succeed, so Service is
        ' listed between Logger and File.
        Directory.CreateDirectory("service")
        writeSession("service", "remote1", "982000000000009,455,kg")
        start("Service")
        Dim sources As ComboBox = find(Of ComboBox)(m_ctl, "cboPlugins")
        Assert.Equal(New Object() {"Logger", "Service", "File"}, sources.Items.Cast(Of Object)().ToArray())
        Assert.Equal("remote1", LV.Items(0).Text)
        ' 0 of 1: one session is listed and none has been downloaded yet.
        Assert.Equal("Downloaded 0 of 1 sessions", find(Of TextBox)(m_ctl, "tbxStatus").Text)

        LV.Items(0).Checked = True
        button("btnDownload").PerformClick()
        Assert.Equal("982000000000009", m_ctl.dsSession.SessionRecord.Rows(0)("EID"))

        ' Reflection reads the private m_session field to keep the service plug-in; selecting File
        ' should disconnect it.
        Dim service As ISession = CType(GetType(controlSessionDownload).GetField("m_session", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(m_ctl), ISession)
        sources.SelectedItem = "File"
        Assert.False(service.isConnected())

        ' With the folder gone, Stop then Start makes connect fail, so Service drops from the
        ' list.
        Directory.Delete("service", True)
        button("btnStop").PerformClick()
        button("btnStart").PerformClick()
        Assert.Equal(New Object() {"Logger", "File"}, sources.Items.Cast(Of Object)().ToArray())
    End Sub

End Class
