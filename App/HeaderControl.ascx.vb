' Header user control that exposes its label's text as a string property and casts the request's
' profile and application objects to their typed forms.
Imports System.Web.UI.WebControls


Public Class HeaderControl
    Inherits System.Web.UI.UserControl

    Protected WithEvents Label1 As Global.System.Web.UI.WebControls.Label

    Protected ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            ' DirectCast throws InvalidCastException rather than returning Nothing if the profile
            ' is another type.
            Return DirectCast(Context.Profile, System.Web.Profile.DefaultProfile)
        End Get
    End Property

    Protected ReadOnly Property ApplicationInstance() As ASP.global_asax
        Get
            Return DirectCast(Context.ApplicationInstance, ASP.global_asax)
        End Get
    End Property

    ''' <summary>
    ''' Reads and writes pass straight through to Label1.Text, so Label1 must already be assigned.
    ''' </summary>
    Public Property Label() As String
        Set(ByVal value As String)
            Label1.Text = value
        End Set

        Get
            Return Label1.Text
        End Get
    End Property
End Class
