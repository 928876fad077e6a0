Namespace Cylaza.Mediware.CAS.Domain
    Public Class IPPrescriptionBLL

        ' fromDate and toDate bound the bill dates, both inclusive; a date left at its default sets no bound.
        ' ipop "B" takes IP and OP bills alike.
        Public Function GetBilledMedicines(ByVal fromDate As Date, ByVal toDate As Date, ByVal ptNo As String, ByVal ipop As String) As DataTable
            Dim dt As New DataTable
            Using con As New SqliteConnection(ConfigurationManager.ConnectionStrings("EMR").ConnectionString)
                ' ROW_NUMBER restarts at 1 for each bill day and doctor, and larger quantities get
                ' the lower numbers. date() drops any time part, so all bills of one day group
                ' together. A bill with a NULL date fails any date bound that is set, so it is
                ' listed only when both bounds are off.
                Dim cmd As New SqliteCommand("SELECT ROW_NUMBER() OVER (PARTITION BY date(b.BMD_DATE), b.BMC_DOCODE ORDER BY bd.BDN_QTY DESC) AS slno, " &
                    "b.BMD_DATE, b.BMC_SLNO, d.DOC_CODE AS DO_CODE, d.DOC_NAME, b.BMC_IPOP, c.CMC_DESC, i.ITC_DESC, bd.BDN_QTY " &
                    "FROM BILL b JOIN BILLDETAIL bd ON bd.BDC_SLNO = b.BMC_SLNO JOIN DOCTOR d ON d.DOC_CODE = b.BMC_DOCODE " &
                    "JOIN ITEM i ON i.ITC_CODE = bd.BDC_ITCODE JOIN CATEGORY c ON c.CMC_CODE = i.ITC_CMCODE " &
                    "WHERE b.BMC_PTNO = @ptno AND (@ipop = 'B' OR b.BMC_IPOP = @ipop) " &
                    "AND (@from IS NULL OR date(b.BMD_DATE) >= date(@from)) AND (@to IS NULL OR date(b.BMD_DATE) <= date(@to)) " &
                    "ORDER BY date(b.BMD_DATE), b.BMC_DOCODE, slno", con)
                cmd.Parameters.AddWithValue("@ptno", ptNo)
                cmd.Parameters.AddWithValue("@ipop", ipop)
                ' A Date left at its default compares equal to Nothing, so it is sent as DBNull
                ' and the @from IS NULL test removes that bound. CObj gives both branches the type
                ' Object.
                cmd.Parameters.AddWithValue("@from", If(fromDate = Nothing, CObj(DBNull.Value), fromDate))
                cmd.Parameters.AddWithValue("@to", If(toDate = Nothing, CObj(DBNull.Value), toDate))
                Call New SqliteDataAdapter(cmd).Fill(dt)
            End Using
            ' When no bill matches, the table has no rows.
            Return dt
        End Function
    End Class
End Namespace
