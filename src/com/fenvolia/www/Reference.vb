' Client proxy for a SOAP web service with four remote operations keyed by an authcode:
' usercodeexists, aunthenticateuser, registeruser and createuser. The Service class offers each
' operation in three styles. There is a blocking call through Invoke, a Begin/End pair through
' BeginInvoke and EndInvoke, and event-based Async overloads whose completion runs a private
' callback that raises a typed Completed event. Each event carries an args class holding the raw
' reply array, and its Result property throws if the call failed or was cancelled. The endpoint
' address comes from application settings. Default credentials are switched on automatically only
' for a local endpoint, and the caller can later override that choice.
Option Compare Text

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace Evolution.com.fenvolia.www
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4927"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="ServiceSoap", [Namespace]:="http://fenvolia.com/")>  _
    Partial Public Class Service
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Completion callbacks, one per operation. Each stays Nothing until the first Async call
        ''' for its operation creates it, and later calls reuse it.
        ''' </summary>
        Private usercodeexistsOperationCompleted As System.Threading.SendOrPostCallback
        
        Private aunthenticateuserOperationCompleted As System.Threading.SendOrPostCallback
        
        Private registeruserOperationCompleted As System.Threading.SendOrPostCallback
        
        Private createuserOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' True once caller code has assigned UseDefaultCredentials, or when the endpoint was
        ''' remote at construction. While it is False, moving Url from a local to a non-local
        ''' endpoint turns default credentials back off.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        ''' <summary>
        ''' Order matters here. The Url setter runs first while the base URL is still unset, so it
        ''' changes nothing. For a local endpoint, the shadowing UseDefaultCredentials setter then
        ''' marks the flag True, and the next line resets it to False so the automatic choice stays
        ''' revocable.
        ''' </summary>
        Public Sub New()
            MyBase.New
            Me.Url = Global.My.MySettings.Default.Evolution_com_fenvolia_www_Service
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' For a remote endpoint the credentials count as explicitly chosen, so later Url
                ' changes never alter them.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' Default credentials are dropped only when all three conditions hold: the current
                ' URL is local, the caller has not set them, and the new URL is not local. For
                ' example, moving from localhost on port 8080 to a remote host clears them, while
                ' moving between two localhost ports above 1023 keeps them.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' Writes the base property directly, so the explicit-choice flag stays False.
                    MyBase.UseDefaultCredentials = false
                End If
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Any assignment through this property, even of the current value, counts as an explicit
        ''' choice and freezes it against later Url changes.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        ''' <summary>
        ''' Visual Basic backs each event with a hidden field named after it plus "Event", such as
        ''' usercodeexistsCompletedEvent. The completion callbacks below test that field before
        ''' raising.
        ''' </summary>
        Public Event usercodeexistsCompleted As usercodeexistsCompletedEventHandler
        
        Public Event aunthenticateuserCompleted As aunthenticateuserCompletedEventHandler
        
        Public Event registeruserCompleted As registeruserCompletedEventHandler
        
        Public Event createuserCompleted As createuserCompletedEventHandler
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://fenvolia.com/usercodeexists", RequestNamespace:="http://fenvolia.com/", ResponseNamespace:="http://fenvolia.com/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function usercodeexists(ByVal authcode As String) As Boolean
            ' Invoke sends the SOAP operation named by its first argument, with the array's values
            ' as parameters in this order, and returns the reply values. Element 0 is the
            ' operation's return value.
            Dim results() As Object = Me.Invoke("usercodeexists", New Object() {authcode})
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Pass the IAsyncResult returned here to Endusercodeexists to get the same Boolean as the
        ''' blocking call. Any failure of the call surfaces from EndInvoke.
        ''' </summary>
        Public Function Beginusercodeexists(ByVal authcode As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("usercodeexists", New Object() {authcode}, callback, asyncState)
        End Function
        
        Public Function Endusercodeexists(ByVal asyncResult As System.IAsyncResult) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' This overload passes Nothing as the userState.
        ''' </summary>
        Public Overloads Sub usercodeexistsAsync(ByVal authcode As String)
            Me.usercodeexistsAsync(authcode, Nothing)
        End Sub
        
        ''' <summary>
        ''' Returns at once and later raises usercodeexistsCompleted. userState comes back on the
        ''' event args and is the value CancelAsync takes to cancel this call.
        ''' </summary>
        Public Overloads Sub usercodeexistsAsync(ByVal authcode As String, ByVal userState As Object)
            If (Me.usercodeexistsOperationCompleted Is Nothing) Then
                Me.usercodeexistsOperationCompleted = AddressOf Me.OnusercodeexistsOperationCompleted
            End If
            Me.InvokeAsync("usercodeexists", New Object() {authcode}, Me.usercodeexistsOperationCompleted, userState)
        End Sub
        
        Private Sub OnusercodeexistsOperationCompleted(ByVal arg As Object)
            ' If no handler is attached, nothing is raised, so the reply of a call started without
            ' a subscriber is dropped.
            If (Not (Me.usercodeexistsCompletedEvent) Is Nothing) Then
                ' arg is the InvokeCompletedEventArgs that InvokeAsync passes to the callback. Its
                ' Results, Error, Cancelled and UserState are copied into the typed args.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent usercodeexistsCompleted(Me, New usercodeexistsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://fenvolia.com/aunthenticateuser", RequestNamespace:="http://fenvolia.com/", ResponseNamespace:="http://fenvolia.com/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function aunthenticateuser(ByVal authcode As String, ByVal macname As String, ByVal custname As String, ByVal fname As String) As Integer
            ' Sends authcode, macname, custname and fname in that order, which must match the
            ' service's parameter order. The Integer reply is returned unchanged.
            Dim results() As Object = Me.Invoke("aunthenticateuser", New Object() {authcode, macname, custname, fname})
            Return CType(results(0),Integer)
        End Function
        
        Public Function Beginaunthenticateuser(ByVal authcode As String, ByVal macname As String, ByVal custname As String, ByVal fname As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("aunthenticateuser", New Object() {authcode, macname, custname, fname}, callback, asyncState)
        End Function
        
        Public Function Endaunthenticateuser(ByVal asyncResult As System.IAsyncResult) As Integer
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Integer)
        End Function
        
        Public Overloads Sub aunthenticateuserAsync(ByVal authcode As String, ByVal macname As String, ByVal custname As String, ByVal fname As String)
            Me.aunthenticateuserAsync(authcode, macname, custname, fname, Nothing)
        End Sub
        
        Public Overloads Sub aunthenticateuserAsync(ByVal authcode As String, ByVal macname As String, ByVal custname As String, ByVal fname As String, ByVal userState As Object)
            ' The same lazy one-time creation of the callback as in usercodeexistsAsync.
            If (Me.aunthenticateuserOperationCompleted Is Nothing) Then
                Me.aunthenticateuserOperationCompleted = AddressOf Me.OnaunthenticateuserOperationCompleted
            End If
            Me.InvokeAsync("aunthenticateuser", New Object() {authcode, macname, custname, fname}, Me.aunthenticateuserOperationCompleted, userState)
        End Sub
        
        Private Sub OnaunthenticateuserOperationCompleted(ByVal arg As Object)
            If (Not (Me.aunthenticateuserCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent aunthenticateuserCompleted(Me, New aunthenticateuserCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://fenvolia.com/registeruser", RequestNamespace:="http://fenvolia.com/", ResponseNamespace:="http://fenvolia.com/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function registeruser(ByVal authcode As String, ByVal macname As String, ByVal custname As String, ByVal fname As String) As Integer
            ' Takes the same four strings in the same order as aunthenticateuser and also returns
            ' the service's Integer reply unchanged.
            Dim results() As Object = Me.Invoke("registeruser", New Object() {authcode, macname, custname, fname})
            Return CType(results(0),Integer)
        End Function
        
        Public Function Beginregisteruser(ByVal authcode As String, ByVal macname As String, ByVal custname As String, ByVal fname As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("registeruser", New Object() {authcode, macname, custname, fname}, callback, asyncState)
        End Function
        
        Public Function Endregisteruser(ByVal asyncResult As System.IAsyncResult) As Integer
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Integer)
        End Function
        
        Public Overloads Sub registeruserAsync(ByVal authcode As String, ByVal macname As String, ByVal custname As String, ByVal fname As String)
            Me.registeruserAsync(authcode, macname, custname, fname, Nothing)
        End Sub
        
        Public Overloads Sub registeruserAsync(ByVal authcode As String, ByVal macname As String, ByVal custname As String, ByVal fname As String, ByVal userState As Object)
            ' As in the other Async overloads, the callback is created once and reused.
            If (Me.registeruserOperationCompleted Is Nothing) Then
                Me.registeruserOperationCompleted = AddressOf Me.OnregisteruserOperationCompleted
            End If
            Me.InvokeAsync("registeruser", New Object() {authcode, macname, custname, fname}, Me.registeruserOperationCompleted, userState)
        End Sub
        
        Private Sub OnregisteruserOperationCompleted(ByVal arg As Object)
            If (Not (Me.registeruserCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent registeruserCompleted(Me, New registeruserCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://fenvolia.com/createuser", RequestNamespace:="http://fenvolia.com/", ResponseNamespace:="http://fenvolia.com/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function createuser(ByVal authcode As String) As String
            ' Single-argument call whose reply is a String. If the reply element is Nothing, CType
            ' returns Nothing instead of throwing.
            Dim results() As Object = Me.Invoke("createuser", New Object() {authcode})
            Return CType(results(0),String)
        End Function
        
        Public Function Begincreateuser(ByVal authcode As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("createuser", New Object() {authcode}, callback, asyncState)
        End Function
        
        Public Function Endcreateuser(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub createuserAsync(ByVal authcode As String)
            Me.createuserAsync(authcode, Nothing)
        End Sub
        
        Public Overloads Sub createuserAsync(ByVal authcode As String, ByVal userState As Object)
            If (Me.createuserOperationCompleted Is Nothing) Then
                Me.createuserOperationCompleted = AddressOf Me.OncreateuserOperationCompleted
            End If
            ' The completion callback raises createuserCompleted only if a handler is attached at
            ' that moment.
            Me.InvokeAsync("createuser", New Object() {authcode}, Me.createuserOperationCompleted, userState)
        End Sub
        
        Private Sub OncreateuserOperationCompleted(ByVal arg As Object)
            If (Not (Me.createuserCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent createuserCompleted(Me, New createuserCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Cancels the pending Async call that was started with the same userState. If its
        ''' Completed event is raised, it reports Cancelled, and reading Result then throws.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
        
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4927"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class usercodeexistsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Raw reply values from the service. Element 0 is the operation's return value.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Because the constructor is Friend, only code in this assembly, here the completion
        ''' callbacks, creates these args.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' RaiseExceptionIfNecessary throws first if the call failed or was cancelled, so Result
        ''' only returns a value after a successful call.
        ''' </summary>
        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Same shape as usercodeexistsCompletedEventArgs, carrying aunthenticateuser's Integer reply.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4927"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class aunthenticateuserCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Integer
            Get
                ' As in the other args classes, reading Result after a failed or cancelled call
                ' throws instead of returning a default.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Integer)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4927"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class registeruserCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Holds registeruser's reply array, in which element 0 is its Integer return value.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Integer
            Get
                ' Checks for failure or cancellation before unboxing element 0.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Integer)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4927"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class createuserCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Holds createuser's reply array, in which element 0 is its String return value.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' A Nothing reply element comes back as Nothing.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4927")>  _
    Public Delegate Sub aunthenticateuserCompletedEventHandler(ByVal sender As Object, ByVal e As aunthenticateuserCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4927")>  _
    Public Delegate Sub registeruserCompletedEventHandler(ByVal sender As Object, ByVal e As registeruserCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4927")>  _
    Public Delegate Sub createuserCompletedEventHandler(ByVal sender As Object, ByVal e As createuserCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4927")>  _
    Public Delegate Sub usercodeexistsCompletedEventHandler(ByVal sender As Object, ByVal e As usercodeexistsCompletedEventArgs)
    
End Namespace
