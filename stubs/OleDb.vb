' Stand-in for the Microsoft.Jet.OLEDB.4.0 provider, which Mono lacks: the three OleDb classes
' that Form1 calls. Fill reads the .xls sheet (through ExcelDataReader) or the Shift_JIS CSV file
' that the connection string and the FROM clause name, and evaluates the SELECT forms that Form1
' sends: a select list of columns and First, StrConv and CDbl calls, GROUP BY and HAVING.
Namespace Global.System.Data.OleDb

    Public Class OleDbConnection
        Public Property ConnectionString As String

        ' Fill opens and closes the file itself, so nothing stays open here.
        Public Sub Close()
        End Sub
    End Class

    Public Class OleDbCommand
        Public Property CommandText As String
        Public Property Connection As OleDbConnection
    End Class

    Public Class OleDbDataAdapter
        Public Property SelectCommand As OleDbCommand

        ' Appends the result to the table srcTable of dataSet by column name, making the table and
        ' its columns when they are missing.
        Public Sub Fill(ByVal dataSet As DataSet, ByVal srcTable As String)
            Dim sql As Text.RegularExpressions.Match = Text.RegularExpressions.Regex.Match(SelectCommand.CommandText, _
                "^SELECT (?<list>.+?) FROM \[?(?<from>[^\]\s]+?)\$?\]?( GROUP BY (?<group>.+?))?( HAVING (?<having>.+))?$", _
                Text.RegularExpressions.RegexOptions.IgnoreCase)
            If Not sql.Success Then Throw New NotSupportedException(SelectCommand.CommandText)
            Dim rows As List(Of Object()) = ReadSource(sql.Groups("from").Value)

            ' Each group is kept as its first row, in the order the groups first appear.
            If sql.Groups("group").Success Then
                Dim keys As String() = SplitList(sql.Groups("group").Value)
                Dim seen As New HashSet(Of String)
                rows = rows.FindAll(Function(row) seen.Add(String.Join(vbTab, Array.ConvertAll(keys, Function(key) Evaluate(key, row)) _
                    .Select(Function(value) If(IsDBNull(value), vbNullChar, "=" & value.ToString())))))
            End If
            If sql.Groups("having").Success Then
                For Each condition As String In Text.RegularExpressions.Regex.Split(sql.Groups("having").Value, "\s+And\s+", _
                    Text.RegularExpressions.RegexOptions.IgnoreCase)
                    Dim operands As String() = System.Text.RegularExpressions.Regex.Split(condition, "\s+Is\s+Not\s+Null$|<>", _
                        System.Text.RegularExpressions.RegexOptions.IgnoreCase)
                    Dim column As String = operands(0).Trim()
                    Dim text As String = operands(1).Trim()
                    ' Is Not Null keeps the non-null values; <> 'text' keeps the non-null values that differ;
                    ' <> Null, a comparison with Null, is never true, as in Jet.
                    rows = rows.FindAll(Function(row)
                                            Dim value As Object = Evaluate(column, row)
                                            Return Not IsDBNull(value) AndAlso _
                                                (text = "" OrElse (Not text.Equals("Null", StringComparison.OrdinalIgnoreCase) AndAlso value.ToString() <> text.Trim("'"c)))
                                        End Function)
                Next
            End If

            Dim table As DataTable = If(dataSet.Tables(srcTable), dataSet.Tables.Add(srcTable))
            Dim items As New List(Of KeyValuePair(Of String, String))
            For Each item As String In SplitList(sql.Groups("list").Value)
                Dim named As Text.RegularExpressions.Match = Text.RegularExpressions.Regex.Match(item, "^(?<expr>.+?)(\s+As\s+(?<name>\w+))?$", _
                    Text.RegularExpressions.RegexOptions.IgnoreCase)
                Dim expr As String = named.Groups("expr").Value
                Dim name As String = If(named.Groups("name").Success, named.Groups("name").Value, expr.Trim("["c, "]"c))
                items.Add(New KeyValuePair(Of String, String)(name, expr))
                If Not table.Columns.Contains(name) Then
                    table.Columns.Add(name, If(expr.StartsWith("CDbl(", StringComparison.OrdinalIgnoreCase), GetType(Double), GetType(String)))
                End If
            Next
            For Each row As Object() In rows
                Dim result As DataRow = table.NewRow()
                For Each item As KeyValuePair(Of String, String) In items
                    result(item.Key) = Evaluate(item.Value, row)
                Next
                table.Rows.Add(result)
            Next
        End Sub

        ' Splits a comma-separated list at the commas that stand outside parentheses.
        Private Shared Function SplitList(ByVal list As String) As String()
            Return Array.ConvertAll(Text.RegularExpressions.Regex.Split(list, ",(?![^(]*\))"), Function(item) item.Trim())
        End Function

        ' A column (HDR=No names them F1, F2, ...), or a call of First, StrConv or CDbl. First gives
        ' the value of the group's first row, which is the row that a group is kept as.
        Private Shared Function Evaluate(ByVal expr As String, ByVal row As Object()) As Object
            Dim fn As Text.RegularExpressions.Match = Text.RegularExpressions.Regex.Match(expr, "^(\w+)\((.*)\)$")
            If Not fn.Success Then
                Dim index As Integer = CInt(expr.Trim("["c, "]"c).Substring(1)) - 1
                Return If(index < row.Length, row(index), DBNull.Value)
            End If
            Dim args As String() = SplitList(fn.Groups(2).Value)
            Dim value As Object = Evaluate(args(0), row)
            If IsDBNull(value) Then Return value
            Select Case fn.Groups(1).Value.ToUpperInvariant()
                Case "FIRST"
                    Return value
                Case "STRCONV"
                    Return StrConv(value.ToString(), CInt(args(1)))
                Case "CDBL"
                    Return CDbl(value)
            End Select
            Throw New NotSupportedException(expr)
        End Function

        ' Every row of the source as an array of values, an empty cell as DBNull.
        Private Function ReadSource(ByVal from As String) As List(Of Object())
            Dim builder As New Common.DbConnectionStringBuilder()
            builder.ConnectionString = SelectCommand.Connection.ConnectionString
            Dim dataSource As String = CStr(builder("Data Source"))
            Dim rows As New List(Of Object())
            If CStr(builder("Extended Properties")).StartsWith("Excel", StringComparison.OrdinalIgnoreCase) Then
                ' Data Source is the workbook, and FROM names its sheet.
                Using stream As IO.Stream = IO.File.OpenRead(dataSource), reader As ExcelDataReader.IExcelDataReader = ExcelDataReader.ExcelReaderFactory.CreateReader(stream)
                    Do Until reader.Name = from
                        If Not reader.NextResult() Then Throw New ArgumentException(from & " is not a sheet of " & dataSource)
                    Loop
                    Do While reader.Read()
                        Dim row(reader.FieldCount - 1) As Object
                        For i As Integer = 0 To row.Length - 1
                            row(i) = If(reader.GetValue(i), DBNull.Value)
                        Next
                        rows.Add(row)
                    Loop
                End Using
            Else
                ' Data Source is a folder, and FROM names a CSV file in it, written in Shift_JIS.
                Using parser As New FileIO.TextFieldParser(IO.Path.Combine(dataSource, from), Text.Encoding.GetEncoding(932))
                    parser.SetDelimiters(",")
                    Do Until parser.EndOfData
                        rows.Add(Array.ConvertAll(parser.ReadFields(), Function(field) If(field = "", DBNull.Value, CObj(field))))
                    Loop
                End Using
            End If
            Return rows
        End Function
    End Class

End Namespace
