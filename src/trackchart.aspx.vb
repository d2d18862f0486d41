' Lists the movements of one chart check-in (refno) of a patient (ptno), oldest first.
Public Class TrackChart
    Inherits System.Web.UI.Page

    Protected WithEvents grdMovement As Global.System.Web.UI.WebControls.GridView
    Protected WithEvents chartmovement As Global.System.Web.UI.HtmlControls.HtmlForm

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not IsPostBack Then
            Dim objChartList As New Cylaza.Sysatro.CAS.Domain.MRDRequestChartBLL
            grdMovement.DataSource = objChartList.GetChartMovement(Request.QueryString("refno"), Request.QueryString("ptno"))
            grdMovement.DataBind()
        End If
    End Sub

End Class
