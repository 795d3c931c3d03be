' Runs a settings wizard for publishing drawing content as Leaflet, Google Maps or KML output. A
' tab control with hidden headers is stepped by the Back and Next buttons, and the route through
' the tabs follows the output checkboxes. Load restores every control from the registry under
' "MapWorks" and ObjKey, and FormClosing writes the same names back, so each setting carries over
' to the next session. OrgCap is set in Load and reused by both navigation handlers to build the
' caption. Finish runs one generator and closes the form, which triggers the save.
#Region " Imports "

Imports System.IO
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.DatabaseServices

Imports DotNetSupp

#End Region

Partial Public Class MapPublish
    Inherits System.Windows.Forms.Form

#Region " Private Declarations "

#End Region

#Region " Controls "

#End Region


#Region "Events"

    ''' <summary>
    ''' Writes every control value back under the same names that MainForm_Load reads, so each
    ''' setting carries over to the next session. This runs on every close, including Escape and the
    ''' close after Finish.
    ''' </summary>
    Private Sub MainForm_FormClosing(ByVal sndr As System.Object, _
                                     ByVal evnt As System.Windows.Forms.FormClosingEventArgs) _
                                 Handles Me.FormClosing

        ' Boolean checkbox states are stored as they are and read back with the same Boolean
        ' defaults in Load.
        GenRegistry.RegPutValue("MapWorks", ObjKey, "OutKml", OutKml.Checked)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "OutLea", OutLea.Checked)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "OutGmp", OutGmp.Checked)

        GenRegistry.RegPutValue("MapWorks", ObjKey, "GmpKey", GmpKey.Text)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "GmpOpt", GmpOpt.SelectedIndex)

        GenRegistry.RegPutValue("MapWorks", ObjKey, "GeoUsd", GeoUsd.Checked)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "GeoUsl", GeoUsl.Checked)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "GeoEdg", GeoEdg.Checked)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "GeoFno", GeoFno.Checked)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "GeoFal", GeoFal.Checked)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "GeoFda", GeoFda.Checked)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "GeoFpv", GeoFpv.Value)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "ColAdj", ColAdj.Value)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "LinWid", LinWid.Value)

        GenRegistry.RegPutValue("MapWorks", ObjKey, "LeaBak", LeaBak.Text)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "FntNam", FntNam.Text)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "FntSiz", FntSiz.Text)
        ' Colors are stored as ARGB integers and rebuilt with Color.FromArgb in Load.
        GenRegistry.RegPutValue("MapWorks", ObjKey, "FtrBak", FtrBak.BackColor.ToArgb)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "FtrFor", FtrFor.BackColor.ToArgb)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "FtrHgt", FtrHgt.Value)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "FtrTxt", FtrTxt.Text)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "HdrBak", HdrBak.BackColor.ToArgb)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "HdrFor", HdrFor.BackColor.ToArgb)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "HdrHgt", HdrHgt.Value)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "HdrTxt", HdrTxt.Text)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "IndBak", IndBak.BackColor.ToArgb)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "IndFor", IndFor.BackColor.ToArgb)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "IndWid", IndWid.Value)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "IndZom", IndZom.Text)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "ShoNow", ShoNow.Checked)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "ZomIni", ZomIni.Text)

        GenRegistry.RegPutValue("MapWorks", ObjKey, "KmlLnk", KmlLnk.Checked)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "KmlEmb", KmlEmb.Checked)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "KmlWid", KmlWid.Text)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "KmlHgt", KmlHgt.Text)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "KmlAsc", KmlAsc.Checked)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "KmlZip", KmlZip.Checked)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "KmlPrp", KmlPrp.Checked)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "KmlNod", KmlNod.Checked)

        ' KmlSet is saved under the name "LstSet", not "KmlSet"; Load reads it back under that
        ' same name.
        GenRegistry.RegPutValue("MapWorks", ObjKey, "LstSet", KmlSet)

    End Sub

    ''' <summary>
    ''' Load sets KeyPreview, so Escape reaches the form even while a child control has focus;
    ''' closing this way still saves all settings.
    ''' </summary>
    Private Sub MainForm_KeyDown(ByVal sndr As System.Object, ByVal evnt As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        If evnt.KeyCode = Keys.Escape Then
            Me.Close()
        End If

    End Sub

    ''' <summary>
    ''' Back retraces the route that PrgFor_Click takes forward. With Leaflet checked, Next goes
    ''' Beg, Geo, Lea, Htm, Fin, so Back from Fin goes Htm, Lea, Geo, Beg.
    ''' </summary>
    Private Sub PrgBak_Click(ByVal sndr As System.Object, ByVal evnt As System.EventArgs) Handles PrgBak.Click

        Select Case TabCon.SelectedTab.Name
            Case "TabGeo"
                'Go From Dimension Page To first page
                TabCon.SelectedTab = TabBeg
                ' There is no tab before TabBeg, so Back is disabled here; a successful Next turns
                ' it on again.
                PrgBak.Enabled = False

            Case "TabLea"
                'Go From Leaflet Page To Dimension Page
                TabCon.SelectedTab = TabGeo

            ' If neither Leaflet nor Google Maps is checked, the tab stays where it is.
            Case "TabHtm"
                If OutLea.Checked Then
                    TabCon.SelectedTab = TabLea
                ElseIf OutGmp.Checked Then
                    TabCon.SelectedTab = TabGeo
                End If

            Case "TabKml"
                TabCon.SelectedTab = TabGeo

            ' TabFin is entered from TabHtm or TabKml, so the same output test picks the tab to
            ' return to. The Next label is set back because it was changed to "Finish" on the way
            ' in.
            Case "TabFin"
                If OutLea.Checked OrElse OutGmp.Checked Then
                    TabCon.SelectedTab = TabHtm
                Else
                    TabCon.SelectedTab = TabKml
                End If
                PrgFor.Text = "Next >"

        End Select
        ' The caption is rebuilt even when the tab did not change.
        Text = OrgCap & " - " & TabCon.SelectedTab.Text

    End Sub

    ''' <summary>
    ''' Each case either moves to another tab or fills sMsg with a reason for refusing. The shared
    ''' tail after the Select uses sMsg to decide between re-enabling Back and showing the message.
    ''' </summary>
    Private Sub PrgFor_Click(ByVal sndr As System.Object, ByVal evnt As System.EventArgs) Handles PrgFor.Click

        Dim sMsg$ = ""
        Dim bAcc As Boolean

        ' Check current Page
        Select Case TabCon.SelectedTab.Name
            Case "TabBeg"
                ' Go From Initial Page To dimension Page
                If OutGmp.Checked Then
                    ' Only a non-empty key is required; the key's content is not checked here.
                    If GmpKey.Text.Length > 0 Then
                        TabCon.SelectedTab = TabGeo
                    Else
                        sMsg = "Google API Key Blank"
                    End If
                Else
                    TabCon.SelectedTab = TabGeo
                End If

            Case "TabGeo"
                'Go From Geometry Page to the output page
                bAcc = True
                ' Because And evaluates both sides, OidLst.Count is read even when GeoUsd is
                ' unchecked, so OidLst must exist at this point.
                If GeoUsd.Checked And OidLst.Count = 0 Then
                    sMsg = "No Objects Selected"
                    bAcc = False
                End If
                If bAcc Then
                    ' Leaflet takes priority over Google Maps, and Google Maps over KML. With both
                    ' Leaflet and Google Maps checked, the route is Lea, then Htm.
                    If OutLea.Checked Then
                        TabCon.SelectedTab = TabLea
                    ElseIf OutGmp.Checked Then
                        TabCon.SelectedTab = TabHtm
                    Else
                        TabCon.SelectedTab = TabKml
                    End If
                End If

            ' Uses the same routing as TabGeo but skips the selection check.
            Case "TabPar"
                'Go From Parameter Page
                If OutLea.Checked Then
                    TabCon.SelectedTab = TabLea
                ElseIf OutGmp.Checked Then
                    TabCon.SelectedTab = TabHtm
                Else
                    TabCon.SelectedTab = TabKml
                End If

            Case "TabLea"
                'Go From Leaflet Page To Html Page
                TabCon.SelectedTab = TabHtm

            Case "TabHtm", "TabKml"
                'Go From Html or Kml Page To Finish Page
                TabCon.SelectedTab = TabFin
                ' Renaming the button signals that the next click will hit the TabFin case and
                ' generate the output.
                PrgFor.Text = "Finish"

            Case "TabFin"
                'Generate and quit
                PrgBak.Enabled = False
                PrgFor.Enabled = False

                ' Only one generator runs, tested in the order KML, Google Maps, Leaflet. This
                ' order is not the same as the navigation order above.
                If OutKml.Checked Then
                    GenerateEarth()
                ElseIf OutGmp.Checked Then
                    GenerateMaps()
                ElseIf OutLea.Checked Then
                    GenerateLeaf()
                End If
                ' Close raises FormClosing, which saves the settings just used.
                Me.Close()

        End Select

        ' If there is no error message then we must have clicked ok and moved to the next screen or the
        ' form must be closing so enable the backwards button.  If we remain on the same screen then display
        ' an error message and don't change things.
        If Not GenStrings.IsValid(sMsg) Then
            PrgBak.Enabled = True
            Me.Text = OrgCap & " - " & Me.TabCon.SelectedTab.Text
        Else
            ' On refusal, the tab, the Back button and the caption are left unchanged, and the
            ' current caption is used as the message title.
            MsgBox(sMsg, MsgBoxStyle.Exclamation, Me.Text)
        End If

    End Sub

    Private Sub ShoHlp_Click(ByVal sndr As System.Object, ByVal evnt As System.EventArgs) Handles ShoHlp.Click

        ' Help is shown for the active editor, keyed by the same ObjKey that scopes the registry
        ' settings.
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt(), ObjKey)

    End Sub

    ''' <summary>
    ''' The caption, font list, layer tree and hidden tab headers are set up first. Registry values
    ''' are then applied, and the CheckedChanged assignments among them also run OutOptionChanged.
    ''' Layer visibility is loaded last.
    ''' </summary>
    Private Sub MainForm_Load(ByVal sndr As System.Object, ByVal evnt As System.EventArgs) Handles MyBase.Load

        Dim aFam As FontFamily
        Dim pTmp As Transaction

        If SupExtEditor.DarkTheme(SupExtEditor.ActEdt) Then GenForms.SetDark(Me, AppSupport.AppUseBlu)
        ' The prefix is added before OrgCap is captured, so outside the debugger every later
        ' caption reads "MapWorks <caption> - <tab>".
        If Not Debugger.IsAttached Then
            Me.Text = "MapWorks " & Me.Text
        End If
        OrgCap = Me.Text
        Me.Text = OrgCap & " - Begin"


        ' Setup Fonts
        For Each aFam In Drawing.FontFamily.Families
            ' Fills FntNam with installed family names, so a saved FntNam value restored later
            ' matches one of these entries when that font is still installed.
            FntNam.Items.Add(aFam.Name)
        Next


        ' Now build out the layer tree based on all the layers and the current settings
        BuildAllLayers()
        ' A one-pixel item height with fixed sizing hides the tab headers, so users can move
        ' between tabs only with Back and Next.
        TabCon.ItemSize = New Size(0, 1)
        TabCon.SizeMode = TabSizeMode.Fixed


        ' Now fetch all the registry settings
        OutKml.Checked = GenRegistry.RegGetValue("MapWorks", ObjKey, "OutKml", False)
        OutLea.Checked = GenRegistry.RegGetValue("MapWorks", ObjKey, "OutLea", True)
        OutGmp.Checked = GenRegistry.RegGetValue("MapWorks", ObjKey, "OutGmp", False)

        GmpKey.Text = GenRegistry.RegGetValue("MapWorks", ObjKey, "GmpKey", "")
        ' The stored index is applied directly, so it must fall within GmpOpt's item range.
        GmpOpt.SelectedIndex = GenRegistry.RegGetValue("MapWorks", ObjKey, "GmpOpt", 0)

        GeoUsd.Checked = GenRegistry.RegGetValue("MapWorks", ObjKey, "GeoUsd", False)
        GeoUsl.Checked = GenRegistry.RegGetValue("MapWorks", ObjKey, "GeoUsl", True)
        GeoEdg.Checked = GenRegistry.RegGetValue("MapWorks", ObjKey, "GeoEdg", False)
        GeoFno.Checked = GenRegistry.RegGetValue("MapWorks", ObjKey, "GeoFno", True)
        GeoFal.Checked = GenRegistry.RegGetValue("MapWorks", ObjKey, "GeoFal", False)
        GeoFda.Checked = GenRegistry.RegGetValue("MapWorks", ObjKey, "GeoFda", False)
        GeoFpv.Value = GenRegistry.RegGetValue("MapWorks", ObjKey, "GeoFpv", 50.0)
        ColAdj.Value = GenRegistry.RegGetValue("MapWorks", ObjKey, "ColAdj", 1.0)
        LinWid.Value = GenRegistry.RegGetValue("MapWorks", ObjKey, "LinWid", 1.0)

        LeaBak.Text = GenRegistry.RegGetValue("MapWorks", ObjKey, "LeaBak", "<None>")
        FntNam.Text = GenRegistry.RegGetValue("MapWorks", ObjKey, "FntNam", "Arial")
        FntSiz.Text = GenRegistry.RegGetValue("MapWorks", ObjKey, "FntSiz", "12pt")
        ' The fallback is the control's current designer color, so the first run keeps the
        ' designer's look.
        FtrBak.BackColor = Color.FromArgb(GenRegistry.RegGetValue("MapWorks", ObjKey, "FtrBak", FtrBak.BackColor.ToArgb))
        FtrFor.BackColor = Color.FromArgb(GenRegistry.RegGetValue("MapWorks", ObjKey, "FtrFor", FtrFor.BackColor.ToArgb))
        FtrHgt.Value = GenRegistry.RegGetValue("MapWorks", ObjKey, "FtrHgt", 30)
        FtrTxt.Text = GenRegistry.RegGetValue("MapWorks", ObjKey, "FtrTxt", "")
        HdrBak.BackColor = Color.FromArgb(GenRegistry.RegGetValue("MapWorks", ObjKey, "HdrBak", HdrBak.BackColor.ToArgb))
        HdrFor.BackColor = Color.FromArgb(GenRegistry.RegGetValue("MapWorks", ObjKey, "HdrFor", HdrFor.BackColor.ToArgb))
        HdrHgt.Value = GenRegistry.RegGetValue("MapWorks", ObjKey, "HdrHgt", 50)
        ' The braced tokens in the default header text are stored and shown as literal text here.
        HdrTxt.Text = GenRegistry.RegGetValue("MapWorks", ObjKey, "HdrTxt", "<b>{FileName}</b><br>{LongDate}")
        IndBak.BackColor = Color.FromArgb(GenRegistry.RegGetValue("MapWorks", ObjKey, "IndBak", IndBak.BackColor.ToArgb))
        IndFor.BackColor = Color.FromArgb(GenRegistry.RegGetValue("MapWorks", ObjKey, "IndFor", IndFor.BackColor.ToArgb))
        IndWid.Value = GenRegistry.RegGetValue("MapWorks", ObjKey, "IndWid", 10)
        IndZom.Text = GenRegistry.RegGetValue("MapWorks", ObjKey, "IndZom", "18")
        ShoNow.Checked = GenRegistry.RegGetValue("MapWorks", ObjKey, "ShoNow", True)
        ZomIni.Text = GenRegistry.RegGetValue("MapWorks", ObjKey, "ZomIni", "16")

        KmlLnk.Checked = GenRegistry.RegGetValue("MapWorks", ObjKey, "KmlLnk", True)
        KmlEmb.Checked = GenRegistry.RegGetValue("MapWorks", ObjKey, "KmlEmb", False)
        KmlWid.Text = GenRegistry.RegGetValue("MapWorks", ObjKey, "KmlWid", "640")
        KmlHgt.Text = GenRegistry.RegGetValue("MapWorks", ObjKey, "KmlHgt", "480")
        KmlAsc.Checked = GenRegistry.RegGetValue("MapWorks", ObjKey, "KmlAsc", True)
        KmlZip.Checked = GenRegistry.RegGetValue("MapWorks", ObjKey, "KmlZip", False)
        KmlPrp.Checked = GenRegistry.RegGetValue("MapWorks", ObjKey, "KmlPrp", True)
        KmlNod.Checked = GenRegistry.RegGetValue("MapWorks", ObjKey, "KmlNod", False)
        KmlSet = GenRegistry.RegGetValue("MapWorks", ObjKey, "LstSet", "")
        ' Called only after all registry values are applied, so whatever it sets is not
        ' overwritten by the defaults above.
        LoadFile(KmlSet)

        ' Fetch layer visibility
        pTmp = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
        ' The transaction stays open while LayerVisDictionary reads the active database and is
        ' disposed at End Using without a commit.
        Using pTmp
            For Each pKvp As KeyValuePair(Of String, Boolean) In SupExtDatabase.LayerVisDictionary(SupExtDatabase.ActDbs, True)
                With GeoLay
                    Dim iInd As Integer = .Items.Add(pKvp.Key)
                    ' Each layer name is added in the dictionary's order, and its selection
                    ' follows that layer's Boolean visibility value.
                    .SetSelected(iInd, pKvp.Value)
                End With
            Next
        End Using

        ' Setup unique drawing code to add as prefix to files
        DwgCod = Project.DwgCodeGet()

        ' Setup Initialization Switches
        KeyPreview = True
        ' Cleared only after every control has been populated.
        IsInit = False

    End Sub

    ''' <summary>
    ''' Also fires during Load as the restored Checked values are applied, so FilNam reflects the
    ''' saved output choice. The Google Maps key and option controls are enabled only while OutGmp
    ''' is checked.
    ''' </summary>
    Private Sub OutOptionChanged(ByVal sndr As System.Object, ByVal evnt As System.EventArgs) _
        Handles OutKml.CheckedChanged, _
                OutGmp.CheckedChanged, _
                OutLea.CheckedChanged, _
                KmlAsc.CheckedChanged, _
                KmlZip.CheckedChanged

        ' Enable or disable items on the intro sheet based on what is checked

        GmpLb1.Enabled = OutGmp.Checked
        GmpKey.Enabled = OutGmp.Checked
        GmpBro.Enabled = OutGmp.Checked
        GmpLb2.Enabled = OutGmp.Checked
        GmpOpt.Enabled = OutGmp.Checked

        If OutKml.Checked Then
            ' The output path is the drawing's full path with a new extension. For
            ' C:\Jobs\Site.dwg with KML and KmlAsc checked, it becomes C:\Jobs\Site.kml; with
            ' KmlAsc unchecked, it becomes Site.kmz; with any other output, it becomes Site.htm.
            FilNam.Text = Path.ChangeExtension(SupExtEditor.DwgFull(SupExtEditor.ActEdt()), "." & IIf(KmlAsc.Checked, "kml", "kmz"))
        Else
            FilNam.Text = Path.ChangeExtension(SupExtEditor.DwgFull(SupExtEditor.ActEdt()), ".htm")
        End If

        If Debugger.IsAttached Then
            ' Under the debugger, the path is replaced by a fixed test name that keeps the chosen
            ' extension, for example D:\Temp\Test.kml.
            FilNam.Text = "D:\Temp\Test" & Path.GetExtension(FilNam.Text)
        End If

    End Sub


#End Region

End Class
