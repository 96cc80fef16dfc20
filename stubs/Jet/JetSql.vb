' Stand-in for the Jet OLE DB provider (Microsoft.Jet.OLEDB.4.0): the Jet SQL that the code sends, translated
' to SQLite. Only what the callers send: TOP n, DELETE *, True/False, & for strings, LEN, MID, LEFT, RIGHT,
' one-argument ISNULL, MOD, UPDATE … INNER JOIN … SET, ? and @name parameters, trailing ';', a reserved word as a
' qualified column (Cri.Index).
' String literals and bracketed names are never touched.
Option Strict On

Imports System.Collections.Generic
Imports System.Text

Namespace Global.System.Data.OleDb

	Friend NotInheritable Class JetSql

		Private Enum Kind
			Space
			Word
			Ident
			Str
			Num
			Sym
			Param
		End Enum

		Private Structure Tok
			Public K As Kind
			Public Text As String
			Public Sub New(ByVal k As Kind, ByVal text As String)
				Me.K = k
				Me.Text = text
			End Sub
			Public ReadOnly Property Upper As String
				Get
					Return Text.ToUpperInvariant()
				End Get
			End Property
		End Structure

		' Words that may stand before "(" without being a function call.
		Private Shared ReadOnly Keywords As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {
			"AND", "OR", "NOT", "WHERE", "ON", "IN", "SELECT", "FROM", "VALUES", "INTO", "SET", "EXISTS", "JOIN",
			"AS", "BY", "HAVING", "UNION", "ALL", "DISTINCT", "BETWEEN", "LIKE", "IS", "CASE", "WHEN", "THEN", "ELSE", "MOD"}

		Private ReadOnly mToks As List(Of Tok)

		Private Sub New(ByVal toks As List(Of Tok))
			mToks = toks
		End Sub

		''' <summary>Jet SQL → SQLite SQL. Parameter markers become @p1, @p2 … in order of appearance.</summary>
		Public Shared Function Translate(ByVal sql As String, ByRef paramCount As Integer) As String
			Dim toks As List(Of Tok) = Tokenize(sql)
			' 末尾の ; と空白を除く
			Do While toks.Count > 0 AndAlso (toks(toks.Count - 1).K = Kind.Space OrElse (toks(toks.Count - 1).K = Kind.Sym AndAlso toks(toks.Count - 1).Text = ";"))
				toks.RemoveAt(toks.Count - 1)
			Loop
			paramCount = 0
			For i As Integer = 0 To toks.Count - 1
				If toks(i).K = Kind.Param Then
					paramCount += 1
					toks(i) = New Tok(Kind.Param, "@p" & paramCount.ToString(Globalization.CultureInfo.InvariantCulture))
				End If
			Next
			toks = RewriteUpdateJoin(toks)
			Dim t As New JetSql(toks)
			Return t.Convert(0, toks.Count)
		End Function

		Private Shared Function IsWordChar(ByVal c As Char) As Boolean
			Return Char.IsLetterOrDigit(c) OrElse c = "_"c OrElse AscW(c) > 127
		End Function

		Private Shared Function Tokenize(ByVal s As String) As List(Of Tok)
			Dim list As New List(Of Tok)
			Dim i As Integer = 0
			Dim n As Integer = s.Length
			While i < n
				Dim c As Char = s(i)
				Dim j As Integer = i + 1
				If Char.IsWhiteSpace(c) Then
					While j < n AndAlso Char.IsWhiteSpace(s(j))
						j += 1
					End While
					list.Add(New Tok(Kind.Space, s.Substring(i, j - i)))
				ElseIf c = "'"c OrElse c = """"c Then
					' Jet の文字列は '…' と "…"。SQLite では '…' にそろえる
					Dim sb As New StringBuilder()
					While j < n
						If s(j) = c Then
							If j + 1 < n AndAlso s(j + 1) = c Then
								sb.Append(c)
								j += 2
								Continue While
							End If
							j += 1
							Exit While
						End If
						sb.Append(s(j))
						j += 1
					End While
					list.Add(New Tok(Kind.Str, "'" & sb.ToString().Replace("'", "''") & "'"))
				ElseIf c = "["c OrElse c = "`"c Then
					Dim closeCh As Char = If(c = "["c, "]"c, "`"c)
					While j < n AndAlso s(j) <> closeCh
						j += 1
					End While
					If j < n Then j += 1
					list.Add(New Tok(Kind.Ident, s.Substring(i, j - i)))
				ElseIf Char.IsDigit(c) OrElse (c = "."c AndAlso j < n AndAlso Char.IsDigit(s(j))) Then
					While j < n AndAlso (Char.IsDigit(s(j)) OrElse s(j) = "."c)
						j += 1
					End While
					If j < n AndAlso (s(j) = "e"c OrElse s(j) = "E"c) Then
						Dim k As Integer = j + 1
						If k < n AndAlso (s(k) = "+"c OrElse s(k) = "-"c) Then k += 1
						If k < n AndAlso Char.IsDigit(s(k)) Then
							j = k
							While j < n AndAlso Char.IsDigit(s(j))
								j += 1
							End While
						End If
					End If
					list.Add(New Tok(Kind.Num, s.Substring(i, j - i)))
				ElseIf IsWordChar(c) Then
					While j < n AndAlso IsWordChar(s(j))
						j += 1
					End While
					' 「表.列」の列は予約語（Cri.Index）でも列名として通す（Jet と同じ）
					Dim bQualified As Boolean = list.Count > 0 AndAlso IsSym(list(list.Count - 1), ".")
					list.Add(If(bQualified, New Tok(Kind.Ident, "[" & s.Substring(i, j - i) & "]"), New Tok(Kind.Word, s.Substring(i, j - i))))
				ElseIf c = "?"c Then
					list.Add(New Tok(Kind.Param, "?"))
				ElseIf c = "@"c AndAlso j < n AndAlso IsWordChar(s(j)) Then
					While j < n AndAlso IsWordChar(s(j))
						j += 1
					End While
					list.Add(New Tok(Kind.Param, s.Substring(i, j - i)))
				Else
					If j < n Then
						Dim two As String = s.Substring(i, 2)
						If two = "<>" OrElse two = "<=" OrElse two = ">=" OrElse two = "!=" OrElse two = "||" Then j = i + 2
					End If
					list.Add(New Tok(Kind.Sym, s.Substring(i, j - i)))
				End If
				i = j
			End While
			Return list
		End Function

		Private Shared Function IsSym(ByVal t As Tok, ByVal text As String) As Boolean
			Return t.K = Kind.Sym AndAlso t.Text = text
		End Function

		Private Shared Function IsWord(ByVal t As Tok, ByVal upper As String) As Boolean
			Return t.K = Kind.Word AndAlso String.Equals(t.Text, upper, StringComparison.OrdinalIgnoreCase)
		End Function

		' UPDATE a AS x INNER JOIN b AS y ON c SET x.f = y.g, … WHERE w
		'   → UPDATE a AS x SET f = y.g, … FROM b AS y WHERE (c) AND (w)
		Private Shared Function RewriteUpdateJoin(ByVal toks As List(Of Tok)) As List(Of Tok)
			Dim first As Integer = NextNonSpace(toks, 0, toks.Count)
			If first >= toks.Count OrElse Not IsWord(toks(first), "UPDATE") Then Return toks
			Dim joinIdx As Integer = -1, onIdx As Integer = -1, setIdx As Integer = -1, whereIdx As Integer = -1
			Dim depth As Integer = 0
			For i As Integer = first + 1 To toks.Count - 1
				Dim t As Tok = toks(i)
				If IsSym(t, "(") Then
					depth += 1
				ElseIf IsSym(t, ")") Then
					depth -= 1
				ElseIf depth = 0 AndAlso t.K = Kind.Word Then
					If joinIdx < 0 AndAlso setIdx < 0 AndAlso IsWord(t, "JOIN") Then
						joinIdx = i
					ElseIf joinIdx >= 0 AndAlso onIdx < 0 AndAlso IsWord(t, "ON") Then
						onIdx = i
					ElseIf setIdx < 0 AndAlso IsWord(t, "SET") Then
						setIdx = i
					ElseIf setIdx >= 0 AndAlso whereIdx < 0 AndAlso IsWord(t, "WHERE") Then
						whereIdx = i
					End If
				End If
			Next
			If joinIdx < 0 OrElse onIdx < 0 OrElse setIdx < onIdx Then Return toks
			' JOIN の前の INNER (OUTER) を含めて結合語とする
			Dim kwStart As Integer = joinIdx
			Dim p As Integer = PrevNonSpace(toks, kwStart - 1)
			While p > first AndAlso (IsWord(toks(p), "INNER") OrElse IsWord(toks(p), "OUTER"))
				kwStart = p
				p = PrevNonSpace(toks, p - 1)
			End While
			Dim setEnd As Integer = If(whereIdx < 0, toks.Count, whereIdx)

			Dim res As New List(Of Tok)
			res.AddRange(toks.GetRange(0, kwStart))
			res.Add(New Tok(Kind.Word, "SET"))
			res.Add(New Tok(Kind.Space, " "))
			' SET の左辺の修飾名 (x.) を外す
			Dim setToks As List(Of Tok) = toks.GetRange(setIdx + 1, setEnd - setIdx - 1)
			Dim atStart As Boolean = True
			depth = 0
			Dim k As Integer = 0
			While k < setToks.Count
				Dim t As Tok = setToks(k)
				If atStart AndAlso t.K <> Kind.Space Then
					atStart = False
					If (t.K = Kind.Word OrElse t.K = Kind.Ident) AndAlso k + 2 < setToks.Count AndAlso IsSym(setToks(k + 1), ".") AndAlso
						(setToks(k + 2).K = Kind.Word OrElse setToks(k + 2).K = Kind.Ident) Then
						k += 2
						Continue While
					End If
				End If
				If IsSym(t, "(") Then depth += 1
				If IsSym(t, ")") Then depth -= 1
				If depth = 0 AndAlso IsSym(t, ",") Then atStart = True
				res.Add(t)
				k += 1
			End While
			res.Add(New Tok(Kind.Space, " "))
			res.Add(New Tok(Kind.Word, "FROM"))
			res.AddRange(toks.GetRange(joinIdx + 1, onIdx - joinIdx - 1))
			res.Add(New Tok(Kind.Word, "WHERE"))
			res.Add(New Tok(Kind.Space, " "))
			res.Add(New Tok(Kind.Sym, "("))
			res.AddRange(toks.GetRange(onIdx + 1, setIdx - onIdx - 1))
			res.Add(New Tok(Kind.Sym, ")"))
			If whereIdx >= 0 Then
				res.Add(New Tok(Kind.Space, " "))
				res.Add(New Tok(Kind.Word, "AND"))
				res.Add(New Tok(Kind.Space, " "))
				res.Add(New Tok(Kind.Sym, "("))
				res.AddRange(toks.GetRange(whereIdx + 1, toks.Count - whereIdx - 1))
				res.Add(New Tok(Kind.Sym, ")"))
			End If
			Return res
		End Function

		Private Shared Function NextNonSpace(ByVal toks As List(Of Tok), ByVal i As Integer, ByVal hi As Integer) As Integer
			While i < hi AndAlso toks(i).K = Kind.Space
				i += 1
			End While
			Return i
		End Function

		Private Shared Function PrevNonSpace(ByVal toks As List(Of Tok), ByVal i As Integer) As Integer
			While i >= 0 AndAlso toks(i).K = Kind.Space
				i -= 1
			End While
			Return i
		End Function

		Private Function MatchParen(ByVal open As Integer, ByVal hi As Integer) As Integer
			Dim depth As Integer = 0
			For i As Integer = open To hi - 1
				If IsSym(mToks(i), "(") Then depth += 1
				If IsSym(mToks(i), ")") Then
					depth -= 1
					If depth = 0 Then Return i
				End If
			Next
			Return hi
		End Function

		' 括弧の中身を最上位のカンマで分ける
		Private Function SplitArgs(ByVal lo As Integer, ByVal hi As Integer) As List(Of String)
			Dim args As New List(Of String)
			Dim depth As Integer = 0
			Dim start As Integer = lo
			For i As Integer = lo To hi - 1
				If IsSym(mToks(i), "(") Then depth += 1
				If IsSym(mToks(i), ")") Then depth -= 1
				If depth = 0 AndAlso IsSym(mToks(i), ",") Then
					args.Add(Convert(start, i).Trim())
					start = i + 1
				End If
			Next
			If hi > lo Then args.Add(Convert(start, hi).Trim())
			Return args
		End Function

		Private Shared Function CallJet(ByVal name As String, ByVal args As List(Of String)) As String
			Select Case name.ToUpperInvariant()
				Case "LEN"
					If args.Count = 1 Then Return "LENGTH(" & args(0) & ")"
				Case "MID"
					If args.Count = 2 OrElse args.Count = 3 Then Return "SUBSTR(" & String.Join(", ", args) & ")"
				Case "LEFT"
					If args.Count = 2 Then Return "SUBSTR(" & args(0) & ", 1, " & args(1) & ")"
				Case "RIGHT"
					If args.Count = 2 Then Return "SUBSTR(" & args(0) & ", MAX(LENGTH(" & args(0) & ") - (" & args(1) & ") + 1, 1))"
				Case "ISNULL"
					' This yields 1 or 0 in SQLite, where Jet's IsNull yields -1 (True) or 0.
					If args.Count = 1 Then Return "((" & args(0) & ") IS NULL)"
			End Select
			Return Nothing
		End Function

		' One operand or piece of output starting at i: a call, a parenthesised group, a dotted name, or one token.
		Private Function Piece(ByRef i As Integer, ByVal hi As Integer) As String
			Dim t As Tok = mToks(i)
			Select Case t.K
				Case Kind.Word
					Dim j As Integer = NextNonSpace(mToks, i + 1, hi)
					If j < hi AndAlso IsSym(mToks(j), "(") AndAlso Not Keywords.Contains(t.Text) Then
						Dim close As Integer = MatchParen(j, hi)
						Dim args As List(Of String) = SplitArgs(j + 1, close)
						i = Math.Min(close + 1, hi)
						Dim jet As String = CallJet(t.Text, args)
						If jet IsNot Nothing Then Return jet
						Return t.Text & "(" & String.Join(", ", args) & ")"
					End If
					Select Case t.Upper
						Case "TRUE"
							i += 1
							' True becomes 1 and False 0, whereas Jet's True is -1, so sums of
							' Booleans or comparisons with -1 give other results here than under
							' Jet.
							Return "1"
						Case "FALSE"
							i += 1
							Return "0"
						Case "MOD"
							i += 1
							Return "%"
					End Select
					Return DottedName(i, hi)
				Case Kind.Ident
					Return DottedName(i, hi)
				Case Kind.Sym
					If t.Text = "(" Then
						Dim close As Integer = MatchParen(i, hi)
						Dim inner As String = Convert(i + 1, close)
						i = Math.Min(close + 1, hi)
						Return "(" & inner & ")"
					End If
			End Select
			i += 1
			Return t.Text
		End Function

		Private Function DottedName(ByRef i As Integer, ByVal hi As Integer) As String
			Dim sb As New StringBuilder(mToks(i).Text)
			i += 1
			While i + 1 < hi AndAlso IsSym(mToks(i), ".") AndAlso
				(mToks(i + 1).K = Kind.Word OrElse mToks(i + 1).K = Kind.Ident OrElse IsSym(mToks(i + 1), "*"))
				sb.Append(".").Append(mToks(i + 1).Text)
				i += 2
			End While
			Return sb.ToString()
		End Function

		Private Function Convert(ByVal lo As Integer, ByVal hi As Integer) As String
			Dim pieces As New List(Of String)
			Dim prevWord As String = ""
			Dim top As String = Nothing
			Dim i As Integer = lo
			While i < hi
				Dim t As Tok = mToks(i)
				If t.K = Kind.Space Then
					pieces.Add(" ")
					i += 1
					Continue While
				End If
				' SELECT [DISTINCT] TOP n → … LIMIT n
				If IsWord(t, "TOP") AndAlso (prevWord = "SELECT" OrElse prevWord = "DISTINCT") Then
					Dim j As Integer = NextNonSpace(mToks, i + 1, hi)
					If j < hi AndAlso mToks(j).K = Kind.Num Then
						' Under ORDER BY, Jet's TOP n also returns the rows tied with the last
						' one, while LIMIT n returns exactly n rows. Jet also knows TOP n PERCENT,
						' but here a following PERCENT passes through as an ordinary word.
						top = mToks(j).Text
						i = j + 1
						prevWord = "TOP"
						Continue While
					End If
				End If
				' DELETE * FROM → DELETE FROM
				If IsSym(t, "*") AndAlso prevWord = "DELETE" Then
					i += 1
					prevWord = "*"
					Continue While
				End If
				' a & b → 文字列連結 (Null は空文字として)
				If IsSym(t, "&") Then
					Dim l As Integer = pieces.Count - 1
					While l >= 0 AndAlso pieces(l) = " "
						l -= 1
					End While
					Dim j As Integer = NextNonSpace(mToks, i + 1, hi)
					If l >= 0 AndAlso j < hi Then
						Dim left As String = pieces(l)
						pieces.RemoveRange(l, pieces.Count - l)
						Dim right As String = Piece(j, hi)
						i = j
						pieces.Add("(IFNULL(" & left & ", '') || IFNULL(" & right & ", ''))")
						prevWord = "&"
						Continue While
					End If
				End If
				prevWord = If(t.K = Kind.Word, t.Upper, t.Text)
				pieces.Add(Piece(i, hi))
			End While
			' Comparison operators pass through unchanged. Jet compares text case-insensitively,
			' while SQLite's default = and < are case-sensitive, so the same WHERE clause can
			' match fewer rows here.
			Dim result As String = String.Concat(pieces)
			If top IsNot Nothing Then result = result.TrimEnd() & " LIMIT " & top
			Return result
		End Function

	End Class

End Namespace
