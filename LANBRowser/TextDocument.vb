Imports System.Drawing.Printing

''' <summary>
''' Print document that carries an array of text lines plus a page number and an offset, both
''' starting at zero.
''' </summary>
Public Class TextDocument
    Inherits PrintDocument
    Private _text As String()
    Public Property text() As String()
        Get
            Return _text
        End Get
        Set(ByVal value As String())
            _text = value
        End Set
    End Property
    Private _pagenumber As Integer
    Public Property Pagenumber() As Integer
        Get
            Return _pagenumber
        End Get
        Set(ByVal value As Integer)
            _pagenumber = value
        End Set
    End Property
    Private _offset As Integer
    Public Property offset() As Integer
        Get
            Return _offset
        End Get
        Set(ByVal value As Integer)
            _offset = value
        End Set
    End Property
    ''' <summary>
    ''' Stores the caller's array itself, not a copy, so later changes to its elements show up in
    ''' this document's text.
    ''' </summary>
    Public Sub New(ByVal text As String())
        Me.text = text
    End Sub
End Class
