''' <summary>
''' Serves a spreadsheet of the ledger rows for one transfer batch, given by the acvTranBNo query
''' value, with a 合計 subtotal row after each group. Page_Load reads the query string and asks
''' GetGBA01DT to build the report table. It then passes the table and the rptflag value to
''' ExcelHelper, or shows a not-found message when the table is empty. GetGBA01DT reads the rows
''' from GBAFun in order and tracks the current MyKey to find where one group ends and the next
''' begins.
''' </summary>
Public Class FrmGBA01
    Inherits System.Web.UI.Page

    Dim strDefTranBNo, strDefGroupFlag, strDefRptFlag As String
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        strDefTranBNo = Request.QueryString("acvTranBNo") & ""
        strDefRptFlag = Request.QueryString("rptflag") & ""
        ' Val turns the flag into a number and the assignment to a String turns it back, so a
        ' missing or non-numeric groupflag becomes "0" and "1" stays "1".
        strDefGroupFlag = Val(Request.QueryString("groupflag") & "")

        Dim myDT As DataTable
        ' Without a batch number nothing is queried and myDT stays Nothing, so the page shows
        ' neither a sheet nor a message.
        If strDefTranBNo <> "" Then
            myDT = GetGBA01DT(strDefTranBNo, strDefGroupFlag)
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
    ''' All output columns are untyped strings. DataNo is a running row number from 1 that counts
    ''' subtotal rows as well as detail rows.
    ''' </summary>
    Private Function GetGBA01DT(ByVal parTranBNo As String, Optional ByVal parGroupFlag As String = "0") As DataTable
        Dim resultDT As New DataTable
        resultDT.Columns.Add("DataNo")
        resultDT.Columns.Add("gf_processdate")
        resultDT.Columns.Add("gf_processno")
        resultDT.Columns.Add("gf_fiscalyear")
        resultDT.Columns.Add("acmWorNum")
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

        ' The loop writes a subtotal only when the key differs from the previous row's key, so
        ' rows must arrive ordered by MyKey or one group splits into several subtotals.
        Dim defDT As DataTable = DB.LSBAct.DAT.GBAFun.GetGBATmpTableDT(parTranBNo, 0, parGroupFlag)

        Dim TotalAmount As Double = 0
        Dim GroupKey As String = ""
        Dim curRow As Integer = 0
        Dim myi As Integer
        For myi = 0 To defDT.Rows.Count - 1
            ' Example: keys A, A, B with amounts 100, 200, 50 give rows 1 A/100, 2 A/200, 3
            ' 合計/300, 4 B/50, 5 合計/50.
            If GroupKey <> defDT.Rows(myi).Item("MyKey") Then
                If myi > 0 Then       '小計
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

            ' Rows with no budget number, and the excluded account and entry combinations below,
            ' still take part in grouping but add no detail row and nothing to TotalAmount.
            If defDT.Rows(myi).Item("gf_budgetno") & "" <> "" Then
                If (defDT.Rows(myi).Item("gf_accountno") & "" = "211400" And _
                (defDT.Rows(myi).Item("ge_entryno") & "" = "211422" Or _
                defDT.Rows(myi).Item("ge_entryno") & "" = "21142L" Or _
                defDT.Rows(myi).Item("ge_entryno") & "" = "21142G" Or _
                defDT.Rows(myi).Item("ge_entryno") & "" = "21142A")) Then
                    '應付代辦費不顯示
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
                    ' The short and full word-number columns are both filled from the same
                    ' acmWordNum value.
                    srow.Item("acmWorNum") = defDT.Rows(myi).Item("acmWordNum")
                    srow.Item("acmWordNumFull") = defDT.Rows(myi).Item("acmWordNum")
                    srow.Item("AccKindName") = defDT.Rows(myi).Item("AccKindName")
                    srow.Item("plnPlanName") = defDT.Rows(myi).Item("plnPlanName")
                    srow.Item("dptName") = defDT.Rows(myi).Item("dptName")
                    srow.Item("gf_summarization") = defDT.Rows(myi).Item("gf_summarization")
                    ' Val counts a null or non-numeric amount as 0 in the subtotal, while the
                    ' detail row keeps the raw value.
                    TotalAmount = TotalAmount + Val(defDT.Rows(myi).Item("gf_amount") & "")
                    resultDT.Rows.Add(srow)
                End If
            End If

            ' This check runs after the detail step, so the last group's total includes the final
            ' row. With an empty source the loop never runs and Page_Load reports the empty table
            ' as not found.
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
