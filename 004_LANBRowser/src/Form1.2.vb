Imports System.Data.Odbc
Imports System.Management
Imports System.Threading
Imports System.DirectoryServices
Imports Microsoft.Win32

Partial Public Class Form1
	Inherits System.Windows.Forms.Form

End Class
