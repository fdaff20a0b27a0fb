Namespace Avail

    ''' <summary>
    ''' The values of avail_AvailType, in the order of the AvailType combo's items.
    ''' </summary>
    Public Enum AvailType
        ''' <summary>
        ''' The numbers 0, 1 and 2 also appear as literals in the grid's row filters
        ''' "avail_AvailType = 0/1/2", so renumbering these members would break those lookups.
        ''' </summary>
        Addres = 0
        Phone = 1
        Internet = 2
    End Enum

    ''' <summary>
    ''' These members are only matched by name in Select Case to pick a flag column such as
    ''' avail_Post, so their numeric values are never stored.
    ''' </summary>
    Public Enum AddressType
        Home
        Post
        Invoice
        Work
    End Enum

    Public Enum PhoneType
        Home
        Work
        Mobile
        Fax
    End Enum

    Public Enum InternetType
        Mail
        WebPage
    End Enum

    ''' <summary>
    ''' Every field is set once in the constructor; the grid passes country 0 when avail_Country is
    ''' DBNull.
    ''' </summary>
    Public Class Address
        Public ReadOnly PostCode, City, Street As String
        Public ReadOnly Country As Int32
        Public ReadOnly Contact As String

        ''' <summary>
        ''' Contact may be DBNull, which reads back as "".
        ''' </summary>
        Public Sub New(ByVal PostCode As String, ByVal City As String, ByVal Street As String, ByVal Country As Int32, ByVal Contact As Object)
            Me.PostCode = PostCode
            Me.City = City
            Me.Street = Street
            Me.Country = Country
            Me.Contact = Contact.ToString()
        End Sub
    End Class

    Public Class Phone
        Public ReadOnly Prefix, Number As String

        Public Sub New(ByVal Prefix As String, ByVal Number As String)
            Me.Prefix = Prefix
            Me.Number = Number
        End Sub
    End Class

    ''' <summary>
    ''' Mail and web rows both keep their text in avail_Internet, so one field serves either type.
    ''' </summary>
    Public Class Internet
        Public ReadOnly Address As String

        Public Sub New(ByVal Address As String)
            Me.Address = Address
        End Sub
    End Class

End Namespace
