' Stores a window handle in the encrypted file "whandle.tmp" through Filing. The file is rewritten
' only when the handle actually changes, and Load reads it back as a new instance.
Imports Obmeto.CommonLib

<Serializable()> Public Class WinHandleFile

    ''' <summary>
    ''' Used for both saving and loading, so both must use the same value.
    ''' </summary>
    Private Const PW As String = "<file-password>"
    Private moWHandle As IntPtr = Nothing

    Public Property WHandle() As IntPtr
        Get
            Return moWHandle
        End Get
        Set(value As IntPtr)
            If moWHandle <> value Then
                moWHandle = value
                Save()
            End If
        End Set
    End Property
    ''' <summary>
    ''' A new instance deletes any saved handle file, so Load returns Nothing until WHandle is set.
    ''' </summary>
    Public Sub New()
        Kill()
    End Sub
    ''' <summary>
    ''' The old file is deleted before writing. The path is relative, so it resolves against the
    ''' current working directory.
    ''' </summary>
    Public Sub Save()
        Dim file As New Filing
        Kill()
        file.SaveFile("whandle.tmp", Me, PW)
    End Sub
    Public Shared Function Load() As WinHandleFile
        If My.Computer.FileSystem.FileExists("whandle.tmp") Then
            Dim file As New Filing
            Dim obj As WinHandleFile = Nothing
            file.LoadFile("whandle.tmp", obj, PW)
            Return obj
        Else
            Return Nothing
        End If
    End Function
    Public Sub Kill()
        If My.Computer.FileSystem.FileExists("whandle.tmp") Then
            My.Computer.FileSystem.DeleteFile("whandle.tmp")
        End If
    End Sub
End Class
