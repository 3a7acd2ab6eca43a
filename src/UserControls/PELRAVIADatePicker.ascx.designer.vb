Partial Public Class PELRAVIAControls_PELRAVIADatePicker

    '''<summary>
    '''uxDate control.
    '''</summary>
    Protected WithEvents uxDate As Global.System.Web.UI.WebControls.TextBox

End Class
