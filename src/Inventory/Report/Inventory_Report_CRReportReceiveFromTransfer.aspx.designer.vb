Option Strict On
Option Explicit On


Partial Public Class Inventory_Report_CRReportReceiveFromTransfer
    
    '''<summary>
    '''CrReport control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents CrReport As Global.CrystalDecisions.Web.CrystalReportViewer
    
    '''<summary>
    '''form1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm
End Class
