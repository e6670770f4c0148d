Imports System.IO.Compression

''' <summary>
''' Writes the inputs that the tests upload: XML files and ZIPs of files.
''' </summary>
Friend Module TestFiles

    Friend Function WriteFile(ByVal path As String, ByVal text As String) As String
        Directory.CreateDirectory(IO.Path.GetDirectoryName(path))
        File.WriteAllText(path, text)
        Return path
    End Function

    ''' <summary>
    ''' Zips the files under their own names and returns the ZIP's path.
    ''' </summary>
    Friend Function WriteZip(ByVal zipPath As String, ByVal ParamArray files() As String) As String
        Directory.CreateDirectory(Path.GetDirectoryName(zipPath))
        Using archive As ZipArchive = ZipFile.Open(zipPath, ZipArchiveMode.Create)
            For Each f As String In files
                archive.CreateEntryFromFile(f, Path.GetFileName(f))
            Next
        End Using
        Return zipPath
    End Function

End Module

''' <summary>
''' Writes a master, templates and a parameter file for the generation, as an issuer would send them:
''' symbol XYZ, batch B7, sub-broker SB9, repat type R, category OTH.
''' </summary>
Friend Module BatchFiles

    Friend Function Mapping(ByVal field As String, ByVal x As Integer, ByVal y As Integer, Optional ByVal box As Integer = 0, Optional ByVal truncate As Integer = 0, Optional ByVal xMove As Integer = 0, Optional ByVal yMove As Integer = 0) As XElement
        Return <FieldMapping>
                   <AFM_FIELDNAME><%= field %></AFM_FIELDNAME>
                   <AFM_FIELDTYPE>ORIGINAL</AFM_FIELDTYPE>
                   <AFM_REPAT>R</AFM_REPAT>
                   <AFM_CATTYPE>OTH</AFM_CATTYPE>
                   <AFM_BOXSIZE><%= box %></AFM_BOXSIZE>
                   <AFM_FIELD_XAXIS><%= x %></AFM_FIELD_XAXIS>
                   <AFM_FIELD_YAXIS><%= y %></AFM_FIELD_YAXIS>
                   <AFM_FONTSIZE>9</AFM_FONTSIZE>
                   <AFM_XPOSMOVE><%= xMove %></AFM_XPOSMOVE>
                   <AFM_YPOSMOVE><%= yMove %></AFM_YPOSMOVE>
                   <AFM_TRUNCATELENGHT><%= truncate %></AFM_TRUNCATELENGHT>
               </FieldMapping>
    End Function

    ''' <summary>
    ''' The master XYZ_IPO.XML: the mappings given, a two-page form template and a Form2A template.
    ''' </summary>
    Friend Sub WriteMaster(ByVal folder As String, ByVal ParamArray mappings() As XElement)
        Dim master = <NewDataSet>
                         <%= mappings %>
                         <IpoTemplate>
                             <ASIT_ID>1</ASIT_ID><ASIT_FILENAME>FORM.pdf</ASIT_FILENAME><ASIT_DOCTYPE>0</ASIT_DOCTYPE>
                             <ASIT_CATEGORY>OTH</ASIT_CATEGORY><ASIT_REPATTYPE>R</ASIT_REPATTYPE>
                             <ASIT_FILEPATH>D:\Templates</ASIT_FILEPATH><FULLFILEPATH>1_0_FORM.pdf</FULLFILEPATH>
                         </IpoTemplate>
                         <IpoTemplate>
                             <ASIT_ID>1</ASIT_ID><ASIT_FILENAME>FORM2A.pdf</ASIT_FILENAME><ASIT_DOCTYPE>2</ASIT_DOCTYPE>
                             <ASIT_CATEGORY>OTH</ASIT_CATEGORY><ASIT_REPATTYPE>R</ASIT_REPATTYPE>
                             <ASIT_FILEPATH>D:\Templates</ASIT_FILEPATH><FULLFILEPATH>1_2_FORM2A.pdf</FULLFILEPATH>
                         </IpoTemplate>
                     </NewDataSet>
        Directory.CreateDirectory(folder)
        master.Save(folder & "XYZ_IPO.XML")
    End Sub

    Friend Sub WriteTemplates(ByVal folder As String)
        WritePdf(folder & "1_0_FORM.pdf", 2)
        WritePdf(folder & "1_2_FORM2A.pdf", 1)
    End Sub

    ''' <summary>
    ''' A parameter file of batch B7 with a PrintingData row per bid line; each row is
    ''' (application number, bid columns).
    ''' </summary>
    Friend Function WriteParameters(ByVal path As String, ByVal ParamArray rows()() As XElement) As String
        Dim parameters = <NewDataSet>
                             <%= From row In rows Select
                                 <PrintingData>
                                     <OE_BATCH>B7</OE_BATCH><OE_IMID>1</OE_IMID><OE_IMSYMBOL>XYZ</OE_IMSYMBOL>
                                     <CATEGORY>IND</CATEGORY><CATEGORY_GRP>11</CATEGORY_GRP><AMOUNT_UPPER>250000</AMOUNT_UPPER>
                                     <OE_Repat>R</OE_Repat><SUBBROKERCODE>SB9</SUBBROKERCODE>
                                     <%= row %>
                                 </PrintingData> %>
                         </NewDataSet>
        Directory.CreateDirectory(IO.Path.GetDirectoryName(path))
        parameters.Save(path)
        Return path
    End Function

    Friend Sub WritePdf(ByVal path As String, ByVal pages As Integer)
        Directory.CreateDirectory(IO.Path.GetDirectoryName(path))
        Dim document As New iTextSharp.text.Document(iTextSharp.text.PageSize.A4)
        Using output As New FileStream(path, FileMode.Create)
            iTextSharp.text.pdf.PdfWriter.GetInstance(document, output)
            document.Open()
            For page As Integer = 1 To pages
                document.NewPage()
                document.Add(New iTextSharp.text.Paragraph(IO.Path.GetFileName(path) & " page " & page))
            Next
            document.Close()
        End Using
    End Sub

    ''' <summary>
    ''' The drawing operators of a PDF page, decoded.
    ''' </summary>
    Friend Function PageContent(ByVal path As String, Optional ByVal page As Integer = 1) As String
        Dim reader As New iTextSharp.text.pdf.PdfReader(path)
        Try
            Return Text.Encoding.GetEncoding(1252).GetString(reader.GetPageContent(page))
        Finally
            reader.Close()
        End Try
    End Function

    Friend Function PageCount(ByVal path As String) As Integer
        Dim reader As New iTextSharp.text.pdf.PdfReader(path)
        Try
            Return reader.NumberOfPages
        Finally
            reader.Close()
        End Try
    End Function

End Module
