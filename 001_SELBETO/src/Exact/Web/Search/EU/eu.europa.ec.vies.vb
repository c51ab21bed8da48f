' Calls a remote SOAP service that checks VAT numbers through two operations, a plain check and an
' approximate check that also compares trader details, each offered as a blocking call, a
' Begin/End pair and an event-based Async method. Every style sends inputs as an object array in a
' fixed order and gets back an object array whose index 0 is the request date and whose later
' indices map, in order, to the ByRef outputs or to the completed-event properties. Async
' completion goes through a cached SendOrPostCallback to a private handler that raises the public
' event. Each End method needs the IAsyncResult from its own Begin method.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization


Namespace Exact.Web.Search.EU
    
    ''' <summary>
    ''' The binding name and namespace tell SoapHttpClientProtocol which service binding the methods
    ''' below belong to, so they must match the service description or requests will not be
    ''' recognised.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="checkVatBinding", [Namespace]:="urn:ec.europa.eu:taxud:vies:services:checkVat")>  _
    Public Class checkVatService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Created on the first checkVatAsync call and reused by every later call on this instance,
        ''' so one delegate serves all pending checkVat operations.
        ''' </summary>
        Private checkVatOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Same lazy, per-instance caching as checkVatOperationCompleted, but for
        ''' checkVatApproxAsync.
        ''' </summary>
        Private checkVatApproxOperationCompleted As System.Threading.SendOrPostCallback
        
        '''<remarks/>
        Public Sub New()
            ' The base constructor sets up the HTTP client state before Url is assigned.
            MyBase.New
            ' This is only the default endpoint; callers may set Url to another address before any
            ' call, and every call style here uses whatever Url holds at that moment.
            Me.Url = "http://ec.europa.eu/taxation_customs/vies/services/checkVatService"
        End Sub
        
        '''<remarks/>
        Public Event checkVatCompleted As checkVatCompletedEventHandler
        
        '''<remarks/>
        Public Event checkVatApproxCompleted As checkVatApproxCompletedEventHandler
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", RequestNamespace:="urn:ec.europa.eu:taxud:vies:services:checkVat:types", ResponseNamespace:="urn:ec.europa.eu:taxud:vies:services:checkVat:types", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function checkVat(ByRef countryCode As String, ByRef vatNumber As String, ByRef valid As Boolean, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByRef name As String, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByRef address As String) As <System.Xml.Serialization.XmlElementAttribute("requestDate", DataType:="date")> Date
            ' Invoke sends only the two inputs as a wrapped literal request and blocks until the
            ' reply is parsed; a SOAP fault or transport failure surfaces as an exception, leaving
            ' all ByRef arguments unchanged.
            Dim results() As Object = Me.Invoke("checkVat", New Object() {countryCode, vatNumber})
            ' The caller's countryCode and vatNumber are overwritten with the values echoed by the
            ' service, so passing a variable means it may come back changed.
            countryCode = CType(results(1),String)
            vatNumber = CType(results(2),String)
            valid = CType(results(3),Boolean)
            ' name and address are declared nullable, so a nil element in the reply arrives here
            ' as Nothing rather than an empty string.
            name = CType(results(4),String)
            address = CType(results(5),String)
            ' Index 0 holds the request date; its "date" data type carries no time of day, so the
            ' time part of the returned Date is midnight.
            Return CType(results(0),Date)
        End Function
        
        '''<remarks/>
        Public Function BegincheckVat(ByVal countryCode As String, ByVal vatNumber As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Starts the same two-element request without blocking; callback, if given, runs when
            ' the reply arrives, and asyncState comes back on the IAsyncResult.
            Return Me.BeginInvoke("checkVat", New Object() {countryCode, vatNumber}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndcheckVat(ByVal asyncResult As System.IAsyncResult, ByRef countryCode As String, ByRef vatNumber As String, ByRef valid As Boolean, ByRef name As String, ByRef address As String) As Date
            ' EndInvoke waits if the call has not finished and rethrows any fault from the
            ' request, so the index mapping below is reached only on success.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            countryCode = CType(results(1),String)
            vatNumber = CType(results(2),String)
            valid = CType(results(3),Boolean)
            name = CType(results(4),String)
            address = CType(results(5),String)
            ' Indices match checkVat exactly: 0 date, 1 countryCode, 2 vatNumber, 3 valid, 4 name,
            ' 5 address.
            Return CType(results(0),Date)
        End Function
        
        '''<remarks/>
        Public Overloads Sub checkVatAsync(ByVal countryCode As String, ByVal vatNumber As String)
            ' Passing Nothing as userState means this call cannot be told apart from other
            ' stateless calls when cancelling or when reading UserState in the handler.
            Me.checkVatAsync(countryCode, vatNumber, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub checkVatAsync(ByVal countryCode As String, ByVal vatNumber As String, ByVal userState As Object)
            ' The delegate is built once so repeated Async calls do not allocate a new callback
            ' each time.
            If (Me.checkVatOperationCompleted Is Nothing) Then
                Me.checkVatOperationCompleted = AddressOf Me.OncheckVatOperationCompleted
            End If
            ' InvokeAsync returns at once; on completion the base class posts
            ' OncheckVatOperationCompleted through the synchronization context captured here, so
            ' on a UI thread the event is raised on that thread.
            Me.InvokeAsync("checkVat", New Object() {countryCode, vatNumber}, Me.checkVatOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Receives the InvokeCompletedEventArgs built by the base class for one finished
        ''' checkVatAsync call and turns it into the typed event.
        ''' </summary>
        Private Sub OncheckVatOperationCompleted(ByVal arg As Object)
            ' checkVatCompletedEvent is the backing field Visual Basic creates for the
            ' checkVatCompleted event; when no handler is attached the result is dropped without
            ' building event args.
            If (Not (Me.checkVatCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Error and Cancelled are passed along with Results so that reading any property
                ' of the new args rethrows a failure instead of returning stale values.
                RaiseEvent checkVatCompleted(Me, New checkVatCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", RequestNamespace:="urn:ec.europa.eu:taxud:vies:services:checkVat:types", ResponseNamespace:="urn:ec.europa.eu:taxud:vies:services:checkVat:types", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function checkVatApprox(ByRef countryCode As String, ByRef vatNumber As String, ByRef traderName As String, ByRef traderCompanyType As String, ByRef traderStreet As String, ByRef traderPostcode As String, ByRef traderCity As String, ByVal requesterCountryCode As String, _
                    ByVal requesterVatNumber As String, ByRef valid As Boolean, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByRef traderAddress As String, ByRef traderNameMatch As matchCode, <System.Xml.Serialization.XmlIgnoreAttribute()> ByRef traderNameMatchSpecified As Boolean, ByRef traderCompanyTypeMatch As matchCode, <System.Xml.Serialization.XmlIgnoreAttribute()> ByRef traderCompanyTypeMatchSpecified As Boolean, ByRef traderStreetMatch As matchCode, _
                    <System.Xml.Serialization.XmlIgnoreAttribute()> ByRef traderStreetMatchSpecified As Boolean, ByRef traderPostcodeMatch As matchCode, <System.Xml.Serialization.XmlIgnoreAttribute()> ByRef traderPostcodeMatchSpecified As Boolean, ByRef traderCityMatch As matchCode, <System.Xml.Serialization.XmlIgnoreAttribute()> ByRef traderCityMatchSpecified As Boolean, ByRef requestIdentifier As String) As <System.Xml.Serialization.XmlElementAttribute("requestDate", DataType:="date")> Date
            ' Nine inputs go out in this order; the two requester values are ByVal and are not in
            ' the reply, so the 21-element result holds the request date, seven echoed inputs and
            ' the rest of the outputs.
            Dim results() As Object = Me.Invoke("checkVatApprox", New Object() {countryCode, vatNumber, traderName, traderCompanyType, traderStreet, traderPostcode, traderCity, requesterCountryCode, requesterVatNumber})
            countryCode = CType(results(1),String)
            vatNumber = CType(results(2),String)
            traderName = CType(results(3),String)
            traderCompanyType = CType(results(4),String)
            traderStreet = CType(results(5),String)
            traderPostcode = CType(results(6),String)
            traderCity = CType(results(7),String)
            ' After the seven echoed trader inputs at indices 1 to 7, index 8 is the validity flag
            ' and index 9 the nullable trader address.
            valid = CType(results(8),Boolean)
            traderAddress = CType(results(9),String)
            ' Indices 10 to 19 are five pairs, each a match value followed by its Specified flag,
            ' in the order name, company type, street, postcode, city.
            traderNameMatch = CType(results(10),matchCode)
            ' With XmlIgnore on the flag, the XmlSerializer convention treats it as presence of
            ' the preceding match element; when it is False, traderNameMatch is just the default
            ' enum value and says nothing about the reply.
            traderNameMatchSpecified = CType(results(11),Boolean)
            traderCompanyTypeMatch = CType(results(12),matchCode)
            traderCompanyTypeMatchSpecified = CType(results(13),Boolean)
            traderStreetMatch = CType(results(14),matchCode)
            traderStreetMatchSpecified = CType(results(15),Boolean)
            traderPostcodeMatch = CType(results(16),matchCode)
            traderPostcodeMatchSpecified = CType(results(17),Boolean)
            traderCityMatch = CType(results(18),matchCode)
            traderCityMatchSpecified = CType(results(19),Boolean)
            ' Index 20, the last element, is the request identifier returned by the service.
            requestIdentifier = CType(results(20),String)
            ' As in checkVat, index 0 is a date without a time of day.
            Return CType(results(0),Date)
        End Function
        
        '''<remarks/>
        Public Function BegincheckVatApprox(ByVal countryCode As String, ByVal vatNumber As String, ByVal traderName As String, ByVal traderCompanyType As String, ByVal traderStreet As String, ByVal traderPostcode As String, ByVal traderCity As String, ByVal requesterCountryCode As String, ByVal requesterVatNumber As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Sends the same nine-element array as checkVatApprox without blocking; the returned
            ' IAsyncResult must be passed to EndcheckVatApprox.
            Return Me.BeginInvoke("checkVatApprox", New Object() {countryCode, vatNumber, traderName, traderCompanyType, traderStreet, traderPostcode, traderCity, requesterCountryCode, requesterVatNumber}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndcheckVatApprox(ByVal asyncResult As System.IAsyncResult, ByRef countryCode As String, ByRef vatNumber As String, ByRef traderName As String, ByRef traderCompanyType As String, ByRef traderStreet As String, ByRef traderPostcode As String, ByRef traderCity As String, ByRef valid As Boolean, ByRef traderAddress As String, ByRef traderNameMatch As matchCode, ByRef traderNameMatchSpecified As Boolean, ByRef traderCompanyTypeMatch As matchCode, ByRef traderCompanyTypeMatchSpecified As Boolean, ByRef traderStreetMatch As matchCode, ByRef traderStreetMatchSpecified As Boolean, _
                    ByRef traderPostcodeMatch As matchCode, ByRef traderPostcodeMatchSpecified As Boolean, ByRef traderCityMatch As matchCode, ByRef traderCityMatchSpecified As Boolean, ByRef requestIdentifier As String) As Date
            ' The signature omits the requester values because the reply does not carry them; the
            ' indices below are the same as in checkVatApprox.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            countryCode = CType(results(1),String)
            vatNumber = CType(results(2),String)
            traderName = CType(results(3),String)
            traderCompanyType = CType(results(4),String)
            traderStreet = CType(results(5),String)
            traderPostcode = CType(results(6),String)
            traderCity = CType(results(7),String)
            valid = CType(results(8),Boolean)
            traderAddress = CType(results(9),String)
            traderNameMatch = CType(results(10),matchCode)
            ' Read each Specified flag before trusting its match value, for the same reason as in
            ' checkVatApprox.
            traderNameMatchSpecified = CType(results(11),Boolean)
            traderCompanyTypeMatch = CType(results(12),matchCode)
            traderCompanyTypeMatchSpecified = CType(results(13),Boolean)
            traderStreetMatch = CType(results(14),matchCode)
            traderStreetMatchSpecified = CType(results(15),Boolean)
            traderPostcodeMatch = CType(results(16),matchCode)
            traderPostcodeMatchSpecified = CType(results(17),Boolean)
            traderCityMatch = CType(results(18),matchCode)
            traderCityMatchSpecified = CType(results(19),Boolean)
            requestIdentifier = CType(results(20),String)
            Return CType(results(0),Date)
        End Function
        
        '''<remarks/>
        Public Overloads Sub checkVatApproxAsync(ByVal countryCode As String, ByVal vatNumber As String, ByVal traderName As String, ByVal traderCompanyType As String, ByVal traderStreet As String, ByVal traderPostcode As String, ByVal traderCity As String, ByVal requesterCountryCode As String, ByVal requesterVatNumber As String)
            ' Forwards with a Nothing userState, so the call cannot be singled out for
            ' CancelAsync.
            Me.checkVatApproxAsync(countryCode, vatNumber, traderName, traderCompanyType, traderStreet, traderPostcode, traderCity, requesterCountryCode, requesterVatNumber, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub checkVatApproxAsync(ByVal countryCode As String, ByVal vatNumber As String, ByVal traderName As String, ByVal traderCompanyType As String, ByVal traderStreet As String, ByVal traderPostcode As String, ByVal traderCity As String, ByVal requesterCountryCode As String, ByVal requesterVatNumber As String, ByVal userState As Object)
            ' Lazy, once-per-instance delegate creation, as for checkVat.
            If (Me.checkVatApproxOperationCompleted Is Nothing) Then
                Me.checkVatApproxOperationCompleted = AddressOf Me.OncheckVatApproxOperationCompleted
            End If
            ' The argument order must stay the same as in checkVatApprox and BegincheckVatApprox
            ' because the request elements are taken from the array by position.
            Me.InvokeAsync("checkVatApprox", New Object() {countryCode, vatNumber, traderName, traderCompanyType, traderStreet, traderPostcode, traderCity, requesterCountryCode, requesterVatNumber}, Me.checkVatApproxOperationCompleted, userState)
        End Sub
        
        Private Sub OncheckVatApproxOperationCompleted(ByVal arg As Object)
            ' Skips building args when no handler is attached to checkVatApproxCompleted.
            If (Not (Me.checkVatApproxCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The raw 21-element Results array is handed over unconverted;
                ' checkVatApproxCompletedEventArgs converts each element only when its property is
                ' read.
                RaiseEvent checkVatApproxCompleted(Me, New checkVatApproxCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' Cancels the pending Async call started with this same userState; its completed event
            ' is still raised with Cancelled set to True, and reading its result properties then
            ' throws.
            MyBase.CancelAsync(userState)
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class checkVatCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Kept exactly as received from the base class; indices mirror checkVat, with 0 being the
        ''' request date.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend, so only code in this assembly, here OncheckVatOperationCompleted, creates these
        ''' args.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Date
            Get
                ' RaiseExceptionIfNecessary throws if the call was cancelled or failed, so
                ' handlers should check Error and Cancelled before reading any result property.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Date)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property countryCode() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(1),String)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property vatNumber() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(2),String)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property valid() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                ' Index 3 is the validity flag; a failed call throws above instead of returning
                ' False.
                Return CType(Me.results(3),Boolean)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property name() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' May be Nothing, because name is a nullable element in the reply.
                Return CType(Me.results(4),String)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property address() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(5),String)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class checkVatApproxCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Holds the 21-element reply array; indices match checkVatApprox.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend, so only OncheckVatApproxOperationCompleted in this assembly creates these args.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Date
            Get
                Me.RaiseExceptionIfNecessary
                ' Each property below first rethrows any error or cancellation, then converts one
                ' element of the reply array.
                Return CType(Me.results(0),Date)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property countryCode() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(1),String)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property vatNumber() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(2),String)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property traderName() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(3),String)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property traderCompanyType() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(4),String)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property traderStreet() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(5),String)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property traderPostcode() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(6),String)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property traderCity() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(7),String)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property valid() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                ' Index 8, after the seven echoed inputs at indices 1 to 7.
                Return CType(Me.results(8),Boolean)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property traderAddress() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' May be Nothing, because traderAddress is a nullable element in the reply.
                Return CType(Me.results(9),String)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property traderNameMatch() As matchCode
            Get
                Me.RaiseExceptionIfNecessary
                ' Meaningful only when traderNameMatchSpecified is True; otherwise it is the enum
                ' default.
                Return CType(Me.results(10),matchCode)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property traderNameMatchSpecified() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                ' Tells whether the name match element was present in the reply.
                Return CType(Me.results(11),Boolean)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property traderCompanyTypeMatch() As matchCode
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(12),matchCode)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property traderCompanyTypeMatchSpecified() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(13),Boolean)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property traderStreetMatch() As matchCode
            Get
                Me.RaiseExceptionIfNecessary
                ' Pairs with traderStreetMatchSpecified at index 15.
                Return CType(Me.results(14),matchCode)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property traderStreetMatchSpecified() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(15),Boolean)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property traderPostcodeMatch() As matchCode
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(16),matchCode)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property traderPostcodeMatchSpecified() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(17),Boolean)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property traderCityMatch() As matchCode
            Get
                Me.RaiseExceptionIfNecessary
                ' Pairs with traderCityMatchSpecified at index 19, the last match pair.
                Return CType(Me.results(18),matchCode)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property traderCityMatchSpecified() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(19),Boolean)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property requestIdentifier() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' Index 20 is the final element of the reply array.
                Return CType(Me.results(20),String)
            End Get
        End Property
    End Class
End Namespace
