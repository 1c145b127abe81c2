' Translates a two-letter input code into a two-letter country code. Codes in the first five
' branches pass through unchanged, other listed codes are grouped under a shared result code, and
' anything unlisted yields two spaces.
Partial Module modWriteDesc
	
	''' <summary>
	''' Country is the only output. Every branch, Case Else included, assigns it, so its prior value
	''' is never read and is always replaced.
	''' </summary>
	Public Sub GetCountry(ByVal State As String, ByRef Country As String)
		
		Select Case State
			Case "AA", "AC", "AF", "AV", "AY", "BB", "BD", "BF", "BH", "BL", "BR", "CI", "CJ", "CP", "CQ"
				' Codes in these first five branches are copied as they stand; for example, "UK"
				' gives "UK".
				Country = State
			Case "CU", "DA", "DO", "DR", "EC", "EG", "ES", "ET", "FG", "FI", "FM", "GJ", "GL", "GM", "GP"
				Country = State
			Case "GT", "GY", "HA", "IC", "IT", "IZ", "JA", "JM", "MH", "ML", "MR", "NO", "NP", "NT", "NZ"
				Country = State
			Case "PW", "RO", "RP", "SA", "SF", "SH", "SJ", "SN", "SO", "ST", "SU", "SW", "TD", "TK", "TW"
				Country = State
			Case "TZ", "UK", "UR", "UY", "VC", "VE", "VI", "ZA"
				Country = State
			Case "AJ"
				Country = "AR"
			' From here on, many inputs collapse onto one result. For example, "AI" and "PL" both
			' give "BN".
			Case "AI", "AO", "AQ", "BE", "BG", "DN", "KO", "LI", "MU", "OU", "PL", "ZO"
				Country = "BN"
			Case "AB", "BC", "CD", "MB", "NB", "NF", "NN", "NS", "NW", "ON", "PE", "PQ", "SK", "YK"
				Country = "CA"
			Case "CW"
				Country = "CH"
			Case "CB"
				Country = "CO"
			Case "CR"
				Country = "CS"
			Case "CF"
				Country = "CT"
			Case "AH", "CS", "HL", "LL", "LN", "LU", "RN", "SE", "SM", "SS", "SV", "SX", "UN"
				Country = "ES"
			Case "FN"
				Country = "FR"
			Case "WG"
				Country = "GE"
			Case "BV", "EN", "GE", "HU", "HV", "JU", "LT", "PT", "QI", "QT", "RE", "SG", "SP", "SQ", "SY"
				Country = "GT"
			Case "SZ", "TO", "ZP"
				Country = "GT"
			Case "AD", "BA", "CE", "CK", "CV", "CX", "CY", "ER", "FR", "GD", "HO", "IB", "II", "LM", "LZ"
				Country = "HO"
			Case "OC", "OL", "VX", "YO"
				Country = "HO"
			Case "DI"
				Country = "IN"
			Case "AG", "BN", "BS", "CC", "CH", "CL", "CM", "CZ", "DF", "DU", "GB", "GR", "HD", "JL", "MC"
				Country = "MX"
			Case "MF", "MJ", "NA", "NL", "OX", "PU", "QA", "QR", "SB", "SI", "SL", "TB", "TL", "VL", "YU"
				Country = "MX"
			Case "ZC"
				Country = "MX"
			Case "SR"
				Country = "NS"
			Case "AN", "AT", "BO", "CG", "CN", "EL", "GN", "JI", "LE", "MG", "MP", "MY", "MZ", "NI", "NU"
				Country = "NU"
			Case "RS", "RV", "RZ"
				Country = "NU"
			Case "PY"
				Country = "PA"
			Case "PN"
				Country = "PM"
			' Results are not stable under a second pass. "AB" gives "CA", yet "CA" as input falls
			' in this "US" branch, so feeding Country back in as State changes it.
			Case "AK", "AL", "AR", "AS", "AZ", "BQ", "CA", "CO", "CT", "DC", "FL", "GA", "GU", "HI", "IA"
				Country = "US"
			Case "ID", "IL", "IN", "KS", "KY", "JQ", "LA", "MA", "MD", "ME", "MI", "MN", "MO", "MS", "MT"
				Country = "US"
			Case "NC", "ND", "NE", "NM", "NV", "NY", "OH", "OK", "OR", "PA", "PR", "RI", "SC", "SD", "TN"
				Country = "US"
			Case "TX", "TQ", "UM", "UT", "VA", "VT", "VQ", "WA", "WI", "WV", "WY", "WQ"
				Country = "US"
			Case Else
				' Any code not listed above yields two spaces, which keeps the result two
				' characters wide.
				Country = "  "
		End Select
		
	End Sub
End Module
