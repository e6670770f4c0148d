''' <summary>
''' Drives the Create button through a generation run, from a parameter file already in PARAMETER/
''' to PDFs for each application and a merged PDF for the batch. Each test writes the master,
''' templates and parameter file with the BatchFiles helpers, clicks Create, and waits for
''' BackgroundWorker1 to stop before reading the output with PageContent and PageCount. Drawn text
''' is checked as raw content-stream operators such as "(TEXT)Tj" and "x y Tm", so positions are
''' asserted in PDF points. The other tests cover a run that stops on a missing master, a missing
''' template or a missing PrintingData table, one that goes on past a failing application, and the
''' Stop button.
''' </summary>
Public Class CreateFormsTests

    <Fact>
    Public Sub CreateWritesTheFormsTheForm2ACopyAndTheMergedBatchThenMovesTheFile()
        Dim root As String = UseNewFolders()
        ' NOOFSHARES_UPPER and CUTOFF use 12-point boxes and a 20-point drop for each further bid
        ' line, and AMOUNTWORDS is given a figure that is drawn in words.
        WriteMaster(root & "MASTERDATA/", Mapping("APPLICANTNAME", 100, 700), Mapping("NOOFSHARES_UPPER", 300, 500, box:=12, yMove:=20),
                    Mapping("CUTOFF", 340, 500, box:=12, yMove:=20), Mapping("AMOUNTWORDS", 100, 400))
        WriteTemplates(root & "TEMPLATES/")
        ' There are three PrintingData rows but only two applications: the first two rows are bid
        ' lines of A1, so A1 gets one form and A2 another.
        WriteParameters(root & "PARAMETER/B7.xml",
            {<OE_APPLICATIONNO>A1</OE_APPLICATIONNO>, <APPLICANTNAME>RAVI KUMAR</APPLICANTNAME>, <NOOFSHARES_UPPER>150</NOOFSHARES_UPPER>, <CUTOFF>1</CUTOFF>, <AMOUNTWORDS>250000</AMOUNTWORDS>},
            {<OE_APPLICATIONNO>A1</OE_APPLICATIONNO>, <NOOFSHARES_UPPER>300</NOOFSHARES_UPPER>, <CUTOFF>0</CUTOFF>},
            {<OE_APPLICATIONNO>A2</OE_APPLICATIONNO>, <APPLICANTNAME>ASHA RAO</APPLICANTNAME>, <NOOFSHARES_UPPER>75</NOOFSHARES_UPPER>, <CUTOFF>0</CUTOFF>, <AMOUNTWORDS>100000</AMOUNTWORDS>})
        RunForm(
            Sub(form)
                form.btnCreate.PerformClick()
                Assert.True(WaitFor(Function() Not form.BackgroundWorker1.IsBusy))
                Dim forms As String = root & "FORMS/" & Now.DayOfYear & "/B7/"
                Assert.Contains("(RAVI KUMAR)Tj", PageContent(forms & "XYZ_A1.pdf"))
                ' NumbertoWord spells 250000 as Two Lakh for 2 × 100000 and Fifty Thousand for the
                ' remaining 50000, and the text is drawn in capitals.
                Assert.Contains("(TWO LAKH FIFTY THOUSAND)Tj", PageContent(forms & "XYZ_A1.pdf"))
                ' An image XObject is drawn, and of the mapped fields only CUTOFF is 1 on this
                ' form.
                Assert.Contains("/img1 Do", PageContent(forms & "XYZ_A1.pdf"))
                Assert.Contains("(ASHA RAO)Tj", PageContent(forms & "XYZ_A2.pdf"))
                ' A1 takes both pages of the two-page FORM template, even though it spans two
                ' rows.
                Assert.Equal(2, PageCount(forms & "XYZ_A1.pdf"))
                Assert.Equal(1, PageCount(forms & "XYZ_Form2A.pdf"))
                ' Five pages fits A1's two, A2's two and the single Form2A page put together.
                Assert.Equal(5, PageCount(root & "MERGED/MergedForms/" & Now.DayOfYear & "/B7/B7_SB9.pdf"))
                ' After the run the parameter file is moved to Executed XMLs under a name that
                ' ends in B7.xml, and the file list is emptied.
                Assert.Single(Directory.GetFiles(root & "PARAMETER/Executed XMLs/", "*B7.xml"))
                Assert.False(File.Exists(root & "PARAMETER/B7.xml"))
                Assert.Empty(form.lbFileList.Items)
                ' The count runs over rows, not applications: there are three rows, and the last
                ' belongs to A2.
                Assert.Contains("TOTAL COUNT=3" & vbTab & "Current Count = 3" & vbTab & "Application NoA2", form.txtLog.Text)
                ' The batch sent again, smaller: the merged PDF is written anew, with no old tail.
                form.txtSourcePath.Text = WriteParameters(root & "INPUT/B7.xml", {<OE_APPLICATIONNO>A1</OE_APPLICATIONNO>, <APPLICANTNAME>R</APPLICANTNAME>, <CUTOFF>0</CUTOFF>})
                ' WriteParameters returns the path it wrote, so the new file goes through the
                ' manual upload into PARAMETER before Create runs again.
                form.btnUploadXML.PerformClick()
                form.btnCreate.PerformClick()
                Assert.True(WaitFor(Function() Not form.BackgroundWorker1.IsBusy))
                ' Code page 1252 maps each byte to one character, so the file's markers can be
                ' searched as text.
                Dim merged As String = File.ReadAllText(root & "MERGED/MergedForms/" & Now.DayOfYear & "/B7/B7_SB9.pdf", Text.Encoding.GetEncoding(1252))
                ' Equal first and last positions mean %%EOF appears at most once, so the end of
                ' the older, longer file is not still there.
                Assert.Equal(merged.IndexOf("%%EOF"), merged.LastIndexOf("%%EOF"))
            End Sub)
    End Sub

    <Fact>
    Public Sub BoxedNumbersRunLeftFromTheAnchorWithBidRowsBelowAndCategoryTicksFollowTheRepatType()
        Dim root As String = UseNewFolders()
        ' Numbers are split into 12-point boxes from x 300, and CATEGORY is mapped so that the
        ' category ticks are placed.
        WriteMaster(root & "MASTERDATA/", Mapping("NOOFSHARES_UPPER", 300, 500, box:=12, yMove:=20), Mapping("CATEGORY", 200, 600))
        WriteTemplates(root & "TEMPLATES/")
        WriteParameters(root & "PARAMETER/B7.xml",
            {<OE_APPLICATIONNO>A1</OE_APPLICATIONNO>, <NOOFSHARES_UPPER>150</NOOFSHARES_UPPER>, <CUTOFF>0</CUTOFF>},
            {<OE_APPLICATIONNO>A1</OE_APPLICATIONNO>, <NOOFSHARES_UPPER>25</NOOFSHARES_UPPER>, <CUTOFF>0</CUTOFF>})
        ' WriteParameters always writes CATEGORY IND, so the text is edited in place to make the
        ' rows NRI.
        File.WriteAllText(root & "PARAMETER/B7.xml", File.ReadAllText(root & "PARAMETER/B7.xml").Replace("<CATEGORY>IND<", "<CATEGORY>NRI<"))
        RunForm(
            Sub(form)
                form.btnCreate.PerformClick()
                Assert.True(WaitFor(Function() Not form.BackgroundWorker1.IsBusy))
                Dim drawn As String = PageContent(root & "FORMS/" & Now.DayOfYear & "/B7/XYZ_A1.pdf")
                ' 150 is drawn right to left, starting with its last digit: 0 goes one box left of
                ' the anchor at 300 - 12 = 288, then 5 at 276 and 1 at 264.
                Assert.Contains("288 500 Tm" & vbLf & "(0)Tj", drawn)
                Assert.Contains("276 500 Tm" & vbLf & "(5)Tj", drawn)
                Assert.Contains("264 500 Tm" & vbLf & "(1)Tj", drawn)
                ' The second bid line, 25, drops by yMove to 500 - 20 = 480 and starts again at
                ' 288 with its last digit.
                Assert.Contains("288 480 Tm" & vbLf & "(5)Tj", drawn)
                Assert.Contains("276 480 Tm" & vbLf & "(2)Tj", drawn)
                ' NRI with repat type R ticks NRO, 47 points above the anchor; the group tick sits
                ' 30 points below it, as the amount is not below 200000.
                Assert.Contains("12 0 0 12 248 647 cm", drawn)
                ' The cm operator scales the tick image to 12 by 12 points and puts its corner at
                ' the anchor's x of 200.
                Assert.Contains("12 0 0 12 200 570 cm", drawn)
            End Sub)
    End Sub

    <Fact>
    Public Sub CreateStopsOnAFileWithoutPrintingDataAMissingMasterOrAMissingTemplateAndLeavesTheFile()
        Dim root As String = UseNewFolders()
        ' The single application maps no fields, and the master and templates do not exist yet.
        Dim parameters As String = WriteParameters(root & "PARAMETER/B7.xml", {<OE_APPLICATIONNO>A1</OE_APPLICATIONNO>})
        RunForm(
            Sub(form)
                form.btnCreate.PerformClick()
                ' With no XYZ_IPO.XML in MASTERDATA the first click stops at this line, and
                ' waiting for the worker as well keeps the next click from landing on a busy run.
                Assert.True(WaitFor(Function() form.txtLog.Text.Contains("Master Data For Symbol:- XYZ  Is not available ")))
                Assert.True(WaitFor(Function() Not form.BackgroundWorker1.IsBusy))
                WriteMaster(root & "MASTERDATA/", Mapping("APPLICANTNAME", 100, 700))
                form.btnCreate.PerformClick()
                ' With the master in place, the template is looked up by its FULLFILEPATH under
                ' the template folder, joined with a backslash after the folder's slash, and is
                ' reported missing.
                Assert.True(WaitFor(Function() form.txtLog.Text.Contains("Template Creation:- " & root & "TEMPLATES/\1_0_FORM.pdf is Missing")))
                Assert.True(WaitFor(Function() Not form.BackgroundWorker1.IsBusy))
                ' A FieldMapping table in place of PrintingData makes the file invalid as a batch.
                File.WriteAllText(parameters, "<NewDataSet><FieldMapping><AFM_FIELDNAME>A</AFM_FIELDNAME></FieldMapping></NewDataSet>")
                form.btnCreate.PerformClick()
                Assert.True(WaitFor(Function() form.txtLog.Text.Contains("Invalid XML is uploaded. Please Upload Correct XML")))
                Assert.True(WaitFor(Function() Not form.BackgroundWorker1.IsBusy))
                ' None of the three stops moves the parameter file or makes a form folder.
                Assert.True(File.Exists(parameters))
                Assert.False(Directory.Exists(root & "FORMS/"))
            End Sub)
    End Sub

    <Fact>
    Public Sub AFailingApplicationIsLoggedToTheErrorFileAndTheRestGoOn()
        Dim root As String = UseNewFolders()
        WriteMaster(root & "MASTERDATA/", Mapping("NOOFSHARES_UPPER", 300, 500, box:=12))
        WriteTemplates(root & "TEMPLATES/")
        ' A1's CUTOFF is empty, which fails that application with an InvalidCastException, while
        ' A2's is 0.
        WriteParameters(root & "PARAMETER/B7.xml",
            {<OE_APPLICATIONNO>A1</OE_APPLICATIONNO>, <NOOFSHARES_UPPER>150</NOOFSHARES_UPPER>, <CUTOFF></CUTOFF>},
            {<OE_APPLICATIONNO>A2</OE_APPLICATIONNO>, <NOOFSHARES_UPPER>75</NOOFSHARES_UPPER>, <CUTOFF>0</CUTOFF>})
        RunForm(
            Sub(form)
                form.btnCreate.PerformClick()
                Assert.True(WaitFor(Function() Not form.BackgroundWorker1.IsBusy))
                Assert.Contains("InvalidCastException", File.ReadAllText(root & "BULKPDF_ERRORLOG/" & DateTime.Now.ToString("dd-MMM-yyyy") & ".txt"))
                ' A2 still gets its form: 75 drawn box by box yields a (7)Tj.
                Assert.Contains("(7)Tj", PageContent(root & "FORMS/" & Now.DayOfYear & "/B7/XYZ_A2.pdf"))
                ' Both applications are counted, the failed one included.
                Assert.Contains("Current Count = 2", form.txtLog.Text)
            End Sub)
    End Sub

    <Fact>
    Public Sub StopProcessingEndsTheRunBeforeTheNextApplicationAndLeavesTheFile()
        Dim root As String = UseNewFolders()
        WriteMaster(root & "MASTERDATA/", Mapping("APPLICANTNAME", 100, 700))
        WriteTemplates(root & "TEMPLATES/")
        ' There are five one-row applications, A1 to A5, so the run has later applications left to
        ' skip.
        Dim parameters As String = WriteParameters(root & "PARAMETER/B7.xml",
            (From n In Enumerable.Range(1, 5) Select {<OE_APPLICATIONNO><%= "A" & n %></OE_APPLICATIONNO>, <APPLICANTNAME>RAVI</APPLICANTNAME>}).ToArray())
        RunForm(
            Sub(form)
                ' Stop is pressed while the first application's line is written, as the run waits
                ' for the window there; pressed later, the run may already have ended.
                AddHandler form.txtLog.TextChanged, Sub() If form.txtLog.Text.Contains("Current Count = 1") Then form.btnCancel.PerformClick()
                form.btnCreate.PerformClick()
                Assert.True(WaitFor(Function() Not form.BackgroundWorker1.IsBusy))
                Assert.Contains("Template Creation:- Process is TERMINATED By User......", form.txtLog.Text)
                ' The run ends before it reaches A5, the last application.
                Assert.False(File.Exists(root & "FORMS/" & Now.DayOfYear & "/B7/XYZ_A5.pdf"))
                ' A stopped run leaves the parameter file in PARAMETER and clears Processingflag.
                Assert.True(File.Exists(parameters))
                Assert.False(form.Processingflag)
            End Sub)
    End Sub

End Class
