' Normalizes free-text description text into uppercase, evenly spaced text through one routine,
' FormatText, which works in three stages. A pre-pass inserts paragraph breaks before TO REACH,
' THE STATION IS and NOTE-, and rewrites abbreviations and phrasings with ordered Replace calls. A
' character scan then rebuilds the text word by word. It limits spaces and line breaks, uppercases
' letters, and passes each finished word through AutoFormat with the two previous words as
' context, while a look-ahead at the next word guides the abbreviation and state-route rules. A
' post-pass of Replace calls restores single spaces after abbreviations and adds articles to
' common phrases. Each stage relies on spacing produced by the one before, so the order of the
' calls matters.
Partial Module modWriteDesc

    ''' <summary>
    ''' Both texts are ByRef, so the caller gets the result in strNewText and also finds the
    ''' pre-pass rewrite left in strOrigText. A non-empty strPID is removed wherever it is followed
    ''' by an apostrophe. A given strState replaces S.R. and STATE ROAD/HIGHWAY/ROUTE before a
    ''' number. On a runtime error ErrMsg gets the error description and strNewText keeps whatever
    ''' the caller passed in.
    ''' </summary>
    Public Sub FormatText(ByRef strPID As String,
            ByRef strOrigText As String, ByRef strNewText As String,
            ByRef ErrMsg As String, Optional ByVal strState As String = "")

        ' Positions and counters are Short, so a text longer than 32767 characters overflows the
        ' scan counter and ends in ErrorHandler instead of producing output.
        Dim lngPos As Short
        Dim intCol As Short
        Dim strWords() As String
        ' Becomes 1 at a period and stays 1 through the spaces, CR and LF that follow. Letters,
        ' digits and most punctuation clear it. It decides whether line breaks and a second space
        ' survive.
        Dim lngEndPos As Short
        ' While True, each finished word goes through AutoFormat. A word containing STAMPED sets
        ' it False; IN, INTO, RECESSED or a carriage return set it True again.
        Dim blnIn2 As Boolean = True
        Dim strTemp As String = ""
        Dim strLastWord As String = ""
        Dim strLastLastWord As String = ""
        Dim strSecondLast As String = ""
        ' Counts line feeds since the last printable character, so at most two line breaks in a
        ' row are kept.
        Dim intStemp As Short
        ' Spaces kept since the last printable character: one between words, up to two after a
        ' sentence-ending period.
        Dim intSpaces As Short
        Dim strThisChar As String = ""
        Dim strNextChar As String = ""
        Dim strNextChar2 As String = ""
        ' Set to 1 right after a comma, which limits the following spaces to one.
        Dim intFtPos As Short
        Dim strNewWord As String = ""
        Dim lngLen As Integer
        Dim strPrevChar As String = ""
        Dim intParenLen As Short
        Dim strTempW As String = ""    'V3.0.5
        Dim intTwfPos As Short
        Dim blnTempW As Boolean
        ' Output built word by word during the scan, then tidied by the final Replace calls.
        Dim strHold As String = ""
        Dim intC As Integer
        Dim intX As Short
        Dim lngNewPos As Short
        Dim strStateAb As String = ""

        ' ErrMsg is empty on return unless GetState or ErrorHandler sets it.
        ErrMsg = ""

        On Error GoTo ErrorHandler

        'V4.4.0
        If strState <> "" Then
            ' strStateAb starts empty and is passed here. Further down it is compared with the
            ' word before STATE ROAD, HIGHWAY or ROUTE.
            GetState(strStateAb, strState, ErrMsg)
        End If

        ' Trimming the outer spaces keeps Split from producing empty first and last entries.
        strOrigText = Trim(strOrigText)

        ' The split is on single spaces only, so double spaces give empty entries, which Join puts
        ' back unchanged.
        strWords = Split(strOrigText, " ")

        ' Needs at least five words. Only indices up to the second-to-last are visited, so intC +
        ' 1 is always valid. Example: 25' FROM becomes 25 FT FROM, because Val("25'") is 25 and
        ' the next word is FROM.
        If UBound(strWords) > 3 Then
            For intC = LBound(strWords) To UBound(strWords) - 1
                If Right(strWords(intC), 1) = "'" Then
                    If Val(strWords(intC)) > 0 Then
                        If IsDirection(strWords(intC + 1)) Or strWords(intC + 1) = "FROM" Then
                            strWords(intC) = Replace(strWords(intC), "'", "") & " FT"
                        End If
                    End If
                End If
            Next
            ' Join uses one space, so the text is rebuilt as before except for the rewritten feet
            ' marks.
            strOrigText = Join(strWords)
        End If

        'V3.5.3.7
        If Not InStr(strOrigText, Chr(10)) = 0 And InStr(strOrigText, Chr(13)) = 0 Then
            ' Reached only when the text has line feeds but no carriage returns. The first Replace
            ' then changes nothing, and the second turns each bare LF into CR LF, which the vbCrLf
            ' checks below look for.
            strOrigText = Replace(strOrigText, vbCrLf, Chr(10))
            strOrigText = Replace(strOrigText, Chr(10), vbCrLf)
        End If

        ' Prefixing THE lets the later patterns that begin with THE, such as THE STATION IS
        ' LOCATED, also match at the very start of the text.
        If Left(strOrigText, 8) = "MARK IS " Then strOrigText = "THE " & strOrigText
        If Left(strOrigText, 11) = "STATION IS " Then strOrigText = "THE " & strOrigText

        'V3.5.3.8
        If InStr(strOrigText, "OWNERSHIP--ROAD RIGHT OF WAY" & vbCrLf) Then
            ' Only the first matching form is rewritten. Each form is looked for just before a
            ' line break and ends as RIGHT-OF-WAY followed by a period.
            strOrigText = Replace(strOrigText, "OWNERSHIP--ROAD RIGHT OF WAY" & vbCrLf, "OWNERSHIP--ROAD RIGHT-OF-WAY." & vbCrLf)
        ElseIf InStr(strOrigText, "OWNERSHIP--ROAD RIGHT-OF-WAY" & vbCrLf) Then
            strOrigText = Replace(strOrigText, "OWNERSHIP--ROAD RIGHT-OF-WAY" & vbCrLf, "OWNERSHIP--ROAD RIGHT-OF-WAY." & vbCrLf)
        ElseIf InStr(strOrigText, "OWNERSHIP--ROAD RIGHT-OF-WAY--" & vbCrLf) Then
            strOrigText = Replace(strOrigText, "OWNERSHIP--ROAD RIGHT-OF-WAY--" & vbCrLf, "OWNERSHIP--ROAD RIGHT-OF-WAY." & vbCrLf)
        End If

        'V3.5.2.1
        If Left(strOrigText, 5) = "FROM " Then strOrigText = "TO REACH " & strOrigText

        'V3.4.4.2
        lngPos = InStr(1, strOrigText, "TO REACH")
        ' Only the first TO REACH is handled. Requiring a position above 4 keeps lngPos - 4 at 1
        ' or more, so every Mid below starts inside the string.
        If lngPos > 4 Then
            ' Two passes make sure "TO REACH" starts a new paragraph after a blank line: the first
            ' inserts one break and the second inserts another. Example: ". TO REACH" becomes ". "
            ' & vbCrLf & vbCrLf & "TO REACH". The position is found again because the first insert
            ' moves the text. "NO TO REACH", "NEW TO REACH" and "THE TO REACH" are left alone.
            If Not Mid(strOrigText, lngPos - 2, 2) = vbCrLf And Not Mid(strOrigText, lngPos - 3, 2) = "NO" And Not Mid(strOrigText, lngPos - 4, 3) = "NEW" And Not Mid(strOrigText, lngPos - 4, 3) = "THE" Then
                strOrigText = Left(strOrigText, lngPos - 1) & vbCrLf & Mid(strOrigText, lngPos)
            End If
            lngPos = InStr(1, strOrigText, "TO REACH")
            If Not Mid(strOrigText, lngPos - 4, 4) = vbCrLf & vbCrLf And Not Mid(strOrigText, lngPos - 3, 2) = "NO" And Not Mid(strOrigText, lngPos - 4, 3) = "NEW" And Not Mid(strOrigText, lngPos - 4, 3) = "THE" Then
                strOrigText = Left(strOrigText, lngPos - 1) & vbCrLf & Mid(strOrigText, lngPos)
            End If
        End If

        'V3.2.9
        lngPos = InStr(50, strOrigText, "THE STATION IS")
        ' The search starts at character 50, so a THE STATION IS near the top stays where it is,
        ' and lngPos - 2 is always inside the string. A later one gets a whole blank line in a
        ' single step unless a line break already precedes it.
        If lngPos > 0 Then
            If Not Mid(strOrigText, lngPos - 2, 2) = vbCrLf Then
                strOrigText = Left(strOrigText, lngPos - 1) & vbCrLf & vbCrLf & Mid(strOrigText, lngPos)
            End If
        End If

        'V3.2.8
        lngPos = InStr(1, strOrigText, "NOTE-")
        ' Same two-pass scheme as TO REACH, for the first NOTE- only. The search runs before the
        ' dash forms below are unified, so NOTE-- and NOTE--- are found here too.
        If lngPos > 4 Then
            If Not Mid(strOrigText, lngPos - 2, 2) = vbCrLf Then
                strOrigText = Left(strOrigText, lngPos - 1) & vbCrLf & Mid(strOrigText, lngPos)
            End If
            'V3.2.9
            lngPos = InStr(1, strOrigText, "NOTE-")
            ' The second pass checks only for a blank line, so a single existing break gets one
            ' more and becomes a blank line.
            If Not Mid(strOrigText, lngPos - 4, 4) = vbCrLf & vbCrLf Then
                strOrigText = Left(strOrigText, lngPos - 1) & vbCrLf & Mid(strOrigText, lngPos)
            End If
        End If

        'V3.2.9
        strOrigText = Replace(strOrigText, "THE STATION IS LOCATED ", "THE MARK IS LOCATED ")
        strOrigText = Replace(strOrigText, "THE POINT IS LOCATED ", "THE MARK IS LOCATED ")
        'V3.4.8.5
        strOrigText = Replace(strOrigText, "THE CONTROL POINT IS LOCATED ", "THE MARK IS LOCATED ")
        strOrigText = Replace(strOrigText, "ADD TO THE DESCRIPTION, ", "")
        strOrigText = Replace(strOrigText, "ADD TO DESCRIPTION, ", "")   'V3.5.3.3
        strOrigText = Replace(strOrigText, "APPROX.", "APPROXIMATELY")   'V3.5.1.8
        strOrigText = Replace(strOrigText, " AVE. AND", " AVENUE AND")   'V3.5.1.8
        strOrigText = Replace(strOrigText, " AVE.,", " AVENUE,")         'V3.5.2.1
        ' This can leave double spaces around AND; the scan below keeps one space between words.
        strOrigText = Replace(strOrigText, "&", " AND ")                 'V3.9.3.6
        ' Run twice because one pass shortens a run by only one space: three spaces before (
        ' become two, then one.
        strOrigText = Replace(strOrigText, "  (", " (")                 'V3.9.1.3
        strOrigText = Replace(strOrigText, "  (", " (")                 'V3.9.1.5
        ' Sentences get two spaces after the period. Example: STATION. THE becomes STATION.  THE,
        ' the exact form the ON THE RIGHT and ON THE LEFT rewrites further down look for.
        strOrigText = Replace(strOrigText, ". THE", ".  THE")            'V3.9.3.4
        strOrigText = Replace(strOrigText, ".THE", ".  THE")             'V3.9.3.4
        strOrigText = Replace(strOrigText, " I- ", " I-")                'V3.7.9
        strOrigText = Replace(strOrigText, "(I- ", "(I-")                'V3.7.9
        strOrigText = Replace(strOrigText, ". IT", ".  IT")              'V3.7.9
        strOrigText = Replace(strOrigText, ".IT ", ".  IT ")   'V3.9.1A.3
        strOrigText = Replace(strOrigText, ", IT IS ", ", ")             'V3.7.9
        strOrigText = Replace(strOrigText, ". TURN", ".  TURN")  'V3.5.3.0
        strOrigText = Replace(strOrigText, ".TURN", ".  TURN")  'V3.5.3.0
        ' A comma before TURN or CONTINUE becomes a sentence end with two spaces.
        strOrigText = Replace(strOrigText, ", TURN ", ".  TURN ")        'V3.8.5
        strOrigText = Replace(strOrigText, ". CONTINUE", ".  CONTINUE")  'V3.5.3.0
        strOrigText = Replace(strOrigText, ".CONTINUE", ".  CONTINUE")  'V3.5.3.0
        strOrigText = Replace(strOrigText, ", CONTINUE", ".  CONTINUE")  'V3.5.3.0
        strOrigText = Replace(strOrigText, ",  CONTINUE", ".  CONTINUE")  'V3.5.3.0
        strOrigText = Replace(strOrigText, "RIGHT OF WAY", "RIGHT-OF-WAY")
        ' The longest dash run goes first. If NOTE-- ran first, NOTE--- would end as NOTE-- and
        ' stay that way.
        strOrigText = Replace(strOrigText, "NOTE---", "NOTE-")           'V3.8.3
        strOrigText = Replace(strOrigText, "NOTE--", "NOTE-")           'V3.8.3
        strOrigText = Replace(strOrigText, "NOTE- ", "NOTE-")            'V3.8.3
        strOrigText = Replace(strOrigText, "NOTE - ", "NOTE-")           'V3.4.3.5
        strOrigText = Replace(strOrigText, "NOTE1---", "")               'V3.4.0
        strOrigText = Replace(strOrigText, "NOTE2---", "")               'V3.4.0
        strOrigText = Replace(strOrigText, "NOTE3---", "")               'V3.4.0
        strOrigText = Replace(strOrigText, "OWNERSHIP- ", "OWNERSHIP-")  'V3.4.1A.2
        strOrigText = Replace(strOrigText, "--BOTH WITH REFERENCE TAGS", ", BOTH WITH REFERENCE TAGS")
        strOrigText = Replace(strOrigText, vbCrLf & vbCrLf & "  TO REACH", vbCrLf & vbCrLf & "TO REACH")  'V3.9.3.6
        strOrigText = Replace(strOrigText, vbCrLf & vbCrLf & "  THE ", vbCrLf & vbCrLf & "THE ")             'V3.9.3.6
        strOrigText = Replace(strOrigText, "  " & vbCrLf & vbCrLf, vbCrLf & vbCrLf)    'V3.9.5.6
        'V 5.0.9.0
        'V5.3.4457.2
        strOrigText = Replace(strOrigText, "COUNTY ROAD NO.", "COUNTY ROAD")
        strOrigText = Replace(strOrigText, "STATE HIGHWAY NO.", "STATE HIGHWAY")
        strOrigText = Replace(strOrigText, "STATE ROAD NO.", "STATE ROAD")
        strOrigText = Replace(strOrigText, "STATE ROUTE NO.", "STATE ROUTE")
        strOrigText = Replace(strOrigText, "SOFT BALL", "SOFTBALL")
        strOrigText = Replace(strOrigText, "CENTER LINE", "CENTERLINE")
        strOrigText = Replace(strOrigText, "CLOVER-LEAF", "CLOVERLEAF")
        strOrigText = Replace(strOrigText, "CROSS-OVER", "CROSSOVER")
        ' A -- after these features is read as a number label. Example: OF POWER POLE --12 becomes
        ' OF POWER POLE NUMBER 12.
        strOrigText = Replace(strOrigText, "OF A POWER POLE --", "OF POWER POLE NUMBER ")
        strOrigText = Replace(strOrigText, "OF POWER POLE --", "OF POWER POLE NUMBER ")
        strOrigText = Replace(strOrigText, "OF A TELEPHONE PEDESTAL --", "OF TELEPHONE PEDESTAL NUMBER ")
        strOrigText = Replace(strOrigText, "OF TELEPHONE PEDESTAL --", "OF TELEPHONE PEDESTAL NUMBER ")
        strOrigText = Replace(strOrigText, "OF THE BRIDGE --", "OF BRIDGE NUMBER ")
        strOrigText = Replace(strOrigText, " TO BRIDGE --", " TO BRIDGE NUMBER ")
        strOrigText = Replace(strOrigText, "OF A PRIVATE ENTRANCE --", "OF PRIVATE ENTRANCE NUMBER ")
        strOrigText = Replace(strOrigText, "OF PRIVATE ENTRANCE --", "OF PRIVATE ENTRANCE NUMBER ")
        strOrigText = Replace(strOrigText, "OF FARM ENTRANCE --", "OF FARM ENTRANCE NUMBER ")
        strOrigText = Replace(strOrigText, "TO BOX CULVERT --", "TO BOX CULVERT NUMBER ")
        ' None of these longer forms contains WOOD POST, so each needs its own Replace.
        strOrigText = Replace(strOrigText, "WOOD FENCE POST", "WOODEN FENCE POST")
        strOrigText = Replace(strOrigText, "WOOD SIGN POST", "WOODEN SIGN POST")
        strOrigText = Replace(strOrigText, "WOOD POST", "WOODEN POST")
        strOrigText = Replace(strOrigText, "WOOD CORNER FENCE POST", "WOODEN CORNER FENCE POST")
        'V 5.0.9.0
        strOrigText = Replace(strOrigText, "NORTH NORTHEAST", "NORTH-NORTHEAST")    'V3.9.1A.8
        strOrigText = Replace(strOrigText, "NORTH NORTHWEST", "NORTH-NORTHWEST")    'V3.9.1A.8
        strOrigText = Replace(strOrigText, "SOUTH SOUTHEAST", "SOUTH-SOUTHEAST")    'V3.9.1A.8
        strOrigText = Replace(strOrigText, "SOUTH SOUTHWEST", "SOUTH-SOUTHWEST")    'V3.9.1A.8
        strOrigText = Replace(strOrigText, "EAST NORTHEAST", "EAST-NORTHEAST")      'V3.9.1A.8
        strOrigText = Replace(strOrigText, "EAST SOUTHEAST", "EAST-SOUTHEAST")      'V3.9.1A.8
        strOrigText = Replace(strOrigText, "WEST NORTHWEST", "WEST-NORTHWEST")      'V3.9.1A.8
        strOrigText = Replace(strOrigText, "WEST SOUTHWEST", "WEST-SOUTHWEST")      'V3.9.1A.8
        strOrigText = Replace(strOrigText, " E/W SIDEWALK", " EAST-WEST SIDEWALK")  'V3.9.1A.8
        strOrigText = Replace(strOrigText, " N/S SIDEWALK", " NORTH-SOUTH SIDEWALK")'V3.9.1A.8
        strOrigText = Replace(strOrigText, " E/W FENCE", " EAST-WEST FENCE")        'V3.9.1A.8
        strOrigText = Replace(strOrigText, " N/S FENCE", " NORTH-SOUTH FENCE")      'V3.9.1A.8
        strOrigText = Replace(strOrigText, " E/W BULKHEAD", " EAST-WEST BULKHEAD")  'V3.9.1A.8
        strOrigText = Replace(strOrigText, " N/S BULKHEAD", " NORTH-SOUTH BULKHEAD")'V3.9.1A.8
        ' The two-letter forms go first. If E'LY ran first, NE'LY would turn into NEASTERLY.
        strOrigText = Replace(strOrigText, "NE'LY", "NORTHEASTERLY")'V3.9.1A.5
        strOrigText = Replace(strOrigText, "NW'LY", "NORTHWESTERLY")'V3.9.1A.5
        strOrigText = Replace(strOrigText, "SE'LY", "SOUTHEASTERLY")'V3.9.1A.5
        strOrigText = Replace(strOrigText, "SW'LY", "SOUTHWESTERLY")'V3.9.1A.5
        strOrigText = Replace(strOrigText, "E'LY", "EASTERLY")      'V3.9.1A.5
        strOrigText = Replace(strOrigText, "W'LY", "WESTERLY")      'V3.9.1A.5
        strOrigText = Replace(strOrigText, "S'LY", "SOUTHERLY")     'V3.9.1A.5
        strOrigText = Replace(strOrigText, "N'LY", "NORTHERLY")     'V3.9.1A.5
        strOrigText = Replace(strOrigText, "REF.", "REFERENCE")     'V3.9.3.9
        'V3.5.2.2
        strOrigText = Replace(strOrigText, "MK.", "MARK")           'V3.9.4.0
        strOrigText = Replace(strOrigText, "RM1", "REFERENCE MARK 1")'V3.9.3.5
        strOrigText = Replace(strOrigText, "RM2", "REFERENCE MARK 2")'V3.9.3.5
        strOrigText = Replace(strOrigText, "RM3", "REFERENCE MARK 3")'V3.9.3.5
        strOrigText = Replace(strOrigText, "RM4", "REFERENCE MARK 4")'V3.9.3.5
        strOrigText = Replace(strOrigText, "RM5", "REFERENCE MARK 5")'V3.9.3.5
        strOrigText = Replace(strOrigText, "R.M.", "REFERENCE MARK")'V3.9.3.9
        ' These patterns expect the two spaces that the sentence rule above put after the period.
        ' The STATION forms catch text not already turned into THE MARK IS LOCATED.
        strOrigText = Replace(strOrigText, "TO THE STATION ON THE RIGHT.  THE STATION IS ", "TO THE MARK ON THE RIGHT." & vbCrLf & vbCrLf & "IT IS ")   'V3.5.3.5
        strOrigText = Replace(strOrigText, "TO THE STATION ON THE LEFT.  THE STATION IS ", "TO THE MARK ON THE LEFT." & vbCrLf & vbCrLf & "IT IS ")   'V3.5.3.5
        ' Example: ON THE RIGHT.  THE MARK IS LOCATED, as produced by the rewrites above, becomes
        ' ON THE RIGHT., then a blank line, then IT IS LOCATED.
        strOrigText = Replace(strOrigText, "TO THE MARK ON THE RIGHT.  THE MARK IS ", "TO THE MARK ON THE RIGHT." & vbCrLf & vbCrLf & "IT IS ")   'V3.5.3.6
        strOrigText = Replace(strOrigText, "TO THE MARK ON THE LEFT.  THE MARK IS ", "TO THE MARK ON THE LEFT." & vbCrLf & vbCrLf & "IT IS ")   'V3.5.3.6
        ' Forms with and without THE both end with THE, so ABOVE ROAD and ABOVE THE ROAD give the
        ' same result.
        strOrigText = Replace(strOrigText, "ABOVE THE ROAD", "HIGHER THAN THE ROAD")              'V3.7.0A.7
        strOrigText = Replace(strOrigText, "ABOVE ROAD", "HIGHER THAN THE ROAD")              'V3.8.2
        strOrigText = Replace(strOrigText, "ABOVE THE ROADWAY", "HIGHER THAN THE ROADWAY")              'V3.7.0A.7
        strOrigText = Replace(strOrigText, "ABOVE ROADWAY", "HIGHER THAN THE ROADWAY")              'V3.8.2
        strOrigText = Replace(strOrigText, "ABOVE THE HIGHWAY", "HIGHER THAN THE HIGHWAY")        'V3.7.0A.7
        strOrigText = Replace(strOrigText, "ABOVE HIGHWAY", "HIGHER THAN THE HIGHWAY")        'V3.8.2
        strOrigText = Replace(strOrigText, "ABOVE THE STREET", "HIGHER THAN THE STREET")          'V3.7.0A.7
        strOrigText = Replace(strOrigText, "ABOVE STREET", "HIGHER THAN THE STREET")          'V3.8.2
        strOrigText = Replace(strOrigText, "ABOVE THE RAILROAD", "HIGHER THAN THE RAILROAD")      'V3.7.0A.7
        strOrigText = Replace(strOrigText, "ABOVE RAILROAD", "HIGHER THAN THE RAILROAD")      'V3.8.2
        strOrigText = Replace(strOrigText, "ABOVE THE SIDEWALK", "HIGHER THAN THE SIDEWALK")      'V3.7.0A.8
        strOrigText = Replace(strOrigText, "ABOVE SIDEWALK", "HIGHER THAN THE SIDEWALK")      'V3.8.2
        strOrigText = Replace(strOrigText, "ABOVE THE PIER", "HIGHER THAN THE PIER")              'V3.7.0A.8
        strOrigText = Replace(strOrigText, "ABOVE PIER", "HIGHER THAN THE PIER")              'V3.8.2
        strOrigText = Replace(strOrigText, "BELOW THE ROAD", "LOWER THAN THE ROAD")           'V3.7.0A.8
        strOrigText = Replace(strOrigText, "BELOW THE ROADWAY", "LOWER THAN THE ROADWAY")           'V3.7.0A.8
        strOrigText = Replace(strOrigText, "BELOW THE HIGHWAY", "LOWER THAN THE HIGHWAY")         'V3.7.0A.8
        strOrigText = Replace(strOrigText, "BELOW THE STREET", "LOWER THAN THE STREET")           'V3.7.0A.8
        strOrigText = Replace(strOrigText, "BELOW THE RAILROAD", "LOWER THAN THE RAILROAD")       'V3.7.0A.8
        strOrigText = Replace(strOrigText, "THE N RAIL", "THE NORTH RAIL")                        'V3.8.4
        strOrigText = Replace(strOrigText, "THE E RAIL", "THE EAST RAIL")                         'V3.8.4
        strOrigText = Replace(strOrigText, "THE S RAIL", "THE SOUTH RAIL")                        'V3.8.4
        strOrigText = Replace(strOrigText, "THE W RAIL", "THE WEST RAIL")                         'V3.8.4

        'V3.2.9
        If strPID <> "" Then
            ' Skipped when strPID is empty, since the pattern would then be a lone apostrophe and
            ' Replace would remove every apostrophe.
            strOrigText = Replace(strOrigText, strPID & "'", "")
        End If

        ' The length is taken once, and the For bound is fixed when the loop starts, although
        ' lngNewPos itself can jump forward past a parenthesis inside the loop. The scan copies
        ' characters into strNewWord. At each kept space, or at the last character, it finishes
        ' the word: it looks ahead, applies the word rules, adds a separator and appends the word
        ' to strHold.
        lngLen = Len(strOrigText)

        'V3.3.6
        For lngNewPos = 1 To lngLen

            'V3.5.3.2
            If strPrevChar = Chr(10) Then
                strLastWord = ""
                strLastLastWord = ""
                strTempW = ""
            End If

            'V3.5.3.7
            If strPrevChar = "." Then
                ' When the previous character was a period, everything left is examined. If
                ' nothing above code 32 remains (only spaces and control characters), the pending
                ' word is appended and the scan stops, so trailing whitespace after the last
                ' sentence is dropped. Example: MARK. followed by a space and CR LF ends the
                ' output at MARK.
                blnTempW = True
                For intX = lngNewPos To lngLen
                    If Mid(strOrigText, intX, 1) <> "" Then
                        If Asc(Mid(strOrigText, intX, 1)) > 32 Then
                            blnTempW = False
                            Exit For
                        End If
                    End If
                Next
                If blnTempW = True Then
                    strHold = strHold & strNewWord
                    Exit For
                End If
            End If

            ' Mid past the end returns an empty string, so the look-ahead characters are empty
            ' near the end of the text.
            strThisChar = Mid(strOrigText, lngNewPos, 1)
            strNextChar = Mid(strOrigText, lngNewPos + 1, 1)
            strNextChar2 = Mid(strOrigText, lngNewPos + 2, 1)

            'V3.2.9
            If strThisChar = "." Then lngEndPos = 1

            ' Each branch either changes strThisChar (empty drops the character, a space ends the
            ' word) or resets the spacing counters. For a period, lngEndPos was set just above.
            intCol = Asc(strThisChar)
            Select Case intCol

                ' A line feed is kept after a period, two at most in a row, and otherwise becomes
                ' a space so wrapped lines join. Example: END. followed by three CR LF pairs keeps
                ' two breaks; the third CR and LF arrive with intStemp at 2 and are dropped.
                Case 10
                    If intStemp > 1 Then strThisChar = ""
                    'V3.2.9
                    If lngEndPos = 0 Then
                        strThisChar = " "
                    End If
                    intStemp = intStemp + 1
                'V3.2.4
                Case 13
                    ' A carriage return is dropped unless it follows a period, and always after
                    ' two line feeds. It also turns AutoFormat back on.
                    If lngEndPos = 0 Then strThisChar = ""
                    If intStemp > 1 Then strThisChar = ""
                    blnIn2 = True

                ' The first space after a printable character is kept and counted. A second is
                ' kept only after a period, a third never. A space before a period is dropped
                ' unless a digit follows. Example: END. and three spaces keeps two spaces, and
                ' MARK . becomes MARK., while the space before .5 stays.
                Case 32
                    'V3.2.7
                    If intSpaces = 1 And intFtPos = 1 Then
                        strThisChar = ""
                    ElseIf intSpaces = 1 And lngEndPos = 0 Then
                        strThisChar = ""
                    ElseIf intSpaces = 2 Then
                        strThisChar = ""
                    ElseIf strNextChar = "." And Not IsDigit(strNextChar2) Then
                        strThisChar = ""
                    Else
                        intSpaces = intSpaces + 1
                    End If

                ' Quotes, #, apostrophe, parentheses, *, +, -, /, digits, :, ;, =, A-Z and _ are
                ' kept as they are and reset every counter.
                Case 34, 35, 39 To 43, 45, 47 To 58, 59, 61, 65 To 90, 95 'V3.9.1B.8
                    intFtPos = 0
                    intStemp = 0
                    lngEndPos = 0
                    intSpaces = 0

                ' A comma is kept, and intFtPos = 1 lets only one space follow it.
                Case 44 'V3.4.7.8
                    intFtPos = 1
                    intStemp = 0
                    lngEndPos = 0
                    intSpaces = 0

                ' lngEndPos keeps the value set above, so the spaces and line breaks after the
                ' period get sentence-end treatment.
                Case 46 'V3.9.4.9
                    intFtPos = 0
                    intStemp = 0
                    intSpaces = 0
                'V5.0.2.3
                Case 97 To 122
                    ' Lowercase letters are uppercased, so all letters in the output are capitals.
                    intFtPos = 0
                    intStemp = 0
                    lngEndPos = 0
                    intSpaces = 0
                    'V3.9.4.1
                    strThisChar = UCase(strThisChar)
                ' Any other character, such as !, $, %, ?, @, brackets or a tab, becomes a space
                ' and so ends the current word.
                Case Else
                    strThisChar = " "

            End Select

            ' Spaces are never stored in the word; the separator is added once the word is
            ' finished.
            If Not strThisChar = " " Then
                strNewWord = strNewWord & strThisChar
            End If

            'V3.5.1.4
            If strThisChar = "," And strNextChar <> " " Then
                'V3.7.1.3
                strNewWord = strNewWord & " "
                ' A comma followed directly by text gets one space, so ROAD,THE gives ROAD, THE.
                ' The comma and the text after it stay in the same pending word.
                intSpaces = 1
            End If

            ' A word ends at a kept space or at the last character of the text.
            If strThisChar = " " Or lngNewPos = Len(strOrigText) Then

                'V3.7.0A.3
                If lngNewPos + 6 < Len(strOrigText) Then
                    ' Look-ahead: up to six characters after this position, cut at the first
                    ' space, stand for the next word. Example: after MILE, the text POINT 5 gives
                    ' POINT. When fewer than seven characters follow, strTempW is empty.
                    strTempW = Mid(strOrigText, lngNewPos + 1, 6) 'V3.9.5.3
                    If InStr(1, strTempW, " ") > 1 Then strTempW = Left(strTempW, InStr(1, strTempW, " ") - 1)
                Else
                    strTempW = ""
                End If

                'V3.7.0A.3
                If Left(strTempW, 1) = "(" Then
                    ' A next word that starts with "(" is read through the closing parenthesis.
                    ' Example: space at p and " (0.3 KM)" gives ")" at p+8, intParenLen = 8, and
                    ' strTempW = "(0.3 KM)".
                    intTwfPos = InStr(lngNewPos + 2, strOrigText, ")")
                    If intTwfPos > 0 Then
                        intParenLen = intTwfPos - lngNewPos
                        strTempW = Mid(strOrigText, lngNewPos + 1, intParenLen)
                    End If
                Else
                    intParenLen = 0
                End If

                ' The number words one to ten in the previous word are handed to AutoFormat as
                ' digits. The comparison is exact.
                If strLastWord = "ONE" Then strLastWord = "1"   'V3.3.7
                If strLastWord = "TWO" Then strLastWord = "2"   'V3.3.7
                If strLastWord = "THREE" Then strLastWord = "3" 'V3.3.7
                If strLastWord = "FOUR" Then strLastWord = "4" 'V3.3.7
                If strLastWord = "FIVE" Then strLastWord = "5" 'V3.3.7
                If strLastWord = "SIX" Then strLastWord = "6"   'V3.3.7
                If strLastWord = "SEVEN" Then strLastWord = "7" 'V3.3.7
                If strLastWord = "EIGHT" Then strLastWord = "8" 'V3.3.7
                If strLastWord = "NINE" Then strLastWord = "9"  'V3.3.7
                If strLastWord = "TEN" Then strLastWord = "10"  'V3.3.7

                'V3.7.0A.3
                If Left(strTempW, 1) = "(" Then
                    'V3.9.2.0
                    If Val(Mid(strTempW, 2)) > 0 Or strTempW = "(0.0 MI)" Or strTempW = "(0.0 KM)" Then
                        strTemp = strNewWord

                        If blnIn2 Then
                            strNewWord = AutoFormat(strNewWord, strLastLastWord, strLastWord)
                        End If

                        If strTemp <> strNewWord Then
                            lngNewPos = lngNewPos + intParenLen + 1
                        End If

                        ' A period or comma right after the skipped parenthesis is added to the
                        ' word and treated as the current character, so the sentence spacing below
                        ' still applies; the loop's increment then moves past it. When no jump
                        ' happened, lngNewPos still points at the space and neither branch runs.
                        If Mid(strOrigText, lngNewPos, 1) = "." Then
                            strNewWord = strNewWord & "."
                            lngEndPos = 1
                            intSpaces = 1
                            strThisChar = "."
                            strNextChar = Mid(strOrigText, lngNewPos + 1, 1)
                        ElseIf Mid(strOrigText, lngNewPos, 1) = "," Then
                            strNewWord = strNewWord & ","
                            strThisChar = ","
                            strNextChar = Mid(strOrigText, lngNewPos + 1, 1)
                        End If

                    End If

                Else

                    'V3.2.3
                    If strNewWord = "MILE" And strTempW = "POINT" Then GoTo NextWord
                    ' These pairs, together with MILE followed by POINT, skip the STAMPED check
                    ' and AutoFormat and go straight to the separator.
                    If strNewWord = "MI" And strTempW = "PT" Then GoTo NextWord

                    If strNewWord = "INT." And strTempW = "FT." Then GoTo NextWord  'V3.0.4
                    'V3.2.9
                    If InStr(strNewWord, "STAMPED") > 0 Then
                        ' The STAMPED word itself is also left unformatted, because blnIn2 changes
                        ' before the check below.
                        blnIn2 = False
                    ElseIf strNewWord = "IN" Or strNewWord = "INTO" Then    'V3.7.9
                        blnIn2 = True
                    ElseIf strNewWord = "RECESSED" Then                     'V3.7.9
                        blnIn2 = True
                    End If

                    If blnIn2 Then 'V3.0.2

                        'V3.5.3.3
                        Select Case strNewWord

                            ' The period is removed and lngEndPos cleared, so the following space
                            ' is not treated as a sentence end and no second space is added.
                            ' Example: SEC. 12 becomes SEC 12.
                            Case "SEC.", "BM."
                                strNewWord = Replace(strNewWord, ".", "")       'V3.5.7.9
                                lngEndPos = 0

                            ' The period goes only before a number, judged by Val of the
                            ' look-ahead: HWY. 12 becomes HWY 12, but HWY. THE keeps its period.
                            Case "PROJ.", "HWY."
                                If Val(strTempW) > 0 Then
                                    strNewWord = Replace(strNewWord, ".", "")
                                    lngEndPos = 0
                                End If

                            'V3.3.8
                            Case "MI."
                                ' MI. loses its period only when the look-ahead is a compass
                                ' direction or TO. Example: 0.5 MI. NORTH becomes 0.5 MI NORTH.
                                Select Case strTempW
                                    Case "NORTH", "NORTH-NORTHEAST", "NORTHEAST", "EAST-NORTHEAST", "EAST", "EAST-SOUTHEAST", "SOUTHEAST", "SOUTH-SOUTHEAST", "SOUTH", "SOUTH-SOUTHWEST", "SOUTHWEST", "WEST-SOUTHWEST", "WEST", "WEST-NORTHWEST", "NORTHWEST", "NORTH-NORTHWEST", "TO"   'V3.7.9.2
                                        strNewWord = "MI"
                                        lngEndPos = 0
                                End Select

                            ' AVE. and RD. lose the period only before FOR, TO or AND; elsewhere
                            ' the period still ends a sentence.
                            Case "AVE.", "RD."
                                If strTempW = "FOR" Or strTempW = "TO" Or strTempW = "AND" Then
                                    strNewWord = Replace(strNewWord, ".", "")       'V3.5.6.3
                                    lngEndPos = 0
                                End If

                            Case "INT."
                                strNewWord = Replace(strNewWord, ".", "")
                                lngEndPos = 0

                        End Select

                        ' The two previous finished words give AutoFormat its context.
                        strNewWord = AutoFormat(strNewWord, strLastLastWord, strLastWord)

                    End If

                End If


NextWord:
                ' A word that ends at a line feed gets no separator, so the new line does not
                ' start with a space.
                If Asc(strThisChar) <> 10 Then
                    strNewWord = strNewWord & " "

                    'V3.4.7.8
                    If lngEndPos = 1 And intSpaces = 1 And strNextChar <> " " And lngNewPos > 3 Then
                        If Mid(strOrigText, lngNewPos - 3, 1) <> " " And Mid(strOrigText, lngNewPos - 3, 1) <> "." Then
                            strNewWord = strNewWord & " "
                        End If
                    End If

                End If

                ' The word already carries its trailing space here. I.S. before a number becomes
                ' I- with no space, so I.S. 95 ends up as I-95, and (I.S. works the same way
                ' inside a parenthesis.
                If strNewWord = "I.S. " Then
                    If IsNumeric(strTempW) Then strNewWord = "I-"   'V3.2.8
                ElseIf strNewWord = "(I.S. " Then
                    If IsNumeric(strTempW) Then strNewWord = "(I-"  'V3.2.8
                ElseIf strNewWord = "S.R. " Then                    'V3.2.9
                    ' S.R. before a number becomes strState and a space. The parenthesized form
                    ' tests the look-ahead with its ) removed, so (S.R. 12) also qualifies.
                    If IsNumeric(strTempW) And Not strState = "" Then
                        strNewWord = strState & " "
                    End If
                ElseIf strNewWord = "(S.R. " Then                   'V3.2.9
                    If IsNumeric(Replace(strTempW, ")", "")) And Not strState = "" Then
                        strNewWord = Replace(strNewWord, "S.R.", strState)
                    End If
                End If

                'V3.8
                If strLastWord = "STATE " And Not strState = "" Then
                    ' STATE ROAD, STATE HIGHWAY or STATE ROUTE before a number or an alternate
                    ' marker becomes strState followed by that number. STATE is already in
                    ' strHold, so it is cut off again. The look-ahead holds six characters, so
                    ' ALTERNATE arrives as ALTERN.
                    If strNewWord = "ROAD " Or strNewWord = "HIGHWAY " Or strNewWord = "ROUTE " Then
                        If IsNumeric(strTempW) Or strTempW = "ALTERN" Or strTempW = "ALT." Then 'V3.8.5
                            ' If the word before STATE is the state abbreviation, it is removed as
                            ' well. 7 + Len(strStateAb) covers STATE with its space (6) plus the
                            ' abbreviation with its space, so a two-letter abbreviation removes 9
                            ' characters. strLastWord is set back to the word now in front.
                            If Trim(strLastLastWord) = strStateAb Then     'V3.4.0
                                strHold = Left(strHold, Len(strHold) - (7 + Len(strStateAb)))
                                strNewWord = strState & " "
                                strLastWord = strSecondLast
                            Else
                                ' Otherwise only STATE and its space, 6 characters, are cut.
                                strHold = Left(strHold, Len(strHold) - 6)
                                strNewWord = strState & " "
                                strLastWord = strLastLastWord
                            End If
                        End If
                    End If
                End If

                ' The finished word, with its separator, joins the output.
                strHold = strHold & strNewWord

                ' The word history shifts by one, so AutoFormat and the STATE rule see the words
                ' before the next one.
                strSecondLast = strLastLastWord   'V3.4.0
                strLastLastWord = strLastWord
                strLastWord = strNewWord
                strNewWord = ""

            End If

            ' Dropped characters, CR and LF leave strPrevChar alone, so a period still counts as
            ' the previous character across a line break when the end-of-text check runs.
            If Not strThisChar = "" And Not strThisChar = vbCr And Not strThisChar = Chr(10) Then
                strPrevChar = strThisChar
            End If

        Next

        'V3.4.4.0
        If Right(strHold, 1) = " " Then strHold = Left(strHold, Len(strHold) - 1)

        ' The sentence-spacing rule puts two spaces after any word ending in a period. These
        ' restore one space after known abbreviations such as CO., N., DEG., MR. and the month
        ' names.
        strHold = Replace(strHold, " CO.  RD", " CO. RD")               'V3.4.0
        strHold = Replace(strHold, " CO.  WATER", " CO. WATER")         'V3.4.3.4
        strHold = Replace(strHold, " N.  ", " N. ")                     'V3.4.0
        strHold = Replace(strHold, " E.  ", " E. ")                     'V3.4.0
        strHold = Replace(strHold, " S.  ", " S. ")                     'V3.4.0
        strHold = Replace(strHold, " W.  ", " W. ")                     'V3.4.0
        strHold = Replace(strHold, " NE.  ", " NE. ")                   'V3.8.3
        strHold = Replace(strHold, " SE.  ", " SE. ")                   'V3.8.3
        strHold = Replace(strHold, " NW.  ", " NW. ")                   'V3.8.3
        strHold = Replace(strHold, " SW.  ", " SW. ")                   'V3.8.3
        strHold = Replace(strHold, "DEG.  ", "DEG. ")                   'V3.4.0
        strHold = Replace(strHold, "MIN.  ", "MIN. ")                   'V3.4.0
        strHold = Replace(strHold, "SEC.  ", "SEC. ")                   'V3.4.0
        strHold = Replace(strHold, "SECS.  ", "SECS. ")                 'V3.4.0
        strHold = Replace(strHold, "MAG.  ", "MAG. ")                   'V3.4.0
        strHold = Replace(strHold, "INT.  FT.", "INT. FT.")             'V3.4.4.0
        strHold = Replace(strHold, "U.S.  ", "U.S. ")                   'V3.4.0
        strHold = Replace(strHold, "DR.  ", "DR. ")                     'V3.4.0
        strHold = Replace(strHold, "JR.  ", "JR. ")                     'V3.4.0
        strHold = Replace(strHold, "SR.  ", "SR. ")                     'V3.4.0
        strHold = Replace(strHold, "MR.  ", "MR. ")                     'V3.4.0
        strHold = Replace(strHold, "MRS.  ", "MRS. ")                  'V3.4.0
        strHold = Replace(strHold, "MS.  ", "MS. ")                  'V3.4.0
        strHold = Replace(strHold, "NO.  ", "NO. ")                    'V3.4.0
        strHold = Replace(strHold, " ST.  ", " ST. ")                  'V3.4.2
        strHold = Replace(strHold, "JAN.  ", "JAN. ")                   'V3.4.0
        strHold = Replace(strHold, "FEB.  ", "FEB. ")                  'V3.4.0
        strHold = Replace(strHold, "MAR.  ", "MAR. ")                   'V3.4.0
        strHold = Replace(strHold, "APR.  ", "APR. ")                   'V3.4.0
        strHold = Replace(strHold, "JUN.  ", "JUN. ")                  'V3.4.0
        strHold = Replace(strHold, "JUL.  ", "JUL. ")                  'V3.4.0
        strHold = Replace(strHold, "AUG.  ", "AUG. ")                 'V3.4.0
        strHold = Replace(strHold, "SEPT.  ", "SEPT. ")                 'V3.4.0
        strHold = Replace(strHold, "OCT.  ", "OCT. ")                  'V3.4.0
        strHold = Replace(strHold, "NOV.  ", "NOV. ")                  'V3.4.0
        strHold = Replace(strHold, "DEC.  ", "DEC. ")                  'V3.4.0
        strHold = Replace(strHold, ")  ", ") ")                   'V3.4.0
        ' Runs before the ", AND " rule below, so a comma with two spaces before AND also ends as
        ' " AND ".
        strHold = Replace(strHold, ",  ", ", ")                   'V3.4.5.6
        strHold = Replace(strHold, ", FROM ", " FROM ")
        strHold = Replace(strHold, "R.O.W.  OF ", "RIGHT-OF-WAY OF ")  'V3.7.8 'V3.9.4.0
        strHold = Replace(strHold, "AZIMUTH  ", "AZIMUTH ")       'V3.8.3.7
        strHold = Replace(strHold, "INCORPORATED  ", "INCORPORATED ")       'V3.9.8.8
        ' From here articles are added to common phrases. Each output no longer contains its own
        ' pattern, so repeating a line would not add a second article.
        strHold = Replace(strHold, "ACROSS HIGHWAY", "ACROSS THE HIGHWAY")       'V3.5.1.5
        strHold = Replace(strHold, "ACROSS ROAD", "ACROSS THE ROAD")             'V3.5.1.5
        strHold = Replace(strHold, "ACROSS STREET", "ACROSS THE STREET")         'V3.5.1.5
        strHold = Replace(strHold, "AT JUNCTION", "AT THE JUNCTION")   'V5.0.3.7
        strHold = Replace(strHold, "BELOW SURFACE", "BELOW THE SURFACE") 'V3.9.5.7
        strHold = Replace(strHold, "BELOW ASPHALT SURFACE", "BELOW THE SURFACE OF THE ASPHALT")      'V3.5.1.5
        strHold = Replace(strHold, "BELOW ROAD SURFACE", "BELOW THE SURFACE OF THE ROAD")      'V3.5.1.5
        strHold = Replace(strHold, "IN TOP OF", "IN THE TOP OF")
        strHold = Replace(strHold, "OF EAST-WEST FENCE", "OF AN EAST-WEST FENCE")                 'V3.7.8
        strHold = Replace(strHold, "OF NORTH-SOUTH FENCE", "OF A NORTH-SOUTH FENCE")               'V3.7.8
        strHold = Replace(strHold, "OF NORTHEAST-SOUTHWEST FENCE", "OF A NORTHEAST-SOUTHWEST FENCE")           'V3.7.8
        strHold = Replace(strHold, "OF NORTHWEST-SOUTHEAST FENCE", "OF A NORTHWEST-SOUTHEAST FENCE")           'V3.7.8
        strHold = Replace(strHold, "OF FIELD ENTRANCE", "OF A FIELD ENTRANCE")         'V3.5.1.5
        strHold = Replace(strHold, "OF JUNCTION", "OF THE JUNCTION")                   'V3.5.1.5
        strHold = Replace(strHold, "OF INTERSECTION", "OF THE INTERSECTION")           'V3.5.1.5
        strHold = Replace(strHold, "CORNER OF PAD", "CORNER OF THE PAD")               'V3.9.4.1
        strHold = Replace(strHold, "OF PRIVATE DRIVE", "OF A PRIVATE DRIVE")           'V3.5.1.5
        strHold = Replace(strHold, "OF WITNESS", "OF A WITNESS")                       'V3.7.7.8
        strHold = Replace(strHold, "OF CENTERLINE", "OF THE CENTERLINE")               'V3.7.8
        strHold = Replace(strHold, "OF CONCRETE PAD", "OF A CONCRETE PAD")             'V3.9.4.1
        strHold = Replace(strHold, "OF DITCH", "OF A DITCH")                           'V3.8.3
        strHold = Replace(strHold, "OF FENCE", "OF A FENCE")                           'V3.8.5
        strHold = Replace(strHold, "OF RETAINING WALL", "OF A RETAINING WALL")         'V3.8.5.5
        strHold = Replace(strHold, "OF SHOULDER", "OF THE SHOULDER")                   'V3.9.4.4
        ' Applied to the whole text only when OF PIER NUMBER appears nowhere; one OF PIER NUMBER
        ' leaves every OF PIER as written.
        If InStr(1, strHold, "OF PIER NUMBER") = 0 Then strHold = Replace(strHold, "OF PIER ", "OF THE PIER ") 'V3.5.3.2
        strHold = Replace(strHold, "OF GROUND", "OF THE GROUND")                       'V3.9.4.1
        strHold = Replace(strHold, "AND NW SIDE", "AND THE NORTHWEST SIDE")
        strHold = Replace(strHold, "OF NW SIDE", "OF THE NORTHWEST SIDE")
        strHold = Replace(strHold, "OF NW FACE", "OF THE NORTHWEST FACE")
        ' Example: OF NW CORNER becomes OF THE NORTHWEST CORNER, which the OF NORTHWEST CORNER
        ' rule on the next line no longer matches.
        strHold = Replace(strHold, "OF NW CORNER", "OF THE NORTHWEST CORNER")
        strHold = Replace(strHold, "OF NORTHWEST CORNER", "OF THE NORTHWEST CORNER")
        strHold = Replace(strHold, "AND N SIDE", "AND THE NORTH SIDE")
        strHold = Replace(strHold, "OF N SIDE", "OF THE NORTH SIDE")
        strHold = Replace(strHold, "OF N FACE", "OF THE NORTH FACE")
        strHold = Replace(strHold, "OF N CORNER", "OF THE NORTH CORNER")
        strHold = Replace(strHold, "OF NORTH CORNER", "OF THE NORTH CORNER")
        strHold = Replace(strHold, "AND NE SIDE", "AND THE NORTHEAST SIDE")
        strHold = Replace(strHold, "OF NE SIDE", "OF THE NORTHEAST SIDE")
        strHold = Replace(strHold, "OF NE FACE", "OF THE NORTHEAST FACE")
        strHold = Replace(strHold, "OF NE CORNER", "OF THE NORTHEAST CORNER")
        strHold = Replace(strHold, "OF NORTHEAST CORNER", "OF THE NORTHEAST CORNER")
        strHold = Replace(strHold, "AND SW SIDE", "AND THE SOUTHWEST SIDE")
        strHold = Replace(strHold, "OF SW SIDE", "OF THE SOUTHWEST SIDE")
        strHold = Replace(strHold, "OF SW FACE", "OF THE SOUTHWEST FACE")
        strHold = Replace(strHold, "OF SW CORNER", "OF THE SOUTHWEST CORNER")
        strHold = Replace(strHold, "OF SOUTHWEST CORNER", "OF THE SOUTHWEST CORNER")
        strHold = Replace(strHold, "AND S SIDE", "AND THE SOUTH SIDE")
        strHold = Replace(strHold, "OF S SIDE", "OF THE SOUTH SIDE")
        strHold = Replace(strHold, "OF S FACE", "OF THE SOUTH FACE")
        strHold = Replace(strHold, "OF S CORNER", "OF THE SOUTH CORNER")
        strHold = Replace(strHold, "OF SOUTH CORNER", "OF THE SOUTH CORNER")
        strHold = Replace(strHold, "AND SE SIDE", "AND THE SOUTHEAST SIDE")
        strHold = Replace(strHold, "OF SE SIDE", "OF THE SOUTHEAST SIDE")
        strHold = Replace(strHold, "OF SE FACE", "OF THE SOUTHEAST FACE")
        strHold = Replace(strHold, "OF SE CORNER", "OF THE SOUTHEAST CORNER")
        strHold = Replace(strHold, "OF SOUTHEAST CORNER", "OF THE SOUTHEAST CORNER")
        strHold = Replace(strHold, "AND E SIDE", "AND THE EAST SIDE")
        strHold = Replace(strHold, "OF E SIDE", "OF THE EAST SIDE")
        strHold = Replace(strHold, "OF E FACE", "OF THE EAST FACE")
        strHold = Replace(strHold, "OF E CORNER", "OF THE EAST CORNER")
        strHold = Replace(strHold, "OF EAST CORNER", "OF THE EAST CORNER")
        strHold = Replace(strHold, "AND W SIDE", "AND THE WEST SIDE")
        strHold = Replace(strHold, "OF W SIDE", "OF THE WEST SIDE")
        strHold = Replace(strHold, "OF W FACE", "OF THE WEST FACE")
        strHold = Replace(strHold, "OF W CORNER", "OF THE WEST CORNER")
        strHold = Replace(strHold, "OF WEST CORNER", "OF THE WEST CORNER")
        strHold = Replace(strHold, "ON LEFT", "ON THE LEFT")                       'V3.5.1.7
        strHold = Replace(strHold, " ON RIGHT", " ON THE RIGHT")                   'V3.5.3.5
        strHold = Replace(strHold, " WITH GROUND", " WITH THE GROUND")             'V3.9.1B.8
        strHold = Replace(strHold, " THAN GROUND", " THAN THE GROUND")             'V3.9.4.1
        strHold = Replace(strHold, "FROM JUNCTION", "FROM THE JUNCTION")           'V5.0.3.7
        strHold = Replace(strHold, "FROM INTERSECTION", "FROM THE INTERSECTION")   'V5.0.3.7
        'V2.0.0.1
        strHold = Replace(strHold, "COMPANY ROAD", "COUNTY ROAD")
        strHold = Replace(strHold, "COMPANY LINE", "COUNTY LINE")    'V2.0.2.7

        'V4.4.0
        strHold = Replace(strHold, " , ", ", ")

        ' A comma before AND is dropped, so A, B, AND C becomes A, B AND C.
        strHold = Replace(strHold, ", AND ", " AND ")

        'V5.0.9.0
        If Right(strHold, 2) = ".." Then strHold = Left(strHold, Len(strHold) - 1)

        ' strNewText is assigned only here, so after an error it keeps the caller's value.
        strNewText = strHold

        Exit Sub

ErrorHandler:

        ' The description of the failing statement's error becomes ErrMsg. Changes the pre-pass
        ' already made to strOrigText stay with the caller.
        ErrMsg = Err.Description

    End Sub

End Module
