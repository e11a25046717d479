''' <summary>
''' The Web Parts manager of the dashboard (MainView's WebPartManager1).
''' </summary>
Public Class MyPartManager
    Inherits System.Web.UI.WebControls.WebParts.WebPartManager
End Class
