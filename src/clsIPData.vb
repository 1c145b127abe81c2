''' <summary>
''' Holds fifteen public read-write string properties describing one IP address, with no logic of
''' its own: its place (city, region, country and continent codes, area code, coordinates, time
''' zone), its network (ASN, organization) and an accuracy value.
''' </summary>
Public Class clsIPData
    Public Property organization_name As String
    Public Property region As String
    Public Property accuracy As String
    Public Property asn As String
    Public Property organization As String
    Public Property timezone As String
    Public Property longitude As String
    Public Property country_code3 As String
    Public Property area_code As String
    Public Property ip As String
    Public Property city As String
    Public Property country As String
    Public Property continent_code As String
    Public Property country_code As String
    Public Property latitude As String
End Class
