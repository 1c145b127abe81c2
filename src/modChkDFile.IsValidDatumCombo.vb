Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Partial Module modChkDFile
	
	''' <summary>
	''' Returns True only for a listed datum/state pair. Any other datum code, including an empty
	''' string or a four-digit year like "1927", gives False. Neither argument is changed even
	''' though both are passed ByRef.
	''' </summary>
	Public Function IsValidDatumCombo(ByRef strState As String, ByRef strHorDatum As String) As Boolean
		'If you pass in STATE as a two character string such as "IN", then
		' this function returns TRUE or FALSE depending on whether 1927 or
		' 1983 is the datum for that state.
		
		'If you pass in DATUM as a two character string such as "27" or "83",
		' then this function verifies the the value passed is "27" or "83"
        Select Case strHorDatum
            ' "00" is accepted with any state code, even an empty one or one not listed anywhere
            ' else.
            Case "00"
                ' "No datum"
                IsValidDatumCombo = True
            Case "27" '"1927"
                ' Verify that the state is one which uses NAD 1927
                Select Case strState
                    ' A state missing from this list falls to Case Else and fails for "27", even
                    ' if it passes for "83".
                    Case "AK", "AL", "AR", "AZ", "CA", "CO", "CT", "DC", _
                         "DE", "FL", "GA", "IA", "ID", "IL", "IN", "KS", _
                         "KY", "LA", "MA", "MD", "ME", "MI", "MN", "MO", _
                         "MS", "MT", "NC", "ND", "NE", "NH", "NJ", "NM", _
                         "NV", "NY", "OH", "OK", "OR", "PA", "RI", "SC", _
                         "SD", "TN", "TX", "UT", "VA", "VT", "WA", "WI", "WV", "WY"
                        IsValidDatumCombo = True
                    Case Else
                        IsValidDatumCombo = False
                End Select
            Case "83" '"1983"
                ' Verify that the state is one which uses NAD 1983
                Select Case strState
                    Case "AK", "AL", "AR", "AS", "AV", "AZ", "CA", "CO", "CT", "CQ", "DC", "DE", "ES", "FL", "FM", "GA", "GJ", "GU", "GT", "HI", "HO", "IA", "ID", "IL", "IN", "KS", "KY", "LA", "MA", "MD", "ME", "MI", "ML", "MN", "MO", "MQ", "MS", "MT", "NC", "ND", "NE", "NH", "NJ", "NM", "NU", "NV", "NY", "OH", "OK", "OR", "PA", "PR", "PW", "RI", "SC", "SD", "TN", "TQ", "TX", "UM", "UT", "VA", "VQ", "VT", "WA", "WI", "WV", "WY"
                        IsValidDatumCombo = True
                    ' Every group in this Select returns True, so the split into groups does not
                    ' affect the result.
                    Case "AB", "BC", "MB", "NB", "NF", "NN", "NS", "NW", "ON", "PE", "PQ", "SK", "YK"
                        IsValidDatumCombo = True
                    Case "CR"
                        IsValidDatumCombo = True
                    Case "AG", "BN", "BS", "CC", "CH", "CL", "CM", "CZ", "DF", "DU", "GB", "GR", "HD", "JL", "MC", "MF", "MJ", "MX", "NA", "NL", "OX", "PU", "QA", "QR", "SB", "SI", "SL", "TB", "TL", "TM", "VL", "YU", "ZC"
                        IsValidDatumCombo = True 'older
                    Case "PN"
                        IsValidDatumCombo = True 'new Peru
                    Case "VI"
                        IsValidDatumCombo = True 'Virgin Islands
                    Case Else
                        IsValidDatumCombo = False
                End Select
                'These datums are new to HR1/release 3.0
            Case "AS"
                ' For a regional datum the state code must equal the datum code itself, so "HI"
                ' passes only with state "HI".
                If strState = "AS" Then
                    IsValidDatumCombo = True
                Else
                    IsValidDatumCombo = False
                End If
            Case "GU"
                If strState = "GU" Then
                    IsValidDatumCombo = True
                Else
                    IsValidDatumCombo = False
                End If
            Case "HI"
                If strState = "HI" Then
                    IsValidDatumCombo = True
                Else
                    IsValidDatumCombo = False
                End If
            Case "MQ"
                If strState = "MQ" Then
                    IsValidDatumCombo = True
                Else
                    IsValidDatumCombo = False
                End If
            Case "PR"
                If strState = "PR" Then
                    IsValidDatumCombo = True
                Else
                    IsValidDatumCombo = False
                End If
            ' An unknown datum code fails regardless of state.
            Case Else
                IsValidDatumCombo = False
        End Select
		
	End Function
End Module
