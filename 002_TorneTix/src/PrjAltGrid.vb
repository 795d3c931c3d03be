' Draws a grid of a second coordinate system into the drawing as an anonymous block, and lets that
' grid be reopened and rebuilt later. The alternate system chosen in SysNam decides whether the
' grid is projected or geographic. That choice sets the interval list, the units held in
' IntVal.Tag and the decimal places used everywhere else. The user picks a window on screen, which
' is converted into the alternate system; saving then calls BuildGrids, which steps through that
' window and converts each node back into drawing coordinates. Every setting is written as XData
' on the block reference so opening the reference restores the dialog, and the options also
' persist in the registry between sessions.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Imports DotNetSupp

''' <summary>
''' Form whose window corners live in the four up-down controls and whose interval lives in IntVal,
''' with IntVal.Tag caching that interval as a number; the fields below tie the form to one grid
''' block at a time.
''' </summary>
Public Class PrjAltGrid
    'Attribute Declarations
    Private AidNam As String = "DSCS_ALTGRID"
    ''' <summary>
    ''' Grid drawing options shown in the property grid. They are loaded from the registry on Load
    ''' and TbrNew, overwritten from XData by TbrOpn, written to XData by TbrSav and written back to
    ''' the registry on closing.
    ''' </summary>
    Private AltSet As AltSetClass = New AltSetClass
    Private AltSys As String = AppSupport.AppAltSys
    ''' <summary>
    ''' Block definition of the grid being edited; ObjectId.Null means TbrSav must create a new
    ''' anonymous definition, otherwise it empties and refills this one.
    ''' </summary>
    Private BlkOid As ObjectId = ObjectId.Null
    ''' <summary>
    ''' Coordinate system of the drawing; picked points are converted from it into the alternate
    ''' system, and grid nodes are converted back into it.
    ''' </summary>
    Private DwgSys As String = Project.DwgCodeGet
    ''' <summary>
    ''' True when the alternate system is geographic; set by SysNam_Validated. It decides the
    ''' interval units (seconds or plane units), the five-second snapping in BuildGrids, the number
    ''' formats, and whether the latitude/longitude labels show.
    ''' </summary>
    Private LatLon As Boolean = True
    ''' <summary>
    ''' Registry key for the saved settings, also passed as the help topic.
    ''' </summary>
    Private ObjKey As String = "PrjAltGrd"
    ''' <summary>
    ''' Block reference carrying the XData; Null makes TbrSav insert a new reference in model space.
    ''' </summary>
    Private RefOid As ObjectId = ObjectId.Null
    ''' <summary>
    ''' Set once a coordinate window has been picked or a saved grid opened; TbrSav refuses to build
    ''' without it.
    ''' </summary>
    Private WinPik As Boolean = False
    ''' <summary>
    ''' Stays True until MainForm_Load finishes.
    ''' </summary>
    Private IsInit As Boolean = True

#Region "Control Base Form..."

    ''' <summary>
    ''' Interval validation runs first so IntVal.Tag reflects the current text, because the pick
    ''' needs a positive interval. The form is hidden while points are picked and is shown again on
    ''' every path inside this branch, including a cancelled prompt.
    ''' </summary>
    Private Sub CrdPik_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CrdPik.Click
        '--------------------------------------------------------------------------
        'Pick Coordinate Window
        '--------------------------------------------------------------------------

        'Verify Interval is Valid...
        IntVal_Validating(Nothing, Nothing)
        If IntVal.Tag > 0.0 Then
            'Hide the Dialog Form...
            SupExtEditor.FormHide(SupExtEditor.ActEdt, Me, False)

            'Query for Target Lower Left...
            Dim Prt As New PromptPointOptions(ControlChars.NewLine & "DS> Target Lower Left:")
            Dim Ll3 As PromptPointResult = SupExtEditor.ActEdt.GetPoint(Prt)
            If Ll3.Status = PromptStatus.OK Then
                'Query for Target Upper Right
                Dim Crn As New PromptCornerOptions(ControlChars.NewLine & "DS> Target Upper Right:", Ll3.Value)
                ' GetCorner draws a rubber-band rectangle from this base point to the cursor.
                Crn.BasePoint = Ll3.Value
                Dim Ur3 As PromptPointResult = SupExtEditor.ActEdt.GetCorner(Crn)
                If Ur3.Status = PromptStatus.OK Then

                    'Do this in source system...
                    Using src As New ProjectX(DwgSys, SysNam.Text)

                        'Transform Points to Source System...
                        Dim Ex3 As New Extents3d : Ex3.AddPoint(Ll3.Value) : Ex3.AddPoint(Ur3.Value)
                        ' Extents3d orders the two picks into a min and a max corner whichever way
                        ' the user dragged; the transform then moves both corners into the
                        ' alternate system, so snapping happens in that system's units.
                        src.TransformExtents(Ex3)

                        'Snap Corners Dependent Upon Interval Setting...
                        Dim Frm As String
                        ' Lower edges pass the negated interval to RoundBy and upper edges the
                        ' positive interval, so the sign is the only thing that separates how the
                        ' two corners are treated.
                        Dim Lft As Double = GenDouble.RoundBy(Ex3.MinPoint.X, 0.0 - IntVal.Tag)
                        Dim Bot As Double = GenDouble.RoundBy(Ex3.MinPoint.Y, 0.0 - IntVal.Tag)
                        Dim Rgt As Double = GenDouble.RoundBy(Ex3.MaxPoint.X, 0.0 + IntVal.Tag)
                        Dim Top As Double = GenDouble.RoundBy(Ex3.MaxPoint.Y, 0.0 + IntVal.Tag)
                        ' Geographic values are decimal degrees and get eight places; plane
                        ' coordinates keep two.
                        Frm = IIf(LatLon = False, "0.00", "0.00000000")

                        'Store Coordinate Window Values...
                        LowEas.Text = Format(Lft, Frm)
                        ' These texts are what TbrSav later parses and stores, so edits typed by
                        ' hand after the pick are used as well.
                        LowNor.Text = Format(Bot, Frm)
                        HghEas.Text = Format(Rgt, Frm)
                        HghNor.Text = Format(Top, Frm)

                    End Using

                    'Flag That Window Has Been Picked...
                    WinPik = True

                End If
            End If

            'Show Dialog Form...
            SupExtEditor.FormShow(SupExtEditor.ActEdt, Me, False)

        Else
            MsgBox("Interval Not Set", MsgBoxStyle.Exclamation, Me.Text)
        End If
    End Sub

    ''' <summary>
    ''' Choosing an item from the list does not raise Validating, so the interval is recomputed here
    ''' too.
    ''' </summary>
    Private Sub IntVal_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IntVal.SelectedIndexChanged
        '--------------------------------------------------------------------------
        'Validate Interval Entry...
        '--------------------------------------------------------------------------
        IntVal_Validating(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Converts IntVal.Text into IntVal.Tag in the alternate system's coordinate units: plane units
    ''' for projected systems, and decimal degrees for geographic ones, where the entry is seconds
    ''' with an optional trailing s. E.g. "30s" becomes 30 / 3600 = 0.008333 degrees. Empty or
    ''' unparsable text leaves Tag at 0.0, which the pick and save actions treat as no interval.
    ''' </summary>
    Private Sub IntVal_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles IntVal.Validating
        '--------------------------------------------------------------------------
        'Validate Interval Entry...
        '--------------------------------------------------------------------------

        'Translate Entry to Numeric Interval...
        IntVal.Tag = 0.0
        If GenStrings.IsValid(IntVal.Text) = True Then
            If LatLon = False Then
                'Coordinate System is Projected...
                IntVal.Tag = GenStrings.ToDouble(IntVal.Text)
            Else
                'Coordinate System is Geographic...
                IntVal.Tag = GenStrings.ToDouble(IntVal.Text.Replace("s", "")) / 3600.0
            End If
        End If

        'Enable Interval for Each Coordinate...
        LowNor.Increment = IntVal.Tag
        ' All four window coordinates get the same increment, so each spin moves an edge by one
        ' grid interval; a zero Tag gives zero increments.
        HghNor.Increment = IntVal.Tag
        LowEas.Increment = IntVal.Tag
        HghEas.Increment = IntVal.Tag
    End Sub

    ''' <summary>
    ''' Each of the four ValueChanged handlers shows a degrees-minutes-seconds rendering of its edge
    ''' only for geographic systems; for projected systems the label is hidden and its old text left
    ''' as it was.
    ''' </summary>
    Private Sub HghEas_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles HghEas.ValueChanged
        'Set Formatted Right Edge Limit
        If LatLon Then
            LabRgt.Text = GenFormat.FmtLongitude(HghEas.Value, 0)
        End If
        LabRgt.Visible = LatLon
    End Sub

    Private Sub HghNor_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles HghNor.ValueChanged
        'Set Formatted Top Edge Limit
        If LatLon Then
            LabTop.Text = GenFormat.FmtLatitude(HghNor.Value, 0)
        End If
        LabTop.Visible = LatLon
    End Sub

    Private Sub LowEas_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LowEas.ValueChanged
        'Set Formatted Left Edge Limit
        If LatLon Then
            LabLft.Text = GenFormat.FmtLongitude(LowEas.Value, 0)
        End If
        LabLft.Visible = LatLon
    End Sub

    Private Sub LowNor_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LowNor.ValueChanged
        'Set Formatted Bottom Edge Limit
        If LatLon Then
            LabBot.Text = GenFormat.FmtLatitude(LowNor.Value, 0)
        End If
        LabBot.Visible = LatLon
    End Sub

    ''' <summary>
    ''' Stores the system, the interval text and every AltSet option under MapWorks and ObjKey. Load
    ''' and TbrNew read the same value names back, so a name added here must be added there too.
    ''' </summary>
    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        '------------------------------------------------------------------------------------------------
        'Save the Configuration to Registry Here...
        '------------------------------------------------------------------------------------------------

        'Alternate System...
        GenRegistry.RegPutValue("MapWorks", ObjKey, "SysNam", SysNam.Text)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "IntVal", IntVal.Text)

        'Grid Options...
        GenRegistry.RegPutValue("MapWorks", ObjKey, "CrdLft", AltSet.CrdLft)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "CrdRgt", AltSet.CrdRgt)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "CrdTop", AltSet.CrdTop)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "CrdBot", AltSet.CrdBot)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "CrdRot", AltSet.CrdRot)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "DrwCol", AltSet.DrwCol)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "DrwTic", AltSet.DrwTic)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "LayNam", AltSet.LayNam)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "LayLok", AltSet.LayLok)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "TicSiz", AltSet.TicSiz)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "TxtSiz", AltSet.TxtSiz)
    End Sub

    ''' <summary>
    ''' Relies on KeyPreview, which Load sets, so Escape reaches the form even while a child control
    ''' has focus.
    ''' </summary>
    Private Sub MainForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        'Close Form if Escape Key is Entered...
        If e.KeyCode = Windows.Forms.Keys.Escape Then Me.Close()
    End Sub

    ''' <summary>
    ''' Restores saved settings or falls back to defaults: all four edge labels on, unrotated,
    ''' colour 0, no ticks, layer ALTPROJGRIDS locked, tick size 1.5 times the editor text size and
    ''' text size equal to it.
    ''' </summary>
    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        'Set Form Theme
        If SupExtEditor.DarkTheme(SupExtEditor.ActEdt) = True Then GenForms.SetDark(Me, AppSupport.AppUseBlu)

        'Retrieve Alternate System Name...
        SysNam.Text = GenRegistry.RegGetValue("MapWorks", ObjKey, "SysNam", AltSys)
        IntVal.Text = GenRegistry.RegGetValue("MapWorks", ObjKey, "IntVal", "")

        'Retrieve Grid Parameters...
        AltSet.CrdLft = GenRegistry.RegGetValue("MapWorks", ObjKey, "CrdLft", True)
        AltSet.CrdRgt = GenRegistry.RegGetValue("MapWorks", ObjKey, "CrdRgt", True)
        AltSet.CrdTop = GenRegistry.RegGetValue("MapWorks", ObjKey, "CrdTop", True)
        AltSet.CrdBot = GenRegistry.RegGetValue("MapWorks", ObjKey, "CrdBot", True)
        AltSet.CrdRot = GenRegistry.RegGetValue("MapWorks", ObjKey, "CrdRot", False)
        AltSet.DrwCol = GenRegistry.RegGetValue("MapWorks", ObjKey, "DrwCol", 0)
        AltSet.DrwTic = GenRegistry.RegGetValue("MapWorks", ObjKey, "DrwTic", False)
        AltSet.LayNam = GenRegistry.RegGetValue("MapWorks", ObjKey, "LayNam", "ALTPROJGRIDS")
        AltSet.LayLok = GenRegistry.RegGetValue("MapWorks", ObjKey, "LayLok", True)
        AltSet.TicSiz = GenRegistry.RegGetValue("MapWorks", ObjKey, "TicSiz", SupExtEditor.TextSize(SupExtEditor.ActEdt) * 1.5)
        AltSet.TxtSiz = GenRegistry.RegGetValue("MapWorks", ObjKey, "TxtSiz", SupExtEditor.TextSize(SupExtEditor.ActEdt))

        'Configure Form Based Upon Alternate System...
        If GenStrings.IsValid(SysNam.Text) = True Then
            ' SysNam_Validated must run before IntVal_Validating because it sets LatLon, which
            ' decides whether the interval text is read as plane units or seconds.
            SysNam_Validated(Nothing, Nothing)
            IntVal_Validating(Nothing, Nothing)
        End If

        'Setup Property Grid...
        PrpGrd.SelectedObject = AltSet

        'Initialize Form Settings...
        Me.KeyPreview = True
        ' Tag is cleared after the validation above; CrdPik_Click and the interval events compute
        ' it again from the text before it is used.
        IntVal.Tag = 0.0

        'Disable Editing of System For Bundled Applications...
        If My.Application.Info.DirectoryPath.Contains(".bundle") Then SysNam.ReadOnly = True

        'Set Form Visability By Action...
        BlkOid = ObjectId.Null
        ' Both ids start null, so a first save creates a fresh definition and reference rather
        ' than touching an existing grid.
        RefOid = ObjectId.Null
        IsInit = False
    End Sub

    Private Sub MainForm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        'Issue Post-Shown Methods.
        If SupExtEditor.DarkTheme(SupExtEditor.ActEdt) = True Then
            PrpGrd.Focus()
            System.Windows.Forms.SendKeys.SendWait("{F4}{Esc}")
        End If
    End Sub

    ''' <summary>
    ''' The browse starts from the current name; a result that GenStrings.IsValid rejects leaves
    ''' SysNam unchanged.
    ''' </summary>
    Private Sub SrcSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SysSel.Click
        '--------------------------------------------------------------------------------------
        'Do System Browse...
        '--------------------------------------------------------------------------------------
        Dim Nam As String = Project.SelectSystem(SysNam.Text)
        If GenStrings.IsValid(Nam) Then
            SysNam.Text = Nam : SysNam_Validated(Nothing, Nothing)
        End If
    End Sub

#End Region

#Region "Control Base Toolbar..."

    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        'Show Help
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub

    ''' <summary>
    ''' Resolves SysNam into a system record and reconfigures the dialog for it. A purely numeric
    ''' entry is taken as an EPSG code and swapped for its alias before lookup. A successful lookup
    ''' replaces the text with the record's code, so the same system typed either way is stored the
    ''' same. A failed lookup changes nothing on the form, while an empty name clears the
    ''' descriptions and disables the coordinate window.
    ''' </summary>
    Private Sub SysNam_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles SysNam.Validated
    '----------------------------------------------------------------------------------------
    'Update Form Based Upon New Alternate System Name Entry...
    '----------------------------------------------------------------------------------------
        Dim Dat As Project.PrjDatRec

        'Update Form with System Decription...
        If GenStrings.IsValid(SysNam.Text) = True Then
            If IsNumeric(SysNam.Text) Then SysNam.Text = Project.FindAliasFromEpsg(CInt(SysNam.Text))
            Dat = Project.SystemDetails(SysNam.Text)
            If Dat.ValRes = True Then
                SysNam.Text = Dat.AutCod
                SysDes.Text = Dat.DesStr
                ' The interval choices depend on system type, so the list is rebuilt on each
                ' successful lookup.
                IntVal.Items.Clear()

                'Decimal Places are Dependent Upon the System...
                If Dat.SysTyp = "P" Then
                    SysTyp.Text = "Projected (Plane)"
                    IntVal.Items.AddRange({"10.0", "25.0", "50.0", "100.0", "200.0", "500.0", "1000.0"})
                    LowNor.DecimalPlaces = 0
                    HghNor.DecimalPlaces = 0
                    LowEas.DecimalPlaces = 0
                    HghEas.DecimalPlaces = 0
                    SysUni.Text = SupExtUnits.UnitName(Dat.UniVal)
                    LatLon = False
                Else
                    SysTyp.Text = "GeoGraphic (Lat/Long)"
                    IntVal.Items.AddRange({"5", "10", "15", "20", "30", "60"})
                    LowNor.DecimalPlaces = 8
                    HghNor.DecimalPlaces = 8
                    LowEas.DecimalPlaces = 8
                    HghEas.DecimalPlaces = 8
                    SysUni.Text = "Seconds"
                    LatLon = True
                End If
                ' The unit name in proper case is appended to the description, followed by " / "
                ' and the reference system when there is one.
                If GenStrings.IsValid(SysUni.Text) Then SysDes.Text &= " " & GenStrings.ToCase(SysUni.Text, GenStrings.CaseMethod.Proper)
                If GenStrings.IsValid(Dat.SysRef) Then SysDes.Text &= " / " & Dat.SysRef

                'Enable Coordinate Window...
                CrdFrm.Enabled = True
            End If
        Else
            'Reset Form...
            SysDes.Text = "" : SysTyp.Text = "" : SysUni.Text = ""

            'Disable Coordinate Window...
            CrdFrm.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Discards unsaved edits by reading the registry values again with the same defaults as Load,
    ''' and clears WinPik so a new window must be picked before saving. BlkOid and RefOid are left
    ''' as they are, so a later save still rebuilds any grid opened earlier. SysNam_Validated is not
    ''' called here, so the type-dependent settings stay as they were until the name is validated
    ''' again.
    ''' </summary>
    Private Sub TbrNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrNew.Click
        '--------------------------------------------------------------------------------------------------------
        'Set Edit Fields Back to Saved Configuration
        '--------------------------------------------------------------------------------------------------------
        SysNam.Text = GenRegistry.RegGetValue("MapWorks", ObjKey, "SysNam", AltSys)
        IntVal.Text = GenRegistry.RegGetValue("MapWorks", ObjKey, "IntVal", "")

        'Retrieve Grid Parameters...
        AltSet.CrdLft = GenRegistry.RegGetValue("MapWorks", ObjKey, "CrdLft", True)
        AltSet.CrdRgt = GenRegistry.RegGetValue("MapWorks", ObjKey, "CrdRgt", True)
        AltSet.CrdTop = GenRegistry.RegGetValue("MapWorks", ObjKey, "CrdTop", True)
        AltSet.CrdBot = GenRegistry.RegGetValue("MapWorks", ObjKey, "CrdBot", True)
        AltSet.CrdRot = GenRegistry.RegGetValue("MapWorks", ObjKey, "CrdRot", False)
        AltSet.DrwCol = GenRegistry.RegGetValue("MapWorks", ObjKey, "DrwCol", 0)
        AltSet.DrwTic = GenRegistry.RegGetValue("MapWorks", ObjKey, "DrwTic", False)
        AltSet.LayNam = GenRegistry.RegGetValue("MapWorks", ObjKey, "LayNam", "ALTPROJGRIDS")
        AltSet.LayLok = GenRegistry.RegGetValue("MapWorks", ObjKey, "LayLok", True)
        AltSet.TicSiz = GenRegistry.RegGetValue("MapWorks", ObjKey, "TicSiz", SupExtEditor.TextSize(SupExtEditor.ActEdt) * 1.5)
        AltSet.TxtSiz = GenRegistry.RegGetValue("MapWorks", ObjKey, "TxtSiz", SupExtEditor.TextSize(SupExtEditor.ActEdt))

        'Set Initial State...
        IntVal.Tag = 0.0
        WinPik = False
    End Sub

    ''' <summary>
    ''' Picks an existing grid reference and loads its XData back into the dialog, making that block
    ''' the target of the next save.
    ''' </summary>
    Private Sub TbrOpn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrOpn.Click
        '------------------------------------------------------------------------------------------
        'Pick Existing Block...
        '------------------------------------------------------------------------------------------
        Dim BlkRef As BlockReference
        Dim Ent As Entity
        Dim Ary As Array

        'Hide Form...
        SupExtEditor.FormHide(SupExtEditor.ActEdt, Me, False)

        'Query for Alternate Grid Block...
        Dim Prt As New PromptEntityOptions(vbLf & "DS> Select Alternate Grid:")
        Prt.SetRejectMessage(vbLf & "DS> Selection Error !")
        ' The grid layer may be locked through the LayLok option, so objects on locked layers must
        ' be selectable and, below, openable.
        Prt.AllowObjectOnLockedLayer = True
        ' Passing True restricts the pick to BlockReference itself rather than derived classes.
        Prt.AddAllowedClass(GetType(BlockReference), True)

        'Process Request...
        Dim Ent3 As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(Prt)
        If Ent3.Status = PromptStatus.OK Then
            Using TrX As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                ' The third argument opens the entity even when it sits on a locked layer.
                Ent = Ent3.ObjectId.GetObject(OpenMode.ForWrite, False, True)
                ' Any XData present is checked for this application's own record; references
                ' without one leave the form untouched.
                If Not Ent.XData Is Nothing Then
                    'Check For TorneTix Map Keeper Data...
                    BlkRef = Ent
                    Dim XdtBuf As ResultBuffer = BlkRef.GetXDataForApplication(AidNam)
                    ' Entries follow the order written in TbrSav. Index 0 is the application name
                    ' and 1 a format string. Indexes 2 to 7 hold the system, then low northing,
                    ' low easting, high northing, high easting and the interval text. Indexes 8 to
                    ' 12 hold the label flags, 13 the colour, 14 the tick flag, 15 the layer name,
                    ' 16 the lock flag, 17 the tick size and 18 the text size. Changing the order
                    ' in one method means changing it in the other.
                    If XdtBuf IsNot Nothing Then Ary = XdtBuf.AsArray Else Ary = New TypedValue() {}
                    If Ary.Length > 0 Then
                        'Retrieve Saved Block Data...
                        SysNam.Text = CType(Ary(2), TypedValue).Value
                        SysNam_Validated(Nothing, Nothing)
                        LowNor.Text = CType(Ary(3), TypedValue).Value
                        LowEas.Text = CType(Ary(4), TypedValue).Value
                        HghNor.Text = CType(Ary(5), TypedValue).Value
                        HghEas.Text = CType(Ary(6), TypedValue).Value
                        IntVal.Text = CType(Ary(7), TypedValue).Value
                        ' The flags were stored as 16-bit integers and are converted back on
                        ' assignment to the option properties.
                        AltSet.CrdLft = CType(Ary(8), TypedValue).Value
                        AltSet.CrdRgt = CType(Ary(9), TypedValue).Value
                        AltSet.CrdTop = CType(Ary(10), TypedValue).Value
                        AltSet.CrdBot = CType(Ary(11), TypedValue).Value
                        AltSet.CrdRot = CType(Ary(12), TypedValue).Value
                        AltSet.DrwCol = CType(Ary(13), TypedValue).Value
                        AltSet.DrwTic = CType(Ary(14), TypedValue).Value
                        AltSet.LayNam = CType(Ary(15), TypedValue).Value
                        AltSet.LayLok = CType(Ary(16), TypedValue).Value
                        AltSet.TicSiz = CType(Ary(17), TypedValue).Value
                        AltSet.TxtSiz = CType(Ary(18), TypedValue).Value

                        'Update Form...
                        IntVal_Validating(Nothing, Nothing)

                        'Set Block and Reference Refrence...
                        BlkOid = BlkRef.BlockTableRecord
                        ' Remembering both ids makes TbrSav empty and refill this definition and
                        ' rewrite XData on this reference instead of creating new ones.
                        RefOid = BlkRef.ObjectId
                        WinPik = True

                        'Report Attachment...
                        SupExtEditor.EchoString(SupExtEditor.ActEdt, _
                                                 vbLf & "DS> Block (" & BlkRef.Name & ") Opened." _
                                                 , True)

                    End If
                End If
                TrX.Commit()
            End Using
        End If

        'Show Form...
        SupExtEditor.FormShow(SupExtEditor.ActEdt, Me, False)
    End Sub

    ''' <summary>
    ''' Builds or rebuilds the grid block from the window in the up-down controls and from the
    ''' interval, all in one transaction, then regenerates the display. The checks run in order:
    ''' system, picked window, then a positive interval, and each one stops with a message.
    ''' </summary>
    Private Sub TbrSav_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrSav.Click
        '------------------------------------------------------------------------------------------
        'Save Alternate Grid Block and Ensure Database is Updated / Refreshed...
        '------------------------------------------------------------------------------------------

        'Is Alternate System Selected?...
        If GenStrings.IsValid(SysNam.Text) Then
            'Yes...Is Window Selected?...
            If WinPik Then
                ' Guarantees BuildGrids a positive step, since its For loops step by this value.
                If IntVal.Tag <= 0.0 Then MsgBox("Interval Not Set", MsgBoxStyle.Exclamation, Me.Text) : Exit Sub
                'Yes...Create Lower Left and Upper Right Points...
                Dim Pnt3 As New Point3d(GenStrings.ToDouble(LowEas.Text), GenStrings.ToDouble(LowNor.Text), 0.0)
                Dim Pnt4 As New Point3d(GenStrings.ToDouble(HghEas.Text), GenStrings.ToDouble(HghNor.Text), 0.0)

                Using TrX As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                    'Obtain Reference to Model Space...
                    Dim Mdl As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)

                    'Ensure Working Layer Exists...
                    Dim Obj As ObjectId : Dim Ltr As LayerTableRecord
                    Obj = SupExtDatabase.LayerAdd(SupExtDatabase.ActDbs, AltSet.LayNam, -1)
                    Ltr = Obj.GetObject(OpenMode.ForWrite)
                    ' The lock state is set from LayLok on every save, so a changed option takes
                    ' effect on the next rebuild.
                    Ltr.IsLocked = AltSet.LayLok

                    'Create/Open Existing Alternate Grid Block Definition...
                    Dim BlkDef As BlockTableRecord = Nothing
                    ' A new anonymous definition is made only for a grid not yet saved or opened.
                    ' Otherwise the existing definition is emptied and refilled, so every
                    ' reference to it shows the new grid without being replaced.
                    If BlkOid.IsNull Then
                        BlkOid = SupExtDatabase.BlockAddAnon(SupExtDatabase.ActDbs).ObjectId
                        BlkDef = BlkOid.GetObject(OpenMode.ForWrite, False, True)
                    Else
                        BlkDef = BlkOid.GetObject(OpenMode.ForWrite, False, True)
                        SupExtBlockRec.EmptyContents(BlkDef, Nothing)
                    End If

                    'Build Contents...
                    BuildGrids(BlkDef, Pnt3, Pnt4, IntVal.Tag)

                    'Build and Insert Block Reference if Not Existing One...
                    Dim BlkRef As BlockReference = Nothing
                    ' The reference is inserted at the origin with default settings because
                    ' BuildGrids already places every entity in drawing coordinates; a reopened
                    ' grid keeps its existing reference.
                    If RefOid.IsNull Then
                        BlkRef = New BlockReference(Point3d.Origin, BlkOid)
                        BlkRef.SetDatabaseDefaults()
                        BlkRef.LayerId = SupExtDatabase.LayerAdd(SupExtDatabase.ActDbs, AltSet.LayNam, -1)
                        Mdl.AppendEntity(BlkRef)
                        TrX.AddNewlyCreatedDBObject(BlkRef, True)
                    Else
                        'Assign Existing Alternate Grid to Reference Object...
                        BlkRef = RefOid.GetObject(OpenMode.ForWrite, False, True)
                    End If

                    'Define Application ID...
                    SupExtDatabase.RegAppAdd(SupExtDatabase.ActDbs, AidNam)

                    'Attach Information to Block Reference for Future Modifications...
                    Dim RsB As New ResultBuffer
                    ' The application name is registered in the drawing just above, before XData
                    ' under it is assigned. It is always the first entry, followed by a format
                    ' string and then the settings in the order TbrOpn reads them back.
                    RsB.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, AidNam))
                    RsB.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, "1.0"))
                    RsB.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, SysNam.Text))
                    RsB.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, LowNor.Text))
                    RsB.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, LowEas.Text))
                    RsB.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, HghNor.Text))
                    RsB.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, HghEas.Text))
                    RsB.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, IntVal.Text))
                    ' Booleans are stored as 16-bit integers and sizes as reals; the text fields
                    ' keep the exact control text so reopening restores it verbatim.
                    RsB.Add(New TypedValue(DxfCode.ExtendedDataInteger16, GenBoolean.ToInteger(AltSet.CrdLft)))
                    RsB.Add(New TypedValue(DxfCode.ExtendedDataInteger16, GenBoolean.ToInteger(AltSet.CrdRgt)))
                    RsB.Add(New TypedValue(DxfCode.ExtendedDataInteger16, GenBoolean.ToInteger(AltSet.CrdTop)))
                    RsB.Add(New TypedValue(DxfCode.ExtendedDataInteger16, GenBoolean.ToInteger(AltSet.CrdBot)))
                    RsB.Add(New TypedValue(DxfCode.ExtendedDataInteger16, GenBoolean.ToInteger(AltSet.CrdRot)))
                    RsB.Add(New TypedValue(DxfCode.ExtendedDataInteger16, AltSet.DrwCol))
                    RsB.Add(New TypedValue(DxfCode.ExtendedDataInteger16, GenBoolean.ToInteger(AltSet.DrwTic)))
                    RsB.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, AltSet.LayNam))
                    RsB.Add(New TypedValue(DxfCode.ExtendedDataInteger16, GenBoolean.ToInteger(AltSet.LayLok)))
                    RsB.Add(New TypedValue(DxfCode.ExtendedDataReal, AltSet.TicSiz))
                    RsB.Add(New TypedValue(DxfCode.ExtendedDataReal, AltSet.TxtSiz))

                    'Set ResultBuffer to Reference Object...
                    BlkRef.XData = RsB

                    'Commit All Changes...
                    Dim BlkNam As String = BlkRef.Name
                    ' The name was read before committing because objects opened by the
                    ' transaction are closed once it commits.
                    TrX.Commit()

                    'Report Attachment...
                    SupExtEditor.EchoString(SupExtEditor.ActEdt, _
                                             vbLf & "DS> Block (" & BlkNam & ") Saved." _
                                             , True)

                End Using

                'Regen Dwg...
                SupExtEditor.ActEdt.Regen()

            Else
                MsgBox("No Coordinate Window Picked", MsgBoxStyle.Exclamation, Me.Text)
            End If
        Else
            MsgBox("No Alternate System Assigned", MsgBoxStyle.Exclamation, Me.Text)
        End If
    End Sub

    ''' <summary>
    ''' Fills BlkDef with the grid for a window given in alternate-system coordinates. Edges are
    ''' normalised and geographic values snapped to five seconds, then lists of northings and
    ''' eastings are built. Each node is converted into drawing coordinates through ProjectX. One
    ''' line is drawn per northing across all eastings and one per easting across all northings, so
    ''' lines follow the projection's curvature. Callers must pass a positive GrdInt.
    ''' </summary>
    Public Sub BuildGrids(ByRef BlkDef As BlockTableRecord, ByVal LlcPnt As Point3d, ByVal UrcPnt As Point3d, ByVal GrdInt As Double)
    '----------------------------------------------------------------------------------------
    'Build Current Meridian Lines...
    '----------------------------------------------------------------------------------------
        Dim Bot As Double : Dim Eas As Double
        Dim Lft As Double : Dim Lin As Line
        Dim Nor As Double : Dim Pnt As Point3d
        Dim Rgt As Double : Dim Pt1 As Point3d
        Dim Top As Double : Dim Frm As String = ""
        Dim Pt2 As Point3d

        'Verify Coordinate Window Direction...
        Bot = Math.Min(LlcPnt.Y, UrcPnt.Y)
        ' Taking min and max makes the result independent of the order of the corners.
        Lft = Math.Min(LlcPnt.X, UrcPnt.X)
        Top = Math.Max(LlcPnt.Y, UrcPnt.Y)
        Rgt = Math.Max(LlcPnt.X, UrcPnt.X)

        'Verify Coordinate Window Format...
        If LatLon Then
            'Adjust Coordinates to Nearest Five Seconds...
            Dim Dms As Double = 5.0 / 3600.0
            ' CInt rounds to the nearest whole number (halves to even), so each edge moves to the
            ' nearest multiple of 5 seconds, which is 1/720 degree. E.g. Bot 45.1234 gives 45.1234
            ' × 720 = 32488.85, which rounds to 32489, and 32489 / 720 = 45.123611.
            Bot = CInt(Bot / Dms) * Dms
            Lft = CInt(Lft / Dms) * Dms
            Top = CInt(Top / Dms) * Dms
            Rgt = CInt(Rgt / Dms) * Dms
            ' The interval also becomes a whole number of 5-second steps, with at least one step.
            ' E.g. 30 seconds is 6 steps, and an interval that rounds to zero steps becomes 5
            ' seconds.
            GrdInt = Math.Max(1, CInt(GrdInt / Dms)) * Dms
        End If

        'Load Northing Values into Local Array...
        Dim Nors As List(Of Double) = New List(Of Double)
        ' The loop stops at the last step not past Top, so Top is handed to CheckAdd to close the
        ' grid on the upper edge. E.g. Bot 0, Top 250 and step 100 loop through 0, 100 and 200,
        ' leaving 250 to CheckAdd.
        For Nor = Bot To Top Step GrdInt : Nors.Add(Nor) : Next
        GenDouble.CheckAdd(Nors, Top)

        'Load Easting Values into Local Array...
        Dim Eass As List(Of Double) = New List(Of Double)
        For Eas = Lft To Rgt Step GrdInt : Eass.Add(Eas) : Next
        GenDouble.CheckAdd(Eass, Rgt)

        'Verify Gridss Are to be Drawn...
        Using src As New ProjectX(SysNam.Text, DwgSys)
            'Northing Values...
            For Each Nor In Nors
                ' Each northing gives one row of nodes across all eastings, converted by src into
                ' drawing coordinates, so Pnts(0) is the left end and the last point the right
                ' end.
                Dim Pnts As List(Of Point3d) = New List(Of Point3d)
                'Create Meridian Line Points...
                Frm = IIf(LatLon, GenFormat.FmtLatitude(Nor, 0), Nor.ToString("N0"))
                For Each Eas In Eass
                    Pt1 = New Point3d(Eas, Nor, 0.0)
                    src.TransformPoint(Pt1)
                    Pnts.Add(Pt1)
                Next
                'Draw Meridian if Ticmarks are to be Added...
                If AltSet.DrwTic And Nor > Bot And Nor < Top Then
                    Dim Idx As Integer = 0
                    ' The rotation is the angle from the first node to the last, so every tick on
                    ' the line follows the line's overall direction rather than its local bend.
                    Dim Ang As Double = SupExtMath.AngleMath(Pnts(0), Pnts(Pnts.Count - 1))
                    For Each Pnt In Pnts
                        ' End nodes get a one-sided tick pointing inward and interior nodes a full
                        ' span. E.g. TicSiz 2 at node (100,50) gives (98,50) to (102,50) before
                        ' the rotation.
                        If Idx = 0 Then
                            Pt1 = Pnt : Pt2 = SupExtPoint3d.East(Pnt, AltSet.TicSiz)
                        ElseIf Idx = Pnts.Count - 1 Then
                            Pt1 = SupExtPoint3d.West(Pnt, AltSet.TicSiz) : Pt2 = Pnt
                        Else
                            Pt1 = SupExtPoint3d.West(Pnt, AltSet.TicSiz) : Pt2 = SupExtPoint3d.East(Pnt, AltSet.TicSiz)
                        End If
                        Dim Obj As ObjectId = SupExtBlockRec.AddLine(BlkDef, Pt1, Pt2)
                        Dim Pl1 As Line = Obj.GetObject(OpenMode.ForWrite)
                        ' The rotation is about the node itself, so the node stays in place and
                        ' only the tick turns.
                        Pl1.TransformBy(Matrix3d.Rotation(Ang, New Vector3d(0, 0, 1), Pnt))
                        Pl1.ColorIndex = AltSet.DrwCol : Idx += 1
                    Next
                Else
                    'Draw Meridian as Polyline...
                    Dim Pl1 As Polyline = SupExtBlockRec.AddLwPolyline(BlkDef, Pnts, Nothing)
                    Pl1.ColorIndex = AltSet.DrwCol
                End If
                'Add Left Label if Selected...
                If AltSet.CrdLft Then
                    'Add Tickmark...
                    Dim Obj As ObjectId = SupExtBlockRec.AddLine(BlkDef, Pnts(0), SupExtPoint3d.West(Pnts(0), AltSet.TxtSiz))
                    ' Left label: a tick one text height long runs west from the left end, then
                    ' text anchored by its middle-right point two text heights west, so the text
                    ' ends just past the tick.
                    Dim Lin2 As Line = Obj.GetObject(OpenMode.ForWrite) : Lin2.ColorIndex = AltSet.DrwCol
                    'Add Northing Label...
                    Obj = SupExtBlockRec.AddMtext(BlkDef, SupExtPoint3d.West(Pnts(0), AltSet.TxtSiz * 2.0), 0.0, AttachmentPoint.MiddleRight, Frm)
                    Dim Mt2 As MText = Obj.GetObject(OpenMode.ForWrite) : Mt2.ColorIndex = AltSet.DrwCol
                    Mt2.TextHeight = AltSet.TxtSiz
                End If
                'Add Right Label if Selected...
                If AltSet.CrdRgt Then
                    'Add Tickmark...
                    Dim Obj As ObjectId = SupExtBlockRec.AddLine(BlkDef, Pnts(Pnts.Count - 1), SupExtPoint3d.East(Pnts(Pnts.Count - 1), AltSet.TxtSiz))
                    ' The right label mirrors this eastward, with a middle-left anchor so the text
                    ' starts just past the tick.
                    Dim Lin2 As Line = Obj.GetObject(OpenMode.ForWrite) : Lin2.ColorIndex = AltSet.DrwCol
                    'Add Northing Label...
                    Obj = SupExtBlockRec.AddMtext(BlkDef, SupExtPoint3d.East(Pnts(Pnts.Count - 1), AltSet.TxtSiz * 2.0), 0.0, AttachmentPoint.MiddleLeft, Frm)
                    Dim Mt2 As MText = Obj.GetObject(OpenMode.ForWrite) : Mt2.ColorIndex = AltSet.DrwCol
                    Mt2.TextHeight = AltSet.TxtSiz
                End If
            Next

            'Easting Values...
            For Each Eas In Eass
                ' Same pattern for each easting. Nodes run bottom to top, so Pnts(0) is the bottom
                ' end and the last point the top end, and with ticks on only the left and right
                ' edge lines stay solid.
                Dim Pnts As List(Of Point3d) = New List(Of Point3d)
                'Create Parallel Line Points...
                Frm = IIf(LatLon, GenFormat.FmtLongitude(Eas, 0), Eas.ToString("N0"))
                For Each Nor In Nors
                    Pt1 = New Point3d(Eas, Nor, 0.0)
                    src.TransformPoint(Pt1)
                    Pnts.Add(Pt1)
                Next
                'Draw Meridian if Tic Marks are to be Added...
                If AltSet.DrwTic And Eas > Lft And Eas < Rgt Then
                    Dim Idx As Integer = 0
                    ' Here the angle runs from the bottom node to the top node, so ticks built
                    ' east-west and then rotated lie along the line.
                    Dim Ang As Double = SupExtMath.AngleMath(Pnts(0), Pnts(Pnts.Count - 1))
                    For Each Pnt In Pnts
                        If Idx = 0 Then
                            Pt1 = Pnt : Pt2 = SupExtPoint3d.East(Pnt, AltSet.TicSiz)
                        ElseIf Idx = Pnts.Count - 1 Then
                            Pt1 = SupExtPoint3d.West(Pnt, AltSet.TicSiz) : Pt2 = Pnt
                        Else
                            Pt1 = SupExtPoint3d.West(Pnt, AltSet.TicSiz) : Pt2 = SupExtPoint3d.East(Pnt, AltSet.TicSiz)
                        End If
                        Dim Obj As ObjectId = SupExtBlockRec.AddLine(BlkDef, Pt1, Pt2)
                        Dim Pl1 As Line = Obj.GetObject(OpenMode.ForWrite)
                        Pl1.TransformBy(Matrix3d.Rotation(Ang, New Vector3d(0, 0, 1), Pnt))
                        Pl1.ColorIndex = AltSet.DrwCol : Idx += 1
                    Next
                Else
                    'Draw Meridian as Polyline...
                    Dim Pl1 As Polyline = SupExtBlockRec.AddLwPolyline(BlkDef, Pnts, Nothing)
                    Pl1.ColorIndex = AltSet.DrwCol
                End If

                'Add Bottom Label if Selected...
                If AltSet.CrdBot Then
                    'Add Tickmark...
                    Dim Obj As ObjectId = SupExtBlockRec.AddLine(BlkDef, Pnts(0), SupExtPoint3d.South(Pnts(0), AltSet.TxtSiz))
                    ' Bottom label: a tick one text height long runs south. Unrotated text hangs
                    ' below its top-centre anchor. CrdRot turns the text a quarter turn and
                    ' anchors its middle-right, so it reads upward and ends at the anchor.
                    Dim Lin2 As Line = Obj.GetObject(OpenMode.ForWrite) : Lin2.ColorIndex = AltSet.DrwCol
                    'Add Eastring Label Rotated 90 Degrees...(Apply Rotation)
                    Dim Mt2 As MText = Nothing
                    If AltSet.CrdRot = False Then
                        Obj = SupExtBlockRec.AddMtext(BlkDef, SupExtPoint3d.South(Pnts(0), AltSet.TxtSiz * 2.0), 0.0, AttachmentPoint.TopCenter, Frm)
                        Mt2 = Obj.GetObject(OpenMode.ForWrite)
                    Else
                        Obj = SupExtBlockRec.AddMtext(BlkDef, SupExtPoint3d.South(Pnts(0), AltSet.TxtSiz * 2.0), GenDouble.DivideBy(Math.PI, 2.0), AttachmentPoint.MiddleRight, Frm)
                        Mt2 = Obj.GetObject(OpenMode.ForWrite)
                    End If
                    Mt2.ColorIndex = AltSet.DrwCol
                    Mt2.TextHeight = AltSet.TxtSiz
                End If

                'Add Top Label if Selected...
                If AltSet.CrdTop Then
                    'Add Tickmark...
                    Dim Obj As ObjectId = SupExtBlockRec.AddLine(BlkDef, Pnts(Pnts.Count - 1), SupExtPoint3d.North(Pnts(Pnts.Count - 1), AltSet.TxtSiz))
                    ' The top label mirrors this northward, using bottom-centre or, when rotated,
                    ' middle-left, so the text starts at the anchor and runs away from the grid.
                    Dim Lin2 As Line = Obj.GetObject(OpenMode.ForWrite) : Lin2.ColorIndex = AltSet.DrwCol
                    'Add Eastring Label Rotated 90 Degrees...(Apply Rotation)
                    Dim Mt2 As MText = Nothing
                    If AltSet.CrdRot = False Then
                        Obj = SupExtBlockRec.AddMtext(BlkDef, SupExtPoint3d.North(Pnts(Pnts.Count - 1), AltSet.TxtSiz * 2.0), 0.0, AttachmentPoint.BottomCenter, Frm)
                        Mt2 = Obj.GetObject(OpenMode.ForWrite)
                    Else
                        Obj = SupExtBlockRec.AddMtext(BlkDef, SupExtPoint3d.North(Pnts(Pnts.Count - 1), AltSet.TxtSiz * 2.0), GenDouble.DivideBy(Math.PI, 2.0), AttachmentPoint.MiddleLeft, Frm)
                        Mt2 = Obj.GetObject(OpenMode.ForWrite)
                    End If
                    Mt2.ColorIndex = AltSet.DrwCol
                    Mt2.TextHeight = AltSet.TxtSiz
                End If
            Next
        End Using
    End Sub

#End Region

End Class
