' Stand-in for the serial devices (a device is hardware and is not rebuilt), written for this project.
' mono device.exe <device-side pty> <reader|scales|datalogger> <model> [folder]
Imports System.Globalization
Imports System.IO
Imports System.Text
Imports System.Threading

''' <summary>
''' Answers line commands on a pty as a reader, scales or data logger: the main loop ends a line at
''' CR, or at an LF not following CR, and writes answer's reply plus CRLF. A background thread turns
''' each stdin line into a queued tag or the current weight, under m_lock shared with answer. LIST,
''' GET and CLEAR serve the folder's *.csv files; unmatched commands get ERR.
''' </summary>
Module device

#Region "State"
    Private m_kind As String
    Private m_model As String
    Private m_folder As String
    Private m_tags As New Queue(Of String)
    Private m_weight As String = "0.0 kg"
    Private m_lock As New Object
#End Region

#Region "Main loop"
    Sub Main(args As String())
        m_kind = args(1)
        m_model = args(2)
        If args.Length > 3 Then m_folder = args(3)
        ' separate streams: Mono's FileStream would write back bytes it had read into its shared buffer
        Dim input As New FileStream(args(0), FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
        Dim output As New FileStream(args(0), FileMode.Open, FileAccess.Write, FileShare.ReadWrite)
        Dim feeder As New Thread(AddressOf readInput)
        feeder.IsBackground = True
        feeder.Start()
        Console.Out.WriteLine("ready")
        Console.Out.Flush()
        Dim line As New StringBuilder
        Dim last As Integer = 0
        Do
            Dim b As Integer = input.ReadByte()
            If b < 0 Then
                Thread.Sleep(50)
            ElseIf b = 13 OrElse (b = 10 AndAlso last <> 13) Then
                Dim reply As Byte() = Encoding.ASCII.GetBytes(answer(line.ToString().Trim()) & vbCrLf)
                output.Write(reply, 0, reply.Length)
                output.Flush()
                line.Clear()
            ElseIf b <> 10 Then
                line.Append(ChrW(b))
            End If
            last = b
        Loop
    End Sub

    Private Sub readInput()
        Do
            Dim text As String = Console.In.ReadLine()
            If IsNothing(text) Then Exit Do
            text = text.Trim()
            SyncLock m_lock
                If m_kind = "reader" AndAlso text <> "" Then m_tags.Enqueue(text)
                If m_kind = "scales" Then m_weight = text
            End SyncLock
        Loop
    End Sub
#End Region

#Region "Protocol"
    Private Function answer(command As String) As String
        Dim parts As String() = command.Split(New Char() {" "c}, 2)
        Dim arg As String = If(parts.Length > 1, parts(1).Trim(), "")
        SyncLock m_lock
            Select Case m_kind & " " & parts(0) & If(arg = "", "", " _")
                Case "reader ID", "scales ID", "datalogger ID"
                    Return m_model & " " & m_kind
                Case "reader TAG"
                    Return If(m_tags.Count > 0, m_tags.Dequeue(), "")
                Case "scales WT"
                    Return m_weight
                Case "datalogger LIST"
                    Dim lines As New List(Of String)
                    For Each file As String In Directory.GetFiles(m_folder, "*.csv").OrderBy(Function(f) f)
                        Dim id As String = Path.GetFileNameWithoutExtension(file)
                        Dim stamp As String = IO.File.GetLastWriteTime(file).ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture)
                        lines.Add(id & "," & id & "," & stamp & "," & records(file).Count)
                    Next
                    lines.Add("END")
                    Return String.Join(vbCrLf, lines)
                Case "datalogger GET _"
                    If Not IO.File.Exists(logFile(arg)) Then Return "ERR"
                    Dim lines As List(Of String) = records(logFile(arg))
                    lines.Add("END")
                    Return String.Join(vbCrLf, lines)
                Case "datalogger CLEAR _"
                    If Not IO.File.Exists(logFile(arg)) Then Return "ERR"
                    IO.File.Delete(logFile(arg))
                    Return "OK"
            End Select
        End SyncLock
        Return "ERR"
    End Function

    Private Function logFile(id As String) As String
        If id.IndexOfAny(Path.GetInvalidFileNameChars()) >= 0 Then Return ""
        Return Path.Combine(m_folder, id & ".csv")
    End Function

    Private Function records(file As String) As List(Of String)
        Return IO.File.ReadAllLines(file).Select(Function(l) l.Trim()).Where(Function(l) l <> "").ToList()
    End Function
#End Region

End Module
