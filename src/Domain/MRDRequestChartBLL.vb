Namespace Cylaza.Sysatro.CAS.Domain

    ''' <summary>
    ''' Each query goes through Query, which opens and disposes its own connection, so an instance
    ''' keeps no state between calls.
    ''' </summary>
    Public Class MRDRequestChartBLL

        Private Function Query(ByVal sql As String, ByVal ParamArray values() As Object) As DataTable
            Dim table As New DataTable
            Using con As New NpgsqlConnection(WebConfigurationManager.AppSettings("MRDConnection")),
                  cmd As New NpgsqlCommand(sql, con)
                For i As Integer = 0 To values.Length - 1 Step 2
                    cmd.Parameters.AddWithValue(values(i), If(values(i + 1), DBNull.Value))
                Next
                Using adapter As New NpgsqlDataAdapter(cmd)
                    ' Fill opens the still-closed connection itself and closes it again
                    ' afterwards.
                    adapter.Fill(table)
                End Using
            End Using
            Return table
        End Function

        ' The outlet's consultations, narrowed to the dates, the patient and the doctor where given.
        Public Function GetConsulationList(ByVal fromDate As Date, ByVal toDate As Date, ByVal patNo As String, ByVal docCode As String, ByVal outletCode As String) As DataTable
            Dim sql As String = "SELECT c.reqdate, c.slno, c.docode, c.ptno, p.ptname, c.ptc_desc, d.doname AS reqby, c.sesion," &
                " c.opc_token_chk, c.token, c.tslno, c.bk_slno, c.refdocode, c.mlc, c.emergency, c.visitcancel, c.pattype, c.ptc_scanned" &
                " FROM op_consultation c JOIN patient p ON p.ptno = c.ptno JOIN doctor d ON d.docode = c.docode WHERE c.outletcode = @outlet"
            ' A Date passed as Nothing is Date.MinValue, and that turns the date filter off.
            ' BETWEEN keeps both end times.
            If fromDate <> Nothing Then sql &= " AND c.reqdate BETWEEN @from AND @to"
            ' VB string comparison treats Nothing as "", so a Nothing argument also skips its
            ' filter.
            If patNo <> "" Then sql &= " AND c.ptno = @ptno"
            If docCode <> "" Then sql &= " AND c.docode = @docode"
            Return Query(sql & " ORDER BY c.reqdate", "outlet", outletCode, "from", fromDate, "to", toDate, "ptno", patNo, "docode", docCode)
        End Function

        ' One row (PT_NO) per patient with more than one consultation between the two days.
        Public Function GetMultipleVisit(ByVal fromDate As String, ByVal toDate As String, ByVal patNo As String) As DataTable
            Dim sql As String = "SELECT ptno AS pt_no FROM op_consultation WHERE TRUE"
            Dim fromDay, toDay As Date
            If fromDate IsNot Nothing Then
                ' Comparing below the next midnight keeps the whole "to" day whatever the stored
                ' time, so a visit at 23:59 on that day is still counted.
                sql &= " AND reqdate >= @from AND reqdate < @to + INTERVAL '1 day'"
                fromDay = CDate(fromDate)
                toDay = CDate(toDate)
            End If
            If patNo <> "" Then sql &= " AND ptno = @ptno"
            ' No outlet condition is applied, so visits at every outlet count toward the two that
            ' are needed.
            Return Query(sql & " GROUP BY ptno HAVING COUNT(*) > 1", "from", fromDay, "to", toDay, "ptno", patNo)
        End Function

        ' The chart check-ins of the patient's chart for the consultation.
        Public Function GetPatientTrack(ByVal ptNo As String, ByVal reqDate As Date, ByVal slNo As Integer, ByVal bkSlNo As Object) As DataTable
            Return Query("SELECT cmc_checkinslno FROM chart_checkin WHERE cmc_ptno = @ptno AND cmc_slno = @slno", "ptno", ptNo, "slno", slNo)
        End Function

        ' The movements of the patient's chart under the check-in, oldest first.
        Public Function GetChartMovement(ByVal checkInSlNo As String, ByVal ptNo As String) As DataTable
            ' A Nothing check-in or patient is sent as NULL, and "= NULL" matches no row, so the
            ' result is then empty.
            Return Query("SELECT cmc_movedate, cmc_location FROM chart_checkin WHERE cmc_checkinslno = @checkin AND cmc_ptno = @ptno" &
                         " AND cmc_movedate IS NOT NULL ORDER BY cmc_movedate", "checkin", checkInSlNo, "ptno", ptNo)
        End Function

        ' The doctors whose names hold the text.
        Public Function GetDoctors(ByVal name As String) As DataTable
            ' ILIKE ignores case, so "AVI" finds any name holding "avi". A % or _ in the text acts
            ' as a wildcard, and an empty text matches every doctor.
            Return Query("SELECT docode, doname FROM doctor WHERE doname ILIKE '%' || @name || '%' ORDER BY doname", "name", name)
        End Function

    End Class

End Namespace
