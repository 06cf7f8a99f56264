Namespace Serial.Devices.Interfaces

    ''' <summary>
    ''' One stored session as a plug-in lists it.
    ''' </summary>
    Public Structure struct_SessionObj
        Public [date] As Date
        Public id As String
        Public name As String
        Public nrecs As Integer
        Public num As Integer
    End Structure

End Namespace
