' A report menu page reads the year from session and the transaction numbers, end-level flag and
' page quantities from the query string on every request. On first load it shows the combined
' transaction number and binds a two-entry report list. Both buttons call PrintRpt. PrintRpt
' builds a query string from the selected report and stores the target page URL in strFrameSrc.
Imports InformationSecurityDefenseFramework20.Defense_XSS_Net20

Public Class FrmRptMenu02
    Inherits System.Web.UI.Page

    Dim strDefTranBNo As String
    Dim strDefTranSubNo As String
    Dim intDefYear As Integer


    ''' <summary>
    ''' Branch number followed directly by sub number, with no separator; for example "A01" and
    ''' "002" give "A01002".
    ''' </summary>
    Dim strDefFullTranNo As String

    Dim intPage1Qty As Integer
    Dim intPage2Qty As Integer

    ''' <summary>
    ''' Public, so it can be read outside the class. Only PrintRpt sets it, so it stays Nothing on
    ''' any request where no report is selected or no button was clicked.
    ''' </summary>
    Public strFrameSrc As String
    Dim strGBAEndLevelFlag As String '是否為最後一級分支機構審核

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        '讀取年度資料
        intDefYear = Session("Default_Year")

        ' Appending "" turns a missing query value (Nothing) into an empty string.
        strDefTranBNo = Request.QueryString("TranBNo") & ""
        strDefTranSubNo = Request.QueryString("TranSubNo") & ""

        '是否為最後一級分支機構審核
        strGBAEndLevelFlag = Request.QueryString("GBAEndLevelFlag") & ""

        strDefFullTranNo = strDefTranBNo & strDefTranSubNo

        '頁次計算
        '第一頁起始頁次
        intPage1Qty = Val(Request.QueryString("page1qty") & "")
        '第二頁起始頁次
        intPage2Qty = Val(Request.QueryString("page2qty") & "")


        ' Binding only on first load keeps the user's list selection across postbacks.
        If Not IsPostBack Then
            '顯示流水號資料
            LBAacmWordNum.Text = XSSHtmlEncode_20(strDefFullTranNo, 99)

            Dim tmpDT As DataTable = GetGBARptDT()

            With RBRptList
                .DataSource = tmpDT
                .DataTextField = "rptTitleName"
                .DataValueField = "rptFileName"
                .DataBind()

                ' With a single report there is nothing to choose, so it is preselected.
                If .Items.Count = 1 Then
                    .Items(0).Selected = True
                End If
            End With
        End If
    End Sub


    Private Function GetGBARptDT() As DataTable
        Dim tmpDT As DataTable

        tmpDT = CreateRptDT()

        '新增明細
        Call RptDTAddRow(tmpDT, "Report10.xls", "報支資料匯出至GBA清單")
        Call RptDTAddRow(tmpDT, "Report10-1.xls", "報支資料匯出至GBA清單明細")

        Return tmpDT
    End Function

    Protected Sub BtnList_Click(sender As Object, e As EventArgs) Handles BtnList.Click
        Call PrintRpt("0")
    End Sub

    Protected Sub BtnPrint_Click(sender As Object, e As EventArgs) Handles BtnPrint.Click
        Dim tmpStyle As String

        If CBExcel.Checked = True Then
            tmpStyle = "2"
        Else
            tmpStyle = "1"
        End If
        Call PrintRpt(tmpStyle)
    End Sub
    Private Sub PrintRpt(ByVal parStyleFlag As String)
        Dim i As Integer
        Dim tmpURL As String

        ' The text values are URL-encoded; the year is an Integer and needs no encoding.
        tmpURL = "acmYear=" & intDefYear & "&acvTranBNo=" & Server.UrlEncode(strDefFullTranNo) & "&GBAEndLevelFlag=" & Server.UrlEncode(strGBAEndLevelFlag)


        ' If nothing is selected, strFrameSrc is left unset. Both reports request Report10.xls and
        ' differ only in groupflag, 0 or 1.
        For i = 0 To RBRptList.Items.Count - 1
            If RBRptList.Items(i).Selected = True Then
                Select Case RBRptList.Items(i).Value
                    Case "Report10.xls"
                        tmpURL &= "&rptflag=Report10.xls&groupflag=0"
                        strFrameSrc = "../UI.GBARpt.Web/FrmGBA02.aspx?" & tmpURL
                    Case "Report10-1.xls"
                        tmpURL &= "&rptflag=Report10.xls&groupflag=1"
                        strFrameSrc = "../UI.GBARpt.Web/FrmGBA02.aspx?" & tmpURL
                End Select
            End If
        Next
    End Sub

    Private Function CreateRptDT(ByVal parDT As DataTable) As DataTable
        Dim tmpDT As New DataTable
        With tmpDT
            .Columns.Add("rptTitleName")
            .Columns.Add("rptFileName")
            .Columns.Add("rptFilePath")
        End With

        Return tmpDT
    End Function

    ''' <summary>
    ''' Builds three string columns; RptDTAddRow never fills rptFilePath, so it stays null.
    ''' </summary>
    Private Function CreateRptDT() As DataTable
        Dim tmpDT As New DataTable
        With tmpDT
            .Columns.Add("rptTitleName")
            .Columns.Add("rptFileName")
            .Columns.Add("rptFilePath")
        End With

        Return tmpDT
    End Function

    ''' <summary>
    ''' parVal is the list value matched in PrintRpt, and parTxt is the label shown.
    ''' </summary>
    Private Sub RptDTAddRow(ByRef parDT As DataTable, ByVal parVal As String, ByVal parTxt As String)
        Dim tmpDR As DataRow

        tmpDR = parDT.NewRow
        tmpDR("rptFileName") = parVal
        tmpDR("rptTitleName") = parTxt
        parDT.Rows.Add(tmpDR)
    End Sub

    Private Sub RptDTAddRow(ByRef parDT As DataTable, ByVal parRow As DataRow)
        parDT.Rows.Add(parRow)
    End Sub
End Class
