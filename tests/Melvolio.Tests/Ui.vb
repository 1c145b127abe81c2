Imports System.Reflection
Imports System.Threading

''' <summary>
''' Starts the program through its own start (My.MyApplication.Main) on one UI thread, runs test
''' code on that thread, and answers the dialogs the jobs open: queued answers first, then message
''' boxes (recorded, answered with No, else OK), and any other dialog closed after 20 seconds.
''' </summary>
Public Module Ui
    Private uiThread As Thread
    Private ReadOnly started As New ManualResetEvent(False)
    Private ReadOnly answers As New List(Of KeyValuePair(Of Func(Of Form, Boolean), Action(Of Form)))
    Private ReadOnly seen As New Dictionary(Of Form, Date)
    ''' <summary>The text of every message box the program showed, oldest first.</summary>
    Public ReadOnly Messages As New List(Of String)
    ''' <summary>The folder of Melvolio.exe and its support files.</summary>
    Public ReadOnly AppDir As String = Path.GetDirectoryName(GetType(Melvolio.frmMain).Assembly.Location)

    ''' <summary>The program's main window, once it is shown.</summary>
    Public Main As Melvolio.frmMain

    ''' <summary>Starts the program once, answering its start prompts.</summary>
    Public Sub Start()
        SyncLock started
            If uiThread IsNot Nothing Then Return
            SaveSetting("Melvolio", "Settings", "Registered", "Y")
            uiThread = New Thread(Sub()
                                      Dim t As New System.Windows.Forms.Timer With {.Interval = 100}
                                      AddHandler t.Tick, AddressOf Tick
                                      t.Start()
                                      ' The same default instance that the start's OnCreateMainForm shows.
                                      Main = Melvolio.My.MyProject.Forms.frmMain
                                      AddHandler Main.Shown, Sub() started.Set()
                                      Melvolio.My.MyApplication.Main(New String() {})
                                  End Sub)
            uiThread.SetApartmentState(ApartmentState.STA)
            uiThread.IsBackground = True
            uiThread.Start()
        End SyncLock
        Assert.True(started.WaitOne(60000), "the main window did not start")
    End Sub

    ''' <summary>Runs the action on the UI thread and hands back its failure.</summary>
    Public Sub Run(action As Action)
        Start()
        Dim err As Exception = Nothing
        Main.Invoke(New MethodInvoker(Sub()
                                          Try
                                              ' Earlier steps' fonts are finalized while this thread waits:
                                              ' libgdiplus frees them unsafely while another thread uses fonts.
                                              GC.Collect()
                                              GC.WaitForPendingFinalizers()
                                              action()
                                          Catch ex As Exception
                                              err = ex
                                          End Try
                                      End Sub))
        If err IsNot Nothing Then Throw New Exception(err.ToString(), err)
    End Sub

    ''' <summary>Queues an answer for the next form that fits.</summary>
    Public Sub Answer(fits As Func(Of Form, Boolean), act As Action(Of Form))
        SyncLock answers
            answers.Add(New KeyValuePair(Of Func(Of Form, Boolean), Action(Of Form))(fits, act))
        End SyncLock
    End Sub

    ''' <summary>Queues an answer for the next form of type T.</summary>
    Public Sub Answer(Of T As Form)(act As Action(Of T))
        Answer(Function(f) TypeOf f Is T, Sub(f) act(DirectCast(f, T)))
    End Sub

    ''' <summary>Queues a click on the button of the next message box whose text holds the words.</summary>
    Public Sub Press(words As String, button As String)
        Answer(Function(f) MessageText(f) IsNot Nothing AndAlso MessageText(f).Contains(words),
               Sub(f) ClickButton(f, button))
    End Sub

    ''' <summary>Queues the file name for the next open or save dialog.</summary>
    Public Sub PickFile(fileName As String)
        Answer(Function(f) FileDialogOf(f) IsNot Nothing,
               Sub(f)
                   Dim d = FileDialogOf(f)
                   Dim flags = BindingFlags.NonPublic Or BindingFlags.Instance
                   DirectCast(GetType(FileDialog).GetField("fileNameComboBox", flags).GetValue(d), ComboBox).Text = fileName
                   DirectCast(GetType(FileDialog).GetField("openSaveButton", flags).GetValue(d), Button).PerformClick()
               End Sub)
    End Sub

    ''' <summary>Clears the recorded messages and any answers left over.</summary>
    Public Sub Reset()
        SyncLock answers
            answers.Clear()
            Messages.Clear()
        End SyncLock
    End Sub

    ''' <summary>The file dialog behind a form, if it is one.</summary>
    Private Function FileDialogOf(f As Form) As FileDialog
        Dim fld = f.GetType().GetField("owner", BindingFlags.NonPublic Or BindingFlags.Instance)
        If fld Is Nothing Then Return Nothing
        Return TryCast(fld.GetValue(f), FileDialog)
    End Function

    ''' <summary>The text of a message box form, or Nothing for other forms.</summary>
    Public Function MessageText(f As Form) As String
        Dim fld = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
        If fld Is Nothing Then Return Nothing
        Return CStr(fld.GetValue(f))
    End Function

    ''' <summary>Clicks the button whose text (without "&amp;") is the given one.</summary>
    Public Function ClickButton(f As Control, text As String) As Boolean
        For Each c As Control In f.Controls
            If TypeOf c Is Button AndAlso c.Text.Replace("&", "") = text Then
                DirectCast(c, Button).PerformClick()
                Return True
            End If
            If ClickButton(c, text) Then Return True
        Next
        Return False
    End Function

    Private Sub Tick(sender As Object, e As EventArgs)
        Dim forms = Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Visible AndAlso x.Modal).ToList()
        For Each f In forms
            ' Mono's file dialog makes thumbnails of a folder's pictures on a thread that waits on this one,
            ' and deadlocks if the dialog closes meanwhile: a file dialog is answered after half a second.
            If FileDialogOf(f) IsNot Nothing Then
                If Not seen.ContainsKey(f) Then seen(f) = Now
                If (Now - seen(f)).TotalSeconds < 0.5 Then Continue For
            End If
            Dim act As Action(Of Form) = Nothing
            SyncLock answers
                Dim i = answers.FindIndex(Function(a) a.Key(f))
                If i >= 0 Then
                    act = answers(i).Value
                    answers.RemoveAt(i)
                End If
            End SyncLock
            If act IsNot Nothing Then
                seen.Remove(f)
                act(f)
                Continue For
            End If
            Dim text = MessageText(f)
            If text IsNot Nothing Then
                SyncLock answers
                    Messages.Add(text)
                End SyncLock
                If Not ClickButton(f, "No") Then If Not ClickButton(f, "OK") Then f.Close()
            ElseIf Not seen.ContainsKey(f) Then
                seen(f) = Now
            ElseIf (Now - seen(f)).TotalSeconds > 20 Then
                SyncLock answers
                    Messages.Add("unanswered: " & f.Name)
                End SyncLock
                seen.Remove(f)
                f.Close()
            End If
        Next
    End Sub
End Module
