''' <summary>
''' Exercises the three manual upload buttons, for parameter files, templates and masters, together
''' with the button that clears the log. Each upload is driven by setting the path box and clicking,
''' with an empty path tried first. Parameter uploads report in the log, while template and master
''' uploads show message boxes, which ClosingMessageBoxes closes and collects in order. The two XML
''' constants tell the uploads apart: a parameter file must hold a PrintingData table and a master a
''' FieldMapping table.
''' </summary>
Public Class ManualUploadTests

    Private Const PrintingData As String = "<NewDataSet><PrintingData><OE_APPLICATIONNO>1</OE_APPLICATIONNO></PrintingData></NewDataSet>"
    Private Const FieldMapping As String = "<NewDataSet><FieldMapping><AFM_FIELDNAME>NAME</AFM_FIELDNAME></FieldMapping></NewDataSet>"

    <Fact>
    Public Sub ParameterXmlIsCopiedAndParameterZipIsExtractedIntoTheList()
        Dim root As String = UseNewFolders()
        Dim xml As String = WriteFile(root & "INPUT/B1.xml", PrintingData)
        Dim zip As String = WriteZip(root & "INPUT/BATCHES.zip", WriteFile(root & "INPUT/Z/B2.xml", PrintingData), WriteFile(root & "INPUT/Z/B3.xml", PrintingData))
        RunForm(
            Sub(form)
                form.txtSourcePath.Text = ""
                ' The empty path adds nothing, so the list holds only what the two later uploads
                ' bring.
                form.btnUploadXML.PerformClick()
                form.txtSourcePath.Text = xml
                form.btnUploadXML.PerformClick()
                form.txtSourcePath.Text = zip
                ' The ZIP's two files join B1.xml in the list, and the ZIP itself is not kept in
                ' PARAMETER.
                form.btnUploadXML.PerformClick()
                Assert.Equal({"B1.xml", "B2.xml", "B3.xml"}, form.lbFileList.Items.Cast(Of FileInfo).Select(Function(f) f.Name).OrderBy(Function(n) n))
                Assert.False(File.Exists(root & "PARAMETER/BATCHES.zip"))
                Assert.Contains("BATCHES.zip is Uploaded Successfully.", form.txtLog.Text)
                ' A successful upload empties the path box.
                Assert.Equal("", form.txtSourcePath.Text)
            End Sub)
    End Sub

    <Fact>
    Public Sub ParameterXmlWithoutPrintingDataOrMalformedIsRefused()
        Dim root As String = UseNewFolders()
        Dim wrongTable As String = WriteFile(root & "INPUT/MASTER.xml", FieldMapping)
        Dim malformed As String = WriteFile(root & "INPUT/BROKEN.xml", "<NewDataSet><PrintingData>")
        RunForm(
            Sub(form)
                form.txtSourcePath.Text = wrongTable
                ' A well-formed file holding the wrong table is refused without an exception, so
                ' no error log folder is made.
                form.btnUploadXML.PerformClick()
                Assert.False(Directory.Exists(root & "BULKPDF_ERRORLOG/"))
                form.txtSourcePath.Text = malformed
                form.btnUploadXML.PerformClick()
                Assert.Contains("Invalid XML is uploaded. Please Upload Correct XML:- " & wrongTable, form.txtLog.Text)
                Assert.Contains("Invalid XML is uploaded. Please Upload Correct XML:- " & malformed, form.txtLog.Text)
                Assert.Empty(form.lbFileList.Items)
                ' Only the malformed file throws, and its XmlException is written to the day's
                ' error log.
                Assert.Contains("XmlException", File.ReadAllText(root & "BULKPDF_ERRORLOG/" & DateTime.Now.ToString("dd-MMM-yyyy") & ".txt"))
                ' An error log folder that can't be made is reported in the window.
                StandAlone_E_Forms_Creator.My.MySettings.Default("ERRORLOGPATH") = WriteFile(root & "LOGFILE", "") & "/"
                ' ERRORLOGPATH now points beneath an existing file, so the log folder cannot be
                ' created and the failure to write shows in the window instead.
                form.txtSourcePath.Text = malformed
                form.btnUploadXML.PerformClick()
                Assert.Contains("Error in Writing File", form.txtLog.Text)
            End Sub)
    End Sub

    <Fact>
    Public Sub TemplateZipIsExtractedAndAnythingElseIsRefused()
        Dim root As String = UseNewFolders()
        Dim zip As String = WriteZip(root & "INPUT/TEMPLATES.zip", WriteFile(root & "INPUT/Z/T1.pdf", "%PDF"))
        Dim notZip As String = WriteFile(root & "INPUT/T2.pdf", "%PDF")
        RunForm(
            Sub(form)
                Dim boxes As List(Of String) = ClosingMessageBoxes(form,
                    Sub()
                        form.txtTemplatePath.Text = ""
                        form.btnUploadConfig.PerformClick()
                        form.txtTemplatePath.Text = notZip
                        form.btnUploadConfig.PerformClick()
                        form.txtTemplatePath.Text = zip
                        form.btnUploadConfig.PerformClick()
                    End Sub)
                ' Three clicks give two boxes: the empty path shows none, the PDF is refused and
                ' the ZIP is extracted.
                Assert.Equal({"Only Zip Files allowed for Configs", "TEMPLATES.zip is Uploaded Successfully."}, boxes)
                ' Only the extracted T1.pdf ends up in TEMPLATES, and neither the ZIP nor the
                ' refused PDF is copied there.
                Assert.Equal({root & "TEMPLATES/T1.pdf"}, Directory.GetFiles(root & "TEMPLATES/"))
                Assert.Equal("", form.txtTemplatePath.Text)
            End Sub)
    End Sub

    <Fact>
    Public Sub MasterXmlIsCopiedMasterZipIsExtractedAndXmlWithoutFieldMappingIsRefused()
        Dim root As String = UseNewFolders()
        Dim xml As String = WriteFile(root & "INPUT/SYM1_IPO.XML", FieldMapping)
        Dim zip As String = WriteZip(root & "INPUT/MASTERS.zip", WriteFile(root & "INPUT/Z/SYM2_IPO.xml", FieldMapping))
        Dim wrongTable As String = WriteFile(root & "INPUT/SYM3_IPO.xml", PrintingData)
        RunForm(
            Sub(form)
                Dim boxes As List(Of String) = ClosingMessageBoxes(form,
                    Sub()
                        For Each upload As String In {"", xml, zip, wrongTable}
                            form.txtMasterxmlpath.Text = upload
                            form.btnUploadmasterxml.PerformClick()
                        Next
                    End Sub)
                ' Four uploads give two boxes: the empty path and the loose XML show none, the ZIP
                ' reports success and the PrintingData file is refused.
                Assert.Equal({"MASTERS.zip is Uploaded Successfully.", "Invalid Master XML is uploaded. Please Upload Correct XML"}, boxes)
                ' The loose XML keeps its upper-case name, and the refused file is not copied.
                Assert.Equal({"SYM1_IPO.XML", "SYM2_IPO.xml"}, Directory.GetFiles(root & "MASTERDATA/").Select(Function(f) Path.GetFileName(f)).OrderBy(Function(n) n))
                ' The master list shows the two accepted masters.
                Assert.Equal(2, form.lblMaster.Items.Count)
            End Sub)
    End Sub

    <Fact>
    Public Sub ClearResponseTextEmptiesTheLog()
        UseNewFolders()
        RunForm(
            Sub(form)
                form.txtLog.AppendText("a line of the log")
                form.btnClearResp.PerformClick()
                Assert.Equal("", form.txtLog.Text)
            End Sub)
    End Sub

End Class
