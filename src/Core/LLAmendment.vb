Namespace Cylaza.Sysatro.CAS.Core

    'One item amendment of an HO, made by a user.
    Public Class LLAmendment
        Public Property MH_CODE As String
        Public Property US_CODE As String
    End Class

End Namespace
