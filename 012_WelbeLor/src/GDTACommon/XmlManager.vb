Namespace GDTACommon

    ''' <summary>
    ''' Writes an object of one type to XML text and reads it back, with XmlSerializer. Each call
    ''' answers True when it succeeded and False when the serializer failed.
    ''' </summary>
    Public Class XmlManager

        Private ReadOnly mSerializer As System.Xml.Serialization.XmlSerializer

        Public Sub New(ByVal type As Type)
            mSerializer = New System.Xml.Serialization.XmlSerializer(type)
        End Sub

        Public Function serialize(ByVal obj As Object, ByRef xml As String) As Boolean
            Try
                Using writer As New System.IO.StringWriter(System.Globalization.CultureInfo.InvariantCulture)
                    mSerializer.Serialize(writer, obj)
                    xml = writer.ToString()
                End Using
                Return True
            Catch ex As InvalidOperationException
                Trace.WriteLine("XmlManager.serialize: " & ex.ToString())
                Return False
            End Try
        End Function

        Public Function deserialize(ByVal xml As String, ByRef obj As Object) As Boolean
            Try
                Using reader As New System.IO.StringReader(xml)
                    obj = mSerializer.Deserialize(reader)
                End Using
                Return True
            Catch ex As InvalidOperationException
                Trace.WriteLine("XmlManager.deserialize: " & ex.ToString())
                Return False
            End Try
        End Function

    End Class

End Namespace
