' ExtractData builds report rows for a profile over a station window in two passes. First it
' collects key stations into a shared sorted map through SortStations, which merges the labels of
' stations that coincide. These are major stations, alignment geometry points, the window end,
' PVIs and vertical-curve begin, end and high or low points. Then it walks that map in ascending
' station order, locates each station on the alignment centerline, samples elevation and radius,
' formats them with the drawing's ambient settings, and stores numbered ProfileData rows in
' DataDictionary. All this state is Shared, so each successful call replaces the previous results.
Option Compare Text

Imports System.Math
Imports Autodesk.AECC.Interop.Land
Imports AeccXLand = Autodesk.AECC.Interop.Land

Class DetailedGeometry_ExtractData
    Public g_staInc As Double

    'ALIGN
    '{
    'pole, do kterého se vkládají hodnoty. Pole je:
    '1 - PT   [NOT VISIBLE IT'S VALUE POINT INDEX]
    '2 - station [   .   ]
    '3 - easting  [   .   ]
    '4 - northing  [   .   ]
    '5 - elevation [   .   ]
    '6 - station [   .   ]
    '7 - cross station [   .   ]
    '8 - cross direction [   .   ]
    '9 - cross radius [   .   ]
    Public Shared g_oAlignDataArr As Object()
    '}
    Public Const nPtNumber As Integer = 0
    ''' <summary>
    ''' These are zero-based positions for the nine-item list above, shifted down by one, so PT is 0
    ''' and cross radius is 8.
    ''' </summary>
    Public Const nStationIndex As Integer = 1
    Public Const nEastingIndex As Integer = 2
    Public Const nNorthingIndex As Integer = 3
    Public Const nElevationIndex As Integer = 4
    Public Const nCDistance As Integer = 5
    Public Const nReferenceIndex As Integer = 6
    Public Const nDirectionIndex As Integer = 7
    Public Const nIRadius As Integer = 8
    Public Const nLastIndex As Integer = nIRadius

    ''' <summary>
    ''' ProfileData is one report row. PointIndex counts from 1 in station order, and every other
    ''' field holds an already formatted string.
    ''' </summary>
    Class ProfileData
        Public PointIndex As Integer
        Public Station As String
        Public Easting As String
        Public Northing As String
        Public Elevation As String
        Public Distance As String
        Public Direction As String
        Public Reference As String
        Public Radius As String

    End Class


    Private Shared m_profile As AeccXLand.IAeccProfile

    ' Privatní položky
    Private Shared m_stationStart As Double
    Private Shared m_stationEnd As Double

    ''' <summary>
    ''' DataDictionary returns the live dictionary, keyed by numeric station, so enumeration is
    ''' ascending; ExtractData clears and refills it.
    ''' </summary>
    Public Shared ReadOnly Property DataDictionary As SortedDictionary(Of Double, ProfileData)
        Get
            Return m_oProfileDataDictionary
        End Get
    End Property
    Private Shared m_oProfileDataDictionary As SortedDictionary(Of Double, ProfileData) = New SortedDictionary(Of Double, ProfileData)

    ''' <summary>
    ''' cStationCollection maps an exact Double station to its combined label. Stations that differ
    ''' by even a tiny amount become separate rows.
    ''' </summary>
    Private Shared cStationCollection As SortedDictionary(Of Double, DataPair) = New SortedDictionary(Of Double, DataPair)
    Class DataPair
        Public Station As Double
        Public Value As String
    End Class

#Region "Formating"
    ''' <summary>
    ''' HTML_SPACE labels plain major stations; SortStations treats it as empty and lets any later
    ''' label replace it.
    ''' </summary>
    Private Const HTML_SPACE As String = "&nbsp;"

    'Viz návratové typy funkcí
    Private Shared Function FormatCoordSettings(dCoor As Double) As String
        Dim nAccPoints As Autodesk.AECC.Interop.Land.AeccSettingsCoordinate
        nAccPoints = ReportApplication.AeccXDatabase.Settings.GeneralSettings.AmbientSettings.CoordinateSettings
        ' Abs drops the sign, so -742315.2 and 742315.2 format identically, and the negative sign
        ' type passed below has nothing to act on.
        dCoor = Math.Abs(dCoor)
        FormatCoordSettings = ReportFormat.FormatDistance(dCoor, nAccPoints.Unit.Value, nAccPoints.Precision.Value,
                                nAccPoints.Rounding.Value, Autodesk.AECC.Interop.Land.AeccSignType.aeccSignNegative, True)
    End Function
    ''' <summary>
    ''' Elevations use the profile's ambient elevation settings, including their sign setting,
    ''' unlike coordinates.
    ''' </summary>
    Private Shared Function FormatElevSettings(dDis As Double) As String
        Dim nAccElev As Autodesk.AECC.Interop.Land.AeccSettingsElevation
        nAccElev = ReportApplication.AeccXDatabase.Settings.ProfileSettings.AmbientSettings.ElevationSettings
        FormatElevSettings = ReportFormat.FormatDistance(dDis, nAccElev.Unit.Value, nAccElev.Precision.Value,
                                nAccElev.Rounding.Value, nAccElev.Sign.Value, True)
    End Function
    ''' <summary>
    ''' Stations, distances and radii all use these profile distance settings.
    ''' </summary>
    Private Shared Function FormatDistSettings(dDis As Double) As String
        Dim nAccDist As Autodesk.AECC.Interop.Land.IAeccSettingsDistance
        nAccDist = ReportApplication.AeccXDatabase.Settings.ProfileSettings.AmbientSettings.DistanceSettings
        FormatDistSettings = ReportFormat.FormatDistance(dDis, nAccDist.Unit.Value, nAccDist.Precision.Value,
                                nAccDist.Rounding.Value, nAccDist.Sign.Value, True)
    End Function
    Private Shared Function FormatGradSettings(dGrad As Double) As String
        Dim nAccGrade As Autodesk.AECC.Interop.Land.AeccSettingsGradeSlope
        nAccGrade = ReportApplication.AeccXDatabase.Settings.ProfileSettings.AmbientSettings.GradeSlopeSettings
        FormatGradSettings = ReportFormat.FormatGrade(dGrad, nAccGrade.Format.Value, nAccGrade.Precision.Value,
                                nAccGrade.Rounding.Value, nAccGrade.Sign.Value)
    End Function

#End Region


    'chci dostat valne stanicovani a data
    ' Vstup: stationStart a stationEnd - podle zoom vymeny kurzoru
    ' vystup - naplnena datova struktura a pozice stanice.
    ' Pozormne tady musim pridat jeden container se Stanicema a zaroven jeho naplneni
    Public Shared Function ExtractData(oProfile As AeccXLand.AeccProfile, _
                                 stationStart As Double, stationEnd As Double, stationInc As Double) As Boolean

        ' A missing profile returns True without clearing, so DataDictionary keeps whatever the
        ' previous call left.
        If IsNothing(oProfile) Then Return True

        m_oProfileDataDictionary.Clear()

        Dim pvis As AeccXLand.AeccProfilePVIs
        Dim stations As AeccXLand.AeccAlignmentStations
        Dim stationValue As Double
        Dim easting As Double, northing As Double, elevation As Double, direction As Double

        Dim nPoint As Integer

        Dim oAlign As AeccXLand.AeccAlignment

        nPoint = 1
        oAlign = oProfile.Alignment

        ' These four checks clamp the window to the overlap of the profile and alignment ranges,
        ' whatever order the limits come in. For example, a request of 0–1500 with alignment
        ' 100–1200 and profile 150–1100 becomes 150–1100.
        If stationEnd > oProfile.EndingStation Then stationEnd = oProfile.EndingStation
        If stationEnd > oProfile.Alignment.EndingStation Then stationEnd = oProfile.Alignment.EndingStation
        If stationStart < oProfile.Alignment.StartingStation Then stationStart = oProfile.Alignment.StartingStation
        If stationStart < oProfile.StartingStation Then stationStart = oProfile.StartingStation

        'EQUATION
        stations = oAlign.GetStations(AeccXLand.AeccStationType.aeccMajor, stationInc, stationInc / 10)

        ' The shared station map must be emptied before collection, or stations from an earlier
        ' window would leak into this report.
        cStationCollection.Clear()

        For Each stationObj As AeccXLand.AeccAlignmentStation In stations
            ' Major stations are kept inclusively at both ends and enter with the blank
            ' placeholder label.
            If (stationObj.Station >= stationStart And stationObj.Station <= stationEnd) Then 'a tohle je priklad podminky, aby vyfiltoval spravne ziznamy
                SortStations(stationObj.Station, HTML_SPACE)
            End If
        Next
        'GEOMETRIC POINT 1
        stations = oAlign.GetStations(AeccXLand.AeccStationType.aeccGeometryPoint, stationInc, stationInc / 10)

        For Each stationObj As AeccXLand.AeccAlignmentStation In stations
            ' Geometry points stop 0.01 short of the end, so with an end of 1100 only points up to
            ' 1099.99 are typed. The end station itself is then added with the fixed label "KU".
            If (stationObj.Station >= stationStart And stationObj.Station <= stationEnd - 0.01) Then 'a tohle je priklad podminky, aby vyfiltoval spravne ziznamy
                SortStations(stationObj.Station, GeometryPointString(stationObj.GeometryPointType))
            End If
        Next
        'GEOMETRIC POINT 2
        SortStations(stationEnd, "KU")

        pvis = oProfile.Pvis

        Dim pvi As AeccXLand.AeccProfilePVI
        Dim pviCurve As AeccXLand.AeccProfilePVICurve

        For Each pvi In pvis
            ' Only the PVI itself is tested against the window, and it is labelled "V".
            If (pvi.Station >= stationStart And pvi.Station <= stationEnd) Then
                SortStations(pvi.Station, "V")

                If (TypeOf pvi Is AeccXLand.AeccProfilePVICurve) Then
                    pviCurve = CType(pvi, AeccXLand.AeccProfilePVICurve)
                Else
                    pviCurve = Nothing
                End If


                If Not (pviCurve Is Nothing) Then

                    ' Curve begin and end stations are added without a window check, so a curve
                    ' starting before stationStart yields a row ahead of the window with a
                    ' negative Distance.
                    SortStations(pviCurve.BeginStation, "ZZ")
                    SortStations(pviCurve.EndStation, "KZ")
                    ' A crest curve contributes its high point; any other curve type contributes
                    ' its low point. Both are labelled as the 0% grade spot.
                    If pviCurve.VerticalCurveType = AeccProfileVerticalCurveType.aeccCrest Then
                        'Zmena CZ
                        SortStations(pviCurve.HighPointStation, "Spád 0% (nejvyšší)")
                    Else
                        'hogback / sag
                        SortStations(pviCurve.LowPointStation, "Spád 0% (nejnižší)")
                    End If

                End If
            End If
        Next

        ' The ReDim upper bound is Count, so the array gets Count+1 elements; it is only sized
        ' here.
        ReDim g_oAlignDataArr(cStationCollection.Count) '' asi delka prvniho rozmeru

        ' The SortedDictionary yields ascending stations, which makes PointIndex follow station
        ' order.
        For Each pair As KeyValuePair(Of Double, DataPair) In cStationCollection

            stationValue = pair.Key
            ' Offset 0 takes the centerline point. If the location call fails, the station is
            ' skipped and uses no point number, so numbering stays gapless.
            If oAlign.PointLocationEx(stationValue, 0, 0, easting, northing, direction) = AeccXLand.AeccAlignmentReturnValue.aeccOK Then
                elevation = oProfile.ElevationAt(stationValue)

                Dim DetailedGeometry As New ProfileData

                DetailedGeometry.PointIndex = nPoint
                DetailedGeometry.Station = oAlign.GetStationStringWithEquations(stationValue)
                DetailedGeometry.Station = FormatDistSettings(stationValue)
                DetailedGeometry.Easting = FormatCoordSettings(easting)
                DetailedGeometry.Northing = FormatCoordSettings(northing)
                DetailedGeometry.Elevation = FormatElevSettings(elevation)
                ' Distance is measured from the clamped window start, so with start 150 and
                ' station 420 it is 270.
                DetailedGeometry.Distance = FormatDistSettings(stationValue - stationStart)
                ' Direction always uses degrees-minutes-seconds at precision 3, independent of the
                ' drawing's angle settings.
                DetailedGeometry.Direction = ReportFormat.FormatAngle(direction, AeccAngleUnitType.aeccAngleUnitDegree,
                                                                      3, AeccRoundingType.aeccRoundingNormal,
                                                                       AeccFormatType.aeccFormatDegreeMinuteSecond,
                                                                       AeccSignType.aeccSignNegative)
                ' The merged label from SortStations becomes the row's reference text.
                DetailedGeometry.Reference = pair.Value.Value

                ' A radius above 99999999 counts as effectively infinite, as on a straight
                ' segment, and prints as "-".
                If (oAlign.Radius(stationValue) > 99999999.0) Then
                    DetailedGeometry.Radius = "-"
                Else
                    DetailedGeometry.Radius = FormatDistSettings(oAlign.Radius(stationValue))
                End If
                ' Keys come from the station map, so they are unique and Add cannot meet a
                ' duplicate.
                m_oProfileDataDictionary.Add(stationValue, DetailedGeometry)
                nPoint = nPoint + 1
            End If
        Next
        ' Every path ends in True, so callers cannot detect failure from the return value.
        Return True
    End Function


    'Tohle by nebylo treba
    Private Shared Function GeometryPointString(geoPt As Integer) As String
        'BP
        'EP

        'BVC
        'EVC
        'SPI
        'HPI
        Select Case geoPt
            ' Alignment geometry point types map to short report abbreviations.
            Case AeccXLand.AeccGeometryPointType.aeccGeometryPointTC '  ' Támskou pøechodnicí zaèíná kruh ZU
                Return "ZU"
            Case AeccXLand.AeccGeometryPointType.aeccGeometryPointCT 'Kruhový oblouk konèí KU
                Return "KU"
            Case AeccXLand.AeccGeometryPointType.aeccGeometryPointTS 'zaèátek radiálov klotoidy TT
                Return "TT"
            Case AeccXLand.AeccGeometryPointType.aeccGeometryPointSC 'zaèátek kruh. klotoidy TK
                Return "TK"
            Case AeccXLand.AeccGeometryPointType.aeccGeometryPointCS 'konec kruh. klotoidy KT
                Return "KT"
            Case AeccXLand.AeccGeometryPointType.aeccGeometryPointST 'konec radiálního vlotoidy KK
                Return "KK"
            ' ST and SS share "KK", and PP and PPC below share "PP", so those pairs cannot be told
            ' apart in the report.
            Case AeccXLand.AeccGeometryPointType.aeccGeometryPointSS 'konec radiálního vlotoidy KK
                Return "KK"
            Case AeccXLand.AeccGeometryPointType.aeccGeometryPointTP 'Zaèatek pøechodnice  TP
                Return "TP"
            Case AeccXLand.AeccGeometryPointType.aeccGeometryPointPT ''Konec pøechodnice  PT
                Return "PT"
            Case AeccXLand.AeccGeometryPointType.aeccGeometryPointKP 'Kruh zaèíná pøechodnicí - kruh. oblouk má šikmé úseky
                Return "KP"
            Case AeccXLand.AeccGeometryPointType.aeccGeometryPointPK 'Pøechodnice konèí kruhem šikmé úseky
                Return "PK"
            Case AeccXLand.AeccGeometryPointType.aeccGeometryPointPP  'Pøechodnice pøechodnicí
                Return "PP"
            Case AeccXLand.AeccGeometryPointType.aeccGeometryPointPPC  'Pøechodnice pøechodnicí
                Return "PP"
            Case AeccXLand.AeccGeometryPointType.aeccGeometryPointPI
                Return "PI"
            Case AeccXLand.AeccGeometryPointType.aeccGeometryPointCPI
                Return "CPI"
            Case AeccXLand.AeccGeometryPointType.aeccGeometryPointSPI
                Return "SPI"
            ' An unlisted type yields an empty string. Because that differs from HTML_SPACE, a
            ' later label at the same station is appended after ", " with nothing before it.
            Case Else
                Return ""
        End Select

    End Function

    ''' <summary>
    ''' SortStations inserts a label for a new station. On an existing station, a blank placeholder
    ''' is overwritten. Otherwise the new label is appended as "old, new", so station 500 going
    ''' major, then TK, then V ends as "TK, V".
    ''' </summary>
    Private Shared Sub SortStations(ByVal dStation As Double, ByVal strType As String)
        Dim dataPair As DataPair
        dataPair = New DataPair()

        dataPair.Station = dStation
        dataPair.Value = strType
        If cStationCollection.Count = 0 Then
            cStationCollection.Add(dStation, dataPair)
            Return 'koukni se zda existuje - zpracovavana stanice
        ElseIf Not cStationCollection.ContainsKey(dStation) Then
            cStationCollection.Add(dStation, dataPair)
            Return
        End If


        Dim oldDataPair As DataPair
        Dim condition1 As Boolean
        Dim condition2 As Boolean
        oldDataPair = cStationCollection(dStation)

        ' A placeholder is simply replaced by the new label; the rebuilt pair is written back
        ' below in either case.
        If oldDataPair.Value = HTML_SPACE Then
            'ok, prepis
        Else
            ' The 0% label is dropped only when the stored label is exactly "ZZ" or "KZ". A
            ' combined label such as "V, ZZ" still gets it appended. Option Compare Text makes
            ' these comparisons case-insensitive.
            condition1 = (strType = "Spád 0% (nejnižší)") Or (strType = "Spád 0% (nejvyšší)")
            condition2 = (oldDataPair.Value = "ZZ") Or (oldDataPair.Value = "KZ")
            condition1 = condition1 And condition2
            If Not condition1 Then
                dataPair.Value = oldDataPair.Value & ", " & strType 'concat
            Else
                dataPair.Value = oldDataPair.Value
            End If
        End If

        'vytahne z pole a existuje, tak porovnej aspon jedno s MAJOR.
        cStationCollection(dStation) = dataPair
    End Sub

End Class
