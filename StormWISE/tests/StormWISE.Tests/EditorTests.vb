Imports System.IO


''' <summary>The input-data editor on a small file, through the real form and NpsOpt.</summary>
Public Class EditorTests

    ''' <summary>
    ''' Three sets and one param each of one, two and three dimensions; COST gives "*" for TSS RES,
    ''' and EFF gives only two of its four BIO entries. The tests read these exact values back from
    ''' the grids.
    ''' </summary>
    Private Const Data As String =
        "set POLLUTANT := TN TSS ;" & vbLf &
        "set LANDUSE := COM RES ;" & vbLf &
        "set BMP := BIO ;" & vbLf &
        "param RMAX_TOT {POLLUTANT} := TN 5 TSS 9 ;" & vbLf &
        "param AREA {LANDUSE} := COM 1 RES 2 ;" & vbLf &
        "param COST {POLLUTANT, LANDUSE} := TN COM 3 TN RES 4 TSS COM 5 TSS RES * ;" & vbLf &
        "param EFF {BMP, LANDUSE, POLLUTANT} := BIO COM TN 0.1 BIO RES TSS 0.2 ;" & vbLf

    ''' <summary>
    ''' Each call writes a fresh temporary file, so a test that edits the data never changes what
    ''' another test reads.
    ''' </summary>
    Private Shared Function DataFile() As String
        Dim path As String = IO.Path.GetTempFileName()
        File.WriteAllText(path, Data)
        Return path
    End Function

    ''' <summary>
    ''' The grid is taken as the first control of its tab page; the cast depends on that layout.
    ''' </summary>
    Private Shared Function Grid(ByVal tabs As TabControl, ByVal page As Integer) As DataGridView
        Return CType(tabs.TabPages(page).Controls(0), DataGridView)
    End Function

    ''' <summary>
    ''' A set tab holds a SplitContainer whose first panel's first control is the member list; the
    ''' removal test reaches the buttons through the second panel.
    ''' </summary>
    Private Shared Function SetList(ByVal editor As EditINPNew, ByVal page As Integer) As ListBox
        Return CType(CType(editor.SetTabControl.TabPages(page).Controls(0), SplitContainer).Panel1.Controls(0), ListBox)
    End Function

    <Fact>
    Public Sub TheEditorFillsTheSetListsAndTheThreeKindsOfGrid()
        ' The editor is shown before any check, so its tabs and grids are read as a user would see
        ' them.
        Using editor As New EditINPNew(New NpsOptimizer.NpsOpt(DataFile()))
            editor.Show()
            Assert.Equal(New String() {"POLLUTANT", "LANDUSE", "BMP"}, (From page As TabPage In editor.SetTabControl.TabPages Select page.Text).ToArray())
            Assert.Equal(New Object() {"COM", "RES"}, SetList(editor, 1).Items.Cast(Of Object)().ToArray())
            ' RMAX_TOT stays off the 1-D tabs.
            Assert.Equal(1, editor.OneDTabControl.TabPages.Count)
            ' AREA's row 1 is RES, whose area in the data is 2; the value column is found by name.
            Assert.Equal("2", Grid(editor.OneDTabControl, 0).Rows(1).Cells("value").Value)
            ' In COST the rows are LANDUSE members and the columns POLLUTANT members, so row 1,
            ' column TSS is the TSS RES entry, given as "*".
            Dim cost As DataGridView = Grid(editor.TwoDTabControl, 0)
            Assert.Equal("RES", cost.Rows(1).Cells(0).Value)
            Assert.Equal("*", cost.Rows(1).Cells("TSS").Value)
            ' EFF gets a nested TabControl with one page per POLLUTANT member (TN, TSS), whose
            ' rows are LANDUSE members and columns BMP members. On page 1 (TSS), row RES shows the
            ' given 0.2, and row COM, which the data leaves out, shows "^".
            Dim zPages As TabControl = CType(editor.ThreeDTabControl.TabPages(0).Controls(0), TabControl)
            Assert.Equal(2, zPages.TabPages.Count)
            Assert.Equal("0.2", Grid(zPages, 1).Rows(1).Cells("BIO").Value)
            Assert.Equal("^", Grid(zPages, 1).Rows(0).Cells("BIO").Value)
        End Using
    End Sub

    <Fact>
    Public Sub EditedCellsAndARemovedMemberReachTheData()
        Dim data As New NpsOptimizer.NpsOpt(DataFile())
        Using editor As New EditINPNew(data)
            editor.Show()
            ' Row 0 is COM and cell 1 the value; the edit reaches the data at once, as the asserts
            ' after the three edits show.
            Grid(editor.OneDTabControl, 0).Rows(0).Cells(1).Value = "7"
            ' COST row COM, column TSS is read back as getValue("TSS", "COM"): the column member
            ' comes first.
            Grid(editor.TwoDTabControl, 0).Rows(0).Cells("TSS").Value = "8"
            Dim zPages As TabControl = CType(editor.ThreeDTabControl.TabPages(0).Controls(0), TabControl)
            ' Page 0 is TN and row 1 is RES, so this is EFF's BIO RES TN entry.
            Grid(zPages, 0).Rows(1).Cells("BIO").Value = "0.5"
            Assert.Equal("7", data.getTable1D("AREA").getValue("COM"))
            Assert.Equal("8", data.getTable2D("COST").getValue("TSS", "COM"))
            Assert.Equal("0.5", data.getTable3D("EFF").getValue("BIO", "RES", "TN"))

            ' Selecting the LANDUSE tab and its first member, COM, then clicking the second
            ' control of the right panel removes COM; the list, the set's member count, the AREA
            ' rows (the new-row placeholder excluded) and the first COST row all follow.
            editor.SetTabControl.SelectedIndex = 1
            SetList(editor, 1).SelectedIndex = 0
            CType(CType(editor.SetTabControl.TabPages(1).Controls(0), SplitContainer).Panel2.Controls(1), Button).PerformClick()
            Assert.Equal(New Object() {"RES"}, SetList(editor, 1).Items.Cast(Of Object)().ToArray())
            Assert.Equal(1, data.getSet("LANDUSE").numberOfMembers)
            Assert.Equal(1, Grid(editor.OneDTabControl, 0).Rows.Cast(Of DataGridViewRow)().Count(Function(row) Not row.IsNewRow))
            Assert.Equal("RES", Grid(editor.TwoDTabControl, 0).Rows(0).Cells(0).Value)
        End Using
    End Sub

    ''' <summary>Runs answer on the first open form of type T once the modal loop shows it.</summary>
    Friend Shared Sub WhenShown(Of T As Form)(ByVal answer As Action(Of T))
        ' A Windows Forms timer ticks on the UI thread, so it still fires inside the modal loop of
        ' ShowDialog, which blocks the caller until the dialog closes. It polls every 100 ms and
        ' stops before answer runs, so answer runs once, on the first visible form of type T.
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick, Sub()
                                   Dim shown As T = Application.OpenForms.OfType(Of T)().FirstOrDefault()
                                   If shown IsNot Nothing AndAlso shown.Visible Then
                                       timer.Stop()
                                       answer(shown)
                                   End If
                               End Sub
        timer.Start()
    End Sub

    <Fact>
    Public Sub CancelWritesNothingAndOkOnCompleteDataWritesTheFile()
        ' The same file is edited twice: the change to 11 is cancelled, the change to 12 is
        ' confirmed and then read back through a new NpsOpt.
        Dim path As String = IO.Path.GetTempFileName()
        Dim complete As String = "set A := x y ;" & vbLf & "param P {A} := x 1 y 2 ;" & vbLf
        File.WriteAllText(path, complete)
        Dim main As New Global.StormWISE.StormWISE
        Dim firstSize, secondSize As Drawing.Size
        ' The answer is registered before editInputData, because that call does not return until
        ' the editor closes.
        WhenShown(Of EditINPNew)(Sub(editor)
                                     firstSize = editor.Size
                                     Grid(editor.OneDTabControl, 0).Rows(0).Cells(1).Value = "11"
                                     editor.butCancel.PerformClick()
                                 End Sub)
        main.editInputData(path)
        ' After Cancel the file text is exactly what was written.
        Assert.Equal(complete, File.ReadAllText(path))

        WhenShown(Of EditINPNew)(Sub(editor)
                                     secondSize = editor.Size
                                     Grid(editor.OneDTabControl, 0).Rows(0).Cells(1).Value = "12"
                                     editor.butOK.PerformClick()
                                 End Sub)
        main.editInputData(path)
        Assert.Equal("12", New NpsOptimizer.NpsOpt(path).getTable1D("P").getValue("x"))
        ' The saved size comes back as it was, with no frame added.
        Assert.Equal(firstSize, secondSize)
        main.Dispose()
    End Sub
End Class
