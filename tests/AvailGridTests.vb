Imports System.Data.SqlClient
Imports CaltaVik

''' <summary>
''' The control on a shown form, as a program uses it, against the SQL Server stand-in that tests/run
''' starts. Each test works on an owner of its own.
''' </summary>
Public Class AvailGridTests
    Implements IDisposable

    Private Shared LastOwner As Integer
    Private ReadOnly Owner As Integer = Threading.Interlocked.Increment(LastOwner)
    Private ReadOnly Form As New Form

    Public Sub New()
        Globals.ConnectionString = Environment.GetEnvironmentVariable("AVAILGRID_CONNECTION")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Form.Dispose()
    End Sub

    Private Function Execute(ByVal Sql As String, ByVal ParamArray Values() As Object) As Object
        Using Connection As New SqlConnection(Globals.ConnectionString), Command As New SqlCommand(Sql, Connection)
            For i As Integer = 0 To Values.Length - 1
                Command.Parameters.AddWithValue("@" & i, Values(i))
            Next
            Connection.Open()
            Return Command.ExecuteScalar()
        End Using
    End Function

    ''' <summary>
    ''' Writes a row of the given owner: its type, then the named columns' values.
    ''' </summary>
    Private Sub Insert(ByVal ForeignId As Integer, ByVal Type As Integer, ByVal Columns As String, ByVal ParamArray Values() As Object)
        Execute("INSERT INTO objAvail (avail_ForeignTable, avail_ForeignId, avail_AvailType, " & Columns & ") VALUES ('test', " & _
                ForeignId & ", " & Type & ", @" & String.Join(", @", Enumerable.Range(0, Values.Length)) & ")", Values)
    End Sub

    Private Function Count(ByVal Condition As String) As Integer
        Return Execute("SELECT COUNT(*) FROM objAvail WHERE avail_ForeignId = @0 AND " & Condition, Owner)
    End Function

    Private Function Show(Optional ByVal Grid As AvailGrid = Nothing) As AvailGrid
        Grid = If(Grid, New AvailGrid())
        Grid.CountryTable = "istCountry"
        Grid.ForeignTable = "test"
        Grid.ForeignId = Owner
        Form.Controls.Add(Grid)
        Form.Show()
        Application.DoEvents()
        Return Grid
    End Function

    Private Shared Function Find(Of T As Control)(ByVal Grid As AvailGrid, ByVal Name As String) As T
        Return Grid.Controls.Find(Name, True)(0)
    End Function

    Private Shared Function Shown(ByVal Grid As AvailGrid) As Integer
        Return CType(Find(Of DataGrid)(Grid, "_DataGrid").DataSource, DataView).Count
    End Function

    ''' <summary>
    ''' The texts of the grid's context menu, or of its submenu Path.
    ''' </summary>
    Private Shared Function Menu(ByVal Grid As AvailGrid, ByVal ParamArray Path() As String) As ToolStripItemCollection
        Dim Items As ToolStripItemCollection = Find(Of DataGrid)(Grid, "_DataGrid").ContextMenuStrip.Items
        For Each Text As String In Path
            Items = CType(Items.Cast(Of ToolStripItem).First(Function(i) i.Text = Text), ToolStripMenuItem).DropDownItems
        Next
        Return Items
    End Function

    Private Shared Sub Click(ByVal Grid As AvailGrid, ByVal Text As String, ByVal ParamArray Path() As String)
        Dim Item As ToolStripItem = Menu(Grid, Path).Cast(Of ToolStripItem).First(Function(i) i.Text = Text)
        Item.PerformClick()
    End Sub

    ''' <summary>
    ''' Types Text into the box Name, or picks the item of that index in a list, and leaves the box
    ''' as a user does, which hands the value to the binding.
    ''' </summary>
    Private Sub Enter(ByVal Grid As AvailGrid, ByVal Name As String, ByVal Value As Object)
        Dim Box As Control = Find(Of Control)(Grid, Name)
        If TypeOf Box Is TextBox Then Box.Text = Value Else CType(Box, ListControl).SelectedIndex = Value
        Form.ValidateChildren()
    End Sub

    Private Shared Sub Tick(ByVal Grid As AvailGrid, ByVal Index As Integer, ByVal Checked As Boolean)
        Find(Of CheckedListBox)(Grid, "AvailTypeList").SetItemChecked(Index, Checked)
    End Sub

    Private Shared Sub Press(ByVal Grid As AvailGrid, ByVal Button As String)
        Find(Of Button)(Grid, Button).PerformClick()
    End Sub

    Private Shared Function Mark(ByVal Grid As AvailGrid, ByVal Box As String) As String
        Dim Provider As ErrorProvider = GetType(AvailGrid).GetProperty("_ErrorProvider", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(Grid)
        Return Provider.GetError(Find(Of Control)(Grid, Box))
    End Function

    Private Shared Function Texts(ByVal Items As ToolStripItemCollection) As String()
        Return Items.Cast(Of ToolStripItem).Select(Function(i) i.Text).ToArray()
    End Function

    <Fact> Public Sub LoadShowsExactlyTheOwnersRows()
        Insert(Owner, 0, "avail_City, avail_Home", "Budapest", True)
        Insert(Owner, 1, "avail_Number", "123-4567")
        Insert(Owner + 1000, 1, "avail_Number", "765-4321")
        Dim Grid As AvailGrid = Show()
        Assert.Equal(2, Shown(Grid))
        Assert.Equal(4, Find(Of ComboBox)(Grid, "AvailCountry").Items.Count)
        Assert.Equal(5, Find(Of ComboBox)(Grid, "AvailCity").Items.Count)
    End Sub

    <Fact> Public Sub FilterShowsOnlyItsType()
        Insert(Owner, 0, "avail_City", "Budapest")
        Insert(Owner, 1, "avail_Number", "123-4567")
        Insert(Owner, 1, "avail_Number", "765-4321")
        Insert(Owner, 2, "avail_Internet", "a@b.hu")
        Dim Grid As AvailGrid = Show()
        Click(Grid, "Telefonok")
        Assert.Equal(2, Shown(Grid))
        Click(Grid, "Internet")
        Assert.Equal(1, Shown(Grid))
        Click(Grid, "Címek")
        Assert.Equal(1, Shown(Grid))
        Click(Grid, "Mind")
        Assert.Equal(4, Shown(Grid))
    End Sub

    <Fact> Public Sub ReadOnlySwitchesTheCommandsAndTheMenu()
        Dim Grid As AvailGrid = Show()
        Assert.Equal({"Mind", "Címek", "Telefonok", "Internet"}, Texts(Menu(Grid)))
        Grid.ReadOnly = False
        Assert.Equal({"Új", "Módosítás", "Törlés", "Szűrés"}, Texts(Menu(Grid)))
        Assert.True(Menu(Grid).Cast(Of ToolStripItem).All(Function(i) i.Enabled))
        Assert.Equal({"Mind", "Címek", "Telefonok", "Internet"}, Texts(Menu(Grid, "Szűrés")))
        Grid.ReadOnly = True
        Assert.Equal({"Mind", "Címek", "Telefonok", "Internet"}, Texts(Menu(Grid)))
    End Sub

    <Fact> Public Sub AvailGridTypeSwitchesTheLabelAndTheLists()
        Dim Grid As AvailGrid = Show()
        Grid.ReadOnly = False
        Grid.AvailGridType = Enums.AvailGridType.Company
        Click(Grid, "Új")
        Assert.Equal("Száml.név:", Find(Of Label)(Grid, "Contact").Text)
        Assert.Equal({"Telephely", "Posta", "Számlázási"}, Find(Of CheckedListBox)(Grid, "AvailTypeList").Items.Cast(Of String))
        Find(Of ComboBox)(Grid, "AvailType").SelectedIndex = 1
        Assert.Equal({"Vonalas", "Fax", "Mobil"}, Find(Of CheckedListBox)(Grid, "AvailTypeList").Items.Cast(Of String))
        Grid.AvailGridType = Enums.AvailGridType.Personal
        Find(Of ComboBox)(Grid, "AvailType").SelectedIndex = 0
        Assert.Equal("Cégnév:", Find(Of Label)(Grid, "Contact").Text)
        Assert.Equal({"Lakcím", "Postai", "Számlázási", "Munkahelyi"}, Find(Of CheckedListBox)(Grid, "AvailTypeList").Items.Cast(Of String))
    End Sub

    <Fact> Public Sub LookUpsAnswerFromTheLoadedRows()
        Insert(Owner, 0, "avail_PostCode, avail_City, avail_Address, avail_Country, avail_Home", "6720", "Szeged", "Kárász u. 1.", 1, True)
        Insert(Owner, 1, "avail_PreFix, avail_Number, avail_Mobile", "+36 30", "123-4567", True)
        Insert(Owner, 2, "avail_Internet, avail_Mail", "info@ceg.hu", True)
        Insert(Owner, 2, "avail_Internet, avail_Mail, avail_EInvoiceMail", "szamla@ceg.hu", True, True)
        Dim Grid As AvailGrid = Show()
        Dim Home As Avail.Address = Grid.GetAddress(Avail.AddressType.Home)
        Assert.Equal({"6720", "Szeged", "Kárász u. 1.", "1", ""}, {Home.PostCode, Home.City, Home.Street, Home.Country.ToString(), Home.Contact})
        Assert.Equal("Szeged", Grid(Avail.AddressType.Home)(0).City)
        Assert.Null(Grid(Avail.AddressType.Post))
        Assert.Equal("", Grid.GetAddress(Avail.AddressType.Post).City)
        Assert.Equal("Szeged", Grid.GetAddress(False, True, False, True).City & Grid.GetAddress(True, False, False, False).City)
        Assert.Equal("+36 30 123-4567", Grid.GetPhone(Avail.PhoneType.Mobile).Prefix & " " & Grid.GetPhone(False, False, True, False).Number)
        Assert.Equal("", Grid.GetPhone(Avail.PhoneType.Fax).Number)
        Assert.Equal("info@ceg.hu", Grid.GetInternet(Avail.InternetType.Mail).Address)
        Assert.Equal("szamla@ceg.hu", Grid.GetInternet(Avail.InternetType.Mail, True).Address)
        Assert.Equal("", Grid.GetInternet(Avail.InternetType.WebPage).Address)
    End Sub

    <Fact> Public Sub StoredGridColoursReachTheGridOnLoad()
        Dim Grid As New AvailGrid() With {.HeaderBackColor = Drawing.Color.Red, .CaptionBackColor = Drawing.Color.Green}
        Show(Grid)
        Assert.Equal(Drawing.Color.Red, Find(Of DataGrid)(Grid, "_DataGrid").HeaderBackColor)
        Assert.Equal(Drawing.Color.Green, Find(Of DataGrid)(Grid, "_DataGrid").CaptionBackColor)
    End Sub

    <Fact> Public Sub AddedEntriesReachTheDatabaseAndANewControlReadsThem()
        Dim Grid As AvailGrid = Show()
        Grid.ReadOnly = False
        Click(Grid, "Új")
        Enter(Grid, "AvailAddress", "Fő utca 1.")
        Enter(Grid, "AvailCountry", 1)
        Tick(Grid, 0, True)
        Press(Grid, "SaveBTN")
        Click(Grid, "Új")
        Enter(Grid, "AvailType", 1)
        Enter(Grid, "AvailPrefix", "+36 1")
        Enter(Grid, "AvailNumber", "234-5678")
        Tick(Grid, 0, True)
        Press(Grid, "SaveBTN")
        Assert.Equal(2, Count("avail_ForeignTable = 'test'"))
        Assert.Equal(2, Shown(Grid))
        Dim Again As AvailGrid = Show()
        Assert.Equal("Fő utca 1. 1", Again.GetAddress(Avail.AddressType.Home).Street & " " & Again.GetAddress(Avail.AddressType.Home).Country)
        Assert.Equal("234-5678", Again.GetPhone(Avail.PhoneType.Mobile).Number)
    End Sub

    <Fact> Public Sub ModifyKeepsTheTicksAndSavesTheChange()
        Insert(Owner, 1, "avail_PreFix, avail_Number, avail_Home, avail_Fax", "+36 1", "111-1111", True, True)
        Dim Grid As AvailGrid = Show()
        Grid.ReadOnly = False
        Click(Grid, "Módosítás")
        Assert.Equal({1, 3}, Find(Of CheckedListBox)(Grid, "AvailTypeList").CheckedIndices.Cast(Of Integer))
        Enter(Grid, "AvailNumber", "222-2222")
        Press(Grid, "SaveBTN")
        Assert.Equal(1, Count("avail_Number = '222-2222' AND avail_Home = 1 AND avail_Fax = 1 AND avail_Mobile = 0"))
    End Sub

    <Fact> Public Sub DeleteRemovesTheRowFromTheDatabase()
        Insert(Owner, 1, "avail_Number", "111-1111")
        Dim Grid As AvailGrid = Show()
        Grid.ReadOnly = False
        Click(Grid, "Törlés")
        Assert.Equal(0, Count("1 = 1"))
        Assert.Equal(0, Shown(Grid))
    End Sub

    <Fact> Public Sub CancelLeavesTheDatabaseAndTheGridAsTheyWere()
        Insert(Owner, 1, "avail_Number", "111-1111")
        Dim Grid As AvailGrid = Show()
        Grid.ReadOnly = False
        Click(Grid, "Új")
        Enter(Grid, "AvailNumber", "222-2222")
        Press(Grid, "CancelBTN")
        Click(Grid, "Módosítás")
        Enter(Grid, "AvailNumber", "333-3333")
        Press(Grid, "CancelBTN")
        Assert.Equal(1, Shown(Grid))
        Assert.Equal("111-1111", CType(Find(Of DataGrid)(Grid, "_DataGrid").DataSource, DataView)(0)("avail_Number"))
        Assert.Equal(1, Count("avail_Number = '111-1111'"))
        Assert.Equal(1, Count("1 = 1"))
        Assert.True(Find(Of DataGrid)(Grid, "_DataGrid").Visible)
    End Sub

    <Fact> Public Sub SaveRefusesWhatFailsItsPatternAndWritesNothing()
        Dim Grid As AvailGrid = Show()
        Grid.ReadOnly = False
        Click(Grid, "Új")
        Enter(Grid, "AvailType", 1)
        Enter(Grid, "AvailPrefix", "36 1")
        Enter(Grid, "AvailNumber", "-123")
        Press(Grid, "SaveBTN")
        Assert.NotEqual("", Mark(Grid, "AvailPrefix"))
        Assert.NotEqual("", Mark(Grid, "AvailNumber"))
        Enter(Grid, "AvailType", 2)
        Enter(Grid, "AvailInternet", "info.ceg.hu")
        Tick(Grid, 0, True)
        Press(Grid, "SaveBTN")
        Assert.NotEqual("", Mark(Grid, "AvailInternet"))
        Enter(Grid, "AvailInternet", "www.ceg.hu")
        Tick(Grid, 0, False)
        Tick(Grid, 1, True)
        Press(Grid, "SaveBTN")
        Assert.NotEqual("", Mark(Grid, "AvailInternet"))
        Assert.Equal(0, Count("1 = 1"))
        Enter(Grid, "AvailInternet", "http://www.ceg.hu")
        Press(Grid, "SaveBTN")
        Assert.Equal("", Mark(Grid, "AvailInternet"))
        Assert.Equal(1, Count("avail_Internet = 'http://www.ceg.hu' AND avail_WebPage = 1"))
    End Sub

    <Fact> Public Sub PickingAPostcodeFillsItsCityAndACityItsPostcode()
        Dim Grid As AvailGrid = Show()
        Grid.ReadOnly = False
        Click(Grid, "Új")
        Dim PostCode As ComboBox = Find(Of ComboBox)(Grid, "AvailPostCode"), City As ComboBox = Find(Of ComboBox)(Grid, "AvailCity")
        PostCode.DroppedDown = True
        PostCode.SelectedIndex = PostCode.FindStringExact("6720")
        Assert.Equal("Szeged", City.Text)
        City.DroppedDown = True
        City.SelectedIndex = City.FindStringExact("Győr")
        Assert.Equal("9021", PostCode.Text)
    End Sub

    <Fact> Public Sub AControlOnTheCallersConnectionSaves()
        Using Connection As New SqlConnection(Globals.ConnectionString)
            Dim Grid As AvailGrid = Show(New AvailGrid(Connection))
            Grid.ReadOnly = False
            Click(Grid, "Új")
            Enter(Grid, "AvailType", 2)
            Enter(Grid, "AvailInternet", "info@ceg.hu")
            Tick(Grid, 0, True)
            Press(Grid, "SaveBTN")
        End Using
        Assert.Equal(1, Count("avail_Internet = 'info@ceg.hu' AND avail_Mail = 1"))
    End Sub
End Class
