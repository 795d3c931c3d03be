' Stand-in for the outside library Proj4CSharp: proj4 (or WKT) strings become ProjNET coordinate systems.
Imports System.Globalization
Imports System.Text
Imports ProjNet.CoordinateSystems
Imports ProjNet.CoordinateSystems.Transformations
Imports ProjNet.IO.CoordinateSystems

Namespace Proj4CSharp

  ''' <summary>
  ''' One coordinate system. Transform works as pj_transform does: geographic coordinates in
  ''' radians, projected ones in the system's own linear unit, point I at index I * PointOffset.
  ''' </summary>
  Public Interface IProjection
    ReadOnly Property IsLatLong As Boolean
    Function Transform(ByVal Target As IProjection, ByVal PointCount As Long, ByVal PointOffset As Integer,
                       ByVal X() As Double, ByVal Y() As Double, ByVal Z() As Double) As Integer
  End Interface

  Public Class Proj4CSharp

    Public Const DEG_TO_RAD As Double = 0.0174532925199432958
    Public Const RAD_TO_DEG As Double = 57.295779513082321

    ''' <summary>Makes the system a proj4 string ("+proj=utm +zone=15 ...") or a WKT string names.</summary>
    Public Shared Function ProjectionFactory(ByVal Definition As String) As IProjection
      Return New ProjNetProjection(Definition)
    End Function

  End Class

  Friend Class ProjNetProjection
    Implements IProjection

    Friend ReadOnly Crs As CoordinateSystem
    Private ReadOnly _IsLatLong As Boolean

    Friend Sub New(ByVal Definition As String)
      If Definition Is Nothing OrElse Definition.Trim.Length = 0 Then Throw New ArgumentException("Empty projection definition")
      Dim Wkt As String = Definition.Trim
      If Not Wkt.StartsWith("+") AndAlso Not Wkt.Contains("+proj=") Then
        ' Already WKT.
      Else
        Wkt = Proj4ToWkt(Wkt)
      End If
      Crs = CType(CoordinateSystemWktReader.Parse(Wkt), CoordinateSystem)
      _IsLatLong = TypeOf Crs Is GeographicCoordinateSystem
    End Sub

    Public ReadOnly Property IsLatLong As Boolean Implements IProjection.IsLatLong
      Get
        Return _IsLatLong
      End Get
    End Property

    Public Function Transform(ByVal Target As IProjection, ByVal PointCount As Long, ByVal PointOffset As Integer,
                              ByVal X() As Double, ByVal Y() As Double, ByVal Z() As Double) As Integer Implements IProjection.Transform
      Dim Tar As ProjNetProjection = CType(Target, ProjNetProjection)
      Dim Mth As MathTransform = New CoordinateTransformationFactory().CreateFromCoordinateSystems(Crs, Tar.Crs).MathTransform
      If PointOffset < 1 Then PointOffset = 1
      For I As Long = 0 To PointCount - 1
        Dim Idx As Long = I * PointOffset
        Dim Xv As Double = X(Idx), Yv As Double = Y(Idx)
        Dim Zv As Double = If(Z IsNot Nothing AndAlso Idx < Z.Length, Z(Idx), 0.0)
        ' ProjNET takes and gives geographic coordinates in degrees.
        If _IsLatLong Then Xv *= Proj4CSharp.RAD_TO_DEG : Yv *= Proj4CSharp.RAD_TO_DEG
        Dim Res() As Double = Mth.Transform(New Double() {Xv, Yv, Zv})
        Xv = Res(0) : Yv = Res(1) : If Res.Length > 2 Then Zv = Res(2)
        If Tar.IsLatLong Then Xv *= Proj4CSharp.DEG_TO_RAD : Yv *= Proj4CSharp.DEG_TO_RAD
        X(Idx) = Xv : Y(Idx) = Yv
        If Z IsNot Nothing AndAlso Idx < Z.Length Then Z(Idx) = Zv
      Next
      ' 0 is always returned. Where ProjNET cannot convert a point it throws instead, unlike
      ' pj_transform, which reports failure through a nonzero return code.
      Return 0
    End Function

#Region " proj4 to WKT "

    ' Ellipsoids by proj4 name: semi-major axis and inverse flattening (0 for a sphere).
    Private Shared ReadOnly Ellipsoids As New Dictionary(Of String, Double()) From {
      {"WGS84", {6378137.0, 298.257223563}}, {"GRS80", {6378137.0, 298.257222101}},
      {"WGS72", {6378135.0, 298.26}}, {"GRS67", {6378160.0, 298.247167427}},
      {"clrk66", {6378206.4, 294.978698214}}, {"clrk80", {6378249.145, 293.4663}},
      {"intl", {6378388.0, 297.0}}, {"bessel", {6377397.155, 299.1528128}},
      {"airy", {6377563.396, 299.3249646}}, {"mod_airy", {6377340.189, 299.3249646}},
      {"krass", {6378245.0, 298.3}}, {"aust_SA", {6378160.0, 298.25}},
      {"helmert", {6378200.0, 298.3}}, {"evrst30", {6377276.345, 300.8017}},
      {"sphere", {6370997.0, 0.0}}}

    ' Datums by proj4 name: ellipsoid and shift to WGS 84 (NAD27's grid shift is taken as its
    ' mean three-parameter shift, since ProjNET applies no grids).
    Private Shared ReadOnly Datums As New Dictionary(Of String, String()) From {
      {"WGS84", {"WGS84", "0,0,0,0,0,0,0"}}, {"NAD83", {"GRS80", "0,0,0,0,0,0,0"}},
      {"NAD27", {"clrk66", "-8,160,176,0,0,0,0"}}, {"GGRS87", {"GRS80", "-199.87,74.79,246.62,0,0,0,0"}},
      {"potsdam", {"bessel", "598.1,73.7,418.2,0.202,0.045,-2.455,6.7"}},
      {"OSGB36", {"airy", "446.448,-125.157,542.06,0.15,0.247,0.842,-20.489"}}}

    ' Linear units by proj4 name: metres per unit and the WKT name.
    Private Shared ReadOnly Units As New Dictionary(Of String, Object()) From {
      {"m", {1.0, "metre"}}, {"km", {1000.0, "kilometre"}}, {"ft", {0.3048, "foot"}},
      {"us-ft", {1200.0 / 3937.0, "US survey foot"}}, {"yd", {0.9144, "yard"}},
      {"us-yd", {3600.0 / 3937.0, "US survey yard"}}, {"mi", {1609.344, "mile"}},
      {"us-mi", {6336000.0 / 3937.0, "US survey mile"}}, {"in", {0.0254, "inch"}}}

    Private Shared Function N(ByVal Val As Double) As String
      Return Val.ToString("R", CultureInfo.InvariantCulture)
    End Function

    Friend Shared Function Proj4ToWkt(ByVal Definition As String) As String
      Dim Par As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
      For Each Tok As String In Definition.Split({" "c, vbTab, vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries)
        Dim Key As String = Tok.TrimStart("+"c)
        Dim Val As String = ""
        Dim Eq As Integer = Key.IndexOf("="c)
        If Eq >= 0 Then Val = Key.Substring(Eq + 1) : Key = Key.Substring(0, Eq)
        Par(Key) = Val
      Next
      Dim Num = Function(Key As String, Def As Double) As Double
                  ' Values must be plain invariant-culture decimals, so an angle in proj4's
                  ' degree-minute-second form such as 2d20'14.025"E makes Double.Parse throw here,
                  ' although proj4 accepts it.
                  If Par.ContainsKey(Key) AndAlso Par(Key).Length > 0 Then Return Double.Parse(Par(Key), CultureInfo.InvariantCulture)
                  Return Def
                End Function

      ' Datum and ellipsoid.
      Dim EllNam As String = "WGS84", ToWgs As String = Nothing, DatNam As String = "unknown"
      If Par.ContainsKey("datum") Then
        Dim Key As String = Datums.Keys.FirstOrDefault(Function(K) K.Equals(Par("datum"), StringComparison.OrdinalIgnoreCase))
        If Key Is Nothing Then Throw New ArgumentException("Unknown datum: " & Par("datum"))
        EllNam = Datums(Key)(0) : ToWgs = Datums(Key)(1) : DatNam = Key
      End If
      If Par.ContainsKey("ellps") Then EllNam = Par("ellps")
      Dim Axis As Double, InvFlt As Double
      If Par.ContainsKey("a") OrElse Par.ContainsKey("R") Then
        Axis = If(Par.ContainsKey("R"), Num("R", 0), Num("a", 0))
        ' With +R, proj4 always makes a sphere, but here an +rf or +f given beside +R still sets a
        ' flattening.
        If Par.ContainsKey("rf") Then
          InvFlt = Num("rf", 0)
        ElseIf Par.ContainsKey("b") AndAlso Not Par.ContainsKey("R") Then
          Dim B As Double = Num("b", Axis)
          InvFlt = If(B = Axis, 0.0, Axis / (Axis - B))
        ElseIf Par.ContainsKey("f") Then
          InvFlt = 1.0 / Num("f", 0)
        End If
      Else
        Dim Key As String = Ellipsoids.Keys.FirstOrDefault(Function(K) K.Equals(EllNam, StringComparison.OrdinalIgnoreCase))
        If Key Is Nothing Then Throw New ArgumentException("Unknown ellipsoid: " & EllNam)
        Axis = Ellipsoids(Key)(0) : InvFlt = Ellipsoids(Key)(1)
      End If
      If Par.ContainsKey("towgs84") Then
        Dim Parts As List(Of String) = Par("towgs84").Split(","c).ToList
        Do While Parts.Count < 7 : Parts.Add("0") : Loop
        ToWgs = String.Join(",", Parts)
      End If
      If ToWgs Is Nothing AndAlso EllNam.Equals("WGS84", StringComparison.OrdinalIgnoreCase) Then ToWgs = "0,0,0,0,0,0,0"

      Dim Pm As Double = 0
      If Par.ContainsKey("pm") Then
        If Not Double.TryParse(Par("pm"), NumberStyles.Float, CultureInfo.InvariantCulture, Pm) Then
          ' Only these three names are known here. proj4 also knows others, such as lisbon,
          ' madrid, rome and oslo, and accepts degree-minute-second values, which fail the
          ' TryParse above and throw.
          Select Case Par("pm").ToLower
            Case "paris" : Pm = 2.33722917
            Case "ferro" : Pm = -17.666666666667
            Case "greenwich" : Pm = 0
            Case Else : Throw New ArgumentException("Unknown prime meridian: " & Par("pm"))
          End Select
        End If
      End If

      Dim Geo As New StringBuilder
      Geo.Append("GEOGCS[""GCS " & DatNam & """,DATUM[""D_" & DatNam & """,SPHEROID[""" & EllNam & """," & N(Axis) & "," & N(InvFlt) & "]")
      If ToWgs IsNot Nothing Then Geo.Append(",TOWGS84[" & ToWgs & "]")
      Geo.Append("],PRIMEM[""pm""," & N(Pm) & "],UNIT[""degree"",0.0174532925199433]")
      Geo.Append(",AXIS[""Lon"",EAST],AXIS[""Lat"",NORTH]]")

      Dim PrjNam As String = If(Par.ContainsKey("proj"), Par("proj").ToLower, "")
      If PrjNam = "longlat" OrElse PrjNam = "latlong" OrElse PrjNam = "lonlat" OrElse PrjNam = "latlon" Then Return Geo.ToString

      ' Linear unit; proj4's false easting and northing are in metres, WKT's in the unit.
      Dim ToMet As Double = 1.0, UniNam As String = "metre"
      If Par.ContainsKey("units") Then
        If Not Units.ContainsKey(Par("units")) Then Throw New ArgumentException("Unknown units: " & Par("units"))
        ToMet = CDbl(Units(Par("units"))(0)) : UniNam = CStr(Units(Par("units"))(1))
      End If
      If Par.ContainsKey("to_meter") Then ToMet = Num("to_meter", 1.0) : UniNam = "unit"

      Dim Method As String
      Dim Prm As New List(Of KeyValuePair(Of String, Double))
      Dim Add = Sub(Nam As String, Val As Double) Prm.Add(New KeyValuePair(Of String, Double)(Nam, Val))
      Dim Scale As Double = Num("k_0", Num("k", 1.0))
      Select Case PrjNam
        Case "utm"
          Dim Zone As Integer = CInt(Num("zone", 0))
          If Zone < 1 OrElse Zone > 60 Then Throw New ArgumentException("UTM zone missing or out of range")
          Method = "Transverse_Mercator"
          Add("latitude_of_origin", 0) : Add("central_meridian", Zone * 6 - 183) : Add("scale_factor", 0.9996)
          Add("false_easting", 500000.0 / ToMet) : Add("false_northing", If(Par.ContainsKey("south"), 10000000.0 / ToMet, 0))
        Case "tmerc"
          Method = "Transverse_Mercator"
          Add("latitude_of_origin", Num("lat_0", 0)) : Add("central_meridian", Num("lon_0", 0)) : Add("scale_factor", Scale)
        Case "lcc"
          Method = "Lambert_Conformal_Conic_2SP"
          Dim Lat1 As Double = Num("lat_1", 0)
          Add("standard_parallel_1", Lat1) : Add("standard_parallel_2", Num("lat_2", Lat1))
          Add("latitude_of_origin", Num("lat_0", Lat1)) : Add("central_meridian", Num("lon_0", 0))
        Case "aea"
          Method = "Albers_Conic_Equal_Area"
          Add("standard_parallel_1", Num("lat_1", 0)) : Add("standard_parallel_2", Num("lat_2", 0))
          Add("latitude_of_center", Num("lat_0", 0)) : Add("longitude_of_center", Num("lon_0", 0))
        Case "merc"
          If Par.ContainsKey("lat_ts") Then
            Method = "Mercator_2SP" : Add("standard_parallel_1", Num("lat_ts", 0))
          Else
            Method = "Mercator_1SP" : Add("scale_factor", Scale)
          End If
          Add("latitude_of_origin", 0) : Add("central_meridian", Num("lon_0", 0))
        Case "sterea"
          Method = "Oblique_Stereographic"
          Add("latitude_of_origin", Num("lat_0", 0)) : Add("central_meridian", Num("lon_0", 0)) : Add("scale_factor", Scale)
        Case "cass"
          Method = "Cassini_Soldner"
          Add("latitude_of_origin", Num("lat_0", 0)) : Add("central_meridian", Num("lon_0", 0))
        Case "poly"
          Method = "Polyconic"
          Add("latitude_of_origin", Num("lat_0", 0)) : Add("central_meridian", Num("lon_0", 0))
        Case "laea"
          Method = "Lambert_Azimuthal_Equal_Area"
          Add("latitude_of_center", Num("lat_0", 0)) : Add("longitude_of_center", Num("lon_0", 0))
        Case "omerc"
          Method = "Hotine_Oblique_Mercator"
          Add("latitude_of_center", Num("lat_0", 0)) : Add("longitude_of_center", Num("lonc", Num("lon_0", 0)))
          Add("azimuth", Num("alpha", 0)) : Add("rectified_grid_angle", Num("gamma", Num("alpha", 0))) : Add("scale_factor", Scale)
        Case "krovak"
          Method = "Krovak"
          Add("latitude_of_center", Num("lat_0", 49.5)) : Add("longitude_of_center", Num("lon_0", 24.8333333333333))
          Add("azimuth", Num("alpha", 30.2881397527778)) : Add("pseudo_standard_parallel_1", 78.5) : Add("scale_factor", Num("k", 0.9999))
        ' Any other projection throws, though proj4 itself supports many more, such as stere, eqc
        ' and robin.
        Case Else
          Throw New ArgumentException("Projection not supported: " & PrjNam)
      End Select
      If PrjNam <> "utm" Then
        Add("false_easting", Num("x_0", 0) / ToMet) : Add("false_northing", Num("y_0", 0) / ToMet)
      End If

      Dim Wkt As New StringBuilder
      Wkt.Append("PROJCS[""" & PrjNam & """," & Geo.ToString & ",PROJECTION[""" & Method & """]")
      For Each Kvp In Prm
        Wkt.Append(",PARAMETER[""" & Kvp.Key & """," & N(Kvp.Value) & "]")
      Next
      Wkt.Append(",UNIT[""" & UniNam & """," & N(ToMet) & "],AXIS[""X"",EAST],AXIS[""Y"",NORTH]]")
      Return Wkt.ToString
    End Function

#End Region

  End Class

End Namespace
