Imports System.Windows.Forms
Imports IxsaLix.Types
Imports System.Collections.Generic
Imports LngSelect.LocalisationDb
Imports LngSelect
Imports IxsaLix.Dialogs
Imports SipServerComm
Imports TaskState = SipServerComm.TaskState
''' --------------------------------------------------------
''' <summary>
''' this is the interfacing class to the plugin
''' </summary>
''' <remarks></remarks>
''' --------------------------------------------------------
Public Class Itf
    ''' <summary>
    ''' The values go to Glob rather than this instance, so creating another Itf replaces what an
    ''' earlier one stored.
    ''' </summary>
    Public Sub New(ByVal usr As User, ByVal memLst As Int64(), ByVal docIds As Int32())
        Glob.User = usr
        Glob.MemIdLst = memLst
        Glob.DocIdsLst = docIds
        ' The server component reads Glob.User when it is made, so it comes after the user.
        Glob.Server = New ServerCommunicator
    End Sub

    ''' -----------------------------------------------------------
    ''' <summary>
    '''     return list of 32 bit integers which are the docids
    ''' </summary>
    ''' <returns>
    ''' </returns>
    ''' -----------------------------------------------------------
    Public Function GetDocids() As Int32()
        ' A new FamVwMngr is built on every call, so each call reads the Glob values as they are
        ' at that moment.
        Dim fVwMngr As New FamVwMngr
        Return fVwMngr.GetDocIds()
    End Function
End Class
