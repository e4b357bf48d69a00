''' <summary>
''' The main window: the View menu (input data, AMPL output, then the land uses from its fourth
''' item on) over the list of watersheds.
''' </summary>
Public Class StormWISE
    Inherits System.Windows.Forms.Form

    Friend WithEvents MainMenu As MenuStrip
    Friend WithEvents ViewMenu As ToolStripMenuItem
    Friend WithEvents InputDataMenuItem As ToolStripMenuItem
    Friend WithEvents AmplOutputMenuItem As ToolStripMenuItem
    Friend WithEvents WaterShedList As ListView
    ''' <summary>The watersheds of the AMPL output file, and its pollutants in file order.</summary>
    Friend waterSheds As New List(Of WaterShed)
    Friend pollutants As String() = {}

    Public Sub New()
        Me.MainMenu = New MenuStrip
        Me.ViewMenu = New ToolStripMenuItem("View")
        Me.InputDataMenuItem = New ToolStripMenuItem("Input Data...")
        Me.AmplOutputMenuItem = New ToolStripMenuItem("AMPL Output...")
        Me.WaterShedList = New ListView
        Me.ViewMenu.DropDownItems.Add(Me.InputDataMenuItem)
        Me.ViewMenu.DropDownItems.Add(Me.AmplOutputMenuItem)
        Me.ViewMenu.DropDownItems.Add(New ToolStripSeparator)
        Me.MainMenu.Items.Add(Me.ViewMenu)
        Me.WaterShedList.Dock = DockStyle.Fill
        Me.WaterShedList.View = View.Details
        Me.WaterShedList.FullRowSelect = True
        Me.Controls.Add(Me.WaterShedList)
        Me.Controls.Add(Me.MainMenu)
        Me.MainMenuStrip = Me.MainMenu
        Me.ClientSize = New Size(800, 500)
        Me.Text = "StormWISE"
    End Sub

    ''' <summary>Asks for a file to open; Nothing when the user cancels.</summary>
    Private Function chooseFile(ByVal title As String) As String
        Using dialog As New OpenFileDialog
            dialog.Title = title
            Return If(dialog.ShowDialog(Me) = DialogResult.OK, dialog.FileName, Nothing)
        End Using
    End Function

    Private Sub InputDataMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles InputDataMenuItem.Click
        Dim fileName As String = chooseFile("Input Data File")
        If fileName IsNot Nothing Then editInputData(fileName)
    End Sub

    ''' <summary>
    ''' Reads the input data file anew and opens the editor on it: OK writes the data back to the
    ''' file, Cancel writes nothing. A file that is missing or does not read shows why.
    ''' </summary>
    Friend Sub editInputData(ByVal fileName As String)
        Dim data As NpsOptimizer.NpsOpt
        Try
            data = New NpsOptimizer.NpsOpt(fileName)
        Catch ex As Exception When TypeOf ex Is NpsOptimizer.FileNotFoundException OrElse TypeOf ex Is NpsOptimizer.InputFileErrorException
            MessageBox.Show(ex.ToString(), "StormWISE", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return
        End Try
        Using editor As New EditINPNew(data)
            If editor.ShowDialog(Me) = DialogResult.OK Then
                data.write(fileName)
            End If
        End Using
    End Sub

    Private Sub AmplOutputMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AmplOutputMenuItem.Click
        Dim fileName As String = chooseFile("AMPL Output File")
        If fileName IsNot Nothing Then readAmplOutput(fileName)
    End Sub

    ''' <summary>
    ''' Reads the watersheds from an AMPL output file: a POLLUTANTS line, then lines of watershed,
    ''' land use, cost and the tons removed of each pollutant. The land uses, in the order they
    ''' first appear, become the View menu's items from the fourth on. A line that does not read,
    ''' or a watershed that lacks a land use, shows the message and loads nothing.
    ''' </summary>
    Friend Function readAmplOutput(ByVal fileName As String) As Boolean
        Dim names As String() = Nothing
        Dim landUseNames As New List(Of String)
        Dim found As New List(Of WaterShed)
        Dim landUses As New List(Of Dictionary(Of String, LandUse))
        Dim number As Globalization.NumberStyles = Globalization.NumberStyles.Float
        Dim culture As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture
        For Each line As String In IO.File.ReadAllLines(fileName)
            Dim fields As String() = line.Split("#"c)(0).Split(New Char() {" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
            If fields.Length = 0 Then Continue For
            If fields(0) = "POLLUTANTS" Then
                names = fields.Skip(1).ToArray()
                Continue For
            End If
            If names Is Nothing OrElse fields.Length <> names.Length + 3 Then Return badAmplOutput()
            Dim landUse As New LandUse
            landUse.name = fields(1)
            If Not Double.TryParse(fields(2), number, culture, landUse.cost) Then Return badAmplOutput()
            ReDim landUse.polutantsRemoved(names.Length - 1)
            For p As Integer = 0 To names.Length - 1
                landUse.polutantsRemoved(p) = New PolutantRemoved
                If Not Double.TryParse(fields(3 + p), number, culture, landUse.polutantsRemoved(p).tonsRemoved) Then Return badAmplOutput()
            Next
            Dim index As Integer = found.IndexOf(New WaterShed(fields(0)))
            If index < 0 Then
                found.Add(New WaterShed(fields(0)))
                landUses.Add(New Dictionary(Of String, LandUse))
                index = found.Count - 1
            End If
            landUses(index)(landUse.name) = landUse
            If Not landUseNames.Contains(landUse.name) Then landUseNames.Add(landUse.name)
        Next
        For i As Integer = 0 To found.Count - 1
            Dim ordered As New List(Of LandUse)
            For Each name As String In landUseNames
                If Not landUses(i).ContainsKey(name) Then Return badAmplOutput()
                ordered.Add(landUses(i)(name))
            Next
            found(i).landUses = ordered.ToArray()
        Next

        Me.pollutants = If(names, New String() {})
        Me.waterSheds = found
        While Me.ViewMenu.DropDownItems.Count > 3
            Me.ViewMenu.DropDownItems.RemoveAt(3)
        End While
        For Each name As String In landUseNames
            Dim item As New ToolStripMenuItem(name)
            item.CheckOnClick = True
            item.Checked = True
            AddHandler item.CheckedChanged, AddressOf LandUseMenuItem_CheckedChanged
            Me.ViewMenu.DropDownItems.Add(item)
        Next
        refreshList()
        Return True
    End Function

    Private Function badAmplOutput() As Boolean
        MsgBox("Error in AMPL output file" + vbCr + "Model Data Fields Incomplete", MsgBoxStyle.Exclamation, "StormWISE")
        Return False
    End Function

    Private Sub LandUseMenuItem_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
        refreshList()
    End Sub

    ''' <summary>Lists the watersheds by selected cost, highest first.</summary>
    Friend Sub refreshList()
        For Each shed As WaterShed In Me.waterSheds
            shed.getSelectedCost()
            shed.getTotalCost()
        Next
        Me.waterSheds.Sort()
        Me.WaterShedList.BeginUpdate()
        Me.WaterShedList.Clear()
        Me.WaterShedList.Columns.Add("Watershed", 100)
        Me.WaterShedList.Columns.Add("Selected Cost", 100, HorizontalAlignment.Right)
        Me.WaterShedList.Columns.Add("Total Cost", 100, HorizontalAlignment.Right)
        For Each pollutant As String In Me.pollutants
            Me.WaterShedList.Columns.Add(pollutant & " Removed (tons)", 130, HorizontalAlignment.Right)
        Next
        For Each shed As WaterShed In Me.waterSheds
            Dim item As New ListViewItem(shed.name)
            item.SubItems.Add(shed.selectedCost.ToString("N2"))
            item.SubItems.Add(shed.totalCost.ToString("N2"))
            For p As Integer = 0 To Me.pollutants.Length - 1
                item.SubItems.Add(shed.ammountPolutantRemoved(p).ToString("N3"))
            Next
            Me.WaterShedList.Items.Add(item)
        Next
        Me.WaterShedList.EndUpdate()
    End Sub
End Class
