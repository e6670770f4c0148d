' Turns parameter XML files into filled PDF application forms. Files come either from hand uploads
' or, when the AutoPick setting is YES, from watch folders that a background thread polls, pausing
' five minutes after each cycle. Each cycle first moves any new template zip, master XML and
' parameter XML from the watch folders into the working folders, unzipping where needed.
' InitiatePDFWorks_new then reads each parameter file listed in lbFileList, loads the master file
' for its symbol into the shared Ds_AsbaformsCreationData, and calls CreateIPOPDF_Orginal once per
' PrintingData row. JoinPdf can then merge a batch's PDFs into one file. Code off the UI thread
' reaches controls only through Invoke, and the per-file tables, the batch fields, StopFlag and
' Processingflag are form-level state that a second concurrent run would collide with.
Imports System.IO
Imports System.IO.Directory
Imports System.Data.SQLClient
Imports System.Threading
Imports System.ComponentModel
Imports System.Data.OleDb
Imports System.Data
Imports System.Xml
Imports System.Xml.XPath
Imports ExtractZip.Class1


Public Class FileUpload

    ''' <summary>
    ''' Set True by InitiatePDFWorks_new for the length of a run and reset to False on each of its
    ''' exits; DoProcess only starts a new polling cycle while it is False.
    ''' </summary>
    Public Processingflag As Boolean = False

    Dim DoneZips As New List(Of String)
    Dim DoneUploads As New List(Of String)
    ''' <summary>
    ''' BATCHID, ddlsymbolVALUE and ddlsymbolITEMTEXT are copied from the first PrintingData row of
    ''' the file being processed. BATCHID names the output folder and the merged file, and
    ''' ddlsymbolITEMTEXT prefixes every generated PDF name.
    ''' </summary>
    Dim BATCHID As String
    Dim ddlsymbolVALUE As String
    Dim ddlsymbolITEMTEXT As String
    ''' <summary>
    ''' Repat type of the application being drawn, set at the start of CreateIPOPDF_Orginal and
    ''' compared with NR and R when it places the CATEGORY checkmarks.
    ''' </summary>
    Dim ddlRepATITEMTEXT As String

    ''' <summary>
    ''' Holds the FieldMapping, IpoTemplate and PrintingData tables for the one parameter file in
    ''' progress. Tables.Add fails on a second table of the same name, so the run clears these
    ''' tables after each file and in its error handler. CheckOriganalFile and CheckForm2AFile reach
    ''' IpoTemplate as Tables(1), which depends on that add order.
    ''' </summary>
    Dim Ds_AsbaformsCreationData As New DataSet

    ''' <summary>
    ''' Raised by the Cancel button or by a missing template file. The PDF loop reads it before each
    ''' application row and ends the run when it is set. InitiatePDFWorks_new sets it back to False
    ''' when it starts, so a Cancel pressed before a run has no effect on that run.
    ''' </summary>
    Dim StopFlag As Boolean = False

    ''' <summary>
    ''' Turns on progress reporting and cancellation for BackgroundWorker1, which btnCreate uses to
    ''' run InitiatePDFWorks_new away from the UI thread.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        BackgroundWorker1.WorkerReportsProgress = True
        BackgroundWorker1.WorkerSupportsCancellation = True
    End Sub

#Region "Public Functions"
#Region "Public Capsules"
    ''' <summary>
    ''' Signature shared by the two status writers, so that Invoke can run either of them on the UI
    ''' thread with the message as its single argument.
    ''' </summary>
    Public Delegate Sub STATUSUPDATE(ByVal lStatusMess As String)
#End Region
    ''' <summary>
    ''' Returns True only when it made the folder; an existing folder and a failure both give False,
    ''' and a failure is also appended to the day's error log. Every caller ignores the result and
    ''' only uses the call to make sure the folder exists before copying into it.
    ''' </summary>
    Private Function CreateDirectory(ByVal ldirectorypath As String) As Boolean


        Try

            If (Directory.Exists(ldirectorypath)) Then
                'Directory Already Exists
                Return False
            Else
                Directory.CreateDirectory(ldirectorypath)
                Return True
            End If
        Catch ex As Exception
            WriteInFile(DateTime.Now.ToString("dd-MMM-yyyy"), ex.ToString())
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Lists only the .xml files directly in the folder, matching the extension case-insensitively,
    ''' so zips and other files in a working folder never reach the lists or the PDF run. A missing
    ''' folder makes GetFiles throw.
    ''' </summary>
    Private Function GetDirectory(ByVal ldirectorypath As String) As FileInfo()

        Dim currDirInfo As New DirectoryInfo(ldirectorypath)
        Return currDirInfo.GetFiles().Where(Function(f) f.Extension.ToLower = ".xml").ToArray

    End Function

    ''' <summary>
    ''' Refreshes both list boxes from the working folders. Each step goes through Invoke, so this
    ''' can be called from DoProcess's thread or from the BackgroundWorker. The items are FileInfo
    ''' objects, and InitiatePDFWorks_new reads them back from lbFileList and casts each one to
    ''' FileInfo.
    ''' </summary>
    Private Sub DisplayDirectory()
        Me.Invoke(New MethodInvoker(Sub() lbFileList.Items.Clear()))

        Me.Invoke(New MethodInvoker(Sub() lbFileList.Items.AddRange(GetDirectory(My.Settings.UploadDataXMLPath))))

        Me.Invoke(New MethodInvoker(Sub() lblMaster.Items.Clear()))

        Me.Invoke(New MethodInvoker(Sub() lblMaster.Items.AddRange(GetDirectory(My.Settings.MasterData))))
    End Sub

    ''' <summary>
    ''' Body of the AutoPick thread. It never returns: each cycle pulls new files from the watch
    ''' folders and then builds PDFs for everything listed.
    ''' </summary>
    Private Sub DoProcess()

        While (True)
            If Processingflag = False Then
                ' A watch-folder file that fails ends this cycle, logged, and is tried again next cycle.
                Try
                    ' Order matters: templates and master data are put in place before the new
                    ' parameter file is moved in, and before InitiatePDFWorks_new checks that the
                    ' master file and template files it needs exist.
                    LoadTemplate()
                    LoadMasterXml()
                    LoadParameterFile()
                    InitiatePDFWorks_new()
                Catch ex As Exception
                    WriteInFile(DateTime.Now.ToString("dd-MMM-yyyy"), ex.ToString)
                    Invoke(New STATUSUPDATE(AddressOf lblErrStatusMessUpdate), "Error Occured. Please check the error file for details. Path: " & My.Settings.ERRORLOGPATH)
                End Try

                ' Pauses 300000 ms, that is five minutes, before the next cycle.
                Thread.Sleep(300000)

            End If
        End While
    End Sub
    ''' <summary>
    ''' Takes at most one file per cycle from the master watch folder: the one with the latest
    ''' LastWriteTime. Other files wait for later cycles. A plain XML must contain a FieldMapping
    ''' table; it is copied into MasterData and then deleted. A zip is unpacked into MasterData, and
    ''' the original is backed up with a time suffix before it is deleted. Paths are built by plain
    ''' concatenation, so these folder settings need a trailing separator.
    ''' </summary>
    Private Sub LoadMasterXml()

        Dim LMasterPath As String = My.Settings.AutoPick_MasterParameterpath
        Dim LMasterDirName As New DirectoryInfo(LMasterPath)

        Dim LMasterCopyPath As String = My.Settings.AutoPick_MasterParameter_Bkppath


        ' An empty watch folder skips the whole step, including the list refresh.
        If LMasterDirName.GetFiles().Length = 0 Then
        Else
            Dim latestFile As FileInfo = LMasterDirName.GetFiles().OrderByDescending(Function(f) f.LastWriteTime).First()
            Dim _ds As DataSet = New DataSet
            ' The type test uses the last three characters of the file name. Any name not ending
            ' in zip, in any case, is read as XML. A name shorter than three characters makes
            ' Substring throw, which ends the cycle in DoProcess's catch.
            If (Path.GetFileName(latestFile.FullName).Substring(Path.GetFileName(latestFile.FullName).Length - 3)).ToLower <> "zip" Then

                Try
                    _ds.ReadXml(latestFile.FullName)

                    ' An XML that parses but has no FieldMapping table is reported and left in the
                    ' watch folder, so it is reported again each cycle while it stays the newest
                    ' file. Exit Sub also skips the list refresh.
                    If Not _ds.Tables.Contains("FieldMapping") Then

                        Invoke(New STATUSUPDATE(AddressOf lblErrStatusMessUpdate), "Invalid XML is uploaded. Please Upload Correct XML:- " & latestFile.FullName)
                        Exit Sub

                    End If

                    CreateDirectory(My.Settings.MasterData)
                    ' Overwrites any master file of the same name. InitiatePDFWorks_new later
                    ' looks for the one named after the symbol with _ipo.xml.
                    File.Copy(latestFile.FullName, My.Settings.MasterData & Path.GetFileName(latestFile.FullName), True)

                    ' The delete runs only after the copy succeeded, so a failed copy throws out
                    ' of this method and leaves the source to be picked up again.
                    File.Delete(LMasterPath & IO.Path.GetFileName(latestFile.FullName))
                Catch ex As XmlException


                    ' Only XML parse errors are handled here: the file is reported in red, logged
                    ' and left in place. IO errors from the copy or delete propagate to DoProcess.
                    Invoke(New STATUSUPDATE(AddressOf lblErrStatusMessUpdate), "Invalid XML is uploaded. Please Upload Correct XML:- " & latestFile.FullName)
                    WriteInFile(DateTime.Now.ToString("dd-MMM-yyyy"), ex.ToString)


                    Exit Sub
                End Try

            Else

                CreateDirectory(My.Settings.MasterData)
                File.Copy(latestFile.FullName, My.Settings.MasterData & Path.GetFileName(latestFile.FullName), True)
                ' The zip copy in MasterData is passed to Extract with MasterData as the target,
                ' and the copy is deleted afterwards.
                Dim _extctr As ExtractZip.Class1 = New ExtractZip.Class1
                _extctr.Extract(My.Settings.MasterData & Path.GetFileName(latestFile.FullName), My.Settings.MasterData)
                File.Delete(My.Settings.MasterData & Path.GetFileName(latestFile.FullName))

                ' The backup name is the original name plus
                ' _day_month_year_hour_minute_millisecond, unpadded and without seconds; for a.zip
                ' at 14:07 with 250 ms it ends in _14_7_250. Only zip uploads get a backup.
                File.Copy(LMasterPath & Path.GetFileName(latestFile.FullName), LMasterCopyPath & Path.GetFileName(latestFile.FullName) & "_" & Now.Day.ToString & "_" & Now.Month.ToString & "_" & Now.Year.ToString & "_" & Now.Hour.ToString & "_" & Now.Minute.ToString & "_" & Now.Millisecond.ToString())

                File.Delete(LMasterPath & Path.GetFileName(latestFile.FullName))
                Invoke(New STATUSUPDATE(AddressOf lblStatusMessUpdate), "Xml Parameter Ready For Processing:- " & latestFile.FullName)

            End If

            ' Refreshes the lists so that the master and parameter lists show what this step just
            ' added.
            DisplayDirectory()
            _ds.Tables.Clear()

        End If


    End Sub
    ''' <summary>
    ''' Same pattern as LoadMasterXml, applied to the parameter watch folder. One newest file is
    ''' taken per cycle. An XML must contain PrintingData and lands in UploadDataXMLPath. A zip is
    ''' unpacked there and backed up to AutoPickParameter_Bkppath.
    ''' </summary>
    Private Sub LoadParameterFile()

        Dim XmlPath As String = My.Settings.AutoPickParameterpath
        Dim ParaDirName As New DirectoryInfo(XmlPath)

        Dim ParameterCopyPath As String = My.Settings.AutoPickParameter_Bkppath


        If ParaDirName.GetFiles().Length = 0 Then
        Else
            Dim latestFile As FileInfo = ParaDirName.GetFiles().OrderByDescending(Function(f) f.LastWriteTime).First()
            Dim _ds As DataSet = New DataSet
            ' The same last-three-characters test decides between XML and zip, with the same
            ' failure on names shorter than three characters.
            If (Path.GetFileName(latestFile.FullName).Substring(Path.GetFileName(latestFile.FullName).Length - 3)).ToLower <> "zip" Then

                Try
                    _ds.ReadXml(latestFile.FullName)

                    ' A parameter XML without PrintingData is reported and stays in the watch
                    ' folder, to be reported again on later cycles while it is the newest file.
                    If Not _ds.Tables.Contains("PrintingData") Then

                        Invoke(New STATUSUPDATE(AddressOf lblErrStatusMessUpdate), "Invalid XML is uploaded. Please Upload Correct XML:- " & latestFile.FullName)
                        Exit Sub

                    End If


                    CreateDirectory(My.Settings.UploadDataXMLPath)
                    File.Copy(latestFile.FullName, My.Settings.UploadDataXMLPath & Path.GetFileName(latestFile.FullName), True)
                    ' Deletes by the file's full path, not by the watch-folder setting plus the
                    ' name.
                    File.Delete(latestFile.FullName)


                Catch ex As XmlException


                    Invoke(New STATUSUPDATE(AddressOf lblErrStatusMessUpdate), "Invalid XML is uploaded. Please Upload Correct XML:- " & latestFile.FullName)
                    WriteInFile(DateTime.Now.ToString("dd-MMM-yyyy"), ex.ToString)


                    Exit Sub
                End Try
            Else

                CreateDirectory(My.Settings.UploadDataXMLPath)
                File.Copy(latestFile.FullName, My.Settings.UploadDataXMLPath & Path.GetFileName(latestFile.FullName), True)
                Dim _extctr As ExtractZip.Class1 = New ExtractZip.Class1
                _extctr.Extract(My.Settings.UploadDataXMLPath & Path.GetFileName(latestFile.FullName), My.Settings.UploadDataXMLPath)
                File.Delete(My.Settings.UploadDataXMLPath & Path.GetFileName(latestFile.FullName))

                File.Copy(XmlPath & Path.GetFileName(latestFile.FullName), ParameterCopyPath & Path.GetFileName(latestFile.FullName) & "_" & Now.Day.ToString & "_" & Now.Month.ToString & "_" & Now.Year.ToString & "_" & Now.Hour.ToString & "_" & Now.Minute.ToString & "_" & Now.Millisecond.ToString())
                File.Delete(XmlPath & Path.GetFileName(latestFile.FullName))
                Invoke(New STATUSUPDATE(AddressOf lblStatusMessUpdate), "Xml Parameter Ready For Processing:- " & latestFile.FullName)

            End If

            ' InitiatePDFWorks_new iterates lbFileList, not the folder, so this refresh is what
            ' puts the new parameter file into the run that follows in the same cycle.
            DisplayDirectory()
            _ds.Tables.Clear()

        End If


    End Sub

    ''' <summary>
    ''' Accepts only zip archives from the template watch folder. The newest one is unpacked into
    ''' IPOTemplatePath, where CreateIPOPDF_Orginal and the template checks look for template files,
    ''' and is then backed up and removed. A non-zip file is reported but left in place, so it is
    ''' reported again each cycle while it is the newest file.
    ''' </summary>
    Private Sub LoadTemplate()

        Dim LTemplatePath As String = My.Settings.AutoPickTemplatepath
        Dim Tplbkp As String = My.Settings.AutoPickTemplate_BKPpath

        Dim TempDirName As New DirectoryInfo(LTemplatePath)

        If TempDirName.GetFiles().Length = 0 Then
        Else
            Dim latestFile As FileInfo = TempDirName.GetFiles().OrderByDescending(Function(f) f.LastWriteTime).First()
            Dim TemplatePath As String = (My.Settings.IPOTemplatePath)
            If (Path.GetFileName(latestFile.FullName).Substring(Path.GetFileName(latestFile.FullName).Length - 3)).ToLower <> "zip" Then

                Invoke(New STATUSUPDATE(AddressOf lblErrStatusMessUpdate), "Only Zip Files allowed for Configs:- " & latestFile.FullName)


            Else

                ' IPOTemplatePath is also the value forced into every ASIT_FILEPATH, so the
                ' archive's files have to match the FULLFILEPATH entries relative to this folder.
                CreateDirectory(TemplatePath)
                File.Copy(latestFile.FullName, TemplatePath & Path.GetFileName(latestFile.FullName), True)
                Dim _extctr As ExtractZip.Class1 = New ExtractZip.Class1
                _extctr.Extract(TemplatePath & Path.GetFileName(latestFile.FullName), TemplatePath)
                File.Delete(TemplatePath & Path.GetFileName(latestFile.FullName))

                File.Copy(LTemplatePath & Path.GetFileName(latestFile.FullName), Tplbkp & Path.GetFileName(latestFile.FullName) & "_" & Now.Day.ToString & "_" & Now.Month.ToString & "_" & Now.Year.ToString & "_" & Now.Hour.ToString & "_" & Now.Minute.ToString & "_" & Now.Millisecond.ToString())
                File.Delete(LTemplatePath & Path.GetFileName(latestFile.FullName))
                Invoke(New STATUSUPDATE(AddressOf lblStatusMessUpdate), "Templates Uplaoded For Processing:- " & latestFile.FullName)

            End If


        End If


    End Sub
#End Region

#Region "File_Locations"
#Region "Form_Button_Events"

#Region "Parameter File Buttons"
    ''' <summary>
    ''' Only records the chosen path; nothing is copied until btnUploadXML is clicked.
    ''' </summary>
    Private Sub btnLoadXML_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLoadXML.Click
        Dim _Ofd As New OpenFileDialog
        _Ofd.CheckFileExists = True
        _Ofd.AddExtension = True
        _Ofd.Multiselect = False
        _Ofd.Filter = "XML files (*.xml)|*.xml|Zip Files (*.zip)|*.zip"
        If _Ofd.ShowDialog() = Windows.Forms.DialogResult.OK Then
            txtSourcePath.Text = _Ofd.FileName
        End If

    End Sub

    ''' <summary>
    ''' Manual counterpart of LoadParameterFile. It validates and copies, or unpacks, the chosen
    ''' file into UploadDataXMLPath but leaves the source file where it is and makes no backup. It
    ''' runs on the UI thread, where Invoke calls the status writer directly, and it reports invalid
    ''' XML in blue through lblStatusMessUpdate.
    ''' </summary>
    Private Sub btnUpload_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUploadXML.Click
        Dim _ds As DataSet = New DataSet
        ' A blank path does nothing; any other text not ending in zip is treated as XML.
        If txtSourcePath.Text.Trim = "" Then Exit Sub
        If (Path.GetFileName(txtSourcePath.Text).Substring(Path.GetFileName(txtSourcePath.Text).Length - 3)).ToLower <> "zip" Then

            Try


                ' Only XmlException is caught below; other errors from ReadXml or File.Copy leave
                ' this handler.
                _ds.ReadXml(txtSourcePath.Text)


                If Not _ds.Tables.Contains("PrintingData") Then

                    Invoke(New STATUSUPDATE(AddressOf lblStatusMessUpdate), "Invalid XML is uploaded. Please Upload Correct XML:- " & txtSourcePath.Text)
                    txtSourcePath.Clear()
                    Exit Sub

                End If

                CreateDirectory(My.Settings.UploadDataXMLPath)
                File.Copy(txtSourcePath.Text, My.Settings.UploadDataXMLPath & Path.GetFileName(txtSourcePath.Text), True)


            Catch ex As XmlException


                Invoke(New STATUSUPDATE(AddressOf lblStatusMessUpdate), "Invalid XML is uploaded. Please Upload Correct XML:- " & txtSourcePath.Text)
                txtSourcePath.Clear()
                WriteInFile(DateTime.Now.ToString("dd-MMM-yyyy"), ex.ToString)


                Exit Sub
            End Try

        Else

            ' The zip is copied into the upload folder, unpacked there, and the copy deleted.
            CreateDirectory(My.Settings.UploadDataXMLPath)
            File.Copy(txtSourcePath.Text, My.Settings.UploadDataXMLPath & Path.GetFileName(txtSourcePath.Text), True)
            Dim _extctr As ExtractZip.Class1 = New ExtractZip.Class1
            _extctr.Extract(My.Settings.UploadDataXMLPath & Path.GetFileName(txtSourcePath.Text), My.Settings.UploadDataXMLPath)
            File.Delete(My.Settings.UploadDataXMLPath & Path.GetFileName(txtSourcePath.Text))

            Dim msg As String = Path.GetFileName(txtSourcePath.Text) & " is Uploaded Successfully."
            Invoke(New STATUSUPDATE(AddressOf lblStatusMessUpdate), msg)
        End If


        ' Reached after a successful XML copy or zip unpack; only the zip path shows a success
        ' message.
        txtSourcePath.Clear()

        DisplayDirectory()

        _ds.Tables.Clear()
    End Sub

#End Region


    ''' <summary>
    ''' Checks that UploadDataXMLPath is on an existing drive that is not optical, creates the
    ''' working folders, then sets the form up for AutoPick or manual mode. Any exception, including
    ''' the two it throws itself, is shown in the log box and leaves the rest of the setup undone.
    ''' </summary>
    Private Sub FileUpload_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim drive As String = ""

        Try
            Dim drives() As String = System.IO.Directory.GetLogicalDrives
            ' GetPathRoot returns a root such as C:\, which is the form GetLogicalDrives returns,
            ' and Contains compares exactly. A relative path such as data\in has an empty root and
            ' fails this test, and so does a lower-case drive letter.
            If (Not drives.Contains(System.IO.Path.GetPathRoot(My.Settings.UploadDataXMLPath))) Then
                drive = "Drive " & (System.IO.Path.GetPathRoot(My.Settings.UploadDataXMLPath)) & " does not Exists. Please mention proper path in the config file."
                Invoke(New STATUSUPDATE(AddressOf lblStatusMessUpdate), drive)
                Throw New Exception("CUSTOM ERROR THROWN: Drive " & System.IO.Path.GetPathRoot(My.Settings.UploadDataXMLPath) & " does not Exists. " & DateTime.Now.ToString)
            End If
            For Each d In drives
                ' The drive type is taken from the upload path's root; an optical drive stops
                ' setup with an error.
                Dim dr As New System.IO.DriveInfo(System.IO.Path.GetPathRoot(My.Settings.UploadDataXMLPath))
                If dr.DriveType = IO.DriveType.CDRom Then
                    drive = "Drive " & (System.IO.Path.GetPathRoot(My.Settings.UploadDataXMLPath)) & " is a Optical Drive. Please mention proper path in the config file."
                    Invoke(New STATUSUPDATE(AddressOf lblStatusMessUpdate), drive)

                    Throw New Exception("CUSTOM ERROR THROWN: Drive " & System.IO.Path.GetPathRoot(My.Settings.UploadDataXMLPath) & " is a Optical Drive. " & DateTime.Now.ToString)
                End If
            Next
            CreateDirectory(My.Settings.UploadDataXMLPath)
            CreateDirectory(My.Settings.MasterData)
            ' The setting is compared case-insensitively; only YES creates the watch, backup and
            ' merge folders.
            If My.Settings.AutoPick.ToUpper = "YES" Then
                CreateDirectory(My.Settings.AutoPickParameter_Bkppath)
                CreateDirectory(My.Settings.AutoPickTemplate_BKPpath)
                CreateDirectory(My.Settings.AutoPickParameterpath)
                CreateDirectory(My.Settings.AutoPickTemplatepath)
                CreateDirectory(My.Settings.AutoPick_MasterParameterpath)
                CreateDirectory(My.Settings.AutoPick_MasterParameter_Bkppath)
                CreateDirectory(My.Settings.MergeDirectoryPath)
            End If

            DisplayDirectory()
            lblParaPath.Text = "Parameter File Path : "
            lblTempPath.Text = "Templates File Path : "
            txtParameter.Text = My.Settings.UploadDataXMLPath

            TextBox1.Text = My.Settings.IPOTemplatePath
            txtMasterxmlpath.Text = My.Settings.MasterData
            txtMasterxmlpath.ForeColor = Color.Blue
            txtParameter.ForeColor = Color.Blue
            TextBox1.ForeColor = Color.Blue
            ' AutoPick mode hides every manual upload control and disables btnCreate, so PDF runs
            ' come only from DoProcess. The path boxes show the watch folders instead.
            If My.Settings.AutoPick.ToUpper = "YES" Then
                btnLoadXML.Visible = False
                btnLoadTemplate.Visible = False
                btnUploadXML.Visible = False
                btnUploadConfig.Visible = False
                btnCreate.Enabled = False
                txtSourcePath.Text = My.Settings.AutoPickParameterpath
                txtTemplatePath.Text = My.Settings.AutoPickTemplatepath
                txtMasterxmlpath.Text = My.Settings.AutoPick_MasterParameterpath
                btnloadmasterxml.Visible = False
                btnUploadmasterxml.Visible = False

                Dim t As New Thread(AddressOf DoProcess)
                ' The thread starts once Load has returned: until then Mono runs Invoke on the
                ' calling thread, and the first cycle's log lines would reach another instance.
                BeginInvoke(New MethodInvoker(AddressOf t.Start))
                ' IsBackground can still be set here because the queued Start has not run yet. A
                ' background thread does not keep the process running after the form closes.
                t.IsBackground = True
            Else
                txtSourcePath.Text = ""
                txtTemplatePath.Text = ""
                txtMasterxmlpath.Text = ""
                btnloadmasterxml.Visible = True
                btnUploadmasterxml.Visible = True
                btnLoadXML.Visible = True
                btnLoadTemplate.Visible = True
                btnUploadXML.Visible = True
                btnUploadConfig.Visible = True
                btnCreate.Enabled = True
            End If

        Catch ex As Exception
            Ds_AsbaformsCreationData.Tables.Clear()
            ' Shows the full exception text in red in the log box; nothing is written to the error
            ' file here.
            Invoke(New STATUSUPDATE(AddressOf lblErrStatusMessUpdate), "Error In Main:- " & ex.ToString)
        End Try

    End Sub
#End Region
#End Region

#Region "Private Functions"

    ''' <summary>
    ''' Older run loop that reads FieldMapping and IpoTemplate from each parameter XML itself
    ''' instead of from a master file per symbol. Otherwise it checks templates, generates one PDF
    ''' per PrintingData row, optionally merges them and files the XMLs, as InitiatePDFWorks_new
    ''' does.
    ''' </summary>
    Private Sub InitiatePDFWorks()

        Dim _DSInstConfig As DataSet = New DataSet
        Dim DTInstConfig As DataTable
        Dim SubBrokercode As String

        Try

            StopFlag = False
            Processingflag = True
            ' The list is copied on the UI thread through Invoke, so the loop never touches the
            ' control from this thread. Each item is the FileInfo that DisplayDirectory put there,
            ' and it is also the object moved once the file is done.
            For Each _FInfo As FileInfo In CType(Me.Invoke(New Func(Of IList)(Function() lbFileList.Items.Cast(Of Object).ToList)), IList)
                ' ReadXml adds to the same DataSet on every file, which is why its tables are
                ' cleared at the end of each file.
                _DSInstConfig.ReadXml(My.Settings.UploadDataXMLPath & _FInfo.Name)

                Dim nFilePathColumn As New DataColumn("ASIT_FILEPATH", GetType(String))

                nFilePathColumn.DefaultValue = My.Settings.IPOTemplatePath
                ' Columns.Remove throws if IpoTemplate has no ASIT_FILEPATH column. The added
                ' column gives every existing row IPOTemplatePath as its default, whatever path
                ' the XML carried.
                _DSInstConfig.Tables("IpoTemplate").Columns.Remove("ASIT_FILEPATH")

                _DSInstConfig.Tables("IpoTemplate").Columns.Add(nFilePathColumn)


                If Not _DSInstConfig.Tables.Contains("PrintingData") Then

                    Invoke(New STATUSUPDATE(AddressOf lblErrStatusMessUpdate), "Invalid XML is uploaded. Please Upload Correct XML")

                    Exit Sub

                End If


                ' These are copies, so the shared set holds its own tables, added in the order
                ' FieldMapping, IpoTemplate, PrintingData.
                Ds_AsbaformsCreationData.Tables.Add(_DSInstConfig.Tables("FieldMapping").Copy())
                Ds_AsbaformsCreationData.Tables.Add(_DSInstConfig.Tables("IpoTemplate").Copy())
                Ds_AsbaformsCreationData.Tables.Add(_DSInstConfig.Tables("PrintingData").Copy())

                If Ds_AsbaformsCreationData.Tables("FieldMapping").Rows.Count = 0 Then

                    Throw New Exception("CUSTOM ERROR THROWN: Field Mappings are ABSENT" & DateTime.Now.ToString)


                End If

                If Ds_AsbaformsCreationData.Tables("IpoTemplate").Rows.Count = 0 Then

                    Throw New Exception("CUSTOM ERROR THROWN: Ipo Template are ABSENT" & DateTime.Now.ToString)


                End If

                ' A file whose PrintingData has no rows skips generation and is not moved to
                ' Executed XMLs, so it stays listed and is read again on the next run.
                If _DSInstConfig.Tables("PrintingData").Rows.Count > 0 Then

                    BATCHID = Ds_AsbaformsCreationData.Tables("PrintingData").Rows(0).Item("OE_BATCH").ToString
                    ddlsymbolVALUE = Ds_AsbaformsCreationData.Tables("PrintingData").Rows(0).Item("OE_IMID").ToString
                    ddlsymbolITEMTEXT = Ds_AsbaformsCreationData.Tables("PrintingData").Rows(0).Item("OE_IMSYMBOL").ToString

                    Dim ASBACount As String = _DSInstConfig.Tables("PrintingData").Rows.Count

                    Ds_AsbaformsCreationData.Tables("IpoTemplate").DefaultView.RowFilter = "ASIT_DOCTYPE ='2'  "
                    DTInstConfig = Ds_AsbaformsCreationData.Tables("IpoTemplate").DefaultView.ToTable
                    ' Name of the Form2A template, built from ASIT_ID, _2_ and ASIT_FILENAME of
                    ' the first DOCTYPE 2 row. For example, id 7 and file form.pdf give
                    ' 7_2_form.pdf. With no DOCTYPE 2 row, Rows(0) throws and the run ends in the
                    ' outer catch.
                    Dim strForm2a As String = DTInstConfig.Rows(0).Item("ASIT_ID").ToString & "_2" & "_" & DTInstConfig.Rows(0).Item("ASIT_FILENAME").ToString


                    For index = 0 To Ds_AsbaformsCreationData.Tables("IpoTemplate").Rows.Count - 1
                        ' Every IpoTemplate row's file must exist under its ASIT_FILEPATH before
                        ' any PDF is made. One missing file stops the whole run and leaves this
                        ' file and every later one for the next run.
                        If Not File.Exists(Ds_AsbaformsCreationData.Tables("IpoTemplate").Rows(index).Item("ASIT_FILEPATH") & "\" & Ds_AsbaformsCreationData.Tables("IpoTemplate").Rows(index).Item("FULLFILEPATH")) Then
                            Invoke(New STATUSUPDATE(AddressOf lblErrStatusMessUpdate), "Template Creation:- " & Ds_AsbaformsCreationData.Tables("IpoTemplate").Rows(index).Item("ASIT_FILEPATH") & "\" & Ds_AsbaformsCreationData.Tables("IpoTemplate").Rows(index).Item("FULLFILEPATH") & " is Missing")
                            StopFlag = True
                            Processingflag = False
                            Throw New Exception("CUSTOM ERROR THROWN AS THE TEMPLATES WASNT AVAILABLE" & DateTime.Now.ToString)
                        End If
                    Next

                    SubBrokercode = ""

                    For asbacountindex = 0 To _DSInstConfig.Tables("PrintingData").Rows.Count - 1

                        SubBrokercode = _DSInstConfig.Tables("PrintingData").Rows(asbacountindex).Item("SUBBROKERCODE").ToString

                        Try
                            If Not StopFlag Then

                                CreateIPOPDF_Orginal(_DSInstConfig.Tables("PrintingData").Rows(asbacountindex).Item("OE_APPLICATIONNO").ToString, My.Settings.DestinationSuccessPath & Now.DayOfYear.ToString & "\" & BATCHID, _DSInstConfig.Tables("PrintingData").Rows(asbacountindex).Item("CATEGORY").ToString, _DSInstConfig.Tables("PrintingData").Rows(asbacountindex).Item("AMOUNT_UPPER").ToString, _DSInstConfig.Tables("PrintingData").Rows(asbacountindex).Item("OE_Repat").ToString.Trim, strForm2a)
                            Else
                                Invoke(New STATUSUPDATE(AddressOf lblErrStatusMessUpdate), "Template Creation:- " & "Process is TERMINATED By User......" & DateTime.Now.ToString)
                                Ds_AsbaformsCreationData.Tables.Clear()
                                _DSInstConfig.Tables.Clear()
                                Exit Sub

                            End If


                            Invoke(New STATUSUPDATE(AddressOf lblStatusMessUpdate), "BATCH ID=" & BATCHID & vbTab & "TOTAL COUNT=" & ASBACount & vbTab & "Current Count = " & (asbacountindex + 1) & vbTab & "Application No" & _DSInstConfig.Tables("PrintingData").Rows(asbacountindex).Item("OE_APPLICATIONNO").ToString)


                        Catch ex2 As Exception
                            ' A failure on one application is logged, and the loop moves on to the
                            ' next row.
                            WriteInFile(DateTime.Now.ToString("dd-MMM-yyyy"), ex2.ToString)
                            Invoke(New STATUSUPDATE(AddressOf lblErrStatusMessUpdate), "Error Occured. Please check the error file for details. Path: " & My.Settings.ERRORLOGPATH)

                        End Try
                    Next


                    If My.Settings.JoinPdf.Trim.ToUpper = "YES" Then
                        ' SubBrokercode still holds the last row's value here, so the merged file
                        ' is named after BATCHID and the last row's SUBBROKERCODE.
                        JoinPdf(My.Settings.DestinationSuccessPath & Now.DayOfYear.ToString & "\" & BATCHID, My.Settings.MergeFileDirectoryname, BATCHID & "_" & SubBrokercode)
                    End If

                    CreateDirectory(My.Settings.UploadDataXMLPath & "\Executed XMLs")


                    ' The XML leaves the upload folder under a new name that starts with the date
                    ' as ddMMyyyy and the time as hhmmss, so it is not listed again.
                    _FInfo.MoveTo(My.Settings.UploadDataXMLPath & "\Executed XMLs\" & Now.Date.ToString("ddMMyyyy") & Now.TimeOfDay.ToString("hhmmss") & _FInfo.Name)


                End If

                Ds_AsbaformsCreationData.Tables.Clear()
                _DSInstConfig.Tables.Clear()

                DisplayDirectory()


            Next

            Processingflag = (False)

        Catch ex As Exception
            WriteInFile(DateTime.Now.ToString("dd-MMM-yyyy"), ex.ToString)
            Ds_AsbaformsCreationData.Tables.Clear()
            _DSInstConfig.Tables.Clear()
            Processingflag = (False)
            Invoke(New STATUSUPDATE(AddressOf lblErrStatusMessUpdate), "Error Occured. Please check the error file for details. Path: " & ex.ToString & My.Settings.ERRORLOGPATH)
        Finally

        End Try

    End Sub

    ''' <summary>
    ''' Runs one pass over the parameter files in lbFileList. For each file it loads PrintingData,
    ''' then loads the master XML named after the first row's OE_IMSYMBOL to get FieldMapping and
    ''' IpoTemplate, and checks that every template file exists. It then creates one PDF per
    ''' PrintingData row through CreateIPOPDF_Orginal, optionally merges them, and moves the XML to
    ''' Executed XMLs. Both DoProcess and the BackgroundWorker call it, and each of its exits resets
    ''' Processingflag.
    ''' </summary>
    Private Sub InitiatePDFWorks_new()

        Dim _DSInstConfig As DataSet = New DataSet
        Dim SubBrokercode As String

        Try

            StopFlag = False
            Processingflag = True
            ' The items are copied on the UI thread, so the loop runs over a fixed snapshot even
            ' while DisplayDirectory refreshes the control.
            For Each _FInfo As FileInfo In CType(Me.Invoke(New Func(Of IList)(Function() lbFileList.Items.Cast(Of Object).ToList)), IList)
                _DSInstConfig.ReadXml(My.Settings.UploadDataXMLPath & _FInfo.Name)

                ' A file without PrintingData ends the whole run, not just this file, and is left
                ' in the upload folder.
                If Not _DSInstConfig.Tables.Contains("PrintingData") Then
                    Invoke(New STATUSUPDATE(AddressOf lblErrStatusMessUpdate), "Invalid XML is uploaded. Please Upload Correct XML")
                    Processingflag = False
                    Exit Sub
                End If

                Dim symbol As String = ""

                Dim _DSMasterConfig As DataSet = New DataSet

                If _DSInstConfig.Tables("PrintingData").Rows.Count > 0 Then
                    ' Only the first row's symbol is used, so all rows of a file are drawn against
                    ' one master file. An empty PrintingData leaves the symbol empty.
                    symbol = _DSInstConfig.Tables("PrintingData").Rows(0).Item("OE_IMSYMBOL").ToString

                End If

                ' The whole path is upper-cased: symbol abc gives MasterData followed by
                ' ABC_IPO.XML, which matches a differently cased file only where the file system
                ' ignores case. A missing master file ends the run without moving the XML, so the
                ' XML is tried again next time.
                If Not System.IO.File.Exists((My.Settings.MasterData & symbol & "_ipo.xml").ToUpper) Then
                    Dim msg As String = "Master Data For Symbol:- " & symbol & "  Is not available "
                    Invoke(New STATUSUPDATE(AddressOf lblErrStatusMessUpdate), msg)
                    Processingflag = False
                    Exit Sub
                End If

                _DSMasterConfig.ReadXml((My.Settings.MasterData & symbol & "_ipo.xml").ToUpper)

                Dim nFilePathColumn As New DataColumn("ASIT_FILEPATH", GetType(String))

                nFilePathColumn.DefaultValue = My.Settings.IPOTemplatePath
                ' Columns.Remove throws if the master's IpoTemplate has no ASIT_FILEPATH column.
                ' Adding the new column fills every existing row with its default,
                ' IPOTemplatePath, so each template is looked up in the local template folder.
                _DSMasterConfig.Tables("IpoTemplate").Columns.Remove("ASIT_FILEPATH")

                _DSMasterConfig.Tables("IpoTemplate").Columns.Add(nFilePathColumn)

                ' FieldMapping and IpoTemplate come from the master file and PrintingData from the
                ' parameter file. Add throws if the previous file's tables are still there.
                Ds_AsbaformsCreationData.Tables.Add(_DSMasterConfig.Tables("FieldMapping").Copy())
                Ds_AsbaformsCreationData.Tables.Add(_DSMasterConfig.Tables("IpoTemplate").Copy())
                Ds_AsbaformsCreationData.Tables.Add(_DSInstConfig.Tables("PrintingData").Copy())

                ' Empty mappings or templates throw into the outer catch, which logs the error,
                ' clears the tables and ends the run.
                If Ds_AsbaformsCreationData.Tables("FieldMapping").Rows.Count = 0 Then

                    Throw New Exception("CUSTOM ERROR THROWN: Field Mappings are ABSENT" & DateTime.Now.ToString)


                End If

                If Ds_AsbaformsCreationData.Tables("IpoTemplate").Rows.Count = 0 Then

                    Throw New Exception("CUSTOM ERROR THROWN: Ipo Template are ABSENT" & DateTime.Now.ToString)


                End If

                If _DSInstConfig.Tables("PrintingData").Rows.Count > 0 Then

                    BATCHID = Ds_AsbaformsCreationData.Tables("PrintingData").Rows(0).Item("OE_BATCH").ToString
                    ddlsymbolVALUE = Ds_AsbaformsCreationData.Tables("PrintingData").Rows(0).Item("OE_IMID").ToString
                    ddlsymbolITEMTEXT = Ds_AsbaformsCreationData.Tables("PrintingData").Rows(0).Item("OE_IMSYMBOL").ToString

                    ' The row count is converted to text implicitly and used only in the progress
                    ' message.
                    Dim ASBACount As String = _DSInstConfig.Tables("PrintingData").Rows.Count

                    ' This RowFilter stays set on the shared view. CreateIPOPDF_Orginal and the
                    ' Check functions each set their own filter before reading the view.
                    Ds_AsbaformsCreationData.Tables("IpoTemplate").DefaultView.RowFilter = "ASIT_DOCTYPE ='2'  "
                    Dim DTInstConfig As DataTable = Ds_AsbaformsCreationData.Tables("IpoTemplate").DefaultView.ToTable
                    Dim strForm2a As String = DTInstConfig.Rows(0).Item("ASIT_ID").ToString & "_2" & "_" & DTInstConfig.Rows(0).Item("ASIT_FILENAME").ToString


                    For index = 0 To Ds_AsbaformsCreationData.Tables("IpoTemplate").Rows.Count - 1
                        ' One missing template file sets StopFlag and throws, ending the run
                        ' before any PDF of this file is made.
                        If Not File.Exists(Ds_AsbaformsCreationData.Tables("IpoTemplate").Rows(index).Item("ASIT_FILEPATH") & "\" & Ds_AsbaformsCreationData.Tables("IpoTemplate").Rows(index).Item("FULLFILEPATH")) Then
                            Invoke(New STATUSUPDATE(AddressOf lblErrStatusMessUpdate), "Template Creation:- " & Ds_AsbaformsCreationData.Tables("IpoTemplate").Rows(index).Item("ASIT_FILEPATH") & "\" & Ds_AsbaformsCreationData.Tables("IpoTemplate").Rows(index).Item("FULLFILEPATH") & " is Missing")
                            StopFlag = True
                            Processingflag = False
                            Throw New Exception("CUSTOM ERROR THROWN AS THE TEMPLATES WASNT AVAILABLE" & DateTime.Now.ToString)
                        End If
                    Next

                    SubBrokercode = ""

                    ' Rows are taken in table order. CreateIPOPDF_Orginal filters by
                    ' OE_APPLICATIONNO, so an application with several rows is generated once per
                    ' row, and each pass overwrites the same output file.
                    For asbacountindex = 0 To _DSInstConfig.Tables("PrintingData").Rows.Count - 1
                        Try
                            SubBrokercode = _DSInstConfig.Tables("PrintingData").Rows(asbacountindex).Item("SUBBROKERCODE").ToString

                            ' StopFlag is read before each row, so Cancel takes effect between
                            ' applications; a PDF already being built finishes first.
                            If Not StopFlag Then

                                ' The output folder is DestinationSuccessPath plus the day of the
                                ' year and BATCHID; day 45 and batch B1 give a folder ending in
                                ' 45\B1. BATCHID comes from row 0, so every row of the file lands
                                ' in that one batch folder.
                                CreateIPOPDF_Orginal(_DSInstConfig.Tables("PrintingData").Rows(asbacountindex).Item("OE_APPLICATIONNO").ToString, My.Settings.DestinationSuccessPath & Now.DayOfYear.ToString & "\" & BATCHID, _DSInstConfig.Tables("PrintingData").Rows(asbacountindex).Item("CATEGORY").ToString, _DSInstConfig.Tables("PrintingData").Rows(asbacountindex).Item("AMOUNT_UPPER").ToString, _DSInstConfig.Tables("PrintingData").Rows(asbacountindex).Item("OE_Repat").ToString.Trim, strForm2a)
                            Else
                                Invoke(New STATUSUPDATE(AddressOf lblErrStatusMessUpdate), "Template Creation:- " & "Process is TERMINATED By User......" & DateTime.Now.ToString)
                                Ds_AsbaformsCreationData.Tables.Clear()
                                _DSInstConfig.Tables.Clear()
                                Processingflag = False
                                Exit Sub

                            End If


                            ' Progress line: for the second of three rows in batch B1 it shows
                            ' BATCH ID=B1, TOTAL COUNT=3 and Current Count = 2, tab-separated,
                            ' followed by the application number.
                            Invoke(New STATUSUPDATE(AddressOf lblStatusMessUpdate), "BATCH ID=" & BATCHID & vbTab & "TOTAL COUNT=" & ASBACount & vbTab & "Current Count = " & (asbacountindex + 1) & vbTab & "Application No" & _DSInstConfig.Tables("PrintingData").Rows(asbacountindex).Item("OE_APPLICATIONNO").ToString)


                        Catch ex2 As Exception
                            ' CreateIPOPDF_Orginal logs and swallows its own errors. Errors caught
                            ' here come from this loop's own lines, such as a missing
                            ' SUBBROKERCODE or OE_APPLICATIONNO column, and the loop carries on
                            ' with the next row.
                            WriteInFile(DateTime.Now.ToString("dd-MMM-yyyy"), ex2.ToString)
                            Invoke(New STATUSUPDATE(AddressOf lblErrStatusMessUpdate), "Error Occured. Please check the error file for details. Path: " & My.Settings.ERRORLOGPATH)

                        End Try
                    Next


                    If My.Settings.JoinPdf.Trim.ToUpper = "YES" Then
                        ' The merged file is named after BATCHID and the SUBBROKERCODE of the last
                        ' row processed.
                        JoinPdf(My.Settings.DestinationSuccessPath & Now.DayOfYear.ToString & "\" & BATCHID, My.Settings.MergeFileDirectoryname, BATCHID & "_" & SubBrokercode)
                    End If

                    CreateDirectory(My.Settings.UploadDataXMLPath & "\Executed XMLs")


                    ' The rename prefixes ddMMyyyy and hhmmss; a file finished at 14:07:09 carries
                    ' 140709 just before its original name. Moving it out of the upload folder
                    ' keeps it from being listed again.
                    _FInfo.MoveTo(My.Settings.UploadDataXMLPath & "\Executed XMLs\" & Now.Date.ToString("ddMMyyyy") & Now.TimeOfDay.ToString("hhmmss") & _FInfo.Name)


                End If

                Ds_AsbaformsCreationData.Tables.Clear()
                _DSInstConfig.Tables.Clear()

                ' The refresh drops the moved file from lbFileList, and the For Each carries on
                ' over the snapshot taken at the start.
                DisplayDirectory()


            Next

            Processingflag = (False)

        Catch ex As Exception
            ' An error not caught per row ends the run for every remaining file. The tables are
            ' cleared so that the next run can add them again.
            WriteInFile(DateTime.Now.ToString("dd-MMM-yyyy"), ex.ToString)
            Ds_AsbaformsCreationData.Tables.Clear()
            _DSInstConfig.Tables.Clear()
            Processingflag = (False)
            Invoke(New STATUSUPDATE(AddressOf lblErrStatusMessUpdate), "Error Occured. Please check the error file for details. Path: " & ex.ToString & My.Settings.ERRORLOGPATH)
        Finally

        End Try

    End Sub


    ''' <summary>
    ''' Appends the message to txtLog on the default form instance and colours only the message text
    ''' red by selecting it. The selection starts at the old text length and covers the message
    ''' without its trailing newline. As a Shared method that touches a control, it has to run on
    ''' the UI thread, which is why callers go through Invoke with STATUSUPDATE.
    ''' </summary>
    Public Shared Sub lblErrStatusMessUpdate(ByVal lStatusMess As String)
        Dim start As Integer = FileUpload.txtLog.Text.Length
        FileUpload.txtLog.AppendText(lStatusMess & vbNewLine)
        FileUpload.txtLog.Select(start, lStatusMess.Length)
        FileUpload.txtLog.SelectionColor = Color.Red

    End Sub

    ''' <summary>
    ''' Same as lblErrStatusMessUpdate but in blue; it is used for progress and success lines.
    ''' </summary>
    Public Shared Sub lblStatusMessUpdate(ByVal lStatusMess As String)
        Dim start As Integer = FileUpload.txtLog.Text.Length
        FileUpload.txtLog.AppendText(lStatusMess & vbNewLine)
        FileUpload.txtLog.Select(start, lStatusMess.Length)
        FileUpload.txtLog.SelectionColor = Color.Blue

    End Sub

    ''' <summary>
    ''' Concatenates the pages of the given PDFs, in array order, into outputPath. It returns True
    ''' only when the merge completed. With fewer than two files it writes nothing and returns
    ''' False. Any exception also gives False, possibly after outputPath has already been created.
    ''' </summary>
    Public Shared Function MergePdfFiles(ByVal pdfFiles As String(), ByVal outputPath As String) As Boolean
        Dim merged As Boolean = False
        Dim totalFiles As Integer = 0
        Dim currentFile As Integer = 0
        Dim reader As iTextSharp.text.pdf.PdfReader = Nothing
        Dim pageCount As Integer = 0
        Dim pdfDocument As iTextSharp.text.Document = Nothing
        Dim writer As iTextSharp.text.pdf.PdfWriter = Nothing
        Dim cb As iTextSharp.text.pdf.PdfContentByte = Nothing
        Dim page As iTextSharp.text.pdf.PdfImportedPage = Nothing
        Dim rotation As Integer = 0
        Dim output As FileStream = Nothing
        Try
            totalFiles = pdfFiles.Length
            If totalFiles > 1 Then
                'we create a reader for a certain document
                Dim fileName As String = pdfFiles(currentFile)
                reader = New iTextSharp.text.pdf.PdfReader(fileName)
                'we retrieve the total number of pages
                pageCount = reader.NumberOfPages
                'step 1: creation of a document-object
                pdfDocument = New iTextSharp.text.Document(reader.GetPageSizeWithRotation(1), 18, 18, 18, 18)
                'step 2: we create a writer that listens to the document
                output = New FileStream(outputPath, FileMode.Create)
                writer = iTextSharp.text.pdf.PdfWriter.GetInstance(pdfDocument, output)
                'step 3: we open the document
                With pdfDocument
                    .Open()
                End With
                cb = writer.DirectContent

                'Read each pdf and add it
                While currentFile < totalFiles
                    Dim currentPage As Integer = 0
                    While currentPage < pageCount
                        currentPage = currentPage + 1
                        pdfDocument.SetPageSize(reader.GetPageSizeWithRotation(currentPage))
                        pdfDocument.NewPage()
                        page = writer.GetImportedPage(reader, currentPage)

                        rotation = reader.GetPageRotation(currentPage)
                        ' Rotated source pages are placed through a transform matrix. At 90
                        ' degrees the imported page is turned and shifted up by the page height;
                        ' at 270 it is turned the other way with fixed offsets; other rotations
                        ' are copied unchanged.
                        If rotation = 90 Then
                            cb.AddTemplate(page, 0, -1, 1, 0, 0, reader.GetPageSizeWithRotation(currentPage).Height)
                        ElseIf rotation = 270 Then
                            cb.AddTemplate(page, 0, 1, -1, 0, reader.GetPageSizeWithRotation(currentPage).Width + 60, -30)
                        Else
                            cb.AddTemplate(page, 1, 0, 0, 1, 0, 0)
                        End If
                    End While

                    currentFile = currentFile + 1
                    If currentFile < totalFiles Then
                        ' This file's pages are written out before its reader is closed.
                        writer.FreeReader(reader)
                        reader.Close()
                        ' The next file's reader replaces the closed one, and the Finally closes
                        ' whichever reader is still open.
                        fileName = pdfFiles(currentFile)
                        reader = New iTextSharp.text.pdf.PdfReader(fileName)
                        pageCount = reader.NumberOfPages
                    End If
                End While

                ' Closing the document finishes writing the merged file; merged is set only after
                ' that succeeds.
                pdfDocument.Close()
                merged = True
            End If
        Catch ex As Exception
            Return False
        Finally
            If reader IsNot Nothing Then reader.Close()
            If output IsNot Nothing Then output.Close()
        End Try

        Return merged
    End Function

    ''' <summary>
    ''' Builds one application's PDF. It copies the Form2A template into the batch folder if it is
    ''' not there yet. If a template and field mappings match the application's category and repat
    ''' type, it writes page 1 of that template with every mapped PrintingData value drawn over it,
    ''' followed by the template's remaining pages. Each FieldMapping row names a PrintingData
    ''' column and gives its position, font size and box layout. Errors are logged and end this PDF
    ''' only.
    ''' </summary>
    Private Sub CreateIPOPDF_Orginal(ByVal pAppno As String, ByVal pfolderpath As String, ByVal pCategory As String, ByVal pchkamt As String, ByVal pRepattype As String, ByVal strForm2a As String)
        Dim _DSPrintingData As DataSet
        Dim _DSIpoTemplate As DataSet
        Dim _DSFieldMap As DataSet
        Dim _DSForm2A As DataSet
        Dim pdfDocument As iTextSharp.text.Document = Nothing
        Dim fs As System.IO.FileStream = Nothing
        Dim reader As iTextSharp.text.pdf.PdfReader = Nothing
        Dim writer As iTextSharp.text.pdf.PdfWriter = Nothing
        Dim root As String
        Dim img1 As iTextSharp.text.Image
        Dim templateFile As String

        'REPATTYPE, CATEGORY, FIELDTYPE

        Dim newstr As String

        Dim Category As String = ""
        Try

            root = My.Settings.IPOTemplatePath


            ' The category is folded to two values: EMP and SHA, after trimming and in any case,
            ' become EMP, and everything else becomes OTH. AFM_CATTYPE and ASIT_CATEGORY are
            ' matched against this value.
            If pCategory.Trim.ToUpper = "EMP" Or pCategory.Trim.ToUpper = "SHA" Then
                Category = "EMP"
            Else
                Category = "OTH"
            End If


            ddlRepATITEMTEXT = pRepattype
            _DSFieldMap = New DataSet
            _DSIpoTemplate = New DataSet
            _DSPrintingData = New DataSet
            _DSForm2A = New DataSet
            ' pRepattype, Category and pAppno are pasted into filter expressions, so they must not
            ' contain a single quote. The filter limits the mappings to ORIGINAL fields for this
            ' repat type and category.
            Ds_AsbaformsCreationData.Tables("FieldMapping").DefaultView.RowFilter = "AFM_FIELDTYPE = 'ORIGINAL'  and AFM_REPAT = '" & pRepattype & "' and AFM_CATTYPE = '" & Category & "'"
            ' ToTable copies the filtered rows, so later filter changes on the shared view do not
            ' affect these copies.
            _DSFieldMap.Tables.Add(Ds_AsbaformsCreationData.Tables("FieldMapping").DefaultView.ToTable())

            ' DOCTYPE 0 rows are the fill-in templates; only the first matching row is used.
            Ds_AsbaformsCreationData.Tables("IpoTemplate").DefaultView.RowFilter = "ASIT_DOCTYPE ='0' and ASIT_CATEGORY = '" & Category & "' and ASIT_REPATTYPE = '" & pRepattype & "' "
            _DSIpoTemplate.Tables.Add(Ds_AsbaformsCreationData.Tables("IpoTemplate").DefaultView.ToTable())

            ' Selects every PrintingData row with this application number. Row 0 supplies
            ' single-value fields, and every row is used by the multi-bid columns.
            Ds_AsbaformsCreationData.Tables("PrintingData").DefaultView.RowFilter = "OE_APPLICATIONNO ='" & pAppno & "'"
            _DSPrintingData.Tables.Add(Ds_AsbaformsCreationData.Tables("PrintingData").DefaultView.ToTable())

            Ds_AsbaformsCreationData.Tables("IpoTemplate").DefaultView.RowFilter = "ASIT_DOCTYPE ='2'  "
            _DSForm2A.Tables.Add(Ds_AsbaformsCreationData.Tables("IpoTemplate").DefaultView.ToTable())

            ' The Form2A template is resolved under IPOTemplatePath, not under ASIT_FILEPATH.
            strForm2a = root & "\" & strForm2a
            Directory.CreateDirectory(pfolderpath)
            ' Copied once per batch folder as the symbol followed by _Form2A.pdf; later
            ' applications in the same folder find it and skip the copy. A missing Form2A template
            ' throws and abandons this PDF before anything else is written.
            If Not System.IO.File.Exists(pfolderpath & "\" & ddlsymbolITEMTEXT & "_Form2A.pdf") Then
                System.IO.File.Copy(strForm2a, pfolderpath & "\" & ddlsymbolITEMTEXT & "_Form2A.pdf")
            End If
            ' With no matching mapping or template, only the Form2A copy happens and no
            ' application PDF is created.
            If _DSFieldMap.Tables(0).Rows.Count > 0 And _DSIpoTemplate.Tables(0).Rows.Count > 0 Then
                templateFile = _DSIpoTemplate.Tables(0).Rows(0).Item("FULLFILEPATH").ToString

                ' The output is the symbol, an underscore and the application number, with .pdf,
                ' in the batch folder. FileMode.Create overwrites any earlier file of that name.
                Dim resultfile As String = pfolderpath & "\" & ddlsymbolITEMTEXT & "_" & pAppno & ".pdf"
                reader = New iTextSharp.text.pdf.PdfReader(root & "\" & templateFile)
                Dim firstPageSize As iTextSharp.text.Rectangle = reader.GetPageSizeWithRotation(1)
                pdfDocument = New iTextSharp.text.Document(firstPageSize)
                fs = New System.IO.FileStream(resultfile, System.IO.FileMode.Create, System.IO.FileAccess.Write)
                writer = iTextSharp.text.pdf.PdfWriter.GetInstance(pdfDocument, fs)
                ' Exact, case-sensitive comparison with YES, unlike the upper-cased settings
                ' checks elsewhere.
                If My.Settings.ReducePDFSize = "YES" Then
                    writer.SetFullCompression()
                End If
                pdfDocument.Open()

                Dim cb = writer.DirectContent
                ' Helvetica in the Cp1252 encoding, not embedded in the output.
                Dim Helvetica As iTextSharp.text.pdf.BaseFont = iTextSharp.text.pdf.BaseFont.CreateFont(iTextSharp.text.pdf.BaseFont.HELVETICA, iTextSharp.text.pdf.BaseFont.CP1252, iTextSharp.text.pdf.BaseFont.NOT_EMBEDDED)
                Dim imp1 As iTextSharp.text.pdf.PdfImportedPage = writer.GetImportedPage(reader, 1)
                ' Page 1 of the template is stamped at the origin, and every field below is drawn
                ' on top of it.
                cb.AddTemplate(imp1, 0, 0)
                Dim x As Integer
                Dim y As Integer
                Dim xo As Integer
                Dim yo As Integer
                Dim value As String = ""
                Dim fontsize As Integer
                Dim newstrArray(1) As String

                ' Checkmark images are drawn at 75 percent of their size.
                Dim scale As Single = 75
                Dim tempField As Integer = 0


                For j As Integer = 0 To _DSFieldMap.Tables(0).Rows.Count - 1
                    ' IndexOf returns -1 when the mapping's field is not a PrintingData column,
                    ' and such mappings are skipped.
                    tempField = _DSPrintingData.Tables(0).Columns.IndexOf(_DSFieldMap.Tables(0).Rows(j).Item("AFM_FIELDNAME").ToString)


                    If Not tempField = -1 Then
                        ' A nonzero AFM_BOXSIZE means the value is drawn one character per box,
                        ' stepping x by the box size. Zero means the value is drawn as whole
                        ' strings.
                        If Not CDbl(_DSFieldMap.Tables(0).Rows(j).Item("AFM_BOXSIZE").ToString) = 0 Then
                            ' Coordinates and font size are read as text and converted implicitly
                            ' to Integer, so fractional values are rounded.
                            x = _DSFieldMap.Tables(0).Rows(j).Item("AFM_FIELD_XAXIS").ToString
                            y = _DSFieldMap.Tables(0).Rows(j).Item("AFM_FIELD_YAXIS").ToString
                            fontsize = _DSFieldMap.Tables(0).Rows(j).Item("AFM_FONTSIZE").ToString
                            ' xo and yo mark where a wrapped second line starts: AFM_XPOSMOVE left
                            ' of and AFM_YPOSMOVE below the field's origin.
                            xo = _DSFieldMap.Tables(0).Rows(j).Item("AFM_FIELD_XAXIS").ToString - System.Convert.ToInt16(_DSFieldMap.Tables(0).Rows(j).Item("AFM_XPOSMOVE").ToString)
                            yo = _DSFieldMap.Tables(0).Rows(j).Item("AFM_FIELD_YAXIS").ToString - System.Convert.ToInt16(_DSFieldMap.Tables(0).Rows(j).Item("AFM_YPOSMOVE").ToString)
                            ' These five columns may hold one value per PrintingData row of the
                            ' application, so each row is drawn on its own line.
                            If _DSPrintingData.Tables(0).Rows.Count > 0 And (_DSPrintingData.Tables(0).Columns(tempField).ToString = "NOOFSHARES_UPPER" Or _DSPrintingData.Tables(0).Columns(tempField).ToString = "PRICEPERSHARE_UPPER" Or _DSPrintingData.Tables(0).Columns(tempField).ToString = "Discount" Or _DSPrintingData.Tables(0).Columns(tempField).ToString = "CUTOFF" Or _DSPrintingData.Tables(0).Columns(tempField).ToString = "NETPRICE") Then
                                For k As Integer = 0 To _DSPrintingData.Tables(0).Rows.Count - 1
                                    value = _DSPrintingData.Tables(0).Rows(k).Item(tempField).ToString.Trim
                                    If value.Length > 0 Then
                                        ' These values are reversed and drawn right to left, so
                                        ' they end up right-aligned just left of X. For 123 with X
                                        ' at 100 and a box of 10, 3 lands at 90, 2 at 80 and 1 at
                                        ' 70. CUTOFF is not reversed.
                                        If _DSPrintingData.Tables(0).Columns(tempField).ToString = "NOOFSHARES_UPPER" Or _DSPrintingData.Tables(0).Columns(tempField).ToString = "PRICEPERSHARE_UPPER" Or _DSPrintingData.Tables(0).Columns(tempField).ToString = "Discount" Or _DSPrintingData.Tables(0).Columns(tempField).ToString = "NETPRICE" Then
                                            For s As Integer = 0 To value.Length - 1
                                                newstr &= value(value.Length - 1 - s)
                                            Next
                                            value = newstr
                                            newstr = ""
                                        End If
                                        ' Row k is drawn k times AFM_YPOSMOVE below the field's Y,
                                        ' because y is reset after each row. With Y at 500 and a
                                        ' move of 20, rows sit at 500, 480 and 460.
                                        If Not k = 0 Then
                                            y = y - (k * System.Convert.ToInt16(_DSFieldMap.Tables(0).Rows(j).Item("AFM_YPOSMOVE").ToString))
                                        End If
                                        ' CUTOFF is read for every one of these columns, so
                                        ' PrintingData must have that column whenever any of them
                                        ' is mapped. A positive CUTOFF draws a checkmark at the
                                        ' field position and a zero draws nothing; in both cases
                                        ' no text follows.
                                        If _DSPrintingData.Tables(0).Rows(k).Item("CUTOFF") > 0 And _DSPrintingData.Tables(0).Columns(tempField).ToString = "CUTOFF" Then
                                            value = ""

                                            ' GetFullPath resolves the image path against the
                                            ' process's current directory.
                                            img1 = iTextSharp.text.Image.GetInstance(System.IO.Path.GetFullPath("../images/checked.png"))
                                            img1.SetAbsolutePosition(x, y)
                                            img1.ScalePercent(scale)
                                            cb.AddImage(img1)
                                        ElseIf _DSPrintingData.Tables(0).Rows(k).Item("CUTOFF") = 0 And _DSPrintingData.Tables(0).Columns(tempField).ToString = "CUTOFF" Then
                                            value = ""
                                        End If

                                        ' Each character first moves x one box to the left, so the
                                        ' first character drawn sits one box left of X.
                                        For r As Integer = 0 To value.Length - 1
                                            x = x - _DSFieldMap.Tables(0).Rows(j).Item("AFM_BOXSIZE").ToString
                                            cb.SetColorFill(iTextSharp.text.BaseColor.BLUE)

                                            fontsize = _DSFieldMap.Tables(0).Rows(j).Item("AFM_FONTSIZE").ToString
                                            cb.SetFontAndSize(Helvetica, fontsize)
                                            cb.BeginText()
                                            ' ShowTextAligned treats ALIGN_JUSTIFIED as neither
                                            ' centre nor right, so the character starts at x.
                                            cb.ShowTextAligned(iTextSharp.text.Element.ALIGN_JUSTIFIED, value(r), x, y, 0)
                                            cb.EndText()
                                        Next

                                        ' x and y are reset, so the next row starts again from the
                                        ' field's origin.
                                        x = _DSFieldMap.Tables(0).Rows(j).Item("AFM_FIELD_XAXIS").ToString
                                        y = _DSFieldMap.Tables(0).Rows(j).Item("AFM_FIELD_YAXIS").ToString
                                    End If
                                Next
                            Else
                                ' Single-value fields use row 0 only, and a value of exactly 0 is
                                ' left blank. If no PrintingData row has this application number,
                                ' reading row 0 throws and the PDF is abandoned.
                                value = IIf(_DSPrintingData.Tables(0).Rows(0).Item(tempField).ToString.Trim = "0", "", _DSPrintingData.Tables(0).Rows(0).Item(tempField).ToString.Trim)
                                If value.Length > 0 Then
                                    ' These three columns are reversed and stepped leftwards, as
                                    ' in the multi-row branch; every other column is stepped
                                    ' rightwards from X.
                                    If _DSPrintingData.Tables(0).Columns(tempField).ToString = "NOOFSHARES_UPPER" Or _DSPrintingData.Tables(0).Columns(tempField).ToString = "PRICEPERSHARE_UPPER" Or _DSPrintingData.Tables(0).Columns(tempField).ToString = "Discount" Then
                                        For s As Integer = 0 To value.Length - 1
                                            newstr &= value(value.Length - 1 - s)
                                        Next
                                        value = newstr
                                        newstr = ""
                                    End If

                                    For k As Integer = 0 To value.Length - 1
                                        ' When AFM_TRUNCATELENGHT is positive, the character at
                                        ' that index jumps to xo, yo and the rest continue from
                                        ' there. With truncation 10, X 100, box 10 and moves of 80
                                        ' and 15, characters 0 to 9 land at 110 to 200 on Y, and
                                        ' character 10 lands at 30 on Y minus 15.
                                        If System.Convert.ToInt16(_DSFieldMap.Tables(0).Rows(j).Item("AFM_TRUNCATELENGHT")) > 0 And k >= System.Convert.ToInt16(_DSFieldMap.Tables(0).Rows(j).Item("AFM_TRUNCATELENGHT")) Then
                                            If k = System.Convert.ToInt16(_DSFieldMap.Tables(0).Rows(j).Item("AFM_TRUNCATELENGHT")) Then
                                                x = xo
                                                y = yo
                                            End If
                                        End If
                                        If _DSPrintingData.Tables(0).Columns(tempField).ToString = "NOOFSHARES_UPPER" Or _DSPrintingData.Tables(0).Columns(tempField).ToString = "PRICEPERSHARE_UPPER" Or _DSPrintingData.Tables(0).Columns(tempField).ToString = "Discount" Then
                                            x = x - _DSFieldMap.Tables(0).Rows(j).Item("AFM_BOXSIZE").ToString

                                        Else
                                            ' Rightward fields add the box before drawing, so the
                                            ' first character sits one box right of X.
                                            x = x + _DSFieldMap.Tables(0).Rows(j).Item("AFM_BOXSIZE").ToString
                                            ' These one-point nudges accumulate. For
                                            ' BANKACCNO_UPPER, each character from the seventh
                                            ' onwards adds 1 more point, so the seventh sits 1
                                            ' point further right, the eighth 2, and so on.
                                            If _DSPrintingData.Tables(0).Columns(tempField).ToString = "BANKACCNO_UPPER" Then
                                                If k > 5 Then
                                                    x = x + 1
                                                End If
                                            End If

                                            ' BANKNAME_UPPER steps back 1 point for each character
                                            ' after the eighth, and forward 1 for each character
                                            ' past the truncation length plus 8. BANKNAME_LEFT has
                                            ' only the forward step, past the truncation length
                                            ' plus 7.
                                            If _DSPrintingData.Tables(0).Columns(tempField).ToString = "BANKNAME_UPPER" Then
                                                If k > 7 Then
                                                    x = x - 1
                                                End If
                                                If k > System.Convert.ToInt16(_DSFieldMap.Tables(0).Rows(j).Item("AFM_TRUNCATELENGHT")) + 8 Then
                                                    x = x + 1
                                                End If
                                            End If
                                            If _DSPrintingData.Tables(0).Columns(tempField).ToString = "BANKNAME_LEFT" Then
                                                If k > System.Convert.ToInt16(_DSFieldMap.Tables(0).Rows(j).Item("AFM_TRUNCATELENGHT")) + 7 Then
                                                    x = x + 1
                                                End If
                                            End If
                                        End If

                                        cb.SetColorFill(iTextSharp.text.BaseColor.BLUE)

                                        fontsize = _DSFieldMap.Tables(0).Rows(j).Item("AFM_FONTSIZE").ToString
                                        cb.SetFontAndSize(Helvetica, fontsize)
                                        cb.BeginText()
                                        cb.ShowTextAligned(iTextSharp.text.Element.ALIGN_JUSTIFIED, value(k), x, y, 0)
                                        cb.EndText()
                                    Next
                                End If

                            End If
                        Else

                            ' Unboxed field with a truncation length: the text is split at that
                            ' length into at most two lines. Here a value of 0 is printed, unlike
                            ' in the blanking branches.
                            If System.Convert.ToInt16(_DSFieldMap.Tables(0).Rows(j).Item("AFM_TRUNCATELENGHT")) > 0 Then
                                value = _DSPrintingData.Tables(0).Rows(0).Item(tempField).ToString
                                If value.Length > 0 Then

                                    fontsize = _DSFieldMap.Tables(0).Rows(j).Item("AFM_FONTSIZE").ToString
                                    cb.SetFontAndSize(Helvetica, fontsize)
                                    cb.SetColorFill(iTextSharp.text.BaseColor.BLUE)
                                    x = _DSFieldMap.Tables(0).Rows(j).Item("AFM_FIELD_XAXIS").ToString
                                    y = _DSFieldMap.Tables(0).Rows(j).Item("AFM_FIELD_YAXIS").ToString
                                    xo = _DSFieldMap.Tables(0).Rows(j).Item("AFM_FIELD_XAXIS").ToString - System.Convert.ToInt16(_DSFieldMap.Tables(0).Rows(j).Item("AFM_XPOSMOVE").ToString)
                                    yo = _DSFieldMap.Tables(0).Rows(j).Item("AFM_FIELD_YAXIS").ToString - System.Convert.ToInt16(_DSFieldMap.Tables(0).Rows(j).Item("AFM_YPOSMOVE").ToString)

                                    ' With truncation 30, a 45-character value prints its first 30
                                    ' characters at X, Y and the other 15 at xo, yo. A value of 30
                                    ' characters or fewer stays on one line.
                                    If value.Length > System.Convert.ToInt16(_DSFieldMap.Tables(0).Rows(j).Item("AFM_TRUNCATELENGHT")) Then
                                        newstrArray = New String() {value.Substring(0, _DSFieldMap.Tables(0).Rows(j).Item("AFM_TRUNCATELENGHT")), value.Substring(_DSFieldMap.Tables(0).Rows(j).Item("AFM_TRUNCATELENGHT"), value.Length - _DSFieldMap.Tables(0).Rows(j).Item("AFM_TRUNCATELENGHT"))}
                                    Else
                                        newstrArray = New String() {value}
                                    End If
                                    If newstrArray.Length > 0 Then
                                        For k As Integer = 0 To newstrArray.Length - 1
                                            If k = 1 Then
                                                x = xo
                                                y = yo
                                            End If
                                            cb.BeginText()
                                            cb.ShowTextAligned(iTextSharp.text.Element.ALIGN_JUSTIFIED, newstrArray(k), x, y, 0)
                                            cb.EndText()
                                        Next
                                    End If

                                End If
                            Else
                                ' Drawing is skipped entirely when row 0's value is blank, even if
                                ' later rows have values.
                                If _DSPrintingData.Tables(0).Rows.Count > 0 And (_DSPrintingData.Tables(0).Columns(tempField).ToString = "NOOFSHARES_LOWER" Or _DSPrintingData.Tables(0).Columns(tempField).ToString = "PRICEPERSHARE_LOWER") Then
                                    value = _DSPrintingData.Tables(0).Rows(0).Item(tempField).ToString

                                    If value.Trim.Length > 0 Then
                                        x = _DSFieldMap.Tables(0).Rows(j).Item("AFM_FIELD_XAXIS").ToString
                                        y = _DSFieldMap.Tables(0).Rows(j).Item("AFM_FIELD_YAXIS").ToString
                                        ' Each printing-data row is drawn side by side, shifted
                                        ' AFM_XPOSMOVE from the previous one. With X 200 and a
                                        ' move of 60, the rows are at 200, 260 and 320.
                                        ' ALIGN_CENTER centres each value on its x.
                                        For k As Integer = 0 To _DSPrintingData.Tables(0).Rows.Count - 1
                                            value = _DSPrintingData.Tables(0).Rows(k).Item(tempField).ToString.Trim
                                            If Not k = 0 Then
                                                x = x + System.Convert.ToInt16(_DSFieldMap.Tables(0).Rows(j).Item("AFM_XPOSMOVE").ToString)
                                            End If


                                            cb.SetColorFill(iTextSharp.text.BaseColor.BLUE)

                                            fontsize = _DSFieldMap.Tables(0).Rows(j).Item("AFM_FONTSIZE").ToString
                                            cb.SetFontAndSize(Helvetica, fontsize)
                                            cb.BeginText()
                                            cb.ShowTextAligned(iTextSharp.text.Element.ALIGN_CENTER, value, x, y, 0)
                                            cb.EndText()
                                        Next
                                        ' Only x needs resetting; y is not changed in this loop.
                                        x = _DSFieldMap.Tables(0).Rows(j).Item("AFM_FIELD_XAXIS").ToString
                                    End If
                                Else
                                    ' Plain single-value field from row 0; a value of exactly 0
                                    ' prints nothing.
                                    value = IIf(_DSPrintingData.Tables(0).Rows(0).Item(tempField).ToString.Trim = "0", "", _DSPrintingData.Tables(0).Rows(0).Item(tempField).ToString.Trim)
                                    If Not value = "" Then
                                        fontsize = _DSFieldMap.Tables(0).Rows(j).Item("AFM_FONTSIZE").ToString
                                        cb.SetFontAndSize(Helvetica, fontsize)
                                        cb.SetColorFill(iTextSharp.text.BaseColor.BLUE)
                                        x = _DSFieldMap.Tables(0).Rows(j).Item("AFM_FIELD_XAXIS").ToString
                                        y = _DSFieldMap.Tables(0).Rows(j).Item("AFM_FIELD_YAXIS").ToString

                                        If _DSPrintingData.Tables(0).Columns(tempField).ToString = "AMOUNTWORDS" Then
                                            ' The amount is replaced by NumbertoWord.SpellIndian's
                                            ' text in upper case. Text over 69 characters is split
                                            ' at spaces: words go to the first row while it is
                                            ' shorter than 60 characters, so the word that crosses
                                            ' 60 still joins it. The first row is drawn 7 points
                                            ' above y, and the remainder is drawn at y by the
                                            ' common step at the end.
                                            value = NumbertoWord.SpellIndian(value, False).ToUpper
                                            If value.Length > 69 Then
                                                Dim firstrow As String = ""
                                                Dim secondrow As String = ""
                                                Dim words() As String = value.Split(" "c)
                                                For i As Integer = 0 To words.Length - 1
                                                    If firstrow.Length < 60 Then
                                                        firstrow = firstrow & words(i) & " "
                                                    Else
                                                        secondrow = secondrow & words(i) & " "
                                                    End If
                                                Next
                                                cb.BeginText()
                                                cb.ShowTextAligned(iTextSharp.text.Element.ALIGN_JUSTIFIED, firstrow, x, y + 7, 0)
                                                cb.EndText()
                                                If secondrow.Length > 0 Then
                                                    value = secondrow
                                                End If

                                            End If
                                        End If
                                        ' In this branch a value of exactly CDSL or NSDL, in any
                                        ' column, prints a checkmark at the field's origin instead
                                        ' of the text.
                                        If _DSPrintingData.Tables(0).Rows(0).Item(tempField).ToString = "CDSL" Or _DSPrintingData.Tables(0).Rows(0).Item(tempField).ToString = "NSDL" Then
                                            img1 = iTextSharp.text.Image.GetInstance(System.IO.Path.GetFullPath("../images/checked.png"))
                                            img1.SetAbsolutePosition(x, y)
                                            img1.ScalePercent(scale)
                                            cb.AddImage(img1)
                                            value = ""
                                        End If
                                        ' A PartialFlag of 2 ticks the box at x and 1 ticks the
                                        ' box 76 points to its right; any other value prints as
                                        ' text.
                                        If _DSPrintingData.Tables(0).Columns(tempField).ToString = "PartialFlag" Then
                                            If _DSPrintingData.Tables(0).Rows(0).Item("PartialFlag").ToString = "2" Then
                                                img1 = iTextSharp.text.Image.GetInstance(System.IO.Path.GetFullPath("../images/checked.png"))
                                                img1.SetAbsolutePosition(x, y)
                                                img1.ScalePercent(scale)
                                                cb.AddImage(img1)
                                                value = ""
                                            End If
                                            If _DSPrintingData.Tables(0).Rows(0).Item("PartialFlag").ToString = "1" Then
                                                img1 = iTextSharp.text.Image.GetInstance(System.IO.Path.GetFullPath("../images/checked.png"))
                                                img1.SetAbsolutePosition(x + 76, y)
                                                img1.ScalePercent(scale)
                                                cb.AddImage(img1)
                                                value = ""
                                            End If
                                        End If
                                        ' ASBA_CHQ values 1 and 2 print nothing; other values
                                        ' print as text.
                                        If _DSPrintingData.Tables(0).Columns(tempField).ToString = "ASBA_CHQ" Then
                                            If _DSPrintingData.Tables(0).Rows(0).Item("ASBA_CHQ").ToString = "1" Then
                                                value = ""
                                            End If
                                            If _DSPrintingData.Tables(0).Rows(0).Item("ASBA_CHQ").ToString = "2" Then
                                                value = ""
                                            End If
                                        End If

                                        ' CATEGORY draws two checkmarks and never text. img1 marks
                                        ' the category group, with a vertical offset per group;
                                        ' img2 sits 48 points right, with a vertical offset chosen
                                        ' by the exact CATEGORY value and, for NRI and OTH, also
                                        ' by the repat type. A CATEGORY_GRP other than 10 to 13
                                        ' draws neither image.
                                        If _DSPrintingData.Tables(0).Columns(tempField).ToString = "CATEGORY" Then
                                            img1 = iTextSharp.text.Image.GetInstance(System.IO.Path.GetFullPath("../images/checked.png"))
                                            Dim img2 As iTextSharp.text.Image
                                            img2 = iTextSharp.text.Image.GetInstance(System.IO.Path.GetFullPath("../images/checked.png"))

                                            If _DSPrintingData.Tables(0).Rows(0).Item("CATEGORY_GRP").ToString = "11" Then

                                                ' pchkamt is the caller's AMOUNT_UPPER, and blank
                                                ' counts as 0. Below 200000 img1 stays at y,
                                                ' otherwise it drops 30. Non-numeric text makes CDbl
                                                ' throw, which abandons this PDF in the outer catch.
                                                If IIf(pchkamt = "", 0, CDbl(IIf(pchkamt = "", 0, pchkamt))) < 200000 Then
                                                    img1.SetAbsolutePosition(x, y)
                                                Else
                                                    img1.SetAbsolutePosition(x, y - 30)
                                                End If
                                                If _DSPrintingData.Tables(0).Rows(0).Item("CATEGORY").ToString = "IND" Then
                                                    img2.SetAbsolutePosition(x + 48, y + 35 + 15)
                                                ElseIf _DSPrintingData.Tables(0).Rows(0).Item("CATEGORY").ToString = "HUF" Then 'HUF
                                                    img2.SetAbsolutePosition(x + 48, y + 43)
                                                ElseIf _DSPrintingData.Tables(0).Rows(0).Item("CATEGORY").ToString = "NRI" And ddlRepATITEMTEXT = "NR" Then 'NRE
                                                    img2.SetAbsolutePosition(x + 48, y + 12)
                                                ElseIf _DSPrintingData.Tables(0).Rows(0).Item("CATEGORY").ToString = "NRI" And ddlRepATITEMTEXT = "R" Then 'NRO
                                                    img2.SetAbsolutePosition(x + 48, y + 47)
                                                Else
                                                    img2.SetAbsolutePosition(x + 48, y - 22)
                                                End If
                                                img1.ScalePercent(scale)
                                                img2.ScalePercent(scale)
                                                cb.AddImage(img2)
                                                cb.AddImage(img1)
                                            End If
                                            ' Groups 12, 10 and 13 put img1 at y, y minus 30 and y
                                            ' minus 55.
                                            If _DSPrintingData.Tables(0).Rows(0).Item("CATEGORY_GRP").ToString = "12" Then
                                                img1.SetAbsolutePosition(x, y)
                                                If _DSPrintingData.Tables(0).Rows(0).Item("CATEGORY").ToString = "SHA" Then
                                                    img2.SetAbsolutePosition(x + 48, y + 53)
                                                ElseIf _DSPrintingData.Tables(0).Rows(0).Item("CATEGORY").ToString = "EMP" Then
                                                    img2.SetAbsolutePosition(x + 48, y + 53 - 14)
                                                Else
                                                    img2.SetAbsolutePosition(x + 48, y + 43)
                                                End If


                                                img1.ScalePercent(scale)
                                                img2.ScalePercent(scale)
                                                cb.AddImage(img2)
                                                cb.AddImage(img1)
                                            ElseIf _DSPrintingData.Tables(0).Rows(0).Item("CATEGORY_GRP").ToString = "10" Then
                                                img1.SetAbsolutePosition(x, y - 30)
                                                If _DSPrintingData.Tables(0).Rows(0).Item("CATEGORY").ToString = "CO" Then  'CO
                                                    img2.SetAbsolutePosition(x + 48, y + 36)
                                                ElseIf _DSPrintingData.Tables(0).Rows(0).Item("CATEGORY").ToString = "FIISA" Then
                                                    img2.SetAbsolutePosition(x + 48, y + 10 - 10)
                                                Else
                                                    img2.SetAbsolutePosition(x + 48, y - 24)
                                                End If
                                                img1.ScalePercent(scale)
                                                img2.ScalePercent(scale)
                                                cb.AddImage(img2)
                                                cb.AddImage(img1)
                                            ElseIf _DSPrintingData.Tables(0).Rows(0).Item("CATEGORY_GRP").ToString = "13" Then
                                                img1.SetAbsolutePosition(x, y - 55)
                                                If _DSPrintingData.Tables(0).Rows(0).Item("CATEGORY").ToString = "FI" Then  'FI
                                                    img2.SetAbsolutePosition(x + 48, y + 26)
                                                ElseIf _DSPrintingData.Tables(0).Rows(0).Item("CATEGORY").ToString = "MF" Then 'MF
                                                    img2.SetAbsolutePosition(x + 48, y + 20)
                                                ElseIf _DSPrintingData.Tables(0).Rows(0).Item("CATEGORY").ToString = "IF" Then 'IF
                                                    img2.SetAbsolutePosition(x + 48, y - 3 - 7)
                                                ElseIf _DSPrintingData.Tables(0).Rows(0).Item("CATEGORY").ToString = "NIF" Then 'NIF
                                                    img2.SetAbsolutePosition(x + 48, y + 5 - 7)
                                                ElseIf _DSPrintingData.Tables(0).Rows(0).Item("CATEGORY").ToString = "IC" Then 'IC
                                                    img2.SetAbsolutePosition(x + 48, y - 15)
                                                ElseIf _DSPrintingData.Tables(0).Rows(0).Item("CATEGORY").ToString = "VC" Then 'VC
                                                    img2.SetAbsolutePosition(x + 48, y - 22)
                                                ElseIf _DSPrintingData.Tables(0).Rows(0).Item("CATEGORY").ToString = "AIF" Then 'AIF
                                                    img2.SetAbsolutePosition(x + 48, y - 32)
                                                ElseIf _DSPrintingData.Tables(0).Rows(0).Item("CATEGORY").ToString = "FII" Then 'FII
                                                    img2.SetAbsolutePosition(x + 48, y + 25)
                                                ElseIf _DSPrintingData.Tables(0).Rows(0).Item("CATEGORY").ToString = "FVCI" Then 'FVCI
                                                    img2.SetAbsolutePosition(x + 48, y + 5 - 22)
                                                ElseIf _DSPrintingData.Tables(0).Rows(0).Item("CATEGORY").ToString = "FPI" Then 'FPI
                                                    img2.SetAbsolutePosition(x + 48, y + 5 - 42)
                                                ElseIf _DSPrintingData.Tables(0).Rows(0).Item("CATEGORY").ToString = "OTH" And ddlRepATITEMTEXT = "NR" Then 'OTH
                                                    img2.SetAbsolutePosition(x + 48, y - 42)
                                                ElseIf _DSPrintingData.Tables(0).Rows(0).Item("CATEGORY").ToString = "QFI" Then  'QFI
                                                    img2.SetAbsolutePosition(x + 48, y - 10)
                                                ElseIf _DSPrintingData.Tables(0).Rows(0).Item("CATEGORY").ToString = "OTH" And ddlRepATITEMTEXT = "R" Then 'OTH
                                                    img2.SetAbsolutePosition(x + 48, y - 57)
                                                End If


                                                img1.ScalePercent(scale)
                                                img2.ScalePercent(scale)
                                                cb.AddImage(img2)
                                                cb.AddImage(img1)

                                            End If
                                            value = ""
                                        End If


                                        cb.BeginText()
                                        cb.ShowTextAligned(iTextSharp.text.Element.ALIGN_JUSTIFIED, value, x, y, 0)
                                        cb.EndText()
                                    End If
                                End If
                            End If
                        End If
                    End If

                Next


                ' Copies the template's later pages after the filled page 1. Nothing is drawn for
                ' pageIndex 1, so the first pass only closes page 1. iText adds no blank page for
                ' a NewPage on an empty page, so page 2 goes on the page that pass opened. Pages
                ' after the first are set to A4, and a page rotated 90 or 270 is turned with one
                ' matrix and shifted up by its height.
                Dim pageIndex As Integer = 0
                While pageIndex < reader.NumberOfPages
                    pageIndex = pageIndex + 1
                    pdfDocument.SetPageSize(iTextSharp.text.PageSize.A4)
                    pdfDocument.NewPage()
                    Dim page As iTextSharp.text.pdf.PdfImportedPage = writer.GetImportedPage(reader, pageIndex)

                    Dim rotation As Integer = reader.GetPageRotation(pageIndex)

                    If pageIndex > 1 Then
                        If (rotation = 90 Or rotation = 270) Then
                            cb.AddTemplate(page, 0, -1, 1, 0, 0, reader.GetPageSizeWithRotation(pageIndex).Height)
                        Else
                            cb.AddTemplate(page, 1, 0, 0, 1, 0, 0)
                        End If
                    End If


                End While

            End If

        Catch ex As Exception
            ' Errors are printed to the console and logged. The Finally still runs, and a partly
            ' written output file stays in the batch folder.
            System.Console.WriteLine(ex.ToString)
            WriteInFile(DateTime.Now.ToString("dd-MMM-yyyy"), ex.ToString)
            Exit Sub
        Finally
            If pdfDocument IsNot Nothing Then pdfDocument.Close()
            If reader IsNot Nothing Then reader.Close()
            If fs IsNot Nothing Then fs.Close()
            If writer IsNot Nothing Then writer.Close()

        End Try
    End Sub

    ''' <summary>
    ''' Merges every file in the batch folder into one PDF, in the order Directory.GetFiles returns
    ''' them, and the Form2A copy in that folder is part of the list. The output goes under
    ''' MergeDirectoryPath, then poutDirectory, then the day of the year, then the part of pbatchid
    ''' before its first underscore. Only a successful merge is reported; a folder with one file or
    ''' none gives no output and no message.
    ''' </summary>
    Private Sub JoinPdf(ByVal pFormspath As String, ByVal poutDirectory As String, ByVal pbatchid As String)

        Dim dirInfo As String() = Nothing
        Dim pdfArray As String()
        Dim i As Integer = 0
        Dim pdfFiles As String = ""
        Dim newdir As String
        Dim batch_day_part2_array() As String


        dirInfo = Directory.GetFiles(pFormspath)

        For i = 0 To dirInfo.Length - 1
            If i = 0 Then
                pdfFiles = dirInfo(i)
            Else

                pdfFiles = pdfFiles & "," & dirInfo(i)

            End If
        Next

        pdfArray = pdfFiles.Split(",")
        newdir = My.Settings.MergeDirectoryPath & "\" & poutDirectory & "\" & Now.DayOfYear.ToString

        ' For pbatchid B7_SB1 the folder is B7 and the file B7_SB1.pdf. If BATCHID itself contains
        ' underscores, only its first part names the folder.
        batch_day_part2_array = pbatchid.Split("_")

        Directory.CreateDirectory(newdir & "\" & batch_day_part2_array(0))
        If MergePdfFiles(pdfArray, newdir & "\" & batch_day_part2_array(0) & "\" & pbatchid & ".pdf") Then

            Invoke(New STATUSUPDATE(AddressOf lblStatusMessUpdate), "Sucessfully Appended:-" & pbatchid & vbNewLine & "Merge File :-" & newdir & "\" & batch_day_part2_array(0) & "\" & pbatchid & ".pdf")
        End If

    End Sub

    ''' <summary>
    ''' Appends one entry to the error log file named after pFName. Every caller passes the date in
    ''' dd-MMM-yyyy form, so there is one log file per day.
    ''' </summary>
    Public Sub WriteInFile(ByVal pFName As String, ByVal pMessage As String)

        Try
            ' The log file path appends "BULKPDF_ERRORLOG\" straight onto ERRORLOGPATH, so that
            ' setting must end with a separator to match the folder created here. A folder that
            ' can't be made lands in the Catch below, not in CreateDirectory, which logs here.
            Directory.CreateDirectory(My.Settings.ERRORLOGPATH & "\BULKPDF_ERRORLOG")
            pFName = My.Settings.ERRORLOGPATH & "BULKPDF_ERRORLOG\" & pFName & ".txt"
            ' Append mode creates the file if needed, and FileShare.ReadWrite lets the log be
            ' opened elsewhere while it is written.
            Using fs As FileStream = File.Open(pFName, FileMode.Append, FileAccess.Write, FileShare.ReadWrite)
                Using sw As New StreamWriter(fs)

                    ' Each entry is the message, a marker, a tab and the current time, followed by
                    ' a dashed separator line.
                    sw.WriteLine(pMessage & " SERVER IP-->" & vbTab & DateTime.Now.ToString() & Environment.NewLine + "---------------------------------------------------------------------------------------------")
                    sw.Flush()
                    sw.Close()
                End Using
            End Using

        Catch ex As Exception
            ' A failure to write the log is shown in red in the log box instead.
            Invoke(New STATUSUPDATE(AddressOf lblErrStatusMessUpdate), "Error in Writing File " & ex.ToString)
        End Try

    End Sub


    ''' <summary>
    ''' Looks up the first DOCTYPE 0 template for the category and repat type in the shared
    ''' IpoTemplate table. It returns False when there is none and True when that template's file
    ''' exists under ASIT_FILEPATH. A missing file sets StopFlag, is reported twice in red, and
    ''' throws. With no declared type, the function returns Object.
    ''' </summary>
    Public Function CheckOriganalFile(ByVal CompCode As String, ByVal Category As String, ByVal Repat As String)
        Dim _dataset As New DataSet
        Ds_AsbaformsCreationData.Tables("IpoTemplate").DefaultView.RowFilter = "ASIT_DOCTYPE ='0' and ASIT_CATEGORY = '" & Category & "' and ASIT_REPATTYPE = '" & Repat & "' "
        ' Tables(1) is IpoTemplate only because of the order in which the run adds the three
        ' tables.
        _dataset.Tables.Add(Ds_AsbaformsCreationData.Tables(1).DefaultView.ToTable())
        If Not _dataset.Tables(0).Rows.Count = 0 Then
            If Not System.IO.File.Exists(_dataset.Tables(0).Rows(0).Item("ASIT_FILEPATH") & "\" & _dataset.Tables(0).Rows(0).Item("FULLFILEPATH")) Then
                Invoke(New STATUSUPDATE(AddressOf lblErrStatusMessUpdate), _dataset.Tables(0).Rows(0).Item("ASIT_FILEPATH") & "\" & _dataset.Tables(0).Rows(0).Item("FULLFILEPATH") & " is Missing")
                StopFlag = True
                Invoke(New STATUSUPDATE(AddressOf lblErrStatusMessUpdate), "CUSTOM ERROR THROWN AS THE TEMPLATES WASNT AVAILABLE" & DateTime.Now.ToString)
                Throw New Exception("CUSTOM ERROR THROWN AS THE TEMPLATES WASNT AVAILABLE" & DateTime.Now.ToString)
            Else
                Return True
            End If
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns True when the shared IpoTemplate table has a DOCTYPE 2 row for the given ASIT_IMID,
    ''' and False otherwise. It leaves that filter set on the shared view.
    ''' </summary>
    Public Function CheckForm2AFile(ByVal CompCode As String)
        Dim _dataset As New DataSet
        Ds_AsbaformsCreationData.Tables("IpoTemplate").DefaultView.RowFilter = " ASIT_IMID = '" & CompCode & "' and ASIT_DOCTYPE ='2'  "
        _dataset.Tables.Add(Ds_AsbaformsCreationData.Tables(1).DefaultView.ToTable())
        If Not _dataset.Tables(0).Rows.Count = 0 Then

            Return True
        Else
            Return False
        End If
    End Function


#End Region

#Region "Button Clicks"

    ''' <summary>
    ''' Starts InitiatePDFWorks_new on the BackgroundWorker in manual mode; a click while a run is
    ''' in progress is ignored.
    ''' </summary>
    Private Sub btnCreate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCreate.Click

        If Not (Me.BackgroundWorker1.IsBusy) Then
            Me.BackgroundWorker1.RunWorkerAsync()

        End If

    End Sub

    ''' <summary>
    ''' StopFlag is what ends the run, read before each application row; CancelAsync only marks the
    ''' worker as having cancellation pending.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        StopFlag = True
        If (Me.BackgroundWorker1.WorkerSupportsCancellation) Then
            Me.BackgroundWorker1.CancelAsync()
        End If
    End Sub

    Private Sub BackgroundWorker1_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        InitiatePDFWorks_new()

    End Sub

    Private Sub btnClearResp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearResp.Click
        txtLog.Clear()

    End Sub

    ''' <summary>
    ''' Only zip archives can be chosen, and the path is kept until btnUploadConfig is clicked.
    ''' </summary>
    Private Sub btnLoadConfig_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLoadTemplate.Click
        Dim _Ofd As New OpenFileDialog
        _Ofd.CheckFileExists = True
        _Ofd.AddExtension = True
        _Ofd.Multiselect = False
        _Ofd.Filter = "Zip Files (*.zip)|*.zip"
        If _Ofd.ShowDialog() = Windows.Forms.DialogResult.OK Then
            txtTemplatePath.Text = _Ofd.FileName
        End If

    End Sub

    ''' <summary>
    ''' Manual counterpart of LoadTemplate: a zip is copied into IPOTemplatePath, unpacked there and
    ''' the copy deleted. The source stays where it is and nothing is backed up. Results are shown
    ''' in message boxes.
    ''' </summary>
    Private Sub btnUploadConfig_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUploadConfig.Click

        Dim ITempPath As String = My.Settings.IPOTemplatePath
        If txtTemplatePath.Text.Trim = "" Then Exit Sub


        ' The same last-three-characters test decides zip or not, so a file name shorter than
        ' three characters makes Substring throw.
        If (Path.GetFileName(txtTemplatePath.Text).Substring(Path.GetFileName(txtTemplatePath.Text).Length - 3)).ToLower <> "zip" Then


            MessageBox.Show("Only Zip Files allowed for Configs")


        Else

            CreateDirectory(ITempPath)

            File.Copy(txtTemplatePath.Text, ITempPath & Path.GetFileName(txtTemplatePath.Text), True)
            Dim _extctr As ExtractZip.Class1 = New ExtractZip.Class1
            _extctr.Extract(ITempPath & Path.GetFileName(txtTemplatePath.Text), ITempPath)
            File.Delete(ITempPath & Path.GetFileName(txtTemplatePath.Text))

            Dim msg As String = Path.GetFileName(txtTemplatePath.Text) & " is Uploaded Successfully."
            MessageBox.Show(msg)


        End If

        txtTemplatePath.Clear()
    End Sub

    ''' <summary>
    ''' Manual counterpart of LoadMasterXml. An XML must contain FieldMapping and is copied into
    ''' MasterData, and a zip is unpacked there. The source file stays where it is, and problems are
    ''' shown in message boxes.
    ''' </summary>
    Private Sub btnUploadmasterxml_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUploadmasterxml.Click
        Dim _ds As DataSet = New DataSet
        If txtMasterxmlpath.Text.Trim = "" Then Exit Sub

        If (Path.GetFileName(txtMasterxmlpath.Text).Substring(Path.GetFileName(txtMasterxmlpath.Text).Length - 3)).ToLower <> "zip" Then 'ends with check is making a problem i used this work around 

            Try

                _ds.ReadXml(txtMasterxmlpath.Text)


                If Not _ds.Tables.Contains("FieldMapping") Then

                    MessageBox.Show("Invalid Master XML is uploaded. Please Upload Correct XML")
                    txtMasterxmlpath.Clear()
                    Exit Sub

                End If

                CreateDirectory(My.Settings.MasterData)
                File.Copy(txtMasterxmlpath.Text, My.Settings.MasterData & Path.GetFileName(txtMasterxmlpath.Text), True)


            Catch ex As XmlException



                MessageBox.Show("Invalid XML is uploaded. Please Upload Correct XML")
                txtMasterxmlpath.Clear()
                WriteInFile(DateTime.Now.ToString("dd-MMM-yyyy"), ex.ToString)


                Exit Sub
            End Try

        Else

            CreateDirectory(My.Settings.MasterData)
            File.Copy(txtMasterxmlpath.Text, My.Settings.MasterData & Path.GetFileName(txtMasterxmlpath.Text), True)

            Dim _extctr As ExtractZip.Class1 = New ExtractZip.Class1
            _extctr.Extract(My.Settings.MasterData & Path.GetFileName(txtMasterxmlpath.Text), My.Settings.MasterData)
            File.Delete(My.Settings.MasterData & Path.GetFileName(txtMasterxmlpath.Text))

            Dim msg As String = Path.GetFileName(txtMasterxmlpath.Text) & " is Uploaded Successfully."
            MessageBox.Show(msg)
        End If


        txtMasterxmlpath.Clear()

        DisplayDirectory()

        _ds.Tables.Clear()
    End Sub

    ''' <summary>
    ''' Only records the chosen master file path; nothing is copied until btnUploadmasterxml is
    ''' clicked.
    ''' </summary>
    Private Sub btnloadmasterxml_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnloadmasterxml.Click
        Dim _Ofd As New OpenFileDialog
        _Ofd.CheckFileExists = True
        _Ofd.AddExtension = True
        _Ofd.Multiselect = False
        _Ofd.Filter = "XML files (*.xml)|*.xml|Zip Files (*.zip)|*.zip"
        If _Ofd.ShowDialog() = Windows.Forms.DialogResult.OK Then
            txtMasterxmlpath.Text = _Ofd.FileName
        End If
    End Sub
#End Region

End Class
