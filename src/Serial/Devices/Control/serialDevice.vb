Imports dalritix.IO.Serial.Devices.Interfaces

Namespace Serial.Devices.Control

    ''' <summary>
    ''' A device as it names itself in its answer to ID: "&lt;model&gt; &lt;kind&gt;".
    ''' </summary>
    Public Class serialDevice
        Implements IDevice

        Private m_name As String
        Private m_type As IDevice.eDev = IDevice.eDev.unknown
        ''' <summary>
        ''' The state starts idle; commport sets it to connected after the ID exchange.
        ''' </summary>
        Private m_state As IDevice.eState = IDevice.eState.idle

        ''' <summary>
        ''' The kind is the last space-separated word, matched to eDev with case ignored. For
        ''' example, "ABC Scales" gives scales and "ABC datalogger" gives dataLogger. Enum.TryParse
        ''' also accepts numbers, so "ABC 2" gives dataLogger.
        ''' </summary>
        Public Sub New(ByVal idAnswer As String)
            m_name = idAnswer.Trim()
            Dim words() As String = m_name.Split(" "c)
            ' On failure TryParse sets its result to the default, which is reader, so the reset to
            ' unknown is needed.
            If Not [Enum].TryParse(words(words.Length - 1), True, m_type) Then m_type = IDevice.eDev.unknown
        End Sub

        Public ReadOnly Property name() As String Implements IDevice.name
            Get
                Return m_name
            End Get
        End Property

        Public Property state() As IDevice.eState Implements IDevice.state
            Get
                Return m_state
            End Get
            Set(ByVal Value As IDevice.eState)
                m_state = Value
            End Set
        End Property

        Public ReadOnly Property type() As IDevice.eDev Implements IDevice.type
            Get
                Return m_type
            End Get
        End Property

    End Class

End Namespace
