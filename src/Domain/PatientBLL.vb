Namespace Cylaza.Mediware.CAS.Domain
    Public Class PatientBLL

        ''' <summary>
        ''' Finds the number ignoring case and returns it as stored, so "t1a" becomes "T1A" when
        ''' that patient exists. With no match, ExecuteScalar gives Nothing and the trimmed input
        ''' comes back. ptNo must not be Nothing.
        ''' </summary>
        Public Function PatientNumberConvert(ByVal ptNo As String) As String
            Using con As New SqliteConnection(ConfigurationManager.ConnectionStrings("EMR").ConnectionString)
                Dim cmd As New SqliteCommand("SELECT PTC_PTNO FROM PATIENT WHERE PTC_PTNO = @ptno COLLATE NOCASE", con)
                cmd.Parameters.AddWithValue("@ptno", ptNo.Trim)
                con.Open()
                Dim found As Object = cmd.ExecuteScalar()
                Return If(found Is Nothing, ptNo.Trim, CStr(found))
            End Using
        End Function

        Public Function GetPatientById(ByVal ptNo As String) As DataTable
            Dim dt As New DataTable
            Using con As New SqliteConnection(ConfigurationManager.ConnectionStrings("EMR").ConnectionString)
                ' Age is the year difference, less one when today's month-day sorts before the
                ' birth month-day; the comparison yields 1 or 0. Checked in March of the 36th year
                ' after a mid-June birth, this gives 36 - 1 = 35. A NULL birth date gives a NULL
                ' age.
                Dim cmd As New SqliteCommand("SELECT PTC_PTNAME, PTC_SEX, PTC_LOPHONE, PTC_LOADD1, " &
                    "strftime('%Y', 'now', 'localtime') - strftime('%Y', PTD_DOB) - (strftime('%m-%d', 'now', 'localtime') < strftime('%m-%d', PTD_DOB)) AS PtAge " &
                    "FROM PATIENT WHERE PTC_PTNO = @ptno", con)
                ' Unlike PatientNumberConvert, this match has no COLLATE NOCASE.
                cmd.Parameters.AddWithValue("@ptno", ptNo)
                Call New SqliteDataAdapter(cmd).Fill(dt)
            End Using
            Return dt
        End Function
    End Class
End Namespace
