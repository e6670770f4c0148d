''' <summary>
''' Checks what Load shows with auto-pick off: the configured paths, the upload buttons, the
''' parameter files already waiting, and an empty master list and log.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub LoadShowsThePathsTheButtonsAndTheFileLists()
        Dim root As String = UseNewFolders()
        Directory.CreateDirectory(root & "PARAMETER/")
        File.WriteAllText(root & "PARAMETER/BATCH1.xml", "<NewDataSet/>")
        RunForm(
            Sub(form)
                Assert.Equal(root & "PARAMETER/", form.txtParameter.Text)
                Assert.Equal(root & "TEMPLATES/", form.TextBox1.Text)
                Assert.Equal("", form.txtMasterxmlpath.Text)
                Assert.True(form.btnUploadXML.Visible And form.btnUploadConfig.Visible And form.btnUploadmasterxml.Visible)
                Assert.True(form.btnCreate.Enabled)
                ' The list holds FileInfo items, one for each file already in PARAMETER.
                Assert.Equal({"BATCH1.xml"}, form.lbFileList.Items.Cast(Of FileInfo).Select(Function(f) f.Name))
                Assert.Empty(form.lblMaster.Items)
                ' Load makes the master folder when it is missing.
                Assert.True(Directory.Exists(root & "MASTERDATA/"))
                Assert.Equal("", form.txtLog.Text)
            End Sub)
    End Sub

End Class
