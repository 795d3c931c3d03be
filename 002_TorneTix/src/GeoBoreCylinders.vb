' Presents a dialog listing the borehole block references found in the drawing and, on Accept,
' draws one stacked object per stratum for each selected borehole. Each object is either a circle
' extruded by its thickness or a solid cylinder. Load fills WrkDic and the list, which Accept and
' the drawing-selection handler then rely on. Layer and colour come from the strata table by
' matching each stratum's code, and each borehole's objects are put in an anonymous group named
' after it. Dialog settings are saved to the registry on closing and read back on load.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports DotNetSupp
Public Class GeoBoreCylinders
    ''' <summary>
    ''' Serves as the registry subkey for saved settings and as the help topic key.
    ''' </summary>
    Private ObjKey As String = "GeoBorCyl"
    ''' <summary>
    ''' Maps borehole name to its block reference; filled in Load, and Accept looks up the list text
    ''' here, so list entries must match these keys exactly.
    ''' </summary>
    Private WrkDic As Generic.Dictionary(Of String, Autodesk.AutoCAD.DatabaseServices.ObjectId)

    Private Sub Accept_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Accept.Click
        If Me.CorLst.SelectedItems.Count > 0 Then 'Make Sure that We Have Something to Do
            ' Parses the radius once and keeps the number in Tag, so later CDbl(Tag) calls read it
            ' directly, e.g. "25.0" becomes 25.
            Me.DrwRad.Tag = GenStrings.ToDouble(Me.DrwRad.Text)             'Convert String to Value

            'Get Strata Information for Code
            Dim StrTab As DataTable = GeoBoreSupport.StrataTableGet(MapDefault.GeoCstFil)

            'Initialize the Progress Bar
            SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Processing: ", Me.CorLst.SelectedItems.Count)

            Dim CurBlk As BlockReference
            Dim CurDic As Generic.Dictionary(Of String, String)
            Dim FlgNam As String

            ' One transaction covers every borehole; disposing it without Commit aborts, so an
            ' exception part way leaves nothing drawn.
            Using CurTrn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                Dim CurBlt As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)

                For I As Integer = 0 To CorLst.Items.Count - 1
                    If Me.CorLst.GetSelected(I) Then
                        Dim ObjIds As New Generic.List(Of ObjectId)

                        'Boreholes Checking
                        FlgNam = CStr(Me.CorLst.Items(I))
                        Dim BltRef As ObjectId = WrkDic(FlgNam)

                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Processing Borehole [" & FlgNam & "]" & StrDup(10, " "), False)

                        CurBlk = BltRef.GetObject(OpenMode.ForRead)
                        Dim CurXdt As ResultBuffer = CurBlk.GetXDataForApplication(GeoBoreSupport.GeoDatNam)

                        CurDic = GeoBoreSupport.GetBoreHead(WrkDic(FlgNam))      'Get Boreholes Data from Xml
                        Dim BorDat As DataTable = GeoBoreSupport.GetBoreData(WrkDic(FlgNam))      'Get Boreholes Data from Xml
                        ' Strata are stacked downward from the insertion point's elevation.
                        Dim CurTop As Double = CurBlk.Position.Z                'Current Top
                        ' Rows are taken in table order as top to bottom: with a top of 100 and
                        ' thicknesses 2 then 3, the first stratum spans 100 to 98 and the second
                        ' 98 to 95.
                        For K As Integer = 0 To BorDat.Rows.Count - 1
                            Dim CurCod As String = CStr(BorDat.Rows(K).Item("Code"))
                            Dim CurThk As String = CStr(BorDat.Rows(K).Item("Thick"))
                            Dim CurZed As Double = GenStrings.ToDouble(CurThk)  'Just To Make Sure We Have a Metric
                            Dim CurEnt As Entity = Nothing: Dim CurCyl As Solid3d

                            ' The radio choice picks an extruded circle or a true solid.
                            If (Me.DrwCir.Checked) Then
                                'Draw Circle with Thickness
                                Dim CurPnt As New Point3d(CurBlk.Position.X, CurBlk.Position.Y, CurTop - CurZed)
                                ' The circle is created at the insertion point, then its centre is
                                ' moved to the stratum bottom; the positive thickness extrudes it
                                ' back up, so top 100 and thickness 4 give 96 to 100.
                                Dim CurCir As Circle = SupExtBlockRec.AddCircle(CurBlt, CurBlk.Position, CDbl(Me.DrwRad.Tag)).GetObject(OpenMode.ForWrite)
                                CurCir.Center = New Point3d(CurBlk.Position.X, CurBlk.Position.Y, CurTop - CurZed)
                                CurCir.Thickness = CurZed
                                CurEnt = CurCir
                            ElseIf (Me.DrwSol.Checked) Then
                                ' CreateFrustum builds the solid centred on the origin along Z, so
                                ' it is moved to mid-height: top 100, thickness 4 puts the centre
                                ' at 98, spanning 96 to 100.
                                CurCyl = New Solid3d: Dim CurLoc As New Point3d(CurBlk.Position.X, CurBlk.Position.Y, CurTop - (CurZed * 0.5))
                                CurCyl.RecordHistory = False
                                ' Equal base, top-X and top radii make the frustum a cylinder.
                                CurCyl.CreateFrustum(CurZed, CDbl(Me.DrwRad.Tag), CDbl(Me.DrwRad.Tag), CDbl(Me.DrwRad.Tag))
                                CurBlt.AppendEntity(CurCyl): CurTrn.AddNewlyCreatedDBObject(CurCyl, True)
                                ' The displacement is applied after the solid is appended and
                                ' registered with the transaction.
                                CurCyl.TransformBy(Matrix3d.Displacement(CurLoc - Point3d.Origin))
                                CurEnt = CurCyl
                            End If

                            'Fix its Metrics
                            For J As Integer = 0 To StrTab.Rows.Count - 1
                                Dim StrCod As String = CStr(StrTab.Rows(J).Item("Code"))
                                ' Only a stratum whose code matches gets the dialog layer and
                                ' table overrides; any other stratum keeps the layer and colour it
                                ' was created with.
                                If (StrCod = CurCod) Then   'Apply Dictionary for This Layer and Color
                                    ' The dialog layer is applied first as a default, then
                                    ' replaced below if the table row names its own layer.
                                    CurEnt.LayerId = SupExtDatabase.LayerAdd(SupExtDatabase.ActDbs, Me.DrwLay.Text, -1)
                                    If (Not IsDBNull(StrTab.Rows(J).Item("Color"))) Then
                                        CurEnt.ColorIndex = SupExtColor.String2Index(CStr(StrTab.Rows(J).Item("Color")))
                                    End If

                                    If (Not IsDBNull(StrTab.Rows(J).Item("Layer"))) Then
                                        CurEnt.LayerId = SupExtDatabase.LayerAdd(SupExtDatabase.ActDbs, CStr(StrTab.Rows(J).Item("Layer")), -1)
                                    End If

                                    ' The first matching strata row wins; later duplicates of the
                                    ' same code are ignored.
                                    Exit For        'We are Done Here; Get Out
                                End If
                            Next

                            'Let's Roll
                            ObjIds.Add(CurEnt.ObjectId)
                            ' The next stratum starts where this one ended.
                            CurTop = CurTop - CurZed                                'Correct The Top
                        Next K

                        'Add Rods into a Group by the Borehole Name
                        Dim GrpBor As Group = SupExtGroup.GroupAddAnon(FlgNam)
                        SupExtGroup.AddObjectIds(GrpBor, ObjIds.ToArray)

                        SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
                    End If
                Next I

                ' Commits all boreholes together after the loop.
                CurTrn.Commit()
            End Using

            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Processing Boreholes ... Done." & StrDup(10, " "), True)
            SupExtEditor.ProgressStop(SupExtEditor.ActEdt)

            ' Closing raises FormClosing, which saves the current settings.
            Me.Close()
        Else
            MsgBox("Nothing to Do!", MsgBoxStyle.Exclamation, Me.Text)
        End If
    End Sub

    Private Sub Cancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Values go under the MapWorks key and ObjKey subkey, matching the names read back in
        ' Load.
        GenRegistry.RegPutValue("MapWorks", ObjKey, "DrwCir", Me.DrwCir.Checked)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "DrwSol", Me.DrwSol.Checked)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "DrwLay", Me.DrwLay.Text)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "DrwRad", Me.DrwRad.Text)
    End Sub

    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Dark Theme Adjustment
        If SupExtEditor.DarkTheme(SupExtEditor.ActEdt) Then GenForms.SetDark(Me, AppSupport.AppUseBlu)
        'Fix MapWorks Lead on Caption
        If (Not System.Diagnostics.Debugger.IsAttached) Then Me.Text = "MapWorks " & Me.Text

        'Get my Settings back
        Me.DrwCir.Checked = CBool(GenRegistry.RegGetValue("MapWorks", ObjKey, "DrwCir", True))
        ' If nothing is stored yet, the defaults are circles on, solids off, layer "Cylinders" and
        ' radius "25.0".
        Me.DrwSol.Checked = CBool(GenRegistry.RegGetValue("MapWorks", ObjKey, "DrwSol", False))
        Me.DrwLay.Text = CStr(GenRegistry.RegGetValue("MapWorks", ObjKey, "DrwLay", "Cylinders"))
        Me.DrwRad.Text = CStr(GenRegistry.RegGetValue("MapWorks", ObjKey, "DrwRad", "25.0"))

        ' Wraps the borehole scan in a transaction so the lookup can open drawing objects.
        Dim Trans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
        Using Trans
            WrkDic = GeoBoreSupport.CoresInDrawing
            If WrkDic.Count > 0 Then
                For Each WrkRef As KeyValuePair(Of String, ObjectId) In WrkDic
                    Me.CorLst.Items.Add(WrkRef.Key)
                Next
                ' Sorting reorders the list alphabetically; this is harmless because Accept finds
                ' boreholes by their text rather than by index.
                Me.CorLst.Sorted = True
            End If
            Trans.Commit()
        End Using

        ' All boreholes start out selected.
        Call SelAll_Click(Nothing, Nothing)
    End Sub

    Private Sub SelAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SelAll.Click
        For I As Integer = 0 To CorLst.Items.Count - 1
            CorLst.SetSelected(I, True)
        Next I
    End Sub

    Private Sub SelNon_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SelNon.Click
        For I As Integer = 0 To CorLst.Items.Count - 1
            CorLst.SetSelected(I, False)
        Next I
    End Sub

    Private Sub SelDwg_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SelDwg.Click
        ' Hides the dialog so the user can pick in model space.
        SupExtEditor.FormHide(SupExtEditor.ActEdt, Me, False)        'Hide Form so that we get Access to Model
        Dim FltLst As New Generic.List(Of TypedValue)
        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Select Boreholes Process ...", True)

        'Add the Required Filters, Block Named ....         
        FltLst.Add(New TypedValue(CInt(DxfCode.Start), "INSERT"))
        ' Restricts picks to block inserts that carry the borehole application's extended data.
        FltLst.Add(New TypedValue(CInt(DxfCode.ExtendedDataRegAppName), GeoBoreSupport.GeoDatNam))
        Dim FltStr As New SelectionFilter(FltLst.ToArray)                   'Build Filter List

        Dim SetRes As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(FltStr)   'Collect Data
        If (SetRes.Status = PromptStatus.OK) Then                       'We got Something
            Dim ObjSet As New Generic.List(Of ObjectId)(SetRes.Value.GetObjectIds)
            Dim DbsTrn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            Using DbsTrn
                Dim CurBlk As BlockReference

                For Each CurId As ObjectId In ObjSet
                    'Get Block Name
                    CurBlk = CurId.GetObject(OpenMode.ForRead)
                    ' The extended data array begins with the application name, so index 1 holds
                    ' the first data value.
                    Dim CurAry As Array = CurBlk.GetXDataForApplication(GeoBoreSupport.GeoDatNam).AsArray
                    Dim CurVal As TypedValue = CurAry(1)
                    ' The block name is taken as the last segment of that value after the "¦"
                    ' separator.
                    Dim BltNam As String = GenStrings.SplitLast(CurVal.Value.ToString, "¦")

                    'Check if Block Name is on the List
                    For J As Integer = 0 To CorLst.Items.Count - 1
                        ' Compares against the upper-cased block name; matches are added to the
                        ' existing selection, which is never cleared here.
                        If CorLst.Items(J) = BltNam.ToUpper Then
                            CorLst.SetSelected(J, True) 'Make it Selected and be done with it
                        End If
                    Next J
                Next
                DbsTrn.Commit()
            End Using
        End If
        ' The dialog is shown again whether or not the selection succeeded.
        SupExtEditor.FormShow(SupExtEditor.ActEdt, Me, False)        'Show Form again
    End Sub

    Private Sub ShoHlp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        ' Opens help using ObjKey as the topic key.
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, Me.ObjKey)
    End Sub

End Class
