' Previews image files linked from drawing entities as the cursor hovers over them. On load, the
' form hooks the point monitor of the active document and of each document created while it is
' open. Each hover takes the first entity under the cursor and finds its first hyperlink with a
' listed image extension. It resolves a relative link against the drawing's path and shows the
' file in the picture box, with its name in a label. Disposal removes the document-created
' handler.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices
Imports DotNetSupp

Public Class ImgLinkInspect

    Private ObjKey As String = "ImgLnkIns"
    ''' <summary>
    ''' Upper-case extensions without the dot, compared with the text after the last period of a
    ''' link name.
    ''' </summary>
    Private ExtLst As New List(Of String)(New String() {"BMP", "EMF", "GIF", "JPG", "PNG", "TIF", "TIFF", "WMF"})

    Private Sub DocCreated(ByVal sender As Object, ByVal e As DocumentCollectionEventArgs)
        ' A Nothing argument marks the direct call from Load, so the already active document is
        ' hooked.
        Dim doc As Document = If(e Is Nothing, Application.DocumentManager.MdiActiveDocument, e.Document)
        AddHandler doc.Editor.PointMonitor, AddressOf HoverCallBack
    End Sub

    Private Sub ImgClr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImgClr.Click
        If PicBox.Image IsNot Nothing Then
            PicBox.Image.Dispose()
            PicBox.Image = Nothing
        End If
    End Sub

    Private Sub HoverCallBack(ByVal sender As Object, ByVal e As PointMonitorEventArgs)
        ' Any exception is swallowed, so a failed read leaves the current preview unchanged.
        Try
            Dim paths As FullSubentityPath() = e.Context.GetPickedEntities()
            If paths.Length > 0 Then
                ' Only the first picked path and its first object id are used.
                Dim path As FullSubentityPath = paths(0)
                Using trans As Transaction = ActEdt.Document.TransactionManager.StartTransaction
                    Dim ent As Entity = trans.GetObject(path.GetObjectIds()(0), OpenMode.ForRead)
                    Dim strHyp As String = ""
                    If ent.Hyperlinks.Count > 0 Then
                        '//Only first usable link will be accepted
                        Using csHyp As HyperLinkCollection = ent.Hyperlinks
                            For Each ahl As HyperLink In csHyp
                                ' For "a.png" the part after the last dot is "PNG". A name with no
                                ' dot is compared whole.
                                If ahl.Name.Length > 3 Then
                                    Dim sPart As String = ahl.Name.Substring(ahl.Name.LastIndexOf(".") + 1).ToUpper
                                    If ExtLst.Contains(sPart) Then
                                        strHyp = ahl.Name
                                        Exit For
                                    End If
                                End If
                            Next
                        End Using
                    End If

                    If (strHyp.Length > 0) Then
                        If (GenSystem.IsRelativeName(strHyp)) Then
                            strHyp = GenSystem.GetRelativeRev(DwgFull(ActEdt), strHyp)
                        End If

                        ' When the file is missing, the previous image stays shown.
                        If IO.File.Exists(strHyp) Then
                            If PicBox.Image IsNot Nothing Then
                                PicBox.Image.Dispose()
                                PicBox.Image = Nothing
                            End If

                            Select Case System.IO.Path.GetExtension(strHyp).ToUpper
                                Case ".GIF"
                                    PicBox.Image = New Bitmap(strHyp)

                                Case Else
                                    ' Other formats are read through a stream that allows shared
                                    ' writing, then copied into a new Bitmap that outlives the
                                    ' closed stream.
                                    Using AFS As New IO.FileStream(strHyp, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite)
                                        Using tmpImg As Image = Image.FromStream(AFS)
                                            PicBox.Image = New Bitmap(tmpImg)
                                        End Using
                                    End Using

                            End Select

                            FilLbl.Text = IO.Path.GetFileNameWithoutExtension(strHyp)
                            FilLbl.ToolTipText = strHyp

                        End If
                    End If
                End Using
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If DarkTheme(ActEdt) Then SetDark(Me, AppUseBlu)
        AddHandler Application.DocumentManager.DocumentCreated, AddressOf DocCreated
        ' Hooks the document that is already open, since DocumentCreated fires only for later
        ' ones.
        DocCreated(Nothing, Nothing)
    End Sub

    Private Sub MainForm_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        RemoveHandler Application.DocumentManager.DocumentCreated, AddressOf DocCreated
    End Sub

    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click

        ' Help is shown only while at least one document is open.
        If Application.DocumentManager.Count > 0 Then ShowHelp(ActEdt, ObjKey)

    End Sub

End Class
