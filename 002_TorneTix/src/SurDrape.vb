' Drapes selected drawing objects onto a chosen surface by replacing each vertex's Z with the
' surface elevation at its XY plus a vertical offset, then writing the points back. On load, the
' surface list is filled from a name dictionary and the interval is restored from the registry;
' closing the form saves the interval again. SelObj fills OidLst, which Accept then edits inside
' one transaction before closing the form.
Imports System.IO
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp

Public Class SurDrape

    Private Sub Accept_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Accept.Click
        'Vars
        Dim toPnts As New Point3d
        'List
        Dim outLst As List(Of Point3d)
        Dim inPnts As List(Of Point3d)
        'Double
        Dim doubInt As Double = Math.Abs(Val(IntVal.Text))
        Dim newDat As DateTime = Now
        'Edit all items
        ProgressInit(ActEdt, "Processing: ", OidLst.Count)
        EchoString(ActEdt, "DS> Draping Objects ... ", False)
        GenSystem.DoEvents()
        ' All objects share this one transaction. If an error occurs before the commit, disposing
        ' the transaction discards every edit, not just the one for the failing object.
        Using actTrn As Transaction = ActDbs.TransactionManager.StartTransaction()
            For Each actOid As ObjectId In OidLst
                'Get object
                Dim actObj As Entity = CType(actOid.GetObject(OpenMode.ForWrite), Entity)
                'Get points
                inPnts = SupExtTransform.GetPoints(actObj.ObjectId)
                'Assign size
                outLst = New List(Of Point3d)(inPnts.Count)
                For Each actPnt As Point3d In inPnts
                    Dim dblVal As Double = Surfaces.ElevAtPoint(actPnt, SurNam.Text)
                    ' An elevation of -9999 or lower means the surface has no value at that point,
                    ' so the vertex keeps its original Z. For example, vertex (10,20,5) with
                    ' elevation 100 and offset 1.5 becomes (10,20,101.5).
                    If dblVal > -9999 Then
                        'Put new Z value in
                        toPnts = New Point3d(actPnt.X, actPnt.Y, dblVal + GenStrings.ToDouble(VerOfs.Text))
                        outLst.Add(toPnts)
                    Else
                        'Add point
                        outLst.Add(actPnt)
                    End If
                Next actPnt
                'Write points back
                SupExtTransform.SetPoints(actObj.ObjectId, outLst, 1)
                ProgressBump(ActEdt)
            Next actOid
            actTrn.Commit()
        End Using
        ' Reports the elapsed time since newDat in seconds, with four decimals.
        EchoString(ActEdt, "DS> Draping Objects ... " & Now.Subtract(newDat).TotalSeconds.ToString("0.0000 Seconds"), True)
        GenSystem.DoEvents()
        Me.Close()
    End Sub
    Private Sub Cancel_Click(ByVal sender As Object, ByVal e As EventArgs) _
    Handles Cancel.Click
        Me.Close()
    End Sub
    Private Sub IntPik_Click(ByVal sender As Object, ByVal e As EventArgs) _
    Handles IntPik.Click
        Dim tmpOpt As New PromptDistanceOptions(vbCrLf & "DS> Interval:")
        Dim tmpRes As PromptDoubleResult
        'Setup options
        tmpOpt.AllowZero = False
        tmpOpt.AllowNegative = False
        tmpRes = ActEdt.GetDistance(tmpOpt)
        If tmpRes.Status = PromptStatus.OK Then
            ' The n2 format rounds to two decimals and may add culture group separators.
            IntVal.Text = tmpRes.Value.ToString("n2")
        End If
    End Sub
    Private Sub MainForm_FormClosing(ByVal sender As System.Object, _
                                     ByVal e As System.Windows.Forms.FormClosingEventArgs) _
                                     Handles MyBase.FormClosing
        ' Stored under ObjKey, so the next load restores it; the default is 25.0.
        GenRegistry.RegPutValue("MapWorks", ObjKey, "IntVal", IntVal.Text)
    End Sub
    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As EventArgs) _
    Handles MyBase.Load
        If DarkTheme(ActEdt) = True Then GenForms.SetDark(Me, AppUseBlu)
        If Not Diagnostics.Debugger.IsAttached Then Me.Text = "MapWorks " & Me.Text
        'Set value
        IntVal.Text = GenRegistry.RegGetValue("MapWorks", ObjKey, "IntVal", "25.0")
        'Load surface data
        Using actTrn As Transaction = ActDbs.TransactionManager.StartTransaction()
            SurNam.Items.AddRange(KeyArray(GetNameDict))
            If SurNam.Items.Count > 0 Then
                ' With no surfaces, Accept stays disabled, and SelObj cannot enable it either.
                SurNam.Text = SurNam.Items(0)
            Else
                Accept.Enabled = False
            End If
            'Check if any matching text name is available
            If SurNam.Items.Count > 0 Then
                Dim actNam As String = Path.GetFileNameWithoutExtension(ActDbs.Filename)
                ' A surface whose name matches the drawing's file name is preferred over the first
                ' entry.
                If SurNam.Items.Contains(actNam) = True Then
                    SurNam.Text = actNam
                Else
                    SurNam.SelectedIndex = 0
                End If
            End If
        End Using 'actTrn
    End Sub

    Private Sub SelObj_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SelObj.Click
        'Hide form
        FormHide(ActEdt, Me, False)
        Dim actFlt As SelectionFilter
        Dim objLst As New List(Of TypedValue)
        Dim actRes As PromptSelectionResult
        Dim tmpFlt As TypedValue
        'Incorporate selection filter
        tmpFlt = New TypedValue(0, "3DFACE,3DPOLYLINE,ARC,CIRCLE,ELLIPSE,IMAGE,INSERT,LINE,LWPOLYLINE,MLINE,MTEXT,POINT,POLYLINE,SOLID")
        objLst.Add(tmpFlt)
        actFlt = New SelectionFilter(objLst.ToArray())
        actRes = ActEdt.GetSelection(actFlt)
        If actRes.Status = PromptStatus.OK Then
            ' Replaces any earlier selection instead of adding to it.
            OidLst = New List(Of ObjectId)(actRes.Value.GetObjectIds())
            ResStr.Text = "(" & OidLst.Count.ToString() & ") Objects"
            Accept.Enabled = SurNam.Items.Count > 0
        End If
        ' The form is shown again whatever the selection result was.
        FormShow(ActEdt, Me, False)
    End Sub

    ''' <summary>
    ''' Shared between SelObj, which fills it, and Accept, which edits it.
    ''' </summary>
    Private OidLst As New List(Of ObjectId)
    ''' <summary>
    ''' Used as both the registry key and the help topic.
    ''' </summary>
    Private ObjKey As String = "SurDrpObj"

    Private Sub ShoHlp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub
End Class
