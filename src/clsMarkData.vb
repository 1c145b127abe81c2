Option Strict Off
Option Explicit On

''' <summary>
''' One mark as the /neighbors41/discreps service returns it in JSON. Every field is a string,
''' positions included (hemisphere letter first, then DDMMSS.sssss). GetIDBDataForAllJson writes
''' the fields in this order, pipe-delimited, and may fill NAD_83_LAT/LON, SETTING_DATE and
''' SETTING_AGENCY itself.
''' </summary>
Public Class clsMarkData
    Public Property UID As String
    Public Property DESIGNATION As String
    Public Property VM_NO As String
    Public Property PID As String
    Public Property [ALIAS] As String
    Public Property COUNTRY As String
    Public Property STATE As String
    Public Property COUNTY_NAME As String
    Public Property SETTING_AGENCY As String
    Public Property SETTING_DATE As String
    Public Property RECOVERY_DATE As String
    Public Property RECOVERY_AGENCY As String
    Public Property CONDITION As String
    Public Property SAT_USE As String
    Public Property MARKER_TYPE As String
    Public Property MAGNETIC_CODE As String
    Public Property STABILITY As String
    Public Property SETTING_CODE As String
    Public Property SPEC_SET_PHRASE As String
    Public Property LOGO As String
    Public Property STAMPING As String
    Public Property UDG_MARK_TYPE As String
    Public Property UDG_MAG_CODE As String
    Public Property UDG_STABILITY As String
    Public Property UDG_SET_CODE As String
    Public Property UDG_SET_DATE As String
    Public Property ROD_PIPE_DEPTH As String
    Public Property SLEEVE_DEPTH As String
    Public Property NAD_27_LAT As String
    Public Property NAD_27_LON As String
    Public Property NAD_83_LAT As String
    Public Property NAD_83_LON As String
    Public Property POS_SOURCE As String
    Public Property POS_QUALITY As String
    Public Property POS_TECH As String
    Public Property FPR_CODE As String
    Public Property FPR_DIST As String
End Class
