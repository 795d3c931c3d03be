' Lets the user keep several named layer orders in a drawing and apply one of them to the
' model-space draw order. On load, the saved orders are read from the DicNam records into WrkDic,
' and all drawing layers are read into WrkLst. Picking an order rebuilds the checked layer list
' from these two, and the move, sort, reverse and check buttons then rearrange that list. Save,
' add, copy and delete change only WrkDic, while rename and legacy conversion write to the drawing
' at once. OK pushes objects on checked layers to the bottom of the draw order, then makes the
' drawing's records match WrkDic.
Imports Autodesk.AutoCAD.DatabaseServices
Imports AcApp = Autodesk.AutoCAD.ApplicationServices.Application

''' <summary>
''' Dialog that edits named layer orders. Each order is held in WrkDic as a comma-joined list of
''' layer names. OK moves every model-space object on a checked layer to the bottom of the draw
''' order and writes the orders back to the drawing.
''' </summary>
Public Class DisOrdByLayer

#Region " Form Variables "

    ''' <summary>
    ''' Every layer name in the drawing, sorted at load. It is the full set that a selected order
    ''' and a layer scan are filled out from.
    ''' </summary>
    Private WrkLst      as List(Of String)
    ''' <summary>
    ''' Order name mapped to its comma-joined layers. It holds all pending edits until OK writes it
    ''' back, and its sorted keys give the order in which ListRefresh shows the names.
    ''' </summary>
    Private WrkDic      as New SortedDictionary(Of String, String)

    ''' <summary>
    ''' Name of a single legacy Xrecord in the named objects dictionary that holds every order as
    ''' one flat value list; only CnvOld reads it.
    ''' </summary>
    Private Const OldOne = "DSDOBYLAY10"                    'Version 1.0 Object Name
    ''' <summary>
    ''' Name of a legacy dictionary with one Xrecord per order, each headed by a format tag; only
    ''' CnvOld reads it.
    ''' </summary>
    Private Const OldTwo = "DSDOBYLAY"                      'Version 2.0 Object Name
    Private Const DicNam = "DSDOBYLAYER"

#End Region

#Region " Host Variables "

    ''' <summary>
    ''' Used both as the registry key for the splitter width and as the help topic passed to
    ''' ShowHelp.
    ''' </summary>
    Private ObjKey      as String = "ObjOrdLay"             'Registry Key Name

#End Region

#Region " Form Constructor "

    Public Sub New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#End Region

#Region " Form Event Handlers "

    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load

        Dim WrkTrn  as Transaction

        'Set Theme
        If SupExtEditor.DarkTheme(SupExtEditor.ActEdt) Then DotNetSupp.GenForms.SetDark(Me, AppSupport.AppUseBlu)

        'Adds "MapWorks" to form caption
        If Debugger.IsAttached = False Then Me.Text = "MapWorks " & Me.Text

        'Restore Last Splitter Distance
        SplCon.SplitterDistance = DotNetSupp.GenRegistry.RegGetValue("MapWorks", ObjKey, "SplCon", SplCon.Panel1.Width)

        'Load Saved Orders
        WrkTrn = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
        Using WrkTrn
            ' Each key under DicNam is one order name. Its record holds one text value per layer,
            ' which are joined back into the comma form kept in WrkDic.
            Dim KeyLst  as List(Of String) = SupExtDatabase.XRecordKeys(SupExtDatabase.ActDbs, DicNam)
            If KeyLst.Count > 0 Then
                For Each ObjNam as String in KeyLst
                    Dim DatBuf  as ResultBuffer = SupExtDatabase.XRecordGet(SupExtDatabase.ActDbs, DicNam, ObjNam)
                    If DatBuf Is Nothing = False Then
                        ' These names are listed only briefly, because ListRefresh below clears
                        ' OrdLst and refills it from WrkDic in key order.
                        OrdLst.Items.Add(ObjNam)
                        Dim WrkStr  as String = ""
                        For Each curTvl as TypedValue in DatBuf
                            ' IsValid on the running string decides whether a separator is needed,
                            ' so the first value gets no leading comma; for example "A" then "B"
                            ' gives "A,B".
                            WrkStr &= IIf(DotNetSupp.GenStrings.IsValid(WrkStr), ",", "")
                            WrkStr &= curTvl.Value
                        Next
                        WrkDic.Add(ObjNam, WrkStr)
                    End If
                Next
                ListRefresh()
            End If

            'Collect All Database Layers
            WrkLst = SupExtDatabase.LayerList(SupExtDatabase.ActDbs, False)

            'Add to Layers List Box
            WrkLst.Sort()
            ' The list starts in plain alphabetical order with nothing checked, until an order is
            ' picked or a scan is run.
            LayLst.Items.AddRange(WrkLst.ToArray)

            'Commit Changes
            WrkTrn.Commit()
        End Using

        'Add Current Date As Default
        AddNam.Text = DotNetSupp.GenDateTime.DateTimeKey

        ' Lets the form see keys before its controls do, so Escape reaches MainForm_KeyDown from
        ' any focused control.
        KeyPreview = True

    End Sub

    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        'Save Last Splitter Distance
        DotNetSupp.GenRegistry.RegPutValue("MapWorks", ObjKey, "SplCon", SplCon.Panel1.Width)

    End Sub

    Private Sub MainForm_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        If e.KeyCode = Keys.Escape Then Close()

    End Sub

#End Region

#Region " Process Layers Listbox Control "

    Private Sub LayLst_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LayLst.SelectedIndexChanged
        ' The four move buttons need a selected row, because each of them works from
        ' SelectedIndex.
        Dim WrkBol as Boolean = LayLst.SelectedItems.Count > 0
        MovBot.Enabled = WrkBol
        MovDnn.Enabled = WrkBol
        MovUpp.Enabled = WrkBol
        MovTop.Enabled = WrkBol
    End Sub

    Private Sub MovTop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MovTop.Click
        'Moves Current CheckListBox Item to Top of  List
        If LayLst.SelectedIndex > 0 Then
            ' Inserting into a CheckedListBox adds the row unchecked, so the check state is read
            ' first and put back on the moved copy.
            Dim ChkBol as Boolean = LayLst.GetItemChecked(LayLst.SelectedIndex)
            LayLst.Items.Insert(0, LayLst.Items(LayLst.SelectedIndex))
            LayLst.Items.RemoveAt(LayLst.SelectedIndex)
            LayLst.SetItemChecked(0, ChkBol)
        End If
    End Sub

    Private Sub MovUpp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MovUpp.Click
        'Moves Current CheckListBox Item Up One Place in List
        If LayLst.SelectedIndex > 0 Then
            ' Moves the selected row up by moving its upper neighbour below it. With row 3
            ' selected, a copy of row 2 goes in at 4, row 2 is removed so the selection shifts to
            ' 2, and the neighbour's check state is set at 3.
            Dim ChkBol as Boolean = LayLst.GetItemChecked(LayLst.SelectedIndex-1)
            LayLst.Items.Insert(LayLst.SelectedIndex+1, LayLst.Items(LayLst.SelectedIndex-1))
            LayLst.Items.RemoveAt(LayLst.SelectedIndex-1)
            LayLst.SetItemChecked(LayLst.SelectedIndex+1, ChkBol)
        End If
    End Sub

    Private Sub MovDnn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MovDnn.Click
        'Moves Current CheckListBox Item Down One Place in List
        If LayLst.SelectedIndex < LayLst.Items.Count-1 Then
            ' Moves the selected row down by moving its lower neighbour above it. With row 2
            ' selected, a copy of row 3 is inserted at 2, which pushes the selection to 3; the
            ' original at 4 is removed and the check state is restored at 2.
            Dim ChkBol as Boolean = LayLst.GetItemChecked(LayLst.SelectedIndex+1)
            LayLst.Items.Insert(LayLst.SelectedIndex, LayLst.Items(LayLst.SelectedIndex+1))
            LayLst.Items.RemoveAt(LayLst.SelectedIndex+1)
            LayLst.SetItemChecked(LayLst.SelectedIndex-1, ChkBol)
        End If
    End Sub

    Private Sub MovBot_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MovBot.Click
        'Moves Current CheckListBox Item to Bottom of List
        If LayLst.SelectedIndex < LayLst.Items.Count-1 Then
            Dim ChkBol as Boolean = LayLst.GetItemChecked(LayLst.SelectedIndex)
            ' The copy goes at the end first, and then the original row, still at SelectedIndex,
            ' is removed.
            LayLst.Items.Insert(LayLst.Items.Count, LayLst.Items(LayLst.SelectedIndex))
            LayLst.Items.RemoveAt(LayLst.SelectedIndex)
            LayLst.SetItemChecked(LayLst.Items.Count-1, ChkBol)
        End If
    End Sub

    Private Sub LayScn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles LayScn.Click

        'Check Each Entity in ModelSpace for Layer Name
        Dim WrkLst  as New List(Of String)
        Dim WrkDwg  as Database = AcApp.DocumentManager.MdiActiveDocument.Database
        ' A local list shadows the WrkLst field here. It gathers each distinct layer used in model
        ' space, in the order entities are met.
        Using wrkTrn as Transaction = WrkDwg.TransactionManager.StartTransaction
            Dim WrkTbl  as BlockTable = WrkDwg.BlockTableId.GetObject(OpenMode.ForRead)
            Dim WrkBtr  as BlockTableRecord = WrkTbl(BlockTableRecord.ModelSpace).GetObject(OpenMode.ForRead)
            For Each ObjId as ObjectId in WrkBtr
                Dim WrkEnt  as Entity = wrkTrn.GetObject(ObjId, OpenMode.ForRead)
                Dim WrkLay  as String = WrkEnt.Layer
                If WrkLst.Contains(WrkLay) = False Then
                    WrkLst.Add(WrkLay)
                End If
            Next
        End Using

        'Add All Found Layers to LayLst Not Currently in List
        If WrkLst.Count > 0 Then
            ' Layers that are in use come first and checked; every other drawing layer, taken from
            ' Me.WrkLst, follows unchecked in alphabetical order.
            LayLst.Items.Clear
            For Each WrkLay as String in WrkLst
                LayLst.Items.Add(WrkLay, True)
            Next
            For Each WrkLay as String in Me.WrkLst
                If LayLst.Items.Contains(WrkLay) = False Then LayLst.Items.Add(WrkLay, False)
            Next
        Else
            MsgBox("No Objects Found", MsgBoxStyle.Exclamation, Me.Text)
        End If

    End Sub

    Private Sub LaySrt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LaySrt.Click
        ' Turning Sorted on sorts the current rows once. Turning it off again lets later inserts
        ' and moves keep their positions.
        LayLst.Sorted = True
        LayLst.Sorted = False
    End Sub

    Private Sub LayRev_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LayRev.Click

        'Fill Seperated Lists
        Dim WrkChk as new List(Of String)
        Dim WrkUnk as new List(Of String)
        ' The list is split into checked and unchecked rows so that only the checked block is
        ' reversed. For example [A✓, B, C✓] becomes [C✓, A✓, B].
        For i = 0 To LayLst.Items.Count-1
            If LayLst.GetItemChecked(i) = True Then
                WrkChk.Add(LayLst.Items(i))
            Else
                WrkUnk.Add(LayLst.Items(i))
            End If
        Next

        'Repopulate the ListBox
        WrkChk.Reverse
        LayLst.Items.Clear
        For Each getLay as String in WrkChk
            LayLst.Items.Add(getLay, True)
        Next
        For Each getLay as String in WrkUnk
            LayLst.Items.Add(getLay, False)
        Next

    End Sub

    Private Sub LayInv_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LayInv.Click
        For i = 0 To LayLst.Items.Count-1
            ' Each row's check state is flipped, so the layers that were applied and those that
            ' were left out trade places.
            LayLst.SetItemChecked(i, Not(LayLst.GetItemChecked(i)))
        Next
    End Sub

    Private Sub SelAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelAll.Click
        For i = 0 To LayLst.Items.Count-1
            LayLst.SetItemChecked(i, True)
        Next
    End Sub

    Private Sub SelNon_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelNon.Click
        For i = 0 To LayLst.Items.Count-1
            LayLst.SetItemChecked(i, False)
        Next
    End Sub

#End Region

#Region " Draw Order Listbox Control "

    Private Sub OrdLst_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles OrdLst.SelectedIndexChanged

        ' Rebuilds the layer list from the chosen order. Its layers come first, checked, in saved
        ' order, skipping repeats and any name that is no longer in the drawing; all other drawing
        ' layers follow unchecked.
        LayLst.Items.Clear
        For each OrdLay as String in WrkDic(OrdLst.Text).Split(",")
            If WrkLst.Contains(OrdLay) = True AndAlso LayLst.Items.Contains(OrdLay) = False Then LayLst.Items.Add(OrdLay, true)
        Next
        For Each OrdLay as String in WrkLst
            If LayLst.Items.Contains(OrdLay) = False Then LayLst.Items.Add(OrdLay, false)
        Next

    End Sub

    Private Sub OrdSav_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OrdSav.Click
        Dim WrkStr  as String = ""
        ' Only checked layers are kept, in their current list order. The result goes into WrkDic
        ' only; the drawing record is written by OK.
        For Each ChkStr as String in LayLst.CheckedItems
            WrkStr &= IIf(DotNetSupp.GenStrings.IsValid(WrkStr), ",", "")
            WrkStr &= ChkStr
        Next
        ' The text of the selected row is the WrkDic key, so this replaces that order's layer
        ' string.
        WrkDic(OrdLst.Text) = WrkStr
    End Sub

    Private Sub OrdAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OrdAdd.Click
        If DotNetSupp.GenStrings.IsValid(AddNam.Text) = True Then
            If WrkDic.ContainsKey(AddNam.Text) = False Then
                ' A new order starts with no layers. The drawing record is created only when OK
                ' writes WrkDic back.
                WrkDic.Add(AddNam.Text, "")
                ListRefresh()
            Else
                MsgBox("Name Already Exists", MsgBoxStyle.Exclamation, Me.Text)
            End If
        Else
            MsgBox("Invalid Name Specified", MsgBoxStyle.Exclamation, Me.Text)
        End If
    End Sub

    Private Sub OrdCpy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OrdCpy.Click
        If DotNetSupp.GenStrings.IsValid(AddNam.Text) = True Then
            If WrkDic.ContainsKey(AddNam.Text) = False Then
                If OrdLst.SelectedIndex > -1 Then
                    ' The new name gets the same comma-joined layer string as the selected order,
                    ' so the two can then be edited separately.
                    WrkDic.Add(AddNam.Text, WrkDic(OrdLst.Text))
                    ListRefresh()
                Else
                    MsgBox("No Source Selected", MsgBoxStyle.Exclamation, Me.Text)
                End If
            Else
                MsgBox("Name Already Exists", MsgBoxStyle.Exclamation, Me.Text)
            End If
        Else
            MsgBox("Invalid Name Specified", MsgBoxStyle.Exclamation, Me.Text)
        End If
    End Sub

    Private Sub OrdRen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OrdRen.Click
        ' Runs only with one order selected and a new name given. If the new name already exists,
        ' the click does nothing and shows no message.
        If OrdLst.SelectedItems.Count = 1 AndAlso DotNetSupp.GenStrings.IsValid(AddNam.Text) then

            Dim OrdTxt  as String = OrdLst.Text
            Dim NewTxt  as String = AddNam.Text

            If WrkDic.ContainsKey(NewTxt) = False Then
                ' Unlike add and delete, a rename changes the drawing record at once, and then
                ' renames the WrkDic key so that both stay in step.
                Using WrkTrn as Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                    SupExtDatabase.XRecordRename(SupExtDatabase.ActDbs, DicNam, OrdTxt, NewTxt)
                    WrkTrn.Commit
                End Using
                SupExtDictionary.Rename(WrkDic, OrdTxt, NewTxt)
                ' The name box is reset to a fresh date key so that the next add does not reuse
                ' the name just taken.
                AddNam.Text = DotNetSupp.GenDateTime.DateTimeKey
                ListRefresh()
            End If
        End If
    End Sub

    Private Sub OrdDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OrdDel.Click
            ' Only the in-memory entry is removed; OK removes the drawing record.
            WrkDic.Remove(OrdLst.Text)
            ListRefresh()
    End Sub

    Private Sub CnvOld_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CnvOld.Click
        Dim CnvLst  as New List(Of String)
        Dim WrkDwg  as Database = AcApp.DocumentManager.MdiActiveDocument.Database
        Using WrkTrn as Transaction = WrkDwg.TransactionManager.StartTransaction
            Dim ObjDic  as DBDictionary = wrkTrn.GetObject(WrkDwg.NamedObjectsDictionaryId, OpenMode.ForWrite)
            ' The older of the two formats is tried first; a drawing is handled in only one format
            ' per click.
            If ObjDic.Contains(OldOne) = True Then
                Dim ObjRec  as Xrecord  = wrkTrn.GetObject(ObjDic.GetAt(OldOne), OpenMode.ForWrite)
                Dim TviLst  as Array    = ObjRec.Data.AsArray

                If TviLst.Length > 0 Then
                    Dim TypStr  as String = ""
                    Dim ObjStr  as String = ""
                    For Each curTyp as TypedValue In TviLst
                        ' The flat record is read as a stream. A 300 value starts a new order name
                        ' and clears its list, each 301 value adds a layer, and a 302 value stores
                        ' the order. For example 300 "Roads", 301 "A", 301 "B", 302 gives
                        ' WrkDic("Roads") = "A,B".
                        Select Case curTyp.TypeCode
                            Case 300
                                TypStr = curTyp.Value
                                ObjStr = ""
                            Case 301
                                ObjStr &= IIf(DotNetSupp.GenStrings.IsValid(ObjStr), ",", "")
                                ObjStr &= curTyp.Value
                            Case 302
                                ' An order name that already exists in WrkDic is overwritten by
                                ' the converted one.
                                If WrkDic.ContainsKey(TypStr) = False Then
                                    WrkDic.Add(TypStr, ObjStr)
                                Else
                                    WrkDic(TypStr) = ObjStr
                                End If
                                CnvLst.Add(TypStr)
                        End Select
                    Next
                End If
                ' The old entry is removed even when its record held no values.
                ObjDic.Remove(OldOne)
                ListRefresh()
            ElseIf ObjDic.Contains(OldTwo) = True Then
                Dim DwgTmp  as Database = SupExtDatabase.ActDbs
                Dim WrkLst  as List(Of String) = SupExtDatabase.XRecordKeys(DwgTmp, OldTwo)
                If WrkLst.Count > 0 Then
                    For Each WrkStr as String in WrkLst
                        OrdLst.Items.Add(WrkStr)
                        Dim DwgTmp2 as Database = SupExtDatabase.ActDbs
                        Dim DatBuf  as ResultBuffer = SupExtDatabase.XRecordGet(DwgTmp2, OldTwo, WrkStr)
                        If DatBuf Is Nothing = False Then
                            Dim TviArr  as TypedValue() = DatBuf.AsArray
                            ' Only records whose first value reads "2.0" are converted, and the
                            ' values after that tag are the layers. Other records are not added to
                            ' WrkDic, but they go when the old dictionary is removed below.
                            If TviArr(0).Value.ToString = "2.0" Then
                                Dim ObjStr  as String = ""
                                For i = 1 To TviArr.Length-1
                                    ObjStr &= IIf(DotNetSupp.GenStrings.IsValid(ObjStr), ",", "")
                                    ObjStr &= TviArr(i).Value
                                Next
                                WrkDic(WrkStr) = ObjStr
                                CnvLst.Add(WrkStr)
                            End If
                        End If
                    Next
                    ' The old dictionary is removed only when it had at least one key; an empty
                    ' one stays in place.
                    ObjDic.Remove(OldTwo)
                    ListRefresh()
                End If
            Else
                MsgBox("Drawing Contains No Convertable Data", MsgBoxStyle.Exclamation, Me.Text)
            End If
            ' The commit happens even when no old data was found, so that the named objects
            ' dictionary is closed normally.
            WrkTrn.Commit
        End Using
        ' The converted orders are written in the current format, as the old records are gone.
        For Each ObjNam as String in CnvLst
            ' The writes run after the transaction that removed the old entries has been
            ' committed, and they go to the drawing without waiting for OK.
            OrdWrite(ObjNam, WrkDic(ObjNam))
        Next
    End Sub

#End Region

#Region " Host Buttons Handlers "

    Private Sub Accept_Click(sender As System.Object, e As System.EventArgs) Handles Accept.Click

        'Process Draworder Selections
        Dim WrkDwg  as Database = SupExtDatabase.ActDbs ()
        Dim WrkLst  as New List(Of ObjectId)
        Using WrkTrn As Transaction = WrkDwg.TransactionManager.StartTransaction
            ' Model space is opened for write because its draw order table is changed below.
            Dim WrkBtr  as BlockTableRecord = CType(WrkTrn.GetObject(WrkDwg.BlockTableId, OpenMode.ForRead), BlockTable).
                                              Item(BlockTableRecord.ModelSpace).
                                              GetObject(OpenMode.ForWrite)
            ' Model space is walked once for each checked layer, so the ids are grouped by layer
            ' in list order, top row first, and within a layer by model-space order. MoveToBottom
            ' receives them in this sequence.
            For Each ObjChk as String in LayLst.CheckedItems
                For Each ObjId as ObjectId in WrkBtr
                    ' Every model-space object is cast to Entity so that its layer can be compared
                    ' with the checked name.
                    If CType(WrkTrn.GetObject(ObjId, OpenMode.ForRead), Entity).Layer = ObjChk Then WrkLst.Add (objId)
                Next
            Next

            Dim WrkArr    as ObjectId () = WrkLst.ToArray()
            Dim ObjDor  As DrawOrderTable = WrkTrn.GetObject(WrkBtr.DrawOrderTableId, OpenMode.ForWrite)

            'Save Preferences
            DotNetSupp.GenRegistry.RegPutValue("MapWorks", ObjKey, "SplCon", SplCon.SplitterDistance)

            'Move Objects to Bottom of DrawOrder
            ObjDor.MoveToBottom(New ObjectIdCollection(WrkArr))

            'Commit Changes
            WrkTrn.Commit()

        End Using

        'Save Orders
        For Each ObjNam as String in SupExtDatabase.XRecordKeys(WrkDwg, DicNam)
            ' Records for orders deleted in the dialog are removed first, and then every remaining
            ' WrkDic entry is written. This leaves the drawing with exactly the names that are in
            ' WrkDic.
            If WrkDic.ContainsKey(ObjNam) = False Then SupExtDatabase.XRecordDelete(WrkDwg, DicNam, ObjNam)
        Next
        For Each Kvp as KeyValuePair(Of String, String) In WrkDic
            OrdWrite(Kvp.Key, Kvp.Value)
        Next

        'Close Form
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Close()

    End Sub

    Private Sub Cancel_Click(sender As System.Object, e As System.EventArgs) Handles Cancel.Click
        ' Closing here drops the WrkDic edits and the draw-order move. Any rename or conversion
        ' made earlier was already written when its button ran.
        Close()
    End Sub

    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub

#End Region

#Region " Add New Order TextBox Control "

    Private Sub AddNam_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddNam.Click
        ' Selects the whole default date key so that typing replaces it.
        AddNam.SelectAll()
    End Sub

    Private Sub AddNam_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddNam.Enter
    End Sub

#End Region

#Region " Form Utility Subs "

    Private Sub ListRefresh()
        ' Names are listed in WrkDic key order and the selection is cleared, so no order is active
        ' until the user picks one.
        OrdLst.Items.Clear()
        For Each Kvp as KeyValuePair(Of String, String) In WrkDic
            OrdLst.Items.Add(Kvp.Key)
        Next
        OrdLst.SelectedIndex = -1
    End Sub

    Private Sub OrdWrite(ByVal ObjNam as String, ByVal ObjStr as String)
        ' One text value per layer, which the load joins again with commas.
        SupExtDatabase.XRecordSet(SupExtDatabase.ActDbs, DicNam, ObjNam, New ResultBuffer(Array.ConvertAll(ObjStr.Split(","), Function(OrdLay) New TypedValue(DxfCode.Text, OrdLay))))
    End Sub

#End Region

End Class
