Imports Autodesk.AECC.Interop.Land

''' <summary>
''' Lists the drawing's profiles of one type with check boxes: name, alignment, description and
''' station range, each item's Tag its AeccProfile. The selected profile's range shows in the two
''' station boxes, and editing a box sets it.
''' </summary>
Friend Class CtrlProfileListView
    ''' <summary>
    ''' These are indexes into each row's SubItems, counted from 0 in the column order set up in
    ''' Initialize: 0 Profil, 1 Trasa, 2 Popis, 3 start station, 4 end station. If that column list
    ''' is reordered, these two must follow it.
    ''' </summary>
    Private Const nStartColumn As Integer = 3
    Private Const nEndColumn As Integer = 4
    Private WithEvents m_listView As ListView
    Private WithEvents m_startStation As CtrlStationTextBox
    Private WithEvents m_endStation As CtrlStationTextBox

    ''' <summary>With bStopAtFirst, counting stops at the first profile, which tells whether there is any.</summary>
    Public Shared Function GetProfileCount(profileType As AeccProfileType, bStopAtFirst As Boolean) As Integer
        Dim nCount As Integer = 0
        For Each oProfile As AeccProfile In GetProfiles(profileType)
            nCount += 1
            If bStopAtFirst Then Exit For
        Next
        Return nCount
    End Function

    ''' <summary>
    ''' The iterator is lazy and reads the active drawing's database each time it is enumerated, so
    ''' GetProfileCount and Initialize each walk it afresh. It walks every alignment in database
    ''' order, and within each alignment every profile, yielding only those of the given type.
    ''' </summary>
    Private Shared Iterator Function GetProfiles(profileType As AeccProfileType) As IEnumerable(Of AeccProfile)
        For Each oAlignment As AeccAlignment In ReportApplication.AeccXDatabase.Alignments
            For Each oProfile As AeccProfile In oAlignment.Profiles
                If oProfile.Type = profileType Then Yield oProfile
            Next
        Next
    End Function

    ''' <summary>
    ''' Assigning the WithEvents fields hooks the selection and station handlers below, so the list
    ''' and both boxes stay linked from this call on.
    ''' </summary>
    Public Sub Initialize(listView As ListView, startStation As CtrlStationTextBox, endStation As CtrlStationTextBox,
                          Optional profileType As AeccProfileType = AeccProfileType.aeccFinishedGround)
        m_listView = listView
        m_startStation = startStation
        m_endStation = endStation
        m_listView.View = View.Details
        m_listView.CheckBoxes = True
        m_listView.FullRowSelect = True
        m_listView.MultiSelect = False
        For Each sColumn As String In {"Profil", "Trasa", "Popis", "Počáteční staničení", "Koncové staničení"}
            m_listView.Columns.Add(sColumn, 100)
        Next
        For Each oProfile As AeccProfile In GetProfiles(profileType)
            ' The station texts come from CtrlStationTextBox.ToText and have three decimals, so
            ' 1234.5 shows as "1234.500". StartRawStation and EndRawStation later parse this text
            ' back into a number.
            Dim oItem As New ListViewItem({oProfile.Name, oProfile.Alignment.Name, oProfile.Description,
                                           CtrlStationTextBox.ToText(oProfile.StartingStation), CtrlStationTextBox.ToText(oProfile.EndingStation)})
            oItem.Tag = oProfile
            m_listView.Items.Add(oItem)
        Next
    End Sub

    Public ReadOnly Property WinListView As ListView
        Get
            Return m_listView
        End Get
    End Property

    ''' <summary>
    ''' The number comes from the row's text, not from the AeccProfile in Tag. After a box has been
    ''' edited, it returns the edited value. Double.Parse and ToText both use the current culture,
    ''' so the round trip keeps the decimal separator consistent.
    ''' </summary>
    Public Function StartRawStation(oItem As ListViewItem) As Double
        Return Double.Parse(oItem.SubItems(nStartColumn).Text)
    End Function

    Public Function EndRawStation(oItem As ListViewItem) As Double
        Return Double.Parse(oItem.SubItems(nEndColumn).Text)
    End Function

    Private Sub m_listView_SelectedIndexChanged(sender As Object, e As EventArgs) Handles m_listView.SelectedIndexChanged
        If m_listView.SelectedItems.Count = 0 Then Exit Sub
        ' Setting Station only rewrites the box text and does not raise StationChanged, because
        ' only Validating raises it. So filling the boxes here does not loop back into
        ' Station_StationChanged.
        m_startStation.Station = StartRawStation(m_listView.SelectedItems(0))
        m_endStation.Station = EndRawStation(m_listView.SelectedItems(0))
    End Sub

    Private Sub Station_StationChanged(sender As Object, e As EventArgs) Handles m_startStation.StationChanged, m_endStation.StationChanged
        If m_listView.SelectedItems.Count = 0 Then Exit Sub
        ' One handler serves both boxes, and sender picks which column is updated.
        Dim nColumn As Integer = If(sender Is m_startStation, nStartColumn, nEndColumn)
        ' Only the selected row's text changes; the profile in its Tag is left as it was.
        m_listView.SelectedItems(0).SubItems(nColumn).Text = CtrlStationTextBox.ToText(CType(sender, CtrlStationTextBox).Station)
    End Sub

End Class
