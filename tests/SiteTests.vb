Imports NPOI.HSSF.UserModel
Imports Xunit

''' <summary>
''' Drives the site started by tests/run.sh (GBA_SITE holds its address) as a browser does, with
''' the data in tests/data.
''' </summary>
Public Class SiteTests
    ''' <summary>
    ''' Base address of the running site, read once; each request appends "/" and the page, so the
    ''' value should not end with a slash.
    ''' </summary>
    Private Shared ReadOnly Site As String = Environment.GetEnvironmentVariable("GBA_SITE")
    Private ReadOnly Client As New HttpClient

    Private Function GetText(ByVal page As String) As String
        ' Blocks on the task, so a non-success status surfaces here as an exception and fails the
        ' test.
        Return Client.GetStringAsync(Site & "/" & page).Result
    End Function

    ''' <summary>Posts the form of the page back, as a click on a button with a report chosen.</summary>
    Private Function PostBack(ByVal page As String, ByVal report As String, ByVal button As String) As String
        Dim fields As New Dictionary(Of String, String)
        ' Collects the rendered hidden fields, such as view state, so the post is accepted as a
        ' postback; a hidden input whose attributes come in another order than type, name, id,
        ' value is missed.
        For Each m As Match In Regex.Matches(GetText(page), "<input type=""hidden"" name=""([^""]+)"" id=""[^""]*"" value=""([^""]*)""")
            fields(m.Groups(1).Value) = WebUtility.HtmlDecode(m.Groups(2).Value)
        Next
        ' RBRptList carries the chosen report value, and posting a button's name with any value
        ' makes the page run that button's click.
        fields("RBRptList") = report
        fields(button) = "x"
        Dim response = Client.PostAsync(Site & "/" & page, New FormUrlEncodedContent(fields)).Result
        Return response.Content.ReadAsStringAsync().Result
    End Function

    Private Shared Function FrameSrc(ByVal html As String) As String
        ' Gives the first iframe's raw src, or an empty string when the page has none, so a
        ' missing frame fails the equality check rather than throwing.
        Return Regex.Match(html, "<iframe[^>]*src=""([^""]*)""").Groups(1).Value
    End Function

    ''' <summary>The sent workbook's rows, each as the named columns joined by "|".</summary>
    Private Function ExcelRows(ByVal page As String, ByVal ParamArray columns() As String) As List(Of String)
        Dim response = Client.GetAsync(Site & "/" & page).Result
        Assert.Equal("application/vnd.ms-excel", response.Content.Headers.ContentType.MediaType)
        ' Every export checked here must use the file name Report10.xls.
        Assert.Equal("attachment; filename=Report10.xls", response.Content.Headers.ContentDisposition.ToString())
        Dim sheet = New HSSFWorkbook(response.Content.ReadAsStream()).GetSheetAt(0)
        Dim header = sheet.GetRow(0)
        ' Finds each wanted column by its header text; First throws when a column is absent,
        ' failing the test.
        Dim indexes = columns.Select(Function(name) header.Cells.First(Function(c) c.StringCellValue = name).ColumnIndex).ToList()
        Dim rows As New List(Of String)
        ' LastRowNum is the zero-based index of the last row, so this walks every data row below
        ' the header and none when only the header exists.
        For r As Integer = 1 To sheet.LastRowNum
            Dim row = sheet.GetRow(r)
            rows.Add(String.Join("|", indexes.Select(Function(i) row.GetCell(i).StringCellValue)))
        Next
        Return rows
    End Function

    <Fact>
    Public Sub GbaMenuShowsBatchAndOpensChosenReport()
        Dim html = GetText("FrmRptMenu.aspx?TranBNo=12&TranSubNo=34")
        ' The shown batch number joins TranBNo and TranSubNo: 12 and 34 give 1234.
        Assert.Contains("<span id=""LBAacmWordNum"">1234</span>", html)
        Assert.Contains("報支資料匯出至GBA清單</label>", html)
        Assert.Contains("報支資料匯出至GBA清單明細</label>", html)

        html = PostBack("FrmRptMenu.aspx?TranBNo=12&TranSubNo=34", "Report10-1.xls", "BtnPrint")
        ' The Report10-1.xls choice is sent as rptflag=Report10.xls with groupflag=1, while
        ' choosing Report10.xls gives groupflag=0, as checked further down.
        Assert.Equal("../UI.GBARpt.Web/FrmGBA01.aspx?acmYear=0&acvTranBNo=1234&rptflag=Report10.xls&groupflag=1", FrameSrc(html))
    End Sub

    <Fact>
    Public Sub GbaListSendsEachGroupWithItsSubtotal()
        ' Group P1 holds 100 and 50, so its 合計 row is 150. Subtotal rows get their own DataNo, and
        ' the text columns are filled only on a group's first row.
        Assert.Equal({"1|P1|11-1|行政|100", "2|P1|||50", "3|||合計|150", "4|P2|||30", "5|||合計|30"},
                     ExcelRows("FrmGBA01.aspx?acvTranBNo=11&rptflag=Report10.xls&groupflag=0", "DataNo", "gf_processno", "acmWordNumFull", "plnPlanName", "gf_amount"))
    End Sub

    <Fact>
    Public Sub WgbaMenuPassesEndLevelFlagToItsReport()
        Assert.Contains("<span id=""LBAacmWordNum"">1234</span>", GetText("FrmRptMenu02.aspx?TranBNo=12&TranSubNo=34&GBAEndLevelFlag=1"))
        Dim html = PostBack("FrmRptMenu02.aspx?TranBNo=12&TranSubNo=34&GBAEndLevelFlag=1", "Report10-1.xls", "BtnPrint")
        Assert.Equal("../UI.GBARpt.Web/FrmGBA02.aspx?acmYear=0&acvTranBNo=1234&GBAEndLevelFlag=1&rptflag=Report10.xls&groupflag=1", FrameSrc(html))
    End Sub

    <Fact>
    Public Sub WgbaListLeavesOutCreditRows()
        ' With GBAEndLevelFlag=1 the groups follow OrgName, and each 合計 equals the one row left in
        ' its group.
        Assert.Equal({"1|A分處|行政|100", "2||合計|100", "3|B分處||40", "4||合計|40"},
                     ExcelRows("FrmGBA02.aspx?acvTranBNo=33&rptflag=Report10.xls&groupflag=0&GBAEndLevelFlag=1", "DataNo", "OrgName", "plnPlanName", "gf_amount"))
    End Sub

    <Fact>
    Public Sub GbaListDropsFeeAndBlankBudgetRowsButSubtotalsEveryGroup()
        ' The first group loses every row yet still ends in a 合計 of 0. The next group sums 5 and
        ' 10 into 15.
        Assert.Equal({"1||合計|0", "2|211400||5", "3|511100||10", "4||合計|15"},
                     ExcelRows("FrmGBA01.aspx?acvTranBNo=22&rptflag=Report10.xls&groupflag=0", "DataNo", "gf_accountno", "plnPlanName", "gf_amount"))
    End Sub

    <Fact>
    Public Sub ListAlertsOnEmptyBatchAndIsSilentWithoutOne()
        Dim response = Client.GetAsync(Site & "/FrmGBA01.aspx?acvTranBNo=99&rptflag=Report10.xls").Result
        Assert.Equal("text/html", response.Content.Headers.ContentType.MediaType)
        ' A batch with no rows gives an HTML page carrying the alert instead of a workbook.
        Assert.Contains("alert('找不到該筆資料列印。')", response.Content.ReadAsStringAsync().Result)

        ' Without acvTranBNo the page stays HTML and shows no alert.
        response = Client.GetAsync(Site & "/FrmGBA01.aspx?rptflag=Report10.xls").Result
        Assert.Equal("text/html", response.Content.Headers.ContentType.MediaType)
        Assert.DoesNotContain("alert(", response.Content.ReadAsStringAsync().Result)
    End Sub

    <Fact>
    Public Sub MenuEncodesTheBatchNumber()
        ' The query's %26 arrives as "&", is shown HTML-encoded, and goes back into the frame URL
        ' as %26.
        Assert.Contains("<span id=""LBAacmWordNum"">1&amp;2</span>", GetText("FrmRptMenu.aspx?TranBNo=1%262"))
        Assert.Equal("../UI.GBARpt.Web/FrmGBA01.aspx?acmYear=0&acvTranBNo=1%262&rptflag=Report10.xls&groupflag=0",
                     FrameSrc(PostBack("FrmRptMenu.aspx?TranBNo=1%262", "Report10.xls", "BtnList")))
    End Sub
End Class
