Imports Npgsql

Namespace Cylaza.Mediware.CAS.Domain
    ''' <summary>
    ''' Comment: Reads the requisitions that still have open lines. The database is named by the
    ''' "StoreReq" connection string in the configuration.
    ''' </summary>
    Public Class IndentBLL
        ''' <summary>The still-pending lines of one user's requisitions of a type, at one outlet, within the dates.</summary>
        Public Function GetStoreReqPendingList(ByVal sType As String, ByVal sUserCode As String, ByVal sHoCode As String, ByVal sOutletCode As String, ByVal dFromDate As Date, ByVal dToDate As Date, ByVal sCondition As String) As DataTable
            Dim dt As New DataTable
            ' The join gives one row per detail line, so a requisition with two pending lines
            ' appears twice. BETWEEN includes both ends, so a line dated exactly on the from date
            ' is kept. The quoted aliases keep the upper-case column names, because PostgreSQL
            ' folds unquoted names to lower case.
            Dim strSql As String = "SELECT h.sr_no AS ""SR_NO"", h.sr_date AS ""SR_DATE"", d.srd_item AS ""SRD_ITEM"", d.srd_qty AS ""SRD_QTY"", d.srd_priority AS ""SRD_PRIORITY""" &
                " FROM sr_hdr h JOIN sr_dtl d ON d.sr_no = h.sr_no WHERE d.srd_status = 'P' AND h.sr_type = @type AND h.user_code = @user" &
                " AND h.ho_code = @ho AND h.outlet_code = @outlet AND h.sr_date BETWEEN CAST(@from AS date) AND CAST(@to AS date)"
            Using con As New NpgsqlConnection(ConfigurationManager.ConnectionStrings("StoreReq").ConnectionString), da As New NpgsqlDataAdapter(strSql, con)
                With da.SelectCommand.Parameters
                    .AddWithValue("type", sType)
                    .AddWithValue("user", sUserCode)
                    .AddWithValue("ho", sHoCode)
                    .AddWithValue("outlet", sOutletCode)
                    ' .Date drops the time of day, so both bounds are whole calendar days.
                    .AddWithValue("from", dFromDate.Date)
                    .AddWithValue("to", dToDate.Date)
                End With
                ' Fill opens and closes the connection itself. A database failure throws out of
                ' the Using block after the adapter and connection are disposed.
                da.Fill(dt)
            End Using
            Return dt
        End Function
    End Class
End Namespace
