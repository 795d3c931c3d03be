' Builds a text description of a boundary polyline and an optional reference polyline, shows it in
' the form's rich text editor, and handles the editor's toolbar. ProcessPair turns both polylines
' into text with Poly2String, fills area tokens and header and footer tokens from the templates in
' VarDic, wraps the result in HTML and loads it through SetEditorContent. The formatting helpers
' turn azimuths into quadrant bearings or direction words, and turn numbers into masked text or
' words. CollectDesc fills DesCol from drawing labels and survey points, and GetPointDes searches
' DesCol for the nearest description. The IsInit flag stops the font controls' handlers from
' firing while content is being loaded.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp
Imports System.IO

Partial Public Class ParLegWriter
    Inherits System.Windows.Forms.Form

    Private Sub ProcessPair()
        Dim RefLin As String = ""
        Dim BndLin As String
        Dim DocStr As String
        ' The reference text is built only when RefPln exists and has vertices; otherwise RefLin
        ' stays empty and its paragraph is written empty.
        If (RefPln IsNot Nothing) AndAlso (RefPln.NumberOfVertices > 0) Then
            VarDic("BegTpl") = VarDic("RefBeg")
            RefLin = Poly2String(RefPln, False) & " " & VarDic("RefEnd")
        End If
        VarDic("BegTpl") = VarDic("BndBeg")
        VarDic("EndTpl") = VarDic("BndEnd")
        PrcClo = True
        Call GenSystem.DoEvents()
        ' Area tokens are filled only for a closed boundary; an open one keeps its begin template
        ' unchanged and gets no end text.
        If BndPln.Closed Then
            VarDic("BegTpl") = AreaParse(BndPln.Area, VarDic("BegTpl"))
        End If
        BndLin = Poly2String(BndPln, True)
        If BndPln.Closed Then
            BndLin &= " " & AreaParse(BndPln.Area, VarDic("EndTpl"))
        End If
        DocStr = ""
        DocStr &= "<html><body>"
        ' The [Clo*] tokens take whatever text the closure labels hold at this point.
        DocStr &= "<p>" & HeaderFooter(VarDic("Header")) & "</p>"
        ' An empty ParNam writes no title paragraph.
        If ParNam.Length > 0 Then
            DocStr &= "<p align=center><b>" & ParNam & "</b></p>"
        End If
        DocStr &= "<p>" & RefLin & "</p>"
        DocStr &= "<p>" & BndLin & "</p>"
        DocStr &= "<p>" & HeaderFooter(VarDic("Footer")) & "</p>"
        DocStr &= "</body></html>"
        Call SetEditorContent(DocStr)
    End Sub

    Private Sub SetEditorContent(ByVal UseStr As String)
        IsInit = True
        RtfBox.SuspendLayout()
        RtfBox.Clear()
        ' The base font comes from the font name and size controls before the HTML is loaded, so
        ' text without its own font uses these settings.
        RtfBox.Font = New System.Drawing.Font(FntNam.Text, GenStrings.ToSingle(FntSiz.Text), FontStyle.Regular)
        Call GenRichTextBox.SetHtml(RtfBox, UseStr)
        ' Places the caret at the start with nothing selected after loading.
        RtfBox.SelectionStart = 0
        RtfBox.SelectionLength = 0
        RtfBox.ResumeLayout()
        IsInit = False
        Call GenSystem.DoEvents()
    End Sub

    ''' <summary>
    ''' Replaces area tokens in a template. Square feet and square metres both use the raw area;
    ''' acres divide by 43560 and hectares by 10000. For an area of 87120, [AreaAC] formats 2.0; for
    ''' 25000, [AreaHE] formats 2.5. Tokens that are missing are simply left out.
    ''' </summary>
    Private Function AreaParse(ByVal inArea As Double, ByVal TplStr As String) As String
        Dim OutStr As String = TplStr
        OutStr = OutStr.Replace("[AreaSF]", SpecFormat(inArea, Ar1Msk, VarDic("WrdAr1")))
        OutStr = OutStr.Replace("[AreaAC]", SpecFormat(inArea / 43560.0, Ar2Msk, VarDic("WrdAr2")))
        OutStr = OutStr.Replace("[AreaSM]", SpecFormat(inArea, Ar1Msk, VarDic("WrdAr1")))
        OutStr = OutStr.Replace("[AreaHE]", SpecFormat(inArea / 10000.0, Ar2Msk, VarDic("WrdAr2")))
        Return OutStr
    End Function

    ''' <summary>
    ''' Rounds the azimuth to a whole degree and chooses a direction word from VarDic. With
    ''' AllowMinor there are eight sectors: 130 gives the southeast word, and without AllowMinor it
    ''' gives the east word. Azimuths below 0 or above 360 match no case and return an empty string.
    ''' </summary>
    Private Function Cardinal(ByVal inAzimuth As Double, ByVal AllowMinor As Boolean) As String
        Dim IntAzi As Integer
        Dim OutStr As String = ""
        ' CType rounds half to even, so 22.5 becomes 22 (north) while 22.6 becomes 23 (northeast).
        IntAzi = CType(inAzimuth, Integer)
        If AllowMinor = True Then
            Select Case IntAzi
                Case 0 To 22, 339 To 360 : OutStr = CType(VarDic("CrdNor"), String)
                Case 23 To 67 : OutStr = CType(VarDic("CrdNoe"), String)
                Case 68 To 113 : OutStr = CType(VarDic("CrdEas"), String)
                Case 114 To 158 : OutStr = CType(VarDic("CrdSoe"), String)
                Case 159 To 202 : OutStr = CType(VarDic("CrdSou"), String)
                Case 203 To 248 : OutStr = CType(VarDic("CrdSow"), String)
                Case 249 To 293 : OutStr = CType(VarDic("CrdWes"), String)
                Case 294 To 338 : OutStr = CType(VarDic("CrdNow"), String)
            End Select
        Else
            Select Case IntAzi
                Case 0 To 45, 316 To 360 : OutStr = VarDic("CrdNor")
                Case 46 To 135 : OutStr = VarDic("CrdEas")
                Case 136 To 225 : OutStr = VarDic("CrdSou")
                Case 226 To 315 : OutStr = VarDic("CrdWes")
            End Select
        End If
        Return OutStr
    End Function

    ''' <summary>
    ''' Nothing clears all six closure labels. A list of exactly six fills them in the order north,
    ''' east, azimuth, distance, total, ratio. A list of any other size leaves them unchanged.
    ''' </summary>
    Private Sub ClosureFill(Optional ByVal PrpLst As List(Of String) = Nothing)
        CloLyo.SuspendLayout()
        If PrpLst Is Nothing Then
            CloNor.Text = ""
            CloEas.Text = ""
            CloAzi.Text = ""
            CloRat.Text = ""
            CloDis.Text = ""
            CloTot.Text = ""
        ElseIf PrpLst.Count = 6 Then
            CloNor.Text = PrpLst(0)
            CloEas.Text = PrpLst(1)
            CloAzi.Text = PrpLst(2)
            CloDis.Text = PrpLst(3)
            CloTot.Text = PrpLst(4)
            CloRat.Text = PrpLst(5)
        End If
        CloLyo.ResumeLayout()
    End Sub

    ''' <summary>
    ''' Appends entries to DesCol without clearing it first, so repeated calls add duplicates. One
    ''' record variable is refilled before each Add.
    ''' </summary>
    Private Sub CollectDesc()
        Dim PntDes As PntDesRec = Nothing
        Dim Filter As SelectionFilter
        Dim FilLst As List(Of TypedValue) = New List(Of TypedValue)
        ' DXF group 410 set to MODEL limits the selection to model space, and group 0 limits it to
        ' the listed entity types.
        FilLst.Add(New TypedValue(410, "MODEL"))
        FilLst.Add(New TypedValue(0, "INSERT,LEADER,MTEXT,MULTILEADER,TEXT"))
        Filter = New SelectionFilter(FilLst.ToArray)
        Dim Result As PromptSelectionResult = SupExtEditor.ActEdt().SelectAll(New SelectionFilter(FilLst.ToArray))
        If Result.Status = PromptStatus.OK Then
            Dim GroIds As List(Of ObjectId) = New List(Of ObjectId)(Result.Value.GetObjectIds)
            Dim PntLst As List(Of SupExtEditor.PntLabType) = SupExtEditor.VisibleLabels(GroIds)
            For Each tmpRec As SupExtEditor.PntLabType In PntLst
                ' The label's Y becomes the northing and its X the easting, the same order that
                ' GetPointDes compares.
                PntDes.LocNor = tmpRec.PntLoc.Y
                PntDes.LocEas = tmpRec.PntLoc.X
                PntDes.DesStr = tmpRec.LabStr
                DesCol.Add(PntDes)
            Next
        End If
        Dim Pas As Integer = 0
        SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Scanning Survey Points ... ", False)
        Call GenSystem.DoEvents()
        Dim AllPts As List(Of SurveyPoint) = Points.GetAll
        For Each tmpPnt As SurveyPoint In AllPts
            ' DesSrc 0 reads the full description and 1 reads the raw one. With any other value
            ' Pas stays 0, so no survey points are added.
            If VarDic("DesSrc") = 0 Then
                Pas = tmpPnt.FullDescription.Length
            ElseIf VarDic("DesSrc") = 1 Then
                Pas = tmpPnt.RawDescription.Length
            End If
            If Pas > 0 Then
                PntDes.LocNor = tmpPnt.Northing
                PntDes.LocEas = tmpPnt.Easting
                If VarDic("DesSrc") = 0 Then
                    ' \P is the MTEXT paragraph break; replacing it with a space keeps each
                    ' description on one line.
                    PntDes.DesStr = tmpPnt.FullDescription.Replace("\P", " ")
                ElseIf VarDic("DesSrc") = 1 Then
                    PntDes.DesStr = tmpPnt.RawDescription.Replace("\P", " ")
                End If
                DesCol.Add(PntDes)
            End If
        Next
        SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Scanning Survey Points ... Done.", True)
        Call GenSystem.DoEvents()
        ' The count covers both sources and any entries already in DesCol.
        SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Total of (" & DesCol.Count & ") Descriptions Found.", True)
        Call GenSystem.DoEvents()
    End Sub

    ''' <summary>
    ''' Scans every DesCol entry by plain distance and returns the closest description strictly
    ''' inside SrcRad, or "point" if none is that close. Querying (100,100) against "IP" at 5 units
    ''' and "MON" at 12 units returns "IP"; with SrcRad 4 it returns "point". When two entries are
    ''' equally close, the strict comparison keeps the earlier one.
    ''' </summary>
    Private Function GetPointDes(ByVal PntNor As Double, ByVal PntEas As Double, Optional ByVal SrcRad As Double = 20) As String
        Dim DesAct As String = "point"
        Dim TmpDis As Double
        Dim MinDis As Double = Double.MaxValue
        Dim DirRec As Double
        Dim DirSid As Double
        For Pas As Integer = 0 To DesCol.Count - 1
            DirSid = Math.Abs(PntEas - DesCol.Item(Pas).LocEas)
            DirRec = Math.Abs(PntNor - DesCol.Item(Pas).LocNor)
            TmpDis = Math.Sqrt((DirRec * DirRec) + (DirSid * DirSid))
            If TmpDis < SrcRad Then
                If TmpDis < MinDis Then
                    DesAct = DesCol.Item(Pas).DesStr
                    MinDis = TmpDis
                End If
            End If
        Next
        Return DesAct
    End Function

    ''' <summary>
    ''' Fills date, time, drawing and closure tokens. Now is read separately for each replacement.
    ''' "[Date]" cannot match inside "[DateLong]" because the closing bracket differs, so the order
    ''' of the replacements does not matter.
    ''' </summary>
    Private Function HeaderFooter(ByVal TplStr As String) As String
        Dim OutStr As String = TplStr
        OutStr = OutStr.Replace("[Date]", Format(Now, "Short Date"))
        OutStr = OutStr.Replace("[DateLong]", Format(Now, "Long Date"))
        OutStr = OutStr.Replace("[Time]", Format(Now, "h:mm tt"))
        OutStr = OutStr.Replace("[TimeLong]", Format(Now, "Long Time"))
        OutStr = OutStr.Replace("[DwgName]", SupExtEditor.DwgName(SupExtEditor.ActEdt()))
        OutStr = OutStr.Replace("[DwgPath]", SupExtEditor.DwgPath(SupExtEditor.ActEdt()))
        OutStr = OutStr.Replace("[CloNor]", CloNor.Text)
        OutStr = OutStr.Replace("[CloEas]", CloEas.Text)
        OutStr = OutStr.Replace("[CloAzi]", CloAzi.Text)
        OutStr = OutStr.Replace("[CloDis]", CloDis.Text)
        OutStr = OutStr.Replace("[CloTot]", CloTot.Text)
        OutStr = OutStr.Replace("[CloRat]", CloRat.Text)
        Return OutStr
    End Function

    ''' <summary>
    ''' Converts an azimuth measured clockwise from north into a quadrant bearing. For 135.5 the
    ''' second branch gives a south-east angle of 44.5, written as S 44°30'00" E. For 250 the last
    ''' branch gives S 70° W. Exactly 90 falls in the first branch and gives N 90° E.
    ''' </summary>
    Private Function SpecBearing(ByVal UseAzi As Double, Optional ByVal NumDec As Integer = 0) As String
        Dim SpcAzi As Double
        Dim SpcDeg As String
        Dim SpcMin As String
        Dim SpcSec As String
        Dim OutStr As String = ""
        Dim CrdLet As String
        Dim OthLet As String
        Dim DmsSpc As GenConvert.DmsData
        If UseAzi <= 90 Then
            CrdLet = VarDic("BrgNor")
            OthLet = VarDic("BrgEas")
            SpcAzi = UseAzi
        ElseIf UseAzi <= 180.0 Then
            CrdLet = VarDic("BrgSou")
            OthLet = VarDic("BrgEas")
            SpcAzi = 180.0 - UseAzi
        ElseIf UseAzi >= 270.0 Then
            CrdLet = VarDic("BrgNor")
            OthLet = VarDic("BrgWes")
            SpcAzi = 360.0 - UseAzi
        Else
            CrdLet = VarDic("BrgSou")
            OthLet = VarDic("BrgWes")
            SpcAzi = UseAzi - 180.0
        End If
        DmsSpc = GenConvert.Dd2DmsData(SpcAzi, NumDec)
        ' In word mode each part is rounded to a whole number before NumberAsText, so fractional
        ' seconds are lost.
        If VarDic("WrdBrg") = False Then
            SpcDeg = DmsSpc.Degrees
            SpcMin = DmsSpc.Minutes
            SpcSec = DmsSpc.Seconds
        Else
            SpcDeg = NumberAsText(Format(CInt(DmsSpc.Degrees), "0"), "")
            SpcMin = NumberAsText(Format(CInt(DmsSpc.Minutes), "0"), "")
            SpcSec = NumberAsText(Format(CInt(DmsSpc.Seconds), "0"), "")
        End If
        OutStr = CrdLet & SpcDeg & VarDic("BrgDeg") & SpcMin & VarDic("BrgMin") & SpcSec & VarDic("BrgSec") & OthLet
        ' %%d is AutoCAD's degree code; it is turned into a real degree sign here only if BrgDeg
        ' contains it. SpecDmsAng does not make this replacement.
        OutStr = OutStr.Replace("%%d", "°")
        ' The override compares exactly, so only exact 0, 90, 180, 270 or 360 become the fixed
        ' English words; 89.9999 still gets a quadrant bearing.
        If VarDic("CrdOvr") = True Then
            Select Case UseAzi
                Case 0.0 : OutStr = "North"
                Case 90.0 : OutStr = "East"
                Case 180.0 : OutStr = "South"
                Case 270.0 : OutStr = "West"
                Case 360.0 : OutStr = "North"
            End Select
        End If
        Return OutStr
    End Function

    ''' <summary>
    ''' Same degree-minute-second formatting and word mode as SpecBearing, but without quadrant
    ''' letters or the %%d replacement.
    ''' </summary>
    Private Function SpecDmsAng(ByVal UseAng As Double, ByVal NumDec As Integer) As String
        Dim AngDeg As String
        Dim AngMin As String
        Dim AngSec As String
        Dim DmsSpc As GenConvert.DmsData
        Dim OutStr As String = ""
        DmsSpc = GenConvert.Dd2DmsData(UseAng, NumDec)
        If VarDic("WrdBrg") = False Then
            AngDeg = DmsSpc.Degrees
            AngMin = DmsSpc.Minutes
            AngSec = DmsSpc.Seconds
        Else
            AngDeg = NumberAsText(Format(CInt(DmsSpc.Degrees), "0"), "")
            AngMin = NumberAsText(Format(CInt(DmsSpc.Minutes), "0"), "")
            AngSec = NumberAsText(Format(CInt(DmsSpc.Seconds), "0"), "")
        End If
        OutStr = AngDeg & VarDic("BrgDeg") & AngMin & VarDic("BrgMin") & AngSec & VarDic("BrgSec")
        Return OutStr
    End Function

    ''' <summary>
    ''' Formats a number with a mask and can spell it out. In hundredths mode, 125.50 with mask 0.00
    ''' splits into "125" and "50" and becomes the words for each, joined by " and " and followed by
    ''' " Hundredths".
    ''' </summary>
    Private Function SpecFormat(ByVal UseDis As Double, ByVal FmtStr As String, ByVal UseWds As Boolean) As String
        Dim InfStr As String
        Dim OutStr As String = ""
        Dim IntStr As String
        Dim DecStr As String
        Dim DecVal As List(Of String)
        If UseWds Then
            InfStr = Format(UseDis, FmtStr)
            If VarDic("HunWds") = False Then
                OutStr = NumberAsText(InfStr, "")
            Else
                ' This branch expects a period in the formatted text; DecVal(1) is the part after
                ' the first period.
                DecVal = New List(Of String)(InfStr.Split("."c))
                IntStr = NumberAsText(DecVal(0), "").Trim
                DecStr = NumberAsText(DecVal(1), "").Trim
                OutStr = IntStr & " and " & DecStr & " Hundredths"
            End If
        Else
            OutStr = Format(UseDis, FmtStr)
        End If
        ' A trailing period is removed, so "125." becomes "125".
        If OutStr.EndsWith(".") Then
            OutStr = Mid(OutStr, 1, OutStr.Length - 1)
        End If
        Return OutStr
    End Function

    Private Sub FntNam_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FntNam.SelectedIndexChanged
        If IsInit = False Then RtfFontChange()
    End Sub

    Private Sub FntSiz_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FntSiz.TextChanged
        If IsInit = False Then RtfFontChange()
    End Sub

    ''' <summary>
    ''' An empty size is ignored. The new font keeps the style of the selection, or the box's style
    ''' when the selection mixes fonts, and applies to the whole box.
    ''' </summary>
    Private Sub RtfFontChange()
        If FntSiz.Text.Length > 0 Then
            Try
                RtfBox.Font = New Font(FntNam.Text, GenStrings.ToSingle(FntSiz.Text), If(RtfBox.SelectionFont IsNot Nothing, RtfBox.SelectionFont.Style, RtfBox.Font.Style))
            Catch ex As ArgumentException
                MessageBox.Show(ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Finally
                RtfBox.Focus()
            End Try
        End If
    End Sub

    Private Sub RtfCen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrCen.Click
        RtfBox.SelectionAlignment = HorizontalAlignment.Center
    End Sub

    Private Sub RtfLft_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrLft.Click
        RtfBox.SelectionAlignment = HorizontalAlignment.Left
    End Sub

    Private Sub RtfRgt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrRgt.Click
        RtfBox.SelectionAlignment = HorizontalAlignment.Right
    End Sub

    Private Sub FntBld_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrBld.Click
        Call RtbChangeStyle(FontStyle.Bold)
    End Sub

    Private Sub RtfBul_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrBul.Click
        RtfBox.SelectionBullet = Not RtfBox.SelectionBullet
    End Sub

    ''' <summary>
    ''' SelectionFont is Nothing when the selection mixes fonts, and then nothing happens. Xor
    ''' switches only the given style: Bold|Italic Xor Bold leaves Italic.
    ''' </summary>
    Private Sub RtbChangeStyle(ByVal fs As FontStyle)
        If RtfBox.SelectionFont Is Nothing Then Return
        RtfBox.SelectionFont = New Font(RtfBox.SelectionFont.Name, RtfBox.SelectionFont.Size, RtfBox.SelectionFont.Style Xor fs)
    End Sub

    Private Sub RtfFil_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RtfFil.Click
        Using SleColorDialog As ColorDialog = New ColorDialog
            If SleColorDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
                RtfBox.SelectionBackColor = SleColorDialog.Color
            End If
        End Using
    End Sub

    Private Sub RtfInd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrInd.Click
        ' SelectionIndent is in pixels, so each click moves the indent by one pixel.
        RtfBox.SelectionIndent += 1
    End Sub

    Private Sub RtfIta_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrIta.Click
        Call RtbChangeStyle(FontStyle.Italic)
    End Sub

    Private Sub RtfOut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrOut.Click
        RtfBox.SelectionIndent -= 1
    End Sub

    Private Sub RtfTxt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RtfTxt.Click
        Using SleColorDialog As ColorDialog = New ColorDialog
            If SleColorDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
                RtfBox.SelectionColor = SleColorDialog.Color
            End If
        End Using
    End Sub

    Private Sub RtfUnd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrUdl.Click
        Call RtbChangeStyle(FontStyle.Underline)
    End Sub

    Private Sub TbrAcd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrAcd.Click
        SupExtRichTextBox.SendToMtext(RtfBox)
    End Sub

    Private Sub TbrBro_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrBro.Click
        Call GenRichTextBox.SendToBrowser(RtfBox)
    End Sub

    Private Sub TbrCpy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrCpy.Click
        RtfBox.Copy()
        RtfBox.Focus()
    End Sub

    Private Sub TbrCut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrCut.Click
        RtfBox.Cut()
        RtfBox.Focus()
    End Sub

    Private Sub TbrFnd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrFnd.Click
        Call GenRichTextBox.FindDialog(RtfBox)
    End Sub

    ''' <summary>
    ''' Loads the image, puts it on the clipboard (replacing its contents) and pastes it as a bitmap
    ''' if the box accepts that format. Any load or paste error shows one general message, and the
    ''' image is disposed in every case.
    ''' </summary>
    Private Sub TbrImg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrImg.Click
        Dim SleOpenFileDialog As OpenFileDialog
        Dim ImgFmn As DataFormats.Format
        Dim ImgFln As String
        Dim ImgObj As Image = Nothing
        SleOpenFileDialog = New OpenFileDialog()
        SleOpenFileDialog.Filter = "All Supported Images|*.jpg;*.bmp;*.emf;*.gif;*.png;*.tif|" & "Joint Photographic Experts Group (*.jpg)|*.jpg|" & "CompuServe Gif (*.gif)|*.gif|" & "Portable Network Graphics (*.png)|*.png|" & "Tagged Image File (*.tif)|*.tif|" & "Enhanced Metafile (*.emf)|*.emf|" & "ZSoft PaintBrush (*.pcx)|*.pcx|" & "Windows Bitmap (*.bmp)|*.bmp"
        SleOpenFileDialog.Title = "Insert Image File"
        If SleOpenFileDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ImgFln = SleOpenFileDialog.FileName
            If GenStrings.IsValid(ImgFln) Then
                Try
                    ImgObj = Image.FromFile(ImgFln)
                    ' True keeps the data on the clipboard after the application exits.
                    Clipboard.SetDataObject(ImgObj, True)
                    ImgFmn = DataFormats.GetFormat(DataFormats.Bitmap)
                    If RtfBox.CanPaste(ImgFmn) Then
                        RtfBox.Paste(ImgFmn)
                    End If
                Catch ex As Exception
                    MessageBox.Show("Unable to insert image format selected.", Me.Text, MessageBoxButtons.OK)
                Finally
                    If ImgObj IsNot Nothing Then ImgObj.Dispose()
                End Try
            End If
        End If
    End Sub

    Private Sub TbrNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrNew.Click
        RtfBox.ResetText()
    End Sub

    Private Sub TbrOpn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrOpn.Click
        Dim DocExt As String
        Dim SleOpenFileDialog As OpenFileDialog
        SleOpenFileDialog = New OpenFileDialog()
        SleOpenFileDialog.Filter = "All Supported Formats|*.htm;*.rtf;*.txt|" & "Hypertext Markup Language (*.htm)|*.htm|" & "Rich Text Format (*.rtf)|*.rtf|" & "Plain Text Format (*.txt)|*.txt"
        SleOpenFileDialog.Title = "Open Document"
        ' Index 3 preselects the RTF entry; the index counts from 1, starting with the combined
        ' entry.
        SleOpenFileDialog.FilterIndex = 3
        If SleOpenFileDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
            DocExt = Path.GetExtension(SleOpenFileDialog.FileName).ToUpper
            ' The extension is compared in upper case; any extension other than these three loads
            ' nothing.
            Select Case DocExt
                Case ".HTM" : Call GenRichTextBox.SetHtml(RtfBox, File.ReadAllText(SleOpenFileDialog.FileName))
                Case ".RTF" : RtfBox.LoadFile(SleOpenFileDialog.FileName, RichTextBoxStreamType.RichText)
                Case ".TXT" : RtfBox.LoadFile(SleOpenFileDialog.FileName, RichTextBoxStreamType.PlainText)
            End Select
        End If
        RtfBox.Focus()
    End Sub

    Private Sub TbrPst_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrPst.Click
        RtfBox.Paste()
        RtfBox.Focus()
    End Sub

    Private Sub TbrRed_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrRed.Click
        RtfBox.Redo()
        RtfBox.Focus()
    End Sub

    ''' <summary>
    ''' Reverses the boundary's vertex order and rebuilds the whole document through ProcessPair,
    ''' which replaces any edits made in the box. Nothing happens if the box is empty.
    ''' </summary>
    Private Sub TbrRev_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrRev.Click
        If RtfBox.Text.Length > 0 Then
            Using Tra As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction
                If BndPln IsNot Nothing AndAlso BndPln.NumberOfVertices > 0 Then
                    SupExtPolyline.Reverse(BndPln)
                    Call ProcessPair()
                End If
            End Using
        Else
            MsgBox("Nothing to Reverse", MsgBoxStyle.Information, Me.Text)
        End If
    End Sub

    Private Sub TbrSav_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrSav.Click
        Dim DocExt As String
        Dim SleSaveFileDialog As SaveFileDialog
        SleSaveFileDialog = New SaveFileDialog()
        SleSaveFileDialog.Filter = "Hypertext Markup Language (*.htm)|*.htm|" & "Rich Text Format (*.rtf)|*.rtf|" & "Plain Text Format (*.txt)|*.txt"
        ' Index 2 preselects Rich Text Format.
        SleSaveFileDialog.FilterIndex = 2
        SleSaveFileDialog.Title = "Save Document"
        If SleSaveFileDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
            DocExt = Path.GetExtension(SleSaveFileDialog.FileName).ToUpper
            Select Case DocExt
                Case ".HTM" : My.Computer.FileSystem.WriteAllText(SleSaveFileDialog.FileName, GenRichTextBox.GetHtml(RtfBox), False)
                Case ".RTF" : RtfBox.SaveFile(SleSaveFileDialog.FileName, RichTextBoxStreamType.RichText)
                Case ".TXT" : RtfBox.SaveFile(SleSaveFileDialog.FileName, RichTextBoxStreamType.PlainText)
            End Select
        End If
        RtfBox.Focus()
    End Sub

    Private Sub TbrSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrExt.Click
        RtfBox.Select(0, RtfBox.TextLength)
        RtfBox.Focus()
    End Sub

    ''' <summary>
    ''' Speaks the box's plain text into the chosen wave file, and only when that text passes
    ''' GenStrings.IsValid.
    ''' </summary>
    Private Sub TbrSpk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrWav.Click
        Dim AllTxt As String = RtfBox.Text
        If GenStrings.IsValid(AllTxt) Then
            Using SaveFileDialog As New SaveFileDialog
                SaveFileDialog.Filter = "Wave Audio Files (*.wav)|*.wav"
                SaveFileDialog.Title = "Specify Audio File"
                If SaveFileDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
                    Call GenSpeech.Speak(AllTxt, SaveFileDialog.FileName)
                End If
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Hides the form so the user can pick an object in the drawing, and shows it again whether or
    ''' not the pick succeeds. Text read from an entity allowed by AddAllowed goes through the
    ''' clipboard, replacing its contents, and is pasted at the caret.
    ''' </summary>
    Private Sub TbrTxt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrTxt.Click
        Dim InpRes As PromptEntityResult
        Call SupExtEditor.FormHide(SupExtEditor.ActEdt(), Me, False)
        Dim OutOpt As PromptEntityOptions = New PromptEntityOptions("DS> Select Annotation Object:")
        OutOpt.SetRejectMessage("Selection Error !!!")
        Call SupExtEntity.AddAllowed(OutOpt)
        InpRes = SupExtEditor.ActEdt().GetEntity(OutOpt)
        If InpRes.Status = PromptStatus.OK Then
            Using subTra As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction()
                ' The entity is opened only for reading, so nothing is written to the drawing.
                Dim subEnt As Entity = InpRes.ObjectId.GetObject(OpenMode.ForRead)
                Dim subTxt As String
                If SupExtEntity.HasText(subEnt) = True Then
                    subTxt = SupExtEntity.GetText(subEnt, True)
                    If subTxt.Length > 0 Then
                        My.Computer.Clipboard.SetText(subTxt)
                        RtfBox.Paste()
                    End If
                End If
            End Using
        End If
        Call SupExtEditor.FormShow(SupExtEditor.ActEdt(), Me, False)
    End Sub

    Private Sub TbrUnd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrUnd.Click
        RtfBox.Undo()
        RtfBox.Focus()
    End Sub

End Class
