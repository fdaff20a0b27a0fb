Namespace Enums

    ''' <summary>
    ''' Whose availabilities the grid edits: a company's or a person's.
    ''' </summary>
    Public Enum AvailGridType
        Company
        Personal
    End Enum

End Namespace
