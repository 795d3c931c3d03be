Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports DotNetSupp

Public Partial Class PlcElevLabel

    ' ================================================================================================================
    ' Class level declarations
    ' ================================================================================================================

    ' A class-level declaration of the Flag we will use to determine whether the IsInit code has executed before.
    Private IsInit As Boolean = True

    ' Polyline Object Selection Set.
    Private OidLst As New List(Of ObjectId)

    ' Form Registry Storage and Help Key 
    Private ObjKey As String = "PlcLabElv"


    ''' <summary>
    ''' For each selected polyline, builds a linetype named after its formatted elevation with that
    ''' text set in the dash pattern. Linetypes with those names are first moved off their entities
    ''' and erased, so the load below always defines them with the current settings.
    ''' </summary>
    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click
        ' With nothing selected, no transaction is started, but the screen is still updated and
        ' the form closed.
        If OidLst.Count > 0 Then

            ' Feedback to User.
            SpcFrm.Enabled = False
            ' Unique elevation strings; each becomes one linetype definition.
            Dim Splst As New List(Of String)
            ' Refreshes the count in case the selection changed since it was shown.
            SelLab.Text = "(" & OidLst.Count & ") Objects Selected"
            ' Decimals "0" gives format "0"; "2" gives "0.00", so an elevation of 123.456 becomes
            ' "123.46". This same string is both the linetype name written below and the name
            ' assigned to each polyline at the end, so both must use StrFmt.
            Dim StrFmt As String = IIf(NumDec.Text = "0", "0", "0." & StrDup(GenStrings.ToInteger(NumDec.Text), "0"))

            ' Create a Transaction within the current active Drawing Database.
            Using LckTrn As Transaction = ActDbs.TransactionManager.StartTransaction()
                ' Create a Linetype for each Polyline Elevation

                ' Loop through the Selected Object Id list.
                For Each ObjId As ObjectId In OidLst
                    ' Get the Polyline from its Object Id.
                    Dim OidPln As Polyline = ObjId.GetObject(OpenMode.ForWrite)
                    ' Elevation of the Polyline
                    Dim DblElv As Double = OidPln.Elevation
                    ' Load the Unique Polyline Elevation List.
                    GenStrings.CheckAdd(Splst, DblElv.ToString(StrFmt))
                    ' Set the Lintype to Continuous
                    OidPln.Linetype = "Continuous"
                    ' Generate a new Line for each Vertical.
                    OidPln.Plinegen = True
                Next
                ' Change existing Elevation Linetype Labels to Continuous
                '
                ' Get the Continuous Linetype Object Id.
                Dim LtyId As ObjectId = SymbolUtilityServices.GetLinetypeContinuousId(ActDbs)
                ' Get the current Linetype Table Id.
                Dim LtyTblId As ObjectId = ActDbs.LinetypeTableId
                ' Open the Linetype Table for Write.
                Dim LtyTbl As LinetypeTable = LtyTblId.GetObject(OpenMode.ForWrite, False)
                ' Loop through the Linetype Table, until all Linetypes are found.
                For Each Oid As ObjectId In LtyTbl
                    ' Get the Linetype Table Record.
                    Dim LtRc As LinetypeTableRecord = LckTrn.GetObject(Oid, OpenMode.ForWrite, False)
                    ' Look for Linetypes with an Elevation Polyline Name and that are not Erased.
                    If Not LtRc.IsErased AndAlso Splst.Contains(LtRc.Name) Then
                        ' Build a Selection filter for Linetypes with a name that matches one in the List.
                        Dim SelTvs As New List(Of TypedValue)
                        ' Define the Selection Type as any Entity.
                        SelTvs.Add(New TypedValue(DxfCode.Start, "*"))
                        ' Define the Selection Linetype Name to match.
                        SelTvs.Add(New TypedValue(DxfCode.LinetypeName, LtRc.Name))
                        ' Create a Selection Filter from the List.
                        Dim SelFlt As New SelectionFilter(SelTvs.ToArray)
                        ' Make the Selection on all matching Entities.
                        Dim SelRes As PromptSelectionResult = ActEdt.SelectAll(SelFlt)
                        ' If a Selection was made, 
                        If SelRes.Status = PromptStatus.OK Then
                            ' Loop through a Object Id Of each selected Entity.
                            For Each Oid2 As ObjectId In SelRes.Value.GetObjectIds
                                ' Open each Entity for Write.
                                Dim Ent As Entity = Oid2.GetObject(OpenMode.ForWrite)
                                ' Change the Linetype to Continuous.
                                Ent.LinetypeId = LtyId
                            Next
                        End If
                        ' Rename the Linetype Table Record to erase it.
                        LtRc.Name = GenDateTime.DateTimeKey(Nothing)
                        ' Erase the Linetype Table Record.
                        LtRc.Erase()
                    End If
                Next
                ' Create a Temp File to Store Polyline Linetypes.
                Dim LinFil As String = IO.Path.GetTempPath & "tempfile.lin"
                ' Open the Temp File.
                Using LinStr As New IO.StreamWriter(LinFil, False, System.Text.Encoding.Default)
                    ' Loop throught the List of Polyline Elevations.
                    For Each Str As String In Splst
                        ' Initialize a String
                        Dim Txt As String = ""
                        ' Add Linetype File Code with Spaces
                        Txt &= "A,"
                        ' Add Line Length
                        Txt &= RunLen.Text
                        Txt &= ","
                        ' Add Gap Code and Gap Length.
                        Txt &= "-" & GapVal.Text
                        ' A negative length in a dash pattern is a gap, and the bracketed text
                        ' descriptor follows it.
                        Txt &= ",["
                        ' Add Linetype Text Delimiter
                        Txt &= """"
                        ' Add the Polylilne Elevation Text
                        Txt &= Str
                        ' Add Linetype Text Delimiter
                        Txt &= """"
                        Txt &= ","
                        ' Add Text Font Style.
                        Txt &= StyLst.Text
                        ' The style name comes from the style dictionary list filled in Load.
                        Txt &= ","
                        ' Add Text Scale.
                        Txt &= "S=" & SclVal.Text
                        Txt &= ","
                        ' Add Text Rotation
                        Txt &= "R=" & RotVal.Text
                        Txt &= ","
                        ' Add Text Offset in X
                        Txt &= "X=-" & XofVal.Text
                        ' The minus sign is always written ahead of the entered value, so the text
                        ' is shifted the opposite way to the number shown.
                        Txt &= ","
                        ' Add Text Offset in Y
                        Txt &= "Y=-" & YofVal.Text
                        ' Closes the text descriptor; the pattern then ends with the trailing gap.
                        Txt &= "]"
                        ' The gap after the text grows with its character count, e.g. "123.46" is
                        ' 6 characters, and 6 × 0.080 gives "-0.480".
                        Txt &= ","
                        ' Make the Gap a little bit bigger than the Polyline Elevation String.
                        ' Add a Gap code and a Gap Length based on the Polyline Elevation.
                        Txt &= "-" & Format(Len(Str) * CDbl(WidVal.Text), "0.000")
                        ' Write the Linetype Definition
                        LinStr.WriteLine("*" & Str & ",-----" & Str & "-----")
                        ' Add the Polyline Elevation
                        LinStr.WriteLine(Txt)
                    Next
                    ' Close the File.
                    LinStr.Close()
                End Using
                ' Load the Linetypes.
                ActDbs.LoadLineTypeFile("*", LinFil)
                ' Remove the Temp File
                IO.File.Delete(LinFil)
                ' Change the Polyline to the Label Text.
                For Each Oid As ObjectId In OidLst
                    ' Get the Polyline.
                    Dim OidPln As Polyline = Oid.GetObject(OpenMode.ForWrite)
                    ' Set the Polyline Linetype to the Polyline Elevation.
                    OidPln.Linetype = OidPln.Elevation.ToString(StrFmt)
                    ' Set the Scale
                    OidPln.LinetypeScale = GenStrings.ToDouble(ObjScl.Text)
                Next
                ' Commit the changes and dispose of the transaction.
                LckTrn.Commit()
            End Using

            ' Feedback to User.
            SpcFrm.Enabled = True
        End If
        ' Feedback to User.
        ActEdt.UpdateScreen()
        ' Close the Form
        Close()
    End Sub


    ''' <summary>
    ''' The OK and Cancel buttons carry DialogResult values, but both handlers close the form
    ''' explicitly.
    ''' </summary>
    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        Close()
    End Sub


    ''' <summary>
    ''' This runs on every close, including Cancel and Escape, so settings are kept even when
    ''' nothing is labelled. Values are stored as the controls show them, e.g. "3.000".
    ''' </summary>
    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Save Settings that are not saved when the OK Button is clicked.
        GenRegistry.RegPutValue("MapWorks", ObjKey, "RunLen", RunLen.Text)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "ObjScl", ObjScl.Text)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "GapVal", GapVal.Text)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "WidVal", WidVal.Text)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "SclVal", SclVal.Text)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "RotVal", RotVal.Text)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "XofVal", XofVal.Text)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "YofVal", YofVal.Text)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "StyLst", StyLst.Text)
        GenRegistry.RegPutValue("MapWorks", ObjKey, "NumDec", NumDec.Text)
    End Sub


    ''' <summary>
    ''' This fires only because KeyPreview is set at the end of Load.
    ''' </summary>
    Private Sub MainForm_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Close()
        End If
    End Sub


    ''' <summary>
    ''' Saved numbers are restored before the lists are filled. The style is restored only after
    ''' StyLst is filled, because a DropDownList can only show text that matches an item.
    ''' </summary>
    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Set the Forms Display Theme Colors
        If SupExtEditor.DarkTheme(ActEdt) Then GenForms.SetDark(Me, AppSupport.AppUseBlu)
        ' If not running under the Debugger ...
        If Not Debugger.IsAttached Then
            ' Prefix the Form Title with the Application Name.
            Text = "MapWorks " & Text
        End If
        ' Set the Form Data back to where the User last left it in their last use of this Form ....
        RunLen.Text = GenRegistry.RegGetValue("MapWorks", ObjKey, "RunLen", "3.000")
        ObjScl.Text = GenRegistry.RegGetValue("MapWorks", ObjKey, "ObjScl", "1.000")
        GapVal.Text = GenRegistry.RegGetValue("MapWorks", ObjKey, "GapVal", "0.135")
        WidVal.Text = GenRegistry.RegGetValue("MapWorks", ObjKey, "WidVal", "0.080")
        SclVal.Text = GenRegistry.RegGetValue("MapWorks", ObjKey, "SclVal", "0.100")
        RotVal.Text = GenRegistry.RegGetValue("MapWorks", ObjKey, "RotVal", "0.000")
        XofVal.Text = GenRegistry.RegGetValue("MapWorks", ObjKey, "XofVal", "0.100")
        YofVal.Text = GenRegistry.RegGetValue("MapWorks", ObjKey, "YofVal", "0.050")
        ' The default "0" matches the first item in NumDec.
        NumDec.Text = GenRegistry.RegGetValue("MapWorks", ObjKey, "NumDec", "0")
        ' Load the Form Control Lists ....
        Using LckTrn As Transaction = ActDbs.TransactionManager.StartTransaction()
            ' Load Layers
            SelLay.Items.AddRange(ActDbs.LayerList(False).ToArray)
            ' Font Styles
            StyLst.Items.AddRange(ActDbs.StyleDictionary(False).KeyArray)
            ' The transaction is only read here; it is committed so it closes normally.
            LckTrn.Commit()
        End Using
        ' Set the Form Data back to where the User last left it in their last use of this Form ....
        Dim StyTxt As String = GenRegistry.RegGetValue("MapWorks", ObjKey, "StyLst", "Standard")
        ' If the saved style no longer exists in this drawing, the first style in the list is
        ' used.
        If StyLst.Items.Contains(StyTxt) Then StyLst.Text = StyTxt Else StyLst.SelectedIndex = 0
        ' Permit use of the Escape Key to leave the Form.
        KeyPreview = True
        ' The Form is Initialized and Ready to Execute
        IsInit = False
    End Sub


    Private Sub SelLay_SelectedIndexChanged(sender As Object, e As EventArgs) Handles SelLay.SelectedIndexChanged
        ' Select all Polylines on the chosen Layer.
        ' Selection Filter for Polylines.
        Dim FltTvs As New List(Of TypedValue)
        ' LWPOLYLINE entities open as Polyline, which Accept_Click relies on when it reads
        ' Elevation.
        FltTvs.Add(New TypedValue(DxfCode.Start, "LWPOLYLINE"))
        FltTvs.Add(New TypedValue(DxfCode.LayerName, SelLay.Text))
        Dim SelFlt As New SelectionFilter(FltTvs.ToArray)
        Dim SelRes As PromptSelectionResult = ActEdt.SelectAll(SelFlt)
        If SelRes.Status = PromptStatus.OK Then
            ' The list is replaced, not merged. If no polylines are on the layer, the status is
            ' not OK and the earlier selection stays.
            OidLst = New List(Of ObjectId)(SelRes.Value.GetObjectIds)
            SelLab.Text = "(" & OidLst.Count & ") Objects Selected"
        End If
    End Sub


    ''' <summary>
    ''' The form is hidden so the drawing can be picked in. A cancelled pick keeps the earlier
    ''' selection.
    ''' </summary>
    Private Sub SelPol_Click(sender As Object, e As EventArgs) Handles SelPol.Click
        ' Hide the Current Form, and Pick the Objects to Label.
        ActEdt.FormHide(Me, False)
        ' Selection Filter for Polylines.
        Dim FltTvs As New List(Of TypedValue)
        FltTvs.Add(New TypedValue(DxfCode.Start, "LWPOLYLINE"))
        ' User Prompt
        ActEdt.EchoString("DS> Select Objects ...", True)
        Dim SelFlt As New SelectionFilter(FltTvs.ToArray)
        Dim SelRes As PromptSelectionResult = ActEdt.GetSelection(SelFlt)
        If SelRes.Status = PromptStatus.OK Then
            OidLst = New List(Of ObjectId)(SelRes.Value.GetObjectIds)
            SelLab.Text = "(" & OidLst.Count & ") Objects Selected"
        End If
        ' Redisplay the Form
        ActEdt.FormShow(Me, False)
    End Sub


    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        ' ObjKey is both the help key and the registry key for this form.
        ActEdt.ShowHelp(ObjKey)
    End Sub

End Class
