' Shows one photo in a window whose client area becomes DWM glass while composition is on, and
' downloads the picture to a temporary file first when the Photo arrives without an image. Load
' saves the design-time background and extends the glass. It also hands the form to SharedClass,
' collects child labels, and then either shows the existing image or starts an async HTTP download
' that the TM timer polls until it reports Ready. While glass is on, Paint hides every collected
' label and redraws its text with a glow through DrawTextGlow, which renders into an off-screen
' DIB and copies the result back. A hidden HookWindow relays window messages so the form can raise
' its Aero events and reapply glass, and AeroAPIs holds the native declarations all of this calls.
Imports System.ComponentModel
Imports Microsoft.Win32
Imports Obmeto.CommonLib
Imports Obmeto.CommonLib.SharedClass
Imports System.Drawing.Imaging
Imports Obmeto.ImageGrabber.frmImage.AeroAPIs
Public Class frmImage

#Region " Aero Handling "

    ''' <summary>
    ''' Background image as set at design time. Load saves it before ResetAeroGlass clears
    ''' BackgroundImage, so it can be put back when composition turns off.
    ''' </summary>
    Private RealBackGroundImage As System.Drawing.Image
    ''' <summary>
    ''' When False, neither Aero event handler below touches the form, so composition changes leave
    ''' its background as it is.
    ''' </summary>
    <Description("Is Automatical change AeroBackgound to True when Aero is Enable?"), _
        Category("Aero"), _
        DefaultValue(True)> _
    Public Property AutoAeroChange() As Boolean = True

    ''' <summary>
    ''' Restores the saved background image. It is skipped in the designer and when AutoAeroChange
    ''' is False.
    ''' </summary>
    Private Sub frmImage_AeroEffectDisabled(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.AeroEffectDisabled
        If Me.DesignMode = True Then Exit Sub
        If AutoAeroChange = False Then Exit Sub
        Me.BackgroundImage = RealBackGroundImage
    End Sub

    ''' <summary>
    ''' Reapplies whole-window glass through ResetAeroGlass, under the same designer and
    ''' AutoAeroChange guards as the disabled handler.
    ''' </summary>
    Private Sub frmImage_AeroEffectEnabled(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.AeroEffectEnabled
        If Me.DesignMode = True Then Exit Sub
        If AutoAeroChange = False Then Exit Sub
        ResetAeroGlass()
    End Sub

    <Category("Aero"), _
        Description("Is Aero Glass Enabled?"), _
        DefaultValue(True)> _
    Public Property AeroEnabled() As Boolean
        Get
            ' DWM exists only on Windows from major version 6, so other systems report False without
            ' calling dwmapi.dll.
            If Environment.OSVersion.Platform = PlatformID.Win32NT AndAlso Environment.OSVersion.Version.Major >= 6 Then
                ' DwmIsCompositionEnabled fills this through its ByRef argument. The Sub
                ' declaration discards the returned status, so a call that fails leaves it False.
                Dim enabled As Boolean
                AeroAPIs.DwmIsCompositionEnabled(enabled)
                Return enabled
            End If
            Return False
        End Get
        Set(ByVal value As Boolean)
            ' The setter does nothing in the designer. Because the import uses PreserveSig False,
            ' a failing DWM call throws, and the empty Catch drops the exception, so the setter
            ' never reports failure.
            If Me.DesignMode = True Then Exit Property
            Try
                AeroAPIs.DwmEnableComposition(value)
            Catch ex As Exception

            End Try
        End Set
    End Property

    ''' <summary>
    ''' Passed as iGlowSize to DrawThemeTextEx each time DrawTextGlow runs.
    ''' </summary>
    <Description("Sets Labels Glow Value."), _
    Category("Aero"), _
    DefaultValue(9)> _
    Public Property GlowValue As Integer = 9

    ''' <summary>
    ''' Checked only once, in Load. When True, each Label directly in Me.Controls is registered;
    ''' labels nested inside containers are not reached by that loop.
    ''' </summary>
    <Category("Aero"), _
        Description("Is Automatical call ShowLabel for Labels?" & vbNewLine & _
                    "It can be slow in big forms."), _
        DefaultValue(True)> _
    Public Property AutoShowLabels As Boolean = True

    ''' <summary>
    ''' Gets the aero color used in the system.
    ''' </summary>
    <Description("Current Aero Color."), _
     Category("Aero")> _
    Public Shared ReadOnly Property CurrentAeroColor() As Color
        Get
            ' Read from the current user's DWM key. When the value name is absent, the string
            ' default is returned instead.
            Dim obj As Object = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\Microsoft\Windows\DWM", "ColorizationColor", "00000000")
            ' Going through text turns either a DWORD read as a signed Integer or the string
            ' default into an Int32. For example, a stored -16777216 round-trips unchanged, and
            ' FromArgb reads its top byte as alpha 255, giving opaque black.
            Dim colorValue As Integer = Convert.ToInt32(CStr(CLng(obj.ToString())), 10)
            Return Color.FromArgb(colorValue)
        End Get
    End Property
    <Category("Aero"), _
        DefaultValue(True), _
        Description("Aero Glass Enabled.")> _
    Public Property AeroGlassEnabled() As Boolean
        Get
            ' A stored 0 means glass on. Any other value reads as off, including the string
            ' default, which the late-bound comparison below converts to 1.
            Dim obj As Object = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\Microsoft\Windows\DWM", "ColorizationOpaqueBlend", "00000001")
            If (obj = 0) Then
                Return True
            End If
            Return False
        End Get
        Set(ByVal value As Boolean)
            ' Writes 0 for True and 1 for False. The strings are converted to a DWORD, which is
            ' the same mapping the getter reads back.
            Dim glassValue As String
            If value = True Then
                glassValue = "00000000"
            Else
                glassValue = "00000001"
            End If
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\Microsoft\Windows\DWM", "ColorizationOpaqueBlend", glassValue, RegistryValueKind.DWord)
        End Set
    End Property
    ''' <summary>
    ''' Raised by WindowListener_MessageArrived only when the composition state differs from the one
    ''' seen at the previous message.
    ''' </summary>
    <Category("Aero"), _
    Description("Occurs when Areo Turn on.")> _
    Public Event AeroEffectEnabled(ByVal sender As Object, ByVal e As EventArgs)
    <Category("Aero"), _
    Description("Occurs when Areo Turn off.")> _
    Public Event AeroEffectDisabled(ByVal sender As Object, ByVal e As EventArgs)
    ''' <summary>
    ''' Carries the colour and glass flag read from the registry at the moment the colour message
    ''' arrives.
    ''' </summary>
    Public Delegate Sub AeroColorOrGlassChangedEventHandler(ByVal Sender As Object, ByVal NewColor As Color, ByVal GlassEnabled As Boolean)
    <Description("Occurs when Aero Color changed."), _
    Category("Aero")> _
    Public Event AeroColorOrGlassChanged As AeroColorOrGlassChangedEventHandler

    ''' <summary>
    ''' A parentless native window created only to receive window messages. It raises MessageArrived
    ''' for &amp;H31E and &amp;H31F and ColorChanged for &amp;H320. WindowListener is an instance of
    ''' this class, not of the AeroAPIs class with the same name, since only this one declares
    ''' ColorChanged.
    ''' </summary>
    Public Class HookWindow : Inherits NativeWindow
        Private Const WM_SYSCOLORCHANGE As Integer = &H31E
        Private Const WM_DWMNCRENDERINGCHANGED As Integer = &H31F
        Private Const WM_DWMCOLORIZATIONCOLORCHANGED As Integer = &H320
        Public Event MessageArrived(ByVal sender As Object, ByVal e As EventArgs)
        Public Event ColorChanged()
        Public Sub New()
            Dim cp As New CreateParams With {.Caption = ""}
            ' Creating the handle is what lets the window receive messages; it is never shown.
            Me.CreateHandle(cp)
        End Sub
        Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
            If ((m.Msg = WM_SYSCOLORCHANGE) Or (m.Msg = WM_DWMNCRENDERINGCHANGED)) Then
                RaiseEvent MessageArrived(Me, New EventArgs)
            End If
            If m.Msg = WM_DWMCOLORIZATIONCOLORCHANGED Then
                RaiseEvent ColorChanged()
            End If
            ' Passes every message on, including the ones handled above, so default processing
            ' still runs.
            MyBase.WndProc(m)
        End Sub
    End Class

    ''' <summary>
    ''' Created by a field initializer, so it listens from construction, before Load.
    ''' </summary>
    Private WithEvents WindowListener As New HookWindow

    Private Sub WindowListener_ColorChanged() Handles WindowListener.ColorChanged
        ' Reads the colour afresh from the registry rather than from the message, using the same
        ' text conversion as CurrentAeroColor.
        Dim obj As Object = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\Microsoft\Windows\DWM", _
                                                          "ColorizationColor", "00000000")
        Dim AeroColor As Integer = Convert.ToInt32(CStr(CLng(obj.ToString())), 10)
        Dim clr As Color = Color.FromArgb(AeroColor)
        Dim AeroGlass As Object = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\Microsoft\Windows\DWM", _
                                                                "ColorizationOpaqueBlend", "00000001")
        Dim _GlassEnable As Boolean = False
        ' Late-bound comparison: the string default counts as 1, so a missing value gives False.
        If AeroGlass = 0 Then
            _GlassEnable = True
        End If
        RaiseEvent AeroColorOrGlassChanged(Me, clr, _GlassEnable)

    End Sub

    ''' <summary>
    ''' Composition state seen at the last message. It starts False, so the first message while
    ''' composition is on raises AeroEffectEnabled even though Load has already applied glass.
    ''' </summary>
    Private IsGlassEnabled As Boolean

    Private Sub WindowListener_MessageArrived(ByVal sender As Object, ByVal e As EventArgs) Handles WindowListener.MessageArrived
        Dim Enabled As Boolean = AeroEnabled
        ' Compares the fresh state with the stored one, so events fire only on transitions.
        ' Repeated messages with no change raise nothing.
        If Enabled = True AndAlso IsGlassEnabled = False Then
            RaiseEvent AeroEffectEnabled(Me, New EventArgs)
        ElseIf Enabled = False AndAlso IsGlassEnabled = True Then
            RaiseEvent AeroEffectDisabled(Me, New EventArgs)
        End If
        IsGlassEnabled = Enabled


    End Sub

    'Full Glass control
    Public Sub ResetAeroGlass()
        ' Without composition the background image stays in place and no margins are set.
        If AeroEnabled = False Then Exit Sub
        Me.BackgroundImage = Nothing
        Dim mar As New MARGINS
        ' All four margins at -1 tell DWM to extend the frame over the whole client area.
        mar.Left = -1
        mar.Right = -1
        mar.Top = -1
        mar.Bottom = -1

        Dim hwnd As IntPtr = Me.Handle
        Dim res As Integer = DwmExtendFrameIntoClientArea(hwnd, mar)
        ' Black client pixels are where the extended glass shows through, so black is used as the
        ' background colour.
        Me.BackColor = Color.Black 'Transparent
    End Sub

    ''' <summary>
    ''' Extends glass from each form edge up to the control and leaves the control's rectangle
    ''' opaque. InValue widens every margin by that many pixels, so the glass overlaps the control's
    ''' edges.
    ''' </summary>
    Public Sub ExceptFromAero(ByVal Control As Control, Optional ByVal InValue As Integer = 3)
        If AeroEnabled = False Then Exit Sub
        Me.BackgroundImage = Nothing
        ' Both rectangles are converted to screen coordinates so the differences below are in the
        ' same space.
        Dim formrec As Rectangle = Me.RectangleToScreen(Me.ClientRectangle)
        Dim rec As Rectangle = Control.RectangleToScreen(Control.ClientRectangle)
        Dim mar As New MARGINS
        ' Example: a client area of (100,100)-(500,400) on screen and a control at
        ' (120,150)-(480,380), with InValue 3, give Left 23, Right 23, Top 53 and Bottom 23.
        mar.Left = rec.Left - formrec.Left + InValue
        mar.Right = formrec.Right - rec.Right + InValue
        mar.Bottom = formrec.Bottom - rec.Bottom + InValue
        mar.Top = rec.Top - formrec.Top + InValue
        Dim hwnd As IntPtr = Me.Handle
        Dim res As Integer = DwmExtendFrameIntoClientArea(hwnd, mar)
        Me.BackColor = Color.Black 'Transparent
    End Sub

    ''' <summary>
    ''' Draws a string of text with a glowing border. Property GlowValue specifies border width.
    ''' </summary>
    ''' <param name="Graphics">The System.Drawing.Graphics object obtained from Windows Forms rendering engine.</param>
    ''' <param name="text">The string to be drawn.</param>
    ''' <param name="fnt">Specifies the font type used to draw the text</param>
    ''' <param name="bounds">The rectangle that represents the dimensions of the text</param>
    ''' <param name="Clr">Specifies the color used to draw the text.</param>
    ''' <param name="flags">A System.Windows.Forms.TextFormat flags that specifies the alignment and layout of the text.</param>
    Public Sub DrawTextGlow(ByVal Graphics As Graphics, ByVal text As String, ByVal fnt As System.Drawing.Font, ByVal bounds As Rectangle, ByVal Clr As Color, ByVal flags As TextFormatFlags)
        ' The two SelectObject calls return the memory DC's original bitmap into bmp and its
        ' original font into oldbmp, so Finally can put both back.
        Dim bmp As IntPtr = IntPtr.Zero
        Dim oldbmp As IntPtr = IntPtr.Zero
        ' The Graphics is locked to this DC until ReleaseHdc in Finally, and nothing else may draw
        ' on it in between.
        Dim hDC As IntPtr = Graphics.GetHdc()
        Dim paintDC As IntPtr = AeroAPIs.CreateCompatibleDC(hDC)
        Dim dib As New BITMAPINFO
        ' The text is laid out at the origin of a DIB padded by 15 pixels on every side for the
        ' glow. For example, bounds (10,20)-(110,40) give a 130x50 DIB and a copy target of
        ' (-5,5)-(125,55).
        Dim rc As New RECT(0, 0, bounds.Right - bounds.Left + 30, bounds.Bottom - bounds.Top + 30)
        Dim rcCopy As New RECT(bounds.Left - 15, bounds.Top - 15, bounds.Right + 15, bounds.Bottom + 15)

        Dim hFont As IntPtr = fnt.ToHfont()
        Dim dibsec As IntPtr = IntPtr.Zero
        Try
            ' The caption theme element supplies the theme handle DrawThemeTextEx needs. The
            ' constructor throws when visual styles are unavailable, and the empty Catch swallows
            ' that, so no text is drawn in that case.
            Dim renderer As New Windows.Forms.VisualStyles.VisualStyleRenderer(Windows.Forms.VisualStyles.VisualStyleElement.Window.Caption.Active)
            dib.bmiHeader.biSize = Runtime.InteropServices.Marshal.SizeOf(dib.bmiHeader)
            dib.bmiHeader.biWidth = bounds.Width + 30
            ' A negative height makes the DIB top-down, so row 0 is at the top as in rc.
            ' Thirty-two bits per pixel give the alpha channel that composited drawing writes.
            dib.bmiHeader.biHeight = -bounds.Height - 30
            dib.bmiHeader.biPlanes = 1
            dib.bmiHeader.biBitCount = 32

            dibsec = AeroAPIs.CreateDIBSection(hDC, dib, 0, Nothing, IntPtr.Zero, 0)
            bmp = AeroAPIs.SelectObject(paintDC, dibsec)
            ' The DIB has to be selected before drawing. The font is selected into the same DC so
            ' that DrawThemeTextEx uses fnt.
            oldbmp = AeroAPIs.SelectObject(paintDC, hFont)

            Dim opts As New S_DTTOPTS
            opts.dwSize = Runtime.InteropServices.Marshal.SizeOf(opts)
            ' These flags request composited drawing, a glow of iGlowSize and the crText colour.
            ' The -1 character count below makes the call read the text to its end.
            opts.dwFlags = DTT_COMPOSITED Or DTT_GLOWSIZE Or DTT_TEXTCOLOR
            opts.crText = ColorTranslator.ToWin32(Clr)
            opts.iGlowSize = Me.GlowValue
            AeroAPIs.DrawThemeTextEx(renderer.Handle, paintDC, 0, 0, text, -1, flags, rc, opts)
            ' Copies the whole padded area, glow included, over the target, replacing the pixels
            ' already there.
            AeroAPIs.BitBlt(hDC, rcCopy.Left, rcCopy.Top, rcCopy.Right - rcCopy.Left, rcCopy.Bottom - rcCopy.Top, paintDC, 0, 0, SRCCOPY)
        Catch ex As Exception

        Finally
            ' The originals go back into the memory DC before the DC, font and DIB are deleted,
            ' because GDI does not free objects still selected into a DC. This also runs when
            ' drawing threw.
            AeroAPIs.SelectObject(paintDC, oldbmp)
            AeroAPIs.SelectObject(paintDC, bmp)

            AeroAPIs.DeleteDC(paintDC)
            AeroAPIs.DeleteObject(hFont)
            AeroAPIs.DeleteObject(dibsec)
            Graphics.ReleaseHdc(hDC)
        End Try
    End Sub
    'Automaticaly redraw this labels
    Private Labels() As Label = {}
    ''' <summary>
    ''' Grows the array by one per call and keeps duplicates, so a label registered twice is drawn
    ''' twice.
    ''' </summary>
    Public Sub ShowLabel(ByVal Label As Label)
        ReDim Preserve Labels(Labels.Length)
        Labels(Labels.Length - 1) = Label
    End Sub
    ''' <summary>
    ''' The default centres a single line both ways and shows &amp; literally. Since rc spans the
    ''' padded area, centring keeps the text over the label.
    ''' </summary>
    Public Property TextDrawAlign As TextFormatFlags = TextFormatFlags.HorizontalCenter Or TextFormatFlags.NoPrefix Or TextFormatFlags.SingleLine Or TextFormatFlags.VerticalCenter

    ''' <summary>
    ''' On every paint with composition on, each registered label is hidden and its text is drawn on
    ''' the form instead. Label.Bounds is in parent coordinates, which match e.Graphics for labels
    ''' placed directly on the form.
    ''' </summary>
    Private Sub Parent_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        If AeroEnabled = False Then Exit Sub
        For Each Label As Label In Labels
            Label.Visible = False
            DrawTextGlow(e.Graphics, Label.Text, Label.Font, Label.Bounds, Label.ForeColor, TextDrawAlign)
        Next
    End Sub
    Private Sub AeroForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' Must run before ResetAeroGlass, which sets BackgroundImage to Nothing.
        RealBackGroundImage = Me.BackgroundImage
        ResetAeroGlass()
        SharedClass.ObmetoParentForm = Me
        If AutoShowLabels = True Then
            For Each control In Me.Controls
                If TypeOf control Is Label Then
                    ShowLabel(CType(control, Label))
                End If
            Next
        End If


        ' If no image is present yet, this resolves the final link, removes any leftover temp
        ' file, starts the download into lcTmp and starts TM to poll it.
        If lbDownloaded = False Then
            If loPhoto.Image Is Nothing Then

                lblLoading.Text = SharedClass.GetStringValue("get_final_lnk") & "..."
                loPhoto.LoadFinalLink(False)
                TestTempFile()
                loHttp.Timeout = 10000
                loHttp.DownloadFileAsync(loPhoto.FinalLink, lcTmp)
                TM.Enabled = True
                TM.Start()
            Else
                ' A Photo that already carries an image is shown at once, with no download and no
                ' timer.
                lbDownloaded = True
                lblLoading.Visible = False
                pic.Image = loPhoto.Image
                SetSize()
                pic.Visible = True
            End If
        End If
    End Sub

#End Region


    Private lbDownloaded As Boolean = False
    Private loPhoto As Photo
    Private loHttp As New HTTP
    ''' <summary>
    ''' Unique per form instance: the temp folder plus a GUID and a tick count. TestTempFile deletes
    ''' it before the download, after the file is read and on error.
    ''' </summary>
    Private lcTmp As String = My.Computer.FileSystem.SpecialDirectories.Temp & "\" & Guid.NewGuid.ToString & Now.Ticks.ToString & ".mtmp"
    ''' <summary>
    ''' -1 differs from any percentage from 0 upward, so the first progress tick always updates the
    ''' label.
    ''' </summary>
    Private lnPreviousPercent As Integer = -1

    ''' <summary>
    ''' Load reads loPhoto, so the Photo must be supplied here. Texts are applied after
    ''' InitializeComponent has created the controls they set.
    ''' </summary>
    Public Sub New(ByVal toPhoto As Photo)

        ' Chamada necessária para o Windows Form Designer.
        InitializeComponent()
        loPhoto = toPhoto
        SharedClass.SetText(Me) ' Add any initialization after the InitializeComponent() call.
        SharedClass.SetText_ContextMenus(ctxImg)
    End Sub


    Private Sub TM_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TM.Tick
        ' Created on every tick but used only in the finished-download branch.
        Dim objFile As New Filing

        ' Ready (a finished download) covers both success and failure, and ErrorOcurred tells them apart.
        If loHttp.Status = HTTP.HTTP_Status.Ready Then
            If loHttp.ErrorOcurred IsNot Nothing Then

                ' The timer stops before the modal message box so that no further ticks run while
                ' the box is open.
                TM.Stop()
                ObmetoMsgBox(loHttp.ErrorOcurred.Message, SharedClass.GetStringValue("preview_img"), _
                             SharedClass.GetStringValue("down_img_from") & loPhoto.Link _
                             & vbNewLine & vbNewLine & loHttp.ErrorOcurred.Message)
                TestTempFile()
                Me.Close()

                Exit Sub
            Else

                lbDownloaded = True
                lblLoading.Visible = False
                ' The file is read into memory before TestTempFile deletes it, so this order must
                ' be kept.
                loPhoto.SetImageFromStream(objFile.StreamToMemory(lcTmp))
                TestTempFile()
                ' SetImageFromStream can leave Image as Nothing. In that case the warning icon and
                ' message text are set instead of showing the picture.
                If loPhoto.Image IsNot Nothing Then
                    pic.Image = loPhoto.Image
                    SetSize()
                    pic.Visible = True
                Else
                    lblLoading.Image = My.Resources.warning
                    lblLoading.Text = SharedClass.GetStringValue("msg51")
                End If
                TM.Stop()
                TM.Enabled = False

            End If

        Else
            Dim lnPercent As Integer = loHttp.GetPercentStatus
            ' Updates only when the percentage changed, avoiding a repaint on every tick.
            If lnPreviousPercent = lnPercent Then Exit Sub
            lnPreviousPercent = lnPercent

            lblLoading.Text = SharedClass.GetStringValue("loading_img") & " (" & lnPercent & "%)..."
            ' Repaints at once so the new progress text appears while the download is still
            ' running.
            Me.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Zooms when either side is larger than the picture box; otherwise the image is shown centred
    ''' at its natural size. For example, an 800x600 image in a 640x480 box is zoomed, while a
    ''' 300x200 one is centred.
    ''' </summary>
    Private Sub SetSize()
        If loPhoto.Image Is Nothing Then Exit Sub
        If loPhoto.Image.Size.Width > pic.Width Or loPhoto.Image.Size.Height > pic.Height Then
            pic.SizeMode = PictureBoxSizeMode.Zoom
        Else
            pic.SizeMode = PictureBoxSizeMode.CenterImage
        End If
    End Sub

    Private Sub frmImage_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub


    ''' <summary>
    ''' Deletes only when the file exists, so it can be called before a download, after one and
    ''' after a failure without checking first.
    ''' </summary>
    Private Sub TestTempFile()
        If My.Computer.FileSystem.FileExists(lcTmp) Then
            My.Computer.FileSystem.DeleteFile(lcTmp)
        End If
    End Sub

    Private Sub mnuSaveAs_Click(sender As Object, e As EventArgs) Handles mnuSaveAs.Click
        Dim SaveDialog As New SaveFileDialog
        With SaveDialog
            .Title = SharedClass.GetStringValue("Save") & SharedClass.GetStringValue("img_l")
            .RestoreDirectory = True
            .InitialDirectory = My.Computer.FileSystem.SpecialDirectories.MyPictures
            .DefaultExt = "*.jpg"
            .Filter = "Joint Photographic Experts Group (*.jpg)|*.jpg"
            If .ShowDialog = Windows.Forms.DialogResult.OK Then
                ' Image.Save with just a file name picks the encoder from the image's own format,
                ' not from the extension chosen in the dialog.
                pic.Image.Save(.FileName)
            End If
        End With
    End Sub

''' <summary>
''' Native DWM, GDI and UxTheme declarations plus the structures they take. The marshaller passes
''' fields in declared order, so the layouts must keep their field order.
''' </summary>
Public Class AeroAPIs
    Public Const DTT_COMPOSITED As Integer = 8192
    Public Const DTT_GLOWSIZE As Integer = 2048
    Public Const DTT_TEXTCOLOR As Integer = 1

    ''' <summary>
    ''' PreserveSig False turns a failing HRESULT into an exception instead of a return value; the
    ''' same holds for the other dwmapi imports declared this way.
    ''' </summary>
    <Runtime.InteropServices.DllImport("dwmapi.dll", EntryPoint:="DwmEnableComposition", PreserveSig:=False)> _
    Public Shared Function DwmEnableComposition(ByVal bEnable As Boolean) As Object
    End Function

    <Runtime.InteropServices.DllImport("dwmapi.dll", EntryPoint:="DwmEnableBlurBehindWindow", PreserveSig:=False)> _
    Public Shared Function DwmEnableBlurBehindWindow(ByVal hWnd As IntPtr, ByVal pBlurBehind As Dwm_BlurBehind) As Integer
    End Function
    <Runtime.InteropServices.DllImport("dwmapi.dll", EntryPoint:="DwmGetColorizationColor", PreserveSig:=False)> _
    Public Shared Function DwmGetColorizationColor( _
                            ByVal pcrColorization As Integer, _
                            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.Bool)> _
                                ByVal pfOpaqueBlend As Boolean) As Object
    End Function
    <Runtime.InteropServices.DllImport("dwmapi.dll", EntryPoint:="DwmRegisterThumbnail", PreserveSig:=False)> _
    Public Shared Function DwmRegisterThumbnail(ByVal dest As IntPtr, ByVal source As IntPtr) As IntPtr
    End Function
    <Runtime.InteropServices.DllImport("dwmapi.dll", EntryPoint:="DwmUnregisterThumbnail", PreserveSig:=False)> _
    Public Shared Function DwmUnregisterThumbnail(ByVal hThumbnail As IntPtr) As Object
    End Function
    <Runtime.InteropServices.DllImport("dwmapi.dll", EntryPoint:="DwmUpdateThumbnailProperties", PreserveSig:=False)> _
    Public Shared Function DwmUpdateThumbnailProperties(ByVal hThumbnail As IntPtr, ByVal props As Dwm_ThumbnailProperties) As Object
    End Function
    <Runtime.InteropServices.DllImport("dwmapi.dll", EntryPoint:="DwmQueryThumbnailSourceSize", PreserveSig:=False)> _
    Public Shared Function DwmQueryThumbnailSourceSize(ByVal hThumbnail As IntPtr, ByVal size As Size) As Object
    End Function
    ''' <summary>
    ''' Used by the nested HookWindow below. The form's own HookWindow has a private constant with
    ''' this name and a different value.
    ''' </summary>
    Public Const WM_SYSCOLORCHANGE As Integer = 21

    ''' <summary>
    ''' biSize has to be filled from Marshal.SizeOf before use, as DrawTextGlow does.
    ''' </summary>
    Public Structure BITMAPINFOHEADER
        Public biSize As Integer
        Public biWidth As Integer
        Public biHeight As Integer
        Public biPlanes As Short
        Public biBitCount As Short
        Public biCompression As Integer
        Public biSizeImage As Integer
        Public biXPelsPerMeter As Integer
        Public biYPelsPerMeter As Integer
        Public biClrUsed As Integer
        Public biClrImportant As Integer
    End Structure

    Public Structure BITMAPINFO
        Public bmiHeader As BITMAPINFOHEADER
        Public bmiColors As RGBQUAD
    End Structure

    Public Structure RGBQUAD

        Public rgbBlue As Byte
        Public rgbGreen As Byte
        Public rgbRed As Byte
        Public rgbReserved As Byte

    End Structure

    ''' <summary>
    ''' Right and Bottom are edges, not width and height; DrawTextGlow subtracts to get sizes.
    ''' </summary>
    Public Structure RECT

        Public Left As Integer
        Public Top As Integer
        Public Right As Integer
        Public Bottom As Integer

        Public Sub New( _
            ByVal iLeft As Integer, _
            ByVal iTop As Integer, _
            ByVal iRight As Integer, _
            ByVal iBottom As Integer)

            Left = iLeft
            Top = iTop
            Right = iRight
            Bottom = iBottom

        End Sub

    End Structure

    ''' <summary>
    ''' dwSize must hold Marshal.SizeOf of this structure, and dwFlags selects which of the other
    ''' fields DrawThemeTextEx reads.
    ''' </summary>
    Public Structure S_DTTOPTS

        Public dwSize As Integer
        Public dwFlags As Integer
        Public crText As Integer
        Public crBorder As Integer
        Public crShadow As Integer
        Public iTextShadowType As Integer
        Public ptShadowOffset As Point
        Public iBorderSize As Integer
        Public iFontPropId As Integer
        Public iColorPropId As Integer
        Public iStateId As Integer
        Public fApplyOverlay As Boolean
        Public iGlowSize As Integer
        Public pfnDrawTextCallback As Integer
        Public lParam As IntPtr

    End Structure

    Public Structure Dwm_BlurBehind
        Public dwFlags As ULong
        <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.Bool)> _
        Public fEnable As Boolean
        Public hRegionBlur As IntPtr
        <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.Bool)> _
        Public fTransitionOnMaximized As Boolean
        Public Const DWM_BB_ENABLE As UInteger = &H1
        Public Const DWM_BB_BLURREGION As UInteger = &H2
        Public Const DWM_BB_TRANSITIONONMAXIMIZED As UInteger = &H4
    End Structure

    Public Structure Dwm_ThumbnailProperties
        Public dwFlags As ULong
        Public rcDestination As RECT
        Public rcSource As RECT
        Public opacity As Byte
        <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.Bool)> _
        Public fVisible As Boolean
        <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.Bool)> _
        Public fSourceClientAreaOnly As Boolean
        Public Const DWM_TNP_RECTDESTINATION As UInteger = &H1
        Public Const DWM_TNP_RECTSOURCE As UInteger = &H2
        Public Const DWM_TNP_OPACITY As UInteger = &H4
        Public Const DWM_TNP_VISIBLE As UInteger = &H8
        Public Const DWM_TNP_SOURCECLIENTAREAONLY As UInteger = &H10
    End Structure

    Public Declare Function _
        CreateDIBSection Lib _
        "gdi32.dll" Alias "CreateDIBSection" _
        (ByVal hdc As IntPtr, _
        ByRef pbmi As BITMAPINFO, _
        ByVal iUsage As UInteger, _
        ByVal ppvBits As Integer, _
        ByVal hSection As IntPtr, _
        ByVal dwOffset As UInteger) As IntPtr

    Public Declare Function _
        CreateCompatibleDC Lib _
        "gdi32.dll" Alias "CreateCompatibleDC" (ByVal hDC As IntPtr) _
        As IntPtr

    Public Declare Function _
        SelectObject Lib _
        "gdi32.dll" Alias "SelectObject" (ByVal hDC As IntPtr,
        ByVal hObject As IntPtr) As IntPtr

    Public Declare Function _
        DeleteObject Lib _
        "gdi32.dll" Alias "DeleteObject" _
        (ByVal hObject As IntPtr) As Boolean

    Public Declare Function _
        DeleteDC Lib _
        "gdi32.dll" Alias "DeleteDC" (ByVal hdc As IntPtr) As Boolean

    Public Declare Function _
        BitBlt Lib _
        "gdi32.dll" Alias "BitBlt" _
        (ByVal hdc As IntPtr, _
        ByVal nXDest As Integer, _
        ByVal nYDest As Integer, _
        ByVal nWidth As Integer, _
        ByVal nHeight As Integer, _
        ByVal hdcSrc As IntPtr, _
        ByVal nXSrc As Integer, _
        ByVal nYSrc As Integer, _
        ByVal dwRop As Integer) As Boolean

    Public Declare Unicode Function _
        DrawThemeTextEx Lib "UxTheme.dll" _
        (ByVal hTheme As IntPtr, _
        ByVal hdc As IntPtr, ByVal iPartId As Integer, _
        ByVal iStateId As Integer, _
        ByVal text As String, _
        ByVal iCharCount As Integer, _
        ByVal dwFlags As Integer, _
        ByRef pRect As RECT, _
        ByRef pOptions As S_DTTOPTS) _
        As Integer


    Public Const SRCCOPY As Integer = &HCC0020
    ''' <summary>
    ''' Define the margins 
    ''' </summary>
    Public Structure MARGINS
        ''' <summary>
        ''' The declared order is left, right, top, bottom, which is the order
        ''' DwmExtendFrameIntoClientArea reads the widths in.
        ''' </summary>
        Public Left, Right, Top, Bottom As Integer
    End Structure

    ''' <summary>  
    ''' Gets whether the Desktop Compoition is enabled.
    ''' </summary>  
    ''' <param name="IsIt">returns the current state of the Desktop Composition</param>
    Public Declare Sub DwmIsCompositionEnabled Lib "dwmapi.dll" _
      (ByRef IsIt As Boolean)

    ''' <summary>
    ''' Extend the glass effect to client area
    ''' </summary>
    Public Declare Function DwmExtendFrameIntoClientArea Lib "dwmapi.dll" (ByVal hwnd As IntPtr, ByRef margins As MARGINS) As Integer
    ''' <summary>
    ''' Raises MessageArrived only for the value of AeroAPIs.WM_SYSCOLORCHANGE. The form's
    ''' WindowListener is not an instance of this class.
    ''' </summary>
    Public Class HookWindow : Inherits NativeWindow
        Public Event MessageArrived(ByVal sender As Object, ByVal e As EventArgs)
        Public Sub New()
            Dim cp As New CreateParams With {.Caption = ""}
            Me.CreateHandle(cp)
        End Sub
        Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
            If (m.Msg = WM_SYSCOLORCHANGE) Then
                RaiseEvent MessageArrived(Me, New EventArgs)
            End If
            MyBase.WndProc(m)
        End Sub
    End Class

End Class

End Class
