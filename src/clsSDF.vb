Option Strict Off
Option Explicit On

''' <summary>
''' One mark of an SDF file (a JSON list of these) as ImportSDFFile reads it into a description.
''' All fields are strings except isThisANewMark; positions carry the hemisphere letter first.
''' </summary>
Public Class clsSDF
    Public Property PID As String
    Public Property DESIGNATION As String
    Public Property STAMPING As String
    Public Property MARKER_TYPE As String
    Public Property SLEEVE_DEPTH As String
    Public Property ROD_PIPE_DEPTH As String
    Public Property SETTING_CODE As String
    Public Property SETTING_DATE As String
    Public Property SPEC_SET_PHRASE As String
    Public Property description As String
    Public Property STABILITY As String
    Public Property MAGNETIC_CODE As String
    Public Property CONDITION As String
    Public Property LOGO As String
    Public Property NAD_83_LAT As String
    Public Property NAD_83_LON As String
    Public Property POS_SOURCE As String
    Public Property ssn As String
    Public Property FourCharID As String
    Public Property RECOVERY_AGENCY_SYMBOL As String
    Public Property RECOVERY_DATE As String
    Public Property RECOVERY_COP As String
    ''' <summary>
    ''' True for a mark set on this survey; with no PID it is written as a new mark (D record).
    ''' </summary>
    Public Property isThisANewMark As Boolean
End Class
