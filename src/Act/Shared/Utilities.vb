Namespace Act.Shared.Utilities

    Public Class Env

        ''' <summary>
        ''' True when the operating system is 64-bit, whatever the bitness of this process.
        ''' </summary>
        Public Shared ReadOnly Property Is64BitOperatingSystem() As Boolean
            Get
                Return Environment.Is64BitOperatingSystem
            End Get
        End Property

    End Class

End Namespace
