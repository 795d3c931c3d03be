' Lets the user pick 3D faces in the active AutoCAD drawing, measures each face's plan area, true
' area and slope, and groups the areas into slope bands for an HTML report in the form's browser.
' The band limits come from a grid built from minimum, maximum and interval boxes; those boxes are
' restored from the registry on load and saved on close. A selection fills a per-face dictionary
' and running totals, then the report walks the grid, summing the faces between each pair of
' consecutive limits. Formatting controls store their setting and redraw the report from the
' cached header, table and footer, but only once loading has finished.
Imports DotNetSupp

Imports Autodesk.AutoCAD.DatabaseServices

Imports AcadApp = Autodesk.AutoCAD.ApplicationServices.Application

Public Class SurDataReport

    ''' <summary>
    ''' Stays True until the end of MainForm_Load, so that filling the formatting controls during
    ''' load neither stores settings nor redraws the report.
    ''' </summary>
    Private IsInit As Boolean = True

    Private ObjCnt As Integer = 0
    ''' <summary>
    ''' Holds one record per face from the latest selection. It is cleared at the start of every
    ''' selection and read again on every report run, so a regenerated report still uses the last
    ''' selection.
    ''' </summary>
    Private DatDic As New Dictionary(Of ObjectId, FaceRecord)

    Private Structure FaceRecord
        Dim Area2D As Double
        Dim Area3D As Double
        Dim Slope As Double
    End Structure

    ''' <summary>
    ''' Plan and 3D area totals of the latest selection. They are the divisors for the percentage
    ''' columns and go in the footer.
    ''' </summary>
    Private FltTot As Double
    Private SurTot As Double

    ''' <summary>
    ''' Reseeded to Double.MaxValue and Double.MinValue before each selection, so the first face
    ''' replaces both values.
    ''' </summary>
    Private MinSlp As Double
    Private MaxSlp As Double
    Private AvgSlp As Double

    ''' <summary>
    ''' Sum of all face slopes; it is divided by ObjCnt to give AvgSlp.
    ''' </summary>
    Private TotSlp As Double

    Private ObjKey As String = "SurDatRep"

    Private RepTit As String = ""
    ''' <summary>
    ''' Cached so that each formatting handler can redraw the report without recomputing it.
    ''' </summary>
    Private RepHdr As Dictionary(Of String, String)
    Private RepTbl As DataTable
    Private RepFtr As Dictionary(Of String, String)

    ''' <summary>
    ''' Stores the splitter width and the raw range texts under the ObjKey section, where
    ''' MainForm_Load reads them back.
    ''' </summary>
    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) _
    Handles Me.FormClosing

        GenRegistry.RegPutValue("MapWorks", ObjKey, "VerSpl", VerSpl.Panel1.Width)

        GenRegistry.RegPutValue("MapWorks", ObjKey, "MinVal", MinVal.Text)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "MaxVal", MaxVal.Text)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "IntVal", IntVal.Text)

    End Sub

    Private Sub MainForm_KeyDown(ByVal sender As System.Object, _
                               ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If

    End Sub

    ''' <summary>
    ''' The range boxes are restored before RngBld_Click builds the grid, and the formatting
    ''' controls are set while IsInit is still True.
    ''' </summary>
    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        If SupExtEditor.DarkTheme(SupExtEditor.ActEdt) = True Then
            GenForms.SetDark(Me, AppSupport.AppUseBlu)
        End If

        If Not Debugger.IsAttached Then
            Me.Text = "MapWorks " & Me.Text
        End If

        Dim MyFnt As FontFamily

        For Each MyFnt In FontFamily.Families
            HtmFnt.Items.Add(MyFnt.Name)
        Next

        VerSpl.SplitterDistance = CInt(GenRegistry.RegGetValue("MapWorks", ObjKey, "VerSpl", VerSpl.Panel1.Width))

        MinVal.Text = CStr(GenRegistry.RegGetValue("MapWorks", ObjKey, "MinVal", "0.0"))
        MaxVal.Text = CStr(GenRegistry.RegGetValue("MapWorks", ObjKey, "MaxVal", "100.0"))
        IntVal.Text = CStr(GenRegistry.RegGetValue("MapWorks", ObjKey, "IntVal", "10.0"))

        RngBld_Click(Nothing, Nothing)

        HtmBdr.Checked = SupExtWebBrowser.ReportBorder(WebWin)
        HtmFnt.Text = SupExtWebBrowser.ReportFont(WebWin)
        ' The size and padding lists are indexed as setting minus one, so their first entry means
        ' 1; the decimals list is indexed by the setting itself, so its first entry means 0.
        HtmSiz.SelectedIndex = SupExtWebBrowser.ReportSize(WebWin) - 1
        HtmPad.SelectedIndex = SupExtWebBrowser.ReportPadding(WebWin) - 1
        NumDec.SelectedIndex = SupExtWebBrowser.ReportDecimals(WebWin)
        UseCom.Checked = SupExtWebBrowser.ReportCommas(WebWin)

        ' Lets the form-level KeyDown handler see Escape before the focused control does.
        KeyPreview = True
        IsInit = False

    End Sub

    Private Sub ObjSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ObjSel.Click

        DatDic.Clear()

        ' The form stays hidden while the user picks in the drawing and is shown again at the end,
        ' whether or not the selection succeeded.
        SupExtEditor.FormHide(SupExtEditor.ActEdt, Me, False)

        SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Select 3dFaces ...")

        Dim SelFil(0) As TypedValue
        ' The filter on the DXF start code admits only 3DFACE entities, which makes the DirectCast
        ' to Face below hold.
        SelFil(0) = New TypedValue(DxfCode.Start, "3DFACE")

        Dim SelFltr As New Autodesk.AutoCAD.EditorInput.SelectionFilter(SelFil)

        Dim SelRes As Autodesk.AutoCAD.EditorInput.PromptSelectionResult

        SelRes = SupExtEditor.ActEdt.GetSelection(SelFltr)

        If SelRes.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then

            ObjCnt = SelRes.Value.GetObjectIds.Length

            FltTot = 0
            SurTot = 0

            TotSlp = 0

            MinSlp = Double.MaxValue
            MaxSlp = Double.MinValue

            SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Evaluating: ", ObjCnt)

            Dim ActDwg As Database = AcadApp.DocumentManager.MdiActiveDocument.Database

            ' The transaction is needed for GetObject. The Finally block disposes it even if a
            ' cast or measurement throws, though ProgressStop is then skipped.
            Dim ActTrx As Transaction = ActDwg.TransactionManager.StartTransaction

            Try

                Dim SelId As ObjectId

                Dim Fce As Face

                Dim FceRec As FaceRecord

                For Each SelId In SelRes.Value.GetObjectIds

                    Fce = DirectCast(SelId.GetObject(OpenMode.ForRead), Face)

                    ' Resets all three fields to zero, so no value carries over from the previous
                    ' face.
                    FceRec = Nothing

                    FceRec.Area2D = SupExtFace.Area2D(Fce)
                    FceRec.Area3D = SupExtFace.Area3D(Fce)

                    FceRec.Slope = SupExtFace.Slope(Fce)

                    MinSlp = Math.Min(MinSlp, FceRec.Slope)
                    MaxSlp = Math.Max(MaxSlp, FceRec.Slope)

                    FltTot += FceRec.Area2D
                    SurTot += FceRec.Area3D

                    TotSlp += FceRec.Slope

                    DatDic.Add(SelId, FceRec)

                    SupExtEditor.ProgressBump(SupExtEditor.ActEdt)

                Next

                ActTrx.Commit()

            Finally

                If ActTrx IsNot Nothing Then ActTrx.Dispose()

            End Try

            SupExtEditor.ProgressStop(SupExtEditor.ActEdt)

            MinFnd.Text = MinSlp.ToString("f1")
            MaxFnd.Text = MaxSlp.ToString("f1")

            ' Integer count converted to Double before the division.
            AvgSlp = TotSlp / GenInteger.ToDouble(ObjCnt)

            ' Runs the report straight away against the current slope grid.
            RepGen_Click(Nothing, Nothing)

        End If

        SupExtEditor.FormShow(SupExtEditor.ActEdt, Me, False)

    End Sub

    ''' <summary>
    ''' Builds alternating rows: a boundary row holding only Slope, then a band row with the areas
    ''' between that boundary and the next one. For the grid 0, 10, 20 the rows are: slope 0, band
    ''' [0,10), slope 10, band [10,20), slope 20, then a totals row. Faces sloped below the first
    ''' limit or at or above the last one fall in no band, so the totals can come out below FltTot
    ''' and SurTot and the percentages below 100.
    ''' </summary>
    Private Sub RepGen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RepGen.Click

        RepHdr = New Dictionary(Of String, String)
        RepHdr.Add("Drawing:", AcadApp.GetSystemVariable("DWGPREFIX") & AcadApp.GetSystemVariable("DWGNAME"))
        RepHdr.Add("Date/Time:", Format(Now, "Long Date") & "  " & Format(Now, "Long Time"))

        RepTbl = New DataTable
        RepTbl.Columns.Add("Slope", GetType(System.Double))
        RepTbl.Columns.Add("Area2D", GetType(System.Double))
        RepTbl.Columns.Add("Perc2D", GetType(System.Double))
        RepTbl.Columns.Add("Area3D", GetType(System.Double))
        RepTbl.Columns.Add("Perc3D", GetType(System.Double))

        Dim TotRow As DataRow

        Dim TotP2D As Double
        Dim TotF2D As Double
        Dim TotP3D As Double
        Dim TotF3D As Double

        Dim LastSlp As Double = 0

        Dim GrdSlp As Double

        For MyRow As Integer = 0 To (WrkGrd.RowCount - 2)

            ' Grid cells hold the two-decimal strings written by RngBld_Click, or text the user
            ' typed, and CDbl parses them back.
            GrdSlp = CDbl(WrkGrd(0, MyRow).Value)

            ' The first grid value only opens the range, so it adds a boundary row but no band
            ' row.
            If MyRow > 0 Then

                Dim SubF2D As Double = 0.0
                Dim SubF3D As Double = 0.0

                For Each MyFce As KeyValuePair(Of ObjectId, FaceRecord) In DatDic

                    Dim TmpRec As FaceRecord = MyFce.Value

                    ' Bands are half-open, so a face exactly on a boundary such as 10.0 is counted
                    ' in the band above it.
                    If TmpRec.Slope >= LastSlp Then
                        If MyFce.Value.Slope < GrdSlp Then
                            SubF2D += MyFce.Value.Area2D
                            SubF3D += MyFce.Value.Area3D
                        End If
                    End If

                Next

                Dim TmpRow As DataRow = RepTbl.Rows.Add()

                TmpRow("Area2D") = SubF2D
                TmpRow("Area3D") = SubF3D

                ' With no selection the totals are zero, and these Double divisions give NaN
                ' instead of throwing.
                TmpRow("Perc2D") = (SubF2D / FltTot * 100.0)
                TmpRow("Perc3D") = (SubF3D / SurTot * 100.0)

                TotP2D += (SubF2D / FltTot) * 100.0
                TotP3D += (SubF3D / SurTot) * 100.0

                TotF2D += SubF2D
                TotF3D += SubF3D

            End If

            Dim SlpRow As DataRow = RepTbl.Rows.Add()

            SlpRow("Slope") = GrdSlp

            LastSlp = GrdSlp

        Next

        ' Totals are summed from the band rows only, not from the selection totals.
        TotRow = RepTbl.Rows.Add()

        TotRow("Area2D") = TotF2D
        TotRow("Perc2D") = TotP2D

        TotRow("Area3D") = TotF3D
        TotRow("Perc3D") = TotP3D

        RepFtr = New Dictionary(Of String, String)
        RepFtr.Add("Objects:", ObjCnt.ToString)

        RepFtr.Add("Minimum Slope:", MinSlp.ToString("f2"))
        RepFtr.Add("Maximum Slope:", MaxSlp.ToString("f2"))
        RepFtr.Add("Average Slope:", AvgSlp.ToString("f2"))

        RepFtr.Add("Total Area 2D:", FltTot.ToString("f2"))
        RepFtr.Add("Total Area 3D:", SurTot.ToString("f2"))

        SupExtWebBrowser.ReportGenerate(WebWin, RepTit, RepHdr, RepTbl, RepFtr)

    End Sub

    ''' <summary>
    ''' Rebuilds the grid with one row per value from minimum to maximum in interval steps. For
    ''' example, 0, 100 and 10 give the 11 rows 0.00 to 100.00. CDbl throws if a box holds
    ''' non-numeric text.
    ''' </summary>
    Private Sub RngBld_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RngBld.Click

        WrkGrd.Rows.Clear()
        WrkGrd.SuspendLayout()

        Dim MinSlp As Double = CDbl(MinVal.Text)
        Dim MaxSlp As Double = CDbl(MaxVal.Text)
        Dim IntSlp As Double = CDbl(IntVal.Text)

        Dim SlpCnt As Integer = CInt((MaxSlp - MinSlp) / IntSlp + 1)

        Dim SlpRow As Integer
        Dim SlpVal As Double
        Dim SlpPct As Double

        For SlpVal = MinSlp To MaxSlp Step IntSlp

            SlpRow = WrkGrd.Rows.Add()

            SlpPct = (SlpVal - MinSlp) / (MaxSlp - MinSlp)

            ' Values are stored as text to two decimals, and RepGen_Click converts them back to
            ' Double.
            WrkGrd(0, SlpRow).Value = SlpVal.ToString("f2")

        Next

        ' Clearing the current cell leaves no row highlighted after the rebuild.
        WrkGrd.CurrentCell = Nothing
        WrkGrd.ResumeLayout()

    End Sub

    ''' <summary>
    ''' Each toolbar handler passes the report currently shown in WebWin to a helper that sends or
    ''' saves it.
    ''' </summary>
    Private Sub TbrBro_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrBro.Click

        SupExtWebBrowser.SendToBrowser(WebWin)

    End Sub

    Private Sub TbrCpy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrCpy.Click

        SupExtWebBrowser.SendToClipboard(WebWin)

    End Sub

    Private Sub TbrExl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrExl.Click

        SupExtWebBrowser.SendToExcel(WebWin)

    End Sub

    Private Sub TbrSav_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrSav.Click

        WebWin.ShowSaveAsDialog()

    End Sub

    Private Sub TbrMtx_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrMtx.Click

        SupExtWebBrowser.SendToMtext(WebWin)

    End Sub

    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click

        ' ObjKey doubles as the help topic key and as the registry section name.
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)

    End Sub

    Private Sub TbrWrd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrWrd.Click

        SupExtWebBrowser.SendToWord(WebWin)

    End Sub

    ''' <summary>
    ''' Each formatting handler follows the same pattern: it stores the new setting, then redraws
    ''' the report from the cached RepHdr, RepTbl and RepFtr.
    ''' </summary>
    Private Sub HtmBdr_CheckedChanged(ByVal sender As System.Object, _
                               ByVal e As System.EventArgs) Handles HtmBdr.CheckedChanged

        If Not IsInit Then
            SupExtWebBrowser.SetReportBorder(WebWin, HtmBdr.Checked)
            SupExtWebBrowser.ReportGenerate(WebWin, RepTit, RepHdr, RepTbl, RepFtr)
        End If

    End Sub

    Private Sub HtmFnt_SelectedIndexChanged(ByVal sender As System.Object, _
                                       ByVal e As System.EventArgs) Handles HtmFnt.SelectedIndexChanged

        If Not IsInit Then
            SupExtWebBrowser.SetReportFont(WebWin, HtmFnt.Text)
            SupExtWebBrowser.ReportGenerate(WebWin, RepTit, RepHdr, RepTbl, RepFtr)
        End If

    End Sub

    Private Sub HtmPad_SelectedIndexChanged(ByVal sender As System.Object, _
                                       ByVal e As System.EventArgs) Handles HtmPad.SelectedIndexChanged

        If Not IsInit Then
            ' The padding list text is a bare integer, whereas the size list text is parsed from
            ' its first character only.
            SupExtWebBrowser.SetReportPadding(WebWin, CInt(HtmPad.Text))
            SupExtWebBrowser.ReportGenerate(WebWin, RepTit, RepHdr, RepTbl, RepFtr)
        End If

    End Sub

    Private Sub HtmSiz_SelectedIndexChanged(ByVal sender As System.Object, _
                                       ByVal e As System.EventArgs) Handles HtmSiz.SelectedIndexChanged

        If Not IsInit Then
            SupExtWebBrowser.SetReportSize(WebWin, CInt(HtmSiz.Text.Substring(0, 1)))
            SupExtWebBrowser.ReportGenerate(WebWin, RepTit, RepHdr, RepTbl, RepFtr)
        End If

    End Sub

    Private Sub NumDec_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NumDec.SelectedIndexChanged

        If Not IsInit Then
            SupExtWebBrowser.SetReportDecimals(WebWin, CInt(NumDec.Text))
            SupExtWebBrowser.ReportGenerate(WebWin, RepTit, RepHdr, RepTbl, RepFtr)
        End If

    End Sub

    Private Sub UseCom_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseCom.CheckedChanged

        If Not IsInit Then
            SupExtWebBrowser.SetReportCommas(WebWin, UseCom.Checked)
            SupExtWebBrowser.ReportGenerate(WebWin, RepTit, RepHdr, RepTbl, RepFtr)
        End If

    End Sub

End Class
