Imports System.IO

Friend Enum ReportFileType
    Html
End Enum

Friend Class ReportConverter

    Public Shared Function GetRandomTempHtmlPath() As String
        Return Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() & ".html")
    End Function

    ''' <summary>Writes the HTML report to the save path in the chosen type, then removes the HTML file.</summary>
    Public Shared Sub GenerateReportFileFromHTML(htmlFileName As String, savePath As String, fileType As ReportFileType)
        If fileType = ReportFileType.Html Then File.Copy(htmlFileName, savePath, True)
        File.Delete(htmlFileName)
    End Sub

End Class
