''' <summary>
''' Hands the print requests waiting in GDevice.MDB to the driver of their printer, and keeps
''' their status there: eBeforeProcess (queued), eProcessing, then the driver's answer.
''' </summary>
Public Class GProcessDevice

    ''' <summary>Processes every request queued (eBeforeProcess), oldest first; returns how many.</summary>
    Public Shared Function ProcessWaitingRequests() As Integer
        Dim waiting As List(Of GRequest) = GRequest.FindAll(GDeclaration.ERequestStatus.eBeforeProcess)
        For Each request As GRequest In waiting
            ProcessRequest(request)
        Next
        Return waiting.Count
    End Function

    ''' <summary>
    ''' A badge request (eGTSKBadgeOnClient) reads the card's serial number in the printer
    ''' (IPrinterReadPermission); any other request is printed (GPrinterDriver.Edit).
    ''' </summary>
    Public Shared Function ProcessRequest(ByVal request As GRequest) As GDeclaration.ERequestStatus
        Dim errorMsg As String = ""
        Dim printed As String = ""
        request.Status = GDeclaration.ERequestStatus.eProcessing
        request.UpdateInProcess()

        Dim printer As GPrinter = GPrinter.GetPrinter(request.LocalPrinterCode)
        Dim driver As GPrinterDriver = Nothing
        If printer IsNot Nothing Then driver = printer.GetDriver(errorMsg)
        If driver Is Nothing Then
            GBasic.GBGlobal.GB.Error.InitWithString("No driver for printer " & request.LocalPrinterCode & " " & errorMsg,
                GBasic.GDeclaration.EErrorLevel.ELError, "GProcessDevice", "ProcessRequest", request.BuildFileName)
            request.Status = GDeclaration.ERequestStatus.EProgrammationError
        ElseIf request.RequestType = GDeclaration.ERequestType.eGTSKBadgeOnClient Then
            Dim reader As IPrinterReadPermission = TryCast(driver, IPrinterReadPermission)
            If reader IsNot Nothing AndAlso reader.GetSerialNumber(request) AndAlso request.SerialNumber.Value <> "" Then
                request.Status = GDeclaration.ERequestStatus.Eok
            Else
                request.Status = GDeclaration.ERequestStatus.EprintingError
            End If
        Else
            request.Status = driver.Edit(request, printed)
        End If
        request.UpdateInProcess()
        Return request.Status
    End Function

    ''' <summary>
    ''' The driver class named by the printer's type (its full name, looked for in the loaded
    ''' assemblies, then in &lt;first part of the name&gt;.dll beside the program), made with the
    ''' printer and initialised in batch mode. Nothing, with errorMsg, when it can't be.
    ''' </summary>
    Friend Shared Function CreateDriver(ByVal printer As GPrinter, ByRef errorMsg As String) As GPrinterDriver
        Dim name As String = printer.PrinterType.Driver
        If String.IsNullOrEmpty(name) Then
            errorMsg = "The printer type " & CInt(printer.PrinterTypeCode) & " names no driver"
            Return Nothing
        End If
        Dim driverType As Type = FindType(name)
        If driverType Is Nothing Then
            Dim file As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, name.Split("."c)(0) & ".dll")
            If IO.File.Exists(file) Then driverType = Reflection.Assembly.LoadFrom(file).GetType(name, False, True)
        End If
        If driverType Is Nothing Then
            errorMsg = "Driver not found: " & name
            Return Nothing
        End If
        Dim driver As GPrinterDriver = DirectCast(Activator.CreateInstance(driverType, printer), GPrinterDriver)
        If Not driver.Init(True, errorMsg) Then Return Nothing
        Return driver
    End Function

    Private Shared Function FindType(ByVal name As String) As Type
        For Each assembly As Reflection.Assembly In AppDomain.CurrentDomain.GetAssemblies()
            Dim t As Type = assembly.GetType(name, False, True)
            If t IsNot Nothing Then Return t
        Next
        Return Nothing
    End Function
End Class
