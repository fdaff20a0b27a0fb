''' <summary>
''' The control's tables, with the columns of CaltaVik.sql. New rows start as addresses, with ""
''' in their text columns and False in their flags; objAvail's key counts down from -1 until the
''' database gives the real one.
''' </summary>
Public Class BaseDataSet
    Inherits System.Data.DataSet

    Public ReadOnly objAvail As DataTable = AddTable("objAvail", "avail_UniId avail_ForeignId avail_AvailType avail_Country", _
        "avail_ForeignTable avail_PostCode avail_City avail_Address avail_PreFix avail_Number avail_Internet avail_Contact", _
        "avail_Home avail_Post avail_Invoice avail_Work avail_Mobile avail_Fax avail_Mail avail_WebPage avail_EInvoiceMail avail_Spam")
    Public ReadOnly istCountry As DataTable = AddTable("istCountry", "country_UniId", "country_NameHun", "")
    Public ReadOnly istCity As DataTable = AddTable("istCity", "city_UniId", "city_PostCode city_Name", "")

    Public Sub New()
        With Me.objAvail.Columns("avail_UniId")
            .AutoIncrement = True
            .AutoIncrementSeed = -1
            .AutoIncrementStep = -1
        End With
        Me.objAvail.Columns("avail_AvailType").DefaultValue = Avail.AvailType.Addres
    End Sub

    Private Function AddTable(ByVal Name As String, ByVal IntColumns As String, ByVal TextColumns As String, ByVal BitColumns As String) As DataTable
        Dim Table As DataTable = Me.Tables.Add(Name)
        For Each Column As String In IntColumns.Split(" "c)
            Table.Columns.Add(Column, GetType(Int32))
        Next
        For Each Column As String In TextColumns.Split(" "c)
            Table.Columns.Add(Column, GetType(String)).DefaultValue = ""
        Next
        For Each Column As String In BitColumns.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
            Table.Columns.Add(Column, GetType(Boolean)).DefaultValue = False
        Next
        Table.PrimaryKey = New DataColumn() {Table.Columns(0)}
        Return Table
    End Function
End Class
