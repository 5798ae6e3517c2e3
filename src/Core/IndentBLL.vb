Namespace Cylaza.Sysatro.CAS.Core

    Public Class IndentBLL

        'Hospitals (MH_CODE, MHC_DESC); an empty code, name or user means any
        Public Function GetMultiHospitalList(ByVal hospitalCode As String, ByVal hospitalName As String, ByVal userCode As String) As DataTable
            ' An empty argument makes its "= ''" test true, which switches that filter off. The
            ' name is a prefix match, so "La" finds "Lake Hospital". A user code keeps only the
            ' hospitals in that user's USER_MENU rows.
            Return Db.Table("SELECT MH_CODE, MHC_DESC FROM MULTI_HOSPITAL WHERE (@p0 = '' OR MH_CODE = @p0) AND (@p1 = '' OR MHC_DESC LIKE CONCAT(@p1, '%')) AND (@p2 = '' OR MH_CODE IN (SELECT UM_MHCODE FROM USER_MENU WHERE UM_USCODE = @p2)) ORDER BY MH_CODE", hospitalCode, hospitalName, userCode)
        End Function

    End Class

End Namespace
