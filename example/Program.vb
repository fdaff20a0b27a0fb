' A form with one editable AvailGrid.
' Usage: Example.exe <connection string> <ForeignTable> <ForeignId>
Module Program
    Sub Main(ByVal Args() As String)
        CaltaVik.Globals.ConnectionString = Args(0)
        Dim Form As New Form With {.Text = "AvailGrid", .Width = 640, .Height = 240}
        Form.Controls.Add(New CaltaVik.AvailGrid With {.CountryTable = "istCountry", .ForeignTable = Args(1),
                                                       .ForeignId = CInt(Args(2)), .ReadOnly = False, .Dock = DockStyle.Fill})
        Application.Run(Form)
    End Sub
End Module
