' Edits a core strata table in a data grid, loading it from and saving it to .cst files through
' GeoBoreSupport. The table opened in the last session is reopened at startup from the path kept
' in MapDefault.GeoCstFil. That path is written back when the form closes. CurFil holds the
' current path and is shared by the load, save, startup and closing handlers, with each load or
' save updating it and the caption together. The remaining toolbar buttons pass the grid to shared
' helpers for clipboard operations, printing and export.
Imports System.IO


Imports DotNetSupp

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Public Class GeoStrataEditor

#Region " Variables "

    ''' <summary>
    ''' Path of the table being edited. It is shown in the caption, proposed as the default save
    ''' name and stored on close for the next session.
    ''' </summary>
    Private CurFil As String = ""
    ''' <summary>
    ''' Key passed to ShowHelp so the help topic for this editor is opened.
    ''' </summary>
    Private ObjKey As String = "GeoStrEdt"
    Private TitStr As String = "MapWorks Strata Table Editor"

#End Region

#Region "Events"

    Private Sub FilLod_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FilLod.Click
        Using DlgBox As New OpenFileDialog()
            'Set any structure properties
            DlgBox.Filter = "Core Strata Table (*.cst)|*.cst"
            DlgBox.Title = "Load Data File"
            DlgBox.InitialDirectory = MapDefault.GenDatFol
            'Invoke the control
            If DlgBox.ShowDialog() = Windows.Forms.DialogResult.OK Then
                'Set our file name
                CurFil = DlgBox.FileName
                Me.Text = TitStr & " [" & CurFil & "]"
                'Do the actual load
                FileLoad(CurFil)
            End If
        End Using
    End Sub

    Private Sub FilSav_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FilSav.Click
        Using DlgBox As New SaveFileDialog()
            'Set any structure properties
            DlgBox.Filter = "Core Strata Table (*.cst)|*.cst"
            DlgBox.Title = "Create Data File"
            DlgBox.FileName = CurFil
            ' With the overwrite prompt off, an existing file is replaced without confirmation.
            ' Because FileName is preset to CurFil, accepting the dialog unchanged writes straight
            ' back over the loaded file.
            DlgBox.OverwritePrompt = False
            DlgBox.InitialDirectory = MapDefault.GenDatFol
            'Invoke the control
            If DlgBox.ShowDialog() = Windows.Forms.DialogResult.OK Then
                'Write the table to the chosen file
                GeoBoreSupport.StrataTablePut(DlgBox.FileName, CType(Me.PrcGrd.DataSource, System.Data.DataTable))
                'Set our form caption
                CurFil = DlgBox.FileName
                Me.Text = TitStr & " [" & CurFil & "]"
            End If
        End Using
    End Sub

    Private Sub HilCol_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HilCol.Click
        'Display existing color dialog box
        Using result As ColorDialog = New ColorDialog()
            If result.ShowDialog() = Windows.Forms.DialogResult.OK Then
                ' Stores the chosen color as its decimal red, green and blue values joined by
                ' commas in the Highlight cell of the current row. For example, orange (255, 128,
                ' 0) becomes "255,128,0".
                PrcGrd.Item("Highlight", PrcGrd.CurrentCell.RowIndex).Value = result.Color.R.ToString & "," & result.Color.G.ToString & "," & result.Color.B.ToString
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Runs on every close, whether or not anything was saved. The stored path is therefore the
    ''' last file loaded or saved, or the one read at startup.
    ''' </summary>
    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        'Set the working file for future use
        MapDefault.GeoCstFil = CurFil
    End Sub

    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'Determine if we are running Dark Mode
        If SupExtEditor.DarkTheme(SupExtEditor.ActEdt()) = True Then
            GenForms.SetDark(CType(Me, Control), AppSupport.AppUseBlu)
        End If

        'Preset the Form Title
        If Not System.Diagnostics.Debugger.IsAttached Then Me.Text = "MapWorks " & Me.Text

        'Set up the Grid Dataset
        CurFil = MapDefault.GeoCstFil
        ' When the remembered file is found, FileLoad replaces the caption with TitStr and the
        ' path, so the "MapWorks " prefix set above only remains when a fresh table is shown.
        If System.IO.File.Exists(CurFil) Then
            FileLoad(CurFil)
        Else
            ' Column autosizing stays off while the grid binds its table, and is restored after.
            PrcGrd.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
            PrcGrd.DataSource = GeoBoreSupport.StrataTableNew()
            PrcGrd.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
        End If

    End Sub

    ''' <summary>
    ''' Binds the table read from FilNam, then records the path in CurFil and the caption. It echoes
    ''' the elapsed load time to the active editor, so a load of 0.25 s prints "0.2500 Seconds".
    ''' </summary>
    Private Sub FileLoad(ByVal FilNam As String)
        'Set the time
        Dim ThsMom As Date = Now
        'Echo the time
        SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Loading Previously Used Strata ... ", False)
        GenSystem.DoEvents()
        'Load the Last Opened File
        PrcGrd.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
        PrcGrd.DataSource = GeoBoreSupport.StrataTableGet(FilNam)
        PrcGrd.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
        'Set our form caption
        CurFil = FilNam
        Me.Text = TitStr & " [" & CurFil & "]"
        'Echo the time
        SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Loading Previously Used Strata ... " & Now.Subtract(ThsMom).TotalSeconds.ToString("0.0000 Seconds"), True)
        GenSystem.DoEvents()
    End Sub

    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt(), ObjKey)
    End Sub

    Private Sub ClpCpy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClpCpy.Click
        GenDataGrid.Copy(PrcGrd)
    End Sub

    Private Sub ClpCut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClpCut.Click
        GenDataGrid.Cut(PrcGrd)
    End Sub

    Private Sub ClpPst_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClpPst.Click
        GenDataGrid.Paste(PrcGrd)
    End Sub

    Private Sub TblNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TblNew.Click
        ' Replaces the grid contents but leaves CurFil and the caption unchanged. The next save
        ' dialog therefore still proposes the previous file name.
        PrcGrd.DataSource = GeoBoreSupport.StrataTableNew()
    End Sub

    Private Sub TblPrt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TblPrt.Click
        SupExtDataGrid.SendToBrowser(PrcGrd)
    End Sub

    Private Sub TbrTbl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrTbl.Click
        SupExtDataGrid.SendToTable(PrcGrd)
    End Sub

    Private Sub TbrExl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrExl.Click
        GenDataGrid.SendToExcel(PrcGrd, False)
    End Sub

    Private Sub TbrWrd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrWrd.Click
        GenDataGrid.SendToWord(PrcGrd, False)
    End Sub

#End Region

End Class
