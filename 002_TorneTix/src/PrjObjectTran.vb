' Reprojects a set of drawing objects from one coordinate system to another. The user picks
' objects, either by selection or all of model space, and each pick calls CalculateProjection.
' That method stores the corners of the objects' combined extents in OrgMin/OrgMax, stores their
' transformed positions in PrjMin/PrjMax, and shows both. Accept_Click then transforms the stored
' ids inside one transaction, scales DIMSCALE by the systems' unit ratio, and uses the stored
' corners for the chosen end view. Source and target names and the end option are read from the
' registry on Load and written back on FormClosing.
Imports Autodesk.AutoCAD.DatabaseServices

Public Class PrjObjectTran

#Region "Class Variables"

    ''' <summary>
    ''' Corners of the combined extents of OidLst in source coordinates, set by CalculateProjection;
    ''' they keep their default value until it runs with both system names filled.
    ''' </summary>
    Private OrgMin As Autodesk.AutoCAD.Geometry.Point3d
    Private OrgMax As Autodesk.AutoCAD.Geometry.Point3d
    ''' <summary>
    ''' OrgMin and OrgMax passed through Project.TransformPoint into the target system; Accept_Click
    ''' zooms to these.
    ''' </summary>
    Private PrjMin As Autodesk.AutoCAD.Geometry.Point3d
    Private PrjMax As Autodesk.AutoCAD.Geometry.Point3d
    ''' <summary>
    ''' Object ids to transform; MdlSel_Click and ObjSel_Click replace the whole list rather than
    ''' appending to it.
    ''' </summary>
    Private OidLst As New List(Of Autodesk.AutoCAD.DatabaseServices.ObjectId)
    ''' <summary>
    ''' Registry key for the end-option settings and the topic passed to ShowHelp; the system names
    ''' are stored under the separate PrjGenSet key.
    ''' </summary>
    Private ObjKey As String = "PrjObjTrn"

#End Region


#Region "Controls"

    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click


        Dim Scale As Double = 1.0

        ' Save the Scaled Dimension
        '
        Using DbsTrn As Transaction = ActDbs.TransactionManager.StartTransaction
            ' ProjectX is built from the current text box values, so editing a system name after
            ' picking objects changes the transform without refreshing the shown extents.
            Using Prj As ProjectX = New ProjectX(SrcTxt.Text, TarTxt.Text)
                ' Dimension scale is multiplied by the factor between the two systems, e.g.
                ' DIMSCALE 2 with UnitScale 0.5 becomes 1; any failure here is swallowed and the
                ' object transform still runs.
                Try
                    ' Save the Current Scale
                    '
                    Dim DimScale As Double = CDbl(Autodesk.AutoCAD.ApplicationServices.Application.GetSystemVariable("DIMSCALE"))
                    Autodesk.AutoCAD.ApplicationServices.Application.SetSystemVariable("DIMSCALE", DimScale * Prj.UnitScale)
                Catch ex As Exception
                End Try
                ' Reports how many items TransformObjects returned against how many ids were
                ' passed in.
                Dim Cnt As Integer = Prj.TransformObjects(OidLst).Count
                EchoString(ActEdt, "DS> (" & Cnt & ") of (" & OidLst.Count & ") Objects Transformed.", True)
            End Using
            ' The edits persist only because the transaction commits after ProjectX is disposed.
            DbsTrn.Commit()
        End Using


        ' Get the End Option
        '
        If EndPts.Checked Then

            ' Turn OFF the Command Echo
            '
            Autodesk.AutoCAD.ApplicationServices.Application.SetSystemVariable("CMDECHO", 0)

            ' Exec Setup two Viewports
            '
            Using Rb As New Autodesk.AutoCAD.DatabaseServices.ResultBuffer
                ' Scripted command arguments that split the view into two vertical viewports; the
                ' empty string ends the prompt sequence.
                Rb.Add(New TypedValue(5005, "_-VPORTS"))
                Rb.Add(New TypedValue(5005, "_2"))
                Rb.Add(New TypedValue(5005, "_V"))
                Rb.Add(New TypedValue(5005, ""))
                ' Zooms only when RunCommand returns 5100; viewport 3 then gets the original
                ' extents and viewport 2 the projected ones, each with a 0.05 margin, so the two
                ' can be compared side by side.
                If RunCommand(Rb) = 5100 Then
                    Autodesk.AutoCAD.ApplicationServices.Application.SetSystemVariable("CVPORT", CShort(3))
                    ZoomWindow(ActEdt, OrgMin, OrgMax, 0.05F)
                    Autodesk.AutoCAD.ApplicationServices.Application.SetSystemVariable("CVPORT", CShort(2))
                    ZoomWindow(ActEdt, PrjMin, PrjMax, 0.05F)
                End If
            End Using

            ' Exec DimStyle Apply in All Viewports
            '
            Using Rb As New Autodesk.AutoCAD.DatabaseServices.ResultBuffer
                ' Reapplies the current dimension style to all dimensions so the DIMSCALE change
                ' made above shows on existing dimensions; the result is not checked.
                Rb.Add(New TypedValue(5005, "_-DIMSTYLE"))
                Rb.Add(New TypedValue(5005, "_A"))
                Rb.Add(New TypedValue(5005, "_ALL"))
                Rb.Add(New TypedValue(5005, ""))
                RunCommand(Rb)
            End Using

            ' Turn Command Echo Back On
            '
            Autodesk.AutoCAD.ApplicationServices.Application.SetSystemVariable("CMDECHO", 1)

        ElseIf EndZom.Checked Then

            ' Zoom-only option, with no margin; when the third option is checked the view is left
            ' as it is.
            ZoomWindow(ActEdt, PrjMin, PrjMax, 0.0F)

        End If

        ' Close the Form
        '
        Me.Close()

    End Sub

    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Puts focus on the selection button each time the form is activated.
    ''' </summary>
    Private Sub MainForm_Activated(sender As Object, e As EventArgs) Handles MyBase.Activated
        ObjSel.Focus()
    End Sub

    Private Sub MainForm_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Runs on every close, including Cancel, so the last typed system names come back next
        ' time.
        DotNetSupp.GenRegistry.RegPutValue("MapWorks", "PrjGenSet", "LstSrc", SrcTxt.Text)
        DotNetSupp.GenRegistry.RegPutValue("MapWorks", "PrjGenSet", "LstTar", TarTxt.Text)
        DotNetSupp.GenRegistry.RegPutValue("MapWorks", ObjKey, "EndPts", EndPts.Checked)
        DotNetSupp.GenRegistry.RegPutValue("MapWorks", ObjKey, "EndZom", EndZom.Checked)
        DotNetSupp.GenRegistry.RegPutValue("MapWorks", ObjKey, "EndNon", EndNon.Checked)
    End Sub

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        If DarkTheme(ActEdt) Then
            DotNetSupp.GenForms.SetDark(Me, AppSupport.AppUseBlu)
        End If

        ' The title prefix is added only when no debugger is attached.
        If Not System.Diagnostics.Debugger.IsAttached Then
            Me.Text = "MapWorks " & Me.Text
        End If

        Const PrjKey As String = "PrjGenSet"
        Dim RegSrc As String = CStr(DotNetSupp.GenRegistry.RegGetValue("MapWorks", PrjKey, "LstSrc", ""))
        Dim RegTar As String = CStr(DotNetSupp.GenRegistry.RegGetValue("MapWorks", PrjKey, "LstTar", ""))

        ' When nothing is stored, the two-viewport layout is the default end option.
        EndPts.Checked = CBool(DotNetSupp.GenRegistry.RegGetValue("MapWorks", ObjKey, "EndPts", True))
        EndZom.Checked = CBool(DotNetSupp.GenRegistry.RegGetValue("MapWorks", ObjKey, "EndZom", False))
        EndNon.Checked = CBool(DotNetSupp.GenRegistry.RegGetValue("MapWorks", ObjKey, "EndNon", False))

        ' Stored names are restored only as a pair; if either one is invalid, both text boxes keep
        ' their designer values.
        If DotNetSupp.GenStrings.IsValid(RegSrc) And DotNetSupp.GenStrings.IsValid(RegTar) Then
            SrcTxt.Text = RegSrc
            TarTxt.Text = RegTar
        End If

        ' When running from a path containing .bundle, the system names can be changed only
        ' through the selection buttons.
        If My.Application.Info.DirectoryPath.Contains(".bundle") Then
            SrcTxt.ReadOnly = True
            TarTxt.ReadOnly = True
        End If

    End Sub

    Private Sub MainForm_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        ' Validates once on show so restored names, including numeric codes, are normalised and
        ' their descriptions filled.
        SrcTxt_Validated(Nothing, Nothing)
        TarTxt_Validated(Nothing, Nothing)
    End Sub

    Private Sub MdlSel_Click(sender As System.Object, e As System.EventArgs) Handles MdlSel.Click

        OidLst = New List(Of Autodesk.AutoCAD.DatabaseServices.ObjectId)
        Using DbsTrn As Transaction = ActDbs.TransactionManager.StartTransaction
            ' Iterating the model space record yields every entity id in it; the transaction is
            ' used here only to read the ids.
            Dim Msp As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
            For Each Id As ObjectId In Msp
                OidLst.Add(Id)
            Next
            DbsTrn.Commit()
        End Using
        CalculateProjection()

    End Sub

    Private Sub ObjSel_Click(sender As Object, e As EventArgs) Handles ObjSel.Click

        Dim SsRes As Autodesk.AutoCAD.EditorInput.PromptSelectionResult = ActEdt.GetSelection
        ' On a cancelled or failed selection, the previous OidLst and preview stay unchanged.
        If SsRes.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then
            OidLst = New List(Of Autodesk.AutoCAD.DatabaseServices.ObjectId)(SsRes.Value.GetObjectIds)
            CalculateProjection()
        End If

    End Sub

    Private Sub SrcSel_Click(sender As Object, e As EventArgs) Handles SrcSel.Click
        ' An empty string from SelectSystem means nothing was chosen, so the text and description
        ' stay as they were.
        Dim SelTxt As String = Project.SelectSystem(SrcTxt.Text)
        If SelTxt.Length > 0 Then
            SrcTxt.Text = SelTxt
            SrcTxt_Validated(Nothing, Nothing)
        End If
    End Sub

    Private Sub SrcTxt_GotFocus(sender As Object, e As EventArgs) Handles SrcTxt.GotFocus
        SrcTxt.SelectAll()
    End Sub

    Private Sub SrcTxt_Validated(sender As Object, e As EventArgs) Handles SrcTxt.Validated
        If DotNetSupp.GenStrings.IsValid(SrcTxt.Text) Then
            ' A numeric entry is taken as an EPSG code and replaced by the alias FindAliasFromEpsg
            ' returns before its details are looked up.
            If IsNumeric(SrcTxt.Text) Then
                SrcTxt.Text = Project.FindAliasFromEpsg(CInt(SrcTxt.Text))
            End If

            Dim Rec As Project.PrjDatRec = Project.SystemDetails(SrcTxt.Text)
            SrcDes.Text = Project.DisplayDescription(Rec)
        End If
    End Sub

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        SupExtEditor.ShowHelp(ActEdt, ObjKey)
    End Sub

    Private Sub TarSel_Click(sender As Object, e As EventArgs) Handles TarSel.Click
        Dim SelTxt As String = Project.SelectSystem(TarTxt.Text)
        If SelTxt.Length > 0 Then
            TarTxt.Text = SelTxt
            TarTxt_Validated(Nothing, Nothing)
        End If
    End Sub

    Private Sub TarTxt_GotFocus(sender As Object, e As EventArgs) Handles TarTxt.GotFocus
        TarTxt.SelectAll()
    End Sub

    Private Sub TarTxt_Validated(sender As Object, e As EventArgs) Handles TarTxt.Validated
        If DotNetSupp.GenStrings.IsValid(TarTxt.Text) Then
            If IsNumeric(TarTxt.Text) Then
                TarTxt.Text = Project.FindAliasFromEpsg(CInt(TarTxt.Text))
            End If

            Dim Rec As Project.PrjDatRec = Project.SystemDetails(TarTxt.Text)
            TarDes.Text = Project.DisplayDescription(Rec)
        End If
    End Sub

#End Region

#Region "Utilities"

    Public Sub CalculateProjection()

        ' Extents are computed only when both system names are present; otherwise only the object
        ' count and the Accept button are updated below.
        If SrcTxt.Text.Length > 0 AndAlso TarTxt.Text.Length > 0 Then

            Dim Exts As New Autodesk.AutoCAD.DatabaseServices.Extents3d
            Dim HasImages As Boolean = False

            ' Collect the Original Extents
            '
            Dim Dbs As Database = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
            Using Trn As Autodesk.AutoCAD.DatabaseServices.Transaction = Dbs.TransactionManager.StartTransaction
                For Each Id As Autodesk.AutoCAD.DatabaseServices.ObjectId In OidLst
                    Dim Add As Boolean = True
                    ' Opened for read with erased objects excluded and locked layers forced open,
                    ' so objects on locked layers still count toward the extents.
                    Dim Ent As Autodesk.AutoCAD.DatabaseServices.Entity = CType(Trn.GetObject(Id, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead, False, True), Autodesk.AutoCAD.DatabaseServices.Entity)
                    If TypeOf Ent Is RasterImage Then
                        HasImages = True
                    End If
                    If Add Then
                        ' Entities whose Bounds has no value are skipped, so they add nothing to
                        ' the extents.
                        If Ent.Bounds.HasValue Then Exts.AddExtents(Ent.GeometricExtents)
                    End If
                Next
                Trn.Commit()
            End Using
            OrgMin = Exts.MinPoint
            OrgMax = Exts.MaxPoint
            ' The N fields show Y and the E fields show X, each formatted to four decimals.
            OrgLLN.Text = Format(OrgMin.Y, DotNetSupp.GenFormat.FormatStr(4, False))
            OrgLLE.Text = Format(OrgMin.X, DotNetSupp.GenFormat.FormatStr(4, False))
            OrgLLZ.Text = Format(OrgMin.Z, DotNetSupp.GenFormat.FormatStr(4, False))
            OrgURN.Text = Format(OrgMax.Y, DotNetSupp.GenFormat.FormatStr(4, False))
            OrgURE.Text = Format(OrgMax.X, DotNetSupp.GenFormat.FormatStr(4, False))
            OrgURZ.Text = Format(OrgMax.Z, DotNetSupp.GenFormat.FormatStr(4, False))

            ' Transform to New Coordinate System
            '
            PrjMin = Project.TransformPoint(SrcTxt.Text, TarTxt.Text, OrgMin)
            ' Only the lower-left and upper-right corners are transformed; these two points are
            ' what the form shows and what Accept_Click zooms to.
            PrjMax = Project.TransformPoint(SrcTxt.Text, TarTxt.Text, OrgMax)
            PrjLLN.Text = Format(PrjMin.Y, DotNetSupp.GenFormat.FormatStr(4, False))
            PrjLLE.Text = Format(PrjMin.X, DotNetSupp.GenFormat.FormatStr(4, False))
            PrjLLZ.Text = Format(PrjMin.Z, DotNetSupp.GenFormat.FormatStr(4, False))
            PrjURN.Text = Format(PrjMax.Y, DotNetSupp.GenFormat.FormatStr(4, False))
            PrjURE.Text = Format(PrjMax.X, DotNetSupp.GenFormat.FormatStr(4, False))
            PrjURZ.Text = Format(PrjMax.Z, DotNetSupp.GenFormat.FormatStr(4, False))

            ' Output Warning Dialog for Raster Images
            '
            If HasImages Then
                ' This warning appears each time the preview is computed with a raster image among
                ' the objects.
                Dim Msg As String = ""
                Msg += "One or more raster images have been selected as part" & vbCrLf
                Msg += "of the objects to be projected.  This tool will attempt" & vbCrLf
                Msg += "to fit the image to the new system but the accuracy of" & vbCrLf
                Msg += "the projection cannot be guaranteed because CAD engines" & vbCrLf
                Msg += "do not have the ability the display the change.  As an" & vbCrLf
                Msg += "example, a rectangular image can become a trapeziod." & vbCrLf
                Msg += vbCrLf
                Msg += "Inspect all images after the transformation to determine" & vbCrLf
                Msg += "if the results are acceptable and make manual adjustments" & vbCrLf
                Msg += "as necessary.  An accurate polyline will be created on the" & vbCrLf
                Msg += "same layer as the image for comparison." & vbCrLf
                MsgBox(Msg, MsgBoxStyle.OkOnly, "Raster Image Detected")
            End If

        End If

        ' Set Results
        '
        ObjRes.Text = "(" & Format(OidLst.Count, "") & ") Objects Selected"
        ' Accept becomes available once this method has run, even if no extents were computed
        ' because a system name was empty.
        Accept.Enabled = True

    End Sub

#End Region

End Class
