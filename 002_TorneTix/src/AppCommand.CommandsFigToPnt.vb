' Registers the AutoCAD command names for this partial AppCommand class and routes each one to a
' utility routine or a form. Every command method first calls SysLicValidate with a numeric
' argument, and does nothing further unless it returns True. Commands in the same group pass the
' same argument. Some commands also need Project.SystemAssigned to be True before they run, and
' echo a message instead when it is not. Two commands build a PaletteSet once, keep it in a shared
' field and reuse it on later runs. The transparent HPP command flips a shared hover flag together
' with the editor's forced-pick mode.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Windows
Imports System.Drawing
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime

Partial Public Class AppCommand

    'Internal Global Palette Variables

    <CommandMethod("FigVtxDen")> _
    Public Shared Sub FigVtxDen()
        ' The Fig vertex commands each pass 1 to SysLicValidate and then hand control straight to
        ' a FigCmdUtils routine. All prompting and drawing changes happen inside that routine.
        If SysLicValidate(1) = True Then FigCmdUtils.VertexDensify()
    End Sub
    <CommandMethod("FigVtxEdt")> _
    Public Shared Sub FigVtxEdt()
        If SysLicValidate(1) = True Then FigCmdUtils.VertexEdit()
    End Sub
    <CommandMethod("FigVtxFil")> _
    Public Shared Sub FigVtxFil()
        If SysLicValidate(1) = True Then FigCmdUtils.VertexFillet()
    End Sub
    <CommandMethod("FigVtxIns")> _
    Public Shared Sub FigVtxIns()
        If SysLicValidate(1) = True Then FigCmdUtils.VertexInsert()
    End Sub
    <CommandMethod("FigVtxLin")> _
    Public Shared Sub FigVtxLin()
        If SysLicValidate(1) = True Then FigCmdUtils.VertexLinear()
    End Sub
    <CommandMethod("FigSnpPts")> _
    Public Shared Sub FigSnpPts()
        If SysLicValidate(1) = True Then FigCmdUtils.VertexSnap()
    End Sub
    <CommandMethod("FigVtxTag")> _
    Public Shared Sub FigVtxTag()
        If SysLicValidate(1) = True Then FigCmdUtils.VertexTagEdit()
    End Sub
    <CommandMethod("FigVtxWed")> _
    Public Shared Sub FigVtxWed()
        If SysLicValidate(1) = True Then FigCmdUtils.VertexWeed()
    End Sub

    <CommandMethod("GeoBorCol")> _
    Public Shared Sub GeoBorCol()
        ' The GeoBor and GeoStr commands share the argument 64. Each one opens its own new form
        ' instance, so no form state carries over between runs.
        If SysLicValidate(64) = True Then
            ' ShowModalDialog blocks until the form closes, so the command does not finish while
            ' the dialog is open.
            Application.ShowModalDialog(New GeoBoreColumns)
        End If
    End Sub
    <CommandMethod("GeoBorCyl")> _
    Public Shared Sub GeoBorCyl()
        If SysLicValidate(64) = True Then
            Application.ShowModalDialog(New GeoBoreCylinders)
        End If
    End Sub
    <CommandMethod("GeoBorEdt")> _
    Public Shared Sub GeoBorEdt()
        If SysLicValidate(64) = True Then
            Application.ShowModalDialog(New GeoBoreEditor)
        End If
    End Sub
    <CommandMethod("GeoBorExp")> _
    Public Shared Sub GeoBorExp()
        If SysLicValidate(64) = True Then
            Application.ShowModalDialog(New GeoBoreExport)
        End If
    End Sub
    <CommandMethod("GeoBorImp")> _
    Public Shared Sub GeoBorImp()
        If SysLicValidate(64) = True Then
            Application.ShowModalDialog(New GeoBoreImport)
        End If
    End Sub
    <CommandMethod("GeoBorPts")> _
    Public Shared Sub GeoBorPts()
        If SysLicValidate(64) = True Then
            Application.ShowModalDialog(New GeoBorePoints)
        End If
    End Sub
    <CommandMethod("GeoBorZom")> _
    Public Shared Sub GeoBorZom()
        If SysLicValidate(64) = True Then
            ' This is the only Geo command that uses ShowModelessDialog. The command returns at
            ' once and the form stays open while the user keeps working in the drawing.
            Application.ShowModelessDialog(New GeoBoreZoom)
        End If
    End Sub
    <CommandMethod("GeoStrEdt")> _
    Public Shared Sub GeoStrEdt()
        If SysLicValidate(64) = True Then
            Application.ShowModalDialog(New GeoStrataEditor)
        End If
    End Sub

    <CommandMethod("ImgChgRes")> _
    Public Shared Sub ImgChgRes()
        ' The Img commands pass 1, the same value as the Fig group. Resolution runs without a
        ' drawing-system check, unlike GeoInsert and GpsUpdate below.
        If SysLicValidate(1) = True Then ImgCmdUtils.Resolution()
    End Sub
    <CommandMethod("ImgGeoIns")> _
    Public Shared Sub ImgGeoIns()
        If SysLicValidate(1) = True Then
            ' GeoInsert is reached only when the current drawing has a system assigned. On False
            ' the prompt echoes the message and nothing is inserted.
            If Project.SystemAssigned() = True Then
                ImgCmdUtils.GeoInsert()
            Else
                EchoString(ActEdt, "DS> Current Drawing System Not Assigned!", True)
            End If
        End If
    End Sub
    <CommandMethod("ImgGpsUpd")> _
    Public Shared Sub ImgGpsUpd()
        If SysLicValidate(1) = True Then
            ' This uses the same guard as ImgGeoIns, so GpsUpdate never runs against a drawing
            ' without an assigned system.
            If Project.SystemAssigned() = True Then
                ImgCmdUtils.GpsUpdate()
            Else
                EchoString(ActEdt, "DS> Current Drawing System Not Assigned!", True)
            End If
        End If
    End Sub
    <CommandMethod("ImgLnkIns")> _
    Public Shared Sub ImgLnkIns()
        If SysLicValidate(1) = True Then
            ' LnkIns is a shared field, so the palette set and its ImgLinkInspect control are
            ' built only on the first run in the session. Later runs skip this block and reuse the
            ' same instance.
            If LnkIns Is Nothing Then 'Check for creation
                ' The fixed Guid identifies this palette set to AutoCAD, which keys its saved
                ' placement and size on it. Changing the value would make AutoCAD treat it as a
                ' different palette set.
                Dim Nam As String, Ins As ImgLinkInspect, Uni As New Guid("DC9210A5-BF76-4053-9A8D-D5D906111573")
                Nam = ("ImgLnkIns") 'Palette Set Name
                LnkIns = New PaletteSet(Nam, Uni) 'Define objects
                Ins = New ImgLinkInspect 'Define Inspection control/form

                ' Nam serves as both the palette set name and the tab name of the single control
                ' added to it.
                LnkIns.Add(Nam, Ins) 'Add the visual inspection control
                ' This sets a 100 by 100 floor, so the user cannot shrink the palette below a
                ' usable size.
                LnkIns.MinimumSize = New Size(100, 100) 'Set minimum size
            End If
            ' Visible is set on every run, not only on creation. Running the command again brings
            ' back a palette set the user has hidden.
            LnkIns.Visible = True 'Display palette set
        End If
    End Sub
    <CommandMethod("ImgPltRas")> _
    Public Shared Sub ImgPltRas()
        If SysLicValidate(1) = True Then
            Application.ShowModalDialog(New ImgPltRasters)
        End If
    End Sub
    <CommandMethod("ImgSymPlc")> _
    Public Shared Sub ImgSymPlc()
        If SysLicValidate(1) = True Then
            If Project.SystemAssigned() = True Then
                ' The symbol dialog is only constructed when a system is assigned. Otherwise no
                ' form is created at all.
                Application.ShowModalDialog(New ImgSymbols)
            Else
                EchoString(ActEdt, "DS> Current Drawing System Not Assigned!", True)
            End If
        End If
    End Sub
    <CommandMethod("ImgThmRev")> _
    Public Shared Sub ImgThmRev()
        If SysLicValidate(1) = True Then
            ' This follows the same lazy pattern as ImgLnkIns, using the separate shared field
            ' ThuRev. The Guid differs from the one used for ImgLnkIns, so the two palette sets
            ' keep their own saved state.
            If ThuRev Is Nothing Then 'Check for creation
                Dim Nam As String, Ins As ImgThumbReview, Uni As New Guid("FF118473-BAC8-425C-ADCC-B3FE4E71319E")
                Nam = ("ImgThmRev") 'Palette Set Name
                ThuRev = New PaletteSet(Nam, Uni) 'Define objects
                Ins = New ImgThumbReview 'Define Review control/form

                ThuRev.Add(Nam, Ins) 'Add the visual review control
                ' The minimum width here is 120 rather than the 100 used for the link inspector.
                ThuRev.MinimumSize = New Size(120, 100) 'Set minimum size
            End If
            ' Re-running the command re-shows the existing ThuRev instance instead of building a
            ' second one.
            ThuRev.Visible = True 'Display palette set
        End If
    End Sub
    <CommandMethod("ImgTmsTil")> _
    Public Shared Sub ImgTmsTil()
        If SysLicValidate(1) = True Then
            If Project.SystemAssigned() = True Then
                ' The tile and WMS dialogs below share the drawing-system guard, so each can rely
                ' on an assigned system when it opens.
                Application.ShowModalDialog(New ImgTmsTiles)
            Else
                EchoString(ActEdt, "DS> Current Drawing System Not Assigned!", True)
            End If
        End If
    End Sub
    <CommandMethod("ImgWldCmd")> _
    Public Shared Sub ImgWldCmd()
        If SysLicValidate(1) = True Then
            ' WorldCommand runs with only the license check and no drawing-system check.
            ImgCmdUtils.WorldCommand()
        End If
    End Sub
    <CommandMethod("ImgWmsGet")> _
    Public Shared Sub ImgWmsGet()
        If SysLicValidate(1) = True Then
            If Project.SystemAssigned() = True Then
                Application.ShowModalDialog(New ImgWmsBuild)
            Else
                EchoString(ActEdt, "DS> Current Drawing System Not Assigned!", True)
            End If
        End If
    End Sub

    <CommandMethod("LabCrdPnt")> _
    Public Shared Sub LabCrdPnt()
        ' The Lab commands pass 0 to SysLicValidate, the same value as the Pip group further down.
        If SysLicValidate(0) = True Then MapLabels.CoordBlock()
    End Sub
    <CommandMethod("LabCrdLea")> _
    Public Shared Sub LabCrdLea()
        ' LeaderTools is shared with LabSegLea. The string passed, "LC1" here and "LS1" there, is
        ' the only difference between the two commands.
        If SysLicValidate(0) = True Then MapLabels.LeaderTools("LC1")
    End Sub
    <CommandMethod("LabCrvOne")> _
    Public Shared Sub LabCrvOne()
        If SysLicValidate(0) = True Then MapLabels.CrvLabOne()
    End Sub
    <CommandMethod("LabCrvPik")> _
    Public Shared Sub LabCrvPik()
        If SysLicValidate(0) = True Then MapLabels.CrvLabPik()
    End Sub
    <CommandMethod("LabCrvTbl")> _
    Public Shared Sub LabCrvTbl()
        ' LineCurveTable is shared with LabLinTbl. "C" here and "L" there is the only argument
        ' that distinguishes the two table commands.
        If SysLicValidate(0) = True Then MapLabels.LineCurveTable("C")
    End Sub
    <CommandMethod("LabDirOne")> _
    Public Shared Sub LabDirOne()
        If SysLicValidate(0) = True Then MapLabels.DirDisOne()
    End Sub
    <CommandMethod("LabDirTwo")> _
    Public Shared Sub LabDirTwo()
        If SysLicValidate(0) = True Then MapLabels.DirDisTwo()
    End Sub
    <CommandMethod("LabFigDim")> _
    Public Shared Sub LabFigDim()
        If SysLicValidate(0) = True Then MapLabels.DimFigureDist()
    End Sub
    <CommandMethod("LabLinObj")> _
    Public Shared Sub LabLinObj()
        ' Objects takes no argument. The selection and labelling choices are left to MapLabels.
        If SysLicValidate(0) = True Then MapLabels.Objects()
    End Sub
    <CommandMethod("LabLinTbl")> _
    Public Shared Sub LabLinTbl()
        If SysLicValidate(0) = True Then MapLabels.LineCurveTable("L")
    End Sub
    <CommandMethod("LabPerOfs")> _
    Public Shared Sub LabPerOfs()
        If SysLicValidate(0) = True Then MapLabels.DimPerpOffsets()
    End Sub
    <CommandMethod("LabPlnPrm")> _
    Public Shared Sub LabPlnPrm()
        If SysLicValidate(0) = True Then MapLabels.PlnLabAdd()
    End Sub
    <CommandMethod("LabSegLea")> _
    Public Shared Sub LabSegLea()
        If SysLicValidate(0) = True Then MapLabels.LeaderTools("LS1")
    End Sub
    <CommandMethod("LabSlpPrm")> _
    Public Shared Sub LabSlpPrm()
        If SysLicValidate(0) = True Then MapLabels.SlopeLabel()
    End Sub

    <CommandMethod("ParBrkAll")> _
    Public Shared Sub ParBrkAll()
        ' The Par commands pass 2 to SysLicValidate.
        If SysLicValidate(2) = True Then ParCmdUtils.BreakAll()
    End Sub
    <CommandMethod("ParCnvObj")> _
    Public Shared Sub ParCnvObj()
        If SysLicValidate(2) = True Then ParCmdUtils.Convert()
    End Sub
    <CommandMethod("ParDedInp")> _
    Public Shared Sub ParDedInp()
        If SysLicValidate(2) = True Then ParCmdUtils.DeedEntry()
    End Sub
    <CommandMethod("ParDetRep")> _
    Public Shared Sub ParDetRep()
        If SysLicValidate(2) = True Then
            Dim Sig As Boolean = False 'Parcel Signal
            ' The parcel list is read inside a transaction on ActDbs. The Using block disposes the
            ' transaction even if reading Parcels.List throws.
            Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction 'Start transaction
                ' Only the count is taken here. For example, a list with 0 entries leaves Sig
                ' False and 3 entries sets it True.
                Sig = (Parcels.List.Count > 0) 'Check the list
                ' Nothing is modified, so committing straight away just closes the transaction
                ' before any dialog opens. The report form therefore never runs inside this
                ' transaction.
                ActTrn.Commit() 'Close transaction
            End Using 'End transaction
            ' With an empty list the user gets a message box and the ParDetReport form is never
            ' constructed.
            If Sig = True Then 'Check Parcel Signal
                Application.ShowModalDialog(New ParDetReport) 'Show dialog
            Else 'No objects
                MsgBox("No Parcels Defined", MsgBoxStyle.Exclamation, "MapWorks")
            End If
        End If
    End Sub
    <CommandMethod("ParDrwSet")> _
    Public Shared Sub ParDrwSet()
        If SysLicValidate(2) = True Then ParCmdUtils.SetbackOffsets()
    End Sub
    <CommandMethod("ParManDia")> _
    Public Shared Sub ParManDia()
        If SysLicValidate(2) = True Then
            ' The Par dialogs below open without the parcel-count check that the two report
            ' commands perform.
            Application.ShowModalDialog(New ParManager)
        End If
    End Sub
    <CommandMethod("ParRedTxt")> _
    Public Shared Sub ParRedTxt()
        If SysLicValidate(2) = True Then
            Application.ShowModalDialog(New ParLegReader)
        End If
    End Sub
    <CommandMethod("ParShpRed")> _
    Public Shared Sub ParShpRed()
        If SysLicValidate(2) = True Then
            Application.ShowModalDialog(New ParShapeRead)
        End If
    End Sub
    <CommandMethod("ParShpWrt")> _
    Public Shared Sub ParShpWrt()
        If SysLicValidate(2) = True Then
            Application.ShowModalDialog(New ParShapeWrite)
        End If
    End Sub
    <CommandMethod("ParSumRep")> _
    Public Shared Sub ParSumRep()
        If SysLicValidate(2) = True Then
            Dim Sig As Boolean = False 'Parcel Signal
            Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction 'Start transaction
                ' This repeats the ParDetRep check, so the summary report likewise opens only when
                ' at least one parcel is defined.
                Sig = (Parcels.List.Count > 0) 'Check the list
                ActTrn.Commit() 'Close transaction
            End Using 'End transaction
            If Sig = True Then 'Check Parcel Signal
                Application.ShowModalDialog(New ParSumReport) 'Show dialog
            Else 'No objects
                MsgBox("No Parcels Defined", MsgBoxStyle.Exclamation, "MapWorks")
            End If
        End If
    End Sub
    <CommandMethod("ParWrtDes")> _
    Public Shared Sub ParWrtDes()
        If SysLicValidate(2) = True Then 'Check for appropriate licensing
            ' Like the other Par dialog commands, this opens a fresh form on every run.
            Application.ShowModalDialog(New ParLegWriter) 'Show parcel descriptions
        End If
    End Sub

    <CommandMethod("PipConFea")> _
    Public Shared Sub PipConFea()
        If SysLicValidate(0) = True Then
            ' The Pip commands pass 0 and call into PipCmdUtils, NetCmdUtils or StrCmdUtils, or
            ' open NetConvGeom, depending on the command.
            PipCmdUtils.Connect()
        End If
    End Sub
    <CommandMethod("PipDrwSol")> _
    Public Shared Sub PipDrwSol()
        If SysLicValidate(0) = True Then
            PipCmdUtils.Draw3DGeom()
        End If
    End Sub
    <CommandMethod("PipNetCnv")> _
    Public Shared Sub PipNetCnv()
        If SysLicValidate(0) = True Then
            Application.ShowModalDialog(New NetConvGeom)
        End If
    End Sub
    <CommandMethod("PipNetImp")> _
    Public Shared Sub PipNetImp()
        If SysLicValidate(0) = True Then
            ' The import is handled by NetCmdUtils, not PipCmdUtils.
            NetCmdUtils.Import()
        End If
    End Sub
    <CommandMethod("PipSegPrp")> _
    Public Shared Sub PipSegPrp()
        If SysLicValidate(0) = True Then
            PipCmdUtils.SegmentProps()
        End If
    End Sub
    <CommandMethod("PipStrRen")> _
    Public Shared Sub PipStrRen()
        If SysLicValidate(0) = True Then
            StrCmdUtils.Rename()
        End If
    End Sub

    ''' <summary>
    ''' CommandFlags.Transparent lets HPP run while another command is waiting for input, so the
    ''' toggle can change mid-command. The Pnt group passes 4 to SysLicValidate.
    ''' </summary>
    <CommandMethod("HPP", CommandFlags.Transparent)> _
    Public Shared Sub PointPump()
        If SysLicValidate(4) = True Then
            ' AppLstOid is cleared on every toggle, whether turning on or off, so the next hover
            ' starts with no remembered object.
            AppLstOid = Nothing
            ' AppHovPnt records whether forced pick is on. It is changed only together with
            ' TurnForcedPickOn or TurnForcedPickOff, so the flag and the editor's state switch as
            ' a pair.
            If AppHovPnt = False Then
                ActEdt.TurnForcedPickOn()
                AppHovPnt = True
            Else
                ActEdt.TurnForcedPickOff()
                AppHovPnt = False
            End If
            ' ChrW(13) returns the cursor to the start of the prompt line before the message. IIf
            ' gives "Enabled." when the flag is True and "Disabled" otherwise.
            EchoString(ActEdt, "" & ChrW(13) & "DS> Hover Point Pump ... " & IIf(AppHovPnt = True, "Enabled.", "Disabled"), True)
        End If
    End Sub
    <CommandMethod("PN2", CommandFlags.Transparent)> _
    Public Shared Sub TransPoint2D()
        If SysLicValidate(4) = True Then
            ' PN2 and PN3 call the same TransCmd and differ only in the value passed, 2 or 3. Both
            ' are transparent, so they can run inside another command.
            PntCmdUtils.TransCmd(2)
        End If
    End Sub
    <CommandMethod("PN3", CommandFlags.Transparent)> _
    Public Shared Sub TransPoint3D()
        If SysLicValidate(4) = True Then
            PntCmdUtils.TransCmd(3)
        End If
    End Sub
    <CommandMethod("PntAddCen")> _
    Public Shared Sub PntAddCen()
        If SysLicValidate(4) = True Then
            ' Centroids and the other PntCmdUtils calls below run at the command line without a
            ' dialog.
            PntCmdUtils.Centroids()
        End If
    End Sub
    <CommandMethod("PntAddDif")> _
    Public Shared Sub PntAddDif()
        If SysLicValidate(4) = True Then
            ' The PntAdd dialog commands each build a new form per run, so no entered values
            ' persist between runs.
            Application.ShowModalDialog(New PntAddDiff())
        End If
    End Sub
    <CommandMethod("PntAddGrd")> _
    Public Shared Sub PntAddGrd()
        If SysLicValidate(4) = True Then
            Application.ShowModalDialog(New PntAddGrid())
        End If
    End Sub
    <CommandMethod("PntAddInt")> _
    Public Shared Sub PntAddInt()
        If SysLicValidate(4) = True Then
            PntCmdUtils.Interp()
        End If
    End Sub
    <CommandMethod("PntAddLin")> _
    Public Shared Sub PntAddLin()
        If SysLicValidate(4) = True Then
            PntCmdUtils.OnLine()
        End If
    End Sub
    <CommandMethod("PntAddOfs")> _
    Public Shared Sub PntAddOfs()
        If SysLicValidate(4) = True Then
            PntCmdUtils.Offset()
        End If
    End Sub
    <CommandMethod("PntAddObj")> _
    Public Shared Sub PntAddObj()
        If SysLicValidate(4) = True Then
            Application.ShowModalDialog(New PntAddObjects())
        End If
    End Sub
    <CommandMethod("PntAddRad")> _
    Public Shared Sub PntAddRad()
        If SysLicValidate(4) = True Then
            Application.ShowModalDialog(New PntAddRadial())
        End If
    End Sub
    <CommandMethod("PntAddSlp")> _
    Public Shared Sub PntAddSlp()
        If SysLicValidate(4) = True Then
            PntCmdUtils.OnSlope()
        End If
    End Sub
    <CommandMethod("PntAddSng")> _
    Public Shared Sub PntAddSng()
        If SysLicValidate(4) = True Then
            Application.ShowModalDialog(New PntAddDialog())
        End If
    End Sub
    <CommandMethod("PntAddTrv")> _
    Public Shared Sub PntAddTrv()
        If SysLicValidate(4) = True Then
            Application.ShowModalDialog(New PntAddTraverse())
        End If
    End Sub

    <CommandMethod("PntCnvBlk")> _
    Public Shared Sub PntCnvBlk()
        If SysLicValidate(4) = True Then
            ' The PntCnv commands mix one dialog for block and text conversion with direct
            ' PntCmdUtils calls for explode, leaders and nodes.
            Application.ShowModalDialog(New PntConvBlock())
        End If
    End Sub
    <CommandMethod("PntCnvExp")> _
    Public Shared Sub PntCnvExp()
        If SysLicValidate(4) = True Then
            PntCmdUtils.ConvertExplode()
        End If
    End Sub
    <CommandMethod("PntCnvLea")> _
    Public Shared Sub PntCnvLea()
        If SysLicValidate(4) = True Then
            PntCmdUtils.ConvertLeaders()
        End If
    End Sub
    <CommandMethod("PntCnvNod")> _
    Public Shared Sub PntCnvNod()
        If SysLicValidate(4) = True Then
            PntCmdUtils.ConvertNodes()
        End If
    End Sub
    <CommandMethod("PntCnvTxt")> _
    Public Shared Sub PntCnvTxt()
        If SysLicValidate(4) = True Then
            Application.ShowModalDialog(New PntConvText())
        End If
    End Sub

    <CommandMethod("PntDrwLin")> _
    Public Shared Sub PntDrwLin()
        If SysLicValidate(4) = True Then
            ' DrawLinear works at the command line, while PntDrwAut below goes through the
            ' PntAutoDraw dialog.
            PntCmdUtils.DrawLinear()
        End If
    End Sub
    <CommandMethod("PntDrwAut")> _
    Public Shared Sub PntDrwAut() 'Automatic Draw Command
        If SysLicValidate(4) = True Then
            Application.ShowModalDialog(New PntAutoDraw)
        End If
    End Sub

    <CommandMethod("PntEdtAtt")> _
    Public Shared Sub PntEdtAtt()
        If SysLicValidate(4) = True Then
            ' The PntEdt commands call PntCmdUtils directly, except clusters, spread and
            ' transform, which open dialogs.
            PntCmdUtils.Attribute()
        End If
    End Sub
    <CommandMethod("PntEdtAvg")> _
    Public Shared Sub PntEdtAvg()
        If SysLicValidate(4) = True Then
            PntCmdUtils.Average()
        End If
    End Sub
    <CommandMethod("PntEdtClu")> _
    Public Shared Sub PntEdtClu()
        If SysLicValidate(4) = True Then
            ' This editing command, like PntEditSpread and PntEditTransform, runs through a modal
            ' dialog instead of command-line prompts.
            Application.ShowModalDialog(New PntEditClusters)
        End If
    End Sub
    <CommandMethod("PntEdtDup")> _
    Public Shared Sub PntEdtDup()
        If SysLicValidate(4) = True Then
            PntCmdUtils.Duplicates()
        End If
    End Sub
    <CommandMethod("PntEdtElv")> _
    Public Shared Sub PntEdtElv()
        If SysLicValidate(4) = True Then
            PntCmdUtils.Elevation()
        End If
    End Sub
    <CommandMethod("PntEdtPrp")> _
    Public Shared Sub PntEdtPrp()
        If SysLicValidate(4) = True Then
            PntCmdUtils.Properties()
        End If
    End Sub
    <CommandMethod("PntEdtRen")> _
    Public Shared Sub PntEdtRen()
        If SysLicValidate(4) = True Then
            PntCmdUtils.Renumber()
        End If
    End Sub
    <CommandMethod("PntEdtRot")> _
    Public Shared Sub PntEdtRot()
        If SysLicValidate(4) = True Then
            PntCmdUtils.Rotate()
        End If
    End Sub
    <CommandMethod("PntEdtScl")> _
    Public Shared Sub PntEdtScl()
        If SysLicValidate(4) = True Then
            PntCmdUtils.Scale()
        End If
    End Sub
    <CommandMethod("PntEdtSnp")> _
    Public Shared Sub PntEdtSnp()
        If SysLicValidate(4) = True Then
            PntCmdUtils.Snap()
        End If
    End Sub
    <CommandMethod("PntEdtSpr")> _
    Public Shared Sub PntEdtSpr()
        If SysLicValidate(4) = True Then
            Application.ShowModalDialog(New PntEditSpread)
        End If
    End Sub
    <CommandMethod("PntEdtTrn")> _
    Public Shared Sub PntEdtTrn()
        If SysLicValidate(4) = True Then
            Application.ShowModalDialog(New PntEditTransform())
        End If
    End Sub

    <CommandMethod("PntFilCmb")> _
    Public Shared Sub PntFilCmb()
        If SysLicValidate(4) = True Then
            ' The PntFil commands open modal dialogs only and pass the same argument 4 as the
            ' other Pnt commands.
            Application.ShowModalDialog(New PntFileCombine)
        End If
    End Sub
    <CommandMethod("PntFilCmp")> _
    Public Shared Sub PntFilCmp()
        If SysLicValidate(4) = True Then
            Application.ShowModalDialog(New PntFileCompare)
        End If
    End Sub
    <CommandMethod("PntFilCnv")> _
    Public Shared Sub PntFilCnv()
        If SysLicValidate(4) = True Then
            Application.ShowModalDialog(New PntFileConvert())
        End If
    End Sub
    <CommandMethod("PntFilExp")> _
    Public Shared Sub PntFilExp()
        If SysLicValidate(4) = True Then
            Application.ShowModalDialog(New PntFileExport())
        End If
    End Sub
    <CommandMethod("PntFilHar")> _
    Public Shared Sub PntFilHar()
        If SysLicValidate(4) = True Then
            Application.ShowModalDialog(New PntFileHarvest())
        End If
    End Sub
    <CommandMethod("PntFilImp")> _
    Public Shared Sub PntFilImp()
        If SysLicValidate(4) = True Then
            Application.ShowModalDialog(New PntFileImport())
        End If
    End Sub
    <CommandMethod("PntFilTxt")> _
    Public Shared Sub PntFilTxt()
        If SysLicValidate(4) = True Then
            Application.ShowModalDialog(New PntFileText())
        End If
    End Sub
    <CommandMethod("PntFilVue")> _
    Public Shared Sub PntFilVue()
        If SysLicValidate(4) = True Then
            ' PntFileView opens as a modal dialog like the other file commands, so the command
            ' stays active until it closes.
            Application.ShowModalDialog(New PntFileView())
        End If
    End Sub

    <CommandMethod("PntGrpCmd")> _
    Public Shared Sub PntGrpCmd()
        If SysLicValidate(4) = True Then
            ' GroupCommands is the last Pnt entry point. Like every command here, it does nothing
            ' when SysLicValidate(4) returns False.
            PntCmdUtils.GroupCommands()
        End If
    End Sub

End Class
