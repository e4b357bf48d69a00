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

    Private Sub InputDataMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles InputDataMenuItem.Click
        Dim dialog As New OpenFileDialog
        dialog.Title = "Input Data File"
        If dialog.ShowDialog(Me) = DialogResult.OK Then
            editInputData(dialog.FileName)
        End If
    End Sub

    ''' <summary>
    ''' Reads the input data file anew and opens the editor on it: OK writes the data back to the
    ''' file, Cancel writes nothing. A file that is missing or does not read shows why.
    ''' </summary>
    Friend Sub editInputData(ByVal fileName As String)
        Dim data As NpsOptimizer.NpsOpt
        Try
            data = New NpsOptimizer.NpsOpt(fileName)
        Catch ex As NpsOptimizer.FileNotFoundException
            MessageBox.Show(ex.ToString(), "StormWISE", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return
        Catch ex As NpsOptimizer.InputFileErrorException
            MessageBox.Show(ex.ToString(), "StormWISE", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return
        End Try
        Using editor As New EditINPNew(data)
            If editor.ShowDialog(Me) = DialogResult.OK Then
                data.write(fileName)
            End If
        End Using
    End Sub
End Class
