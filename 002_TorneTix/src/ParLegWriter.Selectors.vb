' Lets the user pick boundary geometry and optional reference geometry from the drawing, stores
' them in the shared BndPln and RefPln fields, and then calls ProcessPair. SelGeo converts picked
' arcs and lines to polylines and orients the boundary to a picked origin and direction. SelPln
' uses existing polylines as picked. Both clear ParNam first and hide the form while the user
' picks. A help handler opens help keyed by ObjKey.
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput

Imports DotNetSupp
Imports DotNetSupp.GenDouble
Imports DotNetSupp.GenString


Imports SupCad2D
Imports SupCad3D

Partial Public Class ParLegWriter
    Inherits System.Windows.Forms.Form

#Region "Selector Tools Click"

    Private Sub SelGeo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SelGeo.Click

        ParNam = ""

        'Hide Editor
        SupExtEditor.FormHide(SupExtEditor.ActEdt(), Me, False)

        Dim slcfil As SelectionFilter
        Dim sloptn As PromptSelectionOptions
        Dim slcres As PromptSelectionResult

        Dim fillst As New System.Collections.Generic.List(Of TypedValue)
        With fillst

            ' Group code 0 filters by entity type, so only arcs and lines are accepted, and the
            ' same filter is reused for the reference selection.
            Dim filtyp As New TypedValue(0, "ARC,LINE")
            .Add(filtyp)

        End With
        slcfil = New SelectionFilter(fillst.ToArray)

        sloptn = New PromptSelectionOptions
        sloptn.MessageForAdding = "DS> Select Boundary Geometry:"
        slcres = SupExtEditor.ActEdt.GetSelection(sloptn, slcfil)

        If slcres.Status = PromptStatus.OK Then

            'Get Primary Geometry
            'Get Regular Origin
            Dim OrgSav As Integer = Application.GetSystemVariable("OSMODE")
            ' Endpoint snap makes the origin land on a vertex of the geometry; the saved OSMODE is
            ' restored after every outcome of the point prompts.
            Application.SetSystemVariable("OSMODE", 1)
            Dim PntOpt As New PromptPointOptions(vbCrLf & "DS> Origin Point of Legal Description:")
            Dim PntRes As PromptPointResult = SupExtEditor.ActEdt.GetPoint(PntOpt)

            If PntRes.Status = PromptStatus.OK Then

                'Get Extents Point
                Application.SetSystemVariable("OSMODE", 513)
                ' The mode set above, 513, is endpoint 1 plus nearest 512, so the direction point
                ' can also fall partway along a segment.
                Dim PntEnd As New PromptPointOptions(vbCrLf & "DS> Second Point to Define Direction:")
                ' Drawing a rubber band from the origin shows the user the direction being
                ' defined.
                PntEnd.UseBasePoint = True
                PntEnd.BasePoint = PntRes.Value
                Dim EndRes As PromptPointResult = SupExtEditor.ActEdt.GetPoint(PntEnd)

                If EndRes.Status = PromptStatus.OK Then

                    Dim ObjBnd As New List(Of ObjectId)(slcres.Value.GetObjectIds())

                    Dim ObjRef As New List(Of ObjectId)

                    Dim SelOpt As New PromptSelectionOptions
                    SelOpt.MessageForAdding = "DS> Select Reference Geometry:"
                    Dim SelRes As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(SelOpt, slcfil)

                    ' The reference selection is optional; if it is cancelled, ObjRef stays empty
                    ' and RefPln stays Nothing.
                    If SelRes.Status = PromptStatus.OK Then
                        ObjRef = New List(Of ObjectId)(SelRes.Value.GetObjectIds())
                    End If

                    Using Trans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction

                        ' Both conversions run inside this transaction.
                        BndPln = SupExtObjectId.ToPolyline(ObjBnd)
                        RefPln = Nothing

                        If ObjRef.Count > 0 Then
                            RefPln = SupExtObjectId.ToPolyline(ObjRef)
                        End If

                    End Using

                    'Check Normal Points
                    If Not PntRes.Value.Equals(BndPln.StartPoint) Then
                        ' If the picked origin is not exactly the polyline's start point,
                        ' SetOrigin is called with it.
                        SupExtPolyline.SetOrigin(BndPln, PntRes.Value)
                    End If

                    Dim DirBas As Double = SupExtMath.Azimuth(PntRes.Value, EndRes.Value)
                    Dim DirBnd As Double = SupExtMath.Azimuth(BndPln.StartPoint, BndPln.GetPoint3dAt(1))

                    ' If the bearing from origin to second point differs from the first segment's
                    ' bearing by more than 1e-8, the boundary is reversed. For example, a second
                    ' point picked opposite to the first segment's heading triggers the reversal.
                    If Not DirBas.FuzzEqual(DirBnd, 0.00000001) Then
                        BndPln.ReverseCurve()
                    End If

                    If Not RefPln Is Nothing Then
                        ' The reference polyline is reversed unless it already ends exactly at the
                        ' origin point.
                        If Not PntRes.Value.Equals(RefPln.EndPoint) Then
                            RefPln.ReverseCurve()
                        End If
                    End If

                    ' ProcessPair reads the BndPln and RefPln fields set above.
                    ProcessPair()

                End If

            End If

            'Reset Object Snap Mode
            Application.SetSystemVariable("OSMODE", OrgSav)

        End If

        'Show Editor
        SupExtEditor.FormShow(SupExtEditor.ActEdt(), Me, False)

    End Sub

    Private Sub SelPln_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SelPln.Click

        ParNam = ""

        'Hide Editor
        SupExtEditor.FormHide(SupExtEditor.ActEdt(), Me, False)

        Dim PrpOpt As New PromptEntityOptions(vbCrLf & "DS> Select Primary Polyline:")
        PrpOpt.SetRejectMessage("Selection Error !!!")
        ' Passing True means only Polyline itself is accepted, not derived classes.
        PrpOpt.AddAllowedClass(GetType(Polyline), True)
        PrpOpt.AllowNone = False

        Dim PrpRes As PromptEntityResult
        PrpRes = SupExtEditor.ActEdt.GetEntity(PrpOpt)

        ' On cancel, the form is shown again before leaving, because the normal show call comes
        ' later.
        If Not PrpRes.Status = PromptStatus.OK Then
            'Show Editor
            SupExtEditor.FormShow(SupExtEditor.ActEdt(), Me, False)
            Return
        End If

        'Get Secondary Entity
        Dim SecId As ObjectId = ObjectId.Null
        Dim SecOpt As New PromptEntityOptions(vbCrLf & "DS> Select Reference Polyline (Enter to Bypass): ")
        SecOpt.SetRejectMessage("Selection Error !!!")
        SecOpt.AddAllowedClass(GetType(Polyline), True)
        ' AllowNone lets Enter skip the reference, leaving SecId as Null so IsValid is false and
        ' RefPln stays Nothing.
        SecOpt.AllowNone = True

        Dim SecRes As PromptEntityResult
        SecRes = SupExtEditor.ActEdt.GetEntity(SecOpt)

        If SecRes.Status = PromptStatus.OK Then SecId = SecRes.ObjectId

        'Show Editor
        SupExtEditor.FormShow(SupExtEditor.ActEdt(), Me, False)

        Using tr As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction

            ' Both entities are opened read-only, and ProcessPair runs before the transaction is
            ' disposed, so they are still open when it uses them.
            BndPln = PrpRes.ObjectId.GetObject(OpenMode.ForRead)
            RefPln = Nothing

            If SecId.IsValid Then
                RefPln = SecId.GetObject(OpenMode.ForRead)
            End If

            ProcessPair()

            ' TbrRev is enabled only on this path, not after SelGeo.
            TbrRev.Enabled = True

        End Using

    End Sub

#End Region

#Region "Reaction Tools Click"

    ''' <summary>
    ''' Shows help for the key held in ObjKey.
    ''' </summary>
    Private Sub ShoHlp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShoHlp.Click

        'Show Help
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)

    End Sub

#End Region

End Class
