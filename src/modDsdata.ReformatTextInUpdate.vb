Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.SqlServer.Server
Imports Microsoft.VisualBasic.FileIO
Imports System.Data.SqlClient
Partial Module modDsdata
	
	
	''' <summary>
	''' Rebuilds the description held in arrUpDtFile from intStartLn to intEndLn. Text slots sit at
	''' every second index, and each begins with the six-character prefix " TEXT=". Both bounds must
	''' be slot indices of the same parity, and arrUpDtFile must reach intEndLn. The slots are
	''' joined into one string, checked against fixed whole-text phrases, edited by a long ordered
	''' run of Replace calls, rewrapped, and written back into the same slots. This routine only
	''' ever sets blnChanged to True and never sets it back to False, so its value on entry carries
	''' through. strSubAgcy is always reset to "" and gets a code only for the submitted-by
	''' sentence. strTextStatus is set to "N" only when the text ends up empty or dropped; otherwise
	''' it keeps the value passed in.
	''' </summary>
	Public Sub ReformatTextInUpdate(ByRef arrUpDtFile() As String, ByVal intStartLn As Integer, ByVal intEndLn As Integer, ByRef blnChanged As Boolean, ByRef strSubAgcy As String, ByRef strTextStatus As String)
		
		' Records whether the joined text held the word STATION before any edit ran. It gates only
		' the three "THE MARK IS" paragraph markers further down. Words such as "THE STATION" that
		' the replacements insert later do not change it, because it is set once, before the
		' replacements start.
		Dim blnStation As Boolean
		' Receives the wrapped lines from FormatTextTo70Char. Its upper bound, together with
		' whether the last element is blank, later decides how many slots are rewritten and
		' whether surplus lines have to be packed into the last slot.
		Dim arrText() As String
		' i walks the text slots in steps of two, both when joining and when rewriting. j counts
		' the wrapped lines already written back. When the rewrite loop finishes, i sits one step
		' past intEndLn, and the overflow branch at the end relies on that.
		Dim i, j As Integer
		' Holds the first slot's text after the " TEXT=" prefix, minus one trailing period. It is
		' compared with the start of the second slot to spot a first sentence that is repeated or
		' cut short.
		Dim strKeepFirstSent As String
		' intNumTxtLn is the slot count of the range. The division yields a Double, and the result
		' is whole because both bounds have the same parity. Example: intStartLn 10 and intEndLn
		' 16 give 6 / 2 + 1 = 4 slots, at indices 10, 12, 14 and 16. intNewNumLn is the
		' wrapped-line count it is later compared with.
		Dim intNumTxtLn, intNewNumLn As Integer
		' The one working string. Every join, whole-text check and Replace below reads it and
		' writes it back, so each edit sees the text exactly as every earlier line left it.
		Dim strSaveSent As String
		Dim strLastChar As String
		
		' Gives arrText a single element, index 0, before the wrap call fills it.
		ReDim Preserve arrText(0)
		strKeepFirstSent = ""
		blnStation = False
		' Must start empty, because each slot's text is appended to it. The first-sentence check
		' may also reset it to empty partway through the join, which drops the first slot.
		strSaveSent = ""
		'==================================================
		'FIRST, GET THE TEXT STACKED UNBROKEN IN FIRST LINE
		'AND REMOVE ANY REPEATED FIRST SENTENCE OR PARTIAL
		'FIRST SENTENCE
		'
		'
		intNumTxtLn = ((intEndLn - intStartLn) / 2) + 1
		strLastChar = ""
		strSubAgcy = ""
		' Step 2 visits the text slots only. The lines between slots are never written by this
		' routine.
		For i = intStartLn To intEndLn Step 2
			' A slot holding only the prefix (trailing spaces are ignored by RTrim) adds no text.
			' It jumps straight to the break check, so blank slots can still produce paragraph
			' breaks.
			If RTrim(arrUpDtFile(i)) = " TEXT=" Then GoTo nxtUpdte
			' The comparison runs once, on the pass that visits the second slot. With intStartLn
			' 20 that is i = 22. If slot 22 is blank, the GoTo above skips it. If the look-ahead
			' from slot 20 consumes slot 22 as a blank, i never equals 22, and no comparison
			' happens at all.
			If i = intStartLn + 2 Then
				' Position 7 is the first character after the six-character " TEXT=" prefix.
				strKeepFirstSent = Mid(arrUpDtFile(intStartLn), 7)
				' Only the last character is tested, and the slot text is not trimmed first. A
				' first slot ending in "." followed by trailing spaces therefore keeps its period
				' and its spaces, and has to match the second slot with both included.
				If VB.Right(strKeepFirstSent, 1) = "." Then strKeepFirstSent = VB.Left(strKeepFirstSent, Len(strKeepFirstSent) - 1)
				' When the second slot begins with the whole first slot, the first slot is a
				' repeated or partial first sentence. Clearing strSaveSent discards it, and the
				' second slot is appended in its place just below. The trailing period was dropped
				' first, so a first slot "X." still matches a second slot that continues "X, AND
				' ...". If the first slot's text is empty, Left(..., 0) is "", so this test always
				' matches.
				If strKeepFirstSent = Left(Mid(arrUpDtFile(i), 7), Len(strKeepFirstSent)) Then
					' At this moment strSaveSent holds only the first slot's text and its join
					' spaces, so clearing it removes exactly that slot. Example: a first slot "100
					' FEET NORTH OF" and a second slot "100 FEET NORTH OF THE CHURCH" leave only
					' the second slot's text.
					strSaveSent = ""
					' Set here because text was dropped. The wrapped result could still come out
					' with the same line count as before, and the count test near the end would
					' then not raise the flag on its own.
					blnChanged = True
				End If
				' Second try, with the first two characters replaced by "AT". A first slot "IN THE
				' PARK" is compared as "AT THE PARK", so a second slot that restates it starting
				' with "AT" also replaces it. Mid(x, 3) drops exactly two characters whatever the
				' first word is.
				strKeepFirstSent = "AT" & Mid(strKeepFirstSent, 3)
				' Example: a first slot "IN THE PARK" is compared as "AT THE PARK". A first slot
				' of two characters or fewer becomes just "AT", so any second slot starting with
				' "AT" matches. Both tests can pass for the same pair. The second then repeats the
				' clearing, and since nothing was appended in between, the result is the same.
				If strKeepFirstSent = Left(Mid(arrUpDtFile(i), 7), Len(strKeepFirstSent)) Then
					strSaveSent = ""
					blnChanged = True
				End If
			End If
			' Join rule. A slot ending in a period is followed by two spaces, the sentence gap. A
			' slot ending in "-" is joined with no space, so a word or dash split across slots
			' comes back together. Any other slot gets one space. Example: "...ROAD." then "THE
			' MARK" gives "...ROAD.  THE MARK", and "CON-" then "CRETE" gives "CON-CRETE". The
			' test looks only at the last character, so an abbreviation or initial that ends a
			' slot, such as "P.O." or "U.S.", also gets two spaces. Many Replace calls below turn
			' those back into one.
			If VB.Right(Trim(arrUpDtFile(i)), 1) = "." Then
				' The slot text from position 7 is trimmed on both sides, so spaces at the start
				' of a slot never reach the joined string. The period test above trims the whole
				' slot, prefix included, so only real trailing spaces are ignored there.
				strSaveSent = strSaveSent & Trim(Mid(arrUpDtFile(i), 7)) & "  "
			ElseIf VB.Right(Trim(arrUpDtFile(i)), 1) <> "-" Then 
				' Example: "ALONG MAIN STREET" followed by "TO THE BRIDGE" joins as "ALONG MAIN
				' STREET TO THE BRIDGE ". The trailing space after the last slot is removed by the
				' Trim after the loop.
				strSaveSent = strSaveSent & Trim(Mid(arrUpDtFile(i), 7)) & " "
			Else
				' No space is appended after a slot ending in "-". The next slot's first word is
				' glued on directly, so a slot ending in "--" joins as "WORD--NEXT".
				strSaveSent = strSaveSent & Trim(Mid(arrUpDtFile(i), 7))
			End If
nxtUpdte: 
			' i < intEndLn keeps the look-ahead at i + 2 inside the range; on the last slot there
			' is nothing further to check.
			If i < intEndLn Then
				' Trim here also drops the leading space of the prefix, so the look-ahead compares
				' with "TEXT=" rather than " TEXT=". A next slot holding the prefix plus trailing
				' spaces therefore counts as blank.
				If Trim(arrUpDtFile(i + 2)) = "TEXT=" Then
					' RTrim takes off the spaces the join just appended, so no space sits before
					' the line feed. Chr(10) is the paragraph break carried through all the edits
					' below. Moving i past the blank slot consumes it, so it is not visited again
					' by the loop.
					strSaveSent = RTrim(strSaveSent) & Chr(10)
					' Trace of slots A, blank, blank, B. At A, the first blank adds one line feed
					' and is skipped. The loop then lands on the second blank, which adds no text,
					' and its look-ahead finds text in B. So two blanks give one line feed. With
					' three blanks, the second blank sees the third and adds a second line feed.
					i = i + 2
				End If
			End If
		Next i
		'=================================================
		'REMOVE ALL CHR(10) FROM END OF STRING
		Do While VB.Right(strSaveSent, 1) = Chr(10)
			' Strips the line feeds that blank slots at the end of the range leave behind, one at
			' a time, until the last character is text. Example: "...ROAD." followed by two line
			' feeds becomes "...ROAD.".
			strSaveSent = Left(strSaveSent, Len(strSaveSent) - 1)
		Loop 
		' VB Trim removes spaces only. The trailing join spaces go, but a line feed at the very
		' start stays in the text. That happens when the first two slots are both blank, because
		' the first slot's look-ahead appends a line feed to the still-empty string.
		strSaveSent = Trim(strSaveSent)
		'==================================================
		'IF THERE IS NO OTHER DESCRIPTION GET RID OF
		'TEXT AND IF THERE IS, ADJUST TEXT LINE NUMBERS
		'TO ALLOW FOR ADDITIONAL TEXT
		'
		'
		If strSaveSent = "RECOVERED IN GOOD CONDITION" Or strSaveSent = "RECOVERED IN GOOD CONDITION." Or strSaveSent = "GOOD." Or strSaveSent = "FOUND IN GOOD CONDITION." Then
			' Each of these texts must equal the whole joined and trimmed string. The same phrase
			' inside a longer description does not match, so "RECOVERED IN GOOD CONDITION.  SEE
			' NOTE." goes on to the edits. Only the first two accept the text with or without a
			' final period.
			strSaveSent = ""
			strTextStatus = "N"
			' Only the first slot of the range is emptied. The later slots keep their text, and
			' the rewrite at the end of the routine is inside the Else branch, so it does not run
			' here.
			arrUpDtFile(intStartLn) = ""
			blnChanged = True
		ElseIf strSaveSent = "THIS REPORT WAS SUBMITTED BY THE US POWER SQUADRONS." Then 
			' The agency code is the only value strSubAgcy receives in this routine. It is set
			' only when the whole text is exactly this one sentence, final period included.
			strSubAgcy = "USPSQD"
			strSaveSent = ""
			strTextStatus = "N"
			' As in the branch above, only the first slot is emptied, and the remaining slots of
			' the range are left as they were.
			arrUpDtFile(intStartLn) = ""
			blnChanged = True
		Else
			'==================================================
			'WE WILL LOOK THE STRING OVER AND REPLACE SOME
			'VALUES AND REMOVE OTHERS
			'
			'
			If InStr(strSaveSent, "STATION") > 0 Then blnStation = True
			' The text can be empty here when every slot in the range was blank. The status
			' becomes "N" and no period is added, but the replacements, the wrap and the rewrite
			' still run.
			If strSaveSent = "" Then
				strTextStatus = "N"
				GoTo ReIns012
			End If
			' Closes the final sentence with a period; a closing ".)" counts as already ended.
			' Example: "...EAST OF THE ROAD" becomes "...EAST OF THE ROAD.".
			If VB.Right(strSaveSent, 1) <> "." And VB.Right(strSaveSent, 2) <> ".)" Then
				' A period is added unless the text already ends in "." or ".)". A text ending in
				' "?" or "!" therefore also gets a period. Adding it before the edits gives the
				' final sentence the same closing period that the sentence-gap patterns below look
				' for inside the text.
				strSaveSent = strSaveSent & "."
			End If
' Both the normal path and the empty-text jump continue from this label. The edit just below runs
' for every text length.
ReIns012: 
			' Every Replace here and below passes CompareMethod.Binary, so a pattern matches only
			' exactly the same casing. This edit runs for every text length.
			strSaveSent = Replace(strSaveSent, " ADD-- ", " ", 1, -1, CompareMethod.Binary)
			' Example: intStartLn 10 and intEndLn 14 give three slots, so only the shorter list
			' after this block runs. 10 and 16 give four slots, and the long list runs first. The
			' count includes blank slots. It is not the length of the joined text, so a short text
			' spread over four mostly blank slots still gets every edit.
			If intNumTxtLn > 3 Then
				' Spelling corrections. Most need a space before the word, so a longer word ending
				' in the same letters is not touched.
				strSaveSent = Replace(strSaveSent, " DECRIBED", " DESCRIBED", 1, -1, CompareMethod.Binary)
				' Both surrounding spaces are required. A misspelling at the very start of the
				' text, or one followed by a comma or period, is left as is.
				strSaveSent = Replace(strSaveSent, " TEH ", " THE ", 1, -1, CompareMethod.Binary)
				' Only the leading space is required, so " THESTATIONS" also becomes " THE
				' STATIONS".
				strSaveSent = Replace(strSaveSent, " THESTATION", " THE STATION", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " STATIOON", " STATION", 1, -1, CompareMethod.Binary)
				' No trailing space is required, so plural and suffixed forms are corrected too.
				' Example: " STAIONS" becomes " STATIONS".
				strSaveSent = Replace(strSaveSent, " STAION", " STATION", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " EXCEOT ", " EXCEPT ", 1, -1, CompareMethod.Binary)
				' Needs spaces on both sides, so the misspelling is not corrected before
				' punctuation.
				strSaveSent = Replace(strSaveSent, " MAKR ", " MARK ", 1, -1, CompareMethod.Binary)
				' This pattern has no leading space, so it also matches inside a run-together
				' word. Example: "TOTHESTATON" becomes "TOTHE STATION".
				strSaveSent = Replace(strSaveSent, "THESTATON", "THE STATION", 1, -1, CompareMethod.Binary)
				' Rewrites the subject only after a gap of exactly two spaces. A one-space ". THE
				' MARK IS FLUSH" is not changed here. The later ". THE " widening gives it two
				' spaces only after this line has already run.
				strSaveSent = Replace(strSaveSent, ".  THE MARK IS FLUSH", ".  IT IS FLUSH", 1, -1, CompareMethod.Binary)
				' Same rewrite for the PROJECTS wording, again only after a two-space gap.
				strSaveSent = Replace(strSaveSent, ".  THE MARK PROJECTS", ".  IT PROJECTS", 1, -1, CompareMethod.Binary)
				' Example: "...ROAD.  THE MARK IS 2 FEET WEST" becomes "...ROAD.  IT IS 2 FEET
				' WEST". It runs after the FLUSH and PROJECTS lines, which give the same "IT"
				' subject for their own wording.
				strSaveSent = Replace(strSaveSent, ".  THE MARK IS ", ".  IT IS ", 1, -1, CompareMethod.Binary)
				' Dropping "NOTE-- " lets the TO REACH markers a few lines down match the same
				' sentence. Example: ".  NOTE-- TO REACH THE STATION" becomes ".  TO REACH THE
				' STATION" here, and ".$TO REACH THE STATION" below.
				strSaveSent = Replace(strSaveSent, "NOTE-- TO REACH", "TO REACH", 1, -1, CompareMethod.Binary)
				' The shortened wording starts with "TO REACH". When a period comes before it, the
				' markers below start a new paragraph there, just as for a sentence written that
				' way in the first place.
				strSaveSent = Replace(strSaveSent, "STATION IS REACHED AS FOLLOWS, FROM", "TO REACH FROM", 1, -1, CompareMethod.Binary)
				' The count argument 1 limits this to the first occurrence. It also matches inside
				' "THE STATION IS LOCATED ", which gives "THE THE STATION IS LOCATED ". The "THE
				' THE " line two below removes the doubled word, so it has to stay after this
				' line.
				strSaveSent = Replace(strSaveSent, "STATION IS LOCATED ", "THE STATION IS LOCATED ", 1, 1, CompareMethod.Binary)
				' Undoes the article that the line above inserts after "THIS INTERSECTION".
				' Example: "THIS INTERSECTION STATION IS LOCATED" becomes "THIS INTERSECTION THE
				' STATION IS LOCATED" above, and is restored here.
				strSaveSent = Replace(strSaveSent, "THIS INTERSECTION THE STATION", "THIS INTERSECTION STATION", 1, -1, CompareMethod.Binary)
				' Example: "THE THE STATION" becomes "THE STATION". Replace does not rescan its
				' own output, so a tripled "THE THE THE " comes out as "THE THE ".
				strSaveSent = Replace(strSaveSent, "THE THE ", "THE ", 1, -1, CompareMethod.Binary)
				' One pass shortens each run of three spaces by one. Replace does not rescan its
				' own output, so three spaces become two, but four become three. It runs before
				' the "TO REACH" markers so that a three-space gap after a period becomes one they
				' can match.
				strSaveSent = Replace(strSaveSent, "   ", "  ", 1, -1, CompareMethod.Binary)
				' "$" takes the place of the whole sentence gap and the period stays. ".  TO REACH
				' FROM" becomes ".$TO REACH FROM". Three lines cover gaps of no, one and two
				' spaces. A three-space gap was cut to two by the line just above.
				strSaveSent = Replace(strSaveSent, ".TO REACH ", ".$TO REACH ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ". TO REACH ", ".$TO REACH ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ".  TO REACH ", ".$TO REACH ", 1, -1, CompareMethod.Binary)
				' Adds the article but keeps a plain two-space gap. The ".  THE STATION IS " line
				' below then turns that into a "$" marker, so these two lines must stay ahead of
				' it. Example: ". STATION IS ON" becomes ".  THE STATION IS ON", then ".$THE
				' STATION IS ON".
				strSaveSent = Replace(strSaveSent, ". STATION IS ", ".  THE STATION IS ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ".  STATION IS ", ".  THE STATION IS ", 1, -1, CompareMethod.Binary)
				' The "STATION MARK IS" forms go straight to the marked, shorter "THE STATION IS".
				strSaveSent = Replace(strSaveSent, ".STATION MARK IS ", ".$THE STATION IS ", 1, -1, CompareMethod.Binary)
				' With MARK, the sentence is marked and shortened in one step, so it never passes
				' through the plain two-space form.
				strSaveSent = Replace(strSaveSent, ". STATION MARK IS ", ".$THE STATION IS ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ".  STATION MARK IS ", ".$THE STATION IS ", 1, -1, CompareMethod.Binary)
				' After these lines, every "THE STATION IS" sentence that follows a period is
				' marked, whatever its gap width. A sentence that starts the whole text has no
				' period before it, so it gets no marker.
				strSaveSent = Replace(strSaveSent, ".THE STATION IS ", ".$THE STATION IS ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ". THE STATION IS ", ".$THE STATION IS ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ".  THE STATION IS ", ".$THE STATION IS ", 1, -1, CompareMethod.Binary)
				' Sentences that already had the article lose MARK as well, so both spellings end
				' as ".$THE STATION IS ".
				strSaveSent = Replace(strSaveSent, ".THE STATION MARK IS ", ".$THE STATION IS ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ". THE STATION MARK IS ", ".$THE STATION IS ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ".  THE STATION MARK IS ", ".$THE STATION IS ", 1, -1, CompareMethod.Binary)
				' Only the two-space form after the period is handled for the surface and
				' underground mark.
				strSaveSent = Replace(strSaveSent, ".  SURFACE MARK IS ", ".$THE SURFACE MARK IS ", 1, -1, CompareMethod.Binary)
				' Unlike the surface-mark line above, this one keeps a plain two-space gap. The
				' underground-mark markers near the end of this block turn ".  THE UNDERGROUND
				' MARK IS " into a "$" form, so this sentence still starts a paragraph.
				strSaveSent = Replace(strSaveSent, ".  UNDERGROUND MARK IS ", ".  THE UNDERGROUND MARK IS ", 1, -1, CompareMethod.Binary)
				' Adds the article after a dash, e.g. "--STATION " becomes "--THE STATION ".
				strSaveSent = Replace(strSaveSent, "-STATION ", "-THE STATION ", 1, -1, CompareMethod.Binary)
				' Moves a NOTE about intervisibility into its own paragraph; "NOT INTERVISIBLE"
				' has its own entries because the shorter pattern does not match it.
				strSaveSent = Replace(strSaveSent, ". NOTE-THE STATION IS INTERVISIBLE ", ".$NOTE-THE STATION IS INTERVISIBLE ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ".  NOTE-THE STATION IS INTERVISIBLE ", ".$NOTE-THE STATION IS INTERVISIBLE ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ". NOTE-THE STATION IS NOT INTERVISIBLE ", ".$NOTE-THE STATION IS NOT INTERVISIBLE ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ".  NOTE-THE STATION IS NOT INTERVISIBLE ", ".$NOTE-THE STATION IS NOT INTERVISIBLE ", 1, -1, CompareMethod.Binary)
				' Runs after the paragraph markers and needs no period before it. It therefore
				' also rewrites "$THE STATION IS A CONCRETE POST" and the same words in
				' mid-sentence.
				strSaveSent = Replace(strSaveSent, "THE STATION IS A CONCRETE POST", "THE STATION IS SET IN A CONCRETE POST", 1, -1, CompareMethod.Binary)
				' The FOR MORE INFORMATION sentence also starts a paragraph.
				strSaveSent = Replace(strSaveSent, ". FOR MORE INFORMATION", ".$FOR MORE INFORMATION", 1, -1, CompareMethod.Binary)
				' Two-space form of the FOR MORE INFORMATION break. Without a period before it,
				' the sentence is not marked.
				strSaveSent = Replace(strSaveSent, ".  FOR MORE INFORMATION", ".$FOR MORE INFORMATION", 1, -1, CompareMethod.Binary)
				' This pattern needs no period before it, and its replacement starts with a space,
				' so it also applies mid-sentence.
				strSaveSent = Replace(strSaveSent, "THE MARK IS SET ", " IT IS SET ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ".  THE MARK IS STAMPED", ".  IT IS STAMPED", 1, -1, CompareMethod.Binary)
				' Drops the comma after STAMPED, so the stamping follows as one phrase.
				strSaveSent = Replace(strSaveSent, "DISK, STAMPED", "DISK STAMPED", 1, -1, CompareMethod.Binary)
				' Removes the comma after STAMPED for any word before it. The DISK line above
				' covers the case where the comma comes before STAMPED. Example: " STAMPED, ABC 1
				' " becomes " STAMPED ABC 1 ".
				strSaveSent = Replace(strSaveSent, " STAMPED, ", " STAMPED ", 1, -1, CompareMethod.Binary)
				' These markers run only when the joined text, as it was before any Replace,
				' contained no STATION at all. "THE STATION" phrases inserted above do not switch
				' them off.
				If Not blnStation Then
					' The no-space and one-space forms are handled here. The two-space ".  THE
					' MARK IS " wording was already rewritten to ".  IT IS " earlier in this
					' block.
					strSaveSent = Replace(strSaveSent, ".THE MARK IS ", ".$THE MARK IS ", 1, -1, CompareMethod.Binary)
					strSaveSent = Replace(strSaveSent, ". THE MARK IS ", ".$THE MARK IS ", 1, -1, CompareMethod.Binary)
					strSaveSent = Replace(strSaveSent, ".  THE MARK IS ", ".$THE MARK IS ", 1, -1, CompareMethod.Binary)
				End If
				' Must run before the general " ON RIGHT" line further down. If that line ran
				' first, this pattern could no longer match, and STATION would keep no article.
				strSaveSent = Replace(strSaveSent, " TO STATION ON RIGHT", " TO THE STATION ON THE RIGHT", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " TO STATION ON LEFT", " TO THE STATION ON THE LEFT", 1, -1, CompareMethod.Binary)
				' Example: ". MARK IS A DISK" becomes ".  THE MARK IS A DISK". These lines run
				' after the "$THE MARK IS" markers, so the sentences they create keep a plain gap.
				strSaveSent = Replace(strSaveSent, ". MARK IS ", ".  THE MARK IS ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ".  MARK IS ", ".  THE MARK IS ", 1, -1, CompareMethod.Binary)
				' Works on the output of the two lines above. "SET IN CONCRETE. MARK IS FLUSH"
				' becomes "SET IN CONCRETE.  THE MARK IS FLUSH" there, and "SET IN CONCRETE FLUSH"
				' here, which merges the two sentences.
				strSaveSent = Replace(strSaveSent, " SET IN CONCRETE.  THE MARK IS ", " SET IN CONCRETE ", 1, -1, CompareMethod.Binary)
				' Adds "NO." so that the REFERENCE MARK NO. n paragraph markers further down can
				' match. Digits 1 to 7 are covered, so "REFERENCE MARK 8 IS" stays as written.
				strSaveSent = Replace(strSaveSent, "REFERENCE MARK 1 IS ", "REFERENCE MARK NO. 1 IS ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "REFERENCE MARK 2 IS ", "REFERENCE MARK NO. 2 IS ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "REFERENCE MARK 3 IS ", "REFERENCE MARK NO. 3 IS ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "REFERENCE MARK 4 IS ", "REFERENCE MARK NO. 4 IS ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "REFERENCE MARK 5 IS ", "REFERENCE MARK NO. 5 IS ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "REFERENCE MARK 6 IS ", "REFERENCE MARK NO. 6 IS ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "REFERENCE MARK 7 IS ", "REFERENCE MARK NO. 7 IS ", 1, -1, CompareMethod.Binary)
				' Both spaces are required. "RM1" next to punctuation is left for the unbounded RM
				' lines near the end of the routine, which run for every text length.
				strSaveSent = Replace(strSaveSent, " RM1 ", " RM 1 ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " RM2 ", " RM 2 ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " RM3 ", " RM 3 ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " RM4 ", " RM 4 ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " RM5 ", " RM 5 ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " RM6 ", " RM 6 ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " RM7 ", " RM 7 ", 1, -1, CompareMethod.Binary)
				' Inserts a space between "NO." and the digit.
				strSaveSent = Replace(strSaveSent, " NO.1 ", " NO. 1 ", 1, -1, CompareMethod.Binary)
				' The " NO.n " lines need spaces on both sides, so "NO.2," before a comma is not
				' spaced here.
				strSaveSent = Replace(strSaveSent, " NO.2 ", " NO. 2 ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " NO.3 ", " NO. 3 ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " NO.4 ", " NO. 4 ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " NO.5 ", " NO. 5 ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " NO.6 ", " NO. 6 ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " NO.7 ", " NO. 7 ", 1, -1, CompareMethod.Binary)
				' Adds the missing period only when " IS " follows. "NO 1," and "NO 1 PROJECTS"
				' keep the bare form at this point, and later lines handle them.
				strSaveSent = Replace(strSaveSent, " NO 1 IS ", " NO. 1 IS ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " NO 2 IS ", " NO. 2 IS ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " NO 3 IS ", " NO. 3 IS ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " NO 4 IS ", " NO. 4 IS ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " NO 5 IS ", " NO. 5 IS ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " NO 6 IS ", " NO. 6 IS ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " NO 7 IS ", " NO. 7 IS ", 1, -1, CompareMethod.Binary)
				' Corrects this one misspelling. The OWNERSHIP rules near the end run for every
				' text length and see the corrected word.
				strSaveSent = Replace(strSaveSent, "OWNWERSHIP", "OWNERSHIP", 1, -1, CompareMethod.Binary)
				' Each double-space cleanup covers only the listed word pair; other double spaces
				' are left as they are.
				strSaveSent = Replace(strSaveSent, " A  ", " A ", 1, -1, CompareMethod.Binary)
				' No period is required or excluded, so a two-space sentence gap before TO also
				' shrinks to one. Example: "ROAD.  TO THE" becomes "ROAD. TO THE".
				strSaveSent = Replace(strSaveSent, "  TO ", " TO ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "TO  THE", "TO THE", 1, -1, CompareMethod.Binary)
				' No trailing space is required. Example: " ON LEFT SIDE" becomes " ON THE LEFT
				' SIDE". " ON THE LEFT" does not match, because THE sits between the words.
				strSaveSent = Replace(strSaveSent, " ON LEFT", " ON THE LEFT", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " ON RIGHT", " ON THE RIGHT", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "ON  HIGHWAY", "ON HIGHWAY", 1, -1, CompareMethod.Binary)
				' Collapses two spaces before POST wherever they occur, including a sentence gap
				' directly before that word.
				strSaveSent = Replace(strSaveSent, "  POST ", " POST ", 1, -1, CompareMethod.Binary)
				' Widens one space after a period to the two-space sentence gap, but only before
				' the listed sentence openers. Other words after ". " keep one space, and a gap
				' that already has two spaces is not touched.
				strSaveSent = Replace(strSaveSent, ". A ", ".  A ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ". ACCESS ", ".  ACCESS ", 1, -1, CompareMethod.Binary)
				' No trailing space is required, so any word starting with ALL after ". " is
				' widened too. Example: ". ALLEY" becomes ".  ALLEY".
				strSaveSent = Replace(strSaveSent, ". ALL", ".  ALL", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ". ALSO", ".  ALSO", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ". AN ", ".  AN ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ". AT ", ".  AT ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ". BEAR ", ".  BEAR ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ". DUE", ".  DUE", 1, -1, CompareMethod.Binary)
				' One-space sentence gaps before IT are widened. The comma-joined "IT IS" clause
				' on the next line becomes a new sentence with the same two-space gap.
				strSaveSent = Replace(strSaveSent, ". IT ", ".  IT ", 1, -1, CompareMethod.Binary)
				' Splits a comma-joined "IT IS" clause off as its own sentence.
				strSaveSent = Replace(strSaveSent, ", IT IS ", ".  IT IS ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ". GO ", ".  GO ", 1, -1, CompareMethod.Binary)
				' Widens one-space gaps before THE. The THE STATION sentences were already marked
				' with "$" above, so this line mostly affects other THE sentences.
				strSaveSent = Replace(strSaveSent, ". THE ", ".  THE ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ". THIS ", ".  THIS ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ". TO OBTAIN ", ".  TO OBTAIN ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ". FOLLOW ", ".  FOLLOW ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ". CONTACT ", ".  CONTACT ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ". DESCRIBED ", ".  DESCRIBED ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ". AIRPORT ", ".  AIRPORT ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ". CEMENTED ", ".  CEMENTED ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ". CONTINUE ", ".  CONTINUE ", 1, -1, CompareMethod.Binary)
				' Cuts a three-space gap before TURN to two.
				strSaveSent = Replace(strSaveSent, ".   TURN ", ".  TURN ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ". TURN ", ".  TURN ", 1, -1, CompareMethod.Binary)
				' Two spaces before FOR become one wherever they occur, including directly after a
				' period.
				strSaveSent = Replace(strSaveSent, "  FOR ", " FOR ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ". TAKE ", ".  TAKE ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ". CROSS ", ".  CROSS ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ". THERE ", ".  THERE ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ". LOCATED ", ".  LOCATED ", 1, -1, CompareMethod.Binary)
				' No trailing space is required, so ". NOTES" and ". NOTED" are widened too.
				strSaveSent = Replace(strSaveSent, ". NOTE", ".  NOTE", 1, -1, CompareMethod.Binary)
				' Runs after the widenings above. It cuts the two spaces that the join gives
				' "P.O." at the end of a slot back to one before BOX.
				strSaveSent = Replace(strSaveSent, "P.O.  BOX ", "P.O. BOX ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ". PACK ", ".  PACK ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ". PERMISSION ", ".  PERMISSION ", 1, -1, CompareMethod.Binary)
				' No trailing space is required, so ". PHONES" and similar words are widened too.
				strSaveSent = Replace(strSaveSent, ". PHONE", ".  PHONE", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ". PROCEED ", ".  PROCEED ", 1, -1, CompareMethod.Binary)
				' This form has no space at all after the period, so a sentence written hard
				' against the period gets the full gap.
				strSaveSent = Replace(strSaveSent, ".RECOVERED", ".  RECOVERED", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ". RECOVERED", ".  RECOVERED", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ". RECOVERY ", ".  RECOVERY ", 1, -1, CompareMethod.Binary)
				' Widens any word starting with REF, REFERENCE included. That creates the
				' two-space form which the REFERENCE MARK NO. n markers further down need for
				' their comma, PROJECTS and "(" variants.
				strSaveSent = Replace(strSaveSent, ". REF", ".  REF", 1, -1, CompareMethod.Binary)
				' Matches any word starting with SURF, such as SURFACE. This runs after the
				' SURFACE MARK marker line, so a sentence widened here keeps its gap and gets no
				' marker.
				strSaveSent = Replace(strSaveSent, ". SURF", ".  SURF", 1, -1, CompareMethod.Binary)
				' No leading boundary, so any word ending in THE followed by two spaces loses one
				' space, whether or not it stands before a sentence gap.
				strSaveSent = Replace(strSaveSent, "THE  ", "THE ", 1, -1, CompareMethod.Binary)
				' Repeats the ". THE " widening. Each call sees the text as every line before it
				' left it.
				strSaveSent = Replace(strSaveSent, ". THE ", ".  THE ", 1, -1, CompareMethod.Binary)
				' Example: "ROAD,  THEN" becomes "ROAD, THEN". Only the comma form is handled, so
				' a space before a comma is left as is.
				strSaveSent = Replace(strSaveSent, ",  ", ", ", 1, -1, CompareMethod.Binary)
				' Turns a comma-joined underground clause into its own sentence with a two-space
				' gap. The underground-mark markers near the end of this block can then start a
				' paragraph there.
				strSaveSent = Replace(strSaveSent, ", THE UNDERGROUND MARK", ".  THE UNDERGROUND MARK", 1, -1, CompareMethod.Binary)
				' Example: "U.  S.  HIGHWAY" becomes "U.S. HIGHWAY". This happens when "U." and
				' "S." each got the two-space gap after a period.
				strSaveSent = Replace(strSaveSent, "U.  S.  ", "U.S. ", 1, -1, CompareMethod.Binary)
				' Spells out JCT. only when OF follows, so the period is not left behind as a
				' sentence end.
				strSaveSent = Replace(strSaveSent, " JCT. OF", " JUNCTION OF", 1, -1, CompareMethod.Binary)
				' No trailing space is required, so any word starting with USERS after ". " is
				' widened.
				strSaveSent = Replace(strSaveSent, ". USERS", ".  USERS", 1, -1, CompareMethod.Binary)
				' "USHWY" becomes "US" wherever it appears, e.g. "USHWY 40" becomes "US 40".
				strSaveSent = Replace(strSaveSent, "USHWY", "US", 1, -1, CompareMethod.Binary)
				' Joins the two words everywhere, with no boundary on either side.
				strSaveSent = Replace(strSaveSent, "HEAD WALL", "HEADWALL", 1, -1, CompareMethod.Binary)
				' Compacts dashes after STAMPED and around "---" so the stamped text stays
				' attached to the word before it.
				strSaveSent = Replace(strSaveSent, " STAMPED -- ", " STAMPED---", 1, -1, CompareMethod.Binary)
				' Example: "STAMPED --- ABC" becomes "STAMPED---ABC". Only a triple dash with one
				' space on each side matches.
				strSaveSent = Replace(strSaveSent, " --- ", "---", 1, -1, CompareMethod.Binary)
				' Single space around the length units. The two-space FEET and FOOT forms below
				' collapse spacing on one side only.
				strSaveSent = Replace(strSaveSent, "  CENTIMETER", " CENTIMETER", 1, -1, CompareMethod.Binary)
				' Singular after the number 1; the space before "1" keeps "21 METERS" or "0.1
				' METERS" unchanged.
				strSaveSent = Replace(strSaveSent, " 1 METERS", " 1 METER", 1, -1, CompareMethod.Binary)
				' Removes a doubled space after METERS. The next line handles doubled spaces on
				' both sides in one pass.
				strSaveSent = Replace(strSaveSent, " METERS  ", " METERS ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "  METERS  ", " METERS ", 1, -1, CompareMethod.Binary)
				' The FEET and FOOT lines with two leading spaces run after these one-sided forms.
				' Each line collapses only the exact spacing it names.
				strSaveSent = Replace(strSaveSent, " FEET  ", " FEET ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " FOOT  ", " FOOT ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "  FEET  ", " FEET ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "  FOOT  ", " FOOT ", 1, -1, CompareMethod.Binary)
				' The two-space form comes first. The one-space pattern would otherwise match
				' inside it and leave " YARDS" followed by an extra space.
				strSaveSent = Replace(strSaveSent, " YDS.  ", " YARDS ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " YDS. ", " YARDS ", 1, -1, CompareMethod.Binary)
				' Collapses only this word pair. Other doubled spaces after IS are left alone.
				strSaveSent = Replace(strSaveSent, "IS  LOCATED", "IS LOCATED", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " WOODEN  ", " WOODEN ", 1, -1, CompareMethod.Binary)
				' No leading boundary, so any word ending in AND loses one of two following
				' spaces. Example: "LAND  " becomes "LAND ".
				strSaveSent = Replace(strSaveSent, "AND  ", "AND ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "  OF ", " OF ", 1, -1, CompareMethod.Binary)
				' No leading boundary, so "ROOF  " also becomes "ROOF ". The two lines before and
				' after apply the same rule to ON, FOR, FROM and TURN.
				strSaveSent = Replace(strSaveSent, "OF  ", "OF ", 1, -1, CompareMethod.Binary)
				' No leading boundary, so any word ending in ON is affected. Example: "JUNCTION
				' NEAR" becomes "JUNCTION NEAR". A period before the spaces prevents a match, so
				' "STATION.  " keeps its sentence gap.
				strSaveSent = Replace(strSaveSent, "ON  ", "ON ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "FOR  ", "FOR ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "FROM  ", "FROM ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "TURN  ", "TURN ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "MARK  DISK", "MARK DISK", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "ROAD  ", "ROAD ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "OBTAIN  ", "OBTAIN ", 1, -1, CompareMethod.Binary)
				' Changes the wording only when "LEVEL WITH THE" follows. A similar " ABOVE LEVEL
				' WITH " line near the end of the routine runs for every text length.
				strSaveSent = Replace(strSaveSent, "ABOVE LEVEL WITH THE", "ABOUT LEVEL WITH THE", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "CONCRETE  BASE", "CONCRETE BASE", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "AFTER  OBTAINING", "AFTER OBTAINING", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "LEFT  ON", "LEFT ON", 1, -1, CompareMethod.Binary)
				' The lines from here to the end of this group each collapse one fixed word pair
				' that the join or the source left with two spaces.
				strSaveSent = Replace(strSaveSent, "STATE  ROAD", "STATE ROAD", 1, -1, CompareMethod.Binary)
				' A fixed lookup from decimal feet to inch sizes, not a computed conversion. 1.0,
				' 2.0 and 3.0 give exactly 12, 24 and 36. But 0.6 gives 8 and 1.2 gives 15,
				' although 0.6 × 12 = 7.2 and 1.2 × 12 = 14.4. Entries must be added or changed
				' one at a time. The "-FOOT" forms apply wherever they appear.
				strSaveSent = Replace(strSaveSent, "0.6-FOOT", "8-INCH", 1, -1, CompareMethod.Binary)
				' Example: "A 1.5-FOOT CONCRETE POST" becomes "A 18-INCH CONCRETE POST". No
				' boundary comes before the number, so the pattern matches wherever these
				' characters appear.
				strSaveSent = Replace(strSaveSent, "1.0-FOOT", "12-INCH", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "1.2-FOOT", "15-INCH", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "1.5-FOOT", "18-INCH", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "1.8-FOOT", "21-INCH", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "2.0-FOOT", "24-INCH", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "2.4-FOOT", "28-INCH", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "2.5-FOOT", "30-INCH", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "3.0-FOOT", "36-INCH", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "3.2-FOOT", "38-INCH", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "3.5-FOOT", "42-INCH", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "4.0-FOOT", "48-INCH", 1, -1, CompareMethod.Binary)
				' The short "-FT" forms convert only when CONC follows.
				strSaveSent = Replace(strSaveSent, "0.6-FT CONC", "8-INCH CONC", 1, -1, CompareMethod.Binary)
				' Unlike the -FOOT lookup, these need " CONC" after the unit. "1.0-FT POST" is
				' therefore left in feet.
				strSaveSent = Replace(strSaveSent, "1.0-FT CONC", "12-INCH CONC", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "1.2-FT CONC", "15-INCH CONC", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "1.5-FT CONC", "18-INCH CONC", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "1.8-FT CONC", "21-INCH CONC", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "2.0-FT CONC", "24-INCH CONC", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "2.5-FT CONC", "30-INCH CONC", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "3.0-FT CONC", "36-INCH CONC", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "3.5-FT CONC", "42-INCH CONC", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "4.0-FT CONC", "48-INCH CONC", 1, -1, CompareMethod.Binary)
				' A fixed list of initials followed by a surname. The two-space gap left after
				' initials that ended a slot is cut to one. Each entry covers one exact name, so
				' other names keep the gap.
				strSaveSent = Replace(strSaveSent, " K.L.  DOE", " K.L. DOE", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " M.N.  ROE", " M.N. ROE", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " P.Q.  POE", " P.Q. POE", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " R.S.  POE", " R.S. POE", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " R.S.  MOE", " R.S. MOE", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " T.U.  LOWE", " T.U. LOWE", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " V.W.  BANE", " V.W. BANE", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " X.Y.  CADE", " X.Y. CADE", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " X.Y.  DALE", " X.Y. DALE", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " A.B.  EARL", " A.B. EARL", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " C.  FENN", " C. FENN", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " D.E.  GRAY", " D.E. GRAY", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " F.G.  HART", " F.G. HART", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " H.J.  IVES", " H.J. IVES", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " K.M.  JUDD", " K.M. JUDD", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " N.P.  KENT", " N.P. KENT", 1, -1, CompareMethod.Binary)
				' The last two entries of the name list insert a missing space after the initials,
				' instead of removing an extra one.
				strSaveSent = Replace(strSaveSent, " Q.R.LARK", " Q.R. LARK", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " S.T.MOSS", " S.T. MOSS", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "AS  DESCRIBED", "AS DESCRIBED", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "LEFT  NEAR", "LEFT NEAR", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "AND  STATE", "AND STATE", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "BAPTIST  CHURCH", "BAPTIST CHURCH", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "BRICK  HOUSEE", "BRICK HOUSE", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "THE  CENTER", "THE CENTER", 1, -1, CompareMethod.Binary)
				' No boundary before PHONE, so any word ending in PHONE, such as TELEPHONE, also
				' loses one of two following spaces.
				strSaveSent = Replace(strSaveSent, "PHONE  ", "PHONE ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "POWER  POLE", "POWER POLE", 1, -1, CompareMethod.Binary)
				' Two spaces before FEET become one whatever follows. This catches the cases the
				' bounded FEET lines above left, such as FEET before a comma.
				strSaveSent = Replace(strSaveSent, "  FEET", " FEET", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "CORNER  OF", "CORNER OF", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "CONTINUE  ON", "CONTINUE ON", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "RIGHT  AND", "RIGHT AND", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "STATE  HIGHWAY", "STATE HIGHWAY", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "FIRE  HYDRANT", "FIRE HYDRANT", 1, -1, CompareMethod.Binary)
				' Any word ending in DRIVEWAY loses one of two following spaces, including one
				' before a sentence.
				strSaveSent = Replace(strSaveSent, "DRIVEWAY  ", "DRIVEWAY ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "IS  MISSING", "IS MISSING", 1, -1, CompareMethod.Binary)
				' Joins "CENTER LINE" before the C/L forms below are spelled out to the same word.
				strSaveSent = Replace(strSaveSent, "CENTER LINE", "CENTERLINE", 1, -1, CompareMethod.Binary)
				' "CENTER LINE" has already been joined above, so both this form and the one with
				' THE end as "OF THE CENTERLINE OF".
				strSaveSent = Replace(strSaveSent, " OF C/L OF ", " OF THE CENTERLINE OF ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " OF THE C/L OF ", " OF THE CENTERLINE OF ", 1, -1, CompareMethod.Binary)
				' Hyphenated intermediate points such as "N-NE" are spelled out first. The spaced
				' forms that follow join "NORTH NORTHEAST" and the like with a hyphen, so both
				' spellings end as "NORTH-NORTHEAST".
				strSaveSent = Replace(strSaveSent, "N-NE", "NORTH-NORTHEAST", 1, -1, CompareMethod.Binary)
				' These replace anywhere in the text, with no boundary on either side. A
				' hyphenated pair such as "E-NE" is therefore expanded even when it is glued to
				' other letters.
				strSaveSent = Replace(strSaveSent, "E-NE", "EAST-NORTHEAST", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "E-SE", "EAST-SOUTHEAST", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "S-SE", "SOUTH-SOUTHEAST", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "S-SW", "SOUTH-SOUTHWEST", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "W-SW", "WEST-SOUTHWEST", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "W-NW", "WEST-NORTHWEST", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "N-NW", "NORTH-NORTHWEST", 1, -1, CompareMethod.Binary)
				' Single-letter and two-letter compass abbreviations are expanded only next to a
				' context word: after TO THE, CONTINUE, HEAD, PROCEED, MILES, THENCE, GOING, TURN,
				' THE or GO, or before a feature noun, OF or FROM. A lone letter elsewhere, such
				' as an initial, is left as it is.
				strSaveSent = Replace(strSaveSent, "TO THE N ", "TO THE NORTH ", 1, -1, CompareMethod.Binary)
				' The trailing space is required, so "TO THE N." with a period stays abbreviated.
				strSaveSent = Replace(strSaveSent, "TO THE E ", "TO THE EAST ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "TO THE S ", "TO THE SOUTH ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "TO THE W ", "TO THE WEST ", 1, -1, CompareMethod.Binary)
				' Joins the spelled-out intermediate points with a hyphen whether they are
				' separated by two spaces or by one.
				strSaveSent = Replace(strSaveSent, "NORTH  NORTHEAST", "NORTH-NORTHEAST", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "NORTH  NORTHWEST", "NORTH-NORTHWEST", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "EAST  SOUTHEAST", "EAST-SOUTHEAST", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "EAST  NORTHEAST", "EAST-NORTHEAST", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "WEST  SOUTHWEST", "WEST-SOUTHWEST", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "WEST  NORTHWEST", "WEST-NORTHWEST", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "SOUTH  SOUTHWEST", "SOUTH-SOUTHWEST", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "SOUTH  SOUTHEAST", "SOUTH-SOUTHEAST", 1, -1, CompareMethod.Binary)
				' The one-space forms follow the two-space forms, and each pair gives the same
				' hyphenated spelling.
				strSaveSent = Replace(strSaveSent, "NORTH NORTHEAST", "NORTH-NORTHEAST", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "NORTH NORTHWEST", "NORTH-NORTHWEST", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "EAST SOUTHEAST", "EAST-SOUTHEAST", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "EAST NORTHEAST", "EAST-NORTHEAST", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "WEST SOUTHWEST", "WEST-SOUTHWEST", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "WEST NORTHWEST", "WEST-NORTHWEST", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "SOUTH SOUTHWEST", "SOUTH-SOUTHWEST", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "SOUTH SOUTHEAST", "SOUTH-SOUTHEAST", 1, -1, CompareMethod.Binary)
				' These collapse fixed word pairs only. They sit here in the list, but the
				' direction lines around them do not depend on them.
				strSaveSent = Replace(strSaveSent, "MUNICIPAL  BUILDING", "MUNICIPAL BUILDING", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "GRAVEL  DRIVEWAY", "GRAVEL DRIVEWAY", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "PARKING  LOT", "PARKING LOT", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " JUST E OF ", " JUST EAST OF ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " LOCATED N OF ", " LOCATED NORTH OF ", 1, -1, CompareMethod.Binary)
				' Each verb gets all eight points. The trailing space is required, so "CONTINUE
				' N." with a period or "CONTINUE N," with a comma is left abbreviated.
				strSaveSent = Replace(strSaveSent, "CONTINUE N ", "CONTINUE NORTH ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "CONTINUE NE ", "CONTINUE NORTHEAST ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "CONTINUE E ", "CONTINUE EAST ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "CONTINUE SE ", "CONTINUE SOUTHEAST ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "CONTINUE S ", "CONTINUE SOUTH ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "CONTINUE SW ", "CONTINUE SOUTHWEST ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "CONTINUE W ", "CONTINUE WEST ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "CONTINUE NW ", "CONTINUE NORTHWEST ", 1, -1, CompareMethod.Binary)
				' No leading boundary before HEAD, so "AHEAD N " also becomes "AHEAD NORTH ".
				strSaveSent = Replace(strSaveSent, "HEAD N ", "HEAD NORTH ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "HEAD NE ", "HEAD NORTHEAST ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "HEAD E ", "HEAD EAST ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "HEAD SE ", "HEAD SOUTHEAST ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "HEAD S ", "HEAD SOUTH ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "HEAD SW ", "HEAD SOUTHWEST ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "HEAD W ", "HEAD WEST ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "HEAD NW ", "HEAD NORTHWEST ", 1, -1, CompareMethod.Binary)
				' Same eight points after PROCEED. Only the trailing space is required.
				strSaveSent = Replace(strSaveSent, "PROCEED N ", "PROCEED NORTH ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "PROCEED NE ", "PROCEED NORTHEAST ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "PROCEED E ", "PROCEED EAST ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "PROCEED SE ", "PROCEED SOUTHEAST ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "PROCEED S ", "PROCEED SOUTH ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "PROCEED SW ", "PROCEED SOUTHWEST ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "PROCEED W ", "PROCEED WEST ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "PROCEED NW ", "PROCEED NORTHWEST ", 1, -1, CompareMethod.Binary)
				' Needs a space before MILES, so a number written against the unit, such as
				' "2MILES N ", is not matched.
				strSaveSent = Replace(strSaveSent, " MILES N ", " MILES NORTH ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " MILES NE ", " MILES NORTHEAST ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " MILES E ", " MILES EAST ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " MILES SE ", " MILES SOUTHEAST ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " MILES S ", " MILES SOUTH ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " MILES SW ", " MILES SOUTHWEST ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " MILES W ", " MILES WEST ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " MILES NW ", " MILES NORTHWEST ", 1, -1, CompareMethod.Binary)
				' Same eight points after THENCE.
				strSaveSent = Replace(strSaveSent, "THENCE N ", "THENCE NORTH ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "THENCE NE ", "THENCE NORTHEAST ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "THENCE E ", "THENCE EAST ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "THENCE SE ", "THENCE SOUTHEAST ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "THENCE S ", "THENCE SOUTH ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "THENCE SW ", "THENCE SOUTHWEST ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "THENCE W ", "THENCE WEST ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "THENCE NW ", "THENCE NORTHWEST ", 1, -1, CompareMethod.Binary)
				' One block per feature noun (CORNER, BLUFF, CURB and so on), eight points each.
				' Without a trailing space, the noun may be followed by anything.
				strSaveSent = Replace(strSaveSent, " N CORNER", " NORTH CORNER", 1, -1, CompareMethod.Binary)
				' The leading space keeps " E CORNER" from matching inside " NE CORNER", so the
				' order of the lines within each eight-point block does not change the result.
				strSaveSent = Replace(strSaveSent, " NE CORNER", " NORTHEAST CORNER", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " E CORNER", " EAST CORNER", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " SE CORNER", " SOUTHEAST CORNER", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " S CORNER", " SOUTH CORNER", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " SW CORNER", " SOUTHWEST CORNER", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " W CORNER", " WEST CORNER", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " NW CORNER", " NORTHWEST CORNER", 1, -1, CompareMethod.Binary)
				' No leading boundary, so any word ending in GOING, such as ONGOING, is treated
				' the same.
				strSaveSent = Replace(strSaveSent, "GOING N ", "GOING NORTH ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "GOING NE ", "GOING NORTHEAST ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "GOING E ", "GOING EAST ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "GOING SE ", "GOING SOUTHEAST ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "GOING S ", "GOING SOUTH ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "GOING SW ", "GOING SOUTHWEST ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "GOING W ", "GOING WEST ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "GOING NW ", "GOING NORTHWEST ", 1, -1, CompareMethod.Binary)
				' No leading boundary, so "RETURN N " also becomes "RETURN NORTH ".
				strSaveSent = Replace(strSaveSent, "TURN N ", "TURN NORTH ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "TURN NE ", "TURN NORTHEAST ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "TURN E ", "TURN EAST ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "TURN SE ", "TURN SOUTHEAST ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "TURN S ", "TURN SOUTH ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "TURN SW ", "TURN SOUTHWEST ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "TURN W ", "TURN WEST ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "TURN NW ", "TURN NORTHWEST ", 1, -1, CompareMethod.Binary)
				' From here on, each block expands a direction before one feature noun, using the
				' same eight points and the same leading-space rule.
				strSaveSent = Replace(strSaveSent, " N BLUFF", " NORTH BLUFF", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " NE BLUFF", " NORTHEAST BLUFF", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " E BLUFF", " EAST BLUFF", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " SE BLUFF", " SOUTHEAST BLUFF", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " S BLUFF", " SOUTH BLUFF", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " SW BLUFF", " SOUTHWEST BLUFF", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " W BLUFF", " WEST BLUFF", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " NW BLUFF", " NORTHWEST BLUFF", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " N CURB", " NORTH CURB", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " NE CURB", " NORTHEAST CURB", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " E CURB", " EAST CURB", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " SE CURB", " SOUTHEAST CURB", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " S CURB", " SOUTH CURB", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " SW CURB", " SOUTHWEST CURB", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " W CURB", " WEST CURB", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " NW CURB", " NORTHWEST CURB", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " N EDGE", " NORTH EDGE", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " NE EDGE", " NORTHEAST EDGE", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " E EDGE", " EAST EDGE", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " SE EDGE", " SOUTHEAST EDGE", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " S EDGE", " SOUTH EDGE", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " SW EDGE", " SOUTHWEST EDGE", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " W EDGE", " WEST EDGE", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " NW EDGE", " NORTHWEST EDGE", 1, -1, CompareMethod.Binary)
				' No trailing boundary after END, so " N ENDS" also becomes " NORTH ENDS".
				strSaveSent = Replace(strSaveSent, " N END", " NORTH END", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " NE END", " NORTHEAST END", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " E END", " EAST END", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " SE END", " SOUTHEAST END", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " S END", " SOUTH END", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " SW END", " SOUTHWEST END", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " W END", " WEST END", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " NW END", " NORTHWEST END", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " N FACE", " NORTH FACE", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " NE FACE", " NORTHEAST FACE", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " E FACE", " EAST FACE", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " SE FACE", " SOUTHEAST FACE", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " S FACE", " SOUTH FACE", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " SW FACE", " SOUTHWEST FACE", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " W FACE", " WEST FACE", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " NW FACE", " NORTHWEST FACE", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " N LEG", " NORTH LEG", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " NE LEG", " NORTHEAST LEG", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " E LEG", " EAST LEG", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " SE LEG", " SOUTHEAST LEG", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " S LEG", " SOUTH LEG", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " SW LEG", " SOUTHWEST LEG", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " W LEG", " WEST LEG", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " NW LEG", " NORTHWEST LEG", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " N POINT", " NORTH POINT", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " NE POINT", " NORTHEAST POINT", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " E POINT", " EAST POINT", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " SE POINT", " SOUTHEAST POINT", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " S POINT", " SOUTH POINT", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " SW POINT", " SOUTHWEST POINT", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " W POINT", " WEST POINT", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " NW POINT", " NORTHWEST POINT", 1, -1, CompareMethod.Binary)
				' No trailing boundary, so " N QUADRANT" also becomes " NORTH QUADRANT".
				strSaveSent = Replace(strSaveSent, " N QUAD", " NORTH QUAD", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " NE QUAD", " NORTHEAST QUAD", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " E QUAD", " EAST QUAD", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " SE QUAD", " SOUTHEAST QUAD", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " S QUAD", " SOUTH QUAD", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " SW QUAD", " SOUTHWEST QUAD", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " W QUAD", " WEST QUAD", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " NW QUAD", " NORTHWEST QUAD", 1, -1, CompareMethod.Binary)
				' No trailing boundary, so " E RAILROAD" also becomes " EAST RAILROAD".
				strSaveSent = Replace(strSaveSent, " N RAIL", " NORTH RAIL", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " NE RAIL", " NORTHEAST RAIL", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " E RAIL", " EAST RAIL", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " SE RAIL", " SOUTHEAST RAIL", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " S RAIL", " SOUTH RAIL", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " SW RAIL", " SOUTHWEST RAIL", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " W RAIL", " WEST RAIL", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " NW RAIL", " NORTHWEST RAIL", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " N RETAINING", " NORTH RETAINING", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " NE RETAINING", " NORTHEAST RETAINING", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " E RETAINING", " EAST RETAINING", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " SE RETAINING", " SOUTHEAST RETAINING", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " S RETAINING", " SOUTH RETAINING", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " SW RETAINING", " SOUTHWEST RETAINING", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " W RETAINING", " WEST RETAINING", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " NW RETAINING", " NORTHWEST RETAINING", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " N RIM", " NORTH RIM", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " NE RIM", " NORTHEAST RIM", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " E RIM", " EAST RIM", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " SE RIM", " SOUTHEAST RIM", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " S RIM", " SOUTH RIM", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " SW RIM", " SOUTHWEST RIM", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " W RIM", " WEST RIM", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " NW RIM", " NORTHWEST RIM", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " N SECTION", " NORTH SECTION", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " NE SECTION", " NORTHEAST SECTION", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " E SECTION", " EAST SECTION", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " SE SECTION", " SOUTHEAST SECTION", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " S SECTION", " SOUTH SECTION", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " SW SECTION", " SOUTHWEST SECTION", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " W SECTION", " WEST SECTION", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " NW SECTION", " NORTHWEST SECTION", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " N SHOULDER", " NORTH SHOULDER", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " NE SHOULDER", " NORTHEAST SHOULDER", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " E SHOULDER", " EAST SHOULDER", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " SE SHOULDER", " SOUTHEAST SHOULDER", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " S SHOULDER", " SOUTH SHOULDER", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " SW SHOULDER", " SOUTHWEST SHOULDER", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " W SHOULDER", " WEST SHOULDER", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " NW SHOULDER", " NORTHWEST SHOULDER", 1, -1, CompareMethod.Binary)
				' No trailing boundary, so " E SIDEWALK" also becomes " EAST SIDEWALK".
				strSaveSent = Replace(strSaveSent, " N SIDE", " NORTH SIDE", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " NE SIDE", " NORTHEAST SIDE", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " E SIDE", " EAST SIDE", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " SE SIDE", " SOUTHEAST SIDE", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " S SIDE", " SOUTH SIDE", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " SW SIDE", " SOUTHWEST SIDE", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " W SIDE", " WEST SIDE", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " NW SIDE", " NORTHWEST SIDE", 1, -1, CompareMethod.Binary)
				' Three-letter points such as "NNE", and hyphenated ones such as "N-NE", are
				' covered too, each only when " OF " follows.
				strSaveSent = Replace(strSaveSent, " N OF ", " NORTH OF ", 1, -1, CompareMethod.Binary)
				' The three-letter points sit next to the hyphenated ones in the list. Both
				' spellings give the same hyphenated full name.
				strSaveSent = Replace(strSaveSent, " NNE OF ", " NORTH-NORTHEAST OF ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " N-NE OF ", " NORTH-NORTHEAST OF ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " NE OF ", " NORTHEAST OF ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " ENE OF ", " EAST-NORTHEAST OF ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " E-NE OF ", " EAST-NORTHEAST OF ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " E OF ", " EAST OF ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " ESE OF ", " EAST-SOUTHEAST OF ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " E-SE OF ", " EAST-SOUTHEAST OF ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " SE OF ", " SOUTHEAST OF ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " SSE OF ", " SOUTH-SOUTHEAST OF ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " S-SE OF ", " SOUTH-SOUTHEAST OF ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " S OF ", " SOUTH OF ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " SSW OF ", " SOUTH-SOUTHWEST OF ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " S-SW OF ", " SOUTH-SOUTHWEST OF ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " SW OF ", " SOUTHWEST OF ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " WSW OF ", " WEST-SOUTHWEST OF ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " W-SW OF ", " WEST-SOUTHWEST OF ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " W OF ", " WEST OF ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " WNW OF ", " WEST-NORTHWEST OF ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " W-NW OF ", " WEST-NORTHWEST OF ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " NW OF ", " NORTHWEST OF ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " NNW OF ", " NORTH-NORTHWEST OF ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " N-NW OF ", " NORTH-NORTHWEST OF ", 1, -1, CompareMethod.Binary)
				' Forms with a period are spelled out before the period could read as a sentence
				' end; these too need " OF " after them.
				strSaveSent = Replace(strSaveSent, " N. OF ", " NORTH OF ", 1, -1, CompareMethod.Binary)
				' Example: "50 FEET NE. OF THE ROAD" becomes "50 FEET NORTHEAST OF THE ROAD". The
				' period is dropped with the abbreviation, so it can no longer be taken for a
				' sentence end.
				strSaveSent = Replace(strSaveSent, " NNE. OF ", " NORTH-NORTHEAST OF ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " NE. OF ", " NORTHEAST OF ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " ENE. OF ", " EAST-NORTHEAST OF ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " E. OF ", " EAST OF ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " ESE. OF ", " EAST-SOUTHEAST OF ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " SE. OF ", " SOUTHEAST OF ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " SSE. OF ", " SOUTH-SOUTHEAST OF ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " S. OF ", " SOUTH OF ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " SSW. OF ", " SOUTH-SOUTHWEST OF ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " SW. OF ", " SOUTHWEST OF ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " WSW. OF ", " WEST-SOUTHWEST OF ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " W. OF ", " WEST OF ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " WNW. OF ", " WEST-NORTHWEST OF ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " NW. OF ", " NORTHWEST OF ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " NNW. OF ", " NORTH-NORTHWEST OF ", 1, -1, CompareMethod.Binary)
				' Same set as the OF forms, followed by FROM.
				strSaveSent = Replace(strSaveSent, " N FROM ", " NORTH FROM ", 1, -1, CompareMethod.Binary)
				' Example: "200 FEET SW FROM THE CORNER" becomes "200 FEET SOUTHWEST FROM THE
				' CORNER". Spaces are required on both sides of the abbreviation.
				strSaveSent = Replace(strSaveSent, " NNE FROM ", " NORTH-NORTHEAST FROM ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " NE FROM ", " NORTHEAST FROM ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " ENE FROM ", " EAST-NORTHEAST FROM ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " E FROM ", " EAST FROM ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " ESE FROM ", " EAST-SOUTHEAST FROM ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " SE FROM ", " SOUTHEAST FROM ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " SSE FROM ", " SOUTH-SOUTHEAST FROM ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " S FROM ", " SOUTH FROM ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " SSW FROM ", " SOUTH-SOUTHWEST FROM ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " SW FROM ", " SOUTHWEST FROM ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " WSW FROM ", " WEST-SOUTHWEST FROM ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " W FROM ", " WEST FROM ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " WNW FROM ", " WEST-NORTHWEST FROM ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " NW FROM ", " NORTHWEST FROM ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " NNW FROM ", " NORTH-NORTHWEST FROM ", 1, -1, CompareMethod.Binary)
				' The FENCE, GATE and SLOPE blocks follow the same eight-point, leading-space rule
				' as the feature nouns above.
				strSaveSent = Replace(strSaveSent, " N FENCE", " NORTH FENCE", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " NE FENCE", " NORTHEAST FENCE", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " E FENCE", " EAST FENCE", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " SE FENCE", " SOUTHEAST FENCE", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " S FENCE", " SOUTH FENCE", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " SW FENCE", " SOUTHWEST FENCE", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " W FENCE", " WEST FENCE", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " NW FENCE", " NORTHWEST FENCE", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " N GATE", " NORTH GATE", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " NE GATE", " NORTHEAST GATE", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " E GATE", " EAST GATE", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " SE GATE", " SOUTHEAST GATE", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " S GATE", " SOUTH GATE", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " SW GATE", " SOUTHWEST GATE", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " W GATE", " WEST GATE", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " NW GATE", " NORTHWEST GATE", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " N SLOPE", " NORTH SLOPE", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " NE SLOPE", " NORTHEAST SLOPE", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " E SLOPE", " EAST SLOPE", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " SE SLOPE", " SOUTHEAST SLOPE", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " S SLOPE", " SOUTH SLOPE", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " SW SLOPE", " SOUTHWEST SLOPE", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " W SLOPE", " WEST SLOPE", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " NW SLOPE", " NORTHWEST SLOPE", 1, -1, CompareMethod.Binary)
				' No leading boundary before THE, so any word ending in THE, such as BATHE, can
				' trigger it. Example: "THE N LINE OF" becomes "THE NORTH LINE OF". "TO THE N "
				' was already handled above with the same result.
				strSaveSent = Replace(strSaveSent, "THE N ", "THE NORTH ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "THE NE ", "THE NORTHEAST ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "THE E ", "THE EAST ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "THE SE ", "THE SOUTHEAST ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "THE S ", "THE SOUTH ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "THE SW ", "THE SOUTHWEST ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "THE W ", "THE WEST ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "THE NW ", "THE NORTHWEST ", 1, -1, CompareMethod.Binary)
				' Both spaces are required, so " GO N " does not match " GO N. ON ", which the
				' lines further down handle.
				strSaveSent = Replace(strSaveSent, " GO N ", " GO NORTH ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " GO NE ", " GO NORTHEAST ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " GO E ", " GO EAST ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " GO SE ", " GO SOUTHEAST ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " GO S ", " GO SOUTH ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " GO SW ", " GO SOUTHWEST ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " GO W ", " GO WEST ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " GO NW ", " GO NORTHWEST ", 1, -1, CompareMethod.Binary)
				' The period forms need " ON " after them; the plain forms need " FOR ".
				strSaveSent = Replace(strSaveSent, " DRIVE N. ON ", " DRIVE NORTH ON ", 1, -1, CompareMethod.Binary)
				' Example: " DRIVE NE. ON MAIN" becomes " DRIVE NORTHEAST ON MAIN". The period
				' forms need " ON " after them, and the plain forms below need " FOR ".
				strSaveSent = Replace(strSaveSent, " DRIVE NE. ON ", " DRIVE NORTHEAST ON ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " DRIVE E. ON ", " DRIVE EAST ON ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " DRIVE SE. ON ", " DRIVE SOUTHEAST ON ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " DRIVE S. ON ", " DRIVE SOUTH ON ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " DRIVE SW. ON ", " DRIVE SOUTHWEST ON ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " DRIVE W. ON ", " DRIVE WEST ON ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " DRIVE NW. ON ", " DRIVE NORTHWEST ON ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " DRIVE N FOR ", " DRIVE NORTH FOR ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " DRIVE NE FOR ", " DRIVE NORTHEAST FOR ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " DRIVE E FOR ", " DRIVE EAST FOR ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " DRIVE SE FOR ", " DRIVE SOUTHEAST FOR ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " DRIVE S FOR ", " DRIVE SOUTH FOR ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " DRIVE SW FOR ", " DRIVE SOUTHWEST FOR ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " DRIVE W FOR ", " DRIVE WEST FOR ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " DRIVE NW FOR ", " DRIVE NORTHWEST FOR ", 1, -1, CompareMethod.Binary)
				' The GO period forms need " ON " after them as well, so " GO N. FOR " is left as
				' written.
				strSaveSent = Replace(strSaveSent, " GO N. ON ", " GO NORTH ON ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " GO NE. ON ", " GO NORTHEAST ON ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " GO E. ON ", " GO EAST ON ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " GO SE. ON ", " GO SOUTHEAST ON ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " GO S. ON ", " GO SOUTH ON ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " GO SW. ON ", " GO SOUTHWEST ON ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " GO W. ON ", " GO WEST ON ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " GO NW. ON ", " GO NORTHWEST ON ", 1, -1, CompareMethod.Binary)
				' "N-S" and "E-W" are spelled out only after the listed words.
				strSaveSent = Replace(strSaveSent, " A N-S ", " A NORTH-SOUTH ", 1, -1, CompareMethod.Binary)
				' Needs spaces on both sides, so "N-S," before a comma is left as written.
				strSaveSent = Replace(strSaveSent, " IN N-S ", " IN NORTH-SOUTH ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " AN E-W ", " AN EAST-WEST ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " IN E-W ", " IN EAST-WEST ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " THE N-S ", " THE NORTH-SOUTH ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " THE E-W ", " THE EAST-WEST ", 1, -1, CompareMethod.Binary)
				' Splits run-together words. The MILE and FEET-ABOVE/BELOW forms need a space on
				' both sides; the FEET-plus-direction forms only before.
				strSaveSent = Replace(strSaveSent, " MILETO ", " MILE TO ", 1, -1, CompareMethod.Binary)
				' Spaces are required on both sides, so a run-together form at the end of a
				' sentence is not split.
				strSaveSent = Replace(strSaveSent, " MILESTO ", " MILES TO ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " FEETABOVE ", " FEET ABOVE ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " FEETBELOW ", " FEET BELOW ", 1, -1, CompareMethod.Binary)
				' No trailing boundary, so " FEETNORTHEAST" also becomes " FEET NORTHEAST".
				strSaveSent = Replace(strSaveSent, " FEETNORTH", " FEET NORTH", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " FEETEAST", " FEET EAST", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " FEETSOUTH", " FEET SOUTH", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " FEETWEST", " FEET WEST", 1, -1, CompareMethod.Binary)
				' No trailing boundary, so any following word that starts with NORTH or SOUTH is
				' hyphenated to the direction before it. A street name such as " WEST NORTH
				' STREET" becomes " WEST-NORTH STREET".
				strSaveSent = Replace(strSaveSent, " WEST NORTH", " WEST-NORTH", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " EAST NORTH", " EAST-NORTH", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " WEST SOUTH", " WEST-SOUTH", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " EAST SOUTH", " EAST-SOUTH", 1, -1, CompareMethod.Binary)
				' Comma forms after FEET cover eight points. METERS covers only the four main
				' points, with comma, " OF " and ". OF" forms.
				strSaveSent = Replace(strSaveSent, "FEET N,", "FEET NORTH,", 1, -1, CompareMethod.Binary)
				' Each FEET line needs a comma right after the point. "FEET N OF" was already
				' expanded by the OF lines above.
				strSaveSent = Replace(strSaveSent, "FEET NE,", "FEET NORTHEAST,", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "FEET E,", "FEET EAST,", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "FEET SE,", "FEET SOUTHEAST,", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "FEET S,", "FEET SOUTH,", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "FEET SW,", "FEET SOUTHWEST,", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "FEET W,", "FEET WEST,", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "FEET NW,", "FEET NORTHWEST,", 1, -1, CompareMethod.Binary)
				' METERS gets the comma, period-OF and plain-OF forms, but only for the four main
				' points.
				strSaveSent = Replace(strSaveSent, "METERS N,", "METERS NORTH,", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "METERS N. OF", "METERS NORTH OF", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "METERS N OF", "METERS NORTH OF", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "METERS E,", "METERS EAST,", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "METERS E. OF", "METERS EAST OF", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "METERS E OF", "METERS EAST OF", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "METERS S,", "METERS SOUTH,", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "METERS S. OF", "METERS SOUTH OF", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "METERS S OF", "METERS SOUTH OF", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "METERS W,", "METERS WEST,", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "METERS W. OF", "METERS WEST OF", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "METERS W OF", "METERS WEST OF", 1, -1, CompareMethod.Binary)
				' A direction set off by commas after LEFT or RIGHT is put in parentheses: " LEFT,
				' NORTH, " becomes " LEFT (NORTH) ". Only the listed words are covered, each as a
				' separate entry for LEFT and for RIGHT.
				strSaveSent = Replace(strSaveSent, " LEFT, NORTH, ", " LEFT (NORTH) ", 1, -1, CompareMethod.Binary)
				' Example: " TURN LEFT, NORTHERLY, ON ROUTE" becomes " TURN LEFT (NORTHERLY) ON
				' ROUTE". The comma after the word is required.
				strSaveSent = Replace(strSaveSent, " LEFT, NORTHERLY, ", " LEFT (NORTHERLY) ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " LEFT, NORTHWEST, ", " LEFT (NORTHWEST) ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " LEFT, NORTHEASTERLY, ", " LEFT (NORTHEASTERLY) ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " LEFT, SOUTH, ", " LEFT (SOUTH) ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " LEFT, SOUTHERLY, ", " LEFT (SOUTHERLY) ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " LEFT, SOUTHWEST, ", " LEFT (SOUTHWEST) ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " LEFT, SOUTHEAST, ", " LEFT (SOUTHEAST) ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " LEFT, SOUTHEASTERLY, ", " LEFT (SOUTHEASTERLY) ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " LEFT, EAST, ", " LEFT (EAST) ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " LEFT, EASTERLY, ", " LEFT (EASTERLY) ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " LEFT, WEST, ", " LEFT (WEST) ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " LEFT, WESTERLY, ", " LEFT (WESTERLY) ", 1, -1, CompareMethod.Binary)
				' The RIGHT list is not the same set as the LEFT list. Each word must be added for
				' each side separately.
				strSaveSent = Replace(strSaveSent, " RIGHT, NORTH, ", " RIGHT (NORTH) ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " RIGHT, NORTHERLY, ", " RIGHT (NORTHERLY) ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " RIGHT, NORTHWEST, ", " RIGHT (NORTHWEST) ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " RIGHT, NORTHWESTERLY, ", " RIGHT (NORTHWESTERLY) ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " RIGHT, SOUTH, ", " RIGHT (SOUTH) ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " RIGHT, SOUTHERLY, ", " RIGHT (SOUTHERLY) ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " RIGHT, EAST, ", " RIGHT (EAST) ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " RIGHT, EASTERLY, ", " RIGHT (EASTERLY) ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " RIGHT, WEST, ", " RIGHT (WEST) ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " RIGHT, WESTERLY, ", " RIGHT (WESTERLY) ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " RIGHT, SOUTHWESTERLY, ", " RIGHT (SOUTHWESTERLY) ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, " RIGHT, SOUTHEASTERLY, ", " RIGHT (SOUTHEASTERLY) ", 1, -1, CompareMethod.Binary)
				' "NO." at a slot end gets two spaces from the join; these restore one before the
				' digit.
				strSaveSent = Replace(strSaveSent, "NO.  1", "NO. 1", 1, -1, CompareMethod.Binary)
				' Example: "NO.  3" becomes "NO. 3". This also covers the "NO." that the join left
				' at the end of a slot with two spaces after it.
				strSaveSent = Replace(strSaveSent, "NO.  2", "NO. 2", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "NO.  3", "NO. 3", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "NO.  4", "NO. 4", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "NO.  5", "NO. 5", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "NO.  6", "NO. 6", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "NO.  7", "NO. 7", 1, -1, CompareMethod.Binary)
				' Unlike the " NO n IS " lines earlier in this block, these need no space before
				' NO, so "(NO 1 IS" is corrected as well.
				strSaveSent = Replace(strSaveSent, "NO 1 IS ", "NO. 1 IS ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "NO 2 IS ", "NO. 2 IS ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "NO 3 IS ", "NO. 3 IS ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "NO 4 IS ", "NO. 4 IS ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "NO 5 IS ", "NO. 5 IS ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "NO 6 IS ", "NO. 6 IS ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, "NO 7 IS ", "NO. 7 IS ", 1, -1, CompareMethod.Binary)
				' A numbered reference that begins a sentence becomes "REFERENCE MARK NO. n" with
				' a paragraph marker; only NO. 1 also has a comma-led form.
				strSaveSent = Replace(strSaveSent, ", NO. 1 IS ", ".$REFERENCE MARK NO. 1 IS ", 1, -1, CompareMethod.Binary)
				' Only the two-space gap matches here. ". NO. 1 IS " with one space stays as it
				' is, because NO is not in the sentence-opener widening list.
				strSaveSent = Replace(strSaveSent, ".  NO. 1 IS ", ".$REFERENCE MARK NO. 1 IS ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ".  NO. 2 IS ", ".$REFERENCE MARK NO. 2 IS ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ".  NO. 3 IS ", ".$REFERENCE MARK NO. 3 IS ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ".  NO. 4 IS ", ".$REFERENCE MARK NO. 4 IS ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ".  NO. 5 IS ", ".$REFERENCE MARK NO. 5 IS ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ".  NO. 6 IS ", ".$REFERENCE MARK NO. 6 IS ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ".  NO. 7 IS ", ".$REFERENCE MARK NO. 7 IS ", 1, -1, CompareMethod.Binary)
				' Adds the period after "NO" while marking the paragraph.
				strSaveSent = Replace(strSaveSent, ".  REFERENCE MARK NO 1, PROJECTING ", ".$REFERENCE MARK NO. 1, PROJECTING ", 1, -1, CompareMethod.Binary)
				' The comma after the number is kept. Only the period after NO is added, together
				' with the marker.
				strSaveSent = Replace(strSaveSent, ".  REFERENCE MARK NO 2, PROJECTING ", ".$REFERENCE MARK NO. 2, PROJECTING ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ".  REFERENCE MARK NO 3, PROJECTING ", ".$REFERENCE MARK NO. 3, PROJECTING ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ".  REFERENCE MARK NO 4, PROJECTING ", ".$REFERENCE MARK NO. 4, PROJECTING ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ".  REFERENCE MARK NO 5, PROJECTING ", ".$REFERENCE MARK NO. 5, PROJECTING ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ".  REFERENCE MARK NO 6, PROJECTING ", ".$REFERENCE MARK NO. 6, PROJECTING ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ".  REFERENCE MARK NO 7, PROJECTING ", ".$REFERENCE MARK NO. 7, PROJECTING ", 1, -1, CompareMethod.Binary)
				' A bare "NO n" that starts a sentence also gains "REFERENCE MARK" in front of it.
				strSaveSent = Replace(strSaveSent, ".  NO 1, PROJECTING ", ".$REFERENCE MARK NO. 1, PROJECTING ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ".  NO 2, PROJECTING ", ".$REFERENCE MARK NO. 2, PROJECTING ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ".  NO 3, PROJECTING ", ".$REFERENCE MARK NO. 3, PROJECTING ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ".  NO 4, PROJECTING ", ".$REFERENCE MARK NO. 4, PROJECTING ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ".  NO 5, PROJECTING ", ".$REFERENCE MARK NO. 5, PROJECTING ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ".  NO 6, PROJECTING ", ".$REFERENCE MARK NO. 6, PROJECTING ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ".  NO 7, PROJECTING ", ".$REFERENCE MARK NO. 7, PROJECTING ", 1, -1, CompareMethod.Binary)
				' For each number, the ", IS" form must come before the bare ", " form. The bare
				' pattern is a prefix of it and would otherwise leave "$REFERENCE MARK NO. n, IS".
				' Only the "IS" form has no-space and one-space variants; the comma, PROJECTS and
				' "(" forms need the two-space gap.
				strSaveSent = Replace(strSaveSent, ".REFERENCE MARK NO. 1 IS ", ".$REFERENCE MARK NO. 1 IS ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ". REFERENCE MARK NO. 1 IS ", ".$REFERENCE MARK NO. 1 IS ", 1, -1, CompareMethod.Binary)
				' The two-space form is the one that the ". REF" widening above produces, so most
				' sentences that start with REFERENCE reach this marker through it.
				strSaveSent = Replace(strSaveSent, ".  REFERENCE MARK NO. 1 IS ", ".$REFERENCE MARK NO. 1 IS ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ".  REFERENCE MARK NO. 1, IS ", ".$REFERENCE MARK NO. 1 IS ", 1, -1, CompareMethod.Binary)
				' Example: ".  REFERENCE MARK NO. 1, A DISK" becomes ".$REFERENCE MARK NO. 1, A
				' DISK". This runs only after the ", IS " form on the previous line has already
				' been rewritten.
				strSaveSent = Replace(strSaveSent, ".  REFERENCE MARK NO. 1, ", ".$REFERENCE MARK NO. 1, ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ".  REFERENCE MARK NO. 1 PROJECTS ", ".$REFERENCE MARK NO. 1 PROJECTS ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ".  REFERENCE MARK NO. 1 (", ".$REFERENCE MARK NO. 1 (", 1, -1, CompareMethod.Binary)
				' The same seven lines repeat for each number from 2 to 7. A new number needs the
				' full set in the same order.
				strSaveSent = Replace(strSaveSent, ".REFERENCE MARK NO. 2 IS ", ".$REFERENCE MARK NO. 2 IS ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ". REFERENCE MARK NO. 2 IS ", ".$REFERENCE MARK NO. 2 IS ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ".  REFERENCE MARK NO. 2 IS ", ".$REFERENCE MARK NO. 2 IS ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ".  REFERENCE MARK NO. 2, IS ", ".$REFERENCE MARK NO. 2 IS ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ".  REFERENCE MARK NO. 2, ", ".$REFERENCE MARK NO. 2, ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ".  REFERENCE MARK NO. 2 PROJECTS ", ".$REFERENCE MARK NO. 2 PROJECTS ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ".  REFERENCE MARK NO. 2 (", ".$REFERENCE MARK NO. 2 (", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ".REFERENCE MARK NO. 3 IS ", ".$REFERENCE MARK NO. 3 IS ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ". REFERENCE MARK NO. 3 IS ", ".$REFERENCE MARK NO. 3 IS ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ".  REFERENCE MARK NO. 3 IS ", ".$REFERENCE MARK NO. 3 IS ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ".  REFERENCE MARK NO. 3, IS ", ".$REFERENCE MARK NO. 3 IS ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ".  REFERENCE MARK NO. 3, ", ".$REFERENCE MARK NO. 3, ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ".  REFERENCE MARK NO. 3 PROJECTS ", ".$REFERENCE MARK NO. 3 PROJECTS ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ".  REFERENCE MARK NO. 3 (", ".$REFERENCE MARK NO. 3 (", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ".REFERENCE MARK NO. 4 IS ", ".$REFERENCE MARK NO. 4 IS ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ". REFERENCE MARK NO. 4 IS ", ".$REFERENCE MARK NO. 4 IS ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ".  REFERENCE MARK NO. 4 IS ", ".$REFERENCE MARK NO. 4 IS ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ".  REFERENCE MARK NO. 4, IS ", ".$REFERENCE MARK NO. 4 IS ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ".  REFERENCE MARK NO. 4, ", ".$REFERENCE MARK NO. 4, ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ".  REFERENCE MARK NO. 4 PROJECTS ", ".$REFERENCE MARK NO. 4 PROJECTS ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ".  REFERENCE MARK NO. 4 (", ".$REFERENCE MARK NO. 4 (", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ".REFERENCE MARK NO. 5 IS ", ".$REFERENCE MARK NO. 5 IS ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ". REFERENCE MARK NO. 5 IS ", ".$REFERENCE MARK NO. 5 IS ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ".  REFERENCE MARK NO. 5 IS ", ".$REFERENCE MARK NO. 5 IS ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ".  REFERENCE MARK NO. 5, IS ", ".$REFERENCE MARK NO. 5 IS ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ".  REFERENCE MARK NO. 5, ", ".$REFERENCE MARK NO. 5, ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ".  REFERENCE MARK NO. 5 PROJECTS ", ".$REFERENCE MARK NO. 5 PROJECTS ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ".  REFERENCE MARK NO. 5 (", ".$REFERENCE MARK NO. 5 (", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ".REFERENCE MARK NO. 6 IS ", ".$REFERENCE MARK NO. 6 IS ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ". REFERENCE MARK NO. 6 IS ", ".$REFERENCE MARK NO. 6 IS ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ".  REFERENCE MARK NO. 6 IS ", ".$REFERENCE MARK NO. 6 IS ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ".  REFERENCE MARK NO. 6, IS ", ".$REFERENCE MARK NO. 6 IS ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ".  REFERENCE MARK NO. 6, ", ".$REFERENCE MARK NO. 6, ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ".  REFERENCE MARK NO. 6 PROJECTS ", ".$REFERENCE MARK NO. 6 PROJECTS ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ".  REFERENCE MARK NO. 6 (", ".$REFERENCE MARK NO. 6 (", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ".REFERENCE MARK NO. 7 IS ", ".$REFERENCE MARK NO. 7 IS ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ". REFERENCE MARK NO. 7 IS ", ".$REFERENCE MARK NO. 7 IS ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ".  REFERENCE MARK NO. 7 IS ", ".$REFERENCE MARK NO. 7 IS ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ".  REFERENCE MARK NO. 7, IS ", ".$REFERENCE MARK NO. 7 IS ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ".  REFERENCE MARK NO. 7, ", ".$REFERENCE MARK NO. 7, ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ".  REFERENCE MARK NO. 7 PROJECTS ", ".$REFERENCE MARK NO. 7 PROJECTS ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ".  REFERENCE MARK NO. 7 (", ".$REFERENCE MARK NO. 7 (", 1, -1, CompareMethod.Binary)
				' Each underground wording starts its own paragraph, with the usual three gap
				' widths.
				strSaveSent = Replace(strSaveSent, ".THE UNDERGROUND STATION DISK IS ", ".$THE UNDERGROUND STATION DISK IS ", 1, -1, CompareMethod.Binary)
				' Each underground wording gets its own three lines. A new wording needs all three
				' gap widths.
				strSaveSent = Replace(strSaveSent, ". THE UNDERGROUND STATION DISK IS ", ".$THE UNDERGROUND STATION DISK IS ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ".  THE UNDERGROUND STATION DISK IS ", ".$THE UNDERGROUND STATION DISK IS ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ".THE UNDERGROUND STATION MARK IS ", ".$THE UNDERGROUND STATION MARK IS ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ". THE UNDERGROUND STATION MARK IS ", ".$THE UNDERGROUND STATION MARK IS ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ".  THE UNDERGROUND STATION MARK IS ", ".$THE UNDERGROUND STATION MARK IS ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ".THE UNDERGROUND MARK IS ", ".$THE UNDERGROUND MARK IS ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ". THE UNDERGROUND MARK IS ", ".$THE UNDERGROUND MARK IS ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ".  THE UNDERGROUND MARK IS ", ".$THE UNDERGROUND MARK IS ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ".THE UNDERGROUND DISK IS ", ".$THE UNDERGROUND DISK IS ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ". THE UNDERGROUND DISK IS ", ".$THE UNDERGROUND DISK IS ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ".  THE UNDERGROUND DISK IS ", ".$THE UNDERGROUND DISK IS ", 1, -1, CompareMethod.Binary)
				' The two-space form gains "THE"; the PROJECTING forms keep their wording and only
				' gain the marker.
				strSaveSent = Replace(strSaveSent, ".  AZIMUTH MARK IS ", ".$THE AZIMUTH MARK IS ", 1, -1, CompareMethod.Binary)
				' The PROJECTING forms are marked only after a two-space gap.
				strSaveSent = Replace(strSaveSent, ".  AZIMUTH MARK PROJECTING ", ".$AZIMUTH MARK PROJECTING ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ".  AZIMUTH MARK, PROJECTING ", ".$AZIMUTH MARK, PROJECTING ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ".THE AZIMUTH MARK IS ", ".$THE AZIMUTH MARK IS ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ". THE AZIMUTH MARK IS ", ".$THE AZIMUTH MARK IS ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ".  THE AZIMUTH MARK IS ", ".$THE AZIMUTH MARK IS ", 1, -1, CompareMethod.Binary)
				' Numbered azimuth marks keep their wording and only gain the marker.
				strSaveSent = Replace(strSaveSent, ".AZIMUTH MARK NO. 1 IS ", ".$AZIMUTH MARK NO. 1 IS ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ". AZIMUTH MARK NO. 1 IS ", ".$AZIMUTH MARK NO. 1 IS ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ".  AZIMUTH MARK NO. 1 IS ", ".$AZIMUTH MARK NO. 1 IS ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ".AZIMUTH MARK NO. 2 IS ", ".$AZIMUTH MARK NO. 2 IS ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ". AZIMUTH MARK NO. 2 IS ", ".$AZIMUTH MARK NO. 2 IS ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ".  AZIMUTH MARK NO. 2 IS ", ".$AZIMUTH MARK NO. 2 IS ", 1, -1, CompareMethod.Binary)
				' Only number 3 has a form without MARK; MARK is inserted while the paragraph is
				' marked.
				strSaveSent = Replace(strSaveSent, ".AZIMUTH NO. 3 IS ", ".$AZIMUTH MARK NO. 3 IS ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ". AZIMUTH NO. 3 IS ", ".$AZIMUTH MARK NO. 3 IS ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ".  AZIMUTH NO. 3 IS ", ".$AZIMUTH MARK NO. 3 IS ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ".AZIMUTH MARK NO. 4 IS ", ".$AZIMUTH MARK NO. 4 IS ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ". AZIMUTH MARK NO. 4 IS ", ".$AZIMUTH MARK NO. 4 IS ", 1, -1, CompareMethod.Binary)
				strSaveSent = Replace(strSaveSent, ".  AZIMUTH MARK NO. 4 IS ", ".$AZIMUTH MARK NO. 4 IS ", 1, -1, CompareMethod.Binary)
			End If
			' From here on the edits run for every text length, including texts of three slots or
			' fewer.
			strSaveSent = Replace(strSaveSent, " IS N OF ", " IS NORTH OF ", 1, -1, CompareMethod.Binary)
			' In texts of four or more slots, the " N OF " lines above have already expanded these
			' forms. This set mainly acts on shorter texts.
			strSaveSent = Replace(strSaveSent, " IS E OF ", " IS EAST OF ", 1, -1, CompareMethod.Binary)
			strSaveSent = Replace(strSaveSent, " IS S OF ", " IS SOUTH OF ", 1, -1, CompareMethod.Binary)
			strSaveSent = Replace(strSaveSent, " IS W OF ", " IS WEST OF ", 1, -1, CompareMethod.Binary)
			' Direction before BOUND is spelled out; spaces are needed on both sides.
			strSaveSent = Replace(strSaveSent, " N BOUND ", " NORTH BOUND ", 1, -1, CompareMethod.Binary)
			' Example: " N BOUND LANE" becomes " NORTH BOUND LANE". The word is kept separate, not
			' joined as NORTHBOUND.
			strSaveSent = Replace(strSaveSent, " E BOUND ", " EAST BOUND ", 1, -1, CompareMethod.Binary)
			strSaveSent = Replace(strSaveSent, " S BOUND ", " SOUTH BOUND ", 1, -1, CompareMethod.Binary)
			strSaveSent = Replace(strSaveSent, " W BOUND ", " WEST BOUND ", 1, -1, CompareMethod.Binary)
			' Township and range with a single digit only: " T. 1 N., " becomes " T1N, ". A
			' two-digit number such as " T. 12 N., " does not match, because a space must follow
			' the digit.
			strSaveSent = Replace(strSaveSent, " T. 1 N., ", " T1N, ", 1, -1, CompareMethod.Binary)
			' Each line needs " N., " with the comma, so " T. 1 N. " at the end of a sentence,
			' with no comma, is not compacted.
			strSaveSent = Replace(strSaveSent, " T. 2 N., ", " T2N, ", 1, -1, CompareMethod.Binary)
			strSaveSent = Replace(strSaveSent, " T. 3 N., ", " T3N, ", 1, -1, CompareMethod.Binary)
			strSaveSent = Replace(strSaveSent, " T. 4 N., ", " T4N, ", 1, -1, CompareMethod.Binary)
			strSaveSent = Replace(strSaveSent, " T. 5 N., ", " T5N, ", 1, -1, CompareMethod.Binary)
			strSaveSent = Replace(strSaveSent, " T. 6 N., ", " T6N, ", 1, -1, CompareMethod.Binary)
			strSaveSent = Replace(strSaveSent, " T. 7 N., ", " T7N, ", 1, -1, CompareMethod.Binary)
			strSaveSent = Replace(strSaveSent, " T. 8 N., ", " T8N, ", 1, -1, CompareMethod.Binary)
			strSaveSent = Replace(strSaveSent, " T. 9 N., ", " T9N, ", 1, -1, CompareMethod.Binary)
			strSaveSent = Replace(strSaveSent, " T. 1 S., ", " T1S, ", 1, -1, CompareMethod.Binary)
			strSaveSent = Replace(strSaveSent, " T. 2 S., ", " T2S, ", 1, -1, CompareMethod.Binary)
			strSaveSent = Replace(strSaveSent, " T. 3 S., ", " T3S, ", 1, -1, CompareMethod.Binary)
			strSaveSent = Replace(strSaveSent, " T. 4 S., ", " T4S, ", 1, -1, CompareMethod.Binary)
			strSaveSent = Replace(strSaveSent, " T. 5 S., ", " T5S, ", 1, -1, CompareMethod.Binary)
			strSaveSent = Replace(strSaveSent, " T. 6 S., ", " T6S, ", 1, -1, CompareMethod.Binary)
			strSaveSent = Replace(strSaveSent, " T. 7 S., ", " T7S, ", 1, -1, CompareMethod.Binary)
			strSaveSent = Replace(strSaveSent, " T. 8 S., ", " T8S, ", 1, -1, CompareMethod.Binary)
			strSaveSent = Replace(strSaveSent, " T. 9 S., ", " T9S, ", 1, -1, CompareMethod.Binary)
			' The range lines follow the same rule, with E or W and a comma after the period.
			strSaveSent = Replace(strSaveSent, " R. 1 E., ", " R1E, ", 1, -1, CompareMethod.Binary)
			strSaveSent = Replace(strSaveSent, " R. 2 E., ", " R2E, ", 1, -1, CompareMethod.Binary)
			strSaveSent = Replace(strSaveSent, " R. 3 E., ", " R3E, ", 1, -1, CompareMethod.Binary)
			strSaveSent = Replace(strSaveSent, " R. 4 E., ", " R4E, ", 1, -1, CompareMethod.Binary)
			strSaveSent = Replace(strSaveSent, " R. 5 E., ", " R5E, ", 1, -1, CompareMethod.Binary)
			strSaveSent = Replace(strSaveSent, " R. 6 E., ", " R6E, ", 1, -1, CompareMethod.Binary)
			strSaveSent = Replace(strSaveSent, " R. 7 E., ", " R7E, ", 1, -1, CompareMethod.Binary)
			strSaveSent = Replace(strSaveSent, " R. 8 E., ", " R8E, ", 1, -1, CompareMethod.Binary)
			strSaveSent = Replace(strSaveSent, " R. 9 E., ", " R9E, ", 1, -1, CompareMethod.Binary)
			strSaveSent = Replace(strSaveSent, " R. 1 W., ", " R1W, ", 1, -1, CompareMethod.Binary)
			strSaveSent = Replace(strSaveSent, " R. 2 W., ", " R2W, ", 1, -1, CompareMethod.Binary)
			strSaveSent = Replace(strSaveSent, " R. 3 W., ", " R3W, ", 1, -1, CompareMethod.Binary)
			strSaveSent = Replace(strSaveSent, " R. 4 W., ", " R4W, ", 1, -1, CompareMethod.Binary)
			strSaveSent = Replace(strSaveSent, " R. 5 W., ", " R5W, ", 1, -1, CompareMethod.Binary)
			strSaveSent = Replace(strSaveSent, " R. 6 W., ", " R6W, ", 1, -1, CompareMethod.Binary)
			strSaveSent = Replace(strSaveSent, " R. 7 W., ", " R7W, ", 1, -1, CompareMethod.Binary)
			strSaveSent = Replace(strSaveSent, " R. 8 W., ", " R8W, ", 1, -1, CompareMethod.Binary)
			strSaveSent = Replace(strSaveSent, " R. 9 W., ", " R9W, ", 1, -1, CompareMethod.Binary)
			' Any space after a triple dash is removed, so stamped text joins the dashes directly.
			strSaveSent = Replace(strSaveSent, "--- ", "---", 1, -1, CompareMethod.Binary)
			' Example: "ROAD  -  EAST" becomes "ROAD - EAST". Only gaps of exactly two spaces on
			' each side match.
			strSaveSent = Replace(strSaveSent, "  -  ", " - ", 1, -1, CompareMethod.Binary)
			' OWNERSHIP starts a new sentence with the two-space gap.
			strSaveSent = Replace(strSaveSent, ". OWNERSHIP", ".  OWNERSHIP", 1, -1, CompareMethod.Binary)
			' Covers a sentence written hard against the period.
			strSaveSent = Replace(strSaveSent, ".OWNERSHIP", ".  OWNERSHIP", 1, -1, CompareMethod.Binary)
			' Order matters here. "OWNERSHIP -- " comes before "OWNERSHIP --", and "OWNERSHIP - "
			' before "OWNERSHIP -", so the space after the dash is removed too. Example:
			' "OWNERSHIP - CITY" becomes "OWNERSHIP--CITY".
			strSaveSent = Replace(strSaveSent, "OWNERSHIP-- ", "OWNERSHIP--", 1, -1, CompareMethod.Binary)
			' Example: "OWNERSHIP -- CITY" becomes "OWNERSHIP--CITY" in one step, with no space
			' left after the dashes.
			strSaveSent = Replace(strSaveSent, "OWNERSHIP -- ", "OWNERSHIP--", 1, -1, CompareMethod.Binary)
			strSaveSent = Replace(strSaveSent, "OWNERSHIP --", "OWNERSHIP--", 1, -1, CompareMethod.Binary)
			strSaveSent = Replace(strSaveSent, "OWNERSHIP - ", "OWNERSHIP--", 1, -1, CompareMethod.Binary)
			strSaveSent = Replace(strSaveSent, "OWNERSHIP -", "OWNERSHIP--", 1, -1, CompareMethod.Binary)
			' Runs for every text length. Unlike the longer-text form above, it needs no THE after
			' WITH, but it does need spaces around the phrase.
			strSaveSent = Replace(strSaveSent, " ABOVE LEVEL WITH ", " ABOUT LEVEL WITH ", 1, -1, CompareMethod.Binary)
			' Must run before the plain " U.S. COAST AND GEODETIC SURVEY" line below. That line
			' would otherwise shorten the first part and leave " CGS AND STATE SURVEY", which only
			' the later " CGS AND STATE SURVEY" line would catch. Example: "U.S. COAST AND
			' GEODETIC SURVEY AND STATE SURVEY DISK" becomes "CGS+SS DISK".
			strSaveSent = Replace(strSaveSent, "U.S. COAST AND GEODETIC SURVEY AND STATE SURVEY ", "CGS+SS ", 1, -1, CompareMethod.Binary)
			strSaveSent = Replace(strSaveSent, "U. S. COAST AND GEODETIC AND STATE SURVEY ", "CGS+SS ", 1, -1, CompareMethod.Binary)
			strSaveSent = Replace(strSaveSent, "U.S. COAST AND GEODETIC AND STATE SURVEY ", "CGS+SS ", 1, -1, CompareMethod.Binary)
			strSaveSent = Replace(strSaveSent, "USC AND GS AND SS ", "CGS+SS ", 1, -1, CompareMethod.Binary)
			' Needs a leading space. The prefixed and combined forms above have already been
			' rewritten by the time this runs.
			strSaveSent = Replace(strSaveSent, " U.S. COAST AND GEODETIC SURVEY", " CGS", 1, -1, CompareMethod.Binary)
			strSaveSent = Replace(strSaveSent, " US COAST AND GEODETIC SURVEY", " CGS", 1, -1, CompareMethod.Binary)
			strSaveSent = Replace(strSaveSent, " U. S. C. AND G. S.", " CGS", 1, -1, CompareMethod.Binary)
			strSaveSent = Replace(strSaveSent, " U.S.C. AND G.S.", " CGS", 1, -1, CompareMethod.Binary)
			' Needs no "U.S." prefix, so it catches the name left without a prefix after the
			' prefixed lines above.
			strSaveSent = Replace(strSaveSent, " COAST AND GEODETIC SURVEY", " CGS", 1, -1, CompareMethod.Binary)
			strSaveSent = Replace(strSaveSent, " NATIONAL GEODETIC SURVEY", " NGS", 1, -1, CompareMethod.Binary)
			strSaveSent = Replace(strSaveSent, " COAST AND GEODETIC SURVEY", " CGS", 1, -1, CompareMethod.Binary)
			strSaveSent = Replace(strSaveSent, " USC AND GS AND STATE SURVEY", " CGS+SS", 1, -1, CompareMethod.Binary)
			' Catches the combination in every case where a plain abbreviation above ran first and
			' left "AND STATE SURVEY" behind.
			strSaveSent = Replace(strSaveSent, " CGS AND STATE SURVEY", " CGS+SS", 1, -1, CompareMethod.Binary)
			' The forms with the article come before the plain ones; the result is the same, " CGS
			' ".
			strSaveSent = Replace(strSaveSent, " A C AND GS ", " A CGS ", 1, -1, CompareMethod.Binary)
			' Only the spaced forms match, so an abbreviation written before a comma or period is
			' left as written.
			strSaveSent = Replace(strSaveSent, " A C AND G S ", " A CGS ", 1, -1, CompareMethod.Binary)
			strSaveSent = Replace(strSaveSent, " C AND G S ", " CGS ", 1, -1, CompareMethod.Binary)
			strSaveSent = Replace(strSaveSent, " C AND GS ", " CGS ", 1, -1, CompareMethod.Binary)
			strSaveSent = Replace(strSaveSent, " C+GS ", " CGS ", 1, -1, CompareMethod.Binary)
			' Spaces are required on both sides, so "USCGS." at the end of a sentence stays as
			' written.
			strSaveSent = Replace(strSaveSent, " USCGS ", " CGS ", 1, -1, CompareMethod.Binary)
			strSaveSent = Replace(strSaveSent, " USC+GS ", " CGS ", 1, -1, CompareMethod.Binary)
			strSaveSent = Replace(strSaveSent, " USC&GS ", " CGS ", 1, -1, CompareMethod.Binary)
			strSaveSent = Replace(strSaveSent, " USC AND GS ", " CGS ", 1, -1, CompareMethod.Binary)
			strSaveSent = Replace(strSaveSent, " U.S.C.G.S. ", " CGS ", 1, -1, CompareMethod.Binary)
			strSaveSent = Replace(strSaveSent, " U.S.C. G.S. ", " CGS ", 1, -1, CompareMethod.Binary)
			' Restores one space after "U.S." when the join gave it two.
			strSaveSent = Replace(strSaveSent, "U.S.  ", "U.S. ", 1, -1, CompareMethod.Binary)
			' Example: "U. S.  ROUTE" becomes "U.S. ROUTE". The two spaces come from the join
			' after the final period.
			strSaveSent = Replace(strSaveSent, "U. S.  ", "U.S. ", 1, -1, CompareMethod.Binary)
			' Other federal agency names are shortened to their initials. Each needs the
			' surrounding spaces or parentheses shown.
			strSaveSent = Replace(strSaveSent, " UNITED STATES GEOLOGICAL SURVEY", " USGS", 1, -1, CompareMethod.Binary)
			' Each spelling needs a leading space. The dotted and parenthesized forms follow as
			' separate lines.
			strSaveSent = Replace(strSaveSent, " U.S. GEOLOGICAL SURVEY", " USGS", 1, -1, CompareMethod.Binary)
			strSaveSent = Replace(strSaveSent, " U S GEOLOGICAL SURVEY", " USGS", 1, -1, CompareMethod.Binary)
			strSaveSent = Replace(strSaveSent, "STANDARD GEOLOGICAL SURVEY DISK", "STANDARD USGS DISK", 1, -1, CompareMethod.Binary)
			strSaveSent = Replace(strSaveSent, " U.S.G.S. ", " USGS ", 1, -1, CompareMethod.Binary)
			strSaveSent = Replace(strSaveSent, "US GEOLOGICAL SURVEY REFERENCE MARK DISK", "USGS RM DISK", 1, -1, CompareMethod.Binary)
			strSaveSent = Replace(strSaveSent, "US GEOLOGICAL SURVEY BENCH MARK DISK", "USGS BM DISK", 1, -1, CompareMethod.Binary)
			strSaveSent = Replace(strSaveSent, "(U.S.G.S.)", "(USGS)", 1, -1, CompareMethod.Binary)
			' Spaces are needed on both sides, so an abbreviation before a comma is left as
			' written.
			strSaveSent = Replace(strSaveSent, " U.S.D.A. ", " USDA ", 1, -1, CompareMethod.Binary)
			strSaveSent = Replace(strSaveSent, " U.S. DEPARTMENT Of AGRICULTURE ", " USDA ", 1, -1, CompareMethod.Binary)
			strSaveSent = Replace(strSaveSent, " U.S. FOREST SERVICE ", " USFS ", 1, -1, CompareMethod.Binary)
			strSaveSent = Replace(strSaveSent, " U.S. CORP Of ENGINEERS", " USACE", 1, -1, CompareMethod.Binary)
			strSaveSent = Replace(strSaveSent, " U.S. DEPARTMENT OF ENGINEERS", " USACE", 1, -1, CompareMethod.Binary)
			' Rejoins a word split into single letters.
			strSaveSent = Replace(strSaveSent, " U S E ", " USE ", 1, -1, CompareMethod.Binary)
			' Titles and unit abbreviations that ended a slot get their two-space gap cut back to
			' one.
			strSaveSent = Replace(strSaveSent, "DR.  ", "DR. ", 1, -1, CompareMethod.Binary)
			' A title followed by two spaces gets one space, whether the gap came from the join or
			' from the source.
			strSaveSent = Replace(strSaveSent, "MR.  ", "MR. ", 1, -1, CompareMethod.Binary)
			strSaveSent = Replace(strSaveSent, "MRS.  ", "MRS. ", 1, -1, CompareMethod.Binary)
			strSaveSent = Replace(strSaveSent, "MI.  ", "MI. ", 1, -1, CompareMethod.Binary)
			' No leading boundary, so a sentence ending in a word such as LEFT also loses a space:
			' "LEFT.  GO" becomes "LEFT. GO". The "LEFT. CONTINUE" line near the end restores the
			' gap for that one case.
			strSaveSent = Replace(strSaveSent, "FT.  ", "FT. ", 1, -1, CompareMethod.Binary)
			strSaveSent = Replace(strSaveSent, " In.  ", " In. ", 1, -1, CompareMethod.Binary)
			' This also shortens a gap after a closing ".)". Example: ".)  NEXT" becomes ".)
			' NEXT".
			strSaveSent = Replace(strSaveSent, ")  ", ") ", 1, -1, CompareMethod.Binary)
			strSaveSent = Replace(strSaveSent, " )", ")", 1, -1, CompareMethod.Binary)
			strSaveSent = Replace(strSaveSent, ") .", ").", 1, -1, CompareMethod.Binary)
			' The next three lines remove spaces inside parentheses and collapse a double space
			' before "(".
			strSaveSent = Replace(strSaveSent, "( ", "(", 1, -1, CompareMethod.Binary)
			strSaveSent = Replace(strSaveSent, "  (", " (", 1, -1, CompareMethod.Binary)
			strSaveSent = Replace(strSaveSent, " ITIS ", " IT Is ", 1, -1, CompareMethod.Binary)
			strSaveSent = Replace(strSaveSent, " OFTHE ", " Of THE ", 1, -1, CompareMethod.Binary)
			strSaveSent = Replace(strSaveSent, " OFA ", " Of A ", 1, -1, CompareMethod.Binary)
			strSaveSent = Replace(strSaveSent, " TOA ", " To A ", 1, -1, CompareMethod.Binary)
			' No word boundary here, so any "RM" directly followed by one of these digits is
			' split, e.g. "RM12" becomes "RM 12".
			strSaveSent = Replace(strSaveSent, "RM1", "RM 1", 1, -1, CompareMethod.Binary)
			' No boundary on either side, so "RM" directly followed by these digits is split
			' anywhere. That includes letters glued on before it.
			strSaveSent = Replace(strSaveSent, "RM2", "RM 2", 1, -1, CompareMethod.Binary)
			strSaveSent = Replace(strSaveSent, "RM3", "RM 3", 1, -1, CompareMethod.Binary)
			strSaveSent = Replace(strSaveSent, "RM4", "RM 4", 1, -1, CompareMethod.Binary)
			strSaveSent = Replace(strSaveSent, "RM5", "RM 5", 1, -1, CompareMethod.Binary)
			strSaveSent = Replace(strSaveSent, "RM6", "RM 6", 1, -1, CompareMethod.Binary)
			strSaveSent = Replace(strSaveSent, "RM7", "RM 7", 1, -1, CompareMethod.Binary)
			' The dotted "R.M." form becomes "RM n" the same way.
			strSaveSent = Replace(strSaveSent, "R.M.1", "RM 1", 1, -1, CompareMethod.Binary)
			' Example: "R.M.3" becomes "RM 3". A spaced "R.M. 3" is not changed.
			strSaveSent = Replace(strSaveSent, "R.M.2", "RM 2", 1, -1, CompareMethod.Binary)
			strSaveSent = Replace(strSaveSent, "R.M.3", "RM 3", 1, -1, CompareMethod.Binary)
			strSaveSent = Replace(strSaveSent, "R.M.4", "RM 4", 1, -1, CompareMethod.Binary)
			strSaveSent = Replace(strSaveSent, "R.M.5", "RM 5", 1, -1, CompareMethod.Binary)
			strSaveSent = Replace(strSaveSent, "R.M.6", "RM 6", 1, -1, CompareMethod.Binary)
			strSaveSent = Replace(strSaveSent, "R.M.7", "RM 7", 1, -1, CompareMethod.Binary)
			' Inserts a space between "RM NO." and the digit.
			strSaveSent = Replace(strSaveSent, "RM NO.1", "RM NO. 1", 1, -1, CompareMethod.Binary)
			' Example: "RM NO.4" becomes "RM NO. 4". Only the period form is handled.
			strSaveSent = Replace(strSaveSent, "RM NO.2", "RM NO. 2", 1, -1, CompareMethod.Binary)
			strSaveSent = Replace(strSaveSent, "RM NO.3", "RM NO. 3", 1, -1, CompareMethod.Binary)
			strSaveSent = Replace(strSaveSent, "RM NO.4", "RM NO. 4", 1, -1, CompareMethod.Binary)
			strSaveSent = Replace(strSaveSent, "RM NO.5", "RM NO. 5", 1, -1, CompareMethod.Binary)
			strSaveSent = Replace(strSaveSent, "RM NO.6", "RM NO. 6", 1, -1, CompareMethod.Binary)
			strSaveSent = Replace(strSaveSent, "RM NO.7", "RM NO. 7", 1, -1, CompareMethod.Binary)
			' Undoes a paragraph break (a Chr(10) from a blank slot) before a sentence that
			' continues the one before it, joining them with the two-space gap.
			strSaveSent = Replace(strSaveSent, "." & Chr(10) & "THE FOLLOWING Is ", ".  THE FOLLOWING Is ", 1, -1, CompareMethod.Binary)
			' When FOLLOWING starts the new paragraph without THE, the article is added as the
			' paragraph break is removed.
			strSaveSent = Replace(strSaveSent, "." & Chr(10) & "FOLLOWING Is ", ".  THE FOLLOWING Is ", 1, -1, CompareMethod.Binary)
			' The line feed here is one a blank slot left after a sentence ending in TRIPOD.
			' Removing it puts the HEIGHT sentence back into the same paragraph.
			strSaveSent = Replace(strSaveSent, "TRIPOD." & Chr(10) & "HEIGHT Of ", "TRIPOD.  HEIGHT Of ", 1, -1, CompareMethod.Binary)
			strSaveSent = Replace(strSaveSent, "TOWER." & Chr(10) & "HEIGHT Of ", "TOWER.  HEIGHT Of ", 1, -1, CompareMethod.Binary)
			strSaveSent = Replace(strSaveSent, "STAND." & Chr(10) & "HEIGHT Of ", "STAND.  HEIGHT Of ", 1, -1, CompareMethod.Binary)
			' Two-space gap around TURN LEFT and CONTINUE for texts of every length.
			strSaveSent = Replace(strSaveSent, ". TURN LEFT", ".  TURN LEFT", 1, -1, CompareMethod.Binary)
			' Restores the sentence gap that the "FT.  " line cut when LEFT ends a sentence, but
			' only when CONTINUE follows.
			strSaveSent = Replace(strSaveSent, "LEFT. CONTINUE", "LEFT.  CONTINUE", 1, -1, CompareMethod.Binary)
			' Any "$" in the text sets the flag, whether a marker above inserted it or the slots
			' already held one. This holds even if the wrap then gives the same line count.
			If InStr(strSaveSent, "$") > 0 Then blnChanged = True
			' These fixed credit strings are deleted outright; the spaces around them stay.
			strSaveSent = Replace(strSaveSent, "DESCRIBED BY SAMPLE FIELD SERVICES, INC. SFS 2001 (ABC)", "", 1, -1, CompareMethod.Binary)
			strSaveSent = Replace(strSaveSent, "DESCRIBED BY SAMPLE FIELD SERVICES, INC. 2001 (DEF)", "", 1, -1, CompareMethod.Binary)
			'=====================================================
			'PUT THE STRING IN ARRAY UP TO 70 CHARACTERS PER LINE
			'
			'
			FormatTextTo70Char(strSaveSent, arrText, "", "")
			'
			'KEEP LAST ARRAY ELEMENT AS BLANK LINE IF SPACE REMAINING
			'
			If Trim(arrText(UBound(arrText))) = "" Then
				' Example: arrText with elements 0 to 3, where element 3 is blank, counts as 3
				' lines. If element 3 has text, the count is 4.
				intNewNumLn = UBound(arrText)
			Else
				' When the last wrapped element holds text, every element counts as a line.
				intNewNumLn = UBound(arrText) + 1
			End If
			' intNumTxtLn counts slots, blank ones included, so a shorter result, such as 3 lines
			' into 4 slots, also sets the flag.
			If intNewNumLn <> intNumTxtLn Then blnChanged = True
			'
			'REWRITE TEXT INTO ARRAY
			'
			j = 0
			' Writes one wrapped line per slot, in order, putting the prefix back; RTrim drops
			' trailing spaces.
			For i = intStartLn To intEndLn Step 2
				If j < intNewNumLn Then
					' Each slot gets the six-character prefix back in front of its wrapped line,
					' so the slots keep their " TEXT=" form for the next reader.
					arrUpDtFile(i) = " TEXT=" & RTrim(arrText(j))
					j = j + 1
				Else
					' Surplus slots become an empty string, not the bare prefix.
					arrUpDtFile(i) = ""
				End If
			Next i

			' Runs only when the wrap produced more lines than the range has slots. The extra
			' lines cannot get slots of their own, because the lines between slots are never
			' written.
			If intNewNumLn > intNumTxtLn Then
				' After the For loop, i is intEndLn + 2, so stepping back once puts it on the last
				' slot of the range.
				i = i - 2
				Do While j <> intNewNumLn
					' Each surplus line is added after two line feeds with its own prefix, so the
					' last slot grows into one string that holds several lines.
					arrUpDtFile(i) = arrUpDtFile(i) & Chr(10) & Chr(10) & " TEXT=" & RTrim(arrText(j))
					j = j + 1
				Loop
			End If
		End If
	End Sub

End Module
