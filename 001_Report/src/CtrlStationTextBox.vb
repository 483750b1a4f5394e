Imports System.ComponentModel

''' <summary>
''' A station box. Its text is a number: text that is not is refused when the box is left, and the
''' last station shows again.
''' </summary>
Friend Class CtrlStationTextBox
    Private WithEvents m_textBox As TextBox
    Private m_station As Double
    Public Event StationChanged As EventHandler

    Public Sub Initialize(textBox As TextBox)
        m_textBox = textBox
    End Sub

    Public Property Station As Double
        Get
            Return m_station
        End Get
        Set(value As Double)
            m_station = value
            m_textBox.Text = ToText(value)
        End Set
    End Property

    Public Shared Function ToText(station As Double) As String
        Return station.ToString("0.000")
    End Function

    Private Sub m_textBox_Validating(sender As Object, e As CancelEventArgs) Handles m_textBox.Validating
        Dim dStation As Double
        If Double.TryParse(m_textBox.Text, dStation) Then
            m_station = dStation
            RaiseEvent StationChanged(Me, EventArgs.Empty)
        Else
            m_textBox.Text = ToText(m_station)
        End If
    End Sub

End Class
