Imports System.IO

''' <summary>The save path box and its button, which opens a save dialog.</summary>
Friend Class CtrlSaveReportFile
    Private WithEvents m_textBox As TextBox
    Private WithEvents m_button As Button
    ''' <summary>
    ''' Html is the default and matches the .html default path set in the constructor.
    ''' </summary>
    Private m_fileType As ReportFileType = ReportFileType.Html

    Public Sub New(textBox As TextBox, button As Button)
        m_textBox = textBox
        m_button = button
        ' The default path is DetailedGeometry.html in the user's Documents folder.
        m_textBox.Text = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "DetailedGeometry.html")
    End Sub

    Public ReadOnly Property SavePath As String
        Get
            Return m_textBox.Text
        End Get
    End Property

    Public ReadOnly Property ReportFileType As ReportFileType
        Get
            Return m_fileType
        End Get
    End Property

    ' The filter lists the types in the order of ReportFileType.
    Private Sub m_button_Click(sender As Object, e As EventArgs) Handles m_button.Click
        Using oDialog As New SaveFileDialog With {.Filter = "HTML (*.html)|*.html", .FileName = SavePath}
            ' If the dialog is cancelled, both the path and the file type stay unchanged.
            If oDialog.ShowDialog() = DialogResult.OK Then
                m_textBox.Text = oDialog.FileName
                ' FilterIndex counts from 1, so the first filter gives 1 - 1 = 0, which is
                ' ReportFileType.Html.
                m_fileType = oDialog.FilterIndex - 1
            End If
        End Using
    End Sub

End Class
