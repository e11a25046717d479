Option Strict On
Option Explicit On


Partial Public Class Main

    '''<summary>
    '''Controllo Label1.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo spostandola dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents Label1 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controllo ddlPagina.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo spostandola dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents ddlPagina As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''Controllo bZoomIn.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo spostandola dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents bZoomIn As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''Controllo bZoomOut.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo spostandola dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents bZoomOut As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''Controllo bZoomPred.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo spostandola dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents bZoomPred As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''Controllo bIndietro.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo spostandola dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents bIndietro As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''Controllo bAvanti.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo spostandola dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents bAvanti As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''Controllo bIntervallo.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo spostandola dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents bIntervallo As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''Controllo bScala.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo spostandola dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents bScala As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''Controllo bEsporta.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo spostandola dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents bEsporta As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''Controllo ddlEsporta.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo spostandola dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents ddlEsporta As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''Controllo Label5.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo spostandola dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents Label5 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controllo ddlSfondo.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo spostandola dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents ddlSfondo As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''Controllo bArchivio.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo spostandola dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents bArchivio As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''Controllo UpdateProgress1.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo spostandola dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents UpdateProgress1 As Global.System.Web.UI.UpdateProgress

    '''<summary>
    '''Controllo MyGraph.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo spostandola dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents MyGraph As Global.WebGraphControl

    '''<summary>
    '''Controllo UpdatePanel1.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo spostandola dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents UpdatePanel1 As Global.System.Web.UI.UpdatePanel

    '''<summary>
    '''Controllo clbTrend.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo spostandola dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents clbTrend As Global.System.Web.UI.WebControls.CheckBoxList

    '''<summary>
    '''Controllo UpdatePanelCheck.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo spostandola dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents UpdatePanelCheck As Global.System.Web.UI.UpdatePanel

    '''<summary>
    '''Controllo Label2.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo spostandola dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents Label2 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controllo Label3.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo spostandola dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents Label3 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controllo tbAlto.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo spostandola dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents tbAlto As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Controllo Label4.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo spostandola dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents Label4 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controllo tbBasso.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo spostandola dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents tbBasso As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Controllo UpdatePanelScala.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo spostandola dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents UpdatePanelScala As Global.System.Web.UI.UpdatePanel

    '''<summary>
    '''Controllo OkButton.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo spostandola dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents OkButton As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''Controllo CancelButton.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo spostandola dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents CancelButton As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''Controllo bOkButtonFitt.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo spostandola dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents bOkButtonFitt As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''Controllo Panel1.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo spostandola dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents Panel1 As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''Controllo ModalPopupExtender1.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo spostandola dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents ModalPopupExtender1 As Global.AjaxControlToolkit.ModalPopupExtender

    '''<summary>
    '''Controllo Label6.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo spostandola dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents Label6 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controllo Label8.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo spostandola dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents Label8 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controllo tbDa.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo spostandola dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents tbDa As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Controllo CalButton1.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo spostandola dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents CalButton1 As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''Controllo Label7.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo spostandola dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents Label7 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controllo tbA.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo spostandola dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents tbA As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Controllo CalButton2.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo spostandola dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents CalButton2 As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''Controllo CalendarExtender1.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo spostandola dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents CalendarExtender1 As Global.AjaxControlToolkit.CalendarExtender

    '''<summary>
    '''Controllo CalendarExtender2.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo spostandola dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents CalendarExtender2 As Global.AjaxControlToolkit.CalendarExtender

    '''<summary>
    '''Controllo UpPanelTempo.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo spostandola dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents UpPanelTempo As Global.System.Web.UI.UpdatePanel

    '''<summary>
    '''Controllo bOkTempo.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo spostandola dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents bOkTempo As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''Controllo bCancelTempo.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo spostandola dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents bCancelTempo As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''Controllo bOkTempoFitt.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo spostandola dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents bOkTempoFitt As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''Controllo Panel2.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo spostandola dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents Panel2 As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''Controllo ModalPopupExtender2.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo spostandola dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents ModalPopupExtender2 As Global.AjaxControlToolkit.ModalPopupExtender

    '''<summary>
    '''Controllo lArchivio.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo spostandola dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents lArchivio As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controllo ddlArchivio.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo spostandola dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents ddlArchivio As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''Controllo bOkArchivio.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo spostandola dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents bOkArchivio As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''Controllo bCancelArchivio.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo spostandola dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents bCancelArchivio As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''Controllo bOkArchivioFitt.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo spostandola dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents bOkArchivioFitt As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''Controllo Panel3.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo spostandola dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents Panel3 As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''Controllo ModalPopupExtender3.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Modificare la dichiarazione del campo spostandola dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents ModalPopupExtender3 As Global.AjaxControlToolkit.ModalPopupExtender
End Class
