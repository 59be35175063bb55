Namespace HTML
Public Class HTMLTags
	''' <summary>
	''' Three levels that Tag.ClosingTag returns for each TypeEnum member; with no explicit values
	''' they run 0, 1 and 2 in the order shown.
	''' </summary>
	Public Enum EndTag
		NotRequired
		CanHave
		MustHave
	End Enum

	''' <summary>
	''' Unknown is the first member, so it is the zero value and is also what Tag.Type falls back to
	''' when a name matches nothing. OBJECT_, OPTION_, SELECT_ and SUB_ end in an underscore where
	''' the plain word is a Visual Basic keyword. Their Tags strings drop the underscore, so lookups
	''' still match the plain names.
	''' </summary>
	Public Enum TypeEnum
		Unknown
		'*** special tags
		MULTILINECOMMENT
		SINGLELINECOMMENT
		DOCTYPE
		'*** STRING COMPARE FILTERS
		A
		ACRONYM
		ADDRESS
		APPLET
		AREA
		B
		BASEFONT
		BSSOUND
		BIG
		BLOCKQUOTE
		BODY
		BR
		BUTTON
		CAPTION
		CENTER
		CITE
		CODE
		COL
		COLGROUP
		COMMENT
		DD
		DEL
		DFN
		DIR
		DL
		DT
		EM
		EMBED
		FIELDSET
		FONT
		FORM
		FRAME
		FRAMESET
		HEAD
		H1
		H2
		H3
		H4
		H5
		H6
		HR
		HTML
		I
		IFRAME
		IMG
		INPUT
		INS
		ISINDEX
		KBD
		LABEL
		LEGEND
		LI
		LINK
		LISTING
		MAP
		MARQUEE
		MENU
		META
		NOBR
		NOFRAMES
		NOSCRIPT
		OBJECT_
		OL
		OPTION_
		P
		PARAM
		PLAINTEXT
		PRE
		Q
		S
		SAMP
		SCRIPT
		SELECT_
		SMALL
		SPAN
		STRIKE
		STRONG
		STYLE
		SUB_
		SUP
		TABLE
		TBODY
		TD
		TEXTAREA
		TFOOT
		TH
		THEAD
		TITLE
		TR
		TT
		U
		UL
		VAR
		WBR
		XMP
		BASE
		DIV
	End Enum
	''' <summary>
	''' Parallel to Tags: Types(i) is the member for the name in Tags(i), and Tag.Type returns Types
	''' at the index where it found the name. A new tag must go in at the same position in both
	''' arrays and in the enum, and needs a case in Tag.ClosingTag and Tag.CanLink, which otherwise
	''' raise error 513. Both arrays are public and writable, so changing one entry at run time
	''' breaks that pairing.
	''' </summary>
	Public Shared Types() As TypeEnum = { _
	TypeEnum.Unknown, _
	TypeEnum.MULTILINECOMMENT, _
	TypeEnum.SINGLELINECOMMENT, _
	TypeEnum.DOCTYPE, _
	TypeEnum.A, _
	TypeEnum.ACRONYM, _
	TypeEnum.ADDRESS, _
	TypeEnum.APPLET, _
	TypeEnum.AREA, _
	TypeEnum.B, _
	TypeEnum.BASEFONT, _
	TypeEnum.BSSOUND, _
	TypeEnum.BIG, _
	TypeEnum.BLOCKQUOTE, _
	TypeEnum.BODY, _
	TypeEnum.BR, _
	TypeEnum.BUTTON, _
	TypeEnum.CAPTION, _
	TypeEnum.CENTER, _
	TypeEnum.CITE, _
	TypeEnum.CODE, _
	TypeEnum.COL, _
	TypeEnum.COLGROUP, _
	TypeEnum.COMMENT, _
	TypeEnum.DD, _
	TypeEnum.DEL, _
	TypeEnum.DFN, _
	TypeEnum.DIR, _
	TypeEnum.DL, _
	TypeEnum.DT, _
	TypeEnum.EM, _
	TypeEnum.EMBED, _
	TypeEnum.FIELDSET, _
	TypeEnum.FONT, _
	TypeEnum.FORM, _
	TypeEnum.FRAME, _
	TypeEnum.FRAMESET, _
	TypeEnum.HEAD, _
	TypeEnum.H1, _
	TypeEnum.H2, _
	TypeEnum.H3, _
	TypeEnum.H4, _
	TypeEnum.H5, _
	TypeEnum.H6, _
	TypeEnum.HR, _
	TypeEnum.HTML, _
	TypeEnum.I, _
	TypeEnum.IFRAME, _
	TypeEnum.IMG, _
	TypeEnum.INPUT, _
	TypeEnum.INS, _
	TypeEnum.ISINDEX, _
	TypeEnum.KBD, _
	TypeEnum.LABEL, _
	TypeEnum.LEGEND, _
	TypeEnum.LI, _
	TypeEnum.LINK, _
	TypeEnum.LISTING, _
	TypeEnum.MAP, _
	TypeEnum.MARQUEE, _
	TypeEnum.MENU, _
	TypeEnum.META, _
	TypeEnum.NOBR, _
	TypeEnum.NOFRAMES, _
	TypeEnum.NOSCRIPT, _
	TypeEnum.OBJECT_, _
	TypeEnum.OL, _
	TypeEnum.OPTION_, _
	TypeEnum.P, _
	TypeEnum.PARAM, _
	TypeEnum.PLAINTEXT, _
	TypeEnum.PRE, _
	TypeEnum.Q, _
	TypeEnum.S, _
	TypeEnum.SAMP, _
	TypeEnum.SCRIPT, _
	TypeEnum.SELECT_, _
	TypeEnum.SMALL, _
	TypeEnum.SPAN, _
	TypeEnum.STRIKE, _
	TypeEnum.STRONG, _
	TypeEnum.STYLE, _
	TypeEnum.SUB_, _
	TypeEnum.SUP, _
	TypeEnum.TABLE, _
	TypeEnum.TBODY, _
	TypeEnum.TD, _
	TypeEnum.TEXTAREA, _
	TypeEnum.TFOOT, _
	TypeEnum.TH, _
	TypeEnum.THEAD, _
	TypeEnum.TITLE, _
	TypeEnum.TR, _
	TypeEnum.TT, _
	TypeEnum.U, _
	TypeEnum.UL, _
	TypeEnum.VAR, _
	TypeEnum.WBR, _
	TypeEnum.XMP, _
	TypeEnum.BASE, _
	TypeEnum.DIV _
	}
	''' <summary>
	''' Upper-case names compared directly with Tag.Name, which is upper-cased before any lookup.
	''' Every lookup in Tag starts at index 1, so entry 0 is never compared and only fills the slot
	''' behind the Unknown fallback.
	''' </summary>
	Public Shared Tags() As String = _
	{ _
	"Unknown", _
	"MULTILINECOMMENT", _
	"SINGLELINECOMMENT", _
	"DOCTYPE", _
	"A", _
	"ACRONYM", _
	"ADDRESS", _
	"APPLET", _
	"AREA", _
	"B", _
	"BASEFONT", _
	"BSSOUND", _
	"BIG", _
	"BLOCKQUOTE", _
	"BODY", _
	"BR", _
	"BUTTON", _
	"CAPTION", _
	"CENTER", _
	"CITE", _
	"CODE", _
	"COL", _
	"COLGROUP", _
	"COMMENT", _
	"DD", _
	"DEL", _
	"DFN", _
	"DIR", _
	"DL", _
	"DT", _
	"EM", _
	"EMBED", _
	"FIELDSET", _
	"FONT", _
	"FORM", _
	"FRAME", _
	"FRAMESET", _
	"HEAD", _
	"H1", _
	"H2", _
	"H3", _
	"H4", _
	"H5", _
	"H6", _
	"HR", _
	"HTML", _
	"I", _
	"IFRAME", _
	"IMG", _
	"INPUT", _
	"INS", _
	"ISINDEX", _
	"KBD", _
	"LABEL", _
	"LEGEND", _
	"LI", _
	"LINK", _
	"LISTING", _
	"MAP", _
	"MARQUEE", _
	"MENU", _
	"META", _
	"NOBR", _
	"NOFRAMES", _
	"NOSCRIPT", _
	"OBJECT", _
	"OL", _
	"OPTION", _
	"P", _
	"PARAM", _
	"PLAINTEXT", _
	"PRE", _
	"Q", _
	"S", _
	"SAMP", _
	"SCRIPT", _
	"SELECT", _
	"SMALL", _
	"SPAN", _
	"STRIKE", _
	"STRONG", _
	"STYLE", _
	"SUB", _
	"SUP", _
	"TABLE", _
	"TBODY", _
	"TD", _
	"TEXTAREA", _
	"TFOOT", _
	"TH", _
	"THEAD", _
	"TITLE", _
	"TR", _
	"TT", _
	"U", _
	"UL", _
	"VAR", _
	"WBR", _
	"XMP", _
	"BASE", _
	"DIV" _
	}
End Class
End Namespace
