Imports System.Drawing
Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms

Imports DotNetSupp
Imports DotNetSupp.GenConvert
Imports DotNetSupp.GenDouble
Imports DotNetSupp.GenImage
Imports DotNetSupp.GenRegistry
Imports DotNetSupp.GenStrings
Imports DotNetSupp.GenSystem
Imports DotNetSupp.GenMath

Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Public Module ImgCmdUtils

    Public Sub GeoInsert()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        Dim AppName As String = "ImgGeoIns"
        Dim OpnFileDlg As New OpenFileDialog
        OpnFileDlg.Filter = "All Supported Formats|*.jpg;*.tif|Joint Photographic Experts Group (*.jpg)|*.jpg|Tagged Image File (*.tif)|*.tif"
        OpnFileDlg.Title = "Select Images"
        OpnFileDlg.Multiselect = True
        If OpnFileDlg.ShowDialog <> DialogResult.OK Then Exit Sub

        Dim SclOpt = New Autodesk.AutoCAD.EditorInput.PromptDoubleOptions(vbCrLf & "DS> Scale Factor ")
        ' The last scale used is stored in the registry and offered as the next default.
        SclOpt.DefaultValue = RegGetValue("MapWorks", AppName, "SclOpt", 1.0)
        Dim SclPmt = SupExtEditor.ActEdt().GetDouble(SclOpt)
        If SclPmt.Status <> PromptStatus.OK Then Exit Sub
        RegPutValue("MapWorks", AppName, "SclOpt", SclPmt.Value)

        Using ActTrn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            Dim ActBlt As BlockTable
            ActBlt = DirectCast(SupExtDatabase.ActDbs.BlockTableId.GetObject(OpenMode.ForWrite), BlockTable)
            Dim ActBtr As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)

            Dim CurDwg As String = Project.DwgCodeGet()

            SupExtEditor.ProgressInit(SupExtEditor.ActEdt(), "Processing: ", OpnFileDlg.FileNames.Length)
            For Each FilNam As String In OpnFileDlg.FileNames

                Dim ImgNfo As GenImage.ImageInfo = GetGeoInfo(FilNam)
                ' X holds longitude and Y latitude, matching easting and northing after
                ' projection.
                Dim ImgYxz As Point3d = New Point3d(ImgNfo.LngVal, ImgNfo.LatVal, ImgNfo.AltVal)

                ' Skipped only when longitude, latitude and altitude are all zero.
                If Not ImgYxz.Equals(Point3d.Origin) Then
                    Dim ImgLtd As Double
                    Dim ImgLsn As Point3d = Project.FromLatLon(ImgYxz, -1) 'Process against defined projection.
                    Dim ImgCnr As Point3d
                    Dim ImgPnt As Point3d

                    Dim ImgBtr As New BlockTableRecord
                    ' The "*U" name makes AutoCAD create an anonymous block, so each photo gets
                    ' its own definition without name clashes.
                    ImgBtr.Name = "*U"
                    ActBlt.Add(ImgBtr)
                    ActTrn.AddNewlyCreatedDBObject(ImgBtr, True)

                    Dim ImgDef As RasterImageDef = SupExtDatabase.ImageLoad(SupExtDatabase.ActDbs, FilNam)
                    Dim ImgRst As RasterImage = SupExtBlockRec.AddImage(ImgBtr, ImgDef, Point3d.Origin, 1.0)

                    ImgLtd = GenDouble.ToDegrees(ImgDef.Size.Angle)
                    If ImgNfo.CamOri > 1 Then
                        ' EXIF orientation 6 means the camera was turned 90 deg clockwise, so the
                        ' image is turned back counter-clockwise. Mirrored orientations (2, 4, 5,
                        ' 7) keep rotation zero.
                        Select Case ImgNfo.CamOri
                            Case 6 : ImgRst.Rotation = Deg2Rad(270)
                            Case 3 : ImgRst.Rotation = Deg2Rad(180)
                            Case 8 : ImgRst.Rotation = Deg2Rad(90)
                        End Select
                    End If

                    ImgPnt = ImgLsn
                    ' The dogleg end sits twice the scale factor away from the mapped point at
                    ' 135, so larger scales push the image further from its location.
                    ImgCnr = SupExtMath.PntPolar(ImgPnt, 135, MultiplyBy(SclPmt.Value, 2), Double.MinValue)
                    Dim ActMld As New MLeader
                    ActMld.SetDatabaseDefaults()

                    Dim LdrIdx As Integer = ActMld.AddLeader()
                    Dim LinIdx As Integer = ActMld.AddLeaderLine(LdrIdx)

                    ActMld.SetDogleg(LdrIdx, Vector3d.XAxis)
                    ActMld.SetTextAttachmentType(TextAttachmentType.AttachmentMiddle, LeaderDirectionType.LeftLeader)
                    ActMld.AddFirstVertex(LinIdx, ImgLsn) 'Base Point (Image Location)
                    ActMld.AddLastVertex(LinIdx, ImgCnr) 'Block Insertion Point (Dogleg End)
                    ActMld.ContentType = ContentType.BlockContent
                    ActMld.BlockContentId = ImgBtr.ObjectId 'Assign Image Block to MultiLeader

                    With ActMld
                        .BlockScale = New Scale3d(SclPmt.Value) 'Scale Factor - Insertion Scale
                        .LandingGap = SclPmt.Value
                        ActBtr.AppendEntity(ActMld)
                        ActTrn.AddNewlyCreatedDBObject(ActMld, True)
                    End With

                Else
                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> [" & Path.GetFileNameWithoutExtension(FilNam) & "] Ignored, Zero Lat/Long !!!", True)
                End If

                ' Bumped for skipped files too, so the count matches the number of selected files.
                SupExtEditor.ProgressBump(SupExtEditor.ActEdt())

            Next
            SupExtEditor.ProgressStop(SupExtEditor.ActEdt())
            ' One commit for all photos; an exception before it discards every leader added in
            ' this run.
            ActTrn.Commit()
        End Using

    End Sub

    Public Sub GpsUpdate()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Select GpsCamera Blocks ...")

        Dim SelFlt As Autodesk.AutoCAD.EditorInput.SelectionFilter
        Dim CstFlt(0) As Autodesk.AutoCAD.DatabaseServices.TypedValue
        ' Only block references are offered; BrfEnt is still type-checked below.
        CstFlt.SetValue(New Autodesk.AutoCAD.DatabaseServices.TypedValue(DxfCode.Start, "INSERT"), 0)
        SelFlt = New Autodesk.AutoCAD.EditorInput.SelectionFilter(CstFlt)

        Dim SelRes As Autodesk.AutoCAD.EditorInput.PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(SelFlt)
        If SelRes.Status <> PromptStatus.OK Then Exit Sub

        Dim UpdCnt As Integer = 0
        Using ActTrn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            Dim CurDwg As String = Project.DwgCodeGet()

            For Each DbsId As ObjectId In SelRes.Value.GetObjectIds
                Dim BrfEnt As Autodesk.AutoCAD.DatabaseServices.Entity
                BrfEnt = CType(ActTrn.GetObject(DbsId, OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.Entity)
                If TypeOf (BrfEnt) Is Autodesk.AutoCAD.DatabaseServices.BlockReference Then
                    Dim BrfIns As BlockReference = BrfEnt
                    If BrfIns.Hyperlinks.Count > 0 Then
                        Dim JpgFil As String = ""
                        ' No Exit For, so when several hyperlinks end in .JPG the last one wins.
                        ' Relative names resolve against the drawing's full path.
                        For Each HprRef As Autodesk.AutoCAD.DatabaseServices.HyperLink In BrfIns.Hyperlinks
                            If HprRef.Name.ToUpper.EndsWith(".JPG") Then
                                If HprRef.SubLocation = "" Then
                                    If Not GenSystem.IsRelativeName(HprRef.Name) Then
                                        JpgFil = HprRef.Name
                                    Else
                                        JpgFil = GetRelativeRev(SupExtEditor.DwgFull(SupExtEditor.ActEdt), HprRef.Name)
                                    End If
                                Else
                                    JpgFil = HprRef.SubLocation & HprRef.Name
                                End If
                            End If
                        Next
                        ' A missing file is looked up by file name alone on the search path.
                        If Not File.Exists(JpgFil) Then 'Alternate Search Path
                            Dim AltJpg As String = SupExtEditor.FindInPath(SupExtEditor.ActEdt, Path.GetFileName(JpgFil), True)
                            If IsValid(AltJpg) Then JpgFil = AltJpg
                        End If
                        If File.Exists(JpgFil) Then
                            Dim GeoOrg As Point3d = BrfIns.Position
                            Dim GeoLtl As Point3d = Project.ToLatLon(GeoOrg, False)
                            Dim CamAzm As Double = Math2Azimuth(BrfIns.Rotation)
                            ' Bitmap keeps its source file open while alive, so the photo is
                            ' loaded from a temporary copy, which leaves JpgFil free for
                            ' GpsImg.Save to overwrite. The copy name is fixed and gets
                            ' overwritten for each block.
                            Dim TmpFil As String = Path.GetTempPath() & "tempfile.jpg"
                            File.Copy(JpgFil, TmpFil, True)
                            Using GpsImg As New Bitmap(TmpFil)
                            PropItemPost(GpsImg, &H0, 1, 4, "2200")     'GPSVER
                            PropItemPost(GpsImg, &H12, 2, 7, "WGS-84")  'GPSMAPDATUM - WGS-84
                            PropItemPost(GpsImg, &H2, 5, 24, GeoLtl.Y.ToString)      'GPSLATITUDE
                            ' A value of exactly zero is written as S; likewise W for longitude.
                            PropItemPost(GpsImg, &H1, 2, 2, IIf(GeoLtl.Y > 0, "N", "S"))    'Lat.Dir.
                            PropItemPost(GpsImg, &H4, 5, 24, GeoLtl.X.ToString)     'GPSLONGITUDE
                            PropItemPost(GpsImg, &H3, 2, 2, IIf(GeoLtl.X > 0, "E", "W"))    'Lon.Dir.
                            PropItemPost(GpsImg, &H6, 5, 8, GeoLtl.Z.ToString)     'GPSALTITUDE
                            ' Altitude reference 0 means above sea level, 1 below; zero altitude
                            ' gets 1.
                            PropItemPost(GpsImg, &H5, 1, 1, IIf(GeoLtl.Z > 0, "0", "1"))     'Alt.Ref.
                            PropItemPost(GpsImg, &H11, 5, 8, CamAzm.ToString)     'GPSIMGDIRECTION
                            PropItemPost(GpsImg, &H18, 5, 8, CamAzm.ToString, False)     'GPSDESTBEARING
                            ' Called before Save, while JpgFil still holds the photo's previous
                            ' content.
                            BackupFile(JpgFil, True)
                            GpsImg.Save(JpgFil)
                            ' Disposing before File.Delete releases the bitmap's hold on the
                            ' temporary copy so it can be deleted.
                            End Using
                            File.Delete(TmpFil)
                            UpdCnt += 1
                        Else
                            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> (" & JpgFil & ") No File Found", True)
                        End If
                    End If
                End If
            Next
            ' Only files change in this loop; committing or aborting the transaction does not undo
            ' photo writes.
            ActTrn.Commit()
        End Using

        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Total of (" & UpdCnt.ToString & ") Images Updated.", True)

    End Sub

#Region "Procedures"
    ''' <summary>
    ''' Writes one EXIF tag; types other than 1, 2 and 5 are accepted but left unchanged.
    ''' </summary>
    Private Sub PropItemPost(ByRef PrcBmp As Bitmap,
                                ByVal PrpIdx As Integer,
                                ByVal PrpTyp As Integer,
                                ByVal PrpLen As Integer,
                                ByVal SetVal As String,
                                Optional ByVal AddAbs As Boolean = True)
        Dim Dly As Integer = Nothing
        Dim Dnr As Integer = Nothing

        'Get property item.
        Dim SetPrp As Imaging.PropertyItem
        Dim PrpExi As Boolean = False
        SetPrp = Nothing    'Optionaly clear and use default. 

        For Each ImgPrp In PrcBmp.PropertyItems
            If ImgPrp.Id = PrpIdx Then
                SetPrp = ImgPrp
                PrpExi = True
                Exit For
            End If
        Next

        ' With AddAbs False a missing tag is not created, so GPSDESTBEARING is only updated in
        ' photos that already have it.
        If (Not PrpExi) And AddAbs Then
            'Property item doesn't exist. Create it. 
            Dim CtorInfo As ConstructorInfo = GetType(Imaging.PropertyItem).GetConstructor(BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic, Nothing, New Type() {}, Nothing)
            ' PropertyItem has no public constructor, so the non-public parameterless one is
            ' invoked through reflection to make a tag the photo lacks.
            SetPrp = DirectCast(CtorInfo.Invoke(Nothing), Imaging.PropertyItem)
            SetPrp.Id = PrpIdx
            SetPrp.Type = PrpTyp
            SetPrp.Len = PrpLen
            'Next line is important as it is or will assign a value to PropertyItem.Len
            Dim BytPrp(SetPrp.Len - 1) As Byte
            SetPrp.Value = BytPrp
        End If

        If SetPrp Is Nothing Then Exit Sub

        Select Case SetPrp.Type

            Case 1
                Dim PrpVal As String = SetVal.Replace(".", "")
                Dim PrpByt(PrpVal.Length - 1) As Byte
                For Dly = 0 To PrpVal.Length - 1
                    ' Each character becomes a byte of its digit value, so "2200" is stored as
                    ' 2,2,0,0 and "1" as 1.
                    PrpByt(Dly) = PrpVal.Substring(Dly, 1)
                Next
                SetPrp.Value = PrpByt
                PrcBmp.SetPropertyItem(SetPrp)

            Case 2
                'ASCII-String
                SetPrp.Value = System.Text.Encoding.ASCII.GetBytes(SetVal & Chr(0))
                PrcBmp.SetPropertyItem(SetPrp)
            Case 7
                'UNDEFINED-String
            Case 5
                'Rational data type. The value is stored in two unsigned long integers, where the first is the numerator and the second os the divisor. Thus, 6 bytes represents degrees, 30 minutes and 30 seconds as 30/1, 30/1 and 30/1. 
                'RAIO DOUBLE
                'NUM double to rational fraction http://stackoverflow.com/questions/950319/convert-float-to-closest-fraction
                'Each pair provides a numerator and denominator
                'Thus, 6 bytes represents degrees, 30 minutes and 30 seconds as 30/1, 30/1 and 30/1. 

                Select Case PrpIdx
                    Case 2, 4, 7 'Latitude, Longitude, TimeStam
                        ' The sign is dropped here; the hemisphere goes in the separate N/S or E/W
                        ' reference tag. Example: 12.5075 gives 12 deg, 30 min, 27.00 sec, stored
                        ' as 12/1, 30/1, 2700/100.
                        Dim GeoVal As Double = Math.Abs(CDbl(SetVal))
                        Dim GeoAbs As Double = Math.Abs(GeoVal)
                        Dim GeoDeg As Double = Math.Truncate(GeoAbs)
                        GeoAbs = (GeoAbs - GeoDeg) * 60
                        Dim GeoMin As Double = Math.Truncate(GeoAbs)
                        GeoAbs = (GeoAbs - GeoMin) * 60
                        Dim GeoSec As Double = GeoAbs

                        Dim ValBuf(23) As Byte
                        Array.Copy(BitConverter.GetBytes(CInt32(GeoDeg)), 0, ValBuf, 0, 4)      'Degree Numerator
                        Array.Copy(BitConverter.GetBytes(CInt32(1)), 0, ValBuf, 4, 4)           'Degree Denominator
                        Array.Copy(BitConverter.GetBytes(CInt32(GeoMin)), 0, ValBuf, 8, 4)      'Minutes Numerator
                        Array.Copy(BitConverter.GetBytes(CInt32(1)), 0, ValBuf, 12, 4)           'Minutes Denominator
                        Array.Copy(BitConverter.GetBytes(CInt32(GeoSec * 100)), 0, ValBuf, 16, 4) 'Seconds Numerator
                        Array.Copy(BitConverter.GetBytes(CInt32(100)), 0, ValBuf, 20, 4)          'Seconds Denominator
                        SetPrp.Value = ValBuf

                        PrcBmp.SetPropertyItem(SetPrp)
                Case Else
                    ' Only a tag whose existing value is exactly 8 bytes (one rational) is written
                    ' here; other lengths are left untouched.
                    Dim OldLen As Integer = SetPrp.Value.Length
                    Select Case OldLen
                        Case 8
                            Dim ValBuf(7) As Byte
                            Dim SetDen, SetNum As Integer
                            If SetVal <> "NaN" Then
                                RationalEstimate(Val(SetVal), SetDen, SetNum)
                                Array.Copy(BitConverter.GetBytes(CInt32(SetDen)), 0, ValBuf, 0, 4)
                                Array.Copy(BitConverter.GetBytes(CInt32(SetNum)), 0, ValBuf, 4, 4)
                            End If
                            ' A "NaN" value leaves both parts zero, so the tag is not written.
                            If Not (SetDen = 0 Or SetNum = 0) Then
                                SetPrp.Value = ValBuf
                                PrcBmp.SetPropertyItem(SetPrp)
                            End If
                    End Select
            End Select
            Case 3
                'SHORT_INTEGER
            Case 4
                'LONG_INTEGER
            Case 9
                'SRATIONAL two signed integers
            Case 10
                'LONG_RATIONAL two longs
        End Select

    End Sub

    ''' <summary>
    ''' Returns the six world-file parameters in file order (X size, two rotation terms, Y size,
    ''' upper-left centre X and Y), or an empty list.
    ''' </summary>
    Private Function ReadWorldParms(ByVal ImgFil As String) As List(Of Double)
        Dim ImgPar As New List(Of Double)
        '****************************************************************************
        'Expecting *.tfw,*.jgw or .eml (*.jpg.eml) only for now. 
        'The TFW file format is defined in the ESRI Whitepaper (www.esri.com). It consists of 6 lines (ASCII file) in this order:
        'pixel sizes (x, y)
        'rotation or sheering (1, 2 - for North Up Images 1, 2 = 0)
        'upper-left-pixel-center (3, 4)
        '   Note: the upper-left-pixel-center value may be negative, if the image does not start exactly at Lon/Lat -180/180 or in UTM coordinates easting/northing.
        'The file extension is either *.tfw , *.jgw, where the 2nd and 3rd letters of the file extension are the first and last letter of the image format (i.e .. Jpeg - jgw, TIFF - tfw)

        'The taken approach is to replace the 2nd char with the third aka (*.jpg >>> (*.j.w)
        '****************************************************************************
        Dim WldParmExt As String = Path.GetExtension(ImgFil)
        Dim ImgFilNam As String = ImgFil.Replace(WldParmExt, "")

        'Before reading the image data you can lookup the world file in order to get the georeferencing information.
        'Do so by replacing the second character of the image file extension with a "w" and then looking for a case sensitive match. For example give the tiff the situation where the image format is GeoTIFF and the image is named sample.tif, the world file is named sample.tfw.
        'In a case where the actual image extension is sample.jpg then the word file extension will be sample.jgw
        Dim GeoRefExt As String = WldParmExt.Substring(0, 2) & WldParmExt.Substring(3, 1)
        Dim WldParmFil As String = ImgFil.Replace(WldParmExt, "") & GeoRefExt.ToLower & "w"
        If File.Exists(WldParmFil) Then
            Dim WldLin As New List(Of String)
            Dim WldTxt As String = File.ReadAllText(WldParmFil)
            If WldTxt.Contains(vbCrLf) Then
                ' Splitting CRLF text on CR leaves the LF at the start of later lines; only the
                ' first six lines are parsed.
                WldLin.AddRange(WldTxt.Split(vbCr))
            ElseIf WldTxt.Contains(vbLf) Then
                WldLin.AddRange(WldTxt.Split(vbLf))
            End If
            ' With fewer than six lines, or text holding no line break at all, the list is
            ' returned empty.
            If WldLin.Count >= 6 Then
                For TmpRes As Integer = 0 To 5
                    ImgPar.Add(GenStrings.ToDouble(WldLin(TmpRes)))
                Next
            End If
        Else
            Using ImgFstrm As New FileStream(ImgFil, FileMode.Open)
                Using ImgMap As Bitmap = System.Drawing.Image.FromStream(ImgFstrm)
                    For Each ImgPrp In ImgMap.PropertyItems
                        Select Case ImgPrp.Id
                            ' GeoTIFF tag 33922 is ModelTiepoint (I, J, K, X, Y, Z), so indices 3
                            ' and 4 are the model X and Y of the tie point.
                            Case 33922 ':'ModelTiePoint -  the 3D X, Y, and Z coordinates of a control point of the model space are stored next, followed by the X, Y, and Z coordinates of the control point of the raster space. Tiepoint values are stored in a list of real numbers, with three real numbers each - in the order
                                Dim TmpLst As List(Of Double) = ToDoubleList(ImgMap.GetPropertyItem(33922))

                                ' Tag 33550 is ModelPixelScale; offset 8 reads its second double,
                                ' the Y pixel size.
                                Dim LngDbl As Double = 0 + GenImage.ToDouble(ImgMap.GetPropertyItem(33550), 0)  'Raster Size X Dimension in Decimal Degrees
                                ' Negated because raster rows run downward while northing
                                ' increases upward, as in a world file's fourth line.
                                Dim LatDbl As Double = 0 - GenImage.ToDouble(ImgMap.GetPropertyItem(33550), 8) 'Raster Size Y Dimension in Decimal Degrees
                                Dim RasLng As Double = TmpLst(3) 'Upper Left X Raster
                                Dim RasLat As Double = TmpLst(4) 'Upper Left Y Raster
                                ImgPar.Add(LngDbl) 'IndWld Parm 1
                                ImgPar.Add(0) '           'IndWld Parm 2
                                ImgPar.Add(0) '           'IndWld Parm 3
                                ImgPar.Add(LatDbl) 'IndWld Parm 4
                                ' Half a pixel is added to turn the tie point at the pixel's
                                ' corner into the pixel centre a world file expects.
                                ImgPar.Add(RasLng + MultiplyBy(LngDbl, 0.5))
                                ImgPar.Add(RasLat + MultiplyBy(LatDbl, 0.5))
                                ' Only the first tiepoint tag is used; an image without one yields
                                ' an empty list.
                                Exit For
                        End Select
                    Next

                    ImgFstrm.Close()
                End Using
            End Using

        End If

        Return ImgPar
    End Function


#End Region

End Module
