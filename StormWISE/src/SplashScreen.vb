''' <summary>
''' The splash screen that MyApplication_Startup shows for five seconds: the program's name.
''' </summary>
Public Class SplashScreen
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds the whole splash in code: a borderless, centred 420 by 200 window, kept off the
    ''' taskbar, whose only control is the title label.
    ''' </summary>
    Public Sub New()
        Me.Text = "StormWISE"
        Me.FormBorderStyle = FormBorderStyle.None
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.ShowInTaskbar = False
        Me.ClientSize = New Size(420, 200)
        Me.BackColor = Color.SteelBlue
        Dim title As New Label
        title.Text = "StormWISE"
        title.ForeColor = Color.White
        title.Font = New Font(FontFamily.GenericSansSerif, 32, FontStyle.Bold)
        ' Docking the label to fill the window and centring its text puts the title in the middle.
        title.Dock = DockStyle.Fill
        title.TextAlign = ContentAlignment.MiddleCenter
        Me.Controls.Add(title)
    End Sub
End Class
