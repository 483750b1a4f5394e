Friend Class ReportUtilities

    Public Shared Sub ACADMsgBox(message As String, caption As String)
        MessageBox.Show(message, If(caption, ""))
    End Sub

    ''' <summary>Opens the file with the desktop's default program: xdg-open where Mono's shell execute has none.</summary>
    Public Shared Sub OpenFileByDefaultBrowser(fileName As String)
        If Environment.OSVersion.Platform = PlatformID.Unix Then
            Process.Start("xdg-open", """" & fileName & """")
        Else
            Process.Start(fileName)
        End If
    End Sub

End Class
