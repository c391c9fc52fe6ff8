' Declares one part of a Windows Forms dialog that shows a directory user account, together with
' the state that dialog keeps. The part holds the designer-wired controls, including tabs for
' group membership, dial-in, terminal services, environment and sessions, and private fields for a
' user's personal, account, group, environment and terminal-services values. It also holds ADSI
' constants: SID format codes, access-right and ACE type/flag values, and userAccountControl bit
' masks. Many values come in pairs, such as currentGroupRid/saveGroupRid and
' LoginHours/sVLoginHours, so a current value sits beside a saved one. The constructor must run
' InitializeComponent before any control field is used.
Imports System.DirectoryServices
Partial Public Class frmDomUser
    Inherits System.Windows.Forms.Form
#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Calls the base Form constructor first, then InitializeComponent, which creates the controls
    ''' and assigns them to the WithEvents fields below; until then those fields are Nothing.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' When disposing is False (the finalizer path), managed objects are left alone and only the
    ''' base class is released; MyBase.Dispose runs in both cases.
    ''' </summary>
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            ' components stays Nothing when no designer component needed a container, so the check
            ' avoids a NullReferenceException.
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Because these are WithEvents fields, any Handles clause bound to them is attached when a
    ''' control is assigned, and it is moved to the new control if the field is reassigned.
    ''' </summary>
    Friend WithEvents bngrRemove As System.Windows.Forms.Button
    Friend WithEvents SetprimGroup As System.Windows.Forms.Button
    Friend WithEvents Label42 As System.Windows.Forms.Label
    Friend WithEvents bngrAdd As System.Windows.Forms.Button
    Friend WithEvents tpDialin As System.Windows.Forms.TabPage
    Friend WithEvents lblprimaryGroup As System.Windows.Forms.Label
    Friend WithEvents tbvc As System.Windows.Forms.TextBox
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents rbvc As System.Windows.Forms.CheckBox
    Friend WithEvents tpMemberof As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents tbac As System.Windows.Forms.TextBox
    Friend WithEvents rbac As System.Windows.Forms.RadioButton
    Friend WithEvents rbsc As System.Windows.Forms.RadioButton
    Friend WithEvents rbnc As System.Windows.Forms.RadioButton
    Friend WithEvents rbca As System.Windows.Forms.RadioButton
    Friend WithEvents tbStreet As System.Windows.Forms.TextBox
    Friend WithEvents rbdid As System.Windows.Forms.RadioButton
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents rbdia As System.Windows.Forms.RadioButton
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents tbtermserv1 As System.Windows.Forms.TabPage
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents rbis As System.Windows.Forms.RadioButton
    Friend WithEvents ddbcountry As System.Windows.Forms.ComboBox
    Friend WithEvents rbvus As System.Windows.Forms.RadioButton
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents cbrequp As System.Windows.Forms.CheckBox
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents cbenrc As System.Windows.Forms.CheckBox
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents tbTermserv2 As System.Windows.Forms.TabPage
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents tbtsprof As System.Windows.Forms.TextBox
    Friend WithEvents cbtsallow As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents ddbtsdrive As System.Windows.Forms.ComboBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents tbtscp As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents rbtscn As System.Windows.Forms.RadioButton
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents tbtslp As System.Windows.Forms.TextBox
    Friend WithEvents rbtslp As System.Windows.Forms.RadioButton
    Friend WithEvents TBEnv As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox10 As System.Windows.Forms.GroupBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents tbStartIn As System.Windows.Forms.TextBox
    Friend WithEvents tbInitprogram As System.Windows.Forms.TextBox
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents cbsp As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox9 As System.Windows.Forms.GroupBox
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents cbConnectCD As System.Windows.Forms.CheckBox
    Friend WithEvents TBSess As System.Windows.Forms.TabPage
    Friend WithEvents ddbisl As System.Windows.Forms.ComboBox
    Friend WithEvents ddbasl As System.Windows.Forms.ComboBox
    Friend WithEvents ddbeds As System.Windows.Forms.ComboBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents GroupBox8 As System.Windows.Forms.GroupBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents foc As System.Windows.Forms.RadioButton
    Friend WithEvents cbdefaultclientprinter As System.Windows.Forms.CheckBox
    Friend WithEvents sdfs As System.Windows.Forms.RadioButton
    Friend WithEvents rbfac As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents ses As System.Windows.Forms.RadioButton
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents cbclientprinters As System.Windows.Forms.CheckBox

    ''' <summary>
    ''' currentindex starts at 0; emptystring holds a zero-length string rather than Nothing.
    ''' </summary>
    Private emptystring As String = ""
    Private currentindex As Integer = 0
    Private UserToModify As String
#End Region


    ''' <summary>
    ''' ADS_SID_* are consecutive codes 0 to 7, each naming one SID representation (raw bytes, hex
    ''' string, SAM name, UPN, SDDL, WinNT path, LDAP path, SID binding string) for ADSI SID
    ''' conversion.
    ''' </summary>
    Private Const ADS_SID_RAW As Integer = 0
    Private Const ADS_SID_HEXSTRING As Integer = 1
    Private Const ADS_SID_SAM As Integer = 2


    Private Const ADS_SID_UPN As Integer = 3
    Private Const ADS_SID_SDDL As Integer = 4
    Private Const ADS_SID_WINNT_PATH As Integer = 5
    Private Const ADS_SID_ACTIVE_DIRECTORY_PATH As Integer = 6
    Private Const ADS_SID_SID_BINDING As Integer = 7

    ''' <summary>
    ''' &amp;H10 is 16, the access-mask bit for reading an object property.
    ''' </summary>
    Private Const ADS_RIGHT_DS_READ_PROP As Integer = &H10


    ''' <summary>
    ''' Object ACE types: 5 allows access and 6 (below) denies it. The inherit flag is 2, and
    ''' ObjectType-present is 1, which marks the ObjectType GUID field of such an ACE as filled.
    ''' </summary>
    Private Const ADS_ACETYPE_ACCESS_ALLOWED_OBJECT As Integer = &H5
    Private Const ADS_ACEFLAG_INHERIT_ACE As Integer = &H2
    Private Const ADS_FLAG_OBJECT_TYPE_PRESENT As Integer = &H1


    ''' <summary>
    ''' A GUID in braced string form, the shape ADSI expects for an ACE ObjectType when
    ''' ADS_FLAG_OBJECT_TYPE_PRESENT is set.
    ''' </summary>
    Private Const TOKEN_GROUPS_PROPERTY_GUID As String = _
        "{46a9b11d-60ae-405a-b7e8-ff8a58d456d2}"


    ''' <summary>
    ''' A SID under S-1-5-32, the BUILTIN domain, so it names a local alias group rather than a
    ''' domain account.
    ''' </summary>
    Private Const WINDOWS_AUTH_ACCESS_SID As String = "S-1-5-32-560"

    ''' <summary>
    ''' userAccountControl bits combine with Or and are tested with And. For example, 2 Or 65536 =
    ''' 65538, and 65538 And 65536 &lt;&gt; 0 shows that the password does not expire.
    ''' </summary>
    Private Const ADS_UF_DONT_EXPIRE_PASSWD As Integer = 65536 ' 0x00010000
    Private Const ADS_UF_LOCKOUT As Integer = 16 ' 0x00000010
    ''' <summary>
    ''' Another braced GUID string for an ACE ObjectType; with ADS_ACETYPE_ACCESS_DENIED_OBJECT (6)
    ''' it forms a deny entry bound to that one GUID.
    ''' </summary>
    Private Const PASSWORD_GUID As String = _
        "{AB721A53-1E2F-11D0-9819-00AA0040529B}"


    ''' <summary>
    ''' Pairs with ADS_ACETYPE_ACCESS_ALLOWED_OBJECT (5); the two differ only in whether the matched
    ''' access is allowed or denied.
    ''' </summary>
    Private Const ADS_ACETYPE_ACCESS_DENIED_OBJECT As Integer = &H6


    ''' <summary>
    ''' Bit values: &amp;H2 = 2, &amp;H800000 = 8388608 and &amp;H40 = 64; each is a single bit, so
    ''' flags can be cleared with And Not.
    ''' </summary>
    Private Const ADS_UF_ACCOUNTDISABLE As Integer = &H2 '2 !
    Private Const ADS_UF_PASSWORD_EXPIRED As Integer = &H800000 ' 0x00800000
    Private Const ADS_UF_PASSWD_CANT_CHANGE As Integer = &H40 ' 0x00000040 '64 !


    ''' <summary>
    ''' Same bit as TRUSTED_TO_AUTH_FOR_DELEGATION further down (16777216 = &amp;H1000000), so
    ''' testing either gives the same result.
    ''' </summary>
    Private Const ADS_UF_TRUSTED_TO_AUTHENTICATE_FOR_DELEGATION As Integer = _
        16777216 ' 0x01000000
    ''' <summary>
    ''' 128 = &amp;H80, one more single-bit userAccountControl flag.
    ''' </summary>
    Private Const ADS_UF_ENCRYPTED_TEXT_PASSWORD_ALLOWED As Integer = 128
    ''' <summary>
    ''' These constants have no As clause, so their type is taken from the integer literal; each
    ''' value is a single bit, as the hex comments show.
    ''' </summary>
    Private Const SMARTCARD_REQUIRED = 262144 ' 0x00040000
    Private Const TRUSTED_FOR_DELEGATION = 524288 ' 0x00080000
    Private Const NOT_DELEGATED = 1048576 ' 0x00100000
    Private Const USE_DES_KEY_ONLY = 2097152 ' 0x00200000
    Private Const DONT_REQ_PREAUTH = 4194304 ' 0x00400000
    Private Const TRUSTED_TO_AUTH_FOR_DELEGATION = 16777216 ' 0x01000000


    ''' <summary>
    ''' All String fields start as Nothing, not "", until they are assigned.
    ''' </summary>
    Dim flatname As String
    Dim TheDomName As String
    Dim TheUserName As String
    Dim ShortUserName As String
    '--------------USER STUFF -----------------------------------

    Dim UserFlags As Integer
    ''' <summary>
    ''' Integer fields start at 0.
    ''' </summary>
    Dim DialOutAccess1 As Integer
    Dim dialoutaccess2 As Integer
    Dim DialoutNumber As String
    'check variables

    Dim UMCP As Boolean 'user must change password
    ''' <summary>
    ''' Boolean flag fields start as False.
    ''' </summary>
    Dim UCCP As Boolean 'user can change password
    Dim UPNE As Boolean 'password never expires
    Dim UADIS As Boolean 'user account disabled
    Dim UALOCKEDOUT As Boolean ' account locked out
    '=====================Personal Data ==============================

    ' R 
    Dim svFirstName As String
    Dim svMiddleInitial As String
    Dim svLastName As String
    Dim svDescription As String
    Dim svDisplayName As String
    Dim svoffice As String

    ' R and W - indicates changes need to be committed
    Dim svtelephone As String
    ''' <summary>
    ''' Per the existing marker, this value is both read and written back.
    ''' </summary>
    Dim svemail As String

    'R - indicates property is meant to be read or written,
    Dim svwebpage As String
    ''' <summary>
    ''' Each phone kind (home, pager, mobile, fax, IP phone) has three same-shaped fields: a value,
    ''' an "other" value and an "svsv…other" value.
    ''' </summary>
    Dim svhomenumber As String
    Dim svhomenumberother As String
    Dim svsvhomenumberother As String
    Dim svpager As String
    Dim svpagerother As String
    Dim svsvpagerother As String
    Dim svmobile As String
    Dim svmobileother As String
    Dim svsvmobileother As String
    Dim svfax As String
    Dim svfaxother As String
    Dim svsvfaxother As String
    Dim svipphone As String
    Dim svipphoneother As String
    Dim svsvipphoneother As String
    Dim svnotes As String

    ' W

    'R - indicates property is meant to be read or written,
    ' and displayed in the GUI.
    Dim DomainRootDSE As String
    ''' <summary>
    ''' The address fields (country, zip, state, city, PO box, street) are separate strings, one per
    ''' address part.
    ''' </summary>
    Dim svcountry As String
    Dim svzipcode As String
    Dim svstate As String
    Dim svcity As String
    Dim svpobox As String
    Dim svstreet As String

    ' W
    '=====================Personal Data ==============================

    '=====================Account Data ===============================
    '-------------- git properties
    'R - indicates property is meant to be read or written,
    ' and displayed in the GUI.
    'S - indicates property is meant to be set,
    ' but because none of the items with S are displayed in 
    ' the GUI. They are only used in the SetInfo and changed to 
    'private variables

    Dim svLoginName As String
    ''' <summary>
    ''' svLoginSuffix sits beside svLoginName, so a logon name is kept as a name part and a suffix
    ''' part.
    ''' </summary>
    Dim svLoginSuffix As String
    Dim uLoginNamePreWin2000 As String
    Dim svSamAccountName As String
    ''' <summary>
    ''' Dim x(21) sets the upper bound at 21, so each hours array has 22 bytes (indices 0 to 21).
    ''' </summary>
    Dim LoginHours(21) As Byte
    Dim sVLoginHours(21) As Byte
    Dim LoginComputers As String
    Dim svLoginComputers As String

    ''' <summary>
    ''' These flags mirror userAccountControl options (smart card, delegation, DES, preauth and
    ''' others) and start False.
    ''' </summary>
    Dim svAcctLocked As Boolean
    Dim svUserCantChangePassword As Boolean
    Dim svUserMustChangePassword As Boolean
    Dim svPasswordNeverExpires As Boolean
    Dim svStorePasswordUE As Boolean
    Dim svUserAccountDisabled As Boolean
    Dim svAccountExpires As Boolean
    Dim svSmartCardreq As Boolean
    Dim svAccounttrd As Boolean
    Dim svAccountsens As Boolean
    Dim svUseDESencrypt As Boolean
    Dim svKerbPreNOTRQ As Boolean
    ''' <summary>
    ''' svExpireChanged starts explicitly False, so an unchanged expiry state can be told apart from
    ''' a chosen one.
    ''' </summary>
    Dim svExpireChanged As Boolean = False
    Dim svexpireopt As Boolean
    Dim svexpireson As String

    '=====================Account Data ===============================

    '=================== Group Data (valid everywhere) ================
    Dim currentGroupRid As Integer
    ''' <summary>
    ''' saveGroupRid sits beside currentGroupRid, so the primary group RID shown can be compared
    ''' with the one held earlier.
    ''' </summary>
    Dim saveGroupRid As Integer

    ''' <summary>
    ''' Until assigned, these arrays are Nothing rather than empty, so reading Length or looping
    ''' over them first throws a NullReferenceException.
    ''' </summary>
    Dim CurrentGroups As String()
    Dim SavedGroups As String()

    '=================== End Group Data (valid everywhere) ============

    ' R  - indicates property is meant to be read or written,
    ' and displayed in the GUI.

    '=====================Dial in included in account properies Data ==

    Dim svrbconnect As Boolean
    ''' <summary>
    ''' Booleans for the dial-in connection and local-path choices; both start False.
    ''' </summary>
    Dim svlocalpath As Boolean

    '=====================DialIn Data =================================

    '=================== Start   Env Data (valid everywhere) ================


    Dim logonhours(21) As Byte
    ''' <summary>
    ''' Same 22-byte size as logonhours, so the two can be compared element by element.
    ''' </summary>
    Dim SvLogonHours(21) As Byte
    Dim svProfile As String
    Dim svLgnScript As String
    Dim svHomePath As String
    Dim svHomeDrive As String
    Dim svprimaryGroup As String

    ' ========= TERMS servuces
    '-------------- git properties


    Dim tsInitialProgram As String
    '-----------
    Dim tsUserWorkingDir As String
    ''' <summary>
    ''' Starts False.
    ''' </summary>
    Dim tsInheritInitialProgram As Boolean
    '------------------

    Dim tsAllowLoginTermServer As Boolean

    ''' <summary>
    ''' Timeout settings are held as strings, not numbers, so any arithmetic needs a conversion
    ''' first.
    ''' </summary>
    Dim tsTimeoutsettingsDisconnections As String

    '------------------

    Dim tsTimeoutSettingsConnections As String
    '------------------

    Dim tsTimeoutsettingsIdle As String

    ''' <summary>
    ''' Profile path, home directory and home drive for terminal services are kept apart from
    ''' svProfile, svHomePath and svHomeDrive.
    ''' </summary>
    Dim tsProfilepath As String

    Dim tsHomedir As String

    Dim tsHomedirDR As String
    '-----------
    Dim tsRemoteHomeDir As Boolean
    ''' <summary>
    ''' These Integer settings start at 0 until they are assigned.
    ''' </summary>
    Dim tsBrokenTimeoutConnections As Integer
    Dim tsReconnectSettings As Integer
    Dim tsconnectClientDrives As Integer
    Dim tsconnectClientPrinters As Integer
    Dim svCheckVerifyID As String
    Dim svVerifyCallerid As String
    Dim tsCallbackNumber As String
    Dim tsCallBackSettings As Integer
    Dim tsDefaultClientPrinter As Integer
    Dim tsClientShadowSettings As Integer
    ''' <summary>
    ''' svtsClientShadowSettings pairs with tsClientShadowSettings in the same current/saved pattern
    ''' as the group RID fields.
    ''' </summary>
    Dim svtsClientShadowSettings As Integer


End Class
