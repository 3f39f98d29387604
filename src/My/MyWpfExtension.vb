Namespace My
    ''' <summary>
    ''' Module used to define the properties that are available in the My Namespace for WPF
    ''' </summary>
    <HideModuleName()>
    Module MyWpfExtension
        ''' <summary>
        ''' Each provider keeps a separate instance per thread, created on the first GetInstance.
        ''' Objects read on a worker thread are not the ones the UI thread sees.
        ''' </summary>
        Private s_Computer As New ThreadSafeObjectProvider(Of Devices.Computer)
        Private s_User As New ThreadSafeObjectProvider(Of ApplicationServices.User)
        Private s_Windows As New ThreadSafeObjectProvider(Of MyWindows)
        Private s_Log As New ThreadSafeObjectProvider(Of Logging.Log)

        ''' <summary>
        ''' Returns the application object for the running application
        ''' </summary>
        Friend ReadOnly Property Application() As Global.System.Windows.Application
            Get
                ' This is Nothing when no WPF Application object exists in the process.
                Return CType(Global.System.Windows.Application.Current, Global.System.Windows.Application)
            End Get
        End Property

        ''' <summary>
        ''' Returns information about the host computer.
        ''' </summary>
        Friend ReadOnly Property Computer() As Devices.Computer
            Get
                Return s_Computer.GetInstance
            End Get
        End Property

        ''' <summary>
        ''' Returns information for the current user.
        ''' </summary>
        Friend ReadOnly Property User() As ApplicationServices.User
            Get
                Return s_User.GetInstance
            End Get
        End Property

        ''' <summary>
        ''' Returns the application log.
        ''' </summary>
        Friend ReadOnly Property Log() As Logging.Log
            Get
                Return s_Log.GetInstance
            End Get
        End Property

        ''' <summary>
        ''' Returns the collection of Windows defined in the project.
        ''' </summary>
        Friend ReadOnly Property Windows() As MyWindows
            Get
                Return s_Windows.GetInstance
            End Get
        End Property

        ''' <summary>
        ''' Visual Basic adds to this class one property for each type deriving from
        ''' System.Windows.Window in the project. Each property is built through the named create
        ''' and dispose methods.
        ''' </summary>
        <Global.Microsoft.VisualBasic.MyGroupCollection("System.Windows.Window", "Create__Instance__", "Dispose__Instance__", "My.MyWpfExtenstionModule.Windows")>
        Friend NotInheritable Class MyWindows
            ''' <summary>
            ''' Creates the window on first use and returns the one already held after that.
            ''' </summary>
            Private Shared Function Create__Instance__(Of T As {New, Global.System.Windows.Window})(ByVal Instance As T) As T
                If Instance Is Nothing Then
                    Return New T()
                End If
                Return Instance
            End Function

            ''' <summary>
            ''' Releases the window held in the property's field.
            ''' </summary>
            Private Sub Dispose__Instance__(Of T As Global.System.Windows.Window)(ByRef instance As T)
                instance = Nothing
            End Sub
        End Class
    End Module
End Namespace
