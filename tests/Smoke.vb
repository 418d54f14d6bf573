Public Class VersionTitleTest
    <Fact>
    Public Sub TitleLabelReadsTitleAndVersion()
        Using frm As New Syreza.FormVersion
            frm.Title = "T"
            frm.Version = "1.0"
            frm.Show()
            Assert.Equal("T Version 1.0", frm.lblExeName.Text)
        End Using
    End Sub
End Class
