Partial Public Class TransactionReceipt

    '''<summary>
    '''uxRadio control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents uxRadio As Global.System.Web.UI.WebControls.RadioButtonList

    '''<summary>
    '''uxfromDate control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents uxfromDate As Global.ASP.usercontrols_tssipldatepicker_ascx

    '''<summary>
    '''uxToDate control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents uxToDate As Global.ASP.usercontrols_tssipldatepicker_ascx

    '''<summary>
    '''uxShow control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents uxShow As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''uxTrView control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents uxTrView As Global.System.Web.UI.WebControls.GridView

End Class
