Imports System.Net
Imports System.Net.Mail
Imports System.Text.RegularExpressions

''' <summary>
''' Helpers that every part of the program shares: texts of the selected language, message boxes,
''' file names, cookies, mail and the machine's facts.
''' </summary>
Public Module SharedClass

    ''' <summary>
    ''' Several members are synonyms: Question, YesNo and mbQue give a question icon with Yes/No
    ''' buttons, Error and ErrorOK an error icon with OK, and Information, Info or any unmatched
    ''' value an information icon with OK.
    ''' </summary>
    Public Enum MessageBoxType
        Information
        Info
        Warning
        Exclamation
        [Error]
        ErrorOK
        Question
        YesNo
        mbQue
    End Enum

    ' Saved inside the settings: keep this order.
    Public Enum OBMETO_UpdatePeriod
        ''' <summary>
        ''' Members take the implicit values Daily = 0, Weekly = 1, Monthly = 2.
        ''' </summary>
        Daily
        Weekly
        Monthly
    End Enum

    ''' <summary>
    ''' While SelectedLanguage is Nothing, every GetStringValue call returns "ERROR";
    ''' ObmetoParentForm becomes the owner of the message boxes.
    ''' </summary>
    Public Property SelectedLanguage As Language
    Public Property ObmetoParentForm As Form

    ''' <summary>
    ''' One container for the life of the process; ExtendedWebClient attaches it to HTTP requests
    ''' and CookieJar.Add fills it.
    ''' </summary>
    Private moCookies As New CookieContainer

    ''' <summary>The tag's text in the selected language, or "ERROR"; never Nothing.</summary>
    Public Function GetStringValue(ByVal tcTag As String) As String
        If SelectedLanguage Is Nothing Then Return "ERROR"
        ' The If covers an entry whose Value and Text are both unset, for which
        ' LanguageStrings.GetValue returns Nothing.
        Return If(SelectedLanguage.GetValue(tcTag), "ERROR")
    End Function

#Region " Message boxes "
    ''' <summary>
    ''' Every overload ends in the three-argument one; a missing caption becomes
    ''' Application.ProductName and a missing type Information.
    ''' </summary>
    Public Function ObmetoMsgBox(ByVal tcText As String) As DialogResult
        Return ObmetoMsgBox(tcText, MessageBoxType.Information)
    End Function

    Public Function ObmetoMsgBox(ByVal tcText As String, ByVal tnType As MessageBoxType) As DialogResult
        Return ObmetoMsgBox(tcText, tnType, Application.ProductName)
    End Function

    Public Function ObmetoMsgBox(ByVal tcText As String, ByVal tnType As MessageBoxType, ByVal tcCaption As String) As DialogResult
        Dim lnButtons As MessageBoxButtons = MessageBoxButtons.OK
        Dim lnIcon As MessageBoxIcon
        Select Case tnType
            Case MessageBoxType.Warning : lnIcon = MessageBoxIcon.Warning
            Case MessageBoxType.Exclamation : lnIcon = MessageBoxIcon.Exclamation
            Case MessageBoxType.Error, MessageBoxType.ErrorOK : lnIcon = MessageBoxIcon.Error
            Case MessageBoxType.Question, MessageBoxType.YesNo, MessageBoxType.mbQue
                lnIcon = MessageBoxIcon.Question
                lnButtons = MessageBoxButtons.YesNo
            Case Else : lnIcon = MessageBoxIcon.Information
        End Select
        ' The owner is used only from its own thread; worker threads show the box unowned.
        Dim loOwner As Form = ObmetoParentForm
        ' A disposed form cannot own a dialog, and InvokeRequired is True when this runs on a
        ' thread other than the form's.
        If loOwner IsNot Nothing AndAlso (loOwner.IsDisposed OrElse loOwner.InvokeRequired) Then loOwner = Nothing
        Return MessageBox.Show(loOwner, tcText, tcCaption, lnButtons, lnIcon)
    End Function

    Public Function ObmetoMsgBox(ByVal tcText As String, ByVal tcCaption As String, ByVal tcDetails As String) As DialogResult
        ' Always an error box, with the details after one blank line.
        Return ObmetoMsgBox(tcText & vbCrLf & vbCrLf & tcDetails, MessageBoxType.Error, tcCaption)
    End Function

    Public Function ObmetoMsgBox(ByVal toException As Exception) As DialogResult
        Return ObmetoMsgBox(toException, Application.ProductName)
    End Function

    Public Function ObmetoMsgBox(ByVal toException As Exception, ByVal tcCaption As String) As DialogResult
        ' The message is the headline and the report of the whole exception chain the details.
        Return ObmetoMsgBox(toException.Message, tcCaption, GetFullErrorReport(toException))
    End Function
#End Region

#Region " Texts of the forms "
    ''' <summary>Every "#tag" in a Tag, Text or ToolTipText gets its text in the selected language.</summary>
    Public Sub SetText(ByVal toForm As Form)
        ' Walks the form's whole control tree; a "#tag" in Tag wins over one in Text, and a tag
        ' missing from the language shows "ERROR".
        SetTextOf(toForm)
    End Sub

    Public Sub SetText_ContextMenus(ByVal toMenu As ContextMenuStrip)
        ' A ContextMenuStrip is a ToolStrip, so its items are reached through SetTextOf's
        ' ToolStrip branch.
        SetTextOf(toMenu)
    End Sub

    Private Function Translated(ByVal toValue As Object) As String
        ' E.g. "#btnSave" looks up "btnSave"; a Tag that is not a string, or a text without the
        ' leading #, gives Nothing and is left alone.
        If TypeOf toValue Is String AndAlso CStr(toValue).StartsWith("#") Then Return GetStringValue(CStr(toValue).Substring(1))
        Return Nothing
    End Function

    Private Sub SetTextOf(ByVal toControl As Control)
        ' Once Text is replaced the "#" is gone, so a later call, for instance after
        ' SelectedLanguage changes, translates again only a "#tag" kept in Tag.
        Dim lcText As String = If(Translated(toControl.Tag), Translated(toControl.Text))
        If lcText IsNot Nothing Then toControl.Text = lcText
        ' ListView columns and ToolStrip items are not in Controls, so each is walked separately.
        If TypeOf toControl Is ListView Then
            For Each loColumn As ColumnHeader In CType(toControl, ListView).Columns
                lcText = If(Translated(loColumn.Tag), Translated(loColumn.Text))
                If lcText IsNot Nothing Then loColumn.Text = lcText
            Next
        End If
        If TypeOf toControl Is ToolStrip Then SetTextOf(CType(toControl, ToolStrip).Items)
        For Each loChild As Control In toControl.Controls
            SetTextOf(loChild)
        Next
    End Sub

    Private Sub SetTextOf(ByVal toItems As ToolStripItemCollection)
        For Each loItem As ToolStripItem In toItems
            Dim lcText As String = If(Translated(loItem.Tag), Translated(loItem.Text))
            If lcText IsNot Nothing Then loItem.Text = lcText
            ' ToolTipText is translated only from its own "#tag", never from Tag.
            lcText = Translated(loItem.ToolTipText)
            If lcText IsNot Nothing Then loItem.ToolTipText = lcText
            ' Recurses into submenus to any depth.
            If TypeOf loItem Is ToolStripDropDownItem Then SetTextOf(CType(loItem, ToolStripDropDownItem).DropDownItems)
        Next
    End Sub
#End Region

#Region " Text and files "
    Public Function NormalizeFullFileName(ByVal tcName As String) As String
        If tcName Is Nothing Then Return ""
        ' Path separators are replaced too, e.g. "C:\x\y.txt" becomes "C__x_y.txt"; characters in
        ' both lists are simply replaced twice.
        For Each lcChar As Char In "\/:*?""<>|" & New String(IO.Path.GetInvalidFileNameChars())
            tcName = tcName.Replace(lcChar, "_"c)
        Next
        Return tcName
    End Function

    Public Function ReplaceSpecialChars(ByVal tcText As String) As String
        ' Nothing stays Nothing here, whereas NormalizeFullFileName turns it into an empty string.
        If tcText Is Nothing Then Return Nothing
        ' "&amp;" goes last, so "&amp;lt;" turns into "&lt;" and not into "<".
        Return tcText.Replace("&gt;", ">").Replace("&lt;", "<").Replace("&quot;", """").Replace("&apos;", "'").Replace("&amp;", "&")
    End Function

    Public Function GetUserSettingsFolder() As String
        Dim lcFolder As String = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), Application.ProductName)
        ' CreateDirectory does nothing when the folder exists, so each call makes sure the
        ' per-product folder under roaming application data is there.
        IO.Directory.CreateDirectory(lcFolder)
        Return lcFolder
    End Function

    Public Function GetFullErrorReport(ByVal toException As Exception) As String
        Dim loReport As New Text.StringBuilder
        ' Outermost exception first, each with type, message and stack trace; an exception that
        ' was never thrown has no stack trace and adds an empty line.
        Do While toException IsNot Nothing
            loReport.AppendLine(toException.GetType.FullName & ": " & toException.Message)
            loReport.AppendLine(toException.StackTrace)
            toException = toException.InnerException
        Loop
        Return loReport.ToString
    End Function
#End Region

#Region " Web and mail "
    ''' <summary>One cookie container for the process, filled by CookieJar.Add.</summary>
    Public Function GetCookies() As CookieContainer
        Return moCookies
    End Function

    Public Function ValidateEmail(ByVal tcAddress As String) As Boolean
        Return tcAddress IsNot Nothing AndAlso Regex.IsMatch(tcAddress, "^[^@\s]+@[^@\s]+\.[^@\s]+$")
    End Function

    Public Function SendEmail(ByVal tcSubject As String, ByVal tcBody As String, ByVal tcFrom As String) As Boolean
        ' No reply-to is added and the sender has no display name.
        Return SendEmail(tcSubject, tcBody, tcFrom, Nothing, Nothing, Nothing)
    End Function

    ''' <summary>
    ''' Mails the product's support address (SupportEmail in the program's .config) through the
    ''' SMTP server of its system.net/mailSettings; False on any failure, with no UI.
    ''' </summary>
    Public Function SendEmail(ByVal tcSubject As String, ByVal tcBody As String, ByVal tcFrom As String, ByVal tcReplyTo As String, ByVal tcFromName As String, ByVal tcReplyToName As String) As Boolean
        Try
            ' When SupportEmail is absent this is Nothing, To.Add throws and the function returns
            ' False.
            Dim lcSupport As String = Global.System.Configuration.ConfigurationManager.AppSettings("SupportEmail")
            ' SmtpClient's parameterless constructor takes host, port and credentials from
            ' mailSettings.
            Using loMail As New MailMessage, loSmtp As New SmtpClient
                loMail.To.Add(lcSupport)
                ' An invalid or missing sender falls back to the support address itself.
                loMail.From = New MailAddress(If(ValidateEmail(tcFrom), tcFrom, lcSupport), tcFromName)
                If ValidateEmail(tcReplyTo) Then loMail.ReplyToList.Add(New MailAddress(tcReplyTo, tcReplyToName))
                loMail.Subject = tcSubject
                loMail.Body = tcBody
                loSmtp.Send(loMail)
            End Using
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Function SendFeedback(ByVal tcTitle As String, ByVal toOwner As IWin32Window) As DialogResult
        ' Modal; the Using disposes the form once ShowDialog returns its result.
        Using loForm As New frmFeedback(tcTitle)
            Return loForm.ShowDialog(toOwner)
        End Using
    End Function

    Public Function SendFeedback(ByVal tcTitle As String, ByVal tcText As String, ByVal toOwner As IWin32Window) As DialogResult
        Using loForm As New frmFeedback(tcTitle, tcText)
            Return loForm.ShowDialog(toOwner)
        End Using
    End Function
#End Region

#Region " Machine "
    Public Function GetCurrentDate() As Date
        Return Now
    End Function

    ''' <summary>From WMI's Win32_ComputerSystem; False where WMI cannot answer.</summary>
    Public Function IsVirtual() As Boolean
        Try
            Using loSearcher As New Management.ManagementObjectSearcher("SELECT Manufacturer, Model FROM Win32_ComputerSystem")
                For Each loItem As Management.ManagementBaseObject In loSearcher.Get
                    ' In Visual Basic, & turns a Nothing property into an empty string; e.g. a
                    ' Model "Virtual Machine" lowercases to contain "virtual" and gives True.
                    Dim lcMachine As String = (loItem("Manufacturer") & " " & loItem("Model")).ToLower
                    If lcMachine.Contains("virtual") OrElse lcMachine.Contains("vmware") OrElse lcMachine.Contains("qemu") OrElse lcMachine.Contains("xen") Then Return True
                Next
            End Using
        Catch ex As Exception
        End Try
        ' Also reached when the query throws, so any failure reads as not virtual.
        Return False
    End Function
#End Region

End Module
