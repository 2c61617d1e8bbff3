' Stand-in for the host's SQL where-clause evaluation on shapefile rows (ESRI.ArcGIS.Geodatabase query filters).
Imports System.Globalization
Imports System.Text.RegularExpressions

Namespace ESRI.ArcGIS.Geodatabase

    ''' <summary>
    ''' Compiles a where clause of the forms callers write: comparisons (= &lt;&gt; != &lt; &gt; &lt;= &gt;=),
    ''' LIKE, IN (...), BETWEEN, IS [NOT] NULL, AND/OR/NOT and parentheses, over field names (bare,
    ''' "quoted" or [bracketed]), numbers, 'strings' and date 'yyyy-mm-dd' literals.
    ''' </summary>
    Friend Class WhereClause
        Private ReadOnly _tokens As New List(Of String)
        Private _pos As Integer
        Private ReadOnly _test As Func(Of Func(Of String, Object), Boolean)

        Private Shared ReadOnly TokenPattern As New Regex("\s*('(?:[^']|'')*'|""[^""]*""|\[[^\]]*\]|<>|!=|<=|>=|[=<>(),]|-?\d+(?:\.\d*)?(?:[eE][-+]?\d+)?|-?\.\d+|[\w.]+)", RegexOptions.Compiled)

        Private Sub New(clause As String)
            Dim i = 0
            Do While i < clause.Length
                Dim m = TokenPattern.Match(clause, i)
                If Not m.Success OrElse m.Index <> i Then
                    If clause.Substring(i).Trim() = "" Then Exit Do
                    Throw New ArgumentException("Invalid where clause: " & clause)
                End If
                _tokens.Add(m.Groups(1).Value)
                i = m.Index + m.Length
            Loop
            _test = ParseOr()
            If _pos < _tokens.Count Then Throw New ArgumentException("Invalid where clause: " & clause)
        End Sub

        ''' <summary>Returns a test for the clause, or Nothing when the clause is empty.</summary>
        Public Shared Function Compile(clause As String) As Func(Of Func(Of String, Object), Boolean)
            If String.IsNullOrWhiteSpace(clause) Then Return Nothing
            Return New WhereClause(clause)._test
        End Function

        Private Function Peek(Optional ahead As Integer = 0) As String
            Return If(_pos + ahead < _tokens.Count, _tokens(_pos + ahead), "")
        End Function
        Private Function Accept(word As String) As Boolean
            If String.Equals(Peek(), word, StringComparison.OrdinalIgnoreCase) Then _pos += 1 : Return True
            Return False
        End Function
        Private Sub Expect(word As String)
            If Not Accept(word) Then Throw New ArgumentException("Where clause: expected " & word)
        End Sub

        Private Function ParseOr() As Func(Of Func(Of String, Object), Boolean)
            Dim left = ParseAnd()
            Do While Accept("OR")
                Dim a = left, b = ParseAnd()
                left = Function(r) a(r) OrElse b(r)
            Loop
            Return left
        End Function
        Private Function ParseAnd() As Func(Of Func(Of String, Object), Boolean)
            Dim left = ParseNot()
            Do While Accept("AND")
                Dim a = left, b = ParseNot()
                left = Function(r) a(r) AndAlso b(r)
            Loop
            Return left
        End Function
        Private Function ParseNot() As Func(Of Func(Of String, Object), Boolean)
            If Accept("NOT") Then
                Dim a = ParseNot()
                ' NOT only flips a two-valued result, so NOT (f = 5) keeps a row whose f is null,
                ' because the comparison below gave False. Standard SQL treats that comparison as
                ' unknown, so NOT leaves the row out.
                Return Function(r) Not a(r)
            End If
            If Accept("(") Then
                Dim a = ParseOr()
                Expect(")")
                Return a
            End If
            Return ParsePredicate()
        End Function

        Private Function ParsePredicate() As Func(Of Func(Of String, Object), Boolean)
            Dim left = ParseOperand()
            If Accept("IS") Then
                Dim negate = Accept("NOT")
                Expect("NULL")
                Return Function(r) IsNull(left(r)) Xor negate
            End If
            Dim neg = Accept("NOT")
            If Accept("LIKE") Then
                Dim pat = ParseOperand()
                Return Function(r)
                           Dim v = left(r), p = pat(r)
                           If IsNull(v) OrElse IsNull(p) Then Return False
                           Dim rx = "^" & Regex.Escape(CStr(p)).Replace("%", ".*").Replace("_", ".") & "$"
                           Return Regex.IsMatch(CStr(v), rx, RegexOptions.Singleline) Xor neg
                       End Function
            ElseIf Accept("IN") Then
                Expect("(")
                Dim items As New List(Of Func(Of Func(Of String, Object), Object)) From {ParseOperand()}
                Do While Accept(",") : items.Add(ParseOperand()) : Loop
                Expect(")")
                Return Function(r)
                           Dim v = left(r)
                           ' A null left value matches no item, so NOT IN keeps the row. In
                           ' standard SQL, null NOT IN (...) is unknown, so the row is left out.
                           Return items.Any(Function(it) Compare(v, it(r)) = 0) Xor neg
                       End Function
            ElseIf Accept("BETWEEN") Then
                Dim lo = ParseOperand()
                Expect("AND")
                Dim hi = ParseOperand()
                Return Function(r)
                           Dim v = left(r), a = Compare(v, lo(r)), b = Compare(v, hi(r))
                           ' As with IN, a null value makes this False, so NOT BETWEEN keeps the
                           ' row, where standard SQL would leave it out.
                           Return (a <> Integer.MinValue AndAlso b <> Integer.MinValue AndAlso a >= 0 AndAlso b <= 0) Xor neg
                       End Function
            End If
            If neg Then Throw New ArgumentException("Where clause: NOT without LIKE, IN or BETWEEN")
            Dim op = Peek()
            If Not {"=", "<>", "!=", "<", ">", "<=", ">="}.Contains(op) Then Throw New ArgumentException("Where clause: expected an operator at " & op)
            _pos += 1
            Dim right = ParseOperand()
            Return Function(r)
                       Dim c = Compare(left(r), right(r))
                       If c = Integer.MinValue Then Return False
                       Select Case op
                           Case "=" : Return c = 0
                           Case "<>", "!=" : Return c <> 0
                           Case "<" : Return c < 0
                           Case ">" : Return c > 0
                           Case "<=" : Return c <= 0
                           Case Else : Return c >= 0
                       End Select
                   End Function
        End Function

        Private Function ParseOperand() As Func(Of Func(Of String, Object), Object)
            Dim t = Peek()
            If t = "" Then Throw New ArgumentException("Where clause ends too early")
            _pos += 1
            If t.StartsWith("'") Then
                Dim s As Object = t.Substring(1, t.Length - 2).Replace("''", "'")
                Return Function(r) s
            ElseIf t.StartsWith("""") OrElse t.StartsWith("[") Then
                Dim name = t.Substring(1, t.Length - 2)
                Return Function(r) r(name)
            ElseIf Char.IsDigit(t(0)) OrElse t(0) = "-"c OrElse t(0) = "."c Then
                Dim d As Object = Double.Parse(t, CultureInfo.InvariantCulture)
                Return Function(r) d
            ElseIf String.Equals(t, "NULL", StringComparison.OrdinalIgnoreCase) Then
                Return Function(r) Nothing
            ElseIf (String.Equals(t, "date", StringComparison.OrdinalIgnoreCase) OrElse String.Equals(t, "timestamp", StringComparison.OrdinalIgnoreCase)) AndAlso Peek().StartsWith("'") Then
                Dim d As Object = DateTime.Parse(Peek().Trim("'"c), CultureInfo.InvariantCulture)
                _pos += 1
                Return Function(r) d
            ElseIf (String.Equals(t, "UPPER", StringComparison.OrdinalIgnoreCase) OrElse String.Equals(t, "LOWER", StringComparison.OrdinalIgnoreCase)) AndAlso Peek() = "(" Then
                _pos += 1
                Dim inner = ParseOperand()
                Expect(")")
                Dim upper = String.Equals(t, "UPPER", StringComparison.OrdinalIgnoreCase)
                Return Function(r)
                           Dim v = inner(r)
                           If IsNull(v) Then Return Nothing
                           Return If(upper, CStr(v).ToUpperInvariant(), CStr(v).ToLowerInvariant())
                       End Function
            End If
            Return Function(r) r(t)
        End Function

        Private Shared Function IsNull(v As Object) As Boolean
            Return v Is Nothing OrElse TypeOf v Is DBNull
        End Function

        ''' <summary>Compares numbers as numbers, dates as dates and the rest as text; Integer.MinValue when either side is null.</summary>
        Friend Shared Function Compare(a As Object, b As Object) As Integer
            If IsNull(a) OrElse IsNull(b) Then Return Integer.MinValue
            If TypeOf a Is DateTime OrElse TypeOf b Is DateTime Then
                Dim da, db As DateTime
                If DateTime.TryParse(Convert.ToString(a, CultureInfo.InvariantCulture), CultureInfo.InvariantCulture, DateTimeStyles.None, da) AndAlso DateTime.TryParse(Convert.ToString(b, CultureInfo.InvariantCulture), CultureInfo.InvariantCulture, DateTimeStyles.None, db) Then Return da.CompareTo(db)
            End If
            If Not TypeOf a Is String OrElse Not TypeOf b Is String Then
                Dim x, y As Double
                If Double.TryParse(Convert.ToString(a, CultureInfo.InvariantCulture), NumberStyles.Float, CultureInfo.InvariantCulture, x) AndAlso
                   Double.TryParse(Convert.ToString(b, CultureInfo.InvariantCulture), NumberStyles.Float, CultureInfo.InvariantCulture, y) Then Return x.CompareTo(y)
            End If
            Return String.CompareOrdinal(Convert.ToString(a, CultureInfo.InvariantCulture).TrimEnd(), Convert.ToString(b, CultureInfo.InvariantCulture).TrimEnd())
        End Function
    End Class

End Namespace
