Namespace Serial.Devices.Interfaces

    ''' <summary>
    ''' Describes a session plug-in; its name keys PlugInController.pluginList.
    ''' </summary>
    Public Class PlugInInfo
        Public name As String
        Public model As String
        Public type As IDevice.eDev
        Public manageConnection As Boolean
    End Class

End Namespace
