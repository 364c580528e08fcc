' Plain stand-in for the AEC base API (Autodesk.Aec.ApplicationServices): not Autodesk's code. One drawing-setup
' object per drawing, created on demand.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime

Namespace Autodesk.Aec.ApplicationServices

    <RXClassName("AecDbDrawingSetupVariables", "AEC_VARS_DWG_SETUP")>
    Public Class DrawingSetupVariables
        Inherits DBObject
        Public Property DwgScale As Double = 1
        Public Property VerticalScale As Double = 1
        ''' <summary>The drawing's setup object; created when missing and createIfNotFound, else the null id.</summary>
        Public Shared Function GetInstance(db As Database, createIfNotFound As Boolean) As ObjectId
            Dim found = db.Objects.Values.OfType(Of DrawingSetupVariables)().FirstOrDefault(Function(o) Not o.IsErased)
            If found IsNot Nothing Then Return found.ObjectId
            If Not createIfNotFound Then Return ObjectId.Null
            Return db.AddObject(New DrawingSetupVariables())
        End Function
    End Class

End Namespace
