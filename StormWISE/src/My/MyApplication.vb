Namespace My
    Partial Friend Class MyApplication

        Private Sub MyApplication_Startup(ByVal sender As Object, _
ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs) _
Handles Me.Startup

            'Read the registry to test if MapWindow Active X control is installed
            Dim key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.ClassesRoot.OpenSubKey("MapWinGIS.Field")

            ' A missing registry key means the MapWinGIS control is not registered; exiting here
            ' means the main form is never created.
            If key Is Nothing Then
                Dim result As DialogResult
                Dim msg As String = "The MapWindow Active X Control MapWinGIS is not installed on this computer. Please Install and try again" & vbCrLf & "You can download MapWinGIS for free from http://www.mapwindows.com"

                result = MessageBox.Show(msg, "StormWISE ERROR", MessageBoxButtons.OK)

                'terminate from here
                Environment.Exit(0)

            End If

            'Splash Screen
            With Me
                AddHandler .aTimer.Elapsed, AddressOf OnTimedEvent
                ' 5000 ms gives the five second splash; AutoReset stays on, so the handler must
                ' disable the timer.
                .aTimer.Interval = 5000
                ' The splash form marshals the handler to the UI thread, which the form is disposed on.
                .aTimer.SynchronizingObject = .sScreen
                .aTimer.Enabled = True

                .sScreen.Show()
                .sScreen.BringToFront()
                ' Making the main form the splash owner keeps the splash above that form.
                .sScreen.Owner = My.Forms.StormWISE

            End With
            GC.KeepAlive(Me.aTimer) 'needed to keep timer from getting garbage collected

        End Sub


        Private aTimer As New System.Timers.Timer
        Private sScreen As New SplashScreen

        ''' <summary>
        ''' Runs on the UI thread, through the splash form as the timer's SynchronizingObject.
        ''' </summary>
        Public Sub OnTimedEvent(ByVal source As Object, ByVal e As System.Timers.ElapsedEventArgs)
            ' Kill the thing for good: the timer first, so it stops even if Dispose throws
            Me.aTimer.Enabled = False
            Me.sScreen.Dispose()

        End Sub

        Private Sub MyApplication_UnhandledException(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.UnhandledExceptionEventArgs) Handles Me.UnhandledException
            'Trap any non-typical exception by displaying a generic message and exiting the application

            Dim result As DialogResult
            Dim msg As String = "An Unknown Runtime Error has occurred in StormWISE" & vbCrLf & "StormWISE must terminate now"

            result = MessageBox.Show(msg, "StormWISE ERROR", MessageBoxButtons.OK)

            'terminate from here
            Environment.Exit(0)

        End Sub
    End Class

End Namespace
