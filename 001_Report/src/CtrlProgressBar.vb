''' <summary>The progress bar, in a group box that is enabled while a report is made.</summary>
Friend Class CtrlProgressBar
    Private m_progressBar As ProgressBar
    Private m_groupBox As GroupBox

    Public Sub Initialize(progressBar As ProgressBar, groupBox As GroupBox)
        m_progressBar = progressBar
        m_groupBox = groupBox
        m_groupBox.Enabled = False
    End Sub

    Public Sub ProgressBegin(nSteps As Integer)
        m_groupBox.Enabled = True
        m_progressBar.Maximum = nSteps
        m_progressBar.Value = 0
    End Sub

    Public Sub PerformStep()
        m_progressBar.PerformStep()
        m_progressBar.Refresh()
    End Sub

    Public Sub ProgressEnd()
        m_groupBox.Enabled = False
    End Sub

End Class
