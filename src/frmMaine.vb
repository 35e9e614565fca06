' Main window of the program, holding its toolbar, status bar, hardware tree and list view, tab
' pages and menus, plus a shared default instance that other code reaches through
' frmMaine.DefInstance. The DefInstance getter raises m_InitializingDefInstance before building
' the form, so the constructor stores the new form as the default; the constructor also takes that
' slot when its type holds the program's entry point. IgnoreClicks is raised around the designer
' setup so that event handlers can tell control changes made in code from real user clicks. The
' SnapshotMode flag, the node keys and the image index constants are shared state for the tree and
' device handling in the rest of the class.
Partial Public Class frmMaine
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
    Public Sub New()
        MyBase.New()
        ' A disposed default is not Nothing, so the constructor leaves it in place; only the
        ' DefInstance getter replaces a disposed instance.
        If m_vb6FormDefInstance Is Nothing Then
            If m_InitializingDefInstance Then
                m_vb6FormDefInstance = Me
            Else
                Try
                    ' When this form is the startup form, it becomes the default so DefInstance
                    ' returns the window already shown instead of building a second one;
                    ' EntryPoint is Nothing for an assembly with no entry point, and the resulting
                    ' exception is swallowed, leaving the default unset.
                    If System.Reflection.Assembly.GetExecutingAssembly.EntryPoint.DeclaringType Is Me.GetType Then
                        m_vb6FormDefInstance = Me
                    End If
                Catch
                End Try
            End If
        End If

        ' Set before the designer setup and cleared after it, so handlers fired while controls get
        ' their first values can skip their work.
        IgnoreClicks = True
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        IgnoreClicks = False
    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' Disposing is False when called from the finalizer, where the component container must
        ' not be touched; the base form is disposed in both cases.
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Private Shared m_vb6FormDefInstance As frmMaine
    Private Shared m_InitializingDefInstance As Boolean

    ''' <summary>
    ''' The shared default instance; a new one is built when none exists or the last was disposed.
    ''' </summary>
    Public Shared ReadOnly Property DefInstance() As frmMaine
        Get
            ' A closed form is disposed, so the first DefInstance call after closing builds a
            ' fresh form rather than returning the dead one.
            If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
                ' Tells the constructor to register the new form as default whatever the entry
                ' point check would say; cleared right after so a later direct construction does
                ' not take the slot on this path.
                m_InitializingDefInstance = True
                m_vb6FormDefInstance = New frmMaine()
                m_InitializingDefInstance = False
            End If
            DefInstance = m_vb6FormDefInstance
        End Get
    End Property

    Public WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents tbToolbar As System.Windows.Forms.ToolBar
    Friend WithEvents sbStatusBar As System.Windows.Forms.StatusBar
    Friend WithEvents treeHW As System.Windows.Forms.TreeView
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents ToolbarImages As System.Windows.Forms.ImageList
    Friend WithEvents NodeImages As System.Windows.Forms.ImageList
    Friend WithEvents sbPanelMain As System.Windows.Forms.StatusBarPanel
    Friend WithEvents tbButtonNetworks As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbButtonScan As System.Windows.Forms.ToolBarButton
    Friend WithEvents PanelWork As System.Windows.Forms.Panel
    Friend WithEvents listHW As System.Windows.Forms.ListView
    Friend WithEvents MainTabControl As NortavioTabControlEx.NortavioTabControlEx
    Friend WithEvents TabChannels As System.Windows.Forms.TabPage
    Friend WithEvents tbButtonUpdate As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbSeparator1 As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbSeparator2 As System.Windows.Forms.ToolBarButton
    Friend WithEvents mnuFileBar1 As System.Windows.Forms.MenuItem
    Friend WithEvents TabInputs As System.Windows.Forms.TabPage
    Friend WithEvents TabRelays As System.Windows.Forms.TabPage
    Friend WithEvents mnuFileBar2 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuBoxContextAssignIP As System.Windows.Forms.MenuItem
    Friend WithEvents mnuBoxContextBar2 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuClearFileCache As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAssignNames As System.Windows.Forms.MenuItem
    Friend WithEvents mnuProgramming As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAssignDialCodes As System.Windows.Forms.MenuItem
    Friend WithEvents mnuBoxContextRemoveIgnore As System.Windows.Forms.MenuItem
    Friend WithEvents mnuRemoveIgnore As System.Windows.Forms.MenuItem
    Friend WithEvents mnuIgnoreList As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileBar3 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuScanMissing As System.Windows.Forms.MenuItem
    Friend WithEvents mnuScanAll As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSaveSnapshot As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileBar4 As System.Windows.Forms.MenuItem
    Friend WithEvents SFD1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents sbPanelMsg As System.Windows.Forms.StatusBarPanel
    Friend WithEvents mnuLoadSnapshot As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAddSampleDevices As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSendMonitor As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSnapshotMode As System.Windows.Forms.MenuItem
    Friend WithEvents TimerStartup As System.Windows.Forms.Timer
    Friend WithEvents mnuStartup As System.Windows.Forms.MenuItem
    Friend WithEvents tbButtonRelayGroups As System.Windows.Forms.ToolBarButton
    Friend WithEvents mnuFileBar5 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuRelayGroups As System.Windows.Forms.MenuItem
#End Region

#Region "Declarations"
#Region "Global Variables and Constants"
    ''' <summary>
    ''' Image indexes 0 to 15, one per kind of tree or list node; each must match the position of
    ''' its image in the image list it is used with.
    ''' </summary>
    Private Const NetImg As Integer = 0
    Private Const PageImg As Integer = 1
    Private Const StnImg As Integer = 2
    Private Const TrunkImg As Integer = 3
    Private Const BoxImg As Integer = 4
    Private Const BoxFadedImg As Integer = 5
    Private Const BoxRedImg As Integer = 6
    Private Const BoxBlueImg As Integer = 7
    Private Const BoxGreenImg As Integer = 8
    Private Const BoxYellowImg As Integer = 9
    Private Const OWSpkrImg As Integer = 10
    Private Const TBSpkrImg As Integer = 11
    Private Const TieLineImg As Integer = 12
    Private Const IOUnitImg As Integer = 13
    Private Const ServerImg As Integer = 14
    Private Const AsteriskImg As Integer = 15

    Private CurrNodeKey As String
    Private ExpandedNodes As String

    Private IgnoreClicks As Boolean ' ignore control clicks and selects if True. Use True to prevent event recursion from menu captions as toolstrip button text, etc.
    Private UpdatePossible As Boolean
    Private UpdateRequired As Boolean
    Private ResetRequired As Boolean

    Private CurrentForm As Form 'Parent form of code module being clicked

    ''' <summary>
    ''' Setting the property only stores the flag and starts or stops nothing, so any code that
    ''' touches devices must read it itself.
    ''' </summary>
    Private m_SnapshotMode As Boolean = False 'disable all remote device connections and IO if True

    ''' <summary>
    ''' True while a snapshot is loaded: no remote device connection or IO is made.
    ''' </summary>
    Public Property SnapshotMode() As Boolean
        Get
            Return m_SnapshotMode
        End Get
        Set(ByVal Value As Boolean)
            m_SnapshotMode = Value
        End Set
    End Property

    'Temp table for HW Tree and ListView
    Private tempHT As Hashtable

    Private htForTree As Hashtable
#End Region
#End Region

End Class
