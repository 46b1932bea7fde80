' Derives from the standard ProgressBar, declaring paint and background-erase message constants
' and a user32 SendMessage import; its empty constructor leaves all behaviour to the base control.
Option Explicit On

Imports System.Runtime.InteropServices
Imports System.Windows.Forms

Namespace common

Friend Class SipProgressBarExt
    Inherits System.Windows.Forms.ProgressBar

    Private Const WM_PAINT = &HF
    Private Const WM_ERASEBKGND = &H14

    <DllImport("user32.dll", EntryPoint:="SendMessage", CharSet:=CharSet.Auto, SetLastError:=True)>
    Public Shared Function SendMessage(ByVal hWnd As IntPtr, ByVal wMsg As Integer, ByVal wPar As IntPtr, ByVal lPar As IntPtr) As Integer
    End Function

    Public Sub New()

    End Sub


End Class

End Namespace
