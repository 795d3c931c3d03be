' Converts coordinates, AutoCAD points and drawing entities from one named coordinate system to
' another using Proj4CSharp projections. The constructor looks up both systems, builds a source
' and a target projection, and works out a unit scale and an elevation scale, which every
' conversion method then shares. TransformList is the core path: it packs X and Y into parallel
' arrays, turns degrees into radians for a lat/long source, transforms the whole batch in one
' call, turns radians back into degrees for a lat/long target, and scales Z. TransformPoint and
' TransformObjects go through TransformList, while TransformXYZ and ToLatLon repeat its steps
' inline.
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices

Public Class ProjectX : Implements IDisposable

  ''' <summary>
  ''' The fields are filled only when both projection strings are valid; otherwise SrcCRS, TarCRS,
  ''' SrcDet and TarDet stay Nothing, so the conversion methods need valid names.
  ''' </summary>
  Public Sub New(ByVal SrcNam As String, ByVal TarNam As String)
    MyBase.New()
    ' Project is initialised before any of the lookups below read from it.
    Call Project.Initialize()
    Dim SrcPrj As String = Project.GetPrjString(SrcNam)
    Dim TarPrj As String = Project.GetPrjString(TarNam)
    If DotNetSupp.GenStrings.IsValid(SrcPrj) AndAlso _
       DotNetSupp.GenStrings.IsValid(TarPrj) Then
      SrcDet = Project.SystemDetails(SrcNam)
      TarDet = Project.SystemDetails(TarNam)
      SrcCRS = Proj4CSharp.Proj4CSharp.ProjectionFactory(SrcPrj)
      TarCRS = Proj4CSharp.Proj4CSharp.ProjectionFactory(TarPrj)
      ' AvgScl is handed to SetPoints by TransformObjects and is returned by UnitScale.
      AvgScl = SupExtUnits.UnitScale(SrcDet.UniVal, TarDet.UniVal)
      ElvScl = Project.ElevationScale(SrcNam, TarNam)
      _TruPrj = True
    End If
    Exit Sub
  End Sub

#Region " IDisposable Support "
  ''' <summary>
  ''' Only the two projection references are released, and _Disposed makes repeated calls do
  ''' nothing.
  ''' </summary>
  Protected Overridable Sub Dispose(ByVal Disposing As Boolean)
    If Not Me._Disposed Then
      If Disposing Then
        SrcCRS = Nothing
        TarCRS = Nothing
      End If
    End If
    Me._Disposed = True
    Exit Sub
  End Sub
  Private _Disposed As Boolean = False

  Public Sub Dispose() Implements IDisposable.Dispose
    Dispose(True)
    GC.SuppressFinalize(Me)
    Exit Sub
  End Sub
#End Region

#Region " Interface "
  ''' <summary>
  ''' When both systems share an authority code, the point comes back unchanged. Otherwise the
  ''' projection's output is always converted from radians to degrees. Z is not projected but
  ''' scaled, so Z=100 with ElvScl=0.3048 gives 30.48.
  ''' </summary>
  Public Function ToLatLon(ByVal WldPnt As Point3d) As Point3d
    Dim LalPnt As Point3d = WldPnt
    Dim LcPnts() As Double
    Dim LtPnts() As Double
    Dim ElvVals() As Double

    If Not Me.SrcDet.AutCod.Equals(Me.TarDet.AutCod) Then
      ReDim LcPnts(0)
      LcPnts(0) = WldPnt.X
      ReDim LtPnts(0)
      LtPnts(0) = WldPnt.Y
      ReDim ElvVals(0)
      ElvVals(0) = 0.0
      Me.SrcCRS.Transform(Me.TarCRS, 1, 1, LcPnts, LtPnts, ElvVals)
      LcPnts(0) *= Proj4CSharp.Proj4CSharp.RAD_TO_DEG
      LtPnts(0) *= Proj4CSharp.Proj4CSharp.RAD_TO_DEG
      ElvVals(0) = WldPnt.Z * ElvScl
      LalPnt = New Point3d(LcPnts(0), LtPnts(0), ElvVals(0))
    End If
    Return LalPnt
  End Function

  Public Function ToLatLon(ByVal WldPts As List(Of Point3d)) As List(Of Point3d)
    Dim LalPts As New List(Of Point3d)
    Dim LcPnts() As Double
    Dim LtPnts() As Double
    Dim ElvVals() As Double

    If Not Me.SrcDet.AutCod.Equals(Me.TarDet.AutCod) Then
      ReDim LcPnts(WldPts.Count - 1)
      ReDim LtPnts(WldPts.Count - 1)
      ReDim ElvVals(WldPts.Count - 1)
      For I1 As Integer = 0 To WldPts.Count - 1
        LcPnts(I1) = WldPts(I1).X
        LtPnts(I1) = WldPts(I1).Y
      Next I1
      Me.SrcCRS.Transform(Me.TarCRS, WldPts.Count, 1, LcPnts, LtPnts, ElvVals)
      For I1 As Integer = 0 To WldPts.Count - 1
        LcPnts(I1) *= Proj4CSharp.Proj4CSharp.RAD_TO_DEG
        LtPnts(I1) *= Proj4CSharp.Proj4CSharp.RAD_TO_DEG
        ElvVals(I1) = WldPts(I1).Z * ElvScl
        LalPts.Add(New Point3d(LcPnts(I1), LtPnts(I1), ElvVals(I1)))
      Next I1
    Else
      ' The list is copied, so the caller's list is never returned as is.
      LalPts = New List(Of Point3d)(WldPts.ToArray)
    End If
    Return LalPts
  End Function

  ''' <summary>
  ''' The list is changed in place. For example, with a lat/long source an X of 10 degrees is sent
  ''' as about 0.1745 radians.
  ''' </summary>
  Public Sub TransformList(ByRef PntLst As List(Of Point3d))
    Dim LcPnts() As Double
    Dim LtPnts() As Double
    Dim ElvVals() As Double

    ReDim LcPnts(PntLst.Count - 1)
    ReDim LtPnts(PntLst.Count - 1)
    ReDim ElvVals(PntLst.Count - 1)
    For I1 As Integer = 0 To PntLst.Count - 1
      ' IIf evaluates both branches and returns Object, which is why CDbl is needed.
      LcPnts(I1) = CDbl(IIf(Me.SrcCRS.IsLatLong, PntLst(I1).X * Proj4CSharp.Proj4CSharp.DEG_TO_RAD, PntLst(I1).X))
      LtPnts(I1) = CDbl(IIf(Me.SrcCRS.IsLatLong, PntLst(I1).Y * Proj4CSharp.Proj4CSharp.DEG_TO_RAD, PntLst(I1).Y))
    Next I1
    Me.SrcCRS.Transform(Me.TarCRS, PntLst.Count, 1, LcPnts, LtPnts, ElvVals)
    If Me.TarCRS.IsLatLong Then
      For I1 As Integer = 0 To PntLst.Count - 1
        LcPnts(I1) *= Proj4CSharp.Proj4CSharp.RAD_TO_DEG
        LtPnts(I1) *= Proj4CSharp.Proj4CSharp.RAD_TO_DEG
      Next I1
    End If
    For I1 As Integer = 0 To PntLst.Count - 1
      ' Each Z is scaled by ElvScl, and the projection's own height output in ElvVals is ignored.
      PntLst(I1) = New Point3d(LcPnts(I1), LtPnts(I1), PntLst(I1).Z * Me.ElvScl)
    Next I1
    Exit Sub
  End Sub

  ''' <summary>
  ''' Each entity is opened for write, skipping erased objects but opening those on locked layers,
  ''' so a transaction must be active. Entities without points are skipped, and only ids whose
  ''' SetPoints returned True are returned.
  ''' </summary>
  Public Function TransformObjects(ByVal OidLst As List(Of ObjectId)) As List(Of ObjectId)
    Dim R1 As New List(Of ObjectId)
    Dim Ent As Entity

    For Each Oid As ObjectId In OidLst
      Ent = CType(Oid.GetObject(OpenMode.ForWrite, False, True), Entity)
      Using Ent
        Dim PntLst As List(Of Point3d) = SupExtTransform.GetPoints(Ent.ObjectId)
        If PntLst.Count > 0 Then
          TransformList(PntLst)
          If SupExtTransform.SetPoints(Ent.ObjectId, PntLst, AvgScl) Then R1.Add(Oid)
        End If
      End Using
    Next Oid
    Return R1
  End Function

  ''' <summary>
  ''' A one-element list routes the point through TransformList.
  ''' </summary>
  Public Sub TransformPoint(ByRef TrnPnt As Point3d)
    Dim PntLst As New List(Of Point3d)
    PntLst.Add(TrnPnt)
    TransformList(PntLst)
    TrnPnt = PntLst(0)
    Exit Sub
  End Sub

  Public Sub TransformXYZ(ByRef HorVal As Double, ByRef VerVal As Double, ByRef ElvVal As Double)
    Dim LcPnts() As Double
    Dim LtPnts() As Double
    Dim ElvVals() As Double

    ReDim LcPnts(0)
    ReDim LtPnts(0)
    ReDim ElvVals(0)
    LcPnts(0) = HorVal
    LtPnts(0) = VerVal
    ElvVals(0) = 0.0
    LcPnts(0) = CDbl(IIf(Me.SrcCRS.IsLatLong, LcPnts(0) * Proj4CSharp.Proj4CSharp.DEG_TO_RAD, LcPnts(0)))
    LtPnts(0) = CDbl(IIf(Me.SrcCRS.IsLatLong, LtPnts(0) * Proj4CSharp.Proj4CSharp.DEG_TO_RAD, LtPnts(0)))
    Me.SrcCRS.Transform(Me.TarCRS, 1, 1, LcPnts, LtPnts, ElvVals)
    HorVal = CDbl(IIf(Me.TarCRS.IsLatLong, LcPnts(0) * Proj4CSharp.Proj4CSharp.RAD_TO_DEG, LcPnts(0)))
    VerVal = CDbl(IIf(Me.TarCRS.IsLatLong, LtPnts(0) * Proj4CSharp.Proj4CSharp.RAD_TO_DEG, LtPnts(0)))
    ' The elevation never goes through the projection; it is only scaled.
    ElvVal *= Me.ElvScl
    Exit Sub
  End Sub

  Private _TruPrj As Boolean = True

  Public Function UnitScale() As Double
    Return AvgScl
  End Function
#End Region

#Region " Private "

  Private SrcDet As Project.PrjDatRec = Nothing
  Private TarDet As Project.PrjDatRec = Nothing

  Private SrcCRS As Proj4CSharp.IProjection = Nothing
  Private TarCRS As Proj4CSharp.IProjection = Nothing

  ''' <summary>
  ''' Both scales default to 1.0 when the constructor skips its lookups.
  ''' </summary>
  Private ElvScl As Double = 1.0

  Private AvgScl As Double = 1.0
#End Region

End Class
