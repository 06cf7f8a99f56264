' Stand-in session plug-ins, written for this project from the library's ISession contract:
' the real session managers are outside code that can't be had. "File" serves the *.csv files of
' ./sessions, "Logger" the sessions of the data logger on the serial port (LIST, GET, CLEAR),
' "Service" those of a session service that manages its own connection (see serviceSession).
' A session is one record "EID,weight,units" a line.
Imports dalritix.IO.Serial.Devices.Control
Imports dalritix.IO.Serial.Devices.Interfaces

Friend Module sessionRecords

    ''' <summary>
    ''' Adds one SessionRecord row per "EID,weight,units" line, up to END; returns the count.
    ''' </summary>
    Public Function addRecords(ByVal id As String, ByVal lines() As String, ByVal ds As dalritix.dsSession) As Integer
        Dim n As Integer = 0
        For Each line As String In lines
            line = line.Trim()
            If line = "END" Then Exit For
            If line.Length > 0 Then
                Dim f() As String = line.Split(","c)
                ds.SessionRecord.Rows.Add(id, f(0), Single.Parse(f(1), CultureInfo.InvariantCulture), f(2))
                n += 1
            End If
        Next
        Return n
    End Function

    Public Function newInfo(ByVal name As String, ByVal model As String, ByVal type As IDevice.eDev, Optional ByVal manageConnection As Boolean = False) As PlugInInfo
        Dim info As New PlugInInfo
        info.name = name
        info.model = model
        info.type = type
        info.manageConnection = manageConnection
        Return info
    End Function

End Module

Public Class fileSession
    Implements ISession

    ''' <summary>
    ''' The folder, under the current directory, whose *.csv files are the sessions.
    ''' </summary>
    Protected Overridable ReadOnly Property folder() As String
        Get
            Return "sessions"
        End Get
    End Property

    Public Overridable ReadOnly Property info() As PlugInInfo Implements ISession.info
        Get
            Return newInfo("File", "session files (" & folder & "/*.csv)", IDevice.eDev.file)
        End Get
    End Property

    Public Sub init(ByVal msg As IMessage) Implements ISession.init
    End Sub

    Public Overridable Function isConnected() As Boolean Implements ISession.isConnected
        Return True
    End Function

    Public Overridable Sub connect() Implements ISession.connect
    End Sub

    Public Overridable Sub disConnect() Implements ISession.disConnect
    End Sub

    Private Function path(ByVal id As String) As String
        Return System.IO.Path.Combine(folder, id & ".csv")
    End Function

    Public Function listSessions(ByRef nSessions As Integer) As struct_SessionObj() Implements ISession.listSessions
        Dim files() As String = New String() {}
        If Directory.Exists(folder) Then files = Directory.GetFiles(folder, "*.csv")
        Array.Sort(files)
        Dim s(files.Length - 1) As struct_SessionObj
        For i As Integer = 0 To files.Length - 1
            s(i).id = System.IO.Path.GetFileNameWithoutExtension(files(i))
            s(i).name = s(i).id
            s(i).date = File.GetLastWriteTime(files(i))
            s(i).nrecs = File.ReadAllLines(files(i)).Length
            s(i).num = i
        Next
        nSessions = files.Length
        Return s
    End Function

    Public Function getSessionRecords(ByVal id As String, ByVal ds As dalritix.dsSession) As Integer Implements ISession.getSessionRecords
        Return addRecords(id, File.ReadAllLines(path(id)), ds)
    End Function

    Public Sub clearSession(ByVal id As String) Implements ISession.clearSession
        File.Delete(path(id))
    End Sub

    Public Function canClearSession(ByVal id As String) As Boolean Implements ISession.canClearSession
        Return True
    End Function

End Class

''' <summary>
''' Stand-in for a session service: a source that manages its own connection, with no device on
''' a serial port (manageConnection True). Its sessions are the *.csv files of ./service, served
''' as fileSession serves ./sessions; it connects only when that folder exists.
''' </summary>
Public Class serviceSession
    Inherits fileSession

    Private m_connected As Boolean = False

    Protected Overrides ReadOnly Property folder() As String
        Get
            Return "service"
        End Get
    End Property

    Public Overrides ReadOnly Property info() As PlugInInfo
        Get
            Return newInfo("Service", "session service (" & folder & "/*.csv)", IDevice.eDev.dataLogger, True)
        End Get
    End Property

    Public Overrides Function isConnected() As Boolean
        Return m_connected
    End Function

    Public Overrides Sub connect()
        m_connected = Directory.Exists(folder)
    End Sub

    Public Overrides Sub disConnect()
        m_connected = False
    End Sub

End Class

Public Class loggerSession
    Implements ISession

    Private m_msg As IMessage

    Public ReadOnly Property info() As PlugInInfo Implements ISession.info
        Get
            Return newInfo("Logger", "serial data logger", IDevice.eDev.dataLogger)
        End Get
    End Property

    Public Sub init(ByVal msg As IMessage) Implements ISession.init
        m_msg = msg
    End Sub

    Private Function port() As commport
        Return CType(m_msg, controlSessionDownload).getSessionDevice()
    End Function

    Public Function isConnected() As Boolean Implements ISession.isConnected
        Return Not IsNothing(port()) AndAlso port().available()
    End Function

    Public Sub connect() Implements ISession.connect
    End Sub

    Public Sub disConnect() Implements ISession.disConnect
    End Sub

    ''' <summary>
    ''' LIST answers "id,name,yyyy-MM-dd HH:mm:ss,nrecs" a session, then END.
    ''' </summary>
    Public Function listSessions(ByRef nSessions As Integer) As struct_SessionObj() Implements ISession.listSessions
        Dim sessions As New ArrayList
        For Each line As String In port().writeRead("LIST").Split(ControlChars.Lf)
            line = line.Trim()
            If line = "END" Then Exit For
            If line.Length > 0 Then
                Dim f() As String = line.Split(","c)
                Dim s As New struct_SessionObj
                s.id = f(0)
                s.name = f(1)
                s.date = DateTime.ParseExact(f(2), "yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture)
                s.nrecs = CInt(f(3))
                s.num = sessions.Count
                sessions.Add(s)
            End If
        Next
        nSessions = sessions.Count
        Return CType(sessions.ToArray(GetType(struct_SessionObj)), struct_SessionObj())
    End Function

    Public Function getSessionRecords(ByVal id As String, ByVal ds As dalritix.dsSession) As Integer Implements ISession.getSessionRecords
        Return addRecords(id, port().writeRead("GET " & id).Split(ControlChars.Lf), ds)
    End Function

    Public Sub clearSession(ByVal id As String) Implements ISession.clearSession
        port().writeRead("CLEAR " & id)
    End Sub

    Public Function canClearSession(ByVal id As String) As Boolean Implements ISession.canClearSession
        Return True
    End Function

End Class
