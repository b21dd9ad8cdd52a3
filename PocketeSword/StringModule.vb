''' <summary>
''' Text helpers for whole-word replacing, word splitting and counting, tokenizing, and removing
''' characters or markup. GetToken keeps its place in the module-level fields between calls and uses
''' StrSpan and StrBreak to find where each token starts and ends. ConvertText goes through the
''' private ReplaceWord, and GetWordOccurrences refills WordOccurrences on every call. Most routines
''' run under On Error Resume Next, so a failing step is skipped rather than raised.
''' </summary>
Module StringModule

    Public Const sEmpty As String = ""
    Public Const sQuote2 As String = ControlChars.Quote
    ''' <summary>
    ''' Tokenizer state shared by successive GetToken calls: source length, the position to scan
    ''' from next, and the source text.
    ''' </summary>
    Private g_nSource As Integer
    Private g_nStrPos As Integer
    Private g_sSource As String

    Public Function ConvertText(ByVal sText As String, ByVal sWord As String) As String

        'this function replaces a word with a series of underline characters
        'I am using this to store commented words into the bible text as a
        'separator for the word and the comment

        On Error Resume Next

        Dim nWidth As Short
        Dim nCount As Integer
        Dim sNew As String

        nWidth = Len(sWord)
        ' The marker is the &H1E character plus one underscore per character of the word, so it is
        ' one character longer than sWord; a four-letter word gives five characters.
        sNew = ChrW(&H1E)
        For nCount = 1 To nWidth
            sNew += "_"
        Next
        ' Text comparison makes the match case-insensitive, and a count of -1 replaces every
        ' whole-word occurrence.
        Return ReplaceWord(sText, sWord, sNew, 1, -1, CompareMethod.Text)

    End Function


    Public Function GetToken(ByVal sTarget As String, ByVal sSeps As String) As String

        On Error Resume Next

        Dim nNewPos As Integer

        GetToken = sEmpty ' Set the default value

        ' A non-empty sTarget starts a new scan at position 1; an empty one continues the last
        ' scan, or returns an empty string if none was started.
        If Len(sTarget) Then ' if length is non-zero then init
            g_nStrPos = 1
            g_sSource = sTarget
            g_nSource = Len(g_sSource)
        Else
            If g_sSource = sEmpty Then
                Exit Function
            End If
        End If

        ' StrSpan skips separators and returns 0 once the end is passed, which ends tokenizing
        ' with an empty result.
        nNewPos = StrSpan(g_sSource, g_nStrPos, sSeps) ' look for start of token
        If nNewPos Then ' If anything at all
            g_nStrPos = nNewPos
        Else
            Exit Function
        End If

        nNewPos = StrBreak(g_sSource, g_nStrPos, sSeps) ' look for end of token

        If nNewPos = 0 Then ' If not found then point to EOL
            nNewPos = g_nSource + 1
        End If

        ' For "ab, cd" with separators ", ": the first call returns "ab" and leaves the position
        ' at 3; a call with an empty string skips to 5 and returns "cd"; a third returns an empty
        ' string.
        GetToken = Mid(g_sSource, g_nStrPos, nNewPos - g_nStrPos) ' get token
        g_nStrPos = nNewPos

    End Function


    Public Sub GetWordOccurrences(ByVal sText As String)

        On Error Resume Next

        Dim nPos As Integer
        Dim nStart As Integer
        Dim nChar As Short
        Dim sWord As String

        ' A new collection on each call, so earlier results are discarded.
        WordOccurrences = New WordsCollection

        For nPos = 1 To Len(sText)
            nChar = Asc(Mid(sText, nPos, 1))
            ' An apostrophe stays in the word only after a lowercase letter (codes 97 to 122).
            ' Otherwise it counts as a space, a separator that ends the word before it whole.
            If nChar = 39 Then
                '   Special case the apostrophe
                If Asc(Mid(sText, nPos - 1, 1)) < 97 Or Asc(Mid(sText, nPos - 1, 1)) > 122 Then
                    nChar = 32
                End If
            End If
            ' A hyphen right after another becomes -1, a separator, and the word before it is cut
            ' one character short so the first hyphen is dropped: "well--known" gives WELL and
            ' KNOWN, while "well-known" stays one word.
            If nChar = 45 Then
                '   Special case the hyphen
                If Asc(Mid(sText, nPos - 1, 1)) = 45 Then
                    nChar = -1
                End If
            End If

            ' Letters, the apostrophe, a single hyphen, the backtick and codes from 192 up stay
            ' inside a word; every other listed code ends it.
            If nChar <= 38 Or (nChar >= 40 And nChar <= 44) Or (nChar >= 46 And nChar <= 64) Or (nChar >= 91 And nChar <= 95) Or (nChar >= 123 And nChar <= 191) Then
                If nStart Then
                    If nChar = -1 Then
                        sWord = UCase(Mid(sText, nStart, nPos - 1 - nStart))
                    Else
                        sWord = UCase(Mid(sText, nStart, nPos - nStart))
                    End If
                    ' Words are stored in uppercase, so "The" and "the" become the same text.
                    If Len(sWord) > 0 Then WordOccurrences.Add(sWord)
                    nStart = 0
                End If
            ElseIf nStart = 0 Then
                nStart = nPos
            End If
        Next nPos
        If nStart Then
            ' After the loop nPos is one past the end, so this keeps the last word when the text
            ' does not end in a separator.
            sWord = UCase(Mid(sText, nStart, nPos - nStart))
            If Len(sWord) > 0 Then WordOccurrences.Add(sWord)
        End If

    End Sub

    Public Function MakeValidFileName(ByVal sFileName As String, Optional ByVal sReplaceChar As String = "") As String
        ' Each of the nine characters Windows rejects in file names is replaced; with the default
        ' empty sReplaceChar they are removed.
        sFileName = sFileName.Replace(Chr(34), sReplaceChar)
        sFileName = sFileName.Replace("*", sReplaceChar)
        sFileName = sFileName.Replace("/", sReplaceChar)
        sFileName = sFileName.Replace(":", sReplaceChar)
        sFileName = sFileName.Replace("<", sReplaceChar)
        sFileName = sFileName.Replace(">", sReplaceChar)
        sFileName = sFileName.Replace("?", sReplaceChar)
        sFileName = sFileName.Replace("\", sReplaceChar)
        sFileName = sFileName.Replace("|", sReplaceChar)
        Return sFileName
    End Function

    ''' <summary>
    ''' Replace that matches only whole words. The characters on either side must be separators by
    ''' the listed codes, checked after UCase; an apostrophe after a match that ends in a letter other
    ''' than a lowercase one is a separator too, as in GetWordOccurrences. A count of -1 replaces
    ''' every match, and Compare defaults to binary.
    ''' </summary>
    Private Function ReplaceWord(ByRef source As String, ByRef Find As String, ByRef ReplaceStr As String, Optional ByVal Start As Integer = 1, Optional ByRef count As Integer = -1, Optional ByRef Compare As CompareMethod = 0) As String

        On Error Resume Next

        'This function is identical to Replace except that it matches and replaces words with the substitution string.

        Dim FindLength As Integer = Len(Find)
        Dim nCheck As Integer
        Dim ReplaceLength As Integer = Len(ReplaceStr)
        Dim Pos As Integer
        Dim nCount As Integer
        Dim bFind As Boolean

        ' An empty Find raises error 5, which On Error Resume Next absorbs, so the source comes
        ' back unchanged.
        If FindLength = 0 Then Err.Raise(5) : Return source
        If (Start < 1) Then Start = 1
        Pos = Start

        ReplaceWord = source

        Do

            ' InStr returns 0 when no match is left or Pos has run past the end; with count -1
            ' that is the only way out of the loop.
            Pos = InStr(Pos, ReplaceWord, Find, Compare)
            If Pos = 0 Then Return ReplaceWord
            bFind = False
            If Pos > 1 Then
                ' A single hyphen before the match joins words, so there is no match, but a double
                ' hyphen counts as a space, as does the start of the text.
                nCheck = Asc(UCase(Mid(ReplaceWord, Pos - 1, 1)))
                If nCheck = 45 Then
                    If Pos > 2 AndAlso Asc(UCase(Mid(ReplaceWord, Pos - 2, 1))) = 45 Then
                        nCheck = Asc(" ")
                    End If
                End If
            Else
                nCheck = Asc(" ")
            End If
            ' The left check leaves out '<' and the right check leaves out '>', so a word directly
            ' after '<' or before '>' is not replaced.
            If nCheck <= 44 Or (nCheck >= 46 And nCheck <= 59) Or (nCheck >= 61 And nCheck <= 64) Or (nCheck >= 91 And nCheck <= 96) Or (nCheck >= 123 And nCheck <= 191) Then
                ' The appended space makes a match at the very end of the text see a space instead
                ' of an empty string.
                nCheck = Asc(UCase(Mid(ReplaceWord, Pos + Len(Find), 1)) & " ")
                If nCheck <= 38 Or (nCheck = 39 AndAlso Not Mid(ReplaceWord, Pos + FindLength - 1, 1) Like "[a-z]") Or (nCheck >= 40 And nCheck <= 44) Or (nCheck >= 46 And nCheck <= 61) Or (nCheck >= 63 And nCheck <= 64) Or (nCheck >= 91 And nCheck <= 96) Or (nCheck >= 123 And nCheck <= 191) Then
                    bFind = True
                ElseIf nCheck = 45 Then
                    nCheck = Asc(UCase(Mid(ReplaceWord, Pos + Len(Find) + 1, 1)) & " ")
                    If nCheck = 45 Then
                        bFind = True
                    End If
                End If
            End If

            If bFind Then
                ReplaceWord = Left$(ReplaceWord, Pos - 1) & ReplaceStr & Mid(ReplaceWord, Pos + FindLength)
                ' Skipping past the inserted text keeps the search from matching inside the
                ' replacement when it contains Find.
                Pos = Pos + ReplaceLength
                nCount += 1
            Else
                Pos = Pos + FindLength
            End If

        Loop While Not nCount = count

    End Function

    Public Function StrBreak(ByVal sTarget As String, ByVal nStart As Integer, ByVal sSeps As String) As Integer

        On Error Resume Next
        Dim nTargetLen As Integer

        nTargetLen = Len(sTarget) ' find out how long string is
        ' At the end of the string Mid returns an empty string, which InStr finds at position 1,
        ' so the loop stops one past the last character and GetToken takes the token up to the
        ' end.
        Do While InStr(sSeps, Mid(sTarget, nStart, 1)) = 0 ' go through string until finds sep or end of string
            If nStart > nTargetLen Then
                StrBreak = 0
                Exit Function
            Else
                nStart = nStart + 1
            End If
        Loop

        StrBreak = nStart

    End Function

    Public Function StripChar(ByVal sLine As String, ByVal sStrip As String) As String

        On Error Resume Next

        Dim nLength As Integer
        Dim nPos As Integer
        Dim nStart As Integer
        Dim sText As System.Text.StringBuilder

        nLength = Len(sLine)
        sText = New System.Text.StringBuilder(nLength)
        nPos = 0
        nStart = 1

        Do
            ' Copies the text between matches and resumes one character after each, so
            ' StripChar("a,b,c", ",") returns "abc".
            nPos = InStr(nPos + 1, sLine, sStrip)
            If nPos <= 0 Then
                sText.Append(Mid(sLine, nStart, nLength - (nStart - 1)))
                Exit Do
            Else
                sText.Append(Mid(sLine, nStart, nPos - nStart))
                nStart = nPos + 1
            End If
        Loop

        Return (sText.ToString)

    End Function

    Public Function StripHtmlCodes(ByVal sText As String) As String

        On Error Resume Next

        Dim sTextBuilder As System.Text.StringBuilder

        sTextBuilder = New System.Text.StringBuilder(sText.Length)
        sTextBuilder.Append(sText)

        ' Only this fixed set of tags is removed; any other tag stays in the text.
        sTextBuilder.Replace("<b>", "")
        sTextBuilder.Replace("</b>", "")
        sTextBuilder.Replace("<i>", "")
        sTextBuilder.Replace("</i>", "")
        sTextBuilder.Replace("<br>", "")
        sTextBuilder.Replace("<red>", "")
        sTextBuilder.Replace("</red>", "")
        sTextBuilder.Replace("<sup>", "")
        sTextBuilder.Replace("</sup>", "")
        sTextBuilder.Replace("<blue>", "")
        sTextBuilder.Replace("</blue>", "")
        sTextBuilder.Replace("<link>", "")
        sTextBuilder.Replace("</link>", "")
        ' One pass: each pair of spaces becomes one, so three spaces become two and four become
        ' two.
        sTextBuilder.Replace("  ", " ")

        Return sTextBuilder.ToString

    End Function

    Public Function StripNonNumeric(ByVal sLine As String) As String

        On Error Resume Next

        Dim nChar As Integer
        Dim nLength As Integer
        Dim sText As System.Text.StringBuilder

        nLength = Len(sLine)
        sText = New System.Text.StringBuilder(nLength)

        For nChar = 1 To nLength
            Dim sTextChar As String = Mid(sLine, nChar, 1)
            ' Keeps each character that IsNumeric accepts on its own, such as a digit.
            If (IsNumeric(sTextChar)) Then sText.Append(sTextChar)
        Next

        Return (sText.ToString)

    End Function

    Public Function StripNumeric(ByVal sLine As String) As String

        On Error Resume Next

        Dim nChar As Integer
        Dim nLength As Integer
        Dim sText As System.Text.StringBuilder

        nLength = Len(sLine)
        sText = New System.Text.StringBuilder(nLength)

        For nChar = 1 To nLength
            Dim sTextChar As String = Mid(sLine, nChar, 1)
            If Not (IsNumeric(sTextChar)) Then sText.Append(sTextChar)
        Next

        Return (sText.ToString)

    End Function

    Public Function StripQuotes(ByVal sLine As String) As String

        On Error Resume Next

        Dim nPos As Integer
        Dim nLength As Integer
        Dim nStart As Integer
        Dim sQuote As String
        Dim sText As System.Text.StringBuilder

        sQuote = Chr(34)
        nLength = Len(sLine)
        sText = New System.Text.StringBuilder(nLength)
        nPos = 0
        nStart = 1

        Do
            ' Same scan as StripChar, with the double quote as the character removed.
            nPos = InStr(nPos + 1, sLine, sQuote)
            If nPos <= 0 Then
                sText.Append(Mid(sLine, nStart, nLength - (nStart - 1)))
                Exit Do
            Else
                sText.Append(Mid(sLine, nStart, nPos - nStart))
                nStart = nPos + 1
            End If
        Loop

        Return (sText.ToString)

    End Function

    Public Function StrSpan(ByVal sTarget As String, ByVal nStart As Integer, ByVal sSeps As String) As Integer

        On Error Resume Next

        Dim nTargetLen As Integer

        nTargetLen = Len(sTarget)
        ' Advances while the character is a separator; past the end, the empty Mid is found in a
        ' non-empty sSeps, so the loop reaches this branch and returns 0.
        Do While InStr(sSeps, Mid(sTarget, nStart, 1))
            If nStart > nTargetLen Then
                StrSpan = 0
                Exit Function
            Else
                nStart = nStart + 1
            End If
        Loop

        StrSpan = nStart

    End Function

    Function GetWordCount(ByVal sText As String, ByVal sWord As String, ByVal bPartial As Boolean) As Integer
        Dim nCount As Integer
        Dim oRegEx As System.Text.RegularExpressions.MatchCollection
        If bPartial Then
            ' sWord is used as a regular expression pattern, not literal text; this mode also
            ' counts it inside longer words.
            oRegEx = System.Text.RegularExpressions.Regex.Matches(sText, sWord, System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        Else
            ' The spaces added on each side let a word at the start or end of the text match. The
            ' lookarounds need a non-word character around the word without consuming it.
            oRegEx = System.Text.RegularExpressions.Regex.Matches(" " & sText & " ", "(?<=\W)" & sWord & "(?=\W)", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        End If
        ' \W treats an apostrophe as a boundary, so whole-word mode counts "love" in "love's" but
        ' not in "loved".
        nCount = oRegEx.Count
        Return (nCount)
    End Function

End Module
