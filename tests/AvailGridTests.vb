Imports System.Data.SqlClient
Imports CaltaVik

''' <summary>
''' The control on a shown form, as a program uses it, against the SQL Server stand-in that tests/run
''' starts. Each test has an owner of its own.
''' </summary>
Public Class AvailGridTests
    Implements IDisposable

    Private Shared LastOwner As Integer
    Private ReadOnly Owner As Integer = Threading.Interlocked.Increment(LastOwner)
    Private ReadOnly Form As New Form
    Private Grid As AvailGrid

    Public Sub New()
        Globals.ConnectionString = Environment.GetEnvironmentVariable("AVAILGRID_CONNECTION")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Form.Dispose()
    End Sub

    ''' <summary>
    ''' Runs Sql on a connection of the test's own, with the owner as @0 and the values as @1, @2...
    ''' </summary>
    Private Function Execute(ByVal Sql As String, ByVal ParamArray Values() As Object) As Object
        Using Connection As New SqlConnection(Globals.ConnectionString), Command As New SqlCommand(Sql, Connection)
            Command.Parameters.AddWithValue("@0", Owner)
            For i As Integer = 1 To Values.Length
                Command.Parameters.AddWithValue("@" & i, Values(i - 1))
            Next
            Connection.Open()
            Return Command.ExecuteScalar()
        End Using
    End Function

    Private Sub Insert(ByVal Columns As String, ByVal ParamArray Values() As Object)
        Execute("INSERT INTO objAvail (avail_ForeignTable, avail_ForeignId, " & Columns & ") VALUES ('test', @0, @" & _
                String.Join(", @", Enumerable.Range(1, Values.Length)) & ")", Values)
    End Sub

    Private Function Count(ByVal Condition As String, ByVal ParamArray Values() As Object) As Integer
        Return Execute("SELECT COUNT(*) FROM objAvail WHERE avail_ForeignId = @0 AND " & Condition, Values)
    End Function

    Private Sub Show(Optional ByVal Control As AvailGrid = Nothing)
        Grid = If(Control, New AvailGrid())
        Grid.CountryTable = "istCountry"
        Grid.ForeignTable = "test"
        Grid.ForeignId = Owner
        Form.Controls.Add(Grid)
        Form.Show()
        Application.DoEvents()
    End Sub

    Private Function Find(Of T As Control)(ByVal Name As String) As T
        Return Grid.Controls.Find(Name, True)(0)
    End Function

    Private Function Shown() As DataView
        Return Find(Of DataGrid)("_DataGrid").DataSource
    End Function

    ''' <summary>
    ''' The items of the grid's context menu, or of its submenu Path.
    ''' </summary>
    Private Function Menu(ByVal ParamArray Path() As String) As ToolStripItem()
        Dim Items As ToolStripItemCollection = Find(Of DataGrid)("_DataGrid").ContextMenuStrip.Items
        For Each Text As String In Path
            Items = CType(Items.Cast(Of ToolStripItem).First(Function(i) i.Text = Text), ToolStripMenuItem).DropDownItems
        Next
        Return Items.Cast(Of ToolStripItem).ToArray()
    End Function

    Private Sub Click(ByVal Text As String)
        Menu().First(Function(i) i.Text = Text).PerformClick()
    End Sub

    ''' <summary>
    ''' Types into a box, or picks an item of a list, as a user does: it takes the focus, and leaving it
    ''' hands the value to its binding.
    ''' </summary>
    Private Sub Enter(ByVal Name As String, ByVal Value As Object)
        Dim Box As Control = Find(Of Control)(Name)
        Box.Focus()
        If TypeOf Box Is TextBox Then Box.Text = Value Else CType(Box, ListControl).SelectedIndex = Value
        Form.ValidateChildren()
    End Sub

    Private Sub Tick(ByVal Index As Integer, ByVal Checked As Boolean)
        Find(Of CheckedListBox)("AvailTypeList").SetItemChecked(Index, Checked)
    End Sub

    Private Sub Save()
        Find(Of Button)("SaveBTN").PerformClick()
    End Sub

    Private Function Mark(ByVal Box As String) As String
        Dim Provider As ErrorProvider = GetType(AvailGrid).GetProperty("_ErrorProvider", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(Grid)
        Return Provider.GetError(Find(Of Control)(Box))
    End Function

    <Fact> Public Sub LoadShowsExactlyTheOwnersRowsAndTheLists()
        Insert("avail_AvailType, avail_City", Avail.AvailType.Addres, "Budapest")
        Insert("avail_AvailType, avail_Number", Avail.AvailType.Phone, "123-4567")
        Execute("INSERT INTO objAvail (avail_ForeignTable, avail_ForeignId) VALUES ('other', @0), ('test', @0 + 1000)")
        Show()
        Assert.Equal(2, Shown().Count)
        Assert.Equal(4, Find(Of ComboBox)("AvailCountry").Items.Count)
        Assert.Equal(5, Find(Of ComboBox)("AvailCity").Items.Count)
    End Sub

    <Fact> Public Sub FilterShowsOnlyItsType()
        For Each Type As Avail.AvailType In {Avail.AvailType.Addres, Avail.AvailType.Phone, Avail.AvailType.Phone, Avail.AvailType.Internet}
            Insert("avail_AvailType", Type)
        Next
        Show()
        For Each Choice In {("Telefonok", 2), ("Internet", 1), ("Címek", 1), ("Mind", 4)}
            Click(Choice.Item1)
            Assert.Equal(Choice.Item2, Shown().Count)
        Next
    End Sub

    <Fact> Public Sub ReadOnlySwitchesTheCommandsAndTheMenu()
        Dim Filters() As String = {"Mind", "Címek", "Telefonok", "Internet"}
        Show()
        Assert.Equal(Filters, Menu().Select(Function(i) i.Text))
        Grid.ReadOnly = False
        Assert.Equal({"Új", "Módosítás", "Törlés", "Szűrés"}, Menu().Select(Function(i) i.Text))
        Assert.True(Menu().All(Function(i) i.Enabled))
        Assert.Equal(Filters, Menu("Szűrés").Select(Function(i) i.Text))
        Grid.ReadOnly = True
        Assert.Equal(Filters, Menu().Select(Function(i) i.Text))
    End Sub

    <Fact> Public Sub AvailGridTypeSwitchesTheLabelAndTheLists()
        Show()
        Grid.ReadOnly = False
        Grid.AvailGridType = Enums.AvailGridType.Company
        Click("Új")
        Assert.Equal("Száml.név:", Find(Of Label)("Contact").Text)
        Assert.Equal({"Telephely", "Posta", "Számlázási"}, Find(Of CheckedListBox)("AvailTypeList").Items.Cast(Of String))
        Grid.AvailGridType = Enums.AvailGridType.Personal
        Enter("AvailType", Avail.AvailType.Phone)
        Enter("AvailType", Avail.AvailType.Addres)
        Assert.Equal("Cégnév:", Find(Of Label)("Contact").Text)
        Assert.Equal({"Lakcím", "Postai", "Számlázási", "Munkahelyi"}, Find(Of CheckedListBox)("AvailTypeList").Items.Cast(Of String))
    End Sub

    <Fact> Public Sub LookUpsAnswerFromTheLoadedRows()
        Insert("avail_AvailType, avail_PostCode, avail_City, avail_Address, avail_Country, avail_Home", Avail.AvailType.Addres, "6720", "Szeged", "Kárász u. 1.", 1, True)
        Insert("avail_AvailType, avail_Address, avail_Work", Avail.AvailType.Addres, "Posta u. 2.", True)
        Insert("avail_AvailType, avail_PreFix, avail_Number, avail_Mobile", Avail.AvailType.Phone, "+36 30", "123-4567", True)
        Insert("avail_AvailType, avail_Number, avail_Fax", Avail.AvailType.Phone, "765-4321", True)
        Insert("avail_AvailType, avail_WebPage", Avail.AvailType.Internet, True)
        Insert("avail_AvailType, avail_Internet, avail_Mail", Avail.AvailType.Internet, "info@ceg.hu", True)
        Insert("avail_AvailType, avail_Internet, avail_Mail, avail_EInvoiceMail", Avail.AvailType.Internet, "szamla@ceg.hu", True, True)
        Show()
        With Grid.GetAddress(Avail.AddressType.Home)
            Assert.Equal({"6720", "Szeged", "Kárász u. 1.", "1", ""}, {.PostCode, .City, .Street, .Country.ToString(), .Contact})
        End With
        Assert.Equal("Szeged", Grid(Avail.AddressType.Home)(0).City)
        Assert.Null(Grid(Avail.AddressType.Post))
        Assert.Equal({"", "Szeged"}, {Grid.GetAddress(Avail.AddressType.Post).City, Grid.GetAddress(False, True, False, True).City & Grid.GetAddress(True, False, False, False).City})
        ' A row's empty columns read as "" and its empty country as 0.
        With Grid.GetAddress(False, True, False, True)
            Assert.Equal({"", "", "Posta u. 2.", "0"}, {.PostCode, .City, .Street, .Country.ToString()})
        End With
        Assert.Equal({"Posta u. 2.", "0"}, {Grid(Avail.AddressType.Work)(0).Street, Grid.GetAddress(Avail.AddressType.Work).Country.ToString()})
        Assert.Equal({"+36 30", "123-4567", "", "765-4321"}, {Grid.GetPhone(Avail.PhoneType.Mobile).Prefix, Grid.GetPhone(False, False, True, False).Number, Grid.GetPhone(Avail.PhoneType.Fax).Prefix, Grid.GetPhone(False, False, False, True).Number})
        Assert.Equal({"info@ceg.hu", "szamla@ceg.hu", ""}, {Grid.GetInternet(Avail.InternetType.Mail).Address, Grid.GetInternet(Avail.InternetType.Mail, True).Address, Grid.GetInternet(Avail.InternetType.WebPage).Address})
    End Sub

    <Fact> Public Sub StoredGridColoursReachTheGridOnLoad()
        Show(New AvailGrid() With {.HeaderBackColor = Drawing.Color.Red})
        Assert.Equal(Drawing.Color.Red, Find(Of DataGrid)("_DataGrid").HeaderBackColor)
    End Sub

    <Fact> Public Sub AddedEntriesReachTheDatabaseAndANewControlReadsThem()
        Show()
        Grid.ReadOnly = False
        Click("Új")
        Enter("AvailAddress", "Fő utca 1.")
        Enter("AvailCountry", 1)
        Tick(0, True)
        Save()
        Click("Új")
        Enter("AvailType", Avail.AvailType.Phone)
        Enter("AvailPrefix", "+36 1")
        Enter("AvailNumber", "234-5678")
        Tick(0, True)
        Save()
        Assert.Equal(2, Shown().Count)
        Show()
        Assert.Equal("Fő utca 1. 1", Grid.GetAddress(Avail.AddressType.Home).Street & " " & Grid.GetAddress(Avail.AddressType.Home).Country)
        Assert.Equal("234-5678", Grid.GetPhone(Avail.PhoneType.Mobile).Number)
    End Sub

    <Fact> Public Sub ModifyKeepsTheTicksAndSavesTheChange()
        Insert("avail_AvailType, avail_Number, avail_Home, avail_Fax", Avail.AvailType.Phone, "111-1111", True, True)
        Show()
        Grid.ReadOnly = False
        Click("Módosítás")
        Assert.Equal({1, 3}, Find(Of CheckedListBox)("AvailTypeList").CheckedIndices.Cast(Of Integer))
        Enter("AvailPrefix", "+36 1")
        Enter("AvailNumber", "222-2222")
        Save()
        Assert.Equal(1, Count("avail_Number = @1 AND avail_Home = 1 AND avail_Fax = 1 AND avail_Mobile = 0", "222-2222"))
    End Sub

    <Fact> Public Sub DeleteRemovesTheRowFromTheDatabase()
        Insert("avail_Number", "111-1111")
        Show()
        Grid.ReadOnly = False
        Click("Törlés")
        Assert.Equal(0, Count("1 = 1"))
        Assert.Equal(0, Shown().Count)
    End Sub

    <Fact> Public Sub CancelLeavesTheDatabaseAndTheGridAsTheyWere()
        Insert("avail_AvailType, avail_Number", Avail.AvailType.Phone, "111-1111")
        Show()
        Grid.ReadOnly = False
        For Each Command As String In {"Új", "Módosítás"}
            Click(Command)
            Enter("AvailNumber", "222-2222")
            Find(Of Button)("CancelBTN").PerformClick()
        Next
        Assert.Equal("111-1111", Shown().Cast(Of DataRowView).Single()("avail_Number"))
        Assert.Equal(1, Count("avail_Number = @1", "111-1111"))
        Assert.True(Find(Of DataGrid)("_DataGrid").Visible)
    End Sub

    <Fact> Public Sub SaveRefusesWhatFailsItsPatternAndWritesNothing()
        Show()
        Grid.ReadOnly = False
        Click("Új")
        Enter("AvailType", Avail.AvailType.Phone)
        Enter("AvailPrefix", "36 1")
        Enter("AvailNumber", "-123")
        Save()
        Assert.DoesNotContain("", {Mark("AvailPrefix"), Mark("AvailNumber")})
        Enter("AvailType", Avail.AvailType.Internet)
        Enter("AvailInternet", "info.ceg.hu")
        Tick(0, True)
        Save()
        Assert.NotEqual("", Mark("AvailInternet"))
        Enter("AvailInternet", "www.ceg.hu")
        Tick(0, False)
        Tick(1, True)
        Save()
        Assert.NotEqual("", Mark("AvailInternet"))
        Assert.Equal(0, Count("1 = 1"))
        Enter("AvailInternet", "http://www.ceg.hu")
        Save()
        Assert.Equal("", Mark("AvailInternet"))
        Assert.Equal(1, Count("avail_Internet = @1 AND avail_WebPage = 1", "http://www.ceg.hu"))
    End Sub

    <Fact> Public Sub PickingAPostcodeFillsItsCityAndACityItsPostcode()
        Show()
        Grid.ReadOnly = False
        Click("Új")
        Dim PostCode As ComboBox = Find(Of ComboBox)("AvailPostCode"), City As ComboBox = Find(Of ComboBox)("AvailCity")
        PostCode.DroppedDown = True
        PostCode.SelectedIndex = PostCode.FindStringExact("6720")
        Assert.Equal("Szeged", City.Text)
        City.DroppedDown = True
        City.SelectedIndex = City.FindStringExact("Győr")
        Assert.Equal("9021", PostCode.Text)
    End Sub

    <Fact> Public Sub AControlOnTheCallersConnectionSaves()
        Using Connection As New SqlConnection(Globals.ConnectionString)
            Show(New AvailGrid(Connection))
            Grid.ReadOnly = False
            Click("Új")
            Enter("AvailType", Avail.AvailType.Internet)
            Enter("AvailInternet", "info@ceg.hu")
            Tick(0, True)
            Save()
        End Using
        Assert.Equal(1, Count("avail_Internet = @1 AND avail_Mail = 1", "info@ceg.hu"))
    End Sub
End Class
