' Registers the add-in's command-line commands as shared methods of the partial AppCommand class,
' grouped into point, plan, profile, project, section and surface regions. Every command first
' calls AppLicense.SysLicValidate with a per-region argument and returns silently when it reports
' False, so no form or utility runs unless that check passes. After the check, a command opens a
' modal dialog, calls a shared routine in a matching utility class, or shows one of three palette
' sets kept in shared fields. Many Project commands also require Project.SystemAssigned and
' otherwise only echo a message to the active editor.
Option Explicit On

Imports Autodesk.AutoCAD.Windows
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices

Partial Public Class AppCommand

#Region "Dialog Bar Variables"
  '---------------------------------------------------------------------
  'Palette Set Variables...
  '---------------------------------------------------------------------
#End Region

#Region "Point Info"
  ''' <summary>
  ''' Every Point Info command passes 4 to SysLicValidate, so a command added to this region should
  ''' pass the same value to be gated like its neighbours.
  ''' </summary>
  <CommandMethod("PntGrpMgr")> _
  Public Shared Sub PntGrpMgr()
    If AppLicense.SysLicValidate(4) = False Then Exit Sub
    ' ShowModalDialog blocks until the form closes, and a new PntGroupMgr is constructed on each
    ' run, so the form starts from its constructor and load code rather than from controls left
    ' over from a previous run.
    Application.ShowModalDialog(New PntGroupMgr)
  End Sub

  <CommandMethod("PntInqCmp")> _
  Public Shared Sub PntInqCmp()
    If AppLicense.SysLicValidate(4) = False Then Exit Sub
    Application.ShowModalDialog(New PntInqCompare)
  End Sub

  ''' <summary>
  ''' Commands that have no dialog hand all prompting and drawing to a shared PntCmdUtils routine;
  ''' nothing is passed in, so that routine works from the current application state on its own.
  ''' </summary>
  <CommandMethod("PntInqHyp")> _
  Public Shared Sub PntInqHyp()
    If AppLicense.SysLicValidate(4) = False Then Exit Sub
    PntCmdUtils.HyperLink()
  End Sub

  <CommandMethod("PntInqInv")> _
  Public Shared Sub PntInqInv()
    If AppLicense.SysLicValidate(4) = False Then Exit Sub
    PntCmdUtils.Inverse()
  End Sub

  <CommandMethod("PntInqLst")> _
  Public Shared Sub PntInqLst()
    If AppLicense.SysLicValidate(4) = False Then Exit Sub
    PntCmdUtils.List()
  End Sub

  ''' <summary>
  ''' Report, stakeout and table each get their own modal form, while list, select, status and zoom
  ''' go through PntCmdUtils routines.
  ''' </summary>
  <CommandMethod("PntInqRep")> _
  Public Shared Sub PntInqRep()
    If AppLicense.SysLicValidate(4) = False Then Exit Sub
    Application.ShowModalDialog(New PntInqReport)
  End Sub

  <CommandMethod("PntInqSel")> _
  Public Shared Sub PntInqSel()
    If AppLicense.SysLicValidate(4) = False Then Exit Sub
    PntCmdUtils.Selects()
  End Sub

  <CommandMethod("PntInqSta")> _
  Public Shared Sub PntInqSta()
    If AppLicense.SysLicValidate(4) = False Then Exit Sub
    PntCmdUtils.Status()
  End Sub

  <CommandMethod("PntInqStk")> _
  Public Shared Sub PntInqStk()
    If AppLicense.SysLicValidate(4) = False Then Exit Sub
    Application.ShowModalDialog(New PntInqStakeout)
  End Sub

  <CommandMethod("PntInqTbl")> _
  Public Shared Sub PntInqTbl()
    If AppLicense.SysLicValidate(4) = False Then Exit Sub
    Application.ShowModalDialog(New PntInqTable)
  End Sub

  ''' <summary>
  ''' The name typed by the user and the routine it runs need not match in wording, so look up the
  ''' CommandMethod string, not the method name, when tracing a user's command.
  ''' </summary>
  <CommandMethod("PntInqZom")> _
  Public Shared Sub PntInqZom()
    If AppLicense.SysLicValidate(4) = False Then Exit Sub
    PntCmdUtils.ZoomTo()
  End Sub

  ''' <summary>
  ''' The four intersection commands (bearing-bearing, bearing-distance, distance-distance, four
  ''' points) differ only in which PntCmdUtils routine they call; any shared input handling lives in
  ''' those routines.
  ''' </summary>
  <CommandMethod("PntIntBrg")> _
  Public Shared Sub PntIntBrg()
    If AppLicense.SysLicValidate(4) = False Then Exit Sub
    PntCmdUtils.IsectBrgBrg()
  End Sub

  <CommandMethod("PntIntBrd")> _
  Public Shared Sub PntIntBrd()
    If AppLicense.SysLicValidate(4) = False Then Exit Sub
    PntCmdUtils.IsectBrgDis()
  End Sub

  <CommandMethod("PntIntDis")> _
  Public Shared Sub PntIntDis()
    If AppLicense.SysLicValidate(4) = False Then Exit Sub
    PntCmdUtils.IsectDisDis()
  End Sub

  <CommandMethod("PntIntPts")> _
  Public Shared Sub PntIntPts()
    If AppLicense.SysLicValidate(4) = False Then Exit Sub
    PntCmdUtils.Isect4Points()
  End Sub

  <CommandMethod("PntLabNea")> _
  Public Shared Sub PntLabNea()
    If AppLicense.SysLicValidate(4) = False Then Exit Sub
    PntCmdUtils.LabelNear()
  End Sub

  ''' <summary>
  ''' The command registered as PntDrwWrp runs PntCmdUtils.Shrink.
  ''' </summary>
  <CommandMethod("PntDrwWrp")> _
  Public Shared Sub PntDrwWrp()
    If AppLicense.SysLicValidate(4) = False Then Exit Sub
    PntCmdUtils.Shrink()
  End Sub

  <CommandMethod("PntSetNxt")> _
  Public Shared Sub PntSetNxt()
    If AppLicense.SysLicValidate(4) = False Then Exit Sub
    PntCmdUtils.SetNext()
  End Sub

  ''' <summary>
  ''' The shape read and write commands each open a separate modal form, one for each direction.
  ''' </summary>
  <CommandMethod("PntShpRed")> _
  Public Shared Sub PntShpRed()
    If AppLicense.SysLicValidate(4) = False Then Exit Sub
    Application.ShowModalDialog(New PntShapeRead)
  End Sub

  <CommandMethod("PntShpWrt")> _
  Public Shared Sub PntShpWrt()
    If AppLicense.SysLicValidate(4) = False Then Exit Sub
    Application.ShowModalDialog(New PntShapeWrite)
  End Sub
#End Region

#Region "Plan Info"
  ''' <summary>
  ''' Plan Info commands pass 1 to SysLicValidate, the same value used by the Project commands, but
  ''' unlike many of those they do not check Project.SystemAssigned.
  ''' </summary>
  <CommandMethod("PlcDelInt")> _
  Public Shared Sub PlcDelInt()
    If AppLicense.SysLicValidate(1) = False Then Exit Sub
    Application.ShowModalDialog(New PlcIntermediate)
  End Sub

  <CommandMethod("PlcEdtElv")> _
  Public Shared Sub PlcEdtElv()
    If AppLicense.SysLicValidate(1) = False Then Exit Sub
    Application.ShowModalDialog(New PlcElevEdit)
  End Sub

  ''' <summary>
  ''' Contour grouping and elevation setting run as PntCmdUtils-style utility calls on PlcCmdUtils;
  ''' the other plan commands open dialogs.
  ''' </summary>
  <CommandMethod("PlcGrpCmd")> _
  Public Shared Sub PlcGrpCmd()
    If AppLicense.SysLicValidate(1) = False Then Exit Sub
    PlcCmdUtils.ContourGroup()
  End Sub

  <CommandMethod("PlcLayInd")> _
  Public Shared Sub PlcLayInd()
    If AppLicense.SysLicValidate(1) = False Then Exit Sub
    Application.ShowModalDialog(New PlcIndexLayer)
  End Sub

  <CommandMethod("PlcLabElv")> _
  Public Shared Sub PlcLabElv()
    If AppLicense.SysLicValidate(1) = False Then Exit Sub
    Application.ShowModalDialog(New PlcElevLabel)
  End Sub

  <CommandMethod("PlcSetElv")> _
  Public Shared Sub PlcSetElv()
    If AppLicense.SysLicValidate(1) = False Then Exit Sub
    PlcCmdUtils.SetElevations()
  End Sub

  <CommandMethod("PlcShpRed")> _
  Public Shared Sub PlcShpRed()
    If AppLicense.SysLicValidate(1) = False Then Exit Sub
    Application.ShowModalDialog(New PlcShapeRead)
  End Sub

  ''' <summary>
  ''' Volume calculation is a plain modal dialog and needs no drawing system to be assigned first.
  ''' </summary>
  <CommandMethod("PlcVolCal")> _
  Public Shared Sub PlcVolCal()
    If AppLicense.SysLicValidate(1) = False Then Exit Sub
    Application.ShowModalDialog(New PlcVolumes)
  End Sub
#End Region

#Region "Profiles"
  ''' <summary>
  ''' Profile commands pass 32 to SysLicValidate, the same value the Sections region uses.
  ''' </summary>
  <CommandMethod("ProExpFil")> _
  Public Shared Sub ProExpFil()
    If AppLicense.SysLicValidate(32) = False Then Exit Sub
    ProCmdUtils.ExportFile()
  End Sub

  <CommandMethod("ProFrmPln")> _
  Public Shared Sub ProFrmPln()
    If AppLicense.SysLicValidate(32) = False Then Exit Sub
    Application.ShowModalDialog(New ProPolyline)
  End Sub

  <CommandMethod("ProLabSlp")> _
  Public Shared Sub ProLabSlp()
    If AppLicense.SysLicValidate(32) = False Then Exit Sub
    ' Slope labelling calls ComDrawing.AddLabels rather than a ProCmdUtils routine, so changes to
    ' that ComDrawing routine change this command's behaviour too.
    ComDrawing.AddLabels()
  End Sub

  <CommandMethod("ProIntObj")> _
  Public Shared Sub ProIntObj()
    If AppLicense.SysLicValidate(32) = False Then Exit Sub
    Application.ShowModalDialog(New ProObjects)
  End Sub

  <CommandMethod("ProSmpSur")> _
  Public Shared Sub ProSmpSur()
    If AppLicense.SysLicValidate(32) = False Then Exit Sub
    Application.ShowModalDialog(New ProSample)
  End Sub
#End Region

#Region "Project"

  ''' <summary>
  ''' CommandFlags.Transparent lets AC be started while another command is waiting for input, so the
  ''' routine it runs can feed coordinates back into that pending prompt.
  ''' </summary>
  <CommandMethod("AC", CommandFlags.Transparent)> _
  Public Shared Sub PrjAltEnt()
    If AppLicense.SysLicValidate(1) = False Then Exit Sub

    ' Commands that depend on the drawing's assigned coordinate system test Project.SystemAssigned
    ' first; the same message text is repeated in each guarded command, so a wording change must
    ' be made in every one.
    If Project.SystemAssigned = True Then
      PrjCmdUtils.AltCrdEntry()
    Else
      SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Current Drawing System Not Assigned!", True)
    End If
  End Sub

  ''' <summary>
  ''' Also transparent, so the last GPS position can be supplied to whatever prompt is active.
  ''' </summary>
  <CommandMethod("LGP", CommandFlags.Transparent)> _
  Public Shared Sub PrjGpsPos()
    If AppLicense.SysLicValidate(1) = False Then Exit Sub
    ' When AppSupport.AppLstGps fails SupExtPoint3d.IsValid the command returns with no message
    ' and sends nothing to the editor.
    If SupExtPoint3d.IsValid(AppSupport.AppLstGps) = False Then Exit Sub

    ' InvariantCulture keeps the decimal separator a period on any locale, so the commas stay the
    ' only field separators; for example X=1234.5, Y=678.25, Z=10 becomes "1234.5,678.25,10"
    ' followed by a carriage return.
    Dim Entry As String = AppSupport.AppLstGps.X.ToString(System.Globalization.CultureInfo.InvariantCulture) & "," & _
                          AppSupport.AppLstGps.Y.ToString(System.Globalization.CultureInfo.InvariantCulture) & "," & _
                          AppSupport.AppLstGps.Z.ToString(System.Globalization.CultureInfo.InvariantCulture) & Chr(13)
    ' The trailing Chr(13) acts as Enter, so the pending prompt takes the whole X,Y,Z string as a
    ' single point entry.
    SupExtEditor.SendCommand(SupExtEditor.ActEdt, Entry, False, True, True)
  End Sub

  <CommandMethod("PrjAltGrd")> _
  Public Shared Sub PrjAltGrd()
    If AppLicense.SysLicValidate(1) = False Then Exit Sub

    If Project.SystemAssigned = True Then
      Application.ShowModalDialog(New PrjAltGrid)
    Else
      SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Current Drawing System Not Assigned!", True)
    End If
  End Sub

  <CommandMethod("PrjAltUdp")> _
  Public Shared Sub PrjAltUdp()
    If AppLicense.SysLicValidate(1) = False Then Exit Sub

    If Project.SystemAssigned = True Then
      PrjCmdUtils.AltPointUdp()
    Else
      SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Current Drawing System Not Assigned!", True)
    End If
  End Sub

  <CommandMethod("PrjAltLbl")> _
  Public Shared Sub PrjAltLbl()
    If AppLicense.SysLicValidate(1) = False Then Exit Sub

    If Project.SystemAssigned = True Then
      PrjCmdUtils.AltLabels()
    Else
      SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Current Drawing System Not Assigned!", True)
    End If
  End Sub

  <CommandMethod("PrjAltLst")> _
  Public Shared Sub PrjAltLst()
    If AppLicense.SysLicValidate(1) = False Then Exit Sub

    If Project.SystemAssigned = True Then
      Application.ShowModalDialog(New PrjAltList)
    Else
      SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Current Drawing System Not Assigned!", True)
    End If
  End Sub

  <CommandMethod("PrjAltSys")> _
  Public Shared Sub PrjAltSys()
    If AppLicense.SysLicValidate(1) = False Then Exit Sub

    If Project.SystemAssigned = True Then
      Application.ShowModalDialog(New PrjAltSysSet)
    Else
      SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Current Drawing System Not Assigned!", True)
    End If
  End Sub

  <CommandMethod("PrjBlkPlc")> _
  Public Shared Sub PrjBlkPlc()
    If AppLicense.SysLicValidate(1) = False Then Exit Sub

    If Project.SystemAssigned = True Then
      Application.ShowModalDialog(New PrjBlkPlace)
    Else
      SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Current Drawing System Not Assigned!", True)
    End If
  End Sub

  ''' <summary>
  ''' Lat/long conversion, coordinate entry, cursor tracking, harvesting, drawing-system setup and a
  ''' few others in this region skip the SystemAssigned check and run with or without an assigned
  ''' system.
  ''' </summary>
  <CommandMethod("PrjCnvLlc")> _
  Public Shared Sub PrjCnvLlc()
    If AppLicense.SysLicValidate(1) = False Then Exit Sub
    Application.ShowModalDialog(New PrjCnvLatLon)
  End Sub

  <CommandMethod("PrjCrdEnt")> _
  Public Shared Sub PrjCrdEnt()
    If AppLicense.SysLicValidate(1) = False Then Exit Sub
    Application.ShowModalDialog(New PrjCoordEntry)
  End Sub

  ''' <summary>
  ''' Cursor tracking is a modeless palette instead of a modal dialog, so it stays open while the
  ''' user keeps working in the drawing.
  ''' </summary>
  <CommandMethod("PrjCurTrk")> _
  Public Shared Sub PrjCurTrk()
    If AppLicense.SysLicValidate(1) = False Then Exit Sub

    'Create a paletteset...
    If CurTrk Is Nothing Then
      ' The fixed Guid gives the palette set a stable identity, which AutoCAD uses to restore its
      ' size, position and docking between sessions, so changing it loses the saved layout.
      CurTrk = New PaletteSet("PrjCurTrk", New Guid("1CE6A13F-A2E3-473F-BEAC-980A4BB56CE6"))
      CurTrk.Add("PrjCurTrk", New PrjCursorTrack) 'Create a Palette and add to the paletteset
      ' The minimum size keeps the tracking control from being shrunk below 250 by 100 pixels.
      CurTrk.MinimumSize = New System.Drawing.Size(250, 100)
    End If

    ' Closing a palette set only hides it and leaves the field set, so this line is what shows it
    ' again on every later run.
    CurTrk.Visible = True
  End Sub

  <CommandMethod("PrjDwgHar")> _
  Public Shared Sub PrjDwgHar()
    ' PrjDwgHar passes 0 to SysLicValidate instead of the 1 used elsewhere in this region, so it
    ' is gated separately from the other Project commands.
    If AppLicense.SysLicValidate(0) = False Then Exit Sub
    Application.ShowModalDialog(New PrjDwgHarvest)
  End Sub

  <CommandMethod("PrjExtOpt")> _
  Public Shared Sub PrjExtOpt()
    If AppLicense.SysLicValidate(1) = False Then Exit Sub

    ' External drawing options run directly through PrjCmdUtils without a system check, unlike the
    ' geocoding and map commands below.
    PrjCmdUtils.SetExternalDwgs()
  End Sub

  <CommandMethod("PrjDwgSys")> _
  Public Shared Sub PrjDwgSys()
    If AppLicense.SysLicValidate(1) = False Then Exit Sub

    Application.ShowModalDialog(New PrjDwgSysSet)
  End Sub

  <CommandMethod("PrjExlPrc")> _
  Public Shared Sub PrjExlPrc()
    If AppLicense.SysLicValidate(1) = False Then Exit Sub

    If Project.SystemAssigned = True Then
      Application.ShowModalDialog(New PrjExcelParse)
    Else
      SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Current Drawing System Not Assigned!", True)
    End If
  End Sub

  <CommandMethod("PrjFndSys")> _
  Public Shared Sub PrjFndSys()
    If AppLicense.SysLicValidate(1) = False Then Exit Sub

    Application.ShowModalDialog(New PrjFindSystem)
  End Sub

  ''' <summary>
  ''' Geocoding, geo-inverse, GNIS query, map and marker commands all need an assigned system before
  ''' their routine or form is reached.
  ''' </summary>
  <CommandMethod("PrjGeoCod")> _
  Public Shared Sub PrjGeoCod()
    If AppLicense.SysLicValidate(1) = False Then Exit Sub

    If Project.SystemAssigned = True Then
      PrjCmdUtils.GeoCoding()
    Else
      SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Current Drawing System Not Assigned!", True)
    End If
  End Sub

  <CommandMethod("PrjGeoInv")> _
  Public Shared Sub PrjGeoInv()
    If AppLicense.SysLicValidate(1) = False Then Exit Sub

    If Project.SystemAssigned = True Then
      PrjCmdUtils.GeoInverse()
    Else
      SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Current Drawing System Not Assigned!", True)
    End If
  End Sub

  <CommandMethod("PrjGnsQue")> _
  Public Shared Sub PrjGnsQue()
    If AppLicense.SysLicValidate(1) = False Then Exit Sub

    If Project.SystemAssigned = True Then
      Application.ShowModalDialog(New PrjGnisQuery)
    Else
      SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Current Drawing System Not Assigned!", True)
    End If
  End Sub

  <CommandMethod("PrjGooMap")> _
  Public Shared Sub PrjGooMap()
    If AppLicense.SysLicValidate(1) = False Then Exit Sub

    If Project.SystemAssigned = True Then
      PrjCmdUtils.GooMapCmds()
    Else
      SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Current Drawing System Not Assigned!", True)
    End If
  End Sub

  <CommandMethod("PrjMrkCmd")> _
  Public Shared Sub PrjMrkCmd()
    If AppLicense.SysLicValidate(1) = False Then Exit Sub

    If Project.SystemAssigned = True Then
      PrjCmdUtils.GeoMrkCmds()
    Else
      SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Current Drawing System Not Assigned!", True)
    End If
  End Sub

  ''' <summary>
  ''' GPS tracking uses the same lazily created palette-set pattern as cursor tracking, kept in its
  ''' own shared field GpsTrk.
  ''' </summary>
  <CommandMethod("PrjGpsTrk")> _
  Public Shared Sub PrjGpsTrk()
    If AppLicense.SysLicValidate(1) = False Then Exit Sub

    'Create a paletteset...
    If GpsTrk Is Nothing Then
      GpsTrk = New PaletteSet("PrjGpsTrk", New Guid("02C4A2DA-CAF9-4DA2-82FC-CD714B2765A5"))
      GpsTrk.Add("PrjGpsTrk", New PrjGpsTrack) 'Create a Palette and add to the paletteset
      GpsTrk.MinimumSize = New System.Drawing.Size(210, 100)
      ' KeepFocus keeps keyboard focus in the palette after the user clicks in it, instead of
      ' handing focus back to the drawing window.
      GpsTrk.KeepFocus = True
    End If

    ' As with CurTrk, setting Visible again is what re-shows a palette set the user has closed.
    GpsTrk.Visible = True
  End Sub

  ''' <summary>
  ''' GTFS export and import both depend on the assigned system, so neither runs in an unassigned
  ''' drawing.
  ''' </summary>
  <CommandMethod("PrjGtfExp")> _
  Public Shared Sub PrjGtfExp()
    If AppLicense.SysLicValidate(1) = False Then Exit Sub

    If Project.SystemAssigned = True Then
      PrjCmdUtils.GtfsExport()
    Else
      SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Current Drawing System Not Assigned!", True)
    End If
  End Sub

  <CommandMethod("PrjGtfImp")> _
  Public Shared Sub PrjGtfImp()
    If AppLicense.SysLicValidate(1) = False Then Exit Sub

    If Project.SystemAssigned = True Then
      PrjCmdUtils.GtfsImport()
    Else
      SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Current Drawing System Not Assigned!", True)
    End If
  End Sub

  <CommandMethod("PrjObjTrn")> _
  Public Shared Sub PrjObjTrn()
    If AppLicense.SysLicValidate(1) = False Then Exit Sub

    Application.ShowModalDialog(New PrjObjectTran)
  End Sub

  ''' <summary>
  ''' OSM view and data import, and slippy tiles after them, use the same SystemAssigned guard
  ''' before calling PrjCmdUtils.
  ''' </summary>
  <CommandMethod("PrjOsmVue")> _
  Public Shared Sub PrjOsmVue()
    If AppLicense.SysLicValidate(1) = False Then Exit Sub

    If Project.SystemAssigned = True Then
      PrjCmdUtils.OsmSetView()
    Else
      SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Current Drawing System Not Assigned!", True)
    End If
  End Sub

  <CommandMethod("PrjOsmImp")> _
  Public Shared Sub PrjOsmImp()
    If AppLicense.SysLicValidate(1) = False Then Exit Sub

    If Project.SystemAssigned = True Then
      PrjCmdUtils.OsmGetData()
    Else
      SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Current Drawing System Not Assigned!", True)
    End If
  End Sub

  <CommandMethod("PrjSlpTil")> _
  Public Shared Sub PrjSlpTil()
    If AppLicense.SysLicValidate(1) = False Then Exit Sub

    If Project.SystemAssigned = True Then
      PrjCmdUtils.SlippyTiles()
    Else
      SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Current Drawing System Not Assigned!", True)
    End If
  End Sub

  ''' <summary>
  ''' LandXML file handling opens its dialog after only the license check, with no system check.
  ''' </summary>
  <CommandMethod("PrjXmlFil")> _
  Public Shared Sub PrjXmlFil()
    If AppLicense.SysLicValidate(1) = False Then Exit Sub

    Application.ShowModalDialog(New PrjLandXmlFile)
  End Sub
#End Region

#Region "Sections"
  ''' <summary>
  ''' Section commands pass 32 to SysLicValidate, matching the Profiles region.
  ''' </summary>
  <CommandMethod("SecConPts")> _
  Public Shared Sub SecConPts()
    If AppLicense.SysLicValidate(32) = False Then Exit Sub

    Application.ShowModalDialog(New SecConnect)
  End Sub

  <CommandMethod("SecInsMul")> _
  Public Shared Sub SecInsMul()
    If AppLicense.SysLicValidate(32) = False Then Exit Sub

    Application.ShowModalDialog(New SecInsert)
  End Sub

  <CommandMethod("SecGenVue")> _
  Public Shared Sub SecGenVue()
    If AppLicense.SysLicValidate(32) = False Then Exit Sub

    Application.ShowModalDialog(New SecGenerate)
  End Sub

  ''' <summary>
  ''' HEC-RAS export and import are utility calls with no dialog of their own here.
  ''' </summary>
  <CommandMethod("SecHecExp")> _
  Public Shared Sub SecHecExp()
    If AppLicense.SysLicValidate(32) = False Then Exit Sub

    SecCmdUtils.HecRasExport()
  End Sub

  <CommandMethod("SecHecImp")> _
  Public Shared Sub SecHecImp()
    If AppLicense.SysLicValidate(32) = False Then Exit Sub

    SecCmdUtils.HecRasImport()
  End Sub

  <CommandMethod("SecIntObj")> _
  Public Shared Sub SecIntObj()
    If AppLicense.SysLicValidate(32) = False Then Exit Sub

    Application.ShowModalDialog(New SecSampleObjects)
  End Sub

  <CommandMethod("SecPlnPrp")> _
  Public Shared Sub SecPlnPrp()
    If AppLicense.SysLicValidate(32) = False Then Exit Sub

    SecCmdUtils.PolyProperties()
  End Sub

  ''' <summary>
  ''' Quick review has an extra gate beyond the license check: the active editor's product type must
  ''' be AutoCAD.
  ''' </summary>
  <CommandMethod("SecQuiRev")> _
  Public Shared Sub SecQuiRev()
    If AppLicense.SysLicValidate(32) = False Then Exit Sub

    ' SupExtEditor.ProductType is read from the active editor on each run, so the result can
    ' differ between host products running the same add-in.
    If SupExtEditor.ProductType(SupExtEditor.ActEdt) = SupExtEditor.ProductEnum.AutoCAD Then
      Application.ShowModalDialog(New SecReview)
    Else
      ' On any other product type the user only sees this echoed message and no form is created.
      SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> CAD Engine does not support this command !!!", True)
    End If
  End Sub

  <CommandMethod("SecSmpExt")> _
  Public Shared Sub SecSmpExt()
    If AppLicense.SysLicValidate(32) = False Then Exit Sub

    SecCmdUtils.SampleExtend()
  End Sub

  <CommandMethod("SecSmpExp")> _
  Public Shared Sub SecSmpExp()
    If AppLicense.SysLicValidate(32) = False Then Exit Sub

    SecCmdUtils.SampleExport()
  End Sub

  <CommandMethod("SecSmpLid")> _
  Public Shared Sub SecSmpLid()
    If AppLicense.SysLicValidate(32) = False Then Exit Sub

    Application.ShowModalDialog(New SecSampleLidar)
  End Sub

  <CommandMethod("SecSmpLin")> _
  Public Shared Sub SecSmpLin()
    If AppLicense.SysLicValidate(32) = False Then Exit Sub

    Application.ShowModalDialog(New SecSampleLines)
  End Sub

  <CommandMethod("SecSmpSur")> _
  Public Shared Sub SecSmpSur()
    If AppLicense.SysLicValidate(32) = False Then Exit Sub

    Application.ShowModalDialog(New SecSampleSurface)
  End Sub

  ''' <summary>
  ''' View selection uses the third palette set, stored in SelVue and built once just like the
  ''' project tracking palettes.
  ''' </summary>
  <CommandMethod("SecVueSel")> _
  Public Shared Sub SecVueSel()
    If AppLicense.SysLicValidate(32) = False Then Exit Sub

    'Create a paletteset...
    If SelVue Is Nothing Then
      ' This Guid is separate from the two project palettes, so each palette set keeps its own
      ' saved layout.
      SelVue = New PaletteSet("SecVueSel", New Guid("6B94FC73-5E7F-46B4-9F99-32EFB38F7BD6"))
      SelVue.Add("SelVueSel", New SecViewSelect) 'Create a Palette and add to the paletteset
      ' The minimum size here is 310 by 120 pixels, larger than both tracking palettes.
      SelVue.MinimumSize = New System.Drawing.Size(310, 120)
    End If

    SelVue.Visible = True
  End Sub

  ''' <summary>
  ''' View resizing runs straight through SecCmdUtils with no dialog.
  ''' </summary>
  <CommandMethod("SecVueSiz")> _
  Public Shared Sub SecVueSiz()
    If AppLicense.SysLicValidate(32) = False Then Exit Sub

    SecCmdUtils.ViewResize()
  End Sub
#End Region

#Region "Surface"
  ''' <summary>
  ''' Surface commands pass 8 to SysLicValidate; SurDrwBnd below is the one exception in this
  ''' region.
  ''' </summary>
  <CommandMethod("SurCnvSec")> _
  Public Shared Sub SurCnvSec()
    If AppLicense.SysLicValidate(8) = False Then Exit Sub

    SurCmdUtils.SectToPlan()
  End Sub

  <CommandMethod("SurColRng")> _
  Public Shared Sub SurColRng()
    If AppLicense.SysLicValidate(8) = False Then Exit Sub

    ' Colour range, contouring, data report, display block, drape and conversion each open their
    ' own modal form.
    Application.ShowModalDialog(New SurColorRange)
  End Sub

  <CommandMethod("SurConGen")> _
  Public Shared Sub SurConGen()
    If AppLicense.SysLicValidate(8) = False Then Exit Sub

    Application.ShowModalDialog(New SurContour)
  End Sub

  <CommandMethod("SurConLab")> _
  Public Shared Sub SurConLab()
    If AppLicense.SysLicValidate(8) = False Then Exit Sub

    SurCmdUtils.ContourLabels()
  End Sub

  <CommandMethod("SurDatRep")> _
  Public Shared Sub SurDatRep()
    If AppLicense.SysLicValidate(8) = False Then Exit Sub

    Application.ShowModalDialog(New SurDataReport)
  End Sub

  <CommandMethod("SurDisBlk")> _
  Public Shared Sub SurDisBlk()
    If AppLicense.SysLicValidate(8) = False Then Exit Sub

    Application.ShowModalDialog(New SurDisplayBlock)
  End Sub

  ''' <summary>
  ''' SurDrwBnd passes 0 instead of 8, the same value as PrjDwgHar, so boundary drawing is gated
  ''' differently from the other surface commands.
  ''' </summary>
  <CommandMethod("SurDrwBnd")> _
  Public Shared Sub SurDrwBnd()
    If AppLicense.SysLicValidate(0) = False Then Exit Sub

    SurCmdUtils.DrawBoundary()
  End Sub

  <CommandMethod("SurDrpObj")> _
  Public Shared Sub SurDrpObj()
    If AppLicense.SysLicValidate(8) = False Then Exit Sub

    Application.ShowModalDialog(New SurDrape)
  End Sub

  <CommandMethod("SurExpPts")> _
  Public Shared Sub SurExpPts()
    If AppLicense.SysLicValidate(8) = False Then Exit Sub

    SurCmdUtils.ExportPts()
  End Sub

  ''' <summary>
  ''' Face commands, contour labels, point export and section-to-plan conversion call SurCmdUtils
  ''' routines directly, with any prompting done inside those routines.
  ''' </summary>
  <CommandMethod("SurFacCmd")> _
  Public Shared Sub SurFacCmd()
    If AppLicense.SysLicValidate(8) = False Then Exit Sub

    SurCmdUtils.FaceCmds()
  End Sub

  <CommandMethod("SurFilCvt")> _
  Public Shared Sub SurFilCvt()
    If AppLicense.SysLicValidate(8) = False Then Exit Sub

    Application.ShowModalDialog(New SurConvert)
  End Sub
#End Region

End Class
