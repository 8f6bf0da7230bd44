Namespace DB.SystemData.DAT
    Public Module SystemDataFun
        ''' <summary>The menu row of that id, column name to value (any case); none for an unknown id.</summary>
        Public Function GetMenuModeDT(ByVal menuId As String) As SortedList
            Dim list As New SortedList(StringComparer.OrdinalIgnoreCase)
            Dim dt As DataTable = GetDT("SELECT PK_MnuNo, mnuName, mnuMode FROM menu WHERE PK_MnuNo=@p0", menuId)
            If dt.Rows.Count > 0 Then
                For Each c As DataColumn In dt.Columns
                    list(c.ColumnName) = dt.Rows(0)(c)
                Next
            End If
            Return list
        End Function
    End Module
End Namespace

Namespace DB.BasicData.DAT
    Public Module BasicDataFun
        ''' <summary>The units, Code and Name.</summary>
        Public Function GetDepDT() As DataTable
            Return GetDT("SELECT depNo AS Code, depName AS Name FROM dep ORDER BY depNo")
        End Function
    End Module

    Public Class BaseCodeDT
        ''' <summary>
        ''' The plans of code version codeVer (0: any) in force on baseDate (yyyy/MM/dd), of that
        ''' year, unit and code when given; Code is "year" sep "plan" unless columns gives the
        ''' SELECT list; sorted by the orderBy-th column.
        ''' </summary>
        Public Shared Function GetDepPlanDT(Optional ByVal columns As String = "", Optional ByVal planYear As Integer = 0,
                                            Optional ByVal depNo As String = "", Optional ByVal planCode As String = "",
                                            Optional ByVal baseDate As String = "", Optional ByVal codeVer As Integer = 0,
                                            Optional ByVal sep As String = ":", Optional ByVal descending As Boolean = False,
                                            Optional ByVal orderBy As Integer = 1) As DataTable
            Dim f As New SqlFilter
            f.Args.Add(sep)
            f.Add("P.plnYear={0}", planYear, planYear <> 0)
            f.Add("P.depNo={0}", depNo)
            f.Add("P.plnCode={0}", planCode)
            f.Add("{0} BETWEEN P.plnBDate AND P.plnEDate", If(baseDate = "", Nothing, CObj(CDate(baseDate))))
            f.Add("P.codCodeVer={0}", codeVer, codeVer <> 0)
            If columns = "" Then columns = "CONCAT(P.plnYear, @p0, P.plnCode) AS Code, P.plnName AS Name"
            Return f.GetDT("SELECT " & columns & " FROM bgtPlan P", "ORDER BY " & orderBy & If(descending, " DESC", ""))
        End Function

        ''' <summary>
        ''' The outlay items (alias A) of that plan year, unit and code, outlay code, name and
        ''' code version, when given; outlayInForce keeps those in force on baseDate, planInForce
        ''' those whose plan is. Code is "version" sep "outlay" unless columns gives the SELECT
        ''' list; sorted by the orderBy-th column.
        ''' </summary>
        Public Shared Function GetDepPlanOutlayDT(Optional ByVal columns As String = "", Optional ByVal planYear As Integer = 0,
                                                  Optional ByVal depNo As String = "", Optional ByVal planCode As String = "",
                                                  Optional ByVal outlayCode As String = "", Optional ByVal baseDate As String = "",
                                                  Optional ByVal codeVer As Integer = 0, Optional ByVal sep As String = ":",
                                                  Optional ByVal planInForce As Boolean = False, Optional ByVal outlayName As String = "",
                                                  Optional ByVal orderBy As Integer = 1, Optional ByVal descending As Boolean = False,
                                                  Optional ByVal outlayInForce As Boolean = False) As DataTable
            Dim f As New SqlFilter
            f.Args.Add(sep)
            Dim onDate As Object = If(baseDate = "", Nothing, CObj(CDate(baseDate)))
            f.Add("A.plnYear={0}", planYear, planYear <> 0)
            f.Add("A.plnCode={0}", planCode)
            f.Add("A.oulOutlayCode={0}", outlayCode)
            f.Add("A.codCodeVer={0}", codeVer, codeVer <> 0)
            f.Add("A.oulOutlayName LIKE CONCAT('%', {0}, '%')", outlayName)
            f.Add("{0} BETWEEN A.oulBDate AND A.oulEDate", onDate, outlayInForce)
            f.Add("EXISTS (SELECT 1 FROM bgtPlan P WHERE P.plnYear=A.plnYear AND P.plnCode=A.plnCode AND {0} BETWEEN P.plnBDate AND P.plnEDate)", onDate, planInForce)
            f.Add("EXISTS (SELECT 1 FROM bgtPlan P WHERE P.plnYear=A.plnYear AND P.plnCode=A.plnCode AND P.depNo={0})", depNo)
            If columns = "" Then columns = "CONCAT(A.codCodeVer, @p0, A.oulOutlayCode) AS Code, A.oulOutlayName AS Name"
            Return f.GetDT("SELECT " & columns & " FROM bgtOutlay A", "ORDER BY " & orderBy & If(descending, " DESC", ""))
        End Function
    End Class
End Namespace
