''' <summary>
''' Checks the watch-folder mode turned on by UseNewFolders("YES"), where the window takes masters,
''' templates and parameter files from the AUTOPICK folders by itself instead of through its upload
''' buttons. Each test drops files into those folders before RunForm shows the form, then polls with
''' WaitFor until the end of the cycle shows in the folders or the log. A good cycle consumes every
''' watched file and leaves only suffixed copies in the _BKP folders. A bad file is logged and left
''' where it was.
''' </summary>
Public Class AutoPickTests

    <Fact>
    Public Sub TheFirstCycleTakesTheWatchFoldersFilesAndWritesTheForms()
        Dim root As String = UseNewFolders("YES")
        WriteMaster(root & "INPUT/", Mapping("APPLICANTNAME", 100, 700))
        ' The master and the templates reach the watch folders only as ZIPs built from the files
        ' in INPUT, while the parameter file below goes in loose.
        WriteZip(root & "AUTOPICK/MASTER/MASTERS.zip", root & "INPUT/XYZ_IPO.XML")
        WriteTemplates(root & "INPUT/")
        WriteZip(root & "AUTOPICK/TEMPLATES/TEMPLATES.zip", root & "INPUT/1_0_FORM.pdf", root & "INPUT/1_2_FORM2A.pdf")
        WriteParameters(root & "AUTOPICK/PARAMETER/B7.xml", {<OE_APPLICATIONNO>A1</OE_APPLICATIONNO>, <APPLICANTNAME>RAVI KUMAR</APPLICANTNAME>})
        RunForm(
            Sub(form)
                ' Auto-pick mode takes the manual controls away, and the single Or fails if any
                ' one of the three buttons is visible or Create is enabled.
                Assert.False(form.btnUploadXML.Visible Or form.btnUploadConfig.Visible Or form.btnUploadmasterxml.Visible Or form.btnCreate.Enabled)
                ' Both conditions are waited on together, so the asserts below read the log and
                ' folders only after the run has cleared its flag.
                Assert.True(WaitFor(Function() Directory.Exists(root & "PARAMETER/Executed XMLs/") AndAlso Not form.Processingflag))
                Assert.Contains("Templates Uplaoded For Processing:- " & root & "AUTOPICK/TEMPLATES/TEMPLATES.zip", form.txtLog.Text)
                ' The form lands under FORMS/<day of year>/<batch>/ as <symbol>_<application
                ' number>.pdf, here XYZ and A1.
                Assert.Contains("(RAVI KUMAR)Tj", PageContent(root & "FORMS/" & Now.DayOfYear & "/B7/XYZ_A1.pdf"))
                Assert.Single(Directory.GetFiles(root & "AUTOPICK/TEMPLATES_BKP/", "TEMPLATES.zip_*"))
                Assert.Single(Directory.GetFiles(root & "AUTOPICK/MASTER_BKP/", "MASTERS.zip_*"))
                ' Every file left under AUTOPICK must sit in a _BKP folder, so the parameter file
                ' B7.xml is gone too.
                Assert.Empty(Directory.GetFiles(root & "AUTOPICK/", "*", SearchOption.AllDirectories).Where(Function(f) Not f.Contains("_BKP/")))
            End Sub)
    End Sub

    <Fact>
    Public Sub ATemplateThatIsNotAZipIsReportedAndStaysInItsWatchFolder()
        Dim root As String = UseNewFolders("YES")
        WriteMaster(root & "AUTOPICK/MASTER/", Mapping("APPLICANTNAME", 100, 700))
        WritePdf(root & "AUTOPICK/TEMPLATES/1_0_FORM.pdf", 1)
        WriteParameters(root & "AUTOPICK/PARAMETER/B7.xml", {<OE_APPLICATIONNO>A1</OE_APPLICATIONNO>})
        RunForm(
            Sub(form)
                ' The generation ends the cycle: its missing template is logged last.
                Assert.True(WaitFor(Function() form.txtLog.Text.Contains("Error Occured. Please check the error file")))
                ' The refused template is logged with its path and stays in the watch folder, and
                ' no TEMPLATES folder is made.
                Assert.Contains("Only Zip Files allowed for Configs:- " & root & "AUTOPICK/TEMPLATES/1_0_FORM.pdf", form.txtLog.Text)
                Assert.True(File.Exists(root & "AUTOPICK/TEMPLATES/1_0_FORM.pdf"))
                Assert.False(Directory.Exists(root & "TEMPLATES/"))
                ' The master comes as a loose XML rather than a ZIP and is still moved into
                ' MASTERDATA.
                Assert.True(File.Exists(root & "MASTERDATA/XYZ_IPO.XML"))
            End Sub)
    End Sub

    <Fact>
    Public Sub AHalfWrittenZipEndsTheCycleLoggedAndStaysInItsWatchFolder()
        Dim root As String = UseNewFolders("YES")
        ' A file holding just "PK", the start of a ZIP's signature, cannot be opened as an
        ' archive.
        WriteFile(root & "AUTOPICK/TEMPLATES/TEMPLATES.zip", "PK")
        RunForm(
            Sub(form)
                Assert.True(WaitFor(Function() form.txtLog.Text.Contains("Error Occured. Please check the error file")))
                ' The open fails with InvalidDataException, which goes to the day's error log,
                ' named dd-MMM-yyyy.txt.
                Assert.Contains("InvalidDataException", File.ReadAllText(root & "BULKPDF_ERRORLOG/" & DateTime.Now.ToString("dd-MMM-yyyy") & ".txt"))
                Assert.True(File.Exists(root & "AUTOPICK/TEMPLATES/TEMPLATES.zip"))
            End Sub)
    End Sub

End Class
