' Keeps a list of TempJob snapshots with unique, case-sensitive keys and saves it to
' CurrentJobs.mjobs in the executable's folder. Add rejects a duplicate key, and DeleteFile
' removes the saved file.
Imports System.Collections.Generic
Imports System.IO
<Serializable()> _
Public Class TempJobsList
    Inherits List(Of TempJob)

    Overloads Function Add(ByVal toJob As Job) As Integer
        If Not Exists(toJob.Key) Then
            Dim loTempJob As New TempJob(toJob)
            MyBase.Add(loTempJob)
            ' Add returns the new Count, so adding to an empty list returns 1, and a duplicate key
            ' returns -1.
            Add = Count
        Else
            Add = -1
        End If
    End Function

    Public Sub RemoveByKey(ByVal tcKey As String)
        Dim loList As List(Of TempJob) = (From J In Me Where J.Key = tcKey).ToList
        If loList.Count > 0 Then
            Remove(loList(0))
        End If
    End Sub

    Public Sub Save()
        Dim loFile As Obmeto.CommonLib.Filing = New Obmeto.CommonLib.Filing()
        ' Save writes to the same path that DeleteFile removes.
        Dim lcJobFile = String.Format("{0}\CurrentJobs.mjobs", My.Computer.FileSystem.GetFileInfo(Application.ExecutablePath).Directory.FullName)
        loFile.SaveFile(lcJobFile, Me)
    End Sub

    Public Sub DeleteFile()
        Dim lcJobFile As String = String.Format("{0}\CurrentJobs.mjobs", My.Computer.FileSystem.GetFileInfo(Application.ExecutablePath).Directory.FullName)
        If File.Exists(lcJobFile) Then
            File.Delete(lcJobFile)
        End If
    End Sub

    Public Function Exists(ByVal tcKey As String) As Boolean
        Return (From J In Me Where J.Key = tcKey).ToList.Count > 0
    End Function

End Class
