' Converts coordinate pairs held in the active Excel workbook from one projection system to
' another, row by row, and writes the results into other columns of the same rows. The pick
' buttons read Excel's current selection through ExcelCurrent, which stores it in CurRow and
' CurCol, and turn it into row numbers or column letters on the form. Accept resolves each column
' letter into a column index kept in the combo box's Tag, then reads, transforms and writes every
' row in the range. Chosen systems and columns are restored from the registry on load and saved
' again on closing.
#If DEBNETREFL = "R" And DEBNETCAD = "24" Then
Imports Autodesk.AutoCAD.Windows
#ElseIf DEBNETREFL = "R" And DEBNETCAD = "25" Then
Imports Autodesk.AutoCAD.Windows
#ElseIf DEBNETREFL = "R" And DEBNETCAD = "26" Then
Imports Autodesk.AutoCAD.Windows
#End If
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput

Imports Projections
Imports DotNetSupp
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports System.Windows.Forms.Design
Imports System.Math

Partial Public Class PrjExcelParse

    ''' <summary>
    ''' Set only by ExcelCurrent and read straight after by the pick buttons; a failed Excel call
    ''' leaves the previous values in place, which start at zero.
    ''' </summary>
    Private CurRow As Integer, CurCol As Integer
    Private ObjKey As String = "PrjExlPrc"      'Registry Key

#Region " Form Buttons "

    Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click
        ' Runs only when both row fields hold valid text; the form closes after any attempt,
        ' whether it succeeded or not.
        If GenStrings.IsValid(RowBeg.Text) AndAlso GenStrings.IsValid(RowEnd.Text) Then
            Dim newxls As Object
            Dim prgrun As Boolean = False
            Try
                Dim bRow As Integer
                Dim eRow As Integer
                Dim iRow As Integer
                Dim dRow As Integer
                Dim exlrow As List(Of Object)
                Dim vals As Double, vale As Double
                Dim outpnt As Point3d                       'Transformed coordinate
                Dim intpnt As Point3d                       'Input point

                exlrow = New List(Of Object)
                newxls = GetObject(, "Excel.Application")

                ' Asc reads the first character only, so "C" gives 67 - 64 = 3; the index in Tag
                ' is what Cells(row, column) uses below.
                SrcNor.Tag = Asc(SrcNor.Text.ToUpper) - 64
                SrcEas.Tag = Asc(SrcEas.Text.ToUpper) - 64
                TarNor.Tag = Asc(TarNor.Text.ToUpper) - 64
                TarEas.Tag = Asc(TarEas.Text.ToUpper) - 64

                bRow = CInt(RowBeg.Text)                    'Update the beginning spreadsheet row number
                eRow = CInt(RowEnd.Text)                    'Update the ending spreadsheet row number
                ' Row count for the progress bar, for example rows 5 to 14 give 14 - 5 + 1 = 10
                ' steps; if the end row is before the start row, the loop body never runs.
                dRow = eRow - bRow + 1
                Call ProgressInit(ActEdt, "Processing: ", dRow)
                ' Records that the progress bar was started, so the Catch block stops it only in
                ' that case.
                prgrun = True
                For iRow = bRow To eRow
                    'Read in the source coordinate
                    vals = ValueCheck(newxls.Cells(iRow, SrcNor.Tag).Value)
                    vale = ValueCheck(newxls.Cells(iRow, SrcEas.Tag).Value)
                    ' Point3d takes easting as X and northing as Y, so the two reads are swapped
                    ' into that order here.
                    intpnt = New Point3d(vale, vals, 0)     'X=Easting, Y=Northing
                    outpnt = TransformPoint(SrcTxt.Text, TarTxt.Text, intpnt)
                    'Write the target coordinate
                    newxls.Cells(iRow, TarNor.Tag).Value = outpnt.Y
                    newxls.Cells(iRow, TarEas.Tag).Value = outpnt.X
                    Call ProgressBump(ActEdt)
                Next
                Call ProgressStop(ActEdt)
            Catch ex As Exception
                ' Every exception in this block, not only a missing Excel, shows the same message.
                If prgrun Then Call ProgressStop(ActEdt)
                MsgBox("Excel Does Not Appear Ready", MsgBoxStyle.Exclamation, Text)
            Finally
                newxls = Nothing
            End Try
            Me.Close()
        End If
    End Sub
    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    Private Sub ExcelCurrent()
        Dim newxls As Object            'nfi binding to excel
        Dim curcel As Object            'nfi binding to current selection
        Try
            ' Attaches to a running Excel instance; if none is running, GetObject throws and the
            ' message is shown.
            newxls = GetObject(, "Excel.Application")
            curcel = newxls.Selection
            CurRow = curcel.Row
            CurCol = curcel.Column
        Catch ex As Exception
            MsgBox("Excel Does Not Appear Ready", MsgBoxStyle.Exclamation, Text)
        Finally
            newxls = Nothing
        End Try
    End Sub

    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub

#End Region


    ' Form Loading Event Procedures

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Theme and title are set before the saved settings are loaded.
        If DarkTheme(ActEdt()) Then SetDark(Me, AppUseBlu)
        If Not Debugger.IsAttached Then Me.Text = "MapWorks " & Me.Text
        ' The last source and target systems are kept under a separate key from this form's column
        ' settings, which use ObjKey.
        Dim source As String = CStr(RegGetValue("MapWorks", "PrjGenSet", "LstSrc", ""))
        Dim target As String = CStr(RegGetValue("MapWorks", "PrjGenSet", "LstTar", ""))
        SrcNor.Text = CStr(RegGetValue("MapWorks", ObjKey, "SrcNor", ""))
        SrcEas.Text = CStr(RegGetValue("MapWorks", ObjKey, "SrcEas", ""))
        TarNor.Text = CStr(RegGetValue("MapWorks", ObjKey, "TarNor", ""))
        TarEas.Text = CStr(RegGetValue("MapWorks", ObjKey, "TarEas", ""))
        ' Fills all four column lists with Chr(64) through Chr(90), so each holds 27 entries
        ' ending with "Z".
        Dim counter As Byte = 64
        Do While counter <= 90
            Dim oneletter As String = Chr(counter)
            SrcNor.Items.Add(oneletter)
            SrcEas.Items.Add(oneletter)
            TarNor.Items.Add(oneletter)
            TarEas.Items.Add(oneletter)
            counter += 1
        Loop
        ' The saved systems are applied only as a pair, when both are valid.
        If IsValid(source) And IsValid(target) Then
            SrcTxt.Text = source
            TarTxt.Text = target
        End If
        ' When run from a path containing ".bundle", the system text boxes are read-only and can
        ' only be changed through the select buttons.
        If My.Application.Info.DirectoryPath.Contains(".bundle") Then
            SrcTxt.ReadOnly = True
            TarTxt.ReadOnly = True
        End If
    End Sub
    Private Sub MainForm_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Shown fires after Load has restored the system text, so calling the handlers here fills
        ' in the descriptions without the user touching the fields.
        Call SrcTxt_Validated(Nothing, Nothing)
        Call TarTxt_Validated(Nothing, Nothing)
    End Sub
    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        ' Accept closes the form as well, so these values are saved after every run as well as on
        ' cancel.
        RegPutValue("MapWorks", "PrjGenSet", "LstSrc", SrcTxt.Text)
        RegPutValue("MapWorks", "PrjGenSet", "LstTar", TarTxt.Text)
        RegPutValue("MapWorks", ObjKey, "SrcNor", SrcNor.Text)
        RegPutValue("MapWorks", ObjKey, "SrcEas", SrcEas.Text)
        RegPutValue("MapWorks", ObjKey, "TarNor", TarNor.Text)
        RegPutValue("MapWorks", ObjKey, "TarEas", TarEas.Text)
    End Sub

#Region " System Selection "
    Private Sub SrcSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SrcSel.Click
        Dim inpstr As String        'Current system
        Dim outstr As String        'Updated system
        inpstr = SrcTxt.Text
        outstr = SelectSystem(inpstr)
        ' An empty result from SelectSystem leaves the current system unchanged.
        If outstr.Length > 0 Then SrcTxt.Text = outstr
    End Sub
    Private Sub TarSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TarSel.Click
        Dim inpstr As String        'Current system
        Dim outstr As String        'Updated system
        inpstr = TarTxt.Text
        outstr = SelectSystem(inpstr)
        If outstr.Length > 0 Then TarTxt.Text = outstr
    End Sub
    Private Sub SrcTxt_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SrcTxt.Validated
        If SrcTxt.TextLength > 0 Then       'System was changed since validated
            Dim PrjInf As PrjDatRec = SystemDetails(SrcTxt.Text)
            ' An invalid system leaves the previous description in place.
            If PrjInf.ValRes = True Then SrcDes.Text = DisplayDescription(PrjInf)
        End If
    End Sub
    Private Sub TarTxt_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TarTxt.Validated
        If TarTxt.TextLength > 0 Then       'System was changed since validated
            Dim PrjInf As PrjDatRec = SystemDetails(TarTxt.Text)
            If PrjInf.ValRes = True Then TarDes.Text = DisplayDescription(PrjInf)
        End If
    End Sub
#End Region

#Region " Column And Row Selection "

    Private Sub RowBge_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RowBge.Click
        ExcelCurrent()
        ' Takes the row of the active cell in Excel's current selection.
        RowBeg.Text = CurRow.ToString
    End Sub
    Private Sub RowEge_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RowEge.Click
        ExcelCurrent()
        RowEnd.Text = CurRow.ToString
    End Sub

    Private Sub SrcEge_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SrcEge.Click
        ExcelCurrent()
        ' Turns the column number back into a letter, for example column 5 gives Chr(69) = "E",
        ' the inverse of the Asc - 64 used in Accept.
        SrcEas.Text = Chr(64 + CurCol)
    End Sub
    Private Sub SrcNge_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SrcNge.Click
        ExcelCurrent()
        SrcNor.Text = Chr(64 + CurCol)
    End Sub

    Private Sub TarEge_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TarEge.Click
        ExcelCurrent()
        TarEas.Text = Chr(64 + CurCol)
    End Sub
    Private Sub TarNge_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TarNge.Click
        ExcelCurrent()
        TarNor.Text = Chr(64 + CurCol)
    End Sub

#End Region

#Region " Utilities "

    Private Function ValueCheck(ByVal InpStr As String) As Double
        ' Removes every space, so "123.45 S" becomes "123.45S" before the hemisphere suffix is
        ' checked.
        InpStr = InpStr.Trim.Replace(" ", "")       'Remove leading, trailing and internal spaces
        If InpStr.EndsWith("N") Then
            InpStr = InpStr.Substring(0, InpStr.Length - 1)     'Strip off the hemisphere
        ElseIf InpStr.EndsWith("S") Then
            ' South and west suffixes become a leading minus sign, for example "123.45S" becomes
            ' "-123.45"; N and E are simply dropped.
            InpStr = "-" & InpStr.Substring(0, InpStr.Length - 1)     'Strip off the hemisphere and assign negative value
        ElseIf InpStr.EndsWith("E") Then
            InpStr = InpStr.Substring(0, InpStr.Length - 1)     'Strip off the hemisphere
        ElseIf InpStr.EndsWith("W") Then
            InpStr = "-" & InpStr.Substring(0, InpStr.Length - 1)     'Strip off the hemisphere and assign negative value
        End If
        ' Text with no number left after stripping makes CDbl throw, and the caller deals with
        ' that.
        Return CDbl(InpStr)
    End Function

#End Region

End Class
