' Registers the AutoCAD command names for this add-in's surface, lidar, EPA SWMM, curve, map,
' object and general tools, and routes each one to a dialog, a palette or a shared utility method.
' Every command except TrmFxlCmd first calls SysLicValidate with a license tier (qualify, premium
' or trial) and returns at once when it gets False, so nothing else runs. Some commands then add
' checks on Project.SystemAssigned or the model-space entity count before doing any work. Three
' palette sets are kept in shared fields and are created on first use only, so later calls show
' the same instance again.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput

Partial Public Class AppCommand

    'vars for palettes

    <CommandMethod("SurFilExp")> _
    Public Shared Sub SurFilExp()
        'lic check for qualify licensed user
        If SysLicValidate(CadLicense.qualify) = False Then Exit Sub
        ' ShowModalDialog blocks this command until the form closes. A new form is built on each
        ' run, so no field values on the form carry over between runs.
        Application.ShowModalDialog(New SurFileExport)
    End Sub

    ''' <summary>
    ''' This command uses the qualify tier, like SurFilExp, SurQuiMak and SurSolSpl; the other Sur
    ''' commands use premium. No dialog is shown here, and any prompts or file choice happen inside
    ''' SurCmdUtils.Import.
    ''' </summary>
    <CommandMethod("SurFilImp")> _
    Public Shared Sub SurFilImp()
        'lic check for qualify licensed user
        If SysLicValidate(CadLicense.qualify) = False Then Exit Sub
        'lets call the primary import command
        SurCmdUtils.Import()
    End Sub

    ''' <summary>
    ''' The check comes before the dialog is built, so an unlicensed user never gets a form
    ''' instance. Every premium command below follows the same order.
    ''' </summary>
    <CommandMethod("SurFilRev")> _
    Public Shared Sub SurFilRev()
        'lic check
        If SysLicValidate(CadLicense.premium) = False Then Exit Sub
        Application.ShowModalDialog(New SurReview)
    End Sub

    ''' <summary>
    ''' Each grid command opens its own modal form and shares nothing with the others through this
    ''' class.
    ''' </summary>
    <CommandMethod("SurGrdEdt")> _
    Public Shared Sub SurGrdEdt()
        'lic check
        If SysLicValidate(CadLicense.premium) = False Then Exit Sub
        Application.ShowModalDialog(New SurGridEdit)
    End Sub

    <CommandMethod("SurGrdMak")> _
    Public Shared Sub SurGrdMak()
        'lic check
        If SysLicValidate(CadLicense.premium) = False Then Exit Sub
        Application.ShowModalDialog(New SurGridCreate)
    End Sub

    <CommandMethod("SurGrdPth")> _
    Public Shared Sub SurGrdPth()
        'lic check
        If SysLicValidate(CadLicense.premium) = False Then Exit Sub
        Application.ShowModalDialog(New SurGradePath)
    End Sub

    <CommandMethod("SurGrdRec")> _
    Public Shared Sub SurGrdRec()
        'lic check
        If SysLicValidate(CadLicense.premium) = False Then Exit Sub
        Application.ShowModalDialog(New SurGridRecon)
    End Sub

    <CommandMethod("SurGrdVec")> _
    Public Shared Sub SurGrdVec()
        'lic check
        If SysLicValidate(CadLicense.premium) = False Then Exit Sub
        Application.ShowModalDialog(New SurGradeVecs)
    End Sub

    ''' <summary>
    ''' The lidar commands from here to SurLidTil pass straight through to a SurLidarUtils shared
    ''' method with no arguments, so file selection and prompts belong to that method.
    ''' </summary>
    <CommandMethod("SurLidCom")> _
    Public Shared Sub SurLidCom()
        'lic check
        If SysLicValidate(CadLicense.premium) = False Then Exit Sub
        SurLidarUtils.CombineFiles()
    End Sub

    <CommandMethod("SurLidCnv")> _
    Public Shared Sub SurLidCnv()
        'lic check
        If SysLicValidate(CadLicense.premium) = False Then Exit Sub
        SurLidarUtils.ConvertFiles()
    End Sub

    <CommandMethod("SurLidCol")> _
    Public Shared Sub SurLidCol()
        'lic check
        If SysLicValidate(CadLicense.premium) = False Then Exit Sub
        SurLidarUtils.ColorByImage()
    End Sub

    <CommandMethod("SurLidCrp")> _
    Public Shared Sub SurLidCrp()
        'lic check
        If SysLicValidate(CadLicense.premium) = False Then Exit Sub
        SurLidarUtils.CropBoundary()
    End Sub

    ''' <summary>
    ''' SurLidEdt is a palette rather than a modal dialog, so the drawing stays usable while it is
    ''' open. The PaletteSet is stored in the shared field CurLidEdt and is built only when that
    ''' field is Nothing; later runs just make the same instance visible again, so control state
    ''' persists for the session.
    ''' </summary>
    <CommandMethod("SurLidEdt")> _
   Public Shared Sub SurLidEdt()
        '### show the pallete ###

        'lic check
        If SysLicValidate(CadLicense.premium) = False Then Exit Sub
        'lets load Palette Set
        If CurLidEdt Is Nothing Then
            'instantiate form palette
            CurLidEdt = New Autodesk.AutoCAD.Windows.PaletteSet("SurLidEdt", New Guid("A515518E-6847-4603-9422-6DA10870940E"))
            'instantiate control palette
            Dim lidedt As New SurLidarEdit
            'attach control to palette
            CurLidEdt.Add("SurLidEdt", lidedt)
            ' Sets a floor on how small the palette can be resized. The fixed GUID passed to the
            ' PaletteSet constructor above is the identity AutoCAD uses for this palette set, so
            ' changing it makes AutoCAD treat it as a different palette.
            CurLidEdt.MinimumSize = New System.Drawing.Size(200, 250)
        End If
        'show the palette
        CurLidEdt.Visible = True
    End Sub

    ''' <summary>
    ''' Passes straight to SurLidarUtils.ExtractOpts after the premium check.
    ''' </summary>
    <CommandMethod("SurLidExt")> _
    Public Shared Sub SurLidExt()

        'lic check
        If SysLicValidate(CadLicense.premium) = False Then Exit Sub
        SurLidarUtils.ExtractOpts()
    End Sub

    ''' <summary>
    ''' This command adds a second guard after the license check: ClassGround runs only when
    ''' Project.SystemAssigned is True.
    ''' </summary>
    <CommandMethod("SurLidGnd")> _
    Public Shared Sub SurLidGnd()
        'lic check
        If SysLicValidate(CadLicense.premium) = False Then Exit Sub
        If Project.SystemAssigned = True Then
            SurLidarUtils.ClassGround()
        Else
            ' When no drawing system is assigned, the user gets a message on the active editor and
            ' nothing is classified.
            EchoString(ActEdt, "DS> Current Drawing System Not Assigned!", True)
        End If

    End Sub

    ''' <summary>
    ''' Produces the report with no dialog and no further guard.
    ''' </summary>
    <CommandMethod("SurLidLst")> _
    Public Shared Sub SurLidLst()
        'lic check
        If SysLicValidate(CadLicense.premium) = False Then Exit Sub
        'just spit out the report
        SurLidarUtils.ListReport()
    End Sub

    ''' <summary>
    ''' Passes straight to SurLidarUtils.DrawingMake.
    ''' </summary>
    <CommandMethod("SurLidMak")> _
    Public Shared Sub SurLidMak()
        'lic check
        If SysLicValidate(CadLicense.premium) = False Then Exit Sub
        SurLidarUtils.DrawingMake()
    End Sub

    ''' <summary>
    ''' Passes straight to SurLidarUtils.BuildingPads.
    ''' </summary>
    <CommandMethod("SurLidPad")> _
    Public Shared Sub SurLidPad()
        'lic check
        If SysLicValidate(CadLicense.premium) = False Then Exit Sub
        SurLidarUtils.BuildingPads()
    End Sub

    ''' <summary>
    ''' Passes straight to SurLidarUtils.PlotPoints.
    ''' </summary>
    <CommandMethod("SurLidPlt")> _
    Public Shared Sub SurLidPlt()
        'lic check
        If SysLicValidate(CadLicense.premium) = False Then Exit Sub
        SurLidarUtils.PlotPoints()
    End Sub

    ''' <summary>
    ''' Unlike SurLidGnd, this command and SurWebElv are the only others here that check the drawing
    ''' system, and ProjectTo gets no such check at this level.
    ''' </summary>
    <CommandMethod("SurLidPrj")> _
    Public Shared Sub SurLidPrj()
        'lic check
        If SysLicValidate(CadLicense.premium) = False Then Exit Sub
        SurLidarUtils.ProjectTo()
    End Sub

    ''' <summary>
    ''' Rotate and Scale below are SurLidarUtils methods, not the general drawing commands GenRotDwg
    ''' and GenSclXyz further down.
    ''' </summary>
    <CommandMethod("SurLidRot")> _
    Public Shared Sub SurLidRot()
        'lic check
        If SysLicValidate(CadLicense.premium) = False Then Exit Sub
        SurLidarUtils.Rotate()
    End Sub

    <CommandMethod("SurLidScl")> _
    Public Shared Sub SurLidScl()
        'lic check
        If SysLicValidate(CadLicense.premium) = False Then Exit Sub
        SurLidarUtils.Scale()
    End Sub

    <CommandMethod("SurLidSpl")> _
    Public Shared Sub SurLidSpl()
        'lic check
        If SysLicValidate(CadLicense.premium) = False Then Exit Sub
        ' Passes straight to SurLidarUtils.SplitFile.
        SurLidarUtils.SplitFile()
    End Sub

    <CommandMethod("SurLidTil")> _
    Public Shared Sub SurLidTil()
        'lic check
        If SysLicValidate(CadLicense.premium) = False Then Exit Sub
        ' Passes straight to SurLidarUtils.DrawTiles.
        SurLidarUtils.DrawTiles()
    End Sub

    ''' <summary>
    ''' The manager and the following surface dialogs (mass points, multi-process, pad design) each
    ''' open a fresh modal form.
    ''' </summary>
    <CommandMethod("SurManDia")> _
    Public Shared Sub SurManDia()
        'lic check
        If SysLicValidate(CadLicense.premium) = False Then Exit Sub
        Application.ShowModalDialog(New SurManager)
    End Sub

    <CommandMethod("SurMasPts")> _
    Public Shared Sub SurMasPts()
        'lic check
        If SysLicValidate(CadLicense.premium) = False Then Exit Sub
        Application.ShowModalDialog(New SurMassPoints)
    End Sub

    <CommandMethod("SurMulPrc")> _
    Public Shared Sub SurMulPrc()
        'lic check
        If SysLicValidate(CadLicense.premium) = False Then Exit Sub
        Application.ShowModalDialog(New SurMultiProc)
    End Sub

    <CommandMethod("SurPadDes")> _
    Public Shared Sub SurPadDes()
        'lic check
        If SysLicValidate(CadLicense.premium) = False Then Exit Sub
        Application.ShowModalDialog(New SurPadDesign)
    End Sub

    ''' <summary>
    ''' SpillPoint and PointEdit run through SurCmdUtils with no dialog built here.
    ''' </summary>
    <CommandMethod("SurPndSpl")> _
    Public Shared Sub SurPndSpl()
        'lic check
        If SysLicValidate(CadLicense.premium) = False Then Exit Sub
        SurCmdUtils.SpillPoint()
    End Sub

    <CommandMethod("SurPntEdt")> _
    Public Shared Sub SurPntEdt()
        'lic check
        If SysLicValidate(CadLicense.premium) = False Then Exit Sub
        SurCmdUtils.PointEdit()
    End Sub

    <CommandMethod("SurPltAll")> _
    Public Shared Sub SurPltAll()
        'lic check
        If SysLicValidate(CadLicense.premium) = False Then Exit Sub
        ' Opens the plot-all form modally after the premium check.
        Application.ShowModalDialog(New SurPlotAll)
    End Sub

    ''' <summary>
    ''' QuickMake uses the lower qualify tier, unlike the dialog-based TIN creation in SurTinMak.
    ''' </summary>
    <CommandMethod("SurQuiMak")> _
   Public Shared Sub SurQuiMak()
        'lic check for qualify licensed user
        If SysLicValidate(CadLicense.qualify) = False Then Exit Sub
        SurCmdUtils.QuickMake()
    End Sub

    <CommandMethod("SurShpRed")> _
   Public Shared Sub SurShpRed()
        'lic check
        If SysLicValidate(CadLicense.premium) = False Then Exit Sub
        ' Opens the shape reader form modally.
        Application.ShowModalDialog(New SurShapeRead)
    End Sub

    <CommandMethod("SurSolMak")> _
   Public Shared Sub SurSolMak()
        'lic check
        If SysLicValidate(CadLicense.premium) = False Then Exit Sub
        Application.ShowModalDialog(New SurMakeSolid)
    End Sub

    ''' <summary>
    ''' Solid splitting is on the qualify tier, while solid creation in SurSolMak above needs
    ''' premium.
    ''' </summary>
    <CommandMethod("SurSolSpl")> _
   Public Shared Sub SurSolSpl()
        'lic check
        If SysLicValidate(CadLicense.qualify) = False Then Exit Sub
        SurCmdUtils.SplitSolid()
    End Sub

    <CommandMethod("SurSptAnn")> _
   Public Shared Sub SurSptAnn()
        'lic check
        If SysLicValidate(CadLicense.premium) = False Then Exit Sub
        ' Opens the spot annotation form modally.
        Application.ShowModalDialog(New SurSpotAnno)
    End Sub

    ''' <summary>
    ''' SurTagBnd and SurTagBrk call the same TagFigures method and differ only in the tag string
    ''' passed ("BND" here, "BRK" below).
    ''' </summary>
    <CommandMethod("SurTagBnd")> _
    Public Shared Sub SurTagBnd()
        'lic check
        If SysLicValidate(CadLicense.premium) = False Then Exit Sub
        SurCmdUtils.TagFigures("BND")
    End Sub

    <CommandMethod("SurTagBrk")> _
    Public Shared Sub SurTagBrk()
        'lic check
        If SysLicValidate(CadLicense.premium) = False Then Exit Sub
        SurCmdUtils.TagFigures("BRK")
    End Sub

    <CommandMethod("SurTinMak")> _
    Public Shared Sub SurTinMak()
        'lic check
        If SysLicValidate(CadLicense.premium) = False Then Exit Sub
        ' Opens the TIN creation form modally.
        Application.ShowModalDialog(New SurTinCreate)
    End Sub

    <CommandMethod("SurTinGrd")> _
    Public Shared Sub SurTinGrd()
        'lic check
        If SysLicValidate(CadLicense.premium) = False Then Exit Sub
        ' TinToGrid runs directly with no dialog, while SurGrdMak builds a grid through its own
        ' form.
        SurCmdUtils.TinToGrid()
    End Sub

    <CommandMethod("SurTinRec")> _
    Public Shared Sub SurTinRec()
        'lic check
        If SysLicValidate(CadLicense.premium) = False Then Exit Sub
        ' Opens the TIN reconciliation form modally.
        Application.ShowModalDialog(New SurTinRecon)
    End Sub

    <CommandMethod("SurTplDes")> _
    Public Shared Sub SurTplDes()
        'lic check
        If SysLicValidate(CadLicense.premium) = False Then Exit Sub
        ' Opens the template design form modally.
        Application.ShowModalDialog(New SurTplDesign)
    End Sub

    <CommandMethod("SurVolCal")> _
    Public Shared Sub SurVolCal()
        'lic check
        If SysLicValidate(CadLicense.premium) = False Then Exit Sub
        ' Opens the volume calculation form modally.
        Application.ShowModalDialog(New SurVolumes)
    End Sub

    ''' <summary>
    ''' Same two-step guard as SurLidGnd: the license check first, then SystemAssigned before the
    ''' form is created.
    ''' </summary>
    <CommandMethod("SurWebElv")> _
    Public Shared Sub SurWebElv()
        'lic check
        If SysLicValidate(CadLicense.premium) = False Then Exit Sub
        If Project.SystemAssigned = True Then
            Application.ShowModalDialog(New SurWebElev)
        Else
            ' The message is written to the active editor instead of opening the form.
            EchoString(ActEdt, "DS> Current Drawing System Not Assigned!", True)
        End If

    End Sub

#Region "Epa Swmm Commands"
    ''' <summary>
    ''' The EPA SWMM, curve, map, object and general commands below all check the trial tier.
    ''' </summary>
    <CommandMethod("EpaSwmImp")> _
   Public Shared Sub EpaSwmImp()
        'lic check
        If SysLicValidate(CadLicense.trial) = False Then Exit Sub
        Application.ShowModalDialog(New EpaSwmmImport)
    End Sub

    <CommandMethod("EpaSwmMak")> _
    Public Shared Sub EpaSwmMak()
        'lic check
        If SysLicValidate(CadLicense.trial) = False Then Exit Sub
        ' MakeInput runs through EpaSwmmCmdUtils with no dialog, while import and surface use
        ' forms.
        EpaSwmmCmdUtils.MakeInput()
    End Sub

    <CommandMethod("EpaSwmSur")> _
   Public Shared Sub EpaSwmSur()
        'lic check
        If SysLicValidate(CadLicense.trial) = False Then Exit Sub
        Application.ShowModalDialog(New EpaSwmmSurface)
    End Sub
#End Region

#Region "Curves Related Commands"
    ''' <summary>
    ''' The curve commands except CrvCalDia each call one CrvCmdUtils method, so any point, radius
    ''' or direction input is gathered inside those methods.
    ''' </summary>
    <CommandMethod("CrvCalDia")> _
   Public Shared Sub CrvCalDia()
        'lic check
        If SysLicValidate(CadLicense.trial) = False Then Exit Sub
        Application.ShowModalDialog(New CrvCalcDia)
    End Sub

    <CommandMethod("CrvDrwTan")> _
   Public Shared Sub CrvDrwTan()
        'lic check
        If SysLicValidate(CadLicense.trial) = False Then Exit Sub
        ' Passes straight to CrvCmdUtils.DrawTangent.
        CrvCmdUtils.DrawTangent()
    End Sub

    <CommandMethod("CrvGenCom")> _
    Public Shared Sub CrvGenCom()
        'lic check
        If SysLicValidate(CadLicense.trial) = False Then Exit Sub
        ' Passes straight to CrvCmdUtils.Complement.
        CrvCmdUtils.Complement()
    End Sub

    <CommandMethod("CrvQuiFit")> _
    Public Shared Sub CrvQuiFit()
        'lic check
        If SysLicValidate(CadLicense.trial) = False Then Exit Sub
        ' Passes straight to CrvCmdUtils.QuickFit.
        CrvCmdUtils.QuickFit()
    End Sub

    <CommandMethod("CrvGenDrl")> _
    Public Shared Sub CrvGenDrl()
        'lic check
        If SysLicValidate(CadLicense.trial) = False Then Exit Sub
        ' Passes straight to CrvCmdUtils.DirRadLen.
        CrvCmdUtils.DirRadLen()
    End Sub

    <CommandMethod("CrvGenPpp")> _
   Public Shared Sub CrvGenPpp()
        'lic check
        If SysLicValidate(CadLicense.trial) = False Then Exit Sub
        ' Passes straight to CrvCmdUtils.PntPntPnt.
        CrvCmdUtils.PntPntPnt()
    End Sub

    <CommandMethod("CrvGenRdd")> _
    Public Shared Sub CrvGenRdd()
        'lic check
        If SysLicValidate(CadLicense.trial) = False Then Exit Sub
        ' Passes straight to CrvCmdUtils.RadDirDir.
        CrvCmdUtils.RadDirDir()
    End Sub

    <CommandMethod("CrvGenRpp")> _
   Public Shared Sub CrvGenRpp()
        'lic check
        If SysLicValidate(CadLicense.trial) = False Then Exit Sub
        ' Passes straight to CrvCmdUtils.RadPntPnt.
        CrvCmdUtils.RadPntPnt()
    End Sub

    <CommandMethod("CrvGenPtt")> _
   Public Shared Sub CrvGenPtt()
        'lic check
        If SysLicValidate(CadLicense.trial) = False Then Exit Sub
        ' Passes straight to CrvCmdUtils.PntTanTan.
        CrvCmdUtils.PntTanTan()
    End Sub

#End Region

#Region "Map Related Commands"
    ''' <summary>
    ''' Map export opens a fresh modal form each time.
    ''' </summary>
    <CommandMethod("MapFilExp")> _
    Public Shared Sub MapFilExp()
        'lic check
        If SysLicValidate(CadLicense.trial) = False Then Exit Sub
        Application.ShowModalDialog(New MapExport)
    End Sub

    <CommandMethod("MapFilExt")> _
    Public Shared Sub MapFilExt()
        'lic check
        If SysLicValidate(CadLicense.trial) = False Then Exit Sub
        ' File extents is handled by GenCmdUtils even though it sits in the map group.
        GenCmdUtils.FileExtents()
    End Sub

    <CommandMethod("MapFilGdb")> _
   Public Shared Sub MapFilGdb()
        'lic check
        If SysLicValidate(CadLicense.trial) = False Then Exit Sub
        ' Opens the geodatabase form modally.
        Application.ShowModalDialog(New MapFileGdb)
    End Sub

    <CommandMethod("MapFilImp")> _
    Public Shared Sub MapFilImp()
        'lic check
        If SysLicValidate(CadLicense.trial) = False Then Exit Sub
        ' Opens the map import form modally.
        Application.ShowModalDialog(New MapImport)
    End Sub

    ''' <summary>
    ''' Publishing has three checks in a fixed order: license, then a non-empty model space
    ''' (ModelCount greater than 0), then an assigned drawing system. With an empty drawing the user
    ''' sees only the empty-drawing message, even if no system is assigned either.
    ''' </summary>
    <CommandMethod("MapFilPub")> _
   Public Shared Sub MapFilPub()
        'lic check
        If SysLicValidate(CadLicense.trial) = False Then Exit Sub
        'see if any entities exist in modelspace before allowing to proceed
        If SupExtEditor.ModelCount(SupExtEditor.ActEdt) > 0 Then
            If Project.SystemAssigned = True Then
                ' Reached only when model space has at least one entity and a system is assigned.
                Application.ShowModalDialog(New MapPublish)
            Else
                EchoString(ActEdt, "DS> Current Drawing System Not Assigned!", True)
            End If
        Else
            ' The count test is strictly greater than 0, so a model space with zero entities lands
            ' here.
            SupExtEditor.EchoString(ActEdt, "DS> Current Drawing Appears Empty !!!", True)
        End If

    End Sub

    <CommandMethod("MapShpMan")> _
    Public Shared Sub MapShpMan()
        'lic check
        If SysLicValidate(CadLicense.trial) = False Then Exit Sub
        ' Opens the shape manager form modally.
        Application.ShowModalDialog(New MapShapeMan)
    End Sub
#End Region

#Region "Object Related Commands"
    <CommandMethod("ObjCrdTrn")> _
  Public Shared Sub ObjCrdTrn()
        'lic check
        If SysLicValidate(CadLicense.trial) = False Then Exit Sub
        ' The coordinate transform runs through GenCmdUtils with no dialog.
        GenCmdUtils.Transform()
    End Sub

    <CommandMethod("ObjOrdLay")> _
    Public Shared Sub ObjOrdLay()
        'lic check
        If SysLicValidate(CadLicense.trial) = False Then Exit Sub
        ' Opens the order-by-layer form modally.
        Application.ShowModalDialog(New DisOrdByLayer)
    End Sub
#End Region

#Region "General Related Commands"
    ''' <summary>
    ''' Same lazy palette pattern as SurLidEdt, but it uses the shared field DmsDec and its own
    ''' GUID. Here the license check is the first line, before the palette comment block.
    ''' </summary>
    <CommandMethod("GenDmsDec")> _
  Public Shared Sub GenDmsDec()
        If SysLicValidate(CadLicense.trial) = False Then Exit Sub
        '### show the pallete ###
        'lets load Palette Set
        If DmsDec Is Nothing Then
            'instantiate form palette
            DmsDec = New Autodesk.AutoCAD.Windows.PaletteSet("GenDmsDec", New Guid("A28C4761-6E7E-46AE-B61F-9C90064A9B71"))
            'instantiate control palette
            Dim DmsTool As New GenDmsConv
            'attach control to palette
            DmsDec.Add("GenDmsDec", DmsTool)
            ' The wide, short minimum size suits a single-row conversion tool.
            DmsDec.MinimumSize = New System.Drawing.Size(525, 100)
            ' KeepFocus keeps keyboard focus on the palette instead of handing it back to the
            ' drawing, so typed values go to the control.
            DmsDec.KeepFocus = True
        End If
        'show the palette
        DmsDec.Visible = True
    End Sub

    <CommandMethod("GenLtpLeg")> _
Public Shared Sub GenLtpLeg()
        '### print legend of all line forms in drawing ###
        If SysLicValidate(CadLicense.trial) = False Then Exit Sub
        ' The line-type and symbol legends are both produced by GenLegends, with no dialog built
        ' here.
        GenLegends.LtypeLegend()
    End Sub

    <CommandMethod("GenLtpMan")> _
Public Shared Sub GenLtpMan()
        ' Trial check before the line-type manager form is built.
        If SysLicValidate(CadLicense.trial) = False Then Exit Sub
        ' New needs a type, so this creates the form class GenLtpMan, not a call to the command
        ' method of the same name.
        Application.ShowModalDialog(New GenLtpMan())
    End Sub

    <CommandMethod("GenPntExp")> _
    Public Shared Sub GenPntExp()
        '### util to pick 'pnt' data over file ###
        If SysLicValidate(CadLicense.trial) = False Then Exit Sub
        ' PointExport and PointImport are the two directions of the same point-file utility in
        ' GenCmdUtils.
        GenCmdUtils.PointExport()
    End Sub

    <CommandMethod("GenPntImp")> _
  Public Shared Sub GenPntImp()
        '### util to pick 'pnt' data over file ###
        If SysLicValidate(CadLicense.trial) = False Then Exit Sub
        ' Passes straight to GenCmdUtils.PointImport.
        GenCmdUtils.PointImport()
    End Sub

    <CommandMethod("GenRotDwg")> _
    Public Shared Sub GenRotDwg()
        ' Trial check before rotating the drawing.
        If SysLicValidate(CadLicense.trial) = False Then Exit Sub
        ' Drawing rotation runs through GenCmdUtils, separate from the lidar Rotate command.
        GenCmdUtils.RotateDwg()
    End Sub

    <CommandMethod("GenSclXyz")> _
  Public Shared Sub GenSclXyz()
        ' Trial check before scaling by axis.
        If SysLicValidate(CadLicense.trial) = False Then Exit Sub
        ' ScaleXYZ and ScaleUnits are separate GenCmdUtils methods with no shared setup here.
        GenCmdUtils.ScaleXYZ()
    End Sub

    <CommandMethod("GenSclUni")> _
  Public Shared Sub GenSclUni()
        ' Trial check before scaling by units.
        If SysLicValidate(CadLicense.trial) = False Then Exit Sub
        ' Passes straight to GenCmdUtils.ScaleUnits.
        GenCmdUtils.ScaleUnits()
    End Sub

    <CommandMethod("GenSymLeg")> _
    Public Shared Sub GenSymLeg()
        '### print legend of all symbols in drawing ###
        If SysLicValidate(CadLicense.trial) = False Then Exit Sub
        ' Passes straight to GenLegends.SymbolLegend.
        GenLegends.SymbolLegend()
    End Sub

    ''' <summary>
    ''' Third lazily built palette, held in the shared field LibSym. The control is added under the
    ''' tab name "SymbolMan", which differs from the palette set name "GenSymMan".
    ''' </summary>
    <CommandMethod("GenSymMan")> _
    Public Shared Sub GenSymMan()
        ' Trial check before the palette is looked up or built.
        If SysLicValidate(CadLicense.trial) = False Then Exit Sub
        '### show the pallete ###
        'lets load Palette Set
        If LibSym Is Nothing Then
            'instantiate form palette
            LibSym = New Autodesk.AutoCAD.Windows.PaletteSet("GenSymMan", New Guid("FEE01BD8-7EB6-472D-BB41-7F6F4C9A38A5"))
            'instantiate control palette
            Dim DmsTool As New GenSymMan
            'attach control to palette
            LibSym.Add("SymbolMan", DmsTool)
            ' Minimum size for the symbol palette once it is created.
            LibSym.MinimumSize = New System.Drawing.Size(200, 100)
            ' As with GenDmsDec, keyboard focus stays on the palette.
            LibSym.KeepFocus = True
        End If
        'show the palette
        LibSym.Visible = True
    End Sub

    ''' <summary>
    ''' CommandFlags.Transparent lets UC run while another command is waiting for input, which is
    ''' why its name is short rather than following the naming pattern of the other commands.
    ''' </summary>
    <CommandMethod("UC", CommandFlags.Transparent)> _
    Public Shared Sub GenUniCnv()
        'could be used transparent
        If SysLicValidate(CadLicense.trial) = False Then Exit Sub
        ' Passes straight to GenCmdUtils.UnitConvert after the trial check.
        GenCmdUtils.UnitConvert()
    End Sub

    <CommandMethod("GenVueFrm")> _
    Public Shared Sub GenVueFrm()
        '### main program for creating mfg. view ports ###
        If SysLicValidate(CadLicense.trial) = False Then Exit Sub
        ' Passes straight to GenCmdUtils.ViewFrameViews after the trial check.
        GenCmdUtils.ViewFrameViews()
    End Sub
#End Region

#Region "Old School Trimble Transfer Cmd"
    ''' <summary>
    ''' This is the only command in the class that calls no SysLicValidate, so TrimbleFXL runs
    ''' whatever the license state.
    ''' </summary>
    <CommandMethod("TrmFxlCmd")> _
    Public Shared Sub TrmFxlCmd()
        'start up old school trimble transfer command
        GenCmdUtils.TrimbleFXL()
    End Sub
#End Region

End Class
