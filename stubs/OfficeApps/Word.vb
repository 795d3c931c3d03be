' Stand-in for the COM server Word.Application: documents in memory, each written as a file (OfficeApps\Word under the temp folder) when text is pasted into it.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

Namespace Word

  <ComVisible(True), ProgId("Word.Application")>
  Public Class Application

    Private Shared ReadOnly _Documents As New Documents

    ''' <summary>The folder the documents are written to.</summary>
    Public Shared ReadOnly Property OutputFolder As String
      Get
        Return Path.Combine(Path.GetTempPath(), "OfficeApps", "Word")
      End Get
    End Property

    Public ReadOnly Property Application As Application
      Get
        Return Me
      End Get
    End Property

    Public Property Visible As Boolean

    Public ReadOnly Property Documents As Documents
      Get
        Return _Documents
      End Get
    End Property

    ''' <summary>The insertion point of the active (last added) document.</summary>
    Public ReadOnly Property Selection As Selection
      Get
        If _Documents.Active Is Nothing Then Throw New COMException("This command is not available because no document is open.", &H800A1098)
        Return _Documents.Active.Selection
      End Get
    End Property

  End Class

  Public Class Documents

    Private ReadOnly _List As New List(Of Document)
    Friend Active As Document

    Public Function Add() As Document
      Dim Doc As New Document("Document" & (_List.Count + 1))
      _List.Add(Doc)
      Active = Doc
      Return Doc
    End Function

  End Class

  Public Class Document

    Friend ReadOnly Name As String
    Friend ReadOnly Selection As Selection
    Friend Text As String = ""          ' plain text, or rich text when IsRtf
    Friend IsRtf As Boolean

    Friend Sub New(ByVal Name As String)
      Me.Name = Name
      Selection = New Selection(Me)
    End Sub

    ''' <summary>Writes the document as Name.rtf (rich text) or Name.txt.</summary>
    Friend Sub Save()
      Directory.CreateDirectory(Application.OutputFolder)
      File.WriteAllText(Path.Combine(Application.OutputFolder, Name & If(IsRtf, ".rtf", ".txt")), Text)
    End Sub

  End Class

  ''' <summary>The insertion point, an offset into the document's text.</summary>
  Public Class Selection

    Private ReadOnly _Doc As Document
    Private _Start As Integer, _End As Integer

    Friend Sub New(ByVal Doc As Document)
      _Doc = Doc
    End Sub

    ''' <summary>Direction 1 (start) or 0 (end) collapses the selection to that end.</summary>
    Public Sub Collapse(Optional ByVal Direction As Integer = 1)
      If Direction = 1 Then _End = _Start Else _Start = _End
    End Sub

    ''' <summary>
    ''' Puts the clipboard in place of the selection: its rich text where it holds some (a
    ''' document then holds that one piece), else its plain text.
    ''' </summary>
    Public Sub Paste()
      Dim Rtf As String = Clipboard.GetText(TextDataFormat.Rtf)
      If Not String.IsNullOrEmpty(Rtf) AndAlso (_Doc.Text.Length = 0 OrElse _Doc.IsRtf) Then
        _Doc.Text = Rtf : _Doc.IsRtf = True
        _Start = Rtf.Length : _End = _Start
      Else
        Dim Txt As String = Clipboard.GetText()
        If String.IsNullOrEmpty(Txt) Then Throw New COMException("This method or property is not available because the Clipboard is empty or not valid.", &H800A1066)
        _Doc.Text = _Doc.Text.Substring(0, _Start) & Txt & _Doc.Text.Substring(_End)
        _Start += Txt.Length : _End = _Start
      End If
      _Doc.Save()
    End Sub

  End Class

End Namespace
