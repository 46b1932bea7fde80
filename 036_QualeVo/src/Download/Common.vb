Imports IxsaLix
Imports IxsaLix.PixInSightImageLoader
Imports IxsaLix.PixInSightImageIServer
Imports System.ComponentModel
Imports Leadtools
Imports SIP.ImageServerInterface
Imports WcfClient
Imports IxsaLix.PixInSightImageLoaderIS


Namespace Download

'**
'** EventRaiser for DownloadManager
'** 
Friend Interface DownloadEventRaiser
    ReadOnly Property downloadEvents As DownloadEventManager
End Interface

'**
'** Load list item
'** Interface that has to be implemented by classes used lists
'** that supply pictures to the procession queue ot the DwldRoutine
'** 
Friend Interface ILoadListItem

    '* If oFLdAdmin::bNextItem is called the item with the highest boost 
    '* value will be taken from the list.
    '* 
    Property boost As Integer

    '* For every item the LoadRoutine will try to get a czImgTpye (e.g
    '* "DE" or "OPS")
    ReadOnly Property getUniqueKey As String

    '* Pass information to the item
    '* Does oFlags.setFlagValue and may work as an event.
    Sub setStat(ByVal lStat As eLdStat)
    ''' <summary>
    ''' Status values are eLdStat bit flags. LOADING_OPS, LOADING_DE and LOADING_IS each contain the
    ''' LOADING_ANY bit 64, so two of them passed together share that bit.
    ''' </summary>
    Sub unsetStat(ByVal lStat As eLdStat)
    Sub resetStat()

End Interface

'**
'** interface for classes that have a certain bandwidth consumption.
'** This is used for example to compute priorities.
'**
Public Interface iBandwidthUser
    '* consumed bandwidth for sending data
    '*
    ReadOnly Property upload() As Integer

    '* consumed bandwidth for receiving data
    '*
    ReadOnly Property download() As Integer

    '* number of data sent last second
    '*
    ReadOnly Property upstream() As Double

    '* number of data received last second
    '*
    ReadOnly Property downstream() As Double
End Interface

End Namespace
