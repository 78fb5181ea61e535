' Stand-in for IIS's Windows sign-in: signs every request in as the user that the appSetting
' "SignedInUser" names. It grants nothing: the page reads that user's roles from the database.
Public Class SignInModule
    Implements IHttpModule

    Public Sub Init(ByVal Application As HttpApplication) Implements IHttpModule.Init
        AddHandler Application.AuthenticateRequest, Sub(sender As Object, e As EventArgs) Application.Context.User = New GenericPrincipal(New GenericIdentity(ConfigurationManager.AppSettings("SignedInUser"), "Negotiate"), New String() {})
    End Sub

    Public Sub Dispose() Implements IHttpModule.Dispose
    End Sub
End Class
