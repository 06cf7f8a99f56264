Imports System.Threading
Imports dalritix.IO.Forms

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Hosts the controls on a form, as the example does, and reaches the device stand-ins that
''' tests/run.sh starts in the folders "serial" (reader, scales) and "logger" (data logger).
''' </summary>
Public Module testHost

    ''' <summary>
    ''' Makes the device folder the current directory, where the COMn links are, with empty
    ''' "sessions" and "logger" folders and no "service" folder.
    ''' </summary>
    Public Function useFolder(ByVal name As String) As String
        Dim dir As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, name)
        Directory.CreateDirectory(dir)
        Environment.CurrentDirectory = dir
        If Directory.Exists("service") Then Directory.Delete("service", True)
        For Each sub_ As String In New String() {"sessions", "logger"}
            Directory.CreateDirectory(sub_)
            For Each f As String In Directory.GetFiles(sub_)
                File.Delete(f)
            Next
        Next
        Return dir
    End Function

    Public Sub writeSession(ByVal folder As String, ByVal id As String, ByVal ParamArray records() As String)
        File.WriteAllLines(Path.Combine(folder, id & ".csv"), records)
    End Sub

    ''' <summary>
    ''' Feeds one line to a device stand-in: a tag to the reader, a weight to the scales.
    ''' </summary>
    Public Sub feed(ByVal port As String, ByVal line As String)
        Using fifo As New FileStream(port & ".in", FileMode.Open, FileAccess.Write)
            Dim bytes() As Byte = Text.Encoding.ASCII.GetBytes(line & vbLf)
            fifo.Write(bytes, 0, bytes.Length)
        End Using
    End Sub

    Public Function host(ByVal ctl As Control) As Form
        Dim f As New Form
        f.Controls.Add(ctl)
        f.Show()
        Application.DoEvents()
        Return f
    End Function

    Public Function find(Of T As Control)(ByVal parent As Control, ByVal name As String) As T
        Return CType(parent.Controls.Find(name, True)(0), T)
    End Function

    ''' <summary>
    ''' Pumps the message loop until the condition holds or the seconds pass.
    ''' </summary>
    Public Function waitFor(ByVal condition As Func(Of Boolean), Optional ByVal seconds As Integer = 10) As Boolean
        Dim limit As Date = Now.AddSeconds(seconds)
        Do Until condition()
            If Now > limit Then Return False
            Application.DoEvents()
            Thread.Sleep(20)
        Loop
        Return True
    End Function

    Public Function logWindow() As frmTextBox
        Return Application.OpenForms.OfType(Of frmTextBox)().LastOrDefault()
    End Function

End Module
