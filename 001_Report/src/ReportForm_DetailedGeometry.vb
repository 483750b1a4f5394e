' Builds a modal dialog that writes a detailed geometry report for finished-ground profiles and
' opens the result. The user checks profiles, sets a station range and a station increment, then
' starts the report. Load creates helper controls that wrap the form's widgets, and every later
' handler relies on them. Create writes an HTML report to a temporary file, converts it to the
' chosen file type at the save path, and opens it. For each profile,
' DetailedGeometry_ExtractData.ExtractData fills the shared DataDictionary, and the table rows are
' then read back from it, so extraction must run before the rows are rendered.
Imports Autodesk.AECC.Interop.Land

Friend Class ReportForm_DetailedGeometry

    ''' <summary>
    ''' These helper controls stay Nothing until the Load handler runs, so no other handler can work
    ''' before the form has loaded.
    ''' </summary>
    Private ctlSavePath As CtrlSaveReportFile
    Private ctlProgressBar As CtrlProgressBar
    Private ctlProfileListView As CtrlProfileListView
    Private ctlStartStation As CtrlStationTextBox
    Private ctlEndStation As CtrlStationTextBox

    ''' <summary>
    ''' ShowModalDialog blocks until the form closes, and the dialog is only shown when CanOpen
    ''' finds something to report on.
    ''' </summary>
    Public Shared Sub Run()
        If CanOpen() Then
            Dim oAlignmentReportForm As New ReportForm_DetailedGeometry
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(oAlignmentReportForm)
        End If
    End Sub

    ''' <summary>
    ''' Returns False when fewer than one finished-ground profile is counted, so the dialog is never
    ''' opened with an empty profile list.
    ''' </summary>
    Private Shared Function CanOpen() As Boolean
        Dim bReturn As Boolean = True
        If CtrlProfileListView.GetProfileCount(AeccProfileType.aeccFinishedGround, True) < 1 Then
            bReturn = False
        End If
        Return bReturn
    End Function

    ''' <summary>
    ''' The station text boxes are set up before the profile list view because the list view takes
    ''' both of them in Initialize.
    ''' </summary>
    Private Sub ReportForm_DetailedGeometry_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ctlSavePath = New CtrlSaveReportFile(Me.TextBox_SaveReport, Me.Button_Save)

        ctlProgressBar = New CtrlProgressBar()
        ctlProgressBar.Initialize(Me.ProgressBar_Creating, Me.GroupBox_Progress)

        ctlStartStation = New CtrlStationTextBox()
        ctlStartStation.Initialize(Me.TextBox_StartStation)

        ctlEndStation = New CtrlStationTextBox()
        ctlEndStation.Initialize(Me.TextBox_EndStation)

        ctlProfileListView = New CtrlProfileListView()
        ctlProfileListView.Initialize(Me.ListView_Profiles, ctlStartStation, ctlEndStation)

        ' The default set here is 50 or 20. The minimum then becomes 0.01 and the maximum has no
        ' practical upper limit.
        NumericUpDown_StationInc.Value = GetDefaultIncrement()
        NumericUpDown_StationInc.Maximum = Decimal.MaxValue
        NumericUpDown_StationInc.Minimum = 1 / 100
    End Sub

    Private Sub Button_Help_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button_Help.Click
        openHelp()
    End Sub

    Private Sub ReportForm_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        openHelp()
    End Sub

    Private Sub Button_Done_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button_Done.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' If no profile is checked, this shows a message and returns before any progress is started.
    ''' The progress bar is given one step per checked item, which matches the single PerformStep
    ''' per item in WriteHtmlReport.
    ''' </summary>
    Private Sub Button_CreateReport_Click(sender As Object, e As EventArgs) Handles Button_CreateReport.Click
        If ctlProfileListView.WinListView.CheckedItems.Count = 0 Then
            ReportUtilities.ACADMsgBox(My.Resources.LocalizedStrings.Profile_Msg_SelectOneFirst, Nothing)
            Exit Sub
        End If

        ctlProgressBar.ProgressBegin(ctlProfileListView.WinListView.CheckedItems.Count)
        Dim oTempFileName As String
        ' Opening the file runs only when writing and conversion both succeed; an exception ends the
        ' progress, shows its message and returns.
        Try
            ' The report is first written as HTML to a temporary path, and only then converted
            ' into the user's chosen file type at the save path.
            oTempFileName = ReportConverter.GetRandomTempHtmlPath()
            WriteHtmlReport(oTempFileName)
            ReportConverter.GenerateReportFileFromHTML(oTempFileName, ctlSavePath.SavePath, ctlSavePath.ReportFileType)
        Catch oEx As Exception
            ctlProgressBar.ProgressEnd()
            ReportUtilities.ACADMsgBox(oEx.Message, Nothing)
            Exit Sub
        End Try
        ctlProgressBar.ProgressEnd()

        ' This is reached only when writing and converting both succeeded, so the file it opens is
        ' the one just produced.
        ReportUtilities.OpenFileByDefaultBrowser(ctlSavePath.SavePath)
    End Sub

    ''' <summary>
    ''' Writes the whole HTML document in a fixed order: document begin, header, body begin, title,
    ''' user settings, date, one section per checked profile, then body end and document end. Each
    ''' Begin call needs its matching End.
    ''' </summary>
    Private Sub WriteHtmlReport(fileName As String)
        Dim oReportWriter As New ReportWriter(fileName)
        Dim oProfile As AeccProfile
        oReportWriter.HtmlBegin()

        'Output the header
        oReportWriter.RenderHeader(My.Resources.LocalizedStrings.DetailedGeometry_Html_Title)

        oReportWriter.BodyBegin()

        'Output the report title
        oReportWriter.RenderH(My.Resources.LocalizedStrings.DetailedGeometry_Html_Title, 1, "center")

        'Output the user setting
        oReportWriter.RenderUserSetting()

        'Output the time
        oReportWriter.RenderDateInfo()

        'Output profiles
        For Each oItem As ListViewItem In ctlProfileListView.WinListView.CheckedItems
            ' Each item's Tag holds its AeccProfile, and the start and end stations are read from
            ' the same list view item.
            oProfile = oItem.Tag
            ' An exception in one profile skips only that profile, with its message under the
            ' profile's name, so the rest still appear in the report.
            Try
                AppendReport(oProfile, ctlProfileListView.StartRawStation(oItem), ctlProfileListView.EndRawStation(oItem), oReportWriter)
            Catch oEx As Exception
                ReportUtilities.ACADMsgBox(oEx.Message, oProfile.Name)
            End Try

            ' Stepping happens outside the Try, so the bar still advances when a profile fails.
            ctlProgressBar.PerformStep()
        Next

        oReportWriter.BodyEnd()

        oReportWriter.HtmlEnd()
    End Sub

    ''' <summary>
    ''' Returns without writing anything when either argument is Nothing. Otherwise it writes a
    ''' separator line, the profile and alignment names, the description, the station range and the
    ''' increment, and then the geometry table.
    ''' </summary>
    Private Sub AppendReport(oProfile As AeccProfile, stationStart As Double, stationEnd As Double, oHtmlWriter As ReportWriter)
        If (oProfile Is Nothing) Or (oHtmlWriter Is Nothing) Then Exit Sub

        'Thhe line to seperate profiles.
        oHtmlWriter.RenderHr()

        'Profile name
        Dim s As String
        s = My.Resources.LocalizedStrings.DetailedGeometry_Html_Profile_Name
        s = s & " " & oProfile.Name
        oHtmlWriter.RenderLine(s, False)

        'Alignment
        s = " Trasa: " & oProfile.Alignment.Name
        oHtmlWriter.RenderLine(s, False)

        'Description
        s = String.Format(My.Resources.LocalizedStrings.Common_Html_Description_One_Param, oProfile.Description)
        oHtmlWriter.RenderLine(s, False)

        'Station range
        s = String.Format(My.Resources.LocalizedStrings.Alignment_Html_Station_Range, oProfile.Alignment.GetStationStringWithEquations(stationStart), oProfile.Alignment.GetStationStringWithEquations(stationEnd))
        oHtmlWriter.RenderLine(s, False)

        'StationInc
        s = My.Resources.LocalizedStrings.DetailedGeometry_Html_StationInc
        ' The "N" format uses the current culture's grouping and decimal settings, so an increment
        ' of 20 is shown as "20.00" under a culture that uses a dot for decimals.
        s = s & " " & NumericUpDown_StationInc.Value.ToString("N")
        oHtmlWriter.RenderLine(s, False)

        Dim profileData As DetailedGeometry_ExtractData.ProfileData

        ' The increment is converted from Decimal to Double for the extraction. The table loop
        ' below reads only the shared DataDictionary that this call fills.
        DetailedGeometry_ExtractData.ExtractData(oProfile, stationStart, stationEnd, CDbl(NumericUpDown_StationInc.Value))

        oHtmlWriter.RenderBr()
        ' The header row has nine cells, and their order must match the nine data cells written
        ' for each row below.
        oHtmlWriter.TableBegin("1", "100%")
        oHtmlWriter.TrBegin()
        oHtmlWriter.RenderTd(My.Resources.LocalizedStrings.DetailedGeometry_Html_TblTitle_Point, True, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
        oHtmlWriter.RenderTd(My.Resources.LocalizedStrings.DetailedGeometry_Html_TblTitle_Chainage, True, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
        oHtmlWriter.RenderTd(My.Resources.LocalizedStrings.DetailedGeometry_Html_TblTitle_Easting, True, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
        oHtmlWriter.RenderTd(My.Resources.LocalizedStrings.DetailedGeometry_Html_TblTitle_Northing, True, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
        oHtmlWriter.RenderTd(My.Resources.LocalizedStrings.DetailedGeometry_Html_TblTitle_Level, True, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
        oHtmlWriter.RenderTd(My.Resources.LocalizedStrings.DetailedGeometry_Html_TblTitle_CumulativeDistance, True, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
        oHtmlWriter.RenderTd(My.Resources.LocalizedStrings.DetailedGeometry_Html_TblTitle_Reference, True, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
        oHtmlWriter.RenderTd(My.Resources.LocalizedStrings.DetailedGeometry_Html_TblTitle_Bearing, True, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
        oHtmlWriter.RenderTd(My.Resources.LocalizedStrings.DetailedGeometry_Html_TblTitle_Radius, True, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
        oHtmlWriter.TrEnd()

        ' One table row is written for each dictionary value, in the dictionary's enumeration
        ' order.
        For Each profileData In DetailedGeometry_ExtractData.DataDictionary.Values
            oHtmlWriter.TrBegin()
            oHtmlWriter.RenderTd(profileData.PointIndex.ToString, False, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
            oHtmlWriter.RenderTd(profileData.Station, False, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
            oHtmlWriter.RenderTd(profileData.Easting, False, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
            oHtmlWriter.RenderTd(profileData.Northing, False, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
            oHtmlWriter.RenderTd(profileData.Elevation, False, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
            oHtmlWriter.RenderTd(profileData.Distance, False, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
            oHtmlWriter.RenderTd(profileData.Reference, False, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
            oHtmlWriter.RenderTd(profileData.Direction, False, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
            oHtmlWriter.RenderTd(profileData.Radius, False, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
            oHtmlWriter.TrEnd()
        Next
        oHtmlWriter.TableEnd()
        oHtmlWriter.RenderBr()
    End Sub

    ''' <summary>
    ''' Starts from meters and keeps that value if reading the drawing's ambient distance unit
    ''' throws. A foot unit gives 50, and every other unit gives 20.
    ''' </summary>
    Private Function GetDefaultIncrement() As Decimal
        Dim oReturn As Decimal
        Dim ambientUnit As AeccCoordinateUnitType = AeccCoordinateUnitType.aeccCoordinateUnitMeter
        Try
            ambientUnit = ReportApplication.AeccXDatabase.Settings.DrawingSettings.AmbientSettings.DistanceSettings.Unit.Value
        Catch oEx As Exception
        End Try
        If ambientUnit = AeccCoordinateUnitType.aeccCoordinateUnitFoot Then
            oReturn = 50
        Else
            oReturn = 20
        End If
        Return oReturn
    End Function

    ''' <summary>
    ''' Opens the help topic for this report through ReportApplication.InvokeHelp; both the Help
    ''' button and the form's help request come here.
    ''' </summary>
    Private Sub openHelp()
        ReportApplication.InvokeHelp("IDH_AECC_REPORTS_CREATE_INCREMENTAL_STATIONING_REPORT_PROFILES")
    End Sub

    Private Sub Label_ReportDesc_Click(sender As Object, e As EventArgs) Handles Label_ReportDesc.Click

    End Sub

    Private Sub GroupBox_Profiles_Enter(sender As Object, e As EventArgs) Handles GroupBox_Profiles.Enter

    End Sub

End Class
