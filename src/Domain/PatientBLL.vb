Namespace Cylaza.Sysatro.CAS.Domain

    Public Class PatientBLL

        ' The number as it is stored: trimmed, upper-cased, and an all-digit entry padded to 10.
        Public Function PatientNumberConvert(ByVal patNo As String) As String
            patNo = patNo.Trim().ToUpper()
            If patNo <> "" AndAlso patNo.All(AddressOf Char.IsDigit) Then patNo = patNo.PadLeft(10, "0"c)
            Return patNo
        End Function

    End Class

End Namespace
