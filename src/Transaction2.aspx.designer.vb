Partial Public Class Transaction2

    '''<summary>
    '''DataGrid1 control.
    '''</summary>
    Protected WithEvents DataGrid1 As Global.System.Web.UI.WebControls.DataGrid

    '''<summary>
    '''Label1 control.
    '''</summary>
    Protected WithEvents Label1 As Global.System.Web.UI.WebControls.Label
End Class
