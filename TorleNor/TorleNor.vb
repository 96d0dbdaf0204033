Imports System.IO


''' <summary>
''' This class is the manager for the most common fax web services used to send faxes.
''' </summary>
Public Class TorleNor

    ''' <summary>
    ''' Host has no default. efsInit puts it into the endpoint, so set it before any call.
    ''' </summary>
    Private _host As String = Nothing
    ''' <summary>
    ''' Used unless the caller sets Port.
    ''' </summary>
    Private _port As Integer = 8080
    Private _emailAddress As String = ""
    Private _Password As String = ""
    Dim endPoint As String

    ''' <summary>
    ''' The hostname address of the XMLP.
    ''' </summary>
    ''' <value>The XMLP Hostname address.</value>
    ''' <returns>The XMLP Hostname address.</returns>
    Public Property Host() As String
        Get
            Host = _host
        End Get
        Set(ByVal value As String)
            _host = value
        End Set
    End Property

    ''' <summary>
    ''' The port to access to the XMLP.
    ''' </summary>
    ''' <value>The port number.</value>
    ''' <returns>The port number.</returns>
    Public Property Port() As Integer
        Get
            Port = _port
        End Get
        Set(ByVal value As Integer)
            _port = value
        End Set
    End Property

    ''' <summary>
    ''' The email address of the user account.
    ''' </summary>
    ''' <value>The email address as a String.</value>
    ''' <returns>The email address as a String.</returns>
    Public Property emailAddress() As String
        Get
            emailAddress = _emailAddress
        End Get
        Set(ByVal value As String)
            _emailAddress = value
        End Set
    End Property

    ''' <summary>
    ''' The password of the user account.
    ''' </summary>
    ''' <value>The account password as a String.</value>
    ''' <returns>The account password as a String.</returns>
    Public Property Password() As String
        Get
            Password = _Password
        End Get
        Set(ByVal value As String)
            _Password = value
        End Set
    End Property

    ''' <summary>
    ''' Builds the Endpoint address and checks that the email and password
    ''' have been set.
    ''' </summary>
    Public Sub efsInit()
        ' The endpoint is rebuilt on every call, so Host and Port changes apply to the next
        ' request. It is built before the credential checks, so it is set even when they throw.
        endPoint = "https://" & Host & ":" & Port & "/webtools/sendfax/SendFaxManagerService"

        'username validation
        If emailAddress = "" Then
            Throw New MIVIROException("Invalid connection Email address")
        End If

        'password validation
        If Password = "" Then
            Throw New MIVIROException("Invalid connection password")
        End If
    End Sub

    ''' <summary>
    ''' Query the web services to get information about a fax in the system.
    ''' </summary>
    ''' <param name="userCode">The tracking code of the fax to query.</param>
    ''' <returns>A QueryFaxResponse object with all of the details of the fax.</returns>
    Public Function queryFax(ByVal userCode As String) As QueryFaxResponse
        Dim email As String = String.Empty
        Dim accountPassword As String = String.Empty
        ' The locals from account through transId are passed to QueryFax. The response is built
        ' from whatever they hold after the call.
        Dim account As String = String.Empty
        Dim status As String = String.Empty
        Dim failureReason As String = String.Empty
        Dim pagesSent As String = String.Empty
        Dim lastDeliveryDate As DateTime
        Dim LastDeliveryDateSpecified As Boolean
        Dim attemptNumber As String = String.Empty
        Dim CSI As String = String.Empty
        Dim transId As String = String.Empty


        'Builds the endpoint and checks that email and password
        'have been set.
        efsInit()

        'make api call
        Dim sendFaxManager As New SendFaxManagerSoapBinding
        email = emailAddress
        accountPassword = Password

        ' efsInit and the binding constructor run outside this Try, so their exceptions reach the
        ' caller unwrapped. Anything thrown inside is rethrown with "Query Fax Exception: " before
        ' the original message.
        Try
            'create endPoint
            sendFaxManager.Url = endPoint
            'execute query
            Dim destination As String = sendFaxManager.QueryFax(email, accountPassword, userCode, account, status, failureReason, pagesSent, attemptNumber, CSI, lastDeliveryDate, LastDeliveryDateSpecified, transId)
            'transform response
            queryFax = New QueryFaxResponse(emailAddress, destination, account, userCode, status, failureReason, pagesSent, attemptNumber, CSI, lastDeliveryDate, LastDeliveryDateSpecified, transId)
        Catch e As Exception
            Throw New MIVIROException("Query Fax Exception", e)
        End Try


    End Function
    ''' <summary>
    ''' Sends a fax.
    ''' </summary>
    ''' <param name="destination">The fax number of the destination.</param>
    ''' <param name="accountCode">The identifying information for the person or company the fax is being sent to.</param>
    ''' <param name="userCode">The unique identification number to be used to identify uniquely faxes.</param>
    ''' <param name="tsi">Used by fax receivers to identify the sender.</param>
    ''' <param name="alternateDeliveryNotice">An email address to send to if different than yours.</param>
    ''' <param name="deliveryNoticeType">Used to notify the type  of notification should be sent, for more details please refer to the API documentation.</param>
    ''' <param name="faxResolution">The quality of the fax. For more details please refer to the API documentation.</param>
    ''' <param name="to">The name of the person the fax is being sent to.</param>
    ''' <param name="from">The name of the person sending the fax.</param>
    ''' <param name="attachments">The files to be faxed. This is a generic List so you can add just one file for a single page fax or you can add several files for a multipage fax.</param>
    ''' <returns>A string response, if everything worked correctly a transaction id will be returned.</returns>
    Public Function sendFax(ByVal destination As String, ByVal accountCode As String, ByVal userCode As String, ByVal tsi As String, ByVal alternateDeliveryNotice As String, ByVal deliveryNoticeType As String, ByVal faxResolution As String, ByVal [to] As String, ByVal [from] As String, ByVal attachments As List(Of FileInfo)) As String

        'make sure the connection has all it's credentials
        efsInit()


        'Make sure there is at least an attachment 
        If attachments.Count = 0 Then
            ' A Nothing list never reaches this check, because attachments.Count throws
            ' NullReferenceException first.
            Throw New MIVIROException("Exception: attachments must be present to fax.")
        End If

        'Make the API call
        Dim response As String
        Try
            ' Files are read inside the Try, so an unreadable file surfaces as "Send Fax
            ' Exception: File <path> could not be properly read into buffer".
            Dim list As Data() = getFaxdatafiles(attachments)
            Dim sendFaxManager As New SendFaxManagerSoapBinding
            'create endPoint
            sendFaxManager.Url = endPoint
            ' Credentials come from the properties at call time, after efsInit has checked that
            ' they are not empty.
            response = sendFaxManager.SendFax(emailAddress, Password, destination, accountCode, userCode, list, tsi, alternateDeliveryNotice, deliveryNoticeType, faxResolution, [to], [from])
        Catch e As Exception
            Throw New MIVIROException("Send Fax Exception", e)
        End Try

        'return the response
        Return response

    End Function

    ''' <summary>
    ''' Cancels an outgoing fax.
    ''' </summary>
    ''' <param name="userCode">The unique identification number to be used to identify uniquely faxes.</param>
    ''' <returns>The removal status if succesful.</returns>
    Public Function KillFaxResponse(ByVal userCode As String) As String
        Dim failureReason As String = String.Empty

        'make sure the connection has all it's credentials
        efsInit()

        'make the API call
        Dim response As String
        Dim sendFaxManager As New SendFaxManagerSoapBinding
        ' Same wrapping as queryFax: efsInit failures pass through unchanged, and errors from the
        ' call get the "Kill Fax Exception: " prefix.
        Try
            'create endPoint
            sendFaxManager.Url = endPoint
            response = sendFaxManager.KillFax(emailAddress, Password, userCode, failureReason)
        Catch e As Exception
            Throw New MIVIROException("Kill Fax Exception", e)
        End Try

        'return the response
        Return response
    End Function

    ''' <summary>
    ''' Resends a fax that failed to send.
    ''' </summary>
    ''' <param name="userCode">The unique identification number to be used to identify uniquely faxes.</param>
    ''' <param name="destination">The destination fax number.</param>
    ''' <returns>The status of the resend when succesful.</returns>
    Public Function resendFaxResponse(ByVal userCode As String, ByVal destination As String) As String
        Dim failureReason As String = String.Empty

        'make sure the connection has all it's credentials
        efsInit()

        'Make the API call
        Dim response As String
        Dim sendFaxManager As New SendFaxManagerSoapBinding

        ' Errors from the call get the "Resend Fax Exception: " prefix. Credential failures from
        ' efsInit arrive unwrapped.
        Try
            'create endPoint
            sendFaxManager.Url = endPoint
            response = sendFaxManager.ResendFax(emailAddress, Password, userCode, destination, failureReason)
        Catch e As Exception
            Throw New MIVIROException("Resend Fax Exception", e)
        End Try

        'return the response
        Return response

    End Function

    ''' <summary>
    ''' Converts the attachments list to base64 encoded strings.
    ''' </summary>
    ''' <param name="files">The files to be encoded.</param>
    ''' <returns>An array of encoded files.</returns>
    Private Shared Function getFaxdatafiles(ByVal files As List(Of FileInfo)) As Data()
        ' Counts the entries written so far and gives the next slot to fill.
        Dim index As Integer = 0
        Dim list As Data()
        ' Entries keep the order of the list passed in.
        For Each attachment As FileInfo In files
            Try
                ReDim Preserve list(index)
                Dim faxData As New Data()
                faxData.fileType = attachment.Extension

                ' The whole file is held in memory along with its Base64 copy. For example, a
                ' 3,000-byte file becomes a 4,000-character string.
                Dim buffer As Byte() = System.IO.File.ReadAllBytes(attachment.FullName)
                faxData.fileContent = Convert.ToBase64String(buffer)
                list(index) = faxData
                index = index + 1
            Catch e As IOException
                ' Only IOException is caught here. The new exception names the file but not the
                ' original message. Other exceptions, such as UnauthorizedAccessException, pass
                ' through unchanged.
                Throw New IOException("File " & attachment.FullName & " could not be properly read into buffer")
            End Try

        Next

        ' For an empty list this returns Nothing. sendFax rejects an empty list before calling
        ' here.
        Return list
    End Function


End Class
