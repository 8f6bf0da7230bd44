Namespace DB.Cash.DAT
    Public Class cashRePay
        ''' <summary>
        ''' The repayments (RP) with the cash record (O) that they repay; strWhere ("  AND …") is
        ''' appended as given. Amounts are never NULL.
        ''' </summary>
        Public Shared Function SelectCashRePayDT(ByVal strWhere As String) As DataTable
            Return GetDT("SELECT RP.crpUserNo AS ""crpUserNo"", RP.crpMemo AS ""crpMemo"", CAST(RP.crpDate AS varchar(10)) AS ""crpDate""," &
                         " CAST(RP.crpExpectReturnDate AS varchar(10)) AS ""crpExpectReturnDate"", CAST(RP.crpRPDate AS varchar(10)) AS ""crpRPDate""," &
                         " COALESCE(RP.crpMoney, 0) AS ""crpMoney"", COALESCE(RP.crpRpMoney, 0) AS ""crpRpMoney""" &
                         " FROM cashRePay RP JOIN cash O ON O.cnNo=RP.cnNo WHERE 1=1 " & strWhere & " ORDER BY RP.crpDate, RP.crpNo")
        End Function
    End Class

    Public Class cashSortFun
        ''' <summary>The cash sorts (csCode, csName) of a kind that the user has; allSorts "1": all of them.</summary>
        Public Shared Function GetSortForUser(ByVal kind As String, ByVal user As String, ByVal allSorts As String) As DataTable
            Return CtrlSet.GetCashCsDT(kind, If(allSorts = "1", "", user & ""))
        End Function
    End Class

    Public Class CtrlSet
        ''' <summary>The cash sorts of a kind open to the login user, csCode and csuUser.</summary>
        Public Shared Function GetCashKindUserDT(ByVal kind As String, ByVal loginUser As String) As DataTable
            Return GetCashSortUserDT(, kind, loginUser & "")
        End Function

        ''' <summary>The sorts (csCode, csuUser) that a user keeps books for, of that code and kind when given.</summary>
        Public Shared Function GetCashSortUserDT(Optional ByVal csCode As String = "", Optional ByVal kind As String = "",
                                                 Optional ByVal user As String = "") As DataTable
            Dim f As New SqlFilter
            f.Add("U.csCode={0}", csCode)
            f.Add("S.cskKind={0}", kind)
            f.Add("U.csuUser={0}", user)
            Return f.GetDT("SELECT U.csCode, U.csuUser FROM cashSortUser U JOIN cashSort S ON S.csCode=U.csCode", "ORDER BY U.csCode")
        End Function

        ''' <summary>The cash sorts (csCode, csName) of a kind, only the user's when a user is given.</summary>
        Public Shared Function GetCashCsDT(ByVal kind As String, Optional ByVal user As String = "") As DataTable
            Dim f As New SqlFilter
            f.Add("S.cskKind={0}", kind)
            f.Add("S.csCode IN (SELECT csCode FROM cashSortUser WHERE csuUser={0})", user)
            Return f.GetDT("SELECT S.csCode AS ""csCode"", S.csName AS ""csName"" FROM cashSort S", "ORDER BY S.csCode")
        End Function
    End Class

    Public Class CashKind
        ''' <summary>The units that the user may see, in column 可視單位.</summary>
        Public Shared Function GetCashKindDT(ByVal loginUser As String) As DataTable
            Return GetDT("SELECT depNo AS ""可視單位"" FROM userDep WHERE udUser=@p0 ORDER BY depNo", loginUser & "")
        End Function
    End Class

    Public Class cashAccNo
        ''' <summary>The bank accounts of a kind, accNo and FullAccountName.</summary>
        Public Shared Function SelectCashAccNoDT(ByVal kind As String) As DataTable
            Return GetDT("SELECT accNo AS ""accNo"", CONCAT(bankName, ' ', accNo, ' ', accName) AS ""FullAccountName""" &
                         " FROM cashAccNo WHERE cskKind=@p0 ORDER BY accNo", kind & "")
        End Function
    End Class

    Public Module CashFun
        ''' <summary>
        ''' The batches of a year and kind in table (cashMain1: piles, cashMain: periods), of that
        ''' cash-in status and csCode when given and of the sorts in csCodeList ("'01','02'") when
        ''' it is not ""; Code is the batch number, Name reads "第N堆" (label "1") or "第N期".
        ''' </summary>
        Public Function GetCashNoValDT(ByVal year As Integer, ByVal cashInStatus As String, ByVal table As String,
                                       ByVal kind As String, Optional ByVal csCode As String = "",
                                       Optional ByVal label As String = "0", Optional ByVal csCodeList As String = "") As DataTable
            Dim f As New SqlFilter
            f.Args.Add(If(label = "1", "堆 ", "期 "))
            f.Add("B.csmYear={0}", year)
            f.Add("B.cskKind={0}", kind)
            f.Add("B.csmInStatus={0}", cashInStatus)
            f.Add("B.csCode={0}", csCode)
            f.AddList("B.csCode", csCodeList)
            Return f.GetDT("SELECT B.csmNo AS Code, CONCAT('第', B.csmNo, @p0, S.csName, ' ', B.csmSDate) AS Name" &
                           " FROM " & table & " B JOIN cashSort S ON S.csCode=B.csCode", "ORDER BY B.csmNo")
        End Function
    End Module
End Namespace
