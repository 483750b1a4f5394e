' Stand-in for the CAD host's Land COM model: the drawing's alignments and profiles, read from
' the drawing file and computed from it, with only the members that the report's files use.
Imports System.Globalization
Imports System.IO
Imports System.Math
Imports Autodesk.AutoCAD.Geometry

Namespace Autodesk.AECC.Interop.Land

    Public Enum AeccProfileType
        aeccExistingGround
        aeccFinishedGround
    End Enum

    Public Enum AeccCoordinateUnitType
        aeccCoordinateUnitMeter
        aeccCoordinateUnitFoot
    End Enum

    Public Enum AeccSignType
        aeccSignNegative
        aeccSignAlways
        aeccSignHide
    End Enum

    Public Enum AeccRoundingType
        aeccRoundingNormal
        aeccRoundingUp
        aeccRoundingTruncate
    End Enum

    Public Enum AeccAngleUnitType
        aeccAngleUnitDegree
    End Enum

    Public Enum AeccFormatType
        aeccFormatDecimal
        aeccFormatDegreeMinuteSecond
    End Enum

    Public Enum AeccStationType
        aeccMajor
        aeccGeometryPoint
    End Enum

    Public Enum AeccGeometryPointType
        aeccGeometryPointPI
        aeccGeometryPointTC
        aeccGeometryPointCT
        aeccGeometryPointTS
        aeccGeometryPointSC
        aeccGeometryPointCS
        aeccGeometryPointST
        aeccGeometryPointSS
        aeccGeometryPointTP
        aeccGeometryPointPT
        aeccGeometryPointKP
        aeccGeometryPointPK
        aeccGeometryPointPP
        aeccGeometryPointPPC
        aeccGeometryPointCPI
        aeccGeometryPointSPI
    End Enum

    Public Enum AeccProfileVerticalCurveType
        aeccCrest
        aeccSag
    End Enum

    Public Enum AeccAlignmentReturnValue
        aeccOK
        aeccStationOutOfRange
    End Enum

#Region "Settings"
    Public Class AeccSettingsProperty(Of T)
        Public Property Value As T

        Public Sub New(value As T)
            Me.Value = value
        End Sub
    End Class

    Public Interface IAeccSettingsDistance
        ReadOnly Property Unit As AeccSettingsProperty(Of AeccCoordinateUnitType)
        ReadOnly Property Precision As AeccSettingsProperty(Of Integer)
        ReadOnly Property Rounding As AeccSettingsProperty(Of AeccRoundingType)
        ReadOnly Property Sign As AeccSettingsProperty(Of AeccSignType)
    End Interface

    ''' <summary>Unit from the drawing file; three decimals, normal rounding, a minus sign only.</summary>
    Public Class AeccSettingsDistance
        Implements IAeccSettingsDistance
        Public ReadOnly Property Unit As AeccSettingsProperty(Of AeccCoordinateUnitType) Implements IAeccSettingsDistance.Unit
        ''' <summary>
        ''' In this stub, precision, rounding and sign are fixed at 3 decimals, normal rounding and
        ''' a minus sign only. In the host, these come from the drawing's settings.
        ''' </summary>
        Public ReadOnly Property Precision As New AeccSettingsProperty(Of Integer)(3) Implements IAeccSettingsDistance.Precision
        Public ReadOnly Property Rounding As New AeccSettingsProperty(Of AeccRoundingType)(AeccRoundingType.aeccRoundingNormal) Implements IAeccSettingsDistance.Rounding
        Public ReadOnly Property Sign As New AeccSettingsProperty(Of AeccSignType)(AeccSignType.aeccSignNegative) Implements IAeccSettingsDistance.Sign

        Public Sub New(unit As AeccCoordinateUnitType)
            Me.Unit = New AeccSettingsProperty(Of AeccCoordinateUnitType)(unit)
        End Sub
    End Class

    Public Class AeccSettingsCoordinate
        Inherits AeccSettingsDistance

        Public Sub New(unit As AeccCoordinateUnitType)
            MyBase.New(unit)
        End Sub
    End Class

    Public Class AeccSettingsElevation
        Inherits AeccSettingsDistance

        Public Sub New(unit As AeccCoordinateUnitType)
            MyBase.New(unit)
        End Sub
    End Class

    Public Class AeccSettingsGradeSlope
        Inherits AeccSettingsDistance
        Public ReadOnly Property Format As New AeccSettingsProperty(Of AeccFormatType)(AeccFormatType.aeccFormatDecimal)

        Public Sub New(unit As AeccCoordinateUnitType)
            MyBase.New(unit)
        End Sub
    End Class

    Public Class AeccSettingsAmbient
        Public ReadOnly Property DistanceSettings As AeccSettingsDistance
        Public ReadOnly Property CoordinateSettings As AeccSettingsCoordinate
        Public ReadOnly Property ElevationSettings As AeccSettingsElevation
        Public ReadOnly Property GradeSlopeSettings As AeccSettingsGradeSlope

        Public Sub New(unit As AeccCoordinateUnitType)
            DistanceSettings = New AeccSettingsDistance(unit)
            CoordinateSettings = New AeccSettingsCoordinate(unit)
            ElevationSettings = New AeccSettingsElevation(unit)
            GradeSlopeSettings = New AeccSettingsGradeSlope(unit)
        End Sub
    End Class

    Public Class AeccSettings
        Public ReadOnly Property AmbientSettings As AeccSettingsAmbient

        Public Sub New(unit As AeccCoordinateUnitType)
            AmbientSettings = New AeccSettingsAmbient(unit)
        End Sub
    End Class

    Public Class AeccDatabaseSettings
        Public ReadOnly Property DrawingSettings As AeccSettings
        Public ReadOnly Property GeneralSettings As AeccSettings
        Public ReadOnly Property ProfileSettings As AeccSettings

        Public Sub New(unit As AeccCoordinateUnitType)
            DrawingSettings = New AeccSettings(unit)
            GeneralSettings = New AeccSettings(unit)
            ProfileSettings = New AeccSettings(unit)
        End Sub
    End Class
#End Region

    Public Class AeccDocument
        Public ReadOnly Property Database As AeccDatabase

        Public Sub New(drawing As Autodesk.AutoCAD.DatabaseServices.Database)
            Database = New AeccDatabase(File.ReadAllLines(drawing.Filename))
        End Sub
    End Class

    ''' <summary>
    ''' The drawing's Land objects, read from its lines: "units meter|foot"; "alignment NAME";
    ''' "start STATION EASTING NORTHING DIRECTION" (degrees, counter-clockwise from east);
    ''' "tangent LENGTH"; "arc LENGTH RADIUS" (a negative radius turns right); "profile TYPE NAME";
    ''' "description TEXT"; "pvi STATION ELEVATION [CURVE LENGTH]". A line starting with # is a comment.
    ''' </summary>
    Public Class AeccDatabase
        Public ReadOnly Property Alignments As New List(Of AeccAlignment)
        Public ReadOnly Property Settings As AeccDatabaseSettings

        ''' <summary>
        ''' This stub builds the alignments and profiles from the lines of a text file. The host
        ''' reads them from the drawing itself.
        ''' </summary>
        Friend Sub New(lines As String())
            Dim unit As AeccCoordinateUnitType = AeccCoordinateUnitType.aeccCoordinateUnitMeter
            Dim oAlign As AeccAlignment = Nothing
            Dim oProfile As AeccProfile = Nothing
            For Each line As String In lines
                Dim words As String() = line.Trim().Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
                If words.Length = 0 Then Continue For
                Dim rest As String = line.Trim().Substring(words(0).Length).Trim()
                Dim n = Function(i As Integer) Double.Parse(words(i), CultureInfo.InvariantCulture)
                Select Case words(0)
                    Case "units"
                        unit = If(rest = "foot", AeccCoordinateUnitType.aeccCoordinateUnitFoot, AeccCoordinateUnitType.aeccCoordinateUnitMeter)
                    Case "alignment"
                        oAlign = New AeccAlignment(rest)
                        Alignments.Add(oAlign)
                    Case "start"
                        oAlign.SetStart(n(1), New Point2d(n(2), n(3)), n(4) * PI / 180)
                    Case "tangent"
                        oAlign.AddElement(n(1), 0)
                    Case "arc"
                        oAlign.AddElement(n(1), n(2))
                    Case "profile"
                        Dim type As AeccProfileType = [Enum].Parse(GetType(AeccProfileType), "aecc" & words(1), True)
                        oProfile = New AeccProfile(rest.Substring(words(1).Length).Trim(), type, oAlign)
                        oAlign.Profiles.Add(oProfile)
                    Case "description"
                        oProfile.Description = rest
                    Case "pvi"
                        oProfile.AddPvi(n(1), n(2), If(words.Length > 3, n(3), 0))
                End Select
            Next
            Settings = New AeccDatabaseSettings(unit)
        End Sub
    End Class

    Public Class AeccAlignmentStation
        Public ReadOnly Property Station As Double
        Public ReadOnly Property GeometryPointType As AeccGeometryPointType

        Public Sub New(station As Double, geometryPointType As AeccGeometryPointType)
            Me.Station = station
            Me.GeometryPointType = geometryPointType
        End Sub
    End Class

    Public Class AeccAlignmentStations
        Inherits List(Of AeccAlignmentStation)
    End Class

    ''' <summary>A chain of tangents and circular arcs from a start point and direction.</summary>
    Public Class AeccAlignment
        Public ReadOnly Property Name As String
        Public ReadOnly Property Profiles As New List(Of AeccProfile)
        Public ReadOnly Property StartingStation As Double
        Public ReadOnly Property EndingStation As Double
        Private m_startPoint As Point2d
        Private m_startDirection As Double
        ' Each element is its length and its signed radius, 0 on a tangent.
        Private ReadOnly m_elements As New List(Of Double())

        Friend Sub New(name As String)
            Me.Name = name
        End Sub

        Friend Sub SetStart(station As Double, point As Point2d, direction As Double)
            _StartingStation = station
            _EndingStation = station
            m_startPoint = point
            m_startDirection = direction
        End Sub

        Friend Sub AddElement(length As Double, radius As Double)
            m_elements.Add(New Double() {length, radius})
            _EndingStation += length
        End Sub

        ''' <summary>Major stations at each multiple of the increment, or the points where two elements meet.</summary>
        Public Function GetStations(stationType As AeccStationType, majorInterval As Double, minorInterval As Double) As AeccAlignmentStations
            Dim stations As New AeccAlignmentStations
            If stationType = AeccStationType.aeccMajor Then
                For k As Long = CLng(Ceiling(StartingStation / majorInterval - 0.000001)) To CLng(Floor(EndingStation / majorInterval + 0.000001))
                    stations.Add(New AeccAlignmentStation(k * majorInterval, Nothing))
                Next
            Else
                Dim station As Double = StartingStation
                ' This stub's alignments have only tangents and arcs. Its geometry points are
                ' therefore only PI, TC, CT or CPI, and no spiral point types are ever returned.
                For i As Integer = 0 To m_elements.Count - 2
                    station += m_elements(i)(0)
                    Dim pointType As AeccGeometryPointType
                    If m_elements(i)(1) = 0 Then
                        pointType = If(m_elements(i + 1)(1) = 0, AeccGeometryPointType.aeccGeometryPointPI, AeccGeometryPointType.aeccGeometryPointTC)
                    Else
                        pointType = If(m_elements(i + 1)(1) = 0, AeccGeometryPointType.aeccGeometryPointCT, AeccGeometryPointType.aeccGeometryPointCPI)
                    End If
                    stations.Add(New AeccAlignmentStation(station, pointType))
                Next
            End If
            Return stations
        End Function

        ''' <summary>Easting, northing and direction (radians) at a station and offset (positive to the right).</summary>
        Public Function PointLocationEx(station As Double, offset As Double, tolerance As Double, ByRef easting As Double, ByRef northing As Double, ByRef direction As Double) As AeccAlignmentReturnValue
            If station < StartingStation - tolerance OrElse station > EndingStation + tolerance Then Return AeccAlignmentReturnValue.aeccStationOutOfRange
            Dim point As Point2d = Locate(station, direction, 0)
            easting = point.X + offset * Sin(direction)
            northing = point.Y - offset * Cos(direction)
            Return AeccAlignmentReturnValue.aeccOK
        End Function

        ''' <summary>
        ''' This stub formats every station as kilometres plus metres and applies no station
        ''' equations; for example, 1234.5 gives 1+234.50. The host uses the alignment's station
        ''' equations and the drawing's station format.
        ''' </summary>
        Public Function GetStationStringWithEquations(station As Double) As String
            Dim km As Double = Floor(station / 1000)
            Return String.Format(CultureInfo.InvariantCulture, "{0}+{1:000.00}", km, station - km * 1000)
        End Function

        ''' <summary>The radius at a station: the arc's, or Double.MaxValue on a tangent.</summary>
        Public ReadOnly Property Radius(station As Double) As Double
            Get
                Dim index As Integer
                Locate(station, 0, index)
                Return If(m_elements(index)(1) = 0, Double.MaxValue, Abs(m_elements(index)(1)))
            End Get
        End Property

        ' Walks the elements up to the station; the point where two elements meet belongs to the second.
        Private Function Locate(station As Double, ByRef direction As Double, ByRef index As Integer) As Point2d
            Dim x As Double = m_startPoint.X, y As Double = m_startPoint.Y
            Dim s As Double = station - StartingStation
            direction = m_startDirection
            For index = 0 To m_elements.Count - 1
                Dim length As Double = m_elements(index)(0), radius As Double = m_elements(index)(1)
                Dim inside As Boolean = s < length OrElse index = m_elements.Count - 1
                Dim d As Double = If(inside, s, length)
                If radius = 0 Then
                    x += d * Cos(direction)
                    y += d * Sin(direction)
                Else
                    Dim turned As Double = direction + d / radius
                    x += radius * (Sin(turned) - Sin(direction))
                    y -= radius * (Cos(turned) - Cos(direction))
                    direction = turned
                End If
                If inside Then Exit For
                s -= length
            Next
            direction = IEEERemainder(direction, 2 * PI)
            If direction < 0 Then direction += 2 * PI
            Return New Point2d(x, y)
        End Function
    End Class

    Public Class AeccProfilePVI
        Public ReadOnly Property Station As Double
        Public ReadOnly Property Elevation As Double

        Friend Sub New(station As Double, elevation As Double)
            Me.Station = station
            Me.Elevation = elevation
        End Sub
    End Class

    ''' <summary>A PVI with a parabolic vertical curve of the given length centred on it.</summary>
    Public Class AeccProfilePVICurve
        Inherits AeccProfilePVI
        Public ReadOnly Property Length As Double
        Friend Preceding As AeccProfilePVI
        Friend Following As AeccProfilePVI

        Friend Sub New(station As Double, elevation As Double, length As Double)
            MyBase.New(station, elevation)
            Me.Length = length
        End Sub

        Private ReadOnly Property GradeIn As Double
            Get
                Return (Elevation - Preceding.Elevation) / (Station - Preceding.Station)
            End Get
        End Property

        Private ReadOnly Property GradeOut As Double
            Get
                Return (Following.Elevation - Elevation) / (Following.Station - Station)
            End Get
        End Property

        Public ReadOnly Property BeginStation As Double
            Get
                Return Station - Length / 2
            End Get
        End Property

        Public ReadOnly Property EndStation As Double
            Get
                Return Station + Length / 2
            End Get
        End Property

        Public ReadOnly Property VerticalCurveType As AeccProfileVerticalCurveType
            Get
                Return If(GradeOut < GradeIn, AeccProfileVerticalCurveType.aeccCrest, AeccProfileVerticalCurveType.aeccSag)
            End Get
        End Property

        Public ReadOnly Property HighPointStation As Double
            Get
                Return Extreme(1)
            End Get
        End Property

        Public ReadOnly Property LowPointStation As Double
            Get
                Return Extreme(-1)
            End Get
        End Property

        Friend Function ElevationAt(station As Double) As Double
            Dim x As Double = station - BeginStation
            Return Elevation - GradeIn * Length / 2 + GradeIn * x + (GradeOut - GradeIn) / (2 * Length) * x * x
        End Function

        ' The station of the curve's highest (sign 1) or lowest (sign -1) elevation.
        Private Function Extreme(sign As Integer) As Double
            Dim best As Double = If(sign * ElevationAt(BeginStation) >= sign * ElevationAt(EndStation), BeginStation, EndStation)
            If GradeOut <> GradeIn Then
                Dim x As Double = BeginStation - GradeIn * Length / (GradeOut - GradeIn)
                If x > BeginStation AndAlso x < EndStation AndAlso sign * ElevationAt(x) > sign * ElevationAt(best) Then best = x
            End If
            Return best
        End Function
    End Class

    Public Class AeccProfilePVIs
        Inherits List(Of AeccProfilePVI)
    End Class

    Public Interface IAeccProfile
    End Interface

    ''' <summary>Straight grades between PVIs, replaced by a parabola over each vertical curve.</summary>
    Public Class AeccProfile
        Implements IAeccProfile
        Public ReadOnly Property Name As String
        Public Property Description As String = ""
        Public ReadOnly Property Type As AeccProfileType
        Public ReadOnly Property Alignment As AeccAlignment
        Public ReadOnly Property Pvis As New AeccProfilePVIs

        Friend Sub New(name As String, type As AeccProfileType, alignment As AeccAlignment)
            Me.Name = name
            Me.Type = type
            Me.Alignment = alignment
        End Sub

        Friend Sub AddPvi(station As Double, elevation As Double, curveLength As Double)
            Dim pvi As AeccProfilePVI = New AeccProfilePVI(station, elevation)
            If curveLength > 0 Then pvi = New AeccProfilePVICurve(station, elevation, curveLength) With {.Preceding = Pvis.Last()}
            If Pvis.Count > 0 AndAlso TypeOf Pvis.Last() Is AeccProfilePVICurve Then CType(Pvis.Last(), AeccProfilePVICurve).Following = pvi
            Pvis.Add(pvi)
        End Sub

        Public ReadOnly Property StartingStation As Double
            Get
                Return Pvis.First().Station
            End Get
        End Property

        Public ReadOnly Property EndingStation As Double
            Get
                Return Pvis.Last().Station
            End Get
        End Property

        Public Function ElevationAt(station As Double) As Double
            For Each pvi As AeccProfilePVI In Pvis
                Dim curve As AeccProfilePVICurve = TryCast(pvi, AeccProfilePVICurve)
                If curve IsNot Nothing AndAlso station >= curve.BeginStation AndAlso station <= curve.EndStation Then Return curve.ElevationAt(station)
            Next
            Dim i As Integer = 1
            While i < Pvis.Count - 1 AndAlso station > Pvis(i).Station
                i += 1
            End While
            Dim a As AeccProfilePVI = Pvis(i - 1), b As AeccProfilePVI = Pvis(i)
            Return a.Elevation + (station - a.Station) * (b.Elevation - a.Elevation) / (b.Station - a.Station)
        End Function
    End Class

End Namespace
