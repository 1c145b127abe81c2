' Stand-in for the FTP servers that Melvolio's Help > Register (frmRegister) and WebTools > Send
' Trouble Report (DlgTrouble) upload to through FtpUpldFile (WebClient.UploadFile "STOR", which
' drives FtpWebRequest: USER, PASS, OPTS, PWD, CWD, TYPE I, PASV, STOR, QUIT).
' A passive-mode FTP server on 127.0.0.1 that accepts any login and keeps each uploaded file under
' the uploads folder, in the remote folder it was sent to (e.g. uploads/Register/<file>).
' Usage: Ftp.exe [port (2121)] [uploads folder (./uploads)]

Imports System.Threading

Module modProgram

    Private strRoot As String

    Sub Main(ByVal args() As String)
        Dim intPort As Integer = 2121
        Dim lsnControl As TcpListener

        If args.Length > 0 Then intPort = CInt(args(0))
        strRoot = Path.GetFullPath(If(args.Length > 1, args(1), "uploads"))
        Directory.CreateDirectory(strRoot)

        lsnControl = New TcpListener(IPAddress.Loopback, intPort)
        lsnControl.Start()
        Console.WriteLine("FTP stand-in on 127.0.0.1:" & intPort & " storing uploads in " & strRoot)
        Do
            Dim tcpClient As TcpClient = lsnControl.AcceptTcpClient()
            Dim thrSession As New Thread(Sub() Session(tcpClient)) With {.IsBackground = True}
            thrSession.Start()
        Loop
    End Sub

    ''' <summary>
    ''' One control connection: reads commands and answers them until QUIT or the client closes.
    ''' </summary>
    Private Sub Session(tcpClient As TcpClient)
        Dim strCwd As String = "/"
        Dim lsnData As TcpListener = Nothing
        Dim strLine, strCmd, strArg As String

        Using stmControl As NetworkStream = tcpClient.GetStream(),
              rdr As New StreamReader(stmControl, Encoding.ASCII), wrt As New StreamWriter(stmControl, Encoding.ASCII)
            wrt.NewLine = vbCrLf
            wrt.AutoFlush = True
            Try
                wrt.WriteLine("220 Stand-in FTP server ready")
                Do
                    strLine = rdr.ReadLine()
                    If strLine Is Nothing Then Exit Do
                    strCmd = UCase(Split(strLine, " ")(0))
                    strArg = Trim(Mid(strLine, Len(strCmd) + 2))
                    Console.WriteLine("> " & If(strCmd = "PASS", "PASS ****", strLine))
                    Select Case strCmd
                        Case "USER" : wrt.WriteLine("331 Password required")
                        Case "PASS" : wrt.WriteLine("230 Logged in")
                        Case "OPTS", "TYPE", "MODE", "STRU", "NOOP" : wrt.WriteLine("200 OK")
                        Case "SYST" : wrt.WriteLine("215 UNIX Type: L8")
                        Case "FEAT" : wrt.WriteLine("211-Features:" & vbCrLf & " PASV" & vbCrLf & "211 End")
                        Case "PWD", "XPWD" : wrt.WriteLine("257 """ & strCwd & """ is the current directory")
                        Case "CWD", "XCWD" : strCwd = RemotePath(strCwd, strArg) : wrt.WriteLine("250 Directory is " & strCwd)
                        Case "CDUP", "XCUP" : strCwd = RemotePath(strCwd, "..") : wrt.WriteLine("250 Directory is " & strCwd)
                        Case "MKD", "XMKD"
                            Directory.CreateDirectory(LocalPath(RemotePath(strCwd, strArg)))
                            wrt.WriteLine("257 """ & RemotePath(strCwd, strArg) & """ created")
                        Case "PASV"
                            If lsnData IsNot Nothing Then lsnData.Stop()
                            lsnData = New TcpListener(IPAddress.Loopback, 0)
                            lsnData.Start()
                            Dim intDataPort = CType(lsnData.LocalEndpoint, IPEndPoint).Port
                            wrt.WriteLine("227 Entering Passive Mode (127,0,0,1," & (intDataPort \ 256) & "," & (intDataPort Mod 256) & ")")
                        Case "STOR"
                            If lsnData Is Nothing Then
                                wrt.WriteLine("425 Use PASV first")
                            Else
                                Dim strFile = LocalPath(RemotePath(strCwd, strArg))
                                Directory.CreateDirectory(Path.GetDirectoryName(strFile))
                                wrt.WriteLine("150 Opening data connection for " & Path.GetFileName(strFile))
                                Using tcpData = lsnData.AcceptTcpClient(), stmFile = File.Create(strFile)
                                    tcpData.GetStream().CopyTo(stmFile)
                                End Using
                                lsnData.Stop() : lsnData = Nothing
                                Console.WriteLine("stored " & strFile)
                                wrt.WriteLine("226 Transfer complete")
                            End If
                        Case "QUIT"
                            wrt.WriteLine("221 Goodbye")
                            Exit Do
                        Case Else
                            ' EPSV, PORT, EPRT, RETR, LIST and the rest: this server only takes uploads in passive mode.
                            wrt.WriteLine("502 Command not implemented")
                    End Select
                Loop
            Catch ex As Exception
                Console.WriteLine("session ended: " & ex.Message)
            End Try
        End Using
        tcpClient.Close()
        If lsnData IsNot Nothing Then lsnData.Stop()
    End Sub

    ''' <summary>
    ''' Resolves a remote path against the current one. ".." never climbs above "/", and characters a
    ''' file name cannot hold are dropped, so every path stays inside the uploads folder.
    ''' </summary>
    Private Function RemotePath(strCwd As String, strArg As String) As String
        Dim lstParts As New List(Of String)
        If Not strArg.StartsWith("/") Then strArg = strCwd & "/" & strArg
        For Each strPart In Split(strArg, "/")
            strPart = String.Concat(strPart.Where(Function(c) Not Path.GetInvalidFileNameChars().Contains(c)))
            If strPart = ".." Then
                If lstParts.Count > 0 Then lstParts.RemoveAt(lstParts.Count - 1)
            ElseIf strPart <> "" And strPart <> "." Then
                lstParts.Add(strPart)
            End If
        Next
        Return "/" & String.Join("/", lstParts)
    End Function

    Private Function LocalPath(strRemote As String) As String
        Return Path.Combine(strRoot, strRemote.TrimStart("/"c).Replace("/"c, Path.DirectorySeparatorChar))
    End Function

End Module
