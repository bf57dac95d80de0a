' Stand-in for the Crystal Reports engine: the members of CrystalDecisions.Shared that the program calls.
Namespace Global.CrystalDecisions.Shared

    Public Enum ConnectionInfoType
        CRQE
    End Enum

    Public Class ConnectionInfo
        Public Property Type As ConnectionInfoType
        Public Property AllowCustomConnection As Boolean
        Public Property ServerName As String
        Public Property DatabaseName As String
        Public Property UserID As String
        Public Property Password As String
    End Class

    Public Class TableLogOnInfo
        Public Property ConnectionInfo As ConnectionInfo
    End Class

End Namespace
