Namespace Cylaza.Mediware.CAS.Core

    Public Class GenFunction

        ''' <summary>Fills the hospital's details and the heading into a print template.</summary>
        Public Sub HospitalInformation(ByRef html As String, ByVal heading As String)
            ' Uses the first hospital row, which is the lowest hsn_id; with no hospital row the
            ' index 0 throws.
            Dim dto As HospitalDto = New HospitalBLL().Retrieve(New Criteria())(0)
            ' Each Replace swaps every occurrence of its placeholder, and the result goes back
            ' through html; placeholders absent from the template are skipped.
            html = html.Replace("[HospitalName]", dto.HospitalName) _
                       .Replace("[HospitalAddress]", dto.HospitalAddress) _
                       .Replace("[HospitalPhone]", dto.HospitalPhone) _
                       .Replace("[Heading]", heading)
        End Sub

        ''' <summary>Appends an entry to the site's log file, App_Data/ErrorLog.txt.</summary>
        Public Sub AddToLogFile(ByVal message As String, ByVal ex As Exception, ByVal moduleName As String, ByVal userName As String)
            ' ex must not be Nothing; the entry is one ' | '-joined line of stamp, message, module
            ' and user, followed by the exception's text.
            Dim entry As String = String.Join(" | ", Now.ToString("yyyy-MM-dd HH:mm:ss"), message, moduleName, userName) &
                Environment.NewLine & ex.ToString() & Environment.NewLine
            IO.File.AppendAllText(HttpContext.Current.Server.MapPath("~/App_Data/ErrorLog.txt"), entry)
        End Sub

    End Class

End Namespace
