' Keeps window size, location, maximized state and a first-load flag in an XML file under the user
' settings folder, written by Save and read back by Load. Both serialize by the runtime type, so a
' derived class persists its own added properties too.
Imports System.Drawing
Imports System.IO
Imports System.Xml
Imports System.Xml.Schema
Imports System.Xml.Serialization

Public Class SettingsMX
  Implements System.ICloneable

  'SettingsMx class for saving user props
  Private mcFilepath As String

  'constructors
  Public Sub New()
    ' The default file name joins the assembly name to a suffix, e.g. an assembly named App gives
    ' App_SettingsMX.xml.
    mcFilepath = String.Format("{0}\{1}_SettingsMX.xml", SharedClass.GetUserSettingsFolder, My.Application.Info.AssemblyName)
  End Sub

  Public Sub New(ByVal tcFileName As String)
    mcFilepath = String.Format("{0}\{1}", SharedClass.GetUserSettingsFolder, tcFileName)
  End Sub

  ' properties
  ''' <summary>returns the path and filename to the SettingsMX.xml file</summary>
  Public ReadOnly Property FilePath() As String
    Get
      Return mcFilepath
    End Get
  End Property

  Public Property UISize As Size
  Public Property UILocation As Point
  Public Property UIMaximized As Boolean
  ''' <summary>
  ''' Stays True until a loaded file or a caller sets it otherwise.
  ''' </summary>
  Public Property FirstLoad As Boolean = True


  ''' <summary>Loads Property into a given type</summary>
  ''' <param name="toType">Type to be filled</param>
  Public Function Load(Of T)(ByVal toType As T)
    If My.Computer.FileSystem.FileExists(mcFilepath) Then
      Using myReader As New StreamReader(mcFilepath)
        'Create new xml serializer
        Dim mySerializer As New System.Xml.Serialization.XmlSerializer(toType.GetType)
        ' DTD processing is refused and no resolver is set, so no external entities are fetched
        ' while reading.
        toType = mySerializer.Deserialize(XmlReader.Create(myReader, New XmlReaderSettings With {.DtdProcessing = DtdProcessing.Prohibit, .XmlResolver = Nothing}))
        myReader.Close()
      End Using
    End If
    ' With no file present, the passed object comes back unchanged.
    Return toType
  End Function

  ''' <summary>Save Property using XmlSerialization</summary>
  Public Sub Save()
    Try
      Using tw As New StreamWriter(mcFilepath)
        Dim xsSubmit As New XmlSerializer(Me.GetType)
        'Save Controls
        xsSubmit.Serialize(tw, Me)
        tw.Close()
      End Using
    Catch ex As Exception
      ' Write failures are shown to the user rather than thrown to the caller.
      ObmetoMsgBox(ex)
    End Try
  End Sub

  Function Clone() As Object Implements System.ICloneable.Clone
    Dim fc As New Filing
    Dim xml As String = fc.SaveXML(Me)
    Return fc.LoadXML(xml, Me, True)
  End Function

End Class
