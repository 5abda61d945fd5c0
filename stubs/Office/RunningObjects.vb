' Stand-in for Windows' table of running Office programs. Mono's GetObject can't reach a running
' program, so this module in the global namespace takes the place of Interaction.GetObject for
' SelneVel's unchanged calls. A stand-in Application registers itself when it is created.
Public Module RunningObjects
    Private ReadOnly running As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

    ''' <summary>Returns the running instance of the class; error 429 when none runs.</summary>
    Public Function GetObject(Optional PathName As String = Nothing, Optional [Class] As String = Nothing) As Object
        If Not running.ContainsKey([Class]) Then Err.Raise(429, , "ActiveX component can't create object")
        Return running([Class])
    End Function

    ' As on Windows, the first instance started stays the one GetObject finds.
    Friend Sub Register(progId As String, instance As Object)
        If Not running.ContainsKey(progId) Then running(progId) = instance
    End Sub

    Friend Sub Revoke(progId As String, instance As Object)
        If running.ContainsKey(progId) AndAlso running(progId) Is instance Then running.Remove(progId)
    End Sub
End Module
