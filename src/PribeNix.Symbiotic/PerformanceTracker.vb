' Starts a timing item labelled with desc and the object's type name, and registers it with the
' object when tracking is on. Otherwise it returns Nothing; the caller stops the returned clock.
Imports System.Reflection

Friend Class PerformanceTracker

    Private Sub New()
        'does nothing
    End Sub

    Public Shared Function CheckObjectForPerfEnlist(value As Object, desc As String) As IPerformanceItem
        Dim ptrack As IPerformanceTracking = TryCast(value, IPerformanceTracking)

        If ptrack IsNot Nothing Then
            If ptrack.PerformanceTrackingOn Then
                Dim pitm As New PerformanceItem(desc + ": Type=" + value.GetType().GetTypeInfo().Name)
                pitm.StartClock()
                ptrack.AddPerformanceItem(pitm)
                Return pitm
            End If
        End If
        Return Nothing
    End Function

End Class
