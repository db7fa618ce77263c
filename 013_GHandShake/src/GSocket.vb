' Exchanges one framed telegram with a TCP server and returns the answer bytes. PrepareSend puts a
' 12-byte big-endian header in front of the payload: magic word, telegram ID, telegram type and
' payload length. SendAndReceive_ connects, writes the frame, then reads first the 12-byte header
' and then exactly the announced number of body bytes. It fails on a wrong magic word, a negative
' length or an early close. SendAndReceive sends UTF-16 text and decodes the reply the same way,
' while IsAlive sends a keep-alive frame and ignores the body. Every failure is returned as a
' GError through a ByRef argument.
Option Strict On

Imports System.Net.Sockets
Imports System.Reflection
Imports GBasic
Imports GBasic.GDeclaration

Public Class GSocket
   ''' <summary>
   ''' Written into every outgoing header and required at offset 0 of every answer header; any other
   ''' value aborts the read.
   ''' </summary>
   Const MAGIC_WORD As Int16 = 4098

   ''' <summary>
   ''' Shared by all instances, so IDs keep increasing across sockets and requests within the
   ''' process.
   ''' </summary>
   Private Shared TelegramID As Integer

   ''' <summary>
   ''' Frame layout: offset 0 magic (2 bytes), 2 telegram ID (4), 6 type (2), 8 payload length (4),
   ''' then the payload from offset 12. For example, the text "AB" in UTF-16 gives 4 payload bytes,
   ''' a 16-byte frame, type 1 and length 4.
   ''' </summary>
   Private Function PrepareSend(ByVal KeepAlive As Boolean, ByVal strSend As String) As Byte()
      Dim telType As Int16
      Dim sendData() As Byte

      If KeepAlive Then
         telType = 0
         sendData = System.Text.ASCIIEncoding.ASCII.GetBytes("KEEPALIVE")
      Else
         telType = 1
         sendData = System.Text.UnicodeEncoding.Unicode.GetBytes(strSend)
      End If

      Dim data(sendData.Length + 12 - 1) As Byte

      ' The ID is incremented before use and restarts at 1 once it passes 268435455, so it never
      ' goes negative.
      TelegramID += 1
      If TelegramID > 268435455 Then
         TelegramID = 1
      End If

      SetInt16(data, 0, MAGIC_WORD)
      SetInt32(data, 2, TelegramID)
      SetInt16(data, 6, telType)
      SetInt32(data, 8, sendData.Length)

      System.Array.Copy(sendData, 0, data, 12, sendData.Length)

      Return data
   End Function

   ''' <summary>
   ''' Returns True only after the full answer has arrived; strReceive is assigned only in that
   ''' case.
   ''' </summary>
   Public Function SendAndReceive(ByVal ServerName As String, ByVal ServerPort As Integer, ByVal strSend As String, ByRef strReceive As String, ByRef GBErr As GBasic.GError, ByVal receiveTimeout As Integer) As Boolean
      Dim dataSend() As Byte = PrepareSend(False, strSend)
      Dim dataReceive() As Byte = Nothing
      Dim ok As Boolean = Me.SendAndReceive_(ServerName, ServerPort, dataSend, dataReceive, GBErr, receiveTimeout)
      If ok Then
         strReceive = System.Text.UnicodeEncoding.Unicode.GetString(dataReceive)
      End If
      Return ok
   End Function

   ''' <summary>
   ''' A keep-alive frame has type 0 and an ASCII payload; success only means a well-formed answer
   ''' frame came back.
   ''' </summary>
   Public Function IsAlive(ByVal ServerName As String, ByVal ServerPort As Integer, ByRef GBErr As GBasic.GError, ByVal receiveTimeout As Integer) As Boolean
      Dim dataSend() As Byte = PrepareSend(True, Nothing)
      Dim dataReceive() As Byte = Nothing
      Return Me.SendAndReceive_(ServerName, ServerPort, dataSend, dataReceive, GBErr, receiveTimeout)
   End Function

   ''' <summary>
   ''' The connection is opened per call and closed on every path. The receive timeout applies to
   ''' each individual Read, not to the whole exchange.
   ''' </summary>
   Private Function SendAndReceive_(ByVal ServerName As String, ByVal ServerPort As Integer, ByVal tSend() As Byte, ByRef tAnswer() As Byte, ByRef GBErr As GBasic.GError, ByVal receiveTimeout As Integer) As Boolean

      Dim client As New TcpClient
      With client
         .SendBufferSize = 32768
         .ReceiveBufferSize = 32768
         .SendTimeout = GGlobal.SocketSendTimeOut
         .ReceiveTimeout = receiveTimeout
      End With

      Try
         client.Connect(ServerName, ServerPort)
      Catch ex As Exception
         'Serveur éteint, socket refusé, erreur HAL
         GBErr = TreatSocketError(ex, MethodInfo.GetCurrentMethod().Name, "Socket connection error", ServerName + " " + ServerPort.ToString)
         Return False
      End Try

      Dim netSD As NetworkStream = client.GetStream 'SD = Socket Descriptor

      Try
         netSD.Write(tSend, 0, tSend.Length)
      Catch ex As Exception
         GBErr = TreatSocketError(ex, MethodInfo.GetCurrentMethod().Name, "Socket write error")
         GoTo CLEANUP_AND_EXIT_FALSE
      End Try

      ' Header bytes can arrive split over several reads; headerBytesReceived counts how many are in.
      Dim header(12 - 1) As Byte
      Dim headerBytesReceived, NbExpectedBytes, answerBytesReceived, bytesRead As Integer
      Dim headerReceived As Boolean
      headerBytesReceived = 0
      answerBytesReceived = 0
      NbExpectedBytes = 0
      bytesRead = 0
      headerReceived = False
      tAnswer = Nothing
      ' Taken after the write, so the optional log measures only the reading phase.
      Dim startTime As Date = Now

      ' One loop serves both phases. In the pass that completes the header, control falls straight
      ' through into the first body read.
      Do
         If Not headerReceived Then
            Try
               ' read in data in Buffer
               bytesRead = netSD.Read(header, headerBytesReceived, header.Length - headerBytesReceived)
            Catch ex As Exception
               ' Error in  netSD.Read buffer is not necessary
               GBErr = TreatSocketError(ex, MethodInfo.GetCurrentMethod().Name, "Socket read error (header)")
               GoTo CLEANUP_AND_EXIT_FALSE
            End Try
            ' A read of 0 bytes means the server closed the connection before the header was in.
            If bytesRead = 0 Then
               GBErr = TreatSocketError(Nothing, MethodInfo.GetCurrentMethod().Name, "Socket read error (connection closed)")
               GoTo CLEANUP_AND_EXIT_FALSE
            End If
            ' add the number of the read data to headerBytesReceived
            headerBytesReceived += bytesRead

            If headerBytesReceived = header.Length Then
               ' data is staggered => get inside Header
               Dim magicWord As Int16 = GetInt16(header, 0)
               If magicWord <> MAGIC_WORD Then
                  GBErr = TreatSocketError(Nothing, MethodInfo.GetCurrentMethod().Name, "Socket read error (magic word)")
                  GoTo CLEANUP_AND_EXIT_FALSE
               End If
               ' The length is read from offset 8 in big-endian order. The first body buffer is
               ' capped at the socket receive buffer size, 32768, so a bogus huge length does not
               ' allocate everything up front. A length of 0 gives an empty array and the loop
               ' ends after that pass.
               NbExpectedBytes = GetInt32(header, 8)
               If NbExpectedBytes < 0 Then
                  GBErr = TreatSocketError(Nothing, MethodInfo.GetCurrentMethod().Name, "Socket read error (length)")
                  GoTo CLEANUP_AND_EXIT_FALSE
               End If
               ' the buffer grows with the data actually received
               ReDim tAnswer(Math.Min(NbExpectedBytes, client.ReceiveBufferSize) - 1)
               headerReceived = True
            End If
         End If

         If headerReceived Then
            ' Grows only when the buffer is full but still short of the announced length. It
            ' doubles, or jumps straight to the final size once more than half is already
            ' allocated. For example, with a length of 100000: 32768, then 65536, then 100000.
            If answerBytesReceived >= tAnswer.Length AndAlso tAnswer.Length < NbExpectedBytes Then
               Dim newLength As Integer
               If tAnswer.Length > NbExpectedBytes \ 2 Then
                  newLength = NbExpectedBytes
               Else
                  newLength = Math.Max(tAnswer.Length * 2, 1)
               End If
               ReDim Preserve tAnswer(newLength - 1)
            End If
            Try
               ' read in data in Buffer
               bytesRead = netSD.Read(tAnswer, answerBytesReceived, tAnswer.Length - answerBytesReceived)
            Catch ex As Exception
               ' Error in  netSD.Read buffer is not necessary
               GBErr = TreatSocketError(ex, MethodInfo.GetCurrentMethod().Name, "Socket read error (data)")
               GoTo CLEANUP_AND_EXIT_FALSE
            End Try
            ' 0 bytes where some were asked for: the server closed the connection before the end.
            If bytesRead = 0 AndAlso answerBytesReceived < tAnswer.Length Then
               GBErr = TreatSocketError(Nothing, MethodInfo.GetCurrentMethod().Name, "Socket read error (connection closed)")
               GoTo CLEANUP_AND_EXIT_FALSE
            End If
            ' add the number of the read data to answerBytesReceived
            answerBytesReceived += bytesRead
         End If
      Loop Until headerReceived And answerBytesReceived >= NbExpectedBytes

      ' Reached only when the header is in and answerBytesReceived is at least NbExpectedBytes.
      client.Close()

      ' Appends the read time to a log file only when the global flag is on.
      If GGlobal.bLogSocketTime Then
         Dim LogFile As New GBasic.GLogFile
         LogFile.Init("GHandshakeSocket.log")
         LogFile.Log(String.Format("SocketRead: {0,5:0} ms", Now.Subtract(startTime).TotalMilliseconds), True)
         LogFile.CloseLog()
      End If

      Return True

' Shared exit for every failure after connecting; errors from Close are ignored so the original
' GBErr is kept.
CLEANUP_AND_EXIT_FALSE:
      Try
         client.Close()
      Catch ex As Exception

      End Try
      Return False

   End Function

   ''' <summary>
   ''' Unwraps a SocketException that is either the exception itself or its direct inner exception,
   ''' and uses its ErrorCode as the error number. In all other cases the number is 0, and it is
   ''' also 0 when ex is Nothing, e.g. for protocol errors.
   ''' </summary>
   Private Function TreatSocketError(ByVal ex As Exception, MethodName As String, ByVal msg As String, Optional ByVal info As String = Nothing) As GBasic.GError
      Dim strExcept As String = ""
      Dim ErrNumber As Integer = 0
      Dim SockEx As SocketException = Nothing
      If ex IsNot Nothing Then
         If ex.GetType Is GetType(SocketException) Then
            SockEx = CType(ex, SocketException)
         ElseIf ex.InnerException IsNot Nothing AndAlso ex.InnerException.GetType Is GetType(SocketException) Then
            SockEx = CType(ex.InnerException, SocketException)
         End If

         If SockEx Is Nothing Then
            strExcept = ex.Message
         Else
            strExcept = SockEx.Message
            ErrNumber = SockEx.ErrorCode
         End If

      End If
      Dim GBErr As New GBasic.GError
      GBErr.InitWithString(msg, EErrorLevel.Critical, Me.GetType.Name, MethodName, info, strExcept, ErrNumber)
      Return GBErr

   End Function
   'KEEP THESE 2 following Swap routines because MSB and LSB are mixed
   Private Sub Swap4(ByVal arr As Byte())
      Dim tmp As Byte
      tmp = arr(0) : arr(0) = arr(3) : arr(3) = tmp
      tmp = arr(1) : arr(1) = arr(2) : arr(2) = tmp
   End Sub

   Private Sub Swap2(ByVal arr As Byte())
      Dim tmp As Byte
      tmp = arr(0) : arr(0) = arr(1) : arr(1) = tmp
   End Sub

   ''' <summary>
   ''' The wire order is most significant byte first; on little-endian hosts the bytes are reversed
   ''' before conversion. For example, bytes 00 01 read as 1.
   ''' </summary>
   Private Function GetInt16(ByVal arr As Byte(), ByVal index As Integer) As Int16
      Dim tmp(2 - 1) As Byte
      System.Array.Copy(arr, index, tmp, 0, 2)
      If BitConverter.IsLittleEndian Then
         Swap2(tmp)
      End If
      Return BitConverter.ToInt16(tmp, 0)
   End Function

   Private Function GetInt32(ByVal arr As Byte(), ByVal index As Integer) As Integer
      Dim tmp(4 - 1) As Byte
      System.Array.Copy(arr, index, tmp, 0, 4)
      If BitConverter.IsLittleEndian Then
         Swap4(tmp)
      End If
      Return BitConverter.ToInt32(tmp, 0)
   End Function

   Private Sub SetInt16(ByVal arr As Byte(), ByVal index As Integer, ByVal value As Int16)
      Dim tmp() As Byte = BitConverter.GetBytes(value)
      If BitConverter.IsLittleEndian Then
         Swap2(tmp)
      End If
      System.Array.Copy(tmp, 0, arr, index, 2)
   End Sub

   ''' <summary>
   ''' Mirror of GetInt32: for example, 1 is written as 00 00 00 01 regardless of host byte order.
   ''' </summary>
   Private Sub SetInt32(ByVal arr As Byte(), ByVal index As Integer, ByVal value As Integer)
      Dim tmp() As Byte = BitConverter.GetBytes(value)
      If BitConverter.IsLittleEndian Then
         Swap4(tmp)
      End If
      System.Array.Copy(tmp, 0, arr, index, 4)
   End Sub

End Class
