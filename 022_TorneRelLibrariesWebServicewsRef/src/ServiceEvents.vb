' The delegate and EventArgs types of Service's six async operations, in the shape that the
' SOAP proxy generator gives them: Result is element 0 of the reply, read after the base class
' has checked for an error or a cancellation. ServiceCompletedEventArgs holds what the six share.

Public Class ServiceCompletedEventArgs(Of T)
    Inherits System.ComponentModel.AsyncCompletedEventArgs

    ''' <summary>
    ''' Stored unchecked: an empty or missing array fails only when Result is read.
    ''' </summary>
    Private results() As Object

    ''' <summary>
    ''' Friend, so only this assembly builds the arguments. AsyncCompletedEventArgs exposes the
    ''' exception, flag and state as Error, Cancelled and UserState.
    ''' </summary>
    Friend Sub New(ByVal results() As Object, ByVal exception As Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub

    Public ReadOnly Property Result() As T
        Get
            ' Throws a TargetInvocationException wrapping Error when the call failed, and an
            ' InvalidOperationException when it was cancelled, so a handler can test Error or
            ' Cancelled first to avoid the throw.
            Me.RaiseExceptionIfNecessary()
            ' A Nothing element gives Nothing for both Byte() and String; an element of another
            ' type throws InvalidCastException.
            Return CType(Me.results(0), T)
        End Get
    End Property
End Class

''' <summary>
''' Each delegate is the handler type for the completed event whose arguments class follows it.
''' </summary>
Public Delegate Sub GetThemeBinaryFileCompletedEventHandler(ByVal sender As Object, ByVal e As GetThemeBinaryFileCompletedEventArgs)

''' <summary>
''' The subclasses only fix T: Byte() for the four binary-file operations and String for the two
''' return-value ones, so all error handling is inherited.
''' </summary>
Public Class GetThemeBinaryFileCompletedEventArgs
    Inherits ServiceCompletedEventArgs(Of Byte())

    Friend Sub New(ByVal results() As Object, ByVal exception As Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(results, exception, cancelled, userState)
    End Sub
End Class

Public Delegate Sub GetPictureThemeBinaryFileCompletedEventHandler(ByVal sender As Object, ByVal e As GetPictureThemeBinaryFileCompletedEventArgs)

Public Class GetPictureThemeBinaryFileCompletedEventArgs
    Inherits ServiceCompletedEventArgs(Of Byte())

    Friend Sub New(ByVal results() As Object, ByVal exception As Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(results, exception, cancelled, userState)
    End Sub
End Class

Public Delegate Sub GetPictureBinaryFileCompletedEventHandler(ByVal sender As Object, ByVal e As GetPictureBinaryFileCompletedEventArgs)

Public Class GetPictureBinaryFileCompletedEventArgs
    Inherits ServiceCompletedEventArgs(Of Byte())

    Friend Sub New(ByVal results() As Object, ByVal exception As Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(results, exception, cancelled, userState)
    End Sub
End Class

Public Delegate Sub GetTemplateBinaryFileCompletedEventHandler(ByVal sender As Object, ByVal e As GetTemplateBinaryFileCompletedEventArgs)

Public Class GetTemplateBinaryFileCompletedEventArgs
    Inherits ServiceCompletedEventArgs(Of Byte())

    Friend Sub New(ByVal results() As Object, ByVal exception As Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(results, exception, cancelled, userState)
    End Sub
End Class

Public Delegate Sub Html5ReturnValueCompletedEventHandler(ByVal sender As Object, ByVal e As Html5ReturnValueCompletedEventArgs)

Public Class Html5ReturnValueCompletedEventArgs
    Inherits ServiceCompletedEventArgs(Of String)

    Friend Sub New(ByVal results() As Object, ByVal exception As Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(results, exception, cancelled, userState)
    End Sub
End Class

Public Delegate Sub ReturnValueCompletedEventHandler(ByVal sender As Object, ByVal e As ReturnValueCompletedEventArgs)

Public Class ReturnValueCompletedEventArgs
    Inherits ServiceCompletedEventArgs(Of String)

    Friend Sub New(ByVal results() As Object, ByVal exception As Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(results, exception, cancelled, userState)
    End Sub
End Class
