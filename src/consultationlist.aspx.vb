' The page lists consultation records in a grid, filtered by an optional date and time range, a
' patient number or a doctor, and can show a tracking chart for one record in an iframe. On the
' first request it sets a default range, checks the session and fills the grid. Later searches go
' through btnShow_Click, which validates the inputs and then calls FillConsultationList. That
' method queries the rows, adds two computed columns through per-row lookups, and binds the
' result. Client behaviour is driven by RunScript, which registers JavaScript blocks such as
' Showdatepicker, datehide and ShowError on each request.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Web.SessionState

Public Class ConsultationList
    Inherits System.Web.UI.Page
    Implements IRequiresSessionState

    Protected WithEvents Head1 As Global.System.Web.UI.HtmlControls.HtmlHead
    Protected WithEvents ScriptManager1 As Global.System.Web.UI.ScriptManager
    Protected WithEvents divLoadMessage As Global.System.Web.UI.UpdateProgress
    Protected WithEvents lblptno As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents txtptno As Global.System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents ChkDate As Global.System.Web.UI.HtmlControls.HtmlInputCheckBox
    Protected WithEvents LalReqOrApr As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents lbldate As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents txtReqFrom As Global.System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents Label1 As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents txtReqTo As Global.System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents lblDoctor As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents txtDoctor As Global.System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents hidDocCode As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hdnslno As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hdnptid As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents btnShow As Global.System.Web.UI.WebControls.Button
    Protected WithEvents optChartout As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton
    Protected WithEvents grdChartList As Global.System.Web.UI.WebControls.GridView
    Protected WithEvents iFrameGraphPage1 As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents Hidden1 As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents iFrameGraphPage As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents divchartmove As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents UpdatePanel1 As Global.System.Web.UI.UpdatePanel
    Protected WithEvents SummaryDiv As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents hdnchkouttype As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents btnload As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents btnchkoutlet As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents btngrph As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents hdnseldoc As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents UpdatePanel2 As Global.System.Web.UI.UpdatePanel
    Protected WithEvents consulationlist As Global.System.Web.UI.HtmlControls.HtmlForm

    ''' <summary>
    ''' Shared helper used here for the session check, date parsing and error logging.
    ''' </summary>
    Private _genFun As GenFunction = New GenFunction

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not IsPostBack Then
            ' On a first request the default window runs from four hours ago to fifteen minutes
            ' ahead. At 10:00 AM, for example, From is 06:00 AM and To is 10:15 AM. The invariant
            ' culture keeps the text in the same pattern that ConvertToDate later parses.
            txtReqTo.Value = DateTime.Now.AddMinutes(15).ToString("dd/MM/yyyy hh:mm tt", System.Globalization.CultureInfo.InvariantCulture)
            txtReqFrom.Value = DateTime.Now.AddHours(-4).ToString("dd/MM/yyyy hh:mm tt", System.Globalization.CultureInfo.InvariantCulture)
            _genFun.CheckSession()
            txtptno.Focus()
            optChartout.Checked = True
            FillConsultationList()
        End If
        ' This runs on every request, postbacks included, wrapped in document ready, so the date
        ' picker is set up again after each round trip.
        RunScript("Showdatepicker();", True)
    End Sub
    'Start Fills the table with Consultation List
    Public Function FillConsultationList() As Boolean
        Dim tblchartList As New DataTable
        Dim objPatient As New Cylaza.Sysatro.CAS.Domain.PatientBLL
        Dim fromDate, toDate As Date
        Dim PatNo As String = ""
        Dim objChartList As New Cylaza.Sysatro.CAS.Domain.MRDRequestChartBLL
        Dim DocCode As String = ""

        Try

            If txtptno.Value <> "" Then
                ' The typed patient number is normalised and written back, so the box shows the
                ' same value that was searched.
                PatNo = objPatient.PatientNumberConvert(txtptno.Value)
                txtptno.Value = PatNo
            End If
            If txtDoctor.Value <> "" Then
                ' The doctor code comes from the hidden field, but only while the visible doctor
                ' text is non-empty. Clearing the text drops the doctor filter even if the hidden
                ' field still holds a code.
                DocCode = hidDocCode.Value
            End If

            ' When the date box is checked, the range takes precedence and patient and doctor
            ' values, possibly empty, are passed along with it.
            If ChkDate.Checked = True Then
                _genFun.ConvertToDate(txtReqTo.Value, toDate, "dd/MM/yyyy hh:mm tt")
                _genFun.ConvertToDate(txtReqFrom.Value, fromDate, "dd/MM/yyyy hh:mm tt")
                tblchartList = objChartList.GetConsulationList(fromDate, toDate, PatNo, DocCode, Session("MRDOutletCode"))
                ' The If body is empty on purpose: rows that were found fall through to the
                ' enrichment steps below.
                If tblchartList.Rows.Count > 0 Then
                Else
                    clearrepeater()
                    Return False
                End If

            Else
                ' Without a date range, patient number is preferred, and the doctor alone is used
                ' only when no patient number was entered.
                If PatNo <> "" Then
                    tblchartList = objChartList.GetConsulationList(Nothing, Nothing, PatNo, DocCode, Session("MRDOutletCode"))
                    If tblchartList.Rows.Count > 0 Then
                    Else
                        RunScript("Showdatepicker();", False)
                        clearrepeater()
                        Return False
                    End If
                Else
                    If DocCode <> "" Then
                        tblchartList = objChartList.GetConsulationList(Nothing, Nothing, "", DocCode, Session("MRDOutletCode"))
                        If tblchartList.Rows.Count > 0 Then
                        Else
                            RunScript("Showdatepicker();", False)
                            clearrepeater()
                            Return False
                        End If

                    Else
                        ' With no criteria, tblchartList stays a column-less empty table. The code
                        ' below still adds columns and binds zero rows.
                        RunScript("Showdatepicker();", False)
                        txtptno.Focus()

                    End If

                End If


            End If
            ' The range is parsed again here for the multiple-visit lookup that follows.
            If ChkDate.Checked = True Then
                _genFun.ConvertToDate(txtReqTo.Value, toDate, "dd/MM/yyyy hh:mm tt")
                _genFun.ConvertToDate(txtReqFrom.Value, fromDate, "dd/MM/yyyy hh:mm tt")
            End If
            tblchartList.Columns.Add("MultipleVisit")
            ''This is for multiple visit
            Dim tblMultipleVisit As New DataTable
            ' CStr of the Date part drops the time, so this lookup covers whole days, formatted by
            ' the current culture.
            If ChkDate.Checked = True And txtReqTo.Value <> "" And txtReqFrom.Value <> "" Then
                tblMultipleVisit = objChartList.GetMultipleVisit(CStr(fromDate.Date), CStr(toDate.Date), PatNo)
            Else
                tblMultipleVisit = objChartList.GetMultipleVisit(Nothing, Nothing, PatNo)
            End If
            tblchartList.Columns.Add("CHECKINSLNO")
            Dim dtchecked As New DataTable
            ' One GetPatientTrack call is made per grid row. A null REQDATE leaves reqDate at its
            ' default value, Date.MinValue.
            For Each dr As DataRow In tblchartList.Rows
                Dim reqDate As Date
                If Not IsDBNull(dr("REQDATE")) Then reqDate = dr("REQDATE")
                dtchecked = objChartList.GetPatientTrack(dr("ptno"), reqDate, dr("SLNO"), dr("BK_SLNO"))

                If dtchecked IsNot Nothing _
                          AndAlso dtchecked.Rows.Count > 0 Then

                    ' The first tracking row with a non-empty cmc_checkinslno supplies the value.
                    ' Otherwise the column gets an empty string.
                    If dtchecked.Select("cmc_checkinslno<>''").Count() > 0 Then
                        dr("CHECKINSLNO") = dtchecked.Select("cmc_checkinslno<>''")(0).Item("cmc_checkinslno")

                    Else
                        dr("CHECKINSLNO") = ""
                    End If

                Else
                    dr("CHECKINSLNO") = ""
                End If

            Next
            If tblMultipleVisit IsNot Nothing _
                             AndAlso tblMultipleVisit.Rows.Count > 0 Then

                For Each dr As DataRow In tblchartList.Rows


                    ' A row is marked Y when its PTNO appears as Pt_no in the multiple-visit
                    ' table. For example, PTNO 123 is matched by the filter Pt_no='123'.
                    If tblMultipleVisit.Select("Pt_no='" & dr.Item("PTNO") & "'", "").Count() > 0 Then
                        dr.Item("MultipleVisit") = "Y"

                    Else
                        dr.Item("MultipleVisit") = "N"
                    End If

                Next


            Else
                ' With no multiple-visit data at all, every row is marked N.
                For Each dr As DataRow In tblchartList.Rows
                    dr.Item("MultipleVisit") = "N"
                Next
            End If

            'Shows the query result in the repeater 
            If tblchartList IsNot Nothing AndAlso tblchartList.Rows.Count > 0 Then
                grdChartList.DataSource = tblchartList
                grdChartList.DataBind()
            Else
                ' An empty string as the data source enumerates no items, so the grid renders with
                ' zero rows.
                grdChartList.DataSource = ""
                grdChartList.DataBind()
            End If

            Return True
        Catch ex As Exception
            ' The log entry records the method name, the message and the raw request URL, and the
            ' caller receives False.
            _genFun.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name _
                                                      & " , Exception: " & ex.Message & " Exception Path : " & _
                                                      HttpContext.Current.Request.RawUrl, ex, "", "")
            Return False
        End Try
    End Function
    'Clears the repeater for the no results get after a query
    Public Function clearrepeater() As Boolean
        grdChartList.DataSource = ""
        grdChartList.DataBind()
        Return True
    End Function
    Protected Sub btnShow_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnShow.Click
        ' With the date filter on, both From and To must be filled. With it off, a patient number
        ' is required, so a doctor-only search cannot start from this button.
        If ChkDate.Checked = True Then
            If txtReqFrom.Value = "" Then
                clearrepeater()
                RunScript("ShowError('Warning','From date cannot be blank')", False)
                RunScript("Showdatepicker();", False)
                Exit Sub
            End If
            If txtReqTo.Value = "" Then
                clearrepeater()
                RunScript("ShowError('Warning','To date cannot be blank')", False)
                RunScript("Showdatepicker();", False)
                Exit Sub
            End If
        Else
            If txtptno.Value = "" Then
                clearrepeater()


                RunScript("ShowError('Warning','Enter a valid Patient ID ')", False)
                RunScript("Showdatepicker();", False)
                If ChkDate.Checked = False Then
                    RunScript("datehide();", False)
                End If
                Exit Sub
            End If



        End If
        ' The list is refreshed only while the chart-out option is selected.
        If optChartout.Checked = True Then
            FillConsultationList()
        End If

        ' Scripts are registered as separate blocks and run in registration order. The date inputs
        ' are hidden again whenever the filter is off.
        If ChkDate.Checked = False Then

            RunScript("datehide();", False)
        End If
        RunScript("Showdatepicker();", False)
        RunScript("scrolltbl();", False)
    End Sub

    ''' <summary>
    ''' When addScriptTag is True, the script is wrapped in jQuery document ready.
    ''' </summary>
    Private Sub RunScript(ByVal Script As String, Optional ByVal addScriptTag As Boolean = False)
        If addScriptTag Then
            Script = "$(document).ready(function() {   " + Script + "});"
        End If
        ' The key combines the current second with a Rnd value so that several calls in one
        ' request get distinct keys. A repeated key for the same type would cause the later block
        ' to be dropped.
        ScriptManager.RegisterClientScriptBlock(Me, Me.GetType(), DateTime.Now.ToString("yyyyMMddHHmmss") & Rnd(1500), Script, True)
    End Sub

    Public Sub DrawTrackingDiagram()

        ' The chart page address is built from the serial number and patient id held in hidden
        ' fields posted with the form.
        iFrameGraphPage.Attributes.Add("src", "../MRD/TrackChart.aspx?" + "refno=" + hdnslno.Value + "&ptno=" + hdnptid.Value)


    End Sub

    Protected Sub btngrph_ServerClick(ByVal sender As Object, ByVal e As EventArgs) Handles btngrph.ServerClick
        DrawTrackingDiagram()
        ' After setting the iframe source, this shows the container div that holds the chart.
        RunScript("$('#divchartmove').show();", False)
    End Sub

    ''' <summary>
    ''' Keeps the first row for each value of columnName and removes later duplicates from the table
    ''' that was passed in, which is also the one returned. For example, values A, B, A leave A, B.
    ''' Duplicates are collected first and removed after the loop, because removing rows inside For
    ''' Each would break the enumeration.
    ''' </summary>
    Protected Function DeleteDuplicateFromDataTable(ByVal dtDuplicate As DataTable, ByVal columnName As String) As DataTable
        Dim ht As Hashtable = New Hashtable()
        Dim arrDuplicateRows As ArrayList = New ArrayList()
        Dim row, rowDuplicate As DataRow
        For Each row In dtDuplicate.Rows
            If ht.Contains(row(columnName)) Then
                arrDuplicateRows.Add(row)
            Else
                ht.Add(row(columnName), String.Empty)
            End If
        Next
        For Each rowDuplicate In arrDuplicateRows
            dtDuplicate.Rows.Remove(rowDuplicate)
        Next
        Return dtDuplicate
    End Function

    Protected Sub grdChartList_PreRender(sender As Object, e As System.EventArgs) Handles grdChartList.PreRender
        ' This is skipped when the grid has no data rows. Otherwise the header is moved into a
        ' thead section, which client scripts such as scrolltbl can rely on.
        If (grdChartList.Rows.Count > 0) Then
            grdChartList.UseAccessibleHeader = True
            grdChartList.HeaderRow.TableSection = TableRowSection.TableHeader
        End If
    End Sub

    Protected Sub grdChartList_RowDataBound(sender As Object, e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles grdChartList.RowDataBound
        Try
            ' The header row is marked as thead while binding, and PreRender repeats this on the
            ' bound header.
            If e.Row.RowType = DataControlRowType.Header Then
                e.Row.TableSection = TableRowSection.TableHeader
            End If

        Catch ex As Exception
            _genFun.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name _
                                                      & " , Exception: " & ex.Message & " Exception Path : " & _
                                                      HttpContext.Current.Request.RawUrl, ex, "", "")

        End Try
    End Sub

End Class
