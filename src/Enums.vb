Option Strict Off
Option Explicit On

' Each key filter's value is the Flag code of modWriteDesc.CheckKeyPress whose allowed keys fit
' the fields that use it.

''' <summary>
''' Key filters for frmDataSet's fields, passed to CheckKeyPress as its Flag.
''' </summary>
Public Enum CheckType As Short
    ''' <summary>Digits and space (dates, orders, GPS dates).</summary>
    DigitsOnly = 1
    ''' <summary>Digits, space and + - . (minimum and maximum latitude, longitude, elevation).</summary>
    DigitsWDecimalSign = 2
    ''' <summary>Letters made upper case, digits, space and - ! + (job code, accession, agency, datums).</summary>
    LettersAndDigits = 3
    ''' <summary>Letters made upper case and - (state, COP initials, agency group, country).</summary>
    LettersOnly = 4
    ''' <summary>No Flag case, so CheckKeyPress's default set: letters, digits, space and most punctuation (COP name).</summary>
    AllChar = 99
End Enum

''' <summary>
''' Key filters for frmRstGenInfo's fields, passed to CheckKeyPress as its Flag.
''' </summary>
Public Enum ValidationType As Short
    ''' <summary>Digits and space (years set).</summary>
    V_Integer_Positive = 1
    ''' <summary>Digits, space and + - . (latitude, longitude, elevation, elevation difference).</summary>
    V_Numeric_Decimal = 2
    ''' <summary>Letters made upper case, digits, space and - ! + (PID).</summary>
    V_NumberUpper = 3
    ''' <summary>Letters made upper case and - (hemisphere).</summary>
    V_Alphabetic = 4
    ''' <summary>Letters made upper case, digits, space and &amp; ( ) , - . / : ; (agency, county, state, COP).</summary>
    V_CharacterSpace = 8
    ''' <summary>The same set, which has no quote marks (the whole form, designation).</summary>
    V_NoQuotes = 8
    ''' <summary>No Flag case, so CheckKeyPress's default set (project title).</summary>
    V_Any = 99
End Enum

''' <summary>
''' Kind of page fetched in modIntData.WebServiceLookups.vb; GetIntData takes the value as its retry count.
''' </summary>
Public Enum PageType
    ''' <summary>An HTML page: three retries, as most service requests use.</summary>
    htm = 3
    ''' <summary>A plain-text or JSON reply: three retries.</summary>
    Txt = 3
End Enum

''' <summary>
''' Kind of query; GetIntData takes the value as its retry count.
''' </summary>
Public Enum QueryType
    ''' <summary>A request to the web service at BaseUrl: three retries, as its other requests use.</summary>
    Ngs = 3
End Enum

''' <summary>
''' Angle format for DegToDMS's AngType.
''' </summary>
Public Enum DegType As Short
    ''' <summary>DDMMSS.sssss (AngType 6), the packed form of the program's positions; with a leading zero it gives DDDMMSS for longitudes.</summary>
    Lat = 6
End Enum
