' Edits an NpsOpt optimizer input in place. On load it builds one tab per set, each with a member
' list box and Add and Remove buttons, then calls loadTables to build grids for the one-, two- and
' three-dimensional tables. Cell edits are written back through npsOpt.changeValue once the loaded
' flag is set. Adding or removing a member updates npsOpt and the list box, then clears loaded and
' rebuilds every grid so rows and columns follow the new sets. OK restructures and validates the
' data before closing, and window placement persists in application settings.
Imports NpsOptimizer
Public Class EditINPNew

    ''' <summary>
    ''' One list box per set, added in the same order as the sets are walked in EditINPNew_Load, so
    ''' entry i belongs to set i.
    ''' </summary>
    Private setListBoxLists As List(Of ListBox)
    Private dataGridViews As List(Of DataGridView)
    Private buttonSize As Drawing.Point
    ''' <summary>
    ''' Stays False while loadTables writes values into new grids, so the CellValueChanged handlers
    ''' ignore those writes; it is set True only after every grid is filled.
    ''' </summary>
    Private loaded As Boolean

    Private npsOpt As NpsOptimizer.NpsOpt

    ''' <summary>The editor of an input data set: the form edits npsOpt in place.</summary>
    Public Sub New(ByVal npsOpt As NpsOptimizer.NpsOpt)
        InitializeComponent()
        Me.npsOpt = npsOpt
        Me.setListBoxLists = New List(Of ListBox)
    End Sub

    ''' <summary>
    ''' Rebuilds the 1-D, 2-D and 3-D tab controls from the current sets and tables in npsOpt, so it
    ''' must run again after any set changes.
    ''' </summary>
    Private Sub loadTables()
        Dim i As Integer
        ' The old pages are disposed with their grids, not only cleared, so their handles are freed.
        For Each page As TabPage In New System.Collections.ArrayList(Me.OneDTabControl.TabPages)
            page.Dispose()
        Next
        Me.OneDTabControl.TabPages.Clear()

        ' x counts only the tabs actually added, so skipped table names leave no gap; for names A,
        ' POLLUTANT_REDUCTION, B, table A gets tab 0 and B gets tab 1.
        Dim x As Integer = -1
        For i = 0 To Me.npsOpt.namesOfTable1Ds.Count - 1  ' Relates to a single input dataview
            'Create new datagridview for each table, and populate fields

            If Not (Me.npsOpt.namesOfTable1Ds.Item(i) = "POLLUTANT_REDUCTION") And _
               Not (Me.npsOpt.namesOfTable1Ds.Item(i) = "RMAX_TOT") Then
                'RMAX Table handled on main screen
                x += 1
                'Create new tab for the datagridview
                Me.OneDTabControl.TabPages.Add(Me.npsOpt.namesOfTable1Ds.Item(i))
                Me.OneDTabControl.TabPages(x).Name = Me.npsOpt.namesOfTable1Ds.Item(i)

                'Create new datagridview for table and add to tabpage
                Dim dgv As New DataGridView
                ' The grid name is the table name, which OneDCellValueChanged passes to
                ' changeValue to find the table.
                dgv.Name = Me.npsOpt.namesOfTable1Ds.Item(i)
                AddHandler dgv.CellValueChanged, AddressOf OneDCellValueChanged
                dgv.Dock = DockStyle.Fill
                Me.OneDTabControl.TabPages(x).Controls.Add(dgv)

                'Create table and populate fields

                Dim table As Table1D = Me.npsOpt.getTable1D(Me.npsOpt.namesOfTable1Ds.Item(i))
                Dim s As [Set] = Me.npsOpt.getSet(table.nameOfSet)
                Dim element As String
                Dim row As DataGridViewRow
                ' The set keeps its own iteration position, so it is reset before its members are
                ' walked from the first one.
                s.reset()

                ' Column 0 holds the member key and column 1 the value; the edit handler reads the
                ' key from Cells(0) and ignores edits to column 0.
                dgv.Columns.Add(table.nameOfSet, table.nameOfSet)
                dgv.Columns.Add("value", "Value")

                Dim j As Integer = 0
                ' One row per set member in iteration order, with j tracking the row just added.
                While s.hasNext
                    row = New DataGridViewRow
                    dgv.Rows.Add(row)
                    element = s.next
                    dgv.Rows(j).Cells(table.nameOfSet).Value = element
                    dgv.Rows(j).Cells("value").Value = table.getValue(element)
                    j += 1
                End While

            End If


        Next

        For Each page As TabPage In New System.Collections.ArrayList(Me.TwoDTabControl.TabPages)
            page.Dispose()
        Next
        Me.TwoDTabControl.TabPages.Clear()
        x = -1
        For i = 0 To Me.npsOpt.namesOfTable2Ds.Count - 1  ' Relates to a single input dataview
            'Create new datagridview for each table, and populate fields

            x += 1

            'Create new tab for the datagridview
            Me.TwoDTabControl.TabPages.Add(Me.npsOpt.namesOfTable2Ds.Item(i))
            Me.TwoDTabControl.TabPages(x).Name = Me.npsOpt.namesOfTable2Ds.Item(i)

            'Create new datagridview for table and add to tabpage
            Dim dgv As New DataGridView
            dgv.Name = Me.npsOpt.namesOfTable2Ds.Item(i)
            AddHandler dgv.CellValueChanged, AddressOf TwoDCellValueChanged
            dgv.Dock = DockStyle.Fill
            Me.TwoDTabControl.TabPages(x).Controls.Add(dgv)

            'Create table and populate fields

            Dim table As Table2D = Me.npsOpt.getTable2D(Me.npsOpt.namesOfTable2Ds.Item(i))
            ' Members of set X become the grid's columns and members of set Y become its rows.
            Dim s As [Set] = Me.npsOpt.getSet(table.nameOfSetX)
            Dim r As [Set] = Me.npsOpt.getSet(table.nameOfSetY)
            s.reset()

            Dim element As String
            Dim element2 As String
            ' A blank first column holds the Y member labels; the other columns are named by X
            ' members, and TwoDCellValueChanged uses those names as X keys.
            dgv.Columns.Add("", "")
            While s.hasNext
                element = s.next
                dgv.Columns.Add(element, element)
            End While

            Dim j As Integer = 0
            r.reset()
            While r.hasNext
                ' The inner loop exhausts s, so it is reset for every row before that row's cells
                ' are filled.
                s.reset()
                element2 = r.next
                dgv.Rows.Add()
                dgv.Rows(j).Cells(0).Value = element2
                While s.hasNext
                    element = s.next
                    ' The value is looked up by (X member, Y member), which is the column name and
                    ' the row label.
                    dgv.Rows(j).Cells(element).Value = table.getValue(element, element2)
                End While
                j += 1
            End While

        Next

        For Each page As TabPage In New System.Collections.ArrayList(Me.ThreeDTabControl.TabPages)
            page.Dispose()
        Next
        Me.ThreeDTabControl.TabPages.Clear()
        x = -1
        For i = 0 To Me.npsOpt.namesOfTable3Ds.Count - 1  ' Relates to a single input dataview
            'Create new datagridview for each table, and populate fields

            x += 1
            'Create new tab for the datagridview
            Me.ThreeDTabControl.TabPages.Add(Me.npsOpt.namesOfTable3Ds.Item(i))
            Me.ThreeDTabControl.TabPages(x).Name = Me.npsOpt.namesOfTable3Ds.Item(i)

            ' A nested tab control gives each Z member its own inner tab and its own X by Y grid.
            Dim ztabcontrol As New TabControl
            ztabcontrol.Dock = DockStyle.Fill
            Me.ThreeDTabControl.TabPages(x).Controls.Add(ztabcontrol)


            'Create table and populate fields
            Dim table As Table3D = Me.npsOpt.getTable3D(Me.npsOpt.namesOfTable3Ds.Item(i))
            Dim sz As [Set] = Me.npsOpt.getSet(table.nameOfSetZ)
            Dim sy As [Set] = Me.npsOpt.getSet(table.nameOfSetY)
            Dim sx As [Set] = Me.npsOpt.getSet(table.nameOfSetX)
            sz.reset()

            Dim z As Integer = 0
            While sz.hasNext
                Dim zName As String = sz.next

                Dim dgv As New DataGridView
                dgv.Dock = DockStyle.Fill
                dgv.Name = Me.npsOpt.namesOfTable3Ds(i)
                ' AccessibleName carries the Z member, so ThreeDCellValueChanged can pass it to
                ' changeValue along with the table name.
                dgv.AccessibleName = zName

                AddHandler dgv.CellValueChanged, AddressOf ThreeDCellValueChanged
                ztabcontrol.TabPages.Add(zName)
                ' z is the index of the inner tab that was just added for zName.
                ztabcontrol.TabPages(z).Controls.Add(dgv)


                sx.reset()
                Dim element As String
                Dim element2 As String
                dgv.Columns.Add("", "")
                While sx.hasNext
                    element = sx.next
                    dgv.Columns.Add(element, element)
                End While

                sy.reset()
                Dim j As Integer = 0
                While sy.hasNext
                    element2 = sy.next
                    dgv.Rows.Add()
                    dgv.Rows(j).Cells(0).Value = element2
                    sx.reset()
                    While sx.hasNext
                        element = sx.next
                        ' Cells are looked up by (X, Y, Z), which here is the column name, the row
                        ' label and the inner tab's member.
                        dgv.Rows(j).Cells(element).Value = _
                            table.getValue(element, element2, zName)
                    End While
                    j += 1
                End While


                z += 1
            End While
        Next
        ' Set only after every grid is filled, so that from here on the handlers treat cell
        ' changes as user edits.
        Me.loaded = True
    End Sub

    ''' <summary>
    ''' Restores the saved window placement, builds one tab per set, and then builds the table
    ''' grids.
    ''' </summary>
    Private Sub EditINPNew_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Saved placement is applied only when InpState is not -1; FormClosed always stores an
        ' actual window state here.
        If Not My.Settings.InpState = -1 Then
            Me.Size = My.Settings.InpSize
            Me.Location = My.Settings.InpLoc
            Me.WindowState = CType(My.Settings.InpState, System.Windows.Forms.FormWindowState)
        End If

        Dim i As Integer
        For i = 0 To Me.npsOpt.namesOfSets.Count - 1  'Relates to a single set

            'Add a new tabpage for the set and name it
            Me.SetTabControl.TabPages.Add(Me.npsOpt.namesOfSets.Item(i))
            Me.SetTabControl.TabPages(i).Name = Me.npsOpt.namesOfSets.Item(i)
            'Add a new SplitContainer with a listbox and two buttons
            'to the newly created tabpage
            Dim scontainer As New SplitContainer
            scontainer.Dock = DockStyle.Fill
            scontainer.Orientation = Orientation.Horizontal
            Dim memberListBox As New ListBox
            ' This fixed name is how addButton_Click and removeButton_Click find the list box
            ' inside Panel1.
            memberListBox.Name = "setListBox"
            memberListBox.Dock = DockStyle.Fill
            'Add the listbox to a list of listboxes
            Me.setListBoxLists.Add(memberListBox)
            Dim s As [Set] = Me.npsOpt.getSet(Me.npsOpt.namesOfSets.Item(i))
            While s.hasNext
                Me.setListBoxLists.Item(i).Items.Add(s.next)
            End While

            scontainer.Panel1.Controls.Add(memberListBox)
            Me.SetTabControl.TabPages(i).Controls.Add(scontainer)

            Dim addButton As New Button
            addButton.Text = "Add"
            AddHandler addButton.Click, AddressOf addButton_Click
            addButton.Dock = DockStyle.None

            Dim removeButton As New Button
            removeButton.Text = "Remove"
            AddHandler removeButton.Click, AddressOf removeButton_Click
            removeButton.Dock = DockStyle.None
            ' The Remove button sits directly right of the Add button; with the default button
            ' width of 75 at x 0, it starts at x 75.
            removeButton.Location = New System.Drawing.Point(addButton.Location.X + addButton.Size.Width, addButton.Location.Y)

            scontainer.Panel2.Controls.Add(addButton)
            scontainer.Panel2.Controls.Add(removeButton)

        Next
        ' Tables are built after the sets because their grid rows and columns come from set
        ' members.
        loadTables()

    End Sub

    Private Sub OneDCellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
        ' Column 0 holds the member key, so only edits to the value column are passed to npsOpt as
        ' (table, member, value text).
        If loaded And e.ColumnIndex > 0 Then  ' Only change value if user changes values in table
            Dim grid As DataGridView = CType(sender, DataGridView)
            Me.npsOpt.changeValue(grid.Name, CStr(grid.Rows(e.RowIndex).Cells(0).Value), _
                                                grid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value.ToString)
        End If
    End Sub

    Private Sub TwoDCellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
        If loaded And e.ColumnIndex > 0 Then  ' Only change value if user changes values in table
            Dim grid As DataGridView = CType(sender, DataGridView)
            ' Arguments go as table, row label (Y member), column name (X member), and then the
            ' new value as text.
            Me.npsOpt.changeValue(grid.Name, CStr(grid.Rows(e.RowIndex).Cells(0).Value), _
                                                    grid.Columns(e.ColumnIndex).Name, _
                                                    grid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value.ToString)
        End If
    End Sub

    Private Sub ThreeDCellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
        If loaded And e.ColumnIndex > 0 Then  ' Only change value if user changes values in table
            Dim grid As DataGridView = CType(sender, DataGridView)
            ' Arguments go as table, Z member from AccessibleName, row label (Y), column name (X),
            ' and then the new value as text.
            Me.npsOpt.changeValue(grid.Name, grid.AccessibleName, CStr(grid.Rows(e.RowIndex).Cells(0).Value), _
                                                    grid.Columns(e.ColumnIndex).Name, _
                                                    grid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value.ToString)

        End If
    End Sub

    ''' <summary>
    ''' Asks for a new member name through AddMember; on OK it adds the name to the set of the
    ''' selected tab, whose Name is the set name.
    ''' </summary>
    Private Sub addButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        'Add a new member to the set, and add to datagridview(s),
        'Open up a small form to add a value to the selected set
        Dim addForm As New AddMember

        If addForm.ShowDialog = Windows.Forms.DialogResult.OK Then
            'Update the array and database
            Me.npsOpt.addMember(Me.SetTabControl.SelectedTab.Name, addForm.TextBox1.Text)
            'Update the listbox
            CType(CType(Me.SetTabControl.TabPages(Me.SetTabControl.SelectedIndex).Controls(0), SplitContainer).Panel1.Controls.Item("setListBox"), ListBox).Items.Add(addForm.TextBox1.Text)
        End If
        addForm.Dispose()
        ' The grids are rebuilt whether or not the dialog returned OK, with loaded cleared so the
        ' refill is not sent back to npsOpt.
        Me.loaded = False
        Me.loadTables()
    End Sub

    Private Sub removeButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        'Remove a member from the set, and update datagridview

        Dim memberListBox As ListBox = CType(CType(Me.SetTabControl.TabPages(Me.SetTabControl.SelectedIndex).Controls(0), SplitContainer).Panel1.Controls.Item("setListBox"), ListBox)
        ' Returns without changes when no member is selected.
        If memberListBox.SelectedIndex < 0 Then
            Exit Sub
        End If
        ' The set is printed to the console before and after the deletion.
        Console.Out.WriteLine(Me.npsOpt.getSet(Me.SetTabControl.SelectedTab.Name).ToString)
        ' The member is deleted from npsOpt using the selected item's text, before that item is
        ' removed from the list box.
        Me.npsOpt.deleteMember(Me.SetTabControl.SelectedTab.Name, CStr(memberListBox.Items.Item(memberListBox.SelectedIndex)))

        memberListBox.Items.RemoveAt(memberListBox.SelectedIndex)
        Console.Out.WriteLine("_______________________________")
        Console.Out.WriteLine(Me.npsOpt.getSet(Me.SetTabControl.SelectedTab.Name).ToString)
        ' Clearing loaded keeps the grid rebuild from writing values back, and the rebuilt grids
        ' no longer have a row or column for the removed member.
        Me.loaded = False
        Me.loadTables()

    End Sub

    ''' <summary>
    ''' Saves the window state, and when the window is maximized or minimized it saves RestoreBounds
    ''' instead, so the next load restores the normal size and position.
    ''' </summary>
    Private Sub EditINPNew_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Save this coordinates of this page in StormWISE config file
        My.Settings.InpState = CInt(Me.WindowState)
        If Me.WindowState = FormWindowState.Normal Then
            My.Settings.InpSize = Me.Size
            My.Settings.InpLoc = Me.Location
        Else
            My.Settings.InpSize = Me.RestoreBounds.Size
            My.Settings.InpLoc = Me.RestoreBounds.Location
        End If
        My.Settings.Save()
    End Sub

    Private Sub butOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butOK.Click
        'Check if data is valid
        Me.npsOpt.restructure()
        If Me.npsOpt.isValid Then
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        Else
            MsgBox("Data Fields are INCOMPLETE" & vbCr & _
                   "Enter valid numbers in fields showing '^'", MsgBoxStyle.Exclamation, "StormWISE")
        End If
    End Sub

    Private Sub butCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butCancel.Click
        ' The form closes with Cancel and runs no validation.
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

End Class
