' A Windows Forms user control that shows a grid of address, phone and internet entries, with an
' edit panel, a filter context menu and add, modify and delete commands. Both constructors run
' InitializeComponent first and then decide which SqlConnection the data adapter uses. After that
' they take the CurrencyManager for AvailDV, which tracks the current row in that view. Regex
' constants give the accepted formats for phone prefixes, phone numbers, e-mail addresses and web
' addresses. Private fields hold the grid colours, the foreign-key link, the city and country
' table names and the edit state.
Imports System.Data.SqlClient
Imports C1.Win.C1List
Imports C1.Win.C1Command

Partial Public NotInheritable Class AvailGrid
    Inherits System.Windows.Forms.UserControl

    Friend WithEvents SaveBTN As System.Windows.Forms.Button
    Friend WithEvents CancelBTN As System.Windows.Forms.Button
    Friend WithEvents AddNew_Command As C1.Win.C1Command.C1Command
    Friend WithEvents Modify_Command As C1.Win.C1Command.C1Command
    Friend WithEvents _ImageList As System.Windows.Forms.ImageList
    Friend WithEvents City As System.Windows.Forms.Label
    Friend WithEvents Address As System.Windows.Forms.Label
    Friend WithEvents AvailAddress As System.Windows.Forms.TextBox
    Friend WithEvents AvailType As System.Windows.Forms.ComboBox
    Friend WithEvents oEditPNL As System.Windows.Forms.GroupBox
    Friend WithEvents Country As System.Windows.Forms.Label
    Friend WithEvents Prefix As System.Windows.Forms.Label
    Friend WithEvents Number As System.Windows.Forms.Label
    Friend WithEvents AvailPrefix As System.Windows.Forms.TextBox
    Friend WithEvents AvailNumber As System.Windows.Forms.TextBox
    Friend WithEvents Mail As System.Windows.Forms.Label
    Friend WithEvents AvailDV As System.Data.DataView
    Friend WithEvents AvailInternet As System.Windows.Forms.TextBox
    Friend WithEvents _FilterMenu As C1.Win.C1Command.C1ContextMenu
    Friend WithEvents Delete_Command As C1.Win.C1Command.C1Command
    Friend WithEvents BaseDataSet As BaseDataSet
    Friend WithEvents AvailViewDV As System.Data.DataView
    Friend WithEvents _ToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents _SqlConnection As System.Data.SqlClient.SqlConnection
    Friend WithEvents _DataGrid As System.Windows.Forms.DataGrid
    Friend WithEvents Address_MenuItem As C1.Win.C1Command.C1CommandLink
    Friend WithEvents Phone_MenuItem As C1.Win.C1Command.C1CommandLink
    Friend WithEvents Internet_MenuItem As C1.Win.C1Command.C1CommandLink
    Friend WithEvents All_MenuItem As C1.Win.C1Command.C1CommandLink
    Friend WithEvents Address_Command As C1.Win.C1Command.C1Command
    Friend WithEvents Phone_Command As C1.Win.C1Command.C1Command
    Friend WithEvents _C1CommandHolder As C1.Win.C1Command.C1CommandHolder
    Friend WithEvents _ErrorProvider As System.Windows.Forms.ErrorProvider
    Friend WithEvents Internet_Command As C1.Win.C1Command.C1Command
    Friend WithEvents All_Command As C1.Win.C1Command.C1Command
    Friend WithEvents AvailPNL As System.Windows.Forms.Panel

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Builds its own connection from Globals.ConnectionString. The adapter's commands keep the
    ''' designer-created connection object, so only its connection string changes here.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        _SqlConnection.ConnectionString = Globals.ConnectionString
        ' Must follow InitializeComponent because AvailDV only exists after that call.
        _CurrencyManager = Me.BindingContext(AvailDV)
    End Sub
    ''' <summary>
    ''' Shares a connection the caller supplies, so this control and the caller work on one
    ''' SqlConnection object.
    ''' </summary>
    Public Sub New(ByVal connection As SqlConnection)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        _SqlConnection = connection
        ' The adapter's commands got the designer's connection inside InitializeComponent, so
        ' replacing the field alone would not redirect them.
        _SqlDataAdapter.SelectCommand.Connection = connection
        _SqlDataAdapter.InsertCommand.Connection = connection
        _SqlDataAdapter.UpdateCommand.Connection = connection
        _SqlDataAdapter.DeleteCommand.Connection = connection
        ' As in the other constructor, this lookup needs AvailDV to be created first.
        _CurrencyManager = Me.BindingContext(AvailDV)
    End Sub

    'UserControl overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' When disposing is False the call comes from finalization, and the designer components
        ' are left alone.
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    ''' <summary>
    ''' A leading plus, one to three digits, a single space, then one to five digits. For example
    ''' "+36 1" matches, but "36 1" and "+36  1" do not.
    ''' </summary>
    Const PHONE_PREFIX_REGEX As String = "^\+[0-9]{1,3} [0-9]{1,5}$"
    ''' <summary>
    ''' At least two characters starting with a digit, then digits or hyphens, an optional slash and
    ''' up to four trailing digits. For example "123-4567/12" matches.
    ''' </summary>
    Const PHONE_NUMBER_REGEX As String = "^[0-9][0-9\-]+/?[0-9]{0,4}$"
    ''' <summary>
    ''' The character classes list only lowercase letters. A single @ splits the local part from one
    ''' or more dot-terminated labels and a final alphabetic label.
    ''' </summary>
    Const INTERNET_EMAIL_REGEX As String = "^([a-z0-9_\.\-]+)\@(([a-z0-9\-]+\.)+)([a-z]+)$"
    Const INTERNET_WEB_REGEX As String = "^http://[a-z0-9_\-]+(\.[a-z0-9_\-]+)*$"

    ''' <summary>
    ''' The control starts read-only until this flag is cleared.
    ''' </summary>
    Private _ReadOnly As Boolean = True

    Private _CurrencyManager As System.Windows.Forms.CurrencyManager
    Private _ParentDataForm As DataForm
    ''' <summary>
    ''' The edit mode is kept as a string and starts as "Browse".
    ''' </summary>
    Private AvailState As String = "Browse"

    ''' <summary>
    ''' These colour fields have no As clause, so they are declared as Object.
    ''' </summary>
    Private _AlternatingBackColor = Color.FromArgb(255, 255, 255)
    Private _BackColor = Color.FromArgb(255, 255, 225)
    Private _ForeColor = Color.Black
    Private _GridLineColor = SystemColors.Control
    Private _HeaderBackColor = SystemColors.Control
    Private _HeaderForeColor = SystemColors.ControlText
    Private _LinkColor = Color.FromArgb(51, 94, 168)
    Private _SelectionBackColor = Color.FromArgb(51, 94, 168)
    Private _SelectionForeColor = Color.FromArgb(255, 255, 225)

    Private _ForeignTable As String = ""
    Private _ForeignId As Integer = 0
    Private _CityHUN_TableName As DataTable = Nothing
    Private _PostCode_Column As String = ""
    Private _City_Column As String = ""
    Private _AvailGridType As Enums.AvailGridType = Enums.AvailGridType.Personal
    Private _CountryTable As String = ""
    ''' <summary>
    ''' Unlike the country table, which starts empty, the city table name has a default.
    ''' </summary>
    Private _CityTable As String = "istCity"

    ''' <summary>
    ''' Both key-press flags start False.
    ''' </summary>
    Private _PostCodeKeyPress As Boolean = False
    Private _CityKeyPress As Boolean = False
    ''' <summary>
    ''' Starts at -1 rather than 0.
    ''' </summary>
    Private CountryIDValue As Integer = -1

End Class
