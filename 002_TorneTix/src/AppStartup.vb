' Registers the assembly for demand loading under the current user's AutoCAD application key,
' loads its menu file, and attaches document, command, database, system-variable and cursor
' handlers. Initialize runs first and wires the active document through AddDocEvents; later
' documents are wired through DocCreated. Command start, object modification and command end work
' as a cycle over the shared AppUpdAct flag and AppUpdLst list: the list is emptied at command
' start, filled as tagged objects are opened for write, and handed to AppCommand.ObjectUpdate at
' command end. HovCallBack draws transient geometry and tooltip text under the cursor, and
' TextSizeChange rescales tagged entities when TEXTSIZE is set.
Imports Microsoft.Win32
Imports System.Runtime.InteropServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime.ExtensionLoader
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Windows
Imports DotNetSupp
Imports DotNetSupp.AcadSup
Imports Surfaces = TorneTix.Surfaces
Imports SupExtEditor = TorneTix.SupExtEditor
Imports SupExtDatabase = TorneTix.SupExtDatabase
Imports SupExtMath = TorneTix.SupExtMath
Imports SupExtPoint3d = TorneTix.SupExtPoint3d

Public Class AppStartup
    Implements IExtensionApplication

    ''' <summary>
    ''' AutoCAD calls this once when it loads the assembly. Handlers for documents opened later are
    ''' attached before AddDocEvents wires the document that is already active.
    ''' </summary>
    Public Sub Initialize() Implements Autodesk.AutoCAD.Runtime.IExtensionApplication.Initialize
        '--- obtain the install path Dot Net Files
        Dim InsPth As String = My.Application.Info.DirectoryPath & "\"
        '--- obtain the assembly version
        Dim AppVer As String = My.Application.Info.Description
        Dim AppDll As String = InsPth & My.Application.Info.AssemblyName & ".dll"
        ' The key path is relative to HKEY_CURRENT_USER and sits under the product root returned
        ' by ProductKeyFull, so each product and release keeps its own entry.
        Dim Akey As String = ProductKeyFull(ActEdt) & "\Applications\MapWorks"
        '--- check if Autoload registration info has been added, if not do so
        If My.Computer.Registry.GetValue("HKEY_CURRENT_USER\" & Akey, "DESCRIPTION", Nothing) = Nothing Then
            '--- create to registration key
            Dim AppKey As Microsoft.Win32.RegistryKey = Nothing
            ' Runs only when the DESCRIPTION value is missing. CreateSubKey also creates any
            ' missing parent keys.
            AppKey = Registry.CurrentUser.CreateSubKey(Akey)
            AppKey.SetValue("DESCRIPTION", AppVer, RegistryValueKind.String)
            AppKey.SetValue("LOADER", AppDll, RegistryValueKind.String)
            AppKey.SetValue("LOADCTRLS", 2, RegistryValueKind.DWord)          '2 loads on any command 10001 for Startup load
            AppKey.SetValue("MANAGED", 1, RegistryValueKind.DWord)
            AppKey.Close()
            '--- Add Message Autoloading Registration
            Dim AutoMsg As String = vbCr & "*** MapWorks Registered for Autoloading ***" & vbCrLf
            Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(AutoMsg)
        Else
            '--- check for changes
            Dim AppKey As RegistryKey = Registry.CurrentUser.OpenSubKey(Akey, True)
            ' Paths are compared in upper case, so a difference only in letter case does not
            ' rewrite the key. If the assembly has moved, only LOADER is updated and the other
            ' values stay as they were.
            If AppKey.GetValue("LOADER").ToString.ToUpper <> AppDll.ToUpper Then
                AppKey.SetValue("LOADER", AppDll, RegistryValueKind.String)
                '--- Add Message Autoloading Registration
                Dim AutoMsg As String = vbCr & "*** MapWorks Autoloading Registration Updated ***" & vbCrLf
                Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(AutoMsg)
            End If
            AppKey.Close()
        End If
        '--- check if acad menufile is loaded
        Dim MnuFle As String = "MapWorks"             'acad menufile name (without the .mnu extension)
        Dim Loaded As Boolean = False
        ' Major version 17 gives ".cui"; any other version, for example 24, gives ".cuix".
        Dim MnuExtRun As String = IIf(Application.Version.Major = 17, ".cui", ".cuix")
        '--- check if menu is already loaded
        For Each Mitm As Object In Application.AcadApplication.MenuGroups
            ' Menu group names are compared in upper case. A match skips the load below, so the
            ' menu group is never loaded twice.
            If Mitm.Name.ToUpper = MnuFle.ToUpper Then
                Loaded = True
                Exit For
            End If
        Next
        '--- now load menu
        If Loaded = False Then
            Application.MenuGroups.Load(InsPth & MnuFle & MnuExtRun)
        End If
        ' DocCreated gives each new document the same per-document handlers. The
        ' DocumentBecameCurrent handler is empty.
        AddHandler Application.DocumentManager.DocumentCreated, AddressOf DocCreated
        AddHandler Application.DocumentManager.DocumentBecameCurrent, AddressOf DocActivated
        AddHandler Application.DocumentManager.DocumentToBeDestroyed, AddressOf DocDestroyed
        '--- setup overrule
        AppOvrObj = New RegenOverrule()
        '--- system variables
        AddHandler Autodesk.AutoCAD.ApplicationServices.Application.SystemVariableChanged, AddressOf SysVarChanged
        '--- set appuseblu
        AppUseBlu = VersionNum(ActEdt) >= 23.1
        '--- add document change events
        AddDocEvents(Application.DocumentManager.MdiActiveDocument)
        '--- echo loading message
        Const ProdName As String = "MapWorks"
        Dim Product As String = IIf(ProdName.StartsWith("C3D"), "Civil3D", ProductName(ActEdt))
        ' IntPtr is 8 bytes in a 64-bit process, giving 64, and 4 bytes in a 32-bit process,
        ' giving 32.
        Dim AcBitVer As Integer = Marshal.SizeOf(GetType(System.IntPtr)) * 8        '64bit/32bit AutoCAD 
        EchoString(ActEdt, "DS> AlreMex MapWorks " & My.Application.Info.Version.Major.ToString _
                 & "." & My.Application.Info.Version.Minor.ToString & " (" & AcBitVer.ToString _
                 & "bit) for " & Product & " Loaded.", True)       '64/32 bit ac
        '----- Setup Help File based on product
        SetHelpFile(ActEdt, "Combined")
    End Sub
    Public Sub Terminate() Implements Autodesk.AutoCAD.Runtime.IExtensionApplication.Terminate
    End Sub
    Private Sub AddDocEvents(ByVal UseDoc As Document)
        ' A document without a database gets no handlers and no base point notice.
        If UseDoc.Database Is Nothing Then Exit Sub
        '--- Add CommandStarted event handler to the Document class instance
        AddHandler UseDoc.CommandWillStart, AddressOf CmdStarted
        AddHandler UseDoc.CommandEnded, AddressOf CmdEnded
        '--- add objectmodify change events
        AddHandler UseDoc.Database.ObjectOpenedForModify, AddressOf ObjOpenForMod
        '--- pointmonitor
        AddHandler UseDoc.Editor.PointMonitor, AddressOf HovCallBack
        '----- Does Document BasePoint have values
        Dim DbsBpt As Point3d = UseDoc.Database.Insbase
        ' The notice appears only when Insbase passes IsValid and DisDwgWrn is set. Each
        ' qualifying document that gets its events adds its own tray item.
        If SupExtPoint3d.IsValid(DbsBpt) = True AndAlso DisDwgWrn = True Then
            Dim Ttlstr As String = System.IO.Path.GetFileName(UseDoc.Name)
            '----- Create Icon tray item and attach it to the status bar tray
            Dim TrayItm As New TrayItem()
            TrayItm.Icon = My.Resources.information
            TrayItm.ToolTipText = "AlreMex MapWorks"
            Application.StatusBar.TrayItems.Add(TrayItm)
            Dim BlnWin As New TrayItemBubbleWindow
            BlnWin.Title = "AlreMex MapWorks Notification"
            BlnWin.HyperText = "Base Point has NonZero Values !!!"
            BlnWin.HyperLink = "https://duckduckgo.com/?t=ffsb&q=autocad+base+command&ia=web"
            BlnWin.Text = "Drawing: " & Ttlstr
            BlnWin.Text2 = "BasePoint: " & DbsBpt.ToString
            BlnWin.IconType = IconType.Information
            '----- Add Bubble Window message
            TrayItm.ShowBubbleWindow(BlnWin)
            ' Refreshes the status bar so the new tray item and its bubble show at once.
            Application.StatusBar.Update()
        End If
    End Sub
    ''' <summary>
    ''' REGENALL and U clear the temporary drawing. Any other command, when dynamic update is on,
    ''' resets AppUpdAct and empties AppUpdLst, so the list holds only objects modified during this
    ''' command.
    ''' </summary>
    Private Sub CmdStarted(ByVal sender As Object, ByVal e As CommandEventArgs)
        If e.GlobalCommandName.ToUpper = "REGENALL" Then
            DrawClear(ActEdt)
        ElseIf e.GlobalCommandName.ToUpper = "U" Then
            DrawClear(ActEdt)
        Else
            '--- undo now active, database changes ignored
            If AppDynUpd = True Then
                AppUpdAct = False
                AppUpdLst.Clear()
            End If
        End If
    End Sub
    Private Sub CmdEnded(ByVal sender As Object, ByVal e As CommandEventArgs)
        If AppDynUpd = True Then
            '--- undo command completed, do we have things to update
            If AppUpdAct = False Then
                ' At command end, the ids gathered by ObjOpenForMod go to AppCommand.ObjectUpdate.
                ' An empty list triggers nothing.
                If AppUpdLst.Count > 0 Then Call AppCommand.ObjectUpdate(AppUpdLst)
            End If
        End If
    End Sub
    Private Sub DocActivated(ByVal sender As Object, ByVal e As Autodesk.AutoCAD.ApplicationServices.DocumentCollectionEventArgs)
    End Sub
    Private Sub DocCreated(ByVal sender As Object, ByVal e As Autodesk.AutoCAD.ApplicationServices.DocumentCollectionEventArgs)
        AddDocEvents(e.Document)
    End Sub
    Private Sub DocDestroyed(ByVal sender As Object, ByVal e As Autodesk.AutoCAD.ApplicationServices.DocumentCollectionEventArgs)
        ' Same guard as AddDocEvents, since the handlers below hang off the database.
        If e.Document.Database Is Nothing Then Exit Sub
        '--- clear all Drawing Entities
        DrawClear(ActEdt)
        '--- Remove CommandStarted event handler to the Document class instance
        RemoveHandler e.Document.CommandWillStart, AddressOf CmdStarted
        RemoveHandler e.Document.CommandEnded, AddressOf CmdEnded
        ' Detaches the command and modify handlers that AddDocEvents attached, using the same
        ' delegates so the removal matches.
        RemoveHandler e.Document.Database.ObjectOpenedForModify, AddressOf ObjOpenForMod
    End Sub
    ''' <summary>
    ''' Runs on every cursor move. Two independent parts, gated by AppHovPnt and AppHovTri, can each
    ''' draw temporary graphics or add tooltip text.
    ''' </summary>
    Private Sub HovCallBack(ByVal sender As Object, ByVal e As PointMonitorEventArgs)
        Dim AnnoStr As String                       'Annotation String
        '----- pointHover related points 
        If AppHovPnt = True Then
            Dim SubPth() As FullSubentityPath = e.Context.GetPickedEntities()
            If SubPth.Length > 0 Then
                Using AcTrans As Transaction = ActEdt.Document.TransactionManager.StartTransaction
                    '----- on elements found try to get the points
                    For Itm As Integer = 0 To SubPth.Length - 1
                        ' Only the first object id of each picked subentity path is examined.
                        Dim ObjId As ObjectId = SubPth(Itm).GetObjectIds()(0)
                        '----- prevent snap to same point (if multiple are on the same position (zero exaggeration)
                        If ObjId.Equals(AppLstOid) = False Then
                            ' AppLstOid holds the last object whose point string was pumped. That
                            ' object is skipped, so when points are stacked at one position the
                            ' cursor moves on to the next one.
                            Dim EntObj As Entity = ObjId.GetObject(OpenMode.ForRead)
                            ' InsPnt keeps its default value unless the entity is a block
                            ' reference named PntSymNam.
                            Dim InsPnt As Point3d = Nothing
                            If EntObj.GetType.Name.SplitLast("") = "BlockReference" Then
                                Dim InsBlk As BlockReference = EntObj
                                '----- make sure item is a point symbol
                                If InsBlk.Name.Equals(PntSymNam) Then InsPnt = InsBlk.Position
                            End If
                            ' The first entity for which PumpPntString returns True ends the loop
                            ' and is remembered in AppLstOid.
                            If PumpPntString(ActEdt, InsPnt) = True Then
                                AppLstOid = ObjId
                                Exit For
                            End If
                        End If
                    Next Itm
                End Using
            End If
        End If
        '----- pointhover related triangles
        If AppHovTri = True Then
            '----- pointHover related triangles
            AnnoStr = ""
            Dim Desktxt As Double = ActDbs.Textsize         'used to draw the texts as we want them
            Dim Pntfrom As Point3d = e.Context.RawPoint     'translated picked point to current ucs
            Using AcTrans As Transaction = ActDbs.TransactionManager.StartTransaction()           'Free with using
                ' The elevation and the triangle both come from surface AppHovSur at the raw
                ' cursor point.
                Dim Dhov As Double = Surfaces.ElevAtPoint(Pntfrom, AppHovSur)        'surface elevation @ picked point
                ' An elevation of 12.345, for example, gives "SimpleTin: 12.35".
                AnnoStr = "SimpleTin: " & Dhov.ToString("0.00")
                Dim TinTri As Triangle = Surfaces.GetTriangleAt(Pntfrom, AppHovSur)
                If TinTri Is Nothing = False Then
                    '----- Is this triangle already processed
                    Dim TriCen As Point3d = TinTri.Item(2)
                    ' AppHovCen holds Item(2) of the last triangle drawn. Redrawing happens only
                    ' when the cursor enters a different triangle. Holding Shift skips the clear,
                    ' so earlier triangles stay on screen.
                    If TriCen.Equals(AppHovCen) = False Then
                        If My.Computer.Keyboard.ShiftKeyDown = False Then DrawClear(ActEdt)
                        '----- now process triangle
                        Call DrawLine(ActEdt, TinTri.PointA, TinTri.PointB, 7)
                        Call DrawLine(ActEdt, TinTri.PointB, TinTri.PointC, 7)
                        Call DrawLine(ActEdt, TinTri.PointC, TinTri.PointA, 7)
                        For Each ConLin As Segment In TinTri.Contours(2.0)
                            ' Segments whose start Z is a multiple of 10 get color 5 and a label.
                            ' For example, Z 120 gives 0 and is labelled "120", while Z 122 gives
                            ' 2 and is drawn in color 9 with no label. Mod works on Double here,
                            ' so 120.5 gives 0.5 and is not labelled.
                            Dim Moda As Double = ConLin.BegPnt.Z Mod 10
                            If Moda.Equals(0) Then
                                Dim Bazi As Double = Azimuth(ConLin.BegPnt, ConLin.EndPnt)
                                ' Bearings above 180 are folded back, so 250 becomes 70. A segment
                                ' then gets the same text angle whichever end it starts from.
                                If Bazi > 180 Then Bazi -= 180
                                Call DrawLine(ActEdt, ConLin.BegPnt, ConLin.EndPnt, 5)
                                Call DrawText(ActEdt, ConLin.MidPnt, ConLin.BegPnt.Z.ToString("0"), _
                                              Desktxt * 0.6, Azimuth2Math(Bazi), 5)
                            Else
                                Call DrawLine(ActEdt, ConLin.BegPnt, ConLin.EndPnt, 9)
                            End If
                        Next
                        '----- show aspect and slope
                        Dim Azim As Double = TinTri.Aspect
                        Dim Slop As Double = TinTri.Slope
                        ' Slope and aspect are drawn as absolute values at the Item(2) point, at
                        ' full text size in color 1.
                        Call DrawText(ActEdt, TriCen, Math.Abs(Slop).ToString("<0.0"), Desktxt, _
                                      Azimuth2Math(Math.Abs(Azim)), 1)
                        AppHovCen = TriCen
                    End If
                Else
                    '----- clear Screen Drawing have moved away from the tin resource or area
                    Call DrawClear(ActEdt)
                    ' When the cursor leaves the surface, the drawing is cleared and the cache
                    ' reset, so returning to the same triangle draws it again.
                    AppHovCen = Nothing
                End If
                AcTrans.Commit()
            End Using
            '----- append text
            If AnnoStr.IsValid = True Then e.AppendToolTipText(AnnoStr)
        End If
    End Sub
    ''' <summary>
    ''' Queues objects opened for write while a command runs, for CmdEnded to process. Nothing is
    ''' logged while AppUpdAct is set or dynamic update is off.
    ''' </summary>
    Private Sub ObjOpenForMod(ByVal o As Object, ByVal e As ObjectEventArgs)
        '----- Only log if app set to dynamicUpdate
        If AppUpdAct = True Then Exit Sub
        If AppDynUpd = False Then Exit Sub
        ' Erased objects are ignored. An object carrying DSMW_UPDATE xdata is added to the list
        ' only once.
        If e.DBObject.IsErased Then Exit Sub
        Dim ObjId As ObjectId = e.DBObject.ObjectId
        If e.DBObject.GetXDataForApplication("DSMW_UPDATE") Is Nothing = False Then
            '----- the id is added only once
            If AppUpdLst.Contains(ObjId) = False Then AppUpdLst.Add(ObjId)
        End If
        '--- Add link from CogoPoints
        If e.DBObject.GetXDataForApplication("DSCS_LNKGEOUPD") Is Nothing = False Then
            ' Each group code 1005 (handle) entry in the DSCS_LNKGEOUPD xdata is turned into an id
            ' by ObjMix2Oid and queued, so linked objects are updated as well.
            Using LnkBuf As ResultBuffer = e.DBObject.GetXDataForApplication("DSCS_LNKGEOUPD")
                For Each ItmDat As TypedValue In LnkBuf
                    If ItmDat.TypeCode = 1005 Then AppUpdLst.Add(ObjMix2Oid(ItmDat.Value))
                Next
            End Using
        End If
    End Sub
    ''' <summary>
    ''' Acts only when TEXTSIZE changes while CMDNAMES reports SETVAR. Other ways of changing
    ''' TEXTSIZE do not trigger the update.
    ''' </summary>
    Private Sub SysVarChanged(ByVal sender As Object, ByVal e As SystemVariableChangedEventArgs)
        '---- watch for textsize changes then update the required enties
        If e.Name.ToUpper = "TEXTSIZE" And Application.GetSystemVariable("CMDNAMES").ToUpper = "SETVAR" Then TextSizeChange()
    End Sub
    ''' <summary>
    ''' Applies the current TEXTSIZE to survey points and tagged labels inside one transaction, then
    ''' regenerates so the changes appear.
    ''' </summary>
    Private Sub TextSizeChange()
        '----- Do we need to make changes, dynamic update may need to be turned on in options
        If AppDynUpd = False Then Exit Sub
        '----- make changes to entities based on textsize
        Dim TxtSiz As Double = ActDbs.Textsize          'get current textsize
        '----- open a transaction
        Using AcTrans As Transaction = ActDbs.TransactionManager.StartTransaction
            '----- update community points if allowed
            If PntSizUpd = True Then
                Dim AllPnts As List(Of SurveyPoint) = Points.GetAll
                ' Points are rescaled only when PntSizUpd is set and at least one point exists.
                If AllPnts.Count > 0 Then Points.SetScale(AllPnts, TxtSiz)
            End If
            '----- update labels numbers and curve annotations
            If LblSizUpd = True Then
                Dim SelFltr As New List(Of TypedValue)
                ' Group code 1001 is the xdata application name, so the filter selects every
                ' entity in the drawing that carries DSMW_UPDATE xdata.
                SelFltr.Add(New TypedValue(1001, "DSMW_UPDATE"))
                Dim SlbFltr As New SelectionFilter(SelFltr.ToArray)
                Dim PisRes As PromptSelectionResult = ActEdt.SelectAll(SlbFltr)
                ' Value is Nothing when no entity matches, and then nothing is changed.
                If PisRes.Value Is Nothing = False Then
                    Dim PsoIds As List(Of ObjectId) = New List(Of ObjectId)(PisRes.Value.GetObjectIds)
                    For Each ObjId As ObjectId In PsoIds
                        ' There is no Catch, so an exception leaves the Using block before Commit
                        ' and every change rolls back. Finally still disposes the entity wrapper.
                        Dim EntObj As Entity = ObjId.GetObject(OpenMode.ForWrite)
                        Try
                            Dim PosArry() As TypedValue = EntObj.GetXDataForApplication("DSMW_UPDATE").AsArray
                            ' Index 0 is the application name and index 1 holds the type tag. Only
                            ' "CLM" (MText height) and "DD1" (label attributes) are handled; other
                            ' tags are left untouched.
                            Dim InsTyp As String = PosArry(1).Value
                            Select Case InsTyp
                                Case "CLM"
                                    Using CivMte As MText = EntObj
                                        CivMte.TextHeight = TxtSiz
                                    End Using
                                Case "DD1"              'Labels
                                    Dim LblDbt As BlockReference = EntObj
                                    If LblDbt.AttributeCollection.Count > 0 Then
                                        For Each AttrId As ObjectId In LblDbt.AttributeCollection
                                            Dim AttrRef As AttributeReference = AttrId.GetObject(OpenMode.ForWrite)
                                            Dim Rotat As Double = Math2Azimuth(AttrRef.Rotation)
                                            ' Movds is the new size minus the current height; for
                                            ' example, 2.5 to 3.5 gives 1.0. TOPLINE moves 1.0
                                            ' along Rotat+270 and BOTLINE along Rotat+90, so the
                                            ' two lines shift in opposite directions across the
                                            ' text. When the text shrinks, Movds is negative and
                                            ' the shifts reverse.
                                            Dim Movds As Double = TxtSiz - AttrRef.Height
                                            If AttrRef.Tag = "TOPLINE" Then
                                                AttrRef.AlignmentPoint = PntPolar(AttrRef.AlignmentPoint, Rotat + 270, Movds, Double.MinValue)
                                            ElseIf AttrRef.Tag = "BOTLINE" Then
                                                AttrRef.AlignmentPoint = PntPolar(AttrRef.AlignmentPoint, Rotat + 90, Movds, Double.MinValue)
                                            End If
                                            ' The height is set after the move because Movds
                                            ' depends on the old height.
                                            AttrRef.Height = ActDbs.Textsize
                                            AttrRef.Dispose()
                                        Next
                                    End If
                            End Select
                        Finally
                            EntObj.Dispose()
                        End Try
                    Next
                End If
            End If
            ' All point and label edits are committed together, once the loop has finished without
            ' error.
            AcTrans.Commit()
        End Using
        '----- show changes
        ActEdt.Regen()
    End Sub
End Class
