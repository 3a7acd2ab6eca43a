Namespace Pelravia.Bank

    ''' <summary>The signed-in user, kept in the ASP.NET session.</summary>
    Public Class SessionHelper

        Public Shared Property User As User
            Get
                ' Returns Nothing when the session holds no user, as before sign-in.
                Return CType(HttpContext.Current.Session("User"), User)
            End Get
            Set(value As User)
                HttpContext.Current.Session("User") = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Holds the signed-in user's two ids, which the sign-in handler fills from the query string.
    ''' </summary>
    Public Class User
        Public Property UserId As String
        Public Property OrgElementId As String
    End Class

End Namespace
