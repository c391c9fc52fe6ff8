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

#End Region


End Class
