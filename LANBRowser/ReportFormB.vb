' Declares the state of a report window form and its designer controls: list views, a status bar,
' a main menu, a context menu, a toolbar, file and print dialogs. Two print documents, a page
' settings reference, a column sorter, report identity strings and several status flags sit
' alongside them as private fields. The constructor builds the controls first and then calls
' GetPassedData, so that call runs against a fully created form.
Imports System.Data.SqlClient
Imports Microsoft.Win32
Imports System.Drawing.Printing
Imports System.Windows.Forms

Partial Public Class ReportFormB
    Inherits System.Windows.Forms.Form

    Private WithEvents frs As FrmRunCmdResp
    Private WithEvents cmdrun As clsRunCmd2
    ''' <summary>
    ''' pdoc and hdoc are created when the field is initialized, so both exist before the
    ''' constructor body runs, and WithEvents lets Handles clauses in this class receive their
    ''' printing events.
    ''' </summary>
    Private WithEvents pdoc As New System.Drawing.Printing.PrintDocument
    Private WithEvents hdoc As New System.Drawing.Printing.PrintDocument
    Private WithEvents PropsDLG As ShowFilePropsDLG
    Private WithEvents db As swClass
    Private WithEvents UserChanges As Users_FromFrmMods

    ''' <summary>
    ''' These fields start at their declared values for each new form: font size 8 points,
    ''' horizontal printing, and the Initialized, Resubmitting, Done and Cancelled flags all False.
    ''' </summary>
    Private NumberOfCols As Integer
    Private FontSize2 As Single = 8.0F
    Private zDoc As System.Drawing.Printing.PageSettings
    Private PrintVertically As Boolean = False
    Private LVwColumnsorter As ListViewColumnSorter
    Private MyReportID As Integer
    Private Initialized As Boolean = False
    Private fr As frmResponse
    Private Resubmitting As Boolean = False
    Private ReportType As String = ""
    Private ReportFile As String = ""
    Private ReportFormat As String = ""
    Private Done As Boolean = False
    Private Cancelled As Boolean = False
    Private spause As Integer = 400
    Private SearchParms As GLobals.SearchParameters

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' InitializeComponent must run before GetPassedData, because a call that touches a control
    ''' before it is created would hit a null reference.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()


        'Add any initialization after the InitializeComponent() call

        GetPassedData()

    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Managed components are released only on an explicit Dispose call, not during
        ' finalization; components can be Nothing when the designer added no container-owned
        ' components.
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' The base form is always disposed, whichever path ran above.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Friend WithEvents lets Handles clauses in this class bind to these controls' events while
    ''' keeping them reachable from other code in the same assembly.
    ''' </summary>
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents StatusBar1 As System.Windows.Forms.StatusBar
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem6 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem7 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem9 As System.Windows.Forms.MenuItem
    Friend WithEvents ListView2 As System.Windows.Forms.ListView
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents PrintPreviewDialog1 As System.Windows.Forms.PrintPreviewDialog
    Friend WithEvents PrintDialog1 As System.Windows.Forms.PrintDialog
    Friend WithEvents PageSetupDialog1 As System.Windows.Forms.PageSetupDialog
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents MenuItem11 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem12 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem13 As System.Windows.Forms.MenuItem
    Friend WithEvents TB As System.Windows.Forms.ToolBar
    Friend WithEvents lbRefresh As System.Windows.Forms.MenuItem
    Friend WithEvents Panel1 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents Panel2 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents ToolsMenu As System.Windows.Forms.ContextMenu
    Friend WithEvents Actions_Top As System.Windows.Forms.MenuItem
#End Region
    Friend WithEvents mnSelectColumns_View As System.Windows.Forms.MenuItem
#Region "Controls"
    ''' <summary>
    ''' The toolbar buttons are separate fields so a ButtonClick handler on TB can tell which button
    ''' was pressed by comparing references.
    ''' </summary>
    Friend WithEvents tbSave As System.Windows.Forms.ToolBarButton
#End Region
    Friend WithEvents tbfuldetail As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbdetail As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbPageSetup As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbprintpreview As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbprint As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbExit As System.Windows.Forms.ToolBarButton
    Friend WithEvents saveopts_file As System.Windows.Forms.MenuItem
    Friend WithEvents mytools_main As System.Windows.Forms.MenuItem
    Friend WithEvents mgmytools As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem8 As System.Windows.Forms.MenuItem
End Class
