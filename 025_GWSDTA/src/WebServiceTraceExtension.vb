Option Explicit On

Imports System
Imports System.Xml
Imports System.Data.Odbc
Imports System.Configuration
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports GBasicCS

Imports GWSDTAService.GWSDTAService
Imports GWSDTACommon.GWSDTACommon
Imports GWSDTAServiceNAC.GWSDTAServiceNAC
Imports GWSDTAService370.GWSDTAService370


Friend Class WebServiceTraceExtension
  Inherits SoapExtension

  Private Shared _trace As GTrace
  Private _streamBeforeDeserialize As IO.Stream
  Private _streamAfterSerialize As IO.Stream
  Private Shared _registerWebServiceTraceExtension As Boolean = False

  Shared Sub RegisterWebServiceTraceExtension()
    '******************************************************************************
    ' This method should be called near the beginning of the program, and ensures 
    ' that the SOAP web service trace extension is enabled.
    '******************************************************************************
    Dim Type As Type
    Dim CollectionFieldInfo As Reflection.FieldInfo
    Dim MethodInfo As Reflection.MethodInfo
    Dim Settings As Web.Services.Configuration.WebServicesSection
    Dim ExtensionElement As Web.Services.Configuration.SoapExtensionTypeElement


    ' only want to call this once
    If _registerWebServiceTraceExtension Then Exit Sub
    ' The flag is set before any work, so a later failure is never retried.
    _registerWebServiceTraceExtension = True

    ' create a trace object for the web service trace extension
    _trace = New GTrace(TraceSourceEnum.GWSDTA)

    ' if setting has already been made in config file, exit
    Settings = Web.Services.Configuration.WebServicesSection.Current
    ' If the config file already lists this extension, registration stops here, but the trace
    ' object created above is still used.
    For Each ExtensionElement In Settings.SoapExtensionTypes
      If ExtensionElement.Type Is GetType(WebServiceTraceExtension) Then Exit Sub
    Next

    ' set the collection writeable
    Type = GetType(ConfigurationElementCollection)
    ' Runtime web services configuration is read-only, so this non-public flag is cleared to
    ' allow Add; this depends on the framework's internal field name.
    CollectionFieldInfo = Type.GetField("bReadOnly", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
    ' Mono's System.Configuration keeps the flag in ConfigurationElement, as readOnly.
    If CollectionFieldInfo Is Nothing Then CollectionFieldInfo = GetType(ConfigurationElement).GetField("readOnly", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
    CollectionFieldInfo.SetValue(Settings.SoapExtensionTypes, False)

    ' add extension to collection
    Settings.SoapExtensionTypes.Add(New Web.Services.Configuration.SoapExtensionTypeElement(GetType(WebServiceTraceExtension), 1, Web.Services.Configuration.PriorityGroup.Low))

    ' mark the collection readonly again
    Type = GetType(ConfigurationElement)
    ' ResetModified and then SetReadOnly restore the collection to its original state after the
    ' insert.
    MethodInfo = Type.GetMethod("ResetModified", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
    MethodInfo.Invoke(Settings.SoapExtensionTypes, Nothing)
    MethodInfo = Type.GetMethod("SetReadOnly", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
    MethodInfo.Invoke(Settings.SoapExtensionTypes, Nothing)
  End Sub

  Private Shared Sub WriteTrace(ByVal send As Boolean, ByVal message As SoapMessage, ByVal data As String)
    Dim Caption As String

    ' One shared trace object serves every call, so writes are serialized.
    SyncLock _trace
      Caption = String.Format("{0} - {1} - {2}", IIf(send, "Send", "Recv"), message.MethodInfo.Name, message.Url)
      _trace.Print(GBasicCS.TraceLevel.Error, Caption & vbNewLine & RemovePassword(data))
    End SyncLock
  End Sub

  Private Shared Function RemovePassword(ByVal xml As String) As String
    Dim Document As XmlDocument
    Dim Node As XmlNode
    Dim Exception As Exception

    Try
      Document = New XmlDocument
      ' No resolver, so external DTDs or entities are never fetched while parsing.
      Document.XmlResolver = Nothing
      Document.LoadXml(xml)

      ' for every password node
      For Each Node In Document.GetElementsByTagName("Password")

        ' replace the password with asterisks
        Node.InnerText = "******"
      Next

      ' return the cleaned version of the xml
      Return Document.OuterXml

    Catch Exception
      ' Text that fails to parse as XML is logged unmasked.
      Return xml
    End Try
  End Function

  Public Overrides Function GetInitializer(ByVal serviceType As System.Type) As Object
    Return serviceType.FullName
  End Function

  Public Overrides Function GetInitializer(ByVal methodInfo As System.Web.Services.Protocols.LogicalMethodInfo, ByVal attribute As System.Web.Services.Protocols.SoapExtensionAttribute) As Object
    Return String.Empty
  End Function

  Public Overrides Sub Initialize(ByVal initializer As Object)
  End Sub

  ''' <summary>
  ''' The stream passed in is the wire stream; the framework writes outgoing and reads incoming
  ''' SOAP through the returned MemoryStream, and the handlers copy between the two.
  ''' </summary>
  Public Overrides Function ChainStream(ByVal stream As System.IO.Stream) As System.IO.Stream
    _streamBeforeDeserialize = stream
    _streamAfterSerialize = New IO.MemoryStream
    Return _streamAfterSerialize
  End Function

  Public Overrides Sub ProcessMessage(ByVal message As System.Web.Services.Protocols.SoapMessage)
    ' Does nothing until ChainStream has supplied both streams.
    If _streamBeforeDeserialize IsNot Nothing AndAlso _streamAfterSerialize IsNot Nothing Then

      ' handle the message depending on the state of processing
      If message.Stage = SoapMessageStage.AfterSerialize Then
        HandleSerialize(message)

      ElseIf message.Stage = SoapMessageStage.BeforeDeserialize Then
        HandleDeserialize(message)
      End If
    End If
  End Sub

  Private Sub HandleSerialize(ByVal message As SoapMessage)
    Dim Reader As IO.TextReader
    Dim Data As String

    ' copy the outgoing soap data to a given location
    _streamAfterSerialize.Position = 0
    ' The reader is not disposed because disposing it would close the memory stream, which is
    ' still needed.
    Reader = New IO.StreamReader(_streamAfterSerialize)
    Data = Reader.ReadToEnd()
    WriteTrace(True, message, Data)

    ' copy the current stream
    _streamAfterSerialize.Position = 0
    CopyStreams(_streamAfterSerialize, _streamBeforeDeserialize)
  End Sub

  Private Sub HandleDeserialize(ByVal message As SoapMessage)
    Dim Reader As IO.TextReader
    Dim Data As String

    ' copy the current stream
    CopyStreams(_streamBeforeDeserialize, _streamAfterSerialize)

    ' copy the incoming soap data to a given location
    _streamAfterSerialize.Position = 0
    Reader = New IO.StreamReader(_streamAfterSerialize)
    Data = Reader.ReadToEnd()
    WriteTrace(False, message, Data)
    ' Rewind again so deserialization reads from the start.
    _streamAfterSerialize.Position = 0
  End Sub

  Private Sub CopyStreams(ByVal from As IO.Stream, ByVal [to] As IO.Stream)
    Dim Writer As IO.TextWriter
    Dim Reader As IO.TextReader

    Writer = New IO.StreamWriter([to])
    Reader = New IO.StreamReader(from)
    ' WriteLine appends a newline after the copied content.
    Writer.WriteLine(Reader.ReadToEnd())
    Writer.Flush()
  End Sub

End Class
