' Stand-in for the ADODB interop assembly (Microsoft ActiveX Data Objects), which no registry serves.
' It holds only the types and members that the suite's files name.
' The one provider the suite opens is "ADsDSOObject" (the directory provider): its command text
' "<LDAP://base>;filter;attribute,attribute,...;scope" is run here as an LDAP search through
' System.DirectoryServices, and the Recordset holds the entries found, one record per entry.

Namespace ADODB

    Public Enum ObjectStateEnum
        adStateClosed = 0
        adStateOpen = 1
    End Enum

    ''' <summary>A connection to a data provider; here only the directory provider ADsDSOObject.</summary>
    <ProgId("ADODB.Connection")> _
    Public Class Connection
        Private mProvider As String = ""
        Private mOpen As Boolean
        Private mUserID As String = ""
        Private mPassword As String = ""

        Public Property Provider() As String
            Get
                Return mProvider
            End Get
            Set(ByVal value As String)
                mProvider = value
            End Set
        End Property

        ''' <summary>Opens the connection. For ADsDSOObject the connection string is only a name;
        ''' a user ID and password, when given, are the credentials the searches bind with.</summary>
        Public Sub Open(Optional ByVal ConnectionString As String = "", Optional ByVal UserID As String = "", Optional ByVal Password As String = "", Optional ByVal Options As Integer = -1)
            If String.Compare(mProvider, "ADsDSOObject", True) <> 0 Then
                Throw New NotSupportedException("Provider cannot be found: " & mProvider)
            End If
            mUserID = UserID
            mPassword = Password
            mOpen = True
        End Sub

        Public Sub Close()
            mOpen = False
        End Sub

        Public ReadOnly Property State() As Integer
            Get
                Return If(mOpen, ObjectStateEnum.adStateOpen, ObjectStateEnum.adStateClosed)
            End Get
        End Property

        ''' <summary>Runs one directory query: "&lt;LDAP://base&gt;;filter;attributes;scope".</summary>
        Friend Function RunQuery(ByVal CommandText As String) As Recordset
            If Not mOpen Then Throw New InvalidOperationException("Operation is not allowed when the object is closed.")
            Dim parts() As String = CommandText.Split(";"c)
            If parts.Length < 3 OrElse Not parts(0).Trim().StartsWith("<") OrElse Not parts(0).Trim().EndsWith(">") Then
                Throw New ArgumentException("Unsupported command text: " & CommandText)
            End If
            Dim basePath As String = parts(0).Trim()
            basePath = basePath.Substring(1, basePath.Length - 2)
            Dim filter As String = parts(1).Trim()
            Dim attrs As New List(Of String)
            For Each a As String In parts(2).Split(","c)
                If a.Trim().Length > 0 Then attrs.Add(a.Trim())
            Next
            Dim scope As SearchScope = SearchScope.Subtree
            If parts.Length > 3 Then
                Select Case parts(3).Trim().ToLower()
                    Case "base"
                        scope = SearchScope.Base
                    Case "onelevel"
                        scope = SearchScope.OneLevel
                End Select
            End If

            Dim root As DirectoryEntry = Bind(SearchBase(basePath))
            Dim searcher As New DirectorySearcher(root)
            If filter.Length > 0 Then searcher.Filter = filter
            searcher.SearchScope = scope
            searcher.PropertiesToLoad.Clear()
            For Each a As String In attrs
                If String.Compare(a, "ADsPath", True) <> 0 Then searcher.PropertiesToLoad.Add(a)
            Next

            Dim multi As Dictionary(Of String, Boolean) = MultiValued(basePath)
            Dim rows As New List(Of Object())
            Dim found As SearchResultCollection = searcher.FindAll()
            Try
                For Each r As SearchResult In found
                    Dim row(attrs.Count - 1) As Object
                    For i As Integer = 0 To attrs.Count - 1
                        row(i) = FieldValue(r, attrs(i), multi)
                    Next
                    rows.Add(row)
                Next
            Finally
                found.Dispose()
                searcher.Dispose()
                root.Dispose()
            End Try
            Return New Recordset(attrs.ToArray(), rows)
        End Function

        Private Function Bind(ByVal path As String) As DirectoryEntry
            If mUserID Is Nothing OrElse mUserID.Length = 0 Then Return New DirectoryEntry(path)
            Return New DirectoryEntry(path, mUserID, mPassword)
        End Function

        ''' <summary>A base given as a bare domain or server ("LDAP://corp.example") stands for
        ''' that directory's default naming context, as the directory provider reads it.</summary>
        Private Function SearchBase(ByVal basePath As String) As String
            Dim rest As String = basePath.Substring(basePath.IndexOf("://") + 3)
            If rest.IndexOf("/"c) >= 0 OrElse rest.IndexOf("="c) >= 0 Then Return basePath
            Dim nc As Object = RootDseValue(rest, "defaultNamingContext")
            If nc Is Nothing Then nc = RootDseValue(rest, "namingContexts")
            If nc Is Nothing Then Return basePath
            Return "LDAP://" & rest & "/" & CStr(nc)
        End Function

        ''' <summary>A value of the server's root DSE: bound as "RootDSE" where the directory
        ''' client knows that name, else as the empty DN that the root DSE has in LDAP.</summary>
        Private Function RootDseValue(ByVal server As String, ByVal name As String) As Object
            Dim prefix As String = "LDAP://"
            If server.Length > 0 Then prefix = prefix & server & "/"
            For Each path As String In New String() {prefix & "RootDSE", prefix.TrimEnd("/"c)}
                Try
                    Dim entry As DirectoryEntry = Bind(path)
                    Try
                        Dim v As Object = FirstValue(entry, name)
                        If v IsNot Nothing Then Return v
                    Finally
                        entry.Dispose()
                    End Try
                Catch ex As Exception
                    ' Not known under this name: the next form is tried.
                End Try
            Next
            Return Nothing
        End Function

        Private Shared Function FirstValue(ByVal entry As DirectoryEntry, ByVal name As String) As Object
            Dim s As New DirectorySearcher(entry, "(objectClass=*)", New String() {name}, SearchScope.Base)
            Dim r As SearchResult = s.FindOne()
            If r Is Nothing OrElse Not r.Properties.Contains(name) OrElse r.Properties(name).Count = 0 Then Return Nothing
            Return r.Properties(name)(0)
        End Function

        Private Function FieldValue(ByVal r As SearchResult, ByVal name As String, ByVal multi As Dictionary(Of String, Boolean)) As Object
            If String.Compare(name, "ADsPath", True) = 0 Then
                If r.Path.StartsWith("ldap://", StringComparison.OrdinalIgnoreCase) Then Return "LDAP://" & r.Path.Substring(7)
                Return r.Path
            End If
            If Not r.Properties.Contains(name) Then Return DBNull.Value
            Dim vals As ResultPropertyValueCollection = r.Properties(name)
            If vals.Count = 0 Then Return DBNull.Value
            Dim isMulti As Boolean
            If Not multi.TryGetValue(name, isMulti) Then isMulti = vals.Count > 1
            If Not isMulti Then Return vals(0)
            ' The directory provider hands a multi-valued attribute over as an array of its values.
            Dim arr(vals.Count - 1) As Object
            vals.CopyTo(arr, 0)
            Return arr
        End Function

        ' Attribute names that the directory's schema marks single- or multi-valued, per server.
        Private Shared ReadOnly SchemaCache As New Dictionary(Of String, Dictionary(Of String, Boolean))(StringComparer.OrdinalIgnoreCase)

        ''' <summary>Reads the attribute types of the directory's subschema (RFC 4512): an
        ''' attribute without SINGLE-VALUE is multi-valued. Empty when the schema can't be read.</summary>
        Private Function MultiValued(ByVal basePath As String) As Dictionary(Of String, Boolean)
            Dim rest As String = basePath.Substring(basePath.IndexOf("://") + 3)
            Dim server As String = rest
            If server.IndexOf("/"c) >= 0 Then server = server.Substring(0, server.IndexOf("/"c))
            If server.IndexOf("="c) >= 0 Then server = ""
            SyncLock SchemaCache
                Dim known As Dictionary(Of String, Boolean) = Nothing
                If SchemaCache.TryGetValue(server, known) Then Return known
            End SyncLock
            Dim result As New Dictionary(Of String, Boolean)(StringComparer.OrdinalIgnoreCase)
            Try
                Dim prefix As String = "LDAP://"
                If server.Length > 0 Then prefix = prefix & server & "/"
                Dim subschema As Object = RootDseValue(server, "subschemaSubentry")
                If subschema IsNot Nothing Then
                    Dim schemaEntry As DirectoryEntry = Bind(prefix & CStr(subschema))
                    Dim s As New DirectorySearcher(schemaEntry, "(objectClass=*)", New String() {"attributeTypes"}, SearchScope.Base)
                    Dim r As SearchResult = s.FindOne()
                    If r IsNot Nothing AndAlso r.Properties.Contains("attributeTypes") Then
                        For Each def As Object In r.Properties("attributeTypes")
                            Dim singleValued As Boolean = CStr(def).IndexOf("SINGLE-VALUE", StringComparison.OrdinalIgnoreCase) >= 0
                            For Each n As String In AttributeNames(CStr(def))
                                result(n) = Not singleValued
                            Next
                        Next
                    End If
                    schemaEntry.Dispose()
                End If
            Catch ex As Exception
                ' No schema to read: the number of values found decides (see FieldValue).
            End Try
            SyncLock SchemaCache
                SchemaCache(server) = result
            End SyncLock
            Return result
        End Function

        ''' <summary>The NAME part of an attribute type description: NAME 'cn' or NAME ( 'cn' 'commonName' ).</summary>
        Private Shared Function AttributeNames(ByVal def As String) As List(Of String)
            Dim names As New List(Of String)
            Dim p As Integer = def.IndexOf(" NAME ", StringComparison.OrdinalIgnoreCase)
            If p < 0 Then Return names
            Dim s As String = def.Substring(p + 6).TrimStart()
            Dim stopAt As Integer
            If s.StartsWith("(") Then
                stopAt = s.IndexOf(")"c)
            Else
                stopAt = s.IndexOf("'"c, s.IndexOf("'"c) + 1)
            End If
            If stopAt < 0 Then Return names
            Dim chunk As String = s.Substring(0, stopAt + 1)
            Dim q() As String = chunk.Split("'"c)
            For i As Integer = 1 To q.Length - 1 Step 2
                names.Add(q(i))
            Next
            Return names
        End Function
    End Class

    Public Class ConnectionClass
        Inherits Connection
    End Class

    ''' <summary>A command run over a connection.</summary>
    <ProgId("ADODB.Command")> _
    Public Class Command
        Private mConnection As Object
        Private mCommandText As String = ""

        Public Property ActiveConnection() As Object
            Get
                Return mConnection
            End Get
            Set(ByVal value As Object)
                mConnection = value
            End Set
        End Property

        Public Property CommandText() As String
            Get
                Return mCommandText
            End Get
            Set(ByVal value As String)
                mCommandText = value
            End Set
        End Property

        Public Function Execute() As Recordset
            Dim con As Connection = TryCast(mConnection, Connection)
            If con Is Nothing Then Throw New InvalidOperationException("The connection cannot be used to perform this operation.")
            Return con.RunQuery(mCommandText)
        End Function
    End Class

    Public Class CommandClass
        Inherits Command
    End Class

    ''' <summary>The records a command returned, read forward from the first.</summary>
    Public Class Recordset
        Private ReadOnly mNames() As String
        Private ReadOnly mRows As List(Of Object())
        Private mPos As Integer
        Private ReadOnly mFields As Fields
        Private mOpen As Boolean = True

        Friend Sub New(ByVal names() As String, ByVal rows As List(Of Object()))
            mNames = names
            mRows = rows
            mFields = New Fields(Me)
        End Sub

        Public ReadOnly Property EOF() As Boolean
            Get
                Return mPos >= mRows.Count
            End Get
        End Property

        Public Sub MoveFirst()
            mPos = 0
        End Sub

        Public Sub MoveNext()
            If mPos < mRows.Count Then mPos += 1
        End Sub

        Public Sub MoveLast()
            If mRows.Count > 0 Then mPos = mRows.Count - 1
        End Sub

        Public ReadOnly Property Fields() As Fields
            Get
                Return mFields
            End Get
        End Property

        Public Sub Close()
            mRows.Clear()
            mPos = 0
            mOpen = False
        End Sub

        Public ReadOnly Property State() As Integer
            Get
                Return If(mOpen, ObjectStateEnum.adStateOpen, ObjectStateEnum.adStateClosed)
            End Get
        End Property

        Friend Function IndexOf(ByVal name As String) As Integer
            For i As Integer = 0 To mNames.Length - 1
                If String.Compare(mNames(i), name, True) = 0 Then Return i
            Next
            Return -1
        End Function

        Friend ReadOnly Property CurrentValue(ByVal index As Integer) As Object
            Get
                If mPos >= mRows.Count Then Throw New InvalidOperationException("Either BOF or EOF is True, or the current record has been deleted.")
                Return mRows(mPos)(index)
            End Get
        End Property
    End Class

    ''' <summary>The fields of a recordset, by name or by position.</summary>
    Public Class Fields
        Private ReadOnly mRs As Recordset

        Friend Sub New(ByVal rs As Recordset)
            mRs = rs
        End Sub

        Default Public ReadOnly Property Item(ByVal Index As Object) As Field
            Get
                Dim i As Integer
                If TypeOf Index Is String Then
                    i = mRs.IndexOf(CStr(Index))
                Else
                    i = CInt(Index)
                End If
                If i < 0 Then Throw New IndexOutOfRangeException("Item cannot be found in the collection corresponding to the requested name or ordinal.")
                Return New Field(mRs, i)
            End Get
        End Property
    End Class

    ''' <summary>One field: its value is that of the recordset's current record.</summary>
    Public Class Field
        Private ReadOnly mRs As Recordset
        Private ReadOnly mIndex As Integer

        Friend Sub New(ByVal rs As Recordset, ByVal index As Integer)
            mRs = rs
            mIndex = index
        End Sub

        Public ReadOnly Property Value() As Object
            Get
                Return mRs.CurrentValue(mIndex)
            End Get
        End Property
    End Class

End Namespace
