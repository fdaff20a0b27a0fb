Imports System.ComponentModel
Imports System.Data.SqlClient

Public Module Globals

    Public ConnectionString As String = ""

    ''' <summary>
    ''' False while the forms designer hosts the control, True at run time.
    ''' </summary>
    Public ReadOnly Property RunTime() As Boolean
        Get
            Return LicenseManager.UsageMode = LicenseUsageMode.Runtime
        End Get
    End Property

    ''' <summary>
    ''' Runs SQL on Connection, or on a connection made from ConnectionString when it is Nothing, and
    ''' loads its rows into Table, emptied first when ClearTable is set. A Timeout below 0 keeps the
    ''' command's default.
    ''' </summary>
    Public Sub ExecuteReader(ByVal SQL As String, ByVal Parameters() As SqlParameter, ByVal Table As DataTable, _
                             ByVal ClearTable As Boolean, ByVal Connection As SqlConnection, ByVal Timeout As Integer)
        Using Adapter As New SqlDataAdapter(SQL, If(Connection, New SqlConnection(ConnectionString)))
            If Parameters IsNot Nothing Then Adapter.SelectCommand.Parameters.AddRange(Parameters)
            If Timeout >= 0 Then Adapter.SelectCommand.CommandTimeout = Timeout
            If ClearTable Then Table.Clear()
            Adapter.Fill(Table)
        End Using
    End Sub

End Module
