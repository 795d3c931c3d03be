' Provides a dockable tracking panel that reads NMEA GGA sentences from a serial GPS receiver and
' shows each fix live in the active drawing. GpsTim polls the port, converts each fix into drawing
' coordinates and stores it in CurPnt and AppLstGps. Optional features then read that shared
' point: a recorded track, alignment station and offset, and surface elevations. GuiTim speaks
' direction and distance to a picked target. MrkPos drops a marker block at the fix. MasTim
' refreshes the status line, collapses the warning panel and ends the GPS session once the panel
' is hidden. Settings are written to the registry when the form's handle is destroyed and read
' back on Load.
Imports System.Drawing.Image
Imports System.Drawing
Imports System.Math
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp
Imports Application = Autodesk.AutoCAD.ApplicationServices.Application


Public Class PrjGpsTrack

    ''' <summary>
    ''' Drawing system code from DwgCodeGet. A GPS session cannot start unless GenStrings.IsValid
    ''' accepts it.
    ''' </summary>
    Private DwgSys As String = ""
    ''' <summary>
    ''' Position at the previous guidance tick, used as the back point when working out the turn
    ''' angle.
    ''' </summary>
    Private LstPnt As Point3d = Nothing
    ''' <summary>
    ''' Latest fix converted to drawing coordinates. It is shared by guidance, marking, track
    ''' recording and the alignment and surface readouts.
    ''' </summary>
    Private CurPnt As Point3d = Nothing
    ''' <summary>
    ''' Time the form loaded. MasTim hides the warning panel once more than 15 seconds have passed
    ''' since then.
    ''' </summary>
    Private FrmOpn As Date = Now
    ''' <summary>
    ''' Time of the last accepted GGA sentence, used to show how old the fix is in the status line.
    ''' </summary>
    Private LstTim As Date = Now
    ''' <summary>
    ''' Satellite count from GGA field 7 of the last accepted sentence.
    ''' </summary>
    Private LstSat As Integer = Nothing
    ''' <summary>
    ''' Set by GpsTim after each accepted sentence and cleared by MasTim once it has shown the
    ''' status, so the status text changes only when new data arrived.
    ''' </summary>
    Private WasUpd As Boolean = Nothing
    ''' <summary>
    ''' Registry subkey for this panel's settings under "MapWorks", also used as the help topic key.
    ''' </summary>
    Private ObjKey As String = "PrjGpsTrk"

#Region "Form Events"

    ''' <summary>
    ''' Saves every user setting before the window goes away, then stops polling and releases the
    ''' serial port so it can be reopened later.
    ''' </summary>
    Private Sub MainForm_HandleDestroyed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.HandleDestroyed

        RegPutValue("MapWorks", ObjKey, "BauRat", BauRat.Text)
        RegPutValue("MapWorks", ObjKey, "ComPrt", ComLst.Text)
        RegPutValue("MapWorks", ObjKey, "DotSiz", DotSiz.Text)
        RegPutValue("MapWorks", ObjKey, "GuiTog", GuiTog.Checked)
        RegPutValue("MapWorks", ObjKey, "GuiUpd", GuiUpd.Text)
        RegPutValue("MapWorks", ObjKey, "MrkTog", MrkTog.Checked)
        RegPutValue("MapWorks", ObjKey, "SpkTog", SpkTog.Checked)
        RegPutValue("MapWorks", ObjKey, "AliTog", AliTog.Checked)
        RegPutValue("MapWorks", ObjKey, "SurTog", SurTog.Checked)
        RegPutValue("MapWorks", ObjKey, "TrkTog", TrkTog.Checked)

        ' Assigning Nothing to a Boolean gives False, so this turns the poll timer off.
        GpsTim.Enabled = Nothing
        GpsSer.Close()

    End Sub

    ''' <summary>
    ''' Restores the last session's settings, subscribes to drawing and system-variable changes, and
    ''' fills the port and alignment lists.
    ''' </summary>
    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        If DarkTheme(ActEdt()) Then SetDark(Me, AppUseBlu)

        If Debugger.IsAttached = False Then Me.Text = "MapWorks " & Me.Text

        ' These handlers keep the alignment and surface lists and DwgSys in step with whichever
        ' drawing is current.
        AddHandler Application.DocumentManager.DocumentBecameCurrent, AddressOf DocActivated
        AddHandler Application.SystemVariableChanged, AddressOf SysVarChanged

        ' Clipping regions trim 4 pixels off every edge of these buttons. On a 32x32 button the
        ' visible area is the 24x24 square starting at (4,4).
        GpsAct.Region = New System.Drawing.Region(New Rectangle(4, 4, GpsAct.Width - 8, GpsAct.Height - 8))
        GuiBtn.Region = New System.Drawing.Region(New Rectangle(4, 4, GuiBtn.Width - 8, GuiBtn.Height - 8))

        TrkBeg.Region = New System.Drawing.Region(New Rectangle(4, 4, TrkBeg.Width - 8, TrkBeg.Height - 8))
        TrkEnd.Region = New System.Drawing.Region(New Rectangle(4, 4, TrkEnd.Width - 8, TrkEnd.Height - 8))

        ' Called directly so the lists are filled for the drawing that is already open when the
        ' form loads.
        DocActivated(Nothing, Nothing)

        Dim I As Integer, CurStr As String
        ' Lists the port names the system currently reports. A saved port that is no longer
        ' present still comes back through ComLst.Text below.
        For Each CurStr In IO.Ports.SerialPort.GetPortNames
            ComLst.Items.Add(CurStr.Substring(0))
        Next

        ' Each setting falls back to the default shown when the registry has no value, for example
        ' 4800 baud and a dot size of 10.
        BauRat.Text = RegGetValue("MapWorks", ObjKey, "BauRat", "4800")
        ComLst.Text = RegGetValue("MapWorks", ObjKey, "ComPrt", "")
        DotSiz.Text = RegGetValue("MapWorks", ObjKey, "DotSiz", "10")
        GuiTog.Checked = RegGetValue("MapWorks", ObjKey, "GuiTog", False)
        GuiUpd.Text = RegGetValue("MapWorks", ObjKey, "GuiUpd", "5")
        MrkTog.Checked = RegGetValue("MapWorks", ObjKey, "MrkTog", False)
        SpkTog.Checked = RegGetValue("MapWorks", ObjKey, "SpkTog", True)
        AliTog.Checked = RegGetValue("MapWorks", ObjKey, "AliTog", False)
        SurTog.Checked = RegGetValue("MapWorks", ObjKey, "SurTog", False)
        TrkTog.Checked = RegGetValue("MapWorks", ObjKey, "TrkTog", False)

        ' Frame visibility follows the restored toggles, because setting Checked only raises
        ' CheckedChanged when the value actually changes.
        GuiFrm.Visible = GuiTog.Checked
        MrkFrm.Visible = MrkTog.Checked
        AliFrm.Visible = AliTog.Checked
        SurFrm.Visible = SurTog.Checked
        TrkFrm.Visible = TrkTog.Checked

        ' The poll interval is fixed at one second. Each tick reads everything the receiver
        ' buffered since the last tick.
        GpsTim.Interval = 1000
        FrmOpn = Now

    End Sub

#End Region

#Region "Tools Settings"

    ''' <summary>
    ''' Reloads alignment data by name whenever a different entry is chosen in the list.
    ''' </summary>
    Private Sub AliLst_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AliLst.SelectedIndexChanged

        Using ActDbs.TransactionManager.StartTransaction

            AliInf = GetInfo(AliLst.Text)

        End Using

    End Sub

    ''' <summary>
    ''' Alignment details for the current choice. Its HorOid is what the station and offset
    ''' calculation in GpsTim_Tick uses.
    ''' </summary>
    Private AliInf As AlignInfo = Nothing

    ''' <summary>
    ''' Lets the user pick the alignment in the drawing instead of from the list. The list text and
    ''' the echo change only when GetInfo returns a valid horizontal id.
    ''' </summary>
    Private Sub AliPik_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AliPik.Click

        Dim AliOpt As New PromptEntityOptions(vbLf & "DS> Select Alignment: ")
        AliOpt.SetRejectMessage(vbLf & "DS> Selection Error !")
        Dim AliEnt As PromptEntityResult = ActEdt.GetEntity(AliOpt)

        If AliEnt.Status = PromptStatus.OK Then

            Dim AliOid As ObjectId = AliEnt.ObjectId

            Using ActDbs.TransactionManager.StartTransaction

                AliInf = GetInfo(AliOid)

                If AliInf.HorOid.IsValid Then

                    AliLst.Text = AliInf.AliNam

                    EchoString(ActEdt, "DS> Alignment: " & AliInf.AliNam & " (" & AliInf.BegSta.ToString("0.00") & " > " & AliInf.EndSta.ToString("0.00") & ")", True)

                End If

            End Using

        End If

    End Sub

    Private Sub AliTog_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AliTog.CheckedChanged

        AliFrm.Visible = AliTog.Checked

    End Sub

    ''' <summary>
    ''' The start button becomes usable once a port is chosen. Nothing here disables it again.
    ''' </summary>
    Private Sub ComLst_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComLst.SelectedIndexChanged

        If ComLst.SelectedIndex > -1 Then GpsAct.Enabled = True

    End Sub

    ''' <summary>
    ''' Rebuilds the drawing-dependent state inside a document lock and transaction: the system
    ''' code, the alignment list and the surface grid.
    ''' </summary>
    Private Sub DocActivated(ByVal sender As Object, ByVal e As Autodesk.AutoCAD.ApplicationServices.DocumentCollectionEventArgs)

        Using ACT As Transaction = ActDbs.TransactionManager.StartTransaction
            Using ADC As DocumentLock = Application.DocumentManager.MdiActiveDocument.LockDocument

                DwgSys = DwgCodeGet()
                AliLst.Items.Clear()
                ' Station and offset are cleared because they referred to an alignment in the
                ' previous drawing.
                AliSta.Text = ""
                AliOfs.Text = ""

                For Each AliNam As String In Alignments.GetList
                    AliLst.Items.Add(AliNam)
                Next

                SurGrd.Rows.Clear()

                For Each SurNam As String In KeyList(Surfaces.GetNameDict)
                    ' Each surface row starts checked with zero elevation and zero height.
                    ' GpsTim_Tick fills the last two columns.
                    SurGrd.Rows.Add(True, SurNam, 0.0, 0.0)
                Next

                ' Clearing the current cell leaves no row highlighted after the rebuild.
                SurGrd.CurrentCell = Nothing

                ACT.Commit()

            End Using
        End Using

    End Sub

    ''' <summary>
    ''' Tag works as a two-state flag: 0 means idle and starts a session, 1 means running and stops
    ''' it.
    ''' </summary>
    Private Sub GpsAct_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GpsAct.Click

        If Val(GpsAct.Tag) = 0 Then  'Start Active Session (the designer tags the button "PLAY")

            If GenStrings.IsValid(DwgSys) Then

                Me.Cursor = Cursors.WaitCursor : DoEvents()

                Try

                    ' The port is closed first because SerialPort does not allow PortName to be
                    ' changed while it is open.
                    GpsSer.Close()
                    GpsSer.PortName = ComLst.Text
                    GpsSer.BaudRate = GenStrings.ToInteger(BauRat.Text)
                    GpsSer.Open()

                    GpsAct.Image = ImgLst.Images.Item("StopBlack")
                    TooTip.SetToolTip(GpsAct, "Stop GPS Tracking")

                    ' Tag changes to 1 only after Open succeeds. If opening fails, the catch shows
                    ' the error, the button stays in its start state and the timer stays off.
                    GpsTim.Enabled = True : GpsAct.Tag = 1

                Catch erx As Exception
                    MessageBox.Show(erx.Message, ComLst.Text)
                End Try

                Me.Cursor = Cursors.Default : DoEvents()

            Else

                MsgBox("Current Drawing System Not Assigned!")

            End If

        Else 'Close Active Session

            GpsAct.Image = ImgLst.Images.Item("PlayBlack")
            TooTip.SetToolTip(GpsAct, "Start GPS Tracking")

            ' CurPnt is reset and the on-screen dot cleared, so no stale fix remains visible after
            ' stopping.
            GpsTim.Enabled = Nothing : CurPnt = Nothing
            DrawClear(ActEdt) : GpsAct.Tag = 0
            GpsSer.Close()

        End If

    End Sub

    ''' <summary>
    ''' Drains all buffered serial text, splits it into sentences on "$", and handles only complete
    ''' GGA sentences that carry a position.
    ''' </summary>
    Private Sub GpsTim_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles GpsTim.Tick

        If Application.DocumentManager.Count > 0 AndAlso GpsSer.IsOpen Then

            Dim Sentence As String = GpsSer.ReadExisting

            For Each CurSent As String In Sentence.Split(New Char() {"$"})
                If CurSent.Length > 0 Then

                    Dim CurData() As String = CurSent.Split(New Char() {","})

                    ' A full GGA sentence has 15 comma fields once the leading "$" is removed:
                    ' time, latitude, N/S, longitude, E/W, fix quality, satellites, HDOP, altitude
                    ' and the rest.
                    If CurData(0) = "GPGGA" And CurData.Length = 15 AndAlso CurData(2).Length + CurData(4).Length > 0 Then

                        'Latitude = 2446.89776 (24 Degrees, 46.89776 Minutes)
                        'Longitude = 12120.95208 (121 Degrees, 20.95208 Minutes)

                        'Latitude
                        Dim LatInt As Integer = CurData(2).IndexOf(".")
                        ' Degrees are everything up to two characters before the decimal point,
                        ' because NMEA writes ddmm.mmmm for latitude and dddmm.mmmm for longitude.
                        Dim LatDg0 As String = CurData(2).Substring(0, LatInt - 2)
                        Dim LatMin As String = CurData(2).Substring(LatInt - 2)
                        ' For "2446.89776" the point is at index 4, which gives "24" and
                        ' "46.89776", so the result is 24 + 46.89776 / 60 = about 24.78163
                        ' degrees.
                        Dim LatDec As Double = GenStrings.ToDouble(LatDg0) + (GenStrings.ToDouble(LatMin) / 60)
                        ' The hemisphere letter sets the sign: N is positive and S is negative. E
                        ' and W do the same for longitude below.
                        Dim LatCrt As Double = IIf(CurData(3) = "N", Abs(LatDec), -Abs(LatDec))

                        'Longitude
                        Dim LonInt As Integer = CurData(4).IndexOf(".")
                        Dim LonDg0 As String = CurData(4).Substring(0, LonInt - 2)
                        Dim LonMin As String = CurData(4).Substring(LonInt - 2)
                        ' For "12120.95208" the point is at index 5, which gives "121" and
                        ' "20.95208", so the result is about 121.34920 degrees.
                        Dim LonDec As Double = GenStrings.ToDouble(LonDg0) + (GenStrings.ToDouble(LonMin) / 60)
                        Dim LonCrt As Double = IIf(CurData(5) = "E", Abs(LonDec), -Abs(LonDec))

                        'Altitude
                        Dim ElvNow As Double = GenStrings.ToDouble(CurData(9))

                        LatTxt.Text = FmtDmsAng(LatCrt, 2)
                        LonTxt.Text = FmtDmsAng(LonCrt, 2)
                        AltTxt.Text = ElvNow.ToString("0.0")
                        LstSat = GenStrings.ToInteger(CurData(7))

                        ' X holds longitude and Y holds latitude, matching the easting and
                        ' northing order used after conversion.
                        Dim GeoPnt As New Point3d(LonCrt, LatCrt, ElvNow)
                        ' After this conversion CurPnt is treated as drawing coordinates, with Y
                        ' shown as northing and X as easting.
                        CurPnt = FromLatLon(GeoPnt, -1)

                        ' AppLstGps is reassigned on every accepted sentence, so this 0.1 unit
                        ' threshold compares consecutive fixes, not the distance from the last
                        ' drawn dot.
                        Dim CurDif As Double = Distance(AppLstGps, CurPnt, False)

                        ' Redrawing and the extra lookups run only when the position has moved,
                        ' which keeps a stationary receiver from redrawing every second.
                        If CurDif > 0.1 Then

                            DrawClear(ActEdt)  'Clear Drawing

                            NorVal.Text = CurPnt.Y.ToString("0.0")
                            EasVal.Text = CurPnt.X.ToString("0.0")
                            ElvVal.Text = CurPnt.Z.ToString("0.0")

                            DrawDot(ActEdt, CurPnt, GenStrings.ToInteger(DotSiz.Text))

                            ' While recording is active, each fix that moved is added to the
                            ' track, and the label shows the running count.
                            If TrkAct Then
                                TrkLst.Add(CurPnt) : TrkLbl.Text = "(" & TrkLst.Count & ") Points"
                            End If

                            If AliTog.Checked And AliLst.SelectedIndex > -1 Then

                                Dim AliSta As Double, AliOfs As Double

                                ' The document lock and transaction are needed because the timer
                                ' runs outside any command context.
                                Using ADC As DocumentLock = Application.DocumentManager.MdiActiveDocument.LockDocument

                                    Using ACT As Transaction = ActDbs.TransactionManager.StartTransaction

                                        ' The readout is updated only when StationOffset reports
                                        ' success. Otherwise the last station and offset stay on
                                        ' screen.
                                        If Alignments.StationOffset(AliInf.HorOid, CurPnt.Y, CurPnt.X, AliSta, AliOfs) Then
                                            Me.AliSta.Text = AliSta.ToString(MapDefault.AliStaFmt)
                                            Me.AliOfs.Text = AliOfs.ToString("0.00")
                                        End If

                                    End Using

                                End Using

                            End If

                            If SurTog.Checked And SurGrd.RowCount > 0 Then

                                Using ACT As Transaction = ActDbs.TransactionManager.StartTransaction

                                    For I As Integer = 0 To SurGrd.RowCount - 1
                                        ' Only rows whose checkbox column is ticked are queried.
                                        ' Column 1 holds the surface name.
                                        If SurGrd.Item(0, I).Value = True Then

                                            Dim SurNam As String = SurGrd.Item(1, I).Value
                                            ' Point3d is a structure, so GetPnt is a copy and
                                            ' CurPnt keeps the GPS elevation used in the height
                                            ' difference.
                                            Dim GetPnt As Point3d = CurPnt
                                            Dim GetElv As Double = ElevAtPoint(GetPnt, SurNam)

                                            ' Elevations at or below -32000 are not applied. The surface
                                            ' elevation and the fix's height above it go to the row.
                                            If GetElv > -32000 Then
                                                SetElevAbsolute(GetPnt, GetElv)
                                                SurGrd.Item(2, I).Value = GetPnt.Z
                                                SurGrd.Item(3, I).Value = CurPnt.Z - GetPnt.Z
                                            End If

                                        End If
                                    Next

                                    ACT.Commit()

                                End Using

                            End If

                        End If

                        ' Stored whether or not the point moved, so the next comparison is against
                        ' this fix.
                        AppLstGps = CurPnt

                        WasUpd = True : LstTim = Now

                    End If

                End If
            Next

        End If

    End Sub

    ''' <summary>
    ''' Starts or stops the guidance timer. Starting requires a target picked through GuiPik.
    ''' </summary>
    Private Sub GuiBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GuiBtn.Click

        If Not GuiTim.Enabled Then

            If SupExtPoint3d.IsValid(GuiTar) Then

                GuiBtn.Image = ImgLst.Images.Item("StopBlack")
                TooTip.SetToolTip(GuiBtn, "Stop Guidance")
                GuiTim.Enabled = True

            Else

                MsgBox("No Target Picked")

            End If

        Else

            GuiBtn.Image = ImgLst.Images.Item("PlayBlack")
            TooTip.SetToolTip(GuiBtn, "Start Guidance")
            GuiTim.Enabled = False

        End If

    End Sub

    ''' <summary>
    ''' Target point for guidance, set by GuiPik_Click.
    ''' </summary>
    Dim GuiTar As Point3d = Nothing

    ''' <summary>
    ''' The form is disabled and the drawing window activated so the point prompt gets focus and the
    ''' panel cannot be clicked while the prompt is waiting.
    ''' </summary>
    Private Sub GuiPik_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GuiPik.Click

        Me.Enabled = False

        AppActivate(Caption(ActEdt))

        Dim TarOpt As New PromptPointOptions(vbCrLf & "DS> Pick Target Point: ")
        Dim TarPnt As PromptPointResult = ActEdt.GetPoint(TarOpt)

        If TarPnt.Status = PromptStatus.OK Then

            GuiTar = TarPnt.Value
            ' A triangle of size 10 marks the picked target in the drawing.
            DrawTriangle(ActEdt, TarPnt.Value, 10)
            ActEdt.WriteMessage(GuiTar.ToString & vbCrLf)

        End If

        Me.Enabled = True

    End Sub

    ''' <summary>
    ''' Passes the position from the previous tick as the back point, so the spoken turn angle
    ''' reflects the direction travelled since the last guidance update.
    ''' </summary>
    Private Sub GuiTim_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles GuiTim.Tick

        DirDistUpdate(CurPnt, GuiTar, LstPnt, SpkTog.Checked)
        LstPnt = CurPnt

    End Sub

    Private Sub GuiTog_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GuiTog.CheckedChanged

        GuiFrm.Visible = GuiTog.Checked

        ' Hiding the guidance frame also stops the guidance timer and resets its button, so spoken
        ' guidance cannot continue out of sight.
        If GuiTim.Enabled And GuiTog.Checked = False Then

            GuiBtn.Image = ImgLst.Images.Item("PlayBlack")
            TooTip.SetToolTip(GuiBtn, "Start Guidance")
            GuiTim.Enabled = False

        End If

    End Sub

    Private Sub GuiUpd_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GuiUpd.SelectedIndexChanged

        ' The list holds seconds. A value of "5" gives a 5000 ms guidance interval.
        GuiTim.Interval = GenStrings.ToInteger(GuiUpd.Text) * 1000

    End Sub

    ''' <summary>
    ''' Handles periodic housekeeping: the status line, the warning panel animation, and stopping
    ''' the session when the panel is hidden.
    ''' </summary>
    Private Sub MasTim_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles MasTim.Tick

        If WasUpd Then
            ' The age is measured when this tick runs, so it shows how long ago the fix was
            ' accepted. Three seconds after a fix with 8 satellites it reads "8 Satellites, 3.0
            ' Seconds".
            UpdInf.Text = LstSat.ToString & " Satellites, " & Now.Subtract(LstTim).TotalSeconds.ToString("0.0") & " Seconds"
            WasUpd = Nothing
        End If

        If WrnFrm.Visible Then
            If Now.Subtract(FrmOpn).TotalSeconds > 15 Then
                ' Shrinks the warning panel 5 pixels at a time, with DoEvents between steps so
                ' each height is painted, then hides it.
                For I As Integer = WrnFrm.Height To 0 Step -5
                    WrnFrm.Height = I : DoEvents()
                Next : WrnFrm.Visible = Nothing
            End If
        End If

        ' When the hosting panel is hidden while tracking, the session is stopped through the same
        ' code the stop button uses, and the dot is cleared.
        If Not AppCommand.GpsTrk.Visible Then
            If GpsTim.Enabled Then
                GpsAct_Click(Nothing, Nothing)
                DrawClear(ActEdt)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Inserts the "GeoPosMrk" block at the current fix, scaled by TEXTSIZE, and fills its NAME and
    ''' NOTES attributes from the marker fields.
    ''' </summary>
    Private Sub MrkPos_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MrkPos.Click

        If IsValid(CurPnt) Then

            Using ADC As DocumentLock = Application.DocumentManager.MdiActiveDocument.LockDocument

                Using ACT As Transaction = ActDbs.TransactionManager.StartTransaction

                    Dim BTR As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
                    Dim TxtHgt As Double = CDbl(Application.GetSystemVariable("TEXTSIZE"))
                    Dim BlkNam As String = "GeoPosMrk"

                    ' Nothing is inserted if the block cannot be loaded from the data folder. The
                    ' transaction is still committed with no changes.
                    If LoadFromPath(MapDefault.GenDatFol, BlkNam) Then

                        Dim BLT As BlockTable = ActDbs.BlockTableId.GetObject(OpenMode.ForRead)
                        Dim BTD As BlockTableRecord = BLT(BlkNam).GetObject(OpenMode.ForRead, False)
                        Dim BRF As New BlockReference(CurPnt, BLT(BlkNam))

                        Using BRF
                            BRF.SetDatabaseDefaults()
                            BRF.ScaleFactors = New Scale3d(TxtHgt, TxtHgt, TxtHgt)
                            BTR.AppendEntity(BRF)
                            ACT.AddNewlyCreatedDBObject(BRF, True)

                            ' Attribute references are not created automatically with a block
                            ' reference, so each definition in the block is copied into a new
                            ' reference and appended.
                            If BTD.HasAttributeDefinitions Then
                                For Each AttOid As ObjectId In BTD
                                    Dim AttEnt As Entity = ACT.GetObject(AttOid, OpenMode.ForWrite)
                                    If TypeOf AttEnt Is AttributeDefinition Then
                                        Dim AttDef As AttributeDefinition = AttEnt
                                        Using AttDef
                                            Using AttRef As New AttributeReference
                                                AttRef.SetDatabaseDefaults()
                                                ' Using the block transform places each attribute
                                                ' relative to the inserted, scaled block.
                                                AttRef.SetAttributeFromBlock(AttDef, BRF.BlockTransform)
                                                Select Case AttRef.Tag.ToUpper
                                                    Case "NAME" : AttRef.TextString = MrkNam.Text
                                                    Case "NOTES" : AttRef.TextString = MrkDes.Text
                                                End Select
                                                BRF.AttributeCollection.AppendAttribute(AttRef)
                                                ACT.AddNewlyCreatedDBObject(AttRef, True)
                                                If AttRef.HasFields Then FieldUpdate(AttRef, BRF.ObjectId)
                                            End Using
                                        End Using
                                    End If
                                Next
                            End If
                        End Using

                    End If

                    ACT.Commit()

                End Using

            End Using

            ActEdt.UpdateScreen()

            ' Numeric names count up after each mark, so "7" becomes "8" and the next mark is
            ' numbered in sequence. Text names stay as they are.
            If IsNumeric(MrkNam.Text) Then MrkNam.Text = GenStrings.ToInteger(MrkNam.Text) + 1

        End If

    End Sub

    Private Sub MrkTog_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MrkTog.CheckedChanged

        MrkFrm.Visible = MrkTog.Checked

    End Sub

    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click

        ShowHelp(ActEdt, ObjKey)

    End Sub

    Private Sub SysVarChanged(ByVal sender As Object, ByVal e As Autodesk.AutoCAD.ApplicationServices.SystemVariableChangedEventArgs)

        ' A change to any variable whose name ends in USERS5 triggers a full reload, which also
        ' re-reads DwgSys through DwgCodeGet.
        If e.Name.ToUpper.EndsWith("USERS5") Then
            DocActivated(Nothing, Nothing)
            EchoString(ActEdt, "DS> Detected Active Drawing System Change!", True)
        End If

    End Sub

    Private Sub SpkTog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SpkTog.Click

        ' Speaks a short confirmation only when speech is switched on, not when it is switched
        ' off.
        If SpkTog.Checked Then

            Dim BegStr As String = "Speech Enabled"
            GenSpeech.Speak(BegStr, 0)

        End If

    End Sub

    Private Sub SurTog_CheckedChanged1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SurTog.CheckedChanged

        SurFrm.Visible = SurTog.Checked

    End Sub

    ''' <summary>
    ''' Toggles recording between running and paused. Points already in TrkLst are kept while
    ''' paused.
    ''' </summary>
    Private Sub TrkBeg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrkBeg.Click

        If TrkAct = False Then

            TrkBeg.Image = ImgLst.Images.Item("PauseBlack")
            TooTip.SetToolTip(TrkBeg, "Pause Track Recording")
            TrkAct = True

        Else

            TrkBeg.Image = ImgLst.Images.Item("PlayBlack")
            TooTip.SetToolTip(TrkBeg, "Start Track Recording")
            TrkAct = False

        End If

        ' The stop button is shown in its active image once recording has been started or paused.
        TrkEnd.Image = ImgLst.Images.Item("StopBlack")

    End Sub

    ''' <summary>
    ''' Writes the recorded points to model space as a 3D polyline, tags it, then resets the
    ''' recording state.
    ''' </summary>
    Private Sub TrkEnd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrkEnd.Click

        TrkBeg.Image = ImgLst.Images.Item("PlayBlack")
        TooTip.SetToolTip(TrkBeg, "Start Track Recording")
        TrkEnd.Image = ImgLst.Images.Item("StopGray")

        If TrkLst.Count > 0 Then

            Using ADC As DocumentLock = Application.DocumentManager.MdiActiveDocument.LockDocument

                Dim TrkOid As ObjectId = ObjectId.Null

                Using ACT As Transaction = ActDbs.TransactionManager.StartTransaction

                    Dim BTR As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)

                    ' SimplePoly joins the fixes with straight segments in the order they were
                    ' recorded. The final False leaves the polyline open.
                    Using TrkPln As New Polyline3d(Poly3dType.SimplePoly, SupExtPntCollection.ToCollection(TrkLst), False)
                        TrkPln.SetDatabaseDefaults()
                        BTR.AppendEntity(TrkPln)
                        ACT.AddNewlyCreatedDBObject(TrkPln, True)
                        TrkOid = TrkPln.ObjectId
                    End Using

                    ACT.Commit()

                End Using

                ' The new polyline is opened again by its id in a second transaction, after the
                ' first has committed, to attach NAME and DESC extended data under the
                ' "DSMW_XDATA" application name.
                Using ACT As Transaction = ActDbs.TransactionManager.StartTransaction

                    Dim TrkEnt As Entity = TrkOid.GetObject(OpenMode.ForRead)
                    Dim TrkDat As New Dictionary(Of String, String)

                    With TrkDat
                        .Add("NAME", TrkNam.Text)
                        .Add("DESC", TrkDes.Text)
                    End With

                    SupExtEntity.SetExtended(TrkEnt, TrkDat, "DSMW_XDATA")

                    ACT.Commit()

                End Using

            End Using

        End If

        ' Runs even when no points were recorded, so ending always empties the list and leaves
        ' recording off.
        TrkLbl.Text = "..." : TrkLst.Clear() : TrkAct = Nothing

    End Sub

    ''' <summary>
    ''' True while fixes are being appended to TrkLst.
    ''' </summary>
    Private TrkAct As Boolean = Nothing

    ''' <summary>
    ''' Fixes collected during recording, in order. It is converted into the polyline vertices in
    ''' TrkEnd_Click.
    ''' </summary>
    Private TrkLst As New List(Of Point3d)

    Private Sub TrkTog_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrkTog.CheckedChanged

        TrkFrm.Visible = TrkTog.Checked

    End Sub

    ''' <summary>
    ''' Shows the direction and distance from BasPnt to ForPnt. When speech is on, it also speaks a
    ''' turn hint based on BakPnt and then the distance rounded to whole units.
    ''' </summary>
    Public Sub DirDistUpdate(ByVal BasPnt As Point3d, ByVal ForPnt As Point3d, ByVal BakPnt As Point3d, ByVal CanSpk As Boolean)

        If IsValid(BasPnt) And IsValid(ForPnt) Then

            Dim ForAzi As Double = Azimuth(BasPnt, ForPnt)
            Dim ForDis As Double = Distance(BasPnt, ForPnt, False)
            ' MapDefault.GenUseAzi chooses between an azimuth and a bearing for the direction
            ' label.
            DirLab.Text = IIf(MapDefault.GenUseAzi, FmtDmsAng(ForAzi, 0), FmtBearing(ForAzi, 0, 0))
            DisLab.Text = ForDis.ToString("0.0")

            If CanSpk Then
                If IsValid(BakPnt) Then

                    Dim BakAzi As Double = Azimuth(BasPnt, BakPnt)
                    Dim ForAzi2 As Double = Azimuth(BasPnt, ForPnt)
                    Dim ForDif As Double = Angle3P(BasPnt, BakPnt, ForPnt, True)
                    ' The angle at BasPnt between the back and forward points is offset by 180, so
                    ' continuing straight gives about 0. With ForDif 210, ForAng is 30 and is
                    ' spoken as "30 degrees right". With 150 it is "30 degrees left".
                    Dim ForAng As Double = Abs(ForDif) - 180
                    Dim ForDeg As Integer = GenDouble.ToInteger(RoundBy(ForAng, 5))

                    ' Turns of 5 degrees or less after rounding are not spoken, which keeps small
                    ' wobbles from triggering speech.
                    If Abs(ForDeg) > 5 Then
                        Dim ForDir As String = IIf(ForDeg < 0, "left", "right")
                        Dim ForStr As String = Abs(ForDeg).ToString & " degrees " & ForDir
                        GenSpeech.Speak(ForStr, 0)
                    End If

                End If

                Dim DisStr As String = GenDouble.ToInteger(ForDis).ToString & " feet"
                GenSpeech.Speak(DisStr, 0)

                ' Refreshes the drawing and processes pending messages after speaking, so the
                ' labels and screen catch up before the next tick.
                ActEdt.UpdateScreen() : DoEvents()

            End If

        End If

    End Sub

#End Region

End Class
