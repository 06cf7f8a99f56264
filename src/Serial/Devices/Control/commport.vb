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
        ''' Writes one command line and returns what came back, without the closing line break.
        ''' Waits in SMALL_INTERVAL steps until bytes have come and no more follow, or until
        ''' WRITE_READ_DELAY_INTERVAL has passed with nothing.
        ''' </summary>
        Public Function writeRead(ByVal command As String) As String
            m_port.WriteLine(command)
            Dim answer As String = ""
            Dim waited As Integer = 0
            Do
                Thread.Sleep(SMALL_INTERVAL)
                waited += SMALL_INTERVAL
                If m_port.BytesToRead > 0 Then
                    answer &= m_port.ReadExisting()
                ElseIf answer.Length > 0 Then
                    Exit Do
                End If
            Loop Until answer.Length = 0 AndAlso waited >= WRITE_READ_DELAY_INTERVAL
            Return answer.TrimEnd(ControlChars.Cr, ControlChars.Lf)
        End Function

        Public Sub close()
            If m_port.IsOpen Then m_port.Close()
        End Sub

    End Class

End Namespace
