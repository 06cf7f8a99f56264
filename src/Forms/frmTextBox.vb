' A form that collects text in a text box and remembers its window placement between runs. write
' appends text and scrolls to the end, and writeln and clear build on it. On Load, RestorePosition
' reads the saved window state and bounds from per-user settings stored under the application's
' friendly name with its last four characters removed. On Closing, SavePosition writes them back.
' Both fill m_CurrDomainName through getDomainName when it is empty, and they do nothing if it
' stays empty.
Imports System.Windows.Forms
Imports System.ComponentModel

Namespace Forms
Public Class frmTextBox

    ''' <summary>
    ''' Hiding keeps the accumulated text and does not raise Closing, so the position is saved only
    ''' when the form is really closed.
    ''' </summary>
    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Hide()
    End Sub

    Private Sub btnClear_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClear.Click
        clear()
    End Sub

    Public Sub writeln(ByVal s As String)
        write(s, vbNewLine)
    End Sub

    Public Sub clear()
        Me.txtView.Text = ""
    End Sub

    ''' <summary>
    ''' Each call reassigns the whole Text, appending s and then suffix.
    ''' </summary>
    Public Sub write(ByVal s As String, Optional ByVal suffix As String = "")
        With Me.txtView
            .Text = .Text + s + suffix
            ' This puts the caret on the last character so that ScrollToCaret shows the newest
            ' text; for empty text Math.Max keeps it at 0.
            .SelectionStart = Math.Max(0, .Text.Length - 1)
            .Select()
            .ScrollToCaret()
        End With
    End Sub

    Private Sub frmTextBox_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        SavePosition()
    End Sub

    Private Sub frmTextBox_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        RestorePosition()
    End Sub

    Private m_CurrDomainName As String = ""
    Private ReadOnly Property domainName() As String
        Get
            Return m_CurrDomainName
        End Get
    End Property

    ''' <summary>
    ''' For "App.exe" (length 7), Remove(3, 4) leaves "App". If the name is shorter than four
    ''' characters, Remove throws and the unstripped name assigned just before is kept.
    ''' </summary>
    Private Sub getDomainName()

        Try
            m_CurrDomainName = AppDomain.CurrentDomain.FriendlyName
            Dim len As Integer = m_CurrDomainName.Length
            m_CurrDomainName = m_CurrDomainName.Remove(len - 4, 4) 'strip off '.exe'
        Catch
        End Try

    End Sub

    Private Sub SavePosition()
 
        If m_CurrDomainName.Length = 0 Then
            getDomainName()
            If m_CurrDomainName.Length = 0 Then
                Exit Sub
            End If
        End If
        
        ' The state is saved on every close, but the bounds are saved only for a Normal window, so
        ' closing while maximized or minimized keeps the last normal bounds.
        SaveSetting(m_CurrDomainName, "Form Positions", Me.Name + "-state", Me.WindowState.ToString)

        'What follows only applies if the Windowstate is "Normal"
        If Me.WindowState <> FormWindowState.Normal Then Exit Sub
        

        SaveSetting(m_CurrDomainName, "Form Positions", Me.Name + "-top", Me.Top.ToString)
        SaveSetting(m_CurrDomainName, "Form Positions", Me.Name + "-left", Me.Left.ToString)
        SaveSetting(m_CurrDomainName, "Form Positions", Me.Name + "-width", Me.Width.ToString)
        SaveSetting(m_CurrDomainName, "Form Positions", Me.Name + "-height", Me.Height.ToString)

    End Sub


    Private Sub RestorePosition()
 
        If m_CurrDomainName.Length = 0 Then
            getDomainName()
            If m_CurrDomainName.Length = 0 Then
                Exit Sub
            End If
        End If

        Me.StartPosition = FormStartPosition.Manual 'nec - else next instr is ignored

        Try
            Dim strMaxState As String = GetSetting(m_CurrDomainName, "Form Positions", Me.Name + "-state", FormWindowState.Normal.ToString)

            ' A stored state that matches none of these cases falls through and is treated like
            ' Normal, so the bounds are restored.
            Select Case strMaxState.ToLower
                Case "normal"
                    Me.WindowState = FormWindowState.Normal
                Case "maximized"
                    Me.WindowState = FormWindowState.Maximized
                    Exit Sub
                Case "minimized"
                    Me.WindowState = FormWindowState.Minimized
                    Exit Sub
            End Select

        Catch ex As Exception
            'an exception will occur if the first run is on a later version of the
            'apllication, particulatly if the app is installed on a different pc
            Exit Sub
        End Try

        'instantiates with "windowstate=4 top=-1 .." after an update to V1.1 last run on V1.0
        Dim savedTop As Integer = CInt(GetSetting(m_CurrDomainName, "Form Positions", Me.Name + "-top", "-1"))
        ' A top of -1 means no bounds were ever saved, so the form keeps its default size and
        ' location.
        If savedTop = -1 Then Exit Sub
        Dim savedLeft As Integer = CInt(GetSetting(m_CurrDomainName, "Form Positions", Me.Name + "-left", "-1"))
        Dim savedWidth As Integer = CInt(GetSetting(m_CurrDomainName, "Form Positions", Me.Name + "-width", "-1"))
        Dim savedHeight As Integer = CInt(GetSetting(m_CurrDomainName, "Form Positions", Me.Name + "-height", "-1"))

        'safeties:
        If savedTop > Windows.Forms.SystemInformation.PrimaryMonitorMaximizedWindowSize.Height Then
            ' The top is pulled back to three quarters of the maximized height; for example, with
            ' a height of 1000 it becomes 1000 - 250 = 750.
            savedTop = Windows.Forms.SystemInformation.PrimaryMonitorMaximizedWindowSize.Height - Windows.Forms.SystemInformation.PrimaryMonitorMaximizedWindowSize.Height \ 4
        End If

        If savedLeft > Windows.Forms.SystemInformation.PrimaryMonitorMaximizedWindowSize.Width Then
            savedLeft = Windows.Forms.SystemInformation.PrimaryMonitorMaximizedWindowSize.Width - Windows.Forms.SystemInformation.PrimaryMonitorMaximizedWindowSize.Width \ 4
        End If


        ' The -1 default leaves any size or edge that has no saved value unchanged.
        If savedWidth <> -1 Then Me.Width = savedWidth
        If savedHeight <> -1 Then Me.Height = savedHeight
        'top or left would make no difference if width and height not being altered as well
        '(this can happen if a diff version of the same app is launched)
        If savedTop <> -1 Then Me.Top = savedTop
        If savedLeft <> -1 Then Me.Left = savedLeft
        ' Location is rebuilt from the Top and Left just applied and set again while StartPosition
        ' is Manual.
        Dim formLocation As New Point(Me.Left, Me.Top) 'safeties

        Me.StartPosition = FormStartPosition.Manual 'nec - else next instr is ignored
        Me.Location = formLocation

    End Sub

End Class
End Namespace
