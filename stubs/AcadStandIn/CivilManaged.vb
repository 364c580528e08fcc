' Plain stand-in for Civil 3D's .NET objects (Autodesk.Civil.DatabaseServices): not Autodesk's code. A profile
' view maps drawing coordinates to station and elevation from its origin (station StartStation at Origin.X,
' elevation LowestElevation at Origin.Y) and its vertical exaggeration.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Namespace Autodesk.Civil.DatabaseServices

    <RXClassName("AeccDbGraphProfile", "AECC_PROFILE_VIEW")>
    Public Class ProfileView
        Inherits Entity
        Friend Origin As Point3d
        Friend StartStation As Double
        Friend LowestElevation As Double
        Friend VerticalScale As Double = 1
        Public Property Name As String = ""
        Public Sub FindStationAndElevationAtXY(x As Double, y As Double, ByRef station As Double, ByRef elevation As Double)
            station = StartStation + (x - Origin.X)
            elevation = LowestElevation + (y - Origin.Y) / VerticalScale
        End Sub
        Public Sub FindXYAtStationAndElevation(station As Double, elevation As Double, ByRef x As Double, ByRef y As Double)
            x = Origin.X + (station - StartStation)
            y = Origin.Y + (elevation - LowestElevation) * VerticalScale
        End Sub
        Public Overrides Sub GetStretchPoints(points As Point3dCollection)
            points.Add(Origin)
        End Sub
    End Class

End Namespace
