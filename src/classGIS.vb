''' <summary>
''' Works in radians on a sphere to find the direction from a location to a point whose longitude
''' and latitude GetVelLongitude and GetVelLatitude estimate, in rounded degrees, from the day of
''' the year and the UTC clock. Those degree values must pass through Deg2Rad before GetNSDeg, which
''' compares everything with Deg2Rad constants and Math.PI. GetNSDeg measures both points in
''' Cartesian form, then picks the quadrant with ChkEW and GetVelLocLat. For locations on the ±90°
''' meridians it first shifts both longitudes with GetDefLection. No state is kept between calls.
''' </summary>
Public Class ClassGIS
    Public Function GetVelLongitude(ByVal DayOfYear As Short) As Double
        Dim TimeCorrection, UtcTime, EqualTime As Double
        ' Ninth-degree polynomial in the day of the year; the result counts as minutes, because it
        ' is divided by 60 before being added to the hour value.
        TimeCorrection = -2.7979069 + -0.45710815 * Math.Pow(DayOfYear, 1) + 0.0010823261 * Math.Pow(DayOfYear, 2) + 0.00010173673 * Math.Pow(DayOfYear, 3) + -1.9805041E-07 * Math.Pow(DayOfYear, 4) + -1.2326737E-08 * Math.Pow(DayOfYear, 5) + 1.1359854E-10 * Math.Pow(DayOfYear, 6) + -4.2121527E-13 * Math.Pow(DayOfYear, 7) + 7.2731806E-16 * Math.Pow(DayOfYear, 8) + -4.8483461E-19 * Math.Pow(DayOfYear, 9)
        Dim UtcNow As DateTime = DateTime.UtcNow
        ' Seconds are dropped, so 10:30:59 UTC gives 10.5.
        UtcTime = UtcNow.Hour + UtcNow.Minute / 60
        EqualTime = UtcTime + (TimeCorrection / 60)
        ' 15 degrees per hour turns the gap from 12:00 into degrees: at 10:30 UTC with a 6-minute
        ' correction, EqualTime is 10.6 and the result is (12 − 10.6) × 15 = 21.
        GetVelLongitude = Math.Round((12 - EqualTime) * 15, 2)
        Return GetVelLongitude
    End Function
    Public Function GetVelLatitude(ByVal DayOfYear As Short) As Double
        ' Another ninth-degree polynomial giving degrees; it ignores the clock, so it changes only
        ' with DayOfYear.
        GetVelLatitude = -23.090096 + 0.065205606 * Math.Pow(DayOfYear, 1) + 0.0035865807 * Math.Pow(DayOfYear, 2) + -0.000007654914 * Math.Pow(DayOfYear, 3) + -2.6976015E-08 * Math.Pow(DayOfYear, 4) + -4.0822571E-10 * Math.Pow(DayOfYear, 5) + 3.1374996E-12 * Math.Pow(DayOfYear, 6) + -7.4652559E-15 * Math.Pow(DayOfYear, 7) + 7.2269008E-18 * Math.Pow(DayOfYear, 8) + -2.2482416E-21 * Math.Pow(DayOfYear, 9)
        GetVelLatitude = Math.Round(GetVelLatitude, 2)
        Return GetVelLatitude
    End Function
    ''' <summary>
    ''' Returns radians from 0 to 2π; a case that no branch assigns, such as identical points,
    ''' leaves the default 0.
    ''' </summary>
    Public Function GetNSDeg(ByVal EarthR As Double, ByVal Vellongitude As Double, ByVal VelLatitude As Double, ByVal LocLongitude As Double, ByVal LocLatitude As Double) As Double
        ' Points on the same meridian need no trigonometry; π is returned when LocLatitude exceeds
        ' VelLatitude.
        If Vellongitude = LocLongitude Then
            If VelLatitude < LocLatitude Then
                GetNSDeg = Deg2Rad(180)
            ElseIf VelLatitude > LocLongitude Then
                GetNSDeg = Deg2Rad(0)
            Else : End If
        ElseIf Math.Abs(Vellongitude) = (Math.PI - Math.Abs(LocLongitude)) And Vellongitude * LocLongitude <= 0 Then
            If VelLatitude + LocLatitude < 0 Then
                GetNSDeg = Deg2Rad(180)
            ElseIf VelLatitude + LocLatitude > 0 Then
                GetNSDeg = Deg2Rad(0)
            Else : End If
        ElseIf LocLongitude <> Deg2Rad(90) And LocLongitude <> Deg2Rad(-90) And Vellongitude <> LocLongitude And Math.Abs(Vellongitude) <> (Math.PI - Math.Abs(LocLongitude)) Then
            Dim LX, LC, LD1, LS, LD2, LP As Double
            ' Distance from the Vel point's equatorial projection to the location's meridian
            ' plane: the point-to-line distance |m·x − y| / √(m² + 1) with slope m =
            ' tan(LocLongitude).
            LX = Math.Abs(EarthR * Math.Cos(Vellongitude) * Math.Cos(VelLatitude) * Math.Tan(LocLongitude) - EarthR * Math.Cos(VelLatitude) * Math.Sin(Vellongitude)) / Math.Sqrt((Math.Pow(Math.Tan(LocLongitude), 2) + 1))
            ' Straight chord between the two points, from their Cartesian coordinates on a sphere
            ' of radius EarthR.
            LC = EarthR * Math.Sqrt(Math.Pow((Math.Cos(VelLatitude) * Math.Cos(Vellongitude) - Math.Cos(LocLatitude) * Math.Cos(LocLongitude)), 2) + Math.Pow((Math.Cos(VelLatitude) * Math.Sin(Vellongitude) - Math.Cos(LocLatitude) * Math.Sin(LocLongitude)), 2) + Math.Pow((Math.Sin(VelLatitude) - Math.Sin(LocLatitude)), 2))
            ' Heron's formula on the triangle centre, Vel point, location with sides EarthR,
            ' EarthR and LC: LP is the half-perimeter, LD1 the squared area, LS twice the area,
            ' and LD2 the height onto a radius.
            LP = (2 * EarthR + LC) / 2
            LD1 = LP * Math.Pow((LP - EarthR), 2) * (LP - LC)
            LS = 2 * Math.Sqrt(LD1)
            LD2 = LS / EarthR

            ' A longitude gap within 90°, or of 270° and more across the ±180° seam, counts as the
            ' near side; otherwise the north/south pairing of the formulas flips.
            If Math.Abs(Vellongitude - LocLongitude) <= Deg2Rad(90) Or Math.Abs(Vellongitude - LocLongitude) >= Deg2Rad(270) Then
                ' ChkEW gives the east/west side and the GetVelLocLat test the north/south side,
                ' choosing a, π − a, π + a or 2π − a with a = asin(LX / LD2); rounding to 6 places
                ' turns a ratio a hair above 1 into 1 instead of letting Math.Asin return NaN.
                If ChkEW(Vellongitude, LocLongitude) = -1 And LocLatitude >= GetVelLocLat(Vellongitude, VelLatitude, LocLongitude) Then
                    GetNSDeg = Math.PI - Math.Asin(Math.Round(LX / LD2, 6))
                ElseIf ChkEW(Vellongitude, LocLongitude) = -1 And LocLatitude < GetVelLocLat(Vellongitude, VelLatitude, LocLongitude) Then
                    GetNSDeg = Math.Asin(Math.Round(LX / LD2, 6))
                ElseIf ChkEW(Vellongitude, LocLongitude) = 1 And LocLatitude >= GetVelLocLat(Vellongitude, VelLatitude, LocLongitude) Then
                    GetNSDeg = Math.PI + Math.Asin(Math.Round(LX / LD2, 6))
                ElseIf ChkEW(Vellongitude, LocLongitude) = 1 And LocLatitude < GetVelLocLat(Vellongitude, VelLatitude, LocLongitude) Then
                    GetNSDeg = 2 * Math.PI - Math.Asin(Math.Round(LX / LD2, 6))
                Else
                End If
            Else
                If ChkEW(Vellongitude, LocLongitude) = -1 And LocLatitude >= GetVelLocLat(Vellongitude, VelLatitude, LocLongitude) Then
                    GetNSDeg = Math.Asin(Math.Round(LX / LD2, 6))
                ElseIf ChkEW(Vellongitude, LocLongitude) = -1 And LocLatitude < GetVelLocLat(Vellongitude, VelLatitude, LocLongitude) Then
                    GetNSDeg = Math.PI - Math.Asin(Math.Round(LX / LD2, 6))
                ElseIf ChkEW(Vellongitude, LocLongitude) = 1 And LocLatitude >= GetVelLocLat(Vellongitude, VelLatitude, LocLongitude) Then
                    GetNSDeg = 2 * Math.PI - Math.Asin(Math.Round(LX / LD2, 6))
                ElseIf ChkEW(Vellongitude, LocLongitude) = 1 And LocLatitude < GetVelLocLat(Vellongitude, VelLatitude, LocLongitude) Then
                    GetNSDeg = Math.PI + Math.Asin(Math.Round(LX / LD2, 6))
                Else
                End If
            End If

        ElseIf (LocLongitude = Deg2Rad(90) Or LocLongitude = Deg2Rad(-90)) And Vellongitude <> LocLongitude And Math.Abs(Vellongitude) <> Math.PI - Math.Abs(LocLongitude) Then

            ' Here the meridian plane is x = 0, so LX is just the absolute x coordinate of the Vel
            ' point.
            Dim LX, LC, LD1, LS, LD2, LP As Double
            LX = Math.Abs(EarthR * Math.Cos(VelLatitude) * Math.Cos(Vellongitude))
            LC = EarthR * Math.Sqrt(Math.Pow((Math.Cos(VelLatitude) * Math.Cos(Vellongitude) - Math.Cos(LocLatitude) * Math.Cos(LocLongitude)), 2) + Math.Pow((Math.Cos(VelLatitude) * Math.Sin(Vellongitude) - Math.Cos(LocLatitude) * Math.Sin(LocLongitude)), 2) + Math.Pow((Math.Sin(VelLatitude) - Math.Sin(LocLatitude)), 2))
            LP = (2 * EarthR + LC) / 2
            LD1 = LP * Math.Pow((LP - EarthR), 2) * (LP - LC)
            LS = 2 * Math.Sqrt(LD1)
            LD2 = LS / EarthR
            ' The −10° shift comes after the distances are computed, so only the quadrant tests
            ' use it, keeping GetVelLocLat's Math.Tan(LocLongitude) away from ±90°.
            Vellongitude = GetDefLection(Vellongitude, Deg2Rad(-10))
            LocLongitude = GetDefLection(LocLongitude, Deg2Rad(-10))
            If Math.Abs(Vellongitude - LocLongitude) <= Deg2Rad(90) Or Math.Abs(Vellongitude - LocLongitude) >= Deg2Rad(270) Then
                If ChkEW(Vellongitude, LocLongitude) = -1 And LocLatitude >= GetVelLocLat(Vellongitude, VelLatitude, LocLongitude) Then
                    GetNSDeg = Math.PI - Math.Asin(Math.Round(LX / LD2, 6))
                ElseIf ChkEW(Vellongitude, LocLongitude) = -1 And LocLatitude < GetVelLocLat(Vellongitude, VelLatitude, LocLongitude) Then
                    GetNSDeg = Math.Asin(Math.Round(LX / LD2, 6))
                ElseIf ChkEW(Vellongitude, LocLongitude) = 1 And LocLatitude >= GetVelLocLat(Vellongitude, VelLatitude, LocLongitude) Then
                    GetNSDeg = Math.PI + Math.Asin(Math.Round(LX / LD2, 6))
                ElseIf ChkEW(Vellongitude, LocLongitude) = 1 And LocLatitude < GetVelLocLat(Vellongitude, VelLatitude, LocLongitude) Then
                    GetNSDeg = 2 * Math.PI - Math.Asin(Math.Round(LX / LD2, 6))
                Else
                End If
            Else
                If ChkEW(Vellongitude, LocLongitude) = -1 And LocLatitude >= GetVelLocLat(Vellongitude, VelLatitude, LocLongitude) Then
                    GetNSDeg = Math.Asin(Math.Round(LX / LD2, 6))
                ElseIf ChkEW(Vellongitude, LocLongitude) = -1 And LocLatitude < GetVelLocLat(Vellongitude, VelLatitude, LocLongitude) Then
                    GetNSDeg = Math.PI - Math.Asin(Math.Round(LX / LD2, 6))
                ElseIf ChkEW(Vellongitude, LocLongitude) = 1 And LocLatitude >= GetVelLocLat(Vellongitude, VelLatitude, LocLongitude) Then
                    GetNSDeg = 2 * Math.PI - Math.Asin(Math.Round(LX / LD2, 6))
                ElseIf ChkEW(Vellongitude, LocLongitude) = 1 And LocLatitude < GetVelLocLat(Vellongitude, VelLatitude, LocLongitude) Then
                    GetNSDeg = Math.PI + Math.Asin(Math.Round(LX / LD2, 6))
                Else
                End If
            End If
        Else
        End If

        Return GetNSDeg
    End Function


    ''' <summary>
    ''' Adds DefValue and wraps by one turn: 175° + 10° = 185° reaches 180°, so −175° is returned.
    ''' </summary>
    Public Function GetDefLection(ByVal Longitude As Double, ByVal DefValue As Double) As Double
        If Longitude + DefValue <= Deg2Rad(-180) Then
            Return Longitude + DefValue + Deg2Rad(360)
        ElseIf Longitude + DefValue >= Deg2Rad(180) Then
            Return Longitude + DefValue + Deg2Rad(-360)
        Else : Return Longitude + DefValue
        End If
    End Function

#Region " Deg2Rad & Rad2Deg "
    Public Function Deg2Rad(ByVal Degree As Double) As Double
        Return Degree * Math.PI / 180
    End Function
    Public Function Rad2Deg(ByVal Radian As Double) As Double
        Return Radian * 180 / Math.PI
    End Function
#End Region

    ''' <summary>
    ''' Latitude, in radians, on the LocLongitude meridian that GetNSDeg compares LocLatitude
    ''' against for its north/south choice.
    ''' </summary>
    Public Function GetVelLocLat(ByVal Vellongitude As Double, ByVal VelLatitude As Double, ByVal LocLongitude As Double) As Double
        ' Zero VelLatitude returns 0 early, since the Atan term below divides by
        ' Math.Sin(VelLatitude).
        If VelLatitude = Deg2Rad(0) Then
            GetVelLocLat = 0
        Else
            Dim LX, LXPart, LYPart, LGetVelLocLat As Double
            LX = Math.Sqrt(1 - Math.Pow((Math.Cos(VelLatitude) * Math.Cos(Vellongitude) * Math.Tan(LocLongitude) - Math.Cos(VelLatitude) * Math.Sin(Vellongitude)), 2) / (Math.Pow(Math.Tan(LocLongitude), 2) + 1))
            LYPart = Math.Cos(VelLatitude) * Math.Cos(Vellongitude - LocLongitude)
            ' Rounded to 6 places so rounding error cannot push Math.Asin's argument past 1.
            LXPart = Math.Round(LX / Math.Sqrt(Math.Pow(Math.Sin(VelLatitude), 2) + Math.Pow(Math.Cos(VelLatitude), 2) * Math.Pow(Math.Cos(Vellongitude - LocLongitude), 2)), 6)
            LGetVelLocLat = Math.Asin(LXPart) - Math.Atan(LYPart / Math.Sin(VelLatitude))

            ' The same near/far test as GetNSDeg, combined with the hemisphere of VelLatitude,
            ' decides whether the result drops by π.
            If Math.Abs(Vellongitude - LocLongitude) <= Deg2Rad(90) Or Math.Abs(Vellongitude - LocLongitude) >= Deg2Rad(270) Then
                If VelLatitude < 0 Then
                    GetVelLocLat = LGetVelLocLat - Math.PI
                Else
                    GetVelLocLat = LGetVelLocLat
                End If
            Else
                If VelLatitude > 0 Then
                    GetVelLocLat = LGetVelLocLat - Math.PI
                Else
                    GetVelLocLat = LGetVelLocLat
                End If
            End If
        End If
    End Function
    ''' <summary>
    ''' −1 when VelLongitude is less than a half turn above LocLongitude (difference 0.2 gives −1),
    ''' 1 when it is below or past a half turn (difference 6 &gt; π gives 1).
    ''' </summary>
    Public Function ChkEW(ByVal VelLongitude As Double, ByVal LocLongitude As Double) As Short
        Dim DiffLoc As Double
        DiffLoc = VelLongitude - LocLongitude
        ' A difference of exactly 0 or ±π matches no branch and returns 0, which none of
        ' GetNSDeg's quadrant tests accept.
        If DiffLoc > Math.PI Then
            ChkEW = 1
        ElseIf DiffLoc > 0 And DiffLoc < Math.PI Then
            ChkEW = -1
        ElseIf DiffLoc < 0 And DiffLoc > -Math.PI Then
            ChkEW = 1
        ElseIf DiffLoc < -Math.PI Then
            ChkEW = -1
        Else

        End If
        Return ChkEW
    End Function
End Class
