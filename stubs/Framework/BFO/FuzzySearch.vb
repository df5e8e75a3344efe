' Stand-in for the host framework's FuzzySearch: a recordset filter that keeps the rows in which any
' shown text column of the list contains the search text.
Namespace BFO

    Public Class FuzzySearch
        Private ReadOnly m_Pattern As String
        Private ReadOnly m_Rs As ADODB.Recordset
        Private ReadOnly m_Cols As List(Of Tbl.T_TblListTitle)

        ''' <summary>pattern is already escaped for LIKE (ADODB.Recordset.ValidLike).</summary>
        Public Sub New(pattern As String, rs As ADODB.Recordset, cols As List(Of Tbl.T_TblListTitle))
            m_Pattern = If(pattern, "")
            m_Rs = rs
            m_Cols = If(cols, New List(Of Tbl.T_TblListTitle))
        End Sub

        ''' <summary>"[f1] like '%x%' or [f2] like '%x%' ..." over the shown text columns the recordset has; "" when none.</summary>
        Public Function GetPlusFilter() As String
            If m_Pattern = "" OrElse m_Rs Is Nothing Then Return ""
            Dim parts As New List(Of String)
            For Each t In m_Cols
                If t.FRepHide <> 0 OrElse String.IsNullOrEmpty(t.FRepFld) OrElse Not m_Rs.Columns.Contains(t.FRepFld) Then Continue For
                Dim c = m_Rs.Columns(t.FRepFld)
                If c.DataType IsNot GetType(String) Then Continue For
                Dim part = String.Format("[{0}] like '%{1}%'", c.ColumnName, m_Pattern)
                If Not parts.Contains(part) Then parts.Add(part)
            Next
            Return String.Join(" or ", parts)
        End Function
    End Class

End Namespace
