' Shared read-only properties report facts about the running program: its folder, assembly name,
' version, title, executable write time, and whether another copy is running. UpdateDate and
' PrevInstance both build on EXEName.
Imports System.IO

Friend Class App
    Public Shared ReadOnly Property Path() As String
        Get
            Return Application.StartupPath
        End Get
    End Property

    Public Shared ReadOnly Property EXEName() As String
        Get
            Return My.Application.Info.AssemblyName
        End Get
    End Property

    Public Shared ReadOnly Property Version() As String
        Get
            Return My.Application.Info.Version.ToString
        End Get
    End Property

    Public Shared ReadOnly Property Title() As String
        Get
            Return My.Application.Info.Title
        End Get
    End Property

    Public Shared ReadOnly Property UpdateDate() As String
        Get
            ' Assumes the executable is named after the assembly and sits in the startup folder.
            Dim FileName As String = App.Path + "\" + App.EXEName & ".exe"
            Dim fInfo As New System.IO.FileInfo(FileName)
            Return Format(fInfo.LastWriteTime, "yyyy-MM-dd HH:mm:ss")
        End Get
    End Property

    Public Shared ReadOnly Property PrevInstance() As Boolean
        Get
            Dim ProcessName As String = App.EXEName
            ' The current process matches its own name, so more than one match means another copy
            ' is running.
            If System.Diagnostics.Process.GetProcessesByName(ProcessName).Length > 1 Then
                Return True
            End If
            Return False
        End Get
    End Property

End Class


''' <summary>
''' Carries only a message, passed unchanged to ApplicationException.
''' </summary>
Friend Class CommException
    Inherits ApplicationException
    Public Sub New(ByVal Reason As String)
        MyBase.New(Reason)
    End Sub

End Class
