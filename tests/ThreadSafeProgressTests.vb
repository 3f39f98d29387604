''' <summary>
''' Verifies that ThreadSafeProgress, written from a thread with no synchronization context, sets
''' Maximum and Value on its target object, and fails when the target lacks the property.
''' </summary>
Public Class ThreadSafeProgressTests
    ''' <summary>
    ''' Exposes only Value and Maximum, the two members the test writes through ThreadSafeProgress.
    ''' </summary>
    Public Class Bar
        Public Property Value As Double
        Public Property Maximum As Double
    End Class

    <Fact>
    Public Sub WritesFromAWorkerThreadReachTheBarAndAMissingMemberFails()
        Dim bar As New Bar()
        Dim progress As New ThreadSafeProgress(bar)
        Dim withoutMaximum As ThreadSafeProgress = Nothing
        Dim worker As New Thread(Sub()
                                     progress.Maximum = 10
                                     progress.Value = 4
                                     ' A new thread has no context, so this one writes directly.
                                     withoutMaximum = New ThreadSafeProgress(New Object())
                                 End Sub)
        worker.Start()
        worker.Join()
        Assert.Equal(10.0, bar.Maximum)
        Assert.Equal(4.0, bar.Value)
        ' Construction over a plain Object finished on the worker, so the missing member is
        ' expected to surface on the write.
        Assert.Throws(Of MissingMemberException)(Sub() withoutMaximum.Maximum = 1)
    End Sub
End Class
