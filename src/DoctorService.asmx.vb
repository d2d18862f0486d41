' Offers the doctors for the consultation list's doctor picker.
<System.Web.Script.Services.ScriptService()>
Public Class DoctorService
    Inherits System.Web.Services.WebService

    ' The code and name of each doctor whose name holds the typed text.
    <System.Web.Services.WebMethod()>
    Public Function GetDoctors(ByVal name As String) As String()()
        Return New Cylaza.Sysatro.CAS.Domain.MRDRequestChartBLL().GetDoctors(name).Rows.Cast(Of DataRow)().
            Select(Function(r) New String() {r("docode"), r("doname")}).ToArray()
    End Function

End Class
