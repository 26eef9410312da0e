' Part of the stand-in for Microsoft SQL Server: turns the T-SQL that the site sends into
' SQLite statements. A tokenizer (not a text replace) drops the N of N'...' literals and the
' dbo schema prefix and comments, turns a case-insensitive SQL Server collation (COLLATE
' ..._CI_...) into NOCASE, and splits the batch into statements at ";".
Imports System.Text

Module Tsql
    Function Translate(sql As String) As List(Of String)
        Dim res As New List(Of String), sb As New StringBuilder
        Dim i = 0, n = sql.Length, prevWord = ""
        Dim flush = Sub()
                        If sb.ToString().Trim() <> "" Then res.Add(sb.ToString().Trim())
                        sb.Clear()
                    End Sub
        While i < n
            Dim c = sql(i)
            If c = "'"c OrElse ((c = "N"c OrElse c = "n"c) AndAlso i + 1 < n AndAlso sql(i + 1) = "'"c AndAlso (i = 0 OrElse Not IsWordChar(sql(i - 1)))) Then
                If c <> "'"c Then i += 1
                Dim j = i + 1
                While j < n
                    If sql(j) = "'"c Then
                        If j + 1 < n AndAlso sql(j + 1) = "'"c Then j += 1 Else Exit While
                    End If
                    j += 1
                End While
                j = Math.Min(j, n - 1)
                sb.Append(sql, i, j - i + 1) : i = j + 1
            ElseIf c = "-"c AndAlso i + 1 < n AndAlso sql(i + 1) = "-"c Then
                While i < n AndAlso sql(i) <> vbLf(0) : i += 1 : End While
            ElseIf c = "/"c AndAlso i + 1 < n AndAlso sql(i + 1) = "*"c Then
                Dim j = sql.IndexOf("*/", i + 2)
                i = If(j < 0, n, j + 2) : sb.Append(" ")
            ElseIf c = "["c OrElse c = """"c OrElse IsWordChar(c) Then
                Dim j = i + 1
                If c = "["c OrElse c = """"c Then
                    j = sql.IndexOf(If(c = "["c, "]"c, """"c), i + 1)
                    j = If(j < 0, n, j + 1)
                Else
                    While j < n AndAlso IsWordChar(sql(j)) : j += 1 : End While
                End If
                Dim w = sql.Substring(i, j - i), u = w.Trim("["c, "]"c, """"c).ToUpperInvariant()
                If u = "DBO" AndAlso j < n AndAlso sql(j) = "."c Then
                    i = j + 1 : Continue While
                End If
                If prevWord = "COLLATE" AndAlso u.Contains("_CI_") Then w = "NOCASE"
                sb.Append(w) : i = j : prevWord = u
            ElseIf c = ";"c Then
                flush() : i += 1
            Else
                sb.Append(c) : i += 1
            End If
        End While
        flush()
        Return res
    End Function

    Function IsWordChar(c As Char) As Boolean
        Return Char.IsLetterOrDigit(c) OrElse c = "_"c OrElse c = "@"c OrElse c = "#"c OrElse c = "$"c
    End Function
End Module
