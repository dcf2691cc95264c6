' Stand-in for a user at the CAD host's dialogs: acts on the topmost open window from "!" input lines
' (see the comment at the top of Host.vb); not the real product.

Imports System.Collections
Imports System.Collections.Generic
Imports System.Globalization
Imports System.Reflection
Imports System.Windows.Forms

Namespace CadHostStandIn

    Friend Module HostDialogs

        Private ReadOnly Announced As New List(Of Form)
        Private Const AnyInstance As BindingFlags = BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic

        ''' <summary>Visible top-level windows other than the main window, oldest first; a file dialog once
        ''' it is shown whole, its folder read in (answered before, Mono's reading thread would call into
        ''' the closed window and end the host).</summary>
        Friend Function OpenWindows() As List(Of Form)
            Dim list As New List(Of Form)
            For Each f As Form In Application.OpenForms
                If f IsNot Host.MainForm AndAlso Not f.IsDisposed AndAlso f.Visible AndAlso Not list.Contains(f) AndAlso Not ReadingFolder(f) Then list.Add(f)
            Next
            Return list
        End Function

        ''' <summary>Whether the window is a file dialog whose folder is still being read.</summary>
        Private Function ReadingFolder(f As Form) As Boolean
            Dim dlg As FileDialog = TryCast(CommonDialogOf(f), FileDialog)
            If dlg Is Nothing Then Return False
            Dim vfs As Object = GetType(FileDialog).GetField("vfs", AnyInstance).GetValue(dlg)
            Dim worker As System.Threading.Thread = TryCast(vfs.GetType().GetField("worker", AnyInstance).GetValue(vfs), System.Threading.Thread)
            Return worker IsNot Nothing AndAlso worker.IsAlive
        End Function

        Private Function Topmost() As Form
            Dim list As List(Of Form) = OpenWindows()
            If list.Count = 0 Then Return Nothing
            Return list(list.Count - 1)
        End Function

        ''' <summary>Prints "[dialog] title" / "[msgbox] title: text" for windows that appeared since the last call.</summary>
        Friend Sub DetectWindows()
            Dim list As List(Of Form) = OpenWindows()
            Announced.RemoveAll(Function(f) Not list.Contains(f))
            For Each f As Form In list
                If Announced.Contains(f) Then Continue For
                Announced.Add(f)
                Dim msg As String = MessageText(f)
                If msg IsNot Nothing Then
                    Host.Out("[msgbox] " & f.Text & ": " & OneLine(msg) & vbLf)
                Else
                    Host.Out("[dialog] " & f.Text & vbLf)
                End If
            Next
        End Sub

        Private Function OneLine(s As String) As String
            Return s.Replace(vbCrLf, vbLf).Replace(vbCr, vbLf).Replace(vbLf, " | ")
        End Function

        ''' <summary>The text of a message box window, or Nothing for other windows.</summary>
        Private Function MessageText(f As Form) As String
            If Not f.GetType().FullName.Contains("MessageBoxForm") Then Return Nothing
            Dim fi As FieldInfo = f.GetType().GetField("msgbox_text", AnyInstance)
            If fi Is Nothing Then Return ""
            Return If(CStr(fi.GetValue(f)), "")
        End Function

        ''' <summary>The CommonDialog behind a file or folder dialog window, or Nothing.</summary>
        Private Function CommonDialogOf(f As Form) As CommonDialog
            Dim t As Type = f.GetType()
            While t IsNot Nothing AndAlso t IsNot GetType(Form)
                For Each fi As FieldInfo In t.GetFields(AnyInstance Or BindingFlags.DeclaredOnly)
                    If GetType(CommonDialog).IsAssignableFrom(fi.FieldType) Then Return TryCast(fi.GetValue(f), CommonDialog)
                Next
                t = t.BaseType
            End While
            Return Nothing
        End Function

        Friend Sub CloseTopmost(reason As String)
            Dim f As Form = Topmost()
            If f Is Nothing Then Return
            Host.Out("[dialog] closing " & f.Text & " (" & reason & ")" & vbLf)
            f.DialogResult = DialogResult.Cancel
            f.Close()
        End Sub

        ' ------------------------------------------------------------------ "!" lines

        ''' <summary>Executes one "!verb args" line on the topmost window.</summary>
        Friend Sub Execute(line As String)
            DetectWindows()
            Dim f As Form = Topmost()
            If f Is Nothing Then
                Host.Out("[dialog] no window open: " & line & vbLf)
                Return
            End If
            Dim body As String = line.Substring(1).Trim()
            Dim verb As String = body
            Dim rest As String = ""
            Dim sp As Integer = body.IndexOf(" "c)
            If sp > 0 Then
                verb = body.Substring(0, sp)
                rest = body.Substring(sp + 1).Trim()
            End If
            Select Case verb.ToLowerInvariant()
                Case "click" : Click(f, rest)
                Case "set"
                    Dim a As String() = SplitFirst(rest)
                    SetText(f, a(0), a(1))
                Case "check"
                    Dim a As String() = SplitFirst(rest)
                    SetChecked(f, a(0), a(1).Trim() = "1" OrElse a(1).Trim().ToLowerInvariant() = "true")
                Case "select"
                    Dim a As String() = SplitFirst(rest)
                    SelectItem(f, a(0), a(1))
                Case "tick"
                    Dim a As String() = SplitFirst(rest)
                    Dim value As String = a(1).Trim()
                    Dim state As Boolean = True
                    Dim lastSp As Integer = value.LastIndexOf(" "c)
                    If lastSp > 0 Then
                        state = value.Substring(lastSp + 1) = "1" OrElse value.Substring(lastSp + 1).ToLowerInvariant() = "true"
                        value = value.Substring(0, lastSp).Trim()
                    End If
                    Tick(f, a(0), value, state)
                Case "cell"
                    Dim a As String() = SplitFirst(rest)
                    Dim b As String() = SplitFirst(a(1))
                    Dim c As String() = SplitFirst(b(1))
                    SetCell(f, a(0), b(0), c(0), c(1))
                Case "file" : AnswerFile(f, rest)
                Case "dump" : Dump(f)
                Case "shot" : Shot(f, rest)
                Case "close" : CloseTopmost("!close")
                Case Else
                    Host.Out("[dialog] unknown action: " & line & vbLf)
            End Select
        End Sub

        Private Function SplitFirst(s As String) As String()
            s = s.Trim()
            Dim sp As Integer = s.IndexOf(" "c)
            If sp < 0 Then Return New String() {s, ""}
            Return New String() {s.Substring(0, sp), s.Substring(sp + 1)}
        End Function

        Private Function Plain(s As String) As String
            If s Is Nothing Then Return ""
            Return s.Replace("&&", ChrW(1)).Replace("&", "").Replace(ChrW(1), "&").Trim()
        End Function

        ''' <summary>Finds a control by Name, then by its text (ignoring "&amp;"), depth first.</summary>
        Private Function FindControl(root As Control, key As String) As Control
            Dim byName As Control = FindBy(root, Function(c) String.Equals(c.Name, key, StringComparison.OrdinalIgnoreCase))
            If byName IsNot Nothing Then Return byName
            Dim byText As Control = FindBy(root, Function(c) String.Equals(Plain(c.Text), Plain(key), StringComparison.OrdinalIgnoreCase))
            If byText IsNot Nothing OrElse TypeOf root IsNot Form Then Return byText
            ' A ToolStripComboBox / ToolStripTextBox is reached through the control it hosts.
            Dim host As ToolStripControlHost = TryCast(FindMenuItem(CType(root, Form), key), ToolStripControlHost)
            Return If(host IsNot Nothing, host.Control, Nothing)
        End Function

        Private Function FindBy(root As Control, test As Func(Of Control, Boolean)) As Control
            For Each c As Control In root.Controls
                If test(c) Then Return c
                Dim inner As Control = FindBy(c, test)
                If inner IsNot Nothing Then Return inner
            Next
            Return Nothing
        End Function

        ''' <summary>Finds a ToolStripItem or MenuItem by Name or text in the window's strips and menus.</summary>
        Private Function FindMenuItem(f As Form, key As String) As Object
            Dim items As New List(Of Object)
            CollectStripItems(f, items)
            If f.Menu IsNot Nothing Then CollectMenuItems(f.Menu.MenuItems, items)
            For Each it As Object In items
                Dim ts As ToolStripItem = TryCast(it, ToolStripItem)
                If ts IsNot Nothing AndAlso String.Equals(ts.Name, key, StringComparison.OrdinalIgnoreCase) Then Return it
                Dim mi As MenuItem = TryCast(it, MenuItem)
                If mi IsNot Nothing AndAlso String.Equals(mi.Name, key, StringComparison.OrdinalIgnoreCase) Then Return it
            Next
            For Each it As Object In items
                Dim ts As ToolStripItem = TryCast(it, ToolStripItem)
                If ts IsNot Nothing AndAlso String.Equals(Plain(ts.Text), Plain(key), StringComparison.OrdinalIgnoreCase) Then Return it
                Dim mi As MenuItem = TryCast(it, MenuItem)
                If mi IsNot Nothing AndAlso String.Equals(Plain(mi.Text), Plain(key), StringComparison.OrdinalIgnoreCase) Then Return it
            Next
            Return Nothing
        End Function

        Private Sub CollectStripItems(root As Control, items As List(Of Object))
            Dim strip As ToolStrip = TryCast(root, ToolStrip)
            If strip IsNot Nothing Then CollectToolItems(strip.Items, items)
            If root.ContextMenuStrip IsNot Nothing Then CollectToolItems(root.ContextMenuStrip.Items, items)
            For Each c As Control In root.Controls
                CollectStripItems(c, items)
            Next
        End Sub

        Private Sub CollectToolItems(col As ToolStripItemCollection, items As List(Of Object))
            For Each it As ToolStripItem In col
                items.Add(it)
                Dim dd As ToolStripDropDownItem = TryCast(it, ToolStripDropDownItem)
                If dd IsNot Nothing Then CollectToolItems(dd.DropDownItems, items)
            Next
        End Sub

        Private Sub CollectMenuItems(col As Menu.MenuItemCollection, items As List(Of Object))
            For Each mi As MenuItem In col
                items.Add(mi)
                CollectMenuItems(mi.MenuItems, items)
            Next
        End Sub

        Private Sub NotFound(f As Form, key As String)
            Host.Out("[dialog] not found in " & f.Text & ": " & key & vbLf)
        End Sub

        Private Sub Click(f As Form, key As String)
            Dim c As Control = FindControl(f, key)
            If c IsNot Nothing Then
                If Not c.Enabled Then
                    Host.Out("[dialog] disabled: " & key & vbLf)
                    Return
                End If
                ' Control.OnClick: a Button sets the form's DialogResult, a CheckBox toggles, a RadioButton checks.
                Dim m As MethodInfo = GetType(Control).GetMethod("OnClick", AnyInstance)
                m.Invoke(c, New Object() {EventArgs.Empty})
                Return
            End If
            Dim item As Object = FindMenuItem(f, key)
            If TypeOf item Is ToolStripItem Then
                CType(item, ToolStripItem).PerformClick()
            ElseIf TypeOf item Is MenuItem Then
                CType(item, MenuItem).PerformClick()
            Else
                NotFound(f, key)
            End If
        End Sub

        Private Sub SetText(f As Form, key As String, text As String)
            Dim c As Control = FindControl(f, key)
            If c Is Nothing Then NotFound(f, key) : Return
            If TypeOf c Is NumericUpDown Then
                CType(c, NumericUpDown).Value = Decimal.Parse(text.Trim(), CultureInfo.InvariantCulture)
            ElseIf TypeOf c Is DateTimePicker Then
                CType(c, DateTimePicker).Value = Date.Parse(text.Trim(), CultureInfo.InvariantCulture)
            Else
                c.Text = text
            End If
        End Sub

        Private Sub SetChecked(f As Form, key As String, state As Boolean)
            Dim c As Control = FindControl(f, key)
            If TypeOf c Is CheckBox Then
                CType(c, CheckBox).Checked = state
            ElseIf TypeOf c Is RadioButton Then
                CType(c, RadioButton).Checked = state
            ElseIf c Is Nothing AndAlso TypeOf FindMenuItem(f, key) Is ToolStripMenuItem Then
                CType(FindMenuItem(f, key), ToolStripMenuItem).Checked = state
            ElseIf c Is Nothing Then
                NotFound(f, key)
            Else
                Host.Out("[dialog] not checkable: " & key & vbLf)
            End If
        End Sub

        ''' <summary>Index of an item by its text, else the number given; -1 when neither.</summary>
        Private Function IndexOf(texts As List(Of String), value As String) As Integer
            For i As Integer = 0 To texts.Count - 1
                If String.Equals(texts(i), value, StringComparison.OrdinalIgnoreCase) Then Return i
            Next
            Dim n As Integer
            If Integer.TryParse(value.Trim(), n) AndAlso n >= 0 AndAlso n < texts.Count Then Return n
            Return -1
        End Function

        Private Function ItemTexts(items As IEnumerable, ctl As ListControl) As List(Of String)
            Dim list As New List(Of String)
            For Each it As Object In items
                list.Add(If(ctl IsNot Nothing, ctl.GetItemText(it), Convert.ToString(it)))
            Next
            Return list
        End Function

        Private Sub SelectItem(f As Form, key As String, value As String)
            Dim c As Control = FindControl(f, key)
            If c Is Nothing Then NotFound(f, key) : Return
            Dim i As Integer
            If TypeOf c Is ComboBox Then
                Dim cb As ComboBox = CType(c, ComboBox)
                i = IndexOf(ItemTexts(cb.Items, cb), value)
                If i < 0 Then NotFound(f, key & " item " & value) : Return
                cb.SelectedIndex = i
            ElseIf TypeOf c Is ListBox Then
                Dim lb As ListBox = CType(c, ListBox)
                i = IndexOf(ItemTexts(lb.Items, lb), value)
                If i < 0 Then NotFound(f, key & " item " & value) : Return
                If lb.SelectionMode = SelectionMode.MultiSimple OrElse lb.SelectionMode = SelectionMode.MultiExtended Then
                    lb.SetSelected(i, True)
                Else
                    lb.SelectedIndex = i
                End If
            ElseIf TypeOf c Is ListView Then
                Dim lv As ListView = CType(c, ListView)
                i = IndexOf(ListViewTexts(lv), value)
                If i < 0 Then NotFound(f, key & " item " & value) : Return
                If Not lv.MultiSelect Then lv.SelectedItems.Clear()
                lv.Items(i).Selected = True
                lv.Items(i).Focused = True
            ElseIf TypeOf c Is DataGridView Then
                Dim g As DataGridView = CType(c, DataGridView)
                i = IndexOf(GridRowTexts(g), value)
                If i < 0 Then NotFound(f, key & " row " & value) : Return
                Dim col As Integer = FirstVisibleColumn(g)
                If col >= 0 Then g.CurrentCell = g.Rows(i).Cells(col)
                g.ClearSelection()
                g.Rows(i).Selected = True
            ElseIf TypeOf c Is TreeView Then
                Dim tv As TreeView = CType(c, TreeView)
                Dim node As TreeNode = FindNode(tv.Nodes, value)
                If node Is Nothing Then NotFound(f, key & " node " & value) : Return
                tv.SelectedNode = node
            ElseIf TypeOf c Is TabControl Then
                Dim tc As TabControl = CType(c, TabControl)
                Dim names As New List(Of String)
                For Each p As TabPage In tc.TabPages
                    names.Add(p.Text)
                Next
                i = IndexOf(names, value)
                If i < 0 Then
                    For j As Integer = 0 To tc.TabPages.Count - 1
                        If String.Equals(tc.TabPages(j).Name, value, StringComparison.OrdinalIgnoreCase) Then i = j
                    Next
                End If
                If i < 0 Then NotFound(f, key & " page " & value) : Return
                tc.SelectedIndex = i
            Else
                Host.Out("[dialog] not selectable: " & key & vbLf)
            End If
        End Sub

        Private Function ListViewTexts(lv As ListView) As List(Of String)
            Dim list As New List(Of String)
            For Each it As ListViewItem In lv.Items
                list.Add(it.Text)
            Next
            Return list
        End Function

        Private Function GridRowTexts(g As DataGridView) As List(Of String)
            Dim list As New List(Of String)
            Dim col As Integer = FirstVisibleColumn(g)
            For Each r As DataGridViewRow In g.Rows
                If col >= 0 Then list.Add(Convert.ToString(r.Cells(col).Value)) Else list.Add("")
            Next
            Return list
        End Function

        Private Function FirstVisibleColumn(g As DataGridView) As Integer
            For Each col As DataGridViewColumn In g.Columns
                If col.Visible Then Return col.Index
            Next
            Return -1
        End Function

        Private Function FindNode(nodes As TreeNodeCollection, text As String) As TreeNode
            For Each n As TreeNode In nodes
                If String.Equals(n.Text, text, StringComparison.OrdinalIgnoreCase) OrElse String.Equals(n.Name, text, StringComparison.OrdinalIgnoreCase) Then Return n
                Dim inner As TreeNode = FindNode(n.Nodes, text)
                If inner IsNot Nothing Then Return inner
            Next
            Return Nothing
        End Function

        Private Sub Tick(f As Form, key As String, value As String, state As Boolean)
            Dim c As Control = FindControl(f, key)
            If c Is Nothing Then NotFound(f, key) : Return
            Dim i As Integer
            If TypeOf c Is CheckedListBox Then
                Dim cl As CheckedListBox = CType(c, CheckedListBox)
                i = IndexOf(ItemTexts(cl.Items, cl), value)
                If i < 0 Then NotFound(f, key & " item " & value) : Return
                cl.SetItemChecked(i, state)
            ElseIf TypeOf c Is ListView Then
                Dim lv As ListView = CType(c, ListView)
                i = IndexOf(ListViewTexts(lv), value)
                If i < 0 Then NotFound(f, key & " item " & value) : Return
                lv.Items(i).Checked = state
            ElseIf TypeOf c Is DataGridView Then
                Dim g As DataGridView = CType(c, DataGridView)
                i = IndexOf(GridRowTexts(g), value)
                If i < 0 Then NotFound(f, key & " row " & value) : Return
                Dim col As DataGridViewColumn = Nothing
                For Each cc As DataGridViewColumn In g.Columns
                    If TypeOf cc Is DataGridViewCheckBoxColumn Then col = cc : Exit For
                Next
                If col Is Nothing Then Host.Out("[dialog] no checkbox column: " & key & vbLf) : Return
                g.Rows(i).Cells(col.Index).Value = state
                g.NotifyCurrentCellDirty(False)
            ElseIf TypeOf c Is TreeView Then
                Dim node As TreeNode = FindNode(CType(c, TreeView).Nodes, value)
                If node Is Nothing Then NotFound(f, key & " node " & value) : Return
                node.Checked = state
            Else
                Host.Out("[dialog] not tickable: " & key & vbLf)
            End If
        End Sub

        Private Sub SetCell(f As Form, key As String, row As String, col As String, text As String)
            Dim g As DataGridView = TryCast(FindControl(f, key), DataGridView)
            If g Is Nothing Then NotFound(f, key) : Return
            Dim r As Integer
            If Not Integer.TryParse(row, r) OrElse r < 0 OrElse r >= g.Rows.Count Then NotFound(f, key & " row " & row) : Return
            Dim ci As Integer = -1
            For Each cc As DataGridViewColumn In g.Columns
                If String.Equals(cc.Name, col, StringComparison.OrdinalIgnoreCase) OrElse String.Equals(cc.HeaderText, col, StringComparison.OrdinalIgnoreCase) Then ci = cc.Index : Exit For
            Next
            If ci < 0 AndAlso Not (Integer.TryParse(col, ci) AndAlso ci >= 0 AndAlso ci < g.Columns.Count) Then NotFound(f, key & " column " & col) : Return
            Dim cell As DataGridViewCell = g.Rows(r).Cells(ci)
            Dim value As Object = text
            Dim vt As Type = cell.ValueType
            If vt IsNot Nothing AndAlso vt IsNot GetType(String) AndAlso vt IsNot GetType(Object) Then
                Try
                    value = Convert.ChangeType(text, If(Nullable.GetUnderlyingType(vt), vt), CultureInfo.InvariantCulture)
                Catch ex As System.Exception
                End Try
            End If
            cell.Value = value
        End Sub

        ''' <summary>Answers a file or folder dialog with a path and OK.</summary>
        Private Sub AnswerFile(f As Form, path As String)
            Dim dlg As CommonDialog = CommonDialogOf(f)
            If TypeOf dlg Is FileDialog Then
                Dim box As Control = TryCast(GetType(FileDialog).GetField("fileNameComboBox", AnyInstance).GetValue(dlg), Control)
                Dim ok As Button = TryCast(GetType(FileDialog).GetField("openSaveButton", AnyInstance).GetValue(dlg), Button)
                box.Text = path
                ok.PerformClick()
            ElseIf TypeOf dlg Is FolderBrowserDialog Then
                CType(dlg, FolderBrowserDialog).SelectedPath = path
                GetType(FolderBrowserDialog).GetField("selectedPath", AnyInstance).SetValue(dlg, path)
                f.DialogResult = DialogResult.OK
                f.Close()
            Else
                Host.Out("[dialog] not a file dialog: " & f.Text & vbLf)
            End If
        End Sub

        ' ------------------------------------------------------------------ dump and screenshot

        Private Sub Dump(f As Form)
            Dim msg As String = MessageText(f)
            Host.Out("[dump] window " & f.GetType().Name & " """ & f.Text & """" & vbLf)
            If msg IsNot Nothing Then Host.Out("[dump] message """ & OneLine(msg) & """" & vbLf)
            DumpControls(f, 1)
            Dim items As New List(Of Object)
            CollectStripItems(f, items)
            For Each it As Object In items
                Dim ts As ToolStripItem = CType(it, ToolStripItem)
                Dim line As String = "[dump] " & ts.Name & " " & ts.GetType().Name & " """ & ts.Text & """"
                If TypeOf ts Is ToolStripMenuItem AndAlso CType(ts, ToolStripMenuItem).Checked Then line &= " checked=1"
                If Not ts.Enabled Then line &= " disabled"
                Host.Out(line & vbLf)
            Next
            Host.Out("[dump] end" & vbLf)
        End Sub

        Private Sub DumpControls(parent As Control, depth As Integer)
            For Each c As Control In parent.Controls
                Dim line As String = "[dump] " & New String(" "c, (depth - 1) * 2) & c.Name & " " & c.GetType().Name & " """ & OneLine(c.Text) & """"
                If TypeOf c Is CheckBox Then line &= " checked=" & If(CType(c, CheckBox).Checked, "1", "0")
                If TypeOf c Is RadioButton Then line &= " checked=" & If(CType(c, RadioButton).Checked, "1", "0")
                If TypeOf c Is NumericUpDown Then line &= " value=" & CType(c, NumericUpDown).Value.ToString(CultureInfo.InvariantCulture)
                If TypeOf c Is ProgressBar Then line &= " value=" & CType(c, ProgressBar).Value
                If Not c.Enabled Then line &= " disabled"
                If Not c.Visible Then line &= " hidden"
                Host.Out(line & vbLf)
                Dim pad As String = "[dump] " & New String(" "c, depth * 2)
                If TypeOf c Is CheckedListBox Then
                    Dim cl As CheckedListBox = CType(c, CheckedListBox)
                    For i As Integer = 0 To cl.Items.Count - 1
                        Host.Out(pad & "item " & i & " [" & If(cl.GetItemChecked(i), "x", " ") & "] " & cl.GetItemText(cl.Items(i)) & If(cl.GetSelected(i), " (selected)", "") & vbLf)
                    Next
                ElseIf TypeOf c Is ListBox Then
                    Dim lb As ListBox = CType(c, ListBox)
                    For i As Integer = 0 To lb.Items.Count - 1
                        Host.Out(pad & "item " & i & " " & lb.GetItemText(lb.Items(i)) & If(lb.GetSelected(i), " (selected)", "") & vbLf)
                    Next
                ElseIf TypeOf c Is ComboBox Then
                    Dim cb As ComboBox = CType(c, ComboBox)
                    For i As Integer = 0 To cb.Items.Count - 1
                        Host.Out(pad & "item " & i & " " & cb.GetItemText(cb.Items(i)) & If(cb.SelectedIndex = i, " (selected)", "") & vbLf)
                    Next
                ElseIf TypeOf c Is ListView Then
                    Dim lv As ListView = CType(c, ListView)
                    For i As Integer = 0 To lv.Items.Count - 1
                        Dim it As ListViewItem = lv.Items(i)
                        Dim subs As New List(Of String)
                        For Each s As ListViewItem.ListViewSubItem In it.SubItems
                            subs.Add(s.Text)
                        Next
                        Host.Out(pad & "item " & i & If(lv.CheckBoxes, " [" & If(it.Checked, "x", " ") & "]", "") & " " & String.Join(" | ", subs) & If(it.Selected, " (selected)", "") & vbLf)
                    Next
                ElseIf TypeOf c Is DataGridView Then
                    Dim g As DataGridView = CType(c, DataGridView)
                    Dim heads As New List(Of String)
                    For Each col As DataGridViewColumn In g.Columns
                        heads.Add(col.Name & "=" & col.HeaderText)
                    Next
                    Host.Out(pad & "columns " & String.Join(" | ", heads) & vbLf)
                    For Each r As DataGridViewRow In g.Rows
                        If r.IsNewRow Then Continue For
                        Dim cells As New List(Of String)
                        For Each cell As DataGridViewCell In r.Cells
                            cells.Add(OneLine(Convert.ToString(cell.Value)))
                        Next
                        Host.Out(pad & "row " & r.Index & " " & String.Join(" | ", cells) & If(r.Selected, " (selected)", "") & vbLf)
                    Next
                ElseIf TypeOf c Is TreeView Then
                    DumpNodes(CType(c, TreeView).Nodes, pad, CType(c, TreeView))
                End If
                If Not (TypeOf c Is DataGridView OrElse TypeOf c Is ListView OrElse TypeOf c Is TreeView OrElse TypeOf c Is ComboBox OrElse TypeOf c Is NumericUpDown) Then
                    DumpControls(c, depth + 1)
                End If
            Next
        End Sub

        Private Sub DumpNodes(nodes As TreeNodeCollection, pad As String, tv As TreeView)
            For Each n As TreeNode In nodes
                Host.Out(pad & "node " & New String(" "c, n.Level * 2) & If(tv.CheckBoxes, "[" & If(n.Checked, "x", " ") & "] ", "") & n.Text & If(tv.SelectedNode Is n, " (selected)", "") & vbLf)
                DumpNodes(n.Nodes, pad, tv)
            Next
        End Sub

        ''' <summary>Screenshot of the window: the part of its area on the screen, copied from the screen as a user sees it.</summary>
        Private Sub Shot(f As Form, file As String)
            f.Refresh()
            Application.DoEvents()
            Dim b As System.Drawing.Rectangle = System.Drawing.Rectangle.Intersect(f.Bounds, Screen.FromControl(f).Bounds)
            Try
                Using bmp As New System.Drawing.Bitmap(Math.Max(1, b.Width), Math.Max(1, b.Height))
                    Using g As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(bmp)
                        g.CopyFromScreen(b.Location, System.Drawing.Point.Empty, bmp.Size)
                    End Using
                    bmp.Save(file, System.Drawing.Imaging.ImageFormat.Png)
                End Using
                Host.Out("[dialog] screenshot " & file & vbLf)
            Catch ex As System.Exception
                Host.Out("[dialog] screenshot failed: " & ex.Message & vbLf)
            End Try
        End Sub

    End Module

End Namespace
