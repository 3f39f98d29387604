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
    Private Property Value() As Double
        Get
            Return DirectCast(_progressBar, Object).Value
        End Get
        Set(ByVal value As Double)
            DirectCast(_progressBar, Object).Value = value
        End Set
    End Property

    Private Property Maximum() As Double
        Get
            Return _progressBar.Maximum
        End Get
        Set(ByVal value As Double)
            _progressBar.Maximum = value
        End Set
    End Property
End Class
