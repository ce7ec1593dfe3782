''' <summary>
''' Turns angle NSD into a point on an ellipse around (ReX, ReY): NSD 0 gives (ReX, ReY − PanelyR),
''' π/2 gives (ReX + PanelxR, ReY).
''' </summary>
Public Class ClassShowNSP
    Public Function GetShowSite(ByVal ReX As Double, ByVal ReY As Double, ByVal PanelxR As Double, ByVal PanelyR As Double, ByVal NSD As Double) As Double()
        Dim ShowSite(1) As Double
        ShowSite(0) = ReX + PanelxR * Math.Cos(2 * Math.PI - NSD + Math.PI / 2)
        ShowSite(1) = ReY - PanelyR * Math.Sin(2 * Math.PI - NSD + Math.PI / 2)
        Return ShowSite
    End Function
End Class
