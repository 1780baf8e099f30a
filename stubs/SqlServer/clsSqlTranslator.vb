' Stand-in for Microsoft SQL Server (instance CYROFEN): turns the program's T-SQL into SQLite SQL.
' Only what the program sends is translated: comments, N'..' strings, statements without
' semicolons, CREATE DATABASE, CREATE TABLE types and IDENTITY keys, TOP (n), CONVERT(DATETIME, x, s)
' and @@IDENTITY. [Bracketed] names and @parameters are left as they are; SQLite accepts both.

''' <summary>
''' One statement of a batch, translated for SQLite.
''' </summary>
Public Class clsStatement

    ''' <summary>The T-SQL statement, on one line (comments removed), for the log.</summary>
    Public StrTSql As String

    ''' <summary>The statement for SQLite.</summary>
    Public StrSqlite As String

    ''' <summary>First keyword, upper case (SELECT, INSERT, UPDATE, DELETE, CREATE ...).</summary>
    Public StrKind As String

    ''' <summary>For CREATE DATABASE: the new catalog's name; otherwise Nothing.</summary>
    Public StrCreateDatabase As String

    ''' <summary>The @parameters the statement uses, each once.</summary>
    Public LstParams As New List(Of String)

End Class

''' <summary>
''' Splits a T-SQL batch into statements and translates each for SQLite.
''' </summary>
Public Class clsSqlTranslator

    ''' <summary>Kinds of token.</summary>
    Private Enum enuTokenKind
        Word
        Quoted
        Str
        Number
        Param
        SysVar
        Symbol
    End Enum

    ''' <summary>One token of T-SQL text.</summary>
    Private Class clsToken
        ''' <summary>Kind of token.</summary>
        Public IntKind As enuTokenKind
        ''' <summary>Text as written (quotes and brackets kept).</summary>
        Public StrText As String

        ''' <summary>Makes a token.</summary>
        Public Sub New(ByVal intKind As enuTokenKind, ByVal strText As String)
            Me.IntKind = intKind
            Me.StrText = strText
        End Sub

        ''' <summary>True if this is the given keyword (any case).</summary>
        Public Function IsWord(ByVal strWord As String) As Boolean
            Return IntKind = enuTokenKind.Word AndAlso String.Equals(StrText, strWord, StringComparison.OrdinalIgnoreCase)
        End Function

        ''' <summary>True if this is the given punctuation.</summary>
        Public Function IsSymbol(ByVal strSymbol As String) As Boolean
            Return IntKind = enuTokenKind.Symbol AndAlso StrText = strSymbol
        End Function
    End Class

    ''' <summary>Keywords that start a new statement when a batch has no semicolons.</summary>
    Private Shared ReadOnly m_astrStatementStarts() As String = {"CREATE", "INSERT", "UPDATE", "DELETE", "DROP", "ALTER", "SELECT"}

    ''' <summary>T-SQL type names, unbracketed in CREATE TABLE so that SQLite keeps them as the declared type.</summary>
    Private Shared ReadOnly m_astrTypeNames() As String = {"bigint", "int", "smallint", "tinyint", "bit", "decimal", "numeric", _
        "datetime", "uniqueidentifier", "varchar", "nvarchar", "char", "nchar"}

    ''' <summary>
    ''' Splits a batch into statements and translates them.
    ''' </summary>
    ''' <param name="strBatch">T-SQL text of the batch</param>
    ''' <returns>the statements, in order (none for a batch of only comments)</returns>
    Public Shared Function Translate(ByVal strBatch As String) As List(Of clsStatement)
        Dim lstResult As New List(Of clsStatement)
        For Each lstTokens As List(Of clsToken) In SplitStatements(Tokenize(strBatch))
            Dim clsStmt As New clsStatement
            clsStmt.StrTSql = Join(lstTokens)
            clsStmt.StrKind = lstTokens(0).StrText.ToUpperInvariant()

            If lstTokens(0).IsWord("CREATE") AndAlso lstTokens.Count >= 3 AndAlso lstTokens(1).IsWord("DATABASE") Then
                ' The file clauses (ON PRIMARY (...) LOG ON (...)) are ignored.
                clsStmt.StrCreateDatabase = Unquote(lstTokens(2).StrText)
                clsStmt.StrSqlite = ""
            Else
                If lstTokens(0).IsWord("CREATE") AndAlso lstTokens.Count >= 3 AndAlso lstTokens(1).IsWord("TABLE") Then
                    lstTokens = TranslateCreateTable(lstTokens)
                End If
                lstTokens = TranslateExpressions(lstTokens, clsStmt.LstParams, True)
                clsStmt.StrSqlite = Join(lstTokens)
            End If
            lstResult.Add(clsStmt)
        Next
        Return lstResult
    End Function

    ''' <summary>
    ''' Cuts T-SQL text into tokens, dropping white space and comments.
    ''' </summary>
    ''' <param name="strSql">T-SQL text</param>
    ''' <returns>the tokens</returns>
    Private Shared Function Tokenize(ByVal strSql As String) As List(Of clsToken)
        Dim lstTokens As New List(Of clsToken)
        Dim intPos As Integer = 0
        Dim intLength As Integer = strSql.Length
        Do While intPos < intLength
            Dim chrCurrent As Char = strSql(intPos)
            Dim chrNext As Char = If(intPos + 1 < intLength, strSql(intPos + 1), ChrW(0))
            If Char.IsWhiteSpace(chrCurrent) Then
                intPos += 1
            ElseIf chrCurrent = "-"c AndAlso chrNext = "-"c Then
                ' comment to the end of the line
                Dim intEnd As Integer = strSql.IndexOf(ChrW(10), intPos)
                intPos = If(intEnd < 0, intLength, intEnd + 1)
            ElseIf chrCurrent = "/"c AndAlso chrNext = "*"c Then
                Dim intEnd As Integer = strSql.IndexOf("*/", intPos + 2, StringComparison.Ordinal)
                intPos = If(intEnd < 0, intLength, intEnd + 2)
            ElseIf (chrCurrent = "N"c OrElse chrCurrent = "n"c) AndAlso chrNext = "'"c Then
                ' N'text': SQLite has no N prefix, and its strings hold Unicode anyway.
                intPos += 1
            ElseIf chrCurrent = "'"c Then
                Dim intEnd As Integer = FindClosing(strSql, intPos, "'"c)
                If intEnd < 0 Then
                    Throw New clsSqlServerException(105, "Unclosed quotation mark after the character string '" & strSql.Substring(intPos + 1) & "'.")
                End If
                lstTokens.Add(New clsToken(enuTokenKind.Str, strSql.Substring(intPos, intEnd - intPos + 1)))
                intPos = intEnd + 1
            ElseIf chrCurrent = "["c OrElse chrCurrent = """"c Then
                Dim intEnd As Integer = FindClosing(strSql, intPos, If(chrCurrent = "["c, "]"c, """"c))
                If intEnd < 0 Then
                    Throw New clsSqlServerException(105, "Unclosed quotation mark after the character string '" & strSql.Substring(intPos + 1) & "'.")
                End If
                lstTokens.Add(New clsToken(enuTokenKind.Quoted, strSql.Substring(intPos, intEnd - intPos + 1)))
                intPos = intEnd + 1
            ElseIf chrCurrent = "@"c Then
                Dim intStart As Integer = intPos
                intPos += If(chrNext = "@"c, 2, 1)
                Do While intPos < intLength AndAlso IsWordChar(strSql(intPos))
                    intPos += 1
                Loop
                Dim intKind As enuTokenKind = If(chrNext = "@"c, enuTokenKind.SysVar, enuTokenKind.Param)
                lstTokens.Add(New clsToken(intKind, strSql.Substring(intStart, intPos - intStart)))
            ElseIf Char.IsDigit(chrCurrent) OrElse (chrCurrent = "."c AndAlso Char.IsDigit(chrNext)) Then
                Dim intStart As Integer = intPos
                Do While intPos < intLength AndAlso (Char.IsDigit(strSql(intPos)) OrElse strSql(intPos) = "."c)
                    intPos += 1
                Loop
                lstTokens.Add(New clsToken(enuTokenKind.Number, strSql.Substring(intStart, intPos - intStart)))
            ElseIf Char.IsLetter(chrCurrent) OrElse chrCurrent = "_"c OrElse chrCurrent = "#"c Then
                Dim intStart As Integer = intPos
                Do While intPos < intLength AndAlso IsWordChar(strSql(intPos))
                    intPos += 1
                Loop
                lstTokens.Add(New clsToken(enuTokenKind.Word, strSql.Substring(intStart, intPos - intStart)))
            Else
                Dim strTwo As String = chrCurrent & chrNext
                If strTwo = "<=" OrElse strTwo = ">=" OrElse strTwo = "<>" OrElse strTwo = "!=" OrElse strTwo = "||" Then
                    lstTokens.Add(New clsToken(enuTokenKind.Symbol, strTwo))
                    intPos += 2
                Else
                    lstTokens.Add(New clsToken(enuTokenKind.Symbol, chrCurrent.ToString()))
                    intPos += 1
                End If
            End If
        Loop
        Return lstTokens
    End Function

    ''' <summary>True for characters that may continue a name.</summary>
    Private Shared Function IsWordChar(ByVal chrValue As Char) As Boolean
        Return Char.IsLetterOrDigit(chrValue) OrElse chrValue = "_"c OrElse chrValue = "#"c OrElse chrValue = "$"c
    End Function

    ''' <summary>
    ''' Finds the end of a quoted string or name; a doubled closing character is part of the text.
    ''' </summary>
    ''' <returns>index of the closing character, or -1</returns>
    Private Shared Function FindClosing(ByVal strSql As String, ByVal intStart As Integer, ByVal chrClose As Char) As Integer
        Dim intPos As Integer = intStart + 1
        Do While intPos < strSql.Length
            If strSql(intPos) = chrClose Then
                If intPos + 1 < strSql.Length AndAlso strSql(intPos + 1) = chrClose Then
                    intPos += 2
                Else
                    Return intPos
                End If
            Else
                intPos += 1
            End If
        Loop
        Return -1
    End Function

    ''' <summary>
    ''' Splits tokens into statements: at semicolons, and before a keyword that starts a statement
    ''' (outside parentheses), since the program's scripts separate statements by line breaks only.
    ''' </summary>
    Private Shared Function SplitStatements(ByVal lstTokens As List(Of clsToken)) As List(Of List(Of clsToken))
        Dim lstStatements As New List(Of List(Of clsToken))
        Dim lstCurrent As New List(Of clsToken)
        Dim intDepth As Integer = 0
        For Each clsTok As clsToken In lstTokens
            If clsTok.IsSymbol(";") AndAlso intDepth = 0 Then
                If lstCurrent.Count > 0 Then lstStatements.Add(lstCurrent)
                lstCurrent = New List(Of clsToken)
                Continue For
            End If
            If intDepth = 0 AndAlso lstCurrent.Count > 0 AndAlso StartsStatement(clsTok, lstCurrent) Then
                lstStatements.Add(lstCurrent)
                lstCurrent = New List(Of clsToken)
            End If
            If clsTok.IsSymbol("(") Then intDepth += 1
            If clsTok.IsSymbol(")") AndAlso intDepth > 0 Then intDepth -= 1
            lstCurrent.Add(clsTok)
        Next
        If lstCurrent.Count > 0 Then lstStatements.Add(lstCurrent)
        Return lstStatements
    End Function

    ''' <summary>
    ''' True if the token begins a new statement after the tokens gathered so far.
    ''' </summary>
    Private Shared Function StartsStatement(ByVal clsTok As clsToken, ByVal lstCurrent As List(Of clsToken)) As Boolean
        If clsTok.IntKind <> enuTokenKind.Word Then Return False
        If Array.IndexOf(m_astrStatementStarts, clsTok.StrText.ToUpperInvariant()) < 0 Then Return False
        ' INSERT ... SELECT stays one statement.
        If clsTok.IsWord("SELECT") AndAlso lstCurrent(0).IsWord("INSERT") Then Return False
        Return True
    End Function

    ''' <summary>
    ''' CREATE TABLE: types unbracketed ([varchar](50) becomes varchar(50), kept by SQLite as the
    ''' declared type), (max) becomes (4000), and an IDENTITY column becomes
    ''' INTEGER PRIMARY KEY AUTOINCREMENT.
    ''' </summary>
    Private Shared Function TranslateCreateTable(ByVal lstTokens As List(Of clsToken)) As List(Of clsToken)
        Dim intOpen As Integer = lstTokens.FindIndex(Function(t) t.IsSymbol("("))
        If intOpen < 0 Then Return lstTokens
        Dim intClose As Integer = FindMatchingParen(lstTokens, intOpen)
        If intClose < 0 Then Return lstTokens

        ' column definitions, split at the commas between them
        Dim lstDefs As New List(Of List(Of clsToken))
        Dim lstDef As New List(Of clsToken)
        Dim intDepth As Integer = 0
        For intIndex As Integer = intOpen + 1 To intClose - 1
            Dim clsTok As clsToken = lstTokens(intIndex)
            If clsTok.IsSymbol("(") Then intDepth += 1
            If clsTok.IsSymbol(")") Then intDepth -= 1
            If clsTok.IsSymbol(",") AndAlso intDepth = 0 Then
                lstDefs.Add(lstDef)
                lstDef = New List(Of clsToken)
            Else
                lstDef.Add(clsTok)
            End If
        Next
        lstDefs.Add(lstDef)

        Dim lstResult As New List(Of clsToken)(lstTokens.GetRange(0, intOpen + 1))
        For intIndex As Integer = 0 To lstDefs.Count - 1
            If intIndex > 0 Then lstResult.Add(New clsToken(enuTokenKind.Symbol, ","))
            lstResult.AddRange(TranslateColumnDefinition(lstDefs(intIndex)))
        Next
        lstResult.AddRange(lstTokens.GetRange(intClose, lstTokens.Count - intClose))
        Return lstResult
    End Function

    ''' <summary>
    ''' Translates one column definition of CREATE TABLE (table constraints are left alone).
    ''' </summary>
    Private Shared Function TranslateColumnDefinition(ByVal lstDef As List(Of clsToken)) As List(Of clsToken)
        If lstDef.Count < 2 Then Return lstDef
        For Each strConstraint As String In New String() {"CONSTRAINT", "PRIMARY", "UNIQUE", "FOREIGN", "CHECK"}
            If lstDef(0).IsWord(strConstraint) Then Return lstDef
        Next

        ' the type: [varchar] -> varchar, (max) -> (4000)
        If lstDef(1).IntKind = enuTokenKind.Quoted AndAlso Array.IndexOf(m_astrTypeNames, Unquote(lstDef(1).StrText).ToLowerInvariant()) >= 0 Then
            lstDef(1) = New clsToken(enuTokenKind.Word, Unquote(lstDef(1).StrText))
        End If
        If lstDef.Count >= 5 AndAlso lstDef(2).IsSymbol("(") AndAlso lstDef(3).IsWord("max") Then
            lstDef(3) = New clsToken(enuTokenKind.Number, "4000")
        End If

        ' IDENTITY(seed, increment): SQLite's AUTOINCREMENT key counts from 1 by 1.
        Dim intIdentity As Integer = lstDef.FindIndex(Function(t) t.IsWord("IDENTITY"))
        If intIdentity >= 0 Then
            Dim intEnd As Integer = intIdentity
            If intIdentity + 1 < lstDef.Count AndAlso lstDef(intIdentity + 1).IsSymbol("(") Then
                intEnd = FindMatchingParen(lstDef, intIdentity + 1)
                If intEnd < 0 Then intEnd = intIdentity
            End If
            lstDef.RemoveRange(intIdentity, intEnd - intIdentity + 1)
            If lstDef.Count > 2 AndAlso lstDef(2).IsSymbol("(") Then
                Dim intTypeEnd As Integer = FindMatchingParen(lstDef, 2)
                If intTypeEnd > 0 Then lstDef.RemoveRange(2, intTypeEnd - 1)
            End If
            lstDef(1) = New clsToken(enuTokenKind.Word, "INTEGER")
            Dim intKey As Integer = lstDef.FindIndex(Function(t) t.IsWord("KEY"))
            If intKey > 0 AndAlso lstDef(intKey - 1).IsWord("PRIMARY") Then
                lstDef.Insert(intKey + 1, New clsToken(enuTokenKind.Word, "AUTOINCREMENT"))
            Else
                lstDef.Add(New clsToken(enuTokenKind.Word, "PRIMARY"))
                lstDef.Add(New clsToken(enuTokenKind.Word, "KEY"))
                lstDef.Add(New clsToken(enuTokenKind.Word, "AUTOINCREMENT"))
            End If
        End If
        Return lstDef
    End Function

    ''' <summary>
    ''' Translates TOP (n), CONVERT(DATETIME, x, style) and @@IDENTITY, and notes the @parameters used.
    ''' </summary>
    ''' <param name="lstTokens">tokens of a statement or an expression</param>
    ''' <param name="lstParams">receives the parameter names</param>
    ''' <param name="blnStatement">True for a whole statement (TOP becomes LIMIT at its end)</param>
    Private Shared Function TranslateExpressions(ByVal lstTokens As List(Of clsToken), ByVal lstParams As List(Of String), _
                                                 ByVal blnStatement As Boolean) As List(Of clsToken)
        Dim lstResult As New List(Of clsToken)
        Dim lstLimit As List(Of clsToken) = Nothing
        Dim intDepth As Integer = 0
        Dim intIndex As Integer = 0
        Do While intIndex < lstTokens.Count
            Dim clsTok As clsToken = lstTokens(intIndex)
            If clsTok.IsSymbol("(") Then intDepth += 1
            If clsTok.IsSymbol(")") Then intDepth -= 1

            If blnStatement AndAlso intDepth = 0 AndAlso clsTok.IsWord("TOP") AndAlso intIndex > 0 AndAlso _
               (lstTokens(intIndex - 1).IsWord("SELECT") OrElse lstTokens(intIndex - 1).IsWord("DISTINCT")) AndAlso _
               intIndex + 1 < lstTokens.Count Then
                ' TOP (n) / TOP n -> LIMIT n at the end of the statement
                If lstTokens(intIndex + 1).IsSymbol("(") Then
                    Dim intClose As Integer = FindMatchingParen(lstTokens, intIndex + 1)
                    If intClose < 0 Then Throw New clsSqlServerException(102, "Incorrect syntax near 'TOP'.")
                    lstLimit = lstTokens.GetRange(intIndex + 2, intClose - intIndex - 2)
                    intIndex = intClose + 1
                Else
                    lstLimit = lstTokens.GetRange(intIndex + 1, 1)
                    intIndex += 2
                End If
                lstLimit = TranslateExpressions(lstLimit, lstParams, False)
                Continue Do
            End If

            If clsTok.IsWord("CONVERT") AndAlso intIndex + 3 < lstTokens.Count AndAlso lstTokens(intIndex + 1).IsSymbol("(") AndAlso _
               lstTokens(intIndex + 2).IsWord("DATETIME") AndAlso lstTokens(intIndex + 3).IsSymbol(",") Then
                ' CONVERT(DATETIME, x, style) -> the date text as stored: 'yyyy-MM-dd HH:mm:ss.fff'
                Dim intClose As Integer = FindMatchingParen(lstTokens, intIndex + 1)
                If intClose < 0 Then Throw New clsSqlServerException(102, "Incorrect syntax near 'CONVERT'.")
                Dim intExprEnd As Integer = intIndex + 4
                Dim intInner As Integer = 0
                Do While intExprEnd < intClose
                    If lstTokens(intExprEnd).IsSymbol("(") Then intInner += 1
                    If lstTokens(intExprEnd).IsSymbol(")") Then intInner -= 1
                    If intInner = 0 AndAlso lstTokens(intExprEnd).IsSymbol(",") Then Exit Do
                    intExprEnd += 1
                Loop
                Dim lstExpr As List(Of clsToken) = TranslateExpressions(lstTokens.GetRange(intIndex + 4, intExprEnd - intIndex - 4), lstParams, False)
                lstResult.Add(New clsToken(enuTokenKind.Word, "strftime"))
                lstResult.Add(New clsToken(enuTokenKind.Symbol, "("))
                lstResult.Add(New clsToken(enuTokenKind.Str, "'%Y-%m-%d %H:%M:%f'"))
                lstResult.Add(New clsToken(enuTokenKind.Symbol, ","))
                lstResult.AddRange(lstExpr)
                lstResult.Add(New clsToken(enuTokenKind.Symbol, ")"))
                intIndex = intClose + 1
                Continue Do
            End If

            If clsTok.IntKind = enuTokenKind.SysVar AndAlso String.Equals(clsTok.StrText, "@@IDENTITY", StringComparison.OrdinalIgnoreCase) Then
                lstResult.Add(New clsToken(enuTokenKind.Word, "last_insert_rowid"))
                lstResult.Add(New clsToken(enuTokenKind.Symbol, "("))
                lstResult.Add(New clsToken(enuTokenKind.Symbol, ")"))
                intIndex += 1
                Continue Do
            End If

            If clsTok.IntKind = enuTokenKind.Param AndAlso Not lstParams.Exists(Function(s) String.Equals(s, clsTok.StrText, StringComparison.OrdinalIgnoreCase)) Then
                lstParams.Add(clsTok.StrText)
            End If
            lstResult.Add(clsTok)
            intIndex += 1
        Loop

        If lstLimit IsNot Nothing Then
            lstResult.Add(New clsToken(enuTokenKind.Word, "LIMIT"))
            lstResult.AddRange(lstLimit)
        End If
        Return lstResult
    End Function

    ''' <summary>
    ''' Finds the ")" that closes the "(" at intOpen.
    ''' </summary>
    ''' <returns>its index, or -1</returns>
    Private Shared Function FindMatchingParen(ByVal lstTokens As List(Of clsToken), ByVal intOpen As Integer) As Integer
        Dim intDepth As Integer = 0
        For intIndex As Integer = intOpen To lstTokens.Count - 1
            If lstTokens(intIndex).IsSymbol("(") Then intDepth += 1
            If lstTokens(intIndex).IsSymbol(")") Then
                intDepth -= 1
                If intDepth = 0 Then Return intIndex
            End If
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Removes [ ] or " " around a name.
    ''' </summary>
    Private Shared Function Unquote(ByVal strName As String) As String
        If strName.Length >= 2 AndAlso strName.StartsWith("[") AndAlso strName.EndsWith("]") Then
            Return strName.Substring(1, strName.Length - 2).Replace("]]", "]")
        End If
        If strName.Length >= 2 AndAlso strName.StartsWith("""") AndAlso strName.EndsWith("""") Then
            Return strName.Substring(1, strName.Length - 2).Replace("""""", """")
        End If
        Return strName
    End Function

    ''' <summary>
    ''' Puts tokens back together as text: "name(args)", "a, b", "x = y".
    ''' </summary>
    Private Shared Function Join(ByVal lstTokens As List(Of clsToken)) As String
        Dim sbText As New StringBuilder
        Dim clsPrevious As clsToken = Nothing
        For Each clsTok As clsToken In lstTokens
            If clsPrevious IsNot Nothing Then
                Dim blnSpace As Boolean = True
                If clsPrevious.IsSymbol("(") OrElse clsPrevious.IsSymbol(".") Then blnSpace = False
                If clsTok.IsSymbol(")") OrElse clsTok.IsSymbol(",") OrElse clsTok.IsSymbol(".") Then blnSpace = False
                If clsTok.IsSymbol("(") AndAlso (clsPrevious.IntKind = enuTokenKind.Word OrElse clsPrevious.IntKind = enuTokenKind.Quoted) Then blnSpace = False
                If blnSpace Then sbText.Append(" "c)
            End If
            sbText.Append(clsTok.StrText)
            clsPrevious = clsTok
        Next
        Return sbText.ToString()
    End Function

End Class
