' Event handlers for the MapPublish dialog. They pick panel colours and the output file name,
' collect drawing objects into OidLst, and switch related controls on and off as options change.
' They also fill the KmlGrd block table from block, image and settings-file pickers, save it, and
' send it to other applications. The grid is the shared state: the block and image pickers write
' into its current row, KmlSav writes every data row to a settings file, and KmlOpn hands such a
' file to LoadFile and then records its path in KmlSet. The settings file holds a header of FilKey
' plus " 1.0", then the row count, then one line per row with fields split by "¦".
Imports System.IO
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Imports Microsoft.Win32
Imports DotNetSupp
#If AC2005 Or AC2006 Or AC2007 Or AC2008 Then
Imports Teigha.Core
Imports Teigha.Colors
#Else
Imports Autodesk.AutoCAD.Colors
#End If

Partial Public Class MapPublish
    Inherits System.Windows.Forms.Form

#If False Then ' These controls are declared in MapPublish.vb.
    Friend WithEvents KmlLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents FinLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents BegPan As System.Windows.Forms.Panel
    Friend WithEvents BegLbl As System.Windows.Forms.Label
    Friend WithEvents GeoPan As System.Windows.Forms.Panel
    Friend WithEvents GeoLbl As System.Windows.Forms.Label
    Friend WithEvents GeoUsd As System.Windows.Forms.RadioButton
    Friend WithEvents GeoUsl As System.Windows.Forms.RadioButton
    Friend WithEvents LeaPan As System.Windows.Forms.Panel
    Friend WithEvents LeaLbl As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents KmlPan As System.Windows.Forms.Panel
    Friend WithEvents KmlLbl As System.Windows.Forms.Label
    Friend WithEvents FinPan As System.Windows.Forms.Panel
    Friend WithEvents FinLbl As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents GmpLb1 As System.Windows.Forms.Label
    Friend WithEvents GmpKey As System.Windows.Forms.TextBox
    Friend WithEvents GmpBro As System.Windows.Forms.Button
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents RngLbl As System.Windows.Forms.Label
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents GmpLb2 As System.Windows.Forms.Label
    Friend WithEvents GmpOpt As System.Windows.Forms.ComboBox
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents ColAdj As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents LinWid As System.Windows.Forms.NumericUpDown
    Friend WithEvents KmlPrp As System.Windows.Forms.CheckBox
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents Label34 As System.Windows.Forms.Label
    Friend WithEvents KmlAsc As System.Windows.Forms.RadioButton
    Friend WithEvents KmlNod As System.Windows.Forms.CheckBox
    Friend WithEvents KmlZip As System.Windows.Forms.RadioButton
    Friend WithEvents GeoSel As System.Windows.Forms.Button
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents FilFlo As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents GeoFno As System.Windows.Forms.RadioButton
    Friend WithEvents GeoFal As System.Windows.Forms.RadioButton
    Friend WithEvents GeoFda As System.Windows.Forms.RadioButton
    Friend WithEvents GeoFpv As System.Windows.Forms.NumericUpDown
    Friend WithEvents GeoFlb As System.Windows.Forms.Label
    Friend WithEvents GeoEdg As System.Windows.Forms.CheckBox
#End If

#Region "Form Handlers"

    Private Sub Cancel_Click(sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click

        Me.Close()

    End Sub

    ''' <summary>
    ''' One handler serves six colour panels, so every control wired here must be a Panel or the
    ''' DirectCast throws. The chosen colour is kept only as the panel's BackColor.
    ''' </summary>
    Private Sub ColChg_Click(sender As System.Object, ByVal e As System.EventArgs) _
    Handles HdrBak.Click, HdrFor.Click, FtrBak.Click, FtrFor.Click, IndBak.Click, IndFor.Click

        Dim Pan As Panel = DirectCast(sender, Panel)

        'Dialog set up
        Using ColBox As New ColorDialog
            ' Opens the dialog with the custom-colour section already expanded.
            ColBox.FullOpen = True
            ' Seeding the dialog with the current colour means accepting without a change keeps
            ' the panel as it is.
            ColBox.Color = Pan.BackColor
            ' Cancelling leaves BackColor unchanged.
            If ColBox.ShowDialog = Windows.Forms.DialogResult.OK Then Pan.BackColor = ColBox.Color
        End Using

    End Sub

    Private Sub FilSel_Click(sender As System.Object, ByVal e As System.EventArgs) _
    Handles FilSel.Click

        'Format file dialog
        Using SavBox As New SaveFileDialog
            ' The filter follows the output options. KML with KmlAsc gives .kml and KML with
            ' KmlZip gives .kmz. Anything else, including OutKml checked with neither radio set,
            ' falls to .htm.
            If OutKml.Checked And KmlAsc.Checked Then
                SavBox.Filter = "Keyhole Markup Language Files (*.kml)|*.kml"
            ElseIf OutKml.Checked And KmlZip.Checked Then
                SavBox.Filter = "Keyhole Markup Zipped Files (*.kmz)|*.kmz"
            Else
                SavBox.Filter = "Hypertext Markup Language Files (*.htm)|*.htm"
            End If
            SavBox.Title = "Specify Output File"
            ' The dialog starts from the name already typed. On cancel FilNam keeps its text.
            SavBox.FileName = FilNam.Text
            If SavBox.ShowDialog = Windows.Forms.DialogResult.OK Then FilNam.Text = SavBox.FileName
        End Using

    End Sub

    ''' <summary>
    ''' The dialog is hidden while the editor prompts for a selection in the drawing, then shown
    ''' again with the same helper pair.
    ''' </summary>
    Private Sub GeoSel_Click(sender As System.Object, ByVal e As System.EventArgs) _
    Handles GeoSel.Click

        'Temporarily hide the form
        SupExtEditor.FormHide(SupExtEditor.ActEdt, Me, False)

        'Find selected list
        Dim SelRes As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection

        'Build list
        If SelRes.Status = PromptStatus.OK Then
            ' A successful pick replaces OidLst outright. Objects from an earlier pick are not
            ' merged in.
            OidLst = New List(Of ObjectId)(SelRes.Value.GetObjectIds)
        Else
            ' Any status other than OK, such as a cancelled prompt, empties the list instead of
            ' keeping the previous selection.
            OidLst.Clear()
        End If

        'Show form again
        SupExtEditor.FormShow(SupExtEditor.ActEdt, Me, False)

    End Sub

    ''' <summary>
    ''' CheckedChanged fires on both the radio button being cleared and the one being set, so all
    ''' three are wired. Only GeoFal enables GeoFpv and its label.
    ''' </summary>
    Private Sub GeoFillChecksChanged(sender As Object, e As System.EventArgs) _
    Handles GeoFal.CheckedChanged, GeoFda.CheckedChanged, GeoFno.CheckedChanged

        'Update form
        GeoFpv.Enabled = GeoFal.Checked
        GeoFlb.Enabled = GeoFal.Checked

    End Sub

    ''' <summary>
    ''' The two options are exclusive. GeoUsl enables the layer list and GeoUsd enables the pick
    ''' button, so only one source of objects is active at a time.
    ''' </summary>
    Private Sub GeoOrganizeEvent(sender As System.Object, ByVal e As System.EventArgs) _
    Handles GeoUsd.CheckedChanged, GeoUsl.CheckedChanged

        'Update display
        GeoLay.Enabled = GeoUsl.Checked
        GeoSel.Enabled = GeoUsd.Checked

    End Sub

    ''' <summary>
    ''' Opens the API key instructions page in the system's default browser.
    ''' </summary>
    Private Sub GmpBro_Click(sender As System.Object, ByVal e As System.EventArgs) Handles GmpBro.Click

        'Launch browser page
        Process.Start("https://developers.google.com/maps/documentation/javascript/tutorial#api_key")

    End Sub

    ''' <summary>
    ''' Picks one block name from the active drawing and writes it into the BlkNam cell of the
    ''' grid's current row.
    ''' </summary>
    Private Sub KmlBlk_Click(sender As System.Object, ByVal e As System.EventArgs) Handles KmlBlk.Click

        Dim SelStr As String
        Dim SelDic As New Dictionary(Of String, String)

        'Build dictionary
        Using Tn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            ' Names become dictionary keys with empty values, as SelectItem takes them. A repeated
            ' name would make Add throw. The list is read inside a transaction that is never
            ' committed.
            For Each Bname As String In SupExtDatabase.BlockList(SupExtDatabase.ActDbs, False, False)
                SelDic.Add(Bname, "")
            Next
        End Using

        'Get selection
        SelStr = AppSupport.SelectItem("Select Block", SelDic, False)

        'Save it
        If SelStr.Length > 0 Then
            ' With no current cell, a row is added before writing.
            If IsNothing(KmlGrd.CurrentCell) Then KmlGrd.Rows.Add(1)
            KmlGrd.Item("BlkNam", KmlGrd.CurrentCell.RowIndex).Value = SelStr
            ' Marks the cell as edited, so the grid treats the value as user input.
            KmlGrd.NotifyCurrentCellDirty(True)
        End If

    End Sub

    ''' <summary>
    ''' KmlBro, KmlExl, KmlTbl and KmlWrd each pass the whole grid to an export helper. Each is
    ''' triggered by its own button.
    ''' </summary>
    Private Sub KmlBro_Click(sender As System.Object, ByVal e As System.EventArgs) Handles KmlBro.Click

        'Send table
        SupExtDataGrid.SendToBrowser(KmlGrd)

    End Sub

    Private Sub KmlExl_Click(sender As System.Object, ByVal e As System.EventArgs) Handles KmlExl.Click

        'Send table
        DotNetSupp.GenDataGrid.SendToExcel(KmlGrd, False)

    End Sub

    ''' <summary>
    ''' Works like KmlBlk, but stores the chosen PNG path in the ImgFil column of the current row.
    ''' </summary>
    Private Sub KmlImg_Click(sender As System.Object, ByVal e As System.EventArgs) Handles KmlImg.Click

        Using OpnFil As New OpenFileDialog

            'Initialize
            OpnFil.Filter = "Portable Network Graphics Files (*.png)|*.png"
            OpnFil.Title = "Select Image File"

            'Get selection
            If OpnFil.ShowDialog = Windows.Forms.DialogResult.OK Then

                'Save it
                If IsNothing(KmlGrd.CurrentCell) Then KmlGrd.Rows.Add(1)
                KmlGrd.Item("ImgFil", KmlGrd.CurrentCell.RowIndex).Value = OpnFil.FileName
                KmlGrd.NotifyCurrentCellDirty(True)
            End If
        End Using

    End Sub

    ''' <summary>
    ''' Width and height inputs matter only when the image is embedded, so they follow KmlEmb.
    ''' Choosing KmlLnk disables them.
    ''' </summary>
    Private Sub KmlLinkOptionChange(sender As System.Object, e As System.EventArgs) _
    Handles KmlEmb.CheckedChanged, KmlLnk.CheckedChanged

        'Enable dimensions
        KmlWlb.Enabled = KmlEmb.Checked
        KmlWid.Enabled = KmlEmb.Checked
        KmlHlb.Enabled = KmlEmb.Checked
        KmlHgt.Enabled = KmlEmb.Checked

    End Sub

    Private Sub KmlOpn_Click(sender As System.Object, ByVal e As System.EventArgs) Handles KmlOpn.Click

        Using OpnFil As New OpenFileDialog

            'Initialize
            OpnFil.Filter = "KML Settings (*.mks)|*.mks"
            OpnFil.Title = "Select Settings File"

            'Get selection
            If OpnFil.ShowDialog = Windows.Forms.DialogResult.OK Then
                Dim FilStr As String = OpnFil.FileName
                ' The path is recorded in KmlSet only after LoadFile returns. If loading throws,
                ' KmlSet keeps its previous value.
                LoadFile(FilStr)
                KmlSet = FilStr
            End If
        End Using

    End Sub

    Private Sub KmlSav_Click(sender As System.Object, ByVal e As System.EventArgs) Handles KmlSav.Click

        'Don't save empty files
        If KmlGrd.RowCount > 1 Then

            Using SavFil As New SaveFileDialog

                'Initialize
                SavFil.Filter = "MapPublish KML Settings (*.mks)|*.mks"
                SavFil.Title = "Specify Output File"
                ' With the prompt off, an existing file is replaced silently. The StreamWriter is
                ' opened with append False, so the file is truncated.
                SavFil.OverwritePrompt = False

                'Get selection
                If SavFil.ShowDialog = Windows.Forms.DialogResult.OK Then

                    'Write text
                    Dim FilStr As String = SavFil.FileName
                    ' Text is written in the system's default ANSI code page, so reading it back
                    ' needs that same encoding.
                    Using StrWrt As New StreamWriter(FilStr, False, System.Text.Encoding.Default)
                        Dim EleStr As String
                        ' The header line and then the row count come before any data line.
                        StrWrt.WriteLine(FilKey & " 1.0")
                        StrWrt.WriteLine(KmlGrd.RowCount - 1)
                        For IntX = 0 To KmlGrd.RowCount - 2
                            EleStr = ""
                            ' Field order is BlkNam, ImgFil, ImgScl, ImgCol. A cell holding
                            ' Nothing concatenates as an empty field. For example, a block with no
                            ' image gives "Name¦¦scale¦colour".
                            EleStr &= KmlGrd.Item("BlkNam", IntX).Value
                            EleStr &= "¦"
                            EleStr &= KmlGrd.Item("ImgFil", IntX).Value
                            EleStr &= "¦"
                            EleStr &= KmlGrd.Item("ImgScl", IntX).Value
                            EleStr &= "¦"
                            EleStr &= KmlGrd.Item("ImgCol", IntX).Value
                            StrWrt.WriteLine(EleStr)
                        Next
                        StrWrt.Close()
                    End Using
                End If
            End Using
        Else
            ' Shown instead of a save dialog when there are no data rows.
            MsgBox("Nothing To Process")
        End If

    End Sub

    Private Sub KmlTbl_Click(sender As System.Object, ByVal e As System.EventArgs) Handles KmlTbl.Click

        'Send table
        SupExtDataGrid.SendToTable(KmlGrd)

    End Sub

    Private Sub KmlWrd_Click(sender As System.Object, ByVal e As System.EventArgs) Handles KmlWrd.Click

        'Send table
        DotNetSupp.GenDataGrid.SendToWord(KmlGrd, False)

    End Sub

    ''' <summary>
    ''' One handler serves both buttons. Whether the sender is LayAll decides if every layer item is
    ''' selected or cleared.
    ''' </summary>
    Private Sub LayAllNonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles LayAll.Click, LayNon.Click

        Dim SelSta As Boolean

        'Select all or none
        SelSta = (sender Is LayAll)
        For IntX = 0 To GeoLay.Items.Count - 1
            GeoLay.SetSelected(IntX, SelSta)
        Next

    End Sub

    ''' <summary>
    ''' Checkbox state is refreshed before the ranges, and the LeaOvl cell handler keeps the same
    ''' order.
    ''' </summary>
    Private Sub LeaBak_SelectedIndexChanged(sender As System.Object, ByVal e As System.EventArgs) _
    Handles LeaBak.SelectedIndexChanged

        'Update checkboxes
        UpdateCheck()

        'Update ranges
        UpdateRange()

    End Sub

    Private Sub LeaOvl_CurrentCellChanged(sender As System.Object, ByVal e As System.EventArgs) _
    Handles LeaOvl.CurrentCellChanged

        'Update checkboxes
        UpdateCheck()

        'Update ranges
        UpdateRange()

    End Sub

    Private Sub LeaOvl_CurrentCellDirtyStateChanged(sender As System.Object, ByVal e As System.EventArgs) _
    Handles LeaOvl.CurrentCellDirtyStateChanged

        ' Checkbox cells normally commit only when the cell loses focus. Committing as soon as the
        ' cell turns dirty makes a toggle take effect at once. AndAlso ensures CurrentCell is only
        ' read once the grid reports a dirty current cell.
        If LeaOvl.IsCurrentCellDirty AndAlso _
        LeaOvl.Columns(LeaOvl.CurrentCell.ColumnIndex).CellType.Equals(GetType(DataGridViewCheckBoxCell)) Then
            LeaOvl.CommitEdit(DataGridViewDataErrorContexts.Commit)
        End If

    End Sub

#End Region

End Class
