Option Strict Off
Option Explicit On
Imports System
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.FileIO

Partial Module modGoogle

  ''' <summary>
  ''' ErrMsg is only assigned when no install is found.
  ''' </summary>
  Public Sub StartGoogleEarth(ByVal strKMLFile As String, ByRef ErrMsg As String)
    ''''''''''''''''''''''''''''''''''''''''''''''''''''
    'DESCRIPTION:   Starts Google Earth to a KML file
    '
    'ARGUMENTS:     strKMLFile                       ==> Name of KML file to open.
    '               ErrMsg                           ==> Set to an error message when Google Earth is not found.
    '
    Dim szGoogleEarthFile As String
    Dim ourPid As Integer

    ' Pro is checked before the standard edition, and the x86 folder before Program Files, so the
    ' first match wins.
    If System.IO.File.Exists("C:\Program Files (x86)\Google\Google Earth Pro\client\googleearth.exe") = True Then
      ' The trailing space is trimmed when the program path is quoted for the shell.
      szGoogleEarthFile = "C:\Program Files (x86)\Google\Google Earth Pro\client\googleearth.exe " 'Use Google Earth Pro version
    ElseIf System.IO.File.Exists("C:\Program Files (x86)\Google\Google Earth\client\googleearth.exe") = True Then
      szGoogleEarthFile = "C:\Program Files (x86)\Google\Google Earth\client\googleearth.exe "
    ElseIf System.IO.File.Exists("C:\Program Files\Google\Google Earth Pro\client\googleearth.exe") = True Then
      szGoogleEarthFile = "C:\Program Files\Google\Google Earth Pro\client\googleearth.exe "
    ElseIf System.IO.File.Exists("C:\Program Files\Google\Google Earth\client\googleearth.exe") = True Then
      szGoogleEarthFile = "C:\Program Files\Google\Google Earth\client\googleearth.exe "
    Else
      ErrMsg = "Unable to find GoogleEarth.exe program"
      Exit Sub
    End If

    ' Quotes are stripped from the file name, and the name is then wrapped in quotes so a path
    ' with spaces arrives as one argument.
    ourPid = VB.Shell("""" & RTrim(szGoogleEarthFile) & """ " & """" & Replace(strKMLFile, """", "") & """", AppWinStyle.NormalFocus)    ' Start Google Earth
  End Sub

End Module
