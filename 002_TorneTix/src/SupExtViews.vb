' Fits a view table record to a four-point rectangle. The midpoint of the diagonal from point 0 to
' point 2 becomes the center, edges 0-1 and 0-3 give the height and width, and the 0-3 direction
' sets the twist.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Public Module SupExtViews
  Public Sub SetByRectangle(ByRef VueRec As ViewTableRecord,
                            ByVal PntLst As List(Of Point3d))
    Dim CtlPnt = SupExtPoint3d.HalfWayTo(PntLst(0), PntLst(2))
    VueRec.CenterPoint = SupExtPoint3d.To2D(CtlPnt)
    VueRec.Height = SupExtMath.Distance(PntLst(0), PntLst(1), False)
    VueRec.Width = SupExtMath.Distance(PntLst(0), PntLst(3), False)
    Dim NewVueTwist = SupExtMath.Azimuth(PntLst(0), PntLst(3))
    NewVueTwist = 0 - DotNetSupp.GenMath.Azimuth2Math(NewVueTwist)
    VueRec.ViewTwist = NewVueTwist
    VueRec.Target = New Point3d(0, 0, 0)
    VueRec.SetUcsToWorld()
    ' Builds the view-to-world matrix from the view direction, target and twist. Its inverse
    ' re-expresses the world center in the view's own coordinates.
    Dim M1 = Matrix3d.PlaneToWorld(VueRec.ViewDirection)
    Dim M2 = M1.PreMultiplyBy(Matrix3d.Displacement(VueRec.Target - Point3d.Origin))
    Dim M3 = M2.PreMultiplyBy(Matrix3d.Rotation(-VueRec.ViewTwist, VueRec.ViewDirection, VueRec.Target))
    Dim Trns = M3.Inverse()
    VueRec.CenterPoint = SupExtPoint3d.To2D(CtlPnt.TransformBy(Trns))
  End Sub
End Module    'SupExtViews
