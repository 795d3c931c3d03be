' Lets the user edit the name, description and starting station of an alignment drawn as a
' polyline. On load the user picks a polyline in the editor, GetInfo fills the text boxes from it,
' and Accept is then enabled; if the pick is cancelled the form closes unseen. Accept checks the
' name with IsValid and for uniqueness among Alignments.GetList before writing the values back
' through SetInfo. The AliInf field carries the picked object's data from load to accept.
Imports DotNetSupp
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Public Class AliProperties

  ' ----------------------------------------------------------------
  ' Class Data
  ' ----------------------------------------------------------------

  Private AliInf As New AlignInfo
  ''' <summary>
  ''' Key passed to ShowHelp for this dialog.
  ''' </summary>
  Private ObjKey As String = "AliSetPrp"

  ' ----------------------------------------------------------------
  ' Accept Button Event
  ' ----------------------------------------------------------------

  Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click
    Dim ValNam As Boolean    ' Name is Valid Flag
    Dim ObjLst As List(Of String)
    Dim BLkTbl As BlockTableRecord
    Dim ValMsg As String

    ValNam = IsValid(AliNam.Text)

    If ValNam Then

      Dim HorOid As ObjectId = AliInf.HorOid
      Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction
        BLkTbl = ModelSpace(ActDbs, OpenMode.ForWrite)
        ValMsg = ""
        ' Check for Unique Name
        ObjLst = Alignments.GetList()

        ' When ValAli is False the name must not match any listed name; otherwise the check runs
        ' only if the name changed, ignoring case, so renaming "Main" to "MAIN" passes without a
        ' lookup.
        If Not AliInf.ValAli Then
          If GenStrings.Contains(ObjLst, AliNam.Text, True) Then
            ValMsg = "Name Already Exists"
          End If
        Else
          If Not AliInf.AliNam.ToUpper = AliNam.Text.ToUpper Then
            If GenStrings.Contains(ObjLst, AliNam.Text, True) Then
              ValMsg = "Name Already Exists"
            End If
          End If
        End If

        ' The values are written only when the object's DXF name is LWPOLYLINE, but the
        ' transaction commits and the form closes either way.
        If ValMsg = "" Then

          ' get the object data

          If AliInf.HorOid.ObjectClass.DxfName = "LWPOLYLINE" Then
            AliInf.AliNam = AliNam.Text
            AliInf.AliDes = AliDes.Text
            AliInf.BegSta = ToDouble(AliBeg.Text)
            SetInfo(AliInf)
          End If
          ActTrn.Commit()
          Close()
        Else
          MsgBox(ValMsg, MsgBoxStyle.Exclamation, "MapWorks")
        End If
      End Using
    Else
      MsgBox("Name Cannot Be Blank", MsgBoxStyle.Exclamation, "MapWorks")
    End If
  End Sub

  ' ----------------------------------------------------------------
  ' Cancel Button Event
  ' ----------------------------------------------------------------

  Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
    Close()
  End Sub

  ' ----------------------------------------------------------------
  ' Help Button Event
  ' ----------------------------------------------------------------

  Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
    ShowHelp(ActEdt, ObjKey)
  End Sub

  ' ----------------------------------------------------------------
  ' Load Form
  ' ----------------------------------------------------------------

  Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
    '' apply theme
    If DarkTheme(ActEdt) Then SetDark(Me, AppUseBlu)
    ' The title gets the "MapWorks" prefix only when no debugger is attached.
    If Not System.Diagnostics.Debugger.IsAttached Then Text = "MapWorks " & Text

    Dim Opts As New PromptEntityOptions(vbLf & "DS> Select Alignment: ")
    Dim Rslt As PromptEntityResult
    Opts.SetRejectMessage(vbLf & "DS> Selection Error, No Alignment Selected !")
    ' True makes the pick accept the Polyline class exactly, not types derived from it.
    Opts.AddAllowedClass(GetType(Polyline), True)
    Rslt = ActEdt.GetEntity(Opts)

    If Rslt.Status = PromptStatus.OK Then
      Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction
        AliInf = GetInfo(Rslt.ObjectId)
        AliNam.Text = AliInf.AliNam
        AliDes.Text = AliInf.AliDes
        AliBeg.Text = AliInf.BegSta.ToString
      End Using
      Accept.Enabled = True
      AliNam.Focus()
    Else
      ' Opacity 0 plus DoEvents keeps the form from showing before it closes.
      Opacity = 0
      GenSystem.DoEvents()
      Close()
    End If

  End Sub

End Class
