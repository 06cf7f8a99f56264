''' <summary>
''' Which .NET the library runs on.
''' </summary>
Public Class Framework

    ''' <summary>
    ''' False on the Compact Framework (Windows CE), True on the full framework or Mono.
    ''' </summary>
    Public Shared ReadOnly Property Full() As Boolean
        Get
            Return Environment.OSVersion.Platform <> PlatformID.WinCE
        End Get
    End Property

End Class
