''' <summary>
''' Serves a spreadsheet of one transfer batch's rows with a 合計 subtotal after each MyKey group,
''' drawing its rows from TmWGBA.ToWGBA and passing an end-level flag through to it. Page_Load
''' parses the query string and GetGBA02DT builds the table. ExcelHelper then renders the table
''' under the rptflag name, or a not-found message is shown when the table is empty. Detail rows are
''' filtered by the gf_dcid side value, not by account code.
''' </summary>
Public Class FrmGBA02
    Inherits System.Web.UI.Page

    Dim strDefTranBNo, strDefGroupFlag, strDefRptFlag As String
    Dim bolGBAEndLevelFlag As Boolean = False

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        strDefTranBNo = Request.QueryString("acvTranBNo") & ""
        strDefRptFlag = Request.QueryString("rptflag") & ""
        ' The value passes through Val, so a missing groupflag reaches the data call as "0".
        strDefGroupFlag = Val(Request.QueryString("groupflag") & "")
        ' Only the exact value "1" turns the end-level flag on; any other value, including a
        ' missing parameter, leaves it False.
        bolGBAEndLevelFlag = (Request.QueryString("GBAEndLevelFlag") & "") = "1"

        Dim myDT As DataTable
        If strDefTranBNo <> "" Then
            myDT = GetGBA02DT(strDefTranBNo, strDefGroupFlag, bolGBAEndLevelFlag)
        End If
        If Not myDT Is Nothing Then
            If myDT.Rows.Count > 0 Then
                ExcelHelper.ShowExcelObj.ShowExcel(myDT, strDefRptFlag, Nothing, True, Nothing, True, Nothing, 1, 0, "1", Nothing, Nothing)
            Else
                ToolsFun.WebMsgFun.Show("找不到該筆資料列印。")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns string columns in report order. DataNo numbers every row written, subtotals
    ''' included, starting from 1.
    ''' </summary>
    Private Function GetGBA02DT(ByVal parTranBNo As String, Optional ByVal parGroupFlag As String = "0", Optional ByVal parGBAEndLevelFlag As Boolean = False) As DataTable
        Dim resultDT As New DataTable
        resultDT.Columns.Add("DataNo")
        resultDT.Columns.Add("gf_processdate")
        resultDT.Columns.Add("gf_processno")
        resultDT.Columns.Add("gf_fiscalyear")
        resultDT.Columns.Add("acmWrodNum")
        resultDT.Columns.Add("acmWordNumFull")
        resultDT.Columns.Add("AccKindName")
        resultDT.Columns.Add("OrgName")
        resultDT.Columns.Add("gf_accountno")
        resultDT.Columns.Add("plnPlanName")
        resultDT.Columns.Add("WorkPlanName")
        resultDT.Columns.Add("SubPlanName")
        resultDT.Columns.Add("OulName")
        resultDT.Columns.Add("gf_amount")
        resultDT.Columns.Add("dptName")
        resultDT.Columns.Add("gf_summarization")

        ' The end-level flag goes straight to the data call, which decides which rows come back.
        ' The grouping below assumes those rows are ordered by MyKey.
        Dim defDT As DataTable = TmWGBA.ToWGBA.GetWGBATmpTableDT(parTranBNo, 0, parGroupFlag, parGBAEndLevelFlag)

        Dim TotalAmount As Double = 0
        Dim GroupKey As String = ""
        Dim curRow As Integer = 0
        Dim myi As Integer
        For myi = 0 To defDT.Rows.Count - 1
            ' A subtotal is written only when a later row starts a new key, so the first row (myi
            ' = 0) just opens a group.
            If GroupKey <> defDT.Rows(myi).Item("MyKey") Then
                If myi > 0 Then
                    Dim rowTotal As DataRow = resultDT.NewRow
                    curRow = curRow + 1
                    rowTotal.Item("DataNo") = curRow
                    rowTotal.Item("plnPlanName") = "合計"
                    rowTotal.Item("SubPlanName") = "合計"
                    rowTotal.Item("gf_amount") = TotalAmount
                    resultDT.Rows.Add(rowTotal)

                End If
                GroupKey = defDT.Rows(myi).Item("MyKey")
                TotalAmount = 0
            End If

            If defDT.Rows(myi).Item("gf_budgetno") & "" <> "" Then
                ' Rows with gf_dcid 2 are still grouped and still lead to the closing subtotal,
                ' but they add no detail row and nothing to TotalAmount. For example, A with
                ' gf_dcid 1 and 100 plus A with gf_dcid 2 and 100 gives one detail row and a 合計 of
                ' 100.
                If (defDT.Rows(myi).Item("gf_dcid") & "" = "2") Then
                    '貸方不顯示明細
                Else
                    curRow = curRow + 1
                    Dim srow As DataRow = resultDT.NewRow
                    srow.Item("DataNo") = curRow
                    srow.Item("gf_processdate") = defDT.Rows(myi).Item("gf_processdate")
                    srow.Item("gf_processno") = defDT.Rows(myi).Item("gf_processno")
                    srow.Item("gf_fiscalyear") = defDT.Rows(myi).Item("gf_fiscalyear")
                    srow.Item("OrgName") = defDT.Rows(myi).Item("OrgName")
                    srow.Item("gf_accountno") = defDT.Rows(myi).Item("gf_accountno")
                    srow.Item("gf_amount") = defDT.Rows(myi).Item("gf_amount")
                    srow.Item("WorkPlanName") = defDT.Rows(myi).Item("WorkPlanName")
                    srow.Item("SubPlanName") = defDT.Rows(myi).Item("SubPlanName")
                    srow.Item("OulName") = defDT.Rows(myi).Item("OulName")
                    srow.Item("acmWrodNum") = defDT.Rows(myi).Item("acmWordNum")
                    srow.Item("acmWordNumFull") = defDT.Rows(myi).Item("acmWordNum")
                    srow.Item("AccKindName") = defDT.Rows(myi).Item("AccKindName")
                    srow.Item("plnPlanName") = defDT.Rows(myi).Item("plnPlanName")
                    srow.Item("dptName") = defDT.Rows(myi).Item("dptName")
                    srow.Item("gf_summarization") = defDT.Rows(myi).Item("gf_summarization")
                    ' Val counts a null or non-numeric amount as 0 in the subtotal.
                    TotalAmount = TotalAmount + Val(defDT.Rows(myi).Item("gf_amount") & "")
                    resultDT.Rows.Add(srow)
                End If
            End If

            ' This runs on the final row whether or not that row was shown, which closes the last
            ' group.
            If myi = (defDT.Rows.Count - 1) Then    '最後一筆小計
                Dim rowTotal As DataRow = resultDT.NewRow
                curRow = curRow + 1
                rowTotal.Item("DataNo") = curRow
                rowTotal.Item("plnPlanName") = "合計"
                rowTotal.Item("SubPlanName") = "合計"
                rowTotal.Item("gf_amount") = TotalAmount
                resultDT.Rows.Add(rowTotal)
            End If
        Next
        Return resultDT
    End Function
End Class
