' Stands in for SIP.ImageServerInterface.IPatDownload, the WCF contract of the new image server
' (the maker's, absent), with the operations its callers use (036 ISNEWClient, 035 Document).
Imports System.ServiceModel

Namespace SIP.ImageServerInterface

    <ServiceContract()> _
    Public Interface IPatDownload

        ''' <summary>Id under which the server knows the document cc, docNo, kd.</summary>
        <OperationContract()> _
        Function CreatePatent(ByVal cc As String, ByVal docNo As String, ByVal kd As String) As Integer

        ''' <summary>Page count and the first page of each section (0: no such section).</summary>
        <OperationContract()> _
        Function GetImageInfo(ByVal patId As Integer, ByRef pgCount As Integer, ByRef rep As Integer, _
                              ByRef bib As Integer, ByRef abst As Integer, ByRef clm As Integer, _
                              ByRef dsc As Integer, ByRef fig As Integer, ByVal par As String) As Boolean

        ''' <summary>One page as image bytes.</summary>
        <OperationContract()> _
        Function GetImagePage(ByVal patId As Integer, ByVal pageNo As Integer, ByRef img() As Byte, _
                              ByVal par As String) As Boolean

    End Interface

End Namespace
