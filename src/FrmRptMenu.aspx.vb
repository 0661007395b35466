' Lets the user pick one of two GBA export reports for a transfer number and points a frame at the
' page that builds it. Page_Load reads the year from session and the transfer number parts from
' the query string. On the first load it also fills the report list from an in-memory table. The
' print and list buttons both call PrintRpt, which turns the selected list value into a query
' string and stores the target URL in the public strFrameSrc field.
Imports System.Web.UI.WebControls
Imports Microsoft.Security.Application

Public Class FrmRptMenu
    Inherits System.Web.UI.Page

    Dim strDefTranBNo As String
    Dim strDefTranSubNo As String
    Dim intDefYear As Integer
    Dim strDefFullTranNo As String
    Dim intPage1Qty, intPage2Qty As Integer

    Public strFrameSrc As String

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        intDefYear = Session("Default_Year")
        strDefTranBNo = Request.QueryString("TranBNo") & ""
        strDefTranSubNo = Request.QueryString("TranSubNo") & ""
        ' The full number is the base number followed directly by the sub number, with no
        ' separator. Both the label and the report URL use it.
        strDefFullTranNo = strDefTranBNo & strDefTranSubNo
        intPage1Qty = Val(Request.QueryString("page1qty") & "")
        intPage2Qty = Val(Request.QueryString("page2qty") & "")

        If Not IsPostBack Then
            ' The value is encoded because it comes straight from the query string.
            LBAacmWordNum.Text = AntiXss.HtmlEncode(strDefFullTranNo)

            Dim rptDT = GetGBARptDT()
            With RBRptList
                .DataSource = rptDT
                .DataTextField = "rptTitleName"
                .DataValueField = "rptFileName"
                .DataBind()
                ' A lone report is preselected; the list currently holds two, so the user must
                ' choose one.
                If .Items.Count = 1 Then .Items(0).Selected = True
            End With
        End If
    End Sub

    Private Function GetGBARptDT() As DataTable
        Dim myDT = CreateRptDT()

        RptDTAddRow(myDT, "Report10.xls", "報支資料匯出至GBA清單")
        RptDTAddRow(myDT, "Report10-1.xls", "報支資料匯出至GBA清單明細")
        Return myDT
    End Function

    Protected Sub BtnPrint_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtnPrint.Click
        Dim parExcelType As String
        If CBExcel.Checked = True Then
            parExcelType = "2"
        Else
            parExcelType = "1"
        End If

        PrintRpt(parExcelType)
    End Sub

    Protected Sub BtnList_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtnList.Click
        PrintRpt("0")
    End Sub

    ''' <summary>
    ''' Example: TranBNo "X", TranSubNo "9", year Y and Report10-1.xls selected give
    ''' FrmGBA01.aspx?acmYear=Y&amp;acvTranBNo=X9&amp;rptflag=Report10.xls&amp;groupflag=1. With
    ''' nothing selected, strFrameSrc stays Nothing for this request.
    ''' </summary>
    Private Sub PrintRpt(ByVal parStyleFlag As String)
        Dim i As Integer
        Dim strThisRpt As String
        Dim strParam As String = "acmYear=" & intDefYear & "&acvTranBNo=" & Server.UrlEncode(strDefFullTranNo)
        For i = 0 To RBRptList.Items.Count - 1
            If RBRptList.Items(i).Selected = True Then
                strThisRpt = RBRptList.Items(i).Value
                Select Case strThisRpt
                    Case "Report10.xls"
                        ' Both entries use the same Report10.xls template and the same target
                        ' page; only groupflag differs.
                        strParam = strParam & "&rptflag=Report10.xls&groupflag=0"
                        strFrameSrc = "../UI.GBARpt.Web/FrmGBA01.aspx?" & strParam
                    Case "Report10-1.xls"
                        strParam = strParam & "&rptflag=Report10.xls&groupflag=1"
                        strFrameSrc = "../UI.GBARpt.Web/FrmGBA01.aspx?" & strParam
                End Select
            End If
        Next
    End Sub

    Private Function CreateRptDT(ByVal parDT As DataTable) As DataTable
        Dim myDT As New DataTable
        With myDT
            .Columns.Add("rptTitleName")
            .Columns.Add("rptFileName")
            .Columns.Add("rptFilePath")
        End With
        Return myDT
    End Function

    Private Function CreateRptDT() As DataTable
        Dim myDT As New DataTable
        With myDT
            .Columns.Add("rptTitleName")
            .Columns.Add("rptFileName")
            .Columns.Add("rptFilePath")
        End With
        Return myDT
    End Function

    ''' <summary>
    ''' rptFilePath is left empty; only the title and file name feed the list binding.
    ''' </summary>
    Private Sub RptDTAddRow(ByRef parDT As DataTable, ByVal parVal As String, ByVal parTxt As String)
        Dim myrow As DataRow = parDT.NewRow
        myrow.Item("rptFileName") = parVal
        myrow.Item("rptTitleName") = parTxt
        parDT.Rows.Add(myrow)
    End Sub

    Private Sub RptDTAddRow(ByRef parDT As DataTable, ByVal parRow As DataRow)
        parDT.Rows.Add(parRow)
    End Sub
End Class
