Imports System.Drawing
Imports System.Reflection
Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

Namespace DotNetSupp

    ''' <summary>Windows Forms helpers. CheckAdd shares its name with GenStrings.CheckAdd, so the members live
    ''' here as shared members (a module's members would clash in files that import only the namespace);
    ''' those the files also call unqualified stand in GenFormsExt.</summary>
    Public NotInheritable Class GenForms

        Private Sub New()
        End Sub

        ''' <summary>Adds the text to the combo box's items unless it is there already.</summary>
        Public Shared Sub CheckAdd(ByVal Lst As ComboBox, ByVal Item As String)
            If Lst Is Nothing OrElse Item Is Nothing Then Exit Sub
            If Lst.FindStringExact(Item) < 0 Then Lst.Items.Add(Item)
        End Sub

        ''' <summary>The checked items' texts, in list order.</summary>
        Public Shared Function CheckedStrings(ByVal Lst As CheckedListBox) As List(Of String)
            Dim Res As New List(Of String)
            If Lst Is Nothing Then Return Res
            For Each Itm As Object In Lst.CheckedItems
                Res.Add(Lst.GetItemText(Itm))
            Next
            Return Res
        End Function

        Public Shared Function FilterString(ByVal Dlg As FileDialog) As String
            Return GenFormsExt.FilterString(Dlg)
        End Function

        ''' <summary>Moves the splitter between the names and the values of a property grid to Position pixels.</summary>
        Public Shared Sub MoveSplitter(ByVal Grd As PropertyGrid, ByVal Position As Integer)
            If Grd Is Nothing Then Exit Sub
            Const Flg As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public
            Try
                ' The framework's grid view has MoveSplitterTo; Mono's view keeps a SplitterLocation.
                For Each FldNam As String In New String() {"gridView", "property_grid_view"}
                    Dim Fld As FieldInfo = GetType(PropertyGrid).GetField(FldNam, Flg)
                    If Fld Is Nothing Then Continue For
                    Dim View As Object = Fld.GetValue(Grd)
                    If View Is Nothing Then Continue For
                    Dim Mth As MethodInfo = View.GetType.GetMethod("MoveSplitterTo", Flg)
                    If Mth IsNot Nothing Then Mth.Invoke(View, New Object() {Position}) : Exit Sub
                    Dim Prp As PropertyInfo = View.GetType.GetProperty("SplitterLocation", Flg)
                    If Prp IsNot Nothing AndAlso Prp.CanWrite Then Prp.SetValue(View, Position, Nothing) : Exit Sub
                    Prp = View.GetType.GetProperty("SplitterPercent", Flg)
                    Dim ViewWid As Integer = DirectCast(View, Control).Width
                    If Prp IsNot Nothing AndAlso Prp.CanWrite AndAlso ViewWid > 0 Then
                        Prp.SetValue(View, Convert.ChangeType(Math.Min(1.0, Position / CDbl(ViewWid)), Prp.PropertyType), Nothing) : Exit Sub
                    End If
                Next
            Catch ex As Exception
                ' The grid keeps its own splitter where the framework offers no way to move it.
            End Try
        End Sub

        Public Shared Sub SetDark(ByVal Ctl As Object, ByVal UseBlue As Boolean)
            GenFormsExt.SetDark(TryCast(Ctl, Control), UseBlue)
        End Sub

        ''' <summary>Fills a combo box or list box with the items (replacing the old ones); the text shown
        ''' before stays selected when it is still among them.</summary>
        Public Shared Sub SetToList(ByVal Lst As Object, ByVal Items As IEnumerable)
            If Lst Is Nothing Then Exit Sub
            Dim Arr As New List(Of Object)
            If Items IsNot Nothing Then
                For Each Itm As Object In Items : Arr.Add(Itm) : Next
            End If
            If TypeOf Lst Is ComboBox Then
                Dim Cbo As ComboBox = DirectCast(Lst, ComboBox)
                Dim OldTxt As String = Cbo.Text
                Cbo.BeginUpdate()
                Cbo.Items.Clear() : Cbo.Items.AddRange(Arr.ToArray)
                Cbo.EndUpdate()
                Dim Idx As Integer = Cbo.FindStringExact(OldTxt)
                If Idx >= 0 Then Cbo.SelectedIndex = Idx
            ElseIf TypeOf Lst Is ListBox Then
                Dim Lbx As ListBox = DirectCast(Lst, ListBox)
                Dim OldTxt As String = Lbx.Text
                Lbx.BeginUpdate()
                Lbx.Items.Clear() : Lbx.Items.AddRange(Arr.ToArray)
                Lbx.EndUpdate()
                Dim Idx As Integer = Lbx.FindStringExact(OldTxt)
                If Idx >= 0 Then Lbx.SelectedIndex = Idx
            ElseIf TypeOf Lst Is ToolStripComboBox Then
                SetToList(DirectCast(Lst, ToolStripComboBox).ComboBox, Arr)
            End If
        End Sub

        Public Shared Sub SetValue(ByVal Bar As ProgressBar, ByVal Value As Integer)
            GenFormsExt.SetValue(Bar, Value)
        End Sub

        ''' <summary>Tree view helpers.</summary>
        Public NotInheritable Class TreeViewExt

            Private Sub New()
            End Sub

            <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Auto)>
            Private Structure TVITEM
                Public mask As Integer
                Public hItem As IntPtr
                Public state As Integer
                Public stateMask As Integer
                <MarshalAs(UnmanagedType.LPTStr)> Public lpszText As String
                Public cchTextMax As Integer
                Public iImage As Integer
                Public iSelectedImage As Integer
                Public cChildren As Integer
                Public lParam As IntPtr
            End Structure

            <DllImport("user32.dll", CharSet:=CharSet.Auto)>
            Private Shared Function SendMessage(ByVal hWnd As IntPtr, ByVal Msg As Integer, ByVal wParam As IntPtr, ByRef lParam As TVITEM) As IntPtr
            End Function

            ''' <summary>Hides the check box of one node of a tree view with check boxes (the node stays unchecked).
            ''' Only Windows' native tree view can hide a single box; elsewhere the box stays and only the check is cleared.</summary>
            Public Shared Sub HideCheckBox(ByVal Nod As TreeNode)
                If Nod Is Nothing Then Exit Sub
                Nod.Checked = False
                If Nod.TreeView Is Nothing OrElse Environment.OSVersion.Platform <> PlatformID.Win32NT OrElse Type.GetType("Mono.Runtime") IsNot Nothing Then Exit Sub
                Const TVIF_STATE As Integer = &H8, TVIS_STATEIMAGEMASK As Integer = &HF000, TV_FIRST As Integer = &H1100
                Dim Itm As New TVITEM With {.hItem = Nod.Handle, .mask = TVIF_STATE, .stateMask = TVIS_STATEIMAGEMASK, .state = 0}
                SendMessage(Nod.TreeView.Handle, TV_FIRST + 63, IntPtr.Zero, Itm)
            End Sub

        End Class

    End Class

    ''' <summary>The forms helpers as module members (for unqualified calls such as SetDark(Me, UseBlue)).</summary>
    Public Module GenFormsExt

        ''' <summary>The filter the user picked in the dialog ("Name (*.ext)|*.ext"), or "" when it has none.</summary>
        Public Function FilterString(ByVal Dlg As FileDialog) As String
            If Dlg Is Nothing OrElse String.IsNullOrEmpty(Dlg.Filter) Then Return ""
            Dim Prt() As String = Dlg.Filter.Split("|"c)
            Dim Idx As Integer = Math.Max(1, Dlg.FilterIndex) - 1
            If Idx * 2 + 1 >= Prt.Length Then Idx = 0
            Return Prt(Idx * 2) & "|" & If(Idx * 2 + 1 < Prt.Length, Prt(Idx * 2 + 1), "")
        End Function

        ''' <summary>True when the combo box's items hold the text (case ignored).</summary>
        Public Function Includes(ByVal Lst As ComboBox, ByVal Item As String) As Boolean
            If Lst Is Nothing OrElse Item Is Nothing Then Return False
            For Each Itm As Object In Lst.Items
                If String.Equals(Lst.GetItemText(Itm), Item, StringComparison.OrdinalIgnoreCase) Then Return True
            Next
            Return False
        End Function

        ''' <summary>Sets a progress bar, clamped to its range, and paints it at once.</summary>
        Public Sub SetValue(ByVal Bar As ProgressBar, ByVal Value As Integer)
            If Bar Is Nothing Then Exit Sub
            Bar.Value = Math.Max(Bar.Minimum, Math.Min(Bar.Maximum, Value))
            Bar.Refresh()
        End Sub

        ''' <summary>Colours the control and everything in it for the host's dark theme: the newer hosts'
        ''' blue-grey theme when UseBlue, the older charcoal one otherwise.</summary>
        Public Sub SetDark(ByVal Ctl As Control, ByVal UseBlue As Boolean)
            If Ctl Is Nothing Then Exit Sub
            Dim Back As Color = If(UseBlue, Color.FromArgb(59, 68, 83), Color.FromArgb(51, 51, 51))
            Dim Field As Color = If(UseBlue, Color.FromArgb(42, 49, 60), Color.FromArgb(34, 34, 34))
            Dim Head As Color = If(UseBlue, Color.FromArgb(72, 83, 101), Color.FromArgb(64, 64, 64))
            Dim Fore As Color = Color.FromArgb(235, 235, 235)
            DarkControl(Ctl, Back, Field, Head, Fore)
        End Sub

        Private Sub DarkControl(ByVal Ctl As Control, ByVal Back As Color, ByVal Field As Color, ByVal Head As Color, ByVal Fore As Color)
            Select Case True
                Case TypeOf Ctl Is TextBoxBase, TypeOf Ctl Is ComboBox, TypeOf Ctl Is ListBox, TypeOf Ctl Is NumericUpDown,
                     TypeOf Ctl Is TreeView, TypeOf Ctl Is ListView
                    Ctl.BackColor = Field : Ctl.ForeColor = Fore
                Case TypeOf Ctl Is DataGridView
                    Dim Grd As DataGridView = DirectCast(Ctl, DataGridView)
                    Grd.EnableHeadersVisualStyles = False
                    Grd.BackgroundColor = Back
                    Grd.GridColor = Head
                    Grd.DefaultCellStyle.BackColor = Field : Grd.DefaultCellStyle.ForeColor = Fore
                    Grd.ColumnHeadersDefaultCellStyle.BackColor = Head : Grd.ColumnHeadersDefaultCellStyle.ForeColor = Fore
                    Grd.RowHeadersDefaultCellStyle.BackColor = Head : Grd.RowHeadersDefaultCellStyle.ForeColor = Fore
                Case TypeOf Ctl Is PropertyGrid
                    Dim Pgd As PropertyGrid = DirectCast(Ctl, PropertyGrid)
                    Pgd.BackColor = Back : Pgd.ViewBackColor = Field : Pgd.ViewForeColor = Fore
                    Pgd.LineColor = Head : Pgd.HelpBackColor = Back : Pgd.HelpForeColor = Fore
                    Pgd.CategoryForeColor = Fore
                Case TypeOf Ctl Is ToolStrip
                    Dim Tsp As ToolStrip = DirectCast(Ctl, ToolStrip)
                    Tsp.BackColor = Back : Tsp.ForeColor = Fore
                    For Each Itm As ToolStripItem In Tsp.Items
                        Itm.BackColor = Back : Itm.ForeColor = Fore
                    Next
                Case TypeOf Ctl Is ButtonBase
                    Ctl.BackColor = Head : Ctl.ForeColor = Fore
                    If TypeOf Ctl Is Button Then DirectCast(Ctl, Button).FlatStyle = FlatStyle.Flat
                Case Else
                    Ctl.BackColor = Back : Ctl.ForeColor = Fore
            End Select
            For Each Sub1 As Control In Ctl.Controls
                DarkControl(Sub1, Back, Field, Head, Fore)
            Next
        End Sub

    End Module

    ''' <summary>A tab control that paints its tabs itself, in its own back and fore colours (so a dark theme set
    ''' with SetDark reaches the tab strip too).</summary>
    Public Class TabControlX
        Inherits TabControl

        Public Sub New()
            MyBase.New()
            Me.DrawMode = TabDrawMode.OwnerDrawFixed
        End Sub

        Protected Overrides Sub OnDrawItem(ByVal e As DrawItemEventArgs)
            If e.Index < 0 OrElse e.Index >= Me.TabPages.Count Then Exit Sub
            Dim Pag As TabPage = Me.TabPages(e.Index)
            Dim Sel As Boolean = (e.Index = Me.SelectedIndex)
            Dim Back As Color = If(Sel OrElse Me.Parent Is Nothing, Pag.BackColor, Me.Parent.BackColor)
            If Back.IsEmpty Then Back = SystemColors.Control
            Using Brs As New SolidBrush(Back)
                e.Graphics.FillRectangle(Brs, e.Bounds)
            End Using
            Dim Fore As Color = Pag.ForeColor
            If Not Me.Enabled Then Fore = SystemColors.GrayText
            TextRenderer.DrawText(e.Graphics, Pag.Text, Me.Font, e.Bounds, Fore,
                                  TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter Or TextFormatFlags.SingleLine)
            MyBase.OnDrawItem(e)
        End Sub

    End Class

End Namespace
