' Exposes the application's features to AutoCAD as typed commands and one AutoLISP-callable
' function, as part of the shared AppCommand class. Most commands first pass a numeric level to
' AppLicense.SysLicValidate, and only when it returns True do they show a modal dialog or hand off
' to a static helper such as FigCmdUtils, AliCmdUtils, DrwCmdUtils or EntDataCmds. A few commands
' run without any level check. Two dockable palettes are built on first use and kept in the shared
' fields PrjTre and FltEdt, so later calls only show them again. The Lisp function reads point
' files, can clip the points to a window, builds a TIN and reports success to Lisp as T or nil.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Windows
Imports Projections35.SupLicense
Imports Functions.FigFol
Imports Functions.DigMod
Imports DotNetSupp.GenStrings
Imports DotNetSupp.GenSystem
Imports LasZipNet35

Partial Public Class AppCommand

#Region "Lisp Callables"

 ''' <summary>
 ''' AutoLISP calls this as dsmw_maketin. The last three buffer items must be the TIN name, then two
 ''' corner points. The file names are read from index 1 through Length-5, so index 0 and index
 ''' Length-4 are skipped. That layout matches a call whose first argument is a quoted list of
 ''' paths, because the buffer then holds list-begin and list-end markers at those two positions.
 ''' </summary>
 <LispFunction("dsmw_maketin")> Public Shared Function dsmw_makesurface(ByVal ArgBuf As ResultBuffer) As ResultBuffer
  Dim Result As Boolean = False
  Dim Arguments As Array
  Dim ExtMap As New Extents3d
  Dim FilLst As New List(Of String)
  Dim PntDat As List(Of Point3d)
  Dim TinNam As String
  Dim FilNam As String
  Dim LbDims As Point3d
  Dim RtDims As Point3d
  Dim Counter As Integer
  Arguments = ArgBuf.AsArray()

  ' The arguments are read by position from the end. With seven items (0..6), the name is item 4,
  ' the corners are items 5 and 6, and the files are items 1 and 2. Each CType(...).Value is
  ' converted to the declared variable type, so a value of the wrong kind in these positions fails
  ' at run time rather than being skipped.
  TinNam = CType(Arguments(Arguments.Length - 3), TypedValue).Value
  LbDims = CType(Arguments(Arguments.Length - 2), TypedValue).Value
  RtDims = CType(Arguments(Arguments.Length - 1), TypedValue).Value

  ' When there are fewer than six items, the upper bound is below 1 and the loop does not run.
  ' FilLst then stays empty and the function returns nil.
  For Counter = 1 To (Arguments.Length - 5)
   FilNam = CType(Arguments(Counter), TypedValue).Value
   ' Lisp code often writes paths with forward slashes. They are turned into backslashes before
   ' the existence check, and a path that does not exist is dropped without any message.
   FilNam = FilNam.Replace("/", "\")
   If IO.File.Exists(FilNam) = True Then
    FilLst.Add(FilNam)
   End If
  Next

  If FilLst.Count > 0 Then
   ' QuickCollect reads every point from every file in the list before any clipping is done.
   PntDat = Surfaces.QuickCollect(FilLst)
   ' Clipping happens only when both corners pass SupExtPoint3d.IsValid. If either corner is
   ' invalid, the points from the files are used unclipped.
   If SupExtPoint3d.IsValid(LbDims) = True AndAlso SupExtPoint3d.IsValid(RtDims) = True Then
    ExtMap = New Extents3d
    ' Extents3d.AddPoint grows the box to take in each point, so the corners can be given in any
    ' order. For example, (10,50,0) and (0,0,0) both give the box from (0,0) to (10,50).
    ExtMap.AddPoint(LbDims)
    ExtMap.AddPoint(RtDims)
    PntDat = SupExtPoint3d.InteriorPts(PntDat, ExtMap)
   End If
   ' Result stays False when clipping leaves no points, so an empty window gives nil instead of an
   ' attempt to build an empty surface.
   If PntDat.Count > 0 Then Result = Surfaces.QuickMakeTin(PntDat, TinNam)
  End If

  If Result = True Then
   ' Lisp receives T for success and nil for every failure path. It gets no detail about which
   ' step failed.
   Return New ResultBuffer(New TypedValue() {New TypedValue(LispDataType.T_atom)})
  Else
   Return New ResultBuffer(New TypedValue() {New TypedValue(LispDataType.Nil)})
  End If
 End Function

#End Region

#Region "Customize_A"

 ''' <summary>
 ''' Opens the settings dialog without any level check, so it stays available whatever
 ''' SysLicValidate would return.
 ''' </summary>
 <CommandMethod("AppSetDia")> Public Shared Sub AppSetDia()
  Dim MapSet As New MapSetForm
  Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(MapSet)
 End Sub

#End Region

#Region "Application_B"

#Region "Project_B"

 ''' <summary>
 ''' The palette set is created once and cached in the shared field PrjTre. Later calls only make it
 ''' visible again, so the AppProject control and its state survive when the palette is closed and
 ''' reopened.
 ''' </summary>
 <CommandMethod("DwgPrjTre")> Public Shared Sub DwgPrjTre()
  If AppLicense.SysLicValidate(1) = True Then
   If PrjTre Is Nothing Then
    ' The fixed GUID gives the palette set a stable identity from session to session. AutoCAD uses
    ' that identity to restore the palette set's saved size and docking.
    PrjTre = New PaletteSet("DwgPrjTre", New Guid("256EDE1B-A412-458C-8069-3117C2B152B3"))
    Dim PrjBox As New AppProject()
    PrjTre.Add("DwgPrjTre", PrjBox)
    PrjTre.MinimumSize = New System.Drawing.Size(120, 100)
   End If
   PrjTre.Visible = True
  End If
 End Sub

#End Region

#Region "GPC_B"

 ''' <summary>
 ''' Both XML commands use the same level as DwgPrjTre and show their dialog modally, which blocks
 ''' drawing input until the dialog closes.
 ''' </summary>
 <CommandMethod("DwgXmlExp")> Public Shared Sub DwgXmlExp()
  If AppLicense.SysLicValidate(1) = True Then
   Dim XmlExp As New AppXmlExport
   Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(XmlExp)
  End If
 End Sub

#End Region

#Region "GPC_B"

 <CommandMethod("DwgXmlImp")> Public Shared Sub DwgXmlImp()
  If AppLicense.SysLicValidate(1) = True Then
   Dim XmlImp As New AppXmlImport
   Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(XmlImp)
  End If
 End Sub

 ''' <summary>
 ''' Users type the name AboutTorneTix. The method name AppShoAbo is not what appears on the command
 ''' line, and like the help command it runs without a level check.
 ''' </summary>
 <CommandMethod("AboutTorneTix")> Public Shared Sub AppShoAbo()
  Dim LnkAbo As New AppAbout
  Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(LnkAbo)
 End Sub

 <CommandMethod("AppShoHlp")> Public Shared Sub AppShoHlp()
  Dim ActEnv As Editor
  ActEnv = SupExtEditor.ActEdt
  ' Passes the active editor and the topic key "@support" to ShowHelp.
  SupExtEditor.ShowHelp(ActEnv, "@support")
 End Sub

#End Region

#Region "Draw_B"

 <CommandMethod("GMCLEAR")> Public Shared Sub GMCLEAR()
  Dim ActEnv As Editor
  ActEnv = SupExtEditor.ActEdt
  ' Passes the active editor to SupExtEditor.DrawClear. No level check is made.
  SupExtEditor.DrawClear(ActEnv)
 End Sub

#End Region

#Region "COM"

 ''' <summary>
 ''' The menu calls are late-bound COM calls on Object variables, so they are resolved only at run
 ''' time against the AutoCAD COM model.
 ''' </summary>
 <CommandMethod("GMCUI")> Public Shared Sub GMCUI()
  Dim AcMnuObj As Object = Nothing
  Dim AcCuiPath As String
  Dim AcCuiObj As Object
  Dim AcCuiMbr As Object
  For Each AcCuiObj In Autodesk.AutoCAD.ApplicationServices.Application.AcadApplication.MenuGroups
   ' The group name is matched without regard to case. Only the first match is kept.
   If AcCuiObj.Name.ToUpper = "MapWorks".ToUpper Then
    AcMnuObj = AcCuiObj
    Exit For
   End If
  Next
  If AcMnuObj Is Nothing = False Then
   ' An existing MapWorks group is unloaded first so that loading the file again does not leave
   ' the same group loaded twice.
   AcMnuObj.Unload()
  End If
  AcCuiPath = My.Application.Info.DirectoryPath & "\"
  ' Loads MapWorks.cuix from the folder that holds the running assembly. The path ends in a
  ' backslash, so the file name is simply appended to it.
  AcMnuObj = Autodesk.AutoCAD.ApplicationServices.Application.AcadApplication.MenuGroups.Load(AcCuiPath & "MapWorks.cuix")
  For Each AcCuiMbr In AcMnuObj.Menus
   ' Every menu in the reloaded group is inserted into the menu bar at index 99.
   AcCuiMbr.InsertInMenuBar(99)
  Next
 End Sub

#End Region

#Region "WEB"

 <CommandMethod("GMGETKEY")> Public Shared Sub GMGETKEY()
  Dim SysMac As String = Nothing
  ' GetMacAddress supplies the key value. IsValid decides whether the success message appears, and
  ' that message uses the value as its title.
  SysMac = GetMacAddress()
  If IsValid(SysMac) = True Then
   MsgBox("Key Copied To Clipboard ... Ready To Paste", MsgBoxStyle.Exclamation, SysMac)
  Else
   MsgBox("Unable To Obtain Key ... Failed !!!", MsgBoxStyle.Critical)
  End If
 End Sub

#End Region

#End Region

#Region "Alignment_C"

 <CommandMethod("AliBlkPlc")> Public Shared Sub AliBlkPlc()
  ' Every command in this region except AliSetPrp checks level 2 ^ 4, which evaluates to 16.
  ' AliSetPrp checks level 0.
  If AppLicense.SysLicValidate(2 ^ 4) = True Then
   Dim AliPlc As New AliBlkPlace
   Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(AliPlc)
  End If
 End Sub

 ''' <summary>
 ''' Users type AliCnvEnt, while the method is named AliCntEnt. The name in the attribute is the one
 ''' AutoCAD registers.
 ''' </summary>
 <CommandMethod("AliCnvEnt")> Public Shared Sub AliCntEnt()
  If AppLicense.SysLicValidate(2 ^ 4) = True Then
   AliCmdUtils.ConvertEnts()
  End If
 End Sub

 <CommandMethod("AliDetRep")> Public Shared Sub AliDetRep()
  If AppLicense.SysLicValidate(2 ^ 4) = True Then
   Dim LbsDet As New AliDetReport
   Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(LbsDet)
  End If
 End Sub

 <CommandMethod("AliLabEdg")> Public Shared Sub AliLabEdg()
  If AppLicense.SysLicValidate(2 ^ 4) = True Then
   Dim EdgLab As New AliLabEdges
   Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(EdgLab)
  End If
 End Sub

 <CommandMethod("AliLabOfs")> Public Shared Sub AliLabOfs()
  If AppLicense.SysLicValidate(2 ^ 4) = True Then
   AliCmdUtils.LabelStaOfs()
  End If
 End Sub

 <CommandMethod("AliMakPol")> Public Shared Sub AliMakPol()
  If AppLicense.SysLicValidate(2 ^ 4) = True Then
   AliCmdUtils.CreatePolys()
  End If
 End Sub

 <CommandMethod("AliPntAdd")> Public Shared Sub AliPntAdd()
  If AppLicense.SysLicValidate(2 ^ 4) = True Then
   Dim PntAdd As New AliPntAdd
   Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(PntAdd)
  End If
 End Sub

 <CommandMethod("AliPntImp")> Public Shared Sub AliPntImp()
  If AppLicense.SysLicValidate(2 ^ 4) = True Then
   Dim PntImp As New AliPntImport
   Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(PntImp)
  End If
 End Sub

 <CommandMethod("AliPntInv")> Public Shared Sub AliPntInv()
  If AppLicense.SysLicValidate(2 ^ 4) = True Then
   AliCmdUtils.PointInverse()
  End If
 End Sub

 <CommandMethod("AliPntRot")> Public Shared Sub AliPntRot()
  If AppLicense.SysLicValidate(2 ^ 4) = True Then
   AliCmdUtils.RotatePts()
  End If
 End Sub

 <CommandMethod("AliSetPrp")> Public Shared Sub AliSetPrp()
  ' Unlike the other Ali commands, this one uses level 0.
  If AppLicense.SysLicValidate(0) = True Then
   Dim SetPro As New AliProperties
   Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(SetPro)
  End If
 End Sub

 <CommandMethod("AliSmpFig")> Public Shared Sub AliSmpFig()
  If AppLicense.SysLicValidate(2 ^ 4) = True Then
   Dim SmpFig As New AliSample
   Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(SmpFig)
  End If
 End Sub

 <CommandMethod("AliSnpPts")> Public Shared Sub AliSnpPts()
  If AppLicense.SysLicValidate(2 ^ 4) = True Then
   AliCmdUtils.SnapPoints()
  End If
 End Sub

 <CommandMethod("AliStaCen")> Public Shared Sub AliStaCen()
  If AppLicense.SysLicValidate(2 ^ 4) = True Then
   Dim StaCen As New AliStation
   Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(StaCen)
  End If
 End Sub

 <CommandMethod("AliTagRel")> Public Shared Sub AliTagRel()
  If AppLicense.SysLicValidate(2 ^ 4) = True Then
   AliCmdUtils.TagRelatives()
  End If
 End Sub

 <CommandMethod("AliZomSta")> Public Shared Sub AliZomSta()
  If AppLicense.SysLicValidate(2 ^ 4) = True Then
   AliCmdUtils.ZoomSta()
  End If
 End Sub

#End Region

#Region "Station_D"

 ''' <summary>
 ''' CommandFlags.Transparent lets SO2 and SO3 run while another command is waiting for input. Both
 ''' call the same helper and differ only in the argument, 2 or 3.
 ''' </summary>
 <CommandMethod("SO2", CommandFlags.Transparent)> Public Shared Sub StaOfs2D()
  If AppLicense.SysLicValidate(2 ^ 4) = True Then
   AliCmdUtils.StaOffTrans(2)
  End If
 End Sub

 <CommandMethod("SO3", CommandFlags.Transparent)> Public Shared Sub StaOfs3D()
  If AppLicense.SysLicValidate(2 ^ 4) = True Then
   AliCmdUtils.StaOffTrans(3)
  End If
 End Sub

#End Region

#Region "Drawing_E"

 <CommandMethod("DrwBufZon")> Public Shared Sub DrwBufZon()
  ' Level 2 ^ 0 evaluates to 1, the same number DwgPrjTre passes. All the commands in this region
  ' check it.
  If AppLicense.SysLicValidate(2 ^ 0) = True Then
   DrwCmdUtils.BufferZone()
  End If
 End Sub

 <CommandMethod("DrwFitLin")> Public Shared Sub DrwFitLin()
  If AppLicense.SysLicValidate(2 ^ 0) = True Then
   DrwCmdUtils.BestFitLine()
  End If
 End Sub

 <CommandMethod("DrwMapGrd")> Public Shared Sub DrwMapGrd()
  If AppLicense.SysLicValidate(2 ^ 0) = True Then
   Dim GrdDia As New DrwMapGrid
   Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(GrdDia)
  End If
 End Sub

 <CommandMethod("DrwPlnMid")> Public Shared Sub DrwPlnMid()
  If AppLicense.SysLicValidate(2 ^ 0) = True Then
   DrwCmdUtils.PolylineMidway()
  End If
 End Sub

 <CommandMethod("DrwPrkGeo")> Public Shared Sub DrwPrkGeo()
  If AppLicense.SysLicValidate(2 ^ 0) = True Then
   ' The parking command goes to DrwParkMod.Parking rather than to DrwCmdUtils.
   DrwParkMod.Parking()
  End If
 End Sub

 <CommandMethod("DrwSlpLin")> Public Shared Sub DrwSlpLin()
  If AppLicense.SysLicValidate(2 ^ 0) = True Then
   Dim SlpLin As New DrwSlopeLines
   Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(SlpLin)
  End If
 End Sub

 <CommandMethod("DrwThiPol")> Public Shared Sub DrwThiPol()
  If AppLicense.SysLicValidate(2 ^ 0) = True Then
   DrwCmdUtils.ThiessenPolygons()
  End If
 End Sub

 ''' <summary>
 ''' The text-along command goes to DrwTxtAlong.ObjectText rather than to DrwCmdUtils.
 ''' </summary>
 <CommandMethod("DrwTxtAlo")> Public Shared Sub DrwTxtAlo()
  If AppLicense.SysLicValidate(2 ^ 0) = True Then
   DrwTxtAlong.ObjectText()
  End If
 End Sub

#End Region

#Region "Entity_D"

 <CommandMethod("EntDatBrk")> Public Shared Sub EntDatBrk()
  ' Most entity-data commands check level 0. EntDatDrw and EntDatFlt check level 2 ^ 0 instead.
  If AppLicense.SysLicValidate(0) = True Then
   EntDataCmds.Break()
  End If
 End Sub

 <CommandMethod("EntDatCon")> Public Shared Sub EntDatCon()
  If AppLicense.SysLicValidate(0) = True Then
   Dim DatCon As New EntDataCont
   Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(DatCon)
  End If
 End Sub

 <CommandMethod("EntDatCpy")> Public Shared Sub EntDatCpy()
  If AppLicense.SysLicValidate(0) = True Then
   EntDataCmds.Copy()
  End If
 End Sub

 <CommandMethod("EntDatDel")> Public Shared Sub EntDatDel()
  If AppLicense.SysLicValidate(0) = True Then
   EntDataCmds.Delete()
  End If
 End Sub

 <CommandMethod("EntDatDrw")> Public Shared Sub EntDatDrw()
  If AppLicense.SysLicValidate(2 ^ 0) = True Then
   Dim DatDra As New EntDataDraw
   Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(DatDra)
  End If
 End Sub

 <CommandMethod("EntDatElv")> Public Shared Sub EntDatElv()
  If AppLicense.SysLicValidate(0) = True Then
   EntDataCmds.Elevate()
  End If
 End Sub

 <CommandMethod("EntDatExp")> Public Shared Sub EntDatExp()
  If AppLicense.SysLicValidate(0) = True Then
   EntDataCmds.Explode()
  End If
 End Sub

 <CommandMethod("EntDatFlt")> Public Shared Sub EntDatFlt()
  If AppLicense.SysLicValidate(2 ^ 0) = True Then
   If FltEdt Is Nothing Then
    ' This overload of PaletteSet takes a display name, a command name and a GUID. The style flags
    ' give the palette a properties menu, auto-hide, a close button and snapping.
    FltEdt = New PaletteSet("EntDatFlt", "EntDatFlt", New Guid("196CBE4C-D1AE-4042-924A-693AC7542B5C"))
    FltEdt.Style = PaletteSetStyles.ShowPropertiesMenu Or PaletteSetStyles.ShowAutoHideButton Or PaletteSetStyles.ShowCloseButton Or PaletteSetStyles.Snappable
    FltEdt.MinimumSize = New System.Drawing.Size(175, 75)
    ' The palette is made visible before its control is added. It is set visible again after the
    ' If block so that later calls, which skip creation, still show it.
    FltEdt.Visible = True
    Dim FltVar As New EntDataFloat
    FltEdt.Add("EntDatFlt", FltVar)
    ' DockStyle.Fill makes the EntDataFloat control resize together with the palette set.
    FltVar.Dock = DockStyle.Fill
    ' KeepFocus keeps keyboard focus in the palette instead of handing it back to the drawing
    ' window.
    FltEdt.KeepFocus = True
   End If
   FltEdt.Visible = True
  End If
 End Sub

 <CommandMethod("EntDatFnd")> Public Shared Sub EntDatFnd()
  If AppLicense.SysLicValidate(0) = True Then
   EntDataCmds.FindValue()
  End If
 End Sub

 <CommandMethod("EntDatMan")> Public Shared Sub EntDatMan()
  If AppLicense.SysLicValidate(0) = True Then
   Dim DatMan As New EntDataGrid
   Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(DatMan)
  End If
 End Sub

 <CommandMethod("EntDatLab")> Public Shared Sub EntDatLab()
  If AppLicense.SysLicValidate(0) = True Then
   Dim DatLab As New EntDataLabel
   Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(DatLab)
  End If
 End Sub

 <CommandMethod("EntDatLit")> Public Shared Sub EntDatLit()
  If AppLicense.SysLicValidate(0) = True Then
   EntDataCmds.Highlight()
  End If
 End Sub

 <CommandMethod("EntDatPrp")> Public Shared Sub EntDatPrp()
  If AppLicense.SysLicValidate(0) = True Then
   Dim DatPrp As New EntDataProp
   Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(DatPrp)
  End If
 End Sub

#End Region

#Region "Figure_F"

 ''' <summary>
 ''' FFV is transparent, so it can run during another command's point prompt. Every Figure command
 ''' checks level 2 ^ 0.
 ''' </summary>
 <CommandMethod("FFV", CommandFlags.Transparent)> Public Shared Sub FigFolVtx()
  If AppLicense.SysLicValidate(2 ^ 0) = True Then
   FigCmdUtils.Follow()
  End If
 End Sub

 <CommandMethod("FigAreSld")> Public Shared Sub FigAreSld()
  If AppLicense.SysLicValidate(2 ^ 0) = True Then
   FigCmdUtils.AreaSlide()
  End If
 End Sub

 <CommandMethod("FigAutCon")> Public Shared Sub FigAutCon()
  If AppLicense.SysLicValidate(2 ^ 0) = True Then
   FigCmdUtils.Connect()
  End If
 End Sub

 <CommandMethod("FigBrkOpt")> Public Shared Sub FigBrkOpt()
  If AppLicense.SysLicValidate(2 ^ 0) = True Then
   FigCmdUtils.Break()
  End If
 End Sub

 <CommandMethod("FigClsOpt")> Public Shared Sub FigClsOpt()
  If AppLicense.SysLicValidate(2 ^ 0) = True Then
   FigCmdUtils.Close()
  End If
 End Sub

 <CommandMethod("FigChgOrg")> Public Shared Sub FigChgOrg()
  If AppLicense.SysLicValidate(2 ^ 0) = True Then
   FigCmdUtils.Origin()
  End If
 End Sub

 <CommandMethod("FigCnvTyp")> Public Shared Sub FigCnvTyp()
  If AppLicense.SysLicValidate(2 ^ 0) = True Then
   FigCmdUtils.Convert()
  End If
 End Sub

 <CommandMethod("FigConCnt")> Public Shared Sub FigConCnt()
  If AppLicense.SysLicValidate(2 ^ 0) = True Then
   Dim FigCon As New FigContentCount
   Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(FigCon)
  End If
 End Sub

 <CommandMethod("FigDelLbl")> Public Shared Sub FigDelLbl()
  If AppLicense.SysLicValidate(2 ^ 0) = True Then
   FigCmdUtils.DeleteLabels()
  End If
 End Sub

 <CommandMethod("FigDatOut")> Public Shared Sub FigDatOut()
  If AppLicense.SysLicValidate(2 ^ 0) = True Then
   FigCmdUtils.Output()
  End If
 End Sub

 <CommandMethod("FigDetRep")> Public Shared Sub FigDetRep()
  If AppLicense.SysLicValidate(2 ^ 0) = True Then
   Dim DetLab As New FigDetReport
   Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(DetLab)
  End If
 End Sub

 <CommandMethod("FigDifCmd")> Public Shared Sub FigDifCmd()
  If AppLicense.SysLicValidate(2 ^ 0) = True Then
   FigCmdUtils.Difference()
  End If
 End Sub

 <CommandMethod("FigDrwDay")> Public Shared Sub FigDrwDay()
  If AppLicense.SysLicValidate(2 ^ 0) = True Then
   FigCmdUtils.Daylight()
  End If
 End Sub

 <CommandMethod("FigDrwOfs")> Public Shared Sub FigDrwOfs()
  If AppLicense.SysLicValidate(2 ^ 0) = True Then
   FigCmdUtils.Offsets()
  End If
 End Sub

 <CommandMethod("FigDrwTrv")> Public Shared Sub FigDrwTrv()
  If AppLicense.SysLicValidate(2 ^ 0) = True Then
   FigCmdUtils.Traverse()
  End If
 End Sub

 <CommandMethod("FigElvOpt")> Public Shared Sub FigElvOpt()
  If AppLicense.SysLicValidate(2 ^ 0) = True Then
   FigCmdUtils.Elevations()
  End If
 End Sub

 <CommandMethod("FigExtInf")> Public Shared Sub FigExtInf()
  If AppLicense.SysLicValidate(2 ^ 0) = True Then
   FigCmdUtils.Statistics()
  End If
 End Sub

 <CommandMethod("FigGeoAud")> Public Shared Sub FigGeoAud()
  If AppLicense.SysLicValidate(2 ^ 0) = True Then
   FigCmdUtils.Audit()
  End If
 End Sub

 <CommandMethod("FigGrdElv")> Public Shared Sub FigGrdElv()
  If AppLicense.SysLicValidate(2 ^ 0) = True Then
   FigCmdUtils.Grade()
  End If
 End Sub

 ''' <summary>
 ''' The command name FigLabInf runs FigCmdUtils.Overrules. The helper that is called, not the
 ''' command name, decides what happens.
 ''' </summary>
 <CommandMethod("FigLabInf")> Public Shared Sub FigLabInf()
  If AppLicense.SysLicValidate(2 ^ 0) = True Then
   FigCmdUtils.Overrules()
  End If
 End Sub

 <CommandMethod("FigLnkOfs")> Public Shared Sub FigLnkOfs()
  If AppLicense.SysLicValidate(2 ^ 0) = True Then
   Dim OfsLnk As New FigLinkOffsets
   Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(OfsLnk)
  End If
 End Sub

 <CommandMethod("FigMrkOpt")> Public Shared Sub FigMrkOpt()
  If AppLicense.SysLicValidate(2 ^ 0) = True Then
   FigCmdUtils.Mark()
  End If
 End Sub

 <CommandMethod("FigPntRep")> Public Shared Sub FigPntRep()
  If AppLicense.SysLicValidate(2 ^ 0) = True Then
   FigCmdUtils.PointReport()
  End If
 End Sub

 <CommandMethod("FigPrjSur")> Public Shared Sub FigPrjSur()
  If AppLicense.SysLicValidate(2 ^ 0) = True Then
   FigCmdUtils.Project()
  End If
 End Sub

 <CommandMethod("FigRemArc")> Public Shared Sub FigRemArc()
  If AppLicense.SysLicValidate(2 ^ 0) = True Then
   FigCmdUtils.RemoveArcs()
  End If
 End Sub

 <CommandMethod("FigResArc")> Public Shared Sub FigResArc()
  If AppLicense.SysLicValidate(2 ^ 0) = True Then
   FigCmdUtils.RestoreArcs()
  End If
 End Sub

 <CommandMethod("FigSelCmd")> Public Shared Sub FigSelCmd()
  If AppLicense.SysLicValidate(2 ^ 0) = True Then
   FigCmdUtils.SelectBy()
  End If
 End Sub

 <CommandMethod("FigSegAdj")> Public Shared Sub FigSegAdj()
  If AppLicense.SysLicValidate(2 ^ 0) = True Then
   FigCmdUtils.Segment()
  End If
 End Sub

 <CommandMethod("FigSegRev")> Public Shared Sub FigSegRev()
  If AppLicense.SysLicValidate(2 ^ 0) = True Then
   FigCmdUtils.Reverse()
  End If
 End Sub

 <CommandMethod("FigSegStr")> Public Shared Sub FigSegStr()
  If AppLicense.SysLicValidate(2 ^ 0) = True Then
   FigCmdUtils.Straighten()
  End If
 End Sub

 <CommandMethod("FigSclOpt")> Public Shared Sub FigSclOpt()
  If AppLicense.SysLicValidate(2 ^ 0) = True Then
   FigCmdUtils.Scale()
  End If
 End Sub

 <CommandMethod("FigSetClk")> Public Shared Sub FigSetClk()
  If AppLicense.SysLicValidate(2 ^ 0) = True Then
   FigCmdUtils.SetClkWise()
  End If
 End Sub

 <CommandMethod("FigSubDiv")> Public Shared Sub FigSubDiv()
  If AppLicense.SysLicValidate(2 ^ 0) = True Then
   Dim SubDvl As New FigSubdivide
   Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(SubDvl)
  End If
 End Sub

 <CommandMethod("FigSumRep")> Public Shared Sub FigSumRep()
  If AppLicense.SysLicValidate(2 ^ 0) = True Then
   Dim SumRep As New FigSumReport
   Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(SumRep)
  End If
 End Sub

 ''' <summary>
 ''' The two vertex commands, FigVtxCom and FigVtxDel, call separate helpers and share no state in
 ''' this class.
 ''' </summary>
 <CommandMethod("FigVtxCom")> Public Shared Sub FigVtxCom()
  If AppLicense.SysLicValidate(2 ^ 0) = True Then
   FigCmdUtils.VertexCommit()
  End If
 End Sub

 <CommandMethod("FigVtxDel")> Public Shared Sub FigVtxDel()
  If AppLicense.SysLicValidate(2 ^ 0) = True Then
   FigCmdUtils.VertexDelete()
  End If
 End Sub

#End Region

End Class
