Imports System.ComponentModel
''' <summary>
''' A language for the program
''' </summary>
''' <remarks></remarks>
<Serializable()> _
Public Class Language
    Implements ICloneable
    Private mnCode As Integer        'This the code for the language
    Private mcName As String        'This is th name of the language
    Private mcStrings As LanguageStrings

    Public Property Code() As Integer
        Get
            Return mnCode
        End Get
        Set(ByVal value As Integer)
            mnCode = value
        End Set
    End Property

    Public Property Name() As String
        Get
            Return mcName
        End Get
        Set(ByVal value As String)
            mcName = value
        End Set
    End Property

    Public Property Strings() As LanguageStrings
        Get
            Return mcStrings
        End Get
        Set(ByVal value As LanguageStrings)
            mcStrings = value
        End Set
    End Property

    ''' <summary>
    ''' Both constructors create an empty Strings table, so GetValue can be called before any
    ''' text is added.
    ''' </summary>
    Public Sub New()
        mnCode = 0
        mcName = String.Empty
        Strings = New LanguageStrings
    End Sub

    Public Sub New(ByVal tnCode As Integer, ByVal tcName As String)
        mnCode = tnCode
        mcName = tcName
        Strings = New LanguageStrings
    End Sub

    Public Overrides Function ToString() As String
        'Just return the value in the control to display as text in the controls that use this object
        Return mcName
    End Function
    ''' <summary>
    ''' Returns a copy of the current language
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Dim loFile As New Filing
        Return loFile.CloneObject(Me)
    End Function
    ''' <summary>
    ''' Returns the String value from a specific string tag.
    ''' </summary>
    ''' <param name="tcTag">String tag</param>
    Public Function GetValue(ByVal tcTag As String) As String
        ' Lookup ignores case and returns "ERROR" when the tag is missing, as
        ' LanguageStrings.GetValue does.
        Return mcStrings.GetValue(tcTag)
    End Function
End Class
''' <summary>
''' Represents the strings used for the application
''' </summary>
''' <remarks></remarks>
<Serializable()> _
Public Class Languages
    Inherits List(Of Language)
    ''' <summary>
    ''' Returns the String for a language code/text value or Strings("String_Tag") for the selected language
    ''' </summary>
    ''' <param name="tnLanguageCode">the Language code</param>
    ''' <param name="tcTag">Desired String Tag</param>
    ''' <remarks></remarks>
    Public Function GetValue(ByVal tnLanguageCode As Integer, ByVal tcTag As String) As String
        ' Returned when no language has this code: indexing the empty match list throws, the
        ' message box is shown and the call still returns "ERROR".
        Dim lcValue As String = "ERROR"
        Try
            ' When several languages share a code, the first one in list order wins.
            Dim loSelected = (From o In Me Where o.Code = tnLanguageCode).ToList
            lcValue = loSelected(0).Strings.GetValue(tcTag)
        Catch ex As Exception
            ObmetoMsgBox(ex)
        End Try
        Return lcValue
    End Function
    ''' <summary>
    ''' Checks if the language with code nCode exists in the language list 
    ''' </summary>
    ''' <param name="tnCode">Language Code</param>
    ''' <remarks></remarks>
    Public Function Exists(ByVal tnCode As Integer) As Boolean
        Dim loLanguage = (From o In Me Where o.Code = tnCode).ToList
        Return loLanguage.Count > 0
    End Function
End Class

''' <summary>
''' A String in the language that the user chooses
''' </summary>
''' <remarks></remarks>
<Serializable()> _
Public Class LanguageString
    Implements ICloneable

    Private mcTag As String
    Private mcText As String
    Private mcValue As String

    ''' <summary>
    ''' This is the equivalent to the member .Tag of similar controls
    ''' </summary>
    Public Property Tag() As String
        Get
            Return mcTag
        End Get
        Set(ByVal value As String)
            mcTag = value
        End Set
    End Property
    ''' <summary>
    ''' This is the descriptive text of the String.
    ''' </summary>
    Public Property Text() As String
        Get
            Return mcText
        End Get
        Set(ByVal value As String)
            mcText = value
        End Set
    End Property

    Public Property Value() As String
        Get
            ' In Visual Basic, = treats Nothing and an empty string as equal, so an empty
            ' Value also falls back to Text.
            If mcValue = Nothing Then
                Return mcText
            Else
                Return mcValue
            End If
        End Get
        Set(ByVal value As String)
            mcValue = value
        End Set
    End Property

    ''' <summary>
    ''' Text is left Nothing here and in the other constructor; while Value is empty, Value
    ''' returns Nothing until Text or Value is set.
    ''' </summary>
    Public Sub New()
        mcTag = String.Empty
        mcValue = String.Empty
    End Sub
    Public Sub New(ByVal tcTag As String, ByVal tcValue As String)
        mcTag = tcTag
        mcValue = tcValue
    End Sub
    ''' <summary>
    ''' Returns a copy of the current language string
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Dim loFile As New Filing
        Return loFile.CloneObject(Me)
    End Function

End Class
''' <summary>
''' A list of Strings in the language that the user chooses
''' </summary>
''' <remarks></remarks>
<Serializable()> _
Public Class LanguageStrings
    Inherits BindingList(Of LanguageString)
    Implements ICloneable
    ''' <summary>
    ''' Returns a language string by its Tag
    ''' </summary>
    ''' <param name="tcTag">String Tag</param>
    ''' <remarks></remarks>
    Default Public ReadOnly Property Item(ByVal tcTag As String) As Object
        Get
            ' This match is exact and case-sensitive, unlike GetValue and TagExists; the first
            ' matching entry is returned, or Nothing when none matches.
            Dim loSelected = (From o In Me Where o.Tag = tcTag).ToList
            If loSelected.Count > 0 Then
                Return loSelected(0)
            Else
                Return Nothing
            End If
        End Get
    End Property
    ''' <summary>
    ''' Adds a new string tag with its predefined string
    ''' </summary>
    ''' <param name="tcTag">String Tag</param>
    ''' <param name="tcValue">String Value</param>
    ''' <remarks></remarks>
    Overloads Function Add(ByVal tcTag As String, ByVal tcValue As String)

        ' There is no duplicate check: an existing tag is kept and lookups keep returning the
        ' earlier entry. Returns the new item's index.
        MyBase.Add(New LanguageString(tcTag, tcValue))
        Return Me.Count - 1
    End Function
    ''' <summary>
    ''' Returns the String value from a specific string tag.
    ''' </summary>
    ''' <param name="tcTag"></param>
    Public Function GetValue(ByVal tcTag As String) As String
        Dim lcValue = "ERROR"
        ' Tags compare case-insensitively; tcTag must not be Nothing and every entry needs a
        ' Tag, or ToLower throws.
        Dim loSelected = (From o In Me Where o.Tag.ToLower = tcTag.ToLower).ToList
        If loSelected.Count > 0 Then
            lcValue = loSelected(0).Value
        End If
        Return lcValue
    End Function
    ''' <summary>
    ''' Returns a copy of the current language strings
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Dim loFile As New Filing
        Return loFile.CloneObject(Me)
    End Function
    ''' <summary>
    ''' Returns a list of strings whose text field contains the query string
    ''' </summary>
    ''' <param name="tcText">string to search for.</param>
    ''' <remarks></remarks>
    Public Function FilterByText(ByVal tcText As String) As LanguageStrings
        ' Like treats *, ?, # and [ ] in tcText as pattern characters, so "a?c" matches "abc";
        ' an empty tcText matches every entry. Every entry must have Text set, or ToLower
        ' throws.
        Dim loSelected = (From o In Me Where o.Text.ToLower Like "*" & tcText.ToLower & "*").ToList
        Dim loResult As New LanguageStrings
        ' The result holds the same LanguageString objects, not copies, so edits made through
        ' it change this list.
        loSelected.ForEach(Sub(L) loResult.Add(L))
        Return loResult
    End Function
    ''' <summary>
    ''' Checks if the tag exists in the language list 
    ''' </summary>
    ''' <param name="tcTag">The LanguageString tag</param>
    ''' <remarks></remarks>
    Public Function TagExists(ByVal tcTag As String) As Boolean
        ' Case-insensitive, consistent with GetValue but not with the Item property.
        Dim loSelected = (From o In Me Where o.Tag.ToLower = tcTag.ToLower).ToList
        Return loSelected.Count > 0
    End Function
End Class
