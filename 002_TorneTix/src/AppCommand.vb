' Defines AutoCAD commands that report a picked entity's class, start a vertex edit, and refresh
' every entity tagged with DSMW_UPDATE extended data. UpdSelLnk collects the tagged ids and passes
' them to ObjectUpdate, which runs the single-id ObjectUpdate overload on each one inside a single
' document lock and transaction. It then swaps identities for any pairs left in SwpDic, erases
' everything queued in DelLst, commits and regenerates the display. The shared lists and the
' AppUpdAct flag carry state through one update run.
Imports DotNetSupp
Imports GemAllp
Imports acApp = Autodesk.AutoCAD.ApplicationServices.Application
Imports acCmp = Autodesk.AutoCAD.Colors
Imports acEdt = Autodesk.AutoCAD.EditorInput
Imports acDbs = Autodesk.AutoCAD.DatabaseServices
Imports acUi = Autodesk.AutoCAD.Ui
Imports acWin = Autodesk.AutoCAD.Windows
Imports acRtm = Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry
Partial Public Class AppCommand
    ''' <summary>
    ''' Ids queued for erasure at the end of ObjectUpdate; the list is cleared at the start of each
    ''' run.
    ''' </summary>
    Private Shared DelLst As New List(Of acDbs.ObjectId)
    Private Shared SurLst As New List(Of acDbs.ObjectId)
    ''' <summary>
    ''' Maps an existing entity id to the id of the entity that should take over its identity;
    ''' cleared at the start of each run.
    ''' </summary>
    Private Shared SwpDic As New Dictionary(Of acDbs.ObjectId, acDbs.ObjectId)
    Public Shared PrjTre As acWin.PaletteSet = Nothing
    Private Shared FltEdt As acWin.PaletteSet = Nothing
    Private Shared LnkIns As acWin.PaletteSet = Nothing
    Private Shared ThuRev As acWin.PaletteSet = Nothing
    Public Shared CurTrk As acWin.PaletteSet = Nothing
    Public Shared GpsTrk As acWin.PaletteSet = Nothing
    Public Shared SelVue As acWin.PaletteSet = Nothing
    Public Shared CurLidEdt As acWin.PaletteSet = Nothing
    Private Shared DmsDec As acWin.PaletteSet = Nothing
    Private Shared LibSym As acWin.PaletteSet = Nothing
    <acRtm.CommandMethod("PickTest")>
    Public Shared Sub PickTest()
        Dim PosRes As acEdt.PromptEntityResult = ActEdt.GetEntity("PickIt: ")
        If PosRes.Status = acEdt.PromptStatus.OK Then
            ' Echoes the class name and DXF name, each quoted and comma-separated, for example
            ' "AcDbLine","LINE".
            EchoString(ActEdt, """" & PosRes.ObjectId.ObjectClass.Name & """,""" & PosRes.ObjectId.ObjectClass.DxfName & """", True)
        End If
    End Sub
    <acRtm.CommandMethod("TestGM")>
    Public Shared Sub TestGM()
        FigCmdUtils.VertexEdit()
    End Sub
    <acRtm.CommandMethod("UpdSelLnk")>
    Public Shared Sub UpdSelLnk()
        Dim selLst As New List(Of acDbs.TypedValue)
        ' Group code 1001 is the xdata registered application name, so SelectAll matches only
        ' entities carrying xdata for DSMW_UPDATE.
        selLst.Add(New acDbs.TypedValue(1001, "DSMW_UPDATE"))
        Dim sFil As New acEdt.SelectionFilter(selLst.ToArray)
        Dim selRes As acEdt.PromptSelectionResult = ActEdt.SelectAll(New acEdt.SelectionFilter(selLst.ToArray))
        ' Value is Nothing when no entity matches, which leads to the not-found message.
        If Not selRes.Value Is Nothing Then
            Dim actObj As New List(Of acDbs.ObjectId)(selRes.Value.GetObjectIds)
            EchoString(ActEdt, "DS> Updating (" & actObj.Count & ") Objects ... ", False)
            ' Lets the progress message show before the update runs.
            GenSystem.DoEvents()
            ObjectUpdate(actObj)
            EchoString(ActEdt, "DS> Updating (" & actObj.Count & ") Objects ... Done.", True)
            GenSystem.DoEvents()
        Else
            EchoString(ActEdt, "DS> No Updateable Objects Found !!!", True)
            GenSystem.DoEvents()
        End If
    End Sub
    Public Shared Sub ObjectUpdate(OidCol As List(Of acDbs.ObjectId))
        AppUpdAct = True
        DelLst.Clear()
        SwpDic.Clear()
        Using actDoc.LockDocument
            Using actTrx As acDbs.Transaction = ActDbs.TransactionManager.StartTransaction
                For Each actId As acDbs.ObjectId In OidCol
                    ' Erased ids are skipped.
                    If actId.IsErased = False Then ObjectUpdate(actId)
                Next
                For Each OidPar As KeyValuePair(Of acDbs.ObjectId, acDbs.ObjectId) In SwpDic
                    Dim insOid As acDbs.ObjectId = OidPar.Key
                    Dim insObj As acDbs.Entity = actTrx.GetObject(OidPar.Value, acDbs.OpenMode.ForWrite)
                    ' After the swap, the id recorded here belongs to the original entity, so the
                    ' old object is the one erased and the replacement keeps the original id.
                    DelLst.Add(insObj.ObjectId)
                    insObj.SwapIdWith(insOid, True, True)
                Next
                For Each delOid As acDbs.ObjectId In DelLst
                    ObjectErase(ActDbs, delOid)
                Next
                actTrx.Commit()
            End Using
        End Using
        acApp.DocumentManager.MdiActiveDocument.Editor.Regen()
        acApp.UpdateScreen()
        AppUpdLst.Clear()
        AppUpdAct = False
    End Sub
End Class
