Imports System.IO
Imports System.Net
Imports System.Security
Imports System.Text
Imports System.Xml

Namespace LORVAVEX.PROCNASA.BusinessLayer

    ''' <summary>Calls to web services.</summary>
    Public NotInheritable Class CLS_WebService

        Private Sub New()
        End Sub

        ''' <summary>
        ''' A SOAP 1.1 call over HTTP POST to an ASMX service: the method's parameters go as elements
        ''' in the http://tempuri.org/ namespace; the answer is the method's result element.
        ''' </summary>
        Public Class SOAP

            Private Const SERVICE_NAMESPACE As String = "http://tempuri.org/"
            Private Const SOAP_NAMESPACE As String = "http://schemas.xmlsoap.org/soap/envelope/"

            Public Sub New(ByVal Url As String)
                Me.Url = Url
            End Sub

            Public Property Url As String

            ''' <summary>The call: SOAPAction header, method name and parameters.</summary>
            Public Class WsRequestInfo
                Public Property SoapAction As String
                Public Property MethodName As String
                Public Property Params As Dictionary(Of String, String)
            End Class

            ''' <summary>
            ''' The answer: the result as text (the XML of the result element when it holds elements,
            ''' its text otherwise), or the error.
            ''' </summary>
            Public Class WsResponseInfo
                Public Property ResponseString As String = String.Empty
                Public Property ResponseExceptionInfo As WsExceptionInfo
            End Class

            Public Class WsExceptionInfo
                Public Property Status As String
                Public Property Message As String
            End Class

            Public Function Invoke(ByVal Request As WsRequestInfo) As WsResponseInfo
                Dim oResponse As New WsResponseInfo()
                Try
                    Dim oBody As New StringBuilder()
                    oBody.Append("<?xml version=""1.0"" encoding=""utf-8""?>")
                    oBody.AppendFormat("<soap:Envelope xmlns:soap=""{0}""><soap:Body><{1} xmlns=""{2}"">", SOAP_NAMESPACE, Request.MethodName, SERVICE_NAMESPACE)
                    If Request.Params IsNot Nothing Then
                        For Each oParam As KeyValuePair(Of String, String) In Request.Params
                            oBody.AppendFormat("<{0}>{1}</{0}>", oParam.Key, SecurityElement.Escape(oParam.Value))
                        Next
                    End If
                    oBody.AppendFormat("</{0}></soap:Body></soap:Envelope>", Request.MethodName)

                    Dim oHttp As HttpWebRequest = CType(WebRequest.Create(Url), HttpWebRequest)
                    oHttp.Method = "POST"
                    oHttp.ContentType = "text/xml; charset=utf-8"
                    oHttp.Headers.Add("SOAPAction", """" & Request.SoapAction & """")
                    Dim bytes As Byte() = Encoding.UTF8.GetBytes(oBody.ToString())
                    Using oStream As Stream = oHttp.GetRequestStream()
                        oStream.Write(bytes, 0, bytes.Length)
                    End Using

                    Dim oXml As New XmlDocument() With {.XmlResolver = Nothing}
                    Using oHttpResponse As WebResponse = oHttp.GetResponse(), oReader As New StreamReader(oHttpResponse.GetResponseStream())
                        oXml.LoadXml(oReader.ReadToEnd())
                    End Using
                    Dim oNames As New XmlNamespaceManager(oXml.NameTable)
                    oNames.AddNamespace("soap", SOAP_NAMESPACE)
                    oNames.AddNamespace("ws", SERVICE_NAMESPACE)
                    Dim oResult As XmlNode = oXml.SelectSingleNode(String.Format("/soap:Envelope/soap:Body/ws:{0}Response/ws:{0}Result", Request.MethodName), oNames)
                    If oResult IsNot Nothing Then
                        oResponse.ResponseString = If(oResult.HasChildNodes AndAlso oResult.FirstChild.NodeType = XmlNodeType.Element, oResult.OuterXml, oResult.InnerText)
                    End If
                Catch ex As WebException
                    Dim oHttpError As HttpWebResponse = TryCast(ex.Response, HttpWebResponse)
                    oResponse.ResponseExceptionInfo = New WsExceptionInfo With {
                        .Status = If(oHttpError Is Nothing, ex.Status.ToString(), CInt(oHttpError.StatusCode).ToString()),
                        .Message = ex.Message}
                Catch ex As XmlException
                    oResponse.ResponseExceptionInfo = New WsExceptionInfo With {.Status = "InvalidResponse", .Message = ex.Message}
                End Try
                Return oResponse
            End Function

        End Class

    End Class

End Namespace
