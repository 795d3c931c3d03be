Imports System.IO
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp.GenStrings
Imports DotNetSupp.GenForms
Imports DotNetSupp.GenRegistry
Imports DotNetSupp.GenMath
Imports DotNetSupp.GenSystem
Imports TorneTix.SupExtEditor
Imports TorneTix.SupExtDatabase
Imports TorneTix.Project
Imports TorneTix.AppSupport

''' <summary>
''' Every way of choosing a system (typing a name or EPSG number, the list, a DWG or a PRJ file)
''' ends by putting a name in SysNam and calling SysNam_Validated. That call fills in the EPSG
''' number, units and description. Nothing is written to the drawing until OK is pressed.
''' </summary>
Public Class PrjDwgSysSet

    ''' <summary>
    ''' This key is both the registry sub-key for the option check boxes and the help topic passed
    ''' to ShowHelp, so renaming it changes both.
    ''' </summary>
    Private ObjKey As String = "PrjDwgSys"

    ''' <summary>
    ''' Options are saved on every close, including Cancel and the window close box, not only after
    ''' OK.
    ''' </summary>
    Private Sub MainForm_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        'Save parameters
        RegPutValue("MapWorks", ObjKey, "DrwExt", DrwExt.Checked)
        RegPutValue("MapWorks", ObjKey, "GeoMrk", GeoMrk.Checked)
        RegPutValue("MapWorks", ObjKey, "SetUni", SetUni.Checked)
        RegPutValue("MapWorks", ObjKey, "ZomExt", ZomExt.Checked)

    End Sub

    '-------------------------------------------------------------------------------------------------------

    Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click

        'If the system information is known     
        If IsValid(SysNam.Text) Then

            'Instigate the transaction manager 
            Using docTrans As Transaction = ActDbs.TransactionManager.StartTransaction

                'Open Model Space 
                Dim ModSpc As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)

                'If we can save the PRJ string 
                If DwgCodeSet(SysNam.Text) Then

                    'Get the PRJ string details 
                    Dim PrjDat As PrjDatRec = Project.SystemDetails(SysNam.Text)

                    'If the system details are valid
                    If PrjDat.ValRes Then

                        'Turn on geographic markers 
                        Application.SetSystemVariable("GEOMARKERVISIBILITY", IIf(GeoMrk.Checked, 1, 0))

                        'Zoom window to system extents 
                        If ZomExt.Checked Then

                            'Zoom to the defined window 
                            EchoString(ActEdt, "DS> Zoom Window (" & Format(PrjDat.CrdMin.X, "0.0000") & "," & Format(PrjDat.CrdMin.Y, "0.0000") & ") (" &
                                                                     Format(PrjDat.CrdMax.X, "0.0000") & "," & Format(PrjDat.CrdMax.Y, "0.0000") & ")", True)
                            ZoomWindow(ActEdt, PrjDat.CrdMin, PrjDat.CrdMax, 0.05F)

                            'Draw a rectangle to represent the projection system 
                            Dim PlnCol As Integer : PlnCol = 1
                            ' These are the two corners not held in PrjDat. For min (0,0) and max
                            ' (10,5) they are (0,5) and (10,0), giving the path min, (0,5), max,
                            ' (10,0), back to min.
                            Dim PlnNwMn As Point3d = New Point3d(PrjDat.CrdMin.X, PrjDat.CrdMax.Y, 0.0)
                            Dim PlnMxSt As Point3d = New Point3d(PrjDat.CrdMax.X, PrjDat.CrdMin.Y, 0.0)

                            'Draw the extents 
                            ActEdt.DrawVector(PrjDat.CrdMin, PlnNwMn, PlnCol, True) : ActEdt.DrawVector(PlnNwMn, PrjDat.CrdMax, PlnCol, True)
                            ' DrawVector graphics are temporary and are not stored in the drawing,
                            ' so a later redraw or regen may clear them. Colour 1 is red.
                            ActEdt.DrawVector(PrjDat.CrdMax, PlnMxSt, PlnCol, True) : ActEdt.DrawVector(PlnMxSt, PrjDat.CrdMin, PlnCol, True)

                            'Update the screen 
                            Application.UpdateScreen()

                        End If

                        'Draw extents 
                        If DrwExt.Checked Then

                            'Create new polyline 
                            Using PlyLin As New Polyline

                                ' The corners follow the same order as the temporary outline.
                                ' Closed adds the fourth edge back to the first vertex, and zero
                                ' bulge and widths keep every edge straight.
                                With PlyLin
                                    .SetDatabaseDefaults() : .AddVertexAt(0, New Point2d(PrjDat.CrdMin.X, PrjDat.CrdMin.Y), 0, 0, 0)
                                    .AddVertexAt(1, New Point2d(PrjDat.CrdMin.X, PrjDat.CrdMax.Y), 0, 0, 0)
                                    .AddVertexAt(2, New Point2d(PrjDat.CrdMax.X, PrjDat.CrdMax.Y), 0, 0, 0)
                                    .AddVertexAt(3, New Point2d(PrjDat.CrdMax.X, PrjDat.CrdMin.Y), 0, 0, 0)
                                    .Closed = True
                                End With

                                'Write to model space 
                                ModSpc.AppendEntity(PlyLin) : docTrans.AddNewlyCreatedDBObject(PlyLin, True)

                            End Using

                        End If

                        'Report the coordinate system has been loaded
                        EchoString(ActEdt, "DS> Coordinate System [" & SysNam.Text & "] Set Current.", True)

                        'Stamp the drawing with the time of the change 
                        Application.SetSystemVariable("USERS5", Now.ToString("yyyy-MM-ddHH:mm:ss") & Rnd() * 100)

                        'Set the drawing units to system units 
                        If SetUni.Checked Then

                            'Set the units 
                            Dim RegUni As Integer = SysUni.Tag : If RegUni = 21 Then RegUni = 0

                            'Set the units system variables 
                            Application.SetSystemVariable("INSUNITS", RegUni)  ' Set engineering units 
                            Application.SetSystemVariable("AUNITS", 0)         ' Decimal Degrees 
                            Application.SetSystemVariable("AUPREC", 4)         ' 0.0000 in decimal degrees 
                            Application.SetSystemVariable("LUNITS", 2)         ' Decimal units 
                            Application.SetSystemVariable("LUPREC", 4)         ' 0.0000 in decimal units 
                            Application.SetSystemVariable("ANGDIR", 1)         ' Clockwise angles 
                            ' ANGBASE takes radians, so 90 degrees is passed as about 1.5708. With
                            ' ANGDIR 1, an angle of 0 points north and 90 points east.
                            Application.SetSystemVariable("ANGBASE", Deg2Rad(90)) ' Zero angle is due north 
                            Application.SetSystemVariable("SNAPANG", 0.0)      ' Set the snap angle to zero / 0 

                        End If

                        'Save registry key 
                        RegPutValue("MapWorks", "PrjGenSet", "LstSrc", SysNam.Text)
                        ' Close does not leave this method, so the commit below still runs after
                        ' the form has closed.
                        Close()

                    Else
                        ' The details are looked up again at this point. If they are not valid,
                        ' the form stays open and the transaction is still committed.
                        MsgBox("Invalid System Specified", MsgBoxStyle.Exclamation)
                    End If

                Else
                    ' The form stays open and the transaction is still committed.
                    MsgBox("Unable to save system", MsgBoxStyle.Exclamation, Text)
                End If

                'Commit changes 
                docTrans.Commit()
            End Using

        Else
            ' An empty name opens no transaction and changes nothing in the drawing.
            MsgBox("No System Designated", MsgBoxStyle.Exclamation, Text)
        End If

    End Sub

    '-------------------------------------------------------------------------------------------------------

    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click

        'Close the interface
        Close()

    End Sub

    '-------------------------------------------------------------------------------------------------------

    Private Sub DwgSel_Click(sender As Object, e As EventArgs) Handles DwgSel.Click

        'Instigate the dialogue 
        Using OpnFilDlg As New OpenFileDialog

            'Set up a single file selection 
            With OpnFilDlg
                .Filter = "CAD Drawing Files (*.dwg)|*.dwg"
                .Title = "Select DWG File"
                .Multiselect = False
            End With

            'If the user selected a drawing 
            If OpnFilDlg.ShowDialog = DialogResult.OK Then

                'Define variables 
                Dim Stable As String = ""

                'Get the code
                Dim DwgFile As String = OpnFilDlg.FileName

                'Reads the drawing into the database 
                Using FilDwgDbs As New Database(False, True)

                    'Read file 
                    FilDwgDbs.ReadDwgFile(DwgFile, FileOpenMode.OpenForReadAndAllShare, True, "")
                    ' CloseInput(True) reads every object into memory and releases the file. This
                    ' ends the shared read access taken by OpenForReadAndAllShare before the
                    ' record is read.
                    FilDwgDbs.CloseInput(True)

                    'Instigate the transaction 
                    Using docTrans As Transaction = FilDwgDbs.TransactionManager.StartTransaction

                        'Update the user 
                        EchoString(ActEdt, "DS> Obtaining Drawing System ... ", False) : DoEvents()

                        'get the result buffer 
                        Using IteXRcd As ResultBuffer = XRecordGet(FilDwgDbs, "MapWorks", "ProjCode")

                            'Get the stable value 
                            If Not IteXRcd Is Nothing Then

                                'Get the result 
                                If IteXRcd.AsArray(0).Value.ToString = "2.0A" Then

                                    'Get the elements 
                                    Dim Number As Integer = IteXRcd.AsArray(1).Value

                                    'Get the format 
                                    Stable = FindAliasFromEpsg(Number)

                                ElseIf IteXRcd.AsArray(0).Value.ToString = "7.0" Then

                                    'Get the format 
                                    Stable = IteXRcd.AsArray(1).Value

                                End If

                            End If

                        End Using

                        ' Done is reported even when the record is missing or has an unknown
                        ' format. In that case Stable stays empty and the name box is left as it
                        ' was.
                        EchoString(ActEdt, "DS> Obtaining Drawing System ... Done.", True) : DoEvents()

                        'Commit changes 
                        docTrans.Commit()

                    End Using

                End Using

                'If a drawing was chosen try and import 
                If IsValid(Stable) Then

                    'Set the Source 
                    SysNam.Text = Stable

                    'Validate the system 
                    SysNam_Validated(Nothing, Nothing)

                End If

            End If

        End Using

    End Sub

    '-------------------------------------------------------------------------------------------------------

    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'Set the dark theme if started 
        If DarkTheme(ActEdt) Then SetDark(Me, AppUseBlu)

        'Add the version number to the form name
        If Not Diagnostics.Debugger.IsAttached Then Me.Text = "MapWorks " & Me.Text

        'Get parameters 
        DrwExt.Checked = RegGetValue("MapWorks", ObjKey, "DrwExt", False)
        GeoMrk.Checked = RegGetValue("MapWorks", ObjKey, "GeoMrk", False)
        ' The defaults and key names must match those written in FormClosing. Only SetUni starts
        ' checked when nothing is stored yet.
        SetUni.Checked = RegGetValue("MapWorks", ObjKey, "SetUni", True)
        ZomExt.Checked = RegGetValue("MapWorks", ObjKey, "ZomExt", False)

        'Instigate the transaction manager 
        Using docTrans As Transaction = ActDbs.TransactionManager.StartTransaction

            'Get the current system 
            SysNam.Text = DwgCodeGet()

            'Commit changes 
            docTrans.Commit()

        End Using

        'If we have the system detail tru to implant 
        SysNam_Validated(Nothing, Nothing)

        'Set read only mode if we're running under a bundle 
        If My.Application.Info.DirectoryPath.Contains(".bundle") Then SysNam.ReadOnly = True

    End Sub

    '-------------------------------------------------------------------------------------------------------

    Private Sub PrjSel_Click(sender As Object, e As EventArgs) Handles PrjSel.Click

        'Instigate the dialogue 
        Using OpnFilDlg As New OpenFileDialog

            'Set up the file selection 
            With OpnFilDlg
                .Filter = "Projection Definition Files (*.prj)|*.prj"
                .Title = "Select Projection File"
            End With

            'If the user selected a projection file 
            If OpnFilDlg.ShowDialog = DialogResult.OK Then

                'Get the code
                Dim PrjCod As String = File.ReadAllText(OpnFilDlg.FileName)

                'Evaluate and add the string to the database 
                Dim CoordSys As String = EvaluatePrjString(PrjCod)

                'If we can save the PRJ string 
                If IsValid(CoordSys) Then

                    'Set the Source 
                    SysNam.Text = CoordSys

                    'Implant the system 
                    SysNam_Validated(Nothing, Nothing)

                End If

            End If

        End Using

    End Sub

    '-------------------------------------------------------------------------------------------------------

    Private Sub SrcSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SysSel.Click

        'Get the system 
        Dim CodPrj As String = SelectSystem(SysNam.Text)

        'Implant the system
        If IsValid(CodPrj) Then : SysNam.Text = CodPrj : SysNam_Validated(Nothing, Nothing) : End If

    End Sub

    '-------------------------------------------------------------------------------------------------------

    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click

        'Show the help for this interface 
        ShowHelp(ActEdt, ObjKey)

    End Sub

    '-------------------------------------------------------------------------------------------------------

    Private Sub SysNam_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles SysNam.Validated

        'If we have a source of information 
        If IsValid(SysNam.Text) Then

            'If we have an EPSG number switch it to the name.
            If IsNumeric(SysNam.Text) Then SysNam.Text = FindAliasFromEpsg(SysNam.Text)

            'Get the PRJ details 
            Dim PrjDat As PrjDatRec = Project.SystemDetails(SysNam.Text)

            'If the system information is valid 
            If PrjDat.ValRes Then

                'Implant information 
                SysNam.Text = PrjDat.AutCod : SysNum.Text = PrjDat.EpsCod : SysDes.Text = PrjDat.DesStr

                'Set the drawing units 
                If PrjDat.SysTyp = "P" Then

                    'Set it up according to the system 
                    Select Case PrjDat.UniVal
                        ' The tag keeps the raw unit code for Accept, while the text is only a
                        ' label. Codes 2, 6 and 21 are the AutoCAD INSUNITS values for feet,
                        ' meters and US survey feet.
                        Case 2 : SysUni.Text = "INTFT"
                        Case 6 : SysUni.Text = "METER"
                        Case 21 : SysUni.Text = "SVYFT"
                        Case Else : SysUni.Text = "OTHER"
                    End Select

                    'Set the tag 
                    SysUni.Tag = PrjDat.UniVal

                Else
                    ' Non-projected systems get tag 0, which Accept then sends to INSUNITS. The
                    ' unit text is cleared as well.
                    SysUni.Tag = 0 : SysUni.Text = ""
                End If

                ' SysUni now holds the units of this system, so they are appended here. When it
                ' is empty nothing is appended.
                If IsValid(SysUni.Text) Then SysDes.Text = SysDes.Text & " " & ToCase(SysUni.Text, CaseMethod.Proper)

                'Add the system reference 
                If IsValid(PrjDat.SysRef) Then SysDes.Text = SysDes.Text & " / " & PrjDat.SysRef

            End If

        Else

            'Tidy up the interface 
            SysNum.Text = "" : SysUni.Text = "" : SysDes.Text = ""

        End If


    End Sub

    '-------------------------------------------------------------------------------------------------------

End Class
