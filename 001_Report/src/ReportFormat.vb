Imports Autodesk.AECC.Interop.Land

''' <summary>
''' Formats the report's numbers: the decimals from the precision, rounded per AeccRoundingType and
''' signed per AeccSignType.
''' </summary>
Friend Class ReportFormat

    ''' <summary>A distance, followed by its unit when bShowUnit is set.</summary>
    Public Shared Function FormatDistance(dDistance As Double, unit As AeccCoordinateUnitType, nPrecision As Integer,
                                          rounding As AeccRoundingType, sign As AeccSignType, bShowUnit As Boolean) As String
        Dim s As String = FormatNumber(dDistance, nPrecision, rounding, sign)
        If bShowUnit Then s &= If(unit = AeccCoordinateUnitType.aeccCoordinateUnitFoot, " ft", " m")
        Return s
    End Function

    ''' <summary>A direction given in radians, as decimal degrees or as degrees, minutes and seconds.</summary>
    Public Shared Function FormatAngle(dAngle As Double, unit As AeccAngleUnitType, nPrecision As Integer,
                                       rounding As AeccRoundingType, format As AeccFormatType, sign As AeccSignType) As String
        Dim dDegrees As Double = dAngle * 180 / Math.PI
        If format <> AeccFormatType.aeccFormatDegreeMinuteSecond Then Return FormatNumber(dDegrees, nPrecision, rounding, sign) & "°"
        ' The seconds are rounded, so 59.9996" at 3 places carries into the minutes.
        Dim dSeconds As Decimal = Round(dDegrees * 3600, nPrecision, rounding)
        Dim nDegrees As Decimal = Decimal.Truncate(dSeconds / 3600)
        Dim nMinutes As Decimal = Decimal.Truncate((dSeconds - nDegrees * 3600) / 60)
        dSeconds -= nDegrees * 3600 + nMinutes * 60
        Return SignOf(dDegrees, nDegrees + nMinutes + dSeconds, sign) & nDegrees.ToString() & "°" & nMinutes.ToString("00") & "'" &
               dSeconds.ToString("00." & New String("0"c, nPrecision)) & """"
    End Function

    ''' <summary>A grade as a percentage.</summary>
    Public Shared Function FormatGrade(dGrade As Double, format As AeccFormatType, nPrecision As Integer,
                                       rounding As AeccRoundingType, sign As AeccSignType) As String
        Return FormatNumber(dGrade * 100, nPrecision, rounding, sign) & "%"
    End Function

    Private Shared Function FormatNumber(dValue As Double, nPrecision As Integer, rounding As AeccRoundingType, sign As AeccSignType) As String
        Dim dRounded As Decimal = Round(dValue, nPrecision, rounding)
        Return SignOf(dValue, dRounded, sign) & dRounded.ToString("F" & nPrecision)
    End Function

    ' Rounds the magnitude; Decimal keeps 1.0005 from becoming 1.000499999.
    Private Shared Function Round(dValue As Double, nPrecision As Integer, rounding As AeccRoundingType) As Decimal
        Dim dFactor As Decimal = CDec(10 ^ nPrecision)
        Dim dScaled As Decimal = CDec(Math.Abs(dValue)) * dFactor
        Select Case rounding
            Case AeccRoundingType.aeccRoundingUp
                dScaled = Decimal.Ceiling(dScaled)
            Case AeccRoundingType.aeccRoundingTruncate
                dScaled = Decimal.Truncate(dScaled)
            Case Else
                dScaled = Decimal.Round(dScaled, MidpointRounding.AwayFromZero)
        End Select
        Return dScaled / dFactor
    End Function

    ' A value that rounds to zero gets no minus sign.
    Private Shared Function SignOf(dValue As Double, dRounded As Decimal, sign As AeccSignType) As String
        If sign = AeccSignType.aeccSignHide Then Return ""
        If dValue < 0 AndAlso dRounded <> 0 Then Return "-"
        Return If(sign = AeccSignType.aeccSignAlways, "+", "")
    End Function

End Class
