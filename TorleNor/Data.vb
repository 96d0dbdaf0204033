' Defines Data, an XML-serializable pair of file content and file type, and MIVIROException, the
' error the TorleNor methods throw. For each attachment, sendFax's helper sets fileContent to the
' Base64 text of the file's bytes and fileType to its extension, such as ".pdf".
Imports System.Web.Services
Imports System.Xml.Serialization
Imports System.Diagnostics

<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True)> _
Public Class Data

    Private fileContentField As String

    Private fileTypeField As String

    Public Property fileContent() As String
        Get
            Return Me.fileContentField
        End Get
        Set(ByVal value As String)
            Me.fileContentField = value
        End Set
    End Property

    Public Property fileType() As String
        Get
            Return Me.fileTypeField
        End Get
        Set(ByVal value As String)
            Me.fileTypeField = value
        End Set
    End Property
End Class

Public Class MIVIROException
    Inherits System.Exception
    Public Sub New(ByVal Message As String)
        MyBase.New(Message)
    End Sub
    ''' <summary>
    ''' e must not be Nothing, because e.Message is read. For example, "Send Fax Exception" with an
    ''' inner message "Timeout" becomes "Send Fax Exception: Timeout".
    ''' </summary>
    Public Sub New(ByVal Message As String, ByVal e As System.Exception)
        MyBase.New(Message & ": " & e.Message)
    End Sub
End Class
