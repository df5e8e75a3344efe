' Stand-in for the host framework's bill-type class: the bill's tables, and the select list of
' its entry table for a list.
Imports System.Text.RegularExpressions

Namespace BFO.Tbl

    Public Class ICTransactionType
        Inherits TblObject

        ''' <summary>The alias the list SQL gives the entry table.</summary>
        Public Enum EPrefix
            t1
        End Enum

        Public FClassTypeID As Integer
        Public FEntryTable As String

        Public Sub New(FClassTypeID As Integer)
            Me.FClassTypeID = FClassTypeID
        End Sub

        ''' <summary>
        ''' The select list that stands for "prefix.*" in the list SQL: the entry table's key
        ''' columns (FID, FInterID, FEntryID) and the columns the titles show, each as
        ''' prefix.column, leaving out those the SQL's select list already has under the same name.
        ''' </summary>
        Public Function GetEntrySqlTitles(conn As ADODB.Connection, prefix As EPrefix, sql As String, titles As List(Of T_TblListTitle)) As String
            Dim cols = conn.ExecuteTable("select * from " & FEntryTable & " where 1=0").Columns
            Dim names As New List(Of String)
            Dim selectList As String = If(sql, "")
            Dim m = Regex.Match(selectList, "\bfrom\b", RegexOptions.IgnoreCase)
            If m.Success Then selectList = selectList.Substring(0, m.Index)
            Dim wanted As New List(Of String) From {"FID", "FInterID", "FEntryID"}
            If titles IsNot Nothing Then wanted.AddRange(titles.Select(Function(t) t.FRepFld))
            For Each fld In wanted
                If String.IsNullOrEmpty(fld) OrElse Not cols.Contains(fld) Then Continue For
                Dim col = cols(fld).ColumnName
                If names.Exists(Function(n) n.Equals(col, StringComparison.OrdinalIgnoreCase)) Then Continue For
                If Regex.IsMatch(selectList, "(\w\.|\bas\s+)" & col & "\b|\b" & col & "\s*=", RegexOptions.IgnoreCase) Then Continue For
                names.Add(col)
            Next
            If names.Count = 0 Then Return prefix.ToString & ".*"
            Return String.Join(",", names.Select(Function(n) prefix.ToString & "." & n))
        End Function
    End Class

End Namespace
