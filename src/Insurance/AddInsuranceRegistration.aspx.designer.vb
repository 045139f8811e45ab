Option Strict On
Option Explicit On

Partial Public Class AddInsuranceRegistration

    Protected WithEvents ScriptManager1 As Global.System.Web.UI.ScriptManager

    Protected WithEvents cmdInsurance As Global.System.Web.UI.HtmlControls.HtmlSelect

    Protected WithEvents cmdPolicy As Global.System.Web.UI.HtmlControls.HtmlSelect

    Protected WithEvents txtPolicyNo As Global.System.Web.UI.HtmlControls.HtmlInputText

    Protected WithEvents txtValidFrom As Global.System.Web.UI.HtmlControls.HtmlInputText

    Protected WithEvents txtValidTo As Global.System.Web.UI.HtmlControls.HtmlInputText

    Protected WithEvents btnSave As Global.System.Web.UI.HtmlControls.HtmlInputButton

    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm
End Class
