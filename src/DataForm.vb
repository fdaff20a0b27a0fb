''' <summary>
''' The data-entry form that an AvailGrid sits on (its ParentDataForm).
''' </summary>
Public Class DataForm
    Inherits System.Windows.Forms.Form
End Class
