' Carries the outcome of an asynchronous registerUser web service call to handlers matching the
' delegate below; the constructor stores the raw results array with error, cancellation and user
' state, and Result unpacks it.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization


'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3056.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class registerUserCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As String
        Get
            ' Rethrows the stored error, or throws if the call was cancelled, before any result is
            ' read.
            Me.RaiseExceptionIfNecessary
            ' The string reply is read from the first element of the results array.
            Return CType(Me.results(0),String)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3056.0")>  _
Public Delegate Sub registerUserCompletedEventHandler(ByVal sender As Object, ByVal e As registerUserCompletedEventArgs)
