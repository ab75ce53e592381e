' Holds a list of Photo objects that can be found by key. It builds each photo from an image link,
' gives it a name and relays the four events of every photo it creates as its own events. Add
' creates each Photo with the collection's timeout and retry count, marks it Ready, appends it and
' then attaches the relay handlers. Key lookup and removal ignore case and act on the first match.
' NextDownload and GetDownloadingPhotos pick photos by Status, so the download queue moves forward
' as each Photo's Status changes.
Imports System.Collections.Generic
Imports Obmeto.CommonLib

<Serializable()> _
Public Class PhotoCollection(Of T)
    Inherits List(Of Photo)

    Event ThumbLoaded(ByVal tcKey As String)
    Event ImageDownloaded(ByVal tcKey As String, ByVal tcPath As String, ByVal tbSuccess As Boolean)
    Event StatusUpdated(ByVal tcKey As String, ByVal tcDescription As String)
    Event FinalLinkLoaded(ByVal tcKey As String, ByVal tbSuccess As Boolean)

    Private lnTimeout As Integer
    Private llLoadPicasaNames As Boolean

    ''' <summary>
    ''' The initializer is always replaced, because the only constructor assigns the tnTries
    ''' argument.
    ''' </summary>
    Private lnTries As Integer = 5

    Default Public Overloads ReadOnly Property Item(ByVal tcKey As String) As Photo
        Get
            Dim loList As List(Of Photo)
            ' The match ignores case, so "Abc" finds a photo keyed "aBC". Only the first match is
            ' returned, and Nothing when no key matches.
            loList = (From J In Me Where J.Key.ToLower = tcKey.ToLower).ToList

            If loList.Count > 0 Then
                Return loList(0)
            Else
                Return Nothing
            End If
        End Get
    End Property

    Public Sub New(ByVal tnTimeout As Integer, ByVal tlLoadPicasaNames As Boolean, ByVal tnTries As Integer)
        MyBase.New()
        lnTimeout = tnTimeout
        llLoadPicasaNames = tlLoadPicasaNames
        lnTries = tnTries

    End Sub

    Public Function Clone() As PhotoCollection(Of Photo)
        Dim loFile As Obmeto.CommonLib.Filing = New Obmeto.CommonLib.Filing()
        Return loFile.CloneObject(Me)
    End Function

    Public Overloads Function Add(ByVal tcKey As String, ByVal tcWebPageString As String, ByVal tcImageLink As String, ByVal tcThumbNail As String) As Integer
        Dim lnReturn As Integer = -1
        Dim loPhoto As Photo
        Try
            ' The return value is the index the new photo will take, which is Count before the
            ' append. With 3 photos it returns 3. Any exception in the steps below turns it into
            ' -1.
            lnReturn = Me.Count

            loPhoto = New Photo(tcKey, lnTimeout, lnTries)
            loPhoto.WebPage = tcImageLink

            If tcImageLink.ToLower.StartsWith("https://picasaweb.google.com") And llLoadPicasaNames Then

                'setting name only if asked so
                loPhoto.Name = Hosts.Picasa.GetName(tcImageLink, tcWebPageString)
            Else
                Using loBase As Hosts.Others = New Hosts.Others()
                    loPhoto.Name = loBase.GrabName(tcImageLink)
                End Using
            End If

            loPhoto.Link = tcImageLink
            loPhoto.Status = Photo.PHOTO_STATUS.Ready
            MyBase.Add(loPhoto)
            ' Handlers are attached only here, after the photo is in the list. Photos that reach a
            ' collection by any other route raise nothing through it.
            AddHandler loPhoto.ThumbLoaded, AddressOf _ThumbLoaded
            AddHandler loPhoto.ImageDownloaded, AddressOf _ImageDownloaded
            AddHandler loPhoto.StatusUpdated, AddressOf _StatusUpdated
            AddHandler loPhoto.FinalLinkLoaded, AddressOf _FinalLinkLoaded

        Catch ex As Exception
            lnReturn = -1
        End Try
        Return lnReturn
    End Function

#Region " Delegated"

    ''' <summary>
    ''' The relay handlers below re-raise each photo event unchanged, so listeners need to subscribe
    ''' only to the collection.
    ''' </summary>
    Private Sub _FinalLinkLoaded(ByVal tcKey As String, ByVal tbSuccess As Boolean)
        RaiseEvent FinalLinkLoaded(tcKey, tbSuccess)
    End Sub

    Private Sub _ThumbLoaded(ByVal tcKey As String)
        RaiseEvent ThumbLoaded(tcKey)
    End Sub

    Private Sub _ImageDownloaded(ByVal tcKey As String, ByVal tcPath As String, ByVal tbSuccess As Boolean)
        RaiseEvent ImageDownloaded(tcKey, tcPath, tbSuccess)
    End Sub

    Private Sub _StatusUpdated(ByVal tcKey As String, ByVal tcDescription As String)
        RaiseEvent StatusUpdated(tcKey, tcDescription)
    End Sub

#End Region

    Public Function GetDownloadingPhotos() As PhotoCollection(Of Photo)
        ' The result holds the matching Photo items. It is filled with AddRange, which skips Add,
        ' so no relay handlers are attached in it and Picasa naming is off.
        Dim loNewList As PhotoCollection(Of Photo) = New PhotoCollection(Of Photo)(lnTimeout, False, lnTries)
        Try

            ' The selected photos are those waiting for their final link or downloading their
            ' image.
            Dim loList As List(Of Photo) = (From P In Me Where P.Status = Photo.PHOTO_STATUS.DownloadingImage Or P.Status = Photo.PHOTO_STATUS.LoadingFinalLink Select P).ToList
            If Not (loList Is Nothing) Then
                loNewList.AddRange(loList)
            End If

        Catch ex As Exception
            ' On error the message box shows code 0009, and the list gathered so far is returned,
            ' which is empty if the query failed.
            SharedClass.ObmetoMsgBox(ex, My.Application.Info.ProductName & " - Error 0009")
        End Try
        Return loNewList
    End Function

    Public Function NextDownload() As Photo
        Dim loReturn As Photo = Nothing
        Try
            ' A photo is eligible once it is Ready or has its final link. The parallel query is
            ' unordered, so the photo returned need not be the earliest eligible one. When none
            ' qualifies, the result is Nothing.
            loReturn = (From P In Me Where P.Status = Photo.PHOTO_STATUS.WithFinalLink Or P.Status = Photo.PHOTO_STATUS.Ready Select P).AsParallel.WithExecutionMode(ParallelExecutionMode.ForceParallelism).FirstOrDefault
        Catch ex As Exception
            SharedClass.ObmetoMsgBox(ex, My.Application.Info.ProductName & " - Error 0010")
        End Try
        Return loReturn
    End Function

    Public Sub PutToWait()
        For Each P As Photo In Me
            P.PutToWait()
        Next
    End Sub

    Public Sub RemoveByKey(ByVal tcKey As String)
        ' Key matching ignores case, and only the first match is removed.
        Dim loList As List(Of Photo) = (From J In Me Where J.Key.ToLower = tcKey.ToLower).ToList
        If loList.Count > 0 Then
            Remove(loList(0))
        End If
    End Sub

    Private Sub PhotoCollection_ImageDownloaded(ByVal tcKey As String, ByVal tcPath As String, ByVal tbSuccess As Boolean) Handles Me.ImageDownloaded
    End Sub

End Class
