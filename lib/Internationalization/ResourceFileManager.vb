Namespace Global.Skidata.Internationalization
    ''' <summary>
    ''' The one manager of the process's translated resource files; the programs dispose it at
    ''' exit. None of the parts loads a resource file through it, so it holds none.
    ''' </summary>
    Public NotInheritable Class ResourceFileManager
        Implements IDisposable

        Private Shared m_Instance As ResourceFileManager

        Public Shared ReadOnly Property MyInstance As ResourceFileManager
            Get
                If m_Instance Is Nothing Then m_Instance = New ResourceFileManager()
                Return m_Instance
            End Get
        End Property

        Public Sub Dispose() Implements IDisposable.Dispose
            m_Instance = Nothing
        End Sub
    End Class
End Namespace
