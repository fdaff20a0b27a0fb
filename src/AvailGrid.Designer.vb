Partial Public NotInheritable Class AvailGrid
    Inherits System.Windows.Forms.UserControl

    Friend WithEvents AvailCountry As System.Windows.Forms.ComboBox
    Friend WithEvents Contact As System.Windows.Forms.Label
    Friend WithEvents AvailContact As System.Windows.Forms.TextBox
    Friend WithEvents AvailTypeList As System.Windows.Forms.CheckedListBox
    Friend WithEvents AvailSpam As System.Windows.Forms.CheckBox
    Friend WithEvents AvailSpam1 As System.Windows.Forms.CheckBox
    Friend WithEvents AvailContact1 As System.Windows.Forms.TextBox
    Friend WithEvents AddressPNL As System.Windows.Forms.Panel
    Friend WithEvents InternetPNL As System.Windows.Forms.Panel
    Friend WithEvents PhonePNL As System.Windows.Forms.Panel
    Friend WithEvents AddNew_MenuItem As C1.Win.C1Command.C1CommandLink
    Friend WithEvents Modify_MenuItem As C1.Win.C1Command.C1CommandLink
    Friend WithEvents Delete_MenuItem As C1.Win.C1Command.C1CommandLink
    Friend WithEvents Filter_MenuItem As C1.Win.C1Command.C1CommandLink
    Friend WithEvents _EditMenu As C1.Win.C1Command.C1ContextMenu
    Friend WithEvents Contact1 As System.Windows.Forms.Label
    Friend WithEvents Contact2 As System.Windows.Forms.Label
    Friend WithEvents AvailSpam2 As System.Windows.Forms.CheckBox
    Friend WithEvents AvailContact2 As System.Windows.Forms.TextBox
    Friend WithEvents SqlSelectCommand2 As System.Data.SqlClient.SqlCommand
    Friend WithEvents SqlInsertCommand2 As System.Data.SqlClient.SqlCommand
    Friend WithEvents SqlUpdateCommand2 As System.Data.SqlClient.SqlCommand
    Friend WithEvents SqlDeleteCommand2 As System.Data.SqlClient.SqlCommand
    Friend WithEvents _SqlDataAdapter As System.Data.SqlClient.SqlDataAdapter
    Friend WithEvents CityView As System.Data.DataView
    Friend WithEvents PostCodeView As System.Data.DataView
    Friend WithEvents ContactFront As System.Windows.Forms.TextBox
    Friend WithEvents AvailCity As C1.Win.C1List.C1Combo
    Friend WithEvents AvailPostCode As C1.Win.C1List.C1Combo
    Friend WithEvents Avail_EInvoiceMail As System.Windows.Forms.CheckBox

    'NOTE: The following procedure is required by the Windows Form Designer
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.BaseDataSet = New BaseDataSet
        Me.AvailDV = New System.Data.DataView(Me.BaseDataSet.objAvail)
        Me.PostCodeView = New System.Data.DataView(Me.BaseDataSet.istCity, "", "city_PostCode", System.Data.DataViewRowState.CurrentRows)
        Me.CityView = New System.Data.DataView(Me.BaseDataSet.istCity, "", "city_Name", System.Data.DataViewRowState.CurrentRows)
        Me._SqlConnection = New System.Data.SqlClient.SqlConnection
        Me.SqlSelectCommand2 = New System.Data.SqlClient.SqlCommand
        Me.SqlInsertCommand2 = New System.Data.SqlClient.SqlCommand
        Me.SqlUpdateCommand2 = New System.Data.SqlClient.SqlCommand
        Me.SqlDeleteCommand2 = New System.Data.SqlClient.SqlCommand
        Me._SqlDataAdapter = New System.Data.SqlClient.SqlDataAdapter
        Me._ErrorProvider = New System.Windows.Forms.ErrorProvider(Me.components)
        Me._C1CommandHolder = New C1.Win.C1Command.C1CommandHolder
        Me.All_Command = New C1.Win.C1Command.C1Command
        Me.Address_Command = New C1.Win.C1Command.C1Command
        Me.Phone_Command = New C1.Win.C1Command.C1Command
        Me.Internet_Command = New C1.Win.C1Command.C1Command
        Me.AddNew_Command = New C1.Win.C1Command.C1Command
        Me.Modify_Command = New C1.Win.C1Command.C1Command
        Me.Delete_Command = New C1.Win.C1Command.C1Command
        Me.All_MenuItem = New C1.Win.C1Command.C1CommandLink
        Me.Address_MenuItem = New C1.Win.C1Command.C1CommandLink
        Me.Phone_MenuItem = New C1.Win.C1Command.C1CommandLink
        Me.Internet_MenuItem = New C1.Win.C1Command.C1CommandLink
        Me.AddNew_MenuItem = New C1.Win.C1Command.C1CommandLink
        Me.Modify_MenuItem = New C1.Win.C1Command.C1CommandLink
        Me.Delete_MenuItem = New C1.Win.C1Command.C1CommandLink
        Me.Filter_MenuItem = New C1.Win.C1Command.C1CommandLink
        Me._FilterMenu = New C1.Win.C1Command.C1ContextMenu
        Me._EditMenu = New C1.Win.C1Command.C1ContextMenu
        Me._DataGrid = New System.Windows.Forms.DataGrid
        Me.oEditPNL = New System.Windows.Forms.GroupBox
        Me.AvailType = New System.Windows.Forms.ComboBox
        Me.AvailTypeList = New System.Windows.Forms.CheckedListBox
        Me.AddressPNL = New System.Windows.Forms.Panel
        Me.City = New System.Windows.Forms.Label
        Me.AvailPostCode = New C1.Win.C1List.C1Combo
        Me.AvailCity = New C1.Win.C1List.C1Combo
        Me.Address = New System.Windows.Forms.Label
        Me.AvailAddress = New System.Windows.Forms.TextBox
        Me.Country = New System.Windows.Forms.Label
        Me.AvailCountry = New System.Windows.Forms.ComboBox
        Me.Contact = New System.Windows.Forms.Label
        Me.AvailContact = New System.Windows.Forms.TextBox
        Me.AvailSpam = New System.Windows.Forms.CheckBox
        Me.PhonePNL = New System.Windows.Forms.Panel
        Me.Prefix = New System.Windows.Forms.Label
        Me.AvailPrefix = New System.Windows.Forms.TextBox
        Me.Number = New System.Windows.Forms.Label
        Me.AvailNumber = New System.Windows.Forms.TextBox
        Me.Contact1 = New System.Windows.Forms.Label
        Me.AvailContact1 = New System.Windows.Forms.TextBox
        Me.AvailSpam1 = New System.Windows.Forms.CheckBox
        Me.InternetPNL = New System.Windows.Forms.Panel
        Me.Mail = New System.Windows.Forms.Label
        Me.AvailInternet = New System.Windows.Forms.TextBox
        Me.Contact2 = New System.Windows.Forms.Label
        Me.AvailContact2 = New System.Windows.Forms.TextBox
        Me.AvailSpam2 = New System.Windows.Forms.CheckBox
        Me.Avail_EInvoiceMail = New System.Windows.Forms.CheckBox
        Me.SaveBTN = New System.Windows.Forms.Button
        Me.CancelBTN = New System.Windows.Forms.Button
        '
        '_SqlDataAdapter
        '
        Me._SqlDataAdapter.SelectCommand = Me.SqlSelectCommand2
        Me._SqlDataAdapter.InsertCommand = Me.SqlInsertCommand2
        Me._SqlDataAdapter.UpdateCommand = Me.SqlUpdateCommand2
        Me._SqlDataAdapter.DeleteCommand = Me.SqlDeleteCommand2
        Me.SqlSelectCommand2.CommandText = "SELECT * FROM objAvail WHERE avail_ForeignTable = @avail_ForeignTable AND avail_ForeignId = @avail_ForeignId"
        Me.SqlSelectCommand2.Connection = Me._SqlConnection
        Me.SqlSelectCommand2.Parameters.Add(New System.Data.SqlClient.SqlParameter("@avail_ForeignTable", System.Data.SqlDbType.NVarChar, 50))
        Me.SqlSelectCommand2.Parameters.Add(New System.Data.SqlClient.SqlParameter("@avail_ForeignId", System.Data.SqlDbType.Int))
        ' The adapter writes every objAvail column but the key, which comes first.
        Dim Columns As String = String.Join(", ", Me.BaseDataSet.objAvail.Columns.Cast(Of System.Data.DataColumn)().Skip(1).Select(Function(Column) Column.ColumnName))
        Me.SqlInsertCommand2.CommandText = "INSERT INTO objAvail (" & Columns & ") VALUES (" & Columns.Replace("avail_", "@avail_") & _
            "); SELECT * FROM objAvail WHERE avail_UniId = SCOPE_IDENTITY()"
        Me.SqlInsertCommand2.Connection = Me._SqlConnection
        Me.SqlUpdateCommand2.CommandText = "UPDATE objAvail SET " & System.Text.RegularExpressions.Regex.Replace(Columns, "\w+", "$0 = @$0") & _
            " WHERE avail_UniId = @avail_UniId"
        Me.SqlUpdateCommand2.Connection = Me._SqlConnection
        Me.SqlDeleteCommand2.CommandText = "DELETE FROM objAvail WHERE avail_UniId = @avail_UniId"
        Me.SqlDeleteCommand2.Connection = Me._SqlConnection
        Me.SqlDeleteCommand2.Parameters.Add(New System.Data.SqlClient.SqlParameter("@avail_UniId", System.Data.SqlDbType.Int, 4, "avail_UniId"))
        For Each Column As System.Data.DataColumn In Me.BaseDataSet.objAvail.Columns
            Me.SqlInsertCommand2.Parameters.Add(New System.Data.SqlClient.SqlParameter With {.ParameterName = "@" & Column.ColumnName, .SourceColumn = Column.ColumnName})
            Me.SqlUpdateCommand2.Parameters.Add(New System.Data.SqlClient.SqlParameter With {.ParameterName = "@" & Column.ColumnName, .SourceColumn = Column.ColumnName})
        Next
        '
        'Commands and menus
        '
        Me.All_Command.Text = "Mind"
        Me.Address_Command.Text = "Címek"
        Me.Phone_Command.Text = "Telefonok"
        Me.Internet_Command.Text = "Internet"
        Me.AddNew_Command.Text = "Új"
        Me.Modify_Command.Text = "Módosítás"
        Me.Delete_Command.Text = "Törlés"
        Me._FilterMenu.Text = "Szűrés"
        Me.All_MenuItem.Command = Me.All_Command
        Me.Address_MenuItem.Command = Me.Address_Command
        Me.Phone_MenuItem.Command = Me.Phone_Command
        Me.Internet_MenuItem.Command = Me.Internet_Command
        Me.AddNew_MenuItem.Command = Me.AddNew_Command
        Me.Modify_MenuItem.Command = Me.Modify_Command
        Me.Delete_MenuItem.Command = Me.Delete_Command
        Me.Filter_MenuItem.Command = Me._FilterMenu
        Me._FilterMenu.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.All_MenuItem, Me.Address_MenuItem, Me.Phone_MenuItem, Me.Internet_MenuItem})
        Me._EditMenu.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.AddNew_MenuItem, Me.Modify_MenuItem, Me.Delete_MenuItem, Me.Filter_MenuItem})
        '
        '_DataGrid
        '
        Me._DataGrid.DataSource = Me.AvailDV
        Me._DataGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me._DataGrid.Name = "_DataGrid"
        '
        'oEditPNL
        '
        Me.oEditPNL.Controls.AddRange(New System.Windows.Forms.Control() {Me.AvailType, Me.AvailTypeList, Me.AddressPNL, Me.PhonePNL, Me.InternetPNL, Me.SaveBTN, Me.CancelBTN})
        Me.oEditPNL.Dock = System.Windows.Forms.DockStyle.Fill
        Me.oEditPNL.Name = "oEditPNL"
        Me.oEditPNL.Visible = False
        Me.AvailType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.AvailType.Items.AddRange(New Object() {"Cím", "Telefon", "Internet"})
        Me.AvailType.Location = New System.Drawing.Point(8, 16)
        Me.AvailType.Name = "AvailType"
        Me.AvailType.Size = New System.Drawing.Size(130, 21)
        Me.AvailType.DataBindings.Add(New System.Windows.Forms.Binding("SelectedIndex", Me.AvailDV, "avail_AvailType"))
        Me.AvailTypeList.CheckOnClick = True
        Me.AvailTypeList.Location = New System.Drawing.Point(8, 42)
        Me.AvailTypeList.Name = "AvailTypeList"
        Me.AvailTypeList.Size = New System.Drawing.Size(130, 80)
        Me.SaveBTN.Name = "SaveBTN"
        Me.SaveBTN.Size = New System.Drawing.Size(80, 24)
        Me.SaveBTN.Text = "Mentés"
        Me.CancelBTN.Name = "CancelBTN"
        Me.CancelBTN.Size = New System.Drawing.Size(80, 24)
        Me.CancelBTN.Text = "Mégsem"
        '
        'AddressPNL
        '
        Me.AddressPNL.Controls.AddRange(New System.Windows.Forms.Control() {Me.City, Me.AvailPostCode, Me.AvailCity, Me.Address, Me.AvailAddress, Me.Country, Me.AvailCountry, Me.Contact, Me.AvailContact, Me.AvailSpam})
        Me.AddressPNL.Location = New System.Drawing.Point(144, 12)
        Me.AddressPNL.Name = "AddressPNL"
        Me.AddressPNL.Size = New System.Drawing.Size(448, 100)
        Me.City.Text = "Irsz., város:"
        Me.AvailPostCode.DataSource = Me.PostCodeView
        Me.AvailPostCode.DisplayMember = "city_PostCode"
        Me.AvailPostCode.Location = New System.Drawing.Point(100, 0)
        Me.AvailPostCode.Name = "AvailPostCode"
        Me.AvailPostCode.Size = New System.Drawing.Size(60, 21)
        Me.AvailPostCode.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.AvailDV, "avail_PostCode"))
        Me.AvailCity.DataSource = Me.CityView
        Me.AvailCity.DisplayMember = "city_Name"
        Me.AvailCity.Location = New System.Drawing.Point(164, 0)
        Me.AvailCity.Name = "AvailCity"
        Me.AvailCity.Size = New System.Drawing.Size(176, 21)
        Me.AvailCity.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.AvailDV, "avail_City"))
        Me.Address.Location = New System.Drawing.Point(0, 24)
        Me.Address.Text = "Cím:"
        Me.AvailAddress.Location = New System.Drawing.Point(100, 24)
        Me.AvailAddress.Name = "AvailAddress"
        Me.AvailAddress.Size = New System.Drawing.Size(300, 20)
        Me.AvailAddress.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.AvailDV, "avail_Address"))
        Me.Country.Location = New System.Drawing.Point(0, 48)
        Me.Country.Text = "Ország:"
        Me.AvailCountry.DataSource = Me.BaseDataSet.istCountry
        Me.AvailCountry.DisplayMember = "country_NameHun"
        Me.AvailCountry.ValueMember = "country_UniId"
        Me.AvailCountry.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.AvailCountry.Location = New System.Drawing.Point(100, 48)
        Me.AvailCountry.Name = "AvailCountry"
        Me.AvailCountry.Size = New System.Drawing.Size(176, 21)
        Me.AvailCountry.DataBindings.Add(New System.Windows.Forms.Binding("SelectedValue", Me.AvailDV, "avail_Country"))
        Me.Contact.Location = New System.Drawing.Point(0, 72)
        Me.Contact.Name = "Contact"
        Me.Contact.Text = "Cégnév:"
        Me.AvailContact.Location = New System.Drawing.Point(100, 72)
        Me.AvailContact.Size = New System.Drawing.Size(240, 20)
        Me.AvailContact.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.AvailDV, "avail_Contact"))
        Me.AvailSpam.Location = New System.Drawing.Point(348, 72)
        Me.AvailSpam.Text = "Spam"
        Me.AvailSpam.DataBindings.Add(New System.Windows.Forms.Binding("Checked", Me.AvailDV, "avail_Spam"))
        '
        'PhonePNL
        '
        Me.PhonePNL.Controls.AddRange(New System.Windows.Forms.Control() {Me.Prefix, Me.AvailPrefix, Me.Number, Me.AvailNumber, Me.Contact1, Me.AvailContact1, Me.AvailSpam1})
        Me.PhonePNL.Location = New System.Drawing.Point(144, 12)
        Me.PhonePNL.Name = "PhonePNL"
        Me.PhonePNL.Size = New System.Drawing.Size(448, 100)
        Me.Prefix.Text = "Előhívó:"
        Me.AvailPrefix.Location = New System.Drawing.Point(100, 0)
        Me.AvailPrefix.Name = "AvailPrefix"
        Me.AvailPrefix.Size = New System.Drawing.Size(60, 20)
        Me.AvailPrefix.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.AvailDV, "avail_PreFix"))
        Me.Number.Location = New System.Drawing.Point(0, 24)
        Me.Number.Text = "Szám:"
        Me.AvailNumber.Location = New System.Drawing.Point(100, 24)
        Me.AvailNumber.Name = "AvailNumber"
        Me.AvailNumber.Size = New System.Drawing.Size(120, 20)
        Me.AvailNumber.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.AvailDV, "avail_Number"))
        Me.Contact1.Location = New System.Drawing.Point(0, 48)
        Me.Contact1.Text = "Kapcsolat:"
        Me.AvailContact1.Location = New System.Drawing.Point(100, 48)
        Me.AvailContact1.Size = New System.Drawing.Size(240, 20)
        Me.AvailContact1.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.AvailDV, "avail_Contact"))
        Me.AvailSpam1.Location = New System.Drawing.Point(348, 48)
        Me.AvailSpam1.Text = "Spam"
        Me.AvailSpam1.DataBindings.Add(New System.Windows.Forms.Binding("Checked", Me.AvailDV, "avail_Spam"))
        '
        'InternetPNL
        '
        Me.InternetPNL.Controls.AddRange(New System.Windows.Forms.Control() {Me.Mail, Me.AvailInternet, Me.Contact2, Me.AvailContact2, Me.AvailSpam2, Me.Avail_EInvoiceMail})
        Me.InternetPNL.Location = New System.Drawing.Point(144, 12)
        Me.InternetPNL.Name = "InternetPNL"
        Me.InternetPNL.Size = New System.Drawing.Size(448, 100)
        Me.Mail.Text = "E-mail, web:"
        Me.AvailInternet.Location = New System.Drawing.Point(100, 0)
        Me.AvailInternet.Name = "AvailInternet"
        Me.AvailInternet.Size = New System.Drawing.Size(300, 20)
        Me.AvailInternet.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.AvailDV, "avail_Internet"))
        Me.Contact2.Location = New System.Drawing.Point(0, 24)
        Me.Contact2.Text = "Kapcsolat:"
        Me.AvailContact2.Location = New System.Drawing.Point(100, 24)
        Me.AvailContact2.Size = New System.Drawing.Size(240, 20)
        Me.AvailContact2.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.AvailDV, "avail_Contact"))
        Me.AvailSpam2.Location = New System.Drawing.Point(348, 24)
        Me.AvailSpam2.Text = "Spam"
        Me.AvailSpam2.DataBindings.Add(New System.Windows.Forms.Binding("Checked", Me.AvailDV, "avail_Spam"))
        Me.Avail_EInvoiceMail.Location = New System.Drawing.Point(100, 48)
        Me.Avail_EInvoiceMail.Text = "E-számla"
        Me.Avail_EInvoiceMail.DataBindings.Add(New System.Windows.Forms.Binding("Checked", Me.AvailDV, "avail_EInvoiceMail"))
        '
        'AvailGrid
        '
        Me.Controls.Add(Me._DataGrid)
        Me.Controls.Add(Me.oEditPNL)
        Me.Name = "AvailGrid"
        Me.Size = New System.Drawing.Size(600, 200)
        Me.ReadOnly = Me._ReadOnly
    End Sub

End Class
