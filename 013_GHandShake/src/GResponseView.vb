' Carries the outcome of one request: its status, the XML sent and received, the error and the
' parsed answer, plus the time taken.
Option Strict On

Imports GBasic

Public Class GResponseView
   Public Enum StatusEnum
      Success
      ErrorsInResponse
      TransmissionError
      Pending
   End Enum


   Public Property Status As StatusEnum
      Get
         Return mvarStatus
      End Get
      Set(ByVal value As StatusEnum)
         mvarStatus = value
      End Set
   End Property
   ''' <summary>
   ''' Status keeps the enum default, Success, until it is set; GRequest sets TransmissionError
   ''' first and raises it to Success only when parsing succeeds.
   ''' </summary>
   Public Sub New()
   End Sub
   Public Sub New(ByVal status As StatusEnum)
      mvarStatus = status
   End Sub

   ''' <summary>
   ''' Milliseconds measured by GRequest.Send around the whole exchange.
   ''' </summary>
   Public Property ElapsedMilliSeconds As Long


   Public Property StrSend As String
      Get
         Return mvarStrSend
      End Get
      Set(ByVal value As String)
         mvarStrSend = value
      End Set
   End Property
   Public Property StrResponse As String
      Get
         Return mvarStrResponse
      End Get
      Set(ByVal value As String)
         mvarStrResponse = value
      End Set
   End Property
   Public Property GBError As GBasic.GError
      Get
         Return mvarError
      End Get

      Set(ByVal value As GBasic.GError)
         mvarError = value
      End Set
   End Property

   Private mvarStatus As StatusEnum
   Private mvarStrSend As String
   Private mvarStrResponse As String
   Private mvarError As GBasic.GError

   ''' <summary>
   ''' Stays Nothing unless the answer was parsed successfully.
   ''' </summary>
   Public Property HSHAnswer As GHSHData
      Get
         Return mvarHSHAnswer
      End Get
      Set(ByVal value As GHSHData)
         mvarHSHAnswer = value
      End Set
   End Property
   Private mvarHSHAnswer As GHSHData
End Class
