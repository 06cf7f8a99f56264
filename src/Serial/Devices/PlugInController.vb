Imports System.IO
Imports System.Reflection
Imports dalritix.IO.Serial.Devices.Interfaces

Namespace Serial.Devices

    ''' <summary>
    ''' Finds the session plug-ins (classes implementing ISession) in the assemblies beside the
    ''' program and launches them by name.
    ''' </summary>
    Public Class PlugInController

        ''' <summary>
        ''' Both tables are keyed by PlugInInfo.name. A later plug-in with the same name replaces
        ''' the earlier one in both tables.
        ''' </summary>
        Private m_pluginList As New Hashtable
        Private m_pluginTypes As New Hashtable

        Public Sub New()
            ' Only DLLs directly in the program's folder are searched, not subfolders.
            For Each f As String In Directory.GetFiles(AppDomain.CurrentDomain.BaseDirectory, "*.dll")
                ' One Try covers the whole file. If any type's constructor or info throws, the
                ' remaining types of that assembly are skipped too.
                Try
                    For Each t As Type In Assembly.LoadFrom(f).GetExportedTypes()
                        If t.IsClass AndAlso Not t.IsAbstract AndAlso GetType(ISession).IsAssignableFrom(t) Then
                            ' A throwaway instance is built just to read info, so each plug-in
                            ' needs a public parameterless constructor.
                            Dim info As PlugInInfo = CType(Activator.CreateInstance(t), ISession).info
                            m_pluginList(info.name) = info
                            m_pluginTypes(info.name) = t
                        End If
                    Next
                Catch
                    ' not a loadable .NET assembly
                End Try
            Next
        End Sub

        ''' <summary>
        ''' Plug-in name -> PlugInInfo.
        ''' </summary>
        Public ReadOnly Property pluginList() As Hashtable
            Get
                Return m_pluginList
            End Get
        End Property

        Public Function FindPlugin(ByVal name As String) As PlugInInfo
            Return CType(m_pluginList(name), PlugInInfo)
        End Function

        ''' <summary>
        ''' Each call builds a fresh instance and calls init before returning it. An unknown name
        ''' gives Nothing, as it does in FindPlugin.
        ''' </summary>
        Public Function LaunchPlugIn(ByVal name As String, ByVal msg As IMessage) As ISession
            Dim t As Type = CType(m_pluginTypes(name), Type)
            If IsNothing(t) Then Return Nothing
            Dim session As ISession = CType(Activator.CreateInstance(t), ISession)
            session.init(msg)
            Return session
        End Function

    End Class

End Namespace
