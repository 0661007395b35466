Option Strict On
Option Explicit On


Partial Public Class FrmRptMenu

    '''<summary>
    '''form1 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告位置，請將它從設計工具檔移到程式碼後置檔。
    '''</remarks>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''LBAacmWordNum 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告位置，請將它從設計工具檔移到程式碼後置檔。
    '''</remarks>
    Protected WithEvents LBAacmWordNum As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''RBRptList 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告位置，請將它從設計工具檔移到程式碼後置檔。
    '''</remarks>
    Protected WithEvents RBRptList As Global.System.Web.UI.WebControls.RadioButtonList

    '''<summary>
    '''BtnList 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告位置，請將它從設計工具檔移到程式碼後置檔。
    '''</remarks>
    Protected WithEvents BtnList As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''BtnPrint 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告位置，請將它從設計工具檔移到程式碼後置檔。
    '''</remarks>
    Protected WithEvents BtnPrint As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''CBExcel 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告位置，請將它從設計工具檔移到程式碼後置檔。
    '''</remarks>
    Protected WithEvents CBExcel As Global.System.Web.UI.WebControls.CheckBox
End Class
