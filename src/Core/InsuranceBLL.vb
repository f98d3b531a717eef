Namespace Cylaza.Mediware.CAS.Core

    Public Class InsuranceBLL

        ''' <summary>The receipt of a cash collection with its patient: one row for the receipt serial and bill no.</summary>
        Public Function PrintCashCollection(ByVal rpcslno As String, ByVal billno As String) As DataTable
            Dim slno As Integer ' 0, which no receipt has, where rpcslno is not a serial
            Integer.TryParse(rpcslno, slno)
            Return GetDataTable(
                "SELECT p.ptno, p.ptcname, p.ptn_age AS age, p.ptc_sex AS sex," &
                " p.ptc_loadd1, p.ptc_loadd2, p.ptc_loadd3, p.ptc_loadd4," &
                " r.rcc_no AS rc_no, to_char(r.rcd_date, 'DD/MM/YYYY') AS receiptdate," &
                " r.rcn_cash, r.rcn_chk, r.rcn_dd, r.rcn_card, r.rcn_neft, r.rcn_amount," &
                " r.rcc_chqddno, to_char(r.rcd_chqdddate, 'DD/MM/YYYY') AS rcd_chqdddate," &
                " r.rcc_neftrefno, to_char(r.rcd_neftdate, 'DD/MM/YYYY') AS rcd_neftdate, r.rcc_remarks AS remarks" &
                " FROM receipt r JOIN patient p ON p.ptno = r.ptno" &
                " WHERE r.rcn_slno = @rpcslno AND r.rcc_billno = @billno",
                New NpgsqlParameter("rpcslno", slno),
                New NpgsqlParameter("billno", If(billno, "")))
        End Function

    End Class

End Namespace
