' Stand-in for the external VELVAVEX program (not the real one), written for this project: the parts catalog
' it designs with. The real program has its own database; this stand-in reads the plug-in's shipped catalog
' script (Catalog/Dralavik3Dcatalog_db.sql, copied next to this assembly): the CREATE TABLE lines give the
' columns, the INSERT INTO ... VALUES lines the rows.

Imports System.Globalization
Imports System.Text.RegularExpressions

Friend Module Catalog

    Private s_tables As Dictionary(Of String, List(Of Dictionary(Of String, String)))

    ''' <summary>The rows of a table, each as column name (upper case) to value text.</summary>
    Friend Function Rows(table As String) As List(Of Dictionary(Of String, String))
        If s_tables Is Nothing Then Load()
        Return s_tables(table)
    End Function

    ''' <summary>A number of the first row of the part in the table.</summary>
    Friend Function Value(table As String, typNr As String, column As String) As Double
        Dim row As Dictionary(Of String, String) = Rows(table).First(Function(r) r("TYPNR") = typNr)
        Return Double.Parse(row(column.ToUpperInvariant()), CultureInfo.InvariantCulture)
    End Function

    Private Sub Load()
        Dim tables As New Dictionary(Of String, List(Of Dictionary(Of String, String)))(StringComparer.OrdinalIgnoreCase)
        Dim columns As New Dictionary(Of String, String())(StringComparer.OrdinalIgnoreCase)
        Dim script As String = Path.Combine(Path.GetDirectoryName(GetType(Catalog).Assembly.Location), "Dralavik3Dcatalog_db.sql")
        For Each line As String In File.ReadAllLines(script)
            Dim m As Match = Regex.Match(line, "^CREATE TABLE (\w+) \((.*)\);")
            If m.Success Then
                columns(m.Groups(1).Value) = SplitList(m.Groups(2).Value).Where(Function(c) Not c.StartsWith("PRIMARY KEY")).
                    Select(Function(c) c.Split(" "c)(0).Trim(""""c).ToUpperInvariant()).ToArray()
                tables(m.Groups(1).Value) = New List(Of Dictionary(Of String, String))
            End If
            m = Regex.Match(line, "^INSERT INTO (\w+) VALUES \((.*)\);")
            If m.Success AndAlso columns.ContainsKey(m.Groups(1).Value) Then
                Dim names As String() = columns(m.Groups(1).Value)
                Dim values As List(Of String) = SplitList(m.Groups(2).Value)
                Dim row As New Dictionary(Of String, String)
                For i As Integer = 0 To Math.Min(names.Length, values.Count) - 1
                    row(names(i)) = values(i).Trim("'"c)
                Next
                tables(m.Groups(1).Value).Add(row)
            End If
        Next
        s_tables = tables
    End Sub

    ' Splits at the commas outside quotes and brackets; the items are trimmed.
    Private Function SplitList(text As String) As List(Of String)
        Dim items As New List(Of String)
        Dim depth As Integer = 0, quoted As Boolean = False, start As Integer = 0
        For i As Integer = 0 To text.Length - 1
            Select Case text(i)
                Case "'"c : quoted = Not quoted
                Case "("c : If Not quoted Then depth += 1
                Case ")"c : If Not quoted Then depth -= 1
                Case ","c
                    If Not quoted AndAlso depth = 0 Then
                        items.Add(text.Substring(start, i - start).Trim())
                        start = i + 1
                    End If
            End Select
        Next
        items.Add(text.Substring(start).Trim())
        Return items
    End Function

End Module
