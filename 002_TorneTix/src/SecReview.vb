' Shows a preview of drawing blocks that belong to a chosen alignment, and exports them as DWG
' files or images. Load restores the splitter width and zoom factor from the registry, fills the
' alignment list, reads and sorts the block names, then filters them into SecLst. Selecting
' exactly one section renders it into DisBmp, which the copy and single-image save actions reuse.
' IsInit suppresses handler work while the lists are being filled and during bulk selection
' changes. Closing stores the settings and disposes the preview bitmap.
Imports System.Collections.Generic
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Imports DotNetSupp

Public Class SecReview
  ''' <summary>
  ''' Starts True so selection events raised while Load fills the lists do nothing until BlkLst is
  ''' ready.
  ''' </summary>
  Private IsInit As Boolean = True
  Private BlkLst As New List(Of String)
  ''' <summary>
  ''' Bitmap currently shown in PicBox; each new preview replaces it, and the previous one is
  ''' disposed only after PicBox points at the new image.
  ''' </summary>
  Private DisBmp As Bitmap = Nothing
  Private ObjKey As String = "SecQuiRev"

  Private Sub AliLst_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles AliLst.SelectedIndexChanged
    If Not IsInit Then
      SecLst.Items.Clear()
      For Each Blk As String In BlkLst
        ' A block is listed only if its name begins with the alignment text and contains a plus
        ' sign; for example, alignment "A1" lists "A1+100".
        If Blk.StartsWith(AliLst.Text) AndAlso Blk.Contains("+") Then SecLst.Items.Add(Blk)
      Next
      ' Selecting the first entry fires SecLst_SelectedIndexChanged, which renders its preview.
      If SecLst.Items.Count > 0 Then SecLst.SelectedIndex = 0
    End If
  End Sub


  Private Sub ConAll_Click(sender As Object, e As EventArgs) Handles ConAll.Click
    IsInit = True
    ' IsInit is raised so each SetSelected call skips rendering; no preview is redrawn afterwards.
    For I As Integer = 0 To SecLst.Items.Count - 1
      SecLst.SetSelected(I, True)
    Next
    IsInit = False
  End Sub

  Private Sub ConNon_Click(sender As System.Object, e As System.EventArgs) Handles ConNon.Click
    IsInit = True
    For I As Integer = 0 To SecLst.Items.Count - 1
      SecLst.SetSelected(I, False)
    Next
    IsInit = False
  End Sub


  Private Sub MainForm_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
    '-----Save Window Location
    RegPutValue("MapWorks", ObjKey, "SplCon", SplCon.Panel1.Width)
    ' The zoom text is stored exactly as typed; Load reads it back with "1.0" as the default.
    RegPutValue("MapWorks", ObjKey, "ZomFac", ZomFac.Text)
    If DisBmp IsNot Nothing Then DisBmp.Dispose()
  End Sub

  Private Sub MainForm_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
    ' This works even when a child control has focus, because Load sets KeyPreview.
    If e.KeyCode = Keys.Escape Then Close()
  End Sub

  Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    If ActEdt.DarkTheme Then SetDark(Me, AppSupport.AppUseBlu)

    '-----Update Windows Title Bar
    If Debugger.IsAttached = False Then
      Text = "MapWorks " & Text
    End If
    '-----Restore Window State
    SplCon.SplitterDistance = RegGetValue("MapWorks", ObjKey, "SplCon", SplCon.Panel1.Width)
    ZomFac.Text = RegGetValue("MapWorks", ObjKey, "ZomFac", "1.0")

    ' Sized to PicBox at load time; later captures use PicBox's size at the moment of capture.
    DisBmp = New Bitmap(PicBox.Width, PicBox.Height)
    PicBox.Image = DisBmp

    '-----Load Alignments
    Using tr As Transaction = ActDbs.TransactionManager.StartTransaction()
      ' This local shadows the list box, so Me.AliLst is needed to reach the control.
      Dim AliLst As List(Of String) = Alignments.GetList()
      If AliLst.Count > 0 Then
        Me.AliLst.Items.AddRange(AliLst.ToArray)
        ' This raises the selection event, but IsInit is still True, so filtering waits until
        ' BlkLst is loaded and sorted below.
        Me.AliLst.SelectedIndex = 0
      End If
      BlkLst = ActDbs.BlockList(False, False)
    End Using

    KeyPreview = True
    IsInit = False
    BlkLst.Sort()
    AliLst_SelectedIndexChanged(Nothing, Nothing)
  End Sub

  Private Sub SecLst_MouseClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles SecLst.MouseClick
    If e.Button = Windows.Forms.MouseButtons.Right Then
      ConMnu.Show()
    End If
  End Sub

  Private Sub SecLst_SelectedIndexChanged(sender As Object, e As EventArgs) Handles SecLst.SelectedIndexChanged
    If Not IsInit Then
      ' A preview is drawn only for a single selection; with several selected, DisBmp keeps the
      ' last single preview.
      If SecLst.SelectedItems.Count = 1 Then
        Using tr As Transaction = ActDbs.TransactionManager.StartTransaction
          Dim Blt As BlockTable = ActDbs.BlockTableId.GetObject(OpenMode.ForRead)
          Dim Rec As BlockTableRecord = Blt(SecLst.Text).GetObject(OpenMode.ForRead)
          ' The capture is cloned because the Using block disposes the original; the clone lives
          ' on as DisBmp.
          Using Bmp As Bitmap = SupExtBlockRec.ImageCapture(Rec, PicBox.Width, PicBox.Height, GenStrings.ToDouble(ZomFac.Text))
            Dim OldBmp As Bitmap = DisBmp
            DisBmp = Bmp.Clone
            PicBox.Image = DisBmp
            If OldBmp IsNot Nothing Then OldBmp.Dispose()
          End Using
        End Using
      End If
    End If
  End Sub

  Private Sub TbrCpy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrCpy.Click
    Clipboard.SetImage(DisBmp)
  End Sub

  Private Sub TbrExp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrExp.Click
    ' With one section selected, the user picks a single DWG file name; otherwise a folder
    ' receives one DWG per selected section.
    If SecLst.SelectedItems.Count = 1 Then
      Using SFD As New SaveFileDialog
      SFD.Filter = "AutoCAD Drawing File (*.dwg)|*.dwg"
      SFD.Title = "Create Drawing File"
      SFD.FileName = SecLst.Text

      If SFD.ShowDialog = DialogResult.OK Then
        Using tr As Transaction = ActDbs.TransactionManager.StartTransaction
          Dim bt As BlockTable = ActDbs.BlockTableId.GetObject(OpenMode.ForWrite)
          Dim btr As BlockTableRecord = tr.GetObject(bt(SecLst.Text), OpenMode.ForWrite)
          SupExtBlockRec.WriteToFile(btr, SFD.FileName, False)
        End Using
      End If
      End Using
    Else
      Using FBD As New FolderBrowserDialog
      FBD.Description = "Select Folder"
      FBD.ShowNewFolderButton = False
      FBD.SelectedPath = ActEdt.DwgPath

      If FBD.ShowDialog = Windows.Forms.DialogResult.OK Then
        Dim dwgPrt As String = FBD.SelectedPath
        ActEdt.ProgressInit("Processing: ", SecLst.SelectedItems.Count)
        For Each dwgNam As String In SecLst.SelectedItems
          ' For example, folder "D:\Out" and section "A1+100" give "D:\Out\A1+100.dwg".
          Dim dwgNamFul As String = dwgPrt & "\" & dwgNam & ".dwg"
          Using tr As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim bt As BlockTable = ActDbs.BlockTableId.GetObject(OpenMode.ForWrite)
            Dim btr As BlockTableRecord = tr.GetObject(bt(dwgNam), OpenMode.ForWrite)
            SupExtBlockRec.WriteToFile(btr, dwgNamFul, False)
          End Using
          ActEdt.ProgressBump()
        Next
        ActEdt.ProgressStop()
      End If
      End Using
    End If
  End Sub

  Private Sub TbrHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrHlp.Click
    ActEdt.ShowHelp(ObjKey)
  End Sub

  Private Sub TbrSav_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrSav.Click
    If SecLst.SelectedItems.Count = 1 Then
      Using SFD As New SaveFileDialog
        SFD.Filter = GenImage.ImageFilters
        SFD.Title = "Create Image File"
        SFD.FileName = SecLst.Text
        SFD.DefaultExt = "png"

        If SFD.ShowDialog = DialogResult.OK Then
          Dim FilNam As String = SFD.FileName
          ' The image format is chosen from the last three characters of the file name, e.g. "png"
          ' from "sec.png".
          DisBmp.Save(FilNam, GenImage.FormatByExt(FilNam.Substring(FilNam.Length - 3)))
        End If
      End Using
    Else
      Using SFD As New SaveFileDialog
        SFD.Filter = "Tagged Image File (*.tif)|*.tif"
        SFD.Title = "Create MultiPage Image File"
        SFD.FileName = AliLst.Text

        If SFD.ShowDialog = DialogResult.OK Then
          Dim FilNam As String = SFD.FileName
          Dim ImgCodInf As ImageCodecInfo = Nothing
          ' If more than one encoder reports the TIFF MIME type, the last one found is used.
          For Each CodInf As ImageCodecInfo In ImageCodecInfo.GetImageEncoders()
            If CodInf.MimeType = "image/tiff" Then ImgCodInf = CodInf
          Next
          Dim myEncoder As System.Drawing.Imaging.Encoder = System.Drawing.Imaging.Encoder.SaveFlag
          Dim myEncoderParameters As New EncoderParameters(1)
          ' The first frame is saved with MultiFrame to open a multi-page TIFF, later frames are
          ' appended as pages, and the last iteration writes Flush to close the file. With three
          ' sections, PrmInd 0 saves, 1 and 2 append, and 2 also flushes.
          myEncoderParameters.Param(0) = New EncoderParameter(myEncoder, EncoderValue.MultiFrame)

          Dim PrmInd As Integer = 0
          Dim BmpOut As Bitmap = Nothing
          ActEdt.ProgressInit("Processing: ", SecLst.SelectedItems.Count)
          Try
          Using tr As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim Blt As BlockTable = ActDbs.BlockTableId.GetObject(OpenMode.ForRead)
            For Each SecNam As String In SecLst.SelectedItems
              Dim Rec As BlockTableRecord = Blt(SecNam).GetObject(OpenMode.ForRead)
              Using Bmp As Bitmap = SupExtBlockRec.ImageCapture(Rec, PicBox.Width, PicBox.Height, GenStrings.ToDouble(ZomFac.Text))
                If PrmInd = 0 Then
                  ' BmpOut must stay alive across the loop because every SaveAdd goes through the
                  ' bitmap that started the file; it is disposed in the Finally block.
                  BmpOut = Bmp.Clone()
                  BmpOut.Save(FilNam, ImgCodInf, myEncoderParameters)
                Else
                  myEncoderParameters.Param(0) = New EncoderParameter(myEncoder, EncoderValue.FrameDimensionPage)
                  Using BmpTmp As Bitmap = Bmp.Clone()
                    BmpOut.SaveAdd(BmpTmp, myEncoderParameters)
                  End Using
                End If

                ' The flush check runs inside the same iteration, so with one section, frame 0 is
                ' both saved and flushed.
                If PrmInd = SecLst.SelectedItems.Count - 1 Then
                  myEncoderParameters.Param(0) = New EncoderParameter(myEncoder, EncoderValue.Flush)
                  BmpOut.SaveAdd(myEncoderParameters)
                End If
                PrmInd += 1
              End Using
              ActEdt.ProgressBump()
            Next
            ActEdt.ProgressStop()
            tr.Commit()
          End Using
          Finally
            If BmpOut IsNot Nothing Then BmpOut.Dispose()
          End Try
        End If
      End Using
    End If
  End Sub

  Private Sub ZomGen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ZomGen.Click
    ' Re-renders the current single selection at the zoom factor now in ZomFac.
    SecLst_SelectedIndexChanged(Nothing, Nothing)
  End Sub

End Class
