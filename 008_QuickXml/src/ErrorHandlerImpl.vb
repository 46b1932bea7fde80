' Receives SAX parser errors, fatal errors and warnings, but all three callbacks are empty, so no
' problem is recorded or raised here; any error handling is left to the caller.
Option Strict On
Option Explicit On

Imports MSXML2

Public Class ErrorHandlerImpl
    Implements IVBSAXErrorHandler

    Sub [error](ByVal oLocator As MSXML2.IVBSAXLocator, ByRef strErrorMessage As String, ByVal nErrorCode As Integer) Implements IVBSAXErrorHandler.[error]
    End Sub

    Sub fatalError(ByVal oLocator As MSXML2.IVBSAXLocator, ByRef strErrorMessage As String, ByVal nErrorCode As Integer) Implements IVBSAXErrorHandler.fatalError
    End Sub

    Sub ignorableWarning(ByVal oLocator As MSXML2.IVBSAXLocator, ByRef strErrorMessage As String, ByVal nErrorCode As Integer) Implements IVBSAXErrorHandler.ignorableWarning
    End Sub
End Class
