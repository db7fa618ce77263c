''' <summary>
''' Holds a camera's driver number and DirectShow flag, both set only by the two-argument
''' constructor and read-only afterwards; the parameterless constructor leaves them at 0 and False,
''' and CloneTo copies both fields into another instance.
''' </summary>
Public Class GCamera
    Private m_NumDriver As Integer
    Private m_DirectShow As Boolean

    Public ReadOnly Property NumDriver() As Integer
        Get
            Return m_NumDriver
        End Get
    End Property

    Public ReadOnly Property DirectShow() As Boolean
        Get
            Return m_DirectShow
        End Get
    End Property

    Public Sub New()

    End Sub

    Public Sub New(ByVal numDriver As Integer, ByVal directShow As Boolean)
        m_NumDriver = numDriver
        m_DirectShow = directShow
    End Sub

    '   Copie toutes les propriétés dans Dest
    Friend Sub CloneTo(ByVal Dest As GCamera)
        Dest.m_NumDriver = m_NumDriver
        Dest.m_DirectShow = m_DirectShow
    End Sub

End Class
