Imports System.IO
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp.GenBinary
Imports DotNetSupp.GenDataTable
Imports DotNetSupp.GenDateTime
Imports DotNetSupp.GenForms
Imports DotNetSupp.GenRegistry
Imports DotNetSupp.GenStrings
Imports DotNetSupp.GenSystem

''' <summary>
''' Dialog that imports polygon shapefile records as polylines with a centred MText label and
''' registers each one in Parcels. OK stays disabled until a polygon .shp with a matching .dbf has
''' been picked.
''' </summary>
Public Class ParShapeRead

    'NOTES: DS-->Command Line, RR-->Text Buffer, OD-->Dialog Box
    'NOTES: cbx-->ComboBox, lbx-->ListBox

  '========================================================================================================================================
  '   SET STRUCTURES
  '========================================================================================================================================
  Private DbfFil As String = ""

  '========================================================================================================================================
  '   GLOBAL VARIABLES FOR DCL CONTROL
  '========================================================================================================================================
  Private SitDic As New Dictionary(Of String, ObjectId)             'Site List Values
  Private ObjKey As String = "ParShpRed"                            'Registry Key Value

  '========================================================================================================================================
  '     ALL FORM AND DIALOG CONTROL LOGIC
  '========================================================================================================================================
  Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
    If DarkTheme(ActEdt()) Then SetDark(Me, AppUseBlu)                      'Set Dark Colors
    If Not Debugger.IsAttached Then Text = "MapWorks " & Text               'App Name Text
    SitLst.Enabled = False                                                  'Disable Site Name
  End Sub
  Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
    ' Runs on every close, Cancel included, so the last site text is always written back.
    RegPutValue("MapWorks", ObjKey, "SitNam", SitLst.Text)                  'Write Last Site
  End Sub
  Private Sub ShpSel_Click(sender As Object, e As EventArgs) Handles ShpSel.Click
    Using DLG As New OpenFileDialog                                                               'Declare Dialog
      DLG.Filter = "ESRI Files (*.shp)|*.shp"                                                     'Set Extensions
      DLG.Title = "Select Shape File"                                                             'Set Title
      If DLG.ShowDialog = Windows.Forms.DialogResult.OK Then                                      'Show And Check
        ShpFil.Text = DLG.FileName                                                                'Set Shapefile Name
        Dim FilTyp As Integer = 0
        ' The shapefile header stores file code 9994 big-endian at offset 0 and the shape type
        ' little-endian at offset 32. If the code does not match, FilTyp stays 0 and the polygon
        ' check below rejects the file.
        Using BinRed As New BinaryReader(File.Open(ShpFil.Text, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
          Dim MgcNum As Integer = ReadInt32(BinRed, True)                                         'Get Magic Number
          If MgcNum = 9994 Then                                                                   'Check Magic Number
            BinRed.BaseStream.Seek(32, SeekOrigin.Begin)                                          'Move To Position
            FilTyp = BinRed.ReadInt32                                                             'Read From File
          End If
          BinRed.Close()                                                                          'Close the File
        End Using
        If FilTyp = ShapeSupport.ShapeType.Polygon Then                                           'Check Shape Type
          ' The attribute table must sit beside the .shp with the same base name.
          Dim DbfFil As String = Path.ChangeExtension(ShpFil.Text, ".dbf")                        'Set Name For Attributes
          If File.Exists(DbfFil) Then                                                             'Check If File Exists
            Dim AttFld As List(Of DataField) = DbfFields(DbfFil)                                  'Get The Fields List
            SitLst.Items.Clear()                                                                  'Clear Previous Items
            NamLst.Items.Clear()                                                                  'Clear Previous Items
            DesLst.Items.Clear()                                                                  'Clear Previous Items
            FldGrd.Rows.Clear()                                                                   'Clear Previous Rows
            For Each DtaFld As DataField In AttFld                                                'Loop The Fields
              SitLst.Items.Add(DtaFld.FldNam)                                                     'Add The Item
              NamLst.Items.Add(DtaFld.FldNam)                                                     'Add The Item
              DesLst.Items.Add(DtaFld.FldNam)                                                     'Add The Item
              ' Column 0 holds the include flag and column 1 the field name. Accept_Click reads
              ' the cells by these indexes, so the column order must not change.
              FldGrd.Rows.Add(True, DtaFld.FldNam, DtaFld.FldTyp, DtaFld.FldLen, DtaFld.FldDec)   'Add The Row
            Next
            FldGrd.Columns(1).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill                  'Set Mode To Fill
            SitLst.Text = Path.GetFileNameWithoutExtension(DLG.FileName)                          'Set Site Name
            ' "<Auto>" is not a field name, so unless a field is literally called that, the name
            ' lookup returns "" and a generated key is used.
            NamLst.Text = "<Auto>"                                                                'Set Default Value
            FldGrd.AutoResizeColumns()                                                            'Resize All Columns
            Accept.Enabled = True                                                                 'Enable Ok Button
          Else
            MsgBox("Corresponding Data File Missing !!!", MsgBoxStyle.Exclamation, Text)           'End Warning Message
            Exit Sub                                                                              'Return
          End If
        Else
          MsgBox("Selected File Not Polygon Type !!!", MsgBoxStyle.Exclamation, Text)              'End Warning Message
          Exit Sub                                                                                'Return
        End If
      End If
    End Using                                                                                     'Release Dialog
  End Sub
  Private Sub FldAll_Click(sender As Object, e As EventArgs) Handles FldAll.Click
    For N = 0 To FldGrd.RowCount - 1                                                  'Loop Rows
      FldGrd.Item(0, N).Value = True                                                  'Set True For All Fields
    Next
  End Sub
  Private Sub FldNon_Click(sender As Object, e As EventArgs) Handles FldNon.Click
    For N = 0 To FldGrd.RowCount - 1                                                  'Loop Rows
      FldGrd.Item(0, N).Value = False                                                 'Set False For All Fields
    Next
  End Sub
  Private Sub FldInv_Click(sender As Object, e As EventArgs) Handles FldInv.Click
    For N = 0 To FldGrd.RowCount - 1                                                  'Loop Rows
      ' Every row is added with a Boolean, so Not always has a value to flip.
      FldGrd.Item(0, N).Value = Not FldGrd.Item(0, N).Value                           'Invert All Fields
    Next
  End Sub
  Private Sub WinPik_Click(sender As Object, e As EventArgs) Handles WinPik.Click
    ' The form is hidden so the corners can be picked in the drawing. It is shown again on every
    ' path, including a cancelled prompt.
    FormHide(ActEdt, Me, False)                                                       'Hide The Form
    Dim Ext3d As New Extents3d                                                        'Declare Points
    Dim PrtPtsOpt As New PromptPointOptions(vbCrLf & "DS> First Corner:")             'Declaer Prompt
    Dim PrtPtsRes As PromptPointResult = ActEdt.GetPoint(PrtPtsOpt)                   'Get First Corner
    If (PrtPtsRes.Status = PromptStatus.OK) Then                                      'Check For OK
      Dim CrnPtsOpt As New PromptCornerOptions(vbCrLf & "DS> Other Corner:", PrtPtsRes.Value)
      Dim CrnPtsRes As PromptPointResult = ActEdt.GetCorner(CrnPtsOpt)                'Get Other Corner
      If (CrnPtsRes.Status = PromptStatus.OK) Then                                    'Check For OK
        ' Extents3d orders the corners itself. For example, picks at (10,50) then (30,20) give min
        ' (10,20) and max (30,50).
        Ext3d.AddPoint(PrtPtsRes.Value)                                               'Get First Point
        Ext3d.AddPoint(CrnPtsRes.Value)                                               'Get Other Point
        NorMin.Text = Format(Ext3d.MinPoint.Y, "0.000")                               'Echo Bottom Corner North
        EasMin.Text = Format(Ext3d.MinPoint.X, "0.000")                               'Echo Bottom Corner East
        NorMax.Text = Format(Ext3d.MaxPoint.Y, "0.000")                               'Echo Top Corner North
        EasMax.Text = Format(Ext3d.MaxPoint.X, "0.000")                               'Echo Top Corner East
      End If
    End If
    FormShow(ActEdt, Me, False)                                                       'Show Hidden Form
  End Sub
  Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
    ShowHelp(ActEdt, ObjKey)                                                          'Show The Help File
  End Sub
  Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click
    If IsValid(ShpFil.Text) Then                                                      'Check Shapefile Name
      If IsValid(NamLst.Text) Then                                                    'Check Name Field
        Dim PrcExt As New Extents3d                                                   'Set Defatult Extents
        Dim PrcExp As Boolean = False                                                 'Set For No Exceptions
        ' The window applies only when all four boxes are filled; otherwise every record is drawn.
        ' CDbl throws on text that is not numeric.
        If IsValid(NorMin.Text) AndAlso IsValid(EasMin.Text) AndAlso IsValid(NorMax.Text) AndAlso IsValid(EasMax.Text) Then
          ' East is X and North is Y.
          Dim MinPnt As New Point3d(CDbl(EasMin.Text), CDbl(NorMin.Text), 0)
          Dim MaxPnt As New Point3d(CDbl(EasMax.Text), CDbl(NorMax.Text), 0)
          PrcExt = New Extents3d(MinPnt, MaxPnt)                                      'Set Exception Zone
          PrcExp = True                                                               'Set For Exceptions
        End If
        Using ShpObj As New ShapeFile                                                 'Declare The Shape File
          ShpObj.Open(ShpFil.Text)                                                    'Open The Shape File
          ' The type is checked again on the opened file instead of relying on the header read
          ' done at pick time.
          If ShpObj.FileType = ShapeSupport.ShapeType.Polygon Then                    'Check Shape Type
            Dim RecCnt As Integer = CInt(ShpObj.Count)                                'Get The Record Count
            Dim StrTim As Date = Now                                                  'Set Start Time
            EchoString(ActEdt, "DS> Processing Parcel Data ... ", False)              'Echo Start
            DoEvents()                                                                'DoEvents
            Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction  'Declare Transaction
              Dim BlkTbl As BlockTableRecord = ModelSpace(ActDbs(), OpenMode.ForWrite) 'Get Model
              ' Inside this block SitLst is the list of existing parcel names, not the Site combo.
              ' It holds upper-case names for duplicate checks.
              Dim SitLst As List(Of String) = Parcels.List                            'Get The Current List
              ProgressInit(ActEdt, "Evaluating:", 100)                                'Start The Progress
              Dim ParCnt As Integer = 0                                               'Set The Parcel Conunt
              ' One time key per run. With ParCnt, unnamed parcels become "yyyyMMddHHmmss-00001",
              ' "-00002" and so on. The counter only advances for unnamed parcels.
              Dim ParKey As String = Date.Now.ToString("yyyyMMddHHmmss")              'Get Parcel Time Key
              Dim PrgLst As Integer = 0                                               'Last Progress Percent
              For C = 0 To RecCnt - 1                                                 'Loop Points
                Dim ShpPts As List(Of List(Of Point3d)) = ShpObj.ReadPoints(C)        'Get Points
                Dim ShpVld As Dictionary(Of String, String) = ShpObj.ReadData(C)      'Get The Valid Data Row
                ' Only records with exactly one ring are drawn. Records with several rings or none
                ' are skipped but still count toward progress.
                If ShpPts.Count = 1 Then
                  Dim WrkLst As List(Of Point3d) = ShpPts(0)                          'Get The List
                  Dim WrkPro As Boolean = True                                        'Set To Process
                  ' Only parcels whose point extents overlap the window are drawn.
                  If PrcExp Then WrkPro = SupExtExtents3d.Overlaps(PrcExt, SupExtPoint3d.Extents(WrkLst), True) 'Check Extents
                  If WrkPro Then                                                      'Check To Process
                    Dim WrkPly As Entity = WrkLst.ToPolyline                          'Convert To Polyline
                    ' Defaults are applied before ColorIndex so they do not overwrite it.
                    WrkPly.SetDatabaseDefaults()                                      'Set Database Defaults
                    WrkPly.ColorIndex = 256                                           'Set To ByLayer
                    BlkTbl.AppendEntity(WrkPly)                                       'Add The Table Record
                    ActTrn.AddNewlyCreatedDBObject(WrkPly, True)                      'Update The Transactions
                    Dim STName As String = TryGetValue(ShpVld, NamLst.Text, "")       'Get Site Name
                    If IsInvalid(STName) Then                                         'Check For No Site Name
                      ParCnt = ParCnt + 1                                             'Increment Parcel Count
                      STName = ParKey & "-" & ParCnt.ToString("00000")                'Set Site Name Parent Key
                    End If
                    ' The duplicate check ignores case because both sides are upper-cased. IIf
                    ' evaluates both branches, so DateTimeKey runs for every parcel even when the
                    ' name is kept.
                    STName = CStr(IIf(SitLst.Contains(STName.ToUpper()), DateTimeKey(Nothing), STName)) 'Check For Dup And Reset
                    Dim STDesc As String = TryGetValue(ShpVld, DesLst.Text, "")       'Get Parcel Desc Value
                    Parcels.AddByName(STName, STDesc)                                 'Save The Site Name
                    ' ObjectId is only assigned once AppendEntity has run, so the registrations
                    ' must come after it. The polyline and its label are both filed under the same
                    ' name.
                    Parcels.ObjectAdd(STName, WrkPly.ObjectId)                        'Save The Object ID
                    Dim TxtAtp As New MText                                           'Declare New Attach Point
                    TxtAtp.SetDatabaseDefaults()                                      'Set Database Defaults
                    TxtAtp.Attachment = AttachmentPoint.MiddleCenter                  'Set Defaults
                    TxtAtp.Location = WrkPly.Points(0.0).Centroid(SupExtPoint3d.CentroidMethod.AlwaysInside) 'Set The Centroid
                    TxtAtp.Contents = STName & vbCrLf & STDesc                        'Set The Site Name
                    BlkTbl.AppendEntity(TxtAtp)                                       'Add The Table Record
                    ActTrn.AddNewlyCreatedDBObject(TxtAtp, True)                      'Update The Transactions
                    Parcels.ObjectAdd(STName, TxtAtp.ObjectId)                        'Save The Object ID
                    Dim ParExt As New Dictionary(Of String, String)                   'Declare Extended Data
                    For R As Integer = 0 To FldGrd.RowCount - 1                       'Loop The Rows
                      ' Only checked rows are copied into the extended data.
                      If FldGrd.Item(0, R).Value = True Then                          'Check The Check
                        Dim WrkNam As String = CStr(FldGrd.Item(1, R).Value)          'Data Field Name
                        ParExt.Add(WrkNam, ShpVld(WrkNam))                            'Set In Extended
                      End If
                    Next
                    ' Extended data is written only when at least one field is checked.
                    If ParExt.Count > 0 Then Parcels.SetExtended(STName, ParExt, Nothing) 'Save The Extended
                    ' Adding the name here makes later records in the same file count as
                    ' duplicates too.
                    SitLst.Add(STName.ToUpper)                                        'Add STName
                  End If
                End If
                ' "/" divides as Double, and CInt rounds half to even. With 400 records, C=2 gives
                ' 0 and C=3 gives 1. The bar is bumped once per change, matching the 100 steps
                ' given to ProgressInit. With zero records the loop never runs, so nothing is
                ' divided by zero.
                Dim PrcPct As Integer = CInt(C / RecCnt * 100)                        'Get The Percent Done and Stop
                If Not PrcPct = PrgLst Then                                           'Check It It Changed
                  ProgressBump(ActEdt)                                                'Bump The Progress
                  PrgLst = PrcPct                                                     'Update
                  DoEvents()                                                          'DoEvents
                End If
              Next
              ProgressStop(ActEdt)                                                    'Stop the Progress
              ' Drawn entities are kept only on commit. If anything throws earlier, disposing the
              ' uncommitted transaction discards every entity from this run.
              ActTrn.Commit()                                                         'Commit The Transaction
            End Using
            EchoString(ActEdt, "DS> Processing Parcel Data ... " & Now.Subtract(StrTim).TotalSeconds.ToString("0.0000 Seconds"), True)
            DoEvents()
            Me.Close()                                                                'Close The Dialog
          Else
            MsgBox("Shape Type Mismatch", MsgBoxStyle.Exclamation, Me.Text)           'Give Warning
          End If
        End Using
      Else
        MsgBox("No Parcel Name Field Specified", MsgBoxStyle.Exclamation, Text)       'Name Field Missing
      End If
    Else
      MsgBox("No Shapefile Specified", MsgBoxStyle.Exclamation, Text)                 'Selected Name Missing
    End If
  End Sub
  Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
    Me.Close()                                                                        'End The Process
  End Sub

End Class
