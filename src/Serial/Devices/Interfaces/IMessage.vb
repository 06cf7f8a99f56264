Namespace Serial.Devices.Interfaces

    ''' <summary>
    ''' What a session plug-in may reach of the control that launched it.
    ''' </summary>
    Public Interface IMessage
        Sub Message(ByVal msg As String)
        ReadOnly Property buttonDelete() As Button
        ReadOnly Property buttonDownload() As Button
        ReadOnly Property NoWeight() As Single
    End Interface

End Namespace
