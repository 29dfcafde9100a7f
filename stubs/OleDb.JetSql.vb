' Part of the stand-in for the Jet OLE DB provider (see OleDb.vb): translates Jet SQL to SQLite, runs
' it, reads results into tables typed as Jet would type them, and turns SQLite's errors into Jet's texts.
Option Strict On
Option Explicit On

Imports System.Collections.Generic
Imports System.Globalization
Imports System.Text
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Friend NotInheritable Class JetSql

        ''' <summary>One lexical unit. Kind: "s" string literal (Text without quotes), "i" [bracketed] or
        ''' `quoted` identifier (Text without them), "d" #date# literal (Text inside the #), "w" word,
        ''' "n" number, "?" parameter, "o" operator or punctuation.</summary>
        Private NotInheritable Class Token
            Public ReadOnly Kind As Char
            Public ReadOnly Text As String

            Public Sub New(kind As Char, text As String)
                Me.Kind = kind
                Me.Text = text
            End Sub

            ''' <summary>True for a word, number or operator spelled as given, in any case.</summary>
            Public Function Means(word As String) As Boolean
                Return Kind <> "s"c AndAlso Kind <> "i"c AndAlso String.Equals(Text, word, StringComparison.OrdinalIgnoreCase)
            End Function
        End Class

        Private Const NoValue As String = "No value given for one or more required parameters."
        Private Const Mismatch As String = "Data type mismatch in criteria expression."
        ' Dates are stored as text in this form, so they sort as dates and read back as DateTime.
        Private Const StorageFormat As String = "yyyy-MM-dd HH:mm:ss"
        Private Shared ReadOnly TimeFormats As String() = {"H:mm:ss", "H:mm", "h:mm:ss tt", "h:mm tt"}

        ''' <summary>The cultures text values are parsed in: the current one first, then the invariant one.</summary>
        Private Shared ReadOnly Property Cultures As CultureInfo()
            Get
                Return {CultureInfo.CurrentCulture, CultureInfo.InvariantCulture}
            End Get
        End Property

        ''' <summary>Runs a Jet statement. A SELECT gives its rows; any other statement gives Nothing and
        ''' sets affected to the number of rows changed.</summary>
        Friend Shared Function Run(jetText As String, parameters As OleDbParameterCollection, db As SqliteConnection, ByRef affected As Integer) As DataTable
            ' The program writes each % of an INSERT as ' & Chr(37) & '; this puts the % back.
            ' Jet's SELECT @@IDENTITY gives the Id of the connection's last insert.
            If jetText.Trim().Equals("SELECT @@IDENTITY", StringComparison.OrdinalIgnoreCase) Then jetText = "SELECT last_insert_rowid()"
            Dim tokens As List(Of Token) = Tokenize(jetText.Replace("' & Chr(37) & '", "%"))
            If tokens.Count > 0 AndAlso tokens(tokens.Count - 1).Means(";") Then tokens.RemoveAt(tokens.Count - 1)
            If tokens.Count = 0 Then Throw New OleDbException("Command text was not set for the command object.")

            Dim verb As String = tokens(0).Text.ToUpperInvariant()
            Dim table As String = TableName(tokens, verb)
            Dim columns As Dictionary(Of String, String) = ColumnTypes(db, table)
            Using command As SqliteCommand = db.CreateCommand()
                If verb = "CREATE" OrElse verb = "ALTER" Then
                    command.CommandText = Ddl(tokens, table, columns)
                Else
                    command.CommandText = Dml(tokens, verb, columns, parameters, command)
                End If
                Try
                    If verb = "SELECT" Then
                        Using reader As SqliteDataReader = command.ExecuteReader()
                            Return Load(reader)
                        End Using
                    End If
                    affected = command.ExecuteNonQuery()
                    Return Nothing
                Catch ex As SqliteException
                    Throw New OleDbException(JetMessage(ex.Message))
                End Try
            End Using
        End Function

        Private Shared Function Tokenize(sql As String) As List(Of Token)
            Dim tokens As New List(Of Token)()
            Dim i As Integer = 0
            While i < sql.Length
                Dim c As Char = sql(i)
                Dim start As Integer = i
                If Char.IsWhiteSpace(c) Then
                    i += 1
                ElseIf c = "'"c OrElse c = """"c Then
                    tokens.Add(New Token("s"c, Quoted(sql, i)))
                ElseIf c = "["c OrElse c = "`"c OrElse c = "#"c Then
                    Dim close As Integer = sql.IndexOf(If(c = "["c, "]"c, c), i + 1)
                    If close < 0 Then Throw New OleDbException("Syntax error in query expression '" & sql.Substring(i) & "'.")
                    tokens.Add(New Token(If(c = "#"c, "d"c, "i"c), sql.Substring(i + 1, close - i - 1)))
                    i = close + 1
                ElseIf Char.IsLetter(c) OrElse c = "_"c Then
                    Do
                        i += 1
                    Loop While i < sql.Length AndAlso (Char.IsLetterOrDigit(sql(i)) OrElse sql(i) = "_"c)
                    tokens.Add(New Token("w"c, sql.Substring(start, i - start)))
                ElseIf Char.IsDigit(c) Then
                    Do
                        i += 1
                    Loop While i < sql.Length AndAlso (Char.IsDigit(sql(i)) OrElse sql(i) = "."c)
                    tokens.Add(New Token("n"c, sql.Substring(start, i - start)))
                ElseIf i + 1 < sql.Length AndAlso "<>!".IndexOf(c) >= 0 AndAlso "=>".IndexOf(sql(i + 1)) >= 0 Then
                    tokens.Add(New Token("o"c, sql.Substring(i, 2)))
                    i += 2
                Else
                    tokens.Add(New Token(If(c = "?"c, "?"c, "o"c), c.ToString()))
                    i += 1
                End If
            End While
            Return tokens
        End Function

        ''' <summary>Reads a literal in single or double quotes from i, undoubling the quote character.</summary>
        Private Shared Function Quoted(sql As String, ByRef i As Integer) As String
            Dim quote As Char = sql(i)
            Dim text As New StringBuilder()
            i += 1
            While i < sql.Length
                If sql(i) = quote Then
                    If i + 1 < sql.Length AndAlso sql(i + 1) = quote Then
                        text.Append(quote)
                        i += 2
                        Continue While
                    End If
                    i += 1
                    Return text.ToString()
                End If
                text.Append(sql(i))
                i += 1
            End While
            Throw New OleDbException("Syntax error in string in query expression '" & quote & text.ToString() & "'.")
        End Function

        ''' <summary>The table a statement reads or writes: the name after FROM, INTO, UPDATE or TABLE.</summary>
        Private Shared Function TableName(tokens As List(Of Token), verb As String) As String
            Dim keyword As String = "FROM"
            If verb = "INSERT" Then keyword = "INTO"
            If verb = "UPDATE" Then keyword = "UPDATE"
            If verb = "CREATE" OrElse verb = "ALTER" Then keyword = "TABLE"
            For k As Integer = 0 To tokens.Count - 2
                If tokens(k).Means(keyword) AndAlso (tokens(k + 1).Kind = "w"c OrElse tokens(k + 1).Kind = "i"c) Then Return tokens(k + 1).Text
            Next
            Return ""
        End Function

        ''' <summary>Column name to upper-case declared type; empty when the table does not exist.</summary>
        Private Shared Function ColumnTypes(db As SqliteConnection, table As String) As Dictionary(Of String, String)
            Dim types As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
            If table = "" Then Return types
            Using command As SqliteCommand = db.CreateCommand()
                command.CommandText = "PRAGMA table_info(" & Literal(table) & ")"
                Using reader As SqliteDataReader = command.ExecuteReader()
                    While reader.Read()
                        types(Convert.ToString(reader(1))) = Convert.ToString(reader(2)).ToUpperInvariant()
                    End While
                End Using
            End Using
            Return types
        End Function

        ''' <summary>CREATE TABLE t (defs) and ALTER TABLE t ADD [COLUMN] def / DROP [COLUMN] f, with Jet's
        ''' type words turned into SQLite's and Jet's errors for existing or missing names.</summary>
        Private Shared Function Ddl(tokens As List(Of Token), table As String, columns As Dictionary(Of String, String)) As String
            If tokens.Count < 5 OrElse Not tokens(1).Means("TABLE") Then Return Plain(tokens)
            If tokens(0).Means("CREATE") AndAlso tokens(3).Means("(") Then
                If columns.Count > 0 Then Throw New OleDbException("Table '" & table & "' already exists.")
                Dim definitions As New List(Of String)()
                Dim current As New List(Of Token)()
                Dim depth As Integer = 0
                For k As Integer = 4 To tokens.Count - 1
                    If tokens(k).Means("(") Then depth += 1
                    If tokens(k).Means(")") Then depth -= 1
                    If depth < 0 OrElse (depth = 0 AndAlso tokens(k).Means(",")) Then
                        definitions.Add(Definition(current, True))
                        current.Clear()
                    Else
                        current.Add(tokens(k))
                    End If
                Next
                Return "CREATE TABLE " & Identifier(table) & " (" & String.Join(", ", definitions) & ")"
            End If

            Dim f As Integer = If(tokens(4).Means("COLUMN"), 5, 4)
            If tokens(0).Means("ALTER") AndAlso f < tokens.Count Then
                Dim field As String = tokens(f).Text
                If tokens(3).Means("ADD") Then
                    If columns.ContainsKey(field) Then Throw New OleDbException("Field '" & field & "' already exists in table '" & table & "'.")
                    Return "ALTER TABLE " & Identifier(table) & " ADD COLUMN " & Definition(tokens.GetRange(f, tokens.Count - f), False)
                ElseIf tokens(3).Means("DROP") Then
                    If columns.Count > 0 AndAlso Not columns.ContainsKey(field) Then
                        Throw New OleDbException("There is no field named '" & field & "' in table '" & table & "'.")
                    End If
                    Return "ALTER TABLE " & Identifier(table) & " DROP COLUMN " & Identifier(field)
                End If
            End If
            Return Plain(tokens)
        End Function

        ''' <summary>One column definition: name, Jet type word with an optional (size), constraints.
        ''' Text compares without regard to case; a Yes/No column is never NULL.</summary>
        Private Shared Function Definition(tokens As List(Of Token), create As Boolean) As String
            If tokens.Count < 2 Then Return Plain(tokens)
            Dim k As Integer = 2
            If tokens.Count > 2 AndAlso tokens(2).Means("(") Then k = tokens.FindIndex(2, Function(t) t.Means(")")) + 1
            If k <= 0 Then Return Plain(tokens)
            Dim type As String
            Select Case tokens(1).Text.ToUpperInvariant()
                Case "AUTOINCREMENT"
                    ' SQLite cannot add a key column, and its key needs exactly this spelling.
                    Return Identifier(tokens(0).Text) & If(create, " INTEGER PRIMARY KEY AUTOINCREMENT", " INTEGER")
                Case "TEXT", "VARCHAR"
                    type = "TEXT COLLATE NOCASE"
                Case "SINGLE"
                    type = "DOUBLE"
                Case "DECIMAL"
                    type = "DECIMAL"
                Case "SHORT"
                    type = "SMALLINT"
                Case "INTEGER"
                    type = "INT"
                Case "DATE", "TIME"
                    type = "DATETIME"
                Case "BIT"
                    type = "BOOLEAN NOT NULL ON CONFLICT REPLACE DEFAULT 0"
                Case Else
                    type = Plain(tokens.GetRange(1, k - 1))
            End Select
            Return (Identifier(tokens(0).Text) & " " & type & " " & Plain(tokens.GetRange(k, tokens.Count - k))).TrimEnd()
        End Function

        ''' <summary>SELECT, INSERT, UPDATE and DELETE. Values stored in or compared with a column are
        ''' converted for its type; ? marks become numbered SQLite parameters.</summary>
        Private Shared Function Dml(tokens As List(Of Token), verb As String, columns As Dictionary(Of String, String),
                                    parameters As OleDbParameterCollection, command As SqliteCommand) As String
            ' Format(#date#, "pattern") stands for the date itself: Jet turns the text back into a date.
            For k As Integer = tokens.Count - 6 To 0 Step -1
                If k + 5 < tokens.Count AndAlso tokens(k).Means("Format") AndAlso tokens(k + 1).Means("(") AndAlso tokens(k + 2).Kind = "d"c AndAlso
                   tokens(k + 3).Means(",") AndAlso tokens(k + 4).Kind = "s"c AndAlso tokens(k + 5).Means(")") Then
                    tokens(k) = tokens(k + 2)
                    tokens.RemoveRange(k + 1, 5)
                End If
            Next

            Dim limit As String = ""
            If verb = "SELECT" AndAlso tokens.Count > 2 AndAlso tokens(1).Means("TOP") AndAlso tokens(2).Kind = "n"c Then
                limit = "LIMIT " & tokens(2).Text
                tokens.RemoveRange(1, 2)
            End If

            ' Token index of a value to the declared type of its column: INSERT pairs by position, and
            ' elsewhere a value follows "column =" or another comparison.
            Dim targets As New Dictionary(Of Integer, String)()
            If verb = "INSERT" Then PairInsert(tokens, columns, targets)
            For k As Integer = 2 To tokens.Count - 1
                Dim type As String = Nothing
                If tokens(k - 1).Kind = "o"c AndAlso Array.IndexOf({"=", "<>", "<", ">", "<=", ">="}, tokens(k - 1).Text) >= 0 AndAlso
                   (tokens(k - 2).Kind = "w"c OrElse tokens(k - 2).Kind = "i"c) AndAlso columns.TryGetValue(tokens(k - 2).Text, type) Then
                    targets(k) = type
                End If
            Next

            Dim sql As New StringBuilder()
            Dim used As Integer = 0
            For k As Integer = 0 To tokens.Count - 1
                Dim type As String = Nothing
                targets.TryGetValue(k, type)
                If tokens(k).Kind = "?"c Then
                    If used >= parameters.Count Then Throw New OleDbException(NoValue)
                    command.Parameters.Add(New SqliteParameter("@p" & used, Store(parameters(used).Value, type)))
                    sql.Append("@p" & used)
                    used += 1
                Else
                    sql.Append(Render(tokens(k), type))
                End If
                sql.Append(" "c)
            Next
            Return sql.Append(limit).ToString()
        End Function

        ''' <summary>Pairs each single-token value of INSERT INTO t (columns) VALUES (values) with its column.</summary>
        Private Shared Sub PairInsert(tokens As List(Of Token), columns As Dictionary(Of String, String), targets As Dictionary(Of Integer, String))
            Dim open As Integer = tokens.FindIndex(Function(t) t.Means("("))
            Dim values As Integer = tokens.FindIndex(Function(t) t.Means("VALUES"))
            If open < 0 OrElse values < open Then Return
            Dim names As List(Of Token) = tokens.GetRange(open + 1, values - open - 1).FindAll(Function(t) t.Kind = "w"c OrElse t.Kind = "i"c)
            Dim depth As Integer = 0
            Dim index As Integer = 0
            Dim start As Integer = values + 2
            For k As Integer = values + 1 To tokens.Count - 1
                If tokens(k).Means("(") Then depth += 1
                If tokens(k).Means(")") Then depth -= 1
                If (depth = 1 AndAlso tokens(k).Means(",")) OrElse (depth = 0 AndAlso tokens(k).Means(")")) Then
                    Dim type As String = Nothing
                    If k = start + 1 AndAlso index < names.Count AndAlso columns.TryGetValue(names(index).Text, type) Then targets(start) = type
                    index += 1
                    start = k + 1
                End If
            Next
        End Sub

        Private Shared Function Plain(tokens As List(Of Token)) As String
            Dim parts As New List(Of String)()
            For Each token As Token In tokens
                parts.Add(Render(token, Nothing))
            Next
            Return String.Join(" ", parts)
        End Function

        ''' <summary>SQLite text for a token; type is the declared type of the column a value goes to.</summary>
        Private Shared Function Render(token As Token, type As String) As String
            Select Case token.Kind
                Case "s"c
                    Return Literal(Store(token.Text, type))
                Case "d"c
                    Dim value As Object = DateOf(token.Text)
                    If value Is Nothing Then Throw New OleDbException("Syntax error in date in query expression '#" & token.Text & "#'.")
                    Return Literal(Store(value, type))
                Case "i"c
                    Return Identifier(token.Text)
            End Select
            If token.Means("True") Then Return "1"
            If token.Means("False") Then Return "0"
            Return token.Text
        End Function

        ''' <summary>The value SQLite stores for a column of the declared type: dates as ISO text, Yes/No
        ''' as 1 or 0, numbers as numbers. Text for a date, Yes/No or number column is parsed in the
        ''' current culture, then the invariant one; text that does not parse is Jet's type mismatch.</summary>
        Private Shared Function Store(value As Object, type As String) As Object
            If value Is Nothing OrElse TypeOf value Is DBNull Then Return DBNull.Value
            Dim text As String = TryCast(value, String)
            type = If(type, "")
            If text IsNot Nothing AndAlso (type.Contains("DATE") OrElse type.Contains("TIME")) Then
                value = DateOf(text)
                If value Is Nothing Then Throw New OleDbException(Mismatch)
            ElseIf text IsNot Nothing AndAlso type.Contains("BOOL") Then
                Dim flag As Boolean, number As Double
                If Boolean.TryParse(text.Trim(), flag) Then
                    value = flag
                ElseIf NumberOf(text, number) Then
                    value = number <> 0
                Else
                    Throw New OleDbException(Mismatch)
                End If
            ElseIf text IsNot Nothing AndAlso Array.Exists({"INT", "DOUB", "REAL", "FLOA", "DEC", "NUM"}, Function(part) type.Contains(part)) Then
                Dim number As Double
                If Not NumberOf(text, number) Then Throw New OleDbException(Mismatch)
                value = number
            End If
            If TypeOf value Is DateTime Then Return DirectCast(value, DateTime).ToString(StorageFormat, CultureInfo.InvariantCulture)
            If TypeOf value Is Boolean Then Return If(DirectCast(value, Boolean), 1, 0)
            If TypeOf value Is Single OrElse TypeOf value Is Decimal Then Return Convert.ToDouble(Convert.ToDecimal(value))
            Return value
        End Function

        Private Shared Function NumberOf(text As String, ByRef number As Double) As Boolean
            For Each culture As CultureInfo In Cultures
                If Double.TryParse(text, NumberStyles.Float, culture, number) Then Return True
            Next
            Return False
        End Function

        ''' <summary>A date or time written in the current culture or the invariant one, or Nothing. A
        ''' time alone falls on 30 December 1899, as in Jet.</summary>
        Private Shared Function DateOf(text As String) As Object
            Dim value As DateTime
            For Each culture As CultureInfo In Cultures
                If DateTime.TryParseExact(text.Trim(), TimeFormats, culture, DateTimeStyles.None, value) Then
                    Return New DateTime(1899, 12, 30).Add(value.TimeOfDay)
                End If
            Next
            For Each culture As CultureInfo In Cultures
                If DateTime.TryParse(text, culture, DateTimeStyles.AllowWhiteSpaces, value) Then Return value
            Next
            Return Nothing
        End Function

        Private Shared Function Literal(value As Object) As String
            If TypeOf value Is DBNull Then Return "NULL"
            If TypeOf value Is String Then Return "'" & DirectCast(value, String).Replace("'", "''") & "'"
            If TypeOf value Is Double Then Return DirectCast(value, Double).ToString("R", CultureInfo.InvariantCulture)
            Return Convert.ToString(value, CultureInfo.InvariantCulture)
        End Function

        Private Shared Function Identifier(name As String) As String
            Return "[" & name & "]"
        End Function

        ''' <summary>Reads all rows. Column types follow the declared types, with Jet's Long (Int32) for
        ''' SQLite's 64-bit integers, so a table filled again gets values of the same types.</summary>
        Private Shared Function Load(reader As SqliteDataReader) As DataTable
            Dim table As New DataTable()
            Dim more As Boolean = reader.Read()
            For i As Integer = 0 To reader.FieldCount - 1
                Dim type As Type = reader.GetFieldType(i)
                If type Is GetType(Long) Then type = GetType(Integer)
                If type Is GetType(Single) Then type = GetType(Double)
                table.Columns.Add(reader.GetName(i), type)
            Next
            While more
                Dim values(reader.FieldCount - 1) As Object
                reader.GetValues(values)
                table.Rows.Add(values)
                more = reader.Read()
            End While
            Return table
        End Function

        ''' <summary>Jet's text for the SQLite errors the program acts on; others keep SQLite's text.</summary>
        Private Shared Function JetMessage(message As String) As String
            ' Mono.Data.Sqlite puts "SQLite error" on a line before SQLite's own message.
            Dim detail As String = message.Substring(message.LastIndexOf(ControlChars.Lf) + 1).Trim()
            Dim field As Integer = detail.IndexOf(" has no column named ")
            If detail.StartsWith("no such table: ") Then
                Return "The Microsoft Jet database engine cannot find the input table or query '" & detail.Substring(15) &
                       "'.  Make sure it exists and that its name is spelled correctly."
            ElseIf field >= 0 Then
                Return "The INSERT INTO statement contains the following unknown field name: '" & detail.Substring(field + 21) &
                       "'.  Make sure you have typed the name correctly, and try the operation again."
            ElseIf detail.StartsWith("no such column: ") Then
                Return NoValue
            End If
            Return detail
        End Function
    End Class

End Namespace
