' Holds the result of one fax query as public fields. TorleNor.queryFax fills them through the
' full constructor: destination is the return value of the QueryFax call, userCode is the code the
' caller passed in, and the other values come from the variables the call filled.
Imports System.Xml.Serialization

''' <summary>
''' The query fax response object.
''' </summary>
<Serializable()>
    Public Class QueryFaxResponse
        Public emailAddress As String
        Public destination As String
        Public accountCode As String
        Public userCode As String
        Public status As String
        Public failureReason As String
        Public pagesSent As String
        Public attemptNumber As String
        Public CSI As String
        Public lastDeliveryDate As DateTime
        ''' <summary>
        ''' XmlSerializer reads this flag to decide whether to write lastDeliveryDate. When it is
        ''' False, the date is left out, even if lastDeliveryDate holds its default value.
        ''' </summary>
        Public lastDeliveryDateSpecified As Boolean
        Public transactionId As String

        ''' <summary>
        ''' XML serialization needs this parameterless constructor to create an instance before it
        ''' sets the fields.
        ''' </summary>
        Public Sub New()

        End Sub

        Public Sub New(ByVal emailAddress As String,
                ByVal destination As String,
                ByVal accountCode As String,
                ByVal userCode As String,
                ByVal status As String,
                ByVal failureReason As String,
                ByVal pagesSent As String,
                ByVal attemptNumber As String,
                ByVal CSI As String,
                ByVal lastDeliveryDate As DateTime,
                ByVal LastDeliveryDateSpecified As Boolean,
                ByVal transactionId As String)
            Me.emailAddress = emailAddress
            Me.destination = destination
            Me.accountCode = accountCode
            Me.userCode = userCode
            Me.status = status
            Me.failureReason = failureReason
            Me.pagesSent = pagesSent
            Me.attemptNumber = attemptNumber
            Me.CSI = CSI
            Me.lastDeliveryDate = lastDeliveryDate
            ' Identifiers in VB ignore case, so the parameter hides the field. The Me. prefix is
            ' what makes this assign the lastDeliveryDateSpecified field.
            Me.LastDeliveryDateSpecified = LastDeliveryDateSpecified
            Me.transactionId = transactionId
        End Sub


    End Class
