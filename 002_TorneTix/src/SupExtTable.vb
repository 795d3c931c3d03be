Option Explicit On
Option Strict On

Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices

''' <summary>
''' This module contains AutoCAD table extensions.
''' </summary>
''' <remarks></remarks>
Public Module SupExtTable

    ''' <summary>
    ''' In Initialize, ColAli 1, 2 and 3 map to top left, center and right, and any other value
    ''' leaves the alignment unchanged. ColWid is multiplied by the data text height times 1.25, so
    ''' 10 with height 2.5 gives 31.25.
    ''' </summary>
    Public Structure TableColumn

        ''' <summary>
        ''' Name text:  1,2,3...
        ''' </summary>
        ''' <remarks></remarks>
        Public ColNam As String

        ''' <summary>
        ''' Alignment:  1,2,3
        ''' </summary>
        ''' <remarks></remarks>
        Public ColAli As Integer

        ''' <summary>
        ''' Width in x:  1,2,3...
        ''' </summary>
        ''' <remarks></remarks>
        Public ColWid As Integer

    End Structure

    ''' <summary>
    ''' Sizes the table to fit the text.
    ''' </summary>
    ''' <param name="TblObj"></param>
    ''' <param name="SclFac"></param>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub AutoSizeColumns(ByVal TblObj As DatabaseServices.Table, Optional ByVal SclFac As Double = 1.05)
        Dim TxtOff As Double = (TextSize(ActEdt()) * 1.5)
        Dim TxtHgt As Double = 0.0
        Dim CelHgt As Double
        Dim RowAry As New List(Of Double)
        Dim VerOff As Double = (TextSize(ActEdt()) * 1.2)

        If TblObj.TableStyle.IsValid Then
            With CType(TblObj.TableStyle.GetObject(OpenMode.ForRead), DatabaseServices.TableStyle)
                TxtOff = .HorizontalCellMargin
                VerOff = .VerticalCellMargin
            End With
        End If

        ' Regeneration stays off while widths and heights are set one at a time, and is switched
        ' back on before the rebuild at the end.
        TblObj.SuppressRegenerateTable(True)

        'one row added for each row
        For IntCnt As Int32 = 0 To TblObj.Rows.Count - 1 Step 1
            RowAry.Add(0.0)
        Next

        Dim ColAry As New List(Of Double)
        Dim ColTxtWid As Double

        For IntCnt2 As Int32 = 0 To TblObj.Columns.Count - 1
            ColTxtWid = 0.0

            For IntCnt As Int32 = 0 To TblObj.Rows.Count - 1
                ' Cells without text are skipped. A column with no text ends at twice the
                ' horizontal margin, and a row with no text ends at six vertical margins.
                If DotNetSupp.GenStrings.IsValid(TblObj.Cells(IntCnt, IntCnt2).TextString) Then

                    Using MtxObj As New DatabaseServices.MText
                        With MtxObj
                            'row height based on tallest text in the table
                            'side effect of auto scale, the value is 0.0
                            CelHgt = CDbl(TblObj.Cells(IntCnt, IntCnt2).TextHeight)

                            ' Heights of 0.1 or less fall back to the last measured height in
                            ' TxtHgt, which stays 0.0 until a cell has been measured.
                            .TextHeight = CDbl(IIf(CelHgt > 0.1, CelHgt, TxtHgt))

                            SetContents(MtxObj, TblObj.Cells(IntCnt, IntCnt2).TextString)

                            'column size based on longest text in the column
                            RowAry(IntCnt) = Math.Max(.ActualHeight, RowAry(IntCnt))
                            ColTxtWid = Math.Max(ColTxtWid, .ActualWidth)
                            TxtHgt = .TextHeight
                        End With
                    End Using
                End If
            Next
            ColAry.Add(ColTxtWid)
        Next

        ' With widest text 20, SclFac 1.05 and margin 0.5, the width is 20 × 1.05 + 1 = 22.
        For IntCnt As Int32 = 0 To TblObj.Columns.Count - 1 Step 1
            'keep in mind 6 margins - top, bottom, left, right
            TblObj.Columns(IntCnt).Width = (ColAry(IntCnt) * SclFac) + (TxtOff * 2)
        Next
        ' With tallest text 2.5, SclFac 1.05 and margin 0.3, the height is 2.625 + 1.8 = 4.425.
        For IntCnt As Int32 = 0 To TblObj.Rows.Count - 1 Step 1
            TblObj.Rows(IntCnt).Height = (RowAry(IntCnt) * SclFac) + (VerOff * 6)
        Next

        TblObj.SuppressRegenerateTable(False)
        TblObj.RecomputeTableBlock(True)
        TblObj.GenerateLayout()
    End Sub

    ''' <summary>
    ''' Returns the first real data row.
    ''' </summary>
    ''' <param name="TblObj"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function FirstRow(ByVal TblObj As DatabaseServices.Table) As Integer
        Dim RowVal As Integer = 0

        If TblObj.TableStyle.IsValid Then
            With CType(TblObj.TableStyle.GetObject(OpenMode.ForRead), DatabaseServices.TableStyle)
                If .IsTitleSuppressed = False Then
                    RowVal = RowVal + 1
                End If
                If .IsHeaderSuppressed = False Then
                    RowVal = RowVal + 1
                End If
            End With
        End If

        ' This equals HeaderRow plus 1, clamped at 0. Title and header shown give 2, one of them gives 1,
        ' and neither or an invalid style gives 0.
        RowVal = Math.Max(0, RowVal)

        Return RowVal
    End Function

    ''' <summary>
    ''' Returns the header row.
    ''' </summary>
    ''' <param name="TblObj"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function HeaderRow(ByVal TblObj As DatabaseServices.Table) As Integer
        ' Starts at -1, so a table with neither title nor header, or with an invalid style,
        ' returns -1. With only the title shown it returns 0, the title row.
        Dim RowVal As Integer = -1

        If TblObj.TableStyle.IsValid Then
            With CType(TblObj.TableStyle.GetObject(OpenMode.ForRead), DatabaseServices.TableStyle)
                If .IsTitleSuppressed = False Then
                    RowVal = RowVal + 1
                End If
                If .IsHeaderSuppressed = False Then
                    RowVal = RowVal + 1
                End If
            End With
        End If

        Return RowVal
    End Function

    ''' <summary>
    ''' Sets table to factory table.
    ''' </summary>
    ''' <param name="TblObj"></param>
    ''' <param name="TitStr"></param>
    ''' <param name="ColLst"></param>
    ''' <remarks></remarks>
    Public Sub Initialize(ByVal TblObj As DatabaseServices.Table, _
                          ByVal TitStr As String, _
                          ByVal ColLst As List(Of TableColumn))
        Dim ColCnt As Integer = 0

        TblObj.SetDatabaseDefaults(ActDbs)
        ' The style must be assigned before HeaderRow is called below, because HeaderRow reads it.
        TblObj.TableStyle = ActDbs.Tablestyle

        'first row header
        Dim HdrRow As Integer = TblObj.HeaderRow

        With CType(TblObj.TableStyle.GetObject(OpenMode.ForRead), TableStyle)
            ' Title and header rows are appended at the end, using the style's text height as the
            ' row height.
            If Not .IsTitleSuppressed Then
                'one row
                TblObj.InsertRows(TblObj.Rows.Count, .TextHeight(RowType.TitleRow), 1)
                TblObj.Cells(0, 0).TextString = TitStr

                ' This runs before the columns are inserted, so it reaches only the columns
                ' present now; the title alignment is set again after the merge.
                For IntCnt As Integer = 0 To TblObj.Columns.Count - 1
                    TblObj.Cells(0, IntCnt).Alignment = CellAlignment.MiddleCenter
                Next
            End If
            If Not .IsHeaderSuppressed Then
                'one row
                TblObj.InsertRows(TblObj.Rows.Count, .TextHeight(RowType.HeaderRow), 1)
            End If

            Dim RowHgt As Double = .TextHeight(RowType.DataRow)
            Dim FacCnt As Integer = ColLst.Count - 1

            ' Adds ColLst.Count - 1 columns. The loop below indexes up to ColLst.Count - 1, so the
            ' table must start with at least one column.
            TblObj.InsertColumns(0, 1.0, FacCnt)
            For Each ColNam As TableColumn In ColLst
                'sets new width
                TblObj.Columns(ColCnt).Width = (ColNam.ColWid * RowHgt * 1.25)
                Select Case ColNam.ColAli
                    Case 1
                        TblObj.Columns(ColCnt).Alignment = CellAlignment.TopLeft
                    Case 2
                        TblObj.Columns(ColCnt).Alignment = CellAlignment.TopCenter
                    Case 3
                        TblObj.Columns(ColCnt).Alignment = CellAlignment.TopRight
                End Select
                TblObj.Columns(ColCnt).Name = ColNam.ColNam
                If HdrRow > -1 Then
                    TblObj.Cells(HdrRow, ColCnt).Value = ColNam.ColNam
                    TblObj.Cells(HdrRow, ColCnt).Alignment = CellAlignment.MiddleCenter
                End If
                ColCnt = ColCnt + 1
            Next

            ' The merge spans column 0 to FacCnt, the last column index.
            If Not .IsTitleSuppressed Then
                'title
                Dim TblRng As CellRange = CellRange.Create(TblObj, 0, 0, 0, FacCnt)

                'for Bricscad, you need to merge the cells
                TblObj.MergeCells(TblRng)
                TblObj.Cells(0, 0).TextString = TitStr
                TblObj.Cells(0, 0).Alignment = CellAlignment.MiddleCenter
            End If
        End With

        TblObj.RecomputeTableBlock(True)
        TblObj.GenerateLayout()
    End Sub

    ''' <summary>
    ''' Sets block insertion.
    ''' </summary>
    ''' <param name="TblObj"></param>
    ''' <param name="RowInd"></param>
    ''' <param name="ColInd"></param>
    ''' <param name="BlkNam"></param>
    ''' <param name="BlkScl"></param>
    ''' <remarks>The one problem with blocks is non auto scale bocks.  A scale of 1.0 for a normal block implies the block goes the unit dimensions of the drawing.  If a drawing is in inches, then a block of 1.0 in size is 1 inch.  Unless BlkScl is greater than 0, this routien generally set blocks to autoscale.</remarks>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub SetBlock(ByVal TblObj As DatabaseServices.Table, _
                        ByVal RowInd As Integer, _
                        ByVal ColInd As Integer, _
                        ByVal BlkNam As String, _
                        Optional ByVal BlkScl As Double = 0.0R)
        ' A block name with no record leaves the cell unchanged.
        Using BdyMdl As DatabaseServices.BlockTableRecord = BlockRecByName(ActDbs, BlkNam, OpenMode.ForRead)
            If Not IsNothing(BdyMdl) Then
                TblObj.Cells(RowInd, ColInd).BlockTableRecordId = BdyMdl.ObjectId

                ' A positive BlkScl fixes the scale; zero or a negative value turns auto scale on.
                ' Both are set on the cell's first content after the block record is assigned.
                If BlkScl > 0.0R Then
                    TblObj.Cells(RowInd, ColInd).Contents.Item(0).IsAutoScale = False
                    TblObj.Cells(RowInd, ColInd).Contents.Item(0).Scale = BlkScl
                Else
                    TblObj.Cells(RowInd, ColInd).Contents.Item(0).IsAutoScale = True
                End If

                TblObj.Cells(RowInd, ColInd).Alignment = DatabaseServices.CellAlignment.MiddleCenter
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Sets attributes.
    ''' </summary>
    ''' <param name="TblObj"></param>
    ''' <param name="RowInd"></param>
    ''' <param name="ColInd"></param>
    ''' <param name="AttTag"></param>
    ''' <param name="AttVal"></param>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub SetBlockAttr(ByVal TblObj As DatabaseServices.Table, _
                            ByVal RowInd As Integer, _
                            ByVal ColInd As Integer, _
                            ByVal AttTag As String, _
                            ByVal AttVal As String)
        ' The cell must already hold a block, as set by SetBlock, and GetObject needs an active
        ' transaction.
        Dim BlkRec As DatabaseServices.BlockTableRecord = _
            CType(TblObj.Cells(RowInd, ColInd).BlockTableRecordId.GetObject(DatabaseServices.OpenMode.ForRead), DatabaseServices.BlockTableRecord)

        If BlkRec.HasAttributeDefinitions Then
            For Each AttVar As DatabaseServices.ObjectId In BlkRec
                Dim EntObj As DatabaseServices.Entity = CType(AttVar.GetObject(OpenMode.ForRead), DatabaseServices.Entity)

                If TypeOf EntObj Is DatabaseServices.AttributeDefinition Then
                    With CType(EntObj, DatabaseServices.AttributeDefinition)
                        ' Tags are compared without regard to case, and every definition with a
                        ' matching tag gets the value.
                        If .Tag.ToUpper = AttTag.ToUpper Then
                            TblObj.Cells(RowInd, ColInd).SetBlockAttributeValue(.ObjectId, AttVal)
                        End If
                    End With
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Sets table data row count.
    ''' 
    ''' If the count is more than 1, you have to set the style.  If it is the first time creating a table, there is a bug regardless the table style.
    ''' </summary>
    ''' <param name="TblObj"></param>
    ''' <param name="NewCnt"></param>
    ''' <param name="RowHgt"></param>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub SetDataRowCount(ByVal TblObj As DatabaseServices.Table, _
                               ByVal NewCnt As Integer, _
                               Optional ByVal RowHgt As Double = 1.0)
        'data area start
        Dim DatStr As Integer = TblObj.FirstRow
        ' The target row count is the first data row plus NewCnt. With FirstRow 1 and NewCnt 5 the
        ' target is 6: a 3-row table gets 3 rows appended, and an 8-row table loses 2 rows
        ' starting at row 1.
        Dim RowDif As Integer = DatStr + NewCnt

        RowDif = TblObj.Rows.Count - RowDif

        If RowDif < 0 Then
            TblObj.InsertRows(TblObj.Rows.Count, RowHgt, Math.Abs(RowDif))
        ElseIf RowDif > 0 Then
            TblObj.DeleteRows(DatStr, Math.Abs(RowDif))
        End If

        'change length
        With CType(TblObj.TableStyle.GetObject(OpenMode.ForRead), DatabaseServices.TableStyle)
            'title
            If Not .IsTitleSuppressed Then
                ' Title and header cells get the style's text height and fill again after rows
                ' were added or removed.
                For IntCnt As Int32 = 0 To TblObj.Columns.Count - 1
                    TblObj.Cells(0, IntCnt).TextHeight = .TextHeight(RowType.TitleRow)
                    TblObj.Cells(0, IntCnt).BackgroundColor = .BackgroundColor(RowType.TitleRow)
                Next
            End If

            'header
            If Not .IsHeaderSuppressed Then
                Dim HdrRow As Integer = TblObj.HeaderRow

                ' Skips the header when deletion has left fewer rows than its index.
                If HdrRow < TblObj.Rows.Count Then
                    For IntCnt As Int32 = 0 To TblObj.Columns.Count - 1
                        TblObj.Cells(HdrRow, IntCnt).TextHeight = .TextHeight(RowType.HeaderRow)
                        TblObj.Cells(HdrRow, IntCnt).BackgroundColor = .BackgroundColor(RowType.HeaderRow)
                    Next
                End If
            End If

            'data table style
            Dim FrsDatCel As CellRange = _
                CellRange.Create(TblObj, DatStr, 0, _
                                 DatStr, TblObj.Columns.Count - 1)

            'following rows
            For IntCnt As Int32 = DatStr + 1 To TblObj.Rows.Count - 1
                Dim CelRng As CellRange = _
                    CellRange.Create(TblObj, IntCnt, 0, _
                                     IntCnt, TblObj.Columns.Count - 1)

                ' Copies only the formatting of the first data row, keeps each row's own values,
                ' and then matches that row's height.
                TblObj.CopyFrom(TblObj, TableCopyOptions.SkipValue, _
                                FrsDatCel, CelRng)

                TblObj.Rows(IntCnt).Height = TblObj.Rows(DatStr).Height
            Next
        End With

        TblObj.RecomputeTableBlock(True)
        TblObj.GenerateLayout()
    End Sub

    ''' <summary>
    ''' Sets the width of the table by adjustment each column proportianally.
    ''' </summary>
    ''' <param name="TblObj"></param>
    ''' <param name="NewWid"></param>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub SetWidth(ByVal TblObj As DatabaseServices.Table, ByVal NewWid As Double)
        ' Only narrows the table; a NewWid at or above the current width leaves it as it is.
        If TblObj.Width > NewWid Then
            Dim ColCnt As New List(Of Double)

            For IntCnt As Integer = 0 To TblObj.Columns.Count - 1

                ' The ratios are taken before the table width changes. Columns 30 and 70 with
                ' NewWid 50 become 15 and 35.
                ColCnt.Add(TblObj.Columns.Item(IntCnt).Width / TblObj.Width)
            Next

            TblObj.Width = NewWid

            For IntCnt As Integer = 0 To TblObj.Columns.Count - 1

                TblObj.Columns.Item(IntCnt).Width = (TblObj.Width * ColCnt(IntCnt))
            Next
        End If
    End Sub


    ''' <summary>Puts the text (mtext codes allowed) into the mtext.</summary>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub SetContents(ByVal MtxObj As DatabaseServices.MText, ByVal TxtStr As String)
        MtxObj.Contents = TxtStr
    End Sub
End Module
