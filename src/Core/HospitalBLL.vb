Namespace Cylaza.Sysatro.CAS.Core

    Public Class HospitalBLL

        'The hospital's row, with its write-off limit MHN_WRTOFFLIMIT
        Public Function GetMultiHospital(ByVal userCode As String, ByVal hospitalCode As String) As DataTable
            Return Db.Table("SELECT MH_CODE, MHC_DESC, MHN_WRTOFFLIMIT FROM MULTI_HOSPITAL WHERE MH_CODE = @p0", hospitalCode)
        End Function

    End Class

End Namespace
