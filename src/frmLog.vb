' Declares the state for a Windows Forms window that shows history records, split into a tree
' view, list views and a detail panel, with buttons and context menus wired through WithEvents
' fields. Named constants hold the column positions of the history list view. Form-level fields
' keep printing state, fonts, a comparer and the last selected or clicked tree node and list item,
' so that values survive between event handler calls.
#Region " Option & Import "
Option Strict Off

Imports System.Data.OleDb
Imports System.IO

#End Region

Partial Public Class frmLog
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' MyBase.New must run before InitializeComponent, because the designer code creates the
    ''' controls and adds them to the already-built base form.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' The components container is released only when disposing is True and it exists. It stays
    ''' Nothing if the designer added no components. The base call comes last so the form's own
    ''' handle and controls are torn down after the container.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Declaring these as WithEvents lets handlers elsewhere in the class attach through Handles
    ''' clauses; the designer code assigns the instances.
    ''' </summary>
    Friend WithEvents tvwHistory As System.Windows.Forms.TreeView
    Friend WithEvents ilsHistory As System.Windows.Forms.ImageList
    Friend WithEvents lvwHistory As System.Windows.Forms.ListView
    Friend WithEvents pnlLeft As System.Windows.Forms.Panel
    Friend WithEvents pnlRight As System.Windows.Forms.Panel
    Friend WithEvents pnlBase As System.Windows.Forms.Panel
    Friend WithEvents pnlDetail As System.Windows.Forms.Panel
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnPrint As System.Windows.Forms.Button
    Friend WithEvents btnClipBoard As System.Windows.Forms.Button
    Friend WithEvents pnlButton As System.Windows.Forms.Panel
    Friend WithEvents splListDetail As System.Windows.Forms.Splitter
    Friend WithEvents splLeftRight As System.Windows.Forms.Splitter
    Friend WithEvents lvwPrint As System.Windows.Forms.ListView
    ''' <summary>
    ''' Column headers whose order in their list view sets the order of the printed and displayed
    ''' columns.
    ''' </summary>
    Friend WithEvents chdSerialNo As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdModel As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdDate As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdJudge As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdCh2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdCh1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdCh4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdCh3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdCh6 As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdCh5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents btnReport As System.Windows.Forms.Button
    Friend WithEvents mnuTree As System.Windows.Forms.ContextMenu
    Friend WithEvents mnuList As System.Windows.Forms.ContextMenu
    Friend WithEvents mniDeleteList As System.Windows.Forms.MenuItem
    Friend WithEvents mniDeleteTree As System.Windows.Forms.MenuItem
    Friend WithEvents btnPrintDetail As System.Windows.Forms.Button
    Friend WithEvents lvwDetail As System.Windows.Forms.ListView
    Friend WithEvents lblSerialNo As System.Windows.Forms.Label
    Friend WithEvents lblDate As System.Windows.Forms.Label
    Friend WithEvents txtSerialNo As System.Windows.Forms.TextBox
    Friend WithEvents txtDate As System.Windows.Forms.TextBox
    Friend WithEvents chdSno As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdMdl As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdDt As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdJdg As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvwPrintTest As System.Windows.Forms.ListView
    Friend WithEvents btnImport As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents pnlCondition As System.Windows.Forms.Panel
    Friend WithEvents grpBase As System.Windows.Forms.GroupBox
    Friend WithEvents rdbType As System.Windows.Forms.RadioButton
    Friend WithEvents rdbDate As System.Windows.Forms.RadioButton
    Friend WithEvents chkSerialNo As System.Windows.Forms.CheckBox
    Friend WithEvents chkStationID As System.Windows.Forms.CheckBox
    Friend WithEvents chkUserID As System.Windows.Forms.CheckBox
    Friend WithEvents txtStationID As System.Windows.Forms.TextBox
    Friend WithEvents lblStationID As System.Windows.Forms.Label
    Friend WithEvents txtUserID As System.Windows.Forms.TextBox
    Friend WithEvents lblUserID As System.Windows.Forms.Label
    Friend WithEvents chdStationID As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdUserID As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdUID As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdSID As System.Windows.Forms.ColumnHeader
    Friend WithEvents mniChangePasswordList As System.Windows.Forms.MenuItem
    Friend WithEvents chdItem As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdBumpItem As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdBumpCh1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdBumpCh2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdBumpCh3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdBumpCh4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdBumpCh5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdBumpCh6 As System.Windows.Forms.ColumnHeader
    Friend WithEvents mniChangePasswordTree As System.Windows.Forms.MenuItem
#End Region

#Region " Private Const "

    '////// History情報リストビューカラムインデックス定数 //////
    Private Const LVM_HISTORY_NO_COL As Integer = 0          'No.
    ''' <summary>
    ''' These are zero-based column indexes that follow the No. column at 0. Code that reads
    ''' SubItems by these values depends on them matching the column order of the history list view.
    ''' For example, SubItems(6) is the judge column and SubItems(7) the ID.
    ''' </summary>
    Private Const LVM_HISTORY_SERIAL_NO_COL As Integer = 1    'シリアルNo.
    Private Const LVM_HISTORY_STATION_ID_COL As Integer = 2   '端末ＩＤ.
    Private Const LVM_HISTORY_USER_ID_COL As Integer = 3      'ユーザーID
    Private Const LVM_HISTORY_MODEL_COL As Integer = 4       '機種.
    Private Const LVM_HISTORY_LOGDATE_COL As Integer = 5      '日時.
    Private Const LVM_HISTORY_JUDGE_COL As Integer = 6       '判定.
    Private Const LVM_HISTORY_ID_COL As Integer = 7          'ID

#End Region

#Region " Private variable "

    ''' <summary>
    ''' Kept as a field so the same reader position carries over from one call to the next while
    ''' printing proceeds.
    ''' </summary>
    Private m_SRforPrint As StreamReader 'Printするためのストリームリーダー

    ''' <summary>
    ''' The current page counter is a field so its value persists across calls during one print run,
    ''' alongside the total page count.
    ''' </summary>
    Private m_CountPage As Integer    '現在のページカウント
    Private m_TotalPage As Integer    'トータルページ数

    ''' <summary>
    ''' Header text starts empty rather than Nothing, so string concatenation on it cannot fail
    ''' before it is set.
    ''' </summary>
    Private m_HeaderTitle As String = ""    '見出し文字列
    Private m_HeaderDateTime As String = ""    '表示開始〜終息時間文字列

    Private m_LogColName As String = ""
    Private m_LogColNameTest As String = ""
    ''' <summary>
    ''' An array of PrintAttr entries, left unallocated until assigned.
    ''' </summary>
    Private m_PrintAttr() As PrintAttr
    Private m_LogType As String

    ''' <summary>
    ''' A 7-point regular font in the system menu font's family, created once per form instance when
    ''' the field initializer runs.
    ''' </summary>
    Private m_fntCalTest As System.Drawing.Font = New System.Drawing.Font(System.Windows.Forms.SystemInformation.MenuFont.Name, 7, System.Drawing.FontStyle.Regular)

    ''' <summary>
    ''' A point size stored as Single to match the Font constructor's size parameter.
    ''' </summary>
    Private m_fntNormalSize As Single = 9

    ''' <summary>
    ''' Defaults to True, so the flag starts set for every new form instance.
    ''' </summary>
    Private m_DoNotExec As Boolean = True   '呼び出し元をクリック不能にするか？

    ''' <summary>
    ''' Stored as Short, so any index assigned to it must fit that range.
    ''' </summary>
    Private m_lastSelectedIndex As Short
    Private m_lastSelectedListItem As ListViewItem
    Private m_lastClickListItem As ListViewItem
    Private m_lastSelectedTree As TreeNode
    Private m_lastClickTreeNode As TreeNode

    ''' <summary>
    ''' One comparer instance per form, created with the form, so sort state kept in it is shared by
    ''' every use within this window.
    ''' </summary>
    Private m_Comp As New SMUSBVIEW.General.Comparer

#End Region
End Class
