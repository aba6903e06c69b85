' Defines the data shapes and completion callbacks for a SOAP web-service client. Each record
' class is a plain holder that XmlSerializer fills from, or writes to, the service's XML, and each
' event-args class hands the return value of one finished asynchronous call to a delegate declared
' at the end. Every record class carries the same three error members beside its payload, so a
' server-reported failure is found by reading them on each returned element rather than by
' catching an exception. A completed call arrives as an object array in an event-args constructor
' and leaves through its Result property as a typed array or string, but only once the base class
' has confirmed the call neither failed nor was cancelled. Option Strict is off for this file, so
' implicit narrowing conversions and late binding compile here.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace QPackServ
    
    ''' <summary>
    ''' Record for one project entry. XmlSerializer maps each public read/write property to a child
    ''' element spelled exactly like the property, and that match is case-sensitive. The lower-case
    ''' names here (id, errorStatus, errorInfo, errorTrace) therefore produce different element
    ''' names from the capitalised ErrorStatus of the other classes, and renaming any property
    ''' changes what is read and written. The XmlType namespace places this type in the service's
    ''' schema namespace, so elements in any other namespace do not bind to it.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1433"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://zaltavel.com/")>  _
    Public Class Project
        
        ''' <summary>
        ''' Backing store for id. XmlSerializer only sets members whose elements are present, so
        ''' this stays 0 when the element is absent, and a missing id cannot be told apart from an
        ''' explicit 0.
        ''' </summary>
        Private idField As Integer
        
        ''' <summary>
        ''' Typed String rather than Integer, so whatever text arrives for id_Ver is stored as-is
        ''' with no numeric parsing and no parse failure.
        ''' </summary>
        Private id_VerField As String
        
        Private name_PrjField As String
        
        Private name_VerField As String
        
        Private typeField As String
        
        ''' <summary>
        ''' Defaults to False when the element is missing, the same value an explicit false would
        ''' give.
        ''' </summary>
        Private isSolutionField As Boolean
        
        ''' <summary>
        ''' Status number carried beside the payload. Nothing in this class interprets it; callers
        ''' decide what each value means, and it reads 0 when absent.
        ''' </summary>
        Private errorStatusField As Integer
        
        ''' <summary>
        ''' This member and errorTraceField stay Nothing when the XML omits them, so callers must
        ''' allow for null before using the text.
        ''' </summary>
        Private errorInfoField As String
        
        Private errorTraceField As String
        
        ''' <summary>
        ''' It is the public Get/Set pair that makes XmlSerializer include this value. A read-only
        ''' property would be skipped on output and never filled on input, so keep both accessors on
        ''' every property in these record classes.
        ''' </summary>
        Public Property id() As Integer
            Get
                Return Me.idField
            End Get
            Set
                Me.idField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Getter and setter pass the field straight through with no validation, so any string,
        ''' including Nothing or an empty one, round-trips unchanged.
        ''' </summary>
        Public Property id_Ver() As String
            Get
                Return Me.id_VerField
            End Get
            Set
                Me.id_VerField = value
            End Set
        End Property
        
        Public Property name_Prj() As String
            Get
                Return Me.name_PrjField
            End Get
            Set
                Me.name_PrjField = value
            End Set
        End Property
        
        Public Property name_Ver() As String
            Get
                Return Me.name_VerField
            End Get
            Set
                Me.name_VerField = value
            End Set
        End Property
        
        Public Property type() As String
            Get
                Return Me.typeField
            End Get
            Set
                Me.typeField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Serialized as the XML boolean text true or false. Text such as "yes" makes
        ''' deserialization of the whole response fail rather than defaulting this one member.
        ''' </summary>
        Public Property isSolution() As Boolean
            Get
                Return Me.isSolutionField
            End Get
            Set
                Me.isSolutionField = value
            End Set
        End Property
        
        Public Property errorStatus() As Integer
            Get
                Return Me.errorStatusField
            End Get
            Set
                Me.errorStatusField = value
            End Set
        End Property
        
        Public Property errorInfo() As String
            Get
                Return Me.errorInfoField
            End Get
            Set
                Me.errorInfoField = value
            End Set
        End Property
        
        Public Property errorTrace() As String
            Get
                Return Me.errorTraceField
            End Get
            Set
                Me.errorTraceField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Element type of AddStepCompletedEventArgs.Result. IDStep is text, so identifiers pass
    ''' through unparsed, and the error trio uses capitalised names, unlike Project.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1433"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://zaltavel.com/")>  _
    Public Class Steps
        
        Private iDStepField As String
        
        Private errorStatusField As Integer
        
        Private errorInfoField As String
        
        Private errorTraceField As String
        
        ''' <summary>
        ''' The element name is IDStep with this exact capitalisation, while the backing field
        ''' starts with a lower-case i. Only the property name matters to XmlSerializer, because
        ''' private fields are never serialized by it.
        ''' </summary>
        Public Property IDStep() As String
            Get
                Return Me.iDStepField
            End Get
            Set
                Me.iDStepField = value
            End Set
        End Property
        
        ''' <summary>
        ''' An element can hold a non-zero status while the call as a whole completed without error.
        ''' Transport failures surface through the event args, whereas this field is data inside a
        ''' successful reply.
        ''' </summary>
        Public Property ErrorStatus() As Integer
            Get
                Return Me.errorStatusField
            End Get
            Set
                Me.errorStatusField = value
            End Set
        End Property
        
        Public Property ErrorInfo() As String
            Get
                Return Me.errorInfoField
            End Get
            Set
                Me.errorInfoField = value
            End Set
        End Property
        
        Public Property ErrorTrace() As String
            Get
                Return Me.errorTraceField
            End Get
            Set
                Me.errorTraceField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Element type of GetTreeCompletedEventArgs.Result. Each instance holds a single Line string,
    ''' so a result of several rows arrives as an array with one Tree per row, in the order the
    ''' array keeps.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1433"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://zaltavel.com/")>  _
    Public Class Tree
        
        Private lineField As String
        
        Private errorStatusField As Integer
        
        Private errorInfoField As String
        
        Private errorTraceField As String
        
        ''' <summary>
        ''' No trimming or splitting happens here, so any separators or padding inside the line text
        ''' reach the caller untouched.
        ''' </summary>
        Public Property Line() As String
            Get
                Return Me.lineField
            End Get
            Set
                Me.lineField = value
            End Set
        End Property
        
        Public Property ErrorStatus() As Integer
            Get
                Return Me.errorStatusField
            End Get
            Set
                Me.errorStatusField = value
            End Set
        End Property
        
        Public Property ErrorInfo() As String
            Get
                Return Me.errorInfoField
            End Get
            Set
                Me.errorInfoField = value
            End Set
        End Property
        
        Public Property ErrorTrace() As String
            Get
                Return Me.errorTraceField
            End Get
            Set
                Me.errorTraceField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Element type of getFTPSettingsCompletedEventArgs.Result. It holds four string members and
    ''' one Integer, Port, so only Port needs numeric text in the XML.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1433"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://zaltavel.com/")>  _
    Public Class FTP
        
        Private dirField As String
        
        Private portField As Integer
        
        Private pWDField As String
        
        Private siteField As String
        
        Private userField As String
        
        Private errorStatusField As Integer
        
        Private errorInfoField As String
        
        Private errorTraceField As String
        
        Public Property Dir() As String
            Get
                Return Me.dirField
            End Get
            Set
                Me.dirField = value
            End Set
        End Property
        
        ''' <summary>
        ''' XmlSerializer parses the element text as an integer. For example, "21" becomes 21, a
        ''' missing element leaves 0, and non-numeric text makes the whole deserialization throw
        ''' instead of setting this one value.
        ''' </summary>
        Public Property Port() As Integer
            Get
                Return Me.portField
            End Get
            Set
                Me.portField = value
            End Set
        End Property
        
        Public Property PWD() As String
            Get
                Return Me.pWDField
            End Get
            Set
                Me.pWDField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Site, Dir, User and PWD are kept as raw strings. No joining or formatting of them
        ''' happens in this class, so any combination of them is the caller's job.
        ''' </summary>
        Public Property Site() As String
            Get
                Return Me.siteField
            End Get
            Set
                Me.siteField = value
            End Set
        End Property
        
        Public Property User() As String
            Get
                Return Me.userField
            End Get
            Set
                Me.userField = value
            End Set
        End Property
        
        Public Property ErrorStatus() As Integer
            Get
                Return Me.errorStatusField
            End Get
            Set
                Me.errorStatusField = value
            End Set
        End Property
        
        Public Property ErrorInfo() As String
            Get
                Return Me.errorInfoField
            End Get
            Set
                Me.errorInfoField = value
            End Set
        End Property
        
        Public Property ErrorTrace() As String
            Get
                Return Me.errorTraceField
            End Get
            Set
                Me.errorTraceField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Element type of GetActivityListByProjectVersionIDCompletedEventArgs.Result. Each instance
    ''' pairs a Key string with a Name string, plus the shared error members.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1433"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://zaltavel.com/")>  _
    Public Class Assigned
        
        Private keyField As String
        
        Private nameField As String
        
        Private errorStatusField As Integer
        
        Private errorInfoField As String
        
        Private errorTraceField As String
        
        ''' <summary>
        ''' Key is a String, so keys compare as text: "01" and "1" count as different keys for any
        ''' caller that matches on them.
        ''' </summary>
        Public Property Key() As String
            Get
                Return Me.keyField
            End Get
            Set
                Me.keyField = value
            End Set
        End Property
        
        Public Property Name() As String
            Get
                Return Me.nameField
            End Get
            Set
                Me.nameField = value
            End Set
        End Property
        
        Public Property ErrorStatus() As Integer
            Get
                Return Me.errorStatusField
            End Get
            Set
                Me.errorStatusField = value
            End Set
        End Property
        
        Public Property ErrorInfo() As String
            Get
                Return Me.errorInfoField
            End Get
            Set
                Me.errorInfoField = value
            End Set
        End Property
        
        Public Property ErrorTrace() As String
            Get
                Return Me.errorTraceField
            End Get
            Set
                Me.errorTraceField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Element type of GetALLObjTypesCompletedEventArgs.Result. Each entry carries a Code and a
    ''' Description string, plus the usual error trio.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1433"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://zaltavel.com/")>  _
    Public Class Types
        
        Private codeField As String
        
        Private descriptionField As String
        
        Private errorStatusField As Integer
        
        Private errorInfoField As String
        
        Private errorTraceField As String
        
        ''' <summary>
        ''' Code is not constrained here in length, case or uniqueness, so duplicate codes in one
        ''' returned array are kept as separate elements.
        ''' </summary>
        Public Property Code() As String
            Get
                Return Me.codeField
            End Get
            Set
                Me.codeField = value
            End Set
        End Property
        
        Public Property Description() As String
            Get
                Return Me.descriptionField
            End Get
            Set
                Me.descriptionField = value
            End Set
        End Property
        
        Public Property ErrorStatus() As Integer
            Get
                Return Me.errorStatusField
            End Get
            Set
                Me.errorStatusField = value
            End Set
        End Property
        
        Public Property ErrorInfo() As String
            Get
                Return Me.errorInfoField
            End Get
            Set
                Me.errorInfoField = value
            End Set
        End Property
        
        Public Property ErrorTrace() As String
            Get
                Return Me.errorTraceField
            End Get
            Set
                Me.errorTraceField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Element type shared by TestUpdateCompletedEventArgs and UpdateCompletedEventArgs, so both
    ''' operations report through the same shape.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1433"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://zaltavel.com/")>  _
    Public Class Update
        
        Private resultField As Boolean
        
        Private errorStatusField As Integer
        
        Private errorInfoField As String
        
        Private errorTraceField As String
        
        ''' <summary>
        ''' A Boolean outcome that reads False both when the service sent false and when the element
        ''' was missing. Callers that need to tell those cases apart must also inspect ErrorStatus
        ''' and ErrorInfo.
        ''' </summary>
        Public Property Result() As Boolean
            Get
                Return Me.resultField
            End Get
            Set
                Me.resultField = value
            End Set
        End Property
        
        Public Property ErrorStatus() As Integer
            Get
                Return Me.errorStatusField
            End Get
            Set
                Me.errorStatusField = value
            End Set
        End Property
        
        Public Property ErrorInfo() As String
            Get
                Return Me.errorInfoField
            End Get
            Set
                Me.errorInfoField = value
            End Set
        End Property
        
        Public Property ErrorTrace() As String
            Get
                Return Me.errorTraceField
            End Get
            Set
                Me.errorTraceField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Element type shared by TestInsertCompletedEventArgs, Insert_BYCmdCompletedEventArgs and
    ''' InsertCompletedEventArgs, so all three return arrays of the same KEY-plus-errors record.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1433"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://zaltavel.com/")>  _
    Public Class INS
        
        Private kEYField As String
        
        Private errorStatusField As Integer
        
        Private errorInfoField As String
        
        Private errorTraceField As String
        
        ''' <summary>
        ''' The all-capitals property name becomes the element name KEY. Changing its case would
        ''' stop it matching elements spelled KEY.
        ''' </summary>
        Public Property KEY() As String
            Get
                Return Me.kEYField
            End Get
            Set
                Me.kEYField = value
            End Set
        End Property
        
        Public Property ErrorStatus() As Integer
            Get
                Return Me.errorStatusField
            End Get
            Set
                Me.errorStatusField = value
            End Set
        End Property
        
        Public Property ErrorInfo() As String
            Get
                Return Me.errorInfoField
            End Get
            Set
                Me.errorInfoField = value
            End Set
        End Property
        
        Public Property ErrorTrace() As String
            Get
                Return Me.errorTraceField
            End Get
            Set
                Me.errorTraceField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Carries the outcome of one asynchronous About call to its handler. The base class keeps the
    ''' exception, cancelled flag and user state, while this class keeps the raw results array and
    ''' exposes its first slot as a String.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class AboutCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Return values of the call in order, with the operation's return value at index 0, which
        ''' Result reads. Result only touches the array after the base-class check passes, so a
        ''' failed or cancelled call never reaches this field through Result.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Declared Friend, so only code in the same assembly can build these objects; handlers
        ''' elsewhere receive them ready-made and cannot create their own.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' The exception and cancelled flag must go to the base constructor, because
            ' RaiseExceptionIfNecessary reads them from there later. Passing Nothing and False
            ' here would let Result read an array that may hold nothing usable.
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                ' Throws before any cast when the call failed or was cancelled. A failure rethrows
                ' the stored exception wrapped in a TargetInvocationException, and a cancellation
                ' throws InvalidOperationException. Handlers should therefore test e.Error and
                ' e.Cancelled before reading Result.
                Me.RaiseExceptionIfNecessary
                ' CType to String converts rather than only casting. A boxed Integer 5 would come
                ' back as "5", and a Nothing slot returns Nothing.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Same pattern as AboutCompletedEventArgs, with a String result; it is built for a completed
    ''' TestAccessConnection call.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class TestAccessConnectionCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' An empty string and Nothing are both possible here and are not told apart, so a
                ' caller checking for success should use String.IsNullOrEmpty rather than a single
                ' comparison.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Returns an array of Project rather than a scalar, the same element type as
    ''' getProjectVersionListCompletedEventArgs, so both can be handled by the same Project-reading
    ''' code.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class TestConnectionCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Project()
            Get
                Me.RaiseExceptionIfNecessary
                ' CType to an array type is a reference cast with no element conversion. If slot 0
                ' holds any other type it throws InvalidCastException, and if it holds Nothing it
                ' yields Nothing, so handlers should allow for a null array as well as an empty
                ' one.
                Return CType(Me.results(0),Project())
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Result is an INS array, and each element has its own ErrorStatus. One call can therefore
    ''' return some elements reporting errors and others not.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class TestInsertCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As INS()
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),INS())
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Unwraps an Update array. Read each element's Result flag, because a completed call with an
    ''' empty array carries no success flag at all.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class TestUpdateCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Update()
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Update())
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Unwraps a Types array. Its length is whatever the reply held, so zero entries is a valid,
    ''' non-error outcome.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetALLObjTypesCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Types()
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Types())
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' The lower-case g in this class name is part of the public type name. Handler code must
    ''' reference it exactly, since the delegate getProjectVersionListCompletedEventHandler is
    ''' declared to take this type.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class getProjectVersionListCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Project()
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Project())
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Unwraps an Assigned array for the GetActivityListByProjectVersionID completion; the
    ''' base-class checks apply as for every other args class here.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetActivityListByProjectVersionIDCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Assigned()
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Assigned())
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Unwraps an FTP array. An array is returned even if callers expect one settings record, so
    ''' code reading it should check the length before indexing element 0.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class getFTPSettingsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As FTP()
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),FTP())
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Unwraps a Tree array of single-line records. The element order in the array is the only
    ''' ordering information available to the caller.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetTreeCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Tree()
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Tree())
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' One of three args classes whose Result is an INS array. This one belongs to the Insert_BYCmd
    ''' completion and differs from the others only in the delegate that receives it.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class Insert_BYCmdCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As INS()
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),INS())
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Same INS-array result as Insert_BYCmdCompletedEventArgs and TestInsertCompletedEventArgs. A
    ''' handler for one cannot be attached where another is expected, because each delegate names
    ''' its own args class.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class InsertCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As INS()
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),INS())
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Update-array result for the Update completion; it mirrors TestUpdateCompletedEventArgs
    ''' except for the type name.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class UpdateCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Reading Result more than once repeats the base check and the cast each time, but always
        ''' returns the same array reference held in results.
        ''' </summary>
        Public ReadOnly Property Result() As Update()
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Update())
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Unwraps a Steps array for the AddStep completion, so each added step's IDStep and error
    ''' members are read per element.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class AddStepCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Steps()
            Get
                Me.RaiseExceptionIfNecessary
                ' The whole array is returned, not a copy, so changes a handler makes to its
                ' elements are seen by any other code holding this same args object.
                Return CType(Me.results(0),Steps())
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Signature an About completion handler must match. The sender is the object that raised the
    ''' event, and e exposes Error, Cancelled and UserState from the base class along with the typed
    ''' Result.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433")>  _
    Public Delegate Sub AboutCompletedEventHandler(ByVal sender As Object, ByVal e As AboutCompletedEventArgs)
    
    ''' <summary>
    ''' Each delegate below pairs one operation with its own args class, so the compiler rejects a
    ''' handler wired to the wrong completion event.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433")>  _
    Public Delegate Sub TestAccessConnectionCompletedEventHandler(ByVal sender As Object, ByVal e As TestAccessConnectionCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433")>  _
    Public Delegate Sub TestConnectionCompletedEventHandler(ByVal sender As Object, ByVal e As TestConnectionCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433")>  _
    Public Delegate Sub TestInsertCompletedEventHandler(ByVal sender As Object, ByVal e As TestInsertCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433")>  _
    Public Delegate Sub TestUpdateCompletedEventHandler(ByVal sender As Object, ByVal e As TestUpdateCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433")>  _
    Public Delegate Sub GetALLObjTypesCompletedEventHandler(ByVal sender As Object, ByVal e As GetALLObjTypesCompletedEventArgs)
    
    ''' <summary>
    ''' The lower-case g matches the args class it carries; the two names must be kept in step if
    ''' either is renamed.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433")>  _
    Public Delegate Sub getProjectVersionListCompletedEventHandler(ByVal sender As Object, ByVal e As getProjectVersionListCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433")>  _
    Public Delegate Sub GetActivityListByProjectVersionIDCompletedEventHandler(ByVal sender As Object, ByVal e As GetActivityListByProjectVersionIDCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433")>  _
    Public Delegate Sub getFTPSettingsCompletedEventHandler(ByVal sender As Object, ByVal e As getFTPSettingsCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433")>  _
    Public Delegate Sub GetTreeCompletedEventHandler(ByVal sender As Object, ByVal e As GetTreeCompletedEventArgs)
    
    ''' <summary>
    ''' Insert_BYCmd, Insert and TestInsert handlers all read INS arrays but need separate delegate
    ''' types because their args classes differ.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433")>  _
    Public Delegate Sub Insert_BYCmdCompletedEventHandler(ByVal sender As Object, ByVal e As Insert_BYCmdCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433")>  _
    Public Delegate Sub InsertCompletedEventHandler(ByVal sender As Object, ByVal e As InsertCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433")>  _
    Public Delegate Sub UpdateCompletedEventHandler(ByVal sender As Object, ByVal e As UpdateCompletedEventArgs)
    
    ''' <summary>
    ''' The last completion signature. Its e.Result is a Steps array and, as with every delegate
    ''' here, it throws unless e.Error is Nothing and e.Cancelled is False.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433")>  _
    Public Delegate Sub AddStepCompletedEventHandler(ByVal sender As Object, ByVal e As AddStepCompletedEventArgs)
    
End Namespace
