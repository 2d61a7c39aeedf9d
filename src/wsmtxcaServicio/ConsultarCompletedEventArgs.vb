' Carry the outcome of asynchronous web service calls back to the event handlers that wait for
' them, one event argument class per operation. Each class keeps the reply values as an untyped
' object array handed in by its constructor, and turns fixed positions of that array into typed
' read-only properties. Every property first lets the AsyncCompletedEventArgs base check for an
' error or cancellation, so a handler that reads a property learns of failures by exception. Most
' classes read a list at index 0 and a single CodigoDescripcionType at index 1.
' consultarCotizacionMonedaCompletedEventArgs instead spreads four values over indexes 0 to 3.
Option Strict On
Option Explicit On


Namespace wsmtxcaServicio
    
    ''' <summary>
    ''' The members of this class are repeated, with other names and types, by every class in this
    ''' namespace, so the notes here apply to each of them.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class consultarTiposComprobanteCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' The order of these reply values is fixed. Each property reads one fixed index, so the
        ''' code that fills the array must keep the same positions, or the casts below fail or
        ''' return the wrong value.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend limits construction to code in this assembly. The exception, cancelled and
        ''' userState arguments go to the base class, and it exposes them as Error, Cancelled and
        ''' UserState.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' The array reference is stored as given, so later writes to that same array show
            ' through the properties.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As CodigoDescripcionType()
            Get
                ' RaiseExceptionIfNecessary throws an InvalidOperationException if the call was
                ' cancelled, or a TargetInvocationException that wraps Error if the call failed.
                ' In either case results is never touched, so it may be Nothing or incomplete
                ' after a failure.
                Me.RaiseExceptionIfNecessary
                ' The cast accepts Nothing and returns Nothing, so a reply without this list gives
                ' a null array rather than an empty one. A value of another type throws
                ' InvalidCastException.
                Return CType(Me.results(0),CodigoDescripcionType())
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property evento() As CodigoDescripcionType
            Get
                Me.RaiseExceptionIfNecessary
                ' Index 1 must exist. An array of length 1 throws IndexOutOfRangeException here,
                ' even though Result still reads fine.
                Return CType(Me.results(1),CodigoDescripcionType)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class consultarTiposDocumentoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Same index layout as above: the list at 0 and the single code and description value at
        ''' 1.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As CodigoDescripcionType()
            Get
                ' The base check comes before the cast, so a failed call never reaches the index
                ' lookup on a possibly empty array.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),CodigoDescripcionType())
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property evento() As CodigoDescripcionType
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(1),CodigoDescripcionType)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class consultarAlicuotasIVACompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Same layout again: index 0 holds the array returned by Result and index 1 holds the one
        ''' returned by evento.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As CodigoDescripcionType()
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),CodigoDescripcionType())
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property evento() As CodigoDescripcionType
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(1),CodigoDescripcionType)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class consultarCondicionesIVACompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Index 0 is the CodigoDescripcionType array and index 1 is the single
        ''' CodigoDescripcionType.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As CodigoDescripcionType()
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),CodigoDescripcionType())
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property evento() As CodigoDescripcionType
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(1),CodigoDescripcionType)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class consultarMonedasCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Unlike its neighbours, index 0 here must hold a CodigoDescripcionStringType array; index
        ''' 1 is still a CodigoDescripcionType.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As CodigoDescripcionStringType()
            Get
                Me.RaiseExceptionIfNecessary
                ' If the reply places a CodigoDescripcionType array at index 0, this cast throws
                ' InvalidCastException, because the two element types differ.
                Return CType(Me.results(0),CodigoDescripcionStringType())
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property evento() As CodigoDescripcionType
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(1),CodigoDescripcionType)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class consultarCotizacionMonedaCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' This array needs at least four entries: the decimal at 0, its flag at 1, the errors list
        ''' at 2 and the single value at 3.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property cotizacionMoneda() As Decimal
            Get
                Me.RaiseExceptionIfNecessary
                ' Under Option Strict this CType is a value conversion rather than a reference
                ' cast. Nothing at index 0 converts to 0, so a missing quote reads as zero.
                Return CType(Me.results(0),Decimal)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property cotizacionMonedaSpecified() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                ' The flag follows the XmlSerializer Specified pattern: a Decimal cannot be
                ' Nothing, so this separates "no value sent" from a real 0. For example,
                ' cotizacionMoneda 0 with this flag False means no quote arrived. Read this before
                ' trusting cotizacionMoneda.
                Return CType(Me.results(1),Boolean)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property arrayErrores() As CodigoDescripcionType()
            Get
                Me.RaiseExceptionIfNecessary
                ' Errors sit at index 2, separate from the base class Error. A reply that
                ' completed without an exception can still carry entries here, so a handler should
                ' inspect this list as well.
                Return CType(Me.results(2),CodigoDescripcionType())
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property evento() As CodigoDescripcionType
            Get
                Me.RaiseExceptionIfNecessary
                ' evento moves to index 3 in this class, not 1 as elsewhere; copying a property
                ' from another class without changing the index would return the flag instead.
                Return CType(Me.results(3),CodigoDescripcionType)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class consultarUnidadesMedidaCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        ''' <summary>
        ''' Same contract as the other two-value classes: the caller must supply at least two
        ''' entries, in the order the properties read them.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As CodigoDescripcionType()
            Get
                Me.RaiseExceptionIfNecessary
                ' A null array from this cast means the reply held no list; callers that loop over
                ' Result need to test for Nothing first.
                Return CType(Me.results(0),CodigoDescripcionType())
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property evento() As CodigoDescripcionType
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(1),CodigoDescripcionType)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class consultarTiposTributoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        ''' <summary>
        ''' The constructor does not check length or types, so any mismatch only shows up when a
        ''' property is first read.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As CodigoDescripcionType()
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),CodigoDescripcionType())
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property evento() As CodigoDescripcionType
            Get
                Me.RaiseExceptionIfNecessary
                ' Each read repeats the base check and the cast. The check is cheap, but a failed
                ' call throws again on every property access, not only on the first.
                Return CType(Me.results(1),CodigoDescripcionType)
            End Get
        End Property
    End Class
    
End Namespace
