' Stand-in for the serial total station (a Leica TDM5005, Inst.par JSI 101) that the river
' crossing's zenith form reads (frmZenith, modTSInterface.GetHVD and WildTS). It answers, on the
' device end of a pseudo-terminal pair made by socat (see start.sh), the commands the program
' sends, one per CR LF line:
'   GET/M/WI21/WI22      -> "21.324+HHHMMSSt 22.324+VVVMMSSt " (horizontal and zenith angle,
'                           degrees, minutes, seconds and tenths, GSI words)
'   CFACE                -> turns the telescope over: H + 180, V becomes 360 - V; answers "?"
'   POSIT/A/h/v          -> points at h and v (ddd.mmsss); answers "?"
'   anything else        -> "?" (PASSWORD, CONF/90, SET/...)
' Usage: TotalStation.exe <device path> [H ddd.mmsss (123.45300)] [V ddd.mmsss (89.59500)]

Module modProgram

    ''' <summary>The pointing, in seconds of arc.</summary>
    Private dblH As Double, dblV As Double

    Sub Main(ByVal args() As String)
        dblH = FromDms(If(args.Length > 1, args(1), "123.45300"))
        dblV = FromDms(If(args.Length > 2, args(2), "89.59500"))
        ' Separate unbuffered streams for reading and writing, so a reply never carries back
        ' the bytes just read.
        Using fs As New FileStream(args(0), FileMode.Open, FileAccess.Read, FileShare.ReadWrite, 1),
              fsOut As New FileStream(args(0), FileMode.Open, FileAccess.Write, FileShare.ReadWrite, 1)
            Dim strLine As New StringBuilder
            Console.WriteLine("Total station stand-in on " & args(0))
            Do
                Dim b As Integer = fs.ReadByte()
                If b < 0 Then Exit Do
                If b = 10 Then
                    Dim strReply As String = Answer(Trim(strLine.ToString().Replace(vbCr, "")))
                    Console.WriteLine(strLine.ToString().Trim() & " -> " & strReply.Trim())
                    Dim arrOut() As Byte = Encoding.ASCII.GetBytes(strReply)
                    fsOut.Write(arrOut, 0, arrOut.Length)
                    fsOut.Flush()
                    strLine.Clear()
                Else
                    strLine.Append(ChrW(b And 127))
                End If
            Loop
        End Using
    End Sub

    ''' <summary>The reply to one command line.</summary>
    Function Answer(ByVal strCmd As String) As String
        If strCmd.StartsWith("GET/M/WI21/WI22") Then
            Return "21.324+" & ToDms(dblH) & " 22.324+" & ToDms(dblV) & " " & vbCrLf
        ElseIf strCmd = "CFACE" Then
            dblH = (dblH + 180 * 3600) Mod (360 * 3600)
            dblV = 360 * 3600 - dblV
        ElseIf strCmd.StartsWith("POSIT/A/") Then
            Dim arrPart() As String = strCmd.Split("/"c)
            dblH = FromDms(arrPart(2))
            dblV = FromDms(arrPart(3))
        End If
        Return "?" & vbCrLf
    End Function

    ''' <summary>"ddd.mmsss" (seconds with tenths) to seconds of arc.</summary>
    Function FromDms(ByVal strDms As String) As Double
        Dim arrPart() As String = strDms.Split("."c)
        Dim strFrac As String = If(arrPart.Length > 1, arrPart(1), "").PadRight(5, "0"c)
        Return Val(arrPart(0)) * 3600 + Val(strFrac.Substring(0, 2)) * 60 + Val(strFrac.Substring(2, 2) & "." & strFrac.Substring(4))
    End Function

    ''' <summary>Seconds of arc to the eight GSI digits DDDMMSSt.</summary>
    Function ToDms(ByVal dblSec As Double) As String
        Dim lngTenths As Long = CLng(Math.Round(dblSec * 10))
        Return Format(lngTenths \ 36000, "000") & Format((lngTenths \ 600) Mod 60, "00") & Format(lngTenths Mod 600, "000")
    End Function
End Module
