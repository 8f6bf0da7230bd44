' Stand-in for the date box of an outside control library (TM.ServerControl), which is not here:
' a plain TextBox; the pages read and write its Text as yyyy/MM/dd.
Namespace TM.ServerControl
    Public Class DatePickerTextBox
        Inherits System.Web.UI.WebControls.TextBox
    End Class
End Namespace
