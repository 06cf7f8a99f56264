Imports System.IO.Ports
Imports System.Threading
Imports dalritix.IO.Serial.Devices.Interfaces

Namespace Serial.Devices.Control

    ''' <summary>
    ''' One serial port and the device that answers on it.
    ''' </summary>
    Public Class commport

        Private m_port As SerialPort
        Private m_driver As IDevice

        ''' <summary>
        ''' Opens the port (9600 8N1) and asks the device its ID. Throws when the port can't be opened.
        ''' </summary>
        Public Sub New(ByVal portName As String)
            m_port = New SerialPort(portName, 9600, Parity.None, 8, StopBits.One)
            m_port.ReadTimeout = READ_TIMEOUT
            m_port.WriteTimeout = READ_TIMEOUT
            m_port.NewLine = vbCrLf
            m_port.Open()
            m_driver = New serialDevice(writeRead("ID"))
            m_driver.state = IDevice.eState.connected
        End Sub

        Public ReadOnly Property driver() As IDevice
            Get
                Return m_driver
            End Get
        End Property

        Public Function available() As Boolean
            Return m_port.IsOpen
        End Function

        ''' <summary>
        ''' Writes one command line, waits WRITE_READ_DELAY_INTERVAL and returns what came back,
        ''' without the closing line break.
        ''' </summary>
        Public Function writeRead(ByVal command As String) As String
            m_port.WriteLine(command)
            Thread.Sleep(WRITE_READ_DELAY_INTERVAL)
            Return m_port.ReadExisting().TrimEnd(ControlChars.Cr, ControlChars.Lf)
        End Function

        Public Sub close()
            If m_port.IsOpen Then m_port.Close()
        End Sub

    End Class

End Namespace
