Namespace HTML
''' <summary>
''' Holds one tag reduced to its upper-case name and answers questions about it from the HTMLTags
''' tables. Only the name is kept, because the Name setter drops attributes. Valid, Type, ClosingTag
''' and CanLink each rescan HTMLTags.Tags on every read instead of caching a result.
''' </summary>
Public Class Tag

	''' <summary>
	''' Assigning through the Name property rather than m_Name sends the raw text through the same
	''' trimming and upper-casing as any later assignment.
	''' </summary>
	Public Sub New(ByVal Name As String)
		Me.Name = Name
	End Sub
	''' <summary>
	''' Holds only the normalised name, for example "TD" for "&lt;td class=x&gt;". Every lookup
	''' compares against this field, not against the raw text.
	''' </summary>
	Private m_Name As String
	''' <summary>
	''' The setter removes at most one "&lt;" and one "/" from the front, then one "&gt;" and then one
	''' slash or backslash from the end. It turns tabs and line breaks into spaces, cuts at the first
	''' space and upper-cases what is left. Example: "&lt;a href=x&gt;" becomes "a href=x&gt;", then
	''' "a href=x"; the space at position 2 leaves "a", which is stored as "A". The getter returns that
	''' stored form, never the text that was assigned.
	''' </summary>
	Public Property Name() As String
		Get
			Return m_Name
		End Get
		Set(ByVal Value As String)
			' Only a single leading "<" is removed, so "<<b>" becomes "<b>", then "<b", and is
			' stored as "<B".
			If Mid(Value, 1, 1) = "<" Then
				Value = Mid(Value, 2)
			End If
			' The "/" of an end tag goes too, so "</p>" is stored as "P".
			If Mid(Value, 1, 1) = "/" Then
				Value = Mid(Value, 2)
			End If
			' The ">" is removed before the backslash test so that the test sees the backslash:
			' "br\>" becomes "br\" and then "br". If Value is empty at either of these end
			' checks, as it is for "", "<" or ">", Right returns "" and nothing is removed.
			If Right(Value, 1) = ">" Then
				Value = Mid(Value, 1, Len(Value) - 1)
			End If
			' A closing slash, forward or backward, is stripped, so "<br/>" stores "BR".
			If Right(Value, 1) = "\" Or Right(Value, 1) = "/" Then
				Value = Mid(Value, 1, Len(Value) - 1)
			End If
			' Tabs, carriage returns and line feeds become spaces so that the single search for a
			' space below also ends the name when attributes start on a new line. For example,
			' "<td" & vbLf & "class=x>" stores "TD".
			Value = Replace(Value, vbTab, " ")
			Value = Replace(Value, vbCr, " ")
			Value = Replace(Value, vbLf, " ")


			' InStr is 1-based and returns 0 when there is no space, in which case the whole text
			' is the name. A leading space gives 1, and Mid with length 0 then yields an empty
			' name: "< b>" becomes " b", and "" is stored, which matches nothing.
			Dim i As Integer = InStr(Value, " ")
			If i = 0 Then
				m_Name = Value
			Else
				m_Name = Mid(Value, 1, i - 1)
			End If
			' Upper-casing here is what lets "td" or "Td" match the upper-case entries in
			' HTMLTags.Tags.
			m_Name = UCase(m_Name)

		End Set

	End Property
	'Returns true if the tag is a recognised valid tag identifier.
	Public ReadOnly Property Valid() As Boolean
		Get
			' Starting at -1 and scanning from index 1 means True can only come from a match in
			' Tags(1) onward; entry 0 is never compared. Exit For stops at the first equal entry.
			Dim FoundAt As Integer = -1

			For i As Integer = 1 To HTMLTags.Tags.GetUpperBound(0)
				If HTMLTags.Tags(i) = m_Name Then
					FoundAt = i
					Exit For
				End If
			Next
			' FoundAt is only ever -1 or an index of at least 1, so this test just asks whether
			' the loop found a match.
			If FoundAt >= 0 Then
				Return True
			End If
			Return False

		End Get

	End Property

	''' <summary>
	''' Maps the name to its enum member through the index it shares in the two parallel arrays. For
	''' example, "BR" sits at Tags(15), so Types(15), which is BR, is returned. ClosingTag and
	''' CanLink both branch on this value.
	''' </summary>
	Public ReadOnly Property Type() As HTMLTags.TypeEnum
		Get
			' Defaulting to 0 makes any name not in the table, an empty name included, return
			' Types(0), which is Unknown, instead of failing.
			Dim FoundAt As Integer = 0
			For i As Integer = 1 To HTMLTags.Tags.GetUpperBound(0)
				If HTMLTags.Tags(i) = m_Name Then
					FoundAt = i
					Exit For
				End If
			Next
			Return HTMLTags.Types(FoundAt)
		End Get
	End Property
	''' <summary>
	''' Classifies the tag through the same Type lookup, which Select Case evaluates once per read.
	''' Unknown maps to CanHave, and each recognised tag gets the level written for it below.
	''' </summary>
	Public ReadOnly Property ClosingTag() As HTMLTags.EndTag
		Get
			Select Case Type
				Case HTMLTags.TypeEnum.Unknown : Return HTMLTags.EndTag.CanHave
				Case HTMLTags.TypeEnum.MULTILINECOMMENT : Return HTMLTags.EndTag.NotRequired
				Case HTMLTags.TypeEnum.SINGLELINECOMMENT : Return HTMLTags.EndTag.NotRequired
				Case HTMLTags.TypeEnum.DOCTYPE : Return HTMLTags.EndTag.NotRequired
				Case HTMLTags.TypeEnum.A : Return HTMLTags.EndTag.MustHave
				Case HTMLTags.TypeEnum.ACRONYM : Return HTMLTags.EndTag.MustHave
				Case HTMLTags.TypeEnum.ADDRESS : Return HTMLTags.EndTag.MustHave
				Case HTMLTags.TypeEnum.APPLET : Return HTMLTags.EndTag.MustHave
				Case HTMLTags.TypeEnum.AREA : Return HTMLTags.EndTag.NotRequired
				Case HTMLTags.TypeEnum.B : Return HTMLTags.EndTag.MustHave
				Case HTMLTags.TypeEnum.BASEFONT : Return HTMLTags.EndTag.NotRequired
				' BSSOUND, COLGROUP, DD, DT, LI, NOBR, OPTION_, P, TBODY and WBR are the
				' recognised tags given CanHave, the same level an unrecognised name gets.
				Case HTMLTags.TypeEnum.BSSOUND : Return HTMLTags.EndTag.CanHave
				Case HTMLTags.TypeEnum.BIG : Return HTMLTags.EndTag.MustHave
				Case HTMLTags.TypeEnum.BLOCKQUOTE : Return HTMLTags.EndTag.MustHave
				Case HTMLTags.TypeEnum.BODY : Return HTMLTags.EndTag.MustHave
				Case HTMLTags.TypeEnum.BR : Return HTMLTags.EndTag.NotRequired
				Case HTMLTags.TypeEnum.BUTTON : Return HTMLTags.EndTag.MustHave
				Case HTMLTags.TypeEnum.CAPTION : Return HTMLTags.EndTag.MustHave
				Case HTMLTags.TypeEnum.CENTER : Return HTMLTags.EndTag.MustHave
				Case HTMLTags.TypeEnum.CITE : Return HTMLTags.EndTag.MustHave
				Case HTMLTags.TypeEnum.CODE : Return HTMLTags.EndTag.MustHave
				Case HTMLTags.TypeEnum.COL : Return HTMLTags.EndTag.NotRequired
				Case HTMLTags.TypeEnum.COLGROUP : Return HTMLTags.EndTag.CanHave
				Case HTMLTags.TypeEnum.COMMENT : Return HTMLTags.EndTag.MustHave
				Case HTMLTags.TypeEnum.DD : Return HTMLTags.EndTag.CanHave
				Case HTMLTags.TypeEnum.DEL : Return HTMLTags.EndTag.MustHave
				Case HTMLTags.TypeEnum.DFN : Return HTMLTags.EndTag.MustHave
				Case HTMLTags.TypeEnum.DIR : Return HTMLTags.EndTag.MustHave
				Case HTMLTags.TypeEnum.DL : Return HTMLTags.EndTag.MustHave
				Case HTMLTags.TypeEnum.DT : Return HTMLTags.EndTag.CanHave
				Case HTMLTags.TypeEnum.EM : Return HTMLTags.EndTag.MustHave
				Case HTMLTags.TypeEnum.EMBED : Return HTMLTags.EndTag.MustHave
				Case HTMLTags.TypeEnum.FIELDSET : Return HTMLTags.EndTag.MustHave
				Case HTMLTags.TypeEnum.FONT : Return HTMLTags.EndTag.MustHave
				Case HTMLTags.TypeEnum.FORM : Return HTMLTags.EndTag.MustHave
				Case HTMLTags.TypeEnum.FRAME : Return HTMLTags.EndTag.NotRequired
				Case HTMLTags.TypeEnum.FRAMESET : Return HTMLTags.EndTag.MustHave
				Case HTMLTags.TypeEnum.HEAD : Return HTMLTags.EndTag.MustHave
				Case HTMLTags.TypeEnum.H1 : Return HTMLTags.EndTag.MustHave
				Case HTMLTags.TypeEnum.H2 : Return HTMLTags.EndTag.MustHave
				Case HTMLTags.TypeEnum.H3 : Return HTMLTags.EndTag.MustHave
				Case HTMLTags.TypeEnum.H4 : Return HTMLTags.EndTag.MustHave
				Case HTMLTags.TypeEnum.H5 : Return HTMLTags.EndTag.MustHave
				Case HTMLTags.TypeEnum.H6 : Return HTMLTags.EndTag.MustHave
				Case HTMLTags.TypeEnum.HR : Return HTMLTags.EndTag.NotRequired
				Case HTMLTags.TypeEnum.HTML : Return HTMLTags.EndTag.MustHave
				Case HTMLTags.TypeEnum.I : Return HTMLTags.EndTag.MustHave
				Case HTMLTags.TypeEnum.IFRAME : Return HTMLTags.EndTag.MustHave
				Case HTMLTags.TypeEnum.IMG : Return HTMLTags.EndTag.NotRequired
				Case HTMLTags.TypeEnum.INPUT : Return HTMLTags.EndTag.NotRequired
				Case HTMLTags.TypeEnum.INS : Return HTMLTags.EndTag.MustHave
				Case HTMLTags.TypeEnum.ISINDEX : Return HTMLTags.EndTag.NotRequired
				Case HTMLTags.TypeEnum.KBD : Return HTMLTags.EndTag.MustHave
				Case HTMLTags.TypeEnum.LABEL : Return HTMLTags.EndTag.MustHave
				Case HTMLTags.TypeEnum.LEGEND : Return HTMLTags.EndTag.MustHave
				Case HTMLTags.TypeEnum.LI : Return HTMLTags.EndTag.CanHave
				Case HTMLTags.TypeEnum.LINK : Return HTMLTags.EndTag.NotRequired
				Case HTMLTags.TypeEnum.LISTING : Return HTMLTags.EndTag.MustHave
				Case HTMLTags.TypeEnum.MAP : Return HTMLTags.EndTag.MustHave
				Case HTMLTags.TypeEnum.MARQUEE : Return HTMLTags.EndTag.MustHave
				Case HTMLTags.TypeEnum.MENU : Return HTMLTags.EndTag.MustHave
				Case HTMLTags.TypeEnum.META : Return HTMLTags.EndTag.NotRequired
				Case HTMLTags.TypeEnum.NOBR : Return HTMLTags.EndTag.CanHave
				Case HTMLTags.TypeEnum.NOFRAMES : Return HTMLTags.EndTag.MustHave
				Case HTMLTags.TypeEnum.NOSCRIPT : Return HTMLTags.EndTag.MustHave
				Case HTMLTags.TypeEnum.OBJECT_ : Return HTMLTags.EndTag.MustHave
				Case HTMLTags.TypeEnum.OL : Return HTMLTags.EndTag.MustHave
				Case HTMLTags.TypeEnum.OPTION_ : Return HTMLTags.EndTag.CanHave
				Case HTMLTags.TypeEnum.P : Return HTMLTags.EndTag.CanHave
				Case HTMLTags.TypeEnum.PARAM : Return HTMLTags.EndTag.NotRequired
				Case HTMLTags.TypeEnum.PLAINTEXT : Return HTMLTags.EndTag.MustHave
				Case HTMLTags.TypeEnum.PRE : Return HTMLTags.EndTag.MustHave
				Case HTMLTags.TypeEnum.Q : Return HTMLTags.EndTag.MustHave
				Case HTMLTags.TypeEnum.S : Return HTMLTags.EndTag.MustHave
				Case HTMLTags.TypeEnum.SAMP : Return HTMLTags.EndTag.MustHave
				Case HTMLTags.TypeEnum.SCRIPT : Return HTMLTags.EndTag.MustHave
				Case HTMLTags.TypeEnum.SELECT_ : Return HTMLTags.EndTag.MustHave
				Case HTMLTags.TypeEnum.SMALL : Return HTMLTags.EndTag.MustHave
				Case HTMLTags.TypeEnum.SPAN : Return HTMLTags.EndTag.MustHave
				Case HTMLTags.TypeEnum.STRIKE : Return HTMLTags.EndTag.MustHave
				Case HTMLTags.TypeEnum.STRONG : Return HTMLTags.EndTag.MustHave
				Case HTMLTags.TypeEnum.STYLE : Return HTMLTags.EndTag.MustHave
				Case HTMLTags.TypeEnum.SUB_ : Return HTMLTags.EndTag.MustHave
				Case HTMLTags.TypeEnum.SUP : Return HTMLTags.EndTag.MustHave
				Case HTMLTags.TypeEnum.TABLE : Return HTMLTags.EndTag.MustHave
				Case HTMLTags.TypeEnum.TBODY : Return HTMLTags.EndTag.CanHave
				Case HTMLTags.TypeEnum.TD : Return HTMLTags.EndTag.MustHave
				Case HTMLTags.TypeEnum.TEXTAREA : Return HTMLTags.EndTag.MustHave
				Case HTMLTags.TypeEnum.TFOOT : Return HTMLTags.EndTag.NotRequired
				Case HTMLTags.TypeEnum.TH : Return HTMLTags.EndTag.MustHave
				Case HTMLTags.TypeEnum.THEAD : Return HTMLTags.EndTag.NotRequired
				Case HTMLTags.TypeEnum.TITLE : Return HTMLTags.EndTag.MustHave
				Case HTMLTags.TypeEnum.TR : Return HTMLTags.EndTag.MustHave
				Case HTMLTags.TypeEnum.TT : Return HTMLTags.EndTag.MustHave
				Case HTMLTags.TypeEnum.U : Return HTMLTags.EndTag.MustHave
				Case HTMLTags.TypeEnum.UL : Return HTMLTags.EndTag.MustHave
				Case HTMLTags.TypeEnum.VAR : Return HTMLTags.EndTag.MustHave
				Case HTMLTags.TypeEnum.WBR : Return HTMLTags.EndTag.CanHave
				Case HTMLTags.TypeEnum.XMP : Return HTMLTags.EndTag.MustHave
				Case HTMLTags.TypeEnum.BASE : Return HTMLTags.EndTag.NotRequired
				Case HTMLTags.TypeEnum.DIV : Return HTMLTags.EndTag.MustHave
				' Every TypeEnum member has a case above, so this branch runs only if a member is
				' added to the enum without a case here. Err.Raise throws with number 513 and this
				' message, so the Return that follows is not reached in that case.
				Case Else
					Err.Raise(513, , "Program error in ClosingTag")
					Return HTMLTags.EndTag.CanHave
			End Select
		End Get

	End Property
	''' <summary>
	''' True only for Unknown: every recognised tag, A included, returns False. A caller therefore
	''' gets True just for names that Type could not place in the table.
	''' </summary>
	Public ReadOnly Property CanLink() As Boolean
		Get
			' Like ClosingTag, this re-runs the Type lookup on each read and needs a case for
			' every TypeEnum member.
			Select Case Type
				Case HTMLTags.TypeEnum.Unknown : Return True
				Case HTMLTags.TypeEnum.MULTILINECOMMENT : Return False
				Case HTMLTags.TypeEnum.SINGLELINECOMMENT : Return False
				Case HTMLTags.TypeEnum.DOCTYPE : Return False
				Case HTMLTags.TypeEnum.A : Return False
				Case HTMLTags.TypeEnum.ACRONYM : Return False
				Case HTMLTags.TypeEnum.ADDRESS : Return False
				Case HTMLTags.TypeEnum.APPLET : Return False
				Case HTMLTags.TypeEnum.AREA : Return False
				Case HTMLTags.TypeEnum.B : Return False
				Case HTMLTags.TypeEnum.BASEFONT : Return False
				Case HTMLTags.TypeEnum.BSSOUND : Return False
				Case HTMLTags.TypeEnum.BIG : Return False
				Case HTMLTags.TypeEnum.BLOCKQUOTE : Return False
				Case HTMLTags.TypeEnum.BODY : Return False
				Case HTMLTags.TypeEnum.BR : Return False
				Case HTMLTags.TypeEnum.BUTTON : Return False
				Case HTMLTags.TypeEnum.CAPTION : Return False
				Case HTMLTags.TypeEnum.CENTER : Return False
				Case HTMLTags.TypeEnum.CITE : Return False
				Case HTMLTags.TypeEnum.CODE : Return False
				Case HTMLTags.TypeEnum.COL : Return False
				Case HTMLTags.TypeEnum.COLGROUP : Return False
				Case HTMLTags.TypeEnum.COMMENT : Return False
				Case HTMLTags.TypeEnum.DD : Return False
				Case HTMLTags.TypeEnum.DEL : Return False
				Case HTMLTags.TypeEnum.DFN : Return False
				Case HTMLTags.TypeEnum.DIR : Return False
				Case HTMLTags.TypeEnum.DL : Return False
				Case HTMLTags.TypeEnum.DT : Return False
				Case HTMLTags.TypeEnum.EM : Return False
				Case HTMLTags.TypeEnum.EMBED : Return False
				Case HTMLTags.TypeEnum.FIELDSET : Return False
				Case HTMLTags.TypeEnum.FONT : Return False
				Case HTMLTags.TypeEnum.FORM : Return False
				Case HTMLTags.TypeEnum.FRAME : Return False
				Case HTMLTags.TypeEnum.FRAMESET : Return False
				Case HTMLTags.TypeEnum.HEAD : Return False
				Case HTMLTags.TypeEnum.H1 : Return False
				Case HTMLTags.TypeEnum.H2 : Return False
				Case HTMLTags.TypeEnum.H3 : Return False
				Case HTMLTags.TypeEnum.H4 : Return False
				Case HTMLTags.TypeEnum.H5 : Return False
				Case HTMLTags.TypeEnum.H6 : Return False
				Case HTMLTags.TypeEnum.HR : Return False
				Case HTMLTags.TypeEnum.HTML : Return False
				Case HTMLTags.TypeEnum.I : Return False
				Case HTMLTags.TypeEnum.IFRAME : Return False
				Case HTMLTags.TypeEnum.IMG : Return False
				Case HTMLTags.TypeEnum.INPUT : Return False
				Case HTMLTags.TypeEnum.INS : Return False
				Case HTMLTags.TypeEnum.ISINDEX : Return False
				Case HTMLTags.TypeEnum.KBD : Return False
				Case HTMLTags.TypeEnum.LABEL : Return False
				Case HTMLTags.TypeEnum.LEGEND : Return False
				Case HTMLTags.TypeEnum.LI : Return False
				Case HTMLTags.TypeEnum.LINK : Return False
				Case HTMLTags.TypeEnum.LISTING : Return False
				Case HTMLTags.TypeEnum.MAP : Return False
				Case HTMLTags.TypeEnum.MARQUEE : Return False
				Case HTMLTags.TypeEnum.MENU : Return False
				Case HTMLTags.TypeEnum.META : Return False
				Case HTMLTags.TypeEnum.NOBR : Return False
				Case HTMLTags.TypeEnum.NOFRAMES : Return False
				Case HTMLTags.TypeEnum.NOSCRIPT : Return False
				Case HTMLTags.TypeEnum.OBJECT_ : Return False
				Case HTMLTags.TypeEnum.OL : Return False
				Case HTMLTags.TypeEnum.OPTION_ : Return False
				Case HTMLTags.TypeEnum.P : Return False
				Case HTMLTags.TypeEnum.PARAM : Return False
				Case HTMLTags.TypeEnum.PLAINTEXT : Return False
				Case HTMLTags.TypeEnum.PRE : Return False
				Case HTMLTags.TypeEnum.Q : Return False
				Case HTMLTags.TypeEnum.S : Return False
				Case HTMLTags.TypeEnum.SAMP : Return False
				Case HTMLTags.TypeEnum.SCRIPT : Return False
				Case HTMLTags.TypeEnum.SELECT_ : Return False
				Case HTMLTags.TypeEnum.SMALL : Return False
				Case HTMLTags.TypeEnum.SPAN : Return False
				Case HTMLTags.TypeEnum.STRIKE : Return False
				Case HTMLTags.TypeEnum.STRONG : Return False
				Case HTMLTags.TypeEnum.STYLE : Return False
				Case HTMLTags.TypeEnum.SUB_ : Return False
				Case HTMLTags.TypeEnum.SUP : Return False
				Case HTMLTags.TypeEnum.TABLE : Return False
				Case HTMLTags.TypeEnum.TBODY : Return False
				Case HTMLTags.TypeEnum.TD : Return False
				Case HTMLTags.TypeEnum.TEXTAREA : Return False
				Case HTMLTags.TypeEnum.TFOOT : Return False
				Case HTMLTags.TypeEnum.TH : Return False
				Case HTMLTags.TypeEnum.THEAD : Return False
				Case HTMLTags.TypeEnum.TITLE : Return False
				Case HTMLTags.TypeEnum.TR : Return False
				Case HTMLTags.TypeEnum.TT : Return False
				Case HTMLTags.TypeEnum.U : Return False
				Case HTMLTags.TypeEnum.UL : Return False
				Case HTMLTags.TypeEnum.VAR : Return False
				Case HTMLTags.TypeEnum.WBR : Return False
				Case HTMLTags.TypeEnum.XMP : Return False
				Case HTMLTags.TypeEnum.BASE : Return False
				Case HTMLTags.TypeEnum.DIV : Return False
				' This branch raises the same number 513 and the same message text, naming
				' ClosingTag, as the one in ClosingTag. An error from either property therefore
				' looks identical to a handler that reads Err.
				Case Else
					Err.Raise(513, , "Program error in ClosingTag")
					Return False
			End Select
		End Get
	End Property

End Class

End Namespace
