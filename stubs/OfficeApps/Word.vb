' Stand-in for the COM server Word.Application: documents in memory, each written as a file (OfficeApps\Word under the temp folder) when text is pasted into it or put into a table's cell.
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
    Public ReadOnly Property Tables As New Tables(Me)

    Friend Sub New(ByVal Name As String)
      Me.Name = Name
      Selection = New Selection(Me)
    End Sub

    ''' <summary>The text from Start to End (offsets into the text, tables left out).</summary>
    Public Function Range(Optional ByVal Start As Integer = 0, Optional ByVal [End] As Integer = 0) As Range
      Return New Range(Me, Start, [End])
    End Function

    ''' <summary>
    ''' Writes the document as Name.rtf (rich text) or Name.txt; each table stands at its offset in
    ''' the text, a line a row, its cells separated by tabs.
    ''' </summary>
    Friend Sub Save()
      Dim Body As String = Text
      For Each Tbl As Table In Tables.List.OrderByDescending(Function(T) T.Start)
        Body = Body.Insert(Math.Min(Tbl.Start, Body.Length), Tbl.ToText())
      Next
      Directory.CreateDirectory(Application.OutputFolder)
      File.WriteAllText(Path.Combine(Application.OutputFolder, Name & If(IsRtf, ".rtf", ".txt")), Body)
    End Sub

  End Class

  Public Class Tables

    Private ReadOnly _Doc As Document
    Friend ReadOnly List As New List(Of Table)

    Friend Sub New(ByVal Doc As Document)
      _Doc = Doc
    End Sub

    ''' <summary>A table of empty cells at the start of the range.</summary>
    Public Function Add(ByVal Range As Range, ByVal NumRows As Integer, ByVal NumColumns As Integer) As Table
      Dim Tbl As New Table(_Doc, Range.Start, NumRows, NumColumns)
      List.Add(Tbl)
      _Doc.Save()
      Return Tbl
    End Function

  End Class

  Public Class Table

    Private ReadOnly _Doc As Document
    Friend ReadOnly Start As Integer
    Private ReadOnly _Cells As String(,)

    Friend Sub New(ByVal Doc As Document, ByVal Start As Integer, ByVal Rows As Integer, ByVal Columns As Integer)
      _Doc = Doc : Me.Start = Start
      _Cells = New String(Rows - 1, Columns - 1) {}
    End Sub

    ''' <summary>The cell at the row and column (1-based).</summary>
    Public Function Cell(ByVal Row As Integer, ByVal Column As Integer) As Cell
      Return New Cell(New Range(Me, Row, Column))
    End Function

    Friend Property Text(ByVal Row As Integer, ByVal Column As Integer) As String
      Get
        Return If(_Cells(Row - 1, Column - 1), "")
      End Get
      Set(ByVal value As String)
        _Cells(Row - 1, Column - 1) = value
        _Doc.Save()
      End Set
    End Property

    Friend Function ToText() As String
      Dim Out As New System.Text.StringBuilder
      For R As Integer = 0 To _Cells.GetLength(0) - 1
        Dim Row As Integer = R
        Out.Append(String.Join(ControlChars.Tab, Enumerable.Range(0, _Cells.GetLength(1)).Select(Function(C) _Cells(Row, C)))).Append(vbCrLf)
      Next
      Return Out.ToString
    End Function

  End Class

  Public Class Cell

    Public ReadOnly Property Range As Range

    Friend Sub New(ByVal Range As Range)
      Me.Range = Range
    End Sub

  End Class

  ''' <summary>A stretch of a document's text (Start to End), or the text of a table's cell.</summary>
  Public Class Range

    Private ReadOnly _Doc As Document, _Tbl As Table
    Private ReadOnly _Row As Integer, _Col As Integer
    Friend ReadOnly Start As Integer, [End] As Integer

    Friend Sub New(ByVal Doc As Document, ByVal Start As Integer, ByVal [End] As Integer)
      _Doc = Doc : Me.Start = Start : Me.End = [End]
    End Sub

    Friend Sub New(ByVal Tbl As Table, ByVal Row As Integer, ByVal Column As Integer)
      _Tbl = Tbl : _Row = Row : _Col = Column
    End Sub

    ''' <summary>Setting it replaces the range's text and writes the document.</summary>
    Public Property Text As String
      Get
        If _Tbl IsNot Nothing Then Return _Tbl.Text(_Row, _Col)
        Return _Doc.Text.Substring(Start, [End] - Start)
      End Get
      Set(ByVal value As String)
        If _Tbl IsNot Nothing Then
          _Tbl.Text(_Row, _Col) = value
        Else
          _Doc.Text = _Doc.Text.Substring(0, Start) & value & _Doc.Text.Substring([End])
          _Doc.Save()
        End If
      End Set
    End Property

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
