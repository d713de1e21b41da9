' Part of the Oracle client stand-in: PostgreSQL has no outer-join mark, so each SELECT block
' whose WHERE holds X.col(+) gets its FROM list turned into a join chain, the marked conditions
' moving into LEFT JOIN X ON ..., the rest of the WHERE kept where it was.
Imports System.Text
Imports System.Text.RegularExpressions

Namespace Oracle.DataAccess.Client

    Friend Module OuterJoin

        Private ReadOnly mrgxMark As New Regex("\b(\w+)\.\w+\s*\(\+\)")

        Public Function Rewrite(ByVal strSQL As String) As String
            If strSQL Is Nothing OrElse Not strSQL.Contains("(+)") Then Return strSQL
            Return fncSegment(strSQL)
        End Function

        ' The text with every quoted literal and every parenthesised part blanked out, so that
        ' keywords, commas and ANDs of this level alone are seen.
        Private Function fncMask(ByVal s As String) As String
            Dim sb As New StringBuilder(s)
            Dim intDepth As Integer = 0
            Dim blnQuote As Boolean = False
            Dim i As Integer = 0
            While i < s.Length
                Dim c As Char = s(i)
                If Not blnQuote AndAlso String.CompareOrdinal(s, i, "(+)", 0, 3) = 0 Then
                    ' The mark itself stays, on this level only.
                    If intDepth > 0 Then sb(i) = "_"c : sb(i + 1) = "_"c : sb(i + 2) = "_"c
                    i += 2
                ElseIf blnQuote Then
                    If c = "'"c Then blnQuote = False
                    sb(i) = "_"c
                ElseIf c = "'"c Then
                    blnQuote = True
                    sb(i) = "_"c
                ElseIf c = "("c Then
                    If intDepth > 0 Then sb(i) = "_"c
                    intDepth += 1
                ElseIf c = ")"c Then
                    intDepth -= 1
                    If intDepth > 0 Then sb(i) = "_"c
                ElseIf intDepth > 0 Then
                    sb(i) = "_"c
                End If
                i += 1
            End While
            Return sb.ToString()
        End Function

        Private Function fncSegment(ByVal s As String) As String
            ' Inner parts first, from the right so that positions stay valid.
            Dim strMask As String = fncMask(s)
            Dim lstOpen As New List(Of Integer)
            For i As Integer = 0 To strMask.Length - 1
                If strMask(i) = "("c Then lstOpen.Add(i)
            Next
            For k As Integer = lstOpen.Count - 1 To 0 Step -1
                Dim intOpen As Integer = lstOpen(k)
                Dim intClose As Integer = strMask.IndexOf(")"c, intOpen)
                If intClose < 0 Then Continue For
                Dim strInner As String = s.Substring(intOpen + 1, intClose - intOpen - 1)
                If strInner.Contains("(+)") Then
                    s = s.Substring(0, intOpen + 1) & fncSegment(strInner) & s.Substring(intClose)
                End If
            Next
            ' Each SELECT of a UNION on its own.
            strMask = fncMask(s)
            Dim sb As New StringBuilder()
            Dim intPart As Integer = 0
            For Each mUnion As Match In Regex.Matches(strMask, "\bUNION(\s+ALL)?\b", RegexOptions.IgnoreCase)
                sb.Append(fncBlock(s.Substring(intPart, mUnion.Index - intPart))).Append(mUnion.Value)
                intPart = mUnion.Index + mUnion.Length
            Next
            Return sb.Append(fncBlock(s.Substring(intPart))).ToString()
        End Function

        Private Function fncBlock(ByVal s As String) As String
            Dim strMask As String = fncMask(s)
            If Not Regex.IsMatch(strMask, "^\s*SELECT\b", RegexOptions.IgnoreCase) Then Return s
            If Not strMask.Contains("(+)") Then Return s

            Dim mFrom As Match = Regex.Match(strMask, "\bFROM\b", RegexOptions.IgnoreCase)
            Dim mWhere As Match = Regex.Match(strMask, "\bWHERE\b", RegexOptions.IgnoreCase)
            If Not mFrom.Success OrElse Not mWhere.Success Then Return s
            Dim mEnd As Match = Regex.Match(strMask.Substring(mWhere.Index), "\b(GROUP\s+BY|HAVING|ORDER\s+BY)\b", RegexOptions.IgnoreCase)
            Dim intEnd As Integer = If(mEnd.Success, mWhere.Index + mEnd.Index, s.Length)

            ' The FROM list, item by item, each with its alias.
            Dim intFrom As Integer = mFrom.Index + 4
            Dim lstItem As New List(Of String)
            Dim lstAlias As New List(Of String)
            Dim intStart As Integer = intFrom
            For i As Integer = intFrom To mWhere.Index
                If i = mWhere.Index OrElse strMask(i) = ","c Then
                    Dim strItem As String = s.Substring(intStart, i - intStart).Trim()
                    lstItem.Add(strItem)
                    lstAlias.Add(Regex.Match(strItem, "(\w+)\s*$").Groups(1).Value.ToUpperInvariant())
                    intStart = i + 1
                End If
            Next

            ' The WHERE conditions at this level; the AND of a BETWEEN stays inside its condition.
            Dim lstCond As New List(Of String)
            Dim intWhere As Integer = mWhere.Index + 5
            Dim strWhereMask As String = strMask.Substring(intWhere, intEnd - intWhere)
            Dim strWhere As String = s.Substring(intWhere, intEnd - intWhere)
            Dim intPos As Integer = 0
            Dim blnBetween As Boolean = False
            For Each mAnd As Match In Regex.Matches(strWhereMask, "\b(AND|BETWEEN)\b", RegexOptions.IgnoreCase)
                If mAnd.Value.ToUpperInvariant() = "BETWEEN" Then
                    blnBetween = True
                ElseIf blnBetween Then
                    blnBetween = False
                Else
                    lstCond.Add(strWhere.Substring(intPos, mAnd.Index - intPos))
                    intPos = mAnd.Index + 3
                End If
            Next
            lstCond.Add(strWhere.Substring(intPos))

            ' Each marked condition goes to the ON of the table it marks.
            Dim dicOn As New Dictionary(Of String, List(Of String))
            Dim lstKeep As New List(Of String)
            For Each strCond As String In lstCond
                If strCond.Trim() = "" Then Continue For
                Dim m As Match = mrgxMark.Match(fncMask(strCond))
                If m.Success Then
                    Dim strAlias As String = m.Groups(1).Value.ToUpperInvariant()
                    If Not dicOn.ContainsKey(strAlias) Then dicOn(strAlias) = New List(Of String)
                    dicOn(strAlias).Add(strCond.Replace("(+)", "").Trim())
                Else
                    lstKeep.Add(strCond.Trim())
                End If
            Next

            ' Plain tables first, as a chain, then each outer table once all it names are in.
            Dim sb As New StringBuilder()
            Dim lstPlaced As New List(Of String)
            For i As Integer = 0 To lstItem.Count - 1
                If dicOn.ContainsKey(lstAlias(i)) Then Continue For
                sb.Append(If(lstPlaced.Count = 0, " ", " CROSS JOIN ")).Append(lstItem(i))
                lstPlaced.Add(lstAlias(i))
            Next
            Dim lstWait As New List(Of Integer)
            For i As Integer = 0 To lstItem.Count - 1
                If dicOn.ContainsKey(lstAlias(i)) Then lstWait.Add(i)
            Next
            While lstWait.Count > 0
                Dim intNext As Integer = lstWait(0)
                For Each i As Integer In lstWait
                    Dim strOn As String = String.Join(" AND ", dicOn(lstAlias(i)))
                    Dim blnReady As Boolean = True
                    For Each mRef As Match In Regex.Matches(strOn, "\b(\w+)\.\w+")
                        Dim strRef As String = mRef.Groups(1).Value.ToUpperInvariant()
                        If strRef <> lstAlias(i) AndAlso lstAlias.Contains(strRef) AndAlso Not lstPlaced.Contains(strRef) Then blnReady = False
                    Next
                    If blnReady Then intNext = i : Exit For
                Next
                sb.Append(" LEFT JOIN ").Append(lstItem(intNext)).Append(" ON ").Append(String.Join(" AND ", dicOn(lstAlias(intNext))))
                lstPlaced.Add(lstAlias(intNext))
                lstWait.Remove(intNext)
            End While

            Dim strResult As String = s.Substring(0, intFrom) & sb.ToString() & " "
            If lstKeep.Count > 0 Then strResult &= "WHERE " & String.Join(" AND ", lstKeep) & " "
            Return strResult & s.Substring(intEnd)
        End Function

    End Module

End Namespace
