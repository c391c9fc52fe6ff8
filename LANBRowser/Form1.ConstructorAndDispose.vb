Imports Microsoft.Win32
Imports ADODB
Imports System.Data.SqlClient
Imports System.Threading
Imports System.ComponentModel
Imports System.DirectoryServices.ActiveDirectory
Imports System.DirectoryServices
Imports System.Security.Principal
Imports LANBRowser.libs.logs



Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        tasklist = New frmTaskList
        LVwColumnsorter = New ListViewSorter
        pdoc = New System.Drawing.Printing.PrintDocument
        zDoc = pdoc.DefaultPageSettings
        Initialized = True
    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

#End Region


End Class
