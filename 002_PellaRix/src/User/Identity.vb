' Reports on the Windows account running the process. User, machine and domain names are read from
' Environment on every access. The identity name, authentication state and authentication type
' come from a WindowsPrincipal that is captured once in the constructor.
Imports System.Security.Principal

Namespace User
Public Class Identity
    Private m_User As WindowsPrincipal

    Public Sub New()
        ' The token is taken at construction, so a later change of the thread's identity does not
        ' show in the identity-based properties.
        m_User = New WindowsPrincipal(WindowsIdentity.GetCurrent)
    End Sub

    Public ReadOnly Property CurrentUserName() As String
        Get
            ' Aktuellern Benutzernamen
            Return Environment.UserName
        End Get
    End Property

    Public ReadOnly Property CurrentMaschineName() As String
        Get
            Return Environment.MachineName
        End Get
    End Property

    Public ReadOnly Property DomainName() As String
        Get
            Return Environment.UserDomainName
        End Get
    End Property

    Public ReadOnly Property UserIdentityName() As String
        Get
            Return m_User.Identity.Name
        End Get
    End Property

    Public ReadOnly Property IsAuthenticated() As String
        Get
            ' Returned as the text "True" or "False", not as a Boolean.
            Return m_User.Identity.IsAuthenticated.ToString
        End Get
    End Property

    Public ReadOnly Property AuthenticationType() As String
        Get
            Return m_User.Identity.AuthenticationType
        End Get
    End Property
End Class
End Namespace
