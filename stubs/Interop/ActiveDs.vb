' Stand-in for the ActiveDs interop assembly (Active DS Type Library), which no registry serves.
' It holds only the types and members that the suite's files name.
' The IADs* types are the interfaces that Windows' ADSI implements: the objects that
' GetObject("WinNT://...") or GetObject("LDAP://...") returns only exist on Windows, so here they
' stay interfaces with nothing behind them. LargeInteger, SecurityDescriptor, AccessControlList and
' AccessControlEntry are plain data holders.
Namespace ActiveDs

    ''' <summary>The base interface of every directory object.</summary>
    Public Interface IADs
        ReadOnly Property Name() As String
        ReadOnly Property [Class]() As String
        ReadOnly Property ADsPath() As String
        ReadOnly Property Parent() As String
        Sub GetInfo()
        Sub SetInfo()
        Function [Get](ByVal bstrName As String) As Object
        Sub Put(ByVal bstrName As String, ByVal vProp As Object)
    End Interface

    ''' <summary>A directory object that holds others (a domain, an OU, a computer).</summary>
    Public Interface IADsContainer
        Inherits IEnumerable
        Property Filter() As Object
        Function Create(ByVal ClassName As String, ByVal RelativeName As String) As Object
        Sub Delete(ByVal bstrClassName As String, ByVal bstrRelativeName As String)
        Function MoveHere(ByVal SourceName As String, ByVal NewName As String) As Object
    End Interface

    ''' <summary>The members of a group, or the groups of a user.</summary>
    Public Interface IADsMembers
        Inherits IEnumerable
    End Interface

    Public Interface IADsUser
        Inherits IADs
        Property AccountDisabled() As Boolean
        Property AccountExpirationDate() As Date
        ReadOnly Property BadLoginAddress() As String
        ReadOnly Property BadLoginCount() As Integer
        Property Department() As String
        Property Description() As String
        Property FirstName() As String
        Property FullName() As String
        Property GraceLoginsAllowed() As Integer
        Property GraceLoginsRemaining() As Integer
        Property HomeDirectory() As String
        Property HomePage() As String
        Property IsAccountLocked() As Boolean
        ReadOnly Property LastFailedLogin() As Date
        ReadOnly Property LastLogin() As Date
        ReadOnly Property LastLogoff() As Date
        Property LastName() As String
        Property LoginHours() As Object
        Property LoginScript() As String
        Property LoginWorkstations() As Object
        Property Manager() As String
        Property MaxLogins() As Integer
        Property MaxStorage() As Integer
        Property NamePrefix() As String
        Property NameSuffix() As String
        Property OfficeLocations() As Object
        Property OtherName() As String
        Property PasswordExpirationDate() As Date
        ReadOnly Property PasswordLastChanged() As Date
        Property PasswordMinimumLength() As Integer
        Property PasswordRequired() As Boolean
        Property Picture() As Object
        Property PostalAddresses() As Object
        Property PostalCodes() As Object
        Property Profile() As String
        Property RequireUniquePassword() As Boolean
        Property TelephoneHome() As Object
        Property TelephoneMobile() As Object
        Property TelephoneNumber() As Object
        Property TelephonePager() As Object
        Property Title() As String
        Function Groups() As IADsMembers
        Sub SetPassword(ByVal NewPassword As String)
    End Interface

    Public Interface IADsGroup
        Inherits IADs
        Property Description() As String
        Function Members() As IADsMembers
        Sub Add(ByVal bstrNewItem As String)
        Sub Remove(ByVal bstrItemToBeRemoved As String)
    End Interface

    Public Interface IADsComputer
        Inherits IADs
        Property OperatingSystemVersion() As String
    End Interface

    Public Interface IADsService
        Inherits IADs
        Property DisplayName() As String
        Property ServiceType() As Integer
        Property StartType() As Integer
        Property Path() As String
        Property StartupParameters() As String
        Property ServiceAccountName() As String
        Property ServiceAccountPath() As String
    End Interface

    Public Interface IADsDomain
        Inherits IADs
    End Interface

    ''' <summary>One value of a multi-valued property.</summary>
    Public Interface IADsPropertyValue
    End Interface

    ''' <summary>A 64-bit directory value (accountExpires, pwdLastSet ...) split in two halves.</summary>
    Public Class LargeInteger
        Private mHigh As Integer
        Private mLow As Integer

        Public Property HighPart() As Integer
            Get
                Return mHigh
            End Get
            Set(ByVal value As Integer)
                mHigh = value
            End Set
        End Property

        Public Property LowPart() As Integer
            Get
                Return mLow
            End Get
            Set(ByVal value As Integer)
                mLow = value
            End Set
        End Property
    End Class

    Public Class LargeIntegerClass
        Inherits LargeInteger
    End Class

    Public Enum ADS_ACETYPE_ENUM
        ADS_ACETYPE_ACCESS_ALLOWED_OBJECT = &H5
        ADS_ACETYPE_ACCESS_DENIED_OBJECT = &H6
    End Enum

    Public Interface IADsAccessControlEntry
        Property AceType() As Integer
        Property ObjectType() As String
        Property Trustee() As String
    End Interface

    ''' <summary>One access control entry.</summary>
    Public Class AccessControlEntry
        Implements IADsAccessControlEntry

        Private mAceType As Integer
        Private mObjectType As String
        Private mTrustee As String

        Public Property AceType() As Integer Implements IADsAccessControlEntry.AceType
            Get
                Return mAceType
            End Get
            Set(ByVal value As Integer)
                mAceType = value
            End Set
        End Property

        ''' <summary>The GUID (in braces) of the right or property the entry is about; Nothing for none.</summary>
        Public Property ObjectType() As String Implements IADsAccessControlEntry.ObjectType
            Get
                Return mObjectType
            End Get
            Set(ByVal value As String)
                mObjectType = value
            End Set
        End Property

        Public Property Trustee() As String Implements IADsAccessControlEntry.Trustee
            Get
                Return mTrustee
            End Get
            Set(ByVal value As String)
                mTrustee = value
            End Set
        End Property
    End Class

    Public Interface IADsAccessControlList
        Inherits IEnumerable
    End Interface

    ''' <summary>An access control list: the entries in their order.</summary>
    Public Class AccessControlList
        Implements IADsAccessControlList

        Private ReadOnly mAces As New ArrayList

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return mAces.GetEnumerator()
        End Function
    End Class

    Public Interface IADsSecurityDescriptor
        Property DiscretionaryAcl() As Object
    End Interface

    ''' <summary>A security descriptor (ntSecurityDescriptor): here its discretionary ACL.</summary>
    Public Class SecurityDescriptor
        Implements IADsSecurityDescriptor

        Private mDacl As Object = New AccessControlList

        Public Property DiscretionaryAcl() As Object Implements IADsSecurityDescriptor.DiscretionaryAcl
            Get
                Return mDacl
            End Get
            Set(ByVal value As Object)
                mDacl = value
            End Set
        End Property
    End Class

End Namespace
