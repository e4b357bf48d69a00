''' <summary>
''' Dialog whose OK and Cancel buttons each set the form's DialogResult and close it, so the
''' caller's ShowDialog returns which button was pressed.
''' </summary>
Public Class AddMember

    Private Sub OK_Button_Click(ByVal sender As System.Object, _
         ByVal e As System.EventArgs) Handles OK_Button.Click

        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, _
        ByVal e As System.EventArgs) Handles Cancel_Button.Click

        ' Cancel is returned here, so the caller should discard any input.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()

    End Sub

End Class
