Namespace Cylaza.Mediware.CAS.Domain

    ''' <summary>The hospital row: its details for printed headers and the decimal places of amounts.</summary>
    Public Class HospitalDto
        Public Property HospitalName As String
        Public Property HospitalAddress As String
        Public Property HospitalPhone As String
        Public Property HospitalDecimal As Integer
    End Class

End Namespace
