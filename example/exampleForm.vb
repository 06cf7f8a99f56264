Imports System.Globalization
Imports dalritix.IO.Serial.Devices.Control

''' <summary>
''' The library's example: a form hosting both controls, writing what they capture to standard output.
''' </summary>
Public Class exampleForm
    Inherits Form

    ''' <summary>
    ''' Both controls are declared WithEvents so that the Handles clauses below can bind to their
    ''' dataCaptured events.
    ''' </summary>
    Private WithEvents m_devMgr As New ctrlSerialDevMgr
    Private WithEvents m_sessionDownload As New controlSessionDownload

    Public Sub New()
        Me.Text = "dalritix.IO example"
        Me.ClientSize = New Size(340, 270)
        m_devMgr.Dock = DockStyle.Top
        m_sessionDownload.Dock = DockStyle.Fill
        ' The order of adding matters. Docking is laid out in reverse z-order, so the device
        ' manager, added last, takes the top strip first and the session control fills what
        ' remains.
        Me.Controls.Add(m_sessionDownload)
        Me.Controls.Add(m_devMgr)
    End Sub

    Private Sub m_devMgr_dataCaptured(ByVal ETagId As String, ByVal weight As Single, ByVal weightUnits As String) Handles m_devMgr.dataCaptured
        ' InvariantCulture keeps a dot as the decimal point on any locale, so 12.5 prints as 12.5
        ' and not 12,5.
        Console.WriteLine("captured " & ETagId & " " & weight.ToString(CultureInfo.InvariantCulture) & " " & weightUnits)
    End Sub

    Private Sub m_sessionDownload_dataCaptured(ByVal ds As dalritix.dsSession) Handles m_sessionDownload.dataCaptured
        Console.WriteLine("session records: " & ds.SessionRecord.Count.ToString())
    End Sub

    ''' <summary>
    ''' Windows Forms needs a single-threaded apartment on the UI thread.
    ''' </summary>
    <STAThread()> Public Shared Sub Main()
        Application.Run(New exampleForm)
    End Sub

End Class
