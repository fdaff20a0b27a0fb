' Stand-in for ComponentOne's C1List combo, which no package registry serves: a Windows Forms
' combo box with a list.
Namespace Win.C1List

    Public Class C1Combo
        Inherits ComboBox
    End Class

End Namespace
