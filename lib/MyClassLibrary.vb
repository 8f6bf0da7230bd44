Imports System.Web.UI.WebControls

Namespace MyClassLibrary
    Public Class BindCtrl
        ''' <summary>
        ''' Each row of dt becomes an item showing textField with value valueField; the fields must
        ''' be set before DataBind runs.
        ''' </summary>
        Public Shared Sub BindListCtrlDT(ByVal list As ListControl, ByVal textField As String, ByVal valueField As String, ByVal dt As DataTable)
            list.DataSource = dt
            list.DataTextField = textField
            list.DataValueField = valueField
            list.DataBind()
        End Sub
    End Class
End Namespace
