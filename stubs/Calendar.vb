' Stand-in for a commercial pop-up calendar (ComponentArt.Web.UI.Calendar), which is not here:
' a plain WebControl; the page calls none of its members.
Namespace ComponentArt.Web.UI
    Public Class Calendar
        Inherits System.Web.UI.WebControls.WebControl
    End Class
End Namespace
