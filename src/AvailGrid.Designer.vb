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

End Class
