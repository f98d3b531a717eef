Namespace Cylaza.Mediware.CAS.Domain

    ''' <summary>Search criteria handed to a BLL's Retrieve; the print page asks with none.</summary>
    Public Class Criteria
    End Class

End Namespace
