Namespace Cylaza.Mediware.CAS.Core

    ''' <summary>Out-patient bills; the print page only creates it.</summary>
    Public Class OPBillBLL
    End Class

End Namespace
