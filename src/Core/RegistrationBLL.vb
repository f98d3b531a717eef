Namespace Cylaza.Mediware.CAS.Core

    Public Class RegistrationBLL

        ''' <summary>The registration setting row; opc_newregtype "U" means the address is kept in lines 3 and 4.</summary>
        Public Function Getauthright() As DataTable
            Return GetDataTable("SELECT * FROM opconfig")
        End Function

    End Class

End Namespace
