' Builds a TIN surface from points pulled off objects the user selects in the drawing, then stores
' it either embedded under a name or in an external file with an optional link. SrcSel_Click fills
' OidLst and PntLst and enables Accept, and Accept_Click then reads both to build and store the
' surface. ExtSel_Click sets TinOpt, which Accept_Click passes to SaveFile. Checkbox states are
' read from the registry under ObjKey on load and written back on closing.
Imports System.IO
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports DotNetSupp

Public Class SurTinCreate

    ''' <summary>
    ''' Format option for SaveFile: 0 by default, and set to 1 or 2 only when a .STL target is
    ''' chosen in ExtSel_Click.
    ''' </summary>
    Private TinOpt As Integer
    ''' <summary>
    ''' Stays Nothing until a selection succeeds; Accept_Click reuses these ids for break lines and
    ''' boundaries.
    ''' </summary>
    Private OidLst As List(Of ObjectId)
    Private PntLst As New List(Of Point3d)

    Private MinPnt As Point3d
    Private MaxPnt As Point3d

    Private ObjKey As String = "SurTinMak"

    Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click

        ' Commit runs only on the normal path; if an exception is thrown, disposing the
        ' transaction discards the changes.
        Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction

            Dim BlkTrs As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
            Dim SurTin As New TinSurface

            SurTin.Description = TinDes.Text
            ' Points are set and the surface built before break lines and boundaries are applied;
            ' SetEdges runs after both.
            SurTin.SetPoints(PntLst)
            SurTin.Build(True)

            If (AppBrk.Checked = True) Then
                SurTin.ApplyBreakLines(OidLst, "")
            End If

            If (AppBnd.Checked = True) Then
                ' Only the selected objects that carry the DSMW_BOUNDTAG tag are passed in as
                ' boundaries.
                SurTin.ApplyBoundaries(GetTaggedData(OidLst, "DSMW_BOUNDTAG", ""))
            End If

            SurTin.SetEdges()

            ' ElseIf means the embedded option wins if both storage options are checked.
            If (StoEmb.Checked = True) Then
                SurTin.SaveTin(EmbNam.Text)

            ElseIf (StoExt.Checked = True) Then
                ' A failed file write skips the link and shows a message, but the transaction is
                ' still committed below.
                If (SurTin.SaveFile(ExtFil.Text, TinOpt) = True) Then
                    If (LnkExt.Checked = True) Then SurTin.SaveLink(ExtFil.Text)
                Else
                    MsgBox("Error Writing TIN File", MsgBoxStyle.Exclamation, Text)
                End If
            End If

            Trans.Commit()

            Autodesk.AutoCAD.ApplicationServices.Application.SetSystemVariable("USERS4", "Surfaces")

        End Using

        Me.Close()

    End Sub

    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    Private Sub ExtSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExtSel.Click

        Dim XtrFil As SaveFileDialog

        XtrFil = New SaveFileDialog
        XtrFil.Filter = ExtFilters(TinExportFilters)
        XtrFil.Title = "Specify Target File"
        ' With no overwrite prompt, an existing file can be chosen without confirmation.
        XtrFil.OverwritePrompt = False
        XtrFil.DefaultExt = "mst"

        If XtrFil.ShowDialog() = DialogResult.OK Then

            ExtFil.Text = XtrFil.FileName
            ' TinOpt stays 0 unless the file ends in .STL; then it is 2 when the chosen filter
            ' entry contains "BINARY", otherwise 1.
            TinOpt = 0

            If (Path.GetExtension(ExtFil.Text).ToUpper = ".STL") Then

                ' Filter is a sequence of description|pattern pairs and FilterIndex is 1-based, so
                ' (FilterIndex-1)*2 picks the description of the chosen entry, e.g. index 3 gives
                ' element 4.
                If (XtrFil.Filter.Split("|"c)((XtrFil.FilterIndex - 1) * 2).ToUpper.Contains("BINARY") = True) Then
                    TinOpt = 2
                Else
                    TinOpt = 1
                End If

            End If

        End If

    End Sub

    ''' <summary>
    ''' Only the five checkbox states persist; the file path, embedded name and LnkExt are not
    ''' saved.
    ''' </summary>
    Private Sub MainForm_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        RegPutValue("MapWorks", ObjKey, "IgnZer", IgnZer.Checked)
        RegPutValue("MapWorks", ObjKey, "AppBnd", AppBnd.Checked)
        RegPutValue("MapWorks", ObjKey, "AppBrk", AppBrk.Checked)
        RegPutValue("MapWorks", ObjKey, "StoEmb", StoEmb.Checked)
        RegPutValue("MapWorks", ObjKey, "StoExt", StoExt.Checked)

    End Sub

    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        If (DarkTheme(ActEdt) = True) Then SetDark(Me, AppUseBlu)

        If (Debugger.IsAttached = False) Then Text = "MapWorks " & Text

        IgnZer.Checked = RegGetValue("MapWorks", ObjKey, "IgnZer", True)
        AppBnd.Checked = RegGetValue("MapWorks", ObjKey, "AppBnd", True)
        AppBrk.Checked = RegGetValue("MapWorks", ObjKey, "AppBrk", True)
        StoEmb.Checked = RegGetValue("MapWorks", ObjKey, "StoEmb", True)
        StoExt.Checked = RegGetValue("MapWorks", ObjKey, "StoExt", False)

        ' The embedded name starts from a date-time key on every load.
        EmbNam.Text = DateTimeKey(Nothing)

        Cancel.Focus()

    End Sub

    Private Sub SrcSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SrcSel.Click

        Dim SelFlt As SelectionFilter
        Dim TypLst As New List(Of TypedValue)
        Dim SurPrs As PromptSelectionResult
        Dim SrcExt As Extents3d

        ' This local list shadows the field of the same name; the field is replaced with a copy
        ' once purging is done.
        Dim PntLst As List(Of Point3d)
        Dim Entity As Entity
        Dim OidTmp As ObjectId

        ' The form stays hidden during the selection prompt and is shown again at the end, whether
        ' or not the selection succeeded.
        FormHide(ActEdt, Me, False)

        ' The "*" start filter admits every entity type.
        TypLst.Add(New TypedValue(DxfCode.Start, "*"))

        EchoString(ActEdt, "DS> Select Surface Objects ...", True)

        SelFlt = New SelectionFilter(TypLst.ToArray)

        SurPrs = ActEdt.GetSelection(SelFlt)

        If (SurPrs.Status = PromptStatus.OK) Then

            PntLst = New List(Of Point3d)

            OidLst = New List(Of ObjectId)(SurPrs.Value.GetObjectIds)

            ProgressInit(ActEdt, "Evaluating", OidLst.Count)

            Using DbsTrn As Transaction = ActDbs.TransactionManager.StartTransaction

                For Each OidTmp In OidLst

                    Entity = OidTmp.GetObject(OpenMode.ForRead)

                    PntLst.AddRange(SupExtEntity.Points(Entity, -1))

                    ProgressBump(ActEdt)

                Next

            End Using

            ProgressStop(ActEdt)

            SupExtPoint3d.PurgeDups(PntLst, False)

            ' Duplicates are purged first, then zero points when IgnZer is checked, so the count
            ' shown is the count left after purging.
            If (IgnZer.Checked = True) Then PurgeZero(PntLst)

            Me.PntLst = New List(Of Point3d)(PntLst)
            SrcRes.Text = "(" + Me.PntLst.Count.ToString + ") Points Extracted"

            SrcExt = SupExtPoint3d.Extents(PntLst)

            MinPnt = SrcExt.MinPoint
            MaxPnt = SrcExt.MaxPoint

            Accept.Enabled = True

        End If

        FormShow(ActEdt, Me, False)

    End Sub

    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub

    ''' <summary>
    ''' Handles both storage options, so the inputs for the storage method that is not chosen are
    ''' disabled.
    ''' </summary>
    Private Sub StoMth_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StoExt.CheckedChanged, StoEmb.CheckedChanged

        EmbNam.Enabled = StoEmb.Checked

        ExtFil.Enabled = StoExt.Checked
        ExtSel.Enabled = StoExt.Checked
        LnkExt.Enabled = StoExt.Checked

        ' Greys the file box whenever external storage is off.
        ExtFil.BackColor = IIf(StoExt.Checked = True, Drawing.SystemColors.Window, Drawing.SystemColors.Control)

    End Sub

End Class
