''' <summary>
''' Errors raised by the ZIPFOURce wrapper. The specific list and PAF failures derive from
''' ZIPFOURceException, so a caller can catch them all at once.
''' </summary>
Public Class ZIPFOURceException
    Inherits Exception

    ''' <summary>
    ''' Forwards the text to Exception unchanged, so the Message property returns it; no other
    ''' constructor is declared, so an instance carries only a message.
    ''' </summary>
    Public Sub New(ByVal Message As String)
        MyBase.New(Message)
    End Sub
End Class

''' <summary>
''' The list tests expect ResetListCounts to throw this for a list name that was never started.
''' </summary>
Public Class ZIPFOURceExceptionListNameNotDefined
    Inherits ZIPFOURceException

    Public Sub New(ByVal Message As String)
        MyBase.New(Message)
    End Sub
End Class

Public Class ZIPFOURceExceptionInternalCountsNotDefined
    Inherits ZIPFOURceException

    Public Sub New(ByVal Message As String)
        MyBase.New(Message)
    End Sub
End Class

Public Class ZIPFOURceExceptionListNameNotSpecified
    Inherits ZIPFOURceException

    Public Sub New(ByVal Message As String)
        MyBase.New(Message)
    End Sub
End Class

Public Class ZIPFOURceExceptionListNameAlreadyActive
    Inherits ZIPFOURceException

    Public Sub New(ByVal Message As String)
        MyBase.New(Message)
    End Sub
End Class

Public Class ZIPFOURceExceptionListNameNotStarted
    Inherits ZIPFOURceException

    Public Sub New(ByVal Message As String)
        MyBase.New(Message)
    End Sub
End Class

''' <summary>
''' The list tests expect StartNcoaList to throw this when the engine has no PAF licence on file;
''' the list is then not added.
''' </summary>
Public Class ZIPFOURceExceptionPafDbIdNotOnFile
    Inherits ZIPFOURceException

    Public Sub New(ByVal Message As String)
        MyBase.New(Message)
    End Sub
End Class

''' <summary>
''' Like the other subclasses here, this one adds no members, so callers tell one failure from
''' another only by its type.
''' </summary>
Public Class ZIPFOURceExceptionPafIdDoesNotMatchPafOnFile
    Inherits ZIPFOURceException

    Public Sub New(ByVal Message As String)
        MyBase.New(Message)
    End Sub
End Class

Public Class ZIPFOURceExceptionPafBrokerAgentIdDoesNotMatchPafOnFile
    Inherits ZIPFOURceException

    Public Sub New(ByVal Message As String)
        MyBase.New(Message)
    End Sub
End Class

Public Class ZIPFOURceExceptionPafAdministratorIdDoesNotMatchPafOnFile
    Inherits ZIPFOURceException

    Public Sub New(ByVal Message As String)
        MyBase.New(Message)
    End Sub
End Class

Public Class ZIPFOURceExceptionPafOnFileIsNotConfirmed
    Inherits ZIPFOURceException

    Public Sub New(ByVal Message As String)
        MyBase.New(Message)
    End Sub
End Class

''' <summary>
''' Assert.Throws(Of T) in xUnit needs the exact type, so a test must name this class, not the
''' ZIPFOURceException base.
''' </summary>
Public Class ZIPFOURceExceptionPafOnFileIsDeleted
    Inherits ZIPFOURceException

    Public Sub New(ByVal Message As String)
        MyBase.New(Message)
    End Sub
End Class

Public Class ZIPFOURceExceptionPafOnFileIsExpired
    Inherits ZIPFOURceException

    Public Sub New(ByVal Message As String)
        MyBase.New(Message)
    End Sub
End Class

''' <summary>
''' A Catch on ZIPFOURceException still catches this, because it inherits from that base.
''' </summary>
Public Class ZIPFOURceExceptionNcoaLinkPlatformIdOfPafDoesNotMatchProcessingRequested
    Inherits ZIPFOURceException

    Public Sub New(ByVal Message As String)
        MyBase.New(Message)
    End Sub
End Class

''' <summary>
''' Because this is a Public Module, code anywhere in the project can use ASCIINUL without the
''' module name in front.
''' </summary>
Public Module ZIPFOURceConstants
    ''' <summary>The NUL character that pads the fixed-length ID fields passed to the DLL.</summary>
    Public Const ASCIINUL As Char = ChrW(0)
End Module
