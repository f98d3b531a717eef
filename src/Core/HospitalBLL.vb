Namespace Cylaza.Mediware.CAS.Core

    Public Class HospitalBLL

        Public Function Retrieve(ByVal objCriteria As Criteria) As List(Of HospitalDto)
            Dim list As New List(Of HospitalDto)
            ' Reads every hospital row ordered by hsn_id, so callers taking element 0 get the
            ' lowest id.
            For Each row As DataRow In GetDataTable("SELECT hsc_name, hsc_address, hsc_phone, hsn_decimal FROM hospital ORDER BY hsn_id").Rows
                ' ToString turns a null text column into an empty string, while Convert.ToInt32
                ' throws on a null hsn_decimal.
                list.Add(New HospitalDto With {
                    .HospitalName = row("hsc_name").ToString(),
                    .HospitalAddress = row("hsc_address").ToString(),
                    .HospitalPhone = row("hsc_phone").ToString(),
                    .HospitalDecimal = Convert.ToInt32(row("hsn_decimal"))})
            Next
            Return list
        End Function

    End Class

End Namespace
