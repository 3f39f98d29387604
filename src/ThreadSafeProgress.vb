Imports System.Threading

''' <summary>
''' Thread-safe double progress implementation
''' </summary>
Friend Class ThreadSafeProgress
    Private _value As Double
    Private _maximum As Double
    ''' <summary>
    ''' Typed as Object, so Value and Maximum are late-bound at run time. A member the target lacks
    ''' fails only when called, and this needs Option Strict Off.
    ''' </summary>
    Private _progressBar As Object
    Private _context As SynchronizationContext

    ''' <summary>
    ''' Wraps the progress bar, keeping the creating thread's context to write to it through.
    ''' </summary>
    Public Sub New(ByVal progressBar As Object)
        _progressBar = progressBar
        _context = SynchronizationContext.Current
    End Sub

    Friend Property Value() As Double
        Get
            Return _progressBar.Value
        End Get
        Set(ByVal value As Double)
            Write(Sub(state) _progressBar.Value = value)
        End Set
    End Property

    Friend Property Maximum() As Double
        Get
            Return _progressBar.Maximum
        End Get
        Set(ByVal value As Double)
            Write(Sub(state) _progressBar.Maximum = value)
        End Set
    End Property

    ''' <summary>
    ''' Runs the write on the creating thread's context, or directly where that thread had none.
    ''' </summary>
    Private Sub Write(ByVal action As SendOrPostCallback)
        If _context Is Nothing Then
            action(Nothing)
        Else
            _context.Send(action, Nothing)
        End If
    End Sub
End Class
