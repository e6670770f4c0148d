Imports System.Reflection
Imports System.Runtime.ExceptionServices
Imports System.Threading
Imports StandAlone_E_Forms_Creator

' The tests share the settings and one UI thread, so they run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Starts the program's form as the program does, on folders of the test's own, and waits for it.
''' </summary>
Friend Module FormHarness

    Private CurrentRoot As String
    Private ReadOnly UiWork As New Concurrent.BlockingCollection(Of Action)
    Private UiThread As Thread

    ''' <summary>
    ''' Points every setting at new folders under one root, in capitals, as the master lookup
    ''' upper-cases its path, and returns that root.
    ''' </summary>
    Friend Function UseNewFolders(Optional ByVal autoPick As String = "NO") As String
        Dim root As String = "/EFORMSTESTS/" & Guid.NewGuid().ToString("N").ToUpper() & "/"
        CurrentRoot = root
        Dim settings = StandAlone_E_Forms_Creator.My.MySettings.Default
        settings("UploadDataXMLPath") = root & "PARAMETER/"
        settings("MasterData") = root & "MASTERDATA/"
        settings("IPOTemplatePath") = root & "TEMPLATES/"
        settings("DestinationSuccessPath") = root & "FORMS/"
        settings("MergeDirectoryPath") = root & "MERGED/"
        settings("MergeFileDirectoryname") = "MergedForms"
        settings("ERRORLOGPATH") = root
        settings("JoinPdf") = "YES"
        settings("ReducePDFSize") = "YES"
        settings("AutoPick") = autoPick
        settings("AutoPickParameterpath") = root & "AUTOPICK/PARAMETER/"
        settings("AutoPickParameter_Bkppath") = root & "AUTOPICK/PARAMETER_BKP/"
        settings("AutoPickTemplatepath") = root & "AUTOPICK/TEMPLATES/"
        settings("AutoPickTemplate_BKPpath") = root & "AUTOPICK/TEMPLATES_BKP/"
        settings("AutoPick_MasterParameterpath") = root & "AUTOPICK/MASTER/"
        settings("AutoPick_MasterParameter_Bkppath") = root & "AUTOPICK/MASTER_BKP/"
        Directory.CreateDirectory(root & "INPUT/")
        Return root
    End Function

    ''' <summary>
    ''' Runs test on the UI thread against its default instance of FileUpload, the one the program's
    ''' log methods write to, shown so that its Load runs. The folders are removed after. One UI thread
    ''' serves every test, as Mono posts the BackgroundWorker's completion to the first UI thread.
    ''' </summary>
    Friend Sub RunForm(ByVal test As Action(Of FileUpload))
        Dim failure As ExceptionDispatchInfo = Nothing
        Dim done As New ManualResetEventSlim()
        ' The ticks are read from ../images/checked.png, so run from src/ as the README starts it.
        Dim top As String = AppDomain.CurrentDomain.BaseDirectory
        While Not Directory.Exists(Path.Combine(top, "images"))
            top = Path.GetDirectoryName(top.TrimEnd("/"c))
        End While
        Directory.SetCurrentDirectory(Path.Combine(top, "src"))
        If UiThread Is Nothing Then
            UiThread = New Thread(
                Sub()
                    For Each work As Action In UiWork.GetConsumingEnumerable()
                        work()
                    Next
                End Sub)
            UiThread.IsBackground = True
            UiThread.SetApartmentState(ApartmentState.STA)
            UiThread.Start()
        End If
        UiWork.Add(
            Sub()
                Dim form As FileUpload = StandAlone_E_Forms_Creator.My.MyProject.Forms.FileUpload
                Try
                    form.Show()
                    Application.DoEvents()
                    test(form)
                Catch ex As Exception
                    failure = ExceptionDispatchInfo.Capture(ex)
                Finally
                    form.Close()
                    done.Set()
                End Try
            End Sub)
        done.Wait()
        Directory.Delete(CurrentRoot, True)
        If failure IsNot Nothing Then failure.Throw()
    End Sub

    ''' <summary>
    ''' Pumps the UI thread's messages until condition holds or the seconds run out.
    ''' </summary>
    Friend Function WaitFor(ByVal condition As Func(Of Boolean), Optional ByVal seconds As Integer = 60) As Boolean
        Dim until As DateTime = DateTime.Now.AddSeconds(seconds)
        While DateTime.Now < until
            Application.DoEvents()
            If condition() Then Return True
            Thread.Sleep(20)
        End While
        Return condition()
    End Function

    ''' <summary>
    ''' Runs action while a timer closes every message box it opens, and returns their texts.
    ''' </summary>
    Friend Function ClosingMessageBoxes(ByVal form As Form, ByVal action As Action) As List(Of String)
        Dim shown As New List(Of String)
        Using closer As New Windows.Forms.Timer With {.Interval = 50}
            AddHandler closer.Tick,
                Sub()
                    For Each box As Form In Application.OpenForms.Cast(Of Form).Where(Function(f) f IsNot form).ToList()
                        Dim text As FieldInfo = box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                        shown.Add(If(text Is Nothing, box.Text, CStr(text.GetValue(box))))
                        box.Close()
                    Next
                End Sub
            closer.Start()
            action()
        End Using
        Return shown
    End Function

End Module
