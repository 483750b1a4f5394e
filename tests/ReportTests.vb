Imports System.IO
Imports System.Math
Imports Autodesk.AECC.Interop.Land
Imports Report
Imports Xunit

Public Class ReportTests

    ' A 300 m alignment: tangent, a 200 m arc from 100 to 200, tangent. The profile starts at 50,
    ' with a crest curve whose high point is its start and a sag curve whose low point is its PVI.
    Private Const RulesDrawing As String = "alignment A
start 0 0 0 0
tangent 100
arc 100 200
tangent 100
profile FinishedGround P
pvi 50 10
pvi 100 10 40
pvi 200 8 40
pvi 300 10"

    ''' <summary>
    ''' Shows the dialog modelessly, so a test can set its controls and click its buttons without a
    ''' modal loop blocking it; callers dispose it through Using.
    ''' </summary>
    Private Shared Function ShowDialog() As ReportForm_DetailedGeometry
        Dim form As New ReportForm_DetailedGeometry
        form.Show()
        Return form
    End Function

    ''' <summary>
    ''' Builds the expected HTML of a table row: each cell becomes a left-aligned td, joined by line
    ''' breaks, so that one assertion matches a whole row as text.
    ''' </summary>
    Private Shared Function Row(ParamArray cells As String()) As String
        Return String.Join(Environment.NewLine, cells.Select(Function(cell) "<td align=""left"">" & cell & "</td>"))
    End Function

    <Fact>
    Public Sub CreateWritesATableForEachCheckedProfile()
        OpenDrawing()
        Dim fileName As String = Path.GetTempFileName()
        Using form As ReportForm_DetailedGeometry = ShowDialog()
            form.ListView_Profiles.Items(0).Checked = True
            form.ListView_Profiles.Items(1).Checked = True
            form.TextBox_SaveReport.Text = fileName
            form.Button_CreateReport.PerformClick()
            ' The progress bar ends at 2, which is the number of profiles checked above.
            Assert.Equal(2, form.ProgressBar_Creating.Value)
        End Using
        Dim html As String = File.ReadAllText(fileName)
        File.Delete(fileName)
        Assert.Contains("Podélný profil: Niveleta 1<br>", html)
        ' Osa 1 meets its first arc at 120, 120 m along 30° from (1000, 2000), where the crest curve at 150 begins.
        Assert.Contains(Row("7", "120.000 m", "1103.923 m", "2060.000 m", "254.800 m", "120.000 m", "ZU, ZZ", "30°00'00.000""", "300.000 m"), html)
        Assert.Contains("Podélný profil: Niveleta 2<br>", html)
        ' Niveleta 2's range starts at 100, so its first row has a distance of 0.000 and, on the
        ' tangent, no radius.
        Assert.Contains(Row("1", "100.000 m", "1200.000 m", "1900.000 m", "240.000 m", "0.000 m", "V", "120°00'00.000""", "-"), html)
    End Sub

    ''' <summary>Clicks Create and gives back the message box that it shows, closed, or Nothing.</summary>
    Private Shared Function MessageOnCreate(form As ReportForm_DetailedGeometry) As Form
        ' Stays Nothing if no other form appears before the click returns.
        Dim message As Form = Nothing
        ' Any form other than the report dialog is taken to be the message box; it is recorded and
        ' then closed.
        Using timer As Timer = WhenShown(Function(shown) TypeOf shown IsNot ReportForm_DetailedGeometry, Sub(shown)
                                                                                                           message = shown
                                                                                                           shown.Close()
                                                                                                       End Sub)
            form.Button_CreateReport.PerformClick()
        End Using
        Return message
    End Function

    <Fact>
    Public Sub CreateShowsAMessageWhenNothingIsCheckedOrTheReportCannotBeSaved()
        OpenDrawing()
        ' A random name that is never created; the last assertion checks that neither failed
        ' attempt created it.
        Dim fileName As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Using form As ReportForm_DetailedGeometry = ShowDialog()
            form.TextBox_SaveReport.Text = fileName
            ' No profile is checked yet, so Create shows a message and the progress group stays
            ' disabled.
            Assert.NotNull(MessageOnCreate(form))
            Assert.False(form.GroupBox_Progress.Enabled)
            ' The save path lies in a folder that does not exist.
            form.ListView_Profiles.Items(0).Checked = True
            form.TextBox_SaveReport.Text = Path.Combine(fileName, "report.html")
            Assert.NotNull(MessageOnCreate(form))
            Assert.False(form.GroupBox_Progress.Enabled)
        End Using
        ' Neither attempt left a file or folder at the random path.
        Assert.False(File.Exists(fileName))
    End Sub

    <Fact>
    Public Sub SelectingAProfileShowsItsRangeAndEditingABoxSetsIt()
        OpenDrawing()
        Using form As ReportForm_DetailedGeometry = ShowDialog()
            Dim item As ListViewItem = form.ListView_Profiles.Items(1)
            ' Selecting a row copies its start and end stations into the boxes, with three
            ' decimals.
            item.Selected = True
            Assert.Equal("100.000", form.TextBox_StartStation.Text)
            Assert.Equal("350.000", form.TextBox_EndStation.Text)
            form.TextBox_StartStation.Text = "150"
            form.TextBox_EndStation.Text = "not a station"
            ' Validation stores "150" in subitem 3 as "150.000"; the unparsable end text is put
            ' back to 350.000 in both the box and the item.
            form.ValidateChildren()
            Assert.Equal("150.000", item.SubItems(3).Text)
            Assert.Equal("350.000", form.TextBox_EndStation.Text)
            Assert.Equal("350.000", item.SubItems(4).Text)
        End Using
    End Sub

    <Fact>
    Public Sub SaveButtonTakesThePathChosenInTheSaveDialog()
        OpenDrawing()
        Dim chosen As String = Path.Combine(Path.GetTempPath(), "chosen.html")
        Using form As ReportForm_DetailedGeometry = ShowDialog(),
              timer As Timer = WhenShown(Function(shown) TypeOf shown IsNot ReportForm_DetailedGeometry, Sub(shown)
                                                                                                           shown.Controls.OfType(Of ComboBox).First(Function(box) box.Text = "DetailedGeometry.html").Text = chosen
                                                                                                           shown.Controls.OfType(Of Button).First(Function(button) button.Text = "Save").PerformClick()
                                                                                                       End Sub)
            form.Button_Save.PerformClick()
            Assert.Equal(chosen, form.TextBox_SaveReport.Text)
        End Using
    End Sub

    <Fact>
    Public Sub HelpAsksTheHostForItsTopicAndDoneCloses()
        OpenDrawing()
        Using form As ReportForm_DetailedGeometry = ShowDialog()
            ' Help writes this line on the host's command line, which Capture collects.
            Dim topic As String = "Help: IDH_AECC_REPORTS_CREATE_INCREMENTAL_STATIONING_REPORT_PROFILES" & Environment.NewLine
            Assert.Equal(topic, Capture(Sub() form.Button_Help.PerformClick()))
            ' F1 reaches the form as HelpRequested, which Mono's X11 driver never raises by itself.
            Dim onHelpRequested As Reflection.MethodInfo = GetType(Control).GetMethod("OnHelpRequested", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            Assert.Equal(topic, Capture(Sub() onHelpRequested.Invoke(form, {New HelpEventArgs(Nothing)})))
            form.Button_Done.PerformClick()
            ' Done disposes the form, not just hides it.
            Assert.True(form.IsDisposed)
        End Using
    End Sub

    <Fact>
    Public Sub FootDrawingsDefaultTheIncrementTo50()
        ' With "units foot", the increment defaults to 50 instead of the 20 seen with the sample
        ' drawing.
        OpenDrawing("units foot" & vbLf & RulesDrawing)
        Using form As ReportForm_DetailedGeometry = ShowDialog()
            Assert.Equal(50D, form.NumericUpDown_StationInc.Value)
        End Using
    End Sub

    <Fact>
    Public Sub RowsMergeTheLabelsAtEachStationOfTheClampedRange()
        OpenDrawing(RulesDrawing)
        ' The requested range of -100 to 1000 is clamped to the profile's 50 to 300, as the keys
        ' show.
        DetailedGeometry_ExtractData.ExtractData(ReportApplication.AeccXDatabase.Alignments(0).Profiles(0), -100, 1000, 50)
        Dim rows As SortedDictionary(Of Double, DetailedGeometry_ExtractData.ProfileData) = DetailedGeometry_ExtractData.DataDictionary
        ' Increment stations 50, 100, 150, 200, 250 and 300 merge with the geometry points: the
        ' crest curve from 80 to 120 (PVI 100, length 40), the arc from 100 to 200, and the sag
        ' curve from 180 to 220.
        Assert.Equal({50.0, 80, 100, 120, 150, 180, 200, 220, 250, 300}, rows.Keys)
        ' Labels at one station are joined with ", ". Stations 150 and 250 carry none and show
        ' "&nbsp;". The grades run -2% into and +2% out of the PVI at 200, so the low point falls
        ' on it.
        Assert.Equal({"V", "ZZ", "ZU, V", "KZ", "&nbsp;", "ZZ", "KU, V, Spád 0% (nejnižší)", "KZ", "&nbsp;", "KU, V"}, rows.Values.Select(Function(data) data.Reference))
        ' Points are numbered from 1 in station order.
        Assert.Equal(Enumerable.Range(1, 10), rows.Values.Select(Function(data) data.PointIndex))
        ' Distance runs from the range start: 100 - 50 = 50.
        Assert.Equal("50.000 m", rows(100).Distance)
        ' At the crest PVI the curve lies below it by (g2 - g1) * L / 8 = (-0.02 - 0) * 40 / 8 =
        ' -0.1, so 10 becomes 9.9.
        Assert.Equal("9.900 m", rows(100).Elevation)
        ' Station 100 starts the 200 m arc, while the tangent after 200 has no radius.
        Assert.Equal("200.000 m", rows(100).Radius)
        Assert.Equal("-", rows(200).Radius)
    End Sub

    <Fact>
    Public Sub NumbersAreRoundedAndSignedByTheSettings()
        ' Normal rounding takes 1.0005 to 1.001, and True appends the unit.
        Assert.Equal("1.001 m", ReportFormat.FormatDistance(1.0005, AeccCoordinateUnitType.aeccCoordinateUnitMeter, 3, AeccRoundingType.aeccRoundingNormal, AeccSignType.aeccSignNegative, True))
        ' Truncation gives -1.000, the negative sign is kept, and False leaves out the unit.
        Assert.Equal("-1.000", ReportFormat.FormatDistance(-1.0005, AeccCoordinateUnitType.aeccCoordinateUnitMeter, 3, AeccRoundingType.aeccRoundingTruncate, AeccSignType.aeccSignNegative, False))
        ' Rounding up takes 1.001 to 1.01; aeccSignAlways adds "+", and feet show as "ft".
        Assert.Equal("+1.01 ft", ReportFormat.FormatDistance(1.001, AeccCoordinateUnitType.aeccCoordinateUnitFoot, 2, AeccRoundingType.aeccRoundingUp, AeccSignType.aeccSignAlways, True))
        ' A value that rounds to zero prints without a minus sign.
        Assert.Equal("0.000", ReportFormat.FormatDistance(-0.0001, AeccCoordinateUnitType.aeccCoordinateUnitMeter, 3, AeccRoundingType.aeccRoundingNormal, AeccSignType.aeccSignNegative, False))
        ' aeccSignHide drops the minus sign from -12.3.
        Assert.Equal("12.3", ReportFormat.FormatDistance(-12.34, AeccCoordinateUnitType.aeccCoordinateUnitMeter, 1, AeccRoundingType.aeccRoundingNormal, AeccSignType.aeccSignHide, False))
        ' 0.9999999° is 0°59'59.99964", which rounds up into the next degree.
        Assert.Equal("1°00'00.000""", ReportFormat.FormatAngle(0.9999999 * PI / 180, AeccAngleUnitType.aeccAngleUnitDegree, 3, AeccRoundingType.aeccRoundingNormal, AeccFormatType.aeccFormatDegreeMinuteSecond, AeccSignType.aeccSignNegative))
    End Sub
End Class
