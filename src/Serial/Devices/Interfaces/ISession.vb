Namespace Serial.Devices.Interfaces

    ''' <summary>
    ''' A session manager plug-in: lists, downloads and clears the sessions of one source.
    ''' </summary>
    Public Interface ISession
        ReadOnly Property info() As PlugInInfo
        Sub init(ByVal msg As IMessage)
        Function isConnected() As Boolean
        Sub connect()
        Sub disConnect()
        Function listSessions(ByRef nSessions As Integer) As struct_SessionObj()
        Function getSessionRecords(ByVal id As String, ByVal ds As dalritix.dsSession) As Integer
        Sub clearSession(ByVal id As String)
        Function canClearSession(ByVal id As String) As Boolean
    End Interface

End Namespace
