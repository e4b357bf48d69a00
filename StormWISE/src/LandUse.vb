''' <summary>
''' A land use of a watershed, as the AMPL output file gives it: its cost and the tons of each
''' pollutant removed, in the order of the file's POLLUTANTS line.
''' </summary>
Public Class LandUse
    Public name As String
    Public cost As Double
    Public polutantsRemoved() As PolutantRemoved
End Class

''' <summary>The tons of one pollutant that a land use removes.</summary>
Public Class PolutantRemoved
    Public tonsRemoved As Double
End Class
