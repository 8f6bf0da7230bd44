Imports System.Configuration
Imports Npgsql

Namespace DB
    ''' <summary>
    ''' Runs the data layer's queries on the "cash" connection string of the config file.
    ''' </summary>
    Public Module DBFun
        ''' <summary>Fills a table from sql, whose @p0, @p1, … take args in order.</summary>
        Public Function GetDT(ByVal sql As String, ByVal ParamArray args() As Object) As DataTable
            Dim dt As New DataTable
            Using cn As New NpgsqlConnection(ConfigurationManager.ConnectionStrings("cash").ConnectionString)
                Dim cmd As New NpgsqlCommand(sql, cn)
                For i As Integer = 0 To args.Length - 1
                    cmd.Parameters.AddWithValue("p" & i, args(i))
                Next
                Call New NpgsqlDataAdapter(cmd).Fill(dt)
            End Using
            Return dt
        End Function
    End Module

    ''' <summary>
    ''' A WHERE text built from conditions, each with its value as a parameter.
    ''' </summary>
    Public Class SqlFilter
        Public Text As String = ""
        Public Args As New List(Of Object)

        ''' <summary>Adds " AND cond", {0} standing for value, unless value is empty or use is False.</summary>
        Public Sub Add(ByVal cond As String, ByVal value As Object, Optional ByVal use As Boolean = True)
            If Not use OrElse value Is Nothing OrElse value.ToString() = "" Then Return
            Text &= " AND " & String.Format(cond, "@p" & Args.Count)
            Args.Add(value)
        End Sub

        ''' <summary>
        ''' Adds " AND col IN (…)" from a quoted list such as "'01','02'". An empty list text adds
        ''' nothing; "''" matches nothing.
        ''' </summary>
        Public Sub AddList(ByVal col As String, ByVal quotedList As String)
            If quotedList & "" = "" Then Return
            Dim names As New List(Of String)
            For Each item As String In quotedList.Split(","c)
                names.Add("@p" & Args.Count)
                Args.Add(item.Trim().Trim("'"c))
            Next
            Text &= " AND " & col & " IN (" & String.Join(",", names) & ")"
        End Sub

        ''' <summary>Runs selectFrom, then WHERE with the conditions, then tail.</summary>
        Public Function GetDT(ByVal selectFrom As String, Optional ByVal tail As String = "") As DataTable
            Return DBFun.GetDT(selectFrom & " WHERE 1=1" & Text & " " & tail, Args.ToArray())
        End Function
    End Class
End Namespace
