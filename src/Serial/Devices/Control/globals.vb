' Holds fixed settings for the serial device control code: a weight constant, timing intervals, a
' buffer size and a port count.
Imports dalritix.IO.Serial.Devices.LH820


Namespace Serial.Devices.Control

    ''' <summary>
    ''' Public members of a VB module can be used without naming the module.
    ''' </summary>
    Module globals

        Public Const NULL_WEIGHT As Double = -9999
        Public Const SMALL_INTERVAL As Integer = 25
        Public Const LARGE_INTERVAL As Integer = 40
        Public Const READ_TIMEOUT As Integer = 100
        Public Const POLL_INTERVAL As Integer = 600
        Public Const WRITE_READ_DELAY_INTERVAL As Integer = 300
        Public Const BUF_SIZE As Integer = 255
        Public Const MAX_PORTS As Integer = 8

    End Module

End Namespace
