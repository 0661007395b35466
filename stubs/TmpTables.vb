' Stand-in for the data layer and its database: the GBA and WGBA temp tables are read from
' GBATmp.xml and WGBATmp.xml in the folder that the environment variable GBA_DATA names.
Namespace DB.LSBAct.DAT
    Public Class GBAFun
        Public Shared Function GetGBATmpTableDT(ByVal parTranBNo As String, ByVal parOption As Integer, ByVal parGroupFlag As String) As DataTable
            Return TmpTableFile.Read("GBATmp.xml", parTranBNo, parGroupFlag, False)
        End Function
    End Class
End Namespace

Namespace TmWGBA
    Public Class ToWGBA
        Public Shared Function GetWGBATmpTableDT(ByVal parTranBNo As String, ByVal parOption As Integer, ByVal parGroupFlag As String, ByVal parEndLevelFlag As Boolean) As DataTable
            Return TmpTableFile.Read("WGBATmp.xml", parTranBNo, parGroupFlag, parEndLevelFlag)
        End Function
    End Class
End Namespace

Friend Module TmpTableFile
    ''' <summary>
    ''' The batch's rows, all columns strings, with MyKey (gf_processno, then gf_accountno for
    ''' groupflag "1", behind OrgName when parOrgFirst) and ordered by it.
    ''' </summary>
    Function Read(ByVal parFile As String, ByVal parTranBNo As String, ByVal parGroupFlag As String, ByVal parOrgFirst As Boolean) As DataTable
        Dim ds As New DataSet
        ds.ReadXml(IO.Path.Combine(Environment.GetEnvironmentVariable("GBA_DATA"), parFile))
        Dim srcDT As DataTable = ds.Tables(0)
        srcDT.Columns.Add("MyKey")

        Dim keyed As New List(Of DataRow)
        For Each row As DataRow In srcDT.Rows
            If row.Item("acvTranBNo") & "" = parTranBNo Then
                Dim key As String = row.Item("gf_processno") & ""
                If parGroupFlag = "1" Then key &= row.Item("gf_accountno") & ""
                If parOrgFirst Then key = row.Item("OrgName") & key
                row.Item("MyKey") = key
                keyed.Add(row)
            End If
        Next

        Dim resultDT As DataTable = srcDT.Clone()
        For Each row In keyed.OrderBy(Function(r) CStr(r.Item("MyKey")), StringComparer.Ordinal)
            resultDT.ImportRow(row)
        Next
        Return resultDT
    End Function
End Module
