''' <summary>
''' Class representing a watershed
''' </summary>
Public Class WaterShed
    Implements IComparable(Of WaterShed)
    Public name As String
    Public landUses As LandUse()
    Public totalCost As Double
    Public selectedCost As Double
    ''' <summary>
    ''' landUses stays Nothing here, so set it before using the cost or pollutant methods.
    ''' </summary>
    Public Sub New(ByVal name As String)
        Me.name = name
    End Sub
    Public Sub New(ByVal name As String, ByVal landUses As LandUse())
        Me.name = name
        Me.landUses = landUses
    End Sub

    ''' <summary>
    ''' Gets the total cost of the watershed
    ''' </summary>
    ''' <returns>the total cost of the watershed</returns>
    Public Function getTotalCost() As Double
        totalCost = 0.0
        For Each landuse As LandUse In landUses
            totalCost += landuse.cost
        Next

        Return totalCost
    End Function

    ''' <summary>
    ''' Gets the cost of the selected alternatives in the watershed
    ''' </summary>
    ''' <returns>cost of the watershed</returns>
    Public Function getSelectedCost() As Double
        ' Reset first so repeated calls do not add onto the previous total.
        selectedCost = 0.0
        Try
            For i As Integer = 0 To landUses.Length - 1
                ' Land use i is tied to view menu item i + 3, so the land uses must be in the same
                ' order as the menu items from the fourth item on.
                If CType(My.Forms.StormWISE.ViewMenu.DropDownItems(i + 3), System.Windows.Forms.ToolStripMenuItem).Checked = True Then
                    selectedCost += landUses(i).cost
                End If
            Next
        Catch ex As Exception
            ' Any failure here, such as too few menu items, shows this message and returns zero.
            MsgBox("Error in AMPL output file" + vbCr + "Model Data Fields Incomplete", MsgBoxStyle.Exclamation, "StormWISE")
            Return 0.0
        End Try

        Return selectedCost
    End Function

    ''' <summary>
    ''' Checks to see if the two objects have the same value
    ''' </summary>
    ''' <param name="obj">watershed to compare</param>
    ''' <returns>true if they are the same; false otherwise</returns>
    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        ' Two watersheds are equal when their names match, whatever their land uses.
        Return DirectCast(obj, WaterShed).name.Equals(name)
    End Function

    ''' <summary>
    ''' returns the string value of this watershed
    ''' </summary>
    ''' <returns>a string containing this watershed's data</returns>
    Overrides Function ToString() As String
        ToString = "Watershed Name: " & name & System.Environment.NewLine.ToString() & "LandUses:" & System.Environment.NewLine
        For Each landUse As LandUse In landUses
            ToString += landUse.name & "-" & landUse.cost.ToString() & System.Environment.NewLine
        Next
    End Function

    ''' <summary>
    ''' Compares the selected cost between two watersheds
    ''' </summary>
    ''' <param name="other">Watershed to compare to</param>
    ''' <returns>
    ''' Less than zero if this watershed's selected cost is greater than the
    ''' compared watershed's selected cost, zero if they are equal
    ''' and greater than zero if it is less than the compared watershed's selected cost.
    ''' </returns>
    Function CompareTo(ByVal other As WaterShed) As Integer Implements IComparable(Of WaterShed).CompareTo
        ' This reads the stored selectedCost, so call getSelectedCost on each watershed before
        ' sorting. A higher cost sorts first.
        If other.selectedCost = selectedCost Then
            Return 0
        ElseIf other.selectedCost < selectedCost Then
            Return -1
        End If
        Return 1
    End Function

    ''' <summary>
    ''' Gets the ammount of the desired polutant to be removed
    ''' </summary>
    ''' <param name="index">position in the array of polutants for the desired polutant</param>
    ''' <returns>number of tons removed</returns>
    Function ammountPolutantRemoved(ByVal index As Integer) As Double
        Dim ammount As Double = 0.0
        For Each landUse As LandUse In landUses
            ' The index must be valid in every land use's polutantsRemoved array.
            ammount += landUse.polutantsRemoved(index).tonsRemoved
        Next
        Return ammount
    End Function
End Class
