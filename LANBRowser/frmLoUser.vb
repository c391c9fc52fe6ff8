' Declares a partial Windows Forms dialog for one user account. Its tab control has General,
' Profile and Dial-in pages holding check boxes, name and description boxes, and profile and
' home-folder paths. The constructor builds the controls first and only then calls DoTermServs.
' Private fields hold String, Boolean and Integer setting values apart from the controls, and
' constants give account-flag bit masks. Option Strict Off permits late binding and implicit
' narrowing conversions.
Option Strict Off
Partial Public Class frmLoUser
    Inherits System.Windows.Forms.Form
    Dim emptystring As String = ""
#Region " Windows Form Designer generated code "

    Public Sub New()
        ' The Form base must exist before InitializeComponent adds child controls, and DoTermServs
        ' comes after it, so any control it touches is already created.
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        DoTermServs()

    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Child components are released only on an explicit Dispose, where disposing is True; on
        ' the finalizer path they may already be collected, so only the base cleanup runs.
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents tpGeneral As System.Windows.Forms.TabPage
    Friend WithEvents lbLastfailedlogin As System.Windows.Forms.Label
    Friend WithEvents lblastlogoff As System.Windows.Forms.Label
    Friend WithEvents lbLastLogin As System.Windows.Forms.Label
    Friend WithEvents lbAccount As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents cbdisabled As System.Windows.Forms.CheckBox
    Friend WithEvents cblocked As System.Windows.Forms.CheckBox
    Friend WithEvents cbpwnoexpire As System.Windows.Forms.CheckBox
    Friend WithEvents cbUserCantChangePassword As System.Windows.Forms.CheckBox
    Friend WithEvents cbUserMustchangepwd As System.Windows.Forms.CheckBox
    Friend WithEvents tbdescription As System.Windows.Forms.TextBox
    Friend WithEvents tbfullname As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents tpProfile As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents cbhdd As System.Windows.Forms.ComboBox
    Friend WithEvents Label22 As System.Windows.Forms.Label
    ''' <summary>
    ''' cbconnect is a TextBox despite its prefix; the combo box on this page is cbhdd.
    ''' </summary>
    Friend WithEvents cbconnect As System.Windows.Forms.TextBox
    Friend WithEvents rbconnect As System.Windows.Forms.RadioButton
    Friend WithEvents tblocalpath As System.Windows.Forms.TextBox
    Friend WithEvents cblocalpath As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents tbloginscript As System.Windows.Forms.TextBox
    Friend WithEvents tbprofilepath As System.Windows.Forms.TextBox
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents tpDialin As System.Windows.Forms.TabPage
#End Region
#Region " Old User Vars"
    ''' <summary>
    ''' Each field starts at its type default until assigned: Nothing for String, False for Boolean
    ''' and 0 for Integer, so a read before assignment yields that default rather than an error.
    ''' </summary>
    Dim svFullname As String
    Dim svDescription As String
    Dim DialOutAccess1 As Integer
    Dim dialoutaccess2 As Integer
    Dim DialoutNumber As String
    Dim UMCP As Boolean
    Dim UCCP As Boolean
    Dim UPNE As Boolean
    Dim UADIS As Boolean
    Dim UALOCKEDOUT As Boolean
    Dim svrbconnect As Boolean
    Dim svlocalpath As Boolean
    Dim svProfile As String
    Dim svLgnScript As String
    Dim svHomePath As String
    Dim svHomeDrive As String

        ''' <summary>
        ''' The ts-prefixed fields follow the same default rule, and the Integer ones start at 0.
        ''' </summary>
        Dim tsInitialProgram As String
        Dim tsUserWorkingDir As String
        Dim tsInheritInitialProgram As Boolean
        Dim tsAllowLoginTermServer As Boolean
        Dim tsTimeoutsettingsDisconnections As String
        Dim tsTimeoutSettingsConnections As String
        Dim tsTimeoutsettingsIdle As String
        Dim tsProfilepath As String
        Dim tsHomedir As String
        Dim tsHomedirDR As String
        Dim tsRemoteHomeDir As Boolean
        Dim tsBrokenTimeoutConnections As Integer
        Dim tsReconnectSettings As Integer
        Dim tsconnectClientDrives As Integer
        Dim tsconnectClientPrinters As Integer
        Dim tsCallbackNumber As String
        Dim tsCallBackSettings As Integer
        Dim tsDefaultClientPrinter As Integer
        Dim tsClientShadowSettings As Integer

    Dim UserToModify As String
#End Region

    Private Const PASSWORD_GUID As String = "{ab721a53-1e2f-11d0-9819-00aa0040529b}"
    ''' <summary>
    ''' ADSI user-flag masks, each a single bit: 2 is bit 1, &amp;H800000 (8388608) is bit 23 and
    ''' &amp;H1000000 (16777216) is bit 24. A flags value v has one set when (v And mask) &lt;&gt;
    ''' 0, and Or-ing a mask sets it without touching the others.
    ''' </summary>
    Private Const ADS_UF_ACCOUNTDISABLE = 2
    Private Const ADS_UF_PASSWORD_EXPIRED = &H800000
    Private Const ADS_UF_TRUSTED_TO_AUTHENTICATE_FOR_DELEGATION = &H1000000


End Class
