Namespace Cylaza.Sysatro.CAS.Core

    Public Class EClaimBLL

        '"Y" when the program serves several hospitals
        Public Function GetMultihosp() As String
            Return Db.Setting("MULTIHOSP")
        End Function

    End Class

End Namespace
