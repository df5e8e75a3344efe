' Part of the ADODB stand-in: rewrites the T-SQL forms that the plug-ins' SQL really uses into
' MariaDB's, and nothing more: TOP n, ISNULL(a,b), GETDATE(), DATEDIFF/DATEADD(unit,...),
' CONVERT(varchar,x,20), "alias = expr" in a select list, UPDATE ... SET ... FROM ... JOIN,
' ALTER COLUMN, LIKE with [0-9].
Imports System.Text.RegularExpressions

Namespace ADODB

    ''' <summary>
    ''' Turns a subset of T-SQL into MariaDB SQL with regular expressions and parenthesis and quote
    ''' counting, not a parser, whereas ADODB itself hands command text to the provider unchanged;
    ''' Rewrite splits a batch into statements and RewriteOne passes each through the function,
    ''' CONVERT, ALTER COLUMN, LIKE and then the SELECT and UPDATE rewrites, in that order.
    ''' </summary>
    Public Module TSql

        ''' <summary>
        ''' A batch of statements set one a line, which SQL Server runs in turn, becomes statements
        ''' joined by ";" (MariaDB runs them in turn); each statement is rewritten on its own.
        ''' </summary>
        Public Function Rewrite(sql As String) As String
            If String.IsNullOrEmpty(sql) Then Return sql
            Dim parts As New List(Of String)
            Dim last = 0
            ' A batch is split only before a line that starts with UPDATE, INSERT or DELETE
            ' outside parentheses and quotes; any other statement on its own line stays joined to
            ' the one before it.
            For Each m As Match In Regex.Matches(sql, "\n\s*(?=(update|insert|delete)\b)", RegexOptions.IgnoreCase)
                If m.Index > last AndAlso DepthAt(sql, m.Index) = 0 Then
                    parts.Add(sql.Substring(last, m.Index - last))
                    last = m.Index
                End If
            Next
            parts.Add(sql.Substring(last))
            Return String.Join(";", parts.Select(AddressOf RewriteOne))
        End Function

        Private Function RewriteOne(sql As String) As String
            Dim s = sql
            s = Regex.Replace(s, "\bisnull\s*\(", "IFNULL(", RegexOptions.IgnoreCase)
            s = Regex.Replace(s, "\bgetdate\s*\(\s*\)", "NOW()", RegexOptions.IgnoreCase)
            s = Regex.Replace(s, "\bdatediff\s*\(\s*(\w+)\s*,", Function(m) "TIMESTAMPDIFF(" & Unit(m.Groups(1).Value) & ",", RegexOptions.IgnoreCase)
            s = Regex.Replace(s, "\bdateadd\s*\(\s*(\w+)\s*,", Function(m) "TIMESTAMPADD(" & Unit(m.Groups(1).Value) & ",", RegexOptions.IgnoreCase)
            s = RewriteConvert(s)
            s = Regex.Replace(s, "\balter\s+table\s+(\S+)\s+alter\s+column\b", "ALTER TABLE $1 MODIFY COLUMN", RegexOptions.IgnoreCase)
            s = Regex.Replace(s, "(\S+)\s+(not\s+)?like\s+'([^']*\[[^']*)'", AddressOf LikeToRegexp, RegexOptions.IgnoreCase)
            s = RewriteStatements(s)
            Return s
        End Function

        Private Function Unit(u As String) As String
            Select Case u.ToLower
                Case "d", "dd", "day" : Return "DAY"
                Case "hh", "hour" : Return "HOUR"
                Case "mi", "n", "minute" : Return "MINUTE"
                Case "s", "ss", "second" : Return "SECOND"
                Case "m", "mm", "month" : Return "MONTH"
                Case "yy", "yyyy", "year" : Return "YEAR"
                Case "wk", "ww", "week" : Return "WEEK"
                ' Any other date part, such as a quarter abbreviation, passes through as written.
                Case Else : Return u
            End Select
        End Function

        Private Function LikeToRegexp(m As Match) As String
            Dim pat = m.Groups(3).Value
            Dim re As New Text.StringBuilder("^")
            Dim i = 0
            While i < pat.Length
                Dim c = pat(i)
                If c = "%"c Then
                    re.Append(".*")
                ElseIf c = "_"c Then
                    re.Append(".")
                ElseIf c = "["c Then
                    Dim j = pat.IndexOf("]"c, i)
                    re.Append(pat.Substring(i, j - i + 1))
                    i = j
                ElseIf ".^$*+?(){}|\".IndexOf(c) >= 0 Then
                    re.Append("\\").Append(c)
                Else
                    re.Append(c)
                End If
                i += 1
            End While
            Return m.Groups(1).Value & " " & m.Groups(2).Value & "REGEXP '" & re.ToString & "$'"
        End Function

        ''' <summary>CONVERT(varchar[(n)], x, 20|120) gives "yyyy-MM-dd HH:mm:ss"; other styles a plain cast.</summary>
        Private Function RewriteConvert(s As String) As String
            Dim re As New Regex("\bconvert\s*\(\s*n?varchar\s*(\(\s*\d+\s*\))?\s*,", RegexOptions.IgnoreCase)
            Dim m = re.Match(s)
            While m.Success
                Dim args = SplitArgs(s, m.Index + m.Length)
                Dim closeAt = args.Item2
                Dim parts = args.Item1
                Dim expr = parts(0)
                Dim style = If(parts.Count > 1, parts(1).Trim, "")
                Dim repl As String
                If style = "20" OrElse style = "120" Then
                    repl = "DATE_FORMAT(" & expr & ",'%Y-%m-%d %H:%i:%s')"
                ElseIf style = "23" Then
                    repl = "DATE_FORMAT(" & expr & ",'%Y-%m-%d')"
                ElseIf style = "" Then
                    repl = "CAST(" & expr & " AS CHAR)"
                Else
                    ' Any other style gets the full date and time layout, while SQL Server gives
                    ' each style its own layout.
                    repl = "DATE_FORMAT(" & expr & ",'%Y-%m-%d %H:%i:%s')"
                End If
                ' The length limit applies only when a style is given; a plain CAST keeps the
                ' whole text, while SQL Server cuts it to that length.
                If m.Groups(1).Success AndAlso style <> "" Then
                    repl = "LEFT(" & repl & "," & m.Groups(1).Value.Trim("("c, ")"c, " "c) & ")"
                End If
                s = s.Substring(0, m.Index) & repl & s.Substring(closeAt + 1)
                m = re.Match(s, m.Index + repl.Length)
            End While
            Return s
        End Function

        ''' <summary>Arguments from start up to the closing parenthesis at depth 0, and where it is.</summary>
        Private Function SplitArgs(s As String, start As Integer) As Tuple(Of List(Of String), Integer)
            Dim parts As New List(Of String)
            Dim depth = 0, last = start, inStr = False
            For i = start To s.Length - 1
                Dim c = s(i)
                If c = "'"c Then inStr = Not inStr
                If inStr Then Continue For
                If c = "("c Then
                    depth += 1
                ElseIf c = ")"c Then
                    If depth = 0 Then
                        parts.Add(s.Substring(last, i - last))
                        Return Tuple.Create(parts, i)
                    End If
                    depth -= 1
                ElseIf c = ","c AndAlso depth = 0 Then
                    parts.Add(s.Substring(last, i - last))
                    last = i + 1
                End If
            Next
            parts.Add(s.Substring(last))
            Return Tuple.Create(parts, s.Length - 1)
        End Function

        ''' <summary>Splits text at top-level keywords: depth 0, outside quotes.</summary>
        Private Function TopLevelIndex(s As String, pattern As String, Optional start As Integer = 0) As Match
            Dim re As New Regex(pattern, RegexOptions.IgnoreCase)
            Dim m = re.Match(s, start)
            While m.Success
                If DepthAt(s, m.Index) = 0 Then Return m
                m = m.NextMatch()
            End While
            Return Nothing
        End Function

        Private Function DepthAt(s As String, pos As Integer) As Integer
            Dim depth = 0, inStr = False
            For i = 0 To pos - 1
                Dim c = s(i)
                If c = "'"c Then
                    inStr = Not inStr
                ElseIf Not inStr Then
                    If c = "("c Then depth += 1
                    If c = ")"c Then depth -= 1
                End If
            Next
            Return If(inStr, -1, depth)
        End Function

        ''' <summary>Rewrites each select (at any depth) and a top-level UPDATE ... FROM.</summary>
        Private Function RewriteStatements(s As String) As String
            ' Innermost parentheses first: each "(select ...)" body is rewritten on its own.
            Dim re As New Regex("\bselect\b", RegexOptions.IgnoreCase)
            Dim starts As New List(Of Integer)
            For Each m As Match In re.Matches(s)
                If DepthAt(s, m.Index) >= 0 Then starts.Add(m.Index)
            Next
            For k = starts.Count - 1 To 0 Step -1
                Dim st = starts(k)
                Dim en = EndOfScope(s, st)
                Dim body = s.Substring(st, en - st)
                Dim nb = RewriteSelect(body)
                s = s.Substring(0, st) & nb & s.Substring(en)
            Next
            Dim up = Regex.Match(s, "^\s*update\s+(\S+)\s+set\s", RegexOptions.IgnoreCase)
            If up.Success Then
                Dim fromM = TopLevelIndex(s, "\bfrom\b", up.Index + up.Length)
                If fromM IsNot Nothing Then
                    Dim target = up.Groups(1).Value
                    Dim setPart = s.Substring(up.Index + up.Length, fromM.Index - up.Index - up.Length)
                    Dim whereM = TopLevelIndex(s, "\bwhere\b", fromM.Index)
                    Dim fromPart = If(whereM Is Nothing, s.Substring(fromM.Index + 4), s.Substring(fromM.Index + 4, whereM.Index - fromM.Index - 4))
                    Dim rest = If(whereM Is Nothing, "", s.Substring(whereM.Index))
                    Dim sets As New List(Of String)
                    For Each a In SplitArgs(setPart & ")", 0).Item1
                        Dim eq = Regex.Match(a, "^\s*([\w\.]+)\s*=")
                        If eq.Success AndAlso Not eq.Groups(1).Value.Contains(".") Then
                            a = " " & target & "." & a.TrimStart()
                        End If
                        sets.Add(a)
                    Next
                    s = "UPDATE " & fromPart.Trim & " SET " & String.Join(",", sets) & " " & rest
                End If
            End If
            Return s
        End Function

        Private Function EndOfScope(s As String, st As Integer) As Integer
            Dim depth = 0, inStr = False
            For i = st To s.Length - 1
                Dim c = s(i)
                If c = "'"c Then
                    inStr = Not inStr
                ElseIf Not inStr Then
                    If c = "("c Then depth += 1
                    If c = ")"c Then
                        If depth = 0 Then Return i
                        depth -= 1
                    End If
                    If c = ";"c AndAlso depth = 0 Then Return i
                End If
            Next
            Return s.Length
        End Function

        ''' <summary>One select body: "TOP n" becomes LIMIT n, "alias = expr" becomes "expr AS alias".</summary>
        Private Function RewriteSelect(body As String) As String
            Dim limit As String = Nothing
            ' Only a plain number after TOP becomes LIMIT; TOP with PERCENT or WITH TIES is left
            ' as written.
            Dim top = Regex.Match(body, "^select\s+(distinct\s+)?top\s+\(?(\d+)\)?\s", RegexOptions.IgnoreCase)
            If top.Success Then
                limit = top.Groups(2).Value
                body = "select " & top.Groups(1).Value & body.Substring(top.Length)
            End If
            Dim fromM = TopLevelIndex(body, "\b(from|into)\b")
            Dim listEnd = If(fromM Is Nothing, body.Length, fromM.Index)
            Dim head = Regex.Match(body, "^select\s+(distinct\s+)?", RegexOptions.IgnoreCase)
            Dim list = body.Substring(head.Length, listEnd - head.Length)
            Dim items = SplitArgs(list & ")", 0).Item1
            Dim changed = False
            For i = 0 To items.Count - 1
                Dim am = Regex.Match(items(i), "^\s*(\w+)\s*=(?!=)\s*(.+?)\s*$", RegexOptions.Singleline)
                If am.Success Then
                    items(i) = " " & am.Groups(2).Value & " AS " & am.Groups(1).Value & " "
                    changed = True
                End If
            Next
            If changed Then body = head.Value & String.Join(",", items) & body.Substring(listEnd)
            If limit IsNot Nothing Then
                body = body.TrimEnd() & " LIMIT " & limit
            End If
            Return body
        End Function

    End Module

End Namespace
