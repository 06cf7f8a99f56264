Namespace Serial.Devices.Interfaces

    Public Interface IDevice

        ''' <summary>
        ''' Values count from 0 in declaration order, so reader is 0 and is also the default of an
        ''' unset eDev.
        ''' </summary>
        Enum eDev
            reader
            scales
            dataLogger
            file
            unknown
        End Enum

        Enum eState
            idle
            connecting
            connected
            captured
            configuring
            busy_error
        End Enum

        ReadOnly Property name() As String
        Property state() As eState
        ReadOnly Property type() As eDev

    End Interface

End Namespace
