' Lists one owner's address, phone and internet entries from the in-memory table objAvail in a
' grid, and edits one entry at a time in a panel that replaces the grid. ForeignTable and
' ForeignId feed the adapter's select parameters, and CountryTable and CityTable name the lookup
' tables, before Avail_Load fills the lookups and objAvail. The filter commands narrow AvailDV by
' avail_AvailType: 0 for addresses, 1 for phones and 2 for internet entries. Add and Modify open
' the edit panel, whose tick list maps to flag columns by position. Save validates the entry,
' writes the ticks back, ends the edit and updates the database. The Get properties search
' objAvail for entries flagged for a given use.
#Region " Imports "

Imports System.ComponentModel
Imports System.Data.SqlClient

#End Region

Partial Public NotInheritable Class AvailGrid
    Inherits System.Windows.Forms.UserControl

#Region " CustomProperties "

   ''' <summary>
   ''' Besides storing the flag, the setter disables or enables all three editing commands and swaps
   ''' the grid's context menu. The grid gets _FilterMenu when read-only and _EditMenu otherwise.
   ''' Setting False re-enables all three commands whatever their earlier state.
   ''' </summary>
   <Category("Base")> _
         Public Property [ReadOnly]() As Boolean
      Get
         Return Me._ReadOnly
      End Get
      Set(ByVal Value As Boolean)
         Me._ReadOnly = Value

         If Me._ReadOnly = True Then
            Me.AddNew_Command.Enabled = False
            Me.Modify_Command.Enabled = False
            Me.Delete_Command.Enabled = False

            Me._C1CommandHolder.SetC1ContextMenu(Me._DataGrid, Me._FilterMenu)
         Else
            Me.AddNew_Command.Enabled = True
            Me.Modify_Command.Enabled = True
            Me.Delete_Command.Enabled = True

            Me._C1CommandHolder.SetC1ContextMenu(Me._DataGrid, Me._EditMenu)
         End If
      End Set
   End Property


   <Category("Base")> _
   Public Property ForeignTable() As String
      Get
         Return Me._ForeignTable
      End Get
      Set(ByVal Value As String)
         Me._ForeignTable = Value
         Me._SqlDataAdapter.SelectCommand.Parameters("@avail_ForeignTable").Value = Value
      End Set
   End Property


   <Category("Base"), Browsable(False)> _
   Public Property ForeignId() As Integer
      Get
         Return Me._ForeignId
      End Get
      Set(ByVal Value As Integer)
         Me._ForeignId = Value
         Me._SqlDataAdapter.SelectCommand.Parameters("@avail_ForeignId").Value = Value
      End Set
   End Property


   <Category("Base"), Browsable(False)> _
      Public Property [ParentDataForm]() As DataForm
      Get
         Return Me._ParentDataForm
      End Get
      Set(ByVal Value As DataForm)
         Me._ParentDataForm = Value
      End Set
   End Property


   ''' <summary>
   ''' Besides relabelling the Contact caption, the type decides which tick lists
   ''' AvailType_SelectedIndexChanged builds and how SaveListView and LoadListView map them. A value
   ''' other than Company or Personal leaves the caption as it was.
   ''' </summary>
   <Category("Base")> _
   Public Property [AvailGridType]() As Enums.AvailGridType
      Get
         Return Me._AvailGridType
      End Get
      Set(ByVal Value As Enums.AvailGridType)
         Me._AvailGridType = Value

         Select Case Value
            Case Enums.AvailGridType.Company
               Me.Contact.Text = "Száml.név:"
            Case Enums.AvailGridType.Personal
               Me.Contact.Text = "Cégnév:"
         End Select

      End Set
   End Property


   ''' <summary>
   ''' Concatenated into the country query in Avail_Load, so it must hold a table name before the
   ''' control loads; CityTable below works the same way for the city query.
   ''' </summary>
   <Category("Base")> _
   Public Property CountryTable() As String
      Get
         Return Me._CountryTable
      End Get
      Set(ByVal Value As String)
         Me._CountryTable = Value
      End Set
   End Property


   <Category("Base")> _
   Public Property CityTable() As String
      Get
         Return Me._CityTable
      End Get
      Set(ByVal Value As String)
         Me._CityTable = Value
      End Set
   End Property

   ''' <summary>
   ''' Default indexed property. It builds a DataTable.Select filter over address rows with the
   ''' chosen flag and converts every match. For example, Post gives "avail_AvailType = 0 AND
   ''' avail_Post = 1". Unlike GetAddress, it returns Nothing rather than an empty address when
   ''' nothing matches, so callers must test for Nothing.
   ''' </summary>
   Default Public ReadOnly Property [GetAllAddress](ByVal AddressType As Avail.AddressType) As Avail.Address()
      Get
         Dim Result() As DataRow
         Dim AddrStr As String = "avail_AvailType = 0 AND "

         Select Case AddressType
            Case Avail.AddressType.Home
               AddrStr &= "avail_Home = 1"
            Case Avail.AddressType.Post
               AddrStr &= "avail_Post = 1"
            Case Avail.AddressType.Invoice
               AddrStr &= "avail_Invoice = 1"
            Case Avail.AddressType.Work
               AddrStr &= "avail_Work = 1"
         End Select

         ' Searches the rows already loaded into objAvail, not the database.
         Result = Me.BaseDataSet.objAvail.Select(AddrStr)

         If Result.Length = 0 Then Return Nothing

         Dim Addr() As Avail.Address
         Dim i As Int32

         ' Sizes the array to exactly one slot per matched row.
         ReDim Addr(Result.Length - 1)

         For i = 0 To Result.Length - 1
            ' ToString turns null text columns into empty strings without touching the row, a null
            ' country becomes 0, and avail_Contact is passed on as it is.
            Addr(i) = New Avail.Address(Result(i).Item("avail_PostCode").ToString(), _
                                      Result(i).Item("avail_City").ToString(), _
                                    Result(i).Item("avail_Address").ToString(), _
                                    CType(IIf(IsDBNull(Result(i).Item("avail_Country")), 0, Result(i).Item("avail_Country")), Int32), Result(i).Item("avail_Contact"))
         Next
         Return Addr
      End Get
   End Property

   ''' <summary>
   ''' Returns the first row matching the same filter as GetAllAddress, or an all-empty address with
   ''' country 0 when none match.
   ''' </summary>
   Public ReadOnly Property [GetAddress](ByVal AddressType As Avail.AddressType) As Avail.Address
      Get
         Dim AddrStr As String = "avail_AvailType = 0 AND "
         Select Case AddressType
            Case Avail.AddressType.Home
               AddrStr &= "avail_Home = 1"
            Case Avail.AddressType.Post
               AddrStr &= "avail_Post = 1"
            Case Avail.AddressType.Invoice
               AddrStr &= "avail_Invoice = 1"
            Case Avail.AddressType.Work
               AddrStr &= "avail_Work = 1"
         End Select

         If Me.BaseDataSet.objAvail.Select(AddrStr).Length = 0 Then Return New Avail.Address("", "", "", 0, "")


         ' The With block works on the table's own DataRow, so the four null checks below write
         ' empty strings back into objAvail and change those rows before the address is built; a
         ' null country is only read as 0, not written.
         With Me.BaseDataSet.objAvail.Select(AddrStr)(0)
            If IsDBNull(.Item("avail_PostCode")) Then .Item("avail_PostCode") = ""
            If IsDBNull(.Item("avail_City")) Then .Item("avail_City") = ""
            If IsDBNull(.Item("avail_Address")) Then .Item("avail_Address") = ""
            If IsDBNull(.Item("avail_Contact")) Then .Item("avail_Contact") = ""

            Return New Avail.Address(CType(.Item("avail_PostCode"), String), _
               CType(.Item("avail_City"), String), _
               CType(.Item("avail_Address"), String), _
               CType(IIf(IsDBNull(.Item("avail_Country")), 0, .Item("avail_Country")), Int32), .Item("avail_Contact"))
         End With
      End Get
   End Property

   ''' <summary>
   ''' The 1=0 seed lets each requested flag be appended as an OR term. Home and Invoice give
   ''' "avail_AvailType = 0 AND (1=0 OR avail_Home = 1 OR avail_Invoice = 1)". With no flag set, the
   ''' filter matches nothing and an empty address comes back.
   ''' </summary>
   Public ReadOnly Property [GetAddress](ByVal Home As Boolean, ByVal Post As Boolean, ByVal Invoice As Boolean, ByVal Work As Boolean) As Avail.Address
      Get
         Dim AddrStr As String = "avail_AvailType = 0 AND (1=0"
         If Home = True Then AddrStr &= " OR avail_Home = 1"
         If Post = True Then AddrStr &= " OR avail_Post = 1"
         If Invoice = True Then AddrStr &= " OR avail_Invoice = 1"
         If Work = True Then AddrStr &= " OR avail_Work = 1"

         AddrStr &= ")"

         If Me.BaseDataSet.objAvail.Select(AddrStr).Length = 0 Then _
            Return New Avail.Address("", "", "", 0, "")

         ' Only the first match is returned. Here ToString reads null text columns as empty
         ' strings without changing the row.
         With Me.BaseDataSet.objAvail.Select(AddrStr)(0)
            Return New Avail.Address(.Item("avail_PostCode").ToString(), _
               .Item("avail_City").ToString(), _
               .Item("avail_Address").ToString(), _
               CType(IIf(IsDBNull(.Item("avail_Country")), 0, .Item("avail_Country")), Int32), .Item("avail_Contact"))
         End With
      End Get
   End Property

   ''' <summary>
   ''' Phone rows are avail_AvailType = 1. The flag columns avail_Home and avail_Work are shared
   ''' with address rows, so only that type test tells them apart. The first match's prefix and
   ''' number are returned, or an empty phone when none match.
   ''' </summary>
   Public ReadOnly Property [GetPhone](ByVal PhoneType As Avail.PhoneType) As Avail.Phone
      Get
         Dim PhoneStr As String = "avail_AvailType = 1 AND "
         Select Case PhoneType
            Case Avail.PhoneType.Fax
               PhoneStr &= "avail_Fax = 1"
            Case Avail.PhoneType.Home
               PhoneStr &= "avail_Home = 1"
            Case Avail.PhoneType.Mobile
               PhoneStr &= "avail_Mobile = 1"
            Case Avail.PhoneType.Work
               PhoneStr &= "avail_Work = 1"
         End Select

         If Me.BaseDataSet.objAvail.Select(PhoneStr).Length = 0 Then Return New Avail.Phone("", "")

         With Me.BaseDataSet.objAvail.Select(PhoneStr)(0)
            Return New Avail.Phone(.Item("avail_PreFix").ToString(), _
               .Item("avail_Number").ToString())
         End With
      End Get
   End Property
   ''' <summary>
   ''' Uses the same 1=0 seed as the address overload, but takes its flags in the order Home, Work,
   ''' Mobile, Fax.
   ''' </summary>
   Public ReadOnly Property [GetPhone](ByVal Home As Boolean, ByVal Work As Boolean, ByVal Mobile As Boolean, ByVal Fax As Boolean) As Avail.Phone
      Get

         Dim PhoneStr As String = "avail_AvailType = 1 AND (1=0"
         If Home = True Then PhoneStr &= " OR avail_Home = 1"
         If Work = True Then PhoneStr &= " OR avail_Work = 1"
         If Mobile = True Then PhoneStr &= " OR avail_Mobile = 1"
         If Fax = True Then PhoneStr &= " OR avail_Fax = 1"

         PhoneStr &= ")"

         If Me.BaseDataSet.objAvail.Select(PhoneStr).Length = 0 Then Return New Avail.Phone("", "")

         With Me.BaseDataSet.objAvail.Select(PhoneStr)(0)
            Return New Avail.Phone(.Item("avail_PreFix").ToString(), _
               .Item("avail_Number").ToString())
         End With
      End Get
   End Property

   ''' <summary>
   ''' Passes False to the overload below, so it only finds entries whose avail_EInvoiceMail is 0.
   ''' </summary>
   Public ReadOnly Property [GetInternet](ByVal InternetType As Avail.InternetType) As Avail.Internet
      Get
         Return GetInternet(InternetType, False)
      End Get
   End Property

   Public ReadOnly Property [GetInternet](ByVal InternetType As Avail.InternetType, ByVal EInvoiceMail As Boolean) As Avail.Internet
      Get
         Dim InternetStr As String = "avail_AvailType = 2 AND "
         Select Case InternetType
            Case Avail.InternetType.Mail
               InternetStr &= "avail_Mail = 1"
            Case Avail.InternetType.WebPage
               InternetStr &= "avail_WebPage = 1"
         End Select

         ' The e-invoice test is always appended. Mail with EInvoiceMail True gives
         ' "avail_AvailType = 2 AND avail_Mail = 1 AND avail_EInvoiceMail=1".
         InternetStr &= " AND avail_EInvoiceMail=" & If(EInvoiceMail, "1", "0")

         If Me.BaseDataSet.objAvail.Select(InternetStr).Length = 0 Then Return New Avail.Internet("")

         With Me.BaseDataSet.objAvail.Select(InternetStr)(0)
            Return New Avail.Internet(.Item("avail_Internet").ToString())
         End With
      End Get
   End Property

   ''' <summary>
   ''' The grid colours from here to SelectionForeColor only store their value. Avail_Load copies
   ''' them to _DataGrid once, so changes made after loading do not reach the grid.
   ''' </summary>
   <Category("Colors")> Public Overloads Property [AlternatingBackColor]() As Color
      Get
         Return CType(Me._AlternatingBackColor, Color)
      End Get
      Set(ByVal Value As Color)
         Me._AlternatingBackColor = Value
      End Set
   End Property

   ''' <summary>
   ''' Unlike the grid colours, this stores the value and also applies it at once to each edit panel
   ''' control listed below.
   ''' </summary>
   <Category("Colors")> Public Overloads Property ControlsBackColor() As Color
      Get
         Return CType(Me._BackColor, Color)
      End Get
      Set(ByVal Value As Color)
         Me._BackColor = Value

         Me.AvailType.BackColor = Value
         Me.AvailAddress.BackColor = Value

         Me.AvailPostCode.BackColor = Value
         Me.AvailCity.BackColor = Value

         Me.AvailCountry.BackColor = Value
         Me.AvailPrefix.BackColor = Value

         Me.AvailInternet.BackColor = Value
         Me.AvailNumber.BackColor = Value

         Me.AvailTypeList.BackColor = Value
      End Set
   End Property
   ''' <summary>
   ''' Same as ControlsBackColor, for the text colour.
   ''' </summary>
   <Category("Colors")> Public Overloads Property ControlsForeColor() As Color
      Get
         Return CType(Me._ForeColor, Color)
      End Get
      Set(ByVal Value As Color)
         Me._ForeColor = Value

         Me.AvailType.ForeColor = Value
         Me.AvailAddress.ForeColor = Value

         Me.AvailPostCode.ForeColor = Value
         Me.AvailCity.ForeColor = Value

         Me.AvailCountry.ForeColor = Value
         Me.AvailPrefix.ForeColor = Value

         Me.AvailInternet.ForeColor = Value
         Me.AvailNumber.ForeColor = Value

         Me.AvailTypeList.ForeColor = Value
      End Set
   End Property

   <Category("Colors")> Public Overloads Property GridLineColor() As Color
      Get
         Return CType(Me._GridLineColor, Color)
      End Get
      Set(ByVal Value As Color)
         Me._GridLineColor = Value
      End Set
   End Property


   <Category("Colors")> Public Overloads Property HeaderBackColor() As Color
      Get
         Return CType(Me._HeaderBackColor, Color)
      End Get
      Set(ByVal Value As Color)
         Me._HeaderBackColor = Value
      End Set
   End Property
   <Category("Colors")> Public Overloads Property HeaderForeColor() As Color
      Get
         Return CType(Me._HeaderForeColor, Color)
      End Get
      Set(ByVal Value As Color)
         Me._HeaderForeColor = Value
      End Set
   End Property


   <Category("Colors")> Public Overloads Property LinkColor() As Color
      Get
         Return CType(Me._LinkColor, Color)
      End Get
      Set(ByVal Value As Color)
         Me._LinkColor = Value
      End Set
   End Property


   <Category("Colors")> Public Overloads Property SelectionBackColor() As Color
      Get
         Return CType(Me._SelectionBackColor, Color)
      End Get
      Set(ByVal Value As Color)
         Me._SelectionBackColor = Value
      End Set
   End Property
   <Category("Colors")> Public Overloads Property SelectionForeColor() As Color
      Get
         Return CType(Me._SelectionForeColor, Color)
      End Get
      Set(ByVal Value As Color)
         Me._SelectionForeColor = Value
      End Set
   End Property


   ''' <summary>
   ''' Keeps no field of its own; it reads and writes the grid's caption colour directly, so a
   ''' change takes effect at once.
   ''' </summary>
   <Category("Colors")> Public Overloads Property CaptionBackColor() As Color
      Get
         Return Me._DataGrid.CaptionBackColor
      End Get
      Set(ByVal Value As Color)
         Me._DataGrid.CaptionBackColor = Value
      End Set
   End Property

#End Region

#Region " Events & Methods"

   ''' <summary>
   ''' Country id that AddNew_Command_Click places on each new row; changing it does not touch
   ''' existing rows.
   ''' </summary>
   Public Property countryValueID() As Integer
      Get
         Return Me.CountryIDValue
      End Get
      Set(ByVal Value As Integer)
         Me.CountryIDValue = Value
      End Set
   End Property

   ''' <summary>
   ''' When RunTime is True, fills the two lookup tables and objAvail, using the parameter values
   ''' set through ForeignTable and ForeignId. When RunTime is False, only the colours are applied.
   ''' </summary>
   Private Sub Avail_Load( _
   ByVal sender As System.Object, _
   ByVal e As System.EventArgs) Handles MyBase.Load

      If RunTime = True Then
         ' Only countries with country_SysActive = 1 are loaded, sorted by country_NameHun; cities
         ' come with their post codes, sorted by name.
         ExecuteReader("SELECT country_UniId, country_NameHun FROM " & Me.CountryTable & " WHERE country_SysActive = 1 ORDER BY country_NameHun", Nothing, Me.BaseDataSet.istCountry, False, Nothing, -1)
         ExecuteReader("SELECT city_UniId, city_PostCode, city_Name FROM " & Me.CityTable & " ORDER BY city_Name", Nothing, Me.BaseDataSet.istCity, False, Nothing, -1)
         Me._SqlDataAdapter.Fill(Me.BaseDataSet.objAvail)
      End If

      ' Copies the stored grid colours onto _DataGrid, the only point where they reach it.
      Me._DataGrid.AlternatingBackColor = Me.AlternatingBackColor
      Me._DataGrid.GridLineColor = Me.GridLineColor
      Me._DataGrid.HeaderBackColor = Me.HeaderBackColor
      Me._DataGrid.HeaderForeColor = Me.HeaderForeColor
      Me._DataGrid.LinkColor = Me.LinkColor
      Me._DataGrid.SelectionBackColor = Me.SelectionBackColor
      Me._DataGrid.SelectionForeColor = Me.SelectionForeColor

      ' Starts with no row filter, so all three kinds of entry are listed.
      Me.All_Command_Click(Nothing, Nothing)
   End Sub

   ''' <summary>
   ''' Keeps Save and Cancel at the bottom right. With a width of 600, Save sits at x 423 and Cancel
   ''' at x 511, both with their tops 32 pixels above the bottom edge.
   ''' </summary>
   Private Sub Avail_Resize( _
   ByVal sender As System.Object, _
   ByVal e As System.EventArgs) Handles Me.Resize
      Me.SaveBTN.Location = New Point(Me.Size.Width - 177, Me.Height - 32)
      Me.CancelBTN.Location = New Point(Me.Size.Width - 89, Me.Height - 32)
   End Sub

   ''' <summary>
   ''' Switches from the edit panel back to the grid after saving or cancelling.
   ''' </summary>
   Private Sub ShowDataGrid()
      Me.oEditPNL.Visible = False
      Me._DataGrid.Visible = True
      Me._DataGrid.Focus()
   End Sub

   ''' <summary>
   ''' Takes the focus from the grid too, whose cell editor would otherwise end the pending edit when
   ''' it loses the focus later.
   ''' </summary>
   Private Sub ShowEditPanel()
      Me._DataGrid.Visible = False
      Me.oEditPNL.Visible = True
      Me.AvailType.Focus()
   End Sub

   ''' <summary>
   ''' Shows the panel for the chosen kind of entry and refills the tick list. Each list's item
   ''' order is the position mapping used by SaveListView and LoadListView, so the three must change
   ''' together. SelectedIndex is compared with Avail.AvailType members, so the combo's item order
   ''' must follow that enum.
   ''' </summary>
   Private Sub AvailType_SelectedIndexChanged( _
   ByVal sender As Object, _
   ByVal e As System.EventArgs) Handles AvailType.SelectedIndexChanged

      ' Suspends drawing so the list repaints once after being cleared and refilled.
      Me.AvailTypeList.BeginUpdate()

      Select Case AvailType.SelectedIndex

         Case Avail.AvailType.Addres
            Me.AddressPNL.Visible = True
            Me.PhonePNL.Visible = False
            Me.InternetPNL.Visible = False

            ' Clearing drops all ticks; LoadListView sets them again after calling this method.
            Me.AvailTypeList.Items.Clear()
            Select Case Me._AvailGridType
               Case Enums.AvailGridType.Company
                  Me.AvailTypeList.Items.Add("Telephely")
                  Me.AvailTypeList.Items.Add("Posta")
                  Me.AvailTypeList.Items.Add("Számlázási")

               Case Enums.AvailGridType.Personal
                  Me.AvailTypeList.Items.Add("Lakcím")
                  Me.AvailTypeList.Items.Add("Postai")
                  Me.AvailTypeList.Items.Add("Számlázási")
                  Me.AvailTypeList.Items.Add("Munkahelyi")
            End Select

         Case Avail.AvailType.Phone
            Me.AddressPNL.Visible = False
            Me.PhonePNL.Visible = True
            Me.InternetPNL.Visible = False

            Me.AvailTypeList.Items.Clear()
            Select Case Me._AvailGridType
               ' In SaveListView, company phone items 0 to 2 map to avail_Home, avail_Fax and
               ' avail_Mobile. Personal items 0 to 3 map to avail_Mobile, avail_Home, avail_Work
               ' and avail_Fax.
               Case Enums.AvailGridType.Company
                  Me.AvailTypeList.Items.Add("Vonalas")
                  Me.AvailTypeList.Items.Add("Fax")
                  Me.AvailTypeList.Items.Add("Mobil")

               Case Enums.AvailGridType.Personal
                  Me.AvailTypeList.Items.Add("Mobil")
                  Me.AvailTypeList.Items.Add("Otthoni")
                  Me.AvailTypeList.Items.Add("Munkahelyi")
                  Me.AvailTypeList.Items.Add("Fax")
            End Select

         Case Avail.AvailType.Internet
            Me.AddressPNL.Visible = False
            Me.PhonePNL.Visible = False
            Me.InternetPNL.Visible = True

            ' The internet list is the same for both grid types.
            Me.AvailTypeList.Items.Clear()
            Me.AvailTypeList.Items.Add("E-Mail")
            Me.AvailTypeList.Items.Add("Web")
      End Select

      Me.AvailTypeList.EndUpdate()
   End Sub

   ''' <summary>
   ''' Copies the tick list into the current row's flag columns by position. Company addresses and
   ''' phones leave avail_Work as it was, since their lists have three items.
   ''' </summary>
   Private Sub SaveListView()
      Select Case AvailType.SelectedIndex

         Case Avail.AvailType.Addres
            Select Case Me._AvailGridType
               Case Enums.AvailGridType.Company
                  Me._CurrencyManager.Current.[Item]("avail_Home") = AvailTypeList.GetItemChecked(0)
                  Me._CurrencyManager.Current.[Item]("avail_Post") = AvailTypeList.GetItemChecked(1)
                  Me._CurrencyManager.Current.[Item]("avail_Invoice") = AvailTypeList.GetItemChecked(2)
               Case Enums.AvailGridType.Personal
                  Me._CurrencyManager.Current.[Item]("avail_Home") = AvailTypeList.GetItemChecked(0)
                  Me._CurrencyManager.Current.[Item]("avail_Post") = AvailTypeList.GetItemChecked(1)
                  Me._CurrencyManager.Current.[Item]("avail_Invoice") = AvailTypeList.GetItemChecked(2)
                  Me._CurrencyManager.Current.[Item]("avail_Work") = AvailTypeList.GetItemChecked(3)
            End Select

         Case Avail.AvailType.Phone
            Select Case Me._AvailGridType
               Case Enums.AvailGridType.Company
                  ' Company phones store their first item in avail_Home, so GetPhone with Home
                  ' finds them too.
                  Me._CurrencyManager.Current.[Item]("avail_Home") = AvailTypeList.GetItemChecked(0)
                  Me._CurrencyManager.Current.[Item]("avail_Fax") = AvailTypeList.GetItemChecked(1)
                  Me._CurrencyManager.Current.[Item]("avail_Mobile") = AvailTypeList.GetItemChecked(2)
               Case Enums.AvailGridType.Personal
                  Me._CurrencyManager.Current.[Item]("avail_Mobile") = AvailTypeList.GetItemChecked(0)
                  Me._CurrencyManager.Current.[Item]("avail_Home") = AvailTypeList.GetItemChecked(1)
                  Me._CurrencyManager.Current.[Item]("avail_Work") = AvailTypeList.GetItemChecked(2)
                  Me._CurrencyManager.Current.[Item]("avail_Fax") = AvailTypeList.GetItemChecked(3)
            End Select

         Case Avail.AvailType.Internet
            Me._CurrencyManager.Current.[Item]("avail_Mail") = AvailTypeList.GetItemChecked(0)
            Me._CurrencyManager.Current.[Item]("avail_WebPage") = AvailTypeList.GetItemChecked(1)

      End Select

   End Sub

   ''' <summary>
   ''' The counterpart of SaveListView: builds the tick list for the current row's type and ticks
   ''' it from the row's flags, by the same positions.
   ''' </summary>
   Private Sub LoadListView()
      Dim Columns() As String = {}
      ' Rebuilds the list for the current kind first, because ticks are set by index into the
      ' freshly added items.
      Me.AvailType_SelectedIndexChanged(Nothing, Nothing)
      Select Case AvailType.SelectedIndex
         Case Avail.AvailType.Addres
            ' Addresses always get four names. A company list has three items, so the loop below
            ' stops before avail_Work.
            Columns = New String() {"avail_Home", "avail_Post", "avail_Invoice", "avail_Work"}
         Case Avail.AvailType.Phone
            If Me._AvailGridType = Enums.AvailGridType.Company Then
               Columns = New String() {"avail_Home", "avail_Fax", "avail_Mobile"}
            Else
               Columns = New String() {"avail_Mobile", "avail_Home", "avail_Work", "avail_Fax"}
            End If
         Case Avail.AvailType.Internet
            Columns = New String() {"avail_Mail", "avail_WebPage"}
      End Select
      For i As Integer = 0 To Me.AvailTypeList.Items.Count - 1
         ' True.Equals leaves an item unticked for a DBNull flag, as on a freshly added row, where
         ' a Boolean cast would throw.
         Me.AvailTypeList.SetItemChecked(i, True.Equals(Me._CurrencyManager.Current.[Item](Columns(i))))
      Next
   End Sub

   ''' <summary>
   ''' This and the next three commands set AvailDV.RowFilter on avail_AvailType: empty shows all
   ''' rows, 0 addresses, 1 phones and 2 internet entries.
   ''' </summary>
   Private Sub All_Command_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles All_Command.Click
      Me.AvailDV.RowFilter = ""
   End Sub

   Private Sub Address_Command_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Address_Command.Click
      Me.AvailDV.RowFilter = "avail_AvailType = 0"
   End Sub

   Private Sub Phone_Command_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Phone_Command.Click
      Me.AvailDV.RowFilter = "avail_AvailType = 1"
   End Sub

   Private Sub Internet_Command_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Internet_Command.Click
      Me.AvailDV.RowFilter = "avail_AvailType = 2"
   End Sub

   ''' <summary>
   ''' Shows the panel before AddNew so the grid gives up focus first. It then ties the new row to
   ''' the current ForeignTable and ForeignId and gives it the default country.
   ''' </summary>
   Private Sub AddNew_Command_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddNew_Command.Click
      Me.ShowEditPanel()
      Me._CurrencyManager.AddNew()
      Me._CurrencyManager.Current.[Item]("avail_ForeignTable") = Me.ForeignTable
      Me._CurrencyManager.Current.[Item]("avail_ForeignId") = Me.ForeignId
      Me._CurrencyManager.Current.[Item]("avail_Country") = Me.countryValueID
      ' The new row's flags are still null, so every tick starts cleared.
      Me.LoadListView()
      Me.AvailState = "New"
   End Sub

   ''' <summary>
   ''' BeginEdit on the current row view lets CancelBTN_Click roll every field back with
   ''' CancelCurrentEdit.
   ''' </summary>
   Private Sub Modify_Command_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Modify_Command.Click
      Me.ShowEditPanel()
      Me._CurrencyManager.Current.BeginEdit()
      Me.LoadListView()
      Me.AvailState = "Modify"
   End Sub

   ''' <summary>
   ''' Removes the grid's current row and sends the deletion, together with any other pending change
   ''' in objAvail, to the database at once.
   ''' </summary>
   Private Sub Delete_Command_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Delete_Command.Click
      Me._CurrencyManager.RemoveAt(Me._CurrencyManager.Position)
      Me._SqlDataAdapter.Update(Me.BaseDataSet.objAvail)
   End Sub

   ''' <summary>
   ''' Marks Box on the error provider when its text fails Pattern.
   ''' </summary>
   Private Function CheckInput(ByVal Box As TextBox, ByVal Pattern As String, ByVal Message As String) As Boolean
      If System.Text.RegularExpressions.Regex.IsMatch(Box.Text, Pattern) Then Return True
      Me._ErrorProvider.SetError(Box, Message)
      Return False
   End Function

   ''' <summary>
   ''' Only phone and internet entries are validated; addresses are saved without checks.
   ''' SaveListView runs before EndCurrentEdit so the ticks are committed in the same edit. Update
   ''' then writes objAvail back to the database.
   ''' </summary>
   Private Sub SaveBTN_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SaveBTN.Click
      Dim Valid As Boolean = True
      ' Clears marks left by an earlier attempt so only the current errors show.
      Me._ErrorProvider.Clear()
      Select Case AvailType.SelectedIndex
         Case Avail.AvailType.Phone
            ' And, not AndAlso, runs both checks, so a bad prefix and a bad number are marked
            ' together.
            Valid = CheckInput(Me.AvailPrefix, PHONE_PREFIX_REGEX, "Hibás előhívó!") And _
                    CheckInput(Me.AvailNumber, PHONE_NUMBER_REGEX, "Hibás telefonszám!")
         Case Avail.AvailType.Internet
            ' When both items are ticked, both patterns are tested against the same AvailInternet
            ' box. If both fail, the web message replaces the e-mail one. With neither ticked,
            ' Valid stays True.
            If AvailTypeList.GetItemChecked(0) Then Valid = CheckInput(Me.AvailInternet, INTERNET_EMAIL_REGEX, "Hibás e-mail cím!")
            If AvailTypeList.GetItemChecked(1) Then Valid = Valid And CheckInput(Me.AvailInternet, INTERNET_WEB_REGEX, "Hibás webcím!")
      End Select
      ' On failure the row stays in edit and the panel stays open.
      If Valid = False Then Return

      Me.SaveListView()
      Me._CurrencyManager.EndCurrentEdit()
      Me._SqlDataAdapter.Update(Me.BaseDataSet.objAvail)
      Me.ShowDataGrid()
      Me.AvailState = "Browse"
   End Sub

   ''' <summary>
   ''' CancelCurrentEdit discards a row added by AddNew or restores the values held since BeginEdit.
   ''' </summary>
   Private Sub CancelBTN_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CancelBTN.Click
      Me._CurrencyManager.CancelCurrentEdit()
      Me._ErrorProvider.Clear()
      Me.ShowDataGrid()
      Me.AvailState = "Browse"
   End Sub

   ''' <summary>
   ''' A key or an opened list in a box marks its next change as the user's pick, not the binding's.
   ''' </summary>
   Private Sub AvailPostCode_KeyPress(ByVal sender As Object, ByVal e As System.EventArgs) Handles AvailPostCode.KeyPress, AvailPostCode.DropDown
      Me._PostCodeKeyPress = True
   End Sub

   Private Sub AvailCity_KeyPress(ByVal sender As Object, ByVal e As System.EventArgs) Handles AvailCity.KeyPress, AvailCity.DropDown
      Me._CityKeyPress = True
   End Sub

   ''' <summary>
   ''' Copies the matching city only after a user key or dropdown. The flag is reset, so the next
   ''' change made by the binding is ignored again. SelectedIndex indexes PostCodeView, so the
   ''' combo's items must follow that view's row order.
   ''' </summary>
   Private Sub AvailPostCode_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AvailPostCode.SelectedIndexChanged
      If Me._PostCodeKeyPress = False Or Me.AvailPostCode.SelectedIndex < 0 Then Return
      Me._PostCodeKeyPress = False
      Me.AvailCity.Text = Me.PostCodeView(Me.AvailPostCode.SelectedIndex)("city_Name")
   End Sub

   ''' <summary>
   ''' Mirror of the post code handler: a user-picked city fills the post code from the CityView row
   ''' at the same index.
   ''' </summary>
   Private Sub AvailCity_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AvailCity.SelectedIndexChanged
      If Me._CityKeyPress = False Or Me.AvailCity.SelectedIndex < 0 Then Return
      Me._CityKeyPress = False
      Me.AvailPostCode.Text = Me.CityView(Me.AvailCity.SelectedIndex)("city_PostCode")
   End Sub
#End Region

End Class
