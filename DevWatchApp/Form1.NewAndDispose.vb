' Holds the main form's field defaults, builds the designer controls in the constructor, and
' releases the designer's component container on disposal before base cleanup.
Imports System.Management
Imports system.diagnostics
Imports System.Security.Permissions
Imports System.Threading


Partial Public Class Form1
    Inherits System.Windows.Forms.Form
    Dim MaxCols As Integer = 21
    Dim Intimer2 As Boolean = False


    Dim TimerEnabled As Boolean = False
    Dim IsChecking As Boolean = False

    Dim running As Boolean = False


    Dim fPopup As New frmPopup
    Dim fe As New DwEvents
    Dim fa As New frmAlerts

    Dim RST As Boolean = False


    Dim FontSize2 As Single = 8

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The container is released only on explicit disposal; finalizer calls go straight to the
        ' base.
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

End Class
