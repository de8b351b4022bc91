' Wraps a remote SOAP service in a client class. Each service operation gets a blocking method
' plus a Begin/End pair, and all of them hand their arguments to the SoapHttpClientProtocol base.
' The base builds a document/literal request in the SourceCode namespace and posts it to whatever
' Url holds. The blocking and End methods read the reply as an Object array: slot 0 is the
' operation's return value, and the later slots are the in/out parameters in declaration order,
' copied back into the caller's ByRef variables. The two enums at the end travel inside CreateList
' and CreateListField requests as their member names. The class has no fields of its own, so the
' only ordering rule is that each Begin call is finished by the matching End call on the same
' instance.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace K2SPS
    
    ''' <summary>
    ''' Names the SOAP binding K2SPSListSoap in namespace SourceCode, which every
    ''' SoapDocumentMethodAttribute below also uses for its action prefix and its request and
    ''' response elements. DebuggerStepThrough makes the debugger step over these wrappers.
    ''' DesignerCategory code makes the development environment open the class in the code editor
    ''' rather than a design surface.
    ''' </summary>
    <System.Web.Services.WebServiceBindingAttribute(Name:="K2SPSListSoap", [Namespace]:="SourceCode"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class K2SPSList
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Everything a call needs besides its arguments comes from base-class properties such as
        ''' Url, Credentials and Timeout, which callers set after construction and before calling.
        ''' </summary>
        Public Sub New()
            MyBase.New
            ' Default endpoint for every operation below. Each Invoke and BeginInvoke posts to
            ' whatever Url holds at the moment of the call, so assign a different Url on the
            ' instance before the first call to reach another server.
            Me.Url = "http://spsserver.example:121/_vti_bin/k2spslist.asmx"
        End Sub
        
        ''' <summary>
        ''' Document/literal, wrapped: the request body is one DocumentDetail element in namespace
        ''' SourceCode, with child elements SiteUrl, FolderUrl, FileName and ErrorMessage, and the
        ''' SOAPAction header is SourceCode/DocumentDetail. The file is addressed by site, folder
        ''' and file name separately; DocumentDetailFromUrl takes a single file URL instead.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("SourceCode/DocumentDetail", RequestNamespace:="SourceCode", ResponseNamespace:="SourceCode", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DocumentDetail(ByVal SiteUrl As String, ByVal FolderUrl As String, ByVal FileName As String, ByRef ErrorMessage As String) As String
            ' Invoke finds this method's SOAP metadata by the name given and writes the array in
            ' parameter order. It blocks until the reply arrives and throws on a SOAP fault or a
            ' failed HTTP call; in that case the next two lines never run and the caller's
            ' ErrorMessage keeps its old value.
            Dim results() As Object = Me.Invoke("DocumentDetail", New Object() {SiteUrl, FolderUrl, FileName, ErrorMessage})
            ' Slot 1 is the ErrorMessage element of the reply. The caller's value went out in the
            ' request and is replaced here by whatever the service sent back, even when that is
            ' Nothing.
            ErrorMessage = CType(results(1),String)
            ' Slot 0 is the DocumentDetailResult element. CType on a String slot passes Nothing
            ' through unchanged, so callers should test for Nothing before using the text.
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Starts the same request without blocking. ErrorMessage is ByVal here because nothing
        ''' comes back until EndDocumentDetail. The callback runs once the reply or a failure is in,
        ''' and asyncState is available from the returned IAsyncResult's AsyncState.
        ''' </summary>
        Public Function BeginDocumentDetail(ByVal SiteUrl As String, ByVal FolderUrl As String, ByVal FileName As String, ByVal ErrorMessage As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("DocumentDetail", New Object() {SiteUrl, FolderUrl, FileName, ErrorMessage}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Needs the IAsyncResult that BeginDocumentDetail returned on this instance. It waits if
        ''' the call is still running, and rethrows any fault or transport error the call hit.
        ''' </summary>
        Public Function EndDocumentDetail(ByVal asyncResult As System.IAsyncResult, ByRef ErrorMessage As String) As String
            ' EndInvoke yields the same array shape as Invoke, so the slot indices below match the
            ' blocking method exactly.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ErrorMessage = CType(results(1),String)
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Same reply shape as DocumentDetail, but the document is named by one FileUrl. The
        ''' wrapped request element carries three children, SiteUrl, FileUrl and ErrorMessage, in
        ''' that order.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("SourceCode/DocumentDetailFromUrl", RequestNamespace:="SourceCode", ResponseNamespace:="SourceCode", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DocumentDetailFromUrl(ByVal SiteUrl As String, ByVal FileUrl As String, ByRef ErrorMessage As String) As String
            ' Entry i of this array fills the i-th declared parameter's element, so the array
            ' order must follow the parameter list. Reordering one without the other sends values
            ' under the wrong element names.
            Dim results() As Object = Me.Invoke("DocumentDetailFromUrl", New Object() {SiteUrl, FileUrl, ErrorMessage})
            ' ErrorMessage is overwritten only after Invoke returns normally, so a caller that
            ' pre-fills it sees its value replaced by the service's.
            ErrorMessage = CType(results(1),String)
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Sends the same wire message as the blocking form, ErrorMessage element included; only
        ''' the way the reply is collected differs.
        ''' </summary>
        Public Function BeginDocumentDetailFromUrl(ByVal SiteUrl As String, ByVal FileUrl As String, ByVal ErrorMessage As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("DocumentDetailFromUrl", New Object() {SiteUrl, FileUrl, ErrorMessage}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Reads slot 1 into ErrorMessage before returning slot 0, mirroring DocumentDetailFromUrl.
        ''' </summary>
        Public Function EndDocumentDetailFromUrl(ByVal asyncResult As System.IAsyncResult, ByRef ErrorMessage As String) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ErrorMessage = CType(results(1),String)
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Takes SiteName rather than SiteUrl as its first argument. With wrapped literal
        ''' parameters, each parameter name becomes its child element name, so renaming SiteName or
        ''' FileUrl changes the request XML, and the service would no longer bind those values.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("SourceCode/GetFileVersionsFromUrl", RequestNamespace:="SourceCode", ResponseNamespace:="SourceCode", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetFileVersionsFromUrl(ByVal SiteName As String, ByVal FileUrl As String, ByRef ErrorMessage As String) As String
            ' Three request children, SiteName, FileUrl and ErrorMessage; the reply carries the
            ' String result and the returned ErrorMessage.
            Dim results() As Object = Me.Invoke("GetFileVersionsFromUrl", New Object() {SiteName, FileUrl, ErrorMessage})
            ' ErrorMessage is the only in/out parameter, so it sits in slot 1.
            ErrorMessage = CType(results(1),String)
            ' The version listing comes back as one String whose layout is set by the service; it
            ' is not parsed here.
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Asynchronous start of GetFileVersionsFromUrl; finish it with EndGetFileVersionsFromUrl
        ''' to get both the String and the ErrorMessage.
        ''' </summary>
        Public Function BeginGetFileVersionsFromUrl(ByVal SiteName As String, ByVal FileUrl As String, ByVal ErrorMessage As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetFileVersionsFromUrl", New Object() {SiteName, FileUrl, ErrorMessage}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Same slot layout as the blocking call: 0 for the String result, 1 for ErrorMessage.
        ''' </summary>
        Public Function EndGetFileVersionsFromUrl(ByVal asyncResult As System.IAsyncResult, ByRef ErrorMessage As String) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ErrorMessage = CType(results(1),String)
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Returns a Boolean instead of text. ServerUrl and SiteUrl are sent as separate elements,
        ''' and the returned ErrorMessage accompanies the Boolean.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("SourceCode/ConnectToSite", RequestNamespace:="SourceCode", ResponseNamespace:="SourceCode", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConnectToSite(ByVal ServerUrl As String, ByVal SiteUrl As String, ByRef ErrorMessage As String) As Boolean
            Dim results() As Object = Me.Invoke("ConnectToSite", New Object() {ServerUrl, SiteUrl, ErrorMessage})
            ErrorMessage = CType(results(1),String)
            ' CType of a Nothing slot to Boolean yields False under VB conversion rules, so a
            ' reply without a result element reads the same as a False answer.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' ErrorMessage is ByVal because the async form collects outputs only in EndConnectToSite.
        ''' </summary>
        Public Function BeginConnectToSite(ByVal ServerUrl As String, ByVal SiteUrl As String, ByVal ErrorMessage As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("ConnectToSite", New Object() {ServerUrl, SiteUrl, ErrorMessage}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Slot 1 goes to ErrorMessage and slot 0 is converted to Boolean, exactly as in
        ''' ConnectToSite.
        ''' </summary>
        Public Function EndConnectToSite(ByVal asyncResult As System.IAsyncResult, ByRef ErrorMessage As String) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ErrorMessage = CType(results(1),String)
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Unlike most calls here, ErrorMessage is declared ByVal and no slot 1 is read. The value
        ''' is written into the request, but nothing the service returns in that element reaches the
        ''' caller, so the caller sees only an exception from Invoke or the array itself.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("SourceCode/GetDocumentLibraries", RequestNamespace:="SourceCode", ResponseNamespace:="SourceCode", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetDocumentLibraries(ByVal SiteUrl As String, ByVal ErrorMessage As String) As String()
            ' Two request children, SiteUrl then ErrorMessage.
            Dim results() As Object = Me.Invoke("GetDocumentLibraries", New Object() {SiteUrl, ErrorMessage})
            ' Slot 0 is cast to a String array. CType on Nothing gives Nothing, so check for
            ' Nothing before reading Length or looping.
            Return CType(results(0),String())
        End Function
        
        ''' <summary>
        ''' Begin form of GetDocumentLibraries; ErrorMessage is sent as in the blocking form.
        ''' </summary>
        Public Function BeginGetDocumentLibraries(ByVal SiteUrl As String, ByVal ErrorMessage As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetDocumentLibraries", New Object() {SiteUrl, ErrorMessage}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Has no ErrorMessage parameter, matching the blocking method's single-slot result.
        ''' </summary>
        Public Function EndGetDocumentLibraries(ByVal asyncResult As System.IAsyncResult) As String()
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String())
        End Function
        
        ''' <summary>
        ''' MetaData is passed as one String whose format is set by the service and is not checked
        ''' here. The document is addressed by site, folder and file name, like CheckInDocument and
        ''' DeleteDocument.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("SourceCode/SetDocumentMetaData", RequestNamespace:="SourceCode", ResponseNamespace:="SourceCode", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SetDocumentMetaData(ByVal SiteUrl As String, ByVal FolderUrl As String, ByVal FileName As String, ByVal MetaData As String, ByRef ErrorMessage As String) As Boolean
            ' Five request children in declared order; ErrorMessage is last and is the only in/out
            ' value.
            Dim results() As Object = Me.Invoke("SetDocumentMetaData", New Object() {SiteUrl, FolderUrl, FileName, MetaData, ErrorMessage})
            ErrorMessage = CType(results(1),String)
            ' A Nothing in slot 0 converts to False, indistinguishable from a False answer.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Async start of SetDocumentMetaData; the MetaData string goes out in full with this
        ''' request.
        ''' </summary>
        Public Function BeginSetDocumentMetaData(ByVal SiteUrl As String, ByVal FolderUrl As String, ByVal FileName As String, ByVal MetaData As String, ByVal ErrorMessage As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("SetDocumentMetaData", New Object() {SiteUrl, FolderUrl, FileName, MetaData, ErrorMessage}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Collects the Boolean and ErrorMessage from the finished SetDocumentMetaData call.
        ''' </summary>
        Public Function EndSetDocumentMetaData(ByVal asyncResult As System.IAsyncResult, ByRef ErrorMessage As String) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ErrorMessage = CType(results(1),String)
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' The action, the request element and the Invoke string all spell FromURL in capitals,
        ''' unlike the FromUrl operations nearby. These three must stay identical to the service's
        ''' operation name, because the method is looked up and dispatched by that exact text.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("SourceCode/SetDocumentMetaDataFromURL", RequestNamespace:="SourceCode", ResponseNamespace:="SourceCode", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SetDocumentMetaDataFromURL(ByVal SiteUrl As String, ByVal FileUrl As String, ByVal MetaData As String, ByRef ErrorMessage As String) As Boolean
            ' Four request children: SiteUrl, FileUrl, MetaData and ErrorMessage.
            Dim results() As Object = Me.Invoke("SetDocumentMetaDataFromURL", New Object() {SiteUrl, FileUrl, MetaData, ErrorMessage})
            ErrorMessage = CType(results(1),String)
            ' Boolean result from slot 0; ErrorMessage was copied from slot 1 just above.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Uses the same FromURL spelling as the blocking form, so BeginInvoke resolves to that
        ''' method's metadata.
        ''' </summary>
        Public Function BeginSetDocumentMetaDataFromURL(ByVal SiteUrl As String, ByVal FileUrl As String, ByVal MetaData As String, ByVal ErrorMessage As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("SetDocumentMetaDataFromURL", New Object() {SiteUrl, FileUrl, MetaData, ErrorMessage}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Same two-slot reply as SetDocumentMetaDataFromURL.
        ''' </summary>
        Public Function EndSetDocumentMetaDataFromURL(ByVal asyncResult As System.IAsyncResult, ByRef ErrorMessage As String) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ErrorMessage = CType(results(1),String)
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' The lowercase comment parameter becomes a child element named comment. XML names are
        ''' case-sensitive, so its casing is part of the contract; SetDocumentStatus spells its own
        ''' Comment element with a capital.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("SourceCode/CheckInDocument", RequestNamespace:="SourceCode", ResponseNamespace:="SourceCode", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CheckInDocument(ByVal SiteUrl As String, ByVal FolderUrl As String, ByVal FileName As String, ByVal comment As String, ByRef ErrorMessage As String) As Boolean
            ' Five request children, with comment placed before ErrorMessage.
            Dim results() As Object = Me.Invoke("CheckInDocument", New Object() {SiteUrl, FolderUrl, FileName, comment, ErrorMessage})
            ErrorMessage = CType(results(1),String)
            ' True or False from the service; a missing result element also gives False.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' The check-in comment is carried by the Begin call; EndCheckInDocument only collects the
        ''' outcome.
        ''' </summary>
        Public Function BeginCheckInDocument(ByVal SiteUrl As String, ByVal FolderUrl As String, ByVal FileName As String, ByVal comment As String, ByVal ErrorMessage As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("CheckInDocument", New Object() {SiteUrl, FolderUrl, FileName, comment, ErrorMessage}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Reads ErrorMessage from slot 1 and the Boolean from slot 0.
        ''' </summary>
        Public Function EndCheckInDocument(ByVal asyncResult As System.IAsyncResult, ByRef ErrorMessage As String) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ErrorMessage = CType(results(1),String)
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' URL-addressed form of CheckInDocument: SiteUrl and FileUrl replace the folder and
        ''' file-name pair.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("SourceCode/CheckInDocumentFromUrl", RequestNamespace:="SourceCode", ResponseNamespace:="SourceCode", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CheckInDocumentFromUrl(ByVal SiteUrl As String, ByVal FileUrl As String, ByVal comment As String, ByRef ErrorMessage As String) As Boolean
            ' Request order is SiteUrl, FileUrl, comment, ErrorMessage.
            Dim results() As Object = Me.Invoke("CheckInDocumentFromUrl", New Object() {SiteUrl, FileUrl, comment, ErrorMessage})
            ErrorMessage = CType(results(1),String)
            ' Boolean outcome; ErrorMessage already holds the service's text from slot 1.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Async start of CheckInDocumentFromUrl.
        ''' </summary>
        Public Function BeginCheckInDocumentFromUrl(ByVal SiteUrl As String, ByVal FileUrl As String, ByVal comment As String, ByVal ErrorMessage As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("CheckInDocumentFromUrl", New Object() {SiteUrl, FileUrl, comment, ErrorMessage}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Finishes CheckInDocumentFromUrl with the same slot layout as the blocking call.
        ''' </summary>
        Public Function EndCheckInDocumentFromUrl(ByVal asyncResult As System.IAsyncResult, ByRef ErrorMessage As String) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ErrorMessage = CType(results(1),String)
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Four request children and a Boolean reply. The document is addressed by site, folder and
        ''' file name.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("SourceCode/CheckOutDocument", RequestNamespace:="SourceCode", ResponseNamespace:="SourceCode", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CheckOutDocument(ByVal SiteUrl As String, ByVal FolderUrl As String, ByVal FileName As String, ByRef ErrorMessage As String) As Boolean
            ' ErrorMessage is the last request element and the only in/out one.
            Dim results() As Object = Me.Invoke("CheckOutDocument", New Object() {SiteUrl, FolderUrl, FileName, ErrorMessage})
            ErrorMessage = CType(results(1),String)
            ' CType to Boolean; Nothing becomes False.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Async start; pair it with EndCheckOutDocument on the same instance.
        ''' </summary>
        Public Function BeginCheckOutDocument(ByVal SiteUrl As String, ByVal FolderUrl As String, ByVal FileName As String, ByVal ErrorMessage As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("CheckOutDocument", New Object() {SiteUrl, FolderUrl, FileName, ErrorMessage}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Slot 1 to ErrorMessage, slot 0 to the Boolean result.
        ''' </summary>
        Public Function EndCheckOutDocument(ByVal asyncResult As System.IAsyncResult, ByRef ErrorMessage As String) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ErrorMessage = CType(results(1),String)
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' URL-addressed counterpart of CheckOutDocument, with three request children.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("SourceCode/CheckOutDocumentFromUrl", RequestNamespace:="SourceCode", ResponseNamespace:="SourceCode", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CheckOutDocumentFromUrl(ByVal SiteUrl As String, ByVal FileUrl As String, ByRef ErrorMessage As String) As Boolean
            ' Request order is SiteUrl, FileUrl, ErrorMessage.
            Dim results() As Object = Me.Invoke("CheckOutDocumentFromUrl", New Object() {SiteUrl, FileUrl, ErrorMessage})
            ErrorMessage = CType(results(1),String)
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Async start of CheckOutDocumentFromUrl.
        ''' </summary>
        Public Function BeginCheckOutDocumentFromUrl(ByVal SiteUrl As String, ByVal FileUrl As String, ByVal ErrorMessage As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("CheckOutDocumentFromUrl", New Object() {SiteUrl, FileUrl, ErrorMessage}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Collects the outcome of CheckOutDocumentFromUrl.
        ''' </summary>
        Public Function EndCheckOutDocumentFromUrl(ByVal asyncResult As System.IAsyncResult, ByRef ErrorMessage As String) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ErrorMessage = CType(results(1),String)
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Takes serverUrl and site as separate arguments, like GetDocument and GetFolderFiles.
        ''' XmlElementAttribute with DataType base64Binary writes oByte as base64 text inside its
        ''' element, taking 4 × ceil(n/3) characters: a 3,000,000-byte file becomes 4,000,000
        ''' characters in the request body.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("SourceCode/UploadDocument", RequestNamespace:="SourceCode", ResponseNamespace:="SourceCode", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UploadDocument(ByVal serverUrl As String, ByVal site As String, ByVal FolderUrl As String, ByVal FileName As String, <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByVal oByte() As Byte, ByVal overWrite As Boolean, ByRef ErrorMessage As String) As Boolean
            ' The whole array is encoded into this one request, so request size and memory use
            ' grow with the file. overWrite travels as the xsd boolean text true or false.
            Dim results() As Object = Me.Invoke("UploadDocument", New Object() {serverUrl, site, FolderUrl, FileName, oByte, overWrite, ErrorMessage})
            ' Only ErrorMessage comes back besides the Boolean; oByte is ByVal, so the caller's
            ' array is not replaced.
            ErrorMessage = CType(results(1),String)
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Its oByte has no DataType attribute. BeginInvoke finds the serialization metadata,
        ''' including base64Binary, through the blocking method named UploadDocument, so both send
        ''' the same XML.
        ''' </summary>
        Public Function BeginUploadDocument(ByVal serverUrl As String, ByVal site As String, ByVal FolderUrl As String, ByVal FileName As String, ByVal oByte() As Byte, ByVal overWrite As Boolean, ByVal ErrorMessage As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("UploadDocument", New Object() {serverUrl, site, FolderUrl, FileName, oByte, overWrite, ErrorMessage}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Returns the upload's Boolean and copies slot 1 into ErrorMessage.
        ''' </summary>
        Public Function EndUploadDocument(ByVal asyncResult As System.IAsyncResult, ByRef ErrorMessage As String) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ErrorMessage = CType(results(1),String)
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' URL-addressed upload: the target is one FileUrl instead of server, site, folder and file
        ''' name. oByte is again sent as base64 text.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("SourceCode/UploadDocumentFromUrl", RequestNamespace:="SourceCode", ResponseNamespace:="SourceCode", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UploadDocumentFromUrl(ByVal SiteUrl As String, ByVal FileUrl As String, <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByVal oByte() As Byte, ByVal overWrite As Boolean, ByRef ErrorMessage As String) As Boolean
            ' Request order is SiteUrl, FileUrl, oByte, overWrite, ErrorMessage.
            Dim results() As Object = Me.Invoke("UploadDocumentFromUrl", New Object() {SiteUrl, FileUrl, oByte, overWrite, ErrorMessage})
            ErrorMessage = CType(results(1),String)
            ' Boolean outcome from slot 0.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Async upload; the byte array is encoded when the request is written, so it should not be
        ''' changed until EndUploadDocumentFromUrl has run.
        ''' </summary>
        Public Function BeginUploadDocumentFromUrl(ByVal SiteUrl As String, ByVal FileUrl As String, ByVal oByte() As Byte, ByVal overWrite As Boolean, ByVal ErrorMessage As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("UploadDocumentFromUrl", New Object() {SiteUrl, FileUrl, oByte, overWrite, ErrorMessage}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Collects the Boolean and ErrorMessage for the async upload.
        ''' </summary>
        Public Function EndUploadDocumentFromUrl(ByVal asyncResult As System.IAsyncResult, ByRef ErrorMessage As String) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ErrorMessage = CType(results(1),String)
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Removes a document addressed by site, folder and file name; the reply is a Boolean plus
        ''' ErrorMessage.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("SourceCode/DeleteDocument", RequestNamespace:="SourceCode", ResponseNamespace:="SourceCode", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DeleteDocument(ByVal SiteUrl As String, ByVal FolderUrl As String, ByVal FileName As String, ByRef ErrorMessage As String) As Boolean
            ' Four request children; only ErrorMessage is in/out.
            Dim results() As Object = Me.Invoke("DeleteDocument", New Object() {SiteUrl, FolderUrl, FileName, ErrorMessage})
            ErrorMessage = CType(results(1),String)
            ' A missing result element converts to False here.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Async start of DeleteDocument.
        ''' </summary>
        Public Function BeginDeleteDocument(ByVal SiteUrl As String, ByVal FolderUrl As String, ByVal FileName As String, ByVal ErrorMessage As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("DeleteDocument", New Object() {SiteUrl, FolderUrl, FileName, ErrorMessage}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Slot layout matches DeleteDocument.
        ''' </summary>
        Public Function EndDeleteDocument(ByVal asyncResult As System.IAsyncResult, ByRef ErrorMessage As String) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ErrorMessage = CType(results(1),String)
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' URL-addressed counterpart of DeleteDocument.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("SourceCode/DeleteDocumentFromUrl", RequestNamespace:="SourceCode", ResponseNamespace:="SourceCode", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DeleteDocumentFromUrl(ByVal SiteUrl As String, ByVal FileUrl As String, ByRef ErrorMessage As String) As Boolean
            ' Request order is SiteUrl, FileUrl, ErrorMessage.
            Dim results() As Object = Me.Invoke("DeleteDocumentFromUrl", New Object() {SiteUrl, FileUrl, ErrorMessage})
            ErrorMessage = CType(results(1),String)
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Async start of DeleteDocumentFromUrl.
        ''' </summary>
        Public Function BeginDeleteDocumentFromUrl(ByVal SiteUrl As String, ByVal FileUrl As String, ByVal ErrorMessage As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("DeleteDocumentFromUrl", New Object() {SiteUrl, FileUrl, ErrorMessage}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Finishes DeleteDocumentFromUrl and returns its Boolean.
        ''' </summary>
        Public Function EndDeleteDocumentFromUrl(ByVal asyncResult As System.IAsyncResult, ByRef ErrorMessage As String) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ErrorMessage = CType(results(1),String)
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' oByte is ByRef and goes both ways: the caller's array, often Nothing, is sent in the
        ''' request, and the file's bytes come back in slot 1, decoded from base64. That pushes
        ''' ErrorMessage to slot 2.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("SourceCode/GetDocument", RequestNamespace:="SourceCode", ResponseNamespace:="SourceCode", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetDocument(ByVal serverUrl As String, ByVal site As String, ByVal FolderUrl As String, ByVal FileName As String, <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByRef oByte() As Byte, ByRef ErrorMessage As String) As Boolean
            ' Six request children, with oByte fifth and ErrorMessage last.
            Dim results() As Object = Me.Invoke("GetDocument", New Object() {serverUrl, site, FolderUrl, FileName, oByte, ErrorMessage})
            ' A 10-byte file arrives as 16 base64 characters (4 × ceil(10/3)) and is decoded back
            ' into a 10-element array here, replacing whatever the caller passed.
            oByte = CType(results(1),Byte())
            ' ErrorMessage is in slot 2 because oByte occupies slot 1.
            ErrorMessage = CType(results(2),String)
            ' The Boolean result is still slot 0.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' oByte is ByVal here; the downloaded bytes reach the caller only through EndGetDocument's
        ''' own ByRef oByte.
        ''' </summary>
        Public Function BeginGetDocument(ByVal serverUrl As String, ByVal site As String, ByVal FolderUrl As String, ByVal FileName As String, ByVal oByte() As Byte, ByVal ErrorMessage As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetDocument", New Object() {serverUrl, site, FolderUrl, FileName, oByte, ErrorMessage}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Copies slot 1 into oByte and slot 2 into ErrorMessage, then returns the Boolean.
        ''' </summary>
        Public Function EndGetDocument(ByVal asyncResult As System.IAsyncResult, ByRef oByte() As Byte, ByRef ErrorMessage As String) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            oByte = CType(results(1),Byte())
            ErrorMessage = CType(results(2),String)
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' URL-addressed download; like GetFileVersionsFromUrl it names its first argument
        ''' SiteName, which is also its element name.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("SourceCode/GetDocumentFromUrl", RequestNamespace:="SourceCode", ResponseNamespace:="SourceCode", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetDocumentFromUrl(ByVal SiteName As String, ByVal FileUrl As String, <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByRef oByte() As Byte, ByRef ErrorMessage As String) As Boolean
            ' Request order is SiteName, FileUrl, oByte, ErrorMessage.
            Dim results() As Object = Me.Invoke("GetDocumentFromUrl", New Object() {SiteName, FileUrl, oByte, ErrorMessage})
            ' Downloaded bytes, decoded from base64, overwrite the caller's oByte.
            oByte = CType(results(1),Byte())
            ' ErrorMessage sits after the byte array in the reply.
            ErrorMessage = CType(results(2),String)
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Async start; the bytes arrive through EndGetDocumentFromUrl.
        ''' </summary>
        Public Function BeginGetDocumentFromUrl(ByVal SiteName As String, ByVal FileUrl As String, ByVal oByte() As Byte, ByVal ErrorMessage As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetDocumentFromUrl", New Object() {SiteName, FileUrl, oByte, ErrorMessage}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Same three-slot layout as GetDocumentFromUrl.
        ''' </summary>
        Public Function EndGetDocumentFromUrl(ByVal asyncResult As System.IAsyncResult, ByRef oByte() As Byte, ByRef ErrorMessage As String) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            oByte = CType(results(1),Byte())
            ErrorMessage = CType(results(2),String)
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Has three outputs besides the Boolean: the template bytes in oByte, its FileName, and
        ''' ErrorMessage. All three are ByRef and are also sent in the request with whatever the
        ''' caller put in them.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("SourceCode/GetDocumentLibraryTemplate", RequestNamespace:="SourceCode", ResponseNamespace:="SourceCode", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetDocumentLibraryTemplate(ByVal SiteUrl As String, ByVal DocLibUrl As String, <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByRef oByte() As Byte, ByRef FileName As String, ByRef ErrorMessage As String) As Boolean
            ' Five request children: SiteUrl, DocLibUrl, oByte, FileName, ErrorMessage.
            Dim results() As Object = Me.Invoke("GetDocumentLibraryTemplate", New Object() {SiteUrl, DocLibUrl, oByte, FileName, ErrorMessage})
            ' Slot 1 is the template content.
            oByte = CType(results(1),Byte())
            ' Slot 2 is the template's file name, taken from the reply rather than from the
            ' caller's argument.
            FileName = CType(results(2),String)
            ' Four-slot reply, so ErrorMessage is in slot 3.
            ErrorMessage = CType(results(3),String)
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' All outputs are ByVal on the Begin side; use EndGetDocumentLibraryTemplate to receive
        ''' them.
        ''' </summary>
        Public Function BeginGetDocumentLibraryTemplate(ByVal SiteUrl As String, ByVal DocLibUrl As String, ByVal oByte() As Byte, ByVal FileName As String, ByVal ErrorMessage As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetDocumentLibraryTemplate", New Object() {SiteUrl, DocLibUrl, oByte, FileName, ErrorMessage}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Takes three ByRef outputs and fills them from slots 1 to 3.
        ''' </summary>
        Public Function EndGetDocumentLibraryTemplate(ByVal asyncResult As System.IAsyncResult, ByRef oByte() As Byte, ByRef FileName As String, ByRef ErrorMessage As String) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            oByte = CType(results(1),Byte())
            FileName = CType(results(2),String)
            ErrorMessage = CType(results(3),String)
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' oByte is ByRef even though this call uploads a template: the array goes up in the
        ''' request, and slot 1 of the reply then overwrites the caller's variable. Keep a separate
        ''' reference if the original bytes are needed afterwards.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("SourceCode/SetDocumentLibraryTemplate", RequestNamespace:="SourceCode", ResponseNamespace:="SourceCode", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SetDocumentLibraryTemplate(ByVal SiteUrl As String, ByVal DocLibUrl As String, <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByRef oByte() As Byte, ByRef ErrorMessage As String) As Boolean
            ' Four request children, with the template bytes base64-encoded.
            Dim results() As Object = Me.Invoke("SetDocumentLibraryTemplate", New Object() {SiteUrl, DocLibUrl, oByte, ErrorMessage})
            ' Replaces the caller's array with the reply's copy, which may be Nothing if the reply
            ' has no oByte element.
            oByte = CType(results(1),Byte())
            ' ErrorMessage follows oByte, so it is slot 2.
            ErrorMessage = CType(results(2),String)
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Async start of SetDocumentLibraryTemplate; oByte is only sent here.
        ''' </summary>
        Public Function BeginSetDocumentLibraryTemplate(ByVal SiteUrl As String, ByVal DocLibUrl As String, ByVal oByte() As Byte, ByVal ErrorMessage As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("SetDocumentLibraryTemplate", New Object() {SiteUrl, DocLibUrl, oByte, ErrorMessage}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Like the blocking form, hands back the reply's oByte together with ErrorMessage.
        ''' </summary>
        Public Function EndSetDocumentLibraryTemplate(ByVal asyncResult As System.IAsyncResult, ByRef oByte() As Byte, ByRef ErrorMessage As String) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            oByte = CType(results(1),Byte())
            ErrorMessage = CType(results(2),String)
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Takes SiteUrl and FolderName and returns a Boolean with ErrorMessage.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("SourceCode/CreateFolder", RequestNamespace:="SourceCode", ResponseNamespace:="SourceCode", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CreateFolder(ByVal SiteUrl As String, ByVal FolderName As String, ByRef ErrorMessage As String) As Boolean
            ' Three request children in declared order.
            Dim results() As Object = Me.Invoke("CreateFolder", New Object() {SiteUrl, FolderName, ErrorMessage})
            ErrorMessage = CType(results(1),String)
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Async start of CreateFolder.
        ''' </summary>
        Public Function BeginCreateFolder(ByVal SiteUrl As String, ByVal FolderName As String, ByVal ErrorMessage As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("CreateFolder", New Object() {SiteUrl, FolderName, ErrorMessage}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Slot 1 to ErrorMessage, slot 0 to the result.
        ''' </summary>
        Public Function EndCreateFolder(ByVal asyncResult As System.IAsyncResult, ByRef ErrorMessage As String) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ErrorMessage = CType(results(1),String)
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Same parameter shape as CreateFolder.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("SourceCode/DeleteFolder", RequestNamespace:="SourceCode", ResponseNamespace:="SourceCode", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DeleteFolder(ByVal SiteUrl As String, ByVal FolderName As String, ByRef ErrorMessage As String) As Boolean
            ' Request order is SiteUrl, FolderName, ErrorMessage.
            Dim results() As Object = Me.Invoke("DeleteFolder", New Object() {SiteUrl, FolderName, ErrorMessage})
            ErrorMessage = CType(results(1),String)
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Async start of DeleteFolder.
        ''' </summary>
        Public Function BeginDeleteFolder(ByVal SiteUrl As String, ByVal FolderName As String, ByVal ErrorMessage As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("DeleteFolder", New Object() {SiteUrl, FolderName, ErrorMessage}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Collects the DeleteFolder outcome.
        ''' </summary>
        Public Function EndDeleteFolder(ByVal asyncResult As System.IAsyncResult, ByRef ErrorMessage As String) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ErrorMessage = CType(results(1),String)
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Four Boolean flags travel in the order EnableAttachments, EnableModeration, Hidden,
        ''' OnQuickLaunch. Swapping two of them at a call site still compiles but changes which
        ''' element gets which value.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("SourceCode/SetListProperties", RequestNamespace:="SourceCode", ResponseNamespace:="SourceCode", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SetListProperties(ByVal SiteUrl As String, ByVal ListName As String, ByVal EnableAttachments As Boolean, ByVal EnableModeration As Boolean, ByVal Hidden As Boolean, ByVal OnQuickLaunch As Boolean, ByRef ErrorMessage As String) As Boolean
            ' Seven request children, with ErrorMessage last.
            Dim results() As Object = Me.Invoke("SetListProperties", New Object() {SiteUrl, ListName, EnableAttachments, EnableModeration, Hidden, OnQuickLaunch, ErrorMessage})
            ErrorMessage = CType(results(1),String)
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Async form; the flags are fixed when BeginInvoke writes the request.
        ''' </summary>
        Public Function BeginSetListProperties(ByVal SiteUrl As String, ByVal ListName As String, ByVal EnableAttachments As Boolean, ByVal EnableModeration As Boolean, ByVal Hidden As Boolean, ByVal OnQuickLaunch As Boolean, ByVal ErrorMessage As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("SetListProperties", New Object() {SiteUrl, ListName, EnableAttachments, EnableModeration, Hidden, OnQuickLaunch, ErrorMessage}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Returns the Boolean and ErrorMessage for SetListProperties.
        ''' </summary>
        Public Function EndSetListProperties(ByVal asyncResult As System.IAsyncResult, ByRef ErrorMessage As String) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ErrorMessage = CType(results(1),String)
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' ListTemplateType is an SPListTemplateType and XmlSerializer writes it as the member
        ''' name. SPListTemplateType.DocumentLibrary goes out as the text DocumentLibrary, not the
        ''' integer 2.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("SourceCode/CreateList", RequestNamespace:="SourceCode", ResponseNamespace:="SourceCode", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CreateList(ByVal SiteUrl As String, ByVal ListName As String, ByVal ListDescription As String, ByVal ListTemplateType As SPListTemplateType, ByRef ErrorMessage As String) As Boolean
            ' The enum value is fourth in the request, before ErrorMessage.
            Dim results() As Object = Me.Invoke("CreateList", New Object() {SiteUrl, ListName, ListDescription, ListTemplateType, ErrorMessage})
            ErrorMessage = CType(results(1),String)
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Async start of CreateList, with the same enum serialization.
        ''' </summary>
        Public Function BeginCreateList(ByVal SiteUrl As String, ByVal ListName As String, ByVal ListDescription As String, ByVal ListTemplateType As SPListTemplateType, ByVal ErrorMessage As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("CreateList", New Object() {SiteUrl, ListName, ListDescription, ListTemplateType, ErrorMessage}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Collects the CreateList outcome.
        ''' </summary>
        Public Function EndCreateList(ByVal asyncResult As System.IAsyncResult, ByRef ErrorMessage As String) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ErrorMessage = CType(results(1),String)
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' FieldType is written by name: SPFieldType.Note goes out as Note rather than 3. Required
        ''' is sent as xsd boolean text.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("SourceCode/CreateListField", RequestNamespace:="SourceCode", ResponseNamespace:="SourceCode", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CreateListField(ByVal SiteUrl As String, ByVal ListName As String, ByVal FieldName As String, ByVal FieldType As SPFieldType, ByVal Required As Boolean, ByRef ErrorMessage As String) As Boolean
            ' Six request children; only ErrorMessage comes back.
            Dim results() As Object = Me.Invoke("CreateListField", New Object() {SiteUrl, ListName, FieldName, FieldType, Required, ErrorMessage})
            ErrorMessage = CType(results(1),String)
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Async start of CreateListField.
        ''' </summary>
        Public Function BeginCreateListField(ByVal SiteUrl As String, ByVal ListName As String, ByVal FieldName As String, ByVal FieldType As SPFieldType, ByVal Required As Boolean, ByVal ErrorMessage As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("CreateListField", New Object() {SiteUrl, ListName, FieldName, FieldType, Required, ErrorMessage}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Same two-slot reply as CreateListField.
        ''' </summary>
        Public Function EndCreateListField(ByVal asyncResult As System.IAsyncResult, ByRef ErrorMessage As String) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ErrorMessage = CType(results(1),String)
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' ListItemId is in/out: the caller's value is sent, and slot 1 of the reply replaces it.
        ''' xmlListItems carries the item's values as one string in a format set by the service.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("SourceCode/CreateListItem", RequestNamespace:="SourceCode", ResponseNamespace:="SourceCode", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CreateListItem(ByVal SiteUrl As String, ByVal ListName As String, ByVal xmlListItems As String, ByRef ListItemId As Integer, ByRef ErrorMessage As String) As Boolean
            ' Request order is SiteUrl, ListName, xmlListItems, ListItemId, ErrorMessage.
            Dim results() As Object = Me.Invoke("CreateListItem", New Object() {SiteUrl, ListName, xmlListItems, ListItemId, ErrorMessage})
            ' An Integer cannot hold Nothing, so CType turns a missing reply value into 0.
            ListItemId = CType(results(1),Integer)
            ' ListItemId takes slot 1, so ErrorMessage moves to slot 2.
            ErrorMessage = CType(results(2),String)
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' ListItemId is ByVal here; the new id is read only in EndCreateListItem.
        ''' </summary>
        Public Function BeginCreateListItem(ByVal SiteUrl As String, ByVal ListName As String, ByVal xmlListItems As String, ByVal ListItemId As Integer, ByVal ErrorMessage As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("CreateListItem", New Object() {SiteUrl, ListName, xmlListItems, ListItemId, ErrorMessage}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Fills ListItemId from slot 1 and ErrorMessage from slot 2.
        ''' </summary>
        Public Function EndCreateListItem(ByVal asyncResult As System.IAsyncResult, ByRef ListItemId As Integer, ByRef ErrorMessage As String) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ListItemId = CType(results(1),Integer)
            ErrorMessage = CType(results(2),String)
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' ListItemId is an input only here and comes third, before xmlListItems. Its element is
        ''' named ListItemId.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("SourceCode/UpdateListItem", RequestNamespace:="SourceCode", ResponseNamespace:="SourceCode", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UpdateListItem(ByVal SiteUrl As String, ByVal ListName As String, ByVal ListItemId As Integer, ByVal xmlListItems As String, ByRef ErrorMessage As String) As Boolean
            ' Five request children; the reply carries only the Boolean and ErrorMessage.
            Dim results() As Object = Me.Invoke("UpdateListItem", New Object() {SiteUrl, ListName, ListItemId, xmlListItems, ErrorMessage})
            ErrorMessage = CType(results(1),String)
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Async start of UpdateListItem.
        ''' </summary>
        Public Function BeginUpdateListItem(ByVal SiteUrl As String, ByVal ListName As String, ByVal ListItemId As Integer, ByVal xmlListItems As String, ByVal ErrorMessage As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("UpdateListItem", New Object() {SiteUrl, ListName, ListItemId, xmlListItems, ErrorMessage}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Collects the UpdateListItem outcome.
        ''' </summary>
        Public Function EndUpdateListItem(ByVal asyncResult As System.IAsyncResult, ByRef ErrorMessage As String) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ErrorMessage = CType(results(1),String)
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' The id parameter is spelled ListItemID, with a capital D. Because XML element names are
        ''' case-sensitive, its element differs from the ListItemId used by CreateListItem and
        ''' UpdateListItem.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("SourceCode/DeleteListItem", RequestNamespace:="SourceCode", ResponseNamespace:="SourceCode", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DeleteListItem(ByVal SiteUrl As String, ByVal ListName As String, ByVal ListItemID As Integer, ByRef ErrorMessage As String) As Boolean
            ' Four request children: SiteUrl, ListName, ListItemID, ErrorMessage.
            Dim results() As Object = Me.Invoke("DeleteListItem", New Object() {SiteUrl, ListName, ListItemID, ErrorMessage})
            ErrorMessage = CType(results(1),String)
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Async start of DeleteListItem.
        ''' </summary>
        Public Function BeginDeleteListItem(ByVal SiteUrl As String, ByVal ListName As String, ByVal ListItemID As Integer, ByVal ErrorMessage As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("DeleteListItem", New Object() {SiteUrl, ListName, ListItemID, ErrorMessage}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Returns the Boolean and copies ErrorMessage.
        ''' </summary>
        Public Function EndDeleteListItem(ByVal asyncResult As System.IAsyncResult, ByRef ErrorMessage As String) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ErrorMessage = CType(results(1),String)
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Returns the site's lists as one String, alongside ErrorMessage.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("SourceCode/GetSiteLists", RequestNamespace:="SourceCode", ResponseNamespace:="SourceCode", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetSiteLists(ByVal SiteUrl As String, ByRef ErrorMessage As String) As String
            ' Two request children, SiteUrl then ErrorMessage.
            Dim results() As Object = Me.Invoke("GetSiteLists", New Object() {SiteUrl, ErrorMessage})
            ErrorMessage = CType(results(1),String)
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Async start of GetSiteLists.
        ''' </summary>
        Public Function BeginGetSiteLists(ByVal SiteUrl As String, ByVal ErrorMessage As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetSiteLists", New Object() {SiteUrl, ErrorMessage}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Slot 0 is the list text, slot 1 the ErrorMessage.
        ''' </summary>
        Public Function EndGetSiteLists(ByVal asyncResult As System.IAsyncResult, ByRef ErrorMessage As String) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ErrorMessage = CType(results(1),String)
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Three-argument form; its wire operation is GetListFields, and the four-argument overload
        ''' below maps to a different one.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("SourceCode/GetListFields", RequestNamespace:="SourceCode", ResponseNamespace:="SourceCode", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetListFields(ByVal SiteUrl As String, ByVal ListName As String, ByRef ErrorMessage As String) As String
            ' Invoke with the name GetListFields resolves to this overload, because the other one
            ' is registered under its MessageName.
            Dim results() As Object = Me.Invoke("GetListFields", New Object() {SiteUrl, ListName, ErrorMessage})
            ErrorMessage = CType(results(1),String)
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Async start of the three-argument GetListFields.
        ''' </summary>
        Public Function BeginGetListFields(ByVal SiteUrl As String, ByVal ListName As String, ByVal ErrorMessage As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetListFields", New Object() {SiteUrl, ListName, ErrorMessage}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Finishes only the three-argument form; the IncludeReadOnly variant has its own
        ''' EndGetListFields1.
        ''' </summary>
        Public Function EndGetListFields(ByVal asyncResult As System.IAsyncResult, ByRef ErrorMessage As String) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ErrorMessage = CType(results(1),String)
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Overloads GetListFields for .NET callers but is a separate wire operation. MessageName
        ''' GetListFields1 is the key Invoke and BeginInvoke use to find this method, while
        ''' RequestElementName, ResponseElementName and the return's XmlElement name make the XML
        ''' read GetListFieldsReadOnly, GetListFieldsReadOnlyResponse and
        ''' GetListFieldsReadOnlyResult. The SOAPAction is SourceCode/GetListFieldsReadOnly.
        ''' </summary>
        <System.Web.Services.WebMethodAttribute(MessageName:="GetListFields1"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("SourceCode/GetListFieldsReadOnly", RequestElementName:="GetListFieldsReadOnly", RequestNamespace:="SourceCode", ResponseElementName:="GetListFieldsReadOnlyResponse", ResponseNamespace:="SourceCode", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetListFields(ByVal SiteUrl As String, ByVal ListName As String, ByVal IncludeReadOnly As Boolean, ByRef ErrorMessage As String) As <System.Xml.Serialization.XmlElementAttribute("GetListFieldsReadOnlyResult")> String
            ' The string here is the MessageName, not the .NET method name; passing GetListFields
            ' would select the three-argument overload's metadata instead.
            Dim results() As Object = Me.Invoke("GetListFields1", New Object() {SiteUrl, ListName, IncludeReadOnly, ErrorMessage})
            ' Same slot layout as the other overload, even though the reply element names differ.
            ErrorMessage = CType(results(1),String)
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' The Begin/End pair for this overload carries the suffix 1 because its End method would
        ''' otherwise share the exact signature of EndGetListFields.
        ''' </summary>
        Public Function BeginGetListFields1(ByVal SiteUrl As String, ByVal ListName As String, ByVal IncludeReadOnly As Boolean, ByVal ErrorMessage As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetListFields1", New Object() {SiteUrl, ListName, IncludeReadOnly, ErrorMessage}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Reads the GetListFieldsReadOnly reply; slot 0 comes from the GetListFieldsReadOnlyResult
        ''' element.
        ''' </summary>
        Public Function EndGetListFields1(ByVal asyncResult As System.IAsyncResult, ByRef ErrorMessage As String) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ErrorMessage = CType(results(1),String)
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' The column definition goes as a single FieldAsXml string, unlike CreateListField, which
        ''' takes typed arguments.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("SourceCode/CreateListColumn", RequestNamespace:="SourceCode", ResponseNamespace:="SourceCode", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CreateListColumn(ByVal SiteUrl As String, ByVal DocLibUrl As String, ByVal FieldAsXml As String, ByRef ErrorMessage As String) As Boolean
            ' Four request children, with FieldAsXml sent as escaped text inside its element.
            Dim results() As Object = Me.Invoke("CreateListColumn", New Object() {SiteUrl, DocLibUrl, FieldAsXml, ErrorMessage})
            ErrorMessage = CType(results(1),String)
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Async start of CreateListColumn.
        ''' </summary>
        Public Function BeginCreateListColumn(ByVal SiteUrl As String, ByVal DocLibUrl As String, ByVal FieldAsXml As String, ByVal ErrorMessage As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("CreateListColumn", New Object() {SiteUrl, DocLibUrl, FieldAsXml, ErrorMessage}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Collects the CreateListColumn outcome.
        ''' </summary>
        Public Function EndCreateListColumn(ByVal asyncResult As System.IAsyncResult, ByRef ErrorMessage As String) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ErrorMessage = CType(results(1),String)
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' No ErrorMessage in either direction: the reply carries only slot 0, so the caller learns
        ''' of trouble only from an exception or from the Boolean itself.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("SourceCode/ListExist", RequestNamespace:="SourceCode", ResponseNamespace:="SourceCode", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ListExist(ByVal SiteUrl As String, ByVal ListName As String) As Boolean
            ' Two request children, SiteUrl and ListName.
            Dim results() As Object = Me.Invoke("ListExist", New Object() {SiteUrl, ListName})
            ' A missing result element converts to False here.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Async form with no output parameters besides the result.
        ''' </summary>
        Public Function BeginListExist(ByVal SiteUrl As String, ByVal ListName As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("ListExist", New Object() {SiteUrl, ListName}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Only slot 0 is read, matching ListExist.
        ''' </summary>
        Public Function EndListExist(ByVal asyncResult As System.IAsyncResult) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Returns a String for a library, event type and process name, plus ErrorMessage.
        ''' EventType is passed as free text, not as an enum.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("SourceCode/GetK2EventData", RequestNamespace:="SourceCode", ResponseNamespace:="SourceCode", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetK2EventData(ByVal SiteUrl As String, ByVal DocumentLibrary As String, ByVal EventType As String, ByVal K2ProcessName As String, ByRef ErrorMessage As String) As String
            ' Request order is SiteUrl, DocumentLibrary, EventType, K2ProcessName, ErrorMessage.
            Dim results() As Object = Me.Invoke("GetK2EventData", New Object() {SiteUrl, DocumentLibrary, EventType, K2ProcessName, ErrorMessage})
            ErrorMessage = CType(results(1),String)
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Async start of GetK2EventData.
        ''' </summary>
        Public Function BeginGetK2EventData(ByVal SiteUrl As String, ByVal DocumentLibrary As String, ByVal EventType As String, ByVal K2ProcessName As String, ByVal ErrorMessage As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetK2EventData", New Object() {SiteUrl, DocumentLibrary, EventType, K2ProcessName, ErrorMessage}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Slot 0 is the String result, slot 1 the ErrorMessage.
        ''' </summary>
        Public Function EndGetK2EventData(ByVal asyncResult As System.IAsyncResult, ByRef ErrorMessage As String) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ErrorMessage = CType(results(1),String)
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Takes only SiteUrl besides ErrorMessage and returns a Boolean.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("SourceCode/CreateK2EventList", RequestNamespace:="SourceCode", ResponseNamespace:="SourceCode", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CreateK2EventList(ByVal SiteUrl As String, ByRef ErrorMessage As String) As Boolean
            ' Two request children.
            Dim results() As Object = Me.Invoke("CreateK2EventList", New Object() {SiteUrl, ErrorMessage})
            ErrorMessage = CType(results(1),String)
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Async start of CreateK2EventList.
        ''' </summary>
        Public Function BeginCreateK2EventList(ByVal SiteUrl As String, ByVal ErrorMessage As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("CreateK2EventList", New Object() {SiteUrl, ErrorMessage}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Collects the CreateK2EventList outcome.
        ''' </summary>
        Public Function EndCreateK2EventList(ByVal asyncResult As System.IAsyncResult, ByRef ErrorMessage As String) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ErrorMessage = CType(results(1),String)
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Downloads one stored version of a file: VersionId is an Integer input, and the bytes
        ''' come back through ByRef oByte as in GetDocumentFromUrl, also keyed by SiteName.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("SourceCode/GetDocVersionFromVersionId", RequestNamespace:="SourceCode", ResponseNamespace:="SourceCode", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetDocVersionFromVersionId(ByVal SiteName As String, ByVal FileUrl As String, ByVal VersionId As Integer, <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByRef oByte() As Byte, ByRef ErrorMessage As String) As Boolean
            ' Request order is SiteName, FileUrl, VersionId, oByte, ErrorMessage.
            Dim results() As Object = Me.Invoke("GetDocVersionFromVersionId", New Object() {SiteName, FileUrl, VersionId, oByte, ErrorMessage})
            ' The decoded version content replaces the caller's array.
            oByte = CType(results(1),Byte())
            ' ErrorMessage sits at slot 2, after the byte array.
            ErrorMessage = CType(results(2),String)
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Async start; the version bytes arrive through EndGetDocVersionFromVersionId.
        ''' </summary>
        Public Function BeginGetDocVersionFromVersionId(ByVal SiteName As String, ByVal FileUrl As String, ByVal VersionId As Integer, ByVal oByte() As Byte, ByVal ErrorMessage As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetDocVersionFromVersionId", New Object() {SiteName, FileUrl, VersionId, oByte, ErrorMessage}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Same three-slot layout as GetDocVersionFromVersionId.
        ''' </summary>
        Public Function EndGetDocVersionFromVersionId(ByVal asyncResult As System.IAsyncResult, ByRef oByte() As Byte, ByRef ErrorMessage As String) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            oByte = CType(results(1),Byte())
            ErrorMessage = CType(results(2),String)
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Takes nine arguments, including two adjacent Booleans, bUniquePermissions then
        ''' bConvertIfThere, whose order matters because swapping them still compiles. Result and
        ''' ErrorMessage are both in/out.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("SourceCode/CreateWorkSpace", RequestNamespace:="SourceCode", ResponseNamespace:="SourceCode", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CreateWorkSpace(ByVal SiteUrl As String, ByVal WSUrl As String, ByVal WSTitle As String, ByVal WSDescription As String, ByVal WebTemplate As String, ByVal bUniquePermissions As Boolean, ByVal bConvertIfThere As Boolean, ByRef Result As String, ByRef ErrorMessage As String) As Boolean
            ' Nine request children in declared order, with Result and ErrorMessage last.
            Dim results() As Object = Me.Invoke("CreateWorkSpace", New Object() {SiteUrl, WSUrl, WSTitle, WSDescription, WebTemplate, bUniquePermissions, bConvertIfThere, Result, ErrorMessage})
            ' Result comes from slot 1 as a String set by the service.
            Result = CType(results(1),String)
            ' ErrorMessage follows Result, so it is slot 2.
            ErrorMessage = CType(results(2),String)
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Result and ErrorMessage are ByVal here and are read back only in EndCreateWorkSpace.
        ''' </summary>
        Public Function BeginCreateWorkSpace(ByVal SiteUrl As String, ByVal WSUrl As String, ByVal WSTitle As String, ByVal WSDescription As String, ByVal WebTemplate As String, ByVal bUniquePermissions As Boolean, ByVal bConvertIfThere As Boolean, ByVal Result As String, ByVal ErrorMessage As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("CreateWorkSpace", New Object() {SiteUrl, WSUrl, WSTitle, WSDescription, WebTemplate, bUniquePermissions, bConvertIfThere, Result, ErrorMessage}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Fills Result from slot 1 and ErrorMessage from slot 2.
        ''' </summary>
        Public Function EndCreateWorkSpace(ByVal asyncResult As System.IAsyncResult, ByRef Result As String, ByRef ErrorMessage As String) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Result = CType(results(1),String)
            ErrorMessage = CType(results(2),String)
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' First argument is WorkSpaceUrl, and that is also its element name.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("SourceCode/SetWsTemplate", RequestNamespace:="SourceCode", ResponseNamespace:="SourceCode", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SetWsTemplate(ByVal WorkSpaceUrl As String, ByVal TemplateName As String, ByRef ErrorMessage As String) As Boolean
            ' Three request children.
            Dim results() As Object = Me.Invoke("SetWsTemplate", New Object() {WorkSpaceUrl, TemplateName, ErrorMessage})
            ErrorMessage = CType(results(1),String)
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Async start of SetWsTemplate.
        ''' </summary>
        Public Function BeginSetWsTemplate(ByVal WorkSpaceUrl As String, ByVal TemplateName As String, ByVal ErrorMessage As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("SetWsTemplate", New Object() {WorkSpaceUrl, TemplateName, ErrorMessage}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Collects the SetWsTemplate outcome.
        ''' </summary>
        Public Function EndSetWsTemplate(ByVal asyncResult As System.IAsyncResult, ByRef ErrorMessage As String) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ErrorMessage = CType(results(1),String)
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' The second parameter keeps the spelling WorkSpaceRelitiveURL. That exact text is its
        ''' element name, so correcting it here alone would stop the service from reading the value.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("SourceCode/DeleteWorkSpace", RequestNamespace:="SourceCode", ResponseNamespace:="SourceCode", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DeleteWorkSpace(ByVal SiteUrl As String, ByVal WorkSpaceRelitiveURL As String, ByRef ErrorMessage As String) As Boolean
            ' Request order is SiteUrl, WorkSpaceRelitiveURL, ErrorMessage.
            Dim results() As Object = Me.Invoke("DeleteWorkSpace", New Object() {SiteUrl, WorkSpaceRelitiveURL, ErrorMessage})
            ErrorMessage = CType(results(1),String)
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Async start of DeleteWorkSpace.
        ''' </summary>
        Public Function BeginDeleteWorkSpace(ByVal SiteUrl As String, ByVal WorkSpaceRelitiveURL As String, ByVal ErrorMessage As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("DeleteWorkSpace", New Object() {SiteUrl, WorkSpaceRelitiveURL, ErrorMessage}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Collects the DeleteWorkSpace outcome.
        ''' </summary>
        Public Function EndDeleteWorkSpace(ByVal asyncResult As System.IAsyncResult, ByRef ErrorMessage As String) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ErrorMessage = CType(results(1),String)
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Resolves a login name to an Integer id through ByRef UserId, with the Boolean result
        ''' beside it.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("SourceCode/GetUserId", RequestNamespace:="SourceCode", ResponseNamespace:="SourceCode", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetUserId(ByVal SiteUrl As String, ByVal UserLoginName As String, ByRef UserId As Integer, ByRef ErrorMessage As String) As Boolean
            ' UserId is sent with the caller's current value, then replaced from the reply.
            Dim results() As Object = Me.Invoke("GetUserId", New Object() {SiteUrl, UserLoginName, UserId, ErrorMessage})
            ' A missing value becomes 0 through CType, so check the Boolean result before trusting
            ' UserId.
            UserId = CType(results(1),Integer)
            ' UserId takes slot 1, so ErrorMessage is slot 2.
            ErrorMessage = CType(results(2),String)
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' UserId is ByVal here; the resolved id is read in EndGetUserId.
        ''' </summary>
        Public Function BeginGetUserId(ByVal SiteUrl As String, ByVal UserLoginName As String, ByVal UserId As Integer, ByVal ErrorMessage As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetUserId", New Object() {SiteUrl, UserLoginName, UserId, ErrorMessage}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Fills UserId and ErrorMessage from slots 1 and 2.
        ''' </summary>
        Public Function EndGetUserId(ByVal asyncResult As System.IAsyncResult, ByRef UserId As Integer, ByRef ErrorMessage As String) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            UserId = CType(results(1),Integer)
            ErrorMessage = CType(results(2),String)
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Same reply shape as GetUserId but takes no site argument; the request has only
        ''' UserLoginName, UserId and ErrorMessage.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("SourceCode/GetUserIdFromRootWeb", RequestNamespace:="SourceCode", ResponseNamespace:="SourceCode", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetUserIdFromRootWeb(ByVal UserLoginName As String, ByRef UserId As Integer, ByRef ErrorMessage As String) As Boolean
            ' Three request children.
            Dim results() As Object = Me.Invoke("GetUserIdFromRootWeb", New Object() {UserLoginName, UserId, ErrorMessage})
            ' As in GetUserId, 0 here may mean no id came back.
            UserId = CType(results(1),Integer)
            ErrorMessage = CType(results(2),String)
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Async start of GetUserIdFromRootWeb.
        ''' </summary>
        Public Function BeginGetUserIdFromRootWeb(ByVal UserLoginName As String, ByVal UserId As Integer, ByVal ErrorMessage As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetUserIdFromRootWeb", New Object() {UserLoginName, UserId, ErrorMessage}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Same slot layout as GetUserIdFromRootWeb.
        ''' </summary>
        Public Function EndGetUserIdFromRootWeb(ByVal asyncResult As System.IAsyncResult, ByRef UserId As Integer, ByRef ErrorMessage As String) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            UserId = CType(results(1),Integer)
            ErrorMessage = CType(results(2),String)
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Returns the folder tree as one String with ErrorMessage.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("SourceCode/GetSiteFolderTree", RequestNamespace:="SourceCode", ResponseNamespace:="SourceCode", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetSiteFolderTree(ByVal SiteUrl As String, ByRef ErrorMessage As String) As String
            ' Two request children, SiteUrl then ErrorMessage.
            Dim results() As Object = Me.Invoke("GetSiteFolderTree", New Object() {SiteUrl, ErrorMessage})
            ErrorMessage = CType(results(1),String)
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Async start of GetSiteFolderTree.
        ''' </summary>
        Public Function BeginGetSiteFolderTree(ByVal SiteUrl As String, ByVal ErrorMessage As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetSiteFolderTree", New Object() {SiteUrl, ErrorMessage}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Slot 0 is the tree text, slot 1 the ErrorMessage.
        ''' </summary>
        Public Function EndGetSiteFolderTree(ByVal asyncResult As System.IAsyncResult, ByRef ErrorMessage As String) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ErrorMessage = CType(results(1),String)
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Array-returning like GetDocumentLibraries, but here ErrorMessage is ByRef and read back,
        ''' so the service's message does reach the caller.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("SourceCode/GetFolderFiles", RequestNamespace:="SourceCode", ResponseNamespace:="SourceCode", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetFolderFiles(ByVal serverUrl As String, ByVal site As String, ByVal FolderUrl As String, ByRef ErrorMessage As String) As String()
            ' Request order is serverUrl, site, FolderUrl, ErrorMessage.
            Dim results() As Object = Me.Invoke("GetFolderFiles", New Object() {serverUrl, site, FolderUrl, ErrorMessage})
            ' ErrorMessage from slot 1.
            ErrorMessage = CType(results(1),String)
            ' The file list is cast to a String array; a Nothing slot stays Nothing.
            Return CType(results(0),String())
        End Function
        
        ''' <summary>
        ''' Async start of GetFolderFiles.
        ''' </summary>
        Public Function BeginGetFolderFiles(ByVal serverUrl As String, ByVal site As String, ByVal FolderUrl As String, ByVal ErrorMessage As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetFolderFiles", New Object() {serverUrl, site, FolderUrl, ErrorMessage}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Returns the array and fills ErrorMessage, as the blocking form does.
        ''' </summary>
        Public Function EndGetFolderFiles(ByVal asyncResult As System.IAsyncResult, ByRef ErrorMessage As String) As String()
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ErrorMessage = CType(results(1),String)
            Return CType(results(0),String())
        End Function
        
        ''' <summary>
        ''' Three-argument form; its wire operation is GetDocumentLibraryDetails, separate from the
        ''' IncludeReadOnly overload below.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("SourceCode/GetDocumentLibraryDetails", RequestNamespace:="SourceCode", ResponseNamespace:="SourceCode", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetDocumentLibraryDetails(ByVal SiteUrl As String, ByVal DocLibUrl As String, ByRef ErrorMessage As String) As String
            ' Invoke with this name resolves to this overload; the other is registered as
            ' GetDocumentLibraryDetails1.
            Dim results() As Object = Me.Invoke("GetDocumentLibraryDetails", New Object() {SiteUrl, DocLibUrl, ErrorMessage})
            ErrorMessage = CType(results(1),String)
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Async start of the three-argument form.
        ''' </summary>
        Public Function BeginGetDocumentLibraryDetails(ByVal SiteUrl As String, ByVal DocLibUrl As String, ByVal ErrorMessage As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetDocumentLibraryDetails", New Object() {SiteUrl, DocLibUrl, ErrorMessage}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Finishes only the three-argument form.
        ''' </summary>
        Public Function EndGetDocumentLibraryDetails(ByVal asyncResult As System.IAsyncResult, ByRef ErrorMessage As String) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ErrorMessage = CType(results(1),String)
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Attributes are listed in the reverse order of the GetListFields overload, which makes no
        ''' difference. MessageName GetDocumentLibraryDetails1 keys the lookup, while the XML uses
        ''' GetDocumentLibraryDetailsReadOnly, its Response element and the ReadOnlyResult return
        ''' element.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("SourceCode/GetDocumentLibraryDetailsReadOnly", RequestElementName:="GetDocumentLibraryDetailsReadOnly", RequestNamespace:="SourceCode", ResponseElementName:="GetDocumentLibraryDetailsReadOnlyResponse", ResponseNamespace:="SourceCode", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.WebMethodAttribute(MessageName:="GetDocumentLibraryDetails1")>  _
        Public Function GetDocumentLibraryDetails(ByVal SiteUrl As String, ByVal DocLibUrl As String, ByVal IncludeReadOnly As Boolean, ByRef ErrorMessage As String) As <System.Xml.Serialization.XmlElementAttribute("GetDocumentLibraryDetailsReadOnlyResult")> String
            ' Must pass the MessageName so Invoke picks this four-argument method's metadata.
            Dim results() As Object = Me.Invoke("GetDocumentLibraryDetails1", New Object() {SiteUrl, DocLibUrl, IncludeReadOnly, ErrorMessage})
            ' Same slot layout as the three-argument overload.
            ErrorMessage = CType(results(1),String)
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Carries the suffix 1 because its End counterpart would otherwise duplicate
        ''' EndGetDocumentLibraryDetails's signature.
        ''' </summary>
        Public Function BeginGetDocumentLibraryDetails1(ByVal SiteUrl As String, ByVal DocLibUrl As String, ByVal IncludeReadOnly As Boolean, ByVal ErrorMessage As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetDocumentLibraryDetails1", New Object() {SiteUrl, DocLibUrl, IncludeReadOnly, ErrorMessage}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Reads the GetDocumentLibraryDetailsReadOnly reply.
        ''' </summary>
        Public Function EndGetDocumentLibraryDetails1(ByVal asyncResult As System.IAsyncResult, ByRef ErrorMessage As String) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ErrorMessage = CType(results(1),String)
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Sends an assembly name, a class name and an EventData string for a library; all are
        ''' plain strings passed through unchanged.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("SourceCode/SetEventHandlerProperties", RequestNamespace:="SourceCode", ResponseNamespace:="SourceCode", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SetEventHandlerProperties(ByVal SiteUrl As String, ByVal DocLibUrl As String, ByVal EventAssemblyName As String, ByVal EventClassName As String, ByVal EventData As String, ByRef ErrorMessage As String) As Boolean
            ' Six request children, with ErrorMessage last.
            Dim results() As Object = Me.Invoke("SetEventHandlerProperties", New Object() {SiteUrl, DocLibUrl, EventAssemblyName, EventClassName, EventData, ErrorMessage})
            ErrorMessage = CType(results(1),String)
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Async start of SetEventHandlerProperties.
        ''' </summary>
        Public Function BeginSetEventHandlerProperties(ByVal SiteUrl As String, ByVal DocLibUrl As String, ByVal EventAssemblyName As String, ByVal EventClassName As String, ByVal EventData As String, ByVal ErrorMessage As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("SetEventHandlerProperties", New Object() {SiteUrl, DocLibUrl, EventAssemblyName, EventClassName, EventData, ErrorMessage}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Collects the SetEventHandlerProperties outcome.
        ''' </summary>
        Public Function EndSetEventHandlerProperties(ByVal asyncResult As System.IAsyncResult, ByRef ErrorMessage As String) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ErrorMessage = CType(results(1),String)
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Returns the available templates as one String with ErrorMessage.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("SourceCode/GetSiteTemplates", RequestNamespace:="SourceCode", ResponseNamespace:="SourceCode", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetSiteTemplates(ByVal SiteUrl As String, ByRef ErrorMessage As String) As String
            ' Two request children.
            Dim results() As Object = Me.Invoke("GetSiteTemplates", New Object() {SiteUrl, ErrorMessage})
            ErrorMessage = CType(results(1),String)
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Async start of GetSiteTemplates.
        ''' </summary>
        Public Function BeginGetSiteTemplates(ByVal SiteUrl As String, ByVal ErrorMessage As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetSiteTemplates", New Object() {SiteUrl, ErrorMessage}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Slot 0 is the template text, slot 1 the ErrorMessage.
        ''' </summary>
        Public Function EndGetSiteTemplates(ByVal asyncResult As System.IAsyncResult, ByRef ErrorMessage As String) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ErrorMessage = CType(results(1),String)
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Status is free text, and Comment is capitalised here, so its element name differs from
        ''' CheckInDocument's comment.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("SourceCode/SetDocumentStatus", RequestNamespace:="SourceCode", ResponseNamespace:="SourceCode", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SetDocumentStatus(ByVal SiteUrl As String, ByVal FileUrl As String, ByVal Status As String, ByVal Comment As String, ByRef ErrorMessage As String) As Boolean
            ' Request order is SiteUrl, FileUrl, Status, Comment, ErrorMessage.
            Dim results() As Object = Me.Invoke("SetDocumentStatus", New Object() {SiteUrl, FileUrl, Status, Comment, ErrorMessage})
            ErrorMessage = CType(results(1),String)
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Async start of SetDocumentStatus.
        ''' </summary>
        Public Function BeginSetDocumentStatus(ByVal SiteUrl As String, ByVal FileUrl As String, ByVal Status As String, ByVal Comment As String, ByVal ErrorMessage As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("SetDocumentStatus", New Object() {SiteUrl, FileUrl, Status, Comment, ErrorMessage}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Collects the SetDocumentStatus outcome.
        ''' </summary>
        Public Function EndSetDocumentStatus(ByVal asyncResult As System.IAsyncResult, ByRef ErrorMessage As String) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ErrorMessage = CType(results(1),String)
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Takes no location argument at all; the request holds only ErrorMessage, so the answer
        ''' depends solely on the endpoint in Url.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("SourceCode/GetPortalSites", RequestNamespace:="SourceCode", ResponseNamespace:="SourceCode", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetPortalSites(ByRef ErrorMessage As String) As String
            ' A one-element array, because ErrorMessage is the only parameter.
            Dim results() As Object = Me.Invoke("GetPortalSites", New Object() {ErrorMessage})
            ErrorMessage = CType(results(1),String)
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Async start of GetPortalSites.
        ''' </summary>
        Public Function BeginGetPortalSites(ByVal ErrorMessage As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetPortalSites", New Object() {ErrorMessage}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Slot 0 is the String result, slot 1 the ErrorMessage.
        ''' </summary>
        Public Function EndGetPortalSites(ByVal asyncResult As System.IAsyncResult, ByRef ErrorMessage As String) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ErrorMessage = CType(results(1),String)
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Single input, single String output, and no ErrorMessage.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("SourceCode/GetSubSites", RequestNamespace:="SourceCode", ResponseNamespace:="SourceCode", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetSubSites(ByVal SiteUrl As String) As String
            ' One request child, SiteUrl.
            Dim results() As Object = Me.Invoke("GetSubSites", New Object() {SiteUrl})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Async start of GetSubSites.
        ''' </summary>
        Public Function BeginGetSubSites(ByVal SiteUrl As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetSubSites", New Object() {SiteUrl}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Only slot 0 exists in this reply.
        ''' </summary>
        Public Function EndGetSubSites(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Returns a String for the given site; the caller's identity comes from the request's
        ''' credentials, not from any argument.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("SourceCode/WhoAmI", RequestNamespace:="SourceCode", ResponseNamespace:="SourceCode", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function WhoAmI(ByVal SiteUrl As String) As String
            ' One request child, SiteUrl.
            Dim results() As Object = Me.Invoke("WhoAmI", New Object() {SiteUrl})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Async start of WhoAmI.
        ''' </summary>
        Public Function BeginWhoAmI(ByVal SiteUrl As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("WhoAmI", New Object() {SiteUrl}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Only slot 0 is read.
        ''' </summary>
        Public Function EndWhoAmI(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Boolean test on a URL with no ErrorMessage; a missing result converts to False.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("SourceCode/IsSite", RequestNamespace:="SourceCode", ResponseNamespace:="SourceCode", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function IsSite(ByVal Url As String) As Boolean
            ' One request child, named Url.
            Dim results() As Object = Me.Invoke("IsSite", New Object() {Url})
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Async start of IsSite.
        ''' </summary>
        Public Function BeginIsSite(ByVal Url As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("IsSite", New Object() {Url}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Reads the Boolean from slot 0.
        ''' </summary>
        Public Function EndIsSite(ByVal asyncResult As System.IAsyncResult) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Maps a URL to a String result with no error channel except exceptions.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("SourceCode/ResolveSiteFromFolderUrl", RequestNamespace:="SourceCode", ResponseNamespace:="SourceCode", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ResolveSiteFromFolderUrl(ByVal Url As String) As String
            ' One request child, named Url.
            Dim results() As Object = Me.Invoke("ResolveSiteFromFolderUrl", New Object() {Url})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Async start of ResolveSiteFromFolderUrl.
        ''' </summary>
        Public Function BeginResolveSiteFromFolderUrl(ByVal Url As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("ResolveSiteFromFolderUrl", New Object() {Url}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Slot 0 is the resolved String; Nothing passes through unchanged.
        ''' </summary>
        Public Function EndResolveSiteFromFolderUrl(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
    End Class
    
    ''' <remarks/>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="SourceCode")>  _
    Public Enum SPListTemplateType
        ''' <summary>
        ''' XmlSerializer writes these members by name, so renaming one changes the text the service
        ''' receives. The underlying integers run from 0 here to 10 at PictureLibrary by position,
        ''' and a default-initialised variable holds InvalidType.
        ''' </summary>
        InvalidType
        GenericList
        ''' <summary>
        ''' Underlying value 2, but sent on the wire as the text DocumentLibrary.
        ''' </summary>
        DocumentLibrary
        Survey
        Links
        Announcements
        Contacts
        Events
        Tasks
        DiscussionBoard
        ''' <summary>
        ''' Last member, value 10; adding members after it keeps the earlier values unchanged.
        ''' </summary>
        PictureLibrary
    End Enum
    
    ''' <remarks/>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="SourceCode")>  _
    Public Enum SPFieldType
        ''' <summary>
        ''' Serialized by member name, like SPListTemplateType. Positions give Invalid 0 through
        ''' [Error] 24, and an unset SPFieldType holds Invalid.
        ''' </summary>
        Invalid
        ''' <summary>
        ''' Bracketed because Integer is a VB keyword; the brackets are not part of the name, so it
        ''' serializes as Integer with value 1.
        ''' </summary>
        [Integer]
        Text
        Note
        DateTime
        Counter
        Choice
        Lookup
        ''' <summary>
        ''' Bracketed as a keyword; value 8, sent as Boolean.
        ''' </summary>
        [Boolean]
        Number
        Currency
        ''' <summary>
        ''' Value 11; the name is all capitals, and that exact text is what goes into the request.
        ''' </summary>
        URL
        Computed
        Threading
        Guid
        MultiChoice
        GridChoice
        Calculated
        File
        Attachments
        User
        Recurrence
        CrossProjectLink
        ModStat
        ''' <summary>
        ''' Bracketed because Error is a VB keyword; value 24, sent as Error.
        ''' </summary>
        [Error]
    End Enum
    
End Namespace
