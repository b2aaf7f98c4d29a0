Option Strict On
Option Explicit On

Partial Public Class sandbox_tests_partner_mia_provioning

    '''<summary>
    '''hid_xml control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hid_xml As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''div_exception control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents div_exception As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''tbox_UniqueIDOfAccount control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents tbox_UniqueIDOfAccount As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''tbox_Registrar control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents tbox_Registrar As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''tbox_Realm control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents tbox_Realm As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''tbox_UserName control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents tbox_UserName As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''tbox_Password control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents tbox_Password As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''tbox_AuthUSer control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents tbox_AuthUSer As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''tbox_INTEGERUsername control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents tbox_INTEGERUsername As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''tbox_INTEGERPassword control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents tbox_INTEGERPassword As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''tbox_INTEGERArchiveURL control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents tbox_INTEGERArchiveURL As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''tbox_DisableVideo control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents tbox_DisableVideo As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''tbox_SocketType control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents tbox_SocketType As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''tbox_SIPPort control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents tbox_SIPPort As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''tbox_RegisterExpires control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents tbox_RegisterExpires As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''tbox_DNSServer control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents tbox_DNSServer As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''tbox_Anonymous control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents tbox_Anonymous As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''tbox_DTMFInbandOutband control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents tbox_DTMFInbandOutband As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''tbox_UseExternalIP control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents tbox_UseExternalIP As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''btn_do control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btn_do As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''div_qsParams control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents div_qsParams As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''div_logs control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents div_logs As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''form1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm
End Class
