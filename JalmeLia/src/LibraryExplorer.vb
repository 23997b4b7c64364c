' Declares the state of a Windows Forms user control that browses a symbol library inside AutoCAD.
' The state covers toolbar buttons for folder, symbol and port actions, the active document it
' listens to, library paths, search tables and selection fields. Many fields are Shared, so all
' instances of the control, and all code in the class, read and write one copy of the library
' paths, selected symbol and model codes, insertion settings and port position maps. Three Shared
' events let outside code react to linked-symbol and edit-mode actions without holding an
' instance. Two user32 declarations give direct access to window messages and keyboard focus.
Imports Autodesk.AutoCAD.Windows
Imports System.Windows.Forms
Imports System.Drawing
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput

Imports VestLocalization
Imports VESTDataGridViewAutoFilter
Imports HyDraw = HyDrawCAD2021_Utility
Imports System.Data.OleDb
Imports HyDrawControls
Imports System.ComponentModel
Imports HyDrawCAD_DataInterface
Imports HyDrawCAD_Settings
Imports MetroFramework
Imports JalmeLia.VESTCheckComboBox

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class LibraryExplorer
    Inherits System.Windows.Forms.UserControl

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Each button is declared WithEvents, so any method with a Handles clause on it is wired up
    ''' automatically, including when a new button object is assigned.
    ''' </summary>
    Private WithEvents Btn_AddNewFolder_Component As System.Windows.Forms.ToolStripButton
    Private WithEvents Btn_RenameFolder_Component As System.Windows.Forms.ToolStripButton
    Private WithEvents Btn_DeleteFolder_Component As System.Windows.Forms.ToolStripButton
    Private WithEvents Btn_BuildNewSymbol_Component As System.Windows.Forms.ToolStripButton
    Private WithEvents Btn_EditSymbol_Component As System.Windows.Forms.ToolStripButton
    Private WithEvents Btn_DeleteSymbol_Component As System.Windows.Forms.ToolStripButton
    Private WithEvents Btn_AddPort As System.Windows.Forms.ToolStripButton
    Private WithEvents Btn_BuildNewPort As System.Windows.Forms.ToolStripButton
    Private WithEvents Btn_EditPort As System.Windows.Forms.ToolStripButton
    Private WithEvents Btn_DeletePort As System.Windows.Forms.ToolStripButton

    ''' <summary>
    ''' WithEvents on the document means reassigning this field detaches handlers from the old
    ''' document and attaches them to the new one, so Handles clauses always follow the current
    ''' assignment.
    ''' </summary>
    Private WithEvents oActiveDocument As Document

    ''' <summary>
    ''' Public and Shared: any code can read or change the library path, and the change is seen by
    ''' every instance at once.
    ''' </summary>
    Public Shared symbolLibPath As String
    Private Shared SubSystemLibPath As String
    Private Shared DrawingSettings As HyDrawCAD2021_Utility.Settings
    Private oUtility As HyDrawCAD2021_Utility.CUtility
    Private Shared HyDrawLicenceSerialNo As String
    Private Shared oSymbolProperty As HyDrawCAD_InsertSymbol.SymbolProperty
    Private Shared oPortSizeList As CPortSizeList
    Private Shared SelectedSymbolName As String
    Private Shared ExternalPortSymbolName As String
    ''' <summary>
    ''' Together with the point below, this is shared insertion state: a change made by one instance
    ''' affects the next insertion done by any instance.
    ''' </summary>
    Private Shared AskForSymbolInsertionPoint As Boolean
    Private Shared SymbolInsertionPoint As Point3d
    Private MsgCaption As String
    Private Shared SelectedModelCode As String
    Private Shared SelectedSubSystemModelCode As String
    Private Shared SelectedLibraryName As String
    Private Shared ExternalPortOpPressure As String
    Private Shared ExternalPortFlow As String
    Private ClearingPortData As Boolean
    Private Applicationid As Integer
    Private oApplication As String
    Private oCNodeData As CNodeData
    Private Isdatagridpopulate As Boolean
    Private IsdatagridpopulateSubSys As Boolean
    Private Const PIVal As Double = 3.14159265358979
    Private LibraryName As String
    Private rowsDisplay As Integer
    Private BaseSearchDataTable As System.Data.DataTable
    Private SubSysSearchDataTable As System.Data.DataTable
    Private StartingRows As Integer
    Private isLoad As Boolean
    Private OnlineDataUserValidated As Boolean
    Private ValidOnlineDataUser As Boolean
    Private OnlineComponentTypes As System.Data.DataTable
    Private FPtMsgCaption As String
    Private SubscriptionStartDate As DateTime
    Private SubscriptionExpiryDate As DateTime
    Private DiskID As String
    Private SubscriptionExpired As Boolean
    Private IsEvalVersion As Boolean
    Private KeyPressed As System.Windows.Forms.Keys
    Private oDocsManager As DocumentCollection
    Private GaugePortParentSelected As BlockReference
    Private InsertStatusMsg As String
    Private InsertSelectedStatusMsg As String
    ''' <summary>
    ''' Pipe-delimited list of three command names, so a single string holds all of them.
    ''' </summary>
    Private Const OptionCommands As String = "HYDRAWOPTIONS|CONFIGCON|INTERNETSETTINGS"
    Private Shared resManager As VestLocalization.ResManager
    Private Shared portsPositionDict As Dictionary(Of Point3d, String)
    Private Shared portsPositionList As List(Of Point3d)
    Private Shared polyLineList As Dictionary(Of ObjectId, String)
    Private oReplacedSymbol As Boolean
    Private Shared dist As Double
    Private Shared oldPosition As Point3d
    Private HandlerAdded As Boolean
    Public Shared SymRotAngle As Double
    Private IsCompTypeTreeSearch As Boolean
    Private PortType As String
    Private SymbolsDataTable As System.Data.DataTable
    ''' <summary>
    ''' Declared without a size, so the array is Nothing until code assigns one.
    ''' </summary>
    Private CompTypeIDList() As Integer
    ''' <summary>
    ''' Created along with the instance so it is never Nothing; a VB Collection indexes from 1.
    ''' </summary>
    Private oFPTUnitCol As New Microsoft.VisualBasic.Collection
    Private ErrorinConnection As Boolean
    Private ManufacturersLoading As Boolean
    Private oComponentType As System.Data.DataTable
    Private oSubSystemType As System.Data.DataTable
    Private libMenuData As HyDrawCAD_DataInterface.SymbolLibraryData
    Private libSubsystemMenuData As HyDrawCAD_DataInterface.SymbolLibraryData
    Private IsModelCodeSearch As Boolean
    Private SearchCriteriaSettings As HyDrawCAD_Settings.SearchCriteria
    Private mvarVESTOnlineDataSettings As HyDrawCAD_DataInterface.ManufacturersSettings
    Private PopulatedPropertiesCount As Integer
    Private PopulatedPropertiesCountSubSystem As Integer
    Private gph As System.Drawing.Graphics
    Private IsLinkedSymbolPopulate As Boolean
    Private ModelFamilyTable As System.Data.DataTable
    Private FPTComponentType As System.Data.DataTable
    Private FPTComponentGroup As System.Data.DataTable
    Private LinkedSymbolTableClick As Boolean
    Private FPTComponentsFetched As Boolean
    ''' <summary>
    ''' Standard Win32 tree-view message number and extended style flag for double-buffered
    ''' painting, in the form SendMessageA expects.
    ''' </summary>
    Private Const TVM_SETEXTENDEDSTYLE As Integer = &H112C
    Private Const TVS_EX_DOUBLEBUFFER As Integer = 4

    ''' <summary>
    ''' Shared events belong to the type, so subscribers attach without an instance. A handler stays
    ''' referenced, and its object stays alive, until it is removed with RemoveHandler.
    ''' </summary>
    Public Shared Event ShowLinkedSymbolClicked As ShowLinkedSymbolClickedEventHandler
    Public Shared Event EditLinkedSymbolClicked As EditLinkedSymbolClickedEventHandler
    Public Shared Event EditMode As EditModeEventHandler

    Public Shared mvrComponentFolderID As Integer
    Public Shared mvrSubsystemFolderID As Integer
    Private DragSelectedNode As System.Windows.Forms.TreeNode
    Private BlockEditorTabID As List(Of String)
    Private SymbolEditorTabID As List(Of String)
    Private RowSelectedProgramatically As Boolean

    ''' <summary>
    ''' A Declare with no charset modifier is Ansi. The call runs the target window's handler
    ''' synchronously and returns its result.
    ''' </summary>
    Private Declare Function SendMessageA Lib "User32" (ByVal hWnd As IntPtr, ByVal m As Integer, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As IntPtr

    ''' <summary>
    ''' Gives keyboard focus to the given window and returns the handle that held focus before. It
    ''' is Public, so other classes can call it as well.
    ''' </summary>
    Public Declare Function SetFocus Lib "user32" (ByVal hwnd As IntPtr) As IntPtr
End Class
