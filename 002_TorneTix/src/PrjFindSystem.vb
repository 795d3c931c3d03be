' Finds the coordinate systems whose extents enclose a given point and lists them in a grid inside
' AutoCAD. The point comes from the two coordinate text boxes, which the user types in, picks in
' the drawing, or fills from the centre of the drawing extents. PrcDat_Click passes that point and
' the drawing unit value read at load to FindSystems, optionally narrows the codes with a Like
' pattern, and adds a row for each system's details. Accept writes the selected code to the
' drawing, and the toolbar exports the grid, including a KML of the point converted for each
' listed system.
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports System.IO
Imports DotNetSupp
Public Class PrjFindSystem

#Region "Declarations"

    ''' <summary>
    ''' Key passed to ActEdt.ShowHelp to open this dialog's help topic.
    ''' </summary>
    Private ObjKey As String = "PrjFndSys"
    ''' <summary>
    ''' Filled from SystemDetails.UniVal when the form loads and passed to every FindSystems call;
    ''' it stays 0 until the load handler has run.
    ''' </summary>
    Private DwgUni As Integer = 0

#End Region

#Region "Toolbar"

    Private Sub Accept_Click(ByVal sender As System.Object, _
                             ByVal e As System.EventArgs) Handles Accept.Click

        If ResGrd.SelectedRows.Count = 1 Then
            ' Column 0 is NamCol, the system code. With FullRowSelect and MultiSelect off, the
            ' single selected row is the one read.
            Dim StrCod As String = CType(ResGrd.Item(0, ResGrd.SelectedRows(0).Index).Value, String)
            ' DwgCodeSet runs inside a transaction that is committed, so the code assignment is
            ' kept in the drawing.
            Using DbsDbs As Transaction = ActDbs.TransactionManager.StartTransaction()
                DwgCodeSet(StrCod)
                DbsDbs.Commit()
            End Using
            ActEdt.EchoString("DS> [" & StrCod & "] Current System Assigned", True)
        End If

    End Sub

    Private Sub MainForm_FormClosing(ByVal sender As Object, _
                                     ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

    End Sub

    Private Sub MainForm_Load(ByVal sender As Object, _
                              ByVal e As System.EventArgs) Handles MyBase.Load

        If ActEdt.DarkTheme Then
            GenForms.SetDark(Me, AppUseBlu)
        End If
        ' The product prefix is added to the caption only when no debugger is attached.
        If System.Diagnostics.Debugger.IsAttached = False Then
            Me.Text = "MapWorks " & Me.Text
        End If

        Using DbsDbs As Transaction = ActDbs.TransactionManager.StartTransaction()
            DwgUni = SystemDetails.UniVal
            DbsDbs.Commit()
        End Using

    End Sub

    Private Sub PrcDat_Click(ByVal sender As System.Object, _
                             ByVal e As System.EventArgs) Handles PrcDat.Click

        Dim WldPnt As New Point3d(GenStrings.ToDouble(HorTxt.Text), GenStrings.ToDouble(VerTxt.Text), 0)

        Using DbsDbs As Transaction = ActDbs.TransactionManager.StartTransaction()
            Dim PrjLst As List(Of String) = FindSystems(WldPnt, DwgUni)
            ' The filter uses the VB Like operator, so a pattern such as "UTM*" keeps "UTM83-10"
            ' and drops "CA83-I"; an invalid filter text leaves the list unfiltered.
            If GenStrings.IsValid(FltTxt.Text) Then
                Dim FltLst As New List(Of String)
                For Each CodStr As String In PrjLst
                    If CodStr Like FltTxt.Text Then
                        FltLst.Add(CodStr)
                    End If
                Next
                ' The list is refilled in place, so the count and loop below see only the codes
                ' that matched.
                PrjLst.Clear()
                PrjLst.AddRange(FltLst.ToArray)
            End If
            ' The grid is cleared only when something was found, so an empty search leaves the
            ' previous results on screen.
            If PrjLst.Count > 0 Then
                ResGrd.Rows.Clear()
                Dim PrjDat As PrjDatRec = Nothing
                For Each CodStr As String In PrjLst
                    PrjDat = SystemDetails(CodStr)
                    ResGrd.Rows.Add(CodStr, _
                                    PrjDat.EpsCod, _
                                    PrjDat.CrdMin.X, _
                                    PrjDat.CrdMin.Y, _
                                    PrjDat.CrdMax.X, _
                                    PrjDat.CrdMax.Y, _
                                    PrjDat.DesStr)
                Next
                ' Leaves no cell current after filling, so Accept acts only after the user picks a
                ' row.
                ResGrd.CurrentCell = Nothing
                StaLab.Text = "Total of (" & CStr(PrjLst.Count) & ") Systems Found"
            Else
                MsgBox("No Enclosing Systems Found", MsgBoxStyle.Exclamation, Me.Text)
            End If
            ' The transaction is committed whether or not any system was found.
            DbsDbs.Commit()
        End Using

    End Sub

    Private Sub ShoHlp_Click(ByVal sender As System.Object, _
                             ByVal e As System.EventArgs) Handles ShoHlp.Click

        ActEdt.ShowHelp(ObjKey)

    End Sub

    Private Sub TbrCpy_Click(ByVal sender As System.Object, _
                             ByVal e As System.EventArgs) Handles TbrCpy.Click

        ResGrd.SendToClipboard

    End Sub

    Private Sub TbrExl_Click(ByVal sender As System.Object, _
                             ByVal e As System.EventArgs) Handles TbrExl.Click

        ResGrd.SendToExcel(False)

    End Sub

    Private Sub TbrKml_Click(ByVal sender As Object, _
                             ByVal e As EventArgs) Handles TbrKml.Click

        Using SavFleDlg As New SaveFileDialog
            SavFleDlg.Filter = "Keyhole Markup Language (*.kml)|*.kml"
            SavFleDlg.Title = "Designate Output File"
            If SavFleDlg.ShowDialog = Windows.Forms.DialogResult.OK Then
                Dim SrvPtsLst As New List(Of SurveyPoint)
                Dim WldPnt As New Point3d(GenStrings.ToDouble(HorTxt.Text), _
                                          GenStrings.ToDouble(VerTxt.Text), _
                                          0)
                ' Each row's code is read from column 0 and its extents from the named MinEas,
                ' MinNor, MaxEas and MaxNor columns.
                For IntCnt As Integer = 0 To ResGrd.RowCount - 1
                    Dim ColStr As String = CType(ResGrd.Item(0, IntCnt).Value, String)
                    Dim DblEasMin As Double = CDbl(ResGrd.Item("MinEas", IntCnt).Value)
                    Dim DblNorMin As Double = CDbl(ResGrd.Item("MinNor", IntCnt).Value)
                    Dim DblEasMax As Double = CDbl(ResGrd.Item("MaxEas", IntCnt).Value)
                    Dim DblNorMax As Double = CDbl(ResGrd.Item("MaxNor", IntCnt).Value)
                    ' A row is skipped if any extent value is zero, e.g. MinEas 0 with all other
                    ' values set still drops that system.
                    If DblEasMin <> 0 AndAlso DblNorMin <> 0 AndAlso DblEasMax <> 0 AndAlso DblNorMax <> 0 Then
                        ' The same typed point is converted for each system code with "LL84"; a
                        ' result whose IsValid is false is dropped rather than written.
                        Dim XfsPnt As Point3d = TransformPoint(ColStr, "LL84", WldPnt)
                        If XfsPnt.IsValid Then
                            Dim SrvPnt As New SurveyPoint
                            ' The system code becomes the point name, and Y and X go into Northing
                            ' and Easting.
                            SrvPnt.Point = ColStr
                            SrvPnt.Northing = XfsPnt.Y
                            SrvPnt.Easting = XfsPnt.X
                            SrvPtsLst.Add(SrvPnt)
                        End If
                    End If
                Next
                If SrvPtsLst.Count > 0 Then
                    ' Any existing file at the chosen path is removed before export.
                    File.Delete(SavFleDlg.FileName)
                    Dim PtsFle As New PointFile
                    PtsFle.SurveyPoints = SrvPtsLst
                    PtsFle.Export(SavFleDlg.FileName)
                    PtsFle = Nothing
                    ' The file is opened with its associated application only if the export
                    ' actually produced it.
                    If File.Exists(SavFleDlg.FileName) Then
                        Process.Start(SavFleDlg.FileName)
                    End If
                End If
            End If
        End Using

    End Sub

    Private Sub TbrPrt_Click(ByVal sender As System.Object, _
                             ByVal e As System.EventArgs) Handles TbrPrt.Click

        ResGrd.SendToBrowser

    End Sub

    Private Sub TbrSav_Click(ByVal sender As System.Object, _
                             ByVal e As System.EventArgs) Handles TbrSav.Click

        ResGrd.SendToFile

    End Sub

    Private Sub TbrTbl_Click(ByVal sender As System.Object, _
                             ByVal e As System.EventArgs) Handles TbrTbl.Click

        ResGrd.SendToTable

    End Sub

    Private Sub TbrWrd_Click(ByVal sender As System.Object, _
                             ByVal e As System.EventArgs) Handles TbrWrd.Click

        ResGrd.SendToWord(False)

    End Sub

    Private Sub UseExt_Click(ByVal sender As System.Object, _
                             ByVal e As System.EventArgs) Handles UseExt.Click

        Using DbsDbs As Transaction = ActDbs.TransactionManager.StartTransaction()
            ' Extents are recalculated first so that Extmin and Extmax match the current drawing
            ' contents.
            ActDbs.UpdateExt(False)
            Dim DbsExt As New Extents3d
            DbsExt.AddPoint(ActDbs.Extmin)
            DbsExt.AddPoint(ActDbs.Extmax)
            ' The centre of the extents becomes the search point, e.g. Extmin (0,0) and Extmax
            ' (100,50) give 50.00 and 25.00 in the boxes.
            Dim PntBse As Point3d = DbsExt.Center
            VerTxt.Text = PntBse.Y.ToString("F2")
            HorTxt.Text = PntBse.X.ToString("F2")
            DbsDbs.Commit()
        End Using

    End Sub

    Private Sub UseWin_Click(ByVal sender As Object, _
                             ByVal e As System.EventArgs) Handles UseWin.Click

        ' The form is hidden so the user can pick in the drawing, and it is shown again whatever
        ' the prompt result.
        ActEdt.FormHide(Me, False)
        Dim PntOpt As New PromptPointOptions(vbCrLf & "DS> First Corner:")
        Dim PntRes As PromptPointResult = ActEdt.GetPoint(PntOpt)
        ' A cancelled or failed pick leaves both text boxes unchanged.
        If PntRes.Status = PromptStatus.OK Then
            VerTxt.Text = PntRes.Value.Y.ToString("F2")
            HorTxt.Text = PntRes.Value.X.ToString("F2")
        End If
        ActEdt.FormShow(Me, False)

    End Sub

#End Region

End Class
