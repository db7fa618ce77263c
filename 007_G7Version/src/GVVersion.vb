''' <summary>
''' Pairs a version string with an optional conversion routine. Convert invokes that routine when
''' one was supplied.
''' </summary>
Friend Class GVVersion
    Private m_value As String
    Private m_convert As DelegateConvert

    Public ReadOnly Property Value As String
        Get
            Return m_value
        End Get
    End Property
    Public Sub New(ByVal value As String, ByVal convert As DelegateConvert)
        m_value = value
        m_convert = convert
    End Sub

    Public Sub Convert()
        ' A Nothing delegate means this version needs no conversion step, so Convert does nothing.
        If Not m_convert Is Nothing Then m_convert.Invoke()
    End Sub

    Public Delegate Sub DelegateConvert()
End Class
