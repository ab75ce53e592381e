Imports Obmeto.CommonLib
Imports Obmeto.ImageGrabber.Hosts

Partial Public Class frmMain2
    Inherits System.Windows.Forms.Form

#Region "Members"

#End Region

End Class
