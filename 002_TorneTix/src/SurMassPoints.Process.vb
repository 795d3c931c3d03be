#Region "Imports"
Imports System.IO

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
#End Region 'Imports

Partial Public Class SurMassPoints

#Region "Process"
    ''' <summary>
    ''' Runs the listed files in turn. Each is copied to a work file of records (class byte, then
    ''' easting, northing and elevation doubles) in the drawing's coordinate system, LAS and LAZ
    ''' clouds keeping only the checked classes, and the checked filters then run on it in the
    ''' order of the form. Drawn points go into the drawing file by file, on the class layers for
    ''' clouds and on PntLay for the other files. The other outputs gather the survivors of every
    ''' file and are written once at the end. Stop ends the run before the next file and skips the
    ''' output.
    ''' </summary>
    Private Sub DoProcess()
        Dim ClsLim As New List(Of Byte)
        For ClsIdx As Integer = 0 To ClaGrd.RowCount - 1
            If ClaGrd(0, ClsIdx).Value Then ClsLim.Add(ClsIdx)
        Next

        Try
            Using OutCld As New CloudFile
                For FilIdx As Integer = 0 To PrcGrd.RowCount - 1
                    If Not PrcAct Then Exit For

                    Dim FilNam As String = PrcGrd("FilNam", FilIdx).Value.ToString
                    Dim SrcFil As String = Path.Combine(PrcGrd("PthNam", FilIdx).Value.ToString, FilNam)
                    Dim SrcSys As String = PrcGrd("CrdSys", FilIdx).Value & ""
                    Dim IsCld As Boolean = DotNetSupp.GenSystem.ExtContains(CloudSupport.CldImportFilters, Path.GetExtension(FilNam))

                    StaLab.Text = "Reading " & FilNam
                    DotNetSupp.GenForms.SetValue(CurPro, 0)
                    DotNetSupp.GenSystem.DoEvents()

                    ' Copy To Work File
                    Dim WrkFil As String = Path.GetTempFileName
                    Dim WrkCnt As UInteger = 0

                    Using SrcCld As New CloudFile
                        If IsCld Then
                            SrcCld.ClassLimits = ClsLim
                            SrcCld.Import(SrcFil)
                        Else
                            SrcCld.AddList(Surfaces.QuickCollect(New List(Of String)({SrcFil})))
                        End If

                        Dim PrjXfm As ProjectX = Nothing
                        If DotNetSupp.GenStrings.IsValid(SrcSys) AndAlso DotNetSupp.GenStrings.IsValid(DwgCod) AndAlso
                           Not SrcSys.ToUpper.Equals(DwgCod.ToUpper) Then PrjXfm = New ProjectX(SrcSys, DwgCod)

                        Using Wrt As BinaryWriter = New BinaryWriter(File.Open(WrkFil, FileMode.Create))
                            For RecIdx As Integer = 0 To SrcCld.Count - 1
                                Dim CurRec As CloudSupport.CloudPoint = SrcCld.Record(RecIdx)
                                If CurRec.S <> CloudSupport.PointState.Active Then Continue For

                                If PrjXfm IsNot Nothing Then PrjXfm.TransformXYZ(CurRec.X, CurRec.Y, CurRec.Z)

                                DotNetSupp.GenBinary.WriteByte(Wrt, CByte(CurRec.C), 1)
                                DotNetSupp.GenBinary.WriteDouble(Wrt, CurRec.X, 1)
                                DotNetSupp.GenBinary.WriteDouble(Wrt, CurRec.Y, 1)
                                DotNetSupp.GenBinary.WriteDouble(Wrt, CurRec.Z, 1)
                                WrkCnt = WrkCnt + 1

                                UpdatePerc(CShort(RecIdx * 100L \ SrcCld.Count))
                            Next RecIdx
                        End Using

                        If PrjXfm IsNot Nothing Then PrjXfm.Dispose()
                    End Using

                    PrcGrd("TotPts", FilIdx).Value = WrkCnt.ToString

                    ' Apply Filters
                    StaLab.Text = "Filtering " & FilNam
                    DotNetSupp.GenSystem.DoEvents()

                    If BndApp.Checked Then FilterBoundary(WrkFil, WrkCnt)
                    If DisApp.Checked Then FilterDistance(WrkFil, WrkCnt)
                    If ElvApp.Checked Then FilterElevations(WrkFil, WrkCnt)
                    If FacApp.Checked Then FilterFactor(WrkFil, WrkCnt)
                    If IntApp.Checked Then FilterThrowout(WrkFil, WrkCnt)

                    ' Collect Survivors
                    Dim RecLst As New List(Of CloudSupport.CloudPoint)
                    Using Rdr As BinaryReader = New BinaryReader(File.Open(WrkFil, FileMode.Open, FileAccess.Read))
                        For RecIdx As Long = 1 To WrkCnt
                            Dim Cls As Byte = Rdr.ReadByte
                            Dim Est As Double = Rdr.ReadDouble
                            Dim Nth As Double = Rdr.ReadDouble
                            RecLst.Add(New CloudSupport.CloudPoint(Cls, Nth, Est, Rdr.ReadDouble))
                        Next RecIdx
                    End Using
                    File.Delete(WrkFil)

                    DotNetSupp.GenForms.SetValue(CurPro, 100)

                    If OutPts.Checked Then
                        StaLab.Text = "Drawing " & WrkCnt & " Points of " & FilNam
                        DotNetSupp.GenSystem.DoEvents()
                        DrawRecords(RecLst, IsCld)
                        DotNetSupp.GenForms.SetValue(OutPro, (FilIdx + 1) * 100 \ PrcGrd.RowCount)
                    Else
                        OutCld.AddList(RecLst)
                    End If

                    DotNetSupp.GenForms.SetValue(OvrPro, (FilIdx + 1) * 100 \ PrcGrd.RowCount)
                Next FilIdx

                If PrcAct AndAlso Not OutPts.Checked Then
                    StaLab.Text = "Writing " & OutCld.Count & " Points"
                    DotNetSupp.GenSystem.DoEvents()
                    WriteOutput(OutCld)
                End If
            End Using

            StaLab.Text = IIf(PrcAct, "Done", "Stopped")
        Finally
            PrcTog.Text = "Start"
            PrcAct = False
        End Try
    End Sub

    ''' <summary>
    ''' Draws the records as points. Cloud records go on the layer of their class in the class grid,
    ''' which is made with the class colour when missing; the others go on PntLay.
    ''' </summary>
    Private Sub DrawRecords(ByVal RecLst As List(Of CloudSupport.CloudPoint), ByVal IsCld As Boolean)
        Dim LayDic As New Dictionary(Of Short, ObjectId)

        Using Trn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            Dim ModSpc As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)

            For Each CurRec As CloudSupport.CloudPoint In RecLst
                If Not LayDic.ContainsKey(CurRec.C) Then
                    If IsCld Then
                        LayDic.Add(CurRec.C, SupExtDatabase.LayerAdd(SupExtDatabase.ActDbs, ClaGrd(2, CurRec.C).Value, DotNetSupp.GenStrings.ToInteger(ClaGrd(3, CurRec.C).Value)))
                    Else
                        LayDic.Add(CurRec.C, SupExtDatabase.LayerAdd(SupExtDatabase.ActDbs, PntLay.Text, -1))
                    End If
                End If

                Dim NewPnt As New DBPoint(New Point3d(CurRec.X, CurRec.Y, CurRec.Z))
                NewPnt.SetDatabaseDefaults()
                NewPnt.LayerId = LayDic(CurRec.C)

                ModSpc.AppendEntity(NewPnt)
                Trn.AddNewlyCreatedDBObject(NewPnt, True)
            Next CurRec

            Trn.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Writes the gathered points: a cloud file as it is, or a triangulation (with the selected
    ''' breaklines) kept in the drawing, or a grid of GrdSiz cells laid on it, or either of these
    ''' written to the output file, whose kind OutFmt holds.
    ''' </summary>
    Private Sub WriteOutput(ByVal OutCld As CloudFile)
        If OutFil.Checked AndAlso OutFmt = "CLD" Then
            OutCld.Export(ExtFil.Text)
            DotNetSupp.GenForms.SetValue(OutPro, 100)
            Exit Sub
        End If

        Using Trn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            Dim PntLst As List(Of Point3d) = OutCld.Points

            Dim SurTin As New TinSurface
            SurTin.Name = TinNam.Text
            SurTin.PrjCod = DwgCod & ""
            SurTin.SetPoints(PntLst)
            If Not SurTin.Build(False) Then
                MsgBox("Fewer Than Three Points Remain, Nothing Written", MsgBoxStyle.Exclamation, Text)
                Exit Sub
            End If
            If BrkLst IsNot Nothing AndAlso BrkLst.Count > 0 Then SurTin.ApplyBreakLines(BrkLst)

            DotNetSupp.GenForms.SetValue(OutPro, 50)

            If OutTin.Checked Then
                SurTin.SaveTin(TinNam.Text)
                SurTin.DoDrawables()
            ElseIf OutFil.Checked AndAlso OutFmt = "TIN" Then
                SurTin.SaveFile(ExtFil.Text)
            Else
                Dim SurGrd As New GridSurface(GrdNam.Text, SupExtPoint3d.Extents(PntLst), CDbl(GrdSiz.Value))
                SurGrd.PrjCod = DwgCod & ""
                SurGrd.ApplyTriangulation(SurTin)

                If OutGrd.Checked Then
                    SurGrd.SaveGrid(GrdNam.Text)
                    SurGrd.DoDrawables()
                Else
                    SurGrd.SaveFile(ExtFil.Text, FilOpt)
                End If
            End If

            Trn.Commit()
        End Using

        If OutTin.Checked Or OutGrd.Checked Then Autodesk.AutoCAD.ApplicationServices.Application.SetSystemVariable("USERS4", "Surfaces")
        DotNetSupp.GenForms.SetValue(OutPro, 100)
    End Sub
#End Region 'Process

End Class
