#Region "Imports"
Imports System.Reflection.Assembly
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Windows
Imports DotNetSupp
Imports SupportExt
#End Region 'Imports

Public Class NetConvGeom
#Region "Class Members Declarations"
    ''' <summary>
    ''' Used both as the registry subkey and as the help topic key.
    ''' </summary>
    Private ObjKey As String = "NetCnvObj"
    Private OidLst As New List(Of ObjectId)
    Private NetDic As New Dictionary(Of String, ObjectId)
    Private DatDic As New Dictionary(Of ObjectId, Dictionary(Of String, String))
    Private StyDic As New Dictionary(Of String, ObjectId)
#End Region 'Class Members Declarations

#Region "Object Event Handlers"
    Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click
        Dim ErrBol As Boolean = False
        If OidLst.Count = 0 Then
            MsgBox("No Polylines Selected")
            ErrBol = True
        End If
        If ErrBol = False Then
            Dim ObjInd As Integer = 0
            ProgressInit(ActEdt, "Processing: ", OidLst.Count)
            Dim NewLst As New List(Of Point3d)
            Dim SegLst As New List(Of Segment)
            Dim OldLst As New List(Of ObjectId)
            Dim IndLst As New Dictionary(Of Integer, ObjectId)
            ' Network creation and the optional erase share one transaction. An exception before
            ' Commit leaves both undone when the transaction is disposed.
            Using T As Transaction = ActDbs.TransactionManager.StartTransaction
                Dim CurSpc As ObjectId : CurSpc = ActDbs.CurrentSpaceId
                Dim oBTR As BlockTableRecord : oBTR = CurSpc.GetObject(OpenMode.ForWrite)
                For Each Oid As ObjectId In OidLst
                    Select Case Oid.ObjectClass.DxfName
                        Case "LWPOLYLINE"
                            Dim LWP As Polyline : LWP = Oid.GetObject(OpenMode.ForRead)
                            For Inc As Integer = 0 To LWP.NumberOfVertices - 1
                                Dim P2D As Point2d : P2D = LWP.GetPoint2dAt(Inc)
                                Call SupExtPoint3d.CheckAdd(NewLst, P2D.To3D())
                            Next
                            ' ObjInd advances for every selected object, so IndLst keys and
                            ' Seg.BegInd are positions in OidLst. Seg.BegInd holds the object
                            ' index and Seg.EndInd holds the vertex index.
                            Call IndLst.Add(ObjInd, LWP.ObjectId)
                            ' A polyline with n vertices gives n-1 pipes. The Closed flag is not
                            ' read.
                            For Inc As Integer = 0 To LWP.NumberOfVertices - 2
                                Dim BegPnt As Point3d : BegPnt = LWP.GetPoint3dAt(Inc + 0)
                                Dim EndPnt As Point3d : EndPnt = LWP.GetPoint3dAt(Inc + 1)
                                Dim Seg As Segment : Seg = New Segment(BegPnt, EndPnt)
                                Seg.BegInd = ObjInd
                                Seg.EndInd = Inc
                                SegLst.Add(Seg)
                            Next
                    End Select
                    ProgressBump(ActEdt)
                    OldLst.Add(Oid)
                    ObjInd += 1
                Next
                ' Segments later find their endpoint in this elevated list by XY, so the
                ' polyline's own Z is replaced by the surface value.
                NewLst.Sort(AddressOf Point3dByXY)
                Call Surfaces.ElevatePoints(NewLst, SurLst.Text)
                Dim NetStr As New Dictionary(Of String, NetStructure)
                Dim NetPip As New Dictionary(Of String, NetPipe)
                Dim StyOid As ObjectId = ObjectId.Null
                If StyDic.ContainsKey(StyLst.Text) Then
                    StyOid = StyDic.Item(StyLst.Text)
                End If
                For Each Seg As Segment In SegLst
                    'Coordinate
                    Seg.BegPnt = NewLst.Item(SupExtPoint3d.IndexOf(NewLst, Seg.BegPnt.To2D))
                    Seg.EndPnt = NewLst.Item(SupExtPoint3d.IndexOf(NewLst, Seg.EndPnt.To2D))
                    'Depth
                    Dim CurDic As Dictionary(Of String, String) : CurDic = DatDic.Item(IndLst.Item(Seg.BegInd))
                    ' The default box is used when the field is absent or its value is not valid.
                    Dim BegDep As Double : BegDep = GenStrings.ToDouble(DepDef.Text)
                    If CurDic.ContainsKey(DepLst.Text) Then
                        If GenStrings.IsValid(CurDic.Item(DepLst.Text)) Then
                            BegDep = GenStrings.ToDouble(CurDic.Item(DepLst.Text))
                        End If
                    End If
                    'Size
                    Dim BegSiz As Double : BegSiz = GenStrings.ToDouble(SizDef.Text)
                    If CurDic.ContainsKey(SizLst.Text) Then
                        If GenStrings.IsValid(CurDic.Item(SizLst.Text)) Then
                            BegSiz = GenStrings.ToDouble(CurDic.Item(SizLst.Text))
                        End If
                    End If
                    'Units
                    Dim UniCon As Double = 1.0
                    ' Same test as at load, where 6 shows the m and mm labels. Size is typed in mm
                    ' or in, depth in m or ft.
                    If Project.SystemDetails("").UniVal = SupExtUnits.UnitEnum.Meter Then
                        UniCon = 0.001 'M to MM
                    Else
                        UniCon = 1 / 12 'Ft to In
                    End If
                    Dim NewPip As New NetPipe
                    ' The name is the source object plus the start vertex index. Dictionary Add
                    ' throws if two segments produce the same name.
                    NewPip.PipNam = AsString(IndLst.Item(Seg.BegInd)) & "-" & Seg.EndInd.ToString
                    NewPip.BegPnt = Seg.BegPnt.To2D
                    ' Pipe invert is the surface Z less the depth less half the pipe size, with
                    ' size converted to drawing units. In imperial, Z 100.00, depth 3.00 and size
                    ' 4.00 in give 100 - 3 - (4 × 1/12 × 0.5) = 96.833 ft.
                    NewPip.BegElv = Seg.BegPnt.Z - BegDep - (BegSiz * UniCon * 0.5)
                    NewPip.EndPnt = Seg.EndPnt.To2D
                    ' The end uses the start object's depth and size as well, so each pipe runs
                    ' parallel to the surface between its two vertices.
                    NewPip.EndElv = Seg.EndPnt.Z - BegDep - (BegSiz * UniCon * 0.5)
                    NewPip.PipMat = ""
                    NewPip.PipSiz = BegSiz
                    NetPip.Add(NewPip.PipNam, NewPip)
                Next
                Dim NetOid As ObjectId
                NetOid = ComPipes.NetworkCreate(NetLst.Text, NetStr, NetPip, ObjectId.Null, StyOid)
                ' Source lines are erased only after the network has been built from their
                ' geometry.
                If DelSrc.Checked Then
                    Call SupExtDatabase.ObjectErase(ActDbs, OldLst)
                End If
                Call T.Commit()
            End Using
            ProgressStop(ActEdt)
            Call Me.Close()
        End If
    End Sub

    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Call Me.Close()
    End Sub

    ''' <summary>
    ''' Runs on every close, Cancel included, so typed defaults are kept even when nothing is
    ''' converted.
    ''' </summary>
    Private Sub MainForm_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Call GenRegistry.RegPutValue("MapWorks", ObjKey, "DepDef", DepDef.Text)
        Call GenRegistry.RegPutValue("MapWorks", ObjKey, "SizDef", SizDef.Text)
        Call GenRegistry.RegPutValue("MapWorks", ObjKey, "DelSrc", DelSrc.Checked)
    End Sub

    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        If DarkTheme(ActEdt) = True Then GenForms.SetDark(Me, AppSupport.AppUseBlu)
        If System.Diagnostics.Debugger.IsAttached = False Then Me.Text = "MapWorks " & Me.Text
        ' "3.00" and "4.00" apply only when no registry value exists yet.
        DepDef.Text = CStr(GenRegistry.RegGetValue("MapWorks", ObjKey, "DepDef", "3.00"))
        SizDef.Text = CStr(GenRegistry.RegGetValue("MapWorks", ObjKey, "SizDef", "4.00"))
        DelSrc.Checked = CBool(GenRegistry.RegGetValue("MapWorks", ObjKey, "DelSrc", False))
        If Project.SystemDetails("").UniVal = SupExtUnits.UnitEnum.Meter Then
            DepUni.Text = "m"
            SizUni.Text = "mm"
        Else
            DepUni.Text = "ft"
            SizUni.Text = "in"
        End If
        Using T As Transaction = ActDbs.TransactionManager.StartTransaction
            Call SurLst.Items.AddRange(SupExtDictionary.KeyArray(Surfaces.GetNameDict))
            If SurLst.Items.Count > 0 Then
                SurLst.SelectedIndex = 0
            Else
                Accept.Enabled = False
            End If
            NetDic = ComPipes.NetworkDictionary
            For Each KVP As KeyValuePair(Of String, ObjectId) In NetDic
                Call NetLst.Items.Add(KVP.Key)
            Next
            ' A date-time key gives each run a fresh network name. The user can still type one or
            ' pick an existing network.
            NetLst.Text = GenDateTime.DateTimeKey(Nothing)
            StyDic = ComPipes.NetworkStyles(0)
            For Each KVP As KeyValuePair(Of String, ObjectId) In StyDic
                Call StyLst.Items.Add(KVP.Key)
            Next
            ' If no "Standard" style exists, the text stays empty and Accept passes a null style
            ' id.
            If StyDic.ContainsKey("Standard") Then StyLst.Text = "Standard"
            Call T.Commit()
        End Using
    End Sub

    Private Sub SelObj_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelObj.Click
        ' The form is hidden so the drawing can be picked. FormShow runs even when selection is
        ' cancelled.
        FormHide(ActEdt, Me, False)
        Dim TypLst As New List(Of TypedValue)
        TypLst.Add(New TypedValue(DxfCode.Start, "LWPOLYLINE"))
        Dim EntFlt As New SelectionFilter(TypLst.ToArray())
        Dim PrmRes As PromptSelectionResult = ActEdt.GetSelection(EntFlt)
        If PrmRes.Status = PromptStatus.OK Then
            OidLst = New List(Of ObjectId)(PrmRes.Value.GetObjectIds())
            Dim DatBeg As Date : DatBeg = Now : Dim FldLst As New List(Of String)
            Dim DepFld As String = "" : Dim SizFld As String = ""
            EchoString(ActEdt, "DS> Determining Data Fields ... ", False)
            ' Lets the echoed prompt appear before the loop runs.
            GenSystem.DoEvents()
            Using T As Transaction = ActDbs.TransactionManager.StartTransaction
                For Each Oid As ObjectId In OidLst
                    Dim CurDic As New Dictionary(Of String, String)
                    DatDic.Item(Oid) = CurDic
                Next
                Call T.Commit()
            End Using
            If FldLst.Count > 0 Then
                Call DepLst.Items.AddRange(FldLst.ToArray)
                Call SizLst.Items.AddRange(FldLst.ToArray)
                If GenStrings.IsValid(DepFld) Then DepLst.Text = DepFld
                If GenStrings.IsValid(SizFld) Then SizLst.Text = SizFld
            Else
                DepLst.Enabled = False
                SizLst.Enabled = False
            End If
            EchoString(ActEdt, "DS> Determining Data Fields ... " & Now.Subtract(DatBeg).TotalSeconds.ToString("0.0000 Seconds"), True)
            GenSystem.DoEvents()
            ResStr.Text = "(" & OidLst.Count.ToString & ") Objects"
            Accept.Enabled = True
        End If
        FormShow(ActEdt, Me, False)
    End Sub

    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub
#End Region 'Object Event Handlers
End Class
